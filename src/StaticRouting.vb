''' <summary>
''' Holds one static route, either to a single network or, with RouteAll, all traffic through a
''' tunnel interface, and turns it into ip route command lines. The list overload of GetCommands
''' drives the work. It calls the item overload for each new route against the old list, then
''' negates the lines of old routes that Exists no longer finds in the new list. Clone gives a
''' separate object, while Copy shares references.
''' </summary>
<Serializable(), ComClass("8aac6549-6b5d-4da1-a30c-bef167fd4c66", "c7fb06b6-10de-4e02-b337-a7ff143bdf03", "c66acb77-c5c3-4ba3-be0e-0030f2117e36")> _
Public Class StaticRouting
    Implements IRoutingProtocol
    Implements ICopy(Of StaticRouting)
    Implements ICommandBuilder(Of StaticRouting)

    Public Const ClassId As String = "8aac6549-6b5d-4da1-a30c-bef167fd4c66"
    Public Const InterfaceId As String = "c7fb06b6-10de-4e02-b337-a7ff143bdf03"
    Public Const EventsId As String = "c66acb77-c5c3-4ba3-be0e-0030f2117e36"

#Region "Variables"
    Private _ProtocolName As String = "Static"
#End Region

#Region "Properties"
    Public Property ProtocolName() As String Implements IRoutingProtocol.ProtocolName
        Get
            Return _ProtocolName
        End Get
        Set(ByVal value As String)
            _ProtocolName = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a fresh instance so ValueEquals and GetSummaryForGRE can read it at once; IFace
    ''' starts as Nothing and must be set before Clone or GetCommands read its members.
    ''' </summary>
    Public Property IPAddress() As IPAddress = New IPAddress
    Public Property IFace() As InterfaceZ
    Public Property RouteAll() As Boolean
#End Region

    Public Function Clone() As IRoutingProtocol Implements IRoutingProtocol.Clone
        Dim X As New StaticRouting
        With X
            .ProtocolName = Me.ProtocolName
            .RouteAll = Me.RouteAll
            ' IFace and IPAddress go through their own Clone calls, unlike Copy, which assigns the
            ' same references.
            .IFace = Me.IFace.Clone
            .IPAddress = Me.IPAddress.Clone
        End With
        Return X
    End Function

    Public Sub Copy(ByVal sO As StaticRouting) Implements ICopy(Of StaticRouting).Copy
        If sO Is Nothing Then Throw New ArgumentNullException("Cannot copy a null value.")

        ' Copy assigns references, so both routes then share one IPAddress and IFace, and
        ' ProtocolName is left as it was.
        With Me
            .IPAddress = sO.IPAddress
            .IFace = sO.IFace
            .RouteAll = sO.RouteAll
        End With
    End Sub

    ''' <summary>
    ''' Matching goes through ValueEquals, which compares ProtocolName, RouteAll and the address and
    ''' mask. A null list, an empty list or no match gives -1.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of StaticRouting)) As Integer Implements ICommandBuilder(Of StaticRouting).Exists
        If thisList Is Nothing Then Return -1
        Dim intFound As Integer
        Dim X As StaticRouting
        For intFound = 0 To thisList.Count - 1 Step 1
            X = thisList.Item(intFound)
            If Me.ValueEquals(X) Then Exit For
        Next
        ' When no item matches, the loop ends with intFound equal to Count, so three non-matching
        ' items leave intFound at 3 and the result -1.
        If intFound < thisList.Count And thisList.Count > 0 Then
            Return intFound
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' A route already in thisList yields no command. An edited route is not found there, so it
    ''' gets its command and the list overload removes the old one.
    ''' </summary>
    Public Overloads Function GetCommands(ByVal thisItem As StaticRouting, ByVal thisList As List(Of StaticRouting)) As ArrayList Implements ICommandBuilder(Of StaticRouting).GetCommands
        Dim intIndex As Integer
        Dim thisCommands As ArrayList = New ArrayList

        'Check for this new static routing
        With thisItem
            ' Everything here reads thisItem, not Me, so the list overloads call it as
            ' thisSR.GetCommands(thisSR, ...).
            intIndex = .Exists(thisList)
            If intIndex < 0 Then
                If .RouteAll = False Then
                    thisCommands.Add("ip route " & .IPAddress.IP & " " & .IPAddress.SubnetMask & " " & .IFace.Name)
                Else
                    thisCommands.Add("ip route 0.0.0.0 0.0.0.0 " & .IFace.Name)
                    ' RouteAll needs IFace.Type to hold a Tunnel; the added /32 route sends the
                    ' tunnel's destination out its source interface, so that address takes the
                    ' more specific route rather than the default route just added.
                    Dim thisTunnel As Tunnel = .IFace.Type
                    thisCommands.Add("ip route " & thisTunnel.TunnelDestination.IP & " 255.255.255.255 " & thisTunnel.TunnelSource.Name)
                End If
            End If
        End With

        Return thisCommands
    End Function

    Public Overloads Function GetCommands(ByVal newList As List(Of StaticRouting), ByVal oldList As List(Of StaticRouting)) As ArrayList Implements ICommandBuilder(Of StaticRouting).GetCommands
        Dim thisCommands As ArrayList = New ArrayList
        Dim thisItem As String
        Dim intIndex As Integer
        Dim thisSR As StaticRouting

        ' Both lists must be non-null; lines for new routes come first and removals of old routes
        ' follow.
        For intIndex = 0 To newList.Count - 1 Step 1
            thisSR = newList.Item(intIndex)
            thisCommands.AddRange(thisSR.GetCommands(thisSR, oldList))
        Next

        For intIndex = 0 To oldList.Count - 1 Step 1
            thisSR = oldList.Item(intIndex)
            If thisSR.Exists(newList) < 0 Then
                ' An old route missing from newList produces its add commands here, and each line is
                ' negated, so with RouteAll both the default route and the host route are removed.
                For Each thisItem In thisSR.GetCommands(thisSR, newList)
                    thisCommands.Add("no " & thisItem)
                Next
            End If
        Next
        Return thisCommands
    End Function

    Public Overloads Function GetCommands(ByVal thisItem As StaticRouting) As ArrayList Implements ICommandBuilder(Of StaticRouting).GetCommands
        ' An empty list makes Exists return -1, so the add lines are always produced.
        Return GetCommands(thisItem, New List(Of StaticRouting))
    End Function

    Public Overloads Function GetCommands(ByVal thisItem As Object) As ArrayList Implements IRoutingProtocol.GetCommands
        Return GetCommands(CType(thisItem, StaticRouting))
    End Function

    Public Function GetSummaryForGRE() As List(Of String) Implements IRoutingProtocol.GetSummaryForGRE
        Dim thisList As New List(Of String)

        thisList.Add("Routing Information:")
        If Me.RouteAll Then
            thisList.Add("                All traffic will be routed through this tunnel.")
        Else
            thisList.Add("                Traffic to network " & Me.IPAddress.IP & "/" & Me.IPAddress.SubnetMask & " will be routed through this tunnel.")
        End If

        Return thisList
    End Function

    Public Overloads Function ValueEquals(ByVal obj As StaticRouting) As Boolean
        If obj Is Nothing Then Return False

        ' IFace is not compared, so a route that only moves to another interface matches its old
        ' entry and yields no command.
        If Me.ProtocolName.Equals(obj.ProtocolName) AndAlso Me.RouteAll = obj.RouteAll AndAlso Me.IPAddress.ValueEquals(obj.IPAddress) Then
            Return True
        End If

        Return False
    End Function

End Class
