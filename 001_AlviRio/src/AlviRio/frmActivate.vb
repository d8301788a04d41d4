Imports App.Licensing

Namespace AlviRio
''' <summary>
''' The activation window: the products with their state, and an activation key for the selected
''' one, which goes to License.EnterActivationKey.
''' </summary>
Friend Class frmActivate
    Inherits Form

    ''' <summary>
    ''' Kept in the same order as the rows of lvProducts, so a row's index is also the index of its
    ''' License here.
    ''' </summary>
    Private ReadOnly Licenses As List(Of License)
    Friend ReadOnly lvProducts As New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .Dock = DockStyle.Fill}
    Friend ReadOnly txtKey As New TextBox With {.Dock = DockStyle.Fill}
    Friend ReadOnly cmdActivate As New Button With {.Text = "&Activate", .Dock = DockStyle.Right}
    Friend ReadOnly lbResult As New Label With {.Dock = DockStyle.Bottom, .Height = 40}

    Friend Sub New(ByVal licenses As IEnumerable(Of License), ByVal offeredKey As String)
        Me.Licenses = licenses.ToList()
        Text = AppInfo.GetAppName() & " activation"
        ClientSize = New Size(440, 260)
        StartPosition = FormStartPosition.CenterScreen
        lvProducts.Columns.Add("Product", 200)
        lvProducts.Columns.Add("State", 200)
        Dim keyRow As New Panel With {.Dock = DockStyle.Bottom, .Height = 26}
        keyRow.Controls.AddRange({txtKey, cmdActivate})
        Controls.AddRange({lvProducts, keyRow, lbResult})
        txtKey.Text = offeredKey
        ShowStates()
        ' With at least one product the first row starts selected, so Activate works without a
        ' click; with none, a click does nothing.
        If lvProducts.Items.Count > 0 Then lvProducts.Items(0).Selected = True
        AddHandler cmdActivate.Click, AddressOf cmdActivate_Click
    End Sub

    ''' <summary>
    ''' Each State call can ask the licence server of its product, because it checks with AskServer
    ''' set, so a refresh may ask once per product.
    ''' </summary>
    Private Sub ShowStates()
        lvProducts.Items.Clear()
        For Each product As License In Licenses
            lvProducts.Items.Add(product.ProductName).SubItems.Add(product.State())
        Next
    End Sub

    ''' <summary>
    ''' The token is always 0 here; when the activation fails, the label shows Message, the refusal
    ''' that License.Ask kept.
    ''' </summary>
    Private Sub cmdActivate_Click(ByVal sender As Object, ByVal e As EventArgs)
        If lvProducts.SelectedIndices.Count = 0 Then Return
        Dim selected As Integer = lvProducts.SelectedIndices(0)
        Dim product As License = Licenses(selected)
        lbResult.Text = If(product.EnterActivationKey(txtKey.Text, 0), product.ProductName & " is activated.", product.Message)
        ' ShowStates clears and rebuilds the rows, which drops the selection; the same index is
        ' valid again because the row count does not change.
        ShowStates()
        lvProducts.Items(selected).Selected = True
    End Sub
End Class
End Namespace
