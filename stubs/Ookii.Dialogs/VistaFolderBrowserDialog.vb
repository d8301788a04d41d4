' Stand-in for Ookii.Dialogs.VistaFolderBrowserDialog (the package is not served here): the
' members that Toolbox.Commons1.OokiiBrowseFolder calls, handing on to WinForms' FolderBrowserDialog.
Imports System.Windows.Forms

Namespace Ookii.Dialogs
Public Class VistaFolderBrowserDialog
    Public Property SelectedPath As String
    Public Property Description As String
    ''' <summary>FolderBrowserDialog has no title of its own: the description stands in both cases.</summary>
    Public Property UseDescriptionForTitle As Boolean
    Public Property ShowNewFolderButton As Boolean

    Public Function ShowDialog() As DialogResult
        Using dialog As New FolderBrowserDialog With {.Description = Description, .ShowNewFolderButton = ShowNewFolderButton}
            If SelectedPath <> "" Then dialog.SelectedPath = SelectedPath
            ShowDialog = dialog.ShowDialog()
            If ShowDialog = DialogResult.OK Then SelectedPath = dialog.SelectedPath
        End Using
    End Function
End Class
End Namespace
