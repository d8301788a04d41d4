Namespace LogViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObjectPickerForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lvObjects = New System.Windows.Forms.ListView()
        Me.cmdSelectAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(135, 371)
        Me.cmdOK.Name = Resources2.UiStrings.[as]()
        Me.cmdOK.Size = New System.Drawing.Size(90, 24)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = Resources2.UiStrings.aT()
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(242, 371)
        Me.cmdCancel.Name = Resources2.UiStrings.af()
        Me.cmdCancel.Size = New System.Drawing.Size(90, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = Resources2.UiStrings.aG()
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lvObjects
        '
        Me.lvObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvObjects.FullRowSelect = True
        Me.lvObjects.GridLines = True
        Me.lvObjects.HideSelection = False
        Me.lvObjects.Location = New System.Drawing.Point(11, 11)
        Me.lvObjects.Name = Resources2.UiStrings.at()
        Me.lvObjects.Size = New System.Drawing.Size(320, 342)
        Me.lvObjects.TabIndex = 0
        Me.lvObjects.UseCompatibleStateImageBehavior = False
        Me.lvObjects.View = System.Windows.Forms.View.Details
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectAll.Location = New System.Drawing.Point(28, 371)
        Me.cmdSelectAll.Name = Resources2.UiStrings.aU()
        Me.cmdSelectAll.Size = New System.Drawing.Size(90, 24)
        Me.cmdSelectAll.TabIndex = 1
        Me.cmdSelectAll.Text = Resources2.UiStrings.au()
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        Me.cmdSelectAll.Visible = False
        '
        'ObjectPickerForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(344, 407)
        Me.Controls.Add(Me.lvObjects)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Resources2.UiStrings.aV()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Resources2.UiStrings.av()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lvObjects As System.Windows.Forms.ListView
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
End Class
End Namespace
