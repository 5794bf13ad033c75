<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegisterForm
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
        Me.txtPC = New System.Windows.Forms.Label()
        Me.btnActivate = New System.Windows.Forms.Button()
        Me.txtGUID = New System.Windows.Forms.TextBox()
        Me.labelProcessorID = New System.Windows.Forms.Label()
        Me.labelActivationCode = New System.Windows.Forms.Label()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.cmbProduct = New System.Windows.Forms.TextBox()
        Me.StartLabelLicenceProduct = New System.Windows.Forms.Label()
        Me.LabelExpirationDate = New System.Windows.Forms.Label()
        Me.StartLabelLicenceLicenceID = New System.Windows.Forms.Label()
        Me.LabelLicenceInfoRegDate = New System.Windows.Forms.Label()
        Me.LabelRegisterDate = New System.Windows.Forms.Label()
        Me.LabelLicenceInfoExpDate = New System.Windows.Forms.Label()
        Me.LabelLicenceInfo = New System.Windows.Forms.Label()
        Me.LabelProduct = New System.Windows.Forms.Label()
        Me.LabelKalanGun = New System.Windows.Forms.Label()
        Me.LabelLicenceInfoRemainDays = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtPC
        '
        Me.txtPC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtPC.Enabled = False
        Me.txtPC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txtPC.Location = New System.Drawing.Point(136, 95)
        Me.txtPC.Name = "txtPC"
        Me.txtPC.Size = New System.Drawing.Size(268, 19)
        Me.txtPC.TabIndex = 28
        Me.txtPC.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnActivate
        '
        Me.btnActivate.Location = New System.Drawing.Point(233, 346)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(96, 38)
        Me.btnActivate.TabIndex = 27
        Me.btnActivate.Text = "Activar"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'txtGUID
        '
        Me.txtGUID.Location = New System.Drawing.Point(136, 63)
        Me.txtGUID.Name = "txtGUID"
        Me.txtGUID.Size = New System.Drawing.Size(268, 20)
        Me.txtGUID.TabIndex = 24
        '
        'labelProcessorID
        '
        Me.labelProcessorID.Location = New System.Drawing.Point(6, 97)
        Me.labelProcessorID.Name = "5"
        Me.labelProcessorID.Size = New System.Drawing.Size(113, 13)
        Me.labelProcessorID.TabIndex = 26
        Me.labelProcessorID.Text = "Codigo de Maquina:"
        Me.labelProcessorID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'labelActivationCode
        '
        Me.labelActivationCode.Location = New System.Drawing.Point(6, 64)
        Me.labelActivationCode.Name = "labelActivationCode"
        Me.labelActivationCode.Size = New System.Drawing.Size(113, 13)
        Me.labelActivationCode.TabIndex = 25
        Me.labelActivationCode.Text = "Codigo de activación:"
        Me.labelActivationCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelProductName
        '
        Me.LabelProductName.Location = New System.Drawing.Point(6, 31)
        Me.LabelProductName.Name = "8"
        Me.LabelProductName.Size = New System.Drawing.Size(113, 13)
        Me.LabelProductName.TabIndex = 19
        Me.LabelProductName.Text = "Producto:"
        Me.LabelProductName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbProduct
        '
        Me.cmbProduct.Enabled = False
        Me.cmbProduct.Location = New System.Drawing.Point(136, 31)
        Me.cmbProduct.Name = "cmbProduct"
        Me.cmbProduct.Size = New System.Drawing.Size(268, 20)
        Me.cmbProduct.TabIndex = 30
        '
        'StartLabelLicenceProduct
        '
        Me.StartLabelLicenceProduct.BackColor = System.Drawing.Color.Transparent
        Me.StartLabelLicenceProduct.Location = New System.Drawing.Point(12, 62)
        Me.StartLabelLicenceProduct.Name = "3"
        Me.StartLabelLicenceProduct.Size = New System.Drawing.Size(86, 13)
        Me.StartLabelLicenceProduct.TabIndex = 67
        Me.StartLabelLicenceProduct.Text = "Codigo de activación:"
        Me.StartLabelLicenceProduct.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelExpirationDate
        '
        Me.LabelExpirationDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelExpirationDate.Location = New System.Drawing.Point(103, 133)
        Me.LabelExpirationDate.Name = "LabelExpirationDate"
        Me.LabelExpirationDate.Size = New System.Drawing.Size(120, 13)
        Me.LabelExpirationDate.TabIndex = 62
        Me.LabelExpirationDate.Text = "..."
        '
        'StartLabelLicenceLicenceID
        '
        Me.StartLabelLicenceLicenceID.BackColor = System.Drawing.Color.Transparent
        Me.StartLabelLicenceLicenceID.Location = New System.Drawing.Point(12, 85)
        Me.StartLabelLicenceLicenceID.Name = "95"
        Me.StartLabelLicenceLicenceID.Size = New System.Drawing.Size(86, 13)
        Me.StartLabelLicenceLicenceID.TabIndex = 63
        Me.StartLabelLicenceLicenceID.Text = "Código de máquina:"
        Me.StartLabelLicenceLicenceID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLicenceInfoRegDate
        '
        Me.LabelLicenceInfoRegDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelLicenceInfoRegDate.Location = New System.Drawing.Point(12, 109)
        Me.LabelLicenceInfoRegDate.Name = "104"
        Me.LabelLicenceInfoRegDate.Size = New System.Drawing.Size(86, 13)
        Me.LabelLicenceInfoRegDate.TabIndex = 64
        Me.LabelLicenceInfoRegDate.Text = "Registro:"
        Me.LabelLicenceInfoRegDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRegisterDate
        '
        Me.LabelRegisterDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelRegisterDate.Location = New System.Drawing.Point(103, 109)
        Me.LabelRegisterDate.Name = "LabelRegisterDate"
        Me.LabelRegisterDate.Size = New System.Drawing.Size(120, 13)
        Me.LabelRegisterDate.TabIndex = 61
        Me.LabelRegisterDate.Text = "..."
        '
        'LabelLicenceInfoExpDate
        '
        Me.LabelLicenceInfoExpDate.BackColor = System.Drawing.Color.Transparent
        Me.LabelLicenceInfoExpDate.Location = New System.Drawing.Point(12, 133)
        Me.LabelLicenceInfoExpDate.Name = "187"
        Me.LabelLicenceInfoExpDate.Size = New System.Drawing.Size(86, 13)
        Me.LabelLicenceInfoExpDate.TabIndex = 65
        Me.LabelLicenceInfoExpDate.Text = "Vence:"
        Me.LabelLicenceInfoExpDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelLicenceInfo
        '
        Me.LabelLicenceInfo.AutoSize = True
        Me.LabelLicenceInfo.BackColor = System.Drawing.Color.Transparent
        Me.LabelLicenceInfo.Location = New System.Drawing.Point(103, 85)
        Me.LabelLicenceInfo.Name = "LabelLicenceInfo"
        Me.LabelLicenceInfo.Size = New System.Drawing.Size(14, 13)
        Me.LabelLicenceInfo.TabIndex = 60
        Me.LabelLicenceInfo.Text = "..."
        '
        'LabelProduct
        '
        Me.LabelProduct.AutoSize = True
        Me.LabelProduct.BackColor = System.Drawing.Color.Transparent
        Me.LabelProduct.Location = New System.Drawing.Point(103, 62)
        Me.LabelProduct.Name = "LabelProduct"
        Me.LabelProduct.Size = New System.Drawing.Size(14, 13)
        Me.LabelProduct.TabIndex = 66
        Me.LabelProduct.Text = "..."
        '
        'LabelKalanGun
        '
        Me.LabelKalanGun.BackColor = System.Drawing.Color.Transparent
        Me.LabelKalanGun.Location = New System.Drawing.Point(103, 158)
        Me.LabelKalanGun.Name = "LabelKalanGun"
        Me.LabelKalanGun.Size = New System.Drawing.Size(87, 13)
        Me.LabelKalanGun.TabIndex = 68
        Me.LabelKalanGun.Text = "..."
        '
        'LabelLicenceInfoRemainDays
        '
        Me.LabelLicenceInfoRemainDays.BackColor = System.Drawing.Color.Transparent
        Me.LabelLicenceInfoRemainDays.Location = New System.Drawing.Point(12, 158)
        Me.LabelLicenceInfoRemainDays.Name = "219"
        Me.LabelLicenceInfoRemainDays.Size = New System.Drawing.Size(86, 13)
        Me.LabelLicenceInfoRemainDays.TabIndex = 69
        Me.LabelLicenceInfoRemainDays.Text = "Dias restantes:"
        Me.LabelLicenceInfoRemainDays.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelProductName)
        Me.GroupBox1.Controls.Add(Me.labelActivationCode)
        Me.GroupBox1.Controls.Add(Me.labelProcessorID)
        Me.GroupBox1.Controls.Add(Me.txtGUID)
        Me.GroupBox1.Controls.Add(Me.txtPC)
        Me.GroupBox1.Controls.Add(Me.cmbProduct)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 188)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(423, 152)
        Me.GroupBox1.TabIndex = 70
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = Global.ObjLib.My.Resources.Resources.HeaderGif
        Me.PictureBox1.Location = New System.Drawing.Point(9, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(214, 54)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 71
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(335, 346)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 38)
        Me.Button1.TabIndex = 72
        Me.Button1.Text = "Cancelar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'RegisterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(443, 390)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.StartLabelLicenceProduct)
        Me.Controls.Add(Me.LabelExpirationDate)
        Me.Controls.Add(Me.StartLabelLicenceLicenceID)
        Me.Controls.Add(Me.LabelLicenceInfoRegDate)
        Me.Controls.Add(Me.LabelRegisterDate)
        Me.Controls.Add(Me.LabelLicenceInfoExpDate)
        Me.Controls.Add(Me.LabelLicenceInfo)
        Me.Controls.Add(Me.LabelProduct)
        Me.Controls.Add(Me.LabelKalanGun)
        Me.Controls.Add(Me.LabelLicenceInfoRemainDays)
        Me.Controls.Add(Me.btnActivate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RegisterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registro de licencia"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents txtPC As System.Windows.Forms.Label
    Private WithEvents btnActivate As System.Windows.Forms.Button
    Private WithEvents txtGUID As System.Windows.Forms.TextBox
    Private WithEvents labelProcessorID As System.Windows.Forms.Label
    Private WithEvents labelActivationCode As System.Windows.Forms.Label
    Private WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents cmbProduct As System.Windows.Forms.TextBox
    Friend WithEvents StartLabelLicenceProduct As System.Windows.Forms.Label
    Friend WithEvents LabelExpirationDate As System.Windows.Forms.Label
    Friend WithEvents StartLabelLicenceLicenceID As System.Windows.Forms.Label
    Friend WithEvents LabelLicenceInfoRegDate As System.Windows.Forms.Label
    Friend WithEvents LabelRegisterDate As System.Windows.Forms.Label
    Friend WithEvents LabelLicenceInfoExpDate As System.Windows.Forms.Label
    Friend WithEvents LabelLicenceInfo As System.Windows.Forms.Label
    Friend WithEvents LabelProduct As System.Windows.Forms.Label
    Friend WithEvents LabelKalanGun As System.Windows.Forms.Label
    Friend WithEvents LabelLicenceInfoRemainDays As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents Button1 As System.Windows.Forms.Button
End Class
