' Shows a set of log entries in a viewer window, either as one text directly in the textbox or as
' a list whose selected row's content fills the textbox. ShowLogs must run before the window is
' used: it stores the entries in currentLogs and creates the finder that the up and down buttons
' depend on. The list handler reads the same currentLogs by row index, so rows and entries stay in
' the same order. The resize handler places the list and the textbox side by side only while the
' list is visible.
Imports Toolbox

Namespace LogViewer
Partial Friend Class LogViewerForm
    Inherits Form

    Private currentLogs As LogTexts
    Private finder As TextboxX

    Public Sub ShowLogs(ByVal texts As LogTexts, Optional withCancel As Boolean = False)

        currentLogs = texts
        cmdSave.Visible = withCancel

        ' The textbox is reset before the finder is built on it and before the header text is
        ' appended below.
        Me.txLog.Text = Resources2.UiStrings.J()
        finder = New TextboxX(txLog, Nothing, 3)

        If currentLogs.Count <= 1 Then 'Nur ein Text kann direkt in die Textbox geladen werden
            Me.lvLogs.Visible = False
            Me.cmdTxUp.Left = Me.lvLogs.Left
            ' The Down button sits 1.2 button widths right of the Up button; with a width of 40 it
            ' starts 48 pixels after it.
            Me.cmdTxDown.Left = Me.lvLogs.Left + Me.cmdTxUp.Width * 1.2
            Me.cmdTxDown.Anchor = AnchorStyles.Bottom + AnchorStyles.Left
            Me.cmdTxUp.Anchor = AnchorStyles.Bottom + AnchorStyles.Left
            ' The textbox grows by the gap it moves left, so its right edge stays put.
            Me.txLog.Width = Me.txLog.Width + Me.txLog.Left - Me.lvLogs.Left
            Me.txLog.Left = Me.lvLogs.Left
            Me.txLog.Anchor = Me.txLog.Anchor Or AnchorStyles.Left
            If currentLogs.Count = 1 Then
                With currentLogs.Item(0)
                    If .Title <> Resources2.UiStrings.J() Then
                        ' The list's column captions serve as labels, and the header ends with
                        ' UiStrings.z(), the same string the up and down buttons search for.
                        Me.txLog.Text = Me.lvLogs.Columns(0).Text & Resources2.UiStrings.ar() & .Title & Resources2.UiStrings.m() & Me.lvLogs.Columns(1).Text & Resources2.UiStrings.ar() & .Status & Resources2.UiStrings.z()
                    End If
                    Me.txLog.Text += .Content
                End With
            End If
        Else

            Dim lstitem As ListViewItem
            For i As Integer = 0 To currentLogs.Count - 1
                With currentLogs.Item(i)
                    lstitem = lvLogs.Items.Add(.Title)
                    ' The error count is shown in the row only; the entry keeps its own status.
                    Dim status As String = .Status
                    If .errorCount > 0 Then
                        If status <> Resources2.UiStrings.J() Then
                            ' The count is added after the status with a separator; an entry with
                            ' no status gets the count alone.
                            status &= Resources2.UiStrings.aA() & .errorCount.ToString() & Resources2.UiStrings.[aS]()
                        Else
                            status = .errorCount.ToString() & Resources2.UiStrings.[aS]()
                        End If
                    End If


                    lstitem.SubItems.Add(status)
                    If .Headlined Then
                        lstitem.BackColor = Color.Beige
                        lstitem.Font = New Font(lstitem.Font, FontStyle.Bold)
                    End If
                End With
            Next
            lvLogs.Items(0).Selected = True
            ' The handler is called directly so the first entry's content is in the textbox when
            ' this method returns.
            lvLogs_SelectedIndexChanged(Nothing, Nothing)

        End If
        ' Applies the side-by-side layout once the list's visibility is settled.
        Form_Resize(Nothing, Nothing)

    End Sub


    Private Sub lvLogs_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvLogs.SelectedIndexChanged
        ' The event also fires when a selection is cleared, and then there is no row to read.
        If Me.lvLogs.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        Dim lstItem As ListViewItem = Me.lvLogs.SelectedItems.Item(0)
        ' A row's index is its entry's index, because rows were added in the order of currentLogs.
        With currentLogs(lstItem.Index)
            txLog.Text = .Content
        End With
    End Sub
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub


    Private Sub cmdTxUp_Click(sender As System.Object, e As System.EventArgs) Handles cmdTxUp.Click
        ' True searches upward and False, for the Down button, downward.
        finder.ScrollToFindString(Resources2.UiStrings.z(), True)
    End Sub

    Private Sub cmdTxDown_Click(sender As System.Object, e As System.EventArgs) Handles cmdTxDown.Click
        finder.ScrollToFindString(Resources2.UiStrings.z(), False)
    End Sub

    Private Sub lvLogs_SizeChanged(sender As System.Object, e As System.EventArgs) Handles lvLogs.SizeChanged
        ' The first column takes the space left after the second column and a 30-pixel margin,
        ' never under 100: a 300-pixel list with an 80-pixel second column gives 190.
        Me.lvLogs.Columns(0).Width = Math.Max(100, Me.lvLogs.Width - 30 - lvLogs.Columns(1).Width)
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Using dialog As New SaveFileDialog With {.FileName = currentLogs.Title & ".xml", .Filter = "Logs (*.xml)|*.xml"}
            ' The designer's Cancel stays when no file was chosen; a save closes the window with OK.
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                currentLogs.SaveAs(dialog.FileName)
                Me.DialogResult = DialogResult.OK
            End If
        End Using
    End Sub

    Private Sub Form_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.lvLogs.Visible Then
            ' The list and textbox each get half of what remains after five left margins: a width
            ' of 800 with a margin of 10 gives 375 each, and the textbox starts at 395.
            Me.lvLogs.Width = (Me.Width - Me.lvLogs.Left * 5) / 2

            Me.txLog.Left = Me.lvLogs.Left * 2 + Me.lvLogs.Width
            Me.txLog.Width = Me.lvLogs.Width
        End If
    End Sub
End Class
End Namespace
