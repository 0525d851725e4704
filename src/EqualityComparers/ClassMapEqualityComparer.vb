' Gives ClassMap objects value equality. Equals checks the name, AnyOrAll, traffic type, Enabled
' and description, then passes the match lists to ClassMapMatchType.UnorderedEquals. GetHashCode
' XORs most of those fields with a match-list hash from ClassMapMatchTypeEqualityComparer.
Namespace EqualityComparers

    Public Class ClassMapEqualityComparer
        Implements IEqualityComparer(Of ClassMap)

        Public Overloads Function Equals(ByVal x As ClassMap, ByVal y As ClassMap) As Boolean Implements IEqualityComparer(Of ClassMap).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            If Not String.Equals(x.MapName, y.MapName) OrElse Not String.Equals(x.AnyOrAll, y.AnyOrAll) OrElse Not String.Equals(x.TrafficType, y.TrafficType) OrElse Not x.Enabled.Equals(y.Enabled) OrElse Not String.Equals(x.Description, y.Description) OrElse Not ClassMapMatchType.UnorderedEquals(x.MatchList, y.MatchList) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As ClassMap) As Integer Implements IEqualityComparer(Of ClassMap).GetHashCode
            ' Nothing hashes to 0. AnyOrAll is not hashed, so maps that differ only there share a
            ' hash while Equals still tells them apart.
            If obj Is Nothing Then Return 0
            Dim matchComparer As ClassMapMatchTypeEqualityComparer
            Dim hash As Integer = 1
            matchComparer = New ClassMapMatchTypeEqualityComparer()
            If obj.MapName IsNot Nothing Then hash = hash Xor obj.MapName.GetHashCode()
            If obj.TrafficType IsNot Nothing Then hash = hash Xor obj.TrafficType.GetHashCode()
            If obj.Description IsNot Nothing Then hash = hash Xor obj.Description.GetHashCode()
            hash = hash Xor obj.Enabled.GetHashCode()
            ' The list hash XORs each match's hash, so the order of matches does not change it.
            hash = hash Xor matchComparer.GetListHashCode(obj.MatchList)
            Return hash
        End Function

    End Class

End Namespace
