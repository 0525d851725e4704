Imports Xunit

Public Class InterfaceTests

    <Fact>
    Public Sub LoopbackInterfaceEqualsItsClone()
        Dim loopback As New InterfaceZ With {.Type = New Loopback, .Number = "0"}
        loopback.IPAddress.IP = "1.1.1.1"

        Assert.True(loopback.ValueEquals(CType(loopback.Clone(), InterfaceZ)))
        Assert.False(loopback.ValueEquals(New InterfaceZ With {.Type = New Serial, .Number = "0"}))
    End Sub

End Class
