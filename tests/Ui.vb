Imports System.Reflection

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs code that opens windows, as a user would meet them: each window that the code shows is
''' handed to answer on the UI thread, which reads it and closes it (by default it is closed).
''' </summary>
Friend Module Ui
    ''' <summary>Returns what each window showed: a message box its text, any other window its title.</summary>
    Friend Function Shown(ByVal code As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each window As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If Not window.Visible OrElse seen.Contains(window) Then Continue For
                                           seen.Add(window)
                                           Dim message As FieldInfo = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           texts.Add(If(message Is Nothing, window.Text, CStr(message.GetValue(window))))
                                           If answer Is Nothing Then window.Close() Else answer(window)
                                       Next
                                   End Sub
            timer.Start()
            code()
        End Using
        Return texts
    End Function

    ''' <summary>Raises a control's event as the user would, through its protected On... method.</summary>
    Friend Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ''' <summary>The controls of a window, at any depth.</summary>
    Friend Function All(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(All(child)))
    End Function
End Module
