' Gives AppSec.Application entries value equality. Equals compares the action, alert, audit,
' description, name and options strings plus IsChecked and Timeout. GetHashCode XORs those same
' eight fields together, starting from 1. GetListHashCode extends the hash to a whole list of
' applications by XORing the item hashes.
Namespace EqualityComparers

    Public Class ApplicationEqualityComparer
        Implements IEqualityComparer(Of AppSec.Application)

        Public Overloads Function Equals(ByVal x As AppSec.Application, ByVal y As AppSec.Application) As Boolean Implements IEqualityComparer(Of AppSec.Application).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            ' Two Nothings have already returned True through ReferenceEquals, so a single Nothing
            ' means unequal.
            If x Is Nothing OrElse y Is Nothing Then Return False
            If Not String.Equals(x.Action, y.Action) OrElse Not String.Equals(x.Alert, y.Alert) OrElse Not String.Equals(x.Audit, y.Audit) OrElse Not String.Equals(x.Description, y.Description) OrElse Not x.IsChecked.Equals(y.IsChecked) OrElse Not String.Equals(x.Name, y.Name) OrElse Not String.Equals(x.Options, y.Options) OrElse Not x.Timeout.Equals(y.Timeout) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As AppSec.Application) As Integer Implements IEqualityComparer(Of AppSec.Application).GetHashCode
            ' Nothing hashes to 0. Null strings are skipped, while IsChecked and Timeout are
            ' hashed with no null test.
            If obj Is Nothing Then Return 0
            Dim hash As Integer = 1
            If obj.Action IsNot Nothing Then hash = hash Xor obj.Action.GetHashCode()
            If obj.Alert IsNot Nothing Then hash = hash Xor obj.Alert.GetHashCode()
            If obj.Audit IsNot Nothing Then hash = hash Xor obj.Audit.GetHashCode()
            If obj.Description IsNot Nothing Then hash = hash Xor obj.Description.GetHashCode()
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.Options IsNot Nothing Then hash = hash Xor obj.Options.GetHashCode()
            hash = hash Xor obj.IsChecked.GetHashCode()
            hash = hash Xor obj.Timeout.GetHashCode()
            Return hash
        End Function

        ''' <summary>
        ''' The XOR fold gives the same result in any list order. A Nothing list yields 0, an empty
        ''' list yields 1, and a pair of identical items cancels back to 1.
        ''' </summary>
        Public Function GetListHashCode(ByVal list As IList(Of AppSec.Application)) As Integer
            If list Is Nothing Then Return 0
            Dim hash As Integer = 1
            For Each item As AppSec.Application In list
                hash = hash Xor GetHashCode(item)
            Next
            Return hash
        End Function

    End Class

End Namespace
