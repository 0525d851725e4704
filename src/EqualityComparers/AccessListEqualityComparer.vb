' Gives access lists value equality, so they can be matched by content in hashed collections.
' Equals compares the name, type, description and usage strings, then passes the lines to
' AccessListLine.UnorderedEquals. GetHashCode XORs those strings together with a line-list hash
' from AccessListLineEqualityComparer.
Namespace EqualityComparers

    Public Class AccessListEqualityComparer
        Implements IEqualityComparer(Of AccessList)

        Public Overloads Function Equals(ByVal x As AccessList, ByVal y As AccessList) As Boolean Implements IEqualityComparer(Of AccessList).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            ' Both Nothing has already returned True, so a single Nothing means unequal.
            If x Is Nothing OrElse y Is Nothing Then Return False
            If Not String.Equals(x.Name, y.Name) OrElse Not String.Equals(x.ACLType, y.ACLType) OrElse Not String.Equals(x.Description, y.Description) OrElse Not String.Equals(x.UsedBy, y.UsedBy) OrElse Not AccessListLine.UnorderedEquals(x.ACLLines, y.ACLLines) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As AccessList) As Integer Implements IEqualityComparer(Of AccessList).GetHashCode
            ' Nothing hashes to 0, and null string fields are skipped rather than hashed.
            If obj Is Nothing Then Return 0
            Dim lineComparer As AccessListLineEqualityComparer
            Dim hash As Integer = 1
            lineComparer = New AccessListLineEqualityComparer()
            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.Description IsNot Nothing Then hash = hash Xor obj.Description.GetHashCode()
            If obj.ACLType IsNot Nothing Then hash = hash Xor obj.ACLType.GetHashCode()
            If obj.UsedBy IsNot Nothing Then hash = hash Xor obj.UsedBy.GetHashCode()
            ' GetListHashCode XORs the line hashes, so reordering the lines leaves this hash
            ' unchanged.
            hash = hash Xor lineComparer.GetListHashCode(obj.ACLLines)
            Return hash
        End Function

    End Class

End Namespace
