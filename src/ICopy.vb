' Contract for overwriting an object's state from another same-typed instance.
Option Strict On
Option Explicit On

Public Interface ICopy(Of t)
    Sub Copy(ByVal sourceObject As t)
End Interface
