Imports Xunit

Public Class TimeoutsTests

    <Fact>
    Public Sub ChangedTimeoutsAndThresholdsGiveTheirCommands()
        Dim wanted As New GlobalTimeouts With {.SynWaitTimeout = 20, .DNSIdleTimeout = 7, .MaxIncompleteSessionThreshold_Low = 300, .TCPMaxSessionsPerHost = 60, .TCPSessionBlockingTime = 10}

        ' TCPSessionBlockingTime is 10, yet the host line reads block-time 0 while
        ' TCPSessionBlockingEnabled is False. Only fields that differ from a new GlobalTimeouts
        ' appear, in this order.
        Assert.Equal({"ip inspect tcp synwait-time 20", "ip inspect dns-timeout 7", "ip inspect max-incomplete low 300", "ip inspect tcp max-incomplete host 60 block-time 0"},
                     wanted.getDifferences(New GlobalTimeouts))
        wanted.TCPSessionBlockingEnabled = True
        ' Once blocking is enabled, the same 10 comes through as block-time 10.
        Assert.Equal("ip inspect tcp max-incomplete host 60 block-time 10", wanted.getDifferences(New GlobalTimeouts).Last())
        Assert.Empty(New GlobalTimeouts().getDifferences(New GlobalTimeouts))
    End Sub

    <Fact>
    Public Sub AlertsSwitchedOnAndAuditOnGiveTheEnablingCommands()
        Dim wanted As New GlobalTimeouts With {.GlobalAlert = True, .GlobalAudit = True}
        Dim running As New GlobalTimeouts With {.GlobalAlert = False, .GlobalAudit = False}

        ' Alerts are written inverted: GlobalAlert on removes "alert-off", while audit on adds
        ' "audit-trail". Swapping the two sides gives the opposite forms.
        Assert.Equal({"no ip inspect alert-off", "ip inspect audit-trail"}, wanted.getDifferences(running))
        Assert.Equal({"ip inspect alert-off", "no ip inspect audit-trail"}, running.getDifferences(wanted))
    End Sub

    <Fact>
    Public Sub TimerTotalsSecondsAndIgnoresOutOfRangeParts()
        Dim lifetime As New Timer With {.Hours = 1, .Minutes = 2, .Seconds = 3}
        ' 25 is out of range for hours. The total of 3723 = 1×3600 + 2×60 + 3 shows Hours stays at
        ' 1.
        lifetime.Hours = 25

        Assert.Equal(3723, lifetime.GetTotalSeconds())
        ' An untouched Timer totals 86400 seconds, one full day.
        Assert.Equal(86400, New Timer().GetTotalSeconds())
    End Sub

End Class
