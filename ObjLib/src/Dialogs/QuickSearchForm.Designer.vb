<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class QuickSearchForm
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
        Me.LabelType = New System.Windows.Forms.Label() With {.Name = "LabelType", .Text = "Object type:", .Location = New System.Drawing.Point(12, 15), .AutoSize = True}
        Me.ComboType = New System.Windows.Forms.ComboBox() With {.Name = "ComboType", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(100, 12), .Size = New System.Drawing.Size(180, 21), .TabIndex = 0}
        Me.LabelProperty = New System.Windows.Forms.Label() With {.Name = "LabelProperty", .Text = "Property:", .Location = New System.Drawing.Point(12, 42), .AutoSize = True}
        Me.ComboProperty = New System.Windows.Forms.ComboBox() With {.Name = "ComboProperty", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(100, 39), .Size = New System.Drawing.Size(180, 21), .TabIndex = 1}
        Me.ComboProperty.Items.AddRange(New Object() {"(none)", "Layer", "Color", "Lineweight"})
        Me.LabelOperator = New System.Windows.Forms.Label() With {.Name = "LabelOperator", .Text = "Operator:", .Location = New System.Drawing.Point(12, 69), .AutoSize = True}
        Me.ComboOperator = New System.Windows.Forms.ComboBox() With {.Name = "ComboOperator", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(100, 66), .Size = New System.Drawing.Size(180, 21), .TabIndex = 2}
        Me.ComboOperator.Items.AddRange(New Object() {"= Equals", "<> Not Equal"})
        Me.LabelValue = New System.Windows.Forms.Label() With {.Name = "LabelValue", .Text = "Value:", .Location = New System.Drawing.Point(12, 96), .AutoSize = True}
        Me.ComboValue = New System.Windows.Forms.ComboBox() With {.Name = "ComboValue", .Location = New System.Drawing.Point(100, 93), .Size = New System.Drawing.Size(180, 21), .TabIndex = 3}
        Me.CheckAppend = New System.Windows.Forms.CheckBox() With {.Name = "CheckAppend", .Text = "Append to current selection", .Location = New System.Drawing.Point(12, 122), .AutoSize = True, .TabIndex = 4}
        Me.LabelResult = New System.Windows.Forms.Label() With {.Name = "LabelResult", .Text = "", .Location = New System.Drawing.Point(12, 148), .Size = New System.Drawing.Size(268, 17)}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(124, 172), .Size = New System.Drawing.Size(75, 24), .TabIndex = 5}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(205, 172), .Size = New System.Drawing.Size(75, 24), .TabIndex = 6, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'QuickSearchForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 208)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelType, Me.ComboType, Me.LabelProperty, Me.ComboProperty, Me.LabelOperator, Me.ComboOperator, Me.LabelValue, Me.ComboValue, Me.CheckAppend, Me.LabelResult, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "QuickSearchForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Quick Select"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelProperty As System.Windows.Forms.Label
    Friend WithEvents ComboProperty As System.Windows.Forms.ComboBox
    Friend WithEvents LabelOperator As System.Windows.Forms.Label
    Friend WithEvents ComboOperator As System.Windows.Forms.ComboBox
    Friend WithEvents LabelValue As System.Windows.Forms.Label
    Friend WithEvents ComboValue As System.Windows.Forms.ComboBox
    Friend WithEvents CheckAppend As System.Windows.Forms.CheckBox
    Friend WithEvents LabelResult As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
