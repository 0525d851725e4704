Imports Xunit

''' <summary>
''' Tests for the engine names of the signature types and for the text form of an SDF location.
''' </summary>
Public Class IpsTests

    <Fact>
    Public Sub SignatureEnginesReportTheirNames()
        Dim engines As New List(Of ISignatureEngine) From {New OtherSignature, New AtomicTCPSignature, New StringTCPSignature, New AtomicL3IPSignature, New AtomicIPOPTIONSSignature}

        Assert.Equal({"Other", "ATOMIC.TCP", "STRING.TCP", "ATOMIC.L3.IP", "ATOMIC.IPOPTIONS"}, engines.Select(Function(engine) engine.Engine))
    End Sub

    <Fact>
    Public Sub SdfLocationDescribesFlashOrUrl()
        Dim location As New SdfLocation With {.FileName = "sdmips.sdf", .Autosave = True}
        ' With no type set, the location is written as a flash path, and Autosave adds the
        ' "(autosave)" suffix.
        Assert.Equal("flash://sdmips.sdf (autosave)", location.AllSettingsAsString)

        location.SdfType = "remote"
        location.Protocol = "http"
        location.HttpAddress = "10.0.0.9/sdmips.sdf"
        location.Autosave = False
        ' A remote location joins the protocol and address into a URL, and with Autosave off no
        ' suffix follows.
        Assert.Equal("http://10.0.0.9/sdmips.sdf", location.AllSettingsAsString)
    End Sub

End Class
