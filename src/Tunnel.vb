''' <summary>
''' Holds one tunnel interface's settings and turns them into indented command lines. Exists finds a
''' tunnel by value through ValueEquals, and the single-item GetCommands emits lines only when no
''' value-equal tunnel is in the given list. The list-diff GetCommands builds on both: it emits a
''' full block for each new tunnel missing from the old list, then a "no" line for each old tunnel
''' missing from the new list. Copy and ValueEquals work over the same fields, so a copied tunnel
''' compares equal to its source.
''' </summary>
<ComClass(Tunnel.ClassId, Tunnel.InterfaceId, Tunnel.EventsId)> <Serializable()> Public Class Tunnel
    Implements SDMClasses.ICommandBuilder(Of Tunnel)
    Implements SDMClasses.ICopy(Of Tunnel)
    Implements SDMClasses.IInterfaceType

    ''' <summary>
    ''' Fixed identifiers handed to the ComClass attribute for the class, its interface and its
    ''' events.
    ''' </summary>
    Public Const ClassId As String = "779affd4-d526-4882-9634-ac755e273934"
    Public Const InterfaceId As String = "7ad0927e-84b6-44ea-9317-4e75cbdffc74"
    Public Const EventsId As String = "dc0d07fb-373d-41cf-9cff-ee7f8f806d0b"

    ''' <summary>
    ''' Has no setter, so the TypeName check in ValueEquals passes for any two tunnels.
    ''' </summary>
    Private _TypeName As String = "Tunnel"
    Private _MTUBytes As Integer
    ''' <summary>
    ''' These fields start as new instances; GetCommands and ValueEquals read their members without
    ''' checking for Nothing.
    ''' </summary>
    Private _AppliedCryptoMap As New CryptoStaticMap
    Private _TunnelSource As New InterfaceZ
    Private _TunnelDestination As New IPAddress
    ''' <summary>
    ''' Takes part in Copy and ValueEquals, but GetCommands emits no line for it.
    ''' </summary>
    Private _TunnelEncapsulationMode As String = String.Empty
    Private _PathMTU As Boolean

    Public ReadOnly Property TypeName() As String Implements IInterfaceType.TypeName
        Get
            Return _TypeName
        End Get
    End Property
    Public Property MTUBytes() As Integer
        Get
            Return _MTUBytes
        End Get
        Set(ByVal value As Integer)
            _MTUBytes = value
        End Set
    End Property
    Public Property AppliedCryptoMap() As CryptoStaticMap
        Get
            Return _AppliedCryptoMap
        End Get
        Set(ByVal value As CryptoStaticMap)
            _AppliedCryptoMap = value
        End Set
    End Property
    Public Property TunnelSource() As InterfaceZ
        Get
            Return _TunnelSource
        End Get
        Set(ByVal value As InterfaceZ)
            _TunnelSource = value
        End Set
    End Property
    Public Property TunnelDestination() As IPAddress
        Get
            Return _TunnelDestination
        End Get
        Set(ByVal value As IPAddress)
            _TunnelDestination = value
        End Set
    End Property
    Public Property TunnelEncapsulationMode() As String
        Get
            Return _TunnelEncapsulationMode
        End Get
        Set(ByVal value As String)
            _TunnelEncapsulationMode = value
        End Set
    End Property
    Public Property PathMTU() As Boolean
        Get
            Return _PathMTU
        End Get
        Set(ByVal value As Boolean)
            _PathMTU = value
        End Set
    End Property

    ''' <summary>
    ''' Linear scan by value; returns the first matching index, or -1 for Nothing, an empty list or
    ''' no match.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of Tunnel)) As Integer Implements SDMClasses.ICommandBuilder(Of Tunnel).Exists
        If thisList Is Nothing Then Return -1
        Dim i As Integer
        Dim thisTunnel As Tunnel
        For i = 0 To thisList.Count - 1
            thisTunnel = thisList(i)
            If Me.ValueEquals(thisTunnel) Then
                Exit For
            End If
        Next
        ' Without a match the loop leaves i equal to Count: with three items and a match at 1 it
        ' returns 1, with none i ends at 3 and -1 is returned; an empty list leaves i at 0 and
        ' fails the Count check.
        If i < thisList.Count And thisList.Count > 0 Then
            Return i
        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' An unchanged tunnel contributes nothing, while a tunnel whose settings changed appears
    ''' twice: its new block from the first loop and a "no" line for its old form from the second.
    ''' Both lists are read through Count, so neither may be Nothing.
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of Tunnel), ByVal oldList As List(Of Tunnel)) As ArrayList Implements SDMClasses.ICommandBuilder(Of Tunnel).GetCommands
        Dim i As Integer
        Dim Commands As New ArrayList
        Dim thisTunnel As Tunnel
        For i = 0 To newList.Count - 1
            thisTunnel = newList(i)
            ' Called on the list item, so the receiving instance's own settings play no part in
            ' the result.
            Commands.AddRange(thisTunnel.GetCommands(thisTunnel, oldList))
        Next
        For i = 0 To oldList.Count - 1
            thisTunnel = oldList(i)
            If (thisTunnel.Exists(newList)) < 0 Then
                ' The same Exists test has just failed, so GetCommands returns the full block and
                ' Item(0) is the MTU line; with MTU 1400 this gives "no  ip mtu 1400", with two
                ' spaces because every line starts with one.
                Dim sCommand As String = "no " & thisTunnel.GetCommands(thisTunnel, newList).Item(0).ToString()
                Commands.Add(sCommand)
            End If
        Next
        Return Commands
    End Function

    ''' <summary>
    ''' Compared against an empty list, Exists always returns -1, so every line for thisItem is
    ''' emitted.
    ''' </summary>
    Public Function GetCommands(ByVal thisItem As Tunnel) As ArrayList Implements SDMClasses.ICommandBuilder(Of Tunnel).GetCommands
        Return Me.GetCommands(thisItem, New List(Of Tunnel))
    End Function

    ''' <summary>
    ''' The match test uses thisItem and the lines describe it too. A match yields an empty list.
    ''' </summary>
    Public Function GetCommands(ByVal thisItem As Tunnel, ByVal thisList As List(Of Tunnel)) As ArrayList Implements SDMClasses.ICommandBuilder(Of Tunnel).GetCommands
        Dim c As New ArrayList
        Dim i As Integer
        i = thisItem.Exists(thisList)
        If i < 0 Then
            ' Lines come in a fixed order with a leading space; for MTU 1400 and PathMTU False
            ' exactly four lines are produced, the first being " ip mtu 1400".
            c.Add(" ip mtu " & thisItem.MTUBytes.ToString())
            c.Add(" crypto map " & thisItem.AppliedCryptoMap.Name)
            c.Add(" tunnel source " & thisItem.TunnelSource.Name)
            c.Add(" tunnel destination " & thisItem.TunnelDestination.IP)
            ' The path-MTU line is added only when the flag is set, making five lines in that
            ' case.
            If thisItem.PathMTU Then c.Add(" tunnel path-mtu-discovery")
        End If
        Return c

    End Function

    ''' <summary>
    ''' The crypto map is filled through its own Copy into the existing object, while source and
    ''' destination are assigned directly from the source tunnel.
    ''' </summary>
    Public Sub Copy(ByVal sO As Tunnel) Implements SDMClasses.ICopy(Of Tunnel).Copy
        If sO Is Nothing Then Throw New ArgumentNullException("Cannot copy a null value.")
        Me.MTUBytes = sO.MTUBytes
        Me.AppliedCryptoMap.Copy(sO.AppliedCryptoMap)
        Me.TunnelSource = sO.TunnelSource
        Me.TunnelDestination = sO.TunnelDestination
        Me.TunnelEncapsulationMode = sO.TunnelEncapsulationMode
        Me.PathMTU = sO.PathMTU
    End Sub

    ''' <summary>
    ''' TryCast yields Nothing for anything that is not a Tunnel, so the typed overload then returns
    ''' False.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As SDMClasses.IInterfaceType) As Boolean Implements SDMClasses.IInterfaceType.ValueEquals
        Return Me.ValueEquals(TryCast(obj, Tunnel))
    End Function

    ''' <summary>
    ''' Checks field by field and returns False at the first difference; crypto map and destination
    ''' use their own ValueEquals.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As Tunnel) As Boolean

        If obj Is Nothing Then Return False
        If Me.TypeName <> obj.TypeName Then Return False

        If Me.MTUBytes <> obj.MTUBytes Then Return False
        If Not Me.AppliedCryptoMap.ValueEquals(obj.AppliedCryptoMap) Then Return False
        ' The source interface is matched by Name alone, so other InterfaceZ members never affect
        ' equality.
        If Me.TunnelSource.Name <> obj.TunnelSource.Name Then Return False
        If Not Me.TunnelDestination.ValueEquals(obj.TunnelDestination) Then Return False
        If Me.TunnelEncapsulationMode <> obj.TunnelEncapsulationMode Then Return False
        If Me.PathMTU <> obj.PathMTU Then Return False

        Return True
    End Function

End Class
