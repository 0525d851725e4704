' Gives crypto dynamic map entries value equality. Equals compares Name, Sequence, IsakmpAuth and
' ClientConfiguration, then defers DynamicMapName to its ValueEquals. GetHashCode XORs the same
' five fields, hashing DynamicMapName through DynamicMapEqualityComparer.
Namespace EqualityComparers

    Public Class CryptoDynamicMapEqualityComparer
        Implements IEqualityComparer(Of CryptoDynamicMap)

        Public Overloads Function Equals(ByVal x As CryptoDynamicMap, ByVal y As CryptoDynamicMap) As Boolean Implements IEqualityComparer(Of CryptoDynamicMap).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            ' The OrElse chain stops at the first field that differs.
            If Not String.Equals(x.Name, y.Name) OrElse Not x.Sequence.Equals(y.Sequence) OrElse Not String.Equals(x.IsakmpAuth, y.IsakmpAuth) OrElse Not String.Equals(x.ClientConfiguration, y.ClientConfiguration) OrElse Not x.DynamicMapName.ValueEquals(y.DynamicMapName) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As CryptoDynamicMap) As Integer Implements IEqualityComparer(Of CryptoDynamicMap).GetHashCode
            If obj Is Nothing Then Return 0
            Dim dynamicComparer As DynamicMapEqualityComparer
            Dim hash As Integer = 1
            dynamicComparer = New DynamicMapEqualityComparer()
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.IsakmpAuth IsNot Nothing Then hash = hash Xor obj.IsakmpAuth.GetHashCode()
            If obj.ClientConfiguration IsNot Nothing Then hash = hash Xor obj.ClientConfiguration.GetHashCode()
            ' DynamicMapName holds a DynamicMap, not a string, so its hash comes from that type's
            ' comparer. Nothing is skipped.
            If obj.DynamicMapName IsNot Nothing Then hash = hash Xor dynamicComparer.GetHashCode(obj.DynamicMapName)
            ' Sequence is hashed with no null test.
            hash = hash Xor obj.Sequence.GetHashCode()
            Return hash
        End Function

    End Class

End Namespace
