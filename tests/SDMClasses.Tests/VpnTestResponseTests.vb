Imports Xunit

Public Class VpnTestResponseTests

    <Fact>
    Public Sub ActivitiesKeepTheirDetailsAndReasonsTheirActions()
        Dim response As New VPNTestResponse
        response.AddActivity("Checking interface", "Success")
        response.AddActivity("Pinging peer", "Failure")
        ' Detail indexes are zero-based, so 1 attaches to the second activity, "Pinging peer".
        ' Index 5 is past the two activities and is dropped, so lookups there come back empty
        ' instead of failing.
        response.AddDetailedActivity(1, "No reply from 203.0.113.5")
        response.AddDetailedActivity(5, "ignored")
        response.AddReason("Peer unreachable", "Check the route to the peer")

        Assert.Equal(2, response.ActivitiesCount)
        Assert.Equal("Failure", response.Activities(1).Status)
        Assert.Equal({"No reply from 203.0.113.5"}, response.GetDetailedActivites(1))
        Assert.Equal(0, response.GetDetailedActivitesCount(0))
        Assert.Empty(response.GetDetailedActivites(5))
        Assert.Equal(1, response.ReasonsCount)
        Assert.Equal("Check the route to the peer", response.Reasons(0).Action)
    End Sub

End Class
