Namespace AlnoRen
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavigateForm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NavigateForm))
        Me.ToolStripNavigate = New System.Windows.Forms.ToolStrip()
        Me.ToolStripPan = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripZoomWin = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripZoomUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripZoomExt = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripNavigate.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripNavigate
        '
        Me.ToolStripNavigate.BackColor = System.Drawing.Color.White
        Me.ToolStripNavigate.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripNavigate.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripNavigate.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPan, Me.ToolStripSeparator1, Me.ToolStripZoomWin, Me.ToolStripZoomUndo, Me.ToolStripZoomExt})
        Me.ToolStripNavigate.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStripNavigate.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripNavigate.Name = "ToolStripNavigate"
        Me.ToolStripNavigate.Size = New System.Drawing.Size(32, 148)
        Me.ToolStripNavigate.TabIndex = 0
        Me.ToolStripNavigate.Text = "ToolStrip1"
        '
        'ToolStripPan
        '
        Me.ToolStripPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPan.Enabled = False
        Me.ToolStripPan.Image = CType(resources.GetObject("ToolStripPan.Image"), System.Drawing.Image)
        Me.ToolStripPan.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPan.Name = "ToolStripPan"
        Me.ToolStripPan.Size = New System.Drawing.Size(30, 25)
        Me.ToolStripPan.Text = "ひ"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(30, 6)
        '
        'ToolStripZoomWin
        '
        Me.ToolStripZoomWin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomWin.Enabled = False
        Me.ToolStripZoomWin.Image = CType(resources.GetObject("ToolStripZoomWin.Image"), System.Drawing.Image)
        Me.ToolStripZoomWin.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripZoomWin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomWin.Name = "ToolStripZoomWin"
        Me.ToolStripZoomWin.Size = New System.Drawing.Size(30, 28)
        Me.ToolStripZoomWin.Text = "Zoom Windows"
        '
        'ToolStripZoomUndo
        '
        Me.ToolStripZoomUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomUndo.Enabled = False
        Me.ToolStripZoomUndo.Image = CType(resources.GetObject("ToolStripZoomUndo.Image"), System.Drawing.Image)
        Me.ToolStripZoomUndo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripZoomUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomUndo.Name = "ToolStripZoomUndo"
        Me.ToolStripZoomUndo.Size = New System.Drawing.Size(30, 28)
        Me.ToolStripZoomUndo.Text = "Undo Zoom"
        '
        'ToolStripZoomExt
        '
        Me.ToolStripZoomExt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripZoomExt.Enabled = False
        Me.ToolStripZoomExt.Image = CType(resources.GetObject("ToolStripZoomExt.Image"), System.Drawing.Image)
        Me.ToolStripZoomExt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripZoomExt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripZoomExt.Name = "ToolStripZoomExt"
        Me.ToolStripZoomExt.Size = New System.Drawing.Size(30, 28)
        Me.ToolStripZoomExt.Text = "Zoom Extends"
        '
        'NavigateForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(28, 125)
        Me.Controls.Add(Me.ToolStripNavigate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(28, 145)
        Me.Name = "NavigateForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "NavigateForm"
        Me.ToolStripNavigate.ResumeLayout(False)
        Me.ToolStripNavigate.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStripNavigate As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripPan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripZoomWin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripZoomUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripZoomExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
