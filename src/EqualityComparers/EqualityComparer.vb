' Compares configuration objects by value so that generic collections and LINQ can treat two
' separately built instances with the same settings as the same item. Every comparer follows the
' same pattern: reference equality (including both Nothing) is True, a single Nothing is False,
' and otherwise each listed member must match. Strings are compared with the static String.Equals,
' which is ordinal and treats two Nothing values as equal. Each GetHashCode starts from 1 and XORs
' the hashes of the same members its Equals checks, skipping Nothing strings, so objects that
' compare equal also hash equal.
Imports System.Collections.Generic

Namespace EqualityComparers
    Public Class PolicyMapSubclassEqualityComparer
        Implements IEqualityComparer(Of PolicyMapSubclass)


        ''' <summary>
        ''' Short-circuits on the first member that differs; x.ClassMap is compared through its own
        ''' ValueEquals rather than through ClassMapEqualityComparer.
        ''' </summary>
        Public Overloads Function Equals(x As PolicyMapSubclass, y As PolicyMapSubclass) As Boolean Implements IEqualityComparer(Of PolicyMapSubclass).Equals
            If Object.ReferenceEquals(x, y) Then Return True


            If x Is Nothing OrElse y Is Nothing Then Return False

            ' The Then branch is empty on purpose: a full match falls through to Return True
            ' below, and any mismatch returns False.
            If x.ClassMap.ValueEquals(y.ClassMap) AndAlso String.Equals(x.Queuing, y.Queuing) AndAlso
                      x.Percent.Equals(y.Percent) AndAlso x.RemainingPercent.Equals(y.RemainingPercent) AndAlso
                      String.Equals(x.DSCP, y.DSCP) Then
            Else
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(obj As PolicyMapSubclass) As Integer Implements IEqualityComparer(Of PolicyMapSubclass).GetHashCode
            If obj Is Nothing Then Return 0

            ' XOR does not depend on order, so a Queuing of "A" with a DSCP of "B" hashes the same
            ' as a Queuing of "B" with a DSCP of "A". Equals still tells them apart, so this only
            ' costs extra collisions.
            Dim hash As Integer = 1
            ' A fresh ClassMapEqualityComparer is built on each call, and the class-map part of
            ' the hash comes entirely from that comparer.
            Dim classMapComparer As New ClassMapEqualityComparer
            If obj.ClassMap IsNot Nothing Then hash = hash Xor classMapComparer.GetHashCode(obj.ClassMap)
            If obj.Queuing IsNot Nothing Then hash = hash Xor obj.Queuing.GetHashCode()
            If obj.DSCP IsNot Nothing Then hash = hash Xor obj.DSCP.GetHashCode()
            hash = hash Xor obj.Percent.GetHashCode()
            hash = hash Xor obj.RemainingPercent.GetHashCode()
            Return hash
        End Function

        ''' <summary>
        ''' Folds a whole list into one value by XOR, so element order does not matter. A Nothing
        ''' list gives 0 and an empty list gives 1. Any two identical elements cancel each other:
        ''' [a, a] gives 1 Xor h Xor h = 1, the same as an empty list. A Nothing element adds 0 and
        ''' so leaves the hash unchanged.
        ''' </summary>
        Public Function GetListHashCode(list As IList(Of PolicyMapSubclass)) As Integer
            If list Is Nothing Then Return 0

            Dim hash As Integer = 1
            For Each obj As PolicyMapSubclass In list
                hash = hash Xor GetHashCode(obj)
            Next
            Return hash
        End Function
    End Class

    Public Class RoutingProtocolEqualityComparer
        Implements IEqualityComparer(Of IRoutingProtocol)

        ''' <summary>
        ''' Two protocols are equal when their ProtocolName matches. No other member is compared.
        ''' </summary>
        Public Overloads Function Equals(x As IRoutingProtocol, y As IRoutingProtocol) As Boolean Implements IEqualityComparer(Of IRoutingProtocol).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            Return String.Equals(x.ProtocolName, y.ProtocolName)
        End Function

        Public Overloads Function GetHashCode(obj As IRoutingProtocol) As Integer Implements IEqualityComparer(Of IRoutingProtocol).GetHashCode
            If obj Is Nothing Then Return 0

            ' A Nothing name hashes to the fixed value 1. Because String.Equals treats two Nothing
            ' names as equal, those objects must share a hash, and they do.
            If obj.ProtocolName Is Nothing Then
                Return 1
            Else
                Return obj.ProtocolName.GetHashCode()
            End If
        End Function
    End Class

    Public Class TimerEqualityComparer
        Implements IEqualityComparer(Of Timer)

        ''' <summary>
        ''' A timer is equal to another only when Hours, Minutes and Seconds all match. The empty
        ''' Then branch falls through to Return True.
        ''' </summary>
        Public Overloads Function Equals(x As Timer, y As Timer) As Boolean Implements IEqualityComparer(Of Timer).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If x.Hours.Equals(y.Hours) AndAlso x.Minutes.Equals(y.Minutes) AndAlso x.Seconds.Equals(y.Seconds) Then
            Else
                Return False
            End If
            Return True
        End Function


        Public Overloads Function GetHashCode(obj As Timer) As Integer Implements IEqualityComparer(Of Timer).GetHashCode
            If obj Is Nothing Then Return 0

            ' The raw component values are XORed in. For example, 1:2:3 gives 1 Xor 1 Xor 2 Xor 3
            ' = 1, the same as 0:0:0. Such collisions are allowed because Equals makes the final
            ' decision.
            Dim hash As Integer = 1

            hash = hash Xor obj.Hours
            hash = hash Xor obj.Minutes
            hash = hash Xor obj.Seconds

            Return hash
        End Function
    End Class

    Public Class TransformSetEqualityComparer
        Implements IEqualityComparer(Of TransformSet)

        Public Overloads Function Equals(x As TransformSet, y As TransformSet) As Boolean Implements IEqualityComparer(Of TransformSet).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' Eight members must all match: three Boolean-style flags compared with Equals, and
            ' five strings compared ordinally.
            If String.Equals(x.Name, y.Name) AndAlso
               x.DataIntegrity.Equals(y.DataIntegrity) AndAlso
               String.Equals(x.IntegrityAlgorithm, y.IntegrityAlgorithm) AndAlso
               String.Equals(x.EncryptionAlgorithm, y.EncryptionAlgorithm) AndAlso
               x.DataIntegrityWOEncryption.Equals(y.DataIntegrityWOEncryption) AndAlso
                 String.Equals(x.AdvancedIntegrityAlgorithm, y.AdvancedIntegrityAlgorithm) AndAlso
                   String.Equals(x.Mode, y.Mode) AndAlso
                   x.IPCompression.Equals(y.IPCompression) Then
            Else
                Return False
            End If

            Return True
        End Function

        Public Overloads Function GetHashCode(obj As TransformSet) As Integer Implements IEqualityComparer(Of TransformSet).GetHashCode
            If obj Is Nothing Then Return 0

            ' Hashes exactly the eight members Equals compares. Nothing strings are skipped, so a
            ' Nothing Name and an unset Mode add nothing to the hash.
            Dim hash As Integer = 1

            If obj.Name IsNot Nothing Then hash = hash Xor obj.Name.GetHashCode()
            If obj.IntegrityAlgorithm IsNot Nothing Then hash = hash Xor obj.IntegrityAlgorithm.GetHashCode()
            If obj.EncryptionAlgorithm IsNot Nothing Then hash = hash Xor obj.EncryptionAlgorithm.GetHashCode()
            If obj.AdvancedIntegrityAlgorithm IsNot Nothing Then hash = hash Xor obj.AdvancedIntegrityAlgorithm.GetHashCode()
            If obj.Mode IsNot Nothing Then hash = hash Xor obj.Mode.GetHashCode()
            hash = hash Xor obj.DataIntegrity.GetHashCode()
            hash = hash Xor obj.DataIntegrityWOEncryption.GetHashCode()
            hash = hash Xor obj.IPCompression.GetHashCode()

            Return hash
        End Function

    End Class
End Namespace


#Region "IPS"
Namespace EqualityComparers
    Public Class VerifyContentTypeEqualityComparer
        Implements IEqualityComparer(Of SDMClasses.AppSec.clsVerifyContentType)

        ''' <summary>
        ''' Equal when the Action text and all four flags match.
        ''' </summary>
        Public Overloads Function Equals(x As AppSec.clsVerifyContentType, y As AppSec.clsVerifyContentType) As Boolean Implements IEqualityComparer(Of AppSec.clsVerifyContentType).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If String.Equals(x.Action, y.Action) AndAlso
               x.IsAlarmed.Equals(y.IsAlarmed) AndAlso
               x.IsChecked.Equals(y.IsChecked) AndAlso
                    x.MatchResponseWithRequest.Equals(y.MatchResponseWithRequest) AndAlso
                         x.SetAlarmForUnknownTypes.Equals(y.SetAlarmForUnknownTypes) Then
            Else
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(obj As AppSec.clsVerifyContentType) As Integer Implements IEqualityComparer(Of AppSec.clsVerifyContentType).GetHashCode
            If obj Is Nothing Then Return 0

            ' Boolean.GetHashCode gives 1 for True and 0 for False. When IsAlarmed and IsChecked
            ' are both True they cancel: 1 Xor 1 Xor 1 = 1, the same as both False.
            Dim hash As Integer = 1

            If obj.Action IsNot Nothing Then hash = hash Xor obj.Action.GetHashCode
            hash = hash Xor obj.IsAlarmed.GetHashCode
            hash = hash Xor obj.IsChecked.GetHashCode
            hash = hash Xor obj.MatchResponseWithRequest.GetHashCode
            hash = hash Xor obj.SetAlarmForUnknownTypes.GetHashCode

            Return hash
        End Function
    End Class

    Public Class SetContentLengthEqualityComparer
        Implements IEqualityComparer(Of SDMClasses.AppSec.clsSetContentLength)

        ''' <summary>
        ''' Equal when Action, both flags, and the maximum and minimum lengths all match.
        ''' </summary>
        Public Overloads Function Equals(x As AppSec.clsSetContentLength, y As AppSec.clsSetContentLength) As Boolean Implements IEqualityComparer(Of AppSec.clsSetContentLength).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If String.Equals(x.Action, y.Action) AndAlso
                  x.IsAlarmed.Equals(y.IsAlarmed) AndAlso
                  x.IsChecked.Equals(y.IsChecked) AndAlso
                  x.MaximumLength.Equals(y.MaximumLength) AndAlso
                  x.MinimumLength.Equals(y.MinimumLength) Then
            Else
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(obj As AppSec.clsSetContentLength) As Integer Implements IEqualityComparer(Of AppSec.clsSetContentLength).GetHashCode
            If obj Is Nothing Then Return 0

            ' Swapping MaximumLength and MinimumLength leaves this hash unchanged because XOR
            ' ignores order, but Equals still reports the two objects as different.
            Dim hash As Integer = 1

            If obj.Action IsNot Nothing Then hash = hash Xor obj.Action.GetHashCode()
            hash = hash Xor obj.IsAlarmed.GetHashCode()
            hash = hash Xor obj.IsChecked.GetHashCode()
            hash = hash Xor obj.MaximumLength.GetHashCode()
            hash = hash Xor obj.MinimumLength.GetHashCode()


            Return hash
        End Function
    End Class

    Public Class SetMaxHeaderLengthEqualityComparer
        Implements IEqualityComparer(Of SDMClasses.AppSec.clsSetMaxHeaderLength)

        ''' <summary>
        ''' Equal when Action, both flags, and the request and response header lengths all match.
        ''' </summary>
        Public Overloads Function Equals(x As AppSec.clsSetMaxHeaderLength, y As AppSec.clsSetMaxHeaderLength) As Boolean Implements IEqualityComparer(Of AppSec.clsSetMaxHeaderLength).Equals
            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If String.Equals(x.Action, y.Action) AndAlso
                  x.IsAlarmed.Equals(y.IsAlarmed) AndAlso
                  x.IsChecked.Equals(y.IsChecked) AndAlso
                  x.RequestHeaderLength.Equals(y.RequestHeaderLength) AndAlso
                  x.ResponseHeaderLength.Equals(y.ResponseHeaderLength) Then
            Else
                Return False
            End If
            Return True
        End Function

        Public Overloads Function GetHashCode(obj As AppSec.clsSetMaxHeaderLength) As Integer Implements IEqualityComparer(Of AppSec.clsSetMaxHeaderLength).GetHashCode
            If obj Is Nothing Then Return 0

            ' Hashes the same five members Equals compares. A Nothing Action contributes nothing.
            Dim hash As Integer = 1

            If obj.Action IsNot Nothing Then hash = hash Xor obj.Action.GetHashCode()
            hash = hash Xor obj.IsAlarmed.GetHashCode()
            hash = hash Xor obj.IsChecked.GetHashCode()
            hash = hash Xor obj.RequestHeaderLength.GetHashCode()
            hash = hash Xor obj.ResponseHeaderLength.GetHashCode()


            Return hash
        End Function
    End Class
End Namespace
#End Region
