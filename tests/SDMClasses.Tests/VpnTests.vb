Imports Xunit

Public Class VpnTests

    ''' <summary>
    ''' Maps built here all share dynamic map DYN, sequence 65535, transform set TS, lifetime 3600
    ''' and reverse-route; only the crypto map name varies.
    ''' </summary>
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

        ' A new map gives the dynamic-map block closed by " exit", then the client configuration
        ' and crypto map lines that bind DYN to map VPN.
        Assert.Equal(New Object() {"crypto dynamic-map DYN 65535", " set transform-set TS", " set security-association lifetime seconds 3600",
                                   " reverse-route", " exit", "crypto map VPN client configuration address respond",
                                   "crypto map VPN 65535 ipsec-isakmp dynamic DYN"}, map.GetCommands(map).ToArray())
        Assert.Empty(map.GetCommands(New List(Of CryptoDynamicMap) From {map}, New List(Of CryptoDynamicMap) From {CType(map.Clone(), CryptoDynamicMap)}))

        Dim changed As CryptoDynamicMap = NewDynamicMap("VPN")
        changed.IsakmpAuth = "GROUPS"
        ' changed differs from the running VPN only in IsakmpAuth, and OLD exists only in running.
        Dim commands As ArrayList = changed.GetCommands(New List(Of CryptoDynamicMap) From {changed}, New List(Of CryptoDynamicMap) From {map, NewDynamicMap("OLD")})
        Assert.Contains("crypto map VPN isakmp authorization list GROUPS", commands.Cast(Of String))
        ' The removal comes last and names dynamic map DYN 65535, which OLD shares with VPN,
        ' rather than crypto map OLD.
        Assert.Equal("no crypto dynamic-map DYN 65535", CStr(commands(commands.Count - 1)))
    End Sub

    Private Shared Function NewIkePolicy(priority As Integer, authentication As String) As IKEPolicy
        ' Values use underscores, and the command text rewrites them: aes_256 becomes "aes 256",
        ' sha_1 becomes "sha", group2 becomes "group 2".
        Return New IKEPolicy With {.Priority = priority, .Encryption = "aes_256", .Hash = "sha_1", .DHGroup = "group2", .Authentication = authentication}
    End Function

    <Fact>
    Public Sub IkePolicyCommandsForNewChangedUnchangedAndRemovedPolicies()
        Dim policy As IKEPolicy = NewIkePolicy(10, "pre_share")
        Dim changed As IKEPolicy = NewIkePolicy(10, "rsa_sig")

        ' lifetime 86400 appears though it is never set, and this full block ends with " exit "
        ' carrying a trailing space.
        Assert.Equal(New Object() {"crypto isakmp policy 10", " authentication pre-share", " encryption aes 256", " hash sha", " group 2", " lifetime 86400", " exit "},
                     policy.GetCommands(policy).ToArray())
        Assert.Empty(policy.GetCommands(New List(Of IKEPolicy) From {policy}, New List(Of IKEPolicy) From {CType(policy.Clone(), IKEPolicy)}))
        ' Same priority 10 with only Authentication changed reopens the policy with just that
        ' line. Priority 20 is only in running and is removed by number.
        Assert.Equal(New Object() {"crypto isakmp policy 10", " authentication rsa-sig", " exit", "no crypto isakmp policy 20"},
                     changed.GetCommands(New List(Of IKEPolicy) From {changed}, New List(Of IKEPolicy) From {policy, NewIkePolicy(20, "pre_share")}).ToArray())
    End Sub

    <Fact>
    Public Sub RsaSignatureChecksLookAtAllPoliciesOrTheFirst()
        Dim policies As New List(Of IKEPolicy) From {NewIkePolicy(10, "pre_share"), NewIkePolicy(20, "RSA_SIG")}

        ' "RSA_SIG" in upper case still counts as an RSA signature policy.
        Assert.True(IKEPolicy.DoesRsaSigExist(policies))
        ' CheckRsaSigPriority goes by list order, not by Priority. It is False with priority 10
        ' first; after Reverse the priority 20 RSA policy leads and it turns True.
        Assert.False(IKEPolicy.CheckRsaSigPriority(policies))
        policies.Reverse()
        Assert.True(IKEPolicy.CheckRsaSigPriority(policies))
        Assert.False(IKEPolicy.DoesRsaSigExist(New List(Of IKEPolicy) From {NewIkePolicy(10, "pre_share")}))
    End Sub

    <Fact>
    Public Sub ChangedIkeKeyRemovesTheOldKeyAndSetsTheNewOne()
        Dim oldKey As New IKEKey With {.IPAddress = "203.0.113.5", .Key = "old"}
        Dim newKey As New IKEKey With {.IPAddress = "203.0.113.5", .Key = "new"}

        ' For a changed key, the old key is removed before the new one is set, and the key text
        ' sits between [Key] and [/Key] markers.
        Assert.Equal(New Object() {"no crypto isakmp key [Key]old[/Key] address 203.0.113.5", "crypto isakmp key [Key]new[/Key] address 203.0.113.5"},
                     newKey.GetCommands(New List(Of IKEKey) From {newKey}, New List(Of IKEKey) From {oldKey}).ToArray())
        ' Both keys share this address, and the first in the list comes back as the same instance.
        ' An unknown address gives Nothing.
        Assert.Same(newKey, IKEKey.GetKeyByAddress("203.0.113.5", New List(Of IKEKey) From {newKey, oldKey}))
        Assert.Null(IKEKey.GetKeyByAddress("203.0.113.9", New List(Of IKEKey) From {oldKey}))
    End Sub

    <Fact>
    Public Sub IkeAndIpsecProfileCommandsForNewChangedAndRemovedProfiles()
        Dim ike As New IKEProfile With {.Name = "IKE", .GroupPolicyAaaAuth = "GROUPS", .MatchGroup = "Sales", .VirtualTunnelInterface = 1}
        Dim ikeChanged As New IKEProfile With {.Name = "IKE", .GroupPolicyAaaAuth = "GROUPS", .MatchGroup = "Staff", .VirtualTunnelInterface = 1}
        Dim ipsec As New IPSecProfile With {.Name = "PROF"}
        ipsec.TransformSet.Name = "TS"
        ' Copy puts ike's values into the profile held by ipsec, which is why "set isakmp-profile
        ' IKE" appears below.
        ipsec.IKEProfile.Copy(ike)
        Dim ipsecChanged As IPSecProfile = CType(ipsec.Clone(), IPSecProfile)
        ipsecChanged.TransformSet.Name = "TS2"

        ' " client configuration address respond" appears even though no such field was set on the
        ' profile.
        Assert.Equal(New Object() {"crypto isakmp profile IKE", " isakmp authorization list GROUPS", " match identity group Sales", " client configuration address respond", " virtual-template 1", " exit"},
                     ike.GetCommands(ike).ToArray())
        ' Only MatchGroup changed, so the block carries just the match line. OLD exists only in
        ' running and is removed by name.
        Assert.Equal(New Object() {"crypto isakmp profile IKE", " match identity group Staff", " exit", "no crypto isakmp profile OLD"},
                     ikeChanged.GetCommands(New List(Of IKEProfile) From {ikeChanged}, New List(Of IKEProfile) From {ike, New IKEProfile With {.Name = "OLD"}}).ToArray())
        Assert.Equal(New Object() {"crypto ipsec profile PROF", " set transform-set TS", " set isakmp-profile IKE", " exit"}, ipsec.GetCommands(ipsec).ToArray())
        ' Only the transform set differs, so the unchanged isakmp-profile line is left out.
        Assert.Equal(New Object() {"crypto ipsec profile PROF", " set transform-set TS2", " exit"},
                     ipsecChanged.GetCommands(New List(Of IPSecProfile) From {ipsecChanged}, New List(Of IPSecProfile) From {ipsec}).ToArray())
    End Sub

    <Fact>
    Public Sub TransformSetCommandsForNewAndRemovedSets()
        Dim tset As New TransformSet With {.Name = "TS", .IntegrityAlgorithm = "esp_sha_hmac", .EncryptionAlgorithm = "esp_aes", .IPCompression = True}
        Dim old As New TransformSet With {.Name = "OLD", .IntegrityAlgorithm = "esp_md5_hmac", .EncryptionAlgorithm = "esp_des"}

        ' Underscores become hyphens, IPCompression adds comp-lzs, and each line ends with a
        ' space. The removed set repeats its whole definition after "no ".
        Assert.Equal(New Object() {"crypto ipsec transform-set TS esp-sha-hmac esp-aes comp-lzs ", "no crypto ipsec transform-set OLD esp-md5-hmac esp-des "},
                     tset.GetCommands(New List(Of TransformSet) From {tset}, New List(Of TransformSet) From {old}).ToArray())
    End Sub

    <Fact>
    Public Sub CryptoStaticMapCommandsForNewChangedAndRemovedMaps()
        Dim map As New CryptoStaticMap With {.Name = "VPN", .Sequence = 10, .Peer = "203.0.113.5", .Description = "branch"}
        map.TransformSet.Name = "TS"
        map.MatchAddress.Number = 101
        Dim changed As CryptoStaticMap = CType(map.Clone(), CryptoStaticMap)
        changed.Peer = "203.0.113.6"
        Dim old As New CryptoStaticMap With {.Name = "OLD", .Sequence = 5}

        Assert.Equal(New Object() {"crypto map VPN 10 ipsec-isakmp", " description branch", " set transform-set TS", " set peer 203.0.113.5", " match address 101", " exit"},
                     map.GetCommands(map).ToArray())
        ' Only Peer changed, so the map block reopens with just the set peer line. OLD is removed
        ' together with its sequence 5.
        Assert.Equal(New Object() {"crypto map VPN 10 ipsec-isakmp", " set peer 203.0.113.6", " exit", "no crypto map OLD 5 ipsec-isakmp"},
                     changed.GetCommands(New List(Of CryptoStaticMap) From {changed}, New List(Of CryptoStaticMap) From {map, old}).ToArray())
        ' The next sequence is one past the highest, 10 + 1 = 11, whatever the list order; an
        ' empty list starts at 1.
        Assert.Equal(11, CryptoStaticMap.GetNextSequenceNumber(New List(Of CryptoStaticMap) From {old, map}))
        Assert.Equal(1, CryptoStaticMap.GetNextSequenceNumber(New List(Of CryptoStaticMap)))
    End Sub

    <Fact>
    Public Sub LocalPoolCommandsForNewChangedAndRemovedPools()
        Dim pool As New LocalPool With {.Name = "VPN", .IPRangeStart = "10.9.0.1", .IPRangeEnd = "10.9.0.50"}
        Dim running As New LocalPool With {.Name = "VPN", .IPRangeStart = "10.9.0.1", .IPRangeEnd = "10.9.0.20"}

        Assert.Equal(New Object() {"ip local pool VPN 10.9.0.1 10.9.0.50", "no ip local pool OLD 10.8.0.1 10.8.0.9"},
                     pool.GetCommands(New List(Of LocalPool) From {pool}, New List(Of LocalPool) From {running, New LocalPool With {.Name = "OLD", .IPRangeStart = "10.8.0.1", .IPRangeEnd = "10.8.0.9"}}).ToArray())
        ' This overload takes a single wanted pool, and an equal clone in running gives no
        ' commands.
        Assert.Empty(pool.GetCommands(pool, New List(Of LocalPool) From {CType(pool.Clone(), LocalPool)}))
    End Sub

    <Fact>
    Public Sub CryptoAddMethodsTakeTheirOwnTypeOnly()
        Dim crypto As New Crypto
        Dim serializer As New BosonSerialization.Serializer
        ' This is a serialized AccessList, a type that none of the Add methods below accept.
        Dim other As String = serializer.SerializeObject(New AccessList)

        crypto.AddIKEPolicy(serializer.SerializeObject(NewIkePolicy(10, "pre_share")))
        crypto.AddIKEProfile(serializer.SerializeObject(New IKEProfile With {.Name = "IKE"}))
        crypto.AddIKEKey(serializer.SerializeObject(New IKEKey With {.IPAddress = "203.0.113.5"}))
        crypto.AddIPSecProfile(serializer.SerializeObject(New IPSecProfile With {.Name = "PROF"}))
        crypto.AddTransfromSet(serializer.SerializeObject(New TransformSet With {.Name = "TS"}))
        crypto.AddCryptoStaticMap(serializer.SerializeObject(New CryptoStaticMap With {.Name = "VPN"}))
        crypto.AddCryptoDynamicMap(serializer.SerializeObject(NewDynamicMap("DVPN")))
        crypto.AddGroupPolicy(serializer.SerializeObject(New GroupPolicy With {.Name = "Sales"}))
        crypto.AddDynamicMap(serializer.SerializeObject(New DynamicMap With {.Name = "DYN"}))
        ' Each Add method is fed the foreign string and must leave its list untouched, so every
        ' list checked below still holds exactly the one item added earlier.
        For Each add As Action(Of String) In New Action(Of String)() {AddressOf crypto.AddIKEPolicy, AddressOf crypto.AddIKEProfile, AddressOf crypto.AddIKEKey,
                                                                       AddressOf crypto.AddIPSecProfile, AddressOf crypto.AddTransfromSet, AddressOf crypto.AddCryptoStaticMap,
                                                                       AddressOf crypto.AddCryptoDynamicMap, AddressOf crypto.AddGroupPolicy, AddressOf crypto.AddDynamicMap}
            add(other)
        Next

        Assert.Equal(10, crypto.IKEPolicies.Single().Priority)
        Assert.Equal("IKE", crypto.IKEProfiles.Single().Name)
        Assert.Equal("203.0.113.5", crypto.IKEKeys.Single().IPAddress)
        Assert.Equal("PROF", crypto.IPSecProfiles.Single().Name)
        Assert.Equal("TS", crypto.TransformSets.Single().Name)
        Assert.Equal("VPN", crypto.CryptoStaticMaps.Single().Name)
        Assert.Equal("DVPN", crypto.CryptoDynamicMaps.Single().Name)
        Assert.Equal("Sales", crypto.GroupPolicies.Single().Name)
        Assert.Equal("DYN", crypto.DynamicMaps.Single().Name)
    End Sub

    <Fact>
    Public Sub GroupPolicyWithChangedDnsAndMaxUsersGivesTheGroupBlock()
        Dim oldGroup As New GroupPolicy With {.Name = "Sales", .DNS = "10.0.0.5", .MaxConnections = 10}
        Dim newGroup As New GroupPolicy With {.Name = "Sales", .DNS = "10.0.0.6", .MaxConnections = 20}

        ' Both DNS and MaxConnections differ between the running and wanted groups.
        Dim commands As ArrayList = newGroup.GetCommands(New List(Of GroupPolicy) From {newGroup}, New List(Of GroupPolicy) From {oldGroup})

        ' The group block carries only the max-users line; the DNS change adds no line in this
        ' comparison.
        Assert.Equal(New Object() {"crypto isakmp client configuration group Sales", " max-users 20", " exit"}, commands.ToArray())
    End Sub

End Class
