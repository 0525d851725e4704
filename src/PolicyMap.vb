Option Strict On
Option Explicit On
Imports BosonSerialization
Imports BosonSerialization.Xml
Imports System.Runtime.InteropServices
Imports SDMClasses.EqualityComparers

<Serializable(), Microsoft.VisualBasic.ComClass(PolicyMap.ClassId, PolicyMap.InterfaceId, PolicyMap.EventsId)> _
Public Class PolicyMap

    ''' <summary>
    ''' ComClass takes its GUIDs from these three values, which fix the COM identity
    ''' that registered clients rely on.
    ''' </summary>
    Public Const ClassId As String = "e9d820d9-75f8-42b0-93c1-0381e27393dc"
    Public Const InterfaceId As String = "3025db09-a930-425a-98f3-30edae914066"
    Public Const EventsId As String = "36238a52-9046-40a4-bf4f-9da0dcace959"

    Private PolicyNameObj As String = String.Empty
    Private PolicyTypeObj As String = String.Empty
    Private InterfaceNameObj As String = String.Empty
    Private IPAddressObj As String = String.Empty
    Private ClassMapListObj As New Generic.List(Of PolicyMapSubclass)

    Public Property PolicyName() As String
        Get
            Return PolicyNameObj
        End Get
        Set(ByVal value As String)
            PolicyNameObj = value
        End Set
    End Property
    Public Property PolicyType() As String
        Get
            Return PolicyTypeObj
        End Get
        Set(ByVal value As String)
            PolicyTypeObj = value
        End Set
    End Property
    Public Property InterfaceName() As String
        Get
            Return InterfaceNameObj
        End Get
        Set(ByVal value As String)
            InterfaceNameObj = value
        End Set
    End Property
    Public Property IPAddress() As String
        Get
            Return IPAddressObj
        End Get
        Set(ByVal value As String)
            IPAddressObj = value
        End Set
    End Property
    Public ReadOnly Property ClassMapList() As Generic.List(Of PolicyMapSubclass)
        Get
            Return ClassMapListObj
        End Get
    End Property

    ''' <summary>
    ''' Returns the index of the first policy with a matching name, or -1 when list is Nothing or no
    ''' name matches.
    ''' </summary>
    Shared Function GetPolicyByName(ByVal name As String, ByVal list As Generic.List(Of PolicyMap)) As Integer
        Dim i As Integer
        If list IsNot Nothing Then

            For Each thisPolicyMap As PolicyMap In list
                If name = thisPolicyMap.PolicyName Then
                    i = list.IndexOf(thisPolicyMap)
                    Return i
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Order-insensitive comparison that also counts duplicates. Item equality is whatever
    ''' PolicyMapEqualityComparer decides.
    ''' </summary>
    Shared Function UnorderedEquals(ByVal listA As System.Collections.Generic.IList(Of PolicyMap), _
           ByVal listB As System.Collections.Generic.IList(Of PolicyMap)) As Boolean
        Dim howManyA As Integer
        ' In case of reference to the same list or both references to Nothing:
        If Object.ReferenceEquals(listA, listB) Then Return True

        ' In case of references to two lists of different size:
        If listA Is Nothing OrElse listB Is Nothing Then Return False
        If Not listA.Count = listB.Count Then Return False

        ' This Dictionary will contain every string in listA as a key, and the 'number of references' 
        ' of this string in listA as the Value. This way we can avoid that a string appearing multiple times
        ' in list A makes two instances equal, whereas actually the instances in listB are different in content.
        Dim comparisonDictionary As New Dictionary(Of PolicyMap, Integer)(New EqualityComparers.PolicyMapEqualityComparer)

        For Each item As PolicyMap In listA
            If comparisonDictionary.TryGetValue(item, howManyA) Then
                comparisonDictionary(item) = howManyA + 1
            Else
                comparisonDictionary.Add(item, 1)
            End If
        Next

        ' Now we can compare the strings of listB to the ones in listA.
        For Each item As PolicyMap In listB

            ' When an item of listB is not an item of listA, or it appears more times in listB 
            ' than the number of times it appears in listA (howManyA < 0), or it appears less times in listB
            ' than the number of times it appears in listA (howManyA > 0), then return False (listB is different than listA).
            If comparisonDictionary.TryGetValue(item, howManyA) Then
                ' A count of zero means listB has more copies of this item than listA. Example: A
                ' = {x, x, y} and B = {x, y, y} give counts x=2, y=1. The second y then finds 0
                ' and returns False. Counts never go below zero.
                If howManyA = 0 Then Return False
                comparisonDictionary(item) = howManyA - 1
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
    ''' Me's four string properties must not be Nothing, because Equals is called on them. They
    ''' start as String.Empty. Class maps are compared regardless of order.
    ''' </summary>
    Public Overloads Function ValueEquals(ByVal obj As PolicyMap) As Boolean
        If obj Is Nothing Then
            Return False
        End If

        If Not PolicyName.Equals(obj.PolicyName) OrElse _
            Not InterfaceName.Equals(obj.InterfaceName) OrElse _
            Not IPAddress.Equals(obj.IPAddress) OrElse _
            Not PolicyType.Equals(obj.PolicyType) OrElse _
            Not PolicyMapSubclass.UnorderedEquals(ClassMapList, obj.ClassMapList) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' thisClassMap is a serialized PolicyMapSubclass. The object is added only when its runtime
    ''' type name is exactly PolicyMapSubclass. Anything else is dropped without an error.
    ''' </summary>
    Public Sub AddClassMapList(ByVal thisClassMap As String)
        Dim Serializer As New BosonSerialization.Serializer
        Dim thisPMS As New PolicyMapSubclass
        Dim objPMS As Object = Serializer.DeserializeObject(thisClassMap)
        ' The new instance only supplies the type name, so an object of a derived type also fails
        ' this test.
        If thisPMS.GetType.ToString = objPMS.GetType.ToString Then
            thisPMS = CType(objPMS, PolicyMapSubclass)
            ClassMapListObj.Add(thisPMS)
        End If
    End Sub
End Class
