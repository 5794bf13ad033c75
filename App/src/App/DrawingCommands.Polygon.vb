' Turns the points collected in MainForm.CadPolylinePoints into finished drawing entities: DrawArc
' builds an arc from three picks, and DrawPolygon builds a rectangle, a corner-cut or rounded
' rectangle, or a regular polygon depending on DrawingMode_alt, or hands a picked box to a
' late-bound object. Both read the current layer, colour, line type and weight through
' ReadActiveLayerStyle, then pass the new entity to AddEntity. AddEntity registers the entity for
' drawing and undo, and also adds it to the selected block during block editing. Pick points are
' read from index 1 upward, and each path ends by resetting the point array to one element and
' clearing DrawingMode.
Imports OpenTK
Imports Tao.OpenGl
Imports App.Resources

Namespace App
Partial Module DrawingCommands


    ''' <summary>
    ''' Builds an arc from three picks: point 1 is the centre, point 2 sets the radius and start
    ''' angle, and point 3 sets the sweep through its chord from point 2. The values are written
    ''' into RubberBandPreview.PreviewArc first and then copied into the new entity.
    ''' </summary>
    Public Sub DrawArc()
        Dim Layer As ObjLib.Layers = Nothing
        Dim AktifRenk As New ObjLib.AciColor
        Dim CizgiTipi As ObjLib.CizgiTipi = Nothing
        Dim cizgikalinligi As ObjLib.LineWeight = ObjLib.LineWeight.W_Reset

        RubberBandPreview.PreviewArc.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim radiusVc As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.PreviewArc.Center
        RubberBandPreview.PreviewArc._Radius = radiusVc.Lenght()
        ' GetAngle's result is treated as degrees and converted to radians, so both angles are
        ' stored in radians.
        RubberBandPreview.PreviewArc._StartAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), radiusVc.norm())) * Math.PI / 180
        ' Chord length over diameter is the sine of half the swept angle. For example, radius 10
        ' and a 10-unit chord give 0.5, and Asin(0.5) = π/6, so the arc spans π/3 (60°) from the
        ' start angle.
        Dim arg1 As Double = CDbl((RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(3).Location).Lenght / (2.0 * RubberBandPreview.PreviewArc._Radius))
        ' A chord longer than the diameter gives a value above 1, for which Asin has no real
        ' result. In that case no arc is added, but the drawing state below is still reset.
        If arg1 <= 1 Then
            RubberBandPreview.PreviewArc._EndAngle = RubberBandPreview.PreviewArc._StartAngle + Math.Asin(arg1) * 2
            ' With ctrltBasili set, start and end are swapped, so the arc runs from the former end
            ' angle to the former start angle.
            If RibbonSetup.MainForm.ctrltBasili Then
                Dim tp As Double = RubberBandPreview.PreviewArc._EndAngle
                RubberBandPreview.PreviewArc._EndAngle = RubberBandPreview.PreviewArc._StartAngle
                RubberBandPreview.PreviewArc._StartAngle = tp
            End If
            Dim center As ObjLib.Vector = RubberBandPreview.PreviewArc.Center
            Dim radius As Double = RubberBandPreview.PreviewArc._Radius
            Dim startAngle As Double = RubberBandPreview.PreviewArc._StartAngle
            Dim endAngle As Double = RubberBandPreview.PreviewArc._EndAngle

            ReadActiveLayerStyle(Layer, AktifRenk, CizgiTipi, cizgikalinligi)
            Dim glid As Integer = ObjLib.GeometryHelpers.GetGlID()
            ' During block editing the entity gets glid 0 instead of a fresh id from GetGlID.
            If RibbonSetup.MainForm.BlockEditBaslandi Then
                glid = 0
            End If
            ' Only X and Y of the centre are kept, so the arc is placed at Z = 0.
            Dim arc As New ObjLib.Arc(2, glid, New ObjLib.Vector(center.X, center.Y, 0), radius, startAngle, endAngle, Layer, AktifRenk, CizgiTipi, cizgikalinligi)
            AddEntity(arc)
        End If
        RibbonSetup.MainForm.DrawingMode = ObjLib.DrawingMode.none
        RibbonSetup.MainForm.DrawingMode_alt = ObjLib.DrawingMode.none
        ' Resetting to a one-element array discards the picks, since pick points are read from
        ' index 1 upward.
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub


    ''' <summary>
    ''' Builds a closed polyline from the picked points, with the shape chosen by DrawingMode_alt. A
    ''' mode not listed leaves vertices as one default element and still creates a polyline from it.
    ''' The tekstcizgilerial mode instead leaves early without creating an entity.
    ''' </summary>
    Public Sub DrawPolygon()
        Dim bittiMi As Boolean
        Dim indexsayisi As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
        Dim Layer As ObjLib.Layers = Nothing
        Dim AktifRenk As New ObjLib.AciColor
        Dim CizgiTipi As ObjLib.CizgiTipi = Nothing
        Dim cizgikalinligi As ObjLib.LineWeight = ObjLib.LineWeight.W_Reset
        Dim vertices(0) As ObjLib.PolylineVertex
        Dim j As Integer

        Select Case RibbonSetup.MainForm.DrawingMode_alt
            Case ObjLib.DrawingMode.DIKDORTGEN_POLYLINE
                ReDim vertices(3)
                Dim v12 As ObjLib.Vector = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location)
                Dim u12 As ObjLib.Vector = v12.norm()
                Dim d12 As Double = v12.norm2()
                ' alfa is the direction of the pick 1→2 vector measured from the UCS X axis,
                ' converted from degrees. Its cosine and sine, scaled by d12, split that vector
                ' into lengths along X_UCS and Y_UCS.
                Dim alfa As Double = ObjLib.GeometryHelpers.GetAngle(RibbonSetup.MainForm.X_UCS, u12) * Math.PI / 180
                Dim u12x As Double = Math.Cos(alfa)
                Dim u12y As Double = Math.Sin(alfa)
                Dim v12x As Double = u12x * d12
                Dim v12y As Double = u12y * d12
                Dim u12xv12x As ObjLib.Vector = RibbonSetup.MainForm.X_UCS * v12x
                Dim u12yv12y As ObjLib.Vector = RibbonSetup.MainForm.Y_UCS * v12y
                Dim p1 As New ObjLib.Vector
                Dim p2 As New ObjLib.Vector
                Dim p3 As New ObjLib.Vector
                Dim p4 As New ObjLib.Vector

                ' p2 is p1 moved along X_UCS, p3 is p2 moved along Y_UCS, and p4 is p1 moved along
                ' Y_UCS, so every side is parallel to a UCS axis.
                p1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                p2 = p1 + u12xv12x
                p3 = p2 + u12yv12y
                p4 = p1 + u12yv12y


                ' Corners are stored in reverse order: p4, p3, p2, p1.
                vertices(0).Location = p4
                vertices(1).Location = p3
                vertices(2).Location = p2
                vertices(3).Location = p1

                ' While orbiting, the four corners are replaced by eight points, each corner cut
                ' back by CursorZ along its two sides. The signs pull each point toward the
                ' neighbouring corner when p2 lies on the +X side of p1 and p3 on the −Y side of
                ' p2. Only X and Y are set, so Z keeps the value a new Vector has.
                If CadCommandHelper.IsOrbiting Then
                    ReDim vertices(7)
                    For i As Integer = 0 To 7
                        vertices(i).Location = New ObjLib.Vector
                    Next
                    vertices(0).Location.Y = p1.Y
                    vertices(0).Location.X = p1.X + CadCommandHelper.CursorZ

                    vertices(1).Location.Y = p2.Y
                    vertices(1).Location.X = p2.X - CadCommandHelper.CursorZ

                    vertices(2).Location.X = p2.X
                    vertices(2).Location.Y = p2.Y - CadCommandHelper.CursorZ

                    vertices(3).Location.X = p3.X
                    vertices(3).Location.Y = p3.Y + CadCommandHelper.CursorZ

                    vertices(4).Location.Y = p3.Y
                    vertices(4).Location.X = p3.X - CadCommandHelper.CursorZ

                    vertices(5).Location.Y = p4.Y
                    vertices(5).Location.X = p4.X + CadCommandHelper.CursorZ

                    vertices(6).Location.X = p4.X
                    vertices(6).Location.Y = p4.Y + CadCommandHelper.CursorZ

                    vertices(7).Location.X = p1.X
                    vertices(7).Location.Y = p1.Y - CadCommandHelper.CursorZ

                End If

                ' Rounded corners replace any orbiting layout with nine points that use the same
                ' pattern offset by LineWidth. Vertex 8 repeats vertex 0. Vertices 1, 3, 5 and 7
                ' carry bulge −0.3, and each starts a corner span (1→2, 3→4, 5→6, 7→8).
                If CadCommandHelper.UseRoundedCorners Then
                    ReDim vertices(8)
                    For i As Integer = 0 To 8
                        vertices(i).Location = New ObjLib.Vector
                    Next

                    vertices(0).Location.Y = p1.Y
                    vertices(0).Location.X = p1.X + CadCommandHelper.LineWidth

                    vertices(1).Location.Y = p2.Y
                    vertices(1).Location.X = p2.X - CadCommandHelper.LineWidth
                    vertices(1).Bulge = -0.3

                    vertices(2).Location.X = p2.X
                    vertices(2).Location.Y = p2.Y - CadCommandHelper.LineWidth

                    vertices(3).Location.X = p3.X
                    vertices(3).Location.Y = p3.Y + CadCommandHelper.LineWidth
                    vertices(3).Bulge = -0.3

                    vertices(4).Location.Y = p3.Y
                    vertices(4).Location.X = p3.X - CadCommandHelper.LineWidth

                    vertices(5).Location.Y = p4.Y
                    vertices(5).Location.X = p4.X + CadCommandHelper.LineWidth
                    vertices(5).Bulge = -0.3

                    vertices(6).Location.X = p4.X
                    vertices(6).Location.Y = p4.Y + CadCommandHelper.LineWidth

                    vertices(7).Location.X = p1.X
                    vertices(7).Location.Y = p1.Y - CadCommandHelper.LineWidth
                    vertices(7).Bulge = -0.3

                    vertices(8).Location.Y = p1.Y
                    vertices(8).Location.X = p1.X + CadCommandHelper.LineWidth

                End If

                ' Each coordinate of the second pick is formatted with the same format string.
                ' Every match of one table string is then replaced by another, case-insensitively,
                ' starting at the first character with no limit on the count (start 1, count −1).
                Dim xstring As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, StringTable.CachedString424()), StringTable.GetString1129(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                Dim ystring As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, StringTable.CachedString424()), StringTable.GetString1129(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                Dim zstring As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z, StringTable.CachedString424()), StringTable.GetString1129(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)

                ' The history line holds the command text, a value prefix, then X, Y and Z joined
                ' by the same separator string.
                RibbonSetup.MainForm.KomutCollection.Add(CadCommandHelper.GetCommandLineText() + StringTable.GetValuePrefix() + xstring + StringTable.CachedString658() + ystring + StringTable.CachedString658() + zstring)


                CadCommandHelper.ShowCommandTooltips()
                bittiMi = False


            ' Pushes the bounding box of picks 1 and 2 into a member read late-bound from
            ' MainForm.TesisatObj; no polyline is made.
            Case ObjLib.DrawingMode.tekstcizgilerial
                Dim tesisatyetkili As Object = CallByName(My.Forms.MainForm.TesisatObj, StringTable.GetString1125(), CallType.Get)
                ' The ±10^11 starting values are replaced by the first real coordinate each is
                ' compared with.
                Dim xmin = 10 ^ 11, xmax = -10 ^ 11, ymin = 10 ^ 11, ymax = -10 ^ 11
                Dim v1, v2 As ObjLib.Vector
                v1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                v2 = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                If xmin > v1.X Then xmin = v1.X
                If ymin > v1.Y Then ymin = v1.Y
                If xmin > v2.X Then xmin = v2.X
                If ymin > v2.Y Then ymin = v2.Y

                If xmax < v1.X Then xmax = v1.X
                If ymax < v1.Y Then ymax = v1.Y
                If xmax < v2.X Then xmax = v2.X
                If ymax < v2.Y Then ymax = v2.Y

                ' Both sizes are the box extents divided by 100 and rounded to two decimals. For
                ' example, picks (0,0) and (250,120) give 2.5 and 1.2.
                Dim widt As Double = Math.Round((xmax - xmin) / 100, 2)
                Dim widtfoot As Double = Math.Round((ymax - ymin) / 100, 2)
                Dim v As New List(Of PointF)
                ' The corners run min-min, max-min, max-max, min-max.
                v.Add(New PointF(xmin, ymin))
                v.Add(New PointF(xmax, ymin))
                v.Add(New PointF(xmax, ymax))
                v.Add(New PointF(xmin, ymax))
                CallByName(CallByName(tesisatyetkili, StringTable.GetString1126(), CallType.Get), StringTable.GetSizeMemberName(), CallType.Let, widt)
                CallByName(CallByName(tesisatyetkili, StringTable.GetString1127(), CallType.Get), StringTable.GetSizeMemberName(), CallType.Let, widtfoot)
                CallByName(tesisatyetkili, StringTable.GetString1128(), CallType.Let, v)
                v = Nothing

                CallByName(tesisatyetkili, StringTable.GetString998(), CallType.Method)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.DrawingMode = ObjLib.DrawingMode.none
                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                ' Returns before the shared polyline creation below, leaving DrawingMode_alt
                ' unchanged.
                Exit Sub


            ' Builds a regular polygon with PolygonSide vertices around pick 1.
            Case 2

                ReDim vertices(ObjLib.GeometryHelpers.PolygonSide - 1)
                bittiMi = False
                Dim rmm As Double = 1 'screensiz ciz
                ' The radius is either the 3D distance between picks 1 and 2 or the stored
                ' PolygonRadius.
                If ObjLib.GeometryHelpers.PolygonRadiusScreenON Then
                    rmm = (Math.Sqrt((RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - RibbonSetup.MainForm.CadPolylinePoints(2).Location.X) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z - RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z) ^ 2))
                Else
                    rmm = ObjLib.GeometryHelpers.PolygonRadius
                End If
                Dim rmm_angle As Double = 0

                If ObjLib.GeometryHelpers.PolygonAngleScreenON Then ' рисование полигона на определенном угле
                    Dim x_vc As New ObjLib.Vector(1, 0, 0)
                    Dim rmm_vc As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                    Dim rmm_normal As ObjLib.Vector = rmm_vc.norm()
                    ' Acos of the dot product with world X only yields 0..π, so a negative Y
                    ' mirrors it to 2π − angle. For a pick straight below the centre, the unit
                    ' vector (0,−1) gives π/2, which then becomes 3π/2.
                    rmm_angle = Math.Acos(x_vc.dot_product(x_vc, rmm_normal))
                    If rmm_normal.Y < 0 Then
                        rmm_angle = 2 * Math.PI - rmm_angle
                    End If
                Else
                    rmm_angle = ObjLib.GeometryHelpers.PolygonAngle * Math.PI / 180
                End If
                ' Radius, angle in degrees and centre are written back to GeometryHelpers, so the
                ' next polygon drawn without screen input reuses them.
                ObjLib.GeometryHelpers.PolygonRadius = rmm
                ObjLib.GeometryHelpers.PolygonAngle = rmm_angle * 180 / Math.PI
                ObjLib.GeometryHelpers.PolygonCenter = RibbonSetup.MainForm.CadPolylinePoints(1).Location

                Dim p As ObjLib.Vector = Nothing
                j = 0
                ' The step is 2π/PolygonSide, and the bound stops one step short of a full turn,
                ' plus a fifth of a step. That margin keeps float drift in k from dropping the
                ' last vertex or adding an extra point past the end of vertices. For 6 sides, the
                ' step is ≈1.047 and the bound is angle + 5.236 + 0.209, giving six values of k.
                For k As Double = rmm_angle To (rmm_angle + 2 * Math.PI) - 2 * Math.PI / ObjLib.GeometryHelpers.PolygonSide + 2 * Math.PI / ObjLib.GeometryHelpers.PolygonSide / 5 Step 2 * Math.PI / ObjLib.GeometryHelpers.PolygonSide
                    ' Vertices lie in the UCS plane at centre + X_UCS·r·cos k + Y_UCS·r·sin k,
                    ' while the start angle was measured from world X.
                    Dim u1 As ObjLib.Vector = RibbonSetup.MainForm.X_UCS * rmm * Math.Cos(k)
                    Dim u2 As ObjLib.Vector = RibbonSetup.MainForm.Y_UCS * rmm * Math.Sin(k)
                    p = RibbonSetup.MainForm.CadPolylinePoints(1).Location + u1 + u2
                    vertices(j).Location = p
                    j = j + 1
                Next

        End Select

        ReadActiveLayerStyle(Layer, AktifRenk, CizgiTipi, cizgikalinligi)
        Dim glid As Integer = ObjLib.GeometryHelpers.GetGlID()
        If RibbonSetup.MainForm.BlockEditBaslandi Then
            glid = 0
        End If
        ' Every case that reaches this line leaves bittiMi False when it is passed to the
        ' constructor.
        Dim polyLineObj As ObjLib.PolyLineObj = New ObjLib.PolyLineObj(2, glid, vertices, True, Layer, AktifRenk, bittiMi, CizgiTipi, cizgikalinligi)
        polyLineObj.regenVertex()

        AddEntity(polyLineObj)
        RibbonSetup.MainForm.glControlPaint()
        ' Only DrawingMode is cleared here; DrawingMode_alt keeps its value.
        RibbonSetup.MainForm.DrawingMode = ObjLib.DrawingMode.none
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}


    End Sub


    ''' <summary>
    ''' Registers a finished entity: regenerates it, updates its bounds, adds it to the draw lists
    ''' and the undo history, and repaints unless _drawingBusy is set.
    ''' </summary>
    Sub AddEntity(ByVal w As ObjLib.Entity)
        Dim Layout = w._Layer
        CadCommandHelper.IsDirty = False
        ' Moves the value-input box far off the left edge.
        RibbonSetup.MainForm.TextDegerGirisi.Left = -10000000
        CanvasDrawing.IsSnapEnabled = False


        w.regen()
        w.BBoxupdate()
        RibbonSetup.MainForm.SELECTION_MODE = ObjLib.secimTip.Cizgi_Arc_Poly
        ' With block editing on and a selected block name found, the entity is shifted by the
        ' block origin through MoveEnd and added to that block. It is still added to the global
        ' lists below.
        If RibbonSetup.MainForm.BlockEditBaslandi Then
            If RibbonSetup.MainForm.BlokCollection.Contains(RibbonSetup.MainForm.selectedBlockName) Then
                Dim s_block As ObjLib.Block = RibbonSetup.MainForm.BlokCollection(RibbonSetup.MainForm.selectedBlockName)
                w.MoveEnd(s_block.Origin.X, s_block.Origin.Y, s_block.Origin.Z)
                s_block.AddEntity(w, s_block.Origin)
            End If

        End If

        EntityCommands.EntitiesToDraw.Add(w.Handle)
        EntityCommands.Entities.Add(w)
        ' Handles queued in eklenennesneler are flushed into the draw list with this entity. The
        ' queue is then set to Nothing, so each is added only once.
        If RibbonSetup.MainForm.eklenennesneler IsNot Nothing Then
            For Each eklenen As IntPtr In RibbonSetup.MainForm.eklenennesneler
                EntityCommands.EntitiesToDraw.Add(eklenen)
            Next
            RibbonSetup.MainForm.eklenennesneler = Nothing
        End If
        w.cizilebilir = 1
        ' The sequence number is raised before Ekle, so this creation gets its own undo step, with
        ' w passed as both of the first two arguments.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        RibbonSetup.MainForm.UndoClass.Ekle(w, w, Nothing, ObjLib.UndoRedoEvent.YaratmaGeriAlindi, RibbonSetup.MainForm.UndoClass.SiraNo)
        If Not My.Forms.ToolbarForm.UndoButton.Enabled Then
            My.Forms.ToolbarForm.UndoButton.Enabled = True
        End If

        ' When _drawingBusy is set, the repaint, display-list rebuild, selection drawing and
        ' background capture are all skipped.
        If Not _drawingBusy Then
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.DrawingMode = 0
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            ' The display list is rebuilt after the entity has joined EntitiesToDraw.
            EntityCommands.BuildDisplayList()
            Gl.glLineWidth(1)
            SceneRenderer.DrawSelection()
            RibbonSetup.MainForm.savebackgroundimage()
            Dim aktifviewportno As Integer = RibbonSetup.MainForm.activePage.activeViewPortSay
        End If
    End Sub


    ''' <summary>
    ''' Fills the four ByRef values from the active page. If LayerCollection is Nothing, nothing is
    ''' assigned and the caller's starting values stay: a Nothing layer, a new colour, a Nothing
    ''' line type and W_Reset in the callers here.
    ''' </summary>
    Sub ReadActiveLayerStyle(ByRef Layer As ObjLib.Layers, ByRef AktifRenk As ObjLib.AciColor, ByRef CizgiTipi As ObjLib.CizgiTipi, ByRef cizgikalinligi As ObjLib.LineWeight)
        If RibbonSetup.MainForm.activePage.LayerCollection IsNot Nothing Then
            ' If there is no active layer, or its name is no longer in the collection, the
            ' default-named layer is used. Otherwise the layer is looked up by name, so the
            ' collection's own instance is returned.
            If RibbonSetup.MainForm.activePage.ActiveLayerIndex Is Nothing Then RibbonSetup.MainForm.activePage.ActiveLayerIndex = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.GetDefaultLayerName())
            If Not RibbonSetup.MainForm.activePage.LayerCollection.ContainsKey(RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name) Then
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.GetDefaultLayerName())
                Layer = RibbonSetup.MainForm.activePage.ActiveLayerIndex
            Else
                Layer = RibbonSetup.MainForm.activePage.LayerCollection(RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name)
            End If
            AktifRenk = RibbonSetup.MainForm.activePage.ActiveColorIndex
            CizgiTipi = RibbonSetup.MainForm.activePage.ActiveLineType
            cizgikalinligi = RibbonSetup.MainForm.activePage.ActiveLineWeight

        End If
    End Sub



End Module

End Namespace
