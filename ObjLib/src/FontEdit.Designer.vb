<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FontEdit))
        Me.FontEditTextStyle = New System.Windows.Forms.ComboBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelTextStyle = New System.Windows.Forms.Label()
        Me.FontEditCheckHeight = New System.Windows.Forms.CheckBox()
        Me.FontEditCheckRotation = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.FontEditText = New System.Windows.Forms.TextBox()
        Me.FontEditHeight = New System.Windows.Forms.ComboBox()
        Me.FontEditRotation = New System.Windows.Forms.ComboBox()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.LabelRottaion = New System.Windows.Forms.Label()
        Me.FontEditCheck3D = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'FontEditTextStyle
        '
        Me.FontEditTextStyle.BackColor = System.Drawing.Color.White
        Me.FontEditTextStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FontEditTextStyle.FormattingEnabled = True
        Me.FontEditTextStyle.Location = New System.Drawing.Point(83, 33)
        Me.FontEditTextStyle.Name = "FontEditTextStyle"
        Me.FontEditTextStyle.Size = New System.Drawing.Size(161, 21)
        Me.FontEditTextStyle.TabIndex = 1
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.Color.Gray
        Me.ButtonOK.BackgroundImage = CType(resources.GetObject("ButtonOK.BackgroundImage"), System.Drawing.Image)
        Me.ButtonOK.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonOK.ForeColor = System.Drawing.Color.Black
        Me.ButtonOK.Location = New System.Drawing.Point(488, 86)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(37, 23)
        Me.ButtonOK.TabIndex = 5
        Me.ButtonOK.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(2, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Text"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTextStyle
        '
        Me.LabelTextStyle.BackColor = System.Drawing.Color.Transparent
        Me.LabelTextStyle.ForeColor = System.Drawing.Color.White
        Me.LabelTextStyle.Location = New System.Drawing.Point(2, 35)
        Me.LabelTextStyle.Name = "LabelTextStyle"
        Me.LabelTextStyle.Size = New System.Drawing.Size(73, 13)
        Me.LabelTextStyle.TabIndex = 17
        Me.LabelTextStyle.Text = "Text Style"
        Me.LabelTextStyle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FontEditCheckHeight
        '
        Me.FontEditCheckHeight.AutoSize = True
        Me.FontEditCheckHeight.BackColor = System.Drawing.Color.Transparent
        Me.FontEditCheckHeight.ForeColor = System.Drawing.Color.White
        Me.FontEditCheckHeight.Location = New System.Drawing.Point(383, 29)
        Me.FontEditCheckHeight.Name = "FontEditCheckHeight"
        Me.FontEditCheckHeight.Size = New System.Drawing.Size(111, 17)
        Me.FontEditCheckHeight.TabIndex = 18
        Me.FontEditCheckHeight.Text = "Annotative Text"
        Me.FontEditCheckHeight.UseVisualStyleBackColor = False
        '
        'FontEditCheckRotation
        '
        Me.FontEditCheckRotation.AutoSize = True
        Me.FontEditCheckRotation.BackColor = System.Drawing.Color.Transparent
        Me.FontEditCheckRotation.ForeColor = System.Drawing.Color.White
        Me.FontEditCheckRotation.Location = New System.Drawing.Point(383, 56)
        Me.FontEditCheckRotation.Name = "FontEditCheckRotation"
        Me.FontEditCheckRotation.Size = New System.Drawing.Size(111, 17)
        Me.FontEditCheckRotation.TabIndex = 19
        Me.FontEditCheckRotation.Text = "Annotative Text"
        Me.FontEditCheckRotation.UseVisualStyleBackColor = False
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonCancel.BackgroundImage = CType(resources.GetObject("ButtonCancel.BackgroundImage"), System.Drawing.Image)
        Me.ButtonCancel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ButtonCancel.ForeColor = System.Drawing.Color.White
        Me.ButtonCancel.Location = New System.Drawing.Point(510, 3)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(16, 16)
        Me.ButtonCancel.TabIndex = 20
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'FontEditText
        '
        Me.FontEditText.Font = New System.Drawing.Font("Arial Black", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.FontEditText.Location = New System.Drawing.Point(83, 86)
        Me.FontEditText.Name = "FontEditText"
        Me.FontEditText.Size = New System.Drawing.Size(402, 23)
        Me.FontEditText.TabIndex = 21
        Me.FontEditText.Text = "Enter Text"
        '
        'FontEditHeight
        '
        Me.FontEditHeight.BackColor = System.Drawing.Color.White
        Me.FontEditHeight.FormattingEnabled = True
        Me.FontEditHeight.Items.AddRange(New Object() {"2", "2.5", "3", "3.5", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "25", "30", "35", "40", "45", "50", "55", "60", "65", "70", "75", "80", "90", "100"})
        Me.FontEditHeight.Location = New System.Drawing.Point(311, 27)
        Me.FontEditHeight.Name = "FontEditHeight"
        Me.FontEditHeight.Size = New System.Drawing.Size(66, 21)
        Me.FontEditHeight.TabIndex = 22
        Me.FontEditHeight.Text = "11"
        '
        'FontEditRotation
        '
        Me.FontEditRotation.BackColor = System.Drawing.Color.White
        Me.FontEditRotation.FormattingEnabled = True
        Me.FontEditRotation.Items.AddRange(New Object() {"0", "90", "180", "270"})
        Me.FontEditRotation.Location = New System.Drawing.Point(311, 54)
        Me.FontEditRotation.Name = "FontEditRotation"
        Me.FontEditRotation.Size = New System.Drawing.Size(66, 21)
        Me.FontEditRotation.TabIndex = 23
        Me.FontEditRotation.Text = "0"
        '
        'LabelHeight
        '
        Me.LabelHeight.BackColor = System.Drawing.Color.Transparent
        Me.LabelHeight.ForeColor = System.Drawing.Color.White
        Me.LabelHeight.Location = New System.Drawing.Point(249, 30)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(58, 13)
        Me.LabelHeight.TabIndex = 28
        Me.LabelHeight.Text = "Height"
        Me.LabelHeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRottaion
        '
        Me.LabelRottaion.BackColor = System.Drawing.Color.Transparent
        Me.LabelRottaion.ForeColor = System.Drawing.Color.White
        Me.LabelRottaion.Location = New System.Drawing.Point(249, 56)
        Me.LabelRottaion.Name = "LabelRottaion"
        Me.LabelRottaion.Size = New System.Drawing.Size(58, 13)
        Me.LabelRottaion.TabIndex = 29
        Me.LabelRottaion.Text = "Rotation"
        Me.LabelRottaion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FontEditCheck3D
        '
        Me.FontEditCheck3D.AutoSize = True
        Me.FontEditCheck3D.Location = New System.Drawing.Point(566, 11)
        Me.FontEditCheck3D.Name = "FontEditCheck3D"
        Me.FontEditCheck3D.Size = New System.Drawing.Size(40, 17)
        Me.FontEditCheck3D.TabIndex = 30
        Me.FontEditCheck3D.Text = "3D"
        Me.FontEditCheck3D.UseVisualStyleBackColor = True
        Me.FontEditCheck3D.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Silver
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(530, 20)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Property Select"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FontEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(530, 112)
        Me.Controls.Add(Me.FontEditCheck3D)
        Me.Controls.Add(Me.LabelRottaion)
        Me.Controls.Add(Me.LabelHeight)
        Me.Controls.Add(Me.FontEditRotation)
        Me.Controls.Add(Me.FontEditHeight)
        Me.Controls.Add(Me.FontEditText)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.FontEditCheckRotation)
        Me.Controls.Add(Me.FontEditCheckHeight)
        Me.Controls.Add(Me.LabelTextStyle)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.FontEditTextStyle)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FontEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FontEdit"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FontEditTextStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelTextStyle As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents FontEditHeight As System.Windows.Forms.ComboBox
    Friend WithEvents FontEditRotation As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents LabelRottaion As System.Windows.Forms.Label
    Public WithEvents FontEditText As System.Windows.Forms.TextBox
    Public WithEvents FontEditCheckHeight As System.Windows.Forms.CheckBox
    Public WithEvents FontEditCheckRotation As System.Windows.Forms.CheckBox
    Public WithEvents FontEditCheck3D As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
