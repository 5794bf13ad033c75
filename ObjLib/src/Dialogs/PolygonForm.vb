''' <summary>
''' Polygon settings read by the polygon command (Class1.PolygonSide, PolygonCenter/ScreenON, PolygonRadius/ScreenON,
''' PolygonAngle/ScreenON): a value "on screen" is picked in the drawing, otherwise the typed one is used.
''' </summary>
Public Class PolygonForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PolygonForm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        ' The stored side count is clamped to 3–1024 for display, e.g. a stored 2 shows as 3.
        NumericSides.Value = Math.Max(3, Math.Min(1024, PolygonSide))
        CheckCenterScreen.Checked = PolygonCenterScreenON
        TextCenterX.Text = PolygonCenter.X.ToString
        TextCenterY.Text = PolygonCenter.Y.ToString
        CheckRadiusScreen.Checked = PolygonRadiusScreenON
        TextRadius.Text = PolygonRadius.ToString
        CheckAngleScreen.Checked = PolygonAngleScreenON
        TextAngle.Text = PolygonAngle.ToString
        ' Called after the checkboxes are set, so each box's enabled state matches its checkbox.
        EnableBoxes()
    End Sub

    ''' <summary>
    ''' A value picked on screen disables its typed box(es).
    ''' </summary>
    Private Sub EnableBoxes() Handles CheckCenterScreen.CheckedChanged, CheckRadiusScreen.CheckedChanged, CheckAngleScreen.CheckedChanged
        TextCenterX.Enabled = Not CheckCenterScreen.Checked
        TextCenterY.Enabled = Not CheckCenterScreen.Checked
        TextRadius.Enabled = Not CheckRadiusScreen.Checked
        TextAngle.Enabled = Not CheckAngleScreen.Checked
    End Sub

    ''' <summary>Writes the boxes into Class1's polygon settings (the sides as typed in their box).</summary>
    Public Sub ApplySettings()
        ' The text is read instead of Value so a typed but uncommitted number counts; it is
        ' clamped, e.g. 2000 becomes 1024.
        PolygonSide = CInt(Math.Max(3, Math.Min(1024, DialogDoc.Num(NumericSides.Text, NumericSides.Value))))
        PolygonCenterScreenON = CheckCenterScreen.Checked
        ' Z is kept; each box passes the setting's current value as Num's second argument.
        PolygonCenter = New Vector(DialogDoc.Num(TextCenterX.Text, PolygonCenter.X), DialogDoc.Num(TextCenterY.Text, PolygonCenter.Y), PolygonCenter.Z)
        PolygonRadiusScreenON = CheckRadiusScreen.Checked
        PolygonRadius = DialogDoc.Num(TextRadius.Text, PolygonRadius)
        PolygonAngleScreenON = CheckAngleScreen.Checked
        PolygonAngle = DialogDoc.Num(TextAngle.Text, PolygonAngle)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ApplySettings()
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
