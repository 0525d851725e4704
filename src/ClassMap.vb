Imports System.Collections.Generic
Imports System.Collections
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports BosonSerialization

''' <summary>
''' ComClass gives the class its GUID and class interface from ClassId. Changing it breaks COM
''' clients registered against the old identifier.
''' </summary>
<Serializable(), _
ComClass(ClassMap.ClassId, ClassMap.InterfaceId, ClassMap.EventsId)> _
    Public Class ClassMap
    Implements ICopy(Of ClassMap)
    Implements ICloneable

    ' the class, interface, and event ID constants are used for COM objects
    Public Const ClassId As String = "233b3564-bc44-4b45-9d2b-9b9b734c4a68"
    Public Const InterfaceId As String = "c859a850-5ddd-47b9-81b3-5b14d9c4f98f"
    Public Const EventsId As String = "f904579b-3a93-448c-a8cc-fca001f10bcd"

    ''' <summary>
    ''' Strings start empty rather than Nothing, so a freshly created map can be compared with
    ''' ValueEquals right away.
    ''' </summary>
    Private MapNameObj As String = ""
    Private AnyOrAllObj As String = ""
    Private TrafficTypeObj As String = ""
    Private EnabledObj As Boolean
    Private MatchListObj As New List(Of ClassMapMatchType)
    Private DescriptionObj As String = ""

    Public Property MapName() As String
        Get
            Return Me.MapNameObj
        End Get
        Set(ByVal Value As String)
            Me.MapNameObj = Value
        End Set
    End Property

    Public Property AnyOrAll() As String
        Get
            Return Me.AnyOrAllObj
        End Get
        Set(ByVal Value As String)
            ' Only these two exact, case-sensitive keywords are kept. Any other value, including
            ' Nothing, is stored as an empty string, and Copy passes through this same setter.
            If Value = "match-any" OrElse Value = "match-all" Then
                Me.AnyOrAllObj = Value
            Else
                Me.AnyOrAllObj = ""
            End If
        End Set
    End Property

    Public Property TrafficType() As String
        Get
            Return Me.TrafficTypeObj
        End Get
        Set(ByVal Value As String)
            Me.TrafficTypeObj = Value
        End Set
    End Property


    Public Property Enabled() As Boolean
        Get
            Return Me.EnabledObj
        End Get
        Set(ByVal Value As Boolean)
            Me.EnabledObj = Value
        End Set
    End Property


    ''' <summary>
    ''' The list instance never changes. Callers add and remove entries in place, and Copy refreshes
    ''' it element by element.
    ''' </summary>
    Public ReadOnly Property MatchList() As List(Of ClassMapMatchType)
        Get
            Return Me.MatchListObj
        End Get
    End Property


    ''' <summary>
    ''' Joins each match's protocol with ", " and cuts off the trailing separator, so tcp and udp
    ''' give "tcp, udp". An empty list leaves tmpStr as Nothing and returns "".
    ''' </summary>
    Public ReadOnly Property ProtocolsString() As String
        Get
            Dim tmpStr As String = Nothing
            For Each thisMatch As ClassMapMatchType In Me.MatchList
                tmpStr = tmpStr & thisMatch.Protocol & ", "
            Next
            If Not tmpStr Is Nothing Then
                Return tmpStr.Substring(0, tmpStr.Length - 2)
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Description() As String
        Get
            Return Me.DescriptionObj
        End Get
        Set(ByVal Value As String)
            Me.DescriptionObj = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes values into this existing instance. The match list is updated in place through
    ''' ClassMapMatchType.CopyList rather than replaced.
    ''' </summary>
    Public Sub Copy(ByVal sO As ClassMap) Implements ICopy(Of ClassMap).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If
        Me.MapName = sO.MapName
        Me.AnyOrAll = sO.AnyOrAll
        Me.TrafficType = sO.TrafficType
        Me.Enabled = sO.Enabled
        ClassMapMatchType.CopyList(Me.MatchList, sO.MatchList)
        Me.Description = sO.Description
    End Sub

    ''' <summary>
    ''' Copies each source item onto the target item at the same index and appends new maps for the
    ''' rest. Target items past the source count are removed, so a target of 5 copied from a
    ''' source of 3 holds 3 items.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of ClassMap), ByRef sourceList As List(Of ClassMap)) As Boolean
        ' Go through each item doing a copy operation and if extra items exist, add them
        Dim iCnt As Integer
        Dim targetCount As Integer = targetList.Count
        'in most cases the lists will be unequal, thus assign the one that's missing
        For iCnt = 0 To sourceList.Count - 1
            Dim newClassMap As ClassMap
            If iCnt < targetCount Then
                newClassMap = targetList(iCnt)
                newClassMap.Copy(sourceList(iCnt))
            Else
                newClassMap = New ClassMap
                newClassMap.Copy(sourceList(iCnt))
                targetList.Add(newClassMap)
            End If

        Next
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function

    ''' <summary>
    ''' Every match is cloned, so the new map shares no match objects with this one.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim NewObj As New ClassMap
        With NewObj
            .MapName = Me.MapName
            .AnyOrAll = Me.AnyOrAll
            .TrafficType = Me.TrafficType
            .Enabled = Me.Enabled
            .Description = Me.Description
            For Each Item As ClassMapMatchType In Me.MatchList
                .MatchList.Add(CType(Item.Clone, ClassMapMatchType))
            Next
        End With
        Clone = NewObj
    End Function

    ''' <summary>
    ''' Value equality tests all of ClassMap's members
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As [ClassMap]) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        ' Match lists are compared as multisets, so the same matches in a different order still
        ' count as equal.
        If String.Equals(Me.MapName, obj.MapName) AndAlso _
            String.Equals(Me.AnyOrAll, obj.AnyOrAll) AndAlso _
            String.Equals(Me.TrafficType, obj.TrafficType) AndAlso _
             Me.Enabled.Equals(obj.Enabled) AndAlso _
             String.Equals(Me.Description, obj.Description) AndAlso _
             ClassMapMatchType.UnorderedEquals(Me.MatchList, obj.MatchList) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Expects serialized text of a ClassMapMatchType, not a bare protocol name. The result is
    ''' appended without any duplicate check.
    ''' </summary>
    Public Sub AddProtocol(ByVal thisMatchType As String)
        Dim thisSerializer As New Serializer
        Dim ip As ClassMapMatchType = thisSerializer.DeserializeObject(thisMatchType)
        Me.MatchListObj.Add(ip)
    End Sub

End Class

<Serializable(), _
ComClass(ClassMapMatchType.ClassId, ClassMapMatchType.InterfaceId, ClassMapMatchType.EventsId)> _
Public Class ClassMapMatchType
    Implements ICopy(Of ClassMapMatchType)
    Implements ICloneable

    ' the class, interface, and event ID constants are used for COM objects
    Public Const ClassId As String = "29fee8bd-849e-49cf-a44d-fc292a1725eb"
    Public Const InterfaceId As String = "54bf964c-6d83-476f-bd04-cc4afa9d403d"
    Public Const EventsId As String = "c031c75f-487b-491b-9461-6891cfa455b8"

    Private _Protocol As String
    ''' <summary>
    ''' Each match starts with its own empty ClassMap and AccessList, which Copy writes into.
    ''' </summary>
    Private _ClassMap As New ClassMap
    Private _DestinationAddress As String
    Private _SourceAddress As String
    Private _InputInterface As String
    Private _AccessList As New AccessList
    Private _FullCommand As String

    Public Property Protocol() As String
        Get
            Return Me._Protocol
        End Get
        Set(ByVal value As String)
            Me._Protocol = value
        End Set
    End Property

    Public Property ClassMap() As ClassMap
        Get
            Return Me._ClassMap
        End Get
        Set(ByVal value As ClassMap)
            Me._ClassMap = value
        End Set
    End Property

    Public Property DestinationAddress() As String
        Get
            Return Me._DestinationAddress
        End Get
        Set(ByVal value As String)
            Me._DestinationAddress = value
        End Set
    End Property

    Public Property SourceAddress() As String
        Get
            Return Me._SourceAddress
        End Get
        Set(ByVal value As String)
            Me._SourceAddress = value
        End Set
    End Property

    Public Property InputInterface() As String
        Get
            Return Me._InputInterface
        End Get
        Set(ByVal value As String)
            Me._InputInterface = value
        End Set
    End Property

    Public Property AccessList() As AccessList
        Get
            Return Me._AccessList
        End Get
        Set(ByVal value As AccessList)
            Me._AccessList = value
        End Set
    End Property

    Public Property FullCommand() As String
        Get
            Return Me._FullCommand
        End Get
        Set(ByVal value As String)
            Me._FullCommand = value
        End Set
    End Property

    Public Sub Copy(ByVal sO As [ClassMapMatchType]) Implements ICopy(Of ClassMapMatchType).Copy
        If sO Is Nothing Then
            Throw New ArgumentException("Cannot copy a null value.")
        End If
        Me.Protocol = sO.Protocol
        ' Copies into the existing ClassMap and AccessList instead of sharing the source's. A
        ' source whose ClassMap is Nothing raises the ArgumentException from ClassMap.Copy.
        Me.ClassMap.Copy(sO.ClassMap)
        Me.DestinationAddress = sO.DestinationAddress
        Me.SourceAddress = sO.SourceAddress
        Me.InputInterface = sO.InputInterface
        Me.AccessList.Copy(sO.AccessList)
        Me.FullCommand = sO.FullCommand

    End Sub

    ''' <summary>
    ''' Same index-wise copy as ClassMap.CopyList. Target items past the source count are removed.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As List(Of ClassMapMatchType), ByRef sourceList As List(Of ClassMapMatchType)) As Boolean
        ' Go through each item doing a copy operation and if extra items exist, add them
        Dim iCnt As Integer
        Dim targetCount As Integer = targetList.Count
        'in most cases the lists will be unequal, thus assign the one that's missing
        For iCnt = 0 To sourceList.Count - 1
            Dim newCMM As ClassMapMatchType
            If iCnt < targetCount Then
                newCMM = targetList(iCnt)
                newCMM.Copy(sourceList(iCnt))
            Else
                newCMM = New ClassMapMatchType
                newCMM.Copy(sourceList(iCnt))
                targetList.Add(newCMM)
            End If

        Next
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function


    Public Function Clone() As Object Implements ICloneable.Clone
        Dim NewObj As New ClassMapMatchType
        With NewObj
            .Protocol = Me.Protocol
            .DestinationAddress = Me.DestinationAddress
            .SourceAddress = Me.SourceAddress
            .InputInterface = Me.InputInterface
            .FullCommand = Me.FullCommand
            ' AccessList and ClassMap are cloned, not shared, so edits to the clone do not reach
            ' this object.
            .AccessList = CType(Me.AccessList.Clone, AccessList)
            .ClassMap = CType(Me.ClassMap.Clone, ClassMap)
        End With
        Clone = NewObj
    End Function

    ''' <summary>
    ''' Compares two lists as multisets using ClassMapMatchTypeEqualityComparer. Order is ignored,
    ''' but the number of times each match appears must agree.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As IList(Of ClassMapMatchType), ByVal listB As IList(Of ClassMapMatchType)) As Boolean
        ' This also covers both lists being Nothing.
        If Object.ReferenceEquals(listA, listB) Then
            Return True
        End If

        If listA Is Nothing AndAlso listB IsNot Nothing _
            OrElse listA IsNot Nothing AndAlso listB Is Nothing Then
            Return False
        End If

        If listA.Count <> listB.Count Then
            Return False
        End If
        ' storing value-pairs where the Key is the object instance, and the Value
        ' is the count of the instances
        Dim elementCounts As New Dictionary(Of ClassMapMatchType, Integer) _
            (New EqualityComparers.ClassMapMatchTypeEqualityComparer)
        ' put all the elements of the first array into the dictionary
        Dim elementCount As Integer
        For Each element As ClassMapMatchType In listA
            If elementCounts.TryGetValue(element, elementCount) Then
                elementCounts(element) = elementCount + 1
            Else
                elementCounts.Add(element, 1)
            End If
        Next element
        ' remove all the elements from the second array
        For Each element As ClassMapMatchType In listB
            ' For example, take A = {x, x, y} and B = {x, y, y}. The counts start at x:2 and y:1.
            ' B brings x to 1 and y to 0, and the second y then finds 0 and returns False.
            If elementCounts.TryGetValue(element, elementCount) Then
                If elementCount = 0 Then
                    'more elements in B than A
                    Return False
                Else
                    elementCounts(element) = elementCount - 1
                End If
            Else
                'element B not found in A
                Return False
            End If
        Next element
        ' With equal lengths and no early return, every count is already zero. This pass keeps the
        ' result correct even if the length check above changes.
        For Each n As Integer In elementCounts.Values
            If n <> 0 Then
                'not all elements in A were brought into B
                Return False
            End If
        Next
        Return True

    End Function

End Class
