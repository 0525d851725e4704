' ApplicationBindingList is a BindingList of Application that bound controls can sort by Name or
' Description. ApplySortCore records the requested property and direction and sorts the backing
' list in place with a comparison delegate. It then sets the sorted flag and raises a Reset
' change. IsSortedCore and SortDirectionCore read that recorded state back to the control, and
' RemoveSortCore clears it. Copy appends items from another list.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel

Namespace AppSec
    <Serializable()> _
    Public Class ApplicationBindingList
        Inherits BindingList(Of Application)

#Region "ComGuids"
        'These Guids are usedf for COM registration
        Public Const classId As String = "36BAF3D9-15BA-4edf-9DD8-3DAD591BF80F"
        Public Const interfaceId As String = "E6A3756B-E6BF-4855-AA7B-464A6AF076A3"
        Public Const eventId As String = "675F5730-A085-4593-ABDC-072C662664B9"
#End Region

#Region "Private Variables"
        ''' <summary>
        ''' These fields hold the last sort request for the Core properties to report.
        ''' </summary>
        Private m_direction As ListSortDirection
        Private m_isSorted As Boolean
        Private m_property As PropertyDescriptor
#End Region

#Region "Overriden properties"
        Protected Overrides ReadOnly Property IsSortedCore() As Boolean
            Get
                Return m_isSorted
            End Get
        End Property

        Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
            Get
                Return m_direction
            End Get
        End Property

        Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
            Get
                Return True  'allows sorting
            End Get
        End Property
#End Region

#Region "Sorting and comparison methods."
        Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, _
                                              ByVal direction As ListSortDirection)
            m_direction = direction
            m_property = prop

            ' The cast relies on Items being a List(Of Application), which lets Sort reorder the
            ' backing store directly rather than going through Add and Remove.
            Dim items As List(Of Application) = _
                CType(Me.Items, List(Of Application))

            'Name Property
            If m_direction = ListSortDirection.Ascending AndAlso _
               Me.m_property.Name = "Name" Then
                items.Sort(AddressOf Me.nameAscendingSort)
                Me.m_isSorted = True
            ElseIf m_direction = ListSortDirection.Descending AndAlso _
                   Me.m_property.Name = "Name" Then
                items.Sort(AddressOf Me.nameDescendingSort)
                Me.m_isSorted = True

                'Description property
            ElseIf m_direction = ListSortDirection.Ascending AndAlso _
                   Me.m_property.Name = "Description" Then
                items.Sort(AddressOf Me.descriptionAscendingSort)
                Me.m_isSorted = True
            ElseIf m_direction = ListSortDirection.Descending AndAlso _
                   Me.m_property.Name = "Description" Then
                items.Sort(AddressOf Me.descriptionDescendingSort)
                Me.m_isSorted = True
            Else
                Me.m_isSorted = False
            End If
            ' Tells bound grids that the items were reordered.
            Me.OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
        End Sub

        Private Function nameAscendingSort(ByVal obj1 As Application, _
                                   ByVal obj2 As Application) As Integer

            Return obj1.Name.CompareTo(obj2.Name)
        End Function

        Private Function nameDescendingSort(ByVal obj1 As Application, ByVal obj2 As Application) As Integer
            ' Negating the ascending result reverses the order. List.Sort is not stable, so items
            ' with equal names may change their relative order on each sort.
            Return nameAscendingSort(obj1, obj2) * -1
        End Function

        Private Function descriptionAscendingSort(ByVal obj1 As Application, ByVal obj2 As Application) As Integer
            Return obj1.Description.CompareTo(obj2.Description)
        End Function

        Private Function descriptionDescendingSort(ByVal obj1 As Application, ByVal obj2 As Application) As Integer
            Return descriptionAscendingSort(obj1, obj2) * -1
        End Function

        ''' <summary>
        ''' Only the sort state is cleared. Items keep their current order, and no ListChanged event
        ''' is raised here.
        ''' </summary>
        Protected Overrides Sub RemoveSortCore()
            Me.m_isSorted = False
            Me.m_property = Nothing
        End Sub
#End Region

#Region "Helper methods."
        ''' <summary>
        ''' Appends each item after the existing ones, as the same instances rather than clones.
        ''' Each Add raises its own ListChanged.
        ''' </summary>
        Public Sub Copy(ByVal collection As IList(Of Application))
            Try
                For Each app As Application In collection
                    Me.Add(app)
                Next
            Catch ex As Exception
                ' Any failure, including a Nothing collection, is rethrown as a plain Exception
                ' that carries only the message. Items added before the failure stay in the list.
                Throw New Exception("Collection copy has failed: " + ex.Message)
            End Try
        End Sub
#End Region

    End Class
End Namespace
