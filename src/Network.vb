' Represents a network entry, an IPAddress plus an area number, and builds "network" command
' strings from lists of entries. Exists matches entries on both address value and area, and
' GetCommands uses that match to emit a command only for entries missing from the compared list;
' the list overload adds removals with a "no " prefix. Copy, CopyList and the two Clone functions
' copy entries, and UnorderedEquals compares lists regardless of order.
Imports System.Collections.Generic
Imports System.Collections
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices
<Serializable(), _
ComClass(Network.ClassId, Network.InterfaceId, Network.EventsId)> _
Public Class Network
    Implements ICommandBuilder(Of Network), ICopy(Of Network)
#Region "ClassGUIDs"
    Public Const ClassId As String = "7f1bc739-d627-44c7-81d1-87f382089394"
    Public Const InterfaceId As String = "de33b94c-690b-4a8a-9510-ecc0d5326e3c"
    Public Const EventsId As String = "a3e7d225-1e19-4d4a-943e-f334cbdd8f4a"
#End Region
#Region "Variables"
    Private _IPAddress As New IPAddress
    Private _Area As Integer
#End Region
#Region "Properties"
    Public Property IPAddress() As IPAddress
        Get
            Return Me._IPAddress
        End Get
        Set(ByVal value As IPAddress)
            Me._IPAddress = value
        End Set
    End Property
    Public Property Area() As Integer
        Get
            Return Me._Area
        End Get
        Set(ByVal value As Integer)
            Me._Area = value
        End Set
    End Property

#End Region
#Region "Methods"
#Region "Public Methods"
    Public Function Exists(ByVal thisList As List(Of Network)) As Integer Implements ICommandBuilder(Of Network).Exists
        Dim I As Integer
        Dim thisItem As Network
        For I = 0 To thisList.Count - 1
            thisItem = thisList.Item(I)
            If Me.IPAddress.ValueEquals(thisItem.IPAddress) And Me.Area = thisItem.Area Then
                Exit For
            End If
        Next I
        If I < thisList.Count And thisList.Count > 0 Then
            Return I
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Matched entries produce nothing, because an exact match on address and area leaves nothing
    ''' to change; only additions, then "no " removals, appear.
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of Network), _
                           ByVal oldList As List(Of Network)) As ArrayList Implements ICommandBuilder(Of Network).GetCommands
        Dim items As New ArrayList
        Dim item As Network
        Dim I As Integer
        For I = 0 To newList.Count - 1
            item = newList.Item(I)
            items.AddRange(item.GetCommands(item, oldList))
        Next
        Dim tmp As String
        For I = 0 To oldList.Count - 1
            item = oldList.Item(I)
            If item.Exists(newList) < 0 Then
                ' The old entry has no match in newList, so index 0 always holds its command.
                tmp = "no " + item.GetCommands(item, newList)(0).ToString
                items.Add(tmp)
            End If
        Next
        Return items
    End Function
    Public Function GetCommands(ByVal thisItem As Network) As ArrayList Implements ICommandBuilder(Of Network).GetCommands
        Return GetCommands(thisItem, New List(Of Network))
    End Function
    ''' <summary>
    ''' The text comes from Me's IPAddress.Network rather than thisItem's; the list overload calls
    ''' this on the item itself, so both are the same object there.
    ''' </summary>
    Public Function GetCommands(ByVal thisItem As Network, ByVal thisList As List(Of Network)) As ArrayList Implements ICommandBuilder(Of Network).GetCommands
        Dim cmds As New ArrayList
        Dim I As Integer
        I = thisItem.Exists(thisList)
        If I < 0 Then
            cmds.Add(" network " + Me.IPAddress.Network)
        End If
        Return cmds
    End Function
    ''' <summary>
    ''' A null source throws on the first property read. The address is taken as sO.IPAddress,
    ''' without the IPAddress.Clone call that Clone uses.
    ''' </summary>
    Public Sub Copy(ByVal sO As Network) Implements ICopy(Of Network).Copy
        Me.Area = sO.Area
        Me.IPAddress = sO.IPAddress
    End Sub
    ''' <summary>
    ''' Entries are overwritten position by position, and any extra source entries are appended.
    ''' Target entries beyond the source count are removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of Network), ByRef sourceList As List(Of Network)) As Boolean
        Dim thisObject As Network
        For I As Integer = 0 To sourceList.Count - 1
            If targetList.Count > I Then
                thisObject = targetList.Item(I)
                thisObject.Copy(sourceList.Item(I))
            Else
                thisObject = New Network
                thisObject.Copy(sourceList.Item(I))
                targetList.Add(thisObject)
            End If
        Next
        ' Example: a target of 5 and a source of 3 overwrites indices 0 to 2, then RemoveRange(3,
        ' 2) drops the last two. Reused entries keep their references, and the result is always
        ' True.
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function
    Public Function Clone() As Network
        Dim CloneObject As New Network
        With CloneObject
            .IPAddress = Me.IPAddress.Clone
            .Area = Me.Area
        End With
        Return CloneObject
    End Function
    ''' <summary>
    ''' Same as the instance Clone, but reads from the given network; ByRef is never used to
    ''' reassign it.
    ''' </summary>
    Public Shared Function Clone(ByRef network As Network) As Network
        Dim CloneObject As New Network
        With CloneObject
            .IPAddress = network.IPAddress.Clone
            .Area = network.Area
        End With
        Return CloneObject
    End Function
    ''' <summary>
    ''' Compares the lists as multisets under NetworkEqualityComparer: counts from listA must be
    ''' consumed exactly by listB, so an unknown item or an exhausted count returns False.
    ''' </summary>
    Public Shared Shadows Function UnorderedEquals( _
            ByVal listA As IList(Of Network), _
            ByVal listB As IList(Of Network)) As Boolean
        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If

        Dim dictionary As New Dictionary(Of Network, Integer) _
          (New SDMClasses.EqualityComparers.NetworkEqualityComparer)

        For Each item As Network In listA
            Dim count As Integer
            If (dictionary.TryGetValue(item, count)) Then
                dictionary.Item(item) = count + 1
            Else
                dictionary.Add(item, 1)
            End If
        Next

        For Each item As Network In listB
            Dim count As Integer
            If (dictionary.TryGetValue(item, count)) Then
                If count = 0 Then
                    Return False
                Else
                    dictionary.Item(item) = count - 1
                End If
            Else
                ' Not found in dictionary
                Return False
            End If
        Next

        For Each v As Integer In dictionary.Values
            If v <> 0 Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Checks the same two fields Exists matches on: the address through IPAddress.ValueEquals and
    ''' the area by value.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As Network) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If Not Me.IPAddress.ValueEquals(obj.IPAddress) Then
            Return False
        End If
        If Not Me.Area.Equals(obj.Area) Then
            Return False
        End If
        Return True
    End Function
#End Region
#End Region
End Class
