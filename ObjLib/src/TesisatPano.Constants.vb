Partial Public Class TesisatPano
    ''' <summary>
    ''' These Integer constants copy the Text, PolyLine and Arc values of EntityType.
    ''' </summary>
    Friend Const TipTextObj As Integer = EntityType.Text, TipPolyLine As Integer = EntityType.PolyLine, TipArc As Integer = EntityType.Arc
    Friend Const aSemboator As String = "PANO", aEnerji As String = " W", getfontName As String = "Standard"
    ''' <summary>
    ''' Three DXF file names, one per constant.
    ''' </summary>
    Friend Const aTesisatPano As String = "Pano.dxf", aProjektorper As String = "Projektor.dxf", aExima As String = "Exima.dxf"
End Class
