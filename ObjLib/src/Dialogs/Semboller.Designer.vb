<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Semboller
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.LabelHint = New System.Windows.Forms.Label() With {.Name = "LabelHint", .Text = "Double-click a symbol to insert it.", .Dock = System.Windows.Forms.DockStyle.Top, .Height = 20}
        Me.ListSymbols = New System.Windows.Forms.ListBox() With {.Name = "ListSymbols", .Dock = System.Windows.Forms.DockStyle.Fill, .IntegralHeight = False, .TabIndex = 0}
        Me.SuspendLayout()
        '
        'Semboller
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(220, 400)
        Me.Controls.Add(Me.ListSymbols)
        Me.Controls.Add(Me.LabelHint)
        Me.Name = "Semboller"
        Me.TabText = "Symbols"
        Me.Text = "Symbols"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents LabelHint As System.Windows.Forms.Label
    Friend WithEvents ListSymbols As System.Windows.Forms.ListBox
End Class
