Imports Xunit

Public Class RouterTests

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

        Assert.Equal(1, router.NumberOfTotalInterfaces)
        Assert.Equal("192.168.1.1", router.GetInterface("Serial0/0").IPAddress.IP)
    End Sub

    <Fact>
    Public Sub CloneIsValueEqualAndIndependent()
        Dim router As New Router
        router.SetHostname("edge")
        router.Interfaces.Add(NewSerial("0/0", "192.168.1.1"))
        router.AccessLists.Add(New AccessList With {.Number = 100})

        Dim copy As Router = CType(router.Clone(), Router)

        Assert.True(copy.ValueEquals(router))
        copy.Interfaces(0).IPAddress.IP = "192.168.1.2"
        Assert.False(copy.ValueEquals(router))
    End Sub

End Class
