''' <summary>
''' Represents the FastEthernet interface type and is exposed to COM under fixed GUIDs. TypeName is
''' the constant "FastEthernet". ValueEquals returns True only for another FastEthernet instance
''' whose TypeName matches; Nothing or any other interface type gives False.
''' </summary>
<Serializable()> _
<ComClass(FastEthernet.ClassId, FastEthernet.InterfaceId, FastEthernet.EventsId)> _
Public Class FastEthernet
    Implements IInterfaceType

    Public Const ClassId As String = "b9ed2455-e7ab-4398-8f11-4a6ce53dc2f2"
    Public Const InterfaceId As String = "2d83ff07-64fd-48a0-8c36-baac922799d0"
    Public Const EventsId As String = "1646a5e6-085c-484f-bfe8-36ff8cd53f78"


    Public ReadOnly Property TypeName() As String Implements IInterfaceType.TypeName
        Get
            Return "FastEthernet"
        End Get

    End Property


    Public Function ValueEquals(obj As IInterfaceType) As Boolean Implements IInterfaceType.ValueEquals
        If obj Is Nothing Then
            Return False
        End If

        If TypeOf obj Is FastEthernet Then
            If Me.TypeName.Equals(obj.TypeName) Then
                Return True
            End If
        End If
        Return False
    End Function
End Class
