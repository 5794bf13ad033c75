<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AboutBox1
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
        Me.LabelProductName = New System.Windows.Forms.Label() With {.Name = "LabelProductName", .Text = "Product Name", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(330, 17)}
        Me.LabelVersion = New System.Windows.Forms.Label() With {.Name = "LabelVersion", .Text = "Version", .Location = New System.Drawing.Point(12, 36), .Size = New System.Drawing.Size(330, 17)}
        Me.LabelCopyright = New System.Windows.Forms.Label() With {.Name = "LabelCopyright", .Text = "Copyright", .Location = New System.Drawing.Point(12, 60), .Size = New System.Drawing.Size(330, 17)}
        Me.LabelCompanyName = New System.Windows.Forms.Label() With {.Name = "LabelCompanyName", .Text = "Company Name", .Location = New System.Drawing.Point(12, 84), .Size = New System.Drawing.Size(330, 17)}
        Me.OKButton = New System.Windows.Forms.Button() With {.Name = "OKButton", .Text = "&OK", .Location = New System.Drawing.Point(267, 112), .Size = New System.Drawing.Size(75, 24), .TabIndex = 0, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'AboutBox1
        '
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 148)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelProductName, Me.LabelVersion, Me.LabelCopyright, Me.LabelCompanyName, Me.OKButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
