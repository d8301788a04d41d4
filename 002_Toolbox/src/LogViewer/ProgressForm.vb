' Progress window with a message and a Cancel button: Cancel sets the public flag that callers can
' check and closes the form, and new message text resizes the window to fit.
Namespace LogViewer
Friend Class ProgressForm

    Public _cancelled As Boolean

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _cancelled = True
        Me.Close()
    End Sub

    Public Property MessageText() As String
        Get
            Return lbDesc.Text
        End Get
        Set(ByVal value As String)
            lbDesc.Text = value
            ' With a preferred height of 40, a current height of 20 and a font size of 8.25, the
            ' value is 28.25, stored as 28. A negative value shrinks the window, but a height
            ' below the minimum size is skipped.
            Dim addHeight As Integer = lbDesc.PreferredHeight - lbDesc.Height + lbDesc.Font.Size
            If addHeight Then
                Dim newHeight As Integer = Me.Height + addHeight
                If newHeight >= Me.MinimumSize.Height Then
                    Me.Height = newHeight
                End If
            End If
        End Set
    End Property

End Class
End Namespace
