Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ColorForm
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
        Me.PanelIndex = New System.Windows.Forms.Panel() With {.Name = "PanelIndex", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(361, 181), .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        Me.ButtonByLayer = New System.Windows.Forms.Button() With {.Name = "ButtonByLayer", .Text = "ByLayer", .Location = New System.Drawing.Point(8, 198), .Size = New System.Drawing.Size(80, 24), .TabIndex = 1}
        Me.ButtonByBlock = New System.Windows.Forms.Button() With {.Name = "ButtonByBlock", .Text = "ByBlock", .Location = New System.Drawing.Point(94, 198), .Size = New System.Drawing.Size(80, 24), .TabIndex = 2}
        Me.ButtonTrueColor = New System.Windows.Forms.Button() With {.Name = "ButtonTrueColor", .Text = "True Color...", .Location = New System.Drawing.Point(180, 198), .Size = New System.Drawing.Size(90, 24), .TabIndex = 3}
        Me.LabelSample = New System.Windows.Forms.Label() With {.Name = "LabelSample", .Location = New System.Drawing.Point(8, 232), .Size = New System.Drawing.Size(40, 24), .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        Me.LabelColorName = New System.Windows.Forms.Label() With {.Name = "LabelColorName", .Location = New System.Drawing.Point(56, 237), .Size = New System.Drawing.Size(140, 16)}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(208, 232), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(294, 232), .Size = New System.Drawing.Size(75, 24), .TabIndex = 5, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'ColorForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 264)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelIndex, Me.ButtonByLayer, Me.ButtonByBlock, Me.ButtonTrueColor, Me.LabelSample, Me.LabelColorName, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ColorForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Select Color"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents PanelIndex As System.Windows.Forms.Panel
    Friend WithEvents ButtonByLayer As System.Windows.Forms.Button
    Friend WithEvents ButtonByBlock As System.Windows.Forms.Button
    Friend WithEvents ButtonTrueColor As System.Windows.Forms.Button
    Friend WithEvents LabelSample As System.Windows.Forms.Label
    Friend WithEvents LabelColorName As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
