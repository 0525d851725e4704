' Gives GroupPolicy value equality. Equals compares the name, DNS, WINS, domain name and both
' limits directly, and defers Key, Pool and ACL to their ValueEquals methods. GetHashCode XORs the
' same nine fields, passing the three nested objects to IkeKeyEqualityComparer,
' LocalPoolEqualityComparer and AccessListEqualityComparer.
Namespace EqualityComparers

    Public Class GroupPolicyEqualityComparer
        Implements IEqualityComparer(Of GroupPolicy)

        Public Overloads Function Equals(ByVal x As GroupPolicy, ByVal y As GroupPolicy) As Boolean Implements IEqualityComparer(Of GroupPolicy).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            If x Is Nothing OrElse y Is Nothing Then Return False
            ' All nine fields must agree for True. The AndAlso chain stops at the first mismatch.
            If String.Equals(x.Name, y.Name) AndAlso String.Equals(x.DNS, y.DNS) AndAlso String.Equals(x.WINS, y.WINS) AndAlso String.Equals(x.DomainName, y.DomainName) AndAlso x.MaxConnections.Equals(y.MaxConnections) AndAlso x.MaxLogins.Equals(y.MaxLogins) AndAlso x.Key.ValueEquals(y.Key) AndAlso x.Pool.ValueEquals(y.Pool) AndAlso x.ACL.ValueEquals(y.ACL) Then
                Return True
            End If
            Return False
        End Function

        Public Overloads Function GetHashCode(ByVal obj As GroupPolicy) As Integer Implements IEqualityComparer(Of GroupPolicy).GetHashCode
            If obj Is Nothing Then Return 0
            Dim aclComparer As AccessListEqualityComparer
            Dim hash As Integer = 1
            Dim keyComparer As IkeKeyEqualityComparer
            Dim poolComparer As New LocalPoolEqualityComparer()
            aclComparer = New AccessListEqualityComparer()
            keyComparer = New IkeKeyEqualityComparer()
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.DNS IsNot Nothing Then hash = hash Xor obj.DNS.GetHashCode()
            If obj.WINS IsNot Nothing Then hash = hash Xor obj.WINS.GetHashCode()
            If obj.DomainName IsNot Nothing Then hash = hash Xor obj.DomainName.GetHashCode()
            ' MaxConnections and MaxLogins are hashed with no null test.
            hash = hash Xor obj.MaxConnections.GetHashCode()
            hash = hash Xor obj.MaxLogins.GetHashCode()
            ' Each nested object is hashed by its own comparer, and a Nothing reference is
            ' skipped. The ACL hash also covers that list's lines.
            If obj.Key IsNot Nothing Then hash = hash Xor keyComparer.GetHashCode(obj.Key)
            If obj.Pool IsNot Nothing Then hash = hash Xor poolComparer.GetHashCode(obj.Pool)
            If obj.ACL IsNot Nothing Then hash = hash Xor aclComparer.GetHashCode(obj.ACL)
            Return hash
        End Function

    End Class

End Namespace
