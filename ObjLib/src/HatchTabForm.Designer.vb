<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HatchTabForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HatchTabForm))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabHatch = New System.Windows.Forms.TabPage()
        Me.ToolHatchButtonAdditional = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.ToolHatchListViewPicture = New System.Windows.Forms.ListView()
        Me.ToolHatchListView1 = New System.Windows.Forms.ListView()
        Me.ToolHatchToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolHatchButtonPick = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolHatchSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolHatchLabelAngel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolHatchLabelScale = New System.Windows.Forms.ToolStripLabel()
        Me.ToolHatchHatchAngle = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolHatchHatchPattern = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolHatchHatchScale = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolHatchSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolHatchButtonCreate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonClose = New System.Windows.Forms.ToolStripButton()
        Me.TabControl1.SuspendLayout()
        Me.TabHatch.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolHatchToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabHatch)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1174, 125)
        Me.TabControl1.TabIndex = 0
        '
        'TabHatch
        '
        Me.TabHatch.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.TabHatch.Controls.Add(Me.ToolHatchButtonAdditional)
        Me.TabHatch.Controls.Add(Me.GroupBox1)
        Me.TabHatch.Controls.Add(Me.ToolHatchListViewPicture)
        Me.TabHatch.Controls.Add(Me.ToolHatchListView1)
        Me.TabHatch.Controls.Add(Me.ToolHatchToolStrip)
        Me.TabHatch.Location = New System.Drawing.Point(4, 22)
        Me.TabHatch.Name = "TabHatch"
        Me.TabHatch.Size = New System.Drawing.Size(1166, 99)
        Me.TabHatch.TabIndex = 3
        Me.TabHatch.Text = "AZy"
        '
        'ToolHatchButtonAdditional
        '
        Me.ToolHatchButtonAdditional.BackColor = System.Drawing.Color.Gray
        Me.ToolHatchButtonAdditional.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ToolHatchButtonAdditional.FlatAppearance.BorderSize = 0
        Me.ToolHatchButtonAdditional.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ToolHatchButtonAdditional.Image = My.Resources.Resources.Rij
        Me.ToolHatchButtonAdditional.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolHatchButtonAdditional.Location = New System.Drawing.Point(103, 77)
        Me.ToolHatchButtonAdditional.Name = "ToolHatchButtonAdditional"
        Me.ToolHatchButtonAdditional.Size = New System.Drawing.Size(370, 17)
        Me.ToolHatchButtonAdditional.TabIndex = 2
        Me.ToolHatchButtonAdditional.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(1053, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(110, 61)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 13)
        Me.Label5.TabIndex = 9
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(6, 36)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(118, 18)
        Me.RadioButton2.TabIndex = 8
        Me.RadioButton2.Text = "AZx"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(6, 13)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(94, 18)
        Me.RadioButton1.TabIndex = 7
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "aAG"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'ToolHatchListViewPicture
        '
        Me.ToolHatchListViewPicture.BackColor = System.Drawing.Color.White
        Me.ToolHatchListViewPicture.Location = New System.Drawing.Point(845, 5)
        Me.ToolHatchListViewPicture.Name = "ToolHatchListViewPicture"
        Me.ToolHatchListViewPicture.Size = New System.Drawing.Size(251, 64)
        Me.ToolHatchListViewPicture.TabIndex = 1
        Me.ToolHatchListViewPicture.TileSize = New System.Drawing.Size(36, 36)
        Me.ToolHatchListViewPicture.UseCompatibleStateImageBehavior = False
        Me.ToolHatchListViewPicture.View = System.Windows.Forms.View.Tile
        Me.ToolHatchListViewPicture.Visible = False
        '
        'ToolHatchListView1
        '
        Me.ToolHatchListView1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ToolHatchListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolHatchListView1.ForeColor = System.Drawing.Color.White
        Me.ToolHatchListView1.Location = New System.Drawing.Point(103, 9)
        Me.ToolHatchListView1.Name = "ToolHatchListView1"
        Me.ToolHatchListView1.Size = New System.Drawing.Size(370, 65)
        Me.ToolHatchListView1.TabIndex = 1
        Me.ToolHatchListView1.TileSize = New System.Drawing.Size(36, 36)
        Me.ToolHatchListView1.UseCompatibleStateImageBehavior = False
        '
        'ToolHatchToolStrip
        '
        Me.ToolHatchToolStrip.AutoSize = False
        Me.ToolHatchToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ToolHatchToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolHatchToolStrip.Font = New System.Drawing.Font("Tahoma", 9.0!)
        Me.ToolHatchToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolHatchToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolHatchButtonPick, Me.ToolStripSeparator1, Me.ToolHatchSeparator3, Me.ToolHatchLabelAngel, Me.ToolStripLabel1, Me.ToolHatchLabelScale, Me.ToolHatchHatchAngle, Me.ToolHatchHatchPattern, Me.ToolHatchHatchScale, Me.ToolHatchSeparator4, Me.ToolHatchButtonCreate, Me.ToolStripButtonClose})
        Me.ToolHatchToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolHatchToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolHatchToolStrip.Name = "ToolHatchToolStrip"
        Me.ToolHatchToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolHatchToolStrip.Size = New System.Drawing.Size(1166, 97)
        Me.ToolHatchToolStrip.TabIndex = 0
        Me.ToolHatchToolStrip.Text = "avJ"
        '
        'ToolHatchButtonPick
        '
        Me.ToolHatchButtonPick.AutoSize = False
        Me.ToolHatchButtonPick.ForeColor = System.Drawing.Color.White
        Me.ToolHatchButtonPick.Image = CType(resources.GetObject("ToolHatchButtonPick.Image"), System.Drawing.Image)
        Me.ToolHatchButtonPick.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolHatchButtonPick.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolHatchButtonPick.Margin = New System.Windows.Forms.Padding(5, 5, 0, 2)
        Me.ToolHatchButtonPick.Name = "ToolHatchButtonPick"
        Me.ToolHatchButtonPick.Size = New System.Drawing.Size(85, 85)
        Me.ToolHatchButtonPick.Text = "aes"
        Me.ToolHatchButtonPick.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolHatchButtonPick.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AutoSize = False
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 96)
        '
        'ToolHatchSeparator3
        '
        Me.ToolHatchSeparator3.AutoSize = False
        Me.ToolHatchSeparator3.Margin = New System.Windows.Forms.Padding(380, 0, 0, 0)
        Me.ToolHatchSeparator3.Name = "ToolHatchSeparator3"
        Me.ToolHatchSeparator3.Size = New System.Drawing.Size(6, 96)
        '
        'ToolHatchLabelAngel
        '
        Me.ToolHatchLabelAngel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolHatchLabelAngel.ForeColor = System.Drawing.Color.White
        Me.ToolHatchLabelAngel.Image = CType(resources.GetObject("ToolHatchLabelAngel.Image"), System.Drawing.Image)
        Me.ToolHatchLabelAngel.Margin = New System.Windows.Forms.Padding(5, 12, 0, 2)
        Me.ToolHatchLabelAngel.Name = "ToolHatchLabelAngel"
        Me.ToolHatchLabelAngel.Size = New System.Drawing.Size(16, 16)
        Me.ToolHatchLabelAngel.Text = "abe"
        Me.ToolHatchLabelAngel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripLabel1.ForeColor = System.Drawing.Color.White
        Me.ToolStripLabel1.Image = CType(resources.GetObject("ToolStripLabel1.Image"), System.Drawing.Image)
        Me.ToolStripLabel1.Margin = New System.Windows.Forms.Padding(-16, 63, 0, 2)
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(16, 16)
        Me.ToolStripLabel1.Text = "LC"
        Me.ToolStripLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolHatchLabelScale
        '
        Me.ToolHatchLabelScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolHatchLabelScale.ForeColor = System.Drawing.Color.White
        Me.ToolHatchLabelScale.Image = CType(resources.GetObject("ToolHatchLabelScale.Image"), System.Drawing.Image)
        Me.ToolHatchLabelScale.Margin = New System.Windows.Forms.Padding(-16, 37, 0, 2)
        Me.ToolHatchLabelScale.Name = "ToolHatchLabelScale"
        Me.ToolHatchLabelScale.Size = New System.Drawing.Size(16, 16)
        Me.ToolHatchLabelScale.Text = "LC"
        Me.ToolHatchLabelScale.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolHatchHatchAngle
        '
        Me.ToolHatchHatchAngle.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolHatchHatchAngle.AutoSize = False
        Me.ToolHatchHatchAngle.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolHatchHatchAngle.Items.AddRange(New Object() {"Lt", "KF", "AJJ"})
        Me.ToolHatchHatchAngle.Margin = New System.Windows.Forms.Padding(5, 10, 1, 0)
        Me.ToolHatchHatchAngle.Name = "ToolHatchHatchAngle"
        Me.ToolHatchHatchAngle.Size = New System.Drawing.Size(120, 23)
        Me.ToolHatchHatchAngle.Text = "Lt"
        '
        'ToolHatchHatchPattern
        '
        Me.ToolHatchHatchPattern.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolHatchHatchPattern.AutoSize = False
        Me.ToolHatchHatchPattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolHatchHatchPattern.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolHatchHatchPattern.Items.AddRange(New Object() {"Lt", "KF", "AJJ"})
        Me.ToolHatchHatchPattern.Margin = New System.Windows.Forms.Padding(-121, 60, 1, 0)
        Me.ToolHatchHatchPattern.Name = "ToolHatchHatchPattern"
        Me.ToolHatchHatchPattern.Size = New System.Drawing.Size(120, 23)
        '
        'ToolHatchHatchScale
        '
        Me.ToolHatchHatchScale.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolHatchHatchScale.AutoSize = False
        Me.ToolHatchHatchScale.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.ToolHatchHatchScale.Items.AddRange(New Object() {"OB", "Ob", "OC", "Oc", "OD", "Od", "OE", "Oe", "OF", "Of", "OG", "Og", "OH", "Oh", "Bw", "Fd", "FE", "jn", "ik", "jN", "jm", "jM", "jl", "jL", "jG", "jB", "OI", "Oi", "OJ", "Oj"})
        Me.ToolHatchHatchScale.Margin = New System.Windows.Forms.Padding(-121, 35, 1, 0)
        Me.ToolHatchHatchScale.Name = "ToolHatchHatchScale"
        Me.ToolHatchHatchScale.Size = New System.Drawing.Size(120, 23)
        Me.ToolHatchHatchScale.Text = "Bw"
        '
        'ToolHatchSeparator4
        '
        Me.ToolHatchSeparator4.AutoSize = False
        Me.ToolHatchSeparator4.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.ToolHatchSeparator4.Name = "ToolHatchSeparator4"
        Me.ToolHatchSeparator4.Size = New System.Drawing.Size(6, 96)
        '
        'ToolHatchButtonCreate
        '
        Me.ToolHatchButtonCreate.AutoSize = False
        Me.ToolHatchButtonCreate.ForeColor = System.Drawing.Color.White
        Me.ToolHatchButtonCreate.Image = My.Resources.Resources.Kapat
        Me.ToolHatchButtonCreate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolHatchButtonCreate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolHatchButtonCreate.Margin = New System.Windows.Forms.Padding(5, 5, 0, 2)
        Me.ToolHatchButtonCreate.Name = "ToolHatchButtonCreate"
        Me.ToolHatchButtonCreate.Size = New System.Drawing.Size(85, 85)
        Me.ToolHatchButtonCreate.Text = "aed"
        Me.ToolHatchButtonCreate.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolHatchButtonCreate.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'ToolStripButtonClose
        '
        Me.ToolStripButtonClose.AutoSize = False
        Me.ToolStripButtonClose.ForeColor = System.Drawing.Color.White
        Me.ToolStripButtonClose.Image = CType(resources.GetObject("ToolStripButtonClose.Image"), System.Drawing.Image)
        Me.ToolStripButtonClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClose.Margin = New System.Windows.Forms.Padding(5, 5, 0, 2)
        Me.ToolStripButtonClose.Name = "ToolStripButtonClose"
        Me.ToolStripButtonClose.Size = New System.Drawing.Size(85, 85)
        Me.ToolStripButtonClose.Text = "sV"
        Me.ToolStripButtonClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolStripButtonClose.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'HatchTabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1174, 246)
        Me.Controls.Add(Me.TabControl1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Name = "HatchTabForm"
        Me.Text = "HatchTabForm"
        Me.TabControl1.ResumeLayout(False)
        Me.TabHatch.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolHatchToolStrip.ResumeLayout(False)
        Me.ToolHatchToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents TabHatch As System.Windows.Forms.TabPage
    Friend WithEvents ToolHatchListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolHatchListViewPicture As System.Windows.Forms.ListView
    Friend WithEvents ToolHatchButtonAdditional As System.Windows.Forms.Button
    Friend WithEvents ToolHatchToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolHatchButtonPick As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolHatchSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolHatchLabelAngel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolHatchLabelScale As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolHatchHatchAngle As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolHatchHatchScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolHatchSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButtonClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolHatchHatchPattern As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolHatchButtonCreate As System.Windows.Forms.ToolStripButton
End Class
