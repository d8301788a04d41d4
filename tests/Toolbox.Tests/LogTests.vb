Imports LogViewer

''' <summary>LogTexts with its LogViewerForm, and MessageBoxX.</summary>
Public Class LogTests
    ''' <summary>
    ''' Key handed to Commons1.Activate; while a wrong key is active, DisplayForm returns Nothing
    ''' and Show opens no window, so any test that deactivates must activate with this key again.
    ''' </summary>
    Friend Const Password As String = "ACTIVATION_PASSWORD_PLACEHOLDER"
    Private ReadOnly NL As String = Environment.NewLine

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test starts by activating with the
        ' right key, even if an earlier test left the shared state turned off.
        Commons1.Activate(Password)
    End Sub

    ''' <summary>
    ''' Casts the form from DisplayForm and shows it without blocking, so Visible on its controls
    ''' reflects the form's real layout; each caller must Close the form it gets.
    ''' </summary>
    Private Shared Function Viewer(ByVal logs As LogTexts, Optional ByVal title As String = "") As LogViewerForm
        Dim form As LogViewerForm = CType(logs.DisplayForm(title), LogViewerForm)
        form.Show()
        Return form
    End Function

    <Fact>
    Public Sub NothingShowsUntilTheRightPasswordActivates()
        ' Forces the shared flag off first, so the wrong key is tested from a known inactive
        ' state.
        Commons1.IsActivated = False
        Commons1.Activate("wrong")
        Dim logs As New LogTexts
        logs.Add("one")
        Assert.Null(logs.DisplayForm())
        ' Shown collects each window that appears while the code runs, so an empty list proves
        ' logs.Show opened nothing.
        Assert.Empty(Ui.Shown(Sub() logs.Show()))
        Assert.Null(Commons1.CombineImage(New Bitmap(1, 1), New Bitmap(1, 1)))
        Commons1.Activate(Password)
        Assert.NotNull(logs.DisplayForm())
    End Sub

    <Fact>
    Public Sub EntriesTakeContentAddedInsertedTimedAndSplit()
        Dim logs As New LogTexts
        logs.Add("first")
        ' The third argument marks the entry as headlined, and the returned entry becomes
        ' logs.Current.
        Dim entry As LogText = logs.Add("second", "ok", True)
        entry.AddContent("b")
        entry.InsertContentAtStart("a ")
        entry.AddSectionBreak()
        entry.AddContent("c", True)
        Assert.Same(entry, logs.Current)
        Assert.Equal("first", logs(0).Title)
        ' Worked trace: "b" is added with a newline, "a " is inserted before it, the break takes
        ' its own line, and AddContent with True puts the time and date on a line above "c".
        Assert.Equal("a b" & NL & Commons1.LogTextSectionBreak & NL & TimeOfDay.ToShortTimeString & " on " & DateString() & NL & "c" & NL, entry.Content)
        entry.Content = "x"
        entry.InsertContentAtStart("y", True)
        ' With True, InsertContentAtStart puts the time, date and " | " on the same line as the
        ' text, so "y" lands before the existing "x" with no newline.
        Assert.Equal(TimeOfDay.ToShortTimeString & " on " & DateString() & " | yx", entry.Content)
    End Sub

    <Fact>
    Public Sub OneEntryShowsItsHeaderAndContentInTheTextBox()
        ' The two constructor arguments become the labels of the header lines written above each
        ' entry's content.
        Dim logs As New LogTexts("Step", "Result")
        logs.Add("Import", "done").AddContent("3 files")
        Dim form As LogViewerForm = Viewer(logs, "Run")
        Assert.Equal("Run", form.Text)
        ' With a single entry the list stays hidden, and the text box moves to the list's left
        ' edge, which the assertion below checks.
        Assert.False(form.lvLogs.Visible)
        ' Header lines are joined by vbCrLf, and the section break follows the status with no
        ' newline before it.
        Assert.Equal("Step: Import" & vbCrLf & "Result: done" & Commons1.LogTextSectionBreak & "3 files" & NL, form.txLog.Text)
        Assert.Equal(form.lvLogs.Left, form.txLog.Left)
        form.Close()
    End Sub

    <Fact>
    Public Sub SeveralEntriesListStatusErrorsAndHeadlinesAndShowTheSelectedContent()
        Dim logs As New LogTexts
        logs.Add("first", "ok").AddContent("a")
        With logs.Add("second", "", True)
            .errorCount = 2
            .AddContent("b")
        End With
        logs.Add("third", "warn").errorCount = 1
        Dim form As LogViewerForm = Viewer(logs)
        Assert.True(form.lvLogs.Visible)
        ' The status cell joins status and error count: "ok" with 0 errors stays "ok", an empty
        ' status with 2 gives "2 errors", and "warn" with 1 gives "warn, 1 errors".
        Assert.Equal({"ok", "2 errors", "warn, 1 errors"}, form.lvLogs.Items.Cast(Of ListViewItem).Select(Function(row) row.SubItems(1).Text))
        ' Only the entry added with headlined True is drawn in bold.
        Assert.True(form.lvLogs.Items(1).Font.Bold)
        Assert.False(form.lvLogs.Items(0).Font.Bold)
        ' The first entry's content is shown before any row is selected; selecting row 1 swaps in
        ' that entry's content.
        Assert.Equal("a" & NL, form.txLog.Text)
        form.lvLogs.Items(1).Selected = True
        Assert.Equal("b" & NL, form.txLog.Text)
        ' With no constructor arguments the columns are headed "Logs" and "Status".
        Assert.Equal({"Logs", "Status"}, form.lvLogs.Columns.Cast(Of ColumnHeader).Select(Function(column) column.Text))
        form.Close()
    End Sub

    <Fact>
    Public Sub ShowingTheLogsAgainLeavesTheEntriesStatusAsItWas()
        Dim logs As New LogTexts
        logs.Add("first", "ok")
        logs.Add("second", "warn").errorCount = 1
        Viewer(logs).Close()
        Dim form As LogViewerForm = Viewer(logs)
        ' Showing the logs a second time still shows "warn, 1 errors" and not the count twice,
        ' because the count is joined only in the list cell while the entry's Status stays "warn".
        Assert.Equal("warn, 1 errors", form.lvLogs.Items(1).SubItems(1).Text)
        Assert.Equal("warn", logs(1).Status)
        form.Close()
    End Sub

    <Fact>
    Public Sub AnEmptyFirstColumnHeaderHidesTheHeaders()
        Dim logs As New LogTexts("", "Status")
        logs.Add("one")
        ' An empty first header turns off the list's column headers altogether.
        Assert.Equal(ColumnHeaderStyle.None, CType(logs.DisplayForm(), LogViewerForm).lvLogs.HeaderStyle)
    End Sub

    <Fact>
    Public Sub SaveAsAndOpenFromKeepEveryEntry()
        ' GetTempFileName creates an empty file, so the first save writes into an existing path.
        Dim path As String = IO.Path.GetTempFileName()
        Dim logs As New LogTexts
        logs.Add("one", "ok", True).Content = "line 1" & vbCrLf & "line 2"
        logs.SaveAs(path)
        Dim more As New LogTexts
        more.Add("two", "failed")
        ' Passing True appends to the file, so after this save it holds both entries.
        more.SaveAs(path, True)
        Dim back As New LogTexts
        back.OpenFrom(path)
        ' Title, status, headline flag and multi-line content all survive the save and reload;
        ' "two" has no content, so its last field is empty.
        Assert.Equal({"one|ok|True|line 1" & vbCrLf & "line 2", "two|failed|False|"},
                     Enumerable.Range(0, back.Count).Select(Function(i) String.Join("|", back(i).Title, back(i).Status, back(i).Headlined, back(i).Content)))
        ' Without the append flag the file is overwritten, leaving only the one entry from more.
        more.SaveAs(path)
        back = New LogTexts
        back.OpenFrom(path)
        Assert.Equal(1, back.Count)
    End Sub

    <Fact>
    Public Sub TheSaveButtonAsksForAFileAndSavesTheEntries()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "toolbox-saved-logs.xml")
        ' The fixed path is deleted first, so reading it afterwards proves this run's save wrote
        ' it.
        IO.File.Delete(path)
        Dim logs As New LogTexts
        logs.Add("one").AddContent("kept")
        Dim saveShown As Boolean
        Dim result As DialogResult
        Ui.Shown(Sub() result = logs.DisplayForm("Saving", True).ShowDialog(),
                 Sub(window)
                     Dim viewer As LogViewerForm = TryCast(window, LogViewerForm)
                     If viewer IsNot Nothing Then
                         saveShown = viewer.cmdSave.Visible
                         ' BeginInvoke posts the click to run after this callback returns, so the
                         ' prompt it opens does not block the timer tick that must answer it.
                         viewer.BeginInvoke(New Action(AddressOf viewer.cmdSave.PerformClick))
                     Else
                         ' Any window other than the viewer is taken as the file prompt; its
                         ' editable combo box takes the path, and its Save button confirms it.
                         Ui.All(window).OfType(Of ComboBox).First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                         Ui.All(window).OfType(Of Button).First(Function(button) button.Text = "Save").PerformClick()
                     End If
                 End Sub)
        Assert.True(saveShown)
        Assert.Equal(DialogResult.OK, result)
        Dim back As New LogTexts
        back.OpenFrom(path)
        ' AddContent ends the text with a newline, and that newline is kept through the save and
        ' reload.
        Assert.Equal("kept" & NL, back(0).Content)
    End Sub

    <Fact>
    Public Sub MessageBoxXShowsAloneOrLockedMessagesTogether()
        Assert.Equal({"hello"}, Ui.Shown(Sub() MessageBoxX.Show("hello")))
        MessageBoxX.Lock()
        MessageBoxX.Show("one")
        MessageBoxX.Show("two")
        Assert.True(MessageBoxX.IsLocked)
        ' Released messages are joined into one box: the title, then each message followed by a
        ' newline, with a blank line between messages.
        Assert.Equal({"Result" & vbNewLine & "one" & NL & NL & "two" & NL}, Ui.Shown(Sub() MessageBoxX.Release("Result")))
        Assert.False(MessageBoxX.IsLocked)
    End Sub

    <Fact>
    Public Sub MoreThanFiveLockedMessagesOpenALogWindow()
        MessageBoxX.Lock()
        For i As Integer = 1 To 6
            MessageBoxX.Show("message " & i, False, False, True)
        Next
        Dim text As String = Nothing
        ' More than five locked messages make Release open a LogViewerForm in place of a message
        ' box.
        Ui.Shown(AddressOf MessageBoxX.Release, Sub(window)
                                                   text = CType(window, LogViewerForm).txLog.Text
                                                   window.Close()
                                               End Sub)
        Assert.EndsWith("message 1" & NL & "message 2" & NL & "message 3" & NL & "message 4" & NL & "message 5" & NL & "message 6" & NL & NL, text)
    End Sub

    <Fact>
    Public Sub LockIntoALogCountsErrorsOfTheCurrentEntry()
        MessageBoxX.Lock()
        MessageBoxX.Show("buffered")
        ' Lock(True) sends messages into mLogTexts; the message buffered before it ends up under
        ' an entry titled "Process" with an empty status.
        MessageBoxX.Lock(True)
        MessageBoxX.mLogTexts.Add("Checks")
        MessageBoxX.Show("bad", True)
        MessageBoxX.Show("fine")
        Dim statuses As String() = Nothing
        Ui.Shown(Sub() MessageBoxX.Release(), Sub(window)
                                                  statuses = CType(window, LogViewerForm).lvLogs.Items.Cast(Of ListViewItem).Select(Function(row) row.Text & ":" & row.SubItems(1).Text).ToArray()
                                                  window.Close()
                                              End Sub)
        ' Only the Show call passed True adds to the error count of the current entry "Checks";
        ' "fine" adds nothing.
        Assert.Equal({"Process:", "Checks:1 errors"}, statuses)
    End Sub

    <Fact>
    Public Sub ClearDropsMessagesAndSuppressedUIShowsNothing()
        MessageBoxX.Lock()
        MessageBoxX.Show("dropped")
        ' Clear throws away the buffered message and unlocks without showing anything.
        MessageBoxX.Clear()
        Assert.False(MessageBoxX.IsLocked)
        ' suppressedUI is shared, so the Finally block resets it and later tests can show windows
        ' again.
        Commons1.suppressedUI = True
        Try
            Assert.Empty(Ui.Shown(Sub()
                                      MessageBoxX.Show("direct")
                                      MessageBoxX.Lock()
                                      MessageBoxX.Show("locked")
                                      MessageBoxX.Release()
                                  End Sub))
        Finally
            Commons1.suppressedUI = False
        End Try
    End Sub

    <Fact>
    Public Sub MessageBoxXDrivesTheProgressBar()
        MessageBoxX.StartProgressionBarX("Work", "steps", 4, -1, 0)
        MessageBoxX.NextStepForward()
        MessageBoxX.NextStepForward(1, "half")
        ' Two of four steps gives 50.
        Assert.Equal(50, MessageBoxX.mProgBar.ProgressValue)
        Assert.Equal("half", MessageBoxX.mProgBar.ProgressDescription)
        ' A start call with Nothing for both texts leaves the bar in place, and the next step
        ' brings it to 75.
        MessageBoxX.StartProgressionBarX(Nothing, Nothing, 2)
        MessageBoxX.NextStepForward()
        Assert.Equal(75, MessageBoxX.mProgBar.ProgressValue)
        MessageBoxX.CloseProgressBar()
        ' CloseProgressBar releases the bar by setting mProgBar to Nothing.
        Assert.Null(MessageBoxX.mProgBar)
    End Sub
End Class
