Imports System.IO
Imports AlviRio
Imports App.Licensing

''' <summary>The rules of License that the commands rest on.</summary>
Public Class LicenseTests
    <Fact>
    Public Sub ChecksAskTheNetworkLicenceServerUnlessTheProductHasNoNetworkLicence()
        Dim data As String = Path.GetTempFileName()
        File.WriteAllLines(data, {"App=Test", "Key=K1", "Product=Viewer|VW100", "Server.Viewer=localhost:27000"})
        ' The data file names a network server for Viewer only, so licence checks for Viewer ask
        ' localhost:27000.
        AppInfo.LoadData(data)
        ' Notices are suppressed here, so the server's refusals are only kept in Message and never
        ' shown.
        License.TemporaryNoNotification = True
        Dim viewer As License = License.NewLicense(New LicenseOptions With {.ProductName = "Viewer", .iCode = "VW100"}, AppInfo.GetKey())
        ' An empty result means not licensed. Because a server is set, Message carries its
        ' refusal.
        Assert.Equal("", viewer.Licensed(False, False, True))
        Assert.Equal("The licence server localhost:27000 refused the request.", viewer.Message)
        ' With NoNetworkLicense, the server is not asked and Message stays empty.
        Dim local As License = License.NewLicense(New LicenseOptions With {.ProductName = "Viewer", .iCode = "VW100", .NoNetworkLicense = True}, AppInfo.GetKey())
        Assert.Equal("", local.Licensed(False, False, True))
        Assert.Equal("", local.Message)
        Assert.False(local.EnterActivationKey("KEY", 0))
        Assert.False(viewer.Deactivate())
        Assert.Equal("The licence server localhost:27000 refused the request.", local.Message)
        ' After Finish writes the store, no refused attempt has left a Licence line in the data
        ' file.
        LicenseStore.Finish()
        Assert.DoesNotContain(File.ReadAllLines(data), Function(line) line.StartsWith("Licence."))
    End Sub

    <Fact>
    Public Sub NoticesReachTheUserOnlyWhileNotSuppressed()
        AppInfo.LoadData("")
        Dim product As License = License.NewLicense(New LicenseOptions With {.ProductName = "P", .iCode = "1", .AlternativeMessage1 = "Buy P"}, "")
        ' With notices allowed, Deactivate shows the missing-server text, and Licensed(True, ...)
        ' shows AlternativeMessage1 in its place.
        License.TemporaryNoNotification = False
        Assert.Equal({"No licence server is set.", "Buy P"}, Ui.Shown(Sub()
                                                                          product.Deactivate()
                                                                          product.Licensed(True, False, False)
                                                                      End Sub))
        License.TemporaryNoNotification = True
        ' Once the flag is set, the same call shows nothing.
        Assert.Empty(Ui.Shown(Sub() product.Deactivate()))
    End Sub
End Class
