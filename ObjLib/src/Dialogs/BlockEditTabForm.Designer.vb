<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class BlockEditTabForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl() With {.Name = "TabControl1", .Dock = System.Windows.Forms.DockStyle.Fill}
        Me.TabBlockEdit = New System.Windows.Forms.TabPage() With {.Name = "TabBlockEdit", .Text = "Block Editor", .BackColor = System.Drawing.Color.FromArgb(64, 64, 64)}
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStrip1", .Dock = System.Windows.Forms.DockStyle.Fill, .GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden}
        Me.ToolStripButtonAttribute = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonAttribute", .Text = "Define Attribute", .ForeColor = System.Drawing.Color.White, .DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text}
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonClose", .Text = "Save and Close Block Editor", .ForeColor = System.Drawing.Color.White, .DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text}
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAttribute, Me.ToolStripButtonClose})
        Me.TabBlockEdit.Controls.Add(Me.ToolStrip1)
        Me.TabControl1.Controls.Add(Me.TabBlockEdit)
        Me.SuspendLayout()
        '
        'BlockEditTabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 124)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "BlockEditTabForm"
        Me.Text = "BlockEditTabForm"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabBlockEdit As System.Windows.Forms.TabPage
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonAttribute As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
End Class
