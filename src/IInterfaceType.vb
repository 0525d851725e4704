Option Strict On
Option Explicit On

Public Interface IInterfaceType
    ''' <summary>
    ''' Compares settings by value instead of by reference.
    ''' </summary>
    Function ValueEquals(ByVal obj As IInterfaceType) As Boolean
End Interface
