' Supplies value-based IEqualityComparer implementations for the network configuration objects, so
' that two separately built instances holding the same settings count as equal in hashed
' collections and in LINQ set operations. Every Equals follows one pattern: the same reference
' (including two Nothings) is equal, a single Nothing is unequal, then fields are compared one at
' a time and the first difference returns False. Every GetHashCode returns 0 for Nothing,
' otherwise starts from 1 and XORs in the hash of each non-Nothing field. Nested objects are
' compared through their own ValueEquals or UnorderedEquals, while their hashes come from sibling
' comparers, so each pairing must agree.
Imports SDMClasses.AppSec 'Add in order to use Http class

Namespace EqualityComparers

#Region " HttpEqualityComparer "

    ''' <summary>
    ''' Compares AppSec HTTP inspection settings field by field; PolicyEqualityComparer creates one
    ''' of these to hash the Http member of a policy.
    ''' </summary>
    Public Class HttpEqualityComparer
        Implements IEqualityComparer(Of HTTP)

        ''' <summary>
        ''' The ReferenceEquals test must come before the Nothing test. It is what makes two Nothing
        ''' arguments equal; after it, a single Nothing argument is unequal. Strings go through
        ''' String.Equals, but x's EnableHttpInspection_ACL is dereferenced directly and must be set.
        ''' </summary>
        Public Overloads Function Equals(ByVal x As AppSec.HTTP, ByVal y As AppSec.HTTP) As Boolean Implements IEqualityComparer(Of AppSec.HTTP).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' String fields use the shared String.Equals, which accepts Nothing on either side, so
            ' two Nothing actions match while Nothing and an empty string do not.
            If Not String.Equals(x.DetectNoncompliantTraffic_Action, y.DetectNoncompliantTraffic_Action) Then Return False
            ' The alarmed and checked flags of each inspection are compared separately, so
            ' enabling alarming alone is enough to make two settings unequal.
            If Not x.DetectNoncompliantTraffic_IsAlarmed.Equals(y.DetectNoncompliantTraffic_IsAlarmed) Then Return False
            If Not x.DetectNoncompliantTraffic_IsChecked.Equals(y.DetectNoncompliantTraffic_IsChecked) Then Return False
            If Not String.Equals(x.DetectTunnelingApps_Action, y.DetectTunnelingApps_Action) Then Return False
            If Not x.DetectTunnelingApps_IsAlarmed.Equals(y.DetectTunnelingApps_IsAlarmed) Then Return False
            If Not x.DetectTunnelingApps_IsChecked.Equals(y.DetectTunnelingApps_IsChecked) Then Return False
            If Not String.Equals(x.EnableAuditTrail, y.EnableAuditTrail) Then Return False
            ' ACL equality comes from the access list's own ValueEquals, while GetHashCode below
            ' hashes the ACL through AccessListEqualityComparer; if one of them changes, the other
            ' must still agree for hashed lookups to find equal settings.
            If Not x.EnableHttpInspection_ACL.ValueEquals(y.EnableHttpInspection_ACL) Then Return False
            If Not x.EnableHttpInspection_IsChecked.Equals(y.EnableHttpInspection_IsChecked) Then Return False
            If Not x.HTTPSInspectionIsChecked.Equals(y.HTTPSInspectionIsChecked) Then Return False
            If Not String.Equals(x.MaxUriLengthInspection_Action, y.MaxUriLengthInspection_Action) Then Return False
            If Not x.MaxUriLengthInspection_IsAlarmed.Equals(y.MaxUriLengthInspection_IsAlarmed) Then Return False
            If Not x.MaxUriLengthInspection_IsChecked.Equals(y.MaxUriLengthInspection_IsChecked) Then Return False
            ' MaxLength is compared whatever the IsChecked flag says, so two settings with the
            ' inspection switched off but different stored lengths are still unequal.
            If Not x.MaxUriLengthInspection_MaxLength.Equals(y.MaxUriLengthInspection_MaxLength) Then Return False
            If Not x.SetTimeoutValue_IsChecked.Equals(y.SetTimeoutValue_IsChecked) Then Return False
            ' As with MaxLength, the stored timeout counts even when SetTimeoutValue_IsChecked is
            ' off.
            If Not x.SetTimeoutValue_TimeoutValue.Equals(y.SetTimeoutValue_TimeoutValue) Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Each of the sixteen fields compared in Equals contributes once to the hash: the four
        ''' action strings and the ACL only when they are not Nothing, the flags and numbers always.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As AppSec.HTTP) As Integer Implements IEqualityComparer(Of AppSec.HTTP).GetHashCode

            If obj Is Nothing Then Return 0

            ' Seeding with 1 keeps an object whose contributions are all zero at 1, apart from the
            ' 0 returned for a Nothing argument.
            Dim Result As Integer = 1
            ' A new AccessListEqualityComparer is made on each call and used only for the ACL
            ' hash.
            Dim ACLComparer As New AccessListEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.DetectNoncompliantTraffic_Action Is Nothing Then _
                Result = Result Xor obj.DetectNoncompliantTraffic_Action.GetHashCode()

            If Not obj.DetectTunnelingApps_Action Is Nothing Then _
                Result = Result Xor obj.DetectTunnelingApps_Action.GetHashCode

            If Not obj.EnableAuditTrail Is Nothing Then _
                Result = Result Xor obj.EnableAuditTrail.GetHashCode

            If Not obj.MaxUriLengthInspection_Action Is Nothing Then _
                Result = Result Xor obj.MaxUriLengthInspection_Action.GetHashCode


            ' A Nothing ACL leaves Result unchanged, so it hashes the same as an ACL whose own
            ' hash is zero.
            If Not obj.EnableHttpInspection_ACL Is Nothing Then _
                Result = Result Xor ACLComparer.GetHashCode(obj.EnableHttpInspection_ACL)

            ' XOR does not depend on order, so rearranging these lines leaves the hash unchanged;
            ' it also lets equal contributions cancel, for example 1 XOR 5 XOR 5 is back to 1.
            Result = Result Xor obj.DetectNoncompliantTraffic_IsAlarmed.GetHashCode
            Result = Result Xor obj.DetectNoncompliantTraffic_IsChecked.GetHashCode
            Result = Result Xor obj.DetectTunnelingApps_IsAlarmed.GetHashCode
            Result = Result Xor obj.DetectTunnelingApps_IsChecked.GetHashCode
            Result = Result Xor obj.EnableHttpInspection_IsChecked.GetHashCode
            Result = Result Xor obj.HTTPSInspectionIsChecked.GetHashCode
            Result = Result Xor obj.MaxUriLengthInspection_IsAlarmed.GetHashCode
            Result = Result Xor obj.MaxUriLengthInspection_IsChecked.GetHashCode
            Result = Result Xor obj.MaxUriLengthInspection_MaxLength.GetHashCode
            Result = Result Xor obj.SetTimeoutValue_IsChecked.GetHashCode
            Result = Result Xor obj.SetTimeoutValue_TimeoutValue.GetHashCode

            Return Result

        End Function

    End Class

#End Region

#Region " IkeKeyEqualityComparer "

    ''' <summary>
    ''' Treats two IKE keys as equal only when both the IPAddress and the Key values match.
    ''' </summary>
    Public Class IkeKeyEqualityComparer
        Implements IEqualityComparer(Of IKEKey)

        Public Overloads Function Equals(ByVal x As IKEKey, ByVal y As IKEKey) As Boolean Implements IEqualityComparer(Of IKEKey).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' String.Equals compares ordinally, so the same key in a different letter case is a
            ' different key.
            If Not String.Equals(x.IPAddress, y.IPAddress) Then Return False
            If Not String.Equals(x.Key, y.Key) Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Because the two strings are combined with XOR, swapping the values between Key and
        ''' IPAddress gives the same hash, which only causes a collision that Equals then separates.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As IKEKey) As Integer Implements IEqualityComparer(Of IKEKey).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1

            'Test for Nothing then with XORs

            If Not obj.Key Is Nothing Then _
                Result = Result Xor obj.Key.GetHashCode

            If Not obj.IPAddress Is Nothing Then _
                Result = Result Xor obj.IPAddress.GetHashCode

            Return Result

        End Function

    End Class

#End Region

#Region " IkePolicyEqualityComparer "

    ''' <summary>
    ''' Compares IKE policies by priority, the algorithm strings, the policy type and the Lifetime
    ''' object; the hash uses TimerEqualityComparer for the Lifetime.
    ''' </summary>
    Public Class IkePolicyEqualityComparer
        Implements IEqualityComparer(Of IKEPolicy)

        Public Overloads Function Equals(ByVal x As IKEPolicy, ByVal y As IKEPolicy) As Boolean Implements IEqualityComparer(Of IKEPolicy).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' Priority is checked first, before any of the string comparisons.
            If Not x.Priority.Equals(y.Priority) Then Return False
            If Not String.Equals(x.Authentication, y.Authentication) Then Return False
            If Not String.Equals(x.DHGroup, y.DHGroup) Then Return False
            If Not String.Equals(x.Encryption, y.Encryption) Then Return False
            If Not String.Equals(x.Hash, y.Hash) Then Return False
            If Not String.Equals(x.PolicyType, y.PolicyType) Then Return False
            ' Lifetime equality comes from its own ValueEquals, while its hash comes from
            ' TimerEqualityComparer below, so the two must stay in step.
            If Not x.Lifetime.ValueEquals(y.Lifetime) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As IKEPolicy) As Integer Implements IEqualityComparer(Of IKEPolicy).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            ' A new TimerEqualityComparer is created per call, only to hash Lifetime.
            Dim TimerComparer As New TimerEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.Authentication Is Nothing Then _
                Result = Result Xor obj.Authentication.GetHashCode

            If Not obj.DHGroup Is Nothing Then _
                Result = Result Xor obj.DHGroup.GetHashCode

            If Not obj.Encryption Is Nothing Then _
                Result = Result Xor obj.Encryption.GetHashCode

            If Not obj.Hash Is Nothing Then _
                Result = Result Xor obj.Hash.GetHashCode

            If Not obj.PolicyType Is Nothing Then _
                Result = Result Xor obj.PolicyType.GetHashCode

            If Not obj.Lifetime Is Nothing Then _
                Result = Result Xor TimerComparer.GetHashCode(obj.Lifetime)

            ' Priority is XORed in as its own numeric value rather than through GetHashCode; with
            ' all other contributions zero, a priority of 10 gives 1 XOR 10 = 11.
            Result = Result Xor obj.Priority

            Return Result

        End Function

    End Class

#End Region

#Region " IkeProfileEqualityComparer "

    ''' <summary>
    ''' Compares IKE profiles by name, identity matching, mode configuration and AAA group policy
    ''' strings, and three further members compared with their own Equals.
    ''' </summary>
    Public Class IkeProfileEqualityComparer
        Implements IEqualityComparer(Of IKEProfile)

        Public Overloads Function Equals(ByVal x As IKEProfile, ByVal y As IKEProfile) As Boolean Implements IEqualityComparer(Of IKEProfile).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If Not String.Equals(x.Name, y.Name) Then Return False
            If Not String.Equals(x.MatchIdentityType, y.MatchIdentityType) Then Return False
            If Not String.Equals(x.MatchGroup, y.MatchGroup) Then Return False
            ' VirtualTunnelInterface, PerUsePolicyFromAaaServer and DeadPeerDetection use their
            ' own Equals rather than String.Equals and are not tested for Nothing first.
            If Not x.VirtualTunnelInterface.Equals(y.VirtualTunnelInterface) Then Return False
            If Not String.Equals(x.ModeConfiguration, y.ModeConfiguration) Then Return False
            If Not String.Equals(x.GroupPolicyAaaAuth, y.GroupPolicyAaaAuth) Then Return False
            If Not x.PerUsePolicyFromAaaServer.Equals(y.PerUsePolicyFromAaaServer) Then Return False
            If Not x.DeadPeerDetection.Equals(y.DeadPeerDetection) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As IKEProfile) As Integer Implements IEqualityComparer(Of IKEProfile).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1

            'Test for Nothing then with XORs

            If Not obj.Name Is Nothing Then _
                Result = Result Xor obj.Name.GetHashCode

            If Not obj.MatchIdentityType Is Nothing Then _
                Result = Result Xor obj.MatchIdentityType.GetHashCode

            If Not obj.MatchGroup Is Nothing Then _
                Result = Result Xor obj.MatchGroup.GetHashCode

            If Not obj.ModeConfiguration Is Nothing Then _
                Result = Result Xor obj.ModeConfiguration.GetHashCode

            If Not obj.GroupPolicyAaaAuth Is Nothing Then _
                Result = Result Xor obj.GroupPolicyAaaAuth.GetHashCode

            ' These three members are XORed in unconditionally, unlike the strings above, which
            ' are skipped when Nothing.
            Result = Result Xor obj.VirtualTunnelInterface.GetHashCode
            Result = Result Xor obj.PerUsePolicyFromAaaServer.GetHashCode
            Result = Result Xor obj.DeadPeerDetection.GetHashCode

            Return Result

        End Function

    End Class

#End Region

#Region " InterfaceZEqualityComparer "

    ''' <summary>
    ''' Compares interfaces by name, state flags, description, status strings and the nested type,
    ''' address, access rules, crypto map and AppSec policies.
    ''' </summary>
    Public Class InterfaceZEqualityComparer
        Implements IEqualityComparer(Of InterfaceZ)

        Public Overloads Function Equals(ByVal x As InterfaceZ, ByVal y As InterfaceZ) As Boolean Implements IEqualityComparer(Of InterfaceZ).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' Name is checked first, so interfaces with different names are rejected before any of
            ' the nested ValueEquals calls run.
            If Not String.Equals(x.Name, y.Name) Then Return False
            ' IsShut and IsSet take part in equality but not in the hash; interfaces differing
            ' only there share a hash, which is allowed because hashes need only agree for equal
            ' objects.
            If Not x.IsShut.Equals(y.IsShut) Then Return False
            If Not x.IsSet.Equals(y.IsSet) Then Return False
            If Not String.Equals(x.Description, y.Description) Then Return False
            ' Type is compared with ValueEquals here but hashed below by its TypeName alone, so
            ' types with the same TypeName always hash alike.
            If Not x.Type.ValueEquals(y.Type) Then Return False
            If Not x.IPAddress.ValueEquals(y.IPAddress) Then Return False
            If Not x.AccessRuleIn.ValueEquals(y.AccessRuleIn) Then Return False
            If Not x.AccessRuleOut.ValueEquals(y.AccessRuleOut) Then Return False
            If Not x.CryptoMap.ValueEquals(y.CryptoMap) Then Return False
            ' Line and protocol status are part of equality, so the same interface read once while
            ' up and once while down is unequal.
            If Not String.Equals(x.LineStatus, y.LineStatus) Then Return False
            If Not String.Equals(x.ProtocolStatus, y.ProtocolStatus) Then Return False
            If Not x.AppSecPolicyIn.ValueEquals(y.AppSecPolicyIn) Then Return False
            If Not x.AppSecPolicyOut.ValueEquals(y.AppSecPolicyOut) Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Hashes every reference member that is not Nothing, each nested object through its
        ''' matching comparer.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As InterfaceZ) As Integer Implements IEqualityComparer(Of InterfaceZ).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            ' One instance of each nested comparer is created per call; AccessListEqualityComparer
            ' and PolicyEqualityComparer each serve both the inbound and outbound members.
            Dim IPComparer As New IpAddressEqualityComparer
            Dim ACLComparer As New AccessListEqualityComparer
            Dim PolicyComparer As New PolicyEqualityComparer
            Dim CryptoMapComparer As New CryptoStaticMapEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.Name Is Nothing Then _
                Result = Result Xor obj.Name.GetHashCode

            If Not obj.Description Is Nothing Then _
                Result = Result Xor obj.Description.GetHashCode

            If Not obj.LineStatus Is Nothing Then _
                Result = Result Xor obj.LineStatus.GetHashCode

            If Not obj.ProtocolStatus Is Nothing Then _
                Result = Result Xor obj.ProtocolStatus.GetHashCode

            ' Only TypeName feeds the hash, not the whole Type object.
            If Not obj.Type Is Nothing Then _
                Result = Result Xor obj.Type.TypeName.GetHashCode

            If Not obj.IPAddress Is Nothing Then _
                Result = Result Xor IPComparer.GetHashCode(obj.IPAddress)

            ' Inbound and outbound ACLs go through the same comparer, so if both hold the same
            ' list their hashes cancel and Result is left as if neither were set.
            If Not obj.AccessRuleIn Is Nothing Then _
                Result = Result Xor ACLComparer.GetHashCode(obj.AccessRuleIn)

            If Not obj.AccessRuleOut Is Nothing Then _
                Result = Result Xor ACLComparer.GetHashCode(obj.AccessRuleOut)

            ' The AppSec policies are hashed with PolicyEqualityComparer, which in turn reaches
            ' HttpEqualityComparer and the list comparers.
            If Not obj.AppSecPolicyIn Is Nothing Then _
                Result = Result Xor PolicyComparer.GetHashCode(obj.AppSecPolicyIn)

            If Not obj.AppSecPolicyOut Is Nothing Then _
                Result = Result Xor PolicyComparer.GetHashCode(obj.AppSecPolicyOut)

            If Not obj.CryptoMap Is Nothing Then _
                Result = Result Xor CryptoMapComparer.GetHashCode(obj.CryptoMap)

            Return Result

        End Function

    End Class

#End Region

#Region " IpAddressEqualityComparer "

    ''' <summary>
    ''' Compares addresses by the integer address and subnet mask arrays, reading four positions
    ''' from each.
    ''' </summary>
    Public Class IpAddressEqualityComparer
        Implements IEqualityComparer(Of IPAddress)

        Public Overloads Function Equals(ByVal x As IPAddress, ByVal y As IPAddress) As Boolean Implements IEqualityComparer(Of IPAddress).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            ' Address and mask must both match at indices 0 to 3, checked together at each index;
            ' only these four positions are read, so each array needs at least four elements and
            ' any further elements do not affect the result.
            For i As Integer = 0 To 3
                If x.IPAsInteger(i) <> y.IPAsInteger(i) OrElse x.SubnetMaskAsInteger(i) <> y.SubnetMaskAsInteger(i) Then Return False
            Next

            Return True

        End Function

        ''' <summary>
        ''' The address and mask arrays are each skipped when Nothing, then their four entries are
        ''' XORed into the seed.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As IPAddress) As Integer Implements IEqualityComparer(Of IPAddress).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1

            'Test for Nothing then with XORs

            If Not obj.IPAsInteger Is Nothing Then
                ' For Integer entries GetHashCode is the value itself, so entries 10, 0, 0, 1 give
                ' 1 XOR 10 XOR 0 XOR 0 XOR 1 = 10.
                For i As Integer = 0 To 3
                    Result = Result Xor obj.IPAsInteger(i).GetHashCode
                Next
            End If

            ' Mask entries are folded into the same Result, so an address entry and a mask entry
            ' with equal values cancel each other.
            If Not obj.SubnetMaskAsInteger Is Nothing Then
                For i As Integer = 0 To 3
                    Result = Result Xor obj.SubnetMaskAsInteger(i).GetHashCode
                Next
            End If

            Return Result

        End Function

    End Class

#End Region

#Region " IpSecProfileEqualityComparer "

    ''' <summary>
    ''' Compares IPsec profiles by name and by their nested IKE profile and transform set.
    ''' </summary>
    Public Class IpSecProfileEqualityComparer
        Implements IEqualityComparer(Of IPSecProfile)

        Public Overloads Function Equals(ByVal x As IPSecProfile, ByVal y As IPSecProfile) As Boolean Implements IEqualityComparer(Of IPSecProfile).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If Not String.Equals(x.Name, y.Name) Then Return False
            ' The nested objects use their own ValueEquals here, while GetHashCode below uses
            ' IkeProfileEqualityComparer and TransformSetEqualityComparer, so a field added to one
            ' side must be reflected on the other.
            If Not x.IKEProfile.ValueEquals(y.IKEProfile) Then Return False
            If Not x.TransformSet.ValueEquals(y.TransformSet) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As IPSecProfile) As Integer Implements IEqualityComparer(Of IPSecProfile).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            ' Both nested comparers are created fresh for each hash call.
            Dim IkeProfileComparer As New IkeProfileEqualityComparer
            Dim TransformSetComparer As New TransformSetEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.Name Is Nothing Then _
                Result = Result Xor obj.Name.GetHashCode

            If Not obj.IKEProfile Is Nothing Then _
                Result = Result Xor IkeProfileComparer.GetHashCode(obj.IKEProfile)

            If Not obj.TransformSet Is Nothing Then _
                Result = Result Xor TransformSetComparer.GetHashCode(obj.TransformSet)

            Return Result

        End Function

    End Class

#End Region

#Region " LocalPoolEqualityComparer "

    ''' <summary>
    ''' Compares local address pools by name, range text, cache size and group name.
    ''' </summary>
    Public Class LocalPoolEqualityComparer
        Implements IEqualityComparer(Of LocalPool)

        Public Overloads Function Equals(ByVal x As LocalPool, ByVal y As LocalPool) As Boolean Implements IEqualityComparer(Of LocalPool).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If Not String.Equals(x.Name, y.Name) Then Return False
            ' IPRange is compared as stored text with String.Equals, not parsed into addresses.
            If Not String.Equals(x.IPRange, y.IPRange) Then Return False
            If Not x.CacheSize.Equals(y.CacheSize) Then Return False
            If Not String.Equals(x.GroupName, y.GroupName) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As LocalPool) As Integer Implements IEqualityComparer(Of LocalPool).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1

            'Test for Nothing then with XORs

            If Not obj.Name Is Nothing Then _
                Result = Result Xor obj.Name.GetHashCode

            If Not obj.IPRange Is Nothing Then _
                Result = Result Xor obj.IPRange.GetHashCode

            If Not obj.GroupName Is Nothing Then _
                Result = Result Xor obj.GroupName.GetHashCode

            ' CacheSize is hashed unconditionally, after the strings that are skipped when
            ' Nothing.
            Result = Result Xor obj.CacheSize.GetHashCode

            Return Result

        End Function

    End Class

#End Region

#Region " NetworkEqualityComparer "

    ''' <summary>
    ''' Compares networks by Area and by their IPAddress object.
    ''' </summary>
    Public Class NetworkEqualityComparer
        Implements IEqualityComparer(Of Network)

        Public Overloads Function Equals(ByVal x As Network, ByVal y As Network) As Boolean Implements IEqualityComparer(Of Network).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If Not x.Area.Equals(y.Area) Then Return False
            ' IPAddress equality uses its own ValueEquals, while the hash below uses
            ' IpAddressEqualityComparer, which reads only four address and four mask entries.
            If Not x.IPAddress.ValueEquals(y.IPAddress) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As Network) As Integer Implements IEqualityComparer(Of Network).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            Dim IPComparer As New IpAddressEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.IPAddress Is Nothing Then _
                Result = Result Xor IPComparer.GetHashCode(obj.IPAddress)

            ' Area is XORed in last through its own GetHashCode, with no Nothing test.
            Result = Result Xor obj.Area.GetHashCode

            Return Result

        End Function

    End Class

#End Region

#Region " PolicyEqualityComparer "

    ''' <summary>
    ''' Compares AppSec policies by name, every application and protocol list, the content and
    ''' header options, the HTTP settings and the URL filter servers.
    ''' </summary>
    Public Class PolicyEqualityComparer
        Implements IEqualityComparer(Of AppSec.Policy)

        Public Overloads Function Equals(ByVal x As AppSec.Policy, ByVal y As AppSec.Policy) As Boolean Implements IEqualityComparer(Of AppSec.Policy).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            ' Or evaluates both Nothing tests, unlike OrElse; since neither side has effects, the
            ' result is the same.
            If x Is Nothing Or y Is Nothing Then Return False

            ' The VB <> operator is used instead of String.Equals, so the comparison follows VB
            ' string rules: Nothing compares equal to an empty string, and the Option Compare
            ' setting applies.
            If x.Name <> y.Name Then Return False

            ' Each application list is compared without regard to order through
            ' Application.UnorderedEquals, so the same applications in a different sequence still
            ' match; the first category that differs returns False.
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.General, y.ApplicationsAndProtocols.General) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Authentication, y.ApplicationsAndProtocols.Authentication) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Cisco, y.ApplicationsAndProtocols.Cisco) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Citrix, y.ApplicationsAndProtocols.Citrix) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Database, y.ApplicationsAndProtocols.Database) Then Return False
            ' The Email, IM and P2P protocol lists sit on their own members rather than under
            ' ApplicationsAndProtocols, yet use the same unordered helper.
            If Not AppSec.Application.UnorderedEquals(x.Email.Protocols, y.Email.Protocols) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.FileTransfer, y.ApplicationsAndProtocols.FileTransfer) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.IM.Protocols, y.IM.Protocols) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.IPSec, y.ApplicationsAndProtocols.IPSec) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Microsoft, y.ApplicationsAndProtocols.Microsoft) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Misc, y.ApplicationsAndProtocols.Misc) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Multimedia, y.ApplicationsAndProtocols.Multimedia) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.NamingServices, y.ApplicationsAndProtocols.NamingServices) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.NetworkManagement, y.ApplicationsAndProtocols.NetworkManagement) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Oracle, y.ApplicationsAndProtocols.Oracle) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Others, y.ApplicationsAndProtocols.Others) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.P2P.Protocols, y.P2P.Protocols) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.RemoteAccess, y.ApplicationsAndProtocols.RemoteAccess) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Routing, y.ApplicationsAndProtocols.Routing) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.SecurityServer, y.ApplicationsAndProtocols.SecurityServer) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.TimeProtocols, y.ApplicationsAndProtocols.TimeProtocols) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Tunneling, y.ApplicationsAndProtocols.Tunneling) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.UserDefined, y.ApplicationsAndProtocols.UserDefined) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Voice, y.ApplicationsAndProtocols.Voice) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.ApplicationsAndProtocols.Wireless, y.ApplicationsAndProtocols.Wireless) Then Return False
            ' The content option, header option and URL filtering lists are also compared as
            ' Application lists with the same helper.
            If Not AppSec.Application.UnorderedEquals(x.ContentOptions.HttpContentOption, y.ContentOptions.HttpContentOption) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.HeaderOptions.HttpHeaderOptionEXT, y.HeaderOptions.HttpHeaderOptionEXT) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.HeaderOptions.HttpHeaderOptionRFC, y.HeaderOptions.HttpHeaderOptionRFC) Then Return False
            If Not AppSec.Application.UnorderedEquals(x.UrlFiltering.UrlFiltering, y.UrlFiltering.UrlFiltering) Then Return False

            ' Single-object settings are compared through their own ValueEquals; GetHashCode below
            ' hashes them with SetContentLengthEqualityComparer,
            ' VerifyContentTypeEqualityComparer, SetMaxHeaderLengthEqualityComparer and
            ' HttpEqualityComparer.
            If Not x.ContentOptions.SetContentLength.ValueEquals(y.ContentOptions.SetContentLength) Then Return False
            If Not x.ContentOptions.VerifyContentType.ValueEquals(y.ContentOptions.VerifyContentType) Then Return False
            If Not x.HeaderOptions.SetMaxHeaderLength.ValueEquals(y.HeaderOptions.SetMaxHeaderLength) Then Return False
            If Not x.Http.ValueEquals(y.Http) Then Return False

            ' Filter servers are compared without regard to order through
            ' FilterServer.UnorderedEquals, and hashed through
            ' FilterServerEqualityComparer.GetListHashCode.
            If Not AppSec.FilterServer.UnorderedEquals(x.UrlFilterServers.Servers, y.UrlFilterServers.Servers) Then Return False

            Return True

        End Function

        ''' <summary>
        ''' Every container is tested for Nothing before its members are read, so a policy with
        ''' missing sections can still be hashed; each list goes through GetListHashCode on the
        ''' matching comparer.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As AppSec.Policy) As Integer Implements IEqualityComparer(Of AppSec.Policy).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            ' All six helper comparers are built on each call, even when the members they hash
            ' turn out to be Nothing.
            Dim AppComparer As New ApplicationEqualityComparer
            Dim HttpComparer As New HttpEqualityComparer
            Dim ContentLengthComparer As New SetContentLengthEqualityComparer
            Dim MaxHeaderLengthComparer As New SetMaxHeaderLengthEqualityComparer
            Dim ContentTypeComparer As New VerifyContentTypeEqualityComparer
            Dim FilterServerComparer As New FilterServerEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.Name Is Nothing Then _
                Result = Result Xor obj.Name.GetHashCode

            ' The categories are hashed in a different sequence from Equals, which does not matter
            ' because XOR does not depend on order.
            If Not obj.ApplicationsAndProtocols Is Nothing Then
                With obj.ApplicationsAndProtocols
                    If Not .Authentication Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Authentication)
                    If Not .Cisco Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Cisco)
                    If Not .Citrix Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Citrix)
                    If Not .Database Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Database)
                    If Not .FileTransfer Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.FileTransfer)
                    If Not .General Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.General)
                    If Not .IPSec Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.IPSec)
                    If Not .Microsoft Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Microsoft)
                    If Not .Misc Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Misc)
                    If Not .Multimedia Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Multimedia)
                    If Not .NamingServices Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.NamingServices)
                    If Not .NetworkManagement Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.NetworkManagement)
                    If Not .Oracle Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Oracle)
                    If Not .Others Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Others)
                    If Not .RemoteAccess Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.RemoteAccess)
                    If Not .Routing Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Routing)
                    If Not .SecurityServer Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.SecurityServer)
                    If Not .TimeProtocols Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.TimeProtocols)
                    If Not .Tunneling Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Tunneling)
                    If Not .UserDefined Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.UserDefined)
                    If Not .Voice Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Voice)
                    If Not .Wireless Is Nothing Then _
                        Result = Result Xor AppComparer.GetListHashCode(.Wireless)
                End With
            End If

            ' Email, IM, P2P and UrlFiltering need both the container and its list to be
            ' non-Nothing; AndAlso stops before Protocols is read from a Nothing container.
            If Not obj.Email Is Nothing AndAlso Not obj.Email.Protocols Is Nothing Then _
                Result = Result Xor AppComparer.GetListHashCode(obj.Email.Protocols)

            If Not obj.IM Is Nothing AndAlso Not obj.IM.Protocols Is Nothing Then _
                Result = Result Xor AppComparer.GetListHashCode(obj.IM.Protocols)

            If Not obj.P2P Is Nothing AndAlso Not obj.P2P.Protocols Is Nothing Then _
                Result = Result Xor AppComparer.GetListHashCode(obj.P2P.Protocols)

            If Not obj.UrlFiltering Is Nothing AndAlso Not obj.UrlFiltering.UrlFiltering Is Nothing Then _
                Result = Result Xor AppComparer.GetListHashCode(obj.UrlFiltering.UrlFiltering)

            ' The HTTP settings are hashed through HttpEqualityComparer, which includes the ACL
            ' hash.
            If Not obj.Http Is Nothing Then _
                Result = Result Xor HttpComparer.GetHashCode(obj.Http)

            ' Filter servers go through their list hash, matching the unordered comparison in
            ' Equals.
            If Not obj.UrlFilterServers Is Nothing AndAlso Not obj.UrlFilterServers.Servers Is Nothing Then _
                Result = Result Xor FilterServerComparer.GetListHashCode(obj.UrlFilterServers.Servers)

            ' Header options contribute two Application lists and the maximum header length
            ' setting, each only when present.
            If Not obj.HeaderOptions Is Nothing Then
                If Not obj.HeaderOptions.HttpHeaderOptionRFC Is Nothing Then _
                    Result = Result Xor AppComparer.GetListHashCode(obj.HeaderOptions.HttpHeaderOptionRFC)
                If Not obj.HeaderOptions.HttpHeaderOptionEXT Is Nothing Then _
                    Result = Result Xor AppComparer.GetListHashCode(obj.HeaderOptions.HttpHeaderOptionEXT)
                If Not obj.HeaderOptions.SetMaxHeaderLength Is Nothing Then _
                    Result = Result Xor MaxHeaderLengthComparer.GetHashCode(obj.HeaderOptions.SetMaxHeaderLength)
            End If

            ' Content options contribute the content option list plus the content length and
            ' content type settings, each only when present.
            If Not obj.ContentOptions Is Nothing Then
                If Not obj.ContentOptions.HttpContentOption Is Nothing Then _
                    Result = Result Xor AppComparer.GetListHashCode(obj.ContentOptions.HttpContentOption)
                If Not obj.ContentOptions.SetContentLength Is Nothing Then _
                    Result = Result Xor ContentLengthComparer.GetHashCode(obj.ContentOptions.SetContentLength)
                If Not obj.ContentOptions.VerifyContentType Is Nothing Then _
                    Result = Result Xor ContentTypeComparer.GetHashCode(obj.ContentOptions.VerifyContentType)
            End If

            Return Result

        End Function

    End Class

#End Region

#Region " PolicyMapEqualityComparer "

    ''' <summary>
    ''' Compares policy maps by name, interface, address, type and their list of class map entries.
    ''' </summary>
    Public Class PolicyMapEqualityComparer
        Implements IEqualityComparer(Of PolicyMap)

        Public Overloads Function Equals(ByVal x As PolicyMap, ByVal y As PolicyMap) As Boolean Implements IEqualityComparer(Of PolicyMap).Equals

            If Object.ReferenceEquals(x, y) Then Return True

            If x Is Nothing OrElse y Is Nothing Then Return False

            If Not String.Equals(x.PolicyName, y.PolicyName) Then Return False
            If Not String.Equals(x.InterfaceName, y.InterfaceName) Then Return False
            ' IPAddress here is compared with String.Equals and hashed with its own GetHashCode
            ' below, not through IpAddressEqualityComparer.
            If Not String.Equals(x.IPAddress, y.IPAddress) Then Return False
            If Not String.Equals(x.PolicyType, y.PolicyType) Then Return False
            ' Class map entries are compared without regard to order through
            ' PolicyMapSubclass.UnorderedEquals, so reordering the entries keeps the maps equal.
            If Not PolicyMapSubclass.UnorderedEquals(x.ClassMapList, y.ClassMapList) Then Return False

            Return True

        End Function

        Public Overloads Function GetHashCode(ByVal obj As PolicyMap) As Integer Implements IEqualityComparer(Of PolicyMap).GetHashCode

            If obj Is Nothing Then Return 0

            Dim Result As Integer = 1
            ' A new PolicyMapSubclassEqualityComparer is created per call for the list hash.
            Dim SubclassComparer As New PolicyMapSubclassEqualityComparer

            'Test for Nothing then with XORs

            If Not obj.PolicyName Is Nothing Then _
                Result = Result Xor obj.PolicyName.GetHashCode

            If Not obj.PolicyType Is Nothing Then _
                Result = Result Xor obj.PolicyType.GetHashCode

            If Not obj.InterfaceName Is Nothing Then _
                Result = Result Xor obj.InterfaceName.GetHashCode

            If Not obj.IPAddress Is Nothing Then _
                Result = Result Xor obj.IPAddress.GetHashCode

            ' The class map list goes through GetListHashCode, the hashing counterpart of the
            ' unordered comparison in Equals.
            If Not obj.ClassMapList Is Nothing Then _
                Result = Result Xor SubclassComparer.GetListHashCode(obj.ClassMapList)

            Return Result

        End Function

    End Class

#End Region

End Namespace
