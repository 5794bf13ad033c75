<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UnitForm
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
        Me.GroupLength = New System.Windows.Forms.GroupBox() With {.Name = "GroupLength", .Text = "Length", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(180, 110)}
        Me.LabelLengthType = New System.Windows.Forms.Label() With {.Name = "LabelLengthType", .Text = "Type:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.ComboLengthType = New System.Windows.Forms.ComboBox() With {.Name = "ComboLengthType", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(8, 38), .Size = New System.Drawing.Size(160, 21), .TabIndex = 0}
        Me.ComboLengthType.Items.AddRange(New Object() {"Scientific", "Decimal", "Engineering", "Architectural", "Fractional"})
        Me.LabelLengthPrecision = New System.Windows.Forms.Label() With {.Name = "LabelLengthPrecision", .Text = "Precision:", .Location = New System.Drawing.Point(8, 62), .AutoSize = True}
        Me.ComboLengthPrecision = New System.Windows.Forms.ComboBox() With {.Name = "ComboLengthPrecision", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(8, 78), .Size = New System.Drawing.Size(160, 21), .TabIndex = 1}
        Me.ComboLengthPrecision.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.GroupLength.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelLengthType, Me.ComboLengthType, Me.LabelLengthPrecision, Me.ComboLengthPrecision})
        Me.GroupAngle = New System.Windows.Forms.GroupBox() With {.Name = "GroupAngle", .Text = "Angle", .Location = New System.Drawing.Point(200, 12), .Size = New System.Drawing.Size(180, 132)}
        Me.LabelAngleType = New System.Windows.Forms.Label() With {.Name = "LabelAngleType", .Text = "Type:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.ComboAngleType = New System.Windows.Forms.ComboBox() With {.Name = "ComboAngleType", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(8, 38), .Size = New System.Drawing.Size(160, 21), .TabIndex = 2}
        Me.ComboAngleType.Items.AddRange(New Object() {"Decimal Degrees", "Deg/Min/Sec", "Grads", "Radians", "Surveyor's Units"})
        Me.LabelAnglePrecision = New System.Windows.Forms.Label() With {.Name = "LabelAnglePrecision", .Text = "Precision:", .Location = New System.Drawing.Point(8, 62), .AutoSize = True}
        Me.ComboAnglePrecision = New System.Windows.Forms.ComboBox() With {.Name = "ComboAnglePrecision", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(8, 78), .Size = New System.Drawing.Size(160, 21), .TabIndex = 3}
        Me.ComboAnglePrecision.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.CheckClockwise = New System.Windows.Forms.CheckBox() With {.Name = "CheckClockwise", .Text = "Clockwise", .Location = New System.Drawing.Point(8, 106), .AutoSize = True, .TabIndex = 4}
        Me.GroupAngle.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelAngleType, Me.ComboAngleType, Me.LabelAnglePrecision, Me.ComboAnglePrecision, Me.CheckClockwise})
        Me.LabelInsertion = New System.Windows.Forms.Label() With {.Name = "LabelInsertion", .Text = "Units to scale inserted content:", .Location = New System.Drawing.Point(12, 130), .AutoSize = True}
        Me.ComboInsertion = New System.Windows.Forms.ComboBox() With {.Name = "ComboInsertion", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(12, 146), .Size = New System.Drawing.Size(180, 21), .TabIndex = 5}
        Me.ComboInsertion.Items.AddRange(New Object() {"Unitless", "Inches", "Feet", "Millimeters", "Centimeters", "Meters"})
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(224, 180), .Size = New System.Drawing.Size(75, 24), .TabIndex = 6}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(305, 180), .Size = New System.Drawing.Size(75, 24), .TabIndex = 7, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'UnitForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 216)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupLength, Me.GroupAngle, Me.LabelInsertion, Me.ComboInsertion, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UnitForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drawing Units"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents GroupLength As System.Windows.Forms.GroupBox
    Friend WithEvents LabelLengthType As System.Windows.Forms.Label
    Friend WithEvents ComboLengthType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelLengthPrecision As System.Windows.Forms.Label
    Friend WithEvents ComboLengthPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents GroupAngle As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAngleType As System.Windows.Forms.Label
    Friend WithEvents ComboAngleType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAnglePrecision As System.Windows.Forms.Label
    Friend WithEvents ComboAnglePrecision As System.Windows.Forms.ComboBox
    Friend WithEvents CheckClockwise As System.Windows.Forms.CheckBox
    Friend WithEvents LabelInsertion As System.Windows.Forms.Label
    Friend WithEvents ComboInsertion As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
