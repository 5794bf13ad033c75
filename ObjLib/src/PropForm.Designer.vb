<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropForm
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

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
        Me.formPropGrid = New PaletteGrid()
        Me.SuspendLayout()
        '
        'formPropGrid
        '
        Me.formPropGrid.BackColor = System.Drawing.Color.Gray
        Me.formPropGrid.CategoryForeColor = System.Drawing.Color.White
        Me.formPropGrid.CategorySplitterColor = System.Drawing.SystemColors.ScrollBar
        Me.formPropGrid.CommandsBackColor = System.Drawing.Color.Lime
        Me.formPropGrid.CommandsBorderColor = System.Drawing.Color.Silver
        Me.formPropGrid.CommandsForeColor = System.Drawing.Color.Black
        Me.formPropGrid.DisabledItemForeColor = System.Drawing.Color.Gray
        Me.formPropGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.formPropGrid.Font = New System.Drawing.Font(ReplacerSharp.Replacer.Bn(), 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.formPropGrid.HelpBackColor = System.Drawing.Color.LightGray
        Me.formPropGrid.HelpForeColor = System.Drawing.Color.Black
        Me.formPropGrid.HelpVisible = False
        Me.formPropGrid.LineColor = System.Drawing.Color.Gray
        Me.formPropGrid.Location = New System.Drawing.Point(0, 0)
        Me.formPropGrid.Name = ReplacerSharp.Replacer.rS()
        Me.formPropGrid.Size = New System.Drawing.Size(280, 366)
        Me.formPropGrid.TabIndex = 3
        Me.formPropGrid.ViewBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.formPropGrid.ViewBorderColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.formPropGrid.ViewForeColor = System.Drawing.Color.White
        '
        'PropForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(280, 366)
        Me.Controls.Add(Me.formPropGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimumSize = New System.Drawing.Size(28, 78)
        Me.Name = ReplacerSharp.Replacer.rs_2()
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = ReplacerSharp.Replacer.BF()
        Me.Text = ReplacerSharp.Replacer.Dn()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents formPropGrid As PaletteGrid
End Class
