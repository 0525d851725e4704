' Stands for the loopback interface type behind IInterfaceType; it holds no state, so its TypeName
' is the fixed "Loopback" and equality depends only on the other object's type.
Imports System.Runtime.InteropServices
<Serializable()> _
<ComClass(Loopback.ClassId, Loopback.InterfaceId, Loopback.EventsId)> _
Public Class Loopback
    Implements IInterfaceType
#Region "ClassGUIDs"
    Public Const ClassId As String = "1a6ec06b-0cb0-4bbc-8115-239370bb43c8"
    Public Const InterfaceId As String = "18d18ee7-cfb3-4d4d-a154-367021c86315"
    Public Const EventsId As String = "e9e444b2-5003-4a54-b7ff-b80a6c43c416"
#End Region
#Region "Properties"
    Public ReadOnly Property TypeName() As String Implements IInterfaceType.TypeName
        Get
            Return "Loopback"
        End Get
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' Returns False for null and for any other IInterfaceType, even one whose TypeName also reads
    ''' "Loopback", because the TypeOf test comes first.
    ''' </summary>
    Public Function ValueEquals(ByVal obj As IInterfaceType) As Boolean Implements IInterfaceType.ValueEquals

        If obj Is Nothing Then Return False

        ' Every Loopback returns the same TypeName, so any two Loopback instances compare equal.
        If TypeOf (obj) Is Loopback Then
            If TypeName.Equals(obj.TypeName) Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region
End Class
