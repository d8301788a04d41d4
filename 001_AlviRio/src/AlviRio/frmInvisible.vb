Imports DevComponents.DotNetBar.Controls
Imports App.Licensing
Imports App.Resources

Namespace AlviRio
''' <summary>
''' Callers set Message, call ShowDialog, then read Clicked once the dialog returns to learn whether
''' the user clicked the alert rather than letting it close.
''' </summary>
Public Class frmInvisible
    Private Sub frmInvisible_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim alertId As Long = 0
        AddHandler DesktopAlert.AlertClosed, AddressOf DesktopAlert_AlertClosed
        Dim img As Bitmap = New Bitmap(License.Logo, New Size(64, 64))
        ' A Message equal to the GetString22 value is replaced by the GetString91 format filled
        ' with the application name.
        If Message = StringTable.GetString22() Then
            Message = String.Format(StringTable.GetString91(), AppInfo.GetAppName())
        End If
        ' The alert colour depends only on whether AppInfo.SupportUser is set. The message, image,
        ' position and click callback are the same in both branches.
        If AppInfo.SupportUser Is Nothing Then
            DesktopAlert.Show(Message, img, CType(7, eDesktopAlertColor), eAlertPosition.BottomRight, 7, alertId, AddressOf OnClickAction)
        Else
            DesktopAlert.Show(Message, img, eDesktopAlertColor.Default, eAlertPosition.BottomRight, 7, alertId, AddressOf OnClickAction)
        End If
        Me.StartPosition = FormStartPosition.Manual
        ' The loop finds the smallest X and Y across all screens. The form is then placed two
        ' widths left of and two heights above that corner. Example: screens at (0,0) and
        ' (-1920,0) with a 300x200 form give (-2520,-400).
        Dim minX As Integer? = Nothing
        Dim minY As Integer? = Nothing
        For Each curScreen As Screen In Screen.AllScreens
            If minX Is Nothing Then
                minX = curScreen.Bounds.X
                minY = curScreen.Bounds.Y
            Else
                If minX > curScreen.Bounds.X Then minX = curScreen.Bounds.X
                If minY > curScreen.Bounds.Y Then minY = curScreen.Bounds.Y
            End If
        Next
        Me.Location = New Point(minX - Me.Width * 2, minY - Me.Height * 2)
    End Sub

    Private Sub DesktopAlert_AlertClosed(sender As Object, e As AlertClosedEventArgs)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Clicked is set before Hide, so the caller of ShowDialog sees True when the dialog returns.
    ''' </summary>
    Private Sub OnClickAction(alertId As Long)
        Clicked = True
        Me.Hide()
    End Sub

    Private _Clicked As Boolean
    Public Property Clicked As Boolean
        Get
            Return _Clicked
        End Get
        Set(value As Boolean)
            _Clicked = value
        End Set
    End Property

    Public Message As String = Nothing
End Class
End Namespace
