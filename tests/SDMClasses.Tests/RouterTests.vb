Imports Xunit

''' <summary>
''' Tests for a router's serialized add methods, its settings, its lookups, its equality regardless
''' of order, the comparers' handling of Nothing, and cloning.
''' </summary>
Public Class RouterTests

    ''' <summary>
    ''' Builds a serial interface with the given IP address and a /30 mask.
    ''' </summary>
    Private Shared Function NewSerial(number As String, ip As String) As InterfaceZ
        Dim iface As New InterfaceZ With {.Type = New Serial, .Number = number}
        iface.IPAddress.IP = ip
        iface.IPAddress.SubnetMask = "255.255.255.252"
        Return iface
    End Function

    <Fact>
    Public Sub AddInterfaceTakesSerializedInterfaceAndIgnoresOtherTypes()
        Dim router As New Router
        Dim serializer As New BosonSerialization.Serializer

        router.AddInterface(serializer.SerializeObject(NewSerial("0/0", "192.168.1.1")))
        router.AddInterface(serializer.SerializeObject(New AccessList))

        ' Only the deserialized interface is counted; the access-list text adds nothing.
        Assert.Equal(1, router.NumberOfTotalInterfaces)
        Assert.Equal("192.168.1.1", router.GetInterface("Serial0/0").IPAddress.IP)
    End Sub

    <Fact>
    Public Sub EnableLevelKeepsItsValueOutsideZeroToFifteen()
        Dim router As New Router
        router.SetEnableLevel(15)
        ' 16 is outside 0 to 15, so it is ignored and the level stays at 15.
        router.SetEnableLevel(16)

        Assert.Equal(15, router.EnableLevel)
    End Sub

    <Fact>
    Public Sub BannersKeepTheTextBeforeTheEndKey()
        Dim router As New Router
        router.SetMOTD("^", "Authorised access only^C")
        router.SetLoginBanner("#", "Hello#world#")

        ' The banner keeps only the text before the first end key, so "Hello#world#" becomes
        ' "Hello" and the "^C" after the caret is dropped.
        Assert.Equal("Authorised access only", router.MOTD)
        Assert.Equal("Hello", router.LoginBanner)
    End Sub

    <Fact>
    Public Sub LookUpsFindByNameAndGiveEmptyResultsOtherwise()
        Dim router As New Router
        router.Interfaces.Add(NewSerial("0/0", "192.168.1.1"))
        router.Interfaces.Add(NewSerial("0/1", "192.168.2.1"))
        router.DhcpPools.Add(New DhcpPool With {.Name = "LAN"})
        router.DhcpPools.Add(New DhcpPool With {.Name = "GUEST"})

        ' An unknown name gives an interface with an empty name, not Nothing.
        Assert.Equal("", router.GetInterface("Serial9/9").Name)
        Assert.Equal({"Serial0/0", "Serial0/1"}, router.GetAllInterfacesNames().Cast(Of String)())
        ' Lookup by IP gives back the same instance that is in the list, or Nothing when no
        ' interface has that address.
        Assert.Same(router.Interfaces(1), InterfaceZ.GetIFaceByIP(router.Interfaces, "192.168.2.1"))
        Assert.Null(InterfaceZ.GetIFaceByIP(router.Interfaces, "10.9.9.9"))
        Assert.Equal(1, router.GetIndexOfDhcpPoolByName("GUEST"))
        Assert.Equal(-1, router.GetIndexOfDhcpPoolByName("DMZ"))
    End Sub

    <Fact>
    Public Sub AddMethodsTakeTheirOwnTypeOnly()
        Dim router As New Router
        Dim serializer As New BosonSerialization.Serializer
        ' The text of an InterfaceZ is not the type that any of the four add methods expects, so
        ' each of them must ignore it.
        Dim other As String = serializer.SerializeObject(New InterfaceZ)

        router.AddAccessList(serializer.SerializeObject(New AccessList With {.Number = 10}))
        router.AddLocalPool(serializer.SerializeObject(New LocalPool With {.Name = "VPN"}))
        router.AddQoSPolicy(serializer.SerializeObject(New PolicyMap With {.PolicyName = "QOS"}))
        router.AddDhcpPool(serializer.SerializeObject(New DhcpPool With {.Name = "LAN"}))
        router.AddAccessList(other)
        router.AddLocalPool(other)
        router.AddQoSPolicy(other)
        router.AddDhcpPool(other)

        Assert.Equal(10, router.AccessLists.Single().Number)
        Assert.Equal("VPN", router.LocalPools.Single().Name)
        Assert.Equal("QOS", router.PolicyMap.Single().PolicyName)
        Assert.Equal("LAN", router.DhcpPools.Single().Name)
    End Sub

    <Fact>
    Public Sub RoutersWithTheSamePartsInAnotherOrderAreValueEqual()
        Dim first As New Router
        Dim second As New Router
        For Each router As Router In {first, second}
            router.Crypto.IKEKeys.Add(New IKEKey With {.IPAddress = "203.0.113.5", .Key = "a"})
            router.Crypto.IKEKeys.Add(New IKEKey With {.IPAddress = "203.0.113.6", .Key = "b"})
        Next
        first.AccessLists.Add(New AccessList With {.Number = 100})
        first.AccessLists.Add(New AccessList With {.Number = 101})
        second.AccessLists.Add(New AccessList With {.Number = 101})
        second.AccessLists.Add(New AccessList With {.Number = 100})
        ' The access lists and IKE keys are in opposite orders on the two routers, yet the routers
        ' are still expected to be equal.
        second.Crypto.IKEKeys.Reverse()

        Assert.True(first.ValueEquals(second))
        ' A single key change makes the crypto settings differ and, through them, the whole
        ' router.
        second.Crypto.IKEKeys(0).Key = "changed"
        Assert.False(first.Crypto.ValueEquals(second.Crypto))
        Assert.False(first.ValueEquals(second))
    End Sub

    <Fact>
    Public Sub ComparersTakeNothingFieldsAndNothingItems()
        Dim server As New AppSec.FilterServer With {.Vendor = "websense"}
        Dim app As New AppSec.Application With {.Name = "smtp"}

        Assert.True(New EqualityComparers.FilterServerEqualityComparer().Equals(server, New AppSec.FilterServer With {.Vendor = "websense"}))
        Assert.False(server.ValueEquals(New AppSec.FilterServer With {.Vendor = "websense", .IPAddress = "10.0.0.9"}))
        ' A Nothing field is not equal to the value that a new object holds by default, so
        ' defaults are not Nothing.
        Assert.False(New EqualityComparers.GroupPolicyEqualityComparer().Equals(New GroupPolicy With {.DNS = Nothing}, New GroupPolicy))
        Assert.False(New EqualityComparers.AccessListLineEqualityComparer().Equals(New AccessListLine With {.SourcePort = Nothing}, New AccessListLine))
        Assert.False(New EqualityComparers.ApplicationEqualityComparer().Equals(New AppSec.Application With {.Description = Nothing}, New AppSec.Application))
        Assert.False(New EqualityComparers.ClassMapEqualityComparer().Equals(New ClassMap With {.Description = Nothing}, New ClassMap))
        ' Hashing a Nothing list gives 0 rather than throwing.
        Assert.Equal(0, New EqualityComparers.AccessListEqualityComparer().GetHashCode(Nothing))
        ' A Nothing item adds nothing to the list hash, so the list with a trailing Nothing hashes
        ' like the list without it.
        Assert.Equal(New EqualityComparers.ApplicationEqualityComparer().GetListHashCode({app}),
                     New EqualityComparers.ApplicationEqualityComparer().GetListHashCode({app, Nothing}))
    End Sub

    <Fact>
    Public Sub CloneIsValueEqualAndIndependent()
        Dim router As New Router
        router.SetHostname("edge")
        router.Interfaces.Add(NewSerial("0/0", "192.168.1.1"))
        router.AccessLists.Add(New AccessList With {.Number = 100})
        router.Interfaces.Add(New InterfaceZ With {.Type = New Loopback, .Number = "0"})
        Dim policy As New AppSec.Policy With {.Name = "P1"}
        policy.Initialize()
        router.AppSecPolicies.Add(policy.Name, policy)
        router.PolicyMap.Add(New PolicyMap With {.PolicyName = "QOS"})
        router.PolicyMap(0).ClassMapList.Add(New PolicyMapSubclass)
        router.RoutingProtocols.Add(New RIP)
        router.Crypto.IKEPolicies.Add(New IKEPolicy With {.Priority = 10})

        ' The router holds interfaces, access lists, policies, QoS maps, routing protocols and
        ' crypto settings, so the clone must copy each kind.
        Dim copy As Router = CType(router.Clone(), Router)

        Assert.True(copy.ValueEquals(router))
        ' Changing an address on the clone must break equality, which shows that the clone has its
        ' own interfaces.
        copy.Interfaces(0).IPAddress.IP = "192.168.1.2"
        Assert.False(copy.ValueEquals(router))
    End Sub

End Class
