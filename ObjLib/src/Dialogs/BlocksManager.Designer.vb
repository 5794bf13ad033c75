<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlocksManager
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
        Me.TreeView1 = New System.Windows.Forms.TreeView() With {.Name = "TreeView1", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(240, 280), .HideSelection = False, .TabIndex = 0}
        Me.LabelInfo = New System.Windows.Forms.Label() With {.Name = "LabelInfo", .Text = "", .Location = New System.Drawing.Point(260, 12), .Size = New System.Drawing.Size(150, 80)}
        Me.ButtonInsert = New System.Windows.Forms.Button() With {.Name = "ButtonInsert", .Text = "Insert...", .Location = New System.Drawing.Point(260, 100), .Size = New System.Drawing.Size(150, 24), .TabIndex = 1}
        Me.ButtonEdit = New System.Windows.Forms.Button() With {.Name = "ButtonEdit", .Text = "Edit in Block Editor", .Location = New System.Drawing.Point(260, 130), .Size = New System.Drawing.Size(150, 24), .TabIndex = 2}
        Me.ButtonDelete = New System.Windows.Forms.Button() With {.Name = "ButtonDelete", .Text = "Delete", .Location = New System.Drawing.Point(260, 160), .Size = New System.Drawing.Size(150, 24), .TabIndex = 3}
        Me.ButtonClose = New System.Windows.Forms.Button() With {.Name = "ButtonClose", .Text = "Close", .Location = New System.Drawing.Point(335, 268), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'BlocksManager
        '
        Me.CancelButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 304)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TreeView1, Me.LabelInfo, Me.ButtonInsert, Me.ButtonEdit, Me.ButtonDelete, Me.ButtonClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BlocksManager"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Blocks"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents ButtonInsert As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
