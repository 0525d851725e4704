Imports Xunit

''' <summary>
''' Tests for QoS class maps and policy maps: protocol text, serialized input, lookup by name and
''' equality.
''' </summary>
Public Class QosTests

    <Fact>
    Public Sub ProtocolsStringJoinsTheMatchedProtocols()
        Dim map As New ClassMap
        Dim serializer As New BosonSerialization.Serializer
        ' A map with no matches gives an empty string, not Nothing.
        Assert.Equal("", map.ProtocolsString)

        map.AddProtocol(serializer.SerializeObject(New ClassMapMatchType With {.Protocol = "tcp"}))
        map.AddProtocol(serializer.SerializeObject(New ClassMapMatchType With {.Protocol = "udp"}))

        ' Protocols are joined in the order they were added, separated by a comma and a space.
        Assert.Equal("tcp, udp", map.ProtocolsString)
    End Sub

    <Fact>
    Public Sub PolicyMapsAreFoundByNameAndTakeSerializedEntries()
        Dim maps As New List(Of PolicyMap) From {New PolicyMap With {.PolicyName = "A"}, New PolicyMap With {.PolicyName = "B"}}
        Dim serializer As New BosonSerialization.Serializer

        maps(1).AddClassMapList(serializer.SerializeObject(New PolicyMapSubclass With {.Percent = 30}))
        ' The text of a ClassMap is not a policy-map entry, so it is ignored and only the entry
        ' with 30 percent is kept.
        maps(1).AddClassMapList(serializer.SerializeObject(New ClassMap))

        ' The lookup gives the index in the list, or -1 when no name matches.
        Assert.Equal(1, PolicyMap.GetPolicyByName("B", maps))
        Assert.Equal(-1, PolicyMap.GetPolicyByName("C", maps))
        Assert.Equal(30, maps(1).ClassMapList.Single().Percent)
    End Sub

    <Fact>
    Public Sub PolicyMapWithDefaultEntryEqualsItsCopy()
        Dim map As New PolicyMap With {.PolicyName = "QOS"}
        map.ClassMapList.Add(New PolicyMapSubclass With {.Percent = 20})
        Dim copy As New PolicyMap With {.PolicyName = "QOS"}
        copy.ClassMapList.Add(New PolicyMapSubclass With {.Percent = 20})

        Assert.True(map.ValueEquals(copy))
        copy.ClassMapList(0).Queuing = "priority"
        ' Queuing takes part in equality, so changing it on one entry alone breaks the match.
        Assert.False(map.ValueEquals(copy))
    End Sub

    <Fact>
    Public Sub ClassMapMatchingOnlyAProtocolEqualsItsClone()
        Dim map As New ClassMap With {.MapName = "VOICE"}
        map.MatchList.Add(New ClassMapMatchType With {.Protocol = "rtp"})

        Assert.True(map.ValueEquals(CType(map.Clone(), ClassMap)))
    End Sub

End Class
