''' <summary>
''' A construction line, Type 42: through StartPt and EndPt, drawn Uzanti units past both. Grip 0
''' is StartPt and grip 1 EndPt.
''' </summary>
Public Class ConstLine
    Inherits RayLine

    Public Sub New()
    End Sub
    Public Sub New(ByVal StartPt As Vector, ByVal EndPt As Vector, ByVal TypeAlt As Integer, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = EntityType.ConstLine
        Me.TypeAlt = TypeAlt
        Me.ID = ID
        Me.StartPt = StartPt
        Me.EndPt = EndPt
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    Protected Overrides Sub Uclar(ByRef p1 As Vector, ByRef p2 As Vector)
        Dim yon As Vector = (EndPt - StartPt).norm
        p1 = StartPt - yon * Uzanti
        p2 = EndPt + yon * Uzanti
    End Sub
End Class
