Namespace EqualityComparers

    ''' <summary>
    ''' Equal when Name, Description, Peer, Sequence, TheInterface and Type match and TransformSet,
    ''' MatchAddress and IKEPolicy pass ValueEquals.
    ''' </summary>
    Public Class CryptoStaticMapEqualityComparer
        Implements IEqualityComparer(Of CryptoStaticMap)

        ''' <summary>
        ''' Lets CryptoStaticMap entries be matched by content in hash-based collections and
        ''' lookups. Equals returns True for the same reference, False when only one side is
        ''' Nothing, and otherwise requires every listed field to agree. GetHashCode folds the same
        ''' fields together with XOR, so the order in which fields are mixed does not change the
        ''' result.
        ''' </summary>
        Public Overloads Function Equals(ByVal x As CryptoStaticMap, ByVal y As CryptoStaticMap) As Boolean Implements IEqualityComparer(Of CryptoStaticMap).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            ' The shared String.Equals treats two Nothing strings as equal, so a field left empty
            ' on both maps does not cause a mismatch.
            If Not String.Equals(x.Name, y.Name) OrElse Not String.Equals(x.Description, y.Description) OrElse Not String.Equals(x.Peer, y.Peer) OrElse Not x.Sequence.Equals(y.Sequence) OrElse Not String.Equals(x.TheInterface, y.TheInterface) OrElse Not String.Equals(x.Type, y.Type) OrElse Not x.TransformSet.ValueEquals(y.TransformSet) OrElse Not x.MatchAddress.ValueEquals(y.MatchAddress) OrElse Not x.IKEPolicy.ValueEquals(y.IKEPolicy) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As CryptoStaticMap) As Integer Implements IEqualityComparer(Of CryptoStaticMap).GetHashCode
            ' Nothing hashes to 0. Any other map starts from 1, so one whose strings and nested
            ' objects are all Nothing hashes to 1 Xor Sequence; for example, Sequence 10 gives 11.
            If obj Is Nothing Then Return 0
            Dim aclComparer As AccessListEqualityComparer
            Dim hash As Integer = 1
            Dim ikeComparer As IkePolicyEqualityComparer
            Dim transformComparer As New TransformSetEqualityComparer()
            aclComparer = New AccessListEqualityComparer()
            ikeComparer = New IkePolicyEqualityComparer()
            ' Two string fields holding the same text cancel each other out under XOR; Equals
            ' still separates such maps.
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.Description IsNot Nothing Then hash = hash Xor obj.Description.GetHashCode()
            If obj.Peer IsNot Nothing Then hash = hash Xor obj.Peer.GetHashCode()
            If obj.TheInterface IsNot Nothing Then hash = hash Xor obj.TheInterface.GetHashCode()
            If obj.Type IsNot Nothing Then hash = hash Xor obj.Type.GetHashCode()
            ' Nested objects are hashed by their own comparers, and any that are Nothing are
            ' skipped.
            If obj.TransformSet IsNot Nothing Then hash = hash Xor transformComparer.GetHashCode(obj.TransformSet)
            If obj.MatchAddress IsNot Nothing Then hash = hash Xor aclComparer.GetHashCode(obj.MatchAddress)
            If obj.IKEPolicy IsNot Nothing Then hash = hash Xor ikeComparer.GetHashCode(obj.IKEPolicy)
            ' Sequence is XORed in directly as a value rather than through GetHashCode.
            hash = hash Xor obj.Sequence
            Return hash
        End Function

    End Class

End Namespace
