<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PolygonForm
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
        Me.LabelSides = New System.Windows.Forms.Label() With {.Name = "LabelSides", .Text = "Number of sides:", .Location = New System.Drawing.Point(12, 15), .AutoSize = True}
        Me.NumericSides = New System.Windows.Forms.NumericUpDown() With {.Name = "NumericSides", .Location = New System.Drawing.Point(140, 12), .Size = New System.Drawing.Size(70, 20), .Minimum = 3, .Maximum = 1024, .Value = 5, .TabIndex = 0}
        Me.CheckCenterScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckCenterScreen", .Text = "Center on screen", .Location = New System.Drawing.Point(12, 42), .AutoSize = True, .TabIndex = 1}
        Me.LabelCenter = New System.Windows.Forms.Label() With {.Name = "LabelCenter", .Text = "Center X, Y:", .Location = New System.Drawing.Point(12, 69), .AutoSize = True}
        Me.TextCenterX = New System.Windows.Forms.TextBox() With {.Name = "TextCenterX", .Location = New System.Drawing.Point(140, 66), .Size = New System.Drawing.Size(70, 20), .TabIndex = 2}
        Me.TextCenterY = New System.Windows.Forms.TextBox() With {.Name = "TextCenterY", .Location = New System.Drawing.Point(216, 66), .Size = New System.Drawing.Size(70, 20), .TabIndex = 3}
        Me.CheckRadiusScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckRadiusScreen", .Text = "Radius on screen", .Location = New System.Drawing.Point(12, 96), .AutoSize = True, .TabIndex = 4}
        Me.LabelRadius = New System.Windows.Forms.Label() With {.Name = "LabelRadius", .Text = "Radius (center to vertex):", .Location = New System.Drawing.Point(12, 123), .AutoSize = True}
        Me.TextRadius = New System.Windows.Forms.TextBox() With {.Name = "TextRadius", .Location = New System.Drawing.Point(140, 120), .Size = New System.Drawing.Size(70, 20), .TabIndex = 5}
        Me.CheckAngleScreen = New System.Windows.Forms.CheckBox() With {.Name = "CheckAngleScreen", .Text = "Angle on screen", .Location = New System.Drawing.Point(12, 150), .AutoSize = True, .TabIndex = 6}
        Me.LabelAngle = New System.Windows.Forms.Label() With {.Name = "LabelAngle", .Text = "Angle (degrees):", .Location = New System.Drawing.Point(12, 177), .AutoSize = True}
        Me.TextAngle = New System.Windows.Forms.TextBox() With {.Name = "TextAngle", .Location = New System.Drawing.Point(140, 174), .Size = New System.Drawing.Size(70, 20), .TabIndex = 7}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(130, 210), .Size = New System.Drawing.Size(75, 24), .TabIndex = 8}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(211, 210), .Size = New System.Drawing.Size(75, 24), .TabIndex = 9, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        CType(Me.NumericSides, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PolygonForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 246)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelSides, Me.NumericSides, Me.CheckCenterScreen, Me.LabelCenter, Me.TextCenterX, Me.TextCenterY, Me.CheckRadiusScreen, Me.LabelRadius, Me.TextRadius, Me.CheckAngleScreen, Me.LabelAngle, Me.TextAngle, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PolygonForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Polygon"
        CType(Me.NumericSides, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelSides As System.Windows.Forms.Label
    Friend WithEvents NumericSides As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckCenterScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelCenter As System.Windows.Forms.Label
    Friend WithEvents TextCenterX As System.Windows.Forms.TextBox
    Friend WithEvents TextCenterY As System.Windows.Forms.TextBox
    Friend WithEvents CheckRadiusScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelRadius As System.Windows.Forms.Label
    Friend WithEvents TextRadius As System.Windows.Forms.TextBox
    Friend WithEvents CheckAngleScreen As System.Windows.Forms.CheckBox
    Friend WithEvents LabelAngle As System.Windows.Forms.Label
    Friend WithEvents TextAngle As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
