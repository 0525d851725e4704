' Gives AppSec.FilterServer entries value equality. Equals requires Direction, IPAddress,
' PortNumber, RetransmissionCount, RetransmissionTimeout and Vendor to match. GetHashCode XORs the
' same six fields, skipping null strings. GetListHashCode combines a list of servers in the same
' XOR way, so server order does not affect it.
Namespace EqualityComparers

    Public Class FilterServerEqualityComparer
        Implements IEqualityComparer(Of AppSec.FilterServer)

        Public Overloads Function Equals(ByVal x As AppSec.FilterServer, ByVal y As AppSec.FilterServer) As Boolean Implements IEqualityComparer(Of AppSec.FilterServer).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            ' Or evaluates both null tests. Neither test has side effects, so the result matches
            ' OrElse.
            If x Is Nothing Or y Is Nothing Then Return False
            ' All six fields must agree for True. Otherwise execution falls through to False.
            If String.Equals(x.Direction, y.Direction) AndAlso String.Equals(x.IPAddress, y.IPAddress) AndAlso x.PortNumber.Equals(y.PortNumber) AndAlso x.RetransmissionCount.Equals(y.RetransmissionCount) AndAlso x.RetransmissionTimeout.Equals(y.RetransmissionTimeout) AndAlso String.Equals(x.Vendor, y.Vendor) Then
                Return True
            End If
            Return False
        End Function

        Public Overloads Function GetHashCode(ByVal obj As AppSec.FilterServer) As Integer Implements IEqualityComparer(Of AppSec.FilterServer).GetHashCode
            If obj Is Nothing Then Return 0
            Dim hash As Integer = 1
            If obj.Direction IsNot Nothing Then hash = hash Xor obj.Direction.GetHashCode()
            If obj.IPAddress IsNot Nothing Then hash = hash Xor obj.IPAddress.GetHashCode()
            If obj.Vendor IsNot Nothing Then hash = hash Xor obj.Vendor.GetHashCode()
            ' The three numeric fields are hashed with no null test.
            hash = hash Xor obj.PortNumber.GetHashCode()
            hash = hash Xor obj.RetransmissionCount.GetHashCode()
            hash = hash Xor obj.RetransmissionTimeout.GetHashCode()
            Return hash
        End Function

        ''' <summary>
        ''' XOR fold of the item hashes, so order does not matter. Nothing gives 0 and an empty list
        ''' gives 1.
        ''' </summary>
        Public Function GetListHashCode(ByVal list As IList(Of AppSec.FilterServer)) As Integer
            If list Is Nothing Then Return 0
            Dim hash As Integer = 1
            For Each item As AppSec.FilterServer In list
                hash = hash Xor GetHashCode(item)
            Next
            Return hash
        End Function

    End Class

End Namespace
