''' <summary>
''' Holds a named map entry made of a transform set, two security-association lifetimes (seconds and
''' KB) and a reverse-route flag. Copy overwrites this instance in place and writes into its
''' existing TransformSet. Clone builds a new map with a cloned TransformSet. ValueEquals compares
''' all five values, and the shared UnorderedEquals compares two lists as multisets through
''' DynamicMapEqualityComparer.
''' </summary>
<ComClass("7d5baf79-3570-4f77-aa6a-93da8b731c02", "5c35ef13-c1b2-4b85-a854-9871c933773a", _
 "97b6fa66-0756-4204-84df-56b41ae5a870")> _
<Serializable()> _
Public Class DynamicMap
    Implements ICopy(Of DynamicMap)

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "7d5baf79-3570-4f77-aa6a-93da8b731c02"
    Public Const InterfaceId As String = "5c35ef13-c1b2-4b85-a854-9871c933773a"
    Public Const EventsId As String = "97b6fa66-0756-4204-84df-56b41ae5a870"
#End Region

    'This class may throw the following exceptions: InvalidCastException, ArgumentException.
    Public Sub New()
        ' Name starts empty rather than Nothing, so ValueEquals can call Name.Equals on a freshly
        ' built map.
        _Name = String.Empty
        ' Copy writes into this object instead of replacing it, so a TransformSet must exist from
        ' construction.
        _TransformSet = New TransformSet
    End Sub

    Private _Name As String
    Private _TransformSet As TransformSet
    Private _SecAssocLifetimeSeconds As Integer
    Private _SecAssocLifetimeKB As Integer
    Private _ReverseRoute As Boolean

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    Public Property TransformSet() As TransformSet
        Get
            Return _TransformSet
        End Get
        Set(ByVal Value As TransformSet)
            _TransformSet = Value
        End Set
    End Property
    Public Property SecAssocLifetimeSeconds() As Integer
        Get
            Return _SecAssocLifetimeSeconds
        End Get
        Set(ByVal Value As Integer)
            _SecAssocLifetimeSeconds = Value
        End Set
    End Property
    Public Property SecAssocLifetimeKB() As Integer
        Get
            Return _SecAssocLifetimeKB
        End Get
        Set(ByVal Value As Integer)
            _SecAssocLifetimeKB = Value
        End Set
    End Property
    Public Property ReverseRoute() As Boolean
        Get
            Return _ReverseRoute
        End Get
        Set(ByVal Value As Boolean)
            _ReverseRoute = Value
        End Set
    End Property


#Region "Copy"

    Public Sub Copy(ByVal sO As DynamicMap) Implements ICopy(Of DynamicMap).Copy
        ' A null source is rejected before any field is touched, so a failed call leaves this map
        ' unchanged.
        If sO Is Nothing Then Throw New ArgumentException("Cannot copy a null value.")
        Name = sO.Name
        ' This copies into the existing TransformSet object rather than assigning sO's reference.
        ' This map's TransformSet must not be Nothing.
        Me.TransformSet.Copy(sO.TransformSet)
        SecAssocLifetimeSeconds = sO.SecAssocLifetimeSeconds
        SecAssocLifetimeKB = sO.SecAssocLifetimeKB
        ReverseRoute = sO.ReverseRoute
    End Sub

    Public Function Clone() As DynamicMap
        Dim newMap As New DynamicMap
        With newMap
            .Name = Me.Name
            ' The TransformSet made by the constructor is replaced by a clone of this map's set.
            .TransformSet = DirectCast(Me.TransformSet.Clone, TransformSet)
            .SecAssocLifetimeKB = Me.SecAssocLifetimeKB
            .SecAssocLifetimeSeconds = Me.SecAssocLifetimeSeconds
            .ReverseRoute = Me.ReverseRoute
        End With
        Return newMap
    End Function

#End Region

#Region "List control"

    ''' <summary>
    ''' Equal when both lists hold the same maps with the same multiplicities, in any order. For A =
    ''' [x, x, y] and B = [x, y, y], the counts are x:2 and y:1. The second y in B finds a count of
    ''' 0, so the result is False.
    ''' </summary>
    Public Shared Function UnorderedEquals(ByVal listA As IList(Of DynamicMap), ByVal listB As IList(Of DynamicMap)) As Boolean
        ' The same reference, including both being Nothing, is equal.
        If listA Is listB Then Return True
        If listA Is Nothing OrElse listB Is Nothing Then Return False
        If listA.Count <> listB.Count Then Return False

        ' Keys are matched through DynamicMapEqualityComparer, so separate instances it considers
        ' equal share one count.
        Dim countA As New Dictionary(Of DynamicMap, Integer)(New EqualityComparers.DynamicMapEqualityComparer)
        For Each item As DynamicMap In listA
            Dim value As Integer
            If countA.TryGetValue(item, value) Then
                countA(item) = value + 1
            Else
                countA.Add(item, 1)
            End If
        Next

        For Each item As DynamicMap In listB
            Dim value As Integer
            If countA.TryGetValue(item, value) Then
                ' A count of 0 means listB holds more copies of this map than listA.
                If value = 0 Then Return False
                countA(item) = value - 1
            Else
                Return False
            End If
        Next

        ' With equal Counts and no early exit, the counts already balance. This pass confirms that
        ' no key kept a positive count.
        For Each count As Integer In countA.Values
            If count <> 0 Then Return False
        Next

        Return True
    End Function

    Public Function ValueEquals(ByVal obj As DynamicMap) As Boolean
        If obj Is Nothing Then Return False
        ' Name.Equals is case-sensitive. This map's Name must not be Nothing, while a Nothing
        ' obj.Name simply gives False.
        If Me.Name.Equals(obj.Name) AndAlso Me.TransformSet.ValueEquals(obj.TransformSet) Then
            If Me.SecAssocLifetimeSeconds.Equals(obj.SecAssocLifetimeSeconds) Then
                If Me.SecAssocLifetimeKB.Equals(obj.SecAssocLifetimeKB) Then
                    If Me.ReverseRoute.Equals(obj.ReverseRoute) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

#End Region

End Class
