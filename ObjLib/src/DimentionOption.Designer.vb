Partial Class DimentionOption
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabMain As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSetCurrent As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonNew As System.Windows.Forms.Button
    Friend WithEvents LabelCurrentDimStyle As System.Windows.Forms.Label
    Friend WithEvents LabelCurDimStyle As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelStyles As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents TabLines As System.Windows.Forms.TabPage

    Friend WithEvents GroupBoxArrowHeads As System.Windows.Forms.GroupBox
    Friend WithEvents LabelArrowHeadsArrowSize As System.Windows.Forms.Label
    Friend WithEvents TextArrowSize As System.Windows.Forms.TextBox
    Friend WithEvents LabelArrowHeadsLeader As System.Windows.Forms.Label
    Friend WithEvents ComboLeader As System.Windows.Forms.ComboBox
    Friend WithEvents LabelArrowHeads2 As System.Windows.Forms.Label
    Friend WithEvents ComboArrow2 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelArrowHeads1 As System.Windows.Forms.Label
    Friend WithEvents ComboArrow1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxCenterMarksForCircles As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCenterMarkSize As System.Windows.Forms.Label
    Friend WithEvents TextCenterSize As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxExtentionLines As System.Windows.Forms.GroupBox
    Friend WithEvents LabelExtentionLinesOffsetFromOrigin As System.Windows.Forms.Label
    Friend WithEvents TextExtLineOffset As System.Windows.Forms.TextBox
    Friend WithEvents LabelExtentionLinesLineWeight As System.Windows.Forms.Label
    Friend WithEvents ComboExLineWeight As System.Windows.Forms.ComboBox
    Friend WithEvents LabelExtentionLinesColor As System.Windows.Forms.Label
    Friend WithEvents ComboDimExLineColor As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxDimentionLines As System.Windows.Forms.GroupBox
    Friend WithEvents LabelDimentionLinesLineweight As System.Windows.Forms.Label
    Friend WithEvents ComboLineWeight As System.Windows.Forms.ComboBox
    Friend WithEvents LabelDimentionLinesColor As System.Windows.Forms.Label
    Friend WithEvents ComboDimLineColor As System.Windows.Forms.ComboBox
    Friend WithEvents TabText As System.Windows.Forms.TabPage
    Friend WithEvents TabUnits As System.Windows.Forms.TabPage
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBoxTextPlacement As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTextPlacementOffsetFromDimline As System.Windows.Forms.Label
    Friend WithEvents TextBoxTextOffset As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxTextPlacementAligment As System.Windows.Forms.Label
    Friend WithEvents ComboTextRotation As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBoxTextPlacementVertical As System.Windows.Forms.Label
    Friend WithEvents ComboTextVertical As System.Windows.Forms.ComboBox
End Class
