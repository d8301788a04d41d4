Imports LogViewer

''' <summary>ProgressionBarX with its ProgressForm, and SelectObjectsDialog with its ObjectPickerForm.</summary>
Public Class DialogTests
    Public Sub New()
        Commons1.Activate(LogTests.Password)
    End Sub

    <Fact>
    Public Sub StepsMoveTheBarByTheirShareAndTheTimeLabelShowsTheStep()
        Using bar As New ProgressionBarX()
            ' 50 points spread over 200 steps is 0.25 per step, starting from 10. After three
            ' steps the bar shows 10 (10.75 is cut down), and after the fourth it shows 11.
            bar.StartNewSession("Copy", "files", 200, 50, 10)
            Dim form As ProgressForm = CType(bar.DisplayForm, ProgressForm)
            Assert.True(form.Visible)
            For i As Integer = 1 To 3
                bar.NextStepForward()
            Next
            Assert.Equal(10, bar.ProgressValue)
            bar.NextStepForward()
            Assert.Equal(11, bar.ProgressValue)
            Assert.Equal("Copy", bar.Title)
            ' No whole second has passed yet, so the time part reads 0". The step count follows
            ' it.
            Assert.Equal("0"" - step 4 of 200", form.lbTime.Text)
            Threading.Thread.Sleep(1100)
            ' Moving 8 steps at once brings the count from 4 to 12.
            bar.NextStepForward(8)
            Assert.InRange(bar.ElapsedTime, 1, 3)
            Assert.StartsWith(Commons1.TimeToString(bar.ElapsedTime) & " - step 12 of 200", form.lbTime.Text)
            ' Any value above 100 is held at 100.
            bar.ProgressValue = 500
            Assert.Equal(100, bar.ProgressValue)
        End Using
    End Sub

    <Fact>
    Public Sub TheStepsOfASessionAddUpToItsTotal()
        Using bar As New ProgressionBarX()
            bar.StartNewSession("Copy", Nothing, 7, 10, 0)
            For i As Integer = 1 To 7
                bar.NextStepForward()
            Next
            ' Seven steps of 10/7 each must add up to exactly 10, the session's share.
            Assert.Equal(10, bar.ProgressValue)
        End Using
    End Sub

    <Fact>
    Public Sub ALongerDescriptionGrowsTheForm()
        Using bar As New ProgressionBarX()
            Dim height As Integer = bar.DisplayForm.Height
            ' Eight lines of description make the form taller.
            bar.ProgressDescription = String.Join(vbCrLf, Enumerable.Repeat("line", 8))
            Assert.True(bar.DisplayForm.Height > height)
        End Using
    End Sub

    <Fact>
    Public Sub CancelSetsCancelClickedAndRaisesCancelClick()
        Using bar As New ProgressionBarX()
            Dim raised As Integer
            AddHandler bar.CancelClick, Sub() raised += 1
            bar.StartNewSession("Long", Nothing, 10, 100)
            ' One click on Cancel sets CancelClicked and raises CancelClick once.
            CType(bar.DisplayForm, ProgressForm).cmdCancel.PerformClick()
            Assert.True(bar.CancelClicked)
            Assert.Equal(1, raised)
            bar.DisableCancel = True
            Assert.True(bar.DisableCancel)
        End Using
    End Sub

    <Fact>
    Public Sub TheBarCentresOnItsParentAndDisablesItWhileOpen()
        Dim parent As New Form With {.StartPosition = FormStartPosition.Manual, .Left = 100, .Top = 50, .Width = 800, .Height = 600}
        parent.Show()
        Using bar As New ProgressionBarX(parent)
            ' The parent's centre is at 100 + 800 / 2 = 500, so the bar's left edge is 500 minus
            ' half the bar's width.
            Assert.Equal(100 + 400 - bar.DisplayForm.Width \ 2, bar.DisplayForm.Left, 1)
            bar.Show()
            ' The parent is disabled while the bar is shown and enabled again when the bar closes.
            Assert.False(parent.Enabled)
            bar.Close()
            Assert.True(parent.Enabled)
        End Using
        parent.Close()
    End Sub

    Private Shared Sub ShowItMyself(ByVal frmProgress As Form, ByRef handled As Boolean)
        ' Setting handled tells the bar that the handler showed it, so the bar stays hidden.
        handled = True
    End Sub

    <Fact>
    Public Sub WithoutAParentAHandlerOfShowWithoutParentMayShowItInstead()
        AddHandler ProgressionBarX.ShowWithoutParent, AddressOf ShowItMyself
        Try
            Using bar As New ProgressionBarX()
                bar.Show()
                Assert.False(bar.DisplayForm.Visible)
            End Using
        Finally
            ' ShowWithoutParent is a Shared event, so the handler is removed in Finally to keep it
            ' out of later tests.
            RemoveHandler ProgressionBarX.ShowWithoutParent, AddressOf ShowItMyself
        End Try
    End Sub

    Public Class Part
        Public Property Name As String
        Public Weight As Integer
        ''' <summary>
        ''' Gives the name in upper case. The tests use it as the source for a column that comes
        ''' from a method.
        ''' </summary>
        Public Function Code() As String
            Return Name.ToUpper()
        End Function
    End Class

    Private Shared ReadOnly Parts As Part() = {New Part With {.Name = "a"}, New Part With {.Name = "b"}, New Part With {.Name = "c"}}

    Private Shared Function Dialog(Optional ByVal items As Object = Nothing, Optional ByVal propertyName As String = "Name") As SelectObjectsDialog
        Dim result As New SelectObjectsDialog
        ' With no items given, the three shared parts are used. The same name serves as both the
        ' property to read and the column caption.
        result.PopulateItems(If(items, Parts), propertyName, propertyName)
        result.MyListView.Handle.ToInt64() ' Mono keeps SelectedItems empty until the list has a handle
        Return result
    End Function

    <Fact>
    Public Sub ItemsAndSubItemsComeFromAPropertyAMethodOrTheObjectItself()
        Using picker As SelectObjectsDialog = Dialog()
            picker.PopulateSubItems(Parts, "Code", "Code")
            ' Names.Caption as the property makes each string itself the row text.
            picker.PopulateSubItems({"x", "y", "z"}, Names.Caption, "Self")
            Assert.Equal({"a|A|x", "b|B|y", "c|C|z"},
                         picker.MyListView.Items.Cast(Of ListViewItem).Select(Function(row) String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(cell) cell.Text))))
            ' A second column makes the headers clickable. The first column is 90 percent of the
            ' list's width.
            Assert.Equal(ColumnHeaderStyle.Clickable, picker.MyListView.HeaderStyle)
            Assert.Equal(CInt(picker.MyListView.Width * 0.9), picker.MyListView.Columns(0).Width)
        End Using
        Using picker As SelectObjectsDialog = Dialog({"x", "y"}, Names.Caption)
            Assert.Equal("x", picker.MyListView.Items(0).Text)
            ' A list of plain strings gets no header row.
            Assert.Equal(ColumnHeaderStyle.None, picker.MyListView.HeaderStyle)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionsReturnTheObjects()
        Using picker As SelectObjectsDialog = Dialog()
            picker.MultiSelect = True
            ' With nothing selected, SelectItem is Nothing. Added selections come back in the
            ' order they were added.
            Assert.Null(picker.SelectItem)
            picker.AddSelectedItem(Parts(1))
            Assert.Same(Parts(1), picker.SelectItem)
            picker.AddSelectedItem(Parts(2))
            Assert.Equal(New Object() {Parts(1), Parts(2)}, picker.SelectItems.Cast(Of Object))
            picker.SelectAll()
            Assert.Equal(3, picker.SelectItems.Count)
        End Using
        Using picker As SelectObjectsDialog = Dialog()
            picker.MyListView.CheckBoxes = True
            picker.MyListView.Items(0).Selected = True
            Dim wanted As New Collection From {Parts(2)}
            ' With checkboxes, setting SelectItems replaces the earlier selection of the first
            ' row.
            picker.SelectItems = wanted
            Assert.Equal(New Object() {Parts(2)}, picker.SelectItems.Cast(Of Object))
            picker.SelectAll()
            Assert.Equal(3, picker.SelectItems.Count)
        End Using
        Using picker As SelectObjectsDialog = Dialog({"x", "y"}, Names.Caption)
            ' A string item is found by its own value.
            picker.SelectItem = "y"
            Assert.Equal("y", picker.SelectItem)
        End Using
        Using picker As SelectObjectsDialog = Dialog()
            picker.SelectItem = Parts(2)
            Assert.Same(Parts(2), picker.SelectItem)
        End Using
    End Sub

    <Fact>
    Public Sub OKWithNothingSelectedWarnsAndCancelClearsTheSelection()
        Using picker As SelectObjectsDialog = Dialog()
            picker.Title = "Pick"
            Dim shown As List(Of String) = Ui.Shown(Sub() picker.ShowDialog(),
                Sub(window)
                    Dim form As ObjectPickerForm = TryCast(window, ObjectPickerForm)
                    If form Is Nothing Then
                        window.Close()
                    Else
                        ' BeginInvoke defers the clicks to the form's message loop. The OK click
                        ' with nothing selected raises the warning, and the answer closes it.
                        ' Cancel then discards the row selected just before.
                        form.BeginInvoke(New Action(Sub()
                                                        form.cmdOK.PerformClick()
                                                        form.lvObjects.Items(0).Selected = True
                                                        form.cmdCancel.PerformClick()
                                                    End Sub))
                    End If
                End Sub)
            Assert.Equal({"Pick", "Please select an item first."}, shown)
            Assert.Equal(DialogResult.Cancel, picker.DialogResult)
            ' Cancel leaves no selection behind, even though a row was selected when it was
            ' pressed.
            Assert.Null(picker.SelectItem)
        End Using
    End Sub

    <Fact>
    Public Sub OKReturnsTheSelectedObjectAndSelectAllShowsWithMultiSelect()
        Using picker As SelectObjectsDialog = Dialog()
            picker.MultiSelect = True
            picker.AddSelectedItem(Parts(0))
            Dim selectAllShown As Boolean
            Ui.Shown(Sub() picker.ShowDialog(), Sub(window)
                                                    Dim form As ObjectPickerForm = CType(window, ObjectPickerForm)
                                                    ' The select-all button is visible only because
                                                    ' MultiSelect is on. Pressing it before OK returns
                                                    ' all three parts.
                                                    selectAllShown = form.cmdSelectAll.Visible
                                                    form.cmdSelectAll.PerformClick()
                                                    form.cmdOK.PerformClick()
                                                End Sub)
            Assert.True(selectAllShown)
            Assert.Equal(DialogResult.OK, picker.DialogResult)
            Assert.Equal(3, picker.SelectItems.Count)
        End Using
    End Sub
End Class
