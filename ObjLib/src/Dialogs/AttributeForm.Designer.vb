<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AttributeForm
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
        Me.PanelDefine = New System.Windows.Forms.Panel() With {.Name = "PanelDefine", .Location = New System.Drawing.Point(0, 0), .Size = New System.Drawing.Size(440, 250)}
        Me.GroupMode = New System.Windows.Forms.GroupBox() With {.Name = "GroupMode", .Text = "Mode", .Location = New System.Drawing.Point(12, 8), .Size = New System.Drawing.Size(140, 110)}
        Me.CheckInvisible = New System.Windows.Forms.CheckBox() With {.Name = "CheckInvisible", .Text = "Invisible", .Location = New System.Drawing.Point(8, 18), .AutoSize = True, .TabIndex = 0}
        Me.CheckConstant = New System.Windows.Forms.CheckBox() With {.Name = "CheckConstant", .Text = "Constant", .Location = New System.Drawing.Point(8, 40), .AutoSize = True, .TabIndex = 1}
        Me.CheckVerify = New System.Windows.Forms.CheckBox() With {.Name = "CheckVerify", .Text = "Verify", .Location = New System.Drawing.Point(8, 62), .AutoSize = True, .TabIndex = 2}
        Me.CheckLockPosition = New System.Windows.Forms.CheckBox() With {.Name = "CheckLockPosition", .Text = "Lock position", .Location = New System.Drawing.Point(8, 84), .AutoSize = True, .TabIndex = 3}
        Me.GroupMode.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckInvisible, Me.CheckConstant, Me.CheckVerify, Me.CheckLockPosition})
        Me.GroupAttribute = New System.Windows.Forms.GroupBox() With {.Name = "GroupAttribute", .Text = "Attribute", .Location = New System.Drawing.Point(160, 8), .Size = New System.Drawing.Size(268, 110)}
        Me.LabelTag = New System.Windows.Forms.Label() With {.Name = "LabelTag", .Text = "Tag:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.TextTag = New System.Windows.Forms.TextBox() With {.Name = "TextTag", .Location = New System.Drawing.Point(70, 19), .Size = New System.Drawing.Size(188, 20), .TabIndex = 0}
        Me.LabelPrompt = New System.Windows.Forms.Label() With {.Name = "LabelPrompt", .Text = "Prompt:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.TextPrompt = New System.Windows.Forms.TextBox() With {.Name = "TextPrompt", .Location = New System.Drawing.Point(70, 47), .Size = New System.Drawing.Size(188, 20), .TabIndex = 1}
        Me.LabelDefault = New System.Windows.Forms.Label() With {.Name = "LabelDefault", .Text = "Default:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.TextDefault = New System.Windows.Forms.TextBox() With {.Name = "TextDefault", .Location = New System.Drawing.Point(70, 75), .Size = New System.Drawing.Size(188, 20), .TabIndex = 2}
        Me.GroupAttribute.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelTag, Me.TextTag, Me.LabelPrompt, Me.TextPrompt, Me.LabelDefault, Me.TextDefault})
        Me.GroupInsert = New System.Windows.Forms.GroupBox() With {.Name = "GroupInsert", .Text = "Insertion point", .Location = New System.Drawing.Point(12, 122), .Size = New System.Drawing.Size(140, 122)}
        Me.CheckSpecifyOnScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckSpecifyOnScreen", .Text = "Specify on-screen", .Location = New System.Drawing.Point(8, 18), .AutoSize = True, .Checked = True, .TabIndex = 0}
        Me.TextX = New System.Windows.Forms.TextBox() With {.Name = "TextX", .Location = New System.Drawing.Point(8, 42), .Size = New System.Drawing.Size(124, 20), .Text = "0", .TabIndex = 1}
        Me.TextY = New System.Windows.Forms.TextBox() With {.Name = "TextY", .Location = New System.Drawing.Point(8, 68), .Size = New System.Drawing.Size(124, 20), .Text = "0", .TabIndex = 2}
        Me.TextZ = New System.Windows.Forms.TextBox() With {.Name = "TextZ", .Location = New System.Drawing.Point(8, 94), .Size = New System.Drawing.Size(124, 20), .Text = "0", .TabIndex = 3}
        Me.GroupInsert.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckSpecifyOnScreen, Me.TextX, Me.TextY, Me.TextZ})
        Me.GroupText = New System.Windows.Forms.GroupBox() With {.Name = "GroupText", .Text = "Text settings", .Location = New System.Drawing.Point(160, 122), .Size = New System.Drawing.Size(268, 122)}
        Me.LabelJustification = New System.Windows.Forms.Label() With {.Name = "LabelJustification", .Text = "Justification:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.ComboJustification = New System.Windows.Forms.ComboBox() With {.Name = "ComboJustification", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(100, 19), .Size = New System.Drawing.Size(158, 21), .TabIndex = 0}
        Me.ComboJustification.Items.AddRange(New Object() {"Left", "Center", "Right", "Aligned", "Middle", "Fit"})
        Me.LabelTextStyle = New System.Windows.Forms.Label() With {.Name = "LabelTextStyle", .Text = "Text style:", .Location = New System.Drawing.Point(8, 48), .AutoSize = True}
        Me.ComboTextStyle = New System.Windows.Forms.ComboBox() With {.Name = "ComboTextStyle", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(100, 45), .Size = New System.Drawing.Size(158, 21), .TabIndex = 1}
        Me.LabelHeight = New System.Windows.Forms.Label() With {.Name = "LabelHeight", .Text = "Text height:", .Location = New System.Drawing.Point(8, 74), .AutoSize = True}
        Me.TextHeightBox = New System.Windows.Forms.TextBox() With {.Name = "TextHeightBox", .Location = New System.Drawing.Point(100, 71), .Size = New System.Drawing.Size(158, 20), .Text = "2.5", .TabIndex = 2}
        Me.LabelRotation = New System.Windows.Forms.Label() With {.Name = "LabelRotation", .Text = "Rotation:", .Location = New System.Drawing.Point(8, 98), .AutoSize = True}
        Me.TextRotationBox = New System.Windows.Forms.TextBox() With {.Name = "TextRotationBox", .Location = New System.Drawing.Point(100, 95), .Size = New System.Drawing.Size(158, 20), .Text = "0", .TabIndex = 3}
        Me.GroupText.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelJustification, Me.ComboJustification, Me.LabelTextStyle, Me.ComboTextStyle, Me.LabelHeight, Me.TextHeightBox, Me.LabelRotation, Me.TextRotationBox})
        Me.PanelDefine.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupMode, Me.GroupAttribute, Me.GroupInsert, Me.GroupText})
        Me.GridValues = New System.Windows.Forms.DataGridView() With {.Name = "GridValues", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(416, 232), .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False, .Visible = False, .TabIndex = 1}
        Me.ColumnTag = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "ColumnTag", .HeaderText = "Tag", .ReadOnly = True, .Width = 150}
        Me.ColumnValue = New System.Windows.Forms.DataGridViewTextBoxColumn() With {.Name = "ColumnValue", .HeaderText = "Value", .Width = 240}
        Me.GridValues.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnTag, Me.ColumnValue})
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(272, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 2}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(353, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 3, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        CType(Me.GridValues, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AttributeForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 292)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelDefine, Me.GridValues, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AttributeForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Attribute Definition"
        CType(Me.GridValues, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents PanelDefine As System.Windows.Forms.Panel
    Friend WithEvents GroupMode As System.Windows.Forms.GroupBox
    Friend WithEvents CheckInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents CheckConstant As System.Windows.Forms.CheckBox
    Friend WithEvents CheckVerify As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLockPosition As System.Windows.Forms.CheckBox
    Friend WithEvents GroupAttribute As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTag As System.Windows.Forms.Label
    Friend WithEvents TextTag As System.Windows.Forms.TextBox
    Friend WithEvents LabelPrompt As System.Windows.Forms.Label
    Friend WithEvents TextPrompt As System.Windows.Forms.TextBox
    Friend WithEvents LabelDefault As System.Windows.Forms.Label
    Friend WithEvents TextDefault As System.Windows.Forms.TextBox
    Friend WithEvents GroupInsert As System.Windows.Forms.GroupBox
    Friend WithEvents CheckSpecifyOnScreen As System.Windows.Forms.CheckBox
    Friend WithEvents TextX As System.Windows.Forms.TextBox
    Friend WithEvents TextY As System.Windows.Forms.TextBox
    Friend WithEvents TextZ As System.Windows.Forms.TextBox
    Friend WithEvents GroupText As System.Windows.Forms.GroupBox
    Friend WithEvents LabelJustification As System.Windows.Forms.Label
    Friend WithEvents ComboJustification As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTextStyle As System.Windows.Forms.Label
    Friend WithEvents ComboTextStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents TextHeightBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelRotation As System.Windows.Forms.Label
    Friend WithEvents TextRotationBox As System.Windows.Forms.TextBox
    Friend WithEvents GridValues As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnTag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
