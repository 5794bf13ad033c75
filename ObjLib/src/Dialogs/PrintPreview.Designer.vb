<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PrintPreview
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
        Me.PanelOptions = New System.Windows.Forms.Panel() With {.Name = "PanelOptions", .Dock = System.Windows.Forms.DockStyle.Left, .Width = 210}
        Me.LabelPaper = New System.Windows.Forms.Label() With {.Name = "LabelPaper", .Text = "Paper size:", .Location = New System.Drawing.Point(8, 10), .AutoSize = True}
        Me.ComboPaper = New System.Windows.Forms.ComboBox() With {.Name = "ComboPaper", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(8, 28), .Size = New System.Drawing.Size(190, 21), .TabIndex = 0}
        Me.RadioPortrait = New System.Windows.Forms.RadioButton() With {.Name = "RadioPortrait", .Text = "Portrait", .Location = New System.Drawing.Point(8, 56), .Size = New System.Drawing.Size(85, 20), .Checked = True, .TabIndex = 1}
        Me.RadioLandscape = New System.Windows.Forms.RadioButton() With {.Name = "RadioLandscape", .Text = "Landscape", .Location = New System.Drawing.Point(100, 56), .Size = New System.Drawing.Size(95, 20), .TabIndex = 2}
        Me.GroupArea = New System.Windows.Forms.GroupBox() With {.Name = "GroupArea", .Text = "Plot area", .Location = New System.Drawing.Point(8, 84), .Size = New System.Drawing.Size(190, 100)}
        Me.RadioExtents = New System.Windows.Forms.RadioButton() With {.Name = "RadioExtents", .Text = "Extents", .Location = New System.Drawing.Point(10, 20), .AutoSize = True, .Checked = True, .TabIndex = 0}
        Me.RadioDisplay = New System.Windows.Forms.RadioButton() With {.Name = "RadioDisplay", .Text = "Display", .Location = New System.Drawing.Point(10, 44), .AutoSize = True, .TabIndex = 1}
        Me.RadioWindow = New System.Windows.Forms.RadioButton() With {.Name = "RadioWindow", .Text = "Window", .Location = New System.Drawing.Point(10, 68), .AutoSize = True, .TabIndex = 2}
        Me.ButtonWindow = New System.Windows.Forms.Button() With {.Name = "ButtonWindow", .Text = "Window <", .Location = New System.Drawing.Point(100, 64), .Size = New System.Drawing.Size(80, 24), .TabIndex = 3}
        Me.CheckFitToPaper = New System.Windows.Forms.CheckBox() With {.Name = "CheckFitToPaper", .Text = "Fit to paper", .Location = New System.Drawing.Point(8, 194), .AutoSize = True, .Checked = True, .TabIndex = 3}
        Me.LabelScale = New System.Windows.Forms.Label() With {.Name = "LabelScale", .Text = "Scale (mm : units):", .Location = New System.Drawing.Point(8, 220), .AutoSize = True}
        Me.TextScale = New System.Windows.Forms.TextBox() With {.Name = "TextScale", .Text = "1:100", .Location = New System.Drawing.Point(8, 238), .Size = New System.Drawing.Size(100, 20), .Enabled = False, .TabIndex = 4}
        Me.CheckForceBlack = New System.Windows.Forms.CheckBox() With {.Name = "CheckForceBlack", .Text = "Print all colours black", .Location = New System.Drawing.Point(8, 268), .AutoSize = True, .TabIndex = 5}
        Me.CheckScaleLineWeight = New System.Windows.Forms.CheckBox() With {.Name = "CheckScaleLineWeight", .Text = "Scale line weights", .Location = New System.Drawing.Point(8, 292), .AutoSize = True, .TabIndex = 6}
        Me.ButtonPrint = New System.Windows.Forms.Button() With {.Name = "ButtonPrint", .Text = "Print...", .Location = New System.Drawing.Point(8, 330), .Size = New System.Drawing.Size(90, 26), .TabIndex = 7}
        Me.ButtonClose = New System.Windows.Forms.Button() With {.Name = "ButtonClose", .Text = "Close", .Location = New System.Drawing.Point(108, 330), .Size = New System.Drawing.Size(90, 26), .TabIndex = 8, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.PicturePage = New System.Windows.Forms.PictureBox() With {.Name = "PicturePage", .Dock = System.Windows.Forms.DockStyle.Fill, .BackColor = System.Drawing.Color.Gray, .SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom}
        Me.PanelOptions.SuspendLayout()
        Me.GroupArea.SuspendLayout()
        CType(Me.PicturePage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.GroupArea.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioExtents, Me.RadioDisplay, Me.RadioWindow, Me.ButtonWindow})
        Me.PanelOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelPaper, Me.ComboPaper, Me.RadioPortrait, Me.RadioLandscape, Me.GroupArea, Me.CheckFitToPaper, Me.LabelScale, Me.TextScale, Me.CheckForceBlack, Me.CheckScaleLineWeight, Me.ButtonPrint, Me.ButtonClose})
        '
        'PrintPreview
        '
        Me.CancelButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 520)
        Me.Controls.Add(Me.PicturePage)
        Me.Controls.Add(Me.PanelOptions)
        Me.Name = "PrintPreview"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Print Preview"
        Me.GroupArea.ResumeLayout(False)
        Me.GroupArea.PerformLayout()
        Me.PanelOptions.ResumeLayout(False)
        Me.PanelOptions.PerformLayout()
        CType(Me.PicturePage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents PanelOptions As System.Windows.Forms.Panel
    Friend WithEvents LabelPaper As System.Windows.Forms.Label
    Friend WithEvents ComboPaper As System.Windows.Forms.ComboBox
    Friend WithEvents RadioPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents RadioLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents GroupArea As System.Windows.Forms.GroupBox
    Friend WithEvents RadioExtents As System.Windows.Forms.RadioButton
    Friend WithEvents RadioDisplay As System.Windows.Forms.RadioButton
    Friend WithEvents RadioWindow As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonWindow As System.Windows.Forms.Button
    Friend WithEvents CheckFitToPaper As System.Windows.Forms.CheckBox
    Friend WithEvents LabelScale As System.Windows.Forms.Label
    Friend WithEvents TextScale As System.Windows.Forms.TextBox
    Friend WithEvents CheckForceBlack As System.Windows.Forms.CheckBox
    Friend WithEvents CheckScaleLineWeight As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonPrint As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents PicturePage As System.Windows.Forms.PictureBox
End Class
