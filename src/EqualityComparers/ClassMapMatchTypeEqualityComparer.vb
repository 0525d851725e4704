' Gives class-map match entries value equality, where each entry can refer to a ClassMap and an
' AccessList. Equals compares five strings and defers the two references to their ValueEquals
' methods. GetHashCode hashes the strings and hands the references to ClassMapEqualityComparer and
' AccessListEqualityComparer. ClassMapEqualityComparer in turn calls GetListHashCode for a map's
' match list, so hashing a map and its matches passes back and forth between the two comparers.
Namespace EqualityComparers

    Public Class ClassMapMatchTypeEqualityComparer
        Implements IEqualityComparer(Of ClassMapMatchType)

        Public Overloads Function Equals(ByVal x As ClassMapMatchType, ByVal y As ClassMapMatchType) As Boolean Implements IEqualityComparer(Of ClassMapMatchType).Equals
            If Object.ReferenceEquals(x, y) Then Return True
            ' AndAlso binds tighter than OrElse, so this tests for exactly one side being Nothing.
            ' Both Nothing already returned True.
            If x Is Nothing AndAlso y IsNot Nothing OrElse y Is Nothing AndAlso x IsNot Nothing Then Return False
            ' ClassMap and AccessList are compared through their own ValueEquals, not through the
            ' comparers that GetHashCode uses.
            If Not String.Equals(x.Protocol, y.Protocol) OrElse Not String.Equals(x.DestinationAddress, y.DestinationAddress) OrElse Not String.Equals(x.SourceAddress, y.SourceAddress) OrElse Not String.Equals(x.InputInterface, y.InputInterface) OrElse Not String.Equals(x.FullCommand, y.FullCommand) OrElse Not x.ClassMap.ValueEquals(y.ClassMap) OrElse Not x.AccessList.ValueEquals(y.AccessList) Then
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(ByVal obj As ClassMapMatchType) As Integer Implements IEqualityComparer(Of ClassMapMatchType).GetHashCode
            If obj Is Nothing Then Return 0
            Dim aclComparer As AccessListEqualityComparer
            Dim mapComparer As ClassMapEqualityComparer
            Dim hash As Integer = 1
            aclComparer = New AccessListEqualityComparer()
            mapComparer = New ClassMapEqualityComparer()
            If obj.Protocol IsNot Nothing Then hash = hash Xor obj.Protocol.GetHashCode()
            If obj.DestinationAddress IsNot Nothing Then hash = hash Xor obj.DestinationAddress.GetHashCode()
            If obj.SourceAddress IsNot Nothing Then hash = hash Xor obj.SourceAddress.GetHashCode()
            If obj.InputInterface IsNot Nothing Then hash = hash Xor obj.InputInterface.GetHashCode()
            If obj.FullCommand IsNot Nothing Then hash = hash Xor obj.FullCommand.GetHashCode()
            ' A null reference is skipped. Otherwise the full map hash is folded in, and that hash
            ' includes the map's own match list.
            If obj.ClassMap IsNot Nothing Then hash = hash Xor mapComparer.GetHashCode(obj.ClassMap)
            If obj.AccessList IsNot Nothing Then hash = hash Xor aclComparer.GetHashCode(obj.AccessList)
            Return hash
        End Function

        ''' <summary>
        ''' XOR of item hashes, so the result does not depend on order. Nothing gives 0 and an empty
        ''' list gives 1.
        ''' </summary>
        Public Function GetListHashCode(ByVal list As IList(Of ClassMapMatchType)) As Integer
            If list Is Nothing Then Return 0
            Dim hash As Integer = 1
            For Each item As ClassMapMatchType In list
                hash = hash Xor GetHashCode(item)
            Next
            Return hash
        End Function

    End Class

End Namespace
