' Finishes an interactively drawn polyline and fills a fixed set of keys on a late-bound sales
' object. CreatePolyline reads the point buffer on the main form, where slot 0 is ignored and
' vertices start at 1. It decides from Flag_Polyline whether the shape is closed or filled, and
' may replace the points with a fixed rectangle or give the closing segment an arc bulge. It then
' copies the points into a zero-based vertex array and builds the entity chosen by DrawingMode and
' DrawingMode_alt, passing it to AddEntity. Unless a branch exits early, it finally clears the
' buffer, resets the modes and refreshes the command line. Option Compare Text makes string
' comparisons in this file case-insensitive.
Option Compare Text

Namespace App
Partial Module DrawingCommands

    Private _drawingBusy As Boolean

    Public LastDistance As ObjLib.Vector
    Public StartIndex As IntPtr
    Public EndIndex As IntPtr


    ''' <summary>
    ''' salesData is typed as Object, so its members are bound at run time; each call replaces the
    ''' dictionary, discarding any earlier entries, before storing the object on ActiveDoc1.Satis.
    ''' </summary>
    Public Sub ApplyObjectSettings(salesData As Object)


        salesData.urunVerileri = New System.Collections.Generic.Dictionary(Of String, String)

        ' The dictionary is new, so the four distinct keys cannot collide in Add; the integer 0
        ' becomes the string value under late binding.
        salesData.urunVerileri.Add("CF658511-CF81-4E78-8F54-7B75375B2075", 0)
        salesData.urunVerileri.Add("DE072B37-FA54-4093-AF07-A1D925BB7DFA", 0)
        salesData.urunVerileri.Add("C6C11841-6A89-42B7-9C64-714E1C346671", 0)
        salesData.urunVerileri.Add("F251E792-26BC-4746-8AC7-7CDF1AA8B09A", 0)

        ObjLib.GeometryHelpers.ActiveDoc1.Satis = salesData
    End Sub

    ''' <summary>
    ''' Expects CadPolylinePoints to hold the drawn vertices from index 1 upward, each with
    ''' Location, Bulge and widths, before it is called.
    ''' </summary>
    Public Sub CreatePolyline()

        ' Receives the ByRef flag from the line intersection call in the Flag_Polyline 80 branch.
        Dim say1 As Boolean

        ' These style values start empty and are filled by ReadActiveLayerStyle before any entity
        ' is built.
        Dim k_PolyLine_Layer As ObjLib.Layers = Nothing
        Dim k_Polyline_Color As New ObjLib.AciColor()
        Dim k_Polyline_cizgitipi As ObjLib.CizgiTipi = Nothing
        Dim k_Polyline_Linew As ObjLib.LineWeight = -1
        Dim biten_Polyline_Kapali As Boolean = False
        Dim Polyline_dolu_mu As Boolean = False

        ' Flag values 70, 80 and 30 only close the shape, 40 closes and fills it, and any other
        ' value leaves it open and unfilled.
        If RibbonSetup.MainForm.Flag_Polyline = 70 Or RibbonSetup.MainForm.Flag_Polyline = 80 Then
            biten_Polyline_Kapali = True
        End If

        If RibbonSetup.MainForm.Flag_Polyline = 30 Then
            biten_Polyline_Kapali = True
        End If

        If RibbonSetup.MainForm.Flag_Polyline = 40 Then
            biten_Polyline_Kapali = True
            Polyline_dolu_mu = True
        End If

        Dim POLYLINE_VERTEX_SAYI As Integer
        ' Slot 0 is not a vertex, so a buffer with slots 0 to 3 gives 3 vertices.
        POLYLINE_VERTEX_SAYI = RibbonSetup.MainForm.CadPolylinePoints.Count - 1

        ' For flag 60 with one vertex, the mode is cleared before the early exit below, so no
        ' builder runs later.
        If RibbonSetup.MainForm.Flag_Polyline = 60 And POLYLINE_VERTEX_SAYI = 1 Then
            RibbonSetup.MainForm.DrawingMode = 0
        End If

        ' Sub-mode 780 keeps only the first clicked point and builds a fixed 148 by 20 rectangle
        ' below and to the right of it. ReDim without Preserve clears the buffer, which is why the
        ' point is saved first. A start of (10,50) gives (158,50), (158,30) and (10,30), and the
        ' vertex count becomes 4.
        If RibbonSetup.MainForm.DrawingMode_alt = 780 Then
            Dim drs As New ObjLib.Vector
            drs = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            ReDim RibbonSetup.MainForm.CadPolylinePoints(4)
            RibbonSetup.MainForm.CadPolylinePoints(1).Location = drs
            RibbonSetup.MainForm.CadPolylinePoints(2).Location = drs + New ObjLib.Vector(148, 0, 0)
            RibbonSetup.MainForm.CadPolylinePoints(3).Location = drs + New ObjLib.Vector(148, -20, 0)
            RibbonSetup.MainForm.CadPolylinePoints(4).Location = drs + New ObjLib.Vector(0, -20, 0)
            POLYLINE_VERTEX_SAYI = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
        End If

        ' A single vertex exits without building anything and without clearing the buffer or the
        ' modes.
        If POLYLINE_VERTEX_SAYI = 1 Then
            Exit Sub
        End If

        ' Flag 80 closes the shape with an arc tangent to the last segment. The centre is where
        ' the line through the last point perpendicular to the incoming direction meets the
        ' perpendicular bisector of the chord from the last point back to the first.
        If RibbonSetup.MainForm.Flag_Polyline = 80 Then
            Dim vertex_son As Integer
            vertex_son = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
            Dim aske_vec As New ObjLib.Vector(0, 0, 0)
            Dim kese_yon1 As New ObjLib.Vector(0, 0, 0)
            Dim kese_yon2 As New ObjLib.Vector(0, 0, 0)

            Dim PolyOrta As New ObjLib.Vector
            Dim cross As New ObjLib.Vector(0, 0, 0)
            Dim CenterPoint As New ObjLib.Vector(0, 0, 0)

            ' A straight previous segment gives the incoming direction directly. A curved one uses
            ' PolyLineSonSegment, a point kept on the main form, as its start.
            If RibbonSetup.MainForm.CadPolylinePoints(vertex_son - 1).Bulge = 0 Then
                aske_vec = (RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location - RibbonSetup.MainForm.CadPolylinePoints(vertex_son - 1).Location).norm()
            Else
                aske_vec = (RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location - RibbonSetup.MainForm.PolyLineSonSegment).norm()
            End If

            ' Unit direction of the closing chord, from the last vertex to the first.
            kese_yon1 = (RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location).norm()

            Dim dik As New ObjLib.Vector(0, 0, 0)
            ' Chord midpoint in XY only; Z stays 0 because every construction line here lies in
            ' the XY plane.
            dik.X = (RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.X + RibbonSetup.MainForm.CadPolylinePoints(1).Location.X) / 2
            dik.Y = (RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.Y + RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y) / 2
            PolyOrta = dik

            Dim a3 As New ObjLib.Vector(0, 0, 1)
            ' Crossing an XY vector with the Z axis turns it 90 degrees, for example (1,0,0) gives
            ' (0,-1,0). This yields the bisector direction and the normal to the incoming
            ' direction.
            cross = cross.crossProduct(kese_yon1, a3)
            kese_yon2 = kese_yon2.crossProduct(aske_vec, a3)


            ' Each line is given as a point plus that point moved by its direction. If no
            ' intersection is reported, the last vertex keeps its existing bulge.
            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location,
                                            New ObjLib.Vector(RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.X + kese_yon2.X,
                                        RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.Y + kese_yon2.Y, 0),
                                        PolyOrta,
                                        New ObjLib.Vector(PolyOrta.X + cross.X, PolyOrta.Y + cross.Y, 0),
                                        CenterPoint, say1) Then

                ' The bulge is the sagitta of the arc divided by half the chord. For example, a
                ' sagitta of 5 and a chord of 20 give 10, so the bulge is 0.5. It is positive when the
                ' chord (first - last) turns left of the incoming direction (counter-clockwise).
                Dim carpan As Double
                Dim payda As Double
                ' Distance from the chord midpoint to the centre, which is one leg of the right
                ' triangle whose hypotenuse is the radius.
                carpan = Math.Sqrt((PolyOrta.X - CenterPoint.X) ^ 2 + (PolyOrta.Y - CenterPoint.Y) ^ 2)
                ' Half the chord length, the other leg and the divisor of the bulge.
                payda = Math.Sqrt((RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.X) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location.Y) ^ 2) / 2

                Dim son_cross As New ObjLib.Vector

                Dim ara3 As New ObjLib.Vector

                ara3 = CenterPoint - RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location
                Dim ara4 As New ObjLib.Vector
                ara4 = RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.CadPolylinePoints(vertex_son).Location
                ' The Z sign of this cross product tells which side of the chord the centre lies
                ' on.
                son_cross = ara3.crossProduct(ara3, ara4)

                ' Legs of 5 and 12 give a radius of 13.
                Dim yaricap As Double = Math.Sqrt(carpan ^ 2 + payda ^ 2)
                Dim yay_yonu As New ObjLib.Vector
                ' The Z sign here tells whether the chord turns left or right of the incoming
                ' direction.
                yay_yonu = ara4.crossProduct(ara4, aske_vec)
                ' When the two signs differ, the arc passes the far side of the centre, so the
                ' sagitta is radius plus distance; otherwise it is radius minus distance. With 13
                ' and 5 this gives 18 or 8, so the bulge is 1.5 or about 0.667 for a half chord of
                ' 12.
                If son_cross.Z * yay_yonu.Z < 0 Then carpan = yaricap + carpan Else carpan = yaricap - carpan

                If yay_yonu.Z < 0 Then
                    ' The bulge goes on the last vertex because it describes the closing segment
                    ' from that vertex back to the first.
                    RibbonSetup.MainForm.CadPolylinePoints(POLYLINE_VERTEX_SAYI).Bulge = carpan / payda
                Else
                    RibbonSetup.MainForm.CadPolylinePoints(POLYLINE_VERTEX_SAYI).Bulge = -carpan / payda
                End If

            End If
        End If

        Dim polylineobjPoints() As ObjLib.PolylineVertex
        ' The upper bound Count-2 gives exactly one element per vertex, indexed from 0.
        ReDim polylineobjPoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)

        ' Shifts each vertex down by one index, leaving slot 0 of the buffer behind.
        For vert = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
            polylineobjPoints(vert - 1).Location = RibbonSetup.MainForm.CadPolylinePoints(vert).Location
            polylineobjPoints(vert - 1).Bulge = RibbonSetup.MainForm.CadPolylinePoints(vert).Bulge
            polylineobjPoints(vert - 1).StartWidth = RibbonSetup.MainForm.CadPolylinePoints(vert).StartWidth
            polylineobjPoints(vert - 1).EndWidth = RibbonSetup.MainForm.CadPolylinePoints(vert).EndWidth
        Next

        ReadActiveLayerStyle(k_PolyLine_Layer, k_Polyline_Color, k_Polyline_cizgitipi, k_Polyline_Linew)
        Dim __GlID__ As Integer = ObjLib.GeometryHelpers.GetGlID()

        ' While block editing has started, the entity gets id 0 instead of a fresh one from
        ' GetGlID.
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then __GlID__ = 0

        ' Only DrawingMode 3, 300 and 301 build an entity here; any other mode falls through to
        ' the reset without one.
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 3
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 0
                        ' A filled shape sets its fill after construction, so regenVertex runs
                        ' again before triangulation uses the filled state.
                        Dim pl_objx As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objx.regenVertex()
                        If Polyline_dolu_mu = True Then
                            pl_objx._Filled = True
                            pl_objx.FillColor = New ObjLib.AciColor(256)
                            pl_objx.regenVertex()
                            pl_objx.TriangulateAyarla()
                        End If
                        pl_objx.TypeAlt = 0
                        AddEntity(pl_objx)

                        Exit Select

                    Case 780
                        Dim pl_objxord As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objxord.regenVertex()
                        pl_objxord.TypeAlt = 780
                        AddEntity(pl_objxord)
                        Exit Select

                    ' A room entity is built only when OdaAlani is non-zero, and OdaAlani is
                    ' copied into _OdaMinimumAydSiddeti.
                    Case 505
                        With My.Forms.MainForm
                            Dim _Yer_ = .TesisatObj.Yer
                            _Yer_.TesisatBilgileriGosterir()
                            If _Yer_.OdaAlani <> 0 Then

                                Dim tes1 As New ObjLib.TesisatOda(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                                tes1.regenVertex()
                                tes1.TriangulateAyarla()
                                tes1.TypeAlt = 0

                                tes1._OdaKategori = _Yer_.OdaKategori
                                tes1._OdaTuru = _Yer_.OdaTuru
                                tes1._OdaMinimumAydSiddeti = _Yer_.OdaAlani
                                AddEntity(tes1)
                            End If
                        End With
                        Exit Select

                    ' These sub-modes always build an open, unfilled polyline whatever
                    ' Flag_Polyline set.
                    Case 308, 311, 309, 312, 324, 325, 326, 323
                        Dim pl_objxboruhatti As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, False, k_PolyLine_Layer, k_Polyline_Color, False, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objxboruhatti.regenVertex()
                        pl_objxboruhatti.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
                        AddEntity(pl_objxboruhatti)
                        Exit Select

                    ' Select Case takes the first matching case, so 328 and the codes listed above
                    ' never reach the 299 To 400 range below.
                    Case 328
                        Dim pl_objxNokta As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, True, k_PolyLine_Layer, k_Polyline_Color, True, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objxNokta.regenVertex()
                        pl_objxNokta._Filled = False
                        pl_objxNokta._Border = True
                        pl_objxNokta.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
                        AddEntity(pl_objxNokta)
                        Exit Select
                    Case 299 To 400
                        ' Every other code from 299 to 400 gives a closed, filled polyline drawn
                        ' at half alpha with a border.
                        Dim plnoktalar As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, True, k_PolyLine_Layer, k_Polyline_Color, True, k_Polyline_cizgitipi, k_Polyline_Linew)
                        plnoktalar.regenVertex()
                        plnoktalar._alpha = 0.5
                        plnoktalar._Filled = True
                        plnoktalar._Border = True
                        plnoktalar.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
                        AddEntity(plnoktalar)
                        Exit Select

                    Case 765
                        ' Always open and unfilled; a clone is handed to ENHObj before the
                        ' polyline itself is added.
                        Dim pl_objx As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, False, k_PolyLine_Layer, k_Polyline_Color, False, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objx.regenVertex()
                        pl_objx.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt

                        With My.Forms.MainForm
                            .ENHObj.clone_entity(pl_objx)
                        End With
                        AddEntity(pl_objx)

                    Case 757
                        Dim pl_objsonel As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objsonel.regenVertex()
                        pl_objsonel.TypeAlt = 757
                        ' The label is the length as text, read after regenVertex has run.
                        pl_objsonel.Etiket = CStr(pl_objsonel.Lenght)
                        pl_objsonel.ShowLabel = True
                        AddEntity(pl_objsonel)

                    Case 758
                        ' Sub-mode 758 forces a closed, filled shape whatever Flag_Polyline set.
                        Polyline_dolu_mu = True
                        biten_Polyline_Kapali = True
                        Dim pl_objsonel As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objsonel.regenVertex()
                        pl_objsonel.TypeAlt = 758
                        pl_objsonel.Etiket = CStr(pl_objsonel.Lenght)
                        pl_objsonel.ShowLabel = True
                        AddEntity(pl_objsonel)
                    Case 774
                        Polyline_dolu_mu = False
                        biten_Polyline_Kapali = False
                        Dim pl_objdline As New ObjLib.PolyLineObj(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        pl_objdline.regenVertex()
                        pl_objdline.TypeAlt = 774
                        AddEntity(pl_objdline)
                        ' The label is attached after AddEntity, and the entity is then passed to
                        ' Edsobj to create its row.
                        pl_objdline.direk_topluyuk_etiket_ekle(pl_objdline)

                        With My.Forms.MainForm
                            .Edsobj.edit_row_create_dline(pl_objdline)
                        End With

                End Select

            Case 300
                ' The MultiLine is added without a regenVertex call.
                Dim pl_objx As New ObjLib.MultiLine(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                pl_objx.TypeAlt = 0
                AddEntity(pl_objx)

            Case 301
                Dim pl_spline As New ObjLib.Spline(3, __GlID__, polylineobjPoints, biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                pl_spline.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
                pl_spline.regenVertex()
                ' The spline runs regenVertex and then regen before it is added.
                pl_spline.regen()
                AddEntity(pl_spline)

        End Select

        ' None of the sub-modes handled here built an entity in the Select above; they hand the
        ' style values to DrawInstallation or CreateCableRoute instead.
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 3
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 781
                        ' Exits at once, skipping the buffer and mode reset at the end of this
                        ' method.
                        DrawInstallation(biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                        Exit Sub
                    Case 756, 767, 768, 770, 771
                        With My.Forms.MainForm
                            ' With no active plan, these sub-modes fall back to DrawInstallation;
                            ' otherwise CreateCableRoute handles the points.
                            If .planlamaobj.AktifPlan Is Nothing Then
                                DrawInstallation(biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                                Exit Sub
                            Else
                                CreateCableRoute(biten_Polyline_Kapali, k_PolyLine_Layer, k_Polyline_Color, Polyline_dolu_mu, k_Polyline_cizgitipi, k_Polyline_Linew)
                                ' Only if CreateCableRoute has set DrawingMode back to 0 does this
                                ' branch clear the buffer, reset the sub-mode and refresh the
                                ' command line. Otherwise the buffer and modes are left as they
                                ' are.
                                If RibbonSetup.MainForm.DrawingMode = 0 Then
                                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)

                                    RibbonSetup.MainForm.DrawingMode = 0
                                    RibbonSetup.MainForm.DrawingMode_alt = 0
                                    CadCommandHelper.SetCommandLineText("7BF3D118-FFED-416B-865C-DF39534F8025", Keys.None, ObjLib.GeometryHelpers.GetStr("4E9FDE19-4EBE-47F4-8188-3A67DC5E2437") & "A94E6A17-E73A-4418-A391-B200063865ED")
                                    Exit Sub
                                End If
                                Exit Sub
                            End If
                        End With
                End Select

        End Select
        ' Shrinks the buffer to the unused slot 0, so the next drawing starts filling at index 1.
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)

        RibbonSetup.MainForm.DrawingMode = 0
        ' Sub-mode 765 stays active for the next drawing, while every other sub-mode returns to 0.
        If RibbonSetup.MainForm.DrawingMode_alt = 765 Then
            RibbonSetup.MainForm.DrawingMode_alt = 765
        Else
            RibbonSetup.MainForm.DrawingMode_alt = 0
        End If


        ' Refreshes the command line with the same fixed texts used in the cable route branch.
        CadCommandHelper.SetCommandLineText("7BF3D118-FFED-416B-865C-DF39534F8025", Keys.None, ObjLib.GeometryHelpers.GetStr("4E9FDE19-4EBE-47F4-8188-3A67DC5E2437") & "A94E6A17-E73A-4418-A391-B200063865ED")

    End Sub

End Module
End Namespace
