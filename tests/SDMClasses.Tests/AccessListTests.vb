Imports Xunit

Public Class AccessListTests

    <Fact>
    Public Sub GetCommandsWritesAddressAndWildcardForm()
        Dim acl As New AccessList With {.Number = 101}
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "ip", .SourceIP = "10.0.0.0", .SourceWildcard = "0.0.0.255", .DestinationIP = "any"})
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "deny", .Protocol = "tcp", .SourceIP = "10.0.1.5", .DestinationIP = "any", .IsLogged = True})

        Dim commands As ArrayList = acl.GetCommands(New List(Of AccessList) From {acl}, New List(Of AccessList))

        Assert.Equal(New String() {"access-list 101 permit ip 10.0.0.0 0.0.0.255 any", "access-list 101 deny tcp host 10.0.1.5 any log"},
                     commands.Cast(Of String)().ToArray())
    End Sub

End Class
