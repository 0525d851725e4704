Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports SDMClasses.EqualityComparers

<ComClass(PolicyMapSubclass.ClassId, PolicyMapSubclass.InterfaceId, PolicyMapSubclass.EventsId)> _
<Serializable()> Public Class PolicyMapSubclass
    Implements ICopy(Of PolicyMapSubclass)

    ''' <summary>
    ''' ComClass takes its GUIDs from these three values, which fix the COM identity
    ''' that registered clients rely on.
    ''' </summary>
    Public Const ClassId As String = "85f6f413-b3b4-434e-9111-2439add1835e"
    Public Const InterfaceId As String = "0bacc7fd-df9b-4286-978e-a1330c4cceeb"
    Public Const EventsId As String = "dd9b3791-9242-4119-b12d-5bdd337c072c"

    ''' <summary>
    ''' This instance is kept across Copy, which copies into it instead of replacing it.
    ''' </summary>
    Private ClassMapObj As New ClassMap
    Private QueuingObj As String
    Private PercentObj As Integer
    Private RemainingPercentObj As Integer
    Private DSCPObj As String

    Public Property ClassMap() As ClassMap
        Get
            Return ClassMapObj
        End Get
        Set(ByVal value As ClassMap)
            ClassMapObj = value
        End Set
    End Property
    Property Queuing() As String
        Get
            Queuing = QueuingObj
        End Get
        Set(ByVal value As String)
            QueuingObj = value
        End Set
    End Property
    Property Percent() As Integer
        Get
            Percent = PercentObj
        End Get
        Set(ByVal value As Integer)
            PercentObj = value
        End Set
    End Property
    Property RemainingPercent() As Integer
        Get
            RemainingPercent = RemainingPercentObj
        End Get
        Set(ByVal value As Integer)
            RemainingPercentObj = value
        End Set
    End Property
    Property DSCP() As String
        Get
            DSCP = DSCPObj
        End Get
        Set(ByVal value As String)
            DSCPObj = value
        End Set
    End Property

    Public Sub Copy(ByVal sO As PolicyMapSubclass) Implements ICopy(Of PolicyMapSubclass).Copy
        'Error: System.ArgumentNullException: Value cannot be null.
        If Not sO Is Nothing Then
            ' Copies into Me's existing ClassMap object rather than assigning sO's reference.
            ' Me.ClassMap must not be Nothing.
            Me.ClassMap.Copy(sO.ClassMap)
            Me.Queuing = sO.Queuing
            Me.Percent = sO.Percent
            Me.RemainingPercent = sO.RemainingPercent
            Me.DSCP = sO.DSCP
        Else
            Throw New ArgumentNullException("Cannot copy a null value.")
        End If
    End Sub

    ''' <summary>
    ''' Overwrites target items position by position and appends new ones for extra source items.
    ''' Target items past the source count are removed. Example: a target of 3 and a source of
    ''' 2 overwrite the first two and drop the third. A Nothing source element makes Copy throw.
    ''' </summary>
    Public Shared Function CopyList(ByRef targetList As Generic.List(Of PolicyMapSubclass), ByRef sourceList As Generic.List(Of PolicyMapSubclass)) As Boolean
        Dim target As PolicyMapSubclass
        Dim indx As Integer
        Dim targetListCount As Integer = targetList.Count()

        For indx = 0 To sourceList.Count - 1
            If targetListCount >= indx + 1 Then
                target = targetList.Item(indx)
                target.Copy(sourceList.Item(indx))
            Else
                target = New PolicyMapSubclass()
                target.Copy(sourceList.Item(indx))
                targetList.Add(target)
            End If
        Next
        If targetList.Count > sourceList.Count Then targetList.RemoveRange(sourceList.Count, targetList.Count - sourceList.Count)
        Return True
    End Function

    ''' <summary>
    ''' Same counting comparison as PolicyMap.UnorderedEquals, with equality decided by
    ''' PolicyMapSubclassEqualityComparer. Nothing elements throw ArgumentNullException.
    ''' </summary>
    Shared Function UnorderedEquals(ByVal listA As System.Collections.Generic.IList(Of PolicyMapSubclass), _
           ByVal listB As System.Collections.Generic.IList(Of PolicyMapSubclass)) As Boolean
        Dim howManyA As Integer
        ' In case of reference to the same list or both references to Nothing:
        If Object.ReferenceEquals(listA, listB) Then Return True

        ' In case of references to two lists of different size:
        If listA Is Nothing OrElse listB Is Nothing Then Return False
        If Not listA.Count = listB.Count Then Return False

        ' This Dictionary will contain every string in listA as a key, and the 'number of references' 
        ' of this string in listA as the Value. This way we can avoid that a string appearing multiple times
        ' in list A makes two instances equal, whereas actually the instances in listB are different in content.
        Dim comparisonDictionary As New Dictionary(Of PolicyMapSubclass, Integer)(New EqualityComparers.PolicyMapSubclassEqualityComparer)

        For Each item As PolicyMapSubclass In listA
            If comparisonDictionary.TryGetValue(item, howManyA) Then
                comparisonDictionary(item) = howManyA + 1
            Else
                comparisonDictionary.Add(item, 1)
            End If
        Next

        ' Now we can compare the strings of listB to the ones in listA.
        For Each item As PolicyMapSubclass In listB

            ' When an item of listB is not an item of listA, or it appears more times in listB 
            ' than the number of times it appears in listA (howManyA < 0), or it appears less times in listB
            ' than the number of times it appears in listA (howManyA > 0), then return False (listB is different than listA).
            If comparisonDictionary.TryGetValue(item, howManyA) Then
                ' A count of zero means listB holds more copies of this item than listA. Example:
                ' A = {p, q} and B = {p, p} fail on the second p.
                If howManyA = 0 Then Return False
                comparisonDictionary(item) -= 1
            Else : Return False

            End If
        Next

        ' None of the conditions in the loop were met (return False), 
        ' then listB must be identical to listA (return True).
        For Each count As Integer In comparisonDictionary.Values
            If count <> 0 Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' The shared String.Equals treats two Nothing values as equal, so unset Queuing or DSCP values
    ''' do not throw. Me.ClassMap must not be Nothing.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As PolicyMapSubclass) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If Not Me.ClassMap.ValueEquals(obj.ClassMap) OrElse _
            Not String.Equals(Me.Queuing, obj.Queuing) OrElse _
            Not Me.Percent.Equals(obj.Percent) OrElse _
            Not Me.RemainingPercent.Equals(obj.RemainingPercent) OrElse _
            Not String.Equals(Me.DSCP, obj.DSCP) Then
            Return False
        Else
            Return True
        End If

    End Function
End Class
