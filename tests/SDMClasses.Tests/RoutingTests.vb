Imports Xunit

Public Class RoutingTests

    Private Shared Function NewNetwork(ip As String) As Network
        Dim net As New Network
        net.IPAddress.IP = ip
        Return net
    End Function

    <Fact>
    Public Sub RipAgainstItselfGivesNoCommands()
        Dim rip As New RIP With {.Version = 2}
        rip.Networks.Add(NewNetwork("10.0.0.0"))

        Assert.Empty(rip.GetCommands(New List(Of RIP) From {rip}, New List(Of RIP) From {CType(rip.Clone(), RIP)}))
        Assert.Equal(New Object() {"router rip", " version 2", " no auto-summary", " network 10.0.0.0", "exit"},
                     rip.GetCommands(New List(Of RIP) From {rip}, New List(Of RIP)).ToArray())
    End Sub

    <Fact>
    Public Sub OspfAndEigrpDescribeThemselvesForTheGreWizard()
        Dim ospf As New OSPF With {.ProcessID = 1}
        ospf.Networks.Add(NewNetwork("10.0.0.0"))
        Dim eigrp As New EIGRP With {.ProcessID = 100}
        eigrp.Networks.Add(NewNetwork("172.16.0.0"))

        Assert.Equal({"Routing Protocol: OSPF", "                Process ID: 1", "Private networks advertised:", "                10.0.0.0"}, ospf.GetSummaryForGRE())
        Assert.Equal({"Routing Protocol: EIGRP", "                Process ID: 100", "Private networks advertised:", "                172.16.0.0"}, eigrp.GetSummaryForGRE())
    End Sub

End Class
