Imports Xunit

''' <summary>
''' Tests for DHCP pool command text, the excluded ranges derived from the pool, and the differences
''' between wanted and running pools.
''' </summary>
Public Class DhcpPoolTests

    Private Shared Function NewPool() As DhcpPool
        Dim pool As New DhcpPool
        pool.Name = "LAN"
        pool.PoolNetwork = "10.0.0.0"
        pool.PoolMask = "255.255.255.0"
        pool.StartingIP = "10.0.0.10"
        pool.EndingIP = "10.0.0.200"
        pool.DefaultRouter = "10.0.0.1"
        ' One day, zero hours and thirty minutes are written as " lease 1 0 30".
        pool.LeaseExpiration = New TimeSpan(1, 0, 30, 0)
        Return pool
    End Function

    <Fact>
    Public Sub GetCommandsWritesThePoolAndTheExcludedRanges()
        Dim commands As ArrayList = NewPool().GetCommands(New List(Of DhcpPool) From {NewPool()}, New List(Of DhcpPool))

        Assert.Equal(New String() {"ip dhcp pool LAN", " network 10.0.0.0 255.255.255.0", " default-router 10.0.0.1", " lease 1 0 30", " exit",
                                   "ip dhcp excluded-address 10.0.0.1 10.0.0.9", "ip dhcp excluded-address 10.0.0.201 10.0.0.254"},
                     commands.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub UnchangedPoolGivesNothingAndMissingPoolIsRemoved()
        Dim pool As DhcpPool = NewPool()
        Dim gone As DhcpPool = NewPool()
        gone.Name = "OLD"

        ' The running clone equals the wanted pool and gives nothing; OLD, which exists only in
        ' the running set, is removed.
        Dim commands As ArrayList = pool.GetCommands(New List(Of DhcpPool) From {pool}, New List(Of DhcpPool) From {CType(pool.Clone(), DhcpPool), gone})

        Assert.Equal(New Object() {"no ip dhcp pool OLD"}, commands.ToArray())
        pool.DefaultRouter = "10.0.0.254"
        ' A changed pool is written again with its new values and, unlike a changed access list,
        ' is not removed first.
        Dim changed As String() = pool.GetCommands(New List(Of DhcpPool) From {pool}, New List(Of DhcpPool) From {NewPool()}).Cast(Of String)().ToArray()
        Assert.Contains(" default-router 10.0.0.254", changed)
        Assert.DoesNotContain("no ip dhcp pool LAN", changed)
    End Sub

    <Fact>
    Public Sub ExcludedRangesUseTheSingleAddressFormAndRejectRangesOutsideTheNetwork()
        Dim pool As DhcpPool = NewPool()
        ' The test expects this non-contiguous mask to leave the mask as it was, with no
        ' exception, since the network line below still shows 255.255.255.0.
        pool.PoolMask = "255.0.255.0"
        ' Starting at .2 and ending at .253 leaves one excluded address at each end, and each is
        ' written in the single-address form.
        pool.StartingIP = "10.0.0.2"
        pool.EndingIP = "10.0.0.253"

        Dim commands As String() = pool.GetCommands(pool).Cast(Of String)().ToArray()

        Assert.Equal(" network 10.0.0.0 255.255.255.0", commands(1))
        Assert.Equal({"ip dhcp excluded-address 10.0.0.1", "ip dhcp excluded-address 10.0.0.254"}, commands.Skip(commands.Length - 2))
        pool.EndingIP = "10.0.1.5"
        ' An ending address outside the pool network makes GetCommands throw exactly Exception,
        ' since xUnit's Throws does not accept derived types.
        Assert.Throws(Of Exception)(Sub() pool.GetCommands(pool))
    End Sub

    <Fact>
    Public Sub SecondDnsAndWinsServersShareTheirCommandLine()
        Dim pool As DhcpPool = NewPool()
        pool.DnsServer1 = "10.0.0.5"
        pool.DnsServer2 = "10.0.0.6"
        pool.WinsServer1 = "10.0.0.7"
        pool.WinsServer2 = "10.0.0.8"

        ' Each second server is appended to the first server's line and gets no line of its own.
        Dim commands As String() = pool.GetCommands(pool).Cast(Of String)().ToArray()

        Assert.Contains(" dns-server 10.0.0.5 10.0.0.6", commands)
        Assert.Contains(" netbios-name-server 10.0.0.7 10.0.0.8", commands)
        Assert.DoesNotContain(" 10.0.0.6", commands)
    End Sub

End Class
