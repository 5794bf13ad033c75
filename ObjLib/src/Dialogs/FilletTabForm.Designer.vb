<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FilletTabForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl() With {.Name = "TabControl1", .Dock = System.Windows.Forms.DockStyle.Fill}
        Me.TabFillet = New System.Windows.Forms.TabPage() With {.Name = "TabFillet", .Text = "Fillet", .BackColor = System.Drawing.Color.FromArgb(64, 64, 64)}
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStrip1", .Dock = System.Windows.Forms.DockStyle.Right, .GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden, .LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow}
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonClose", .Text = "Close", .ForeColor = System.Drawing.Color.White, .DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text}
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonClose})
        Me.LabelRadius = New System.Windows.Forms.Label() With {.Name = "LabelRadius", .Text = "Radius:", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(8, 10), .AutoSize = True}
        Me.TextRadius = New System.Windows.Forms.TextBox() With {.Name = "TextRadius", .Location = New System.Drawing.Point(60, 7), .Size = New System.Drawing.Size(70, 20), .TabIndex = 0}
        Me.CheckTrim = New System.Windows.Forms.RadioButton() With {.Name = "CheckTrim", .Text = "Trim", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(150, 6), .AutoSize = True, .TabIndex = 1}
        Me.CheckNoTrim = New System.Windows.Forms.RadioButton() With {.Name = "CheckNoTrim", .Text = "No trim", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(150, 30), .AutoSize = True, .TabIndex = 2}
        Me.CheckPolyLineFillet = New System.Windows.Forms.RadioButton() With {.Name = "CheckPolyLineFillet", .Text = "Polyline (all corners)", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(150, 54), .AutoSize = True, .TabIndex = 3}
        Me.CheckMultiple = New System.Windows.Forms.CheckBox() With {.Name = "CheckMultiple", .Text = "Multiple", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(8, 36), .AutoSize = True, .TabIndex = 4}
        Me.TabFillet.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolStrip1, Me.LabelRadius, Me.TextRadius, Me.CheckTrim, Me.CheckNoTrim, Me.CheckPolyLineFillet, Me.CheckMultiple})
        Me.TabControl1.Controls.Add(Me.TabFillet)
        Me.SuspendLayout()
        '
        'FilletTabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 124)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FilletTabForm"
        Me.Text = "FilletTabForm"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabFillet As System.Windows.Forms.TabPage
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelRadius As System.Windows.Forms.Label
    Friend WithEvents TextRadius As System.Windows.Forms.TextBox
    Friend WithEvents CheckTrim As System.Windows.Forms.RadioButton
    Friend WithEvents CheckNoTrim As System.Windows.Forms.RadioButton
    Friend WithEvents CheckPolyLineFillet As System.Windows.Forms.RadioButton
    Friend WithEvents CheckMultiple As System.Windows.Forms.CheckBox
End Class
