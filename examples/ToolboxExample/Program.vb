''' <summary>
''' Example of the Toolbox library: start it with the library's activation password as the first
''' argument. Its buttons open a LogTexts window with two entries and a SelectObjectsDialog.
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        ' The first argument is the activation password; without one, an empty string is passed,
        ' before any form or visual style is set up.
        Commons1.Activate(If(args.Length > 0, args(0), ""))
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "Toolbox example", .Width = 280, .Height = 100, .StartPosition = FormStartPosition.CenterScreen}
        Dim showLog As New Button With {.Text = "Log", .Left = 20, .Top = 15}
        Dim pick As New Button With {.Text = "Select", .Left = 140, .Top = 15}
        AddHandler showLog.Click, Sub()
                                      Dim logs As New LogTexts
                                      logs.Add("Import", "done").AddContent("3 files read")
                                      ' Inside the With block, errorCount and AddContent act on
                                      ' the entry that this Add call returns.
                                      With logs.Add("Export", "", True)
                                          .errorCount = 1
                                          .AddContent("The disk is full.")
                                      End With
                                      logs.Show("Example log", True)
                                  End Sub
        AddHandler pick.Click, Sub()
                                   Using dialog As New SelectObjectsDialog
                                       ' Names.Caption as property name shows each string itself,
                                       ' and as column header hides the header.
                                       dialog.PopulateItems({"Alpha", "Beta", "Gamma"}, Names.Caption, Names.Caption)
                                       ' CStr is needed because SelectItem comes back untyped,
                                       ' although every item here is a string.
                                       If dialog.ShowDialog() = DialogResult.OK Then MessageBox.Show(CStr(dialog.SelectItem), form.Text)
                                   End Using
                               End Sub
        form.Controls.AddRange({showLog, pick})
        ' Run blocks until the main form closes.
        Application.Run(form)
    End Sub
End Module
