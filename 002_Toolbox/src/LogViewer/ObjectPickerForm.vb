' A picker dialog whose list is filled by the caller; OK, double-click and Cancel each close it
' with a DialogResult. The caller reads the choice from the list afterwards, so Cancel first
' clears the selection.
Namespace LogViewer
Partial Friend Class ObjectPickerForm
    Inherits Form


    ''' <summary>
    ''' Zeigt die Objekte in einer Listview an und lässt Mehrfachauswahl (Selection=Multiselect) zu.
    ''' Füllung muss extern passieren
    '''             </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Private storedValue As Object


    Private Sub lvObjects_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles lvObjects.MouseDoubleClick
        ' A double-click goes through OK, so it gets the same empty-selection check.
        cmdOK.PerformClick()
    End Sub


    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        ' An empty selection is refused only when the list has no checkboxes.
        If Me.lvObjects.SelectedItems.Count = 0 AndAlso Not Me.lvObjects.CheckBoxes Then
            MsgBox(Resources2.UiStrings.aW())
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Dim lvI As ListViewItem
        ' Clearing the selection keeps a cancelled pick from being read as a choice.
        For Each lvI In lvObjects.SelectedItems
            lvI.Selected = False
        Next
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdSelectAll_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectAll.Click
        Dim lvI As ListViewItem
        For Each lvI In Me.lvObjects.Items
            lvI.Selected = True
        Next
        Me.lvObjects.Focus()
    End Sub

    Private Sub Form_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        ' Select All is only offered when the list allows more than one selected row.
        cmdSelectAll.Visible = lvObjects.MultiSelect
    End Sub

End Class
End Namespace
