' Gives DynamicMap value equality. Equals returns True only when the name, transform set, both
' security-association lifetimes and ReverseRoute all agree. GetHashCode XORs the same five
' fields, with the transform set hashed by TransformSetEqualityComparer.
Namespace EqualityComparers

    Public Class DynamicMapEqualityComparer
        Implements IEqualityComparer(Of DynamicMap)

        Public Overloads Function Equals(ByVal x As DynamicMap, ByVal y As DynamicMap) As Boolean Implements IEqualityComparer(Of DynamicMap).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            ' A positive AndAlso chain stops at the first field that disagrees and falls through
            ' to False.
            If String.Equals(x.Name, y.Name) AndAlso x.TransformSet.ValueEquals(y.TransformSet) AndAlso x.SecAssocLifetimeSeconds.Equals(y.SecAssocLifetimeSeconds) AndAlso x.SecAssocLifetimeKB.Equals(y.SecAssocLifetimeKB) AndAlso x.ReverseRoute.Equals(y.ReverseRoute) Then
                Return True
            End If
            Return False
        End Function

        Public Overloads Function GetHashCode(ByVal obj As DynamicMap) As Integer Implements IEqualityComparer(Of DynamicMap).GetHashCode
            If obj Is Nothing Then Return 0
            Dim hash As Integer = 1
            Dim transformComparer As New TransformSetEqualityComparer()
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            ' A Nothing transform set is skipped. Otherwise its hash comes from
            ' TransformSetEqualityComparer.
            If obj.TransformSet IsNot Nothing Then hash = hash Xor transformComparer.GetHashCode(obj.TransformSet)
            ' Both lifetimes and ReverseRoute are hashed with no null test.
            hash = hash Xor obj.SecAssocLifetimeKB.GetHashCode()
            hash = hash Xor obj.SecAssocLifetimeSeconds.GetHashCode()
            hash = hash Xor obj.ReverseRoute.GetHashCode()
            Return hash
        End Function

    End Class

End Namespace
