Imports Xunit
Imports SDMClasses.AppSec

Public Class AppSecTests

    Private Shared Function NewPolicy(name As String) As Policy
        Dim policy As New Policy With {.Name = name}
        policy.Initialize()
        Return policy
    End Function

    <Fact>
    Public Sub PoliciesDifferingOnlyInWirelessAreNotEqual()
        Dim policy As Policy = NewPolicy("P1")
        Dim other As Policy = NewPolicy("P1")
        other.ApplicationsAndProtocols.Wireless(0).IsChecked = True

        Assert.True(policy.ValueEquals(NewPolicy("P1")))
        Assert.False(policy.ValueEquals(other))
        Assert.False(New EqualityComparers.PolicyEqualityComparer().Equals(policy, other))
    End Sub

    <Fact>
    Public Sub PolicyWithoutInstantMessagingHasNoAppfwBlock()
        Dim policy As Policy = NewPolicy("P1")
        policy.Email.Protocols(0).IsChecked = True

        Dim commands As List(Of String) = policy.getCommands()

        Assert.Equal({"ip inspect name P1 " & policy.Email.Protocols(0).Name}, commands)
    End Sub

End Class
