''' <summary>
''' Drawing units of the active drawing (its DrawingProperties: length and angle type and precision, angle direction,
''' insertion units), read when the form opens and written back on OK.
''' </summary>
Public Class UnitForm
    ' List positions of the combos, in the order of their items.
    Private Shared ReadOnly LengthTypes As LinearUnitType() = {LinearUnitType.Scientific, LinearUnitType.Decimal, LinearUnitType.Engineering, LinearUnitType.Architectural, LinearUnitType.Fractional}
    Private Shared ReadOnly AngleTypes As AngleUnitType() = {AngleUnitType.DecimalDegrees, AngleUnitType.DegreesMinutesSeconds, AngleUnitType.Gradians, AngleUnitType.Radians, AngleUnitType.SurveyorUnits}
    Private Shared ReadOnly InsertionUnits As DrawingUnits() = {DrawingUnits.Unitless, DrawingUnits.Inches, DrawingUnits.Feet, DrawingUnits.Millimeters, DrawingUnits.Centimeters, DrawingUnits.Meters}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UnitForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As DrawingProperties = ActiveDoc1.DrawingProperties
        ComboLengthType.SelectedIndex = Math.Max(0, Array.IndexOf(LengthTypes, p.DrawingUnits_LengtType))
        ComboLengthPrecision.SelectedIndex = Math.Max(0, Math.Min(8, p.DrawingUnits_LenghtPrecision))
        ComboAngleType.SelectedIndex = Math.Max(0, Array.IndexOf(AngleTypes, p.DrawingUnits_AngleType))
        ComboAnglePrecision.SelectedIndex = Math.Max(0, Math.Min(8, p.DrawingUnits_AnglePrecision))
        CheckClockwise.Checked = p.DrawingUnits_AngleClockwise <> 0
        ComboInsertion.SelectedIndex = Math.Max(0, Array.IndexOf(InsertionUnits, p.DrawingUnits_insertionScale))
    End Sub

    ''' <summary>Writes the chosen units into the drawing's DrawingProperties (a structure, so it is copied back whole).</summary>
    Public Sub ApplyUnits()
        Dim p As DrawingProperties = ActiveDoc1.DrawingProperties
        p.DrawingUnits_LengtType = LengthTypes(ComboLengthType.SelectedIndex)
        p.DrawingUnits_LenghtPrecision = ComboLengthPrecision.SelectedIndex
        p.DrawingUnits_AngleType = AngleTypes(ComboAngleType.SelectedIndex)
        p.DrawingUnits_AnglePrecision = ComboAnglePrecision.SelectedIndex
        p.DrawingUnits_AngleClockwise = If(CheckClockwise.Checked, 1, 0)
        p.DrawingUnits_insertionScale = InsertionUnits(ComboInsertion.SelectedIndex)
        ActiveDoc1.DrawingProperties = p
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ApplyUnits()
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
