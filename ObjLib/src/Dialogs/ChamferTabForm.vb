''' <summary>
''' Holder of the chamfer ribbon page (TabChamfer) that Class1.ChamferTabPageAdd moves into the main tab control. Its
''' controls hand their values to the chamfer command through Class1.ChamferLenght1/2, ChamferMode (RadioDistance 0,
''' RadioMultiple 1, RadioNoTrim 2: every corner of a polyline) and ChamferMultiple.
''' </summary>
Public Class ChamferTabForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub LanguageSettings()
        DialogDoc.Lang(LabelLenght1, "labelChamferDistance1")
        DialogDoc.Lang(LabelLenght2, "labelChamferDistance2")
        DialogDoc.Lang(RadioDistance, "labelTrim")
        DialogDoc.Lang(RadioMultiple, "labelNoTrim")
        DialogDoc.Lang(RadioNoTrim, "labelFilletPolyline")
        DialogDoc.Lang(CheckMultiple, "labelMultiple")
        DialogDoc.Lang(ToolStripButtonClose, "labelClose")
    End Sub

    Private Sub TextLenght1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextLenght1.TextChanged
        Dim d As Double = DialogDoc.Num(TextLenght1.Text, -1)
        If d >= 0 Then ChamferLenght1 = d
    End Sub
    Private Sub TextLenght2_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextLenght2.TextChanged
        Dim d As Double = DialogDoc.Num(TextLenght2.Text, -1)
        If d >= 0 Then ChamferLenght2 = d
    End Sub
    Private Sub Mode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioDistance.CheckedChanged, RadioMultiple.CheckedChanged, RadioNoTrim.CheckedChanged
        If RadioDistance.Checked Then ChamferMode = 0
        If RadioMultiple.Checked Then ChamferMode = 1
        If RadioNoTrim.Checked Then ChamferMode = 2
    End Sub
    Private Sub CheckMultiple_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckMultiple.CheckedChanged
        ChamferMultiple = CheckMultiple.Checked
    End Sub
    Private Sub ToolStripButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonClose.Click
        ChamferTabPageRemove(TabChamfer)
    End Sub
End Class
