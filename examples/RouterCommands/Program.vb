Imports SDMClasses

' A caller's use of SDMClasses: hand a router its parts as serialized text, then print the commands
' that configure them on a router that has none yet.
Module Program

    ''' <summary>
    ''' Each part is built here, serialized, and handed to the router as text; the router keeps what
    ''' it deserializes from that text, so later edits to wan, acl or pool do not reach the router's
    ''' copies.
    ''' </summary>
    Sub Main()
        Dim serializer As New BosonSerialization.Serializer
        Dim router As New Router
        router.SetHostname("branch1")

        Dim wan As New InterfaceZ With {.Type = New Serial, .Number = "0/0"}
        wan.IPAddress.IP = "192.168.1.1"
        wan.IPAddress.SubnetMask = "255.255.255.252"
        router.AddInterface(serializer.SerializeObject(wan))

        Dim acl As New AccessList With {.Number = 101}
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "ip", .SourceIP = "10.0.0.0", .SourceWildcard = "0.0.0.255", .DestinationIP = "any"})
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "deny", .Protocol = "ip", .SourceIP = "any", .DestinationIP = "any", .IsLogged = True})
        router.AddAccessList(serializer.SerializeObject(acl))

        Dim pool As New DhcpPool With {.Name = "LAN", .DefaultRouter = "10.0.0.1", .DnsServer1 = "10.0.0.5"}
        pool.PoolNetwork = "10.0.0.0"
        pool.PoolMask = "255.255.255.0"
        pool.StartingIP = "10.0.0.10"
        pool.EndingIP = "10.0.0.200"
        pool.LeaseExpiration = New TimeSpan(7, 0, 0, 0)
        router.AddDhcpPool(serializer.SerializeObject(pool))

        ' The lookup name is the type name followed by the number, so a Serial interface numbered
        ' 0/0 is found as "Serial0/0".
        Console.WriteLine("! " & router.Hostname & ", interface " & router.GetInterface("Serial0/0").Name & " " & router.GetInterface("Serial0/0").IPAddress.IP)
        ' An empty running list leaves nothing to compare against, so every list is written out as
        ' new and no removal commands appear.
        For Each line As String In New AccessList().GetCommands(router.AccessLists, New List(Of AccessList))
            Console.WriteLine(line)
        Next
        For Each line As String In New DhcpPool().GetCommands(router.DhcpPools, New List(Of DhcpPool))
            Console.WriteLine(line)
        Next
        Console.WriteLine("! clone equals router: " & CType(router.Clone(), Router).ValueEquals(router))
    End Sub

End Module
