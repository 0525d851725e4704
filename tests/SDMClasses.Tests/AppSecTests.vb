Imports System.ComponentModel
Imports Xunit
Imports SDMClasses.AppSec

''' <summary>
''' Tests for application security policies: their command text, their differences, the
''' checked-application list, association with interfaces, equality and copying.
''' </summary>
Public Class AppSecTests

    ''' <summary>
    ''' Initialize fills the protocol lists that the tests index into, so it must run before any of
    ''' them are read or checked.
    ''' </summary>
    Private Shared Function NewPolicy(name As String) As Policy
        Dim policy As New Policy With {.Name = name}
        policy.Initialize()
        Return policy
    End Function

    <Fact>
    Public Sub CommandsForCheckedMessagingMailAndUrlFilterEntries()
        Dim policy As Policy = NewPolicy("P1")
        ' The IMTypes value is used as the index into Protocols, so MSN selects the entry at index
        ' 1.
        With policy.IM.Protocols(Message.IM.IMTypes.MSN)
            .IsChecked = True
            .Action = "Block"
            .Alert = "TRUE"
        End With
        policy.Email.Protocols.Single(Function(app) app.Name = "smtp").IsChecked = True
        policy.UrlFiltering.FilteringEnabled = True
        policy.UrlFiltering.UrlFiltering.Add(New Application With {.Name = "example.com", .Action = "permit"})
        policy.UrlFiltering.UrlFiltering.Add(New Application With {.Name = "bad.example", .Action = "Permit"})
        policy.UrlFilterServers.Servers.Add(New FilterServer With {.Vendor = "websense", .IPAddress = "10.0.0.9"})

        ' The test expects the action "Block" to give "reset" and the Alert value "TRUE" to give
        ' "alarm". The url entry with action "permit" gives permit, while "Permit", with a capital
        ' P, gives deny.
        Assert.Equal({"appfw policy-name P1", " application im msn", "  service default action reset alarm", "  service text-chat action reset alarm",
                      "  server deny name messenger.hotmail.com", "  server deny name gateway.messenger.hotmail.com", "  server deny name webmessenger.msn.com",
                      "  audit-trail on", "  exit", " application http", "  port-misuse im action reset alarm", "  exit", " exit", "ip inspect log drop-pkt",
                      "ip inspect name P1 appfw P1", "ip inspect name P1 https", "ip inspect name P1 dns", "ip inspect name P1 smtp",
                      "ip urlfilter exclusive-domain permit example.com", "ip urlfilter exclusive-domain deny bad.example", "ip inspect name 20 http urlfilter",
                      "ip urlfilter server vendor websense 10.0.0.9"}, policy.getCommands())
    End Sub

    <Fact>
    Public Sub PolicyWithoutInstantMessagingHasNoAppfwBlock()
        Dim policy As Policy = NewPolicy("P1")
        policy.Email.Protocols(0).IsChecked = True

        Dim commands As List(Of String) = policy.getCommands()

        ' With no messaging protocol checked, no appfw block and no drop-pkt line are written; the
        ' output is only the inspect line for the checked mail protocol.
        Assert.Equal({"ip inspect name P1 " & policy.Email.Protocols(0).Name}, commands)
    End Sub

    <Fact>
    Public Sub DifferencesGiveCommandsOnlyForNewPolicyNames()
        Dim added As Policy = NewPolicy("NEW")
        added.ApplicationsAndProtocols.General(0).IsChecked = True
        Dim changed As Policy = NewPolicy("KEPT")
        changed.ApplicationsAndProtocols.General(0).IsChecked = True

        ' Keys present only in the wanted dictionary produce commands. Here KEPT differs from its
        ' running version and GONE exists only in the running set, yet neither adds anything to
        ' the expected output.
        Dim commands As List(Of String) = Policy.getDifferences(New Dictionary(Of String, Policy) From {{"NEW", added}, {"KEPT", changed}},
                                                                New Dictionary(Of String, Policy) From {{"KEPT", NewPolicy("KEPT")}, {"GONE", NewPolicy("GONE")}})

        Assert.Equal({"ip inspect name NEW " & added.ApplicationsAndProtocols.General(0).Name}, commands)
    End Sub

    <Fact>
    Public Sub CheckedApplicationsSortByNameWithOnePlaceholderForMessaging()
        Dim policy As Policy = NewPolicy("P1")
        policy.Email.Protocols.Single(Function(app) app.Name = "smtp").IsChecked = True
        policy.Email.Protocols.Single(Function(app) app.Name = "imap").IsChecked = True
        policy.IM.Protocols(0).IsChecked = True
        policy.IM.Protocols(1).IsChecked = True

        ' Two checked messaging protocols appear as the single entry "Application Security"
        ' alongside the checked mail protocols.
        Dim checkedApps As ApplicationBindingList = policy.getCheckedApplications()
        Dim resets As Integer = 0
        ' Counts the Reset notifications so the test can check that sorting raises exactly one of
        ' them.
        AddHandler checkedApps.ListChanged, Sub(sender, e) resets += If(e.ListChangedType = ListChangedType.Reset, 1, 0)
        CType(checkedApps, IBindingList).ApplySort(TypeDescriptor.GetProperties(GetType(Application))("Name"), ListSortDirection.Ascending)

        ' Sorting by Name in ascending order puts the capitalised placeholder ahead of "imap" and
        ' "smtp".
        Assert.Equal({"Application Security", "imap", "smtp"}, checkedApps.Select(Function(app) app.Name))
        Assert.Equal(1, resets)
    End Sub

    <Fact>
    Public Sub PolicyIsAssociatedThroughEitherDirectionByName()
        Dim policy As Policy = NewPolicy("P1")
        ' The interface policies are new objects that share only the name, so association is
        ' decided by name; a Nothing on either side is allowed.
        Dim inbound As New InterfaceZ With {.AppSecPolicyIn = New Policy With {.Name = "P1"}, .AppSecPolicyOut = Nothing}
        Dim other As New InterfaceZ With {.AppSecPolicyIn = Nothing, .AppSecPolicyOut = New Policy With {.Name = "P2"}}

        ' A match on the inbound side alone is enough; a list whose only policy is named P2 gives
        ' False.
        Assert.True(policy.isAssociated(New List(Of InterfaceZ) From {other, inbound}))
        Assert.False(policy.isAssociated(New List(Of InterfaceZ) From {other}))
    End Sub

    <Fact>
    Public Sub PoliciesDifferingOnlyInWirelessAreNotEqual()
        Dim policy As Policy = NewPolicy("P1")
        Dim other As Policy = NewPolicy("P1")
        ' A difference in a Wireless entry alone is enough to make two otherwise identical
        ' policies unequal, both through ValueEquals and through the comparer.
        other.ApplicationsAndProtocols.Wireless(0).IsChecked = True

        Assert.True(policy.ValueEquals(NewPolicy("P1")))
        Assert.False(policy.ValueEquals(other))
        Assert.False(New EqualityComparers.PolicyEqualityComparer().Equals(policy, other))
    End Sub

    <Fact>
    Public Sub CopiedPolicyEqualsItsSource()
        Dim policy As Policy = NewPolicy("P1")
        policy.ApplicationsAndProtocols.Voice(0).IsChecked = True
        policy.IM.Protocols(2).Action = "block"
        Dim copy As Policy = NewPolicy("P1")

        ' After CopyPolicy the copy equals its source, and changes made later to the source's Http
        ' settings or filter servers leave the copy untouched.
        copy.CopyPolicy(policy)

        Assert.True(copy.ValueEquals(policy))
        policy.Http.EnableAuditTrail = "on"
        policy.UrlFilterServers.Servers.Add(New FilterServer With {.Vendor = "websense"})
        Assert.NotEqual("on", copy.Http.EnableAuditTrail)
        Assert.Empty(copy.UrlFilterServers.Servers)
    End Sub

End Class
