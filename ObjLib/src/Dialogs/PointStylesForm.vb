''' <summary>
''' Point style of the active drawing: PointEnt draws every point with the document's PointDisplayMode (a PointType)
''' at the size ModelUnitScale. OK writes both and rebuilds the points.
''' </summary>
Public Class PointStylesForm
    ' The PointType of each list item, in the order of the items.
    Private Shared ReadOnly Styles As PointType() = {PointType.NOKTA, PointType.NOKTA_YOK, PointType.NOKTA_ARTI, PointType.NOKTA_CARPI, PointType.NOKTA_CIZGI,
        PointType.NOKTA_DAIRE, PointType.NOKTA_DAIRE_OK, PointType.NOKTA_DAIRE_ARTI, PointType.NOKTA_DAIRE_CARPI, PointType.NOKTA_DAIRE_CIZGI,
        PointType.NOKTA_KARE, PointType.NOKTA_KARE_OK, PointType.NOKTA_KARE_ARTI, PointType.NOKTA_KARE_CARPI, PointType.NOKTA_KARE_CIZGI,
        PointType.NOKTA_DAIRE_KARE, PointType.NOKTA_DAIRE_KARE_OK, PointType.NOKTA_DAIRE_KARE_ARTI, PointType.NOKTA_DAIRE_KARE_CARPI, PointType.NOKTA_DAIRE_KARE_CIZGI}

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PointStylesForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ListStyles.SelectedIndex = Math.Max(0, Array.IndexOf(Styles, CType(ActiveDoc1.PointDisplayMode, PointType)))
        TextSize.Text = CDbl(ActiveDoc1.ModelUnitScale).ToString
    End Sub

    ''' <summary>Sets the document's point mode and size and regenerates its points.</summary>
    Public Sub ApplyStyle(ByVal style As PointType, ByVal size As Double)
        ActiveDoc1.PointDisplayMode = style
        ActiveDoc1.ModelUnitScale = size
        DialogDoc.MakeCurrent()
        For Each ent As Entity In DialogDoc.Entities()
            If TypeOf ent Is PointEnt Then ent.regen()
        Next
        DialogDoc.Repaint()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ApplyStyle(Styles(Math.Max(0, ListStyles.SelectedIndex)), DialogDoc.Num(TextSize.Text, CDbl(ActiveDoc1.ModelUnitScale)))
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
