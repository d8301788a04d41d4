' Turns a ComboBox into a filter box that raises Changed when a filter is picked from the list,
' typed and confirmed with Enter, or validated on leaving. Validated text other than NoFilterText
' is added to the drop-down list once, so earlier filters can be picked again. While the box has
' focus, the form's accept button is taken away so that Enter reaches the box, and it is put back
' on Leave. The UpdatingText flag silences the selection event while this class changes the text
' itself, so each change raises Changed once.
Namespace Toolbox
Public Class ComboBox_Filter
    Implements IDisposable

    Event Changed()
    Private combofilter As ComboBox
    Private mCaseSensitive As Boolean
    ''' <summary>
    ''' True while this class edits the text, and RaiseChangedEventSelection stays silent while it
    ''' is set.
    ''' </summary>
    Private UpdatingText As Boolean
    Private FormAcceptButton As Control

    Sub New(ByVal combo As ComboBox, Optional ByVal casesensitive As Boolean = False)
        Me.combofilter = combo
        Me.mCaseSensitive = casesensitive
        AddHandler combofilter.SelectedIndexChanged, AddressOf RaiseChangedEventSelection
        AddHandler combofilter.Validated, AddressOf RaiseChangedEvent
        AddHandler combofilter.KeyPress, AddressOf KeyPress
        AddHandler combofilter.Enter, AddressOf SetNoAcceptButton
        AddHandler combofilter.Leave, AddressOf RestoreAcceptButton
        With combofilter.FindForm
            FormAcceptButton = .AcceptButton
        End With
    End Sub
    Property Text As String
        Get
            Return combofilter.Text
        End Get
        Set(ByVal value As String)
            ' Setting the text can fire SelectedIndexChanged, and the flag stops that from raising
            ' Changed. The call below then raises it once, after the value is in place.
            UpdatingText = True
            If value <> NoFilterText Then AddToList(value)
            combofilter.Text = value
            UpdatingText = False
            RaiseChangedEventSelection(Me, Nothing)
        End Set
    End Property
    Private Sub KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = ControlChars.Cr Then
            ' Enter is marked handled so the box does not process it further. The list is not
            ' updated here, only on Validated.
            e.Handled = True
            RaiseEvent Changed()
        End If
    End Sub
    Private Sub SetNoAcceptButton(ByVal sender As Object, ByVal e As EventArgs)
        combofilter.FindForm.AcceptButton = Nothing
    End Sub
    Private Sub RestoreAcceptButton(ByVal sender As Object, ByVal e As EventArgs)
        combofilter.FindForm.AcceptButton = FormAcceptButton
    End Sub
    Private Sub RaiseChangedEvent(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        UpdatingText = True
        If combofilter.Text <> NoFilterText Then AddToList(combofilter.Text)
        UpdatingText = False
        RaiseEvent Changed()
    End Sub
    Private Sub RaiseChangedEventSelection(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        If Not UpdatingText Then RaiseEvent Changed()
    End Sub
    ''' <summary>
    ''' An exact match is skipped. When the box is not case-sensitive, a match that ignores case is
    ''' skipped too, so with "Apple" listed, "APPLE" is not added. Setting Sorted re-sorts the list
    ''' after each add.
    ''' </summary>
    Private Sub AddToList(ByVal value As String)
        Dim upperValue As String
        If combofilter.Items.Contains(value) Then Exit Sub
        If Not mCaseSensitive Then
            upperValue = value.ToUpper
            For Each Item In combofilter.Items
                If CStr(Item).ToUpper = upperValue Then Exit Sub
            Next
        End If
        combofilter.Items.Add(value)
        combofilter.Sorted = True
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    RemoveHandler combofilter.SelectedIndexChanged, AddressOf RaiseChangedEventSelection
                    RemoveHandler combofilter.Validated, AddressOf RaiseChangedEvent
                    RemoveHandler combofilter.KeyPress, AddressOf KeyPress
                    RemoveHandler combofilter.Enter, AddressOf SetNoAcceptButton
                    RemoveHandler combofilter.Leave, AddressOf RestoreAcceptButton
                Catch
                End Try
                combofilter = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
    End Sub
#End Region

End Class
End Namespace
