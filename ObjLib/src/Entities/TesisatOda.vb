''' <summary>A room of an installation drawing: a polyline outline with the room's category, kind and required illuminance.</summary>
Public Class TesisatOda
    Inherits PolyLineObj
    Public _OdaKategori As Object
    Public _OdaTuru As Object
    Public _OdaMinimumAydSiddeti As Double

    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal Points() As PolylineVertex, ByVal Closed As Boolean, ByVal LayerName As Layers, colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, LineWeight1 As LineWeight)
        MyBase.New(Type, ID, Points, Closed, LayerName, colors, PolygonMode, CizgiTip, LineWeight1)
    End Sub
End Class
