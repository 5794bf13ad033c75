Namespace AlnoRen
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class quickaccessform
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(quickaccessform))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip
        Me.ToolNewFile = New System.Windows.Forms.ToolStripButton
        Me.ToolOpenFile = New System.Windows.Forms.ToolStripButton
        Me.ToolSaveFile = New System.Windows.Forms.ToolStripButton
        Me.ToolPrint = New System.Windows.Forms.ToolStripButton
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator
        Me.BtnUndo = New System.Windows.Forms.ToolStripButton
        Me.BtnRedo = New System.Windows.Forms.ToolStripButton
        Me.Separator28 = New System.Windows.Forms.ToolStripSeparator
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.BackColor = System.Drawing.Color.White
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolNewFile, Me.ToolOpenFile, Me.ToolSaveFile, Me.ToolPrint, Me.Separator1, Me.BtnUndo, Me.BtnRedo, Me.Separator28})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = App.Resources.StringTable.GetString911()
        Me.MenuStrip.Size = New System.Drawing.Size(304, 27)
        Me.MenuStrip.TabIndex = 254
        Me.MenuStrip.Text = App.Resources.StringTable.GetString911()
        '
        'ToolNewFile
        '
        Me.ToolNewFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolNewFile.Image = CType(resources.GetObject(App.Resources.StringTable.GetString912()), System.Drawing.Image)
        Me.ToolNewFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolNewFile.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
        Me.ToolNewFile.Name = App.Resources.StringTable.GetString913()
        Me.ToolNewFile.Size = New System.Drawing.Size(23, 20)
        Me.ToolNewFile.Text = App.Resources.StringTable.GetString878()
        '
        'ToolOpenFile
        '
        Me.ToolOpenFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolOpenFile.Image = CType(resources.GetObject(App.Resources.StringTable.GetString914()), System.Drawing.Image)
        Me.ToolOpenFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolOpenFile.Name = App.Resources.StringTable.GetString915()
        Me.ToolOpenFile.Size = New System.Drawing.Size(23, 20)
        Me.ToolOpenFile.Text = App.Resources.StringTable.GetString882()
        '
        'ToolSaveFile
        '
        Me.ToolSaveFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolSaveFile.Image = CType(resources.GetObject(App.Resources.StringTable.GetString916()), System.Drawing.Image)
        Me.ToolSaveFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolSaveFile.Name = App.Resources.StringTable.GetString917()
        Me.ToolSaveFile.Size = New System.Drawing.Size(23, 20)
        Me.ToolSaveFile.Text = App.Resources.StringTable.GetString885()
        '
        'ToolPrint
        '
        Me.ToolPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolPrint.Enabled = False
        Me.ToolPrint.Image = CType(resources.GetObject(App.Resources.StringTable.GetString918()), System.Drawing.Image)
        Me.ToolPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolPrint.Name = App.Resources.StringTable.GetString919()
        Me.ToolPrint.Size = New System.Drawing.Size(23, 20)
        Me.ToolPrint.Text = App.Resources.StringTable.GetString888()
        '
        'Separator1
        '
        Me.Separator1.Name = App.Resources.StringTable.GetString879()
        Me.Separator1.Size = New System.Drawing.Size(6, 23)
        '
        'BtnUndo
        '
        Me.BtnUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnUndo.Enabled = False
        Me.BtnUndo.Image = CType(resources.GetObject(App.Resources.StringTable.GetString920()), System.Drawing.Image)
        Me.BtnUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnUndo.Name = App.Resources.StringTable.GetString921()
        Me.BtnUndo.Size = New System.Drawing.Size(23, 20)
        Me.BtnUndo.Text = App.Resources.StringTable.GetString922()
        '
        'BtnRedo
        '
        Me.BtnRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnRedo.Enabled = False
        Me.BtnRedo.Image = CType(resources.GetObject(App.Resources.StringTable.GetString923()), System.Drawing.Image)
        Me.BtnRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnRedo.Name = App.Resources.StringTable.GetString924()
        Me.BtnRedo.Size = New System.Drawing.Size(23, 20)
        Me.BtnRedo.Text = App.Resources.StringTable.GetString925()
        '
        'Separator28
        '
        Me.Separator28.Name = App.Resources.StringTable.GetString926()
        Me.Separator28.Size = New System.Drawing.Size(6, 23)
        '
        'quickaccessform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 25)
        Me.ControlBox = False
        Me.Controls.Add(Me.MenuStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = App.Resources.StringTable.GetString927()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolNewFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolOpenFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolSaveFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Separator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
