Imports System.IO
Imports App.Resources

Namespace App.Licensing
Module Program

    ''' <summary>
    ''' Main entry point for application.
    ''' </summary>
    ''' <param name="args">Application command-line parameters.</param>
    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        ' Visual styles must be enabled before any form is created.
        Windows.Forms.Application.EnableVisualStyles()
        CommandLineHandler.RunCommand(args)
        ' Finish runs after every command returns normally, including the early returns inside
        ' RunCommand.
        LicenseStore.Finish()
    End Sub
End Module

Class CommandLineHandler
    ''' <summary>
    ''' The method dispatches on args(0). No arguments activates local licenses. GetString92 routes
    ''' a subcommand, GetString93 sets a decoded value and activates, and GetString95 and
    ''' GetString96 configure network or purchased-trial access. Any other value is treated as a
    ''' request file name for a file exchange in the temp folder.
    ''' </summary>
    Public Shared Sub RunCommand(ByVal args() As String)
        Dim dataPath As String = StringTable.GetString22()
        ' Notifications stay suppressed for the rest of the run, unless a later call resets the
        ' flag.
        AlviRio.License.TemporaryNoNotification = True
        If args Is Nothing OrElse args.Length = 0 Then
            LicenseActions.ActivateLicenses(False)
            Return
        End If

        If args(0) = StringTable.GetString92() Then
            LicenseActions.RouteCommand(args)
            Return
        End If

        If args(0) = StringTable.GetString93() Then
            ' args(1) is decoded with GetString94 as the second argument, and the result is handed
            ' to the License setter before activation.
            AlviRio.License.Set99e794706fbe4e8a94c6d81e59b34196(LicenseStore.Decode(args(1), StringTable.GetString94()))
            LicenseActions.ActivateLicenses(False)
            Return
        End If

        Dim Request As String = args(0)
        Dim EncodedResponseFileName As String = args(1)

        Try
            If Request.ToUpper = StringTable.GetString95() Then

                Dim productCode As String = Nothing
                Dim managerpId As String = args(1)
                Dim serverPort As String = args(2)
                ' The product code and data path are optional positional arguments. When they are
                ' absent, productCode stays Nothing and dataPath keeps its GetString22 value.
                If args.Length >= 4 Then
                    productCode = args(3)
                End If
                If args.Length >= 5 Then
                    dataPath = args(4)
                End If

                AlviRio.License.Load_License_MY_FromFile(dataPath)
                AppInfo.LoadData(dataPath)
                AlviRio.License.SetNetworkLicenseAddress(managerpId, serverPort, productCode, dataPath)
                Return
            End If

            If Request.ToUpper = StringTable.GetString96() Then

                Dim organisation As String = StringTable.GetString22()
                Dim serverAddress As String = args(1)
                ' organisation is optional. A missing third argument raises an index exception,
                ' which is swallowed, so the default is kept.
                Try
                    organisation = args(2)
                Catch
                End Try

                ' A data path is taken only when there are exactly four arguments. Any other count
                ' resets it to the GetString22 value.
                If args.Count = 4 Then
                    dataPath = args(3)
                Else
                    dataPath = StringTable.GetString22()
                End If
                AlviRio.License.Load_License_MY_FromFile(dataPath)
                AppInfo.LoadData(dataPath)
                AlviRio.License.SetPurchaseTrial(serverAddress, organisation, AppInfo.GetKey(), dataPath)

                Return
            End If

        Catch ex As Exception
            ' Failures in either configuration branch show the GetString97 prefix followed by the
            ' exception text, and the method then ends.
            MessageBox.Show(StringTable.GetString97() & ex.Message, My.Application.Info.ProductName)
            Return
        End Try


        ' In the file-exchange path, the last argument is always the data path. args(0) names the
        ' request file and args(1) names the response file, both in the user's temp folder.
        dataPath = args.Last()
        AlviRio.License.Load_License_MY_FromFile(dataPath)
        AppInfo.LoadData(dataPath)

        Dim TmpPath As String = System.IO.Path.GetTempPath()
        Dim requestPath As String = System.IO.Path.Combine(TmpPath, Request)
        Dim responsePath As String = System.IO.Path.Combine(TmpPath, EncodedResponseFileName)

        Try
            ' The request file is deleted right after it is read, so each request is consumed
            ' once. Its fields are separated by GetString66.
            Dim AllPhrases As String = System.IO.File.ReadAllText(requestPath)
            System.IO.File.Delete(requestPath)
            Dim Phrases As String() = AllPhrases.Split(New String() {StringTable.GetString66()}, StringSplitOptions.None)
            Dim _EncodedMode As String = StringTable.GetString22()
            Dim EncodedMode As String = StringTable.GetString22()
            Dim ProductVersion As String = StringTable.GetString22()
            Dim AppPath As String = StringTable.GetString22()
            Dim AlternativeMessage1 As String = StringTable.GetString22()
            Dim AlternativeMessage2 As String = StringTable.GetString22()
            Dim AlternativeMessage3 As String = StringTable.GetString22()
            _EncodedMode = Phrases(0)

            Dim _TrialMode As Integer
            Dim _LimitationAmount As Integer
            Dim _IsPurchasedTrial As Boolean
            Dim _NoNetworkLicense As Boolean
            Dim _AuthenticationToken As Long

            ' The first field chooses the mode: import a license file, encode a product code, or
            ' build and check a license.
            If _EncodedMode.ToUpper = StringTable.GetString98() Then
                LicenseActions.ImportLicenseFile(EncodedResponseFileName)
                Return

            ElseIf _EncodedMode.ToUpper = StringTable.GetString99() Then

                Dim _Product As String = Phrases(1)
                EncodedMode = Phrases(2)

                ' An encoded response is written only when the fourth field matches the
                ' application key. Otherwise GetString100 is written as the response.
                If Phrases(3) = AppInfo.GetKey() Then
                    Dim temp As String = StringTable.GetString22()
                    temp = AppInfo.Encode(_Product, EncodedMode, 0)

                    System.IO.File.WriteAllText(responsePath, temp)
                Else
                    System.IO.File.WriteAllText(responsePath, StringTable.GetString100())
                End If


            Else

                ' The time code is computed before parsing and becomes the response body when a
                ' license or trial is confirmed.
                Dim originalResponse As String = GetTimeCode()
                ' Fields are read in order. The first missing index or failed conversion stops
                ' parsing, so that field and all later ones keep their defaults (the GetString22
                ' value, 0 or False).
                Try
                    EncodedMode = Phrases(1)
                    _AuthenticationToken = CLng(Phrases(2))
                    AppPath = Phrases(3)
                    ProductVersion = Phrases(4)
                    _TrialMode = CInt(Phrases(5))
                    _LimitationAmount = CInt(Phrases(6))
                    AlternativeMessage1 = Phrases(7)
                    AlternativeMessage2 = Phrases(8)
                    AlternativeMessage3 = Phrases(9)
                    If Phrases(10) <> StringTable.GetString22() Then
                        ' A flag becomes True only when the field's first character equals
                        ' GetString36.
                        _IsPurchasedTrial = Phrases(10).Substring(0, 1) = StringTable.GetString36()
                    End If
                    If Phrases(11) <> StringTable.GetString22() Then
                        _NoNetworkLicense = Phrases(11).Substring(0, 1) = StringTable.GetString36()
                    End If

                Catch ex As Exception
                    ' go on, just assume nothing came through of each property that equals ""
                End Try

                Dim NewLicenseOptions As AlviRio.LicenseOptions = Nothing
                With NewLicenseOptions

                    .ProductName = _EncodedMode
                    .iCode = EncodedMode

                    ' In Visual Basic, comparing a string with Nothing is also true for an empty
                    ' string. Either case falls back to the executing assembly's folder.
                    If AppPath = Nothing Then
                        .AppPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                    Else
                        .AppPath = AppPath
                    End If

                    .ProductVersion = New Version(ProductVersion)
                    .TrialMode = _TrialMode
                    ' TrialLimit is assigned only for positive amounts, so zero or negative values
                    ' leave the option at its default.
                    If _LimitationAmount > 0 Then
                        .TrialLimit = _LimitationAmount
                    End If

                    If AlternativeMessage1 <> StringTable.GetString22() Then .AlternativeMessage1 = AlternativeMessage1
                    If AlternativeMessage2 <> StringTable.GetString22() Then .AlternativeMessage2 = AlternativeMessage2
                    If AlternativeMessage3 <> StringTable.GetString22() Then .AlternativeMessage3 = AlternativeMessage3

                    .IsPurchasedTrial = _IsPurchasedTrial
                    .NoNetworkLicense = _NoNetworkLicense
                End With


                Try
                    Dim myLicense As AlviRio.License = AlviRio.License.NewLicense(NewLicenseOptions, AppInfo.GetKey())
                    ' With a positive token, GetString101 is written first and then the activation
                    ' key is entered. The writes below replace that content. If an exception
                    ' occurs, the empty Catch leaves whatever was last written.
                    If _AuthenticationToken > 0 Then
                        System.IO.File.WriteAllText(responsePath, StringTable.GetString101())
                        myLicense.EnterActivationKey(StringTable.GetString22(), _AuthenticationToken)
                    End If
                    ' The response is the time code when fully licensed, GetString36 plus the time
                    ' code when a trial is valid, and GetString102 otherwise.
                    Dim licc As String = myLicense.Licensed(False, False, True)
                    If licc = AppInfo.GetLicensedCode() Then
                        System.IO.File.WriteAllText(responsePath, originalResponse)
                    ElseIf myLicense.CheckLicenseOrTrial(True, 0, True) = AppInfo.GetLicensedCode() Then
                        ' ok it is a trial
                        System.IO.File.WriteAllText(responsePath, StringTable.GetString36() & originalResponse)
                    Else
                        System.IO.File.WriteAllText(responsePath, StringTable.GetString102())
                    End If


                Catch ex As Exception
                End Try


            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.ProductName)
        End Try

    End Sub

    ''' <summary>
    ''' The result is a weighted sum of the current month, day, hour and minute, and it can range
    ''' from 20 to 4465. Example: March 5 at 14:30 gives 3*7 + 5*13 + 14*37 + 30*53 = 2194.
    ''' Different times can share a code.
    ''' </summary>
    Private Shared Function GetTimeCode() As String

        Dim MM As Integer
        Dim DD As Integer
        Dim hh As Integer
        Dim NN As Integer
        With System.DateTime.Now
            MM = .Month
            DD = .Day
            hh = .Hour
            NN = .Minute
        End With
        Dim ec = (((MM * 7) + (DD * 13) + (hh * 37) + (NN * 53)).ToString())
        Return ec

    End Function
End Class

Class LicenseActions

    ''' <summary>
    ''' args(1) selects the subcommand. GetString103 and GetString104 both deactivate the list in
    ''' args(2) and differ only in the IsForNetwork flag. In both, args(3) is an optional data path
    ''' that is loaded only when present.
    ''' </summary>
    Public Shared Sub RouteCommand(ByVal args() As String)
        Dim dataPath As String = StringTable.GetString22()
        If args(1) = StringTable.GetString103() Then
            Dim aliendDbPath As String = args(2)
            Try
                dataPath = args(3)
            Catch
            End Try
            If dataPath <> StringTable.GetString22() Then
                AlviRio.License.Load_License_MY_FromFile(dataPath)
                AppInfo.LoadData(dataPath)
            End If
            DeactivateLicenses(aliendDbPath, False)
            Return
        End If
        If args(1) = StringTable.GetString104() Then
            Dim aliendDbPath As String = args(2)
            Try
                dataPath = args(3)
            Catch
            End Try
            If dataPath <> StringTable.GetString22() Then
                AlviRio.License.Load_License_MY_FromFile(dataPath)
                AppInfo.LoadData(dataPath)
            End If
            DeactivateLicenses(aliendDbPath, True)
            Return
        End If
        ' For the remaining subcommands, args(2) is an optional data path and args(3) an optional
        ' value that defaults to Nothing.
        Try
            dataPath = args(2)
        Catch
        End Try
        If dataPath <> StringTable.GetString22() Then
            AlviRio.License.Load_License_MY_FromFile(dataPath)
            AppInfo.LoadData(dataPath)
        End If

        Dim _Override As String

        Try
            _Override = args(3)
        Catch ex As Exception
            _Override = Nothing
        End Try
        ' The args(3) value is passed as the alert message. Under GetString106, args(4) is passed
        ' as the product to activate after a click.
        If args(1) = StringTable.GetString105() Then
            ShowAlertThenActivate(_Override, Nothing)

        ElseIf args(1) = StringTable.GetString106() Then
            Dim _Description As String = args(4)
            ShowAlertThenActivate(_Override, _Description)

        End If
    End Sub

    Public Shared Sub ImportLicenseFile(ByVal LicenceFileName As String)
        Try
            ' The file's text, the application key and the file name all go to ImportFile. Errors
            ' are shown, and the file's folder is opened in either case.
            LicenseStore.ImportFile(System.IO.File.ReadAllText(LicenceFileName), AppInfo.GetKey(), LicenceFileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Application.Info.ProductName)
        End Try
        Process.Start(Path.GetDirectoryName(LicenceFileName))
    End Sub

    Private Shared Sub LoadLocalDataFile()
        ' The method searches the executable's folder with the GetString58 pattern and loads only
        ' the first match. Load errors are ignored.
        Dim files = Directory.GetFiles(Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), StringTable.GetString58())
        If files.Count > 0 Then
            Try
                Dim dataFile As String = files(0)
                AlviRio.License.Load_License_MY_FromFile(dataFile)
                AppInfo.LoadData(dataFile)
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Phrases is decrypted with the application key, split into entries by GetString107, and each
    ''' entry is cut at the first GetString108 into a product name and, skipping one character, a
    ''' code. An entry without the separator throws, and the empty Catch ends the loop.
    ''' </summary>
    Public Shared Sub DeactivateLicenses(ByVal Phrases As String, ByVal IsForNetwork As Boolean)

        Try


            AlviRio.License.TemporaryNoNotification = True
            Phrases = LicenseStore.DecryptList(Phrases, AppInfo.GetKey())

            Dim All_Products() As String = Phrases.Split(New String() {StringTable.GetString107()}, StringSplitOptions.None)

            For Each _Prod1 As String In All_Products
                Dim AA As Integer = _Prod1.IndexOf(StringTable.GetString108())
                Dim _Product1 As String = _Prod1.Substring(0, AA)
                Dim iCode1 As String = _Prod1.Substring(AA + 1)
                Dim DD As AlviRio.License = AlviRio.License.NewLicense(New AlviRio.LicenseOptions With {
                                    .ProductName = _Product1,
                                    .iCode = iCode1,
                                    .ProductVersion = New Version
                                    }, AppInfo.GetKey())

                ' Deactivate is called only for network lists. Otherwise each license is only
                ' constructed.
                If IsForNetwork Then
                    DD.Deactivate()
                End If

            Next

        Catch
        Finally
            ' The notification flag is cleared on every exit path, whether or not an exception
            ' occurred.
            AlviRio.License.TemporaryNoNotification = False


        End Try

    End Sub

    ''' <summary>
    ''' The network path shows updates only, while the local path first loads a data file next to
    ''' the executable. Afterwards, notifications are re-enabled even though RunCommand suppressed
    ''' them.
    ''' </summary>
    Public Shared Sub ActivateLicenses(Optional ByVal IsForNetwork As Boolean = False)

        AlviRio.License.TemporaryNoNotification = True
        If IsForNetwork Then
            Call AlviRio.License.ActivateApps_ShowUpdateOnly(AppInfo.GetKey())
        Else
            LoadLocalDataFile()
            Call AlviRio.License.ActivateApps(AppInfo.GetKey())
        End If
        AlviRio.License.TemporaryNoNotification = False
    End Sub

    Friend Shared Sub ShowAlertThenActivate(ByVal Message As String, Optional ByVal _OverrideProduct As String = Nothing)

        Dim alert As New AlviRio.frmInvisible With {.Message = Message}
        ' ShowDialog blocks until the form hides, which happens when the alert is closed or
        ' clicked.
        alert.ShowDialog()
        If alert.Clicked Then
            AlviRio.License.TemporaryNoNotification = True
            ' A Nothing or empty override activates network licenses. Otherwise only the named
            ' product is activated.
            If _OverrideProduct = Nothing Then
                ActivateLicenses(True)
            Else
                AlviRio.License.ActivateApps_ShowApp(AppInfo.GetKey(), _OverrideProduct)
            End If

            AlviRio.License.TemporaryNoNotification = False
        End If
    End Sub

End Class

Friend NotInheritable Class Fnv1aHasher

    ''' <summary>
    ''' The result is a 32-bit FNV-1a hash over the UTF-16 code units. Null or empty input returns
    ''' the offset basis 2166136261.
    ''' </summary>
    Friend Shared Function ComputeHash(ByVal Message As String) As UInt32

        Dim hash As UInt32 = 2166136261UI ' FNV_offset_basis

        If Message IsNot Nothing Then
            For i As Integer = 0 To Message.Length - 1
                ' The multiply runs in Long, and the product of a 32-bit hash and the 24-bit prime
                ' fits there. The mask then keeps the low 32 bits before CUInt.
                hash = CUInt(((AscW(Message.Chars(i)) Xor hash) * 16777619L) And &HFFFFFFFFL)
            Next
        End If

        Return hash
    End Function

End Class
End Namespace
