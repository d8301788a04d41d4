Imports System.ComponentModel

''' <summary>TextboxX, Treeview_Check, ComboBox_Filter, DataGridViewTextAndImageColumn and Icons.</summary>
Public Class ControlTests
    Public Sub New()
        Commons1.Activate(LogTests.Password)
    End Sub

    <Fact>
    Public Sub NumbersAreKeptInTagAndShownRounded()
        Dim box As New TextBox
        ' The box is bound as a Double shown with two decimals.
        Dim number As New TextboxX(box, GetType(Double), 2)
        ' The trailing "kg" is ignored. Tag keeps the full value, while the text shows it rounded.
        box.Text = "3.14159kg"
        Assert.Equal(3.14159, box.Tag)
        Assert.Equal("3.14", box.Text)
        ' The text is rebuilt from Tag, not from the rounded text, so three decimals give 3.142
        ' and not 3.140.
        number.Decimals = 3
        Assert.Equal("3.142", box.Text)
        Dim current As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Changing Decimals under a culture that writes a decimal comma must neither lose Tag's
        ' precision nor change the text's decimal point. Finally restores the thread culture, so
        ' other tests don't run under it.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            number.Decimals = 2
            number.Decimals = 3
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = current
        End Try
        Assert.Equal(3.14159, box.Tag)
        Assert.Equal("3.142", box.Text)
        Dim panel As New Panel
        Dim form As New Form
        panel.Controls.Add(box)
        form.Controls.Add(panel)
        ' Parent returns the form, not the panel that directly holds the box.
        Assert.Same(form, number.Parent)
        Dim whole As New TextBox
        Dim counter As New TextboxX(whole, GetType(Integer))
        whole.Text = "2.5"
        ' An Integer box turns 2.5 into 2, in both Tag and Text.
        Assert.Equal(2, whole.Tag)
        Assert.Equal("2", whole.Text)
    End Sub

    <Fact>
    Public Sub PositiveAndNonZeroRefuseValuesWithTheirMessage()
        Dim box As New TextBox
        Dim number As New TextboxX(box, GetType(Double))
        Dim messages As New List(Of String)
        ' Each tuple holds Positive, NonZero and a text that breaks that rule. Each one must
        ' cancel validation and give its own message, in the order expected below.
        For Each rule In {(True, True, "0", 1), (False, True, "0", 2), (True, False, "-1", 3)}
            number.Positive = rule.Item1
            number.NonZero = rule.Item2
            box.Text = rule.Item3
            Dim e As New CancelEventArgs
            messages.AddRange(Ui.Shown(Sub() Ui.Raise(box, "OnValidating", e)))
            Assert.True(e.Cancel)
        Next
        Assert.Equal({"The value must be positive and not zero.", "The value must not be zero.", "The value must be positive."}, messages)
        box.Text = "5"
        Dim valid As New CancelEventArgs
        ' A value that breaks no rule shows nothing and lets validation pass.
        Assert.Empty(Ui.Shown(Sub() Ui.Raise(box, "OnValidating", valid)))
        Assert.False(valid.Cancel)
    End Sub

    <Fact>
    Public Sub ATypedNumberKeepsItsPrecisionInTagAfterLeaving()
        Dim box As New TextBox
        Dim number As New TextboxX(box, GetType(Double), 2)
        ' On entering, the box shows the full value. On leaving, it shows the value rounded to two
        ' decimals. Tag keeps 12.3456 throughout.
        Ui.Raise(box, "OnEnter", EventArgs.Empty)
        box.Text = "12.3456"
        Ui.Raise(box, "OnLeave", EventArgs.Empty)
        Ui.Raise(box, "OnValidating", New CancelEventArgs)
        Assert.Equal(12.3456, box.Tag)
        Assert.Equal("12.35", box.Text)
        Ui.Raise(box, "OnEnter", EventArgs.Empty)
        Assert.Equal("12.3456", box.Text)
    End Sub

    <Fact>
    Public Sub ScrollToFindStringSelectsTheNextOrPreviousMatch()
        Dim box As New TextBox With {.Multiline = True, .Text = "a needle" & vbCrLf & "needle b"}
        Dim finder As New TextboxX(box)
        Dim found As New List(Of String)
        For Each previous As Boolean In {False, False, True, True, False}
            ' In "a needle", CrLf, "needle b", the matches start at 2 and at 8 + 2 = 10. Going
            ' back from 2 finds nothing, which leaves an empty selection at 0. The next forward
            ' search starts over at 2.
            finder.ScrollToFindString("needle", previous)
            found.Add(box.SelectionStart & ":" & box.SelectedText)
        Next
        Assert.Equal({"2:needle", "10:needle", "2:needle", "0:", "2:needle"}, found)
        finder.ScrollToFindString("missing")
        ' A string that is not found puts the caret at the end of the text.
        Assert.Equal(box.Text.Length, box.SelectionStart)
    End Sub

    <Fact>
    Public Sub ChecksCascadeDownAndUncheckingClearsTheAncestors()
        Dim tree As New TreeView With {.CheckBoxes = True}
        Dim a As TreeNode = tree.Nodes.Add("a")
        Dim b As TreeNode = a.Nodes.Add("b")
        Dim c As TreeNode = b.Nodes.Add("c")
        Dim d As TreeNode = tree.Nodes.Add("d")
        Using checks As New Treeview_Check(tree)
            ' Checking a also checks its descendants b and c. They are listed in tree order.
            a.Checked = True
            Assert.Equal({a, b, c}, Treeview_Check.AllSelectedNodes(tree))
            ' Unchecking c also unchecks its ancestors b and a.
            c.Checked = False
            d.Checked = True
            Assert.Equal({d}, Treeview_Check.AllSelectedNodes(tree))
            ' Checking a child again does not check its parent.
            c.Checked = True
            Assert.False(b.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub TheFilterComboAddsEnteredTextOnceAndRaisesChanged()
        Dim form As New Form
        Dim ok As New Button
        Dim combo As New ComboBox
        form.Controls.AddRange({combo, ok})
        form.AcceptButton = ok
        Using filter As New ComboBox_Filter(combo)
            Dim changed As Integer
            AddHandler filter.Changed, Sub() changed += 1
            ' Pressing Enter raises Changed once.
            Ui.Raise(combo, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
            Assert.Equal(1, changed)
            ' Every text set raises Changed, which makes 1 + 3 = 4. "ABC" is taken as the same
            ' item as "abc", and the empty text is not added.
            filter.Text = "abc"
            filter.Text = "ABC"
            filter.Text = ""
            Assert.Equal(4, changed)
            Assert.Equal({"abc"}, combo.Items.Cast(Of String))
            ' While the combo has focus, the form's AcceptButton is cleared so that Enter goes to
            ' the filter. Leaving the combo restores it.
            Ui.Raise(combo, "OnEnter", EventArgs.Empty)
            Assert.Null(form.AcceptButton)
            Ui.Raise(combo, "OnLeave", EventArgs.Empty)
            Assert.Same(ok, form.AcceptButton)
        End Using
        Ui.Raise(combo, "OnEnter", EventArgs.Empty) ' a disposed filter leaves the combo alone
        Assert.Same(ok, form.AcceptButton)
        Dim strict As New ComboBox
        form.Controls.Add(strict)
        ' With True, texts that differ only in case are kept as separate items, and "a" ends up
        ' first.
        Using filter As New ComboBox_Filter(strict, True)
            filter.Text = "b"
            filter.Text = "B"
            filter.Text = "a"
            Assert.Equal({"a", "b", "B"}, strict.Items.Cast(Of String))
        End Using
    End Sub

    Private Shared Function Filled(ByVal size As Integer, ByVal colour As Color) As Bitmap
        Dim image As New Bitmap(size, size)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(colour)
        End Using
        Return image
    End Function

    <Fact>
    Public Sub ImageCellsPadTheirTextCombineImagesAndPaintThem()
        Dim grid As New DataGridView With {.Width = 200, .Height = 100, .RowHeadersVisible = False, .ColumnHeadersVisible = False, .AllowUserToAddRows = False}
        grid.Columns.Add(New DataGridViewTextAndImageColumn())
        grid.Rows.Add("text")
        Dim cell As DataGridViewTextAndImageCell = CType(grid.Rows(0).Cells(0), DataGridViewTextAndImageCell)
        ' A 16-pixel image gives a left padding of 17. With no image, the padding is 1.
        cell.AddImage(Filled(16, Color.Red))
        Assert.Equal(17, cell.Style.Padding.Left)
        Dim mark As New Bitmap(16, 16)
        mark.SetPixel(0, 0, Color.Blue)
        ' The second image is drawn over the first. Its blue pixel at 0,0 shows, and its
        ' transparent pixels let the red through.
        cell.AddImage(mark)
        Dim combined As Bitmap = CType(cell.Image, Bitmap)
        Assert.Equal(Color.Blue.ToArgb(), combined.GetPixel(0, 0).ToArgb())
        Assert.Equal(Color.Red.ToArgb(), combined.GetPixel(5, 5).ToArgb())
        ' A cloned cell shares the very same image object.
        Assert.Same(cell.Image, CType(cell.Clone(), DataGridViewTextAndImageCell).Image)
        Dim shot As New Bitmap(grid.Width, grid.Height)
        grid.DrawToBitmap(shot, New Rectangle(0, 0, grid.Width, grid.Height))
        Dim bounds As Rectangle = grid.GetCellDisplayRectangle(0, 0, False)
        ' The red image is painted inside the cell's display rectangle. The pixel checked lies 2 +
        ' 5 pixels in from the cell's left edge.
        Assert.Equal(Color.Red.ToArgb(), shot.GetPixel(bounds.X + 2 + 5, bounds.Y + bounds.Height \ 2).ToArgb())
        cell.Image = Nothing
        Assert.Equal(1, cell.Style.Padding.Left)
    End Sub

    <Fact>
    Public Sub EachImageCellKeepsItsOwnPadding()
        Dim grid As New DataGridView With {.AllowUserToAddRows = False}
        grid.Columns.Add(New DataGridViewTextAndImageColumn())
        grid.Rows.Add("red")
        grid.Rows.Add("plain")
        CType(grid.Rows(0).Cells(0), DataGridViewTextAndImageCell).Image = Filled(16, Color.Red)
        ' The padding is set on each cell's own style, so the plain cell keeps 1.
        Assert.Equal({17, 1}, grid.Rows.Cast(Of DataGridViewRow).Select(Function(row) row.Cells(0).Style.Padding.Left))
    End Sub

    <Fact>
    Public Sub EveryIconHasAnImage()
        ' Besides every defined value, the number 99 cast to IconName, which need not be a defined
        ' member, must also give an image.
        For Each name As Icons.IconName In [Enum].GetValues(GetType(Icons.IconName)).Cast(Of Icons.IconName).Concat({CType(99, Icons.IconName)})
            Assert.NotNull(Icons.GetIcon(name))
        Next
    End Sub
End Class
