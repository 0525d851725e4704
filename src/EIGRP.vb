' Models one EIGRP routing process (process ID, auto-summary flag and advertised networks) and
' turns it into router configuration lines. The two-list GetCommands drives a sync between a new
' and an old set of processes. It uses Exists to match processes by ProcessID. It emits a full
' block through the single-item builder for each process, then a negated router line for each old
' process that is gone. The Object and single-item overloads pass an empty list to the same
' builder, so they always produce the full block. Clone and Copy duplicate the settings, and the
' GRE summary reads the Networks list.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.Runtime.InteropServices
Imports SelneroSerialization

<Serializable()> _
<ComClass(EIGRP.ClassId, EIGRP.InterfaceId, EIGRP.EventsId)> _
Public Class EIGRP
    Implements ICopy(Of EIGRP)
    Implements IRoutingProtocol
    Implements ICommandBuilder(Of EIGRP)

#Region "COM GUIDs"
    ''' <summary>
    ''' The ComClass attribute on the class reads these three constants, which give the class, its
    ''' interface and its events fixed COM identities. Changing one breaks COM clients bound to the
    ''' old value.
    ''' </summary>
    Public Const ClassId As String = "40c17178-615f-4a53-a73c-0ef4dc9caebc"
    Public Const InterfaceId As String = "03209807-24ef-4235-9278-e31a10fe2dc8"
    Public Const EventsId As String = "1e3f6c07-759f-4ba7-a972-5a651d3be8f2"
#End Region

#Region " Variable and Property Dictionary "
    ''' <summary>
    ''' Defaults to "EIGRP". It is the only field that ValueEquals compares.
    ''' </summary>
    Private _ProtocolName As String = "EIGRP"
    Private _AutoSummary As Boolean
    ''' <summary>
    ''' Created with the object, so Networks never returns Nothing on a fresh instance.
    ''' </summary>
    Private _Networks As New List(Of Network)
    Private _ProcessID As Integer
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Properties "
    ''' <summary>
    ''' A new item whose ProcessID is already in oldList produces no lines, whatever its other
    ''' settings, because the inner call finds it there. Example: new {10, 20} and old {20, 30} give
    ''' the full block for 10, then "no router eigrp 30".
    ''' </summary>
    Public Overloads Function GetCommands(ByVal newList As List(Of EIGRP), ByVal oldList As List(Of EIGRP)) As ArrayList Implements ICommandBuilder(Of EIGRP).GetCommands
        Dim index As Integer
        Dim cmdList As New ArrayList
        Dim thisObject As EIGRP

        For index = 0 To newList.Count - 1
            thisObject = newList.Item(index)
            cmdList.AddRange(thisObject.GetCommands(thisObject, oldList))
        Next

        For index = 0 To oldList.Count - 1
            thisObject = oldList.Item(index)
            If thisObject.Exists(newList) < 0 Then
                ' Because thisObject is absent from newList, the inner call returns its full
                ' block, whose first item is "router eigrp N". Prefixing "no " gives the line that
                ' removes the whole process.
                Dim removeCommand As String = "no " + thisObject.GetCommands(thisObject, newList).Item(0).ToString
                cmdList.Add(removeCommand)
            End If
        Next

        Return cmdList

    End Function

    Public Overloads Function GetCommands(ByVal thisItem As EIGRP) As ArrayList Implements ICommandBuilder(Of EIGRP).GetCommands
        ' With an empty list, Exists returns -1, so the full block is always produced.
        Return GetCommands(thisItem, New List(Of EIGRP))
    End Function

    Public Overloads Function GetCommands(ByVal thisItem As Object) As System.Collections.ArrayList Implements IRoutingProtocol.GetCommands
        ' CType throws InvalidCastException when thisItem is not an EIGRP.
        Return GetCommands(CType(thisItem, EIGRP))
    End Function

    ''' <summary>
    ''' The existence check uses thisItem, and the lines come from it too. Output order: router
    ''' line, auto-summary line, network lines, "exit".
    ''' Sub-commands start with a space. Example: ProcessID 10 with AutoSummary False gives "router
    ''' eigrp 10", " no auto-summary", the network lines, then "exit".
    ''' </summary>
    Public Overloads Function GetCommands(ByVal thisItem As EIGRP, ByVal thisList As List(Of EIGRP)) As ArrayList Implements ICommandBuilder(Of EIGRP).GetCommands
        Dim index As Integer
        Dim cmdList As New ArrayList
        index = thisItem.Exists(thisList)

        If index < 0 Then
            cmdList.Add("router eigrp " + CStr(thisItem.ProcessID))
            If thisItem.AutoSummary = True Then
                cmdList.Add(" auto-summary")
            Else
                cmdList.Add(" no auto-summary")
            End If
            ' Each network supplies its own lines, which go between the auto-summary line and
            ' "exit".
            For Each netItem As Network In thisItem.Networks
                cmdList.AddRange(netItem.GetCommands(netItem))
            Next
            cmdList.Add("exit")
        End If

        Return cmdList

    End Function

    ''' <summary>
    ''' The clone gets its own Networks list, and each entry comes from that network's Clone.
    ''' </summary>
    Public Function Clone() As IRoutingProtocol Implements IRoutingProtocol.Clone
        Dim newEIGRP As New EIGRP
        With newEIGRP
            .ProtocolName = Me.ProtocolName
            .ProcessID = Me.ProcessID
            .AutoSummary = Me.AutoSummary
            For Each netItem As Network In Networks
                .Networks.Add(netItem.Clone)
            Next
        End With
        Return newEIGRP
    End Function

    Public Overloads Sub Copy(ByVal sO As EIGRP) Implements ICopy(Of EIGRP).Copy
        ' ProtocolName is not copied, so the target keeps its own name.
        Me.AutoSummary = sO.AutoSummary
        Network.CopyList(Me.Networks, sO.Networks)
        Me.ProcessID = sO.ProcessID
    End Sub

    ''' <summary>
    ''' Only ProtocolName is compared, so processes that differ in ProcessID, AutoSummary or
    ''' networks still count as equal here.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As EIGRP) As Boolean
        If obj Is Nothing Then Return False
        Return _ProtocolName.Equals(obj.ProtocolName)
    End Function

    ''' <summary>
    ''' Linear scan that returns the index of the first entry with the same ProcessID, or -1. When
    ''' nothing matches, the loop ends with index equal to Count, which fails the test below. An
    ''' empty list leaves index at 0, which fails it too.
    ''' </summary>
    Public Overloads Function Exists(ByVal thisList As List(Of EIGRP)) As Integer Implements ICommandBuilder(Of EIGRP).Exists
        Dim index As Integer
        Dim tempObject As EIGRP
        For index = 0 To thisList.Count - 1
            tempObject = thisList.Item(index)
            If Me.ProcessID = tempObject.ProcessID Then Exit For
        Next
        If index < thisList.Count And thisList.Count > 0 Then Return index
        Return -1

    End Function

    ''' <summary>
    ''' Describes the process for the GRE wizard in the form RIP's summary takes.
    ''' </summary>
    Public Function GetSummaryForGRE() As List(Of String) Implements IRoutingProtocol.GetSummaryForGRE
        Dim returnData As New List(Of String)
        returnData.Add("Routing Protocol: EIGRP")
        ' The & operator turns the Integer into text, so ProcessID 10 gives "Process ID: 10" after
        ' the indent.
        returnData.Add("                Process ID: " & Me.ProcessID)
        returnData.Add("Private networks advertised:")
        For Each net As Network In Me.Networks
            ' Only the IP part of each network's address is listed.
            returnData.Add("                " & net.IPAddress.IP)
        Next
        Return returnData
    End Function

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

    ''' <summary>
    ''' Returns the live list, so callers add and remove networks on it directly.
    ''' </summary>
    Public ReadOnly Property Networks() As List(Of Network)
        Get
            Return _Networks
        End Get
    End Property

    Public Property ProcessID() As Integer
        Get
            Return _ProcessID
        End Get
        Set(ByVal value As Integer)
            _ProcessID = value
        End Set
    End Property
#End Region
End Class
