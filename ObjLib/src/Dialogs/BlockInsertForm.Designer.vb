<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlockInsertForm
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
        Me.LabelName = New System.Windows.Forms.Label() With {.Name = "LabelName", .Text = "Name:", .Location = New System.Drawing.Point(12, 15), .AutoSize = True}
        Me.ComboBlocks = New System.Windows.Forms.ComboBox() With {.Name = "ComboBlocks", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(60, 12), .Size = New System.Drawing.Size(330, 21), .TabIndex = 0}
        Me.GroupInsert = New System.Windows.Forms.GroupBox() With {.Name = "GroupInsert", .Text = "Insertion point", .Location = New System.Drawing.Point(12, 44), .Size = New System.Drawing.Size(122, 130)}
        Me.CheckInsertScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckInsertScreen", .Text = "Specify on-screen", .Location = New System.Drawing.Point(6, 18), .AutoSize = True, .TabIndex = 0}
        Me.LabelX = New System.Windows.Forms.Label() With {.Name = "LabelX", .Text = "X:", .Location = New System.Drawing.Point(6, 50), .AutoSize = True}
        Me.TextX = New System.Windows.Forms.TextBox() With {.Name = "TextX", .Location = New System.Drawing.Point(28, 47), .Size = New System.Drawing.Size(86, 20), .TabIndex = 1}
        Me.LabelY = New System.Windows.Forms.Label() With {.Name = "LabelY", .Text = "Y:", .Location = New System.Drawing.Point(6, 76), .AutoSize = True}
        Me.TextY = New System.Windows.Forms.TextBox() With {.Name = "TextY", .Location = New System.Drawing.Point(28, 73), .Size = New System.Drawing.Size(86, 20), .TabIndex = 2}
        Me.LabelZ = New System.Windows.Forms.Label() With {.Name = "LabelZ", .Text = "Z:", .Location = New System.Drawing.Point(6, 102), .AutoSize = True}
        Me.TextZ = New System.Windows.Forms.TextBox() With {.Name = "TextZ", .Location = New System.Drawing.Point(28, 99), .Size = New System.Drawing.Size(86, 20), .TabIndex = 3}
        Me.GroupInsert.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckInsertScreen, Me.LabelX, Me.TextX, Me.LabelY, Me.TextY, Me.LabelZ, Me.TextZ})
        Me.GroupScale = New System.Windows.Forms.GroupBox() With {.Name = "GroupScale", .Text = "Scale", .Location = New System.Drawing.Point(140, 44), .Size = New System.Drawing.Size(122, 130)}
        Me.CheckScaleScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckScaleScreen", .Text = "Specify on-screen", .Location = New System.Drawing.Point(6, 18), .AutoSize = True, .TabIndex = 0}
        Me.LabelScaleX = New System.Windows.Forms.Label() With {.Name = "LabelScaleX", .Text = "X:", .Location = New System.Drawing.Point(6, 50), .AutoSize = True}
        Me.TextScaleX = New System.Windows.Forms.TextBox() With {.Name = "TextScaleX", .Location = New System.Drawing.Point(28, 47), .Size = New System.Drawing.Size(86, 20), .TabIndex = 1}
        Me.LabelScaleY = New System.Windows.Forms.Label() With {.Name = "LabelScaleY", .Text = "Y:", .Location = New System.Drawing.Point(6, 76), .AutoSize = True}
        Me.TextScaleY = New System.Windows.Forms.TextBox() With {.Name = "TextScaleY", .Location = New System.Drawing.Point(28, 73), .Size = New System.Drawing.Size(86, 20), .TabIndex = 2}
        Me.LabelScaleZ = New System.Windows.Forms.Label() With {.Name = "LabelScaleZ", .Text = "Z:", .Location = New System.Drawing.Point(6, 102), .AutoSize = True}
        Me.TextScaleZ = New System.Windows.Forms.TextBox() With {.Name = "TextScaleZ", .Location = New System.Drawing.Point(28, 99), .Size = New System.Drawing.Size(86, 20), .TabIndex = 3}
        Me.GroupScale.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckScaleScreen, Me.LabelScaleX, Me.TextScaleX, Me.LabelScaleY, Me.TextScaleY, Me.LabelScaleZ, Me.TextScaleZ})
        Me.GroupRotation = New System.Windows.Forms.GroupBox() With {.Name = "GroupRotation", .Text = "Rotation", .Location = New System.Drawing.Point(268, 44), .Size = New System.Drawing.Size(122, 130)}
        Me.CheckRotationScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckRotationScreen", .Text = "Specify on-screen", .Location = New System.Drawing.Point(6, 18), .AutoSize = True, .TabIndex = 0}
        Me.LabelAngle = New System.Windows.Forms.Label() With {.Name = "LabelAngle", .Text = "Angle:", .Location = New System.Drawing.Point(6, 50), .AutoSize = True}
        Me.TextAngle = New System.Windows.Forms.TextBox() With {.Name = "TextAngle", .Location = New System.Drawing.Point(44, 47), .Size = New System.Drawing.Size(70, 20), .TabIndex = 1}
        Me.GroupRotation.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckRotationScreen, Me.LabelAngle, Me.TextAngle})
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(234, 184), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(315, 184), .Size = New System.Drawing.Size(75, 24), .TabIndex = 5, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'BlockInsertForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(402, 220)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelName, Me.ComboBlocks, Me.GroupInsert, Me.GroupScale, Me.GroupRotation, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlockInsertForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Insert"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents ComboBlocks As System.Windows.Forms.ComboBox
    Friend WithEvents GroupInsert As System.Windows.Forms.GroupBox
    Friend WithEvents CheckInsertScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents TextX As System.Windows.Forms.TextBox
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents TextY As System.Windows.Forms.TextBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TextZ As System.Windows.Forms.TextBox
    Friend WithEvents GroupScale As System.Windows.Forms.GroupBox
    Friend WithEvents CheckScaleScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelScaleX As System.Windows.Forms.Label
    Friend WithEvents TextScaleX As System.Windows.Forms.TextBox
    Friend WithEvents LabelScaleY As System.Windows.Forms.Label
    Friend WithEvents TextScaleY As System.Windows.Forms.TextBox
    Friend WithEvents LabelScaleZ As System.Windows.Forms.Label
    Friend WithEvents TextScaleZ As System.Windows.Forms.TextBox
    Friend WithEvents GroupRotation As System.Windows.Forms.GroupBox
    Friend WithEvents CheckRotationScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelAngle As System.Windows.Forms.Label
    Friend WithEvents TextAngle As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
