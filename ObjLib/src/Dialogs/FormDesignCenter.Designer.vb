<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormDesignCenter
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.TreeContent = New System.Windows.Forms.TreeView() With {.Name = "TreeContent", .Dock = System.Windows.Forms.DockStyle.Fill, .HideSelection = False, .TabIndex = 0}
        Me.SuspendLayout()
        '
        'FormDesignCenter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(260, 400)
        Me.Controls.Add(Me.TreeContent)
        Me.Name = "FormDesignCenter"
        Me.TabText = "Design Center"
        Me.Text = "Design Center"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TreeContent As System.Windows.Forms.TreeView
End Class
