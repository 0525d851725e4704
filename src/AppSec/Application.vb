' Application holds one application's settings: a checked flag, name, alert, audit, timeout,
' options, action and description. The class is serializable and exposed to COM. Clone copies all
' eight properties into a new instance, and CopyApps uses Clone to refill a list with independent
' copies. removeDuplicates and UnorderedEquals decide which items match through
' ApplicationEqualityComparer, while ValueEquals compares every property directly. CompareTo
' orders instances by Name alone.
Option Strict On

Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports SDMClasses.EqualityComparers

Namespace AppSec
    ''' <summary>
    ''' COM-visible entry. ComClass gives it its GUID from classId.
    ''' </summary>
    <Serializable()> _
    <ComClass(Application.classId, Application.interfaceId, Application.eventId)> _
    Public Class Application
        Implements ICloneable, IComparable(Of Application)

#Region "ComGuids"
        'These Guids are usedf for COM registration
        Public Const classId As String = "067A313D-D389-49b5-9C91-04FF78881EA3"
        Public Const eventId As String = "86C9B2BE-D82C-4414-BBF3-F576CD421EB5"
        Public Const interfaceId As String = "B9E4B8E4-0BE8-4a62-AE39-DF331543ADE9"
#End Region

#Region "Private Variables"
        Private _IsChecked As Boolean
        ''' <summary>
        ''' The string fields start as String.Empty, so Name.CompareTo and the binding-list
        ''' comparers work on a freshly constructed instance. A setter can still store Nothing.
        ''' </summary>
        Private _Name As String = String.Empty
        Private _Alert As String = String.Empty
        Private _Audit As String = String.Empty
        Private _Timeout As Integer
        Private _Options As String = String.Empty
        Private _Action As String = String.Empty
        Private _Description As String = String.Empty
#End Region

#Region "Public Properties"
        Public Property IsChecked() As Boolean
            Get
                Return _IsChecked
            End Get
            Set(ByVal value As Boolean)
                _IsChecked = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Alert() As String
            Get
                Return _Alert
            End Get
            Set(ByVal value As String)
                _Alert = value
            End Set
        End Property

        Public Property Audit() As String
            Get
                Return _Audit
            End Get
            Set(ByVal value As String)
                _Audit = value
            End Set
        End Property

        Public Property Timeout() As Integer
            Get
                Return _Timeout
            End Get
            Set(ByVal value As Integer)
                _Timeout = value
            End Set
        End Property

        Public Property Options() As String
            Get
                Return _Options
            End Get
            Set(ByVal value As String)
                _Options = value
            End Set
        End Property

        Public Property Action() As String
            Get
                Return _Action
            End Get
            Set(ByVal value As String)
                _Action = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
#End Region

#Region "ICloneable Interface implementation"
        ''' <summary>
        ''' Builds a new instance and copies all eight properties. Strings are immutable, so sharing
        ''' their references gives a copy that changes to this object can't affect.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim thatApp As New Application

            thatApp.IsChecked = Me.IsChecked
            thatApp.Name() = Me.Name()
            thatApp.Alert() = Me.Alert()
            thatApp.Audit() = Me.Audit()
            thatApp.Timeout() = Me.Timeout()
            thatApp.Options() = Me.Options()
            thatApp.Action() = Me.Action()
            thatApp.Description() = Me.Description()

            Return thatApp
        End Function
#End Region

#Region "IComparable(Of Application) interface implementation"
        ''' <summary>
        ''' Only Name is compared, so two instances with equal names return 0 even when ValueEquals
        ''' is False. String.CompareTo uses the current culture's ordering.
        ''' </summary>
        Public Function CompareTo(ByVal other As Application) As Integer Implements System.IComparable(Of Application).CompareTo
            Return Me.Name.CompareTo(other.Name)
        End Function
#End Region

#Region "Helper Methods"
        ''' <summary>
        ''' Replaces the contents of origApp with clones of appList's items, in the same order, so
        ''' later edits to items in one list don't show in the other. If both arguments are the same
        ''' list, Clear empties it before the loop runs, and it ends empty.
        ''' </summary>
        Public Shared Sub CopyApps(ByRef origApp As List(Of Application), ByVal appList As List(Of Application))
            If origApp Is Nothing OrElse appList Is Nothing Then
                Throw New ArgumentNullException("Cannot copy a null list.")
            End If

            ' Clearing first makes the result hold only the copies, not old entries followed by
            ' copies.
            origApp.Clear()

            Dim src, dest As Application

            For Each src In appList
                dest = CType(src.Clone(), Application)
                origApp.Add(dest)
            Next
        End Sub

        ''' <summary>
        ''' Returns a new list that keeps the first occurrence of each item, as judged by
        ''' ApplicationEqualityComparer, in input order. The input list itself is not changed. For
        ''' example, [A, B, A2] with A2 equal to A gives [A, B]. The returned items are the same
        ''' instances, not clones.
        ''' </summary>
        Public Shared Function removeDuplicates(ByRef list As List(Of Application)) As List(Of Application)
            If list Is Nothing Then
                Throw New ArgumentNullException("Cannot locate or remove items from a null list.")
            End If

            ' The comparer, not reference identity, decides which Applications count as the same
            ' dictionary key.
            Dim appDictionary As New Dictionary(Of Application, Integer)(New ApplicationEqualityComparer())
            Dim newList As New List(Of Application)

            For Each currApp As Application In list
                If Not appDictionary.ContainsKey(currApp) Then
                    'Add new entry to the dictionary if the app doesn't already have one.
                    appDictionary.Add(currApp, 1)
                    newList.Add(currApp)
                Else
                    If appDictionary.ContainsKey(currApp) Then
                        'Increment the value associated to the app key in the appDictionary.
                        appDictionary(currApp) += 1
                    End If
                End If
            Next

            Return newList
        End Function

        ''' <summary>
        ''' Multiset equality: True when both lists hold the same items with the same number of
        ''' repeats, in any order. Items match through ApplicationEqualityComparer.
        ''' </summary>
        Public Shared Function UnorderedEquals(ByVal listA As IList(Of Application), ByVal listB As IList(Of Application)) As Boolean
            ' Covers the same list passed twice and both arguments being Nothing.
            If ReferenceEquals(listA, listB) Then
                Return True
            End If

            If listA Is Nothing OrElse listB Is Nothing Then
                Return False
            End If

            ' Lists of different lengths can't match, so the dictionary work is skipped.
            If listA.Count <> listB.Count Then
                Return False
            End If

            'Catalogue the contents of the list as elements are read.
            Dim appDictionary As New Dictionary(Of Application, Integer)(New ApplicationEqualityComparer())
            For Each app As Application In listA
                Dim currCount As Integer
                ' Example: listA = [a, b, a] gives counts a=2 and b=1. Then listB = [b, a, a]
                ' brings both counts down to 0, and the result is True.
                If appDictionary.TryGetValue(app, currCount) Then
                    appDictionary(app) = currCount + 1
                Else
                    appDictionary.Add(app, 1)
                End If
            Next

            'Decrement the ocurrence count for each element read.
            For Each app As Application In listB
                Dim currCount As Integer
                If appDictionary.TryGetValue(app, currCount) Then
                    ' A zero count means listB holds more copies of this item than listA. For
                    ' example, listB = [a, b, b] against a=2, b=1 fails on the second b.
                    If currCount = 0 Then
                        Return False
                    Else
                        appDictionary(app) = currCount - 1
                    End If
                Else
                    ' The item never appeared in listA.
                    Return False
                End If
            Next

            'After being depleted through the matching algorithm,
            'any Integer value in the dictionary will be zero.
            For Each intValue As Integer In appDictionary.Values
                If intValue <> 0 Then
                    Return False
                End If
            Next

            Return True
        End Function

        'version of equals() that implements value equality instead of reference equality.
        Public Function ValueEquals(ByVal obj As Application) As Boolean
            'Ensure that 'obj' is a non-null Application object
            If obj Is Nothing Then
                Return False
            End If

            'Compare all relevant properties for equality instead of comparing references.
            If Not (String.Equals(Me.Action, obj.Action) AndAlso String.Equals(Me.Alert, obj.Alert) AndAlso _
                  String.Equals(Me.Audit, obj.Audit) AndAlso String.Equals(Me.Description, obj.Description) AndAlso _
                  Me.IsChecked.Equals(obj.IsChecked) AndAlso String.Equals(Me.Name, obj.Name) AndAlso _
                  String.Equals(Me.Options, obj.Options) AndAlso Me.Timeout.Equals(obj.Timeout)) Then
                ' Unlike the comparer-based helpers, this compares all eight properties field by
                ' field. Shared String.Equals treats two Nothing strings as equal and Nothing as
                ' unequal to String.Empty.
                Return False
            Else
                Return True
            End If
        End Function
#End Region

    End Class

End Namespace
