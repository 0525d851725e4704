' Models a RIP routing-protocol entry (version, auto-summary flag, advertised networks) and turns
' it into configuration command lines. Entries are matched only by ProtocolName through
' ValueEquals. Exists uses that match to decide whether GetCommands emits a full "router rip"
' block for a new entry or nothing for one already present. The two-list overload compares a new
' list with an old one, adding blocks for additions and a negated first line for removals. Copy
' and Clone duplicate the state, and Clone also carries ProtocolName and clones each network.
Imports System.Collections.Generic

<ComClass(RIP.ClassId, RIP.InterfaceId, RIP.EventsId), Serializable()> Public Class RIP
    Implements ICommandBuilder(Of RIP)
    Implements ICopy(Of RIP)
    Implements IRoutingProtocol
    ' *** ATTENTION ***
    ' DO NOT add event declarations through the interface definition. Instead, add them directly to the class.
    ' DO NOT add event procedures (Sub XXX_EventName) through the "Implements" drop-down list. Instead, add them
    ' directly to the class.
    Public Const ClassId As String = "09696791-effc-4e9c-b95d-2675870aa9f3"
    Public Const InterfaceId As String = "9c34097c-5b4a-4a87-9ca1-692ea4ad0c66"
    Public Const EventsId As String = "f2e715ae-a35a-4301-b3ba-c1f1227b9cb1"
    ' *******************

    Private _ProtocolName As String
    Private _AutoSummary As Boolean
    ''' <summary>
    ''' Holds 0, which is neither enum member, until Version is assigned.
    ''' </summary>
    Private _Version As VersionType
    Private _Networks As List(Of Network)
    Public Sub New()
        MyBase.New()
        _ProtocolName = "rip"
        _Networks = New List(Of Network)()
    End Sub
#Region "Public Propeties"
    Private Enum VersionType
        VersionOne = 1
        VersionTwo = 2
    End Enum
    '*****************************Begin Property implementations
    Public Property ProtocolName() As String Implements IRoutingProtocol.ProtocolName
        Get
            Return _ProtocolName
        End Get
        Set(ByVal value As String)
            _ProtocolName = value
        End Set
    End Property
    Public Property AutoSummary() As Boolean
        Get
            Return _AutoSummary
        End Get
        Set(ByVal value As Boolean)
            _AutoSummary = value
        End Set
    End Property
    Public Property Version() As Integer
        Get
            Return CType(_Version, Integer)
        End Get
        Set(ByVal value As Integer)
            ' Any integer is stored as it is, with no range check, so Version reads back exactly
            ' what was set; for example, 3 stays 3.
            _Version = CType(value, VersionType)
        End Set
    End Property
    Public ReadOnly Property Networks() As List(Of Network)
        Get
            Return _Networks
        End Get
    End Property
    '*****************************End Property implementations
#End Region
#Region "Public Sub Function implementations"


    ''' <summary>
    ''' Returns the index of the first entry that this one ValueEquals (by ProtocolName), or -1 for
    ''' a Nothing or empty list or no match.
    ''' </summary>
    Public Function Exists(ByVal thisList As List(Of RIP)) As Integer Implements ICommandBuilder(Of RIP).Exists
        If thisList Is Nothing Then Return -1
        For index As Integer = 0 To thisList.Count - 1
            If Me.ValueEquals(thisList(index)) Then Return index
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Emits a full block only when thisItem matches nothing in thisList. A matched entry yields an
    ''' empty list even if its version or networks differ. Example: Version 2, AutoSummary False and
    ''' one network give "router rip", " version 2", " no auto-summary", that network's own lines,
    ''' then "exit".
    ''' </summary>
    Public Function GetCommands(ByVal thisItem As RIP, ByVal thisList As List(Of RIP)) As ArrayList Implements ICommandBuilder(Of RIP).GetCommands
        Dim thisObj As RIP
        Dim index As Integer
        Dim x As Integer
        Dim commands As New ArrayList

        thisObj = thisItem
        index = thisObj.Exists(thisList)
        If index < 0 Then
            commands.Add("router rip")
            commands.Add(" version " & thisObj.Version.ToString)
            If thisObj.AutoSummary = True Then
                commands.Add(" auto-summary")
            Else
                commands.Add(" no auto-summary")
            End If

            For x = 0 To thisObj.Networks.Count - 1
                commands.AddRange(thisObj.Networks(x).GetCommands(thisObj.Networks(x)))
            Next

            commands.Add("exit")
        End If

        Return commands

    End Function
    ''' <summary>
    ''' Both lists must be non-Nothing. Additions are emitted first, then removals. For a removal,
    ''' the block is built against newList, where the entry has no match, so element 0 exists and is
    ''' "router rip", which gives "no router rip".
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of RIP), ByVal oldList As List(Of RIP)) As ArrayList Implements ICommandBuilder(Of RIP).GetCommands
        Dim index As Integer
        Dim commands As New ArrayList
        Dim thisRip As RIP

        For index = 0 To newList.Count - 1
            thisRip = newList(index)
            commands.AddRange(thisRip.GetCommands(thisRip, oldList))
        Next

        For index = 0 To oldList.Count - 1
            thisRip = oldList(index)
            If thisRip.Exists(newList) < 0 Then
                Dim command As String = "no " & thisRip.GetCommands(thisRip, newList)(0).ToString
                commands.Add(command)
            End If
        Next

        Return commands

    End Function
    Public Function GetCommands(ByVal thisItem As RIP) As ArrayList Implements ICommandBuilder(Of RIP).GetCommands
        ' Comparing against an empty list guarantees no match, so the full block is always
        ' produced.
        Return GetCommands(thisItem, New List(Of RIP)())
    End Function
    Public Function GetCommands(ByVal thisItem As Object) As ArrayList Implements IRoutingProtocol.GetCommands
        ' CType raises InvalidCastException when the argument is not a RIP.
        Return GetCommands(CType(thisItem, RIP))
    End Function
    ''' <summary>
    ''' ProtocolName is not copied, so the target keeps its own name and its ValueEquals results
    ''' stay the same; Clone does copy the name.
    ''' </summary>
    Public Sub Copy(ByVal sO As RIP) Implements ICopy(Of RIP).Copy
        Me.AutoSummary = sO.AutoSummary
        Network.CopyList(Me.Networks, sO.Networks)
        Me.Version = sO.Version
    End Sub
    Public Function Clone() As IRoutingProtocol Implements IRoutingProtocol.Clone
        Dim newRip As New RIP
        With newRip
            .AutoSummary = Me.AutoSummary
            .ProtocolName = Me.ProtocolName
            .Version = Me.Version
            For Each net As Network In Me.Networks
                .Networks.Add(net.Clone)
            Next

        End With
        Return newRip
    End Function
    Public Function GetSummaryForGRE() As List(Of String) Implements IRoutingProtocol.GetSummaryForGRE
        Dim returnData As New List(Of String)
        Dim net As Network


        returnData.Add("Routing Protocol: RIP")
        ' Only 1 is reported as the default; any other stored value, including the initial 0, is
        ' reported as version 2.
        If Me.Version = 1 Then
            returnData.Add("                RIP Version: Default")
        Else
            returnData.Add("                RIP Version: Version 2")
        End If

        returnData.Add("Private networks advertised:")
        For Each net In Me.Networks
            returnData.Add("                " & net.IPAddress.IP)
        Next

        Return returnData
    End Function

#End Region

#Region "Comparison"
    Public Overloads Function ValueEquals(ByVal obj As RIP) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        ' String.Equals is ordinal and case-sensitive, so "RIP" and "rip" do not match. A Nothing
        ' ProtocolName on this instance throws here. All other fields are ignored.
        If Not Me.ProtocolName.Equals(obj.ProtocolName) Then
            Return False
        End If

        Return True
    End Function
#End Region

End Class
