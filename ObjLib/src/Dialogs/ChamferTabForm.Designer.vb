<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ChamferTabForm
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
        Me.TabChamfer = New System.Windows.Forms.TabPage() With {.Name = "TabChamfer", .Text = "Chamfer", .BackColor = System.Drawing.Color.FromArgb(64, 64, 64)}
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStrip1", .Dock = System.Windows.Forms.DockStyle.Right, .GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden, .LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow}
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonClose", .Text = "Close", .ForeColor = System.Drawing.Color.White, .DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text}
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonClose})
        Me.LabelLenght1 = New System.Windows.Forms.Label() With {.Name = "LabelLenght1", .Text = "First distance:", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(8, 10), .AutoSize = True}
        Me.TextLenght1 = New System.Windows.Forms.TextBox() With {.Name = "TextLenght1", .Location = New System.Drawing.Point(100, 7), .Size = New System.Drawing.Size(70, 20), .TabIndex = 0}
        Me.LabelLenght2 = New System.Windows.Forms.Label() With {.Name = "LabelLenght2", .Text = "Second distance:", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(8, 36), .AutoSize = True}
        Me.TextLenght2 = New System.Windows.Forms.TextBox() With {.Name = "TextLenght2", .Location = New System.Drawing.Point(100, 33), .Size = New System.Drawing.Size(70, 20), .TabIndex = 1}
        Me.RadioDistance = New System.Windows.Forms.RadioButton() With {.Name = "RadioDistance", .Text = "Trim", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(190, 6), .AutoSize = True, .TabIndex = 2}
        Me.RadioMultiple = New System.Windows.Forms.RadioButton() With {.Name = "RadioMultiple", .Text = "No trim", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(190, 30), .AutoSize = True, .TabIndex = 3}
        Me.RadioNoTrim = New System.Windows.Forms.RadioButton() With {.Name = "RadioNoTrim", .Text = "Polyline (all corners)", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(190, 54), .AutoSize = True, .TabIndex = 4}
        Me.CheckMultiple = New System.Windows.Forms.CheckBox() With {.Name = "CheckMultiple", .Text = "Multiple", .ForeColor = System.Drawing.Color.White, .BackColor = System.Drawing.Color.Transparent, .Location = New System.Drawing.Point(8, 60), .AutoSize = True, .TabIndex = 5}
        Me.TabChamfer.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToolStrip1, Me.LabelLenght1, Me.TextLenght1, Me.LabelLenght2, Me.TextLenght2, Me.RadioDistance, Me.RadioMultiple, Me.RadioNoTrim, Me.CheckMultiple})
        Me.TabControl1.Controls.Add(Me.TabChamfer)
        Me.SuspendLayout()
        '
        'ChamferTabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 124)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ChamferTabForm"
        Me.Text = "ChamferTabForm"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabChamfer As System.Windows.Forms.TabPage
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelLenght1 As System.Windows.Forms.Label
    Friend WithEvents TextLenght1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelLenght2 As System.Windows.Forms.Label
    Friend WithEvents TextLenght2 As System.Windows.Forms.TextBox
    Friend WithEvents RadioDistance As System.Windows.Forms.RadioButton
    Friend WithEvents RadioMultiple As System.Windows.Forms.RadioButton
    Friend WithEvents RadioNoTrim As System.Windows.Forms.RadioButton
    Friend WithEvents CheckMultiple As System.Windows.Forms.CheckBox
End Class
