' Stand-in for DevComponents DotNetBar's DesktopAlert (not served here), with the members that
' AlviRio's frmInvisible calls: a small window with the text and the image at the corner asked for.
' A click calls the click action with the alert's id and closes it; it closes by itself after the
' given seconds. AlertClosed is raised whenever it closes.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.Controls
Public Enum eDesktopAlertColor
    [Default]
End Enum

Public Enum eAlertPosition
    TopLeft
    TopRight
    BottomRight
    BottomLeft
End Enum

Public Class AlertClosedEventArgs
    Inherits EventArgs
End Class

Public NotInheritable Class DesktopAlert
    Public Shared Event AlertClosed(ByVal sender As Object, ByVal e As AlertClosedEventArgs)

    ''' <summary>The back colour of each eDesktopAlertColor value, Default first.</summary>
    Private Shared ReadOnly BackColors As Color() = {SystemColors.Info, Color.LightSteelBlue, Color.Honeydew, Color.MistyRose,
                                                     Color.Lavender, Color.LightYellow, Color.Gainsboro, Color.LightSkyBlue}

    Public Shared Sub Show(ByVal text As String, ByVal image As Image, ByVal color As eDesktopAlertColor, ByVal position As eAlertPosition,
                           ByVal autoCloseSeconds As Integer, ByVal alertId As Long, ByVal clickAction As Action(Of Long))
        Dim alert As New Form With {.Text = text, .FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True,
                                    .StartPosition = FormStartPosition.Manual, .Size = New Size(320, 84),
                                    .BackColor = BackColors(CInt(color) Mod BackColors.Length)}
        Dim picture As New PictureBox With {.Image = image, .Dock = DockStyle.Left, .Width = 80, .SizeMode = PictureBoxSizeMode.CenterImage}
        Dim message As New Label With {.Text = text, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        alert.Controls.AddRange({message, picture})

        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim right As Boolean = position = eAlertPosition.TopRight OrElse position = eAlertPosition.BottomRight
        Dim bottom As Boolean = position = eAlertPosition.BottomRight OrElse position = eAlertPosition.BottomLeft
        alert.Location = New Point(If(right, area.Right - alert.Width, area.Left), If(bottom, area.Bottom - alert.Height, area.Top))

        ' Disposed rather than closed: while another form is modal under a window manager, Mono ignores Close.
        Dim closer As New Timer With {.Interval = Math.Max(1, autoCloseSeconds) * 1000}
        Dim gone As Boolean = False
        Dim closeAlert As Action = Sub()
                                       If gone Then Return
                                       gone = True
                                       closer.Dispose()
                                       alert.Dispose()
                                       RaiseEvent AlertClosed(alert, New AlertClosedEventArgs())
                                   End Sub
        AddHandler closer.Tick, Sub() closeAlert()
        Dim clicked As EventHandler = Sub()
                                          If clickAction IsNot Nothing Then clickAction(alertId)
                                          closeAlert()
                                      End Sub
        For Each part As Control In New Control() {alert, picture, message}
            AddHandler part.Click, clicked
        Next
        AddHandler alert.FormClosed, Sub() closeAlert()
        closer.Start()
        alert.Show()
    End Sub
End Class
End Namespace
