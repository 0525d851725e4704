Imports Xunit

Public Class TimeoutsTests

    <Fact>
    Public Sub AlertsSwitchedOnAndAuditOnGiveTheEnablingCommands()
        Dim wanted As New GlobalTimeouts With {.GlobalAlert = True, .GlobalAudit = True}
        Dim running As New GlobalTimeouts With {.GlobalAlert = False, .GlobalAudit = False}

        Assert.Equal({"no ip inspect alert-off", "ip inspect audit-trail"}, wanted.getDifferences(running))
        Assert.Equal({"ip inspect alert-off", "no ip inspect audit-trail"}, running.getDifferences(wanted))
    End Sub

End Class
