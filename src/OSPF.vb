' Models one OSPF routing process (process ID, area ID and a list of networks) and turns lists of
' processes into router command lines. The two-list GetCommands emits a full block for each new
' process whose ProcessID is not in the old list. It then emits "no" plus the opening line for
' each old process whose ProcessID is missing from the new list. Exists does all of this matching,
' and it looks only at ProcessID. Copy carries over ProcessID and the networks, while Clone also
' carries ProtocolName and AreaID.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.InteropServices

<Serializable(), ComClass(OSPF.ClassId, OSPF.InterfaceId, OSPF.EventsId)> _
Public Class OSPF
    Implements IRoutingProtocol
    Implements ICopy(Of OSPF)
    Implements ICommandBuilder(Of OSPF)

    ''' <summary>
    ''' These three constants are the GUIDs that the ComClass attribute gives the class.
    ''' Changing any of them changes the COM identity that registered clients see.
    ''' </summary>
    Public Const ClassId As String = "dc046c64-2667-414c-9bee-f3bad9ee7899"
    Public Const InterfaceId As String = "449d863b-ee6e-4e69-8641-df78182173a3"
    Public Const EventsId As String = "46a4e114-994d-4c08-9268-e1934ced1e80"

    ''' <summary>
    ''' Defaults to "ospf", and Clone carries this value over to the copy.
    ''' </summary>
    Private _ProtocolName As String = "ospf"
    Private _ProcessID As Int32
    ''' <summary>
    ''' Created with the instance and never replaced. Networks has no setter and hands out this same
    ''' list, so callers edit it in place.
    ''' </summary>
    Private _Networks As New List(Of Network)
    Private _AreaID As Int32

    Public Property ProtocolName() As String Implements IRoutingProtocol.ProtocolName
        Get
            Return Me._ProtocolName
        End Get
        Set(ByVal value As String)
            Me._ProtocolName = value
        End Set
    End Property
    Public Property ProcessID() As Int32
        Get
            Return Me._ProcessID
        End Get
        Set(ByVal value As Int32)
            Me._ProcessID = value
        End Set
    End Property
    Public ReadOnly Property Networks() As Generic.List(Of Network)
        Get
            Return Me._Networks
        End Get
    End Property
    Public Property AreaID() As Int32
        Get
            Return Me._AreaID
        End Get
        Set(ByVal value As Int32)
            Me._AreaID = value
        End Set
    End Property

    Public Sub Copy(ByVal sO As OSPF) Implements ICopy(Of OSPF).Copy
        Me.ProcessID = sO.ProcessID
        ' Networks cannot be reassigned, so the existing list object is passed to
        ' Network.CopyList.
        Network.CopyList(Me.Networks, sO.Networks)
    End Sub

    Public Function Exists(ByVal thisList As System.Collections.Generic.List(Of OSPF)) As Int32 Implements ICommandBuilder(Of OSPF).Exists
        Dim i As Int32 = 0
        Dim thisOSPF As OSPF
        For i = 0 To thisList.Count - 1
            thisOSPF = thisList.Item(i)
            If Me.ProcessID = thisOSPF.ProcessID Then
                Exit For
            End If
        Next i
        ' A match exits the loop early. With no match, i ends at Count: for three items it ends at
        ' 3, and 3 < 3 fails, giving -1. For an empty list the loop never runs and i stays 0, so
        ' the Count > 0 test is what returns -1.
        If i < thisList.Count And thisList.Count > 0 Then
            Return i
        End If
        Return -1
    End Function

    Public Function GetCommands(ByVal newList As System.Collections.Generic.List(Of OSPF), ByVal oldList As System.Collections.Generic.List(Of OSPF)) As System.Collections.ArrayList Implements ICommandBuilder(Of OSPF).GetCommands
        Dim i As Int32
        Dim commandsArray As New System.Collections.ArrayList
        Dim thisOSPF As OSPF
        Dim cmd As String
        For i = 0 To newList.Count - 1
            thisOSPF = newList(i)
            ' A process whose ProcessID is already in oldList yields an empty list here, even if
            ' its networks changed.
            commandsArray.AddRange(thisOSPF.GetCommands(thisOSPF, oldList))
        Next
        For i = 0 To oldList.Count - 1
            thisOSPF = oldList(i)
            If thisOSPF.Exists(newList) < 0 Then
                ' Since this ProcessID is absent from newList, the block is always built, and
                ' Item(0) is its opening line. Process 5 therefore gives "no router ospf 5".
                cmd = "no " & thisOSPF.GetCommands(thisOSPF, newList).Item(0).ToString
                commandsArray.Add(cmd)
            End If
        Next
        Return commandsArray

    End Function

    Public Function GetCommands(ByVal thisItem As OSPF) As System.Collections.ArrayList Implements ICommandBuilder(Of OSPF).GetCommands
        ' Against an empty list Exists returns -1, so the full block is always produced.
        Return GetCommands(thisItem, New System.Collections.Generic.List(Of OSPF))

    End Function

    Public Function GetCommands(ByVal thisItem As Object) As System.Collections.ArrayList Implements IRoutingProtocol.GetCommands
        ' A non-OSPF argument makes CType throw InvalidCastException.
        Return Me.GetCommands(CType(thisItem, OSPF))
    End Function

    ''' <summary>
    ''' Membership is tested for thisItem, and the commands are built from it too.
    ''' </summary>
    Public Function GetCommands(ByVal thisItem As OSPF, ByVal thisList As System.Collections.Generic.List(Of OSPF)) As System.Collections.ArrayList Implements ICommandBuilder(Of OSPF).GetCommands
        Dim index As Integer
        Dim commandsArray As New System.Collections.ArrayList
        Dim thisNetwork As Network
        ' A block is built only when the ProcessID is absent from thisList. It holds the "router
        ' ospf" line, then each network's commands, then "exit".
        index = thisItem.Exists(thisList)
        If index < 0 Then
            commandsArray.Add("router ospf " & thisItem.ProcessID)
            For Each thisNetwork In thisItem.Networks
                commandsArray.AddRange(thisNetwork.GetCommands(thisNetwork))
            Next
            commandsArray.Add("exit")
        End If
        Return commandsArray
    End Function

    Public Function Clone() As IRoutingProtocol Implements IRoutingProtocol.Clone
        Dim thisOSPF As New OSPF
        Dim thisNetwork As Network
        With thisOSPF
            .ProtocolName = Me.ProtocolName
            .ProcessID = Me.ProcessID
            .AreaID = Me.AreaID
            .Networks.Clear()
            ' Each entry is the result of the network's Clone, not the original Network object.
            For Each thisNetwork In Me.Networks
                .Networks.Add(thisNetwork.Clone)
            Next
        End With
        Return thisOSPF
    End Function

    Public Overloads Function ValueEquals(ByVal obj As OSPF) As Boolean
        If obj Is Nothing Then
            Return False
        Else
            ' Only ProtocolName is compared, so two processes with different IDs that both keep
            ' the default "ospf" count as equal.
            Return Me.ProtocolName.Equals(obj.ProtocolName)
        End If
    End Function

    ''' <summary>
    ''' Describes the process for the GRE wizard in the form RIP's summary takes.
    ''' </summary>
    Public Function GetSummaryForGRE() As System.Collections.Generic.List(Of String) Implements IRoutingProtocol.GetSummaryForGRE
        Dim returnData As New List(Of String)
        returnData.Add("Routing Protocol: OSPF")
        returnData.Add("                Process ID: " & Me.ProcessID)
        returnData.Add("Private networks advertised:")
        For Each net As Network In Me.Networks
            ' Each network contributes just its IPAddress.IP, indented under the heading.
            returnData.Add("                " & net.IPAddress.IP)
        Next
        Return returnData
    End Function
End Class
