Imports LogViewer

Namespace Toolbox
''' <summary>
''' Wrapper for the progress bar dialog. 
''' Usage template is : 
''' Dim PBar as ProgressionbarX(Form_Parent) 'or New Progressionbar(Form_Parent) with Form_Parent is the parent Form or optional
''' PBar.Show()
''' Loop *
'''    PBar.ProgressDescription= "Test" + CStr(i) 'or Progression.ProgressValue for updating the Percentage
'''     <additional code *>
'''    Next i
'''    PBar.Close()
''' </summary>
Public Class ProgressionBarX
    Implements IDisposable

    ''' <summary>
    ''' Raised only when there is no parent form. A handler may show the dialog itself and set
    ''' handled to True, which skips the default modeless Show.
    ''' </summary>
    Shared Event ShowWithoutParent(ByVal frmProgress As Form, ByRef handled As Boolean)

    Private WithEvents frmProgress As ProgressForm = New ProgressForm()
    Private ParentForm As Form
    Public CancelClicked As Boolean
    Private StartTime As Integer
    Private _ElapsedTime As Integer

    Public Event CancelClick()
    Public Property DisableCancel As Boolean
        Get
            Return Not frmProgress.cmdCancel.Visible
        End Get
        Set(value As Boolean)
            frmProgress.cmdCancel.Visible = Not value
        End Set
    End Property
    Sub New(Optional ParentForm As Form = Nothing)
        ' When IsActivated is False the constructor stops here, so no parent is stored and no
        ' position is set.
        If Not IsActivated Then Exit Sub
        Me.ParentForm = ParentForm
        If ParentForm Is Nothing Then
            frmProgress.StartPosition = FormStartPosition.CenterScreen
        Else
            With ParentForm
                ' Centers the dialog over the parent. Example: parent Left 100 and Width 800,
                ' dialog Width 400, gives Left = 100 + 400 - 200 = 300.
                frmProgress.Left = .Left + (.Width / 2) - (frmProgress.Width / 2)
                frmProgress.Top = .Top + (.Height / 2) - (frmProgress.Height / 2)
            End With
        End If
    End Sub
    Public ReadOnly Property ElapsedTime As Integer
        Get
            Return _ElapsedTime
        End Get
    End Property
    Public ReadOnly Property DisplayForm As Form
        Get
            Return frmProgress
        End Get
    End Property
    Overloads Sub Show()
        If SuppressedUI Then Exit Sub
        Dim handled As Boolean
        If ParentForm Is Nothing Then
            RaiseEvent ShowWithoutParent(Me.frmProgress, handled)
            If Not handled Then frmProgress.Show()
        Else
            frmProgress.Show(ParentForm)
        End If
    End Sub

    Public Property Title As String
        Get
            Return frmProgress.Text
        End Get
        Set(ByVal value As String)
            frmProgress.Text = value
        End Set
    End Property
    Public Property ProgressDescription As String
        Get
            Return frmProgress.MessageText
        End Get
        Set(ByVal value As String)
            frmProgress.MessageText = value
        End Set
    End Property
    Public Property ProgressValue As Integer
        Get
            Return frmProgress.ProgressBar.Value
        End Get
        Set(ByVal value As Integer)
            ' Clamped to 0..Maximum, so callers may pass negative or overshooting totals without
            ' the bar rejecting them.
            value = Math.Max(value, 0)
            value = Math.Min(value, frmProgress.ProgressBar.Maximum)
            frmProgress.ProgressBar.Value = value
        End Set
    End Property
    Dim mTotalSteps As Integer
    Dim mTotalProgressValue As Integer
    Dim ProgressRemainder As Double
    Dim CurrentStep As Integer = 0
    Overloads Sub Running(Message As String, Percentage As Integer)
        'Display running progress with time
        'Usage: Progression.Running("Run 2",10)

        frmProgress.SuspendLayout()

        ' Timer counts seconds since midnight. A StartTime of 0 means timing has not started, so
        ' the first call records it. Elapsed time is kept in whole seconds.
        If StartTime = 0 Then StartTime = DateAndTime.Timer
        _ElapsedTime = DateAndTime.Timer - StartTime ' second
        Try
            ' The dialog is shown on demand. A failing Show is ignored so the progress update
            ' still goes ahead.
            If frmProgress.Visible = False Then Call Show()
        Catch
        End Try

        'Time display
        frmProgress.lbTime.Text = TimeToString(_ElapsedTime)

        'CurrentStep
        If mTotalSteps > 0 AndAlso CurrentStep > 0 Then _
        frmProgress.lbTime.Text +=
            TXT.Time_Elapsed.BeforeStep & CurrentStep.ToString & TXT.Time_Elapsed.BeforeTotal & mTotalSteps.ToString
        ProgressValue = Percentage
        If Message IsNot Nothing Then
            ProgressDescription = Message
        End If
        frmProgress.ResumeLayout()
        ' DoEvents lets the dialog repaint and handle a Cancel click while the caller's loop keeps
        ' the UI thread busy.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Resets the step count and the fractional remainder. The bar keeps its current value unless
    ''' resetProgressValue is 0 or more; the default of -1 means keep it.
    ''' </summary>
    Public Sub StartNewSession(sTitle As String, sDescription As String, totalSteps As Integer,
                               totalProgressValue As Integer, Optional resetProgressValue As Integer = -1)
        If sTitle IsNot Nothing Then Title = sTitle
        If sDescription IsNot Nothing Then ProgressDescription = sDescription
        mTotalSteps = totalSteps
        mTotalProgressValue = totalProgressValue
        If resetProgressValue >= 0 Then
            ProgressValue = resetProgressValue
        End If
        ProgressRemainder = 0
        CurrentStep = 0
        Running(Nothing, ProgressValue)
    End Sub
    Sub NextStepForward(Optional units As Integer = 1, Optional Message As String = Nothing)
        'units: how many units advanced
        'Message: present how many units advancing up to message
        CurrentStep += units
        ' Requires an earlier StartNewSession with totalSteps > 0. The share is counted in
        ' 1/totalSteps of a unit, so no fraction is lost and the steps add up to the total.
        ' Example: 200 steps over 50 units adds 50 per step, so the bar moves one unit every 4 steps.
        ProgressRemainder += units * mTotalProgressValue
        ' Running, with its DoEvents, is called only once at least one whole unit has built up.
        ' The remainder is kept for the next steps.
        If ProgressRemainder >= mTotalSteps Then
            ProgressValue += ProgressRemainder \ mTotalSteps
            ProgressRemainder = ProgressRemainder Mod mTotalSteps
            Running(Message, ProgressValue)
        End If
    End Sub

    Private Sub Progressionbar_Load(sender As Object, e As EventArgs) Handles frmProgress.Load
        ' The parent stays disabled while the dialog is open. FormClosing and Close enable it
        ' again.
        If ParentForm IsNot Nothing Then ParentForm.Enabled = False
    End Sub
    Private Sub Progressionbar_FormClosing(sender As Object, e As FormClosingEventArgs) Handles frmProgress.FormClosing
        ' The cancel state is read as the form closes, so CancelClick fires at most once for each
        ' close.
        CancelClicked = frmProgress._cancelled
        If CancelClicked Then RaiseEvent CancelClick()
        If ParentForm IsNot Nothing Then
            Try
                ParentForm.Enabled = True
                ParentForm.Focus()
            Catch ex As Exception

            End Try
        End If
    End Sub
    Sub Close()
        Try
            ' Close may be called on a form that is already closed. Errors are swallowed so the
            ' parent is still enabled again.
            frmProgress.Close()
        Catch ex As Exception
        End Try
        If ParentForm IsNot Nothing Then
            Try
                ParentForm.Enabled = True
                ParentForm.Focus()
            Catch ex As Exception

            End Try
        End If
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Close()
                frmProgress = Nothing
                ParentForm = Nothing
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
