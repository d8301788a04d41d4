Imports System.IO
Imports AlviRio
Imports App.Licensing

''' <summary>Each command as other programs start AlviRio, through Program.Main.</summary>
Public Class CommandTests
    Private Const Key As String = "5D1F-92C4-AR"
    Private ReadOnly Data As String = Path.GetTempFileName()

    Public Sub New()
        ' GetTempFileName has already created the file, so the copy must overwrite it; without
        ' True, File.Copy throws an IOException. xUnit builds a new instance for each test, so
        ' each test gets its own copy of AlviRio.alvi.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AlviRio.alvi"), Data, True)
    End Sub

    ''' <summary>Encodes as the calling programs do: text XORed with the key's bytes, as Base64.</summary>
    Friend Shared Function Encode(ByVal plain As String, ByVal withKey As String) As String
        ' The key bytes repeat through i Mod keyBytes.Length, so a three-byte key is applied again
        ' from the fourth byte on. For example, plain "A" (byte 65) with key "A" gives 65 Xor 65 =
        ' 0, which is "AA==" in Base64.
        Dim keyBytes As Byte() = Text.Encoding.UTF8.GetBytes(withKey)
        Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(plain).Select(Function(b, i) b Xor keyBytes(i Mod keyBytes.Length)).ToArray())
    End Function

    ''' <summary>Starts the program; windows are answered by answer, activation windows give their rows.</summary>
    Private Shared Function Run(ByVal args As String(), Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Return Ui.Shown(Sub() Program.Main(args), answer)
    End Function

    Private Shared Function ProductRows(ByVal window As frmActivate) As String()
        ' Each row becomes its text and its second column joined by a colon, for example
        ' "Viewer:not licensed". This is the form the tests compare against.
        Return window.lvProducts.Items.Cast(Of ListViewItem).Select(Function(row) row.Text & ":" & row.SubItems(1).Text).ToArray()
    End Function

    ''' <summary>Writes a request into the temp folder and returns the response that the program writes.</summary>
    Private Function Request(ParamArray phrases As String()) As String
        ' The phrases are joined with "|", so Request("code", "Viewer", "M1", Key) writes
        ' "code|Viewer|M1|" followed by the key. The arguments below give the files by bare name,
        ' and the program finds them in the temp folder.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "alvirio-request"), String.Join("|", phrases))
        Dim response As String = Path.Combine(Path.GetTempPath(), "alvirio-response")
        ' A response left by an earlier test is deleted first, so it can't be read as this run's
        ' answer.
        File.Delete(response)
        ' Run must return an empty list here: a request is answered only through the response
        ' file.
        Assert.Empty(Run({"alvirio-request", "alvirio-response", Data}))
        ' The program removes the request file after reading it.
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "alvirio-request")))
        Return File.ReadAllText(response)
    End Function

    <Fact>
    Public Sub WithoutArgumentsTheActivationWindowListsAllProductsAndTakesAKey()
        Dim rows As String() = Nothing, result As String = Nothing
        Run({}, Sub(window)
                    Dim activation As frmActivate = CType(window, frmActivate)
                    rows = ProductRows(activation)
                    activation.txtKey.Text = "KEY-1"
                    activation.cmdActivate.PerformClick()
                    result = activation.lbResult.Text
                    window.Close()
                End Sub)
        ' Both products in the copied data file are listed, in file order, and neither is licensed
        ' yet.
        Assert.Equal({"Viewer:not licensed", "Editor:not licensed"}, rows)
        ' The activation goes to the licence server. With no server address set,
        ' LicenseServer.Client.Ask gives this text.
        Assert.Equal("No licence server is set.", result)
    End Sub

    <Fact>
    Public Sub AnEncodedKeyIsOfferedInTheActivationWindow()
        Dim offered As String = Nothing
        ' This key is encoded with the phrase "AlviRio activation", not with Key. The window shows
        ' it decoded.
        Run({"/key", Encode("KEY-123", "AlviRio activation")}, Sub(window)
                                                                     offered = CType(window, frmActivate).txtKey.Text
                                                                     window.Close()
                                                                 End Sub)
        Assert.Equal("KEY-123", offered)
    End Sub

    <Fact>
    Public Sub AProductListMakesEachProductsLicenceAndDeactivationIsRefused()
        Assert.Empty(Run({"/licenses", "/make", Encode("Viewer=VW100;Tools=TL300", Key), Data}))
        ' Substring(8) drops "Product=", which is eight characters. Viewer is not duplicated,
        ' Editor keeps its place and the new product Tools is appended.
        Assert.Equal({"Viewer|VW100", "Editor|ED200", "Tools|TL300"}, File.ReadAllLines(Data).Where(Function(line) line.StartsWith("Product=")).Select(Function(line) line.Substring(8)))
        ' Deactivating Editor is refused by the licence server, yet the unknown product Extra
        ' still gets a Product line. Run returns nothing here, so the refusal is not shown to the
        ' user.
        Assert.Empty(Run({"/licenses", "/deactivate", Encode("Editor=ED200;Extra=EX400", Key), Data}))
        Assert.Contains("Product=Extra|EX400", File.ReadAllLines(Data))
        ' The shared notification flag must still be False after the command.
        Assert.False(License.TemporaryNoNotification)
    End Sub

    <Fact>
    Public Sub TheAlertClosesItselfAfterSevenSecondsAndTheProgramEnds()
        Dim alert As Form = Nothing
        Dim started As Date = Date.Now
        ' The answer keeps the one window whose caption is not "AlviRio", which is the alert.
        Dim shown As List(Of String) = Run({"/licenses", "/alert", Data, ""}, Sub(window) If window.Text <> "AlviRio" Then alert = window)
        ' A lower bound of 6.5 instead of 7 leaves slack for the timer. The upper bound of 20
        ' leaves room for program start-up.
        Assert.InRange((Date.Now - started).TotalSeconds, 6.5, 20)
        Assert.Equal({"AlviRio", "AlviRio Demo needs to be activated. Click here to activate."}, shown)
        ' The plain alert uses LightSkyBlue. The product alert below uses SystemColors.Info, so
        ' the two can be told apart.
        Assert.Equal(Color.LightSkyBlue, alert.BackColor)
        Assert.True(alert.IsDisposed)
    End Sub

    <Fact>
    Public Sub AClickOnTheAlertOpensTheActivationOfItsProduct()
        File.AppendAllText(Data, "Support=help" & Environment.NewLine)
        ' This request starts a trial for Editor, answered with a code beginning "T". Because of
        ' it, the activation window later shows Editor in trial with 30 days left.
        Assert.StartsWith("T", Request("Editor", "ED200", "0", "", "1.0", "1", "30", "", "", "", "", ""))
        Dim alertColour As Color, rows As String() = Nothing
        Dim shown As List(Of String) = Run({"/licenses", "/alertproduct", Data, "Update", "Editor"},
            Sub(window)
                If TypeOf window Is frmActivate Then
                    rows = ProductRows(CType(window, frmActivate))
                    window.Close()
                ElseIf window.Text = "Update" Then
                    alertColour = window.BackColor
                    ' Clicking the alert opens the activation window only for the product named
                    ' last in the arguments, so just Editor's row appears.
                    Ui.Raise(window, "OnClick", EventArgs.Empty)
                End If
            End Sub)
        Assert.Equal(SystemColors.Info, alertColour)
        Assert.Equal({"Editor:in trial, 30 days left"}, rows)
    End Sub

    <Fact>
    Public Sub ANetworkLicenceServerIsKeptForOneOrAllProducts()
        Assert.Empty(Run({"/network", "localhost", "27000", "Viewer", Data}))
        ' Only the product named in the command gets a Server line.
        Assert.Contains("Server.Viewer=localhost:27000", File.ReadAllLines(Data))
        Assert.DoesNotContain("Server.Editor=localhost:27000", File.ReadAllLines(Data))
        ' The command word is matched without regard to case. An empty product argument applies
        ' the server to every product. The Equal below expects exactly two lines, so the earlier
        ' Viewer entry is replaced, not added to.
        Assert.Empty(Run({"/NETWORK", "server2", "1", "", Data}))
        Assert.Equal({"Server.Viewer=server2:1", "Server.Editor=server2:1"}, File.ReadAllLines(Data).Where(Function(line) line.StartsWith("Server.")))
    End Sub

    <Fact>
    Public Sub APurchasedTrialIsRefusedAndTheUserIsTold()
        ' The address "localhost" reaches the licence server, which refuses. The user is shown
        ' "Error: " followed by the server's text, and nothing is stored.
        Assert.Equal({"Error: The licence server localhost refused the request."}, Run({"/trial", "localhost", "Org", Data}))
        Assert.DoesNotContain(File.ReadAllLines(Data), Function(line) line.StartsWith("PurchasedTrial"))
    End Sub

    <Fact>
    Public Sub ATrialCountsRequestsFromTheFirstAndIsKeptBetweenRuns()
        Dim trial As String() = {"Viewer", "VW100", "0", "", "1.0", "2", "2", "", "", "", "", ""}
        ' With 2 as the sixth phrase, the first two requests are answered with "T" and digits, and
        ' the third is refused.
        Assert.Matches("^T\d+$", Request(trial))
        Assert.Matches("^T\d+$", Request(trial))
        Assert.Equal("NOTLICENSED", Request(trial))
        ' The stored trial line holds today's date as yyyy-MM-dd, then 3, which counts all three
        ' requests including the refused one, then the sixth and seventh phrases.
        Assert.Contains("Trial.Viewer=" & Date.Today.ToString("yyyy-MM-dd") & "|3|2|2", File.ReadAllLines(Data))
        ' A zero in the sixth phrase refuses the very first request.
        Assert.Equal("NOTLICENSED", Request("Editor", "ED200", "0", "", "1.0", "0", "5", "", "", "", "", ""))
        ' A trial line whose start date is long past makes the next Tools request fail, even with
        ' a 30-day length.
        File.AppendAllText(Data, "Trial.Tools=2020-01-01|1|1|30" & Environment.NewLine)
        Assert.Equal("NOTLICENSED", Request("Tools", "TL300", "0", "", "1.0", "1", "30", "", "", "", "", ""))
        Assert.Equal("NOTLICENSED", Request("Editor", "ED200", "0", "", "1.0", "2", "5", "", "", "", "T", ""))
        ' An unknown product is refused, yet it is registered as Product=New|NW1.
        Assert.Equal("NOTLICENSED", Request("New", "NW1", "42", "", "2.1", "0", "0", "", "", "", "", ""))
        Assert.Contains("Product=New|NW1", File.ReadAllLines(Data))
    End Sub

    <Fact>
    Public Sub ACodeRequestNeedsTheAppKey()
        Dim code As String = Request("code", "Viewer", "M1", Key)
        ' The code is eight uppercase hexadecimal digits. The command word is matched without
        ' regard to case. The same product and machine always give the same code, and another
        ' product gives a different one.
        Assert.Matches("^[0-9A-F]{8}$", code)
        Assert.Equal(code, Request("CODE", "Viewer", "M1", Key))
        Assert.NotEqual(code, Request("CODE", "Editor", "M1", Key))
        ' Any key other than the app key is answered with WRONGKEY instead of a code.
        Assert.Equal("WRONGKEY", Request("CODE", "Viewer", "M1", "other"))
    End Sub

    <Fact>
    Public Sub AFileThatIsNoValidLicenceIsRefused()
        Dim licence As String = Path.Combine(Path.GetTempPath(), "alvirio-licence.txt")
        File.WriteAllText(licence, "Viewer|VW100|00000000")
        ' The request file holds only "import". Because of that, the second argument names the
        ' licence file to read, not a response file.
        File.WriteAllText(Path.Combine(Path.GetTempPath(), "alvirio-request"), "import")
        Dim shown As List(Of String) = Run({"alvirio-request", licence, Data})
        ' The first message shown names the rejected file, and no Licence line reaches the data
        ' file.
        Assert.Equal(licence & " is no valid licence file.", shown(0))
        Assert.DoesNotContain(File.ReadAllLines(Data), Function(line) line.StartsWith("Licence."))
    End Sub

    <Fact>
    Public Sub AMissingRequestFileIsReported()
        File.Delete(Path.Combine(Path.GetTempPath(), "alvirio-none"))
        ' A missing request file gives exactly one message, and that message names the file.
        Assert.Single(Run({"alvirio-none", "alvirio-response", Data}), Function(text) text.Contains("alvirio-none"))
    End Sub
End Class
