''' <summary>
''' Represents a serial interface type with no data of its own, offering only a fixed type name and
''' an equality test on runtime type and that name.
''' </summary>
<Serializable(), ComClass("e5c747d7-b94e-4bb0-8021-1d62ebd3ffc5", "8ebf2486-4ce4-4e22-af60-706b460de574", "d623045c-5f0b-41ba-ab05-ee19b58891e1")> _
Public Class Serial
    Implements IInterfaceType

    Public Const ClassId As String = "e5c747d7-b94e-4bb0-8021-1d62ebd3ffc5"
    Public Const InterfaceId As String = "8ebf2486-4ce4-4e22-af60-706b460de574"
    Public Const EventsId As String = "d623045c-5f0b-41ba-ab05-ee19b58891e1"

#Region "Properties"
    Public ReadOnly Property TypeName() As String Implements IInterfaceType.TypeName
        Get
            Return "Serial"
        End Get
    End Property
#End Region

    Public Function ValueEquals(ByVal obj As IInterfaceType) As Boolean Implements IInterfaceType.ValueEquals

        If obj Is Nothing Then Return False

        ' Any two Serial instances compare equal, as the class holds no fields; other interface
        ' types fail here.
        If TypeOf (obj) Is Serial Then
            If TypeName.Equals(obj.TypeName) Then
                Return True
            End If
        End If
        Return False
    End Function
End Class
