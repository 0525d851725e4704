' Models a named IP address pool (start and end address, cache size, group name) and turns lists
' of pools into "ip local pool" command strings. The list overload of GetCommands first asks each
' new pool for its command against the old list, then prefixes "no " to the command of each old
' pool whose name is absent from the new list. Exists matches pools by name, ValueEquals decides
' whether a matched pool has changed, and UnorderedEquals compares two lists regardless of order.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
<Serializable()> _
<ComClass(LocalPool.ClassId, LocalPool.InterfaceId, LocalPool.EventsId)> _
Public Class LocalPool
    Implements ICopy(Of LocalPool), ICommandBuilder(Of LocalPool), ICloneable
#Region "ClassGUIDs"
    ''' <summary>
    ''' The three GUIDs are passed to the ComClass attribute as the COM class, interface and events
    ''' identifiers, so changing them changes the identity COM clients bind to.
    ''' </summary>
    Public Const ClassId As String = "4290e3b3-5801-40c2-a829-0109a1556ec9"
    Public Const InterfaceId As String = "efa4aeba-8faf-49d8-b95d-086ac9a2fbb1"
    Public Const EventsId As String = "9c24364f-76fa-44f0-ab78-8f86d6cb5150"
#End Region
#Region "Private Variables"
    Private NameObj As String = String.Empty
    Private IPRangeStartObj As String = String.Empty
    Private IPRangeEndObj As String = String.Empty
    Private CacheSizeObj As Integer
    Private GroupNameObj As String = String.Empty
#End Region
#Region "Properties"
    Public Property Name() As String
        Get
            Return Me.NameObj
        End Get
        Set(ByVal Value As String)
            Me.NameObj = Value
        End Set
    End Property
    Public Property IPRangeStart() As String
        Get
            Return Me.IPRangeStartObj
        End Get
        Set(ByVal Value As String)
            Me.IPRangeStartObj = Value
        End Set
    End Property
    Public Property IPRangeEnd() As String
        Get
            Return Me.IPRangeEndObj
        End Get
        Set(ByVal Value As String)
            Me.IPRangeEndObj = Value
        End Set
    End Property
    ''' <summary>
    ''' Joins start and end with one space, so start "S" and end "E" give "S E", the tail of the
    ''' generated command; two empty ends give a single space.
    ''' </summary>
    Public ReadOnly Property IPRange() As String
        Get
            Return Me.IPRangeStartObj + " " + Me.IPRangeEndObj
        End Get
    End Property
    Public Property CacheSize() As Integer
        Get
            Return Me.CacheSizeObj
        End Get
        Set(ByVal Value As Integer)
            Me.CacheSizeObj = Value
        End Set
    End Property
    Public Property GroupName() As String
        Get
            Return Me.GroupNameObj
        End Get
        Set(ByVal Value As String)
            Me.GroupNameObj = Value
        End Set
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Additions and changes come first, in new-list order, then removals in old-list order.
    ''' Example: old [A, B], new [A2, C], where A2 shares A's name but has another range: the result
    ''' is A2's command, C's command, then "no " plus B's command.
    ''' </summary>
    Public Function GetCommands(ByVal newList As List(Of LocalPool), _
                                      ByVal oldList As List(Of LocalPool)) As ArrayList Implements ICommandBuilder(Of LocalPool).GetCommands
        Dim items As New ArrayList
        Dim item As LocalPool
        Dim I As Integer
        For I = 0 To newList.Count - 1
            item = newList.Item(I)
            items.AddRange(item.GetCommands(item, oldList))
        Next
        Dim tmp As String
        For I = 0 To oldList.Count - 1
            item = oldList.Item(I)
            If item.Exists(newList) < 0 Then
                ' The old pool is absent from newList, so the single-pool overload takes its Else
                ' branch and index 0 always holds this pool's own command.
                tmp = "no " + item.GetCommands(item, newList)(0).ToString
                items.Add(tmp)
            End If
        Next
        Return items
    End Function
    ''' <summary>
    ''' Emits one command when no entry in thisList has the pool's name, or when the same-named
    ''' entry differs in any field ValueEquals compares; otherwise the result is empty. The text
    ''' always uses thisPool's name and range.
    ''' </summary>
    Public Function GetCommands(ByVal thisPool As LocalPool, ByVal thisList As List(Of LocalPool)) As ArrayList Implements ICommandBuilder(Of LocalPool).GetCommands
        Dim cmds As New ArrayList
        Dim I As Integer
        I = thisPool.Exists(thisList)
        If I >= 0 Then
            Dim tmpPool As LocalPool = thisList.Item(I)
            If Not tmpPool.ValueEquals(thisPool) Then
                cmds.Add("ip local pool " + thisPool.Name + " " + thisPool.IPRange)
            End If
        Else
            cmds.Add("ip local pool " + thisPool.Name + " " + thisPool.IPRange)
        End If
        Return cmds
    End Function
    Public Function GetCommands(ByVal thisItem As LocalPool) As ArrayList Implements ICommandBuilder(Of LocalPool).GetCommands
        Return GetCommands(thisItem, New List(Of LocalPool))
    End Function
    Public Function Exists(ByVal thisList As List(Of LocalPool)) As Integer Implements ICommandBuilder(Of LocalPool).Exists
        If thisList Is Nothing Then Return -1
        Dim I As Integer
        Dim thisPool As LocalPool
        For I = 0 To thisList.Count - 1
            thisPool = thisList.Item(I)
            If Me.Name = thisPool.Name Then
                Exit For
            End If
        Next
        If I < thisList.Count And thisList.Count > 0 Then
            Return I
        Else : Return -1
        End If
    End Function
    ''' <summary>
    ''' Overwrites this instance in place, so every holder of the reference sees the new values; a
    ''' null source throws before any field changes.
    ''' </summary>
    Public Sub Copy(ByVal sO As LocalPool) Implements ICopy(Of LocalPool).Copy
        If Not sO Is Nothing Then
            Me.Name = sO.Name
            Me.CacheSize = sO.CacheSize
            Me.GroupName = sO.GroupName
            Me.IPRangeEnd = sO.IPRangeEnd
            Me.IPRangeStart = sO.IPRangeStart
        Else
            Throw New ArgumentException("Cannot copy a null value.")
        End If
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim pool As New LocalPool
        With pool
            .Name = Me.Name
            .IPRangeStart = Me.IPRangeStart
            .IPRangeEnd = Me.IPRangeEnd
            .CacheSize = Me.CacheSize
            .GroupName = Me.GroupName
        End With
        Return pool
    End Function
    ''' <summary>
    ''' Treats both lists as multisets under LocalPoolEqualityComparer. Example: A = [p, p, q] and B
    ''' = [p, q, q] count p:2, q:1; B then takes p to 1 and q to 0, and the second q finds 0 and
    ''' returns False.
    ''' </summary>
    Public Shared Shadows Function UnorderedEquals( _
            ByVal listA As IList(Of LocalPool), _
            ByVal listB As IList(Of LocalPool)) As Boolean
        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing OrElse listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If

        Dim dictionary As New Dictionary(Of LocalPool, Integer) _
          (New SDMClasses.EqualityComparers.LocalPoolEqualityComparer)

        For Each item As LocalPool In listA
            Dim count As Integer
            If (dictionary.TryGetValue(item, count)) Then
                dictionary.Item(item) = count + 1
            Else
                dictionary.Add(item, 1)
            End If
        Next

        For Each item As LocalPool In listB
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
    ''' String.Equals is ordinal, so a name or range differing only in letter case counts as a
    ''' change.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As LocalPool) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If (Not Me.Name.Equals(obj.Name) OrElse _
            Not Me.IPRange.Equals(obj.IPRange) OrElse _
            Not Me.CacheSize.Equals(obj.CacheSize) OrElse _
            Not Me.GroupName.Equals(obj.GroupName)) Then
            Return False
        End If
        Return True
    End Function
#End Region
End Class
