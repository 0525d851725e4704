Imports Xunit

''' <summary>
''' Tests for the command text of access lists, for the differences between wanted and running
''' lists, and for list numbering and serialized line input.
''' </summary>
Public Class AccessListTests

    <Fact>
    Public Sub GetCommandsWritesAddressAndWildcardForm()
        Dim acl As New AccessList With {.Number = 101}
        ' An address with a wildcard is written as the address followed by the wildcard, as in the
        ' first expected line.
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "ip", .SourceIP = "10.0.0.0", .SourceWildcard = "0.0.0.255", .DestinationIP = "any"})
        ' A source with no wildcard is written as "host" plus the address, and IsLogged adds "log"
        ' at the end of the line.
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "deny", .Protocol = "tcp", .SourceIP = "10.0.1.5", .DestinationIP = "any", .IsLogged = True})
        ' Each port condition is written right after its own address.
        acl.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "tcp", .SourceIP = "any", .SourcePort = "gt 1023", .DestinationIP = "10.0.0.5", .DestinationPort = "eq www"})
        Dim named As New AccessList With {.ExtendedName = "WEB"}
        named.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "ip", .SourceIP = "any", .DestinationIP = "any"})

        Dim commands As ArrayList = acl.GetCommands(New List(Of AccessList) From {acl}, New List(Of AccessList))

        Assert.Equal(New String() {"access-list 101 permit ip 10.0.0.0 0.0.0.255 any", "access-list 101 deny tcp host 10.0.1.5 any log",
                                   "access-list 101 permit tcp any gt 1023 host 10.0.0.5 eq www"},
                     commands.Cast(Of String)().ToArray())
        ' This overload takes a single list, and a list with an ExtendedName is written under that
        ' name instead of a number.
        Assert.Equal(New Object() {"access-list WEB permit ip any any"}, New AccessList().GetCommands(named, New List(Of AccessList)).ToArray())
    End Sub

    <Fact>
    Public Sub ChangedListIsReplacedAndMissingListRemoved()
        Dim wanted As New AccessList With {.Number = 101}
        wanted.ACLLines.Add(New AccessListLine With {.HandlePacket = "permit", .Protocol = "ip", .SourceIP = "any", .DestinationIP = "any"})
        Dim running As New AccessList With {.Number = 101}
        Dim unchanged As New AccessList With {.Number = 102}

        ' Here 101 differs from the running copy and 102 equals it, while 110 exists only in the
        ' running set.
        Dim commands As ArrayList = wanted.GetCommands(New List(Of AccessList) From {wanted, unchanged},
                                                       New List(Of AccessList) From {running, CType(unchanged.Clone(), AccessList), New AccessList With {.Number = 110}})

        ' The changed list is removed and then written again, the equal list gives no commands,
        ' and the running-only list is removed last.
        Assert.Equal(New Object() {"no access-list 101", "access-list 101 permit ip any any", "no access-list 110"}, commands.ToArray())
    End Sub

    <Fact>
    Public Sub NextAclNumberIsTheLowestFreeFromOneHundred()
        Dim lists As New List(Of AccessList) From {New AccessList With {.Number = 100}, New AccessList With {.Number = 101}, New AccessList With {.Number = 103}}

        ' 100, 101 and 103 are taken, so the lowest free number from 100 is 102; a Nothing list
        ' throws ArgumentException.
        Assert.Equal(102, AccessList.GetNextACLNumber(lists))
        Assert.Throws(Of ArgumentException)(Sub() AccessList.GetNextACLNumber(Nothing))
    End Sub

    <Fact>
    Public Sub AddAclLineTakesOnlySerializedLines()
        Dim acl As New AccessList
        Dim serializer As New BosonSerialization.Serializer

        acl.AddACLLine(serializer.SerializeObject(New AccessListLine With {.HandlePacket = "permit", .SourceIP = "any"}))
        ' The text of an AccessList is not a line, so it is ignored and exactly one line remains.
        acl.AddACLLine(serializer.SerializeObject(New AccessList))

        Assert.Equal("permit", acl.ACLLines.Single().HandlePacket)
    End Sub

End Class
