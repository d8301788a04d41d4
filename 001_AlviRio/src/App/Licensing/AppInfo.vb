Imports App.Resources

Namespace App.Licensing
''' <summary>
''' The app that the data file describes: its name, key, support user and products, and the codes
''' made from them with Fnv1aHasher.
''' </summary>
Friend NotInheritable Class AppInfo
    Friend Shared Sub LoadData(ByVal dataPath As String)
        LicenseStore.Open(dataPath)
    End Sub

    Friend Shared Function GetKey() As String
        Return LicenseStore.Value("Key")
    End Function

    Friend Shared Function GetAppName() As String
        Return LicenseStore.Value("App")
    End Function

    ''' <summary>The user who gives support, Nothing when the data names none.</summary>
    Friend Shared ReadOnly Property SupportUser As String
        Get
            Return LicenseStore.Values("Support").FirstOrDefault()
        End Get
    End Property

    Friend Shared Function Products() As List(Of AlviRio.LicenseOptions)
        Return LicenseStore.Values("Product").Select(Function(product) product.Split("|"c)).Select(
            Function(parts) New AlviRio.LicenseOptions With {.ProductName = parts(0), .iCode = parts(1), .ProductVersion = New Version}).ToList()
    End Function

    ''' <summary>The answer to a code request (mode 99) for a product.</summary>
    Friend Shared Function Encode(ByVal product As String, ByVal mode As String, ByVal n As Integer) As String
        Return Hash(GetKey(), product, mode, n)
    End Function

    ''' <summary>What a licence check returns when it passes.</summary>
    Friend Shared Function GetLicensedCode() As String
        Return Hash(GetKey(), GetAppName())
    End Function

    ''' <summary>The licence code of a product on this machine.</summary>
    Friend Shared Function LicenceCode(ByVal key As String, ByVal product As String, ByVal iCode As String) As String
        Return Hash(key, product, iCode, Environment.MachineName)
    End Function

    Friend Shared Function Hash(ParamArray parts() As Object) As String
        Return Fnv1aHasher.ComputeHash(String.Join(StringTable.GetString66(), parts)).ToString("X8")
    End Function
End Class
End Namespace
