' Contract for emitting configuration command lines from items, finding an item's index in a list,
' and diffing a new list against an old one.
Option Strict On
Option Explicit On

Public Interface ICommandBuilder(Of t)
    Overloads Function Exists(ByVal thisList As List(Of t)) As Integer
    Overloads Function GetCommands(ByVal thisItem As t, ByVal thisList As List(Of t)) As ArrayList
    Overloads Function GetCommands(ByVal newList As List(Of t), ByVal oldList As List(Of t)) As ArrayList
    Overloads Function GetCommands(ByVal thisItem As t) As ArrayList
End Interface
