Imports Xunit

Public Class VpnTests

    Private Shared Function NewDynamicMap(name As String) As CryptoDynamicMap
        Dim map As New CryptoDynamicMap With {.Name = name, .Sequence = 65535, .ClientConfiguration = "respond"}
        map.DynamicMapName.Name = "DYN"
        map.DynamicMapName.TransformSet.Name = "TS"
        map.DynamicMapName.SecAssocLifetimeSeconds = 3600
        map.DynamicMapName.ReverseRoute = True
        Return map
    End Function

    <Fact>
    Public Sub CryptoDynamicMapCommandsForNewChangedAndRemovedMaps()
        Dim map As CryptoDynamicMap = NewDynamicMap("VPN")

        Assert.Equal(New Object() {"crypto dynamic-map DYN 65535", " set transform-set TS", " set security-association lifetime seconds 3600",
                                   " reverse-route", " exit", "crypto map VPN client configuration address respond",
                                   "crypto map VPN 65535 ipsec-isakmp dynamic DYN"}, map.GetCommands(map).ToArray())
        Assert.Empty(map.GetCommands(New List(Of CryptoDynamicMap) From {map}, New List(Of CryptoDynamicMap) From {CType(map.Clone(), CryptoDynamicMap)}))

        Dim changed As CryptoDynamicMap = NewDynamicMap("VPN")
        changed.IsakmpAuth = "GROUPS"
        Dim commands As ArrayList = changed.GetCommands(New List(Of CryptoDynamicMap) From {changed}, New List(Of CryptoDynamicMap) From {map, NewDynamicMap("OLD")})
        Assert.Contains("crypto map VPN isakmp authorization list GROUPS", commands.Cast(Of String))
        Assert.Equal("no crypto dynamic-map DYN 65535", CStr(commands(commands.Count - 1)))
    End Sub

    <Fact>
    Public Sub UnchangedIkePolicyHeldAsAnotherObjectGivesNoCommands()
        Dim policy As New IKEPolicy With {.Priority = 10, .Encryption = "aes_256", .Hash = "sha_1", .DHGroup = "group2", .Authentication = "pre_share"}

        Assert.Empty(policy.GetCommands(New List(Of IKEPolicy) From {policy}, New List(Of IKEPolicy) From {CType(policy.Clone(), IKEPolicy)}))
    End Sub

    <Fact>
    Public Sub ChangedIkeKeyRemovesTheOldKeyAndSetsTheNewOne()
        Dim oldKey As New IKEKey With {.IPAddress = "203.0.113.5", .Key = "old"}
        Dim newKey As New IKEKey With {.IPAddress = "203.0.113.5", .Key = "new"}

        Assert.Equal(New Object() {"no crypto isakmp key [Key]old[/Key] address 203.0.113.5", "crypto isakmp key [Key]new[/Key] address 203.0.113.5"},
                     newKey.GetCommands(New List(Of IKEKey) From {newKey}, New List(Of IKEKey) From {oldKey}).ToArray())
    End Sub

    <Fact>
    Public Sub GroupPolicyWithChangedDnsAndMaxUsersGivesTheGroupBlock()
        Dim oldGroup As New GroupPolicy With {.Name = "Sales", .DNS = "10.0.0.5", .MaxConnections = 10}
        Dim newGroup As New GroupPolicy With {.Name = "Sales", .DNS = "10.0.0.6", .MaxConnections = 20}

        Dim commands As ArrayList = newGroup.GetCommands(New List(Of GroupPolicy) From {newGroup}, New List(Of GroupPolicy) From {oldGroup})

        Assert.Equal(New Object() {"crypto isakmp client configuration group Sales", " max-users 20", " exit"}, commands.ToArray())
    End Sub

End Class
