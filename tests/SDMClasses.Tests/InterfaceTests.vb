Imports Xunit

''' <summary>
''' Tests for interface status counts, names and equality, for deep clones and copies of several
''' part types, and for tunnel commands.
''' </summary>
Public Class InterfaceTests

    ''' <summary>
    ''' Builds an interface with the given type, number and the two status texts that the counts
    ''' read.
    ''' </summary>
    Private Shared Function NewInterface(type As IInterfaceType, number As String, lineStatus As String, protocolStatus As String) As InterfaceZ
        Return New InterfaceZ With {.Type = type, .Number = number, .LineStatus = lineStatus, .ProtocolStatus = protocolStatus}
    End Function

    <Fact>
    Public Sub CountsUpDownLanAndWanInterfaces()
        ' The expected counts treat the status text without regard to case. An interface counts as
        ' up only when both its line and protocol status read up, so entries 0 and 2 are up and
        ' entries 1 and 3 are down. FastEthernet and Ethernet count as LAN, Serial counts as WAN,
        ' and Loopback counts as neither.
        Dim interfaces As New List(Of InterfaceZ) From {
            NewInterface(New FastEthernet, "0/0", "UP", "Up"),
            NewInterface(New Ethernet, "0/1", "up", "down"),
            NewInterface(New Serial, "0/0", "up", "up"),
            NewInterface(New Loopback, "0", "administratively down", "up")}

        Assert.Equal(2, InterfaceZ.GetTotalUp(interfaces))
        Assert.Equal(2, InterfaceZ.GetTotalDown(interfaces))
        Assert.Equal(2, InterfaceZ.GetTotalLan(interfaces))
        Assert.Equal(1, InterfaceZ.GetTotalWan(interfaces))
        Assert.True(interfaces(0).IsUp())
        Assert.Equal("Up", interfaces(0).Status)
        Assert.Equal("Down", interfaces(3).Status)
        Assert.Equal("FastEthernet0/0", interfaces(0).Name)
    End Sub

    <Fact>
    Public Sub LoopbackInterfaceEqualsItsClone()
        Dim loopback As New InterfaceZ With {.Type = New Loopback, .Number = "0"}
        loopback.IPAddress.IP = "1.1.1.1"

        Assert.True(loopback.ValueEquals(CType(loopback.Clone(), InterfaceZ)))
        ' The same number on a different interface type is not equal.
        Assert.False(loopback.ValueEquals(New InterfaceZ With {.Type = New Serial, .Number = "0"}))
    End Sub

    <Fact>
    Public Sub ClonesAndCopiesEqualTheirSourceAndShareNoParts()
        Dim iface As New InterfaceZ With {.Type = New FastEthernet, .Number = "0/0"}
        iface.IPAddress.IP = "10.0.0.1"
        iface.AccessRuleIn.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .SourceIP = "any"})
        ' A TypeName that is set replaces the type's own name in Name, and the clone keeps it,
        ' giving "GigabitEthernet0/0".
        iface.TypeName = "GigabitEthernet"
        Dim ifaceClone As InterfaceZ = CType(iface.Clone(), InterfaceZ)

        Dim acl As New AccessList With {.Number = 100}
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "deny", .Protocol = "ip", .SourceIP = "any", .DestinationIP = "any"})
        Dim aclCopy As New AccessList
        ' Copy discards these two blank lines, since the copy afterwards equals a source that has
        ' only one line.
        aclCopy.ACLLines.AddRange({New AccessListLine, New AccessListLine})
        aclCopy.Copy(acl)

        Dim map As New CryptoStaticMap With {.Name = "VPN", .Sequence = 10, .Peer = "203.0.113.5"}
        map.MatchAddress.Number = 101
        Dim mapClone As CryptoStaticMap = CType(map.Clone(), CryptoStaticMap)
        Dim mapCopy As New CryptoStaticMap
        mapCopy.Copy(map)
        Dim maps As New List(Of CryptoStaticMap) From {New CryptoStaticMap With {.Name = "OLD"}, New CryptoStaticMap With {.Name = "OLD", .Sequence = 20}}
        ' CopyList leaves only a copy of map, replacing both OLD entries.
        CryptoStaticMap.CopyList(maps, New List(Of CryptoStaticMap) From {map})

        Dim pool As New DhcpPool With {.Name = "LAN", .PoolNetwork = "10.0.0.0", .PoolMask = "255.255.255.0"}
        Dim poolClone As DhcpPool = CType(pool.Clone(), DhcpPool)

        Assert.True(ifaceClone.ValueEquals(iface))
        Assert.Equal("GigabitEthernet0/0", ifaceClone.Name)
        Assert.True(map.ValueEquals(maps.Single()))
        Assert.True(aclCopy.ValueEquals(acl))
        Assert.True(mapClone.ValueEquals(map))
        Assert.True(mapCopy.ValueEquals(map))
        Assert.True(poolClone.ValueEquals(pool))

        ' Each change to a clone or copy is checked against its source below, so none of these
        ' objects may share a nested part with the object it came from.
        ifaceClone.IPAddress.IP = "10.0.0.2"
        ifaceClone.AccessRuleIn.ACLLines(0).HandlePacket = "deny"
        aclCopy.ACLLines(0).IsLogged = True
        mapClone.MatchAddress.Number = 102
        mapCopy.MatchAddress.Number = 103
        poolClone.PoolNetwork = "10.1.0.0"
        Assert.Equal("10.0.0.1", iface.IPAddress.IP)
        Assert.Equal("permit", iface.AccessRuleIn.ACLLines(0).HandlePacket)
        Assert.False(acl.ACLLines(0).IsLogged)
        Assert.Equal(101, map.MatchAddress.Number)
        Assert.Equal("10.0.0.0", pool.PoolNetwork)
    End Sub

    <Fact>
    Public Sub TunnelCommandsForNewAndRemovedTunnels()
        ' Settings of the new tunnel are written with a leading space, as interface sub-commands;
        ' path MTU gives the path-mtu-discovery line.
        Dim tunnel As New Tunnel With {.MTUBytes = 1400, .PathMTU = True}
        tunnel.AppliedCryptoMap.Name = "VPN"
        tunnel.TunnelSource = New InterfaceZ With {.Type = New Serial, .Number = "0/0"}
        tunnel.TunnelDestination.IP = "203.0.113.5"
        Dim old As New Tunnel With {.MTUBytes = 1500}

        Dim commands As ArrayList = tunnel.GetCommands(New List(Of Tunnel) From {tunnel}, New List(Of Tunnel) From {old})

        ' The old tunnel's MTU is undone by prefixing "no " to its own command line, which keeps
        ' that line's leading space.
        Assert.Equal(New Object() {" ip mtu 1400", " crypto map VPN", " tunnel source Serial0/0", " tunnel destination 203.0.113.5",
                                   " tunnel path-mtu-discovery", "no  ip mtu 1500"}, commands.ToArray())
        ' A tunnel compared with an equal running tunnel gives no commands.
        Assert.Empty(tunnel.GetCommands(tunnel, New List(Of Tunnel) From {tunnel}))
    End Sub

End Class
