Imports Xunit

Public Class QosTests

    <Fact>
    Public Sub PolicyMapWithDefaultEntryEqualsItsCopy()
        Dim map As New PolicyMap With {.PolicyName = "QOS"}
        map.ClassMapList.Add(New PolicyMapSubclass With {.Percent = 20})
        Dim copy As New PolicyMap With {.PolicyName = "QOS"}
        copy.ClassMapList.Add(New PolicyMapSubclass With {.Percent = 20})

        Assert.True(map.ValueEquals(copy))
        copy.ClassMapList(0).Queuing = "priority"
        Assert.False(map.ValueEquals(copy))
    End Sub

    <Fact>
    Public Sub ClassMapMatchingOnlyAProtocolEqualsItsClone()
        Dim map As New ClassMap With {.MapName = "VOICE"}
        map.MatchList.Add(New ClassMapMatchType With {.Protocol = "rtp"})

        Assert.True(map.ValueEquals(CType(map.Clone(), ClassMap)))
    End Sub

End Class
