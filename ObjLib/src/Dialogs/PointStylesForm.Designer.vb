<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PointStylesForm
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
        Me.LabelStyle = New System.Windows.Forms.Label() With {.Name = "LabelStyle", .Text = "Point style:", .Location = New System.Drawing.Point(12, 9), .AutoSize = True}
        Me.ListStyles = New System.Windows.Forms.ListBox() With {.Name = "ListStyles", .Location = New System.Drawing.Point(12, 26), .Size = New System.Drawing.Size(200, 186), .TabIndex = 0}
        Me.ListStyles.Items.AddRange(New Object() {"Dot", "None", "Plus", "Cross", "Tick", "Circle and dot", "Circle", "Circle and plus", "Circle and cross", "Circle and tick", "Square and dot", "Square", "Square and plus", "Square and cross", "Square and tick", "Circle, square and dot", "Circle and square", "Circle, square and plus", "Circle, square and cross", "Circle, square and tick"})
        Me.LabelSize = New System.Windows.Forms.Label() With {.Name = "LabelSize", .Text = "Point size (drawing units):", .Location = New System.Drawing.Point(12, 222), .AutoSize = True}
        Me.TextSize = New System.Windows.Forms.TextBox() With {.Name = "TextSize", .Location = New System.Drawing.Point(150, 219), .Size = New System.Drawing.Size(62, 20), .TabIndex = 1}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(56, 250), .Size = New System.Drawing.Size(75, 24), .TabIndex = 2}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(137, 250), .Size = New System.Drawing.Size(75, 24), .TabIndex = 3, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'PointStylesForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(224, 286)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelStyle, Me.ListStyles, Me.LabelSize, Me.TextSize, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "PointStylesForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Point Style"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelStyle As System.Windows.Forms.Label
    Friend WithEvents ListStyles As System.Windows.Forms.ListBox
    Friend WithEvents LabelSize As System.Windows.Forms.Label
    Friend WithEvents TextSize As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
