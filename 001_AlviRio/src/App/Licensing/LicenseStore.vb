Imports System.IO
Imports App.Resources

Namespace App.Licensing
''' <summary>
''' The data file in memory: lines of Name=Value with the app's name (App), its key (Key), its
''' products (Product=name|code) and what the commands keep: licences, trials and licence servers.
''' Finish writes it back when a command changed it.
''' </summary>
Friend NotInheritable Class LicenseStore
    Private Shared DataFile As String = StringTable.GetString22()
    Private Shared ReadOnly Lines As New List(Of String)
    Private Shared Changed As Boolean

    ''' <summary>Loads the data file; an empty path loads nothing.</summary>
    Friend Shared Sub Open(ByVal dataPath As String)
        DataFile = dataPath
        Lines.Clear()
        Changed = False
        If dataPath <> StringTable.GetString22() Then Lines.AddRange(File.ReadAllLines(dataPath))
    End Sub

    Friend Shared Function Values(ByVal name As String) As IEnumerable(Of String)
        Return Lines.Where(Function(line) line.StartsWith(name & "=")).Select(Function(line) line.Substring(name.Length + 1))
    End Function

    Friend Shared Function Value(ByVal name As String) As String
        Return If(Values(name).FirstOrDefault(), StringTable.GetString22())
    End Function

    Friend Shared Sub SetValue(ByVal name As String, ByVal newValue As String)
        Dim index As Integer = Lines.FindIndex(Function(line) line.StartsWith(name & "="))
        If index < 0 Then
            AddValue(name, newValue)
        Else
            Lines(index) = name & "=" & newValue
            Changed = True
        End If
    End Sub

    Friend Shared Sub AddValue(ByVal name As String, ByVal newValue As String)
        Lines.Add(name & "=" & newValue)
        Changed = True
    End Sub

    ''' <summary>Saves what the command changed.</summary>
    Public Shared Sub Finish()
        If Changed AndAlso DataFile <> StringTable.GetString22() Then File.WriteAllLines(DataFile, Lines)
        Changed = False
    End Sub

    ''' <summary>Decodes text that was XORed with key's UTF-8 bytes and written as Base64.</summary>
    Friend Shared Function Decode(ByVal text As String, ByVal key As String) As String
        Dim data As Byte() = Convert.FromBase64String(text)
        Dim keyBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(key)
        For i As Integer = 0 To data.Length - 1
            data(i) = data(i) Xor keyBytes(i Mod keyBytes.Length)
        Next
        Return System.Text.Encoding.UTF8.GetString(data)
    End Function

    ''' <summary>A product list is encoded as Decode reads it.</summary>
    Friend Shared Function DecryptList(ByVal text As String, ByVal key As String) As String
        Return Decode(text, key)
    End Function

    ''' <summary>
    ''' Keeps the licence of a licence file: one line of product, product code and licence code,
    ''' separated as a request's phrases. A file whose code does not fit is refused.
    ''' </summary>
    Friend Shared Sub ImportFile(ByVal content As String, ByVal key As String, ByVal fileName As String)
        Dim parts As String() = content.Trim().Split(New String() {StringTable.GetString66()}, StringSplitOptions.None)
        If parts.Length <> 3 OrElse parts(2) <> AppInfo.LicenceCode(key, parts(0), parts(1)) Then
            Throw New InvalidDataException(fileName & " is no valid licence file.")
        End If
        SetValue("Licence." & parts(0), parts(2))
    End Sub
End Class
End Namespace
