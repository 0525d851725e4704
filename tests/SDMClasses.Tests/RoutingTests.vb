Imports Xunit

''' <summary>
''' Each test builds the wanted objects, sometimes with a running list, and compares the exact
''' command lines or summary text they produce. The order inside the expected arrays is checked too.
''' </summary>
Public Class RoutingTests

    ''' <summary>
    ''' Only the IP of the new Network is set. Mask and Area keep the Network defaults, and the
    ''' tests rely on that when they expect bare "network" lines.
    ''' </summary>
    Private Shared Function NewNetwork(ip As String) As Network
        Dim net As New Network
        net.IPAddress.IP = ip
        Return net
    End Function

    <Fact>
    Public Sub RipAgainstItselfGivesNoCommands()
        Dim rip As New RIP With {.Version = 2}
        rip.Networks.Add(NewNetwork("10.0.0.0"))

        ' A running copy made by Clone matches the wanted RIP, so the diff has nothing to emit.
        ' Against an empty running list the whole block appears, including " no auto-summary",
        ' even though AutoSummary was never set.
        Assert.Empty(rip.GetCommands(New List(Of RIP) From {rip}, New List(Of RIP) From {CType(rip.Clone(), RIP)}))
        Assert.Equal(New Object() {"router rip", " version 2", " no auto-summary", " network 10.0.0.0", "exit"},
                     rip.GetCommands(New List(Of RIP) From {rip}, New List(Of RIP)).ToArray())
    End Sub

    <Fact>
    Public Sub OspfAndEigrpBlocksForNewProcessesAndRemovalOfOldOnes()
        Dim ospf As New OSPF With {.ProcessID = 1}
        ospf.Networks.Add(NewNetwork("10.0.0.0"))
        Dim eigrp As New EIGRP With {.ProcessID = 100, .AutoSummary = True}
        eigrp.Networks.Add(NewNetwork("172.16.0.0"))
        ' The protocols are held as IRoutingProtocol, so the single-argument GetCommands is also
        ' called through the interface.
        Dim protocols As New List(Of IRoutingProtocol) From {ospf, eigrp}

        Assert.Equal(New Object() {"router ospf 1", " network 10.0.0.0", "exit"}, protocols(0).GetCommands(ospf).ToArray())
        ' AutoSummary True gives an " auto-summary" line, placed ahead of the network lines.
        Assert.Equal(New Object() {"router eigrp 100", " auto-summary", " network 172.16.0.0", "exit"}, protocols(1).GetCommands(eigrp).ToArray())
        ' Process 1 in running equals the wanted clone and yields nothing. Process 2 exists only
        ' in running, so one removal line is all that comes out.
        Assert.Equal(New Object() {"no router ospf 2"},
                     ospf.GetCommands(New List(Of OSPF) From {ospf}, New List(Of OSPF) From {CType(ospf.Clone(), OSPF), New OSPF With {.ProcessID = 2}}).ToArray())
    End Sub

    <Fact>
    Public Sub StaticRoutesToANetworkOrAllTrafficThroughATunnel()
        Dim serial As New InterfaceZ With {.Type = New Serial, .Number = "0/0"}
        Dim route As New StaticRouting With {.IFace = serial}
        route.IPAddress.IP = "192.168.10.0"
        route.IPAddress.SubnetMask = "255.255.255.0"
        Dim tunnel As New Tunnel With {.TunnelSource = serial}
        tunnel.TunnelDestination.IP = "203.0.113.5"
        ' A route on a Tunnel interface with RouteAll set sends all traffic through that tunnel.
        Dim routeAll As New StaticRouting With {.RouteAll = True, .IFace = New InterfaceZ With {.Type = tunnel, .Number = "0"}}

        Assert.Equal(New Object() {"ip route 192.168.10.0 255.255.255.0 Serial0/0"}, route.GetCommands(CObj(route)).ToArray())
        Assert.Equal(New Object() {"ip route 0.0.0.0 0.0.0.0 Tunnel0", "ip route 203.0.113.5 255.255.255.255 Serial0/0"}, routeAll.GetCommands(routeAll).ToArray())
        ' Summary detail lines are indented sixteen spaces, and the mask is written dotted after a
        ' slash rather than as a prefix length.
        Assert.Equal({"Routing Information:", "                Traffic to network 192.168.10.0/255.255.255.0 will be routed through this tunnel."}, route.GetSummaryForGRE())
        Assert.Equal("                All traffic will be routed through this tunnel.", routeAll.GetSummaryForGRE()(1))
        Dim widened As StaticRouting = route.Clone()
        widened.IPAddress.SubnetMask = "255.255.0.0"
        Assert.Equal(New Object() {"ip route 192.168.10.0 255.255.0.0 Serial0/0", "no ip route 192.168.10.0 255.255.255.0 Serial0/0"},
                     widened.GetCommands(New List(Of StaticRouting) From {widened}, New List(Of StaticRouting) From {route}).ToArray())
        ' This is called on route, but the wanted list is empty, so every running entry is
        ' withdrawn and both lines routeAll produced return prefixed with "no ".
        Assert.Equal(New Object() {"no ip route 0.0.0.0 0.0.0.0 Tunnel0", "no ip route 203.0.113.5 255.255.255.255 Serial0/0"},
                     route.GetCommands(New List(Of StaticRouting), New List(Of StaticRouting) From {routeAll}).ToArray())
    End Sub

    <Fact>
    Public Sub NetworkDiffsAddNewAndRemoveMissingNetworks()
        Dim kept As Network = NewNetwork("10.1.0.0")
        Dim added As Network = NewNetwork("10.2.5.0")
        added.IPAddress.SubnetMask = "255.255.0.0"
        Dim areaChanged As Network = NewNetwork("10.1.0.0")
        areaChanged.Area = 1

        Dim commands As ArrayList = kept.GetCommands(New List(Of Network) From {kept, added}, New List(Of Network) From {kept.Clone(), areaChanged, NewNetwork("10.3.0.0")})

        Assert.Equal(New Object() {" network 10.2.0.0", "no  network 10.1.0.0", "no  network 10.3.0.0"}, commands.ToArray())
    End Sub

    <Fact>
    Public Sub RoutingProtocolsDescribeThemselvesForTheGreWizard()
        Dim rip As New RIP With {.Version = 1}
        rip.Networks.Add(NewNetwork("192.168.0.0"))
        Dim ospf As New OSPF With {.ProcessID = 1}
        ospf.Networks.Add(NewNetwork("10.0.0.0"))
        Dim eigrp As New EIGRP With {.ProcessID = 100}
        eigrp.Networks.Add(NewNetwork("172.16.0.0"))

        ' RIP Version 1 is reported as "Default". Each summary is the protocol line, one indented
        ' detail line, then the advertised networks.
        Assert.Equal({"Routing Protocol: RIP", "                RIP Version: Default", "Private networks advertised:", "                192.168.0.0"}, rip.GetSummaryForGRE())
        Assert.Equal({"Routing Protocol: OSPF", "                Process ID: 1", "Private networks advertised:", "                10.0.0.0"}, ospf.GetSummaryForGRE())
        Assert.Equal({"Routing Protocol: EIGRP", "                Process ID: 100", "Private networks advertised:", "                172.16.0.0"}, eigrp.GetSummaryForGRE())
    End Sub

End Class
