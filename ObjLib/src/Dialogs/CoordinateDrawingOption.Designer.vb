Partial Class CoordinateDrawingOption
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.VB = New OpenTK.GLControl()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.BTNXNV = New System.Windows.Forms.Button()
        Me.BTNXY = New System.Windows.Forms.Button()
        Me.BTNYZ = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TXTPoint = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.LVDanhSachToaDo = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TXTNCXNhapDai = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CBBLayer = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CBBLinetypeCoSo = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.CBBKieuNET = New System.Windows.Forms.ComboBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.RadOpt_NizaTwo = New System.Windows.Forms.RadioButton()
        Me.RadOpt_NiZaThree = New System.Windows.Forms.RadioButton()
        Me.RadOpt_NiZaOne = New System.Windows.Forms.RadioButton()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TXTNhanHSDanhDau = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TXTLinetypeScale = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.TXTChieuDaiNET = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.CBBNetColor = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.CBBNetLineweight = New System.Windows.Forms.ComboBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.CBBBotudanhdauColor = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.CBBDiemdirColor = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.TXTKhoangCach_BangDuLieu = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.CBBBangDuLieuColor = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.CBBGTXTcolor = New System.Windows.Forms.ComboBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.TXTKHOANGCACH_TOADO = New System.Windows.Forms.TextBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.CBBBotuTOADOColor = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.CBBTOADOColor = New System.Windows.Forms.ComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.TXTKHOANGCACH_STT = New System.Windows.Forms.TextBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.CBBLayerSTTCDID_COT = New System.Windows.Forms.ComboBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.CBBMauchuvadinhToado = New System.Windows.Forms.ComboBox()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.KhoangCachChuva_Cot_Text = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.TestDo_Chieucao_Chuva = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.CBBMauTextCot = New System.Windows.Forms.ComboBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.TestDo_KhoangHchuva = New System.Windows.Forms.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.CBBMauChuoiToaDoCot = New System.Windows.Forms.ComboBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.CBBMauDiemCOT = New System.Windows.Forms.ComboBox()
        Me.BTNdelete = New System.Windows.Forms.Button()
        Me.BTNUpdate = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.SuspendLayout()
        '
        'VB
        '
        Me.VB.BackColor = System.Drawing.Color.Black
        Me.VB.Location = New System.Drawing.Point(220, 29)
        Me.VB.Name = "VB"
        Me.VB.Size = New System.Drawing.Size(210, 173)
        Me.VB.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 9)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(467, 359)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.VB)
        Me.TabPage1.Controls.Add(Me.BTNXNV)
        Me.TabPage1.Controls.Add(Me.BTNXY)
        Me.TabPage1.Controls.Add(Me.BTNYZ)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.TXTPoint)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.Label33)
        Me.TabPage1.Controls.Add(Me.LVDanhSachToaDo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(459, 333)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Chiều dày và mặt phẳng biểu diễn"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(306, 13)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 13)
        Me.Label21.TabIndex = 21
        Me.Label21.Text = "Vẽ 2D"
        '
        'BTNXNV
        '
        Me.BTNXNV.Location = New System.Drawing.Point(361, 291)
        Me.BTNXNV.Name = "BTNXNV"
        Me.BTNXNV.Size = New System.Drawing.Size(82, 25)
        Me.BTNXNV.TabIndex = 9
        Me.BTNXNV.Text = "XNV"
        Me.BTNXNV.UseVisualStyleBackColor = True
        '
        'BTNXY
        '
        Me.BTNXY.Location = New System.Drawing.Point(361, 260)
        Me.BTNXY.Name = "BTNXY"
        Me.BTNXY.Size = New System.Drawing.Size(82, 25)
        Me.BTNXY.TabIndex = 8
        Me.BTNXY.Text = "XY"
        Me.BTNXY.UseVisualStyleBackColor = True
        '
        'BTNYZ
        '
        Me.BTNYZ.Location = New System.Drawing.Point(361, 229)
        Me.BTNYZ.Name = "BTNYZ"
        Me.BTNYZ.Size = New System.Drawing.Size(82, 25)
        Me.BTNYZ.TabIndex = 7
        Me.BTNYZ.Text = "YZ"
        Me.BTNYZ.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(121, 291)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(50, 13)
        Me.Label19.TabIndex = 5
        Me.Label19.Text = "Chọn 2D"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(12, 291)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(86, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "Tọa độ chiều dày"
        '
        'TXTPoint
        '
        Me.TXTPoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXTPoint.Location = New System.Drawing.Point(15, 239)
        Me.TXTPoint.Name = "TXTPoint"
        Me.TXTPoint.Size = New System.Drawing.Size(199, 20)
        Me.TXTPoint.TabIndex = 3
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(12, 223)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(38, 13)
        Me.Label32.TabIndex = 2
        Me.Label32.Text = "Vẽ 3D"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(12, 9)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(38, 13)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "Vẽ 2D"
        '
        'LVDanhSachToaDo
        '
        Me.LVDanhSachToaDo.FormattingEnabled = True
        Me.LVDanhSachToaDo.Location = New System.Drawing.Point(15, 29)
        Me.LVDanhSachToaDo.Name = "LVDanhSachToaDo"
        Me.LVDanhSachToaDo.Size = New System.Drawing.Size(199, 173)
        Me.LVDanhSachToaDo.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage2.Controls.Add(Me.GroupBox10)
        Me.TabPage2.Controls.Add(Me.GroupBox9)
        Me.TabPage2.Controls.Add(Me.GroupBox8)
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(459, 333)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Thuộc tính chi tiết và tổng thể"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label16)
        Me.GroupBox10.Controls.Add(Me.TXTNCXNhapDai)
        Me.GroupBox10.Controls.Add(Me.Label17)
        Me.GroupBox10.Controls.Add(Me.CBBLayer)
        Me.GroupBox10.Controls.Add(Me.Label12)
        Me.GroupBox10.Controls.Add(Me.CBBLinetypeCoSo)
        Me.GroupBox10.Controls.Add(Me.Label34)
        Me.GroupBox10.Controls.Add(Me.CBBKieuNET)
        Me.GroupBox10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(236, 206)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(213, 124)
        Me.GroupBox10.TabIndex = 12
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Thông số đoạn dài"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label16.Location = New System.Drawing.Point(13, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "Chiều dài:"
        '
        'TXTNCXNhapDai
        '
        Me.TXTNCXNhapDai.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTNCXNhapDai.Location = New System.Drawing.Point(110, 99)
        Me.TXTNCXNhapDai.Name = "TXTNCXNhapDai"
        Me.TXTNCXNhapDai.Size = New System.Drawing.Size(87, 20)
        Me.TXTNCXNhapDai.TabIndex = 18
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label17.Location = New System.Drawing.Point(13, 74)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 13)
        Me.Label17.TabIndex = 17
        Me.Label17.Text = "Lớp NCX"
        '
        'CBBLayer
        '
        Me.CBBLayer.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBLayer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBLayer.FormattingEnabled = True
        Me.CBBLayer.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red", "Wheat", "Yellow"})
        Me.CBBLayer.Location = New System.Drawing.Point(91, 71)
        Me.CBBLayer.Name = "CBBLayer"
        Me.CBBLayer.Size = New System.Drawing.Size(106, 21)
        Me.CBBLayer.TabIndex = 16
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label12.Location = New System.Drawing.Point(13, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(28, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Layer"
        '
        'CBBLinetypeCoSo
        '
        Me.CBBLinetypeCoSo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBLinetypeCoSo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBLinetypeCoSo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBLinetypeCoSo.FormattingEnabled = True
        Me.CBBLinetypeCoSo.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red", "Wheat", "Yellow"})
        Me.CBBLinetypeCoSo.Location = New System.Drawing.Point(91, 44)
        Me.CBBLinetypeCoSo.Name = "CBBLinetypeCoSo"
        Me.CBBLinetypeCoSo.Size = New System.Drawing.Size(106, 21)
        Me.CBBLinetypeCoSo.TabIndex = 12
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label34.Location = New System.Drawing.Point(12, 19)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(24, 13)
        Me.Label34.TabIndex = 11
        Me.Label34.Text = "Kiểu"
        '
        'CBBKieuNET
        '
        Me.CBBKieuNET.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBKieuNET.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBKieuNET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBKieuNET.FormattingEnabled = True
        Me.CBBKieuNET.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red", "Wheat", "Yellow"})
        Me.CBBKieuNET.Location = New System.Drawing.Point(91, 17)
        Me.CBBKieuNET.Name = "CBBKieuNET"
        Me.CBBKieuNET.Size = New System.Drawing.Size(106, 21)
        Me.CBBKieuNET.TabIndex = 10
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.RadOpt_NizaTwo)
        Me.GroupBox9.Controls.Add(Me.RadOpt_NiZaThree)
        Me.GroupBox9.Controls.Add(Me.RadOpt_NiZaOne)
        Me.GroupBox9.Controls.Add(Me.Label35)
        Me.GroupBox9.Controls.Add(Me.TXTNhanHSDanhDau)
        Me.GroupBox9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox9.Location = New System.Drawing.Point(3, 246)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(221, 84)
        Me.GroupBox9.TabIndex = 2
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Danh dấu điểm đỉnh"
        '
        'RadOpt_NizaTwo
        '
        Me.RadOpt_NizaTwo.AutoSize = True
        Me.RadOpt_NizaTwo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadOpt_NizaTwo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadOpt_NizaTwo.Location = New System.Drawing.Point(12, 62)
        Me.RadOpt_NizaTwo.Name = "RadOpt_NizaTwo"
        Me.RadOpt_NizaTwo.Size = New System.Drawing.Size(44, 17)
        Me.RadOpt_NizaTwo.TabIndex = 16
        Me.RadOpt_NizaTwo.Text = "NZ-2"
        Me.RadOpt_NizaTwo.UseVisualStyleBackColor = True
        '
        'RadOpt_NiZaThree
        '
        Me.RadOpt_NiZaThree.AutoSize = True
        Me.RadOpt_NiZaThree.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadOpt_NiZaThree.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadOpt_NiZaThree.Location = New System.Drawing.Point(12, 40)
        Me.RadOpt_NiZaThree.Name = "RadOpt_NiZaThree"
        Me.RadOpt_NiZaThree.Size = New System.Drawing.Size(48, 17)
        Me.RadOpt_NiZaThree.TabIndex = 15
        Me.RadOpt_NiZaThree.Text = "NZ-3"
        Me.RadOpt_NiZaThree.UseVisualStyleBackColor = True
        '
        'RadOpt_NiZaOne
        '
        Me.RadOpt_NiZaOne.AutoSize = True
        Me.RadOpt_NiZaOne.Checked = True
        Me.RadOpt_NiZaOne.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadOpt_NiZaOne.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RadOpt_NiZaOne.Location = New System.Drawing.Point(12, 20)
        Me.RadOpt_NiZaOne.Name = "RadOpt_NiZaOne"
        Me.RadOpt_NiZaOne.Size = New System.Drawing.Size(50, 17)
        Me.RadOpt_NiZaOne.TabIndex = 14
        Me.RadOpt_NiZaOne.TabStop = True
        Me.RadOpt_NiZaOne.Text = "Yellow"
        Me.RadOpt_NiZaOne.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label35.Location = New System.Drawing.Point(101, 44)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(30, 13)
        Me.Label35.TabIndex = 13
        Me.Label35.Text = "Nhãn"
        '
        'TXTNhanHSDanhDau
        '
        Me.TXTNhanHSDanhDau.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTNhanHSDanhDau.Location = New System.Drawing.Point(137, 41)
        Me.TXTNhanHSDanhDau.Name = "TXTNhanHSDanhDau"
        Me.TXTNhanHSDanhDau.Size = New System.Drawing.Size(78, 20)
        Me.TXTNhanHSDanhDau.TabIndex = 12
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label50)
        Me.GroupBox8.Controls.Add(Me.TXTLinetypeScale)
        Me.GroupBox8.Controls.Add(Me.Label51)
        Me.GroupBox8.Controls.Add(Me.TXTChieuDaiNET)
        Me.GroupBox8.Controls.Add(Me.Label52)
        Me.GroupBox8.Controls.Add(Me.CBBNetColor)
        Me.GroupBox8.Controls.Add(Me.Label53)
        Me.GroupBox8.Controls.Add(Me.CBBNetLineweight)
        Me.GroupBox8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox8.Location = New System.Drawing.Point(3, 100)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(222, 139)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Đường nét và kích thước"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label50.Location = New System.Drawing.Point(8, 114)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(121, 13)
        Me.Label50.TabIndex = 13
        Me.Label50.Text = "Đại lượng đền bù hiển thị"
        '
        'TXTLinetypeScale
        '
        Me.TXTLinetypeScale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTLinetypeScale.Location = New System.Drawing.Point(164, 113)
        Me.TXTLinetypeScale.Name = "TXTLinetypeScale"
        Me.TXTLinetypeScale.Size = New System.Drawing.Size(51, 20)
        Me.TXTLinetypeScale.TabIndex = 12
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label51.Location = New System.Drawing.Point(8, 87)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(89, 13)
        Me.Label51.TabIndex = 11
        Me.Label51.Text = "Chiều dài đường"
        '
        'TXTChieuDaiNET
        '
        Me.TXTChieuDaiNET.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTChieuDaiNET.Location = New System.Drawing.Point(164, 86)
        Me.TXTChieuDaiNET.Name = "TXTChieuDaiNET"
        Me.TXTChieuDaiNET.Size = New System.Drawing.Size(51, 20)
        Me.TXTChieuDaiNET.TabIndex = 10
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label52.Location = New System.Drawing.Point(9, 62)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(61, 13)
        Me.Label52.TabIndex = 7
        Me.Label52.Text = "Màu đường"
        '
        'CBBNetColor
        '
        Me.CBBNetColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBNetColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBNetColor.FormattingEnabled = True
        Me.CBBNetColor.Location = New System.Drawing.Point(82, 59)
        Me.CBBNetColor.Name = "CBBNetColor"
        Me.CBBNetColor.Size = New System.Drawing.Size(134, 21)
        Me.CBBNetColor.TabIndex = 6
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label53.Location = New System.Drawing.Point(9, 35)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(34, 13)
        Me.Label53.TabIndex = 5
        Me.Label53.Text = "Chung"
        '
        'CBBNetLineweight
        '
        Me.CBBNetLineweight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBNetLineweight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBNetLineweight.FormattingEnabled = True
        Me.CBBNetLineweight.Location = New System.Drawing.Point(82, 32)
        Me.CBBNetLineweight.Name = "CBBNetLineweight"
        Me.CBBNetLineweight.Size = New System.Drawing.Size(134, 21)
        Me.CBBNetLineweight.TabIndex = 4
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label54)
        Me.GroupBox7.Controls.Add(Me.CBBBotudanhdauColor)
        Me.GroupBox7.Controls.Add(Me.Label55)
        Me.GroupBox7.Controls.Add(Me.CBBDiemdirColor)
        Me.GroupBox7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(3, 11)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(223, 83)
        Me.GroupBox7.TabIndex = 0
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Đỉnh"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label54.Location = New System.Drawing.Point(9, 56)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(61, 13)
        Me.Label54.TabIndex = 3
        Me.Label54.Text = "Màu đường"
        '
        'CBBBotudanhdauColor
        '
        Me.CBBBotudanhdauColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBBotudanhdauColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBBotudanhdauColor.FormattingEnabled = True
        Me.CBBBotudanhdauColor.Location = New System.Drawing.Point(82, 54)
        Me.CBBBotudanhdauColor.Name = "CBBBotudanhdauColor"
        Me.CBBBotudanhdauColor.Size = New System.Drawing.Size(135, 21)
        Me.CBBBotudanhdauColor.TabIndex = 2
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label55.Location = New System.Drawing.Point(9, 29)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(34, 13)
        Me.Label55.TabIndex = 1
        Me.Label55.Text = "Chung"
        '
        'CBBDiemdirColor
        '
        Me.CBBDiemdirColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBDiemdirColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBDiemdirColor.FormattingEnabled = True
        Me.CBBDiemdirColor.Location = New System.Drawing.Point(82, 27)
        Me.CBBDiemdirColor.Name = "CBBDiemdirColor"
        Me.CBBDiemdirColor.Size = New System.Drawing.Size(135, 21)
        Me.CBBDiemdirColor.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage3.Controls.Add(Me.GroupBox12)
        Me.TabPage3.Controls.Add(Me.GroupBox11)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(459, 333)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Tuỳ chọn IFC"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label66)
        Me.GroupBox12.Controls.Add(Me.TXTKhoangCach_BangDuLieu)
        Me.GroupBox12.Controls.Add(Me.Label68)
        Me.GroupBox12.Controls.Add(Me.CBBBangDuLieuColor)
        Me.GroupBox12.Controls.Add(Me.Label65)
        Me.GroupBox12.Controls.Add(Me.CBBGTXTcolor)
        Me.GroupBox12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox12.Location = New System.Drawing.Point(15, 159)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(210, 171)
        Me.GroupBox12.TabIndex = 3
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Gắn thẻ xuất"
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label66.Location = New System.Drawing.Point(10, 92)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(96, 13)
        Me.Label66.TabIndex = 9
        Me.Label66.Text = "Khoảng cách bảng"
        '
        'TXTKhoangCach_BangDuLieu
        '
        Me.TXTKhoangCach_BangDuLieu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTKhoangCach_BangDuLieu.Location = New System.Drawing.Point(137, 89)
        Me.TXTKhoangCach_BangDuLieu.Name = "TXTKhoangCach_BangDuLieu"
        Me.TXTKhoangCach_BangDuLieu.Size = New System.Drawing.Size(57, 20)
        Me.TXTKhoangCach_BangDuLieu.TabIndex = 8
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label68.Location = New System.Drawing.Point(10, 61)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(50, 13)
        Me.Label68.TabIndex = 7
        Me.Label68.Text = "Màu đỉnh"
        '
        'CBBBangDuLieuColor
        '
        Me.CBBBangDuLieuColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBBangDuLieuColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBBangDuLieuColor.FormattingEnabled = True
        Me.CBBBangDuLieuColor.Items.AddRange(New Object() {"Blue", "Cyan"})
        Me.CBBBangDuLieuColor.Location = New System.Drawing.Point(89, 59)
        Me.CBBBangDuLieuColor.Name = "CBBBangDuLieuColor"
        Me.CBBBangDuLieuColor.Size = New System.Drawing.Size(106, 21)
        Me.CBBBangDuLieuColor.TabIndex = 6
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label65.Location = New System.Drawing.Point(9, 34)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(45, 13)
        Me.Label65.TabIndex = 5
        Me.Label65.Text = "Màu"
        '
        'CBBGTXTcolor
        '
        Me.CBBGTXTcolor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBGTXTcolor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBGTXTcolor.FormattingEnabled = True
        Me.CBBGTXTcolor.Items.AddRange(New Object() {"", ""})
        Me.CBBGTXTcolor.Location = New System.Drawing.Point(88, 32)
        Me.CBBGTXTcolor.Name = "CBBGTXTcolor"
        Me.CBBGTXTcolor.Size = New System.Drawing.Size(106, 21)
        Me.CBBGTXTcolor.TabIndex = 4
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label56)
        Me.GroupBox11.Controls.Add(Me.TXTKHOANGCACH_TOADO)
        Me.GroupBox11.Controls.Add(Me.Label59)
        Me.GroupBox11.Controls.Add(Me.CBBBotuTOADOColor)
        Me.GroupBox11.Controls.Add(Me.Label58)
        Me.GroupBox11.Controls.Add(Me.CBBTOADOColor)
        Me.GroupBox11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.GroupBox11.Location = New System.Drawing.Point(15, 14)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(210, 139)
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Chú vẽ điểm và tọa độ"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label56.Location = New System.Drawing.Point(10, 92)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(63, 13)
        Me.Label56.TabIndex = 9
        Me.Label56.Text = "Khoảng cách gắn thẻ"
        '
        'TXTKHOANGCACH_TOADO
        '
        Me.TXTKHOANGCACH_TOADO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.TXTKHOANGCACH_TOADO.Location = New System.Drawing.Point(137, 89)
        Me.TXTKHOANGCACH_TOADO.Name = "TXTKHOANGCACH_TOADO"
        Me.TXTKHOANGCACH_TOADO.Size = New System.Drawing.Size(57, 20)
        Me.TXTKHOANGCACH_TOADO.TabIndex = 8
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label59.Location = New System.Drawing.Point(10, 61)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(57, 13)
        Me.Label59.TabIndex = 7
        Me.Label59.Text = "Màu đỉnh"
        '
        'CBBBotuTOADOColor
        '
        Me.CBBBotuTOADOColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.CBBBotuTOADOColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBBotuTOADOColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBBotuTOADOColor.FormattingEnabled = True
        Me.CBBBotuTOADOColor.Location = New System.Drawing.Point(89, 59)
        Me.CBBBotuTOADOColor.Name = "CBBBotuTOADOColor"
        Me.CBBBotuTOADOColor.Size = New System.Drawing.Size(106, 21)
        Me.CBBBotuTOADOColor.TabIndex = 6
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.Label58.Location = New System.Drawing.Point(9, 34)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(55, 13)
        Me.Label58.TabIndex = 5
        Me.Label58.Text = "Màu"
        '
        'CBBTOADOColor
        '
        Me.CBBTOADOColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBTOADOColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.CBBTOADOColor.FormattingEnabled = True
        Me.CBBTOADOColor.Location = New System.Drawing.Point(88, 32)
        Me.CBBTOADOColor.Name = "CBBTOADOColor"
        Me.CBBTOADOColor.Size = New System.Drawing.Size(106, 21)
        Me.CBBTOADOColor.TabIndex = 4
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage4.Controls.Add(Me.Label69)
        Me.TabPage4.Controls.Add(Me.TXTKHOANGCACH_STT)
        Me.TabPage4.Controls.Add(Me.GroupBox17)
        Me.TabPage4.Controls.Add(Me.GroupBox16)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(459, 333)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Cấu hình lớp"
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(281, 249)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(74, 13)
        Me.Label69.TabIndex = 20
        Me.Label69.Text = "Tỉ lệ font bảng"
        '
        'TXTKHOANGCACH_STT
        '
        Me.TXTKHOANGCACH_STT.Location = New System.Drawing.Point(389, 246)
        Me.TXTKHOANGCACH_STT.Name = "TXTKHOANGCACH_STT"
        Me.TXTKHOANGCACH_STT.Size = New System.Drawing.Size(57, 20)
        Me.TXTKHOANGCACH_STT.TabIndex = 19
        Me.TXTKHOANGCACH_STT.Text = ""
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.CheckBox3)
        Me.GroupBox17.Controls.Add(Me.Label70)
        Me.GroupBox17.Controls.Add(Me.CBBLayerSTTCDID_COT)
        Me.GroupBox17.Controls.Add(Me.Label71)
        Me.GroupBox17.Controls.Add(Me.CBBMauchuvadinhToado)
        Me.GroupBox17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox17.Location = New System.Drawing.Point(10, 232)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(210, 98)
        Me.GroupBox17.TabIndex = 4
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Chú vẽ điểm và tọa độ"
        Me.GroupBox17.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CheckBox3.Location = New System.Drawing.Point(13, 72)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(122, 17)
        Me.CheckBox3.TabIndex = 10
        Me.CheckBox3.Text = "Loại bỏ đỉnh trùng"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(10, 48)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(53, 13)
        Me.Label70.TabIndex = 7
        Me.Label70.Text = "Màu đỉnh"
        '
        'CBBLayerSTTCDID_COT
        '
        Me.CBBLayerSTTCDID_COT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBLayerSTTCDID_COT.FormattingEnabled = True
        Me.CBBLayerSTTCDID_COT.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red", "Wheat", "Yellow", "", ""})
        Me.CBBLayerSTTCDID_COT.Location = New System.Drawing.Point(89, 46)
        Me.CBBLayerSTTCDID_COT.Name = "CBBLayerSTTCDID_COT"
        Me.CBBLayerSTTCDID_COT.Size = New System.Drawing.Size(106, 21)
        Me.CBBLayerSTTCDID_COT.TabIndex = 6
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(9, 21)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(61, 13)
        Me.Label71.TabIndex = 5
        Me.Label71.Text = "Bo tu đỉnh"
        '
        'CBBMauchuvadinhToado
        '
        Me.CBBMauchuvadinhToado.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBMauchuvadinhToado.FormattingEnabled = True
        Me.CBBMauchuvadinhToado.Items.AddRange(New Object() {"Uniform", "Specific", "By layer", ""})
        Me.CBBMauchuvadinhToado.Location = New System.Drawing.Point(88, 19)
        Me.CBBMauchuvadinhToado.Name = "CBBMauchuvadinhToado"
        Me.CBBMauchuvadinhToado.Size = New System.Drawing.Size(106, 21)
        Me.CBBMauchuvadinhToado.TabIndex = 4
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.CheckBox2)
        Me.GroupBox16.Controls.Add(Me.Label72)
        Me.GroupBox16.Controls.Add(Me.KhoangCachChuva_Cot_Text)
        Me.GroupBox16.Controls.Add(Me.Label73)
        Me.GroupBox16.Controls.Add(Me.TestDo_Chieucao_Chuva)
        Me.GroupBox16.Controls.Add(Me.Label74)
        Me.GroupBox16.Controls.Add(Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot)
        Me.GroupBox16.Controls.Add(Me.Label75)
        Me.GroupBox16.Controls.Add(Me.CBBMauTextCot)
        Me.GroupBox16.Controls.Add(Me.Label76)
        Me.GroupBox16.Controls.Add(Me.TestDo_KhoangHchuva)
        Me.GroupBox16.Controls.Add(Me.Label77)
        Me.GroupBox16.Controls.Add(Me.CBBMauChuoiToaDoCot)
        Me.GroupBox16.Controls.Add(Me.Label78)
        Me.GroupBox16.Controls.Add(Me.CBBMauDiemCOT)
        Me.GroupBox16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox16.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(210, 215)
        Me.GroupBox16.TabIndex = 3
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Chú vẽ điểm và tọa độ"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(12, 195)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(125, 17)
        Me.CheckBox2.TabIndex = 19
        Me.CheckBox2.Text = "Loại bỏ đỉnh trùng"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(11, 172)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(102, 13)
        Me.Label72.TabIndex = 18
        Me.Label72.Text = "Khoảng cách gắn thẻ"
        '
        'KhoangCachChuva_Cot_Text
        '
        Me.KhoangCachChuva_Cot_Text.Location = New System.Drawing.Point(146, 169)
        Me.KhoangCachChuva_Cot_Text.Name = "KhoangCachChuva_Cot_Text"
        Me.KhoangCachChuva_Cot_Text.Size = New System.Drawing.Size(49, 20)
        Me.KhoangCachChuva_Cot_Text.TabIndex = 17
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(11, 148)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(36, 13)
        Me.Label73.TabIndex = 16
        Me.Label73.Text = "Chiều"
        '
        'TestDo_Chieucao_Chuva
        '
        Me.TestDo_Chieucao_Chuva.Location = New System.Drawing.Point(119, 145)
        Me.TestDo_Chieucao_Chuva.Name = "TestDo_Chieucao_Chuva"
        Me.TestDo_Chieucao_Chuva.Size = New System.Drawing.Size(76, 20)
        Me.TestDo_Chieucao_Chuva.TabIndex = 15
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(10, 123)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(36, 13)
        Me.Label74.TabIndex = 14
        Me.Label74.Text = "Màu"
        '
        'TestDO_KhoangCach_Ngang_Chuva_Cho_Cot
        '
        Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot.Location = New System.Drawing.Point(119, 120)
        Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot.Name = "TestDO_KhoangCach_Ngang_Chuva_Cho_Cot"
        Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot.Size = New System.Drawing.Size(76, 20)
        Me.TestDO_KhoangCach_Ngang_Chuva_Cho_Cot.TabIndex = 13
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(10, 71)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(95, 13)
        Me.Label75.TabIndex = 12
        Me.Label75.Text = "Khoảng cách bảng"
        '
        'CBBMauTextCot
        '
        Me.CBBMauTextCot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBMauTextCot.FormattingEnabled = True
        Me.CBBMauTextCot.Items.AddRange(New Object() {"Uniform", "Specific", "By layer"})
        Me.CBBMauTextCot.Location = New System.Drawing.Point(111, 69)
        Me.CBBMauTextCot.Name = "CBBMauTextCot"
        Me.CBBMauTextCot.Size = New System.Drawing.Size(84, 21)
        Me.CBBMauTextCot.TabIndex = 11
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(10, 98)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(57, 13)
        Me.Label76.TabIndex = 9
        Me.Label76.Text = "Màu đỉnh"
        Me.Label76.Visible = False
        '
        'TestDo_KhoangHchuva
        '
        Me.TestDo_KhoangHchuva.Location = New System.Drawing.Point(119, 95)
        Me.TestDo_KhoangHchuva.Name = "TestDo_KhoangHchuva"
        Me.TestDo_KhoangHchuva.Size = New System.Drawing.Size(76, 20)
        Me.TestDo_KhoangHchuva.TabIndex = 8
        Me.TestDo_KhoangHchuva.Visible = False
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(10, 46)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(53, 13)
        Me.Label77.TabIndex = 7
        Me.Label77.Text = "Màu đỉnh"
        '
        'CBBMauChuoiToaDoCot
        '
        Me.CBBMauChuoiToaDoCot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBMauChuoiToaDoCot.FormattingEnabled = True
        Me.CBBMauChuoiToaDoCot.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red", "Wheat", "Yellow", "", ""})
        Me.CBBMauChuoiToaDoCot.Location = New System.Drawing.Point(111, 44)
        Me.CBBMauChuoiToaDoCot.Name = "CBBMauChuoiToaDoCot"
        Me.CBBMauChuoiToaDoCot.Size = New System.Drawing.Size(84, 21)
        Me.CBBMauChuoiToaDoCot.TabIndex = 6
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(9, 21)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(61, 13)
        Me.Label78.TabIndex = 5
        Me.Label78.Text = "Bo tu đỉnh"
        '
        'CBBMauDiemCOT
        '
        Me.CBBMauDiemCOT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBMauDiemCOT.FormattingEnabled = True
        Me.CBBMauDiemCOT.Items.AddRange(New Object() {"Blue", "Cyan", "Green", "Magenda", "Red"})
        Me.CBBMauDiemCOT.Location = New System.Drawing.Point(111, 19)
        Me.CBBMauDiemCOT.Name = "CBBMauDiemCOT"
        Me.CBBMauDiemCOT.Size = New System.Drawing.Size(83, 21)
        Me.CBBMauDiemCOT.TabIndex = 4
        '
        'BTNdelete
        '
        Me.BTNdelete.Location = New System.Drawing.Point(325, 374)
        Me.BTNdelete.Name = "BTNdelete"
        Me.BTNdelete.Size = New System.Drawing.Size(74, 25)
        Me.BTNdelete.TabIndex = 1
        Me.BTNdelete.Text = "Delete"
        Me.BTNdelete.UseVisualStyleBackColor = True
        '
        'BTNUpdate
        '
        Me.BTNUpdate.Location = New System.Drawing.Point(405, 374)
        Me.BTNUpdate.Name = "BTNUpdate"
        Me.BTNUpdate.Size = New System.Drawing.Size(74, 25)
        Me.BTNUpdate.TabIndex = 2
        Me.BTNUpdate.Text = "Update"
        Me.BTNUpdate.UseVisualStyleBackColor = True
        '
        'DimentionOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(485, 405)
        Me.Controls.Add(Me.BTNUpdate)
        Me.Controls.Add(Me.BTNdelete)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DimentionOption"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "DimentionOption"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
