''' <summary>
''' Represents the Ethernet interface type and is exposed to COM under fixed GUIDs. TypeName is the
''' constant "Ethernet". ValueEquals returns True only for another Ethernet instance whose TypeName
''' matches; Nothing or any other interface type gives False.
''' </summary>
<Serializable()> _
<ComClass(Ethernet.ClassId, Ethernet.InterfaceId, Ethernet.EventsId)> _
Public Class Ethernet
    Implements IInterfaceType

    Public Const ClassId As String = "b67c188e-51a9-479b-9499-7549e626d741"
    Public Const InterfaceId As String = "23f06947-dd65-4daf-9032-838801bd52cf"
    Public Const EventsId As String = "860e128e-a375-4a3a-ab26-c3a9907cf4f6"


    Public ReadOnly Property TypeName() As String Implements IInterfaceType.TypeName
        Get
            Return "Ethernet"
        End Get
    End Property


    Public Function ValueEquals(obj As IInterfaceType) As Boolean Implements IInterfaceType.ValueEquals

        If obj Is Nothing Then
            Return False
        End If

        If TypeOf obj Is Ethernet Then
            If Me.TypeName.Equals(obj.TypeName) Then
                Return True
            End If
        End If

        Return False
    End Function


End Class
