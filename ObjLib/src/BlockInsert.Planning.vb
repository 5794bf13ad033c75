''' <summary>Members of BlockInsert (BlockInsert.vb) that the App uses.</summary>
Partial Public Class BlockInsert
    ''' <summary>The insert is being drawn through a clip path (PolyLineObj.spatial_filter_ref_handle).</summary>
    Public clipregionvar As Boolean

    ''' <summary>Prints the insert (Print) clipped to region, in the graphics' current coordinates.</summary>
    Public Sub PrintRegion(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector, ByVal region As RectangleF)
        Dim eski As Region = Gr.Clip
        Gr.SetClip(region)
        Print(Gr, pen1, Panpt, scale1)
        Gr.Clip = eski
    End Sub

    ''' <summary>The front edge of a panel insert: its two lower corners (RealBoundingPts 0 and 1) in drawing coordinates.</summary>
    Public Function GetPanoEdge(ByVal pano As BlockInsert) As Vector()
        Return New Vector() {pano.Origin + pano.RealBoundingPts(0), pano.Origin + pano.RealBoundingPts(1)}
    End Function

    ' A pole's type, materials and added symbols follow the planning rules of the planning plug-in (the main
    ' window's planlamaobj); these hand the pole to the plug-in's member of the same name.
    Public Sub DirekTipiGuncelle(ByVal yonGuncelle As Boolean)
        CallByName(ActiveMainform1.planlamaobj, NameOf(DirekTipiGuncelle), CallType.Method, Me, yonGuncelle)
    End Sub
    Public Sub DirekMalzemeGuncelle(ByVal yonGuncelle As Boolean)
        CallByName(ActiveMainform1.planlamaobj, NameOf(DirekMalzemeGuncelle), CallType.Method, Me, yonGuncelle)
    End Sub
    Public Sub direk_topraklama__sembol_ekle(ByVal basePt As Vector, ByVal yon As Vector, ByVal sembol As String, ByVal kesit As Object, ByVal renk As AciColor, ByVal direkTipi As String)
        CallByName(ActiveMainform1.planlamaobj, NameOf(direk_topraklama__sembol_ekle), CallType.Method, Me, basePt, yon, sembol, kesit, renk, direkTipi)
    End Sub
    Public Sub direk_ek_semboller_ekle(ByVal direk As BlockInsert)
        CallByName(ActiveMainform1.planlamaobj, NameOf(direk_ek_semboller_ekle), CallType.Method, direk)
    End Sub
End Class
