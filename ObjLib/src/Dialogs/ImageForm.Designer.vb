<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImageForm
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
        Me.ListImages = New System.Windows.Forms.ListBox() With {.Name = "ListImages", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(200, 212), .TabIndex = 0}
        Me.PictureImage = New System.Windows.Forms.PictureBox() With {.Name = "PictureImage", .Location = New System.Drawing.Point(220, 12), .Size = New System.Drawing.Size(200, 160), .SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom, .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
        Me.LabelSize = New System.Windows.Forms.Label() With {.Name = "LabelSize", .Text = "", .Location = New System.Drawing.Point(220, 178), .Size = New System.Drawing.Size(200, 17)}
        Me.CheckScaleFix = New System.Windows.Forms.CheckBox() With {.Name = "CheckScaleFix", .Text = "Scale:", .Location = New System.Drawing.Point(220, 200), .AutoSize = True, .TabIndex = 1}
        Me.TextScale = New System.Windows.Forms.TextBox() With {.Name = "TextScale", .Location = New System.Drawing.Point(290, 198), .Size = New System.Drawing.Size(70, 20), .Text = "1", .TabIndex = 2}
        Me.CheckRatio = New System.Windows.Forms.CheckBox() With {.Name = "CheckRatio", .Text = "Keep aspect ratio", .Location = New System.Drawing.Point(220, 224), .AutoSize = True, .Checked = True, .TabIndex = 3}
        Me.ButtonAdd = New System.Windows.Forms.Button() With {.Name = "ButtonAdd", .Text = "Attach...", .Location = New System.Drawing.Point(12, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4}
        Me.ButtonRemove = New System.Windows.Forms.Button() With {.Name = "ButtonRemove", .Text = "Remove", .Location = New System.Drawing.Point(93, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 5}
        Me.ButtonInsert = New System.Windows.Forms.Button() With {.Name = "ButtonInsert", .Text = "Insert", .Location = New System.Drawing.Point(264, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 6}
        Me.ButtonClose = New System.Windows.Forms.Button() With {.Name = "ButtonClose", .Text = "Close", .Location = New System.Drawing.Point(345, 256), .Size = New System.Drawing.Size(75, 24), .TabIndex = 7, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        CType(Me.PictureImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageForm
        '
        Me.CancelButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 292)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListImages, Me.PictureImage, Me.LabelSize, Me.CheckScaleFix, Me.TextScale, Me.CheckRatio, Me.ButtonAdd, Me.ButtonRemove, Me.ButtonInsert, Me.ButtonClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ImageForm"
        Me.ShowInTaskbar = False
        Me.Text = "Image Manager"
        CType(Me.PictureImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents ListImages As System.Windows.Forms.ListBox
    Friend WithEvents PictureImage As System.Windows.Forms.PictureBox
    Friend WithEvents LabelSize As System.Windows.Forms.Label
    Friend WithEvents CheckScaleFix As System.Windows.Forms.CheckBox
    Friend WithEvents TextScale As System.Windows.Forms.TextBox
    Friend WithEvents CheckRatio As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents ButtonInsert As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
