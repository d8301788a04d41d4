' Wraps a TextBox so it can hold a Double or Integer value as well as plain text, and adds a
' search that selects and scrolls to a string. For numeric types the parsed value is kept in the
' box's Tag, and while the box is not being edited it shows that value rounded to Decimals places.
' On Enter the unrounded Tag is shown for editing. Validating parses and rounds the text again
' and, when Positive or NonZero is set, rejects a failing value and keeps focus. Text set by code
' while the box is not being edited is parsed at once through TextChanged.
Namespace Toolbox
Public Class TextboxX
    Implements IDisposable
    Private WithEvents mTextBox As TextBox
    Public DataType As Type
    Public mDecimal As Integer = 3
    Public Positive As Boolean
    Public NonZero As Boolean

    Private sText As String
    Private mValue As Object
    Private bCancel As Button
    ''' <summary>
    ''' Without a DataType the box is treated as plain text, and no parsing is done.
    ''' </summary>
    Sub New(ByVal TextBox As TextBox, Optional ByVal DataType As Type = Nothing, Optional ByVal nDecimal As Integer = 3)
        If Not IsActivated Then Exit Sub
        If DataType Is Nothing Then DataType = GetType(String)
        Me.DataType = DataType
        mDecimal = nDecimal
        mTextBox = TextBox
        mTextBox.HideSelection = False
    End Sub
    Public Property Decimals As Integer
        Get
            Return mDecimal
        End Get
        Set(ByVal value As Integer)

            mDecimal = value
            If DataType Is GetType(Double) Then
                ' Writing the full value back fires TextChanged. Outside editing, that runs
                ' SaveTag, which rounds again to the new number of places.
                mTextBox.Text = Convert.ToString(mTextBox.Tag, Globalization.CultureInfo.InvariantCulture)
            End If
        End Set
    End Property
    Sub ScrollToFindString(findStr As String, Optional FindPrevious As Boolean = False)
        Dim Place As Integer
        If FindPrevious Then
            Dim index As Integer = 1
            Do
                index = InStr(index, mTextBox.Text, findStr)
                ' InStr counts from 1, and the loop keeps the last match that starts before the
                ' caret. For example, in "abab" with the caret at 2 the matches are at 1 and 3, so
                ' the first "ab" is selected.
                If index > mTextBox.SelectionStart OrElse index = 0 Then Exit Do
                Place = index
                index += findStr.Count
            Loop
        Else
            ' Turns the end of the current selection into a 1-based start, so the search begins
            ' after the selected match and repeated calls step forward.
            Place = mTextBox.SelectionStart + mTextBox.SelectionLength + 1
            Place = InStr(Place, mTextBox.Text, findStr)
        End If
        If Place > 0 Then
            mTextBox.Select(Place - 1, findStr.Count)
            mTextBox.Select()
        Else
            If FindPrevious Then
                mTextBox.Select(0, 0)
            Else
                mTextBox.Select(mTextBox.Text.Length + 1, 0)
            End If
        End If
        mTextBox.ScrollToCaret()
    End Sub

    Public ReadOnly Property Parent As Form
        Get
            Return mTextBox.FindForm()
        End Get
    End Property
    Private sIsBeingEdit As Boolean
    Private Sub mTextBox_Enter(sender As Object, e As EventArgs) Handles mTextBox.Enter
        ' Set before the Text change below so that TextChanged leaves the unrounded value alone.
        ' Multiline boxes keep their text and their selection.
        sIsBeingEdit = True
        If mTextBox.Multiline Then Exit Sub
        If DataType IsNot GetType(String) Then mTextBox.Text = Convert.ToString(mTextBox.Tag, Globalization.CultureInfo.InvariantCulture)
        mTextBox.SelectAll()
    End Sub
    Public ReadOnly Property IsBeingEdit As Boolean
        Get
            Return sIsBeingEdit
        End Get
    End Property
    Public ReadOnly Property TextBox As TextBox
        Get
            Return mTextBox
        End Get
    End Property
    Private Sub SaveTag()
        Select Case DataType
            Case GetType(String)
            Case GetType(Double)
                ' Val reads the leading number with "." as separator and gives 0 for non-numeric
                ' text. Example: "12.5kg" gives 12.5. With 3 decimals, 2.71828 shows as 2.718.
                ' Numbers are written with "." too, whatever the culture, so Val reads them back.
                mTextBox.Tag = Val(mTextBox.Text)
                mTextBox.Text = Convert.ToString(Math.Round(mTextBox.Tag, mDecimal), Globalization.CultureInfo.InvariantCulture)
            Case GetType(Integer)
                ' CInt rounds halves to even, so "2.5" gives 2 and "3.5" gives 4.
                mTextBox.Tag = CInt(Val(mTextBox.Text))
                mTextBox.Text = mTextBox.Tag
        End Select
    End Sub
    Private Sub mTextBox_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mTextBox.Validating
        ' SaveTag writes Text, and the flag stops TextChanged from running SaveTag a second time.
        LeavingSaveTag = True
        SaveTag()
        LeavingSaveTag = False
        If e Is Nothing Then Exit Sub
        If DataType Is GetType(String) Then
            Exit Sub
        End If

        Dim d As Double

        d = mTextBox.Tag
        If Positive AndAlso d < 0 Then
            ValueNotValid()
            ' Cancelling keeps focus in the box until a value that passes the checks is entered.
            e.Cancel = True
        ElseIf NonZero AndAlso d = 0 Then
            ValueNotValid()
            e.Cancel = True
        End If
    End Sub

    Private Sub ValueNotValid()
        If NonZero And Positive Then
            MsgBox(TXT.Value_Error_PositiveNonZero, MsgBoxStyle.OkOnly)
        ElseIf NonZero Then
            MsgBox(TXT.Value_Error_NonZero, MsgBoxStyle.OkOnly)
        ElseIf Positive Then
            MsgBox(TXT.Value_Error_Positive, MsgBoxStyle.OkOnly)
        Else
            MsgBox(TXT.Value_Error_Invalid, MsgBoxStyle.OkOnly)
        End If
        ' Selecting all the text lets the user type a replacement straight away.
        mTextBox.SelectAll()
    End Sub

    Dim LeavingSaveTag As Boolean
    Private Sub mTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.TextChanged
        If LeavingSaveTag Then Exit Sub
        If sIsBeingEdit Then Exit Sub
        LeavingSaveTag = True
        SaveTag()
        LeavingSaveTag = False
    End Sub

    ''' <summary>
    ''' Handles both Validated and Leave. Once focus has gone, values set by code are parsed again.
    ''' </summary>
    Private Sub mTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.Validated, mTextBox.Leave
        sIsBeingEdit = False
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Clearing a WithEvents field also detaches the handlers bound with Handles from
                ' the box.
                mTextBox = Nothing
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
