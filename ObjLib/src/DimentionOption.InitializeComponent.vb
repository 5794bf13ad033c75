''' <summary>
''' The dimension-style dialog's InitializeComponent (called by DimentionOption.vb's constructor). It creates the
''' controls that DimentionOption.vb and DimentionOption.Designer.vb declare, on six tabs beside a GL preview. The other
''' DimentionOption files name the same controls under other names: those names are set to the same control objects at
''' the end, and the few they name that stand for nothing the dialog shows are made but not placed.
''' </summary>
Partial Public Class DimentionOption

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl() With {.Name = "TabControl1", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(440, 400), .TabIndex = 0}
        Me.TabMain = New System.Windows.Forms.TabPage() With {.Name = "TabMain", .Text = "Dimension Styles", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabMain)
        Me.TabLines = New System.Windows.Forms.TabPage() With {.Name = "TabLines", .Text = "Lines", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabLines)
        Me.TabPageSymbols = New System.Windows.Forms.TabPage() With {.Name = "TabPageSymbols", .Text = "Symbols and Arrows", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabPageSymbols)
        Me.TabText = New System.Windows.Forms.TabPage() With {.Name = "TabText", .Text = "Text", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabText)
        Me.TabPageFit = New System.Windows.Forms.TabPage() With {.Name = "TabPageFit", .Text = "Fit", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabPageFit)
        Me.TabUnits = New System.Windows.Forms.TabPage() With {.Name = "TabUnits", .Text = "Primary Units", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.Add(Me.TabUnits)
        Me.LabelStyles = New System.Windows.Forms.Label() With {.Name = "LabelStyles", .Text = "Styles:", .Location = New System.Drawing.Point(8, 8), .AutoSize = True}
        Me.TabMain.Controls.Add(Me.LabelStyles)
        Me.ListBox1 = New System.Windows.Forms.ListBox() With {.Name = "ListBox1", .Location = New System.Drawing.Point(8, 26), .Size = New System.Drawing.Size(200, 290), .TabIndex = 0}
        Me.TabMain.Controls.Add(Me.ListBox1)
        Me.LabelCurrentDimStyle = New System.Windows.Forms.Label() With {.Name = "LabelCurrentDimStyle", .Text = "Current dimension style:", .Location = New System.Drawing.Point(216, 8), .AutoSize = True}
        Me.TabMain.Controls.Add(Me.LabelCurrentDimStyle)
        Me.LabelCurDimStyle = New System.Windows.Forms.Label() With {.Name = "LabelCurDimStyle", .Text = "", .Location = New System.Drawing.Point(216, 26), .AutoSize = True}
        Me.TabMain.Controls.Add(Me.LabelCurDimStyle)
        Me.LabelName = New System.Windows.Forms.Label() With {.Name = "LabelName", .Text = "New style name:", .Location = New System.Drawing.Point(216, 60), .AutoSize = True}
        Me.TabMain.Controls.Add(Me.LabelName)
        Me.TextBox1 = New System.Windows.Forms.TextBox() With {.Name = "TextBox1", .Location = New System.Drawing.Point(216, 78), .Size = New System.Drawing.Size(200, 20)}
        Me.TabMain.Controls.Add(Me.TextBox1)
        Me.ButtonNew = New System.Windows.Forms.Button() With {.Name = "ButtonNew", .Text = "New", .Location = New System.Drawing.Point(216, 108), .Size = New System.Drawing.Size(120, 24)}
        Me.TabMain.Controls.Add(Me.ButtonNew)
        Me.ButtonSetCurrent = New System.Windows.Forms.Button() With {.Name = "ButtonSetCurrent", .Text = "Set Current", .Location = New System.Drawing.Point(216, 138), .Size = New System.Drawing.Size(120, 24)}
        Me.TabMain.Controls.Add(Me.ButtonSetCurrent)
        Me.ButtonDelete = New System.Windows.Forms.Button() With {.Name = "ButtonDelete", .Text = "Delete", .Location = New System.Drawing.Point(216, 168), .Size = New System.Drawing.Size(120, 24)}
        Me.TabMain.Controls.Add(Me.ButtonDelete)
        Me.GroupBoxDimentionLines = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxDimentionLines", .Text = "Dimension lines", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(416, 110)}
        Me.TabLines.Controls.Add(Me.GroupBoxDimentionLines)
        Me.LabelDimentionLinesColor = New System.Windows.Forms.Label() With {.Name = "LabelDimentionLinesColor", .Text = "Color:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxDimentionLines.Controls.Add(Me.LabelDimentionLinesColor)
        Me.ComboDimLineColor = New System.Windows.Forms.ComboBox() With {.Name = "ComboDimLineColor", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxDimentionLines.Controls.Add(Me.ComboDimLineColor)
        Me.LabelDimentionLinesLineweight = New System.Windows.Forms.Label() With {.Name = "LabelDimentionLinesLineweight", .Text = "Lineweight:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.GroupBoxDimentionLines.Controls.Add(Me.LabelDimentionLinesLineweight)
        Me.ComboLineWeight = New System.Windows.Forms.ComboBox() With {.Name = "ComboLineWeight", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 47), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxDimentionLines.Controls.Add(Me.ComboLineWeight)
        Me.LabelBaselineSpacing = New System.Windows.Forms.Label() With {.Name = "LabelBaselineSpacing", .Text = "Baseline spacing:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.GroupBoxDimentionLines.Controls.Add(Me.LabelBaselineSpacing)
        Me.TextBaselineSpacing = New System.Windows.Forms.TextBox() With {.Name = "TextBaselineSpacing", .Location = New System.Drawing.Point(150, 75), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxDimentionLines.Controls.Add(Me.TextBaselineSpacing)
        Me.GroupBoxExtentionLines = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxExtentionLines", .Text = "Extension lines", .Location = New System.Drawing.Point(8, 124), .Size = New System.Drawing.Size(416, 140)}
        Me.TabLines.Controls.Add(Me.GroupBoxExtentionLines)
        Me.LabelExtentionLinesColor = New System.Windows.Forms.Label() With {.Name = "LabelExtentionLinesColor", .Text = "Color:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxExtentionLines.Controls.Add(Me.LabelExtentionLinesColor)
        Me.ComboDimExLineColor = New System.Windows.Forms.ComboBox() With {.Name = "ComboDimExLineColor", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxExtentionLines.Controls.Add(Me.ComboDimExLineColor)
        Me.LabelExtentionLinesLineWeight = New System.Windows.Forms.Label() With {.Name = "LabelExtentionLinesLineWeight", .Text = "Lineweight:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.GroupBoxExtentionLines.Controls.Add(Me.LabelExtentionLinesLineWeight)
        Me.ComboExLineWeight = New System.Windows.Forms.ComboBox() With {.Name = "ComboExLineWeight", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 47), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxExtentionLines.Controls.Add(Me.ComboExLineWeight)
        Me.LabelExtentionLinesExtent = New System.Windows.Forms.Label() With {.Name = "LabelExtentionLinesExtent", .Text = "Extend beyond dim lines:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.GroupBoxExtentionLines.Controls.Add(Me.LabelExtentionLinesExtent)
        Me.TextExtLineExtent = New System.Windows.Forms.TextBox() With {.Name = "TextExtLineExtent", .Location = New System.Drawing.Point(150, 75), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxExtentionLines.Controls.Add(Me.TextExtLineExtent)
        Me.LabelExtentionLinesOffsetFromOrigin = New System.Windows.Forms.Label() With {.Name = "LabelExtentionLinesOffsetFromOrigin", .Text = "Offset from origin:", .Location = New System.Drawing.Point(8, 106), .AutoSize = True}
        Me.GroupBoxExtentionLines.Controls.Add(Me.LabelExtentionLinesOffsetFromOrigin)
        Me.TextExtLineOffset = New System.Windows.Forms.TextBox() With {.Name = "TextExtLineOffset", .Location = New System.Drawing.Point(150, 103), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxExtentionLines.Controls.Add(Me.TextExtLineOffset)
        Me.GroupBoxArrowHeads = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxArrowHeads", .Text = "Arrowheads", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(416, 140)}
        Me.TabPageSymbols.Controls.Add(Me.GroupBoxArrowHeads)
        Me.LabelArrowHeads1 = New System.Windows.Forms.Label() With {.Name = "LabelArrowHeads1", .Text = "First:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxArrowHeads.Controls.Add(Me.LabelArrowHeads1)
        Me.ComboArrow1 = New System.Windows.Forms.ComboBox() With {.Name = "ComboArrow1", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxArrowHeads.Controls.Add(Me.ComboArrow1)
        Me.ComboArrow1.Items.AddRange(New Object() {OkunaDegerler.okunanDegerler.DotFilled, OkunaDegerler.okunanDegerler.DotOpen, OkunaDegerler.okunanDegerler.DotOpen30, OkunaDegerler.okunanDegerler.DotOriginIndicator, OkunaDegerler.okunanDegerler.DotOriginIndicator2, OkunaDegerler.okunanDegerler.DotOriginIndicator3, OkunaDegerler.okunanDegerler.CustomBlock})
        Me.LabelArrowHeads2 = New System.Windows.Forms.Label() With {.Name = "LabelArrowHeads2", .Text = "Second:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.GroupBoxArrowHeads.Controls.Add(Me.LabelArrowHeads2)
        Me.ComboArrow2 = New System.Windows.Forms.ComboBox() With {.Name = "ComboArrow2", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 47), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxArrowHeads.Controls.Add(Me.ComboArrow2)
        Me.ComboArrow2.Items.AddRange(New Object() {OkunaDegerler.okunanDegerler.DotFilled, OkunaDegerler.okunanDegerler.DotOpen, OkunaDegerler.okunanDegerler.DotOpen30, OkunaDegerler.okunanDegerler.DotOriginIndicator, OkunaDegerler.okunanDegerler.DotOriginIndicator2, OkunaDegerler.okunanDegerler.DotOriginIndicator3, OkunaDegerler.okunanDegerler.CustomBlock})
        Me.LabelArrowHeadsLeader = New System.Windows.Forms.Label() With {.Name = "LabelArrowHeadsLeader", .Text = "Leader:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.GroupBoxArrowHeads.Controls.Add(Me.LabelArrowHeadsLeader)
        Me.ComboLeader = New System.Windows.Forms.ComboBox() With {.Name = "ComboLeader", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 75), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxArrowHeads.Controls.Add(Me.ComboLeader)
        Me.ComboLeader.Items.AddRange(New Object() {OkunaDegerler.okunanDegerler.DotFilled, OkunaDegerler.okunanDegerler.DotOpen, OkunaDegerler.okunanDegerler.DotOpen30, OkunaDegerler.okunanDegerler.DotOriginIndicator, OkunaDegerler.okunanDegerler.DotOriginIndicator2, OkunaDegerler.okunanDegerler.DotOriginIndicator3, OkunaDegerler.okunanDegerler.CustomBlock})
        Me.LabelArrowHeadsArrowSize = New System.Windows.Forms.Label() With {.Name = "LabelArrowHeadsArrowSize", .Text = "Arrow size:", .Location = New System.Drawing.Point(8, 106), .AutoSize = True}
        Me.GroupBoxArrowHeads.Controls.Add(Me.LabelArrowHeadsArrowSize)
        Me.TextArrowSize = New System.Windows.Forms.TextBox() With {.Name = "TextArrowSize", .Location = New System.Drawing.Point(150, 103), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxArrowHeads.Controls.Add(Me.TextArrowSize)
        Me.GroupBoxCenterMarksForCircles = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxCenterMarksForCircles", .Text = "Center marks", .Location = New System.Drawing.Point(8, 154), .Size = New System.Drawing.Size(416, 100)}
        Me.TabPageSymbols.Controls.Add(Me.GroupBoxCenterMarksForCircles)
        Me.RadioButtonCenterMarkNone = New System.Windows.Forms.RadioButton() With {.Name = "RadioButtonCenterMarkNone", .Text = "None", .Location = New System.Drawing.Point(8, 20), .AutoSize = True}
        Me.GroupBoxCenterMarksForCircles.Controls.Add(Me.RadioButtonCenterMarkNone)
        Me.RadioButtonCenterMarkMark = New System.Windows.Forms.RadioButton() With {.Name = "RadioButtonCenterMarkMark", .Text = "Mark", .Location = New System.Drawing.Point(8, 44), .AutoSize = True}
        Me.GroupBoxCenterMarksForCircles.Controls.Add(Me.RadioButtonCenterMarkMark)
        Me.RadioButtonCenterMarkLine = New System.Windows.Forms.RadioButton() With {.Name = "RadioButtonCenterMarkLine", .Text = "Line", .Location = New System.Drawing.Point(8, 68), .AutoSize = True}
        Me.GroupBoxCenterMarksForCircles.Controls.Add(Me.RadioButtonCenterMarkLine)
        Me.LabelCenterMarkSize = New System.Windows.Forms.Label() With {.Name = "LabelCenterMarkSize", .Text = "Size:", .Location = New System.Drawing.Point(150, 22), .AutoSize = True}
        Me.GroupBoxCenterMarksForCircles.Controls.Add(Me.LabelCenterMarkSize)
        Me.TextCenterSize = New System.Windows.Forms.TextBox() With {.Name = "TextCenterSize", .Location = New System.Drawing.Point(250, 19), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxCenterMarksForCircles.Controls.Add(Me.TextCenterSize)
        Me.GroupBoxTextAppearance = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxTextAppearance", .Text = "Text appearance", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(416, 110)}
        Me.TabText.Controls.Add(Me.GroupBoxTextAppearance)
        Me.LabelTextTextStyle = New System.Windows.Forms.Label() With {.Name = "LabelTextTextStyle", .Text = "Text style:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxTextAppearance.Controls.Add(Me.LabelTextTextStyle)
        Me.ComboTextStyle = New System.Windows.Forms.ComboBox() With {.Name = "ComboTextStyle", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxTextAppearance.Controls.Add(Me.ComboTextStyle)
        Me.LabelTextTextColor = New System.Windows.Forms.Label() With {.Name = "LabelTextTextColor", .Text = "Text color:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.GroupBoxTextAppearance.Controls.Add(Me.LabelTextTextColor)
        Me.ComboTextColor = New System.Windows.Forms.ComboBox() With {.Name = "ComboTextColor", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 47), .Size = New System.Drawing.Size(200, 21), .DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed}
        Me.GroupBoxTextAppearance.Controls.Add(Me.ComboTextColor)
        Me.LabelTextTextHeight = New System.Windows.Forms.Label() With {.Name = "LabelTextTextHeight", .Text = "Text height:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.GroupBoxTextAppearance.Controls.Add(Me.LabelTextTextHeight)
        Me.TextBoxTextHeight = New System.Windows.Forms.TextBox() With {.Name = "TextBoxTextHeight", .Location = New System.Drawing.Point(150, 75), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxTextAppearance.Controls.Add(Me.TextBoxTextHeight)
        Me.GroupBoxTextPlacement = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxTextPlacement", .Text = "Text placement", .Location = New System.Drawing.Point(8, 124), .Size = New System.Drawing.Size(416, 110)}
        Me.TabText.Controls.Add(Me.GroupBoxTextPlacement)
        Me.GroupBoxTextPlacementVertical = New System.Windows.Forms.Label() With {.Name = "GroupBoxTextPlacementVertical", .Text = "Vertical:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxTextPlacement.Controls.Add(Me.GroupBoxTextPlacementVertical)
        Me.ComboTextVertical = New System.Windows.Forms.ComboBox() With {.Name = "ComboTextVertical", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxTextPlacement.Controls.Add(Me.ComboTextVertical)
        Me.ComboTextVertical.Items.AddRange(New Object() {"Centered", "Above", "Outside", "JIS", "Below"})
        Me.GroupBoxTextPlacementAligment = New System.Windows.Forms.Label() With {.Name = "GroupBoxTextPlacementAligment", .Text = "Text alignment:", .Location = New System.Drawing.Point(8, 50), .AutoSize = True}
        Me.GroupBoxTextPlacement.Controls.Add(Me.GroupBoxTextPlacementAligment)
        Me.ComboTextRotation = New System.Windows.Forms.ComboBox() With {.Name = "ComboTextRotation", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 47), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxTextPlacement.Controls.Add(Me.ComboTextRotation)
        Me.ComboTextRotation.Items.AddRange(New Object() {"Horizontal", "Aligned with dimension line"})
        Me.LabelTextPlacementOffsetFromDimline = New System.Windows.Forms.Label() With {.Name = "LabelTextPlacementOffsetFromDimline", .Text = "Offset from dim line:", .Location = New System.Drawing.Point(8, 78), .AutoSize = True}
        Me.GroupBoxTextPlacement.Controls.Add(Me.LabelTextPlacementOffsetFromDimline)
        Me.TextBoxTextOffset = New System.Windows.Forms.TextBox() With {.Name = "TextBoxTextOffset", .Location = New System.Drawing.Point(150, 75), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxTextPlacement.Controls.Add(Me.TextBoxTextOffset)
        Me.LabelOverallScale = New System.Windows.Forms.Label() With {.Name = "LabelOverallScale", .Text = "Use overall scale of:", .Location = New System.Drawing.Point(8, 12), .AutoSize = True}
        Me.TabPageFit.Controls.Add(Me.LabelOverallScale)
        Me.TextUnitOverallScale = New System.Windows.Forms.TextBox() With {.Name = "TextUnitOverallScale", .Location = New System.Drawing.Point(150, 9), .Size = New System.Drawing.Size(80, 20)}
        Me.TabPageFit.Controls.Add(Me.TextUnitOverallScale)
        Me.GroupBoxUnitTextAppearance = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxUnitTextAppearance", .Text = "Linear dimensions", .Location = New System.Drawing.Point(8, 8), .Size = New System.Drawing.Size(416, 230)}
        Me.TabUnits.Controls.Add(Me.GroupBoxUnitTextAppearance)
        Me.LabelUnitUnitFormat = New System.Windows.Forms.Label() With {.Name = "LabelUnitUnitFormat", .Text = "Unit format:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitUnitFormat)
        Me.TextUnitFormat = New System.Windows.Forms.ComboBox() With {.Name = "TextUnitFormat", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitFormat)
        Me.TextUnitFormat.Items.AddRange(New Object() {"Scientific", "Decimal", "Engineering", "Architectural", "Fractional", "Windows Desktop"})
        Me.LabelUnitPrecision = New System.Windows.Forms.Label() With {.Name = "LabelUnitPrecision", .Text = "Precision:", .Location = New System.Drawing.Point(8, 48), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitPrecision)
        Me.TextUnitPrecision = New System.Windows.Forms.ComboBox() With {.Name = "TextUnitPrecision", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 45), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitPrecision)
        Me.TextUnitPrecision.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.LabelUnitDecimalSeperator = New System.Windows.Forms.Label() With {.Name = "LabelUnitDecimalSeperator", .Text = "Decimal separator:", .Location = New System.Drawing.Point(8, 74), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitDecimalSeperator)
        Me.ComboUnitDecimalSep = New System.Windows.Forms.ComboBox() With {.Name = "ComboUnitDecimalSep", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 71), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.ComboUnitDecimalSep)
        Me.ComboUnitDecimalSep.Items.AddRange(New Object() {OkunaDegerler.okunanDegerler.Period, OkunaDegerler.okunanDegerler.Comma, OkunaDegerler.okunanDegerler.Space})
        Me.LabelUnitRoundOff = New System.Windows.Forms.Label() With {.Name = "LabelUnitRoundOff", .Text = "Round off:", .Location = New System.Drawing.Point(8, 100), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitRoundOff)
        Me.TextUnitRoundOff = New System.Windows.Forms.TextBox() With {.Name = "TextUnitRoundOff", .Location = New System.Drawing.Point(150, 97), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitRoundOff)
        Me.LabelUnitPrefix = New System.Windows.Forms.Label() With {.Name = "LabelUnitPrefix", .Text = "Prefix:", .Location = New System.Drawing.Point(8, 126), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitPrefix)
        Me.TextUnitPrefix = New System.Windows.Forms.TextBox() With {.Name = "TextUnitPrefix", .Location = New System.Drawing.Point(150, 123), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitPrefix)
        Me.LabelUnitSuffix = New System.Windows.Forms.Label() With {.Name = "LabelUnitSuffix", .Text = "Suffix:", .Location = New System.Drawing.Point(8, 152), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitSuffix)
        Me.TextUnitSuffix = New System.Windows.Forms.TextBox() With {.Name = "TextUnitSuffix", .Location = New System.Drawing.Point(150, 149), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitSuffix)
        Me.LabelUnitMeasurementScale = New System.Windows.Forms.Label() With {.Name = "LabelUnitMeasurementScale", .Text = "Scale factor:", .Location = New System.Drawing.Point(8, 178), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.LabelUnitMeasurementScale)
        Me.TextUnitMeasurementScale = New System.Windows.Forms.TextBox() With {.Name = "TextUnitMeasurementScale", .Location = New System.Drawing.Point(150, 175), .Size = New System.Drawing.Size(80, 20)}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.TextUnitMeasurementScale)
        Me.CheckBoxTextSupress = New System.Windows.Forms.CheckBox() With {.Name = "CheckBoxTextSupress", .Text = "Suppress leading zeros", .Location = New System.Drawing.Point(8, 204), .AutoSize = True}
        Me.GroupBoxUnitTextAppearance.Controls.Add(Me.CheckBoxTextSupress)
        Me.GroupBoxAngularDimention = New System.Windows.Forms.GroupBox() With {.Name = "GroupBoxAngularDimention", .Text = "Angular dimensions", .Location = New System.Drawing.Point(8, 244), .Size = New System.Drawing.Size(416, 100)}
        Me.TabUnits.Controls.Add(Me.GroupBoxAngularDimention)
        Me.LabelAngularUnitFormat = New System.Windows.Forms.Label() With {.Name = "LabelAngularUnitFormat", .Text = "Units format:", .Location = New System.Drawing.Point(8, 22), .AutoSize = True}
        Me.GroupBoxAngularDimention.Controls.Add(Me.LabelAngularUnitFormat)
        Me.ComboAngularUnit = New System.Windows.Forms.ComboBox() With {.Name = "ComboAngularUnit", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 19), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxAngularDimention.Controls.Add(Me.ComboAngularUnit)
        Me.ComboAngularUnit.Items.AddRange(New Object() {"Decimal Degrees", "Degrees Minutes Seconds", "Gradians", "Radians", "Surveyor's units"})
        Me.LabelAngularPrecision = New System.Windows.Forms.Label() With {.Name = "LabelAngularPrecision", .Text = "Precision:", .Location = New System.Drawing.Point(8, 48), .AutoSize = True}
        Me.GroupBoxAngularDimention.Controls.Add(Me.LabelAngularPrecision)
        Me.ComboAngularPrecision = New System.Windows.Forms.ComboBox() With {.Name = "ComboAngularPrecision", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(150, 45), .Size = New System.Drawing.Size(200, 21)}
        Me.GroupBoxAngularDimention.Controls.Add(Me.ComboAngularPrecision)
        Me.ComboAngularPrecision.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0000000", "0.00000000"})
        Me.CheckBoxAngularSupress = New System.Windows.Forms.CheckBox() With {.Name = "CheckBoxAngularSupress", .Text = "Suppress leading zeros", .Location = New System.Drawing.Point(8, 74), .AutoSize = True}
        Me.GroupBoxAngularDimention.Controls.Add(Me.CheckBoxAngularSupress)
        Me.LabelPreview = New System.Windows.Forms.Label() With {.Name = "LabelPreview", .Text = "Preview:", .Location = New System.Drawing.Point(460, 12), .AutoSize = True}
        Me.SimpleOpenGlControl1 = New OpenTK.GLControl() With {.Name = "SimpleOpenGlControl1", .BackColor = System.Drawing.Color.Black, .Location = New System.Drawing.Point(460, 32), .Size = New System.Drawing.Size(228, 200)}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(532, 388), .Size = New System.Drawing.Size(75, 24), .TabIndex = 1}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(613, 388), .Size = New System.Drawing.Size(75, 24), .TabIndex = 2, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.ComboDimensionStyleList = New System.Windows.Forms.ComboBox() With {.Name = "ComboDimensionStyleList"}
        Me.ComboDimLineWeight = New System.Windows.Forms.ComboBox() With {.Name = "ComboDimLineWeight"}
        Me.ComboExtLineWeight = New System.Windows.Forms.ComboBox() With {.Name = "ComboExtLineWeight"}
        Me.StyleNameTextBox = New System.Windows.Forms.TextBox() With {.Name = "StyleNameTextBox"}
        Me.LabelDimLineExtend = New System.Windows.Forms.Label() With {.Name = "LabelDimLineExtend"}
        Me.LabelDimLineSuppress = New System.Windows.Forms.Label() With {.Name = "LabelDimLineSuppress"}
        Me.CheckBoxDimLineSuppress1 = New System.Windows.Forms.CheckBox() With {.Name = "CheckBoxDimLineSuppress1"}
        Me.LabelExtLineSuppress = New System.Windows.Forms.Label() With {.Name = "LabelExtLineSuppress"}
        Me.CheckBoxExtLineSuppress1 = New System.Windows.Forms.CheckBox() With {.Name = "CheckBoxExtLineSuppress1"}
        Me.CheckBoxExtLineSuppress2 = New System.Windows.Forms.CheckBox() With {.Name = "CheckBoxExtLineSuppress2"}
        Me.TabPageLines = Me.TabLines
        Me.TabPageText = Me.TabText
        Me.TabPagePrimaryUnits = Me.TabUnits
        Me.DimStyleListBox = Me.ListBox1
        Me.DimensionStyleSelectCombo = Me.ListBox1
        Me.ComboBox3 = Me.ListBox1
        Me.GroupBoxDimensionLines = Me.GroupBoxDimentionLines
        Me.LabelDimLineColor = Me.LabelDimentionLinesColor
        Me.DimLineColorComboBox = Me.ComboDimLineColor
        Me.DimLineColor = Me.ComboDimLineColor
        Me.LabelDimLineWeight = Me.LabelDimentionLinesLineweight
        Me.DimLineWeightComboBox = Me.ComboLineWeight
        Me.DecimalNumericUpDownDimLineLineweight = Me.ComboLineWeight
        Me.GroupBoxExtensionLines = Me.GroupBoxExtentionLines
        Me.LabelExtLineColor = Me.LabelExtentionLinesColor
        Me.ExtLineColorComboBox = Me.ComboDimExLineColor
        Me.ExtLineColor = Me.ComboDimExLineColor
        Me.ComboExtLineColor = Me.ComboDimExLineColor
        Me.LabelExtLineWeight = Me.LabelExtentionLinesLineWeight
        Me.ExtLineWeightComboBox = Me.ComboExLineWeight
        Me.ExtLineWeight = Me.ComboExLineWeight
        Me.LabelExtLineOffset = Me.LabelExtentionLinesOffsetFromOrigin
        Me.ExtLineOffsetTextBox = Me.TextExtLineOffset
        Me.TextBoxExtOffset = Me.TextExtLineOffset
        Me.ExtLineExtendTextBox = Me.TextExtLineExtent
        Me.TextBoxExtBeyond = Me.TextExtLineExtent
        Me.LabelArrowFirst = Me.LabelArrowHeads1
        Me.DimArrow1ComboBox = Me.ComboArrow1
        Me.ArrowComboBoxA1 = Me.ComboArrow1
        Me.LabelArrowSecond = Me.LabelArrowHeads2
        Me.DimArrow2ComboBox = Me.ComboArrow2
        Me.ArrowComboBoxA2 = Me.ComboArrow2
        Me.LabelArrowLeader = Me.LabelArrowHeadsLeader
        Me.LeaderArrowComboBox = Me.ComboLeader
        Me.ArrowHeadCombo = Me.ComboLeader
        Me.LabelArrowSize = Me.LabelArrowHeadsArrowSize
        Me.ArrowSizeTextBox = Me.TextArrowSize
        Me.TextBoxArrowSize = Me.TextArrowSize
        Me.GroupBoxCenterMarks = Me.GroupBoxCenterMarksForCircles
        Me.MarkerType0RadioButton = Me.RadioButtonCenterMarkNone
        Me.MarkerType1RadioButton = Me.RadioButtonCenterMarkMark
        Me.MarkerType2RadioButton = Me.RadioButtonCenterMarkLine
        Me.CenterMarkSizeTextBox = Me.TextCenterSize
        Me.TextBoxCenterMarkSize = Me.TextCenterSize
        Me.TextStyleComboBox = Me.ComboTextStyle
        Me.ComboBoxTextStyle = Me.ComboTextStyle
        Me.TextColorComboBox = Me.ComboTextColor
        Me.TextColor = Me.ComboTextColor
        Me.TextHeightTextBox = Me.TextBoxTextHeight
        Me.TextBoxDimTextHeight = Me.TextBoxTextHeight
        Me.LabelTextVertical = Me.GroupBoxTextPlacementVertical
        Me.TextVerticalComboBox = Me.ComboTextVertical
        Me.DimTextAliginHor = Me.ComboTextVertical
        Me.LabelTextHorizontal = Me.GroupBoxTextPlacementAligment
        Me.TextAlignmentComboBox = Me.ComboTextRotation
        Me.DimTextAliginVert = Me.ComboTextRotation
        Me.LabelTextOffset = Me.LabelTextPlacementOffsetFromDimline
        Me.TextOffsetTextBox = Me.TextBoxTextOffset
        Me.TextBoxDimTextOffset = Me.TextBoxTextOffset
        Me.ScaleOverallTextBox = Me.TextUnitOverallScale
        Me.TextBoxScaleOveral = Me.TextUnitOverallScale
        Me.LengthUnitsComboBox = Me.TextUnitFormat
        Me.MesafeBirimBox = Me.TextUnitFormat
        Me.LengthPrecisionComboBox = Me.TextUnitPrecision
        Me.MesafehassasiyetBox = Me.TextUnitPrecision
        Me.DecimalSeparatorComboBox = Me.ComboUnitDecimalSep
        Me.DecimalSeparatorBox = Me.ComboUnitDecimalSep
        Me.RoundoffTextBox = Me.TextUnitRoundOff
        Me.PrefixTextBox = Me.TextUnitPrefix
        Me.SuffixTextBox = Me.TextUnitSuffix
        Me.ScaleLinearTextBox = Me.TextUnitMeasurementScale
        Me.TextBoxScaleLinear = Me.TextUnitMeasurementScale
        Me.AngularUnitsComboBox = Me.ComboAngularUnit
        Me.AngularPrecisionComboBox = Me.ComboAngularPrecision
        Me.PreviewGlControl = Me.SimpleOpenGlControl1
        Me.GLControlPreview = Me.SimpleOpenGlControl1
        AddHandler Me.ComboDimLineColor.DrawItem, AddressOf ComboBox1_DrawItem
        AddHandler Me.ComboDimExLineColor.DrawItem, AddressOf ComboBox1_DrawItem
        AddHandler Me.ComboTextColor.DrawItem, AddressOf ComboBox1_DrawItem
        AddHandler Me.ComboArrow1.DrawItem, AddressOf MesafeCizgiCombo_DrawItem
        AddHandler Me.ComboArrow2.DrawItem, AddressOf ExtEndArrowsHead_DrawItem
        AddHandler Me.ComboLeader.DrawItem, AddressOf ArrowHeadCombo_DrawItem
        AddHandler Me.ComboLineWeight.DrawItem, AddressOf DimLineWeightComboBox_DrawItem
        AddHandler Me.ComboExLineWeight.DrawItem, AddressOf ExtLineWeightComboBox_DrawItem
        AddHandler Me.ComboDimLineColor.SelectedIndexChanged, AddressOf DimLineColor_SelectedIndexChanged
        AddHandler Me.ComboDimExLineColor.SelectedIndexChanged, AddressOf ExtLineColor_SelectedIndexChanged
        AddHandler Me.ComboTextColor.SelectedIndexChanged, AddressOf TextColor_SelectedIndexChanged
        AddHandler Me.ComboLineWeight.SelectedIndexChanged, AddressOf DecimalNumericUpDownDimLineLineweight_SelectedIndexChanged
        AddHandler Me.ComboExLineWeight.SelectedIndexChanged, AddressOf ExtLineWeight_SelectedIndexChanged
        AddHandler Me.ComboTextStyle.SelectedIndexChanged, AddressOf ComboBoxTextStyle_SelectedIndexChanged
        AddHandler Me.ComboTextVertical.SelectedIndexChanged, AddressOf DimTextAliginHor_SelectedIndexChanged
        AddHandler Me.ComboTextRotation.SelectedIndexChanged, AddressOf DimTextAliginVert_SelectedIndexChanged
        AddHandler Me.TextBoxTextHeight.KeyPress, AddressOf LLYtextHeight_KeyPress
        AddHandler Me.TextBoxTextOffset.KeyPress, AddressOf DimTextOffsetBox_KeyPress
        AddHandler Me.TextExtLineOffset.KeyPress, AddressOf DimOffsettextBox_KeyPress
        Me.SuspendLayout()
        Me.TabControl1.SelectedIndex = 0
        '
        'DimentionOption
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 424)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.LabelPreview, Me.SimpleOpenGlControl1, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DimentionOption"
        Me.ShowInTaskbar = False
        Me.Text = "Dimension Style Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' TabPageSymbols and TabPageFit are the third and fifth of the six tabs added to TabControl1;
    ''' the Fit tab holds only the overall-scale label and its text box.
    ''' </summary>
    Friend WithEvents TabPageSymbols As System.Windows.Forms.TabPage
    Friend WithEvents TabPageFit As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Baseline spacing sits in the Dimension lines group on the Lines tab; InitializeComponent
    ''' attaches no handler or second name to TextBaselineSpacing.
    ''' </summary>
    Friend WithEvents LabelBaselineSpacing As System.Windows.Forms.Label
    Friend WithEvents TextBaselineSpacing As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The controls from here through CheckBoxExtLineSuppress2 get only a Name and are never added
    ''' to any container, so the user never sees or edits them and reading them returns control
    ''' defaults unless code sets them.
    ''' </summary>
    Friend WithEvents ComboDimensionStyleList As System.Windows.Forms.ComboBox
    Friend WithEvents ComboDimLineWeight As System.Windows.Forms.ComboBox
    Friend WithEvents ComboExtLineWeight As System.Windows.Forms.ComboBox
    Friend WithEvents StyleNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelDimLineExtend As System.Windows.Forms.Label
    Friend WithEvents LabelDimLineSuppress As System.Windows.Forms.Label
    Friend WithEvents CheckBoxDimLineSuppress1 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelExtLineSuppress As System.Windows.Forms.Label
    Friend WithEvents CheckBoxExtLineSuppress1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxExtLineSuppress2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' From here down the fields are plain Friend, not WithEvents, and each is set to a control
    ''' already held by another field, so Handles clauses cannot target them and events are wired
    ''' with AddHandler on the first fields; reassigning one of these later changes only that field.
    ''' </summary>
    Friend TabPageLines As System.Windows.Forms.TabPage
    Friend TabPageText As System.Windows.Forms.TabPage
    Friend TabPagePrimaryUnits As System.Windows.Forms.TabPage
    ''' <summary>
    ''' DimStyleListBox, DimensionStyleSelectCombo and ComboBox3 all point to ListBox1 on the
    ''' Dimension Styles tab, hence the ListBox type.
    ''' </summary>
    Friend DimStyleListBox As System.Windows.Forms.ListBox
    Friend DimensionStyleSelectCombo As System.Windows.Forms.ListBox
    Friend ComboBox3 As System.Windows.Forms.ListBox
    Friend GroupBoxDimensionLines As System.Windows.Forms.GroupBox
    Friend LabelDimLineColor As System.Windows.Forms.Label
    Friend DimLineColorComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' DimLineColor and DimLineColorComboBox are ComboDimLineColor, drawn by ComboBox1_DrawItem and
    ''' handled by DimLineColor_SelectedIndexChanged.
    ''' </summary>
    Friend DimLineColor As System.Windows.Forms.ComboBox
    Friend LabelDimLineWeight As System.Windows.Forms.Label
    Friend DimLineWeightComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' This is a ComboBox, ComboLineWeight, drawn by DimLineWeightComboBox_DrawItem.
    ''' </summary>
    Friend DecimalNumericUpDownDimLineLineweight As System.Windows.Forms.ComboBox
    Friend GroupBoxExtensionLines As System.Windows.Forms.GroupBox
    Friend LabelExtLineColor As System.Windows.Forms.Label
    Friend ExtLineColorComboBox As System.Windows.Forms.ComboBox
    Friend ExtLineColor As System.Windows.Forms.ComboBox
    Friend ComboExtLineColor As System.Windows.Forms.ComboBox
    Friend LabelExtLineWeight As System.Windows.Forms.Label
    Friend ExtLineWeightComboBox As System.Windows.Forms.ComboBox
    Friend ExtLineWeight As System.Windows.Forms.ComboBox
    Friend LabelExtLineOffset As System.Windows.Forms.Label
    ''' <summary>
    ''' Key presses in TextExtLineOffset go through DimOffsettextBox_KeyPress.
    ''' </summary>
    Friend ExtLineOffsetTextBox As System.Windows.Forms.TextBox
    Friend TextBoxExtOffset As System.Windows.Forms.TextBox
    Friend ExtLineExtendTextBox As System.Windows.Forms.TextBox
    Friend TextBoxExtBeyond As System.Windows.Forms.TextBox
    Friend LabelArrowFirst As System.Windows.Forms.Label
    ''' <summary>
    ''' The first, second and leader arrow lists each receive the same seven entries from
    ''' OkunaDegerler.okunanDegerler, but each has its own DrawItem handler.
    ''' </summary>
    Friend DimArrow1ComboBox As System.Windows.Forms.ComboBox
    Friend ArrowComboBoxA1 As System.Windows.Forms.ComboBox
    Friend LabelArrowSecond As System.Windows.Forms.Label
    Friend DimArrow2ComboBox As System.Windows.Forms.ComboBox
    Friend ArrowComboBoxA2 As System.Windows.Forms.ComboBox
    Friend LabelArrowLeader As System.Windows.Forms.Label
    Friend LeaderArrowComboBox As System.Windows.Forms.ComboBox
    Friend ArrowHeadCombo As System.Windows.Forms.ComboBox
    Friend LabelArrowSize As System.Windows.Forms.Label
    Friend ArrowSizeTextBox As System.Windows.Forms.TextBox
    Friend TextBoxArrowSize As System.Windows.Forms.TextBox
    Friend GroupBoxCenterMarks As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The digit follows item order: 0 is None, 1 is Mark, 2 is Line; sharing one GroupBox makes
    ''' them mutually exclusive.
    ''' </summary>
    Friend MarkerType0RadioButton As System.Windows.Forms.RadioButton
    Friend MarkerType1RadioButton As System.Windows.Forms.RadioButton
    Friend MarkerType2RadioButton As System.Windows.Forms.RadioButton
    Friend CenterMarkSizeTextBox As System.Windows.Forms.TextBox
    Friend TextBoxCenterMarkSize As System.Windows.Forms.TextBox
    Friend TextStyleComboBox As System.Windows.Forms.ComboBox
    Friend ComboBoxTextStyle As System.Windows.Forms.ComboBox
    Friend TextColorComboBox As System.Windows.Forms.ComboBox
    Friend TextColor As System.Windows.Forms.ComboBox
    Friend TextHeightTextBox As System.Windows.Forms.TextBox
    Friend TextBoxDimTextHeight As System.Windows.Forms.TextBox
    Friend LabelTextVertical As System.Windows.Forms.Label
    Friend TextVerticalComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' ComboTextVertical lists Centered, Above, Outside, JIS, Below, so index 3 is JIS.
    ''' </summary>
    Friend DimTextAliginHor As System.Windows.Forms.ComboBox
    Friend LabelTextHorizontal As System.Windows.Forms.Label
    Friend TextAlignmentComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' ComboTextRotation holds Horizontal at index 0 and Aligned with dimension line at index 1.
    ''' </summary>
    Friend DimTextAliginVert As System.Windows.Forms.ComboBox
    Friend LabelTextOffset As System.Windows.Forms.Label
    Friend TextOffsetTextBox As System.Windows.Forms.TextBox
    Friend TextBoxDimTextOffset As System.Windows.Forms.TextBox
    Friend ScaleOverallTextBox As System.Windows.Forms.TextBox
    Friend TextBoxScaleOveral As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Both names point to TextUnitFormat, a ComboBox whose six formats start at Scientific, so
    ''' index 1 is Decimal.
    ''' </summary>
    Friend LengthUnitsComboBox As System.Windows.Forms.ComboBox
    Friend MesafeBirimBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Precision index equals the decimal places shown: index 3 reads 0.000.
    ''' </summary>
    Friend LengthPrecisionComboBox As System.Windows.Forms.ComboBox
    Friend MesafehassasiyetBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Entries come from OkunaDegerler.okunanDegerler in the order Period, Comma, Space.
    ''' </summary>
    Friend DecimalSeparatorComboBox As System.Windows.Forms.ComboBox
    Friend DecimalSeparatorBox As System.Windows.Forms.ComboBox
    Friend RoundoffTextBox As System.Windows.Forms.TextBox
    Friend PrefixTextBox As System.Windows.Forms.TextBox
    Friend SuffixTextBox As System.Windows.Forms.TextBox
    Friend ScaleLinearTextBox As System.Windows.Forms.TextBox
    Friend TextBoxScaleLinear As System.Windows.Forms.TextBox
    Friend AngularUnitsComboBox As System.Windows.Forms.ComboBox
    Friend AngularPrecisionComboBox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Both names are SimpleOpenGlControl1, the black OpenTK GLControl placed on the form beside
    ''' the tabs.
    ''' </summary>
    Friend PreviewGlControl As OpenTK.GLControl
    Friend GLControlPreview As OpenTK.GLControl
End Class
