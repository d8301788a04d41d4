' Routes user messages through shared state: Show displays a message at once, appends it to a text
' buffer, or adds it to a LogTexts collection, depending on which of these is active. Lock starts
' collecting, and Release shows everything collected in one dialog and then stops collecting. The
' class also owns the single progress bar that long operations advance and that FileSearchClass
' polls for cancellation. Because all state is shared, nested Lock/Release pairs use one buffer,
' and the first Release shows and ends it. When Commons1.suppressedUI is set, messages are still
' collected but no dialog is shown.
Option Strict On
Option Explicit On
Imports System.Text

Namespace Toolbox
''' <summary>
''' is like Message Box the class collects all messages and after all process are finish is shows all together
''' </summary>
Public Class MessageBoxX
    Private Shared mTitle As String
    Public Shared Property Title As String
        Get
            Return mTitle
        End Get
        Set(value As String)
            mTitle = value
        End Set
    End Property
    ''' <summary>
    ''' A non-null value means messages go into this buffer. mLogTexts, when set, takes precedence
    ''' over it in Show and Release.
    ''' </summary>
    Public Shared mlockedMsgs As StringBuilder
    Public Shared mLogTexts As LogTexts
    Public Shared mProgBar As ProgressionBarX
    ''' <summary>
    ''' Counts messages buffered since Lock. Release uses it to choose between a message box and a
    ''' log window.
    ''' </summary>
    Private Shared mlockedMsgsCount As Integer
    ''' <summary>
    ''' Caller is responsible to dispose progressionbar
    ''' </summary>
    Public Shared Sub StartProgressionBarX(sTitle As String, sDescription As String, totalSteps As Integer, Optional totalProgressValue As Integer = -1, Optional resetProgressValue As Integer = -1, Optional ParentForm As System.Windows.Forms.Form = Nothing)

        ' The bar is created once and reused across sessions. When sTitle is Nothing, it takes the
        ' shared Title.
        If mProgBar Is Nothing Then
            mProgBar = New ProgressionBarX(ParentForm)
            If sTitle Is Nothing Then mProgBar.Title = Title
        End If
        ' Cleared so that a cancel from an earlier session does not stop the new one.
        mProgBar.CancelClicked = False
        Try
            ' By default the session takes whatever remains up to 100. For example, a bar already
            ' at 40 gets a budget of 60.
            If totalProgressValue = -1 Then totalProgressValue = 100 - mProgBar.ProgressValue
            mProgBar.StartNewSession(sTitle, sDescription, totalSteps, totalProgressValue, resetProgressValue)
        Catch ex As Exception
            ' If the session cannot start, the bar is disposed and cleared, so later
            ' NextStepForward calls do nothing.
            CloseProgressBar()
        End Try
    End Sub
    Public Shared Sub NextStepForward(Optional units As Integer = 1, Optional Message As String = Nothing)
        If Not mProgBar Is Nothing Then mProgBar.NextStepForward(units, Message)
    End Sub
    Public Shared Sub CloseProgressBar()

        If Not mProgBar Is Nothing Then
            mProgBar.Dispose()
            mProgBar = Nothing
        End If
    End Sub

    Public Shared ReadOnly Property IsLocked As Boolean
        Get
            Return Not mlockedMsgs Is Nothing OrElse Not mLogTexts Is Nothing
        End Get
    End Property
    ''' <summary>
    ''' With createLogTexts, the class switches to LogTexts mode and moves any text already buffered
    ''' into a "Process" entry. Otherwise a text buffer is created only if none exists, so a
    ''' repeated Lock keeps the earlier messages.
    ''' </summary>
    Public Shared Sub Lock(Optional createLogTexts As Boolean = False)
        If createLogTexts Then
            If mLogTexts Is Nothing Then
                mLogTexts = New LogTexts("edit", "Title")
                If Not mlockedMsgs Is Nothing AndAlso mlockedMsgs.Length > 0 Then
                    mLogTexts.Add("Process", "", False).AddContent(mlockedMsgs.ToString, False)
                    mlockedMsgs = Nothing
                End If
            End If
        ElseIf mlockedMsgs Is Nothing Then
            mlockedMsgs = New StringBuilder
            mlockedMsgsCount = 0
        End If

    End Sub
    Public Shared Sub Release(Optional msgTitle As String = Nothing)
        If Not mProgBar Is Nothing Then
            mProgBar.Dispose()
            mProgBar = Nothing
        End If
        If Not mLogTexts Is Nothing Then
            If mLogTexts.Count > 0 Then
                ' In Visual Basic, Nothing compares equal to "", so a missing title falls back to
                ' Title.
                If msgTitle = "" Then msgTitle = Title
                If Not Commons1.suppressedUI Then mLogTexts.Show(msgTitle, False)
            End If
            mLogTexts = Nothing
        ElseIf Not mlockedMsgs Is Nothing Then
            ' More than five buffered messages are shown in a log window rather than a message
            ' box. For example, six Show calls open the window, while five use a MessageBox.
            If mlockedMsgsCount > 5 Then
                mLogTexts = New LogTexts("edit", "Title")
                If Title = "" Then Title = "Result"
                mLogTexts.Title = Title
                Dim ltx As LogText
                Try
                    ' If Current cannot be read, a new blank entry is added to hold the text.
                    ltx = mLogTexts.Current
                Catch ex As Exception
                    ltx = mLogTexts.Add("", "", False)
                End Try
                If Not msgTitle = "" Then
                    mlockedMsgs.Insert(0, msgTitle & vbNewLine)
                End If
                ltx.AddContent(mlockedMsgs.ToString, False)
                Debug.WriteLine("Show2 no suppressedUI")
                If Not Commons1.suppressedUI Then
                    mLogTexts.Show(Title, False)
                End If
                mLogTexts = Nothing
            Else
                If mlockedMsgs.Length > 0 Then
                    Dim text As String = ""
                    If Not msgTitle = "" Then
                        mlockedMsgs.Insert(0, msgTitle & vbNewLine)
                    End If
                    text = mlockedMsgs.ToString
                    Debug.WriteLine("Show2")
                    If Not Commons1.suppressedUI Then System.Windows.Forms.MessageBox.Show(text, Title)
                End If
            End If
            mlockedMsgs = Nothing
        End If
        ' The count is reset in every branch, so the next Lock starts from zero.
        mlockedMsgsCount = 0
    End Sub
    ''' <summary>
    ''' remove mlockedMsgs 
    ''' </summary>
    Public Shared Sub Clear()
        ' Clear discards all collected messages without showing them, and it ignores errors while
        ' disposing the bar.
        If Not mProgBar Is Nothing Then
            Try
                mProgBar.Dispose()
            Catch ex As Exception
            End Try
        End If
        mlockedMsgs = Nothing
        mLogTexts = Nothing
        mProgBar = Nothing
    End Sub
    ''' <summary>
    ''' if no locked message is available the message will be shown if suppressedUI = False
    ''' </summary>
    ''' <param name="directAlert">if directAlert = true (Default = False) an non locked message will be shown at once</param>
    ''' <param name="NoSeparator">if NoSeparator = true the msg will be added direct to locked text without vbNewLine,  locked msgs are alway added in a new line</param>
    Public Shared Sub Show(msg As String, Optional iserror As Boolean = False, Optional directAlert As Boolean = False, Optional NoSeparator As Boolean = False)
        If Not mLogTexts Is Nothing Then
            Dim ltx As LogText
            Try
                ltx = mLogTexts.Current
            Catch ex As Exception
                ltx = mLogTexts.Add("Process", "", False)
            End Try
            ' Errors are counted on the current log entry.
            If iserror Then ltx.errorCount += 1
            ltx.AddContent(msg, False)
            If directAlert Then
                If Not Commons1.suppressedUI Then System.Windows.Forms.MessageBox.Show(msg, Title)
            End If
        ElseIf Not mlockedMsgs Is Nothing Then
            ' Each message ends with a line break and is preceded by a blank line unless
            ' NoSeparator is set. For example, "a" then "b" becomes "a", an empty line, then "b".
            If Not NoSeparator Then
                If mlockedMsgs.Length > 0 Then
                    mlockedMsgs.AppendLine("")
                End If
            End If
            mlockedMsgs.AppendLine(msg)
            mlockedMsgsCount += 1
            If directAlert Then
                If Not Commons1.suppressedUI Then System.Windows.Forms.MessageBox.Show(msg, Title)
            End If
        Else
            ' When nothing is collecting, the message is shown at once, so directAlert has no
            ' effect here.
            If Not Commons1.suppressedUI Then System.Windows.Forms.MessageBox.Show(msg, Title)
        End If
    End Sub
End Class
End Namespace
