' Compares access-list lines field by field and hashes them, and also supplies a whole-list hash
' that AccessListEqualityComparer uses for its lines. Equals and GetHashCode cover the same eleven
' fields: eight addressing and protocol strings, Description, IsLogged and Weight. Lines that
' Equals accepts therefore fold the same values into their hash.
Namespace EqualityComparers

    Public Class AccessListLineEqualityComparer
        Implements IEqualityComparer(Of AccessListLine)

        Public Overloads Function Equals(ByVal x As AccessListLine, ByVal y As AccessListLine) As Boolean Implements IEqualityComparer(Of AccessListLine).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            ' AndAlso binds tighter than OrElse, so this reads as "exactly one side is Nothing".
            ' The case where both are Nothing was already caught by ReferenceEquals.
            If x Is Nothing AndAlso y IsNot Nothing OrElse y Is Nothing AndAlso x IsNot Nothing Then Return False
            If Not String.Equals(x.HandlePacket, y.HandlePacket) OrElse Not String.Equals(x.SourceIP, y.SourceIP) OrElse Not String.Equals(x.SourcePort, y.SourcePort) OrElse Not String.Equals(x.SourceWildcard, y.SourceWildcard) OrElse Not String.Equals(x.DestinationIP, y.DestinationIP) OrElse Not String.Equals(x.DestinationPort, y.DestinationPort) OrElse Not String.Equals(x.DestinationWildcard, y.DestinationWildcard) OrElse Not String.Equals(x.Protocol, y.Protocol) OrElse Not x.IsLogged.Equals(y.IsLogged) OrElse Not String.Equals(x.Description, y.Description) OrElse Not x.Weight.Equals(y.Weight) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As AccessListLine) As Integer Implements IEqualityComparer(Of AccessListLine).GetHashCode
            If obj Is Nothing Then Return 0
            ' Starts at 1 and XORs in each non-null string hash. IsLogged and Weight are hashed
            ' with no null test.
            Dim hash As Integer = 1
            If obj.DestinationIP IsNot Nothing Then hash = hash Xor obj.DestinationIP.GetHashCode()
            If obj.DestinationPort IsNot Nothing Then hash = hash Xor obj.DestinationPort.GetHashCode()
            If obj.DestinationWildcard IsNot Nothing Then hash = hash Xor obj.DestinationWildcard.GetHashCode()
            If obj.HandlePacket IsNot Nothing Then hash = hash Xor obj.HandlePacket.GetHashCode()
            If obj.Protocol IsNot Nothing Then hash = hash Xor obj.Protocol.GetHashCode()
            If obj.SourceIP IsNot Nothing Then hash = hash Xor obj.SourceIP.GetHashCode()
            If obj.SourcePort IsNot Nothing Then hash = hash Xor obj.SourcePort.GetHashCode()
            If obj.SourceWildcard IsNot Nothing Then hash = hash Xor obj.SourceWildcard.GetHashCode()
            If obj.Description IsNot Nothing Then hash = hash Xor obj.Description.GetHashCode()
            hash = hash Xor obj.IsLogged.GetHashCode()
            hash = hash Xor obj.Weight.GetHashCode()
            Return hash
        End Function

        ''' <summary>
        ''' XOR is order-independent, so a reordered list hashes the same. Identical lines cancel in
        ''' pairs: [a, a] gives 1 Xor h(a) Xor h(a) = 1, the same as an empty list. A Nothing list
        ''' gives 0.
        ''' </summary>
        Public Function GetListHashCode(ByVal list As IList(Of AccessListLine)) As Integer
            If list Is Nothing Then Return 0
            Dim hash As Integer = 1
            For Each item As AccessListLine In list
                hash = hash Xor GetHashCode(item)
            Next
            Return hash
        End Function

    End Class

End Namespace
