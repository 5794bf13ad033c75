''' <summary>
''' Holder of the fillet ribbon page (TabFillet) that Class1.FilletTabPageAdd moves into the main tab control. Its
''' controls hand their values to the fillet command through Class1.FilletRadius, FilletMode (0 trim, 1 no trim,
''' 2 every corner of a polyline) and FilletMultiple.
''' </summary>
Public Class FilletTabForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Sub LanguageSettings()
        DialogDoc.Lang(LabelRadius, "labelFilletRadius")
        DialogDoc.Lang(CheckTrim, "labelTrim")
        DialogDoc.Lang(CheckNoTrim, "labelNoTrim")
        DialogDoc.Lang(CheckPolyLineFillet, "labelFilletPolyline")
        DialogDoc.Lang(CheckMultiple, "labelMultiple")
        DialogDoc.Lang(ToolStripButtonClose, "labelClose")
    End Sub

    Private Sub TextRadius_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextRadius.TextChanged
        Dim r As Double = DialogDoc.Num(TextRadius.Text, -1)
        If r >= 0 Then FilletRadius = r
    End Sub
    Private Sub Mode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckTrim.CheckedChanged, CheckNoTrim.CheckedChanged, CheckPolyLineFillet.CheckedChanged
        If CheckTrim.Checked Then FilletMode = 0
        If CheckNoTrim.Checked Then FilletMode = 1
        If CheckPolyLineFillet.Checked Then FilletMode = 2
    End Sub
    Private Sub CheckMultiple_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckMultiple.CheckedChanged
        FilletMultiple = CheckMultiple.Checked
    End Sub
    Private Sub ToolStripButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonClose.Click
        FilletTabPageRemove(TabFillet)
    End Sub
End Class
