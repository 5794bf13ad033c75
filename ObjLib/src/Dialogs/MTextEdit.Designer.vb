<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MTextEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabelStyle = New System.Windows.Forms.Label() With {.Name = "LabelStyle", .Text = "Style:", .Location = New System.Drawing.Point(6, 9), .AutoSize = True}
        Me.ComboStyle = New System.Windows.Forms.ComboBox() With {.Name = "ComboStyle", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(44, 6), .Size = New System.Drawing.Size(140, 21), .TabIndex = 0}
        Me.LabelHint = New System.Windows.Forms.Label() With {.Name = "LabelHint", .Text = "Type in the drawing; Enter or a click outside the text ends it.", .Location = New System.Drawing.Point(190, 9), .AutoSize = True}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(500, 4), .Size = New System.Drawing.Size(60, 24), .TabIndex = 1}
        Me.SuspendLayout()
        '
        'MTextEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 32)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelStyle, Me.ComboStyle, Me.LabelHint, Me.ButtonOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MTextEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Text Formatting"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelStyle As System.Windows.Forms.Label
    Friend WithEvents ComboStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHint As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
