Imports App.Strings
Imports FileDialogExtenders

Partial Class MySaveDialogControl
    Inherits FileDialogControlBase

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySaveDialogControl))
        Me.CheckBoxForceAllColorToBlack = New System.Windows.Forms.CheckBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBoxPrintArea = New System.Windows.Forms.GroupBox()
        Me.ButtonPick = New System.Windows.Forms.Button()
        Me.RadioButtonWindow = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDisplay = New System.Windows.Forms.RadioButton()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBoxPrintScale = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label1DrawingUnit = New System.Windows.Forms.Label()
        Me.CheckBoxFitToPaper = New System.Windows.Forms.CheckBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.CheckBoxScaleLineWeight = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBoxPrintArea.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxPrintScale.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxForceAllColorToBlack
        '
        Me.CheckBoxForceAllColorToBlack.AutoSize = True
        Me.CheckBoxForceAllColorToBlack.Location = New System.Drawing.Point(18, 360)
        Me.CheckBoxForceAllColorToBlack.Name = StringTable.GetString15()
        Me.CheckBoxForceAllColorToBlack.Size = New System.Drawing.Size(138, 17)
        Me.CheckBoxForceAllColorToBlack.TabIndex = 29
        Me.CheckBoxForceAllColorToBlack.Text = StringTable.GetString16()
        Me.CheckBoxForceAllColorToBlack.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Button3.Image = CType(resources.GetObject(StringTable.GetString17()), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(231, 51)
        Me.Button3.Name = StringTable.GetString18()
        Me.Button3.Size = New System.Drawing.Size(53, 67)
        Me.Button3.TabIndex = 28
        Me.Button3.Text = StringTable.GetString19()
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button3.UseVisualStyleBackColor = False
        '
        'GroupBoxPrintArea
        '
        Me.GroupBoxPrintArea.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxPrintArea.Controls.Add(Me.ButtonPick)
        Me.GroupBoxPrintArea.Controls.Add(Me.RadioButtonWindow)
        Me.GroupBoxPrintArea.Controls.Add(Me.RadioButtonDisplay)
        Me.GroupBoxPrintArea.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBoxPrintArea.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxPrintArea.Location = New System.Drawing.Point(19, 134)
        Me.GroupBoxPrintArea.Name = StringTable.GetString21()
        Me.GroupBoxPrintArea.Size = New System.Drawing.Size(266, 97)
        Me.GroupBoxPrintArea.TabIndex = 28
        Me.GroupBoxPrintArea.TabStop = False
        Me.GroupBoxPrintArea.Text = StringTable.GetString22()
        '
        'ButtonPick
        '
        Me.ButtonPick.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.ButtonPick.ForeColor = System.Drawing.Color.Black
        Me.ButtonPick.Location = New System.Drawing.Point(98, 56)
        Me.ButtonPick.Name = StringTable.GetString23()
        Me.ButtonPick.Size = New System.Drawing.Size(87, 21)
        Me.ButtonPick.TabIndex = 5
        Me.ButtonPick.Text = StringTable.GetString24()
        Me.ButtonPick.UseVisualStyleBackColor = True
        Me.ButtonPick.Visible = False
        '
        'RadioButtonWindow
        '
        Me.RadioButtonWindow.AutoSize = True
        Me.RadioButtonWindow.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButtonWindow.ForeColor = System.Drawing.Color.Black
        Me.RadioButtonWindow.Location = New System.Drawing.Point(18, 58)
        Me.RadioButtonWindow.Name = StringTable.GetString25()
        Me.RadioButtonWindow.Size = New System.Drawing.Size(64, 17)
        Me.RadioButtonWindow.TabIndex = 4
        Me.RadioButtonWindow.Text = StringTable.GetString26()
        Me.RadioButtonWindow.UseVisualStyleBackColor = True
        '
        'RadioButtonDisplay
        '
        Me.RadioButtonDisplay.AutoSize = True
        Me.RadioButtonDisplay.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButtonDisplay.ForeColor = System.Drawing.Color.Black
        Me.RadioButtonDisplay.Location = New System.Drawing.Point(17, 29)
        Me.RadioButtonDisplay.Name = StringTable.GetString27()
        Me.RadioButtonDisplay.Size = New System.Drawing.Size(59, 17)
        Me.RadioButtonDisplay.TabIndex = 3
        Me.RadioButtonDisplay.Text = StringTable.GetString28()
        Me.RadioButtonDisplay.UseVisualStyleBackColor = True
        '
        'PageSetupDialog1
        '
        Me.PageSetupDialog1.Document = Me.PrintDocument1
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(60, 12)
        Me.ComboBox1.Name = StringTable.GetString29()
        Me.ComboBox1.Size = New System.Drawing.Size(225, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 15)
        Me.Label1.Name = StringTable.GetString30()
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = StringTable.GetString31()
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButton1.ForeColor = System.Drawing.Color.Black
        Me.RadioButton1.Location = New System.Drawing.Point(18, 28)
        Me.RadioButton1.Name = StringTable.GetString32()
        Me.RadioButton1.Size = New System.Drawing.Size(58, 17)
        Me.RadioButton1.TabIndex = 30
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = StringTable.GetString33()
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadioButton2.ForeColor = System.Drawing.Color.Black
        Me.RadioButton2.Location = New System.Drawing.Point(18, 59)
        Me.RadioButton2.Name = StringTable.GetString34()
        Me.RadioButton2.Size = New System.Drawing.Size(78, 17)
        Me.RadioButton2.TabIndex = 32
        Me.RadioButton2.Text = StringTable.GetString35()
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(23, 13)
        Me.PictureBox1.Name = StringTable.GetString36()
        Me.PictureBox1.Size = New System.Drawing.Size(32, 48)
        Me.PictureBox1.TabIndex = 33
        Me.PictureBox1.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 39)
        Me.GroupBox1.Name = StringTable.GetString37()
        Me.GroupBox1.Size = New System.Drawing.Size(207, 89)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = StringTable.GetString38()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Silver
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(106, 12)
        Me.Panel1.Name = StringTable.GetString39()
        Me.Panel1.Size = New System.Drawing.Size(80, 71)
        Me.Panel1.TabIndex = 34
        '
        'GroupBoxPrintScale
        '
        Me.GroupBoxPrintScale.Controls.Add(Me.Label13)
        Me.GroupBoxPrintScale.Controls.Add(Me.Label1DrawingUnit)
        Me.GroupBoxPrintScale.Controls.Add(Me.CheckBoxFitToPaper)
        Me.GroupBoxPrintScale.Controls.Add(Me.ComboBox2)
        Me.GroupBoxPrintScale.Controls.Add(Me.CheckBoxScaleLineWeight)
        Me.GroupBoxPrintScale.Controls.Add(Me.Label10)
        Me.GroupBoxPrintScale.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBoxPrintScale.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxPrintScale.Location = New System.Drawing.Point(18, 237)
        Me.GroupBoxPrintScale.Name = StringTable.GetString40()
        Me.GroupBoxPrintScale.Size = New System.Drawing.Size(266, 117)
        Me.GroupBoxPrintScale.TabIndex = 35
        Me.GroupBoxPrintScale.TabStop = False
        Me.GroupBoxPrintScale.Text = StringTable.GetString41()
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(154, 55)
        Me.Label13.Name = StringTable.GetString42()
        Me.Label13.Size = New System.Drawing.Size(47, 13)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = StringTable.GetString43()
        '
        'Label1DrawingUnit
        '
        Me.Label1DrawingUnit.AutoSize = True
        Me.Label1DrawingUnit.Location = New System.Drawing.Point(59, 55)
        Me.Label1DrawingUnit.Name = StringTable.GetString44()
        Me.Label1DrawingUnit.Size = New System.Drawing.Size(91, 13)
        Me.Label1DrawingUnit.TabIndex = 15
        Me.Label1DrawingUnit.Text = StringTable.GetString45()
        '
        'CheckBoxFitToPaper
        '
        Me.CheckBoxFitToPaper.AutoSize = True
        Me.CheckBoxFitToPaper.Checked = True
        Me.CheckBoxFitToPaper.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxFitToPaper.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CheckBoxFitToPaper.Location = New System.Drawing.Point(16, 71)
        Me.CheckBoxFitToPaper.Name = StringTable.GetString46()
        Me.CheckBoxFitToPaper.Size = New System.Drawing.Size(79, 17)
        Me.CheckBoxFitToPaper.TabIndex = 14
        Me.CheckBoxFitToPaper.Text = StringTable.GetString47()
        Me.CheckBoxFitToPaper.UseVisualStyleBackColor = True
        '
        'ComboBox2
        '
        Me.ComboBox2.Enabled = False
        Me.ComboBox2.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {StringTable.GetString4(), StringTable.GetString48(), StringTable.GetString49(), StringTable.GetString50(), StringTable.GetString51(), StringTable.GetString52(), StringTable.GetString53(), StringTable.GetString54(), StringTable.GetString55(), StringTable.GetString56(), StringTable.GetString57(), StringTable.GetString58(), StringTable.GetString59(), StringTable.GetString60()})
        Me.ComboBox2.Location = New System.Drawing.Point(62, 26)
        Me.ComboBox2.Name = StringTable.GetString61()
        Me.ComboBox2.Size = New System.Drawing.Size(198, 21)
        Me.ComboBox2.TabIndex = 9
        '
        'CheckBoxScaleLineWeight
        '
        Me.CheckBoxScaleLineWeight.AutoSize = True
        Me.CheckBoxScaleLineWeight.Checked = True
        Me.CheckBoxScaleLineWeight.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxScaleLineWeight.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CheckBoxScaleLineWeight.Location = New System.Drawing.Point(16, 94)
        Me.CheckBoxScaleLineWeight.Name = StringTable.GetString62()
        Me.CheckBoxScaleLineWeight.Size = New System.Drawing.Size(103, 17)
        Me.CheckBoxScaleLineWeight.TabIndex = 8
        Me.CheckBoxScaleLineWeight.Text = StringTable.GetString63()
        Me.CheckBoxScaleLineWeight.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font(StringTable.GetString20(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(13, 30)
        Me.Label10.Name = StringTable.GetString64()
        Me.Label10.Size = New System.Drawing.Size(37, 13)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = StringTable.GetString65()
        '
        'MySaveDialogControl
        '
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.GroupBoxPrintScale)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBoxPrintArea)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.CheckBoxForceAllColorToBlack)
        Me.FileDlgDefaultViewMode = CType(28712, Win32Types.FolderViewMode)
        Me.FileDlgStartLocation = FileDialogExtenders.AddonWindowLocation.TopLeft
        Me.FileDlgType = CType(0, Win32Types.FileDialogType)
        Me.Name = StringTable.GetString66()
        Me.Size = New System.Drawing.Size(296, 389)
        Me.GroupBoxPrintArea.ResumeLayout(False)
        Me.GroupBoxPrintArea.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBoxPrintScale.ResumeLayout(False)
        Me.GroupBoxPrintScale.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents CheckBoxForceAllColorToBlack As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBoxPrintArea As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonWindow As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDisplay As System.Windows.Forms.RadioButton
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxPrintScale As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxScaleLineWeight As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxFitToPaper As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonPick As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label1DrawingUnit As System.Windows.Forms.Label
End Class
