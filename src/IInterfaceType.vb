' Contract giving a type label and a value-based comparison between interface-type objects.
Option Strict On
Option Explicit On

Public Interface IInterfaceType
    ReadOnly Property TypeName As String
    Function ValueEquals(ByVal obj As IInterfaceType) As Boolean
End Interface
