Imports App.Licensing
Imports App.Resources

Namespace AlviRio
''' <summary>
''' What a program tells of the product that it asks a licence for.
''' </summary>
Friend Structure LicenseOptions
    Public ProductName As String
    Public iCode As String
    Public AppPath As String
    Public ProductVersion As Version
    ''' <summary>0 no trial, 1 a trial of TrialLimit days, any other a trial of TrialLimit requests.</summary>
    Public TrialMode As Integer
    Public TrialLimit As Integer
    ''' <summary>Message 1 replaces the notice that the product is not licensed.</summary>
    Public AlternativeMessage1 As String
    Public AlternativeMessage2 As String
    Public AlternativeMessage3 As String
    ''' <summary>The trial needs one that the licence server granted through SetPurchaseTrial.</summary>
    Public IsPurchasedTrial As Boolean
    ''' <summary>The product is licensed here, never by a network licence server.</summary>
    Public NoNetworkLicense As Boolean
End Structure

''' <summary>
''' The licence of one product, kept in the data file (LicenseStore): licensed by a licence that
''' fits this machine or by its network licence server, else in trial while the trial lasts. The
''' licence server (stubs/LicenseServer) is asked to activate, to deactivate, for purchased trials
''' and for network licences; its answer counts only when it is the code that fits the request.
''' </summary>
Friend Class License
    ''' <summary>While set, no message goes to the user.</summary>
    Public Shared TemporaryNoNotification As Boolean
    ''' <summary>The alert's image: a blank placeholder.</summary>
    Public Shared ReadOnly Property Logo As Image = New Bitmap(64, 64)
    ''' <summary>What command 93 hands on to the activation window: the key it offers.</summary>
    Private Shared OfferedKey As String = StringTable.GetString22()

    Private ReadOnly Options As LicenseOptions
    Private ReadOnly Key As String
    ''' <summary>The licence server's last refusal.</summary>
    Friend Message As String = StringTable.GetString22()

    Private Sub New(ByVal options As LicenseOptions, ByVal key As String)
        Me.Options = options
        Me.Key = key
    End Sub

    Friend ReadOnly Property ProductName As String
        Get
            Return Options.ProductName
        End Get
    End Property

    Public Shared Sub Load_License_MY_FromFile(ByVal dataPath As String)
        LicenseStore.Open(dataPath)
    End Sub

    Public Shared Sub Set99e794706fbe4e8a94c6d81e59b34196(ByVal value As String)
        OfferedKey = value
    End Sub

    ''' <summary>Keeps host:port as the licence server of the product, or of all products when none is named.</summary>
    Public Shared Sub SetNetworkLicenseAddress(ByVal server As String, ByVal port As String, ByVal productCode As String, ByVal dataPath As String)
        Dim products As IEnumerable(Of String) = AppInfo.Products().Select(Function(product) product.ProductName)
        If productCode <> StringTable.GetString22() Then products = {productCode}
        For Each product As String In products
            LicenseStore.SetValue("Server." & product, server & ":" & port)
        Next
    End Sub

    ''' <summary>Asks the server for a purchased trial of the organisation; a refusal is thrown.</summary>
    Public Shared Sub SetPurchaseTrial(ByVal server As String, ByVal organisation As String, ByVal key As String, ByVal dataPath As String)
        Dim answer As String = LicenseServer.Client.Ask(server, organisation)
        If answer <> AppInfo.Hash(key, organisation) Then Throw New InvalidOperationException(answer)
        LicenseStore.SetValue("PurchasedTrial", organisation & "|" & answer)
    End Sub

    ''' <summary>The licence of a product; a product that the data does not hold yet is added to it.</summary>
    Public Shared Function NewLicense(ByVal options As LicenseOptions, ByVal key As String) As License
        If Not AppInfo.Products().Any(Function(product) product.ProductName = options.ProductName) Then
            LicenseStore.AddValue("Product", options.ProductName & "|" & options.iCode)
        End If
        Return New License(options, key)
    End Function

    ''' <summary>Opens the activation window for all products.</summary>
    Public Shared Sub ActivateApps(ByVal key As String)
        ShowActivation(AllLicenses(key))
    End Sub

    ''' <summary>Opens the activation window for the products that are not licensed.</summary>
    Public Shared Sub ActivateApps_ShowUpdateOnly(ByVal key As String)
        ShowActivation(AllLicenses(key).Where(Function(product) product.Licensed(False, False, True) = StringTable.GetString22()))
    End Sub

    ''' <summary>Opens the activation window for one product.</summary>
    Public Shared Sub ActivateApps_ShowApp(ByVal key As String, ByVal product As String)
        ShowActivation(AllLicenses(key).Where(Function(license) license.ProductName = product))
    End Sub

    Private Shared Function AllLicenses(ByVal key As String) As IEnumerable(Of License)
        Return AppInfo.Products().Select(Function(product) New License(product, key)).ToList()
    End Function

    Private Shared Sub ShowActivation(ByVal licenses As IEnumerable(Of License))
        Using window As New frmActivate(licenses, OfferedKey)
            window.ShowDialog()
        End Using
    End Sub

    Private Shared Sub Notify(ByVal text As String)
        If Not TemporaryNoNotification Then MessageBox.Show(text, AppInfo.GetAppName())
    End Sub

    ''' <summary>Asks the licence server for an activation with the key, or the token of a request.</summary>
    Public Function EnterActivationKey(ByVal activationKey As String, ByVal token As Long) As Boolean
        If Not Ask("activate", activationKey, token) Then Return False
        LicenseStore.SetValue("Licence." & Options.ProductName, AppInfo.LicenceCode(Key, Options.ProductName, Options.iCode))
        Return True
    End Function

    ''' <summary>Asks the licence server to release the licence; only then is it dropped here.</summary>
    Public Function Deactivate() As Boolean
        If Not Ask("deactivate") Then Return False
        LicenseStore.SetValue("Licence." & Options.ProductName, StringTable.GetString22())
        Return True
    End Function

    ''' <summary>
    ''' The licensed code when the product is licensed: by its network licence server when one is set
    ''' and AskServer, else by the licence kept here.
    ''' </summary>
    Public Function Licensed(ByVal ShowMessage As Boolean, ByVal OfferActivation As Boolean, ByVal AskServer As Boolean) As String
        Dim isLicensed As Boolean
        If AskServer AndAlso Not Options.NoNetworkLicense AndAlso ServerAddress() <> StringTable.GetString22() Then
            isLicensed = Ask("check")
        Else
            isLicensed = LicenseStore.Value("Licence." & Options.ProductName) = AppInfo.LicenceCode(Key, Options.ProductName, Options.iCode)
        End If
        If isLicensed Then Return AppInfo.GetLicensedCode()
        If ShowMessage Then Notify(If(Options.AlternativeMessage1, Options.ProductName & " is not licensed."))
        If OfferActivation Then ActivateApps_ShowApp(Key, Options.ProductName)
        Return StringTable.GetString22()
    End Function

    ''' <summary>
    ''' The licensed code when the product is licensed or more than MinimumLeft is left of its trial.
    ''' The trial counts from the product's first request; with CountRequest this is one more request.
    ''' </summary>
    Public Function CheckLicenseOrTrial(ByVal CountRequest As Boolean, ByVal MinimumLeft As Integer, ByVal AskServer As Boolean) As String
        If Licensed(False, False, AskServer) <> StringTable.GetString22() Then Return AppInfo.GetLicensedCode()
        Dim trial As String() = TrialRecord()
        Dim left As Integer = TrialLeft(trial)
        If CountRequest Then
            trial(1) = CStr(CInt(trial(1)) + 1)
            LicenseStore.SetValue("Trial." & Options.ProductName, String.Join("|", trial))
        End If
        If left > MinimumLeft Then Return AppInfo.GetLicensedCode()
        Return StringTable.GetString22()
    End Function

    ''' <summary>The product's state as the activation window shows it.</summary>
    Friend Function State() As String
        If Licensed(False, False, True) <> StringTable.GetString22() Then Return "licensed"
        Dim trial As String() = TrialRecord()
        Dim left As Integer = TrialLeft(trial)
        If left > 0 Then Return "in trial, " & left & If(trial(2) = "1", " days", " requests") & " left"
        Return "not licensed"
    End Function

    ''' <summary>The kept trial: first request (yyyy-MM-dd), requests, mode and limit; a new one from the options.</summary>
    Private Function TrialRecord() As String()
        Dim trial As String = LicenseStore.Value("Trial." & Options.ProductName)
        If trial = StringTable.GetString22() Then
            trial = String.Join("|", Date.Today.ToString("yyyy-MM-dd"), 0, Options.TrialMode, Options.TrialLimit)
        End If
        Return trial.Split("|"c)
    End Function

    ''' <summary>The days (mode 1) or requests left of a trial; 0 without one.</summary>
    Private Function TrialLeft(ByVal trial As String()) As Integer
        If trial(2) = "0" Then Return 0
        If Options.IsPurchasedTrial AndAlso Not PurchasedTrialGranted() Then Return 0
        Dim used As Integer = CInt(trial(1))
        If trial(2) = "1" Then used = (Date.Today - Date.ParseExact(trial(0), "yyyy-MM-dd", Nothing)).Days
        Return Math.Max(0, CInt(trial(3)) - used)
    End Function

    Private Shared Function PurchasedTrialGranted() As Boolean
        Dim granted As String() = LicenseStore.Value("PurchasedTrial").Split("|"c)
        Return granted.Length = 2 AndAlso granted(1) = AppInfo.Hash(AppInfo.GetKey(), granted(0))
    End Function

    Private Function ServerAddress() As String
        Return LicenseStore.Value("Server." & Options.ProductName)
    End Function

    ''' <summary>Asks the product's licence server; a refusal is kept in Message and told to the user.</summary>
    Private Function Ask(ParamArray request() As Object) As Boolean
        Dim question As String = String.Join("|", {AppInfo.GetAppName(), Options.ProductName, Options.iCode}.Concat(request.Select(Function(part) CStr(part))))
        Dim answer As String = LicenseServer.Client.Ask(ServerAddress(), question)
        If answer = AppInfo.Hash(Key, question) Then Return True
        Message = answer
        Notify(answer)
        Return False
    End Function
End Class
End Namespace
