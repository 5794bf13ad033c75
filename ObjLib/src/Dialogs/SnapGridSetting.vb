''' <summary>
''' Drafting settings of the active drawing: snap and grid (SNAP, GRID, GRID_SIZE, GRID_BOLD_SIZE, GRID_TYPE), polar
''' tracking and ortho (POLAR, PolarIncrementAngle, ORTHO) and object snap (OSNAP, OTRACK and the OSNAP_MODES flags).
''' ActiveTab opens it on tab 0, 1 or 2; OK writes the drawing aids and refreshes the status bar and the view.
''' </summary>
Public Class SnapGridSetting
    Private Shared ReadOnly SnapModes As String() = {"Endpoint", "Midpoint", "Center", "Node", "Quadrant", "Intersection", "Extension", "Insertion", "Perpendicular", "Tangent", "Nearest", "Parallel"}

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property ActiveTab As Integer
        Get
            Return TabControl1.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            If value >= 0 AndAlso value < TabControl1.TabPages.Count Then TabControl1.SelectedIndex = value
        End Set
    End Property

    Private Function SnapBoxes() As CheckBox()
        Return New CheckBox() {CheckEndpoint, CheckMidpoint, CheckCenter, CheckNode, CheckQuadrant, CheckIntersection, CheckExtension, CheckInsertion, CheckPerpendicular, CheckTangent, CheckNearest, CheckParallel}
    End Function

    Private Sub SnapGridSetting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim d As Object = ActiveDoc1
        CheckSnap.Checked = d.SNAP
        CheckGrid.Checked = d.GRID
        Dim g As Vector = d.GRID_SIZE
        TextGridX.Text = g.X.ToString
        TextGridY.Text = g.Y.ToString
        Dim b As Vector = d.GRID_BOLD_SIZE
        TextMajor.Text = b.Z.ToString
        ComboGridType.SelectedIndex = Math.Max(0, Math.Min(2, CInt(d.GRID_TYPE)))
        CheckPolar.Checked = d.POLAR
        CheckOrtho.Checked = d.ORTHO
        ComboIncrement.Text = CDbl(d.PolarIncrementAngle).ToString
        CheckOsnap.Checked = d.OSNAP
        CheckOtrack.Checked = d.OTRACK
        Dim m As Object = d.OSNAP_MODES
        Dim boxes As CheckBox() = SnapBoxes()
        For i As Integer = 0 To SnapModes.Length - 1
            boxes(i).Checked = CBool(CallByName(m, SnapModes(i), CallType.Get))
        Next
    End Sub

    ''' <summary>Writes the boxes into the drawing: the spacing is the snap's (GRID_SIZE) and the grid's (GRID_BOLD_SIZE X
    ''' and Y); GRID_SIZE and the snap modes are copied back whole.</summary>
    Public Sub ApplySettings()
        Dim d As Object = ActiveDoc1
        d.SNAP = CheckSnap.Checked
        d.GRID = CheckGrid.Checked
        Dim g As Vector = d.GRID_SIZE
        g.X = DialogDoc.Num(TextGridX.Text, g.X)
        g.Y = DialogDoc.Num(TextGridY.Text, g.Y)
        Dim b As Vector = d.GRID_BOLD_SIZE
        If g.X > 0 AndAlso g.Y > 0 Then d.GRID_SIZE = g : b.X = g.X : b.Y = g.Y
        b.Z = DialogDoc.Num(TextMajor.Text, b.Z)
        d.GRID_BOLD_SIZE = b
        d.GRID_TYPE = ComboGridType.SelectedIndex
        d.POLAR = CheckPolar.Checked
        d.ORTHO = CheckOrtho.Checked
        Dim inc As Double = DialogDoc.Num(ComboIncrement.Text, CDbl(d.PolarIncrementAngle))
        If inc > 0 Then d.PolarIncrementAngle = inc
        d.OSNAP = CheckOsnap.Checked
        d.OTRACK = CheckOtrack.Checked
        Dim m As Object = d.OSNAP_MODES
        Dim boxes As CheckBox() = SnapBoxes()
        For i As Integer = 0 To SnapModes.Length - 1
            CallByName(m, SnapModes(i), CallType.Let, boxes(i).Checked)
        Next
        d.OSNAP_MODES = m
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.checkStatusButtons()
        DialogDoc.Repaint()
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
