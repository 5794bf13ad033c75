' Prints the active drawing page onto a GDI+ Graphics surface and also holds smaller form helpers
' for commands, cursors, coordinate styles, object tracking and symbol insertion. Printing runs in
' a fixed order: an optional background map image, then the entities of each printable layer with
' their colours and pen widths resolved, then white masks around the printer window. Page
' coordinates come from drawing coordinates as x*scale1 - pt.X and -(y*scale1 - pt.Y), so y is
' flipped. Most helpers read and write shared state on RibbonSetup.MainForm, such as the active
' page, the polyline points and the tracking slots. Option Compare Text makes every "=" between
' strings in this file case-insensitive.
Option Compare Text
Imports Tao.OpenGl
Imports App
Imports App.Resources
Namespace AlnoRen
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each entity's transform is saved and restored around it, so no entity's translation or
    ''' rotation carries over to the next one. Line widths are scaled by lineweightScaleFac, a
    ''' form-level field that this method sets before any pen is built.
    ''' </summary>
    Sub printPage(ByVal Gr As Graphics, ByVal printerpaperWidth As Single, ByVal PrinterpageHeight As Single, ByVal offsetPt As ObjLib.Vector, ByVal scale1 As Double, ByVal forceBlack As Boolean, ByVal PrintArea As Integer, ByVal ScaleLineWeight As Boolean, ByVal scaleMilimeterMeter As Double)
        ' The flag is copied into form-level state, and the parameter is also used directly below.
        MyforceBlack = forceBlack
        Dim entHandle As New Runtime.InteropServices.GCHandle
        Dim ent As ObjLib.Entity = Nothing
        Dim pt As ObjLib.Vector
        ' pt is the page's top-left corner in scaled drawing units, taken from the print center
        ' minus half the paper size times ten. Example: center (100,50), scale1 2, paper 21 by
        ' 29.7, zero offset gives pt = (200-105, 100+148.5) = (95, 248.5).
        pt.X = MainForm.ActivePrintPrev.PrintCenter.X * scale1 - printerpaperWidth * 10 / 2 - offsetPt.X
        pt.Y = MainForm.ActivePrintPrev.PrintCenter.Y * scale1 + PrinterpageHeight * 10 / 2 - offsetPt.Y


        ' The default area is the viewport's screen rectangle, and PrintArea 2 uses the printer
        ' window instead. recpaint is only read by the PrintArea 1 and 2 filter below.
        Dim recpaint As RectangleF = RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect
        If PrintArea = 2 Then recpaint = MainForm.ActivePrintPrev.PrinterWindowRect

        ' Without ScaleLineWeight, pens grow only by the millimetre/metre factor. With it, they
        ' grow with the drawing scale, so a 0.35 weight at scale1 2 becomes a 0.7 pen.
        lineweightScaleFac = 1 * scaleMilimeterMeter
        If ScaleLineWeight Then lineweightScaleFac = scale1
        'basetaki resmi çiz
        If activePage.activeViewPort.MapObjVar = True And EnhTabActive = False Then
            ' The map background is used only when the viewport has a map and the enhanced tab is
            ' not active. The GL view is rendered and saved as a bitmap, then wrapped in a
            ' temporary image entity that covers the screen rectangle.
            Try
                Call glControlPaint_print()
                savebackgroundimage_print()
                If InstalledImages.Contains(StringTable.CachedString1499()) Then InstalledImages.Remove(StringTable.CachedString1499())
                Dim rec1 = activePage.activeViewPort.ScreenRect
                Dim images1 As ObjLib.Images
                images1 = New ObjLib.Images
                Dim pts1(3) As ObjLib.Vector
                pts1(0) = New ObjLib.Vector(rec1.X, rec1.Y)
                pts1(1) = New ObjLib.Vector(rec1.X + rec1.Width, rec1.Y)
                pts1(2) = New ObjLib.Vector(rec1.X + rec1.Width, rec1.Y + rec1.Height)
                pts1(3) = New ObjLib.Vector(rec1.X, rec1.Y + rec1.Height)
                With images1
                    ._ImageName = StringTable.CachedString1499()
                    ' The origin is the centroid of the four corners, and the corner points are
                    ' stored relative to it. Example: rect (0,0,100,50) gives origin (50,25) and
                    ' points (-50,-25), (50,-25), (50,25), (-50,25).
                    ._origin = (pts1(0) + pts1(1) + pts1(2) + pts1(3)) / 4
                    .Points = {pts1(0) - ._origin, pts1(1) - ._origin, pts1(2) - ._origin, pts1(3) - ._origin}
                    ._ImageScaleX = 1
                    ._ImageScaley = 1
                    ' The texture coordinates map the whole bitmap onto the corners in the same
                    ' order as Points.
                    .TextCoordinate = {New ObjLib.Vector(0, 0), New ObjLib.Vector(1, 0), New ObjLib.Vector(1, 1), New ObjLib.Vector(0, 1)}
                End With
                Dim InstallImage1 As New ObjLib.InstalledImageStructure
                InstallImage1.imageName = StringTable.CachedString1499()
                InstallImage1.image = BackGroundimageBmp
                ' A new texture ID is requested on every print.
                InstallImage1.ID = ObjLib.GeometryHelpers.GetTextureID()
                If RibbonSetup.MainForm.InstalledImages.Contains(InstallImage1.imageName) = False Then RibbonSetup.MainForm.InstalledImages.Add(InstallImage1, InstallImage1.imageName)
                ' The transform is reset so the image is placed only by pt and scale1. Restoring
                ' afterwards keeps the caller's state for the entity loop.
                Dim Gs As System.Drawing.Drawing2D.GraphicsState = Gr.Save
                Gr.ResetTransform()

                images1.Print(Gr, New Pen(Color.White, 1), pt, New ObjLib.Vector(scale1, scale1))
                Gr.Restore(Gs)
                images1 = Nothing
            Catch ex As Exception
                ' Any failure in the background step is shown to the user, and printing continues
                ' with the entities.
                MsgBox(ex.Message)
            End Try

        End If
        ' Counts the entities that pass the print-area filter.
        Dim AdetID As Integer = 0
        ' While a block edit is in progress, all layers are skipped and only the print-window
        ' masking still runs.
        If BlockEditBaslandi = True Then GoTo skip1
        For Each layer1 As ObjLib.Layers In activePage.LayerCollection.Values
            ' Only layers that are visible, not frozen and marked for plotting are printed.
            If layer1.IsVisible = True And layer1.isFrozen = False Then
                If layer1.Plot = True Then
                    ' Maps the layer's weight enum to a nominal width. LineWDefault gives 0.25,
                    ' the same as LineW025, and any enum value not listed keeps the 0.1 fallback.
                    Dim LayerLineWeight As Double = 0.1
                    Select Case layer1._LineWeight
                        Case ObjLib.LineWeight.LineWDefault : LayerLineWeight = 0.25
                        Case ObjLib.LineWeight.LineW0 : LayerLineWeight = 0.01
                        Case ObjLib.LineWeight.LineW005 : LayerLineWeight = 0.05
                        Case ObjLib.LineWeight.LineW009 : LayerLineWeight = 0.09
                        Case ObjLib.LineWeight.LineW013 : LayerLineWeight = 0.13
                        Case ObjLib.LineWeight.LineW015 : LayerLineWeight = 0.15
                        Case ObjLib.LineWeight.LineW018 : LayerLineWeight = 0.18
                        Case ObjLib.LineWeight.LineW020 : LayerLineWeight = 0.2
                        Case ObjLib.LineWeight.LineW025 : LayerLineWeight = 0.25
                        Case ObjLib.LineWeight.LineW030 : LayerLineWeight = 0.3
                        Case ObjLib.LineWeight.LineW035 : LayerLineWeight = 0.35
                        Case ObjLib.LineWeight.LineW040 : LayerLineWeight = 0.4
                        Case ObjLib.LineWeight.LineW050 : LayerLineWeight = 0.5
                        Case ObjLib.LineWeight.LineW053 : LayerLineWeight = 0.53
                        Case ObjLib.LineWeight.LineW060 : LayerLineWeight = 0.6
                        Case ObjLib.LineWeight.LineW070 : LayerLineWeight = 0.7
                        Case ObjLib.LineWeight.LineW080 : LayerLineWeight = 0.8
                        Case ObjLib.LineWeight.LineW090 : LayerLineWeight = 0.9
                        Case ObjLib.LineWeight.LineW100 : LayerLineWeight = 1.0
                        Case ObjLib.LineWeight.LineW106 : LayerLineWeight = 1.06
                        Case ObjLib.LineWeight.LineW120 : LayerLineWeight = 1.2
                        Case ObjLib.LineWeight.LineW140 : LayerLineWeight = 1.4
                        Case ObjLib.LineWeight.LineW158 : LayerLineWeight = 1.58
                        Case ObjLib.LineWeight.LineW200 : LayerLineWeight = 2.0
                        Case ObjLib.LineWeight.LineW211 : LayerLineWeight = 2.11
                    End Select
                    LayerLineWeight *= lineweightScaleFac
                    Dim LayerRenk As Color
                    LayerRenk = Color.FromArgb(layer1.color.R, layer1.color.G, layer1.color.B)
                    ' A pure white layer colour would vanish on white paper, so it prints black.
                    ' forceBlack then overrides every layer colour.
                    If LayerRenk.R = 255 And LayerRenk.G = 255 And LayerRenk.B = 255 Then LayerRenk = Color.Black
                    If forceBlack = True Then LayerRenk = Color.Black
                    Dim LayerPen As New Pen(LayerRenk, LayerLineWeight)
                    Dim Entpen2 As Pen = Nothing

                    ' Entities are stored as GCHandle pointers, and FromIntPtr recovers the
                    ' managed object without freeing the handle.
                    For Each ent1Handle As IntPtr In layer1.CollectionEntities
                        entHandle = Runtime.InteropServices.GCHandle.FromIntPtr(ent1Handle)
                        ent = CType(entHandle.Target, ObjLib.Entity)
                        ' cizilebilir is cleared on every entity before the filter runs. PrintArea
                        ' 0 keeps everything, while 1 and 2 keep entities whose bounding box lies
                        ' inside or overlaps recpaint. Any other value prints nothing from the
                        ' layers.
                        ent.cizilebilir = 0
                        Select Case PrintArea
                            Case 0
                                ent.cizilebilir = 1
                            Case 1, 2
                                If recpaint.Contains(ent.BOundingBox) Then
                                    ent.cizilebilir = 1
                                ElseIf recpaint.IntersectsWith(ent.BOundingBox) Then
                                    ent.cizilebilir = 1
                                End If
                        End Select
                        If ent.cizilebilir = 1 Then
                            AdetID += 1
                            Dim LineWidth As Double = 1 / 4
                            Dim EntRenk As Color
                            ' True colour uses the entity's RGB, index 256 or 0 takes the already
                            ' adjusted layer colour, and any other index uses the entity's own
                            ' RGB.
                            If ent._Color.UseTrueColor = True Then
                                EntRenk = Color.FromArgb(ent._Color.R, ent._Color.G, ent._Color.B)
                            ElseIf ent._Color.Index = 256 Or ent._Color.Index = 0 Then
                                EntRenk = LayerRenk
                            Else
                                EntRenk = Color.FromArgb(ent._Color.R, ent._Color.G, ent._Color.B)
                            End If
                            ' For index 7, white and black swap. Other colours under index 7 are
                            ' unchanged.
                            If ent._Color.Index = 7 Then
                                If EntRenk.R = 255 And EntRenk.G = 255 And EntRenk.B = 255 Then
                                    EntRenk = Color.Black
                                ElseIf EntRenk.R = 0 And EntRenk.G = 0 And EntRenk.B = 0 Then
                                    EntRenk = Color.White
                                End If
                            End If

                            If ent._Color.UseTrueColor = False Then
                                If ent._Color.Index = 256 Or ent._Color.Index = 0 Then
                                    If ent._Layer.color.Index = 7 Then
                                        If ent._Layer.color.R = 255 And ent._Layer.color.G = 255 And ent._Layer.color.B = 255 Then
                                            EntRenk = Color.Black
                                        ElseIf ent._Layer.color.R = 0 And ent._Layer.color.G = 0 And ent._Layer.color.B = 0 Then
                                            EntRenk = Color.White
                                        End If
                                    End If
                                End If
                            End If
                            ' forceBlack wins over every colour rule above.
                            If forceBlack = True Then EntRenk = Color.Black
                            ' BYBLOCK and BYlayer reuse the layer pen width, which is already
                            ' scaled. Explicit weights are looked up against the layer pen and
                            ' then scaled here.
                            If ent._LineWeight = ObjLib.LineWeight.LineWBYBLOCK Or ent._LineWeight = ObjLib.LineWeight.LineWBYlayer Then
                                LineWidth = LayerPen.Width
                            Else
                                LineWidth = ObjLib.GeometryHelpers.GetPenWidthPrint(ent._LineWeight, LayerPen) * lineweightScaleFac
                            End If

                            Entpen2 = New Pen(EntRenk, LineWidth)
                            Dim Gs As System.Drawing.Drawing2D.GraphicsState = Gr.Save
                            Gr.ResetTransform()
                            Select Case ent.Type
                                Case ObjLib.EntityType.PolyLine
                                    Dim pline1 As ObjLib.PolyLineObj = CType(ent, ObjLib.PolyLineObj)

                                    ' For a clip-path polyline linked to an insert, the insert's
                                    ' region flag is cleared. The polyline's bounding box is
                                    ' shifted by the offsets read late-bound from the document's
                                    ' filter object. The insert's region is then printed under the
                                    ' insert's origin and rotation.
                                    If pline1.TypeAlt = ObjLib.Entity.enmSubGroupEntity.ClipPath Then
                                        If pline1.spatial_filter_ref_handle <> Nothing Then 'scale_insert varsa Path düzeltici insertdır.
                                            entHandle = Runtime.InteropServices.GCHandle.FromIntPtr(pline1.spatial_filter_ref_handle)
                                            Dim insert1 As ObjLib.BlockInsert = CType(entHandle.Target, ObjLib.BlockInsert)
                                            insert1.clipregionvar = False
                                            Dim filter As Object = CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString1395(), CallType.Get), StringTable.GetString863(), CallType.Get)
                                            Dim regionpath1 As RectangleF = pline1.BOundingBox
                                            regionpath1.X = CSng(regionpath1.X + CallByName(filter, StringTable.OffsetXMemberName(), CallType.Get))
                                            regionpath1.Y = CSng(regionpath1.Y + CallByName(filter, StringTable.OffsetYMemberName(), CallType.Get))
                                            Dim xx As Single = insert1.Origin.X * scale1 - pt.X
                                            Dim yy As Single = insert1.Origin.Y * scale1 - pt.Y
                                            ' The y translation is negated because page y grows
                                            ' downward while drawing y grows upward. The angle is
                                            ' negated for the same flip.
                                            Gr.TranslateTransform(xx, -yy)
                                            Gr.RotateTransform(-insert1.Angle.Z)
                                            insert1.PrintRegion(Gr, Entpen2, pt, New ObjLib.Vector(scale1, scale1), regionpath1)

                                        End If
                                    End If
                                ' The entity is cast to BlockInsert and moved to its origin and
                                ' rotation before ent.Print runs below.
                                Case 9
                                    Dim insert As ObjLib.BlockInsert = CType(ent, ObjLib.BlockInsert)
                                    Dim xx As Single = insert.Origin.X * scale1 - pt.X
                                    Dim yy As Single = insert.Origin.Y * scale1 - pt.Y
                                    Gr.TranslateTransform(xx, -yy)
                                    Gr.RotateTransform(-insert.Angle.Z)
                            End Select

                            ' Every kept entity is printed here, including clip paths that were
                            ' already region-printed above, under whatever transform the Select
                            ' set.
                            ent.Print(Gr, Entpen2, pt, New ObjLib.Vector(scale1, scale1))
                            Gr.Restore(Gs)
                            ' A new pen is made and disposed for each entity, because colour and
                            ' width can differ per entity.
                            Entpen2.Dispose()
                            Entpen2 = Nothing
                        End If
                    Next
                    ' Dispose the layer pen once every entity on the layer has been printed.
                    LayerPen.Dispose()
                End If 'If layer1.Plot = True Then
            End If
        Next 'Loop over layers
' The block-edit branch jumps here, so the masking step below runs in both cases.
skip1:
        ' This test reads the print preview's PrintAreaMethod, not the PrintArea parameter. With
        ' method 2, four white polygons reaching 100000 drawing units out cover what the overlap
        ' test let spill outside the printer window. They cover the strip left of X, the strip
        ' right of X+Width, the band past Y+Height and the band below Y.
        If MainForm.ActivePrintPrev.PrintAreaMethod = 2 Then
            Dim rectPrint As RectangleF = MainForm.ActivePrintPrev.PrinterWindowRect
            Dim fillBrush As New SolidBrush(Color.White)
            Dim x1 As Double = (rectPrint.X - 100000) * scale1 - pt.X
            Dim y1 As Double = (rectPrint.Y - 100000) * scale1 - pt.Y
            Dim x2 As Double = rectPrint.X * scale1 - pt.X
            Dim y2 As Double = (rectPrint.Y - 100000) * scale1 - pt.Y
            Dim x3 As Double = rectPrint.X * scale1 - pt.X
            Dim y3 As Double = (rectPrint.Y + 100000) * scale1 - pt.Y
            Dim x4 As Double = (rectPrint.X - 100000) * scale1 - pt.X
            Dim y4 As Double = (rectPrint.Y + 100000) * scale1 - pt.Y
            ' Every y value is negated to match the page's downward y axis used for the entities.
            Dim pointsFill() As PointF = {New PointF(x1, -y1), New PointF(x2, -y2), New PointF(x3, -y3), New PointF(x4, -y4)}
            Gr.FillPolygon(fillBrush, pointsFill)

            x1 = (rectPrint.X + rectPrint.Width) * scale1 - pt.X
            y1 = (rectPrint.Y - 100000) * scale1 - pt.Y
            x2 = (rectPrint.X + rectPrint.Width + 100000) * scale1 - pt.X
            y2 = (rectPrint.Y - 100000) * scale1 - pt.Y
            x3 = (rectPrint.X + rectPrint.Width + 100000) * scale1 - pt.X
            y3 = (rectPrint.Y + rectPrint.Width + 100000) * scale1 - pt.Y
            x4 = (rectPrint.X + rectPrint.Width) * scale1 - pt.X
            y4 = (rectPrint.Y + 100000) * scale1 - pt.Y
            pointsFill = {New PointF(x1, -y1), New PointF(x2, -y2), New PointF(x3, -y3), New PointF(x4, -y4)}
            Gr.FillPolygon(fillBrush, pointsFill)

            x1 = (rectPrint.X - 100000) * scale1 - pt.X
            y1 = (rectPrint.Y + rectPrint.Height) * scale1 - pt.Y
            x2 = (rectPrint.X + rectPrint.Width + 100000) * scale1 - pt.X
            y2 = (rectPrint.Y + rectPrint.Height) * scale1 - pt.Y
            x3 = (rectPrint.X + rectPrint.Width + 100000) * scale1 - pt.X
            y3 = (rectPrint.Y + rectPrint.Height + 100000) * scale1 - pt.Y
            x4 = (rectPrint.X - 100000) * scale1 - pt.X
            y4 = (rectPrint.Y + rectPrint.Height + 100000) * scale1 - pt.Y
            pointsFill = {New PointF(x1, -y1), New PointF(x2, -y2), New PointF(x3, -y3), New PointF(x4, -y4)}
            Gr.FillPolygon(fillBrush, pointsFill)

            x1 = (rectPrint.X - 100000) * scale1 - pt.X
            y1 = (rectPrint.Y - 100000) * scale1 - pt.Y
            x2 = (rectPrint.X + rectPrint.Width + 100000) * scale1 - pt.X
            y2 = (rectPrint.Y - 100000) * scale1 - pt.Y
            x3 = (rectPrint.X + rectPrint.Width + 1000) * scale1 - pt.X
            y3 = (rectPrint.Y) * scale1 - pt.Y
            x4 = (rectPrint.X - 100000) * scale1 - pt.X
            y4 = (rectPrint.Y) * scale1 - pt.Y
            pointsFill = {New PointF(x1, -y1), New PointF(x2, -y2), New PointF(x3, -y3), New PointF(x4, -y4)}
            Gr.FillPolygon(fillBrush, pointsFill)
            ' Dispose the shared brush once all four strips are filled.
            fillBrush.Dispose()

        End If 'If MainForm.ActivePrintPrev.PrintAreaMethod = 2 Then

    End Sub
    ''' <summary>
    ''' Keeps LastCommand in most-recent-last order. An existing command is removed and added again
    ''' so it moves to the end, and a command never appears twice.
    ''' </summary>
    Sub LastCommandEkle(ByVal Komut As String)
        ' The ignored command is rejected with or without surrounding spaces. Because of Option
        ' Compare Text, the check ignores case.
        If Komut = StringTable.IgnoredCommandName() Or Trim(Komut) = StringTable.IgnoredCommandName() Then Exit Sub
        If LastCommand.Contains(Komut) = False Then
            LastCommand.Add(Komut, Komut)
        Else
            LastCommand.Remove(Komut)
            LastCommand.Add(Komut, Komut)
        End If
    End Sub

    ''' <summary>
    ''' Value 0 sets Cartesian, 1 sets Polar and 2 sets Circular, which is shown through the
    ''' Cylindrical menu item. Each case checks exactly one of the first three items, Spherical is
    ''' always unchecked, and any other value changes nothing.
    ''' </summary>
    Sub KoordinatStyleChange(CoordStyle As Integer)
        Select Case CoordStyle
            Case 0
                RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyle = ObjLib.CoordType.Cartesian
                MainForm.Cartesion1ToolStripMenuItem.Checked = True
                MainForm.PolarToolStripMenuItem.Checked = False
                MainForm.CylindricalToolStripMenuItem.Checked = False
                MainForm.SphericalToolStripMenuItem.Checked = False
            Case 1
                RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyle = ObjLib.CoordType.Polar
                MainForm.Cartesion1ToolStripMenuItem.Checked = False
                MainForm.PolarToolStripMenuItem.Checked = True
                MainForm.CylindricalToolStripMenuItem.Checked = False
                MainForm.SphericalToolStripMenuItem.Checked = False
            Case 2
                RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyle = ObjLib.CoordType.Circular
                MainForm.Cartesion1ToolStripMenuItem.Checked = False
                MainForm.PolarToolStripMenuItem.Checked = False
                MainForm.CylindricalToolStripMenuItem.Checked = True
                MainForm.SphericalToolStripMenuItem.Checked = False
        End Select
    End Sub

    Sub CursorChange()
        ' When the zoom-in cursor is on SimpleOpenGlControl1, the method returns early and changes
        ' neither the cursor nor the tolerance.
        If RibbonSetup.MainForm.SimpleOpenGlControl1.Cursor = RibbonSetup.MainForm.zoomincursor Then Exit Sub
        RibbonSetup.MainForm.ActiveGlControl.Cursor = Blankcursor
        RibbonSetup.CurrentCursor = Blankcursor
        Me.Cursor = Blankcursor
        ' The tolerance starts at 1 and follows the active line weight only when line weights are
        ' shown. By-layer takes the active layer's weight, if there is one.
        CanvasDrawing.LineTolerance = 1
        If RibbonSetup.MainForm.ShowLineWeight Then
            If RibbonSetup.MainForm.activePage.ActiveLineWeight = ObjLib.LineWeight.LineWBYlayer Then
                If Not RibbonSetup.MainForm.activePage.ActiveLayerIndex Is Nothing Then
                    CanvasDrawing.LineTolerance = ObjLib.LineWeightForm.getWeightfromType(RibbonSetup.MainForm.activePage.ActiveLayerIndex._LineWeight)
                End If
            Else
                CanvasDrawing.LineTolerance = ObjLib.LineWeightForm.getWeightfromType(RibbonSetup.MainForm.activePage.ActiveLineWeight)
            End If
            ' The weight is converted by the screen thickness setting over 2.645833333 and then
            ' kept at least 1. Example: a weight of 0.5 with a setting of 10 gives about 1.89.
            CanvasDrawing.LineTolerance *= ObjLib.GeometryHelpers.EkranKalinlikAyari / 2.645833333
            If CanvasDrawing.LineTolerance < 1 Then CanvasDrawing.LineTolerance = 1
            If CanvasDrawing.LineTolerance > 1 Then CanvasDrawing.LineTolerance *= 1
        End If
        ' While a cursor timer exists, the GL control shows an arrow instead of the blank cursor
        ' set above.
        If CadCommandHelper.CursorTimer IsNot Nothing Then
            RibbonSetup.MainForm.ActiveGlControl.Cursor = Cursors.Arrow
        End If
    End Sub
    ''' <summary>
    ''' Returns the first Path polyline, in layer and entity order, whose last vertex is strictly
    ''' closer than tolerans to pt, or Nothing if none is. Layers are read late-bound from the
    ''' active document and must be visible and not frozen, but plot status is not checked.
    ''' </summary>
    Function GetIletkenByPt(pt As ObjLib.Vector, tolerans As Double) As ObjLib.PolyLineObj 'kosullar blokasreginde kullanılıyor
        For Each layer1 As ObjLib.Layers In CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
            If layer1.IsVisible = True And layer1.isFrozen = False Then
                Dim entHandle As New Runtime.InteropServices.GCHandle
                Dim ent As ObjLib.Entity
                For Each ent1Handle As IntPtr In layer1.CollectionEntities
                    entHandle = Runtime.InteropServices.GCHandle.FromIntPtr(ent1Handle)
                    ent = CType(entHandle.Target, ObjLib.Entity)
                    If ent.Type = ObjLib.EntityType.PolyLine Then
                        If ent.TypeAlt = ObjLib.Entity.enmSubGroupEntity.Path Then
                            Dim pline1 As ObjLib.PolyLineObj = CType(ent, ObjLib.PolyLineObj)
                            ' Only the final vertex is compared. Example: an end at (3,4) with pt
                            ' (0,0) gives 5, which fails when tolerans is 5.
                            Dim dis1 As Double = (pline1.Points(pline1.Points.Count - 1).Location - pt).Lenght
                            If dis1 < tolerans Then
                                Return pline1
                            End If
                        End If
                    End If
                Next
            End If 'If layer1.IsVisible = True
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Collects every Path polyline on a visible, unfrozen layer whose last vertex falls inside the
    ''' insert's bounding box. The list is empty when none match.
    ''' </summary>
    Public Function GetIletkenByInsertRegion(insert1 As ObjLib.BlockInsert) As List(Of ObjLib.PolyLineObj)
        Dim bbox As RectangleF = insert1.BOundingBox
        Dim ptf As PointF
        ptf = New PointF
        Dim Result As New List(Of ObjLib.PolyLineObj)
        For Each layer1 As ObjLib.Layers In CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
            If layer1.IsVisible = True And layer1.isFrozen = False Then
                Dim entHandle As New Runtime.InteropServices.GCHandle
                Dim ent As ObjLib.Entity
                For Each ent1Handle As IntPtr In layer1.CollectionEntities
                    entHandle = Runtime.InteropServices.GCHandle.FromIntPtr(ent1Handle)
                    ent = CType(entHandle.Target, ObjLib.Entity)
                    If ent.Type = ObjLib.EntityType.PolyLine Then
                        If ent.TypeAlt = ObjLib.Entity.enmSubGroupEntity.Path Then
                            Dim pline1 As ObjLib.PolyLineObj = CType(ent, ObjLib.PolyLineObj)
                            Dim endPt As ObjLib.Vector = pline1.Points(pline1.Points.Count - 1).Location
                            ptf.X = endPt.X
                            ptf.Y = endPt.Y
                            ' The end point is narrowed to Single for RectangleF.Contains, which
                            ' includes the left and top edges but excludes the right and bottom
                            ' ones.
                            If bbox.Contains(ptf) Then Result.Add(pline1)
                        End If
                    End If
                Next
            End If 'If layer1.IsVisible = True
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Fills tracking slot 0 with candidate angles in radians for vertex NumberofCadPt of the
    ''' polyline in progress. Nothing happens for index 1 or lower, and the slot's previous angle
    ''' list is replaced.
    ''' </summary>
    Sub otrackPolyPtEkle(ByVal Pt As ObjLib.Vector, ByVal NumberofCadPt As Integer)
        If NumberofCadPt > 1 Then
            Dim otrID As Integer = 0
            RibbonSetup.MainForm.SecimOTracks(otrID).Pt = Pt
            RibbonSetup.MainForm.SecimOTracks(otrID).ObjeNo = 1
            RibbonSetup.MainForm.CurrentSecimOTracksNo = otrID
            RibbonSetup.MainForm.SecimOTracks(otrID).Acilar = New ArrayList

            ' Example: a polar increment of 90 adds 0, π/2, π and 3π/2, and the extra polar angles
            ' follow. These entries are added without a duplicate check.
            If RibbonSetup.MainForm.OTRACK = True Or RibbonSetup.MainForm.OTRACK_GECICI = True Then
                'Step 1: Polar Acilari Ekle
                For Angle1 As Double = 0 To 360 - RibbonSetup.MainForm.PolarIncrementAngle Step RibbonSetup.MainForm.PolarIncrementAngle
                    RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(Angle1 * Math.PI / 180.0)
                Next
                For ptr As Integer = 0 To RibbonSetup.MainForm.PolarAcilar.Count - 1
                    RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(RibbonSetup.MainForm.PolarAcilar(ptr) * Math.PI / 180)
                Next
            End If
            'Steps 2: Polyline polar edge Noktalari
            Dim vec1 As New ObjLib.Vector
            ' GetAngle's degrees are turned into radians. Both the direction to the previous
            ' vertex and its opposite are added, and the opposite can exceed 2π because it is not
            ' wrapped.
            vec1 = (RibbonSetup.MainForm.CadPolylinePoints(NumberofCadPt - 1).Location - Pt).norm 'seçim ptsi ile diğer polyline ptler arasındaki açı :1
            Dim ang1 As Double = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0), vec1) * Math.PI / 180.0
            ' ArrayList.Contains compares boxed doubles exactly, so angles that differ only by
            ' rounding are both kept.
            If RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Contains(ang1) = False Then RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(ang1)
            If RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Contains(ang1 + Math.PI) = False Then RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(ang1 + Math.PI)

            ' The next vertex is used only when NumberofCadPt is not the last index.
            If NumberofCadPt < RibbonSetup.MainForm.CadPolylinePoints.Count - 1 Then
                vec1 = (RibbonSetup.MainForm.CadPolylinePoints(NumberofCadPt + 1).Location - Pt).norm 'seçim ptsi ile diğer polyline ptler arasındaki açı :1
                ang1 = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0), vec1) * Math.PI / 180.0
                If RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Contains(ang1) = False Then RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(ang1)
                If RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Contains(ang1 + Math.PI) = False Then RibbonSetup.MainForm.SecimOTracks(otrID).Acilar.Add(ang1 + Math.PI)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Has an event-handler signature; it moves focus to the page tabs and restores the arrow
    ''' cursor.
    ''' </summary>
    Private Sub FocusTabAndArrowCursor(sender As Object, e As EventArgs)
        PageTabs.Focus()
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Turns the GL control flag off before starting the symbol command.
    ''' </summary>
    Sub SEMBOLAL()
        RibbonSetup.MainForm.GlControlActive = False
        CadCommandHelper.StartCommand(StringTable.SymbolCommandName())
    End Sub
    ''' <summary>
    ''' Builds a fresh insert tool for the block chosen in BlockInsertForm, with unit scale, the
    ''' symbol layer and colour index 256. The polyline points are set before Ekle runs, because
    ''' Ekle is called last with this state in place.
    ''' </summary>
    Sub SEMBOLALBitir(ByVal RefPt As ObjLib.Vector)
        CanvasDrawing.BlockInsertTool = Nothing
        CanvasDrawing.BlockInsertTool = New ObjLib.BlockInsert
        CanvasDrawing.BlockInsertTool.Scale = New ObjLib.Vector(1, 1, 1)
        CanvasDrawing.BlockInsertTool.BlockName = ObjLib.BlockInsertForm.BlockName
        CanvasDrawing.BlockInsertTool.blok1 = CType(RibbonSetup.MainForm.BlokCollection(ObjLib.BlockInsertForm.BlockName), ObjLib.Block)
        CanvasDrawing.BlockInsertTool._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.SymbolLayerName())
        CanvasDrawing.BlockInsertTool._Color = New ObjLib.AciColor(256)
        ' A two-element array: the reference point goes in slot 1, and slot 0 keeps its default
        ' value.
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {}
        RibbonSetup.MainForm.CadPolylinePoints(1).Location = RefPt
        GlControlActive = False
        DrawingCommands.Ekle()
    End Sub

    ''' <summary>
    ''' Passes the viewport straight to the scene renderer.
    ''' </summary>
    Sub kameraayarigonder(ByVal vport As ObjLib.ViewPortStructure)
        SceneRenderer.ApplyViewport(vport)
    End Sub
    ''' <summary>
    ''' Passes the text to the command handler unchanged.
    ''' </summary>
    Sub prosesegonder(ByVal str1 As String)
        CadCommandHelper.HandleCommand(str1)
    End Sub
    ''' <summary>
    ''' Only stores the text in RibbonSetup.EmptySetting.
    ''' </summary>
    Sub komutlevelegonder(ByVal str1 As String)
        RibbonSetup.EmptySetting = str1
    End Sub
    ''' <summary>
    ''' The revolve path is whatever entity the command helper has selected.
    ''' </summary>
    Function getRevolvePath() As ObjLib.Entity
        Return CadCommandHelper.SelectedEntity
    End Function
    ''' <summary>
    ''' The revolve or sweep object is the entity currently hovered.
    ''' </summary>
    Function getRevolveSweepNesne() As ObjLib.Entity
        Return CadCommandHelper.HoveredEntity
    End Function
End Class

End Namespace
