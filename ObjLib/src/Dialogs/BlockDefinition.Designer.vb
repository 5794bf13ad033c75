<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlockDefinition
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
        Me.TextBox1 = New System.Windows.Forms.TextBox() With {.Name = "TextBox1", .Location = New System.Drawing.Point(60, 12), .Size = New System.Drawing.Size(290, 20), .TabIndex = 0}
        Me.GroupBase = New System.Windows.Forms.GroupBox() With {.Name = "GroupBase", .Text = "Base point", .Location = New System.Drawing.Point(12, 42), .Size = New System.Drawing.Size(160, 130)}
        Me.ButtonPick = New System.Windows.Forms.Button() With {.Name = "ButtonPick", .Text = "Pick point", .Location = New System.Drawing.Point(8, 18), .Size = New System.Drawing.Size(144, 24), .TabIndex = 0}
        Me.LabelX = New System.Windows.Forms.Label() With {.Name = "LabelX", .Text = "X:", .Location = New System.Drawing.Point(8, 53), .AutoSize = True}
        Me.TextX = New System.Windows.Forms.TextBox() With {.Name = "TextX", .Location = New System.Drawing.Point(30, 50), .Size = New System.Drawing.Size(122, 20), .TabIndex = 1}
        Me.LabelY = New System.Windows.Forms.Label() With {.Name = "LabelY", .Text = "Y:", .Location = New System.Drawing.Point(8, 79), .AutoSize = True}
        Me.TextY = New System.Windows.Forms.TextBox() With {.Name = "TextY", .Location = New System.Drawing.Point(30, 76), .Size = New System.Drawing.Size(122, 20), .TabIndex = 2}
        Me.LabelZ = New System.Windows.Forms.Label() With {.Name = "LabelZ", .Text = "Z:", .Location = New System.Drawing.Point(8, 105), .AutoSize = True}
        Me.TextZ = New System.Windows.Forms.TextBox() With {.Name = "TextZ", .Location = New System.Drawing.Point(30, 102), .Size = New System.Drawing.Size(122, 20), .TabIndex = 3}
        Me.GroupBase.Controls.AddRange(New System.Windows.Forms.Control() {Me.ButtonPick, Me.LabelX, Me.TextX, Me.LabelY, Me.TextY, Me.LabelZ, Me.TextZ})
        Me.GroupObjects = New System.Windows.Forms.GroupBox() With {.Name = "GroupObjects", .Text = "Objects", .Location = New System.Drawing.Point(180, 42), .Size = New System.Drawing.Size(170, 130)}
        Me.LabelSelected = New System.Windows.Forms.Label() With {.Name = "LabelSelected", .Text = "", .Location = New System.Drawing.Point(8, 22), .Size = New System.Drawing.Size(154, 34)}
        Me.GroupObjects.Controls.Add(Me.LabelSelected)
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(194, 182), .Size = New System.Drawing.Size(75, 24), .TabIndex = 3}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(275, 182), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'BlockDefinition
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 218)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelName, Me.TextBox1, Me.GroupBase, Me.GroupObjects, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlockDefinition"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Block Definition"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBase As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPick As System.Windows.Forms.Button
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents TextX As System.Windows.Forms.TextBox
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents TextY As System.Windows.Forms.TextBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TextZ As System.Windows.Forms.TextBox
    Friend WithEvents GroupObjects As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSelected As System.Windows.Forms.Label
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
