Namespace AlnoRen
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen1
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

    Friend WithEvents LabelProgress As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashScreen1))
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.LoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelEdition = New System.Windows.Forms.Label()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.PictureLogo = New System.Windows.Forms.PictureBox()
        Me.LabelSubtitle = New System.Windows.Forms.Label()
        CType(Me.PictureLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelProgress
        '
        Me.LabelProgress.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabelProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelProgress.ForeColor = System.Drawing.Color.White
        Me.LabelProgress.Location = New System.Drawing.Point(0, 411)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(661, 23)
        Me.LabelProgress.TabIndex = 1
        Me.LabelProgress.Text = "Label5"
        Me.LabelProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LoadTimer
        '
        Me.LoadTimer.Enabled = True
        Me.LoadTimer.Interval = 1
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.BackColor = System.Drawing.Color.Transparent
        Me.LabelVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LabelVersion.ForeColor = System.Drawing.Color.White
        Me.LabelVersion.Location = New System.Drawing.Point(315, 259)
        Me.LabelVersion.Name = "Version"
        Me.LabelVersion.Size = New System.Drawing.Size(45, 15)
        Me.LabelVersion.TabIndex = 2
        Me.LabelVersion.Text = "Label1"
        Me.LabelVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCopyright
        '
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LabelCopyright.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LabelCopyright.ForeColor = System.Drawing.Color.White
        Me.LabelCopyright.Location = New System.Drawing.Point(439, 414)
        Me.LabelCopyright.Name = "CopyrightLabel"
        Me.LabelCopyright.Size = New System.Drawing.Size(45, 15)
        Me.LabelCopyright.TabIndex = 3
        Me.LabelCopyright.Text = "Label1"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEdition
        '
        Me.LabelEdition.AutoSize = True
        Me.LabelEdition.BackColor = System.Drawing.Color.Transparent
        Me.LabelEdition.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LabelEdition.ForeColor = System.Drawing.Color.White
        Me.LabelEdition.Location = New System.Drawing.Point(225, 259)
        Me.LabelEdition.Name = "Label1"
        Me.LabelEdition.Size = New System.Drawing.Size(38, 15)
        Me.LabelEdition.TabIndex = 5
        Me.LabelEdition.Text = "64 Bit:"
        '
        'LabelProductName
        '
        Me.LabelProductName.AutoSize = True
        Me.LabelProductName.BackColor = System.Drawing.Color.Transparent
        Me.LabelProductName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LabelProductName.ForeColor = System.Drawing.Color.White
        Me.LabelProductName.Location = New System.Drawing.Point(462, 21)
        Me.LabelProductName.Name = "Label2"
        Me.LabelProductName.Size = New System.Drawing.Size(168, 20)
        Me.LabelProductName.TabIndex = 12
        Me.LabelProductName.Text = "Product Version:"
        '
        'PictureLogo
        '
        Me.PictureLogo.BackColor = System.Drawing.Color.Transparent
        Me.PictureLogo.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureLogo.Location = New System.Drawing.Point(199, 138)
        Me.PictureLogo.Name = "PictureBox1"
        Me.PictureLogo.Size = New System.Drawing.Size(311, 196)
        Me.PictureLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureLogo.TabIndex = 13
        Me.PictureLogo.TabStop = False
        '
        'LabelSubtitle
        '
        Me.LabelSubtitle.AutoSize = True
        Me.LabelSubtitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelSubtitle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LabelSubtitle.ForeColor = System.Drawing.Color.White
        Me.LabelSubtitle.Location = New System.Drawing.Point(269, 259)
        Me.LabelSubtitle.Name = "Label3"
        Me.LabelSubtitle.Size = New System.Drawing.Size(45, 15)
        Me.LabelSubtitle.TabIndex = 14
        Me.LabelSubtitle.Text = "64 Bit:"
        '
        'SplashScreen1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(661, 434)
        Me.Controls.Add(Me.LabelSubtitle)
        Me.Controls.Add(Me.LabelProductName)
        Me.Controls.Add(Me.LabelEdition)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.PictureLogo)
        Me.Name = "SplashScreen1"
        Me.Text = "SplashScreen1"
        CType(Me.PictureLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LoadTimer As Timer
    Friend WithEvents LabelVersion As Label
    Friend WithEvents LabelCopyright As Label
    Friend WithEvents LabelEdition As Label
    Friend WithEvents LabelProductName As Label
    Friend WithEvents PictureLogo As PictureBox
    Friend WithEvents LabelSubtitle As Label
End Class
End Namespace
