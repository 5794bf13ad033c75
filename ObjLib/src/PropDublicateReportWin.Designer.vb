<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropDublicateReportWin
    Inherits System.Windows.Forms.Form

    'Windows Form Designer için gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Windows Form Tasarımcısı için gereklidir
    'Windows Form Tasarımcısı kullanılarak değiştirilebilir.  
    'Kod düzenleyicisini kullanarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropDublicateReportWin))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.PopUpDeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.PopUpSelectButton = New System.Windows.Forms.ToolStripButton()
        Me.PopUpCopyColor = New System.Windows.Forms.ToolStripButton()
        Me.PropTreeView2 = New System.Windows.Forms.TreeView()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopUpDeleteButton, Me.PopUpSelectButton, Me.PopUpCopyColor})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'PopUpDeleteButton
        '
        Me.PopUpDeleteButton.Name = "PopUpDeleteButton"
        resources.ApplyResources(Me.PopUpDeleteButton, "PopUpDeleteButton")
        '
        'PopUpSelectButton
        '
        Me.PopUpSelectButton.Name = "PopUpSelectButton"
        resources.ApplyResources(Me.PopUpSelectButton, "PopUpSelectButton")
        '
        'PopUpCopyColor
        '
        Me.PopUpCopyColor.Name = "PopUpCopyColor"
        resources.ApplyResources(Me.PopUpCopyColor, "PopUpCopyColor")
        '
        'PropTreeView2
        '
        resources.ApplyResources(Me.PropTreeView2, "PropTreeView2")
        Me.PropTreeView2.Name = "PropTreeView2"
        '
        'PropDublicateReportWin
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PropTreeView2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "PropDublicateReportWin"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents PopUpDeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PopUpSelectButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PropTreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents PopUpCopyColor As System.Windows.Forms.ToolStripButton
End Class
