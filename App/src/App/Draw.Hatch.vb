' Picks the closed region under a mouse click for hatching. It renders boundary segments into the
' OpenGL back buffer in colors that encode their IDs, then reads the pixels back. SelectRegionAt
' drives the steps: FloodFillPixels fills background pixels outward from the click and records
' every ID-colored pixel it meets in EntityCommands.SelectedHandles; DrawSelectionOverlay then
' redraws the candidate segments, narrows EntityCommands.Dimensions and calls BuildRegions.
' BuildRegions chains segments through TraceRegion and AppendArcPoints into polygons in
' EntityCommands.Texts, and the overlay writes the smallest polygon containing the mouse, plus the
' polygons inside it, into EntityCommands.ViewStacks. pixelStates from the fill is read again by
' the overlay, so FloodFillPixels must run first, and Option Compare Text makes string comparisons
' case-insensitive.
Option Compare Text
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

Namespace App
    Module RegionHatcher
        Public BoundaryCount As Integer
        ''' <summary>
        ''' Visited map for the GL-reading CheckPixel, keyed by X and Y joined with
        ''' GeometryHelpers.virgL. A value of 1 marks a pixel already handled and 2 marks a pixel
        ''' whose color decoded to an entity ID; both FloodFillPixels and DrawSelectionOverlay clear
        ''' it.
        ''' </summary>
        Private visitedPixels As New Hashtable
        ''' <summary>
        ''' Color the two-argument CheckPixel treats as open space: only pixels matching it exactly
        ''' in R, G and B are pushed for further filling.
        ''' </summary>
        Private fillColor As New ObjLib.AciColor
        ''' <summary>
        ''' Pending pixels of the flood fill, popped last-in first-out. It exists only while
        ''' FloodFillPixels runs and is set to Nothing afterwards, so both CheckPixel overloads,
        ''' which push onto it, must be called from inside that loop.
        ''' </summary>
        Private pixelStack As Stack
        ''' <summary>
        ''' Per-pixel fill state laid out parallel to the RGB byte buffer, three entries per pixel
        ''' holding the same value: -1 not yet examined, 1 examined but not a boundary, 2 a pixel
        ''' whose color decodes to an ID from 1 to 199999.
        ''' </summary>
        Private pixelStates As Integer()
        ''' <summary>
        ''' The click arrives as w (column) and x (row counted from the top); the row is later
        ''' flipped against EntityCommands.PickViewport(3) to match OpenGL's bottom-up rows. The
        ''' selection collections are emptied first so the handles found below replace any earlier
        ''' pick.
        ''' </summary>
        Public Sub SelectRegionAt(ByVal w As Double, ByVal x As Double) 'Secim 
            RibbonSetup.MainForm.Cursor = Cursors.AppStarting
            EntityCommands.Blocks.Clear()
            EntityCommands.Groups.Clear()
            EntityCommands.SelectedHandles.Clear()
            SelectionOps.ScratchCollection.Clear()
            EntityCommands.Cameras.Clear()
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            ' The active viewport is applied before any rendering so the pixels read back line up
            ' with the click coordinates.
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
            ' Leaves the IDs of every boundary pixel the fill reached in
            ' EntityCommands.SelectedHandles.
            FloodFillPixels(w, x)
            EntityCommands.Materials.Clear()

            ' Each handle ID is looked up by its string form in CanvasDrawing.HandlesByColor; IDs
            ' without an entry are skipped, and the rest have their stored IntPtr added to the
            ' page's SecilenCizgiler.
            For Each handleId As Integer In EntityCommands.SelectedHandles
                If CanvasDrawing.HandlesByColor.Contains(handleId.ToString) Then
                    Dim handlePtr As IntPtr = CanvasDrawing.HandlesByColor(handleId.ToString)
                    Dim pickedEntity As ObjLib.Entity = CType(GCHandle.FromIntPtr(handlePtr).Target, ObjLib.Entity)
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(handlePtr)
                End If
            Next
            ' CollectSelectedEntities runs between the fill and the overlay, so the overlay and
            ' region building work from whatever it leaves in EntityCommands.Dimensions.
            EntityCommands.CollectSelectedEntities()
            DrawSelectionOverlay(w, x)
            RibbonSetup.MainForm.Cursor = Cursors.Default
        End Sub
        ''' <summary>
        ''' Second picking pass: redraws the segments of EntityCommands.Dimensions in ID colors,
        ''' decodes the clicked pixel, narrows Dimensions to the selected IDs, builds closed regions
        ''' and picks the one under the mouse as the hatch boundary. It depends on pixelStates from
        ''' a preceding FloodFillPixels call at the same control size.
        ''' </summary>
        Public Sub DrawSelectionOverlay(ByVal w As Double, ByVal x As Double)
            ' Every state that could change a written color (lighting, blending, dithering, fog,
            ' textures, stipples, logic ops) is switched off so each pixel holds exactly the ID
            ' color it was drawn with; any change would decode to a different ID. glPopAttrib
            ' restores them below.
            Gl.glPushAttrib(Gl.GL_ENABLE_BIT Or Gl.GL_COLOR_BUFFER_BIT)
            Gl.glDisable(Gl.GL_COLOR_MATERIAL)
            Gl.glDisable(Gl.GL_COLOR_LOGIC_OP)
            Gl.glDisable(Gl.GL_FOG)
            Gl.glDisable(Gl.GL_TEXTURE_2D)
            Gl.glDisable(Gl.GL_DITHER)
            Gl.glDisable(Gl.GL_LIGHTING)
            Gl.glDisable(Gl.GL_LIGHT0)
            Gl.glDisable(Gl.GL_LIGHT1)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glDisable(Gl.GL_POLYGON_STIPPLE)
            Gl.glDisable(Gl.GL_CULL_FACE)

            Gl.glDisable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_ALPHA_TEST)

            Gl.glDrawBuffer(Gl.GL_BACK)
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)

            Gl.glLineWidth(1.0F)
            Gl.glColor3f(1, 1, 1)

            Dim secimnop As Integer = 0

            For Each regn As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                ' Segments whose Obje is Nothing are not drawn and so can never be hit in this
                ' pass.
                If regn.Obje IsNot Nothing Then
                    secimnop = regn.SecimID
                    ' The ID is offset by 1000000 and split into bytes, low byte to red, next to
                    ' green, high to blue. For SecimID 5, 1000005 is &HF4245, giving R 69, G 66, B
                    ' 15; reading back reverses this as R + G<<8 + B<<16 - 1000000.
                    Dim b As Integer = 1000000 + secimnop
                    Dim bytColours(0 To 2) As Byte
                    bytColours(0) = b And &HFF
                    bytColours(1) = (b And &HFF00&) >> 8
                    bytColours(2) = (b And &HFF0000) >> 16

                    Gl.glColor3f(CSng(bytColours(0) / 255), CSng(bytColours(1) / 255), CSng(bytColours(2) / 255))
                    Gl.glLineWidth(1.0F)
                    Select Case regn.Obje.EntityNameID
                        ' Point collections are 1-based: a line runs from points(1) to points(2),
                        ' while the polyline types draw every point as one strip.
                        Case ObjLib.EntityType._Line
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3f(regn.points(1).X, regn.points(1).Y, regn.points(1).Z)
                            Gl.glVertex3f(regn.points(2).X, regn.points(2).Y, regn.points(2).Z)
                            Gl.glEnd()
                        Case ObjLib.EntityType._LwLine
                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For Each lpt As Object In regn.points
                                Gl.glVertex3f(lpt.X, lpt.Y, lpt.Z)
                            Next
                            Gl.glEnd()
                        Case ObjLib.EntityType._Lw3DPolyline
                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For Each lpt As Object In regn.points
                                Gl.glVertex3f(lpt.X, lpt.Y, lpt.Z)
                            Next
                            Gl.glEnd()
                        Case ObjLib.EntityType._Polyline
                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For Each lpt As Object In regn.points
                                Gl.glVertex3f(lpt.X, lpt.Y, lpt.Z)
                            Next
                            Gl.glEnd()
                        ' Circles and arcs share this case; coinciding first and last points mean
                        ' a full circle, anything else an arc from points(1) to points(2).
                        Case ObjLib.EntityType._Circle, ObjLib.EntityType._Arc
                            Dim flPtCenPt As ObjLib.Vector = CType(regn.points(1), ObjLib.Vector)
                            Dim flPtEndPt As ObjLib.Vector = CType(regn.points(regn.points.Count), ObjLib.Vector)


                            If flPtCenPt.X = flPtEndPt.X And flPtCenPt.Y = flPtEndPt.Y And flPtCenPt.Z = flPtEndPt.Z Then


                                Dim circleObj As ObjLib.Circle = regn.Obje
                                ' The full circle is split into GeometryHelpers.segmentsayisi
                                ' equal steps around the center ak with radius BZ; only X and Y
                                ' are set on each vertex.
                                Dim b2 As Integer = ObjLib.GeometryHelpers.segmentsayisi
                                Dim db As Double = Math.PI * 2 / b2
                                Dim pa As New ObjLib.Vector
                                Dim bx As Object = regn.Obje.ak
                                Dim by As Object = regn.Obje.BZ
                                Gl.glBegin(Gl.GL_LINE_STRIP)
                                For acc As Double = 0 To 2 * Math.PI Step db
                                    pa.X = bx.X + by * Math.Cos(acc)
                                    pa.Y = bx.Y + by * Math.Sin(acc)
                                    Gl.glVertex3f(pa.X, pa.Y, pa.Z)
                                Next
                                Gl.glEnd()
                            Else


                                Dim b1 As Object = regn.Obje
                                Dim bx As Object = regn.Obje.ak
                                Dim by As Object = regn.Obje.BZ
                                Dim b2 As Integer = ObjLib.GeometryHelpers.segmentsayisi

                                Dim gg As New ObjLib.Vector(1, 0, 0)
                                Dim zz As ObjLib.Vector = (regn.points(1) - regn.Obje.ak).to3Dpoint
                                ' GetAngle's result is multiplied by PI/180, so it is treated as
                                ' degrees measured from the +X axis.
                                Dim Ang1 As Double = ObjLib.GeometryHelpers.GetAngle(gg, zz)
                                Ang1 = Ang1 * Math.PI / 180
                                Dim gg1 As New ObjLib.Vector(1, 0, 0)
                                Dim zz1 As ObjLib.Vector = (regn.points(2) - regn.Obje.ak).to3Dpoint
                                Dim Ang2 As Double = ObjLib.GeometryHelpers.GetAngle(gg1, zz1)
                                Ang2 = Ang2 * Math.PI / 180



                                ' Raising the end angle by a full turn when it is below the start
                                ' makes the sweep always run counterclockwise from points(1) to
                                ' points(2): 350° to 10° becomes 350° to 370°.
                                If Ang1 > Ang2 Then
                                    Ang2 = Ang2 + 2 * Math.PI
                                End If
                                ' The step is the sweep divided by segmentsayisi and again by
                                ' 2*PI. A quarter-turn sweep with segmentsayisi 36 gives about
                                ' 0.00694 radians, roughly 226 vertices.
                                Dim abcanr As Double = ((Math.Abs(Ang1 - Ang2)) / b2) / (2 * Math.PI)


                                Dim pa As New ObjLib.Vector

                                Gl.glBegin(Gl.GL_LINE_STRIP)
                                For acc As Double = Ang1 To Ang2 - abcanr Step abcanr
                                    pa.X = bx.X + by * Math.Cos(acc)
                                    pa.Y = bx.Y + by * Math.Sin(acc)
                                    Gl.glVertex3f(pa.X, pa.Y, pa.Z)
                                Next
                                ' The loop stops one step short of Ang2, so the exact end point is
                                ' emitted separately to make the strip finish on the arc's end.
                                pa.X = bx.X + by * Math.Cos(Ang2)
                                pa.Y = bx.Y + by * Math.Sin(Ang2)
                                Gl.glVertex3f(pa.X, pa.Y, pa.Z)

                                Gl.glEnd()
                            End If
                    End Select
                End If
            Next
            ' Scratch points use the color of 3000000 (&H2DC6C0: R 192, G 198, B 45), which
            ' decodes to 2000000 and lies outside both accepted ID ranges, so they never become
            ' selected handles.
            Dim bytColours00(0 To 2) As Byte
            Dim b00 As Integer = 3000000
            bytColours00(0) = b00 And &HFF
            bytColours00(1) = (b00 And &HFF00&) >> 8
            bytColours00(2) = (b00 And &HFF0000) >> 16
            Gl.glColor3f(CSng(bytColours00(0) / 255), CSng(bytColours00(1) / 255), CSng(bytColours00(2) / 255))

            Gl.glPointSize(2)
            For Each regn As Object In SelectionOps.ScratchCollection
                Dim regn2 As ObjLib.EntityPoint = regn
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3f(regn2.Pt.X, regn2.Pt.Y, regn2.Pt.Z)
                Gl.glEnd()
            Next
            Gl.glColor3f(1, 1, 1)
            Gl.glPopAttrib()


            ' Width and height are rounded down to multiples of 4 (803 by 601 becomes 800 by 600),
            ' so each RGB row is a whole number of four-byte units and the index math below can
            ' use rows of newWidth*3 bytes.
            Dim dwidth As Integer = RibbonSetup.MainForm.ActiveGlControl.Width Mod 4
            Dim dheight As Integer = RibbonSetup.MainForm.ActiveGlControl.Height Mod 4
            Dim newWidth As Integer = RibbonSetup.MainForm.ActiveGlControl.Width - dwidth
            Dim newHeight As Integer = RibbonSetup.MainForm.ActiveGlControl.Height - dheight
            Dim sizeOfByte As Integer = Marshal.SizeOf(GetType(Byte))
            Dim pixels((newWidth * newHeight * sizeOfByte * 3) - 1) As Byte
            Gl.glReadBuffer(Gl.GL_BACK)
            Gl.glPixelStorei(Gl.GL_PACK_SWAP_BYTES, 1)
            ' Reads the rendered back buffer into pixels as RGB byte triples, bottom row first.
            Gl.glReadPixels(0, 0, newWidth - 1, newHeight - 1, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, pixels)


            Dim rect As New RectangleF(0F, 0F, RibbonSetup.MainForm.ActiveGlControl.Width, RibbonSetup.MainForm.ActiveGlControl.Height)
            Dim fsdfds(3) As Byte


            ' The background setting is scaled by 255 so it can be compared byte for byte with
            ' read-back colors.
            Dim drwBackGroundClr As ObjLib.Vector = (RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255)


            Dim fggh As Integer = 0

            ' Converts the click to buffer coordinates; pixel (X, Y) starts at byte
            ' ((Y-1)*newWidth + (X-1))*3. For X 10, Y 5 and width 800 that is pixel 3209, bytes
            ' 9627 to 9629.
            Dim newptpeak As New Point(Int(w), EntityCommands.PickViewport(3) - Int(x))
            Dim drd As Integer = ((newptpeak.Y - 1) * newWidth) + (newptpeak.X - 1)
            fsdfds(0) = pixels(drd * 3)
            fsdfds(1) = pixels(drd * 3 + 1)
            fsdfds(2) = pixels(drd * 3 + 2)
            ' A background hit gives -1, and so does any color that decodes below 1000000, such as
            ' black; otherwise the pixel's ID is kept.
            If fsdfds(0) = drwBackGroundClr.X And fsdfds(1) = drwBackGroundClr.Y And fsdfds(2) = drwBackGroundClr.Z Then
                fggh = -1
            Else
                fggh = CInt(fsdfds(0)) + (CInt(fsdfds(1)) << 8) + (CInt(fsdfds(2)) << 16) - 1000000

            End If

            Dim dasd As Integer

            ' When the click did not land on a segment, the handle set is rebuilt from the flood
            ' fill's boundary pixels: each pixel marked 2 is decoded from this pass's colors, and
            ' IDs from 1 to 1999999 are added once.
            If fggh < 0 Then
                EntityCommands.SelectedHandles.Clear()
                ' Stepping by 3 visits each pixel once, since fggf is both the pixelStates slot
                ' and the RGB byte offset of the same pixel.
                For fggf As Integer = 0 To pixelStates.Count - 1 Step 3

                    If pixelStates(fggf) = 2 Then
                        fsdfds(0) = pixels(fggf)
                        fsdfds(1) = pixels(fggf + 1)
                        fsdfds(2) = pixels(fggf + 2)
                        dasd = CInt(fsdfds(0)) + (CInt(fsdfds(1)) << 8) + (CInt(fsdfds(2)) << 16) - 1000000
                        If dasd > 0 And dasd < 2000000 Then
                            If Not EntityCommands.SelectedHandles.Contains(dasd) Then
                                EntityCommands.SelectedHandles.Add(dasd, dasd.ToString)
                            End If
                        End If
                    End If
                Next
            End If
            visitedPixels.Clear()
            ' Segments whose ID is not among the selected handles are removed from Dimensions by
            ' their string key; each segment visited is flagged Selected.
            For Each regn As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                If Not EntityCommands.SelectedHandles.Contains(regn.SecimID) Then
                    EntityCommands.Dimensions.Remove(regn.SecimID.ToString)
                End If
                regn.Selected = True
            Next
            ' BuildRegions(True) first drops segments with a loose end, then traces the rest into
            ' polygons in EntityCommands.Texts.
            BuildRegions(True)
            If EntityCommands.Texts.Count = 0 Then
                MsgBox(ObjLib.GeometryHelpers.GetStr("8002"))
            Else
                ' Among regions containing the mouse point the smallest area wins, so a click
                ' inside nested outlines picks the innermost. Areas of 100000000 or more are never
                ' chosen; the index is 1-based, and 0 means none was found.
                Dim MAXARHTS As Double = 100000000
                Dim OTURUMS As Integer = 0
                For tbk As Integer = 1 To EntityCommands.Texts.Count
                    If ObjLib.GeometryHelpers.TestPtinPolygon(EntityCommands.Texts(tbk).SegmentPtler, RibbonSetup.MainForm.newMousePt) Then
                        If EntityCommands.Texts(tbk).RegionArea < MAXARHTS Then
                            OTURUMS = tbk
                            MAXARHTS = EntityCommands.Texts(tbk).RegionArea
                        End If
                    End If
                Next
                If OTURUMS <> 0 Then
                    Dim dastb As ObjLib.reginfo = EntityCommands.Texts(OTURUMS)

                    ' ViewStacks is rebuilt: entry 0 receives the chosen outline and each later
                    ' entry one region lying wholly inside it.
                    EntityCommands.ViewStacks = New Collection(0) {}
                    EntityCommands.ViewStacks(0) = New Collection()
                    For Each fhdsd7 As ObjLib.Vector In dastb.SegmentPtler
                        Dim bulndu As Boolean = False
                        ' Points are flattened to Z 0 and deduplicated by exact X and Y equality,
                        ' so a repeated vertex, such as an arc's start that equals the previous
                        ' chain end, appears once.
                        For Each fhdsd7x As ObjLib.Vector In EntityCommands.ViewStacks(0)
                            If fhdsd7x.X = fhdsd7.X And fhdsd7x.Y = fhdsd7.Y Then
                                bulndu = True
                                Exit For
                            End If
                        Next
                        If Not bulndu Then
                            EntityCommands.ViewStacks(0).Add(New ObjLib.Vector(fhdsd7.X, fhdsd7.Y, 0))
                        End If
                    Next
                    For tbk1 As Integer = 1 To EntityCommands.Texts.Count

                        ' A region counts as inside only if every one of its vertices passes
                        ' TestPtinPolygon against the chosen outline; a single vertex outside
                        ' rejects it.
                        If tbk1 <> OTURUMS Then
                            Dim icerdemi As Boolean = True
                            Dim altKProfil As ObjLib.reginfo = EntityCommands.Texts(tbk1)

                            For fs101201 As Integer = 0 To (altKProfil.SegmentPtler.Count - 1)
                                Dim te1 As ObjLib.Vector = altKProfil.SegmentPtler(fs101201)
                                If Not ObjLib.GeometryHelpers.TestPtinPolygon(dastb.SegmentPtler, te1) Then
                                    icerdemi = False
                                    Exit For
                                End If
                            Next
                            If icerdemi = True Then
                                ' ReDim Preserve grows the array by one slot, keeping the outline
                                ' and the inner regions already added.
                                Dim gefrom8 As Integer = EntityCommands.ViewStacks.Count
                                ReDim Preserve EntityCommands.ViewStacks(gefrom8)
                                EntityCommands.ViewStacks(gefrom8) = New Collection()
                                For Each fhdsd7 As ObjLib.Vector In altKProfil.SegmentPtler
                                    Dim bulndu As Boolean = False
                                    For Each fhdsd7x As ObjLib.Vector In EntityCommands.ViewStacks(gefrom8)
                                        If fhdsd7x.X = fhdsd7.X And fhdsd7x.Y = fhdsd7.Y Then
                                            bulndu = True
                                            Exit For
                                        End If
                                    Next
                                    If Not bulndu Then
                                        EntityCommands.ViewStacks(gefrom8).Add(New ObjLib.Vector(fhdsd7.X, fhdsd7.Y, 0))
                                    End If
                                Next

                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' First picking pass: renders the whole control through SelectInRectangle, reads it back
        ''' and flood-fills 4-connected background pixels outward from the click. Pixels that stop
        ''' the fill with an ID from 1 to 199999 are marked 2 in pixelStates and their IDs collected
        ''' in SelectedHandles.
        ''' </summary>
        Public Sub FloodFillPixels(ByVal w As Double, ByVal x As Double)
            RibbonSetup.MainForm.OnlineSeciliObj = Nothing
            RibbonSetup.MainForm.SonSeciliObj = Nothing


            ' The same state lockdown as in DrawSelectionOverlay keeps rendered colors exact; the
            ' matrix push and pop around SelectInRectangle keep its transforms from leaking out.
            Gl.glPushAttrib(Gl.GL_ENABLE_BIT Or Gl.GL_COLOR_BUFFER_BIT)
            Gl.glDisable(Gl.GL_COLOR_MATERIAL)
            Gl.glDisable(Gl.GL_COLOR_LOGIC_OP)
            Gl.glDisable(Gl.GL_FOG)
            Gl.glDisable(Gl.GL_TEXTURE_2D)
            Gl.glDisable(Gl.GL_DITHER)
            Gl.glDisable(Gl.GL_LIGHTING)
            Gl.glDisable(Gl.GL_LIGHT0)
            Gl.glDisable(Gl.GL_LIGHT1)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glDisable(Gl.GL_POLYGON_STIPPLE)
            Gl.glDisable(Gl.GL_CULL_FACE)

            Gl.glDisable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_ALPHA_TEST)

            Gl.glDrawBuffer(Gl.GL_BACK)


            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            Gl.glPushMatrix()

            ' Renders across the full control width and height; the fill then treats each
            ' resulting color as background, an entity ID or a blocker.
            EntityCommands.SelectInRectangle(0, 0, RibbonSetup.MainForm.ActiveGlControl.Width, RibbonSetup.MainForm.ActiveGlControl.Height, True, True)
            Gl.glPopMatrix()

            Gl.glColor3f(1, 1, 1)
            Gl.glPopAttrib()


            Dim dwidth As Integer = RibbonSetup.MainForm.ActiveGlControl.Width Mod 4
            Dim dheight As Integer = RibbonSetup.MainForm.ActiveGlControl.Height Mod 4
            Dim newWidth As Integer = RibbonSetup.MainForm.ActiveGlControl.Width - dwidth
            Dim newHeight As Integer = RibbonSetup.MainForm.ActiveGlControl.Height - dheight
            Dim sizeOfByte As Integer = Marshal.SizeOf(GetType(Byte))
            Dim pixels((newWidth * newHeight * sizeOfByte * 3) - 1) As Byte
            Gl.glPixelStorei(Gl.GL_PACK_SWAP_BYTES, 1)
            Gl.glReadPixels(0, 0, newWidth - 1, newHeight - 1, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, pixels)
            ' pixelStates gets one slot per byte of the buffer and starts at -1 everywhere, so
            ' every pixel begins unexamined.
            ReDim pixelStates((newWidth * newHeight * sizeOfByte * 3) - 1)
            For i As Integer = 0 To pixelStates.Count - 1
                pixelStates(i) = -1
            Next
            EntityCommands.SelectedHandles.Clear()
            visitedPixels.Clear()
            ' The click pixel is pushed directly without a state check or mark; only its
            ' neighbours go through CheckPixel.
            pixelStack = New Stack(0)
            Dim newptpeak As New Point(Int(w), EntityCommands.PickViewport(3) - Int(x))
            pixelStack.Push(New Point(newptpeak.X, newptpeak.Y))
            ' The start is also entered in visitedPixels under its raw w and x, which only the
            ' two-argument CheckPixel reads.
            visitedPixels(CStr(w) & ObjLib.GeometryHelpers.virgL & CStr(x)) = 1
            Dim ghhgfh As Point
            Do While pixelStack.Count > 0
                ghhgfh = pixelStack.Pop
                ' Only pixels with X in 2 to width-2 and Y in 2 to height-2 are expanded, so each
                ' neighbour's byte offset stays inside the buffer; the outermost rows and columns
                ' are never reached.
                If ghhgfh.X > 1 And ghhgfh.X < newWidth - 1 AndAlso ghhgfh.Y > 1 And ghhgfh.Y < newHeight - 1 Then
                    CheckPixel(ghhgfh.X - 1, ghhgfh.Y, newWidth, newHeight, pixels)
                    CheckPixel(ghhgfh.X, ghhgfh.Y - 1, newWidth, newHeight, pixels)
                    CheckPixel(ghhgfh.X + 1, ghhgfh.Y, newWidth, newHeight, pixels)
                    CheckPixel(ghhgfh.X, ghhgfh.Y + 1, newWidth, newHeight, pixels)
                End If
            Loop
            pixelStack = Nothing
            pixels = Nothing
        End Sub
        ''' <summary>
        ''' Neighbour test that reads the single pixel at (w, x) straight from OpenGL into
        ''' CanvasDrawing.PenBuffer and tracks visits in visitedPixels instead of pixelStates. A
        ''' fillColor pixel is marked 1 and pushed; an ID from 1 to 199999 is marked 2 and added
        ''' once; anything else is marked 1.
        ''' </summary>
        Private Sub CheckPixel(ByVal w As Integer, ByVal x As Integer)

            If visitedPixels(CStr(w) & ObjLib.GeometryHelpers.virgL & CStr(x)) Is Nothing Then

                Gl.glReadPixels(w, x, 1, 1, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, CanvasDrawing.PenBuffer)
                If CanvasDrawing.PenBuffer(0) = fillColor.R And CanvasDrawing.PenBuffer(1) = fillColor.G And CanvasDrawing.PenBuffer(2) = fillColor.B Then
                    visitedPixels(CStr(w) & ObjLib.GeometryHelpers.virgL & CStr(x)) = 1
                    pixelStack.Push(New Point(w, x))
                Else
                    Dim dasd As Integer = CInt(CanvasDrawing.PenBuffer(0)) + (CInt(CanvasDrawing.PenBuffer(1)) << 8) + (CInt(CanvasDrawing.PenBuffer(2)) << 16) - 1000000

                    If dasd > 0 And dasd < 200000 Then
                        visitedPixels(CStr(w) & ObjLib.GeometryHelpers.virgL & CStr(x)) = 2
                        If Not EntityCommands.SelectedHandles.Contains(dasd) Then
                            EntityCommands.SelectedHandles.Add(dasd, dasd.ToString)
                        End If
                    Else
                        visitedPixels(CStr(w) & ObjLib.GeometryHelpers.virgL & CStr(x)) = 1
                    End If


                End If
            End If
        End Sub
        ''' <summary>
        ''' Neighbour test run by FloodFillPixels on the buffer already read back: w and x are the
        ''' pixel column and row, y the buffer width and aa the RGB bytes. A pixel is examined at
        ''' most once because its state leaves -1 on the first visit.
        ''' </summary>
        Private Sub CheckPixel(ByVal w As Integer, ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByVal aa As Byte())
            ' Pixel index from 1-based coordinates: at width 800, pixel (3, 2) is 1*800 + 2 = 802,
            ' so its bytes start at 2406.
            Dim b3 As Integer = ((x - 1) * y) + (w - 1)
            If pixelStates(b3 * 3) = -1 Then

                CanvasDrawing.PenBuffer(0) = aa(b3 * 3)
                CanvasDrawing.PenBuffer(1) = aa(b3 * 3 + 1)
                CanvasDrawing.PenBuffer(2) = aa(b3 * 3 + 2)

                Dim drwBackGroundClr As ObjLib.Vector = (RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255)
                ' Background pixels are open space: marked 1 and pushed so their neighbours are
                ' examined next.
                If CanvasDrawing.PenBuffer(0) = drwBackGroundClr.X And CanvasDrawing.PenBuffer(1) = drwBackGroundClr.Y And CanvasDrawing.PenBuffer(2) = drwBackGroundClr.Z Then
                    pixelStates(b3 * 3) = 1
                    pixelStates((b3 * 3) + 1) = 1
                    pixelStates((b3 * 3) + 2) = 1
                    pixelStack.Push(New Point(w, x))
                Else
                    ' Other colors are decoded as R + G<<8 + B<<16 - 1000000, so a segment drawn
                    ' for SecimID 42 reads back as 42.
                    Dim dasd As Integer = CInt(CanvasDrawing.PenBuffer(0)) + (CInt(CanvasDrawing.PenBuffer(1)) << 8) + (CInt(CanvasDrawing.PenBuffer(2)) << 16) - 1000000

                    ' Only IDs from 1 to 199999 count as boundary hits: state 2, and the ID is
                    ' added to SelectedHandles once under its string key. The pixel is not pushed,
                    ' so the fill stops at the segment.
                    If dasd > 0 And dasd < 200000 Then
                        pixelStates(b3 * 3) = 2
                        pixelStates((b3 * 3) + 1) = 2
                        pixelStates((b3 * 3) + 2) = 2
                        If Not EntityCommands.SelectedHandles.Contains(dasd) Then
                            EntityCommands.SelectedHandles.Add(dasd, dasd.ToString)
                        End If
                    Else
                        ' Any other non-background color also blocks the fill, but is recorded as
                        ' 1 and adds no handle.
                        pixelStates(b3 * 3) = 1
                        pixelStates((b3 * 3) + 1) = 1
                        pixelStates((b3 * 3) + 2) = 1
                    End If


                End If
            End If
        End Sub

        ''' <summary>
        ''' Turns EntityCommands.Dimensions into closed polygons in EntityCommands.Texts, each with
        ''' its segment IDs, outline points and absolute area. With w True and more than one
        ''' segment, segments with a loose end are removed first; Texts is cleared even when nothing
        ''' is built.
        ''' </summary>
        Public Sub BuildRegions(ByVal w As Boolean)
            EntityCommands.Texts.Clear()
            If EntityCommands.Dimensions.Count > 0 Then
                If EntityCommands.Dimensions(1) Is Nothing Then Exit Sub

                Dim df1 As New Collection
                ' Ends count as touching when X, Y and Z each differ by less than 0.00001.
                Dim toleranc As Double = 0.00001

                If w = True And EntityCommands.Dimensions.Count > 1 Then

                    For Each seg1 As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                        If seg1.points.Count > 0 Then
                            Dim seg1BasPt As ObjLib.Vector = seg1.points(1)
                            Dim seg1EndPt As ObjLib.Vector = seg1.points(seg1.points.Count)
                            Dim seg1MidPt As ObjLib.Vector = seg1.points(2)
                            Dim kyield As Boolean = True
                            ' A segment whose first two points coincide is skipped by the pruning
                            ' and stays in Dimensions.
                            If Math.Abs(seg1BasPt.X - seg1MidPt.X) < toleranc And Math.Abs(seg1BasPt.Y - seg1MidPt.Y) < toleranc And Math.Abs(seg1BasPt.Z - seg1MidPt.Z) < toleranc Then Continue For
                            ' kyield stays True while no point of any other segment, any vertex
                            ' and not only its ends, touches this segment's start; iyield does the
                            ' same for its end.
                            For Each seg2 As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                                If seg2.SecimID <> seg1.SecimID Then
                                    For jjj As Integer = 1 To seg2.points.Count
                                        If Math.Abs(seg1BasPt.X - seg2.points(jjj).X) < toleranc And Math.Abs(seg1BasPt.Y - seg2.points(jjj).Y) < toleranc And Math.Abs(seg1BasPt.Z - seg2.points(jjj).Z) < toleranc Then
                                            kyield = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next

                            Dim iyield As Boolean = True

                            For Each seg2 As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                                If seg2.SecimID <> seg1.SecimID Then
                                    For jjj As Integer = 1 To seg2.points.Count
                                        If Math.Abs(seg1EndPt.X - seg2.points(jjj).X) < toleranc And Math.Abs(seg1EndPt.Y - seg2.points(jjj).Y) < toleranc And Math.Abs(seg1EndPt.Z - seg2.points(jjj).Z) < toleranc Then
                                            iyield = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                            ' A segment with more than two points that closes on itself, such as a
                            ' circle, is kept whatever its neighbours.
                            If seg1.points.Count > 2 Then
                                If Math.Abs(seg1BasPt.X - seg1EndPt.X) < toleranc And Math.Abs(seg1BasPt.Y - seg1EndPt.Y) < toleranc And Math.Abs(seg1BasPt.Z - seg1EndPt.Z) < toleranc Then
                                    kyield = False
                                    iyield = False
                                End If
                            End If
                            ' Either loose end removes the segment: a line whose end touches
                            ' nothing is dropped, while three lines forming a triangle all stay.
                            If kyield = True Or iyield = True Then
                                EntityCommands.Dimensions.Remove(seg1.SecimID.ToString)
                            End If
                        End If
                    Next
                End If
fdsfd72:
                ' df1 lists each remaining segment ID, keyed by its string, as the seeds still to
                ' try.
                For Each seg As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                    df1.Add(seg.SecimID, seg.SecimID.ToString)
                Next

                For Each oturum111 As Integer In df1
                    Dim regionSegs As New List(Of Integer)
                    Dim dsf41 As ObjLib.Vector() = New ObjLib.Vector(0) {}
                    If TraceRegion(oturum111, regionSegs, dsf41) Then


                        ' Area by the trapezoid form of the shoelace formula, wrapping from the
                        ' last point to the first. For the square (0,0),(1,0),(1,1),(0,1) the
                        ' terms are 0, 0, -1 and 0, giving -1 and a RegionArea of 1.
                        Dim areax As Double = 0
                        For ghah1 As Integer = 0 To dsf41.Count - 1
                            If ghah1 = dsf41.Count - 1 Then
                                areax = areax + (dsf41(0).X - dsf41(ghah1).X) * (dsf41(0).Y + dsf41(ghah1).Y) / 2
                            Else
                                areax = areax + (dsf41(ghah1 + 1).X - dsf41(ghah1).X) * (dsf41(ghah1 + 1).Y + dsf41(ghah1).Y) / 2
                            End If
                        Next
                        Dim reginfo As New ObjLib.reginfo
                        reginfo.segmentNolar = New ArrayList(regionSegs)
                        reginfo.SegmentPtler = dsf41
                        reginfo.RegionArea = Math.Abs(areax)
                        EntityCommands.Texts.Add(reginfo)
                        ' Segments used by this region are taken out of df1 so they do not seed a
                        ' duplicate trace.
                        For Each vfh As Integer In regionSegs

                            If df1.Contains(vfh.ToString) Then
                                df1.Remove(vfh.ToString)
                            End If
                        Next
                    End If
                    ' Kullanildi is reset on every segment after each attempt, so later traces may
                    ' reuse segments and a shared segment can belong to two regions.
                    For Each iipp As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                        iipp.Kullanildi = False
                    Next
                    If df1.Contains(oturum111) Then
                        df1.Remove(oturum111.ToString)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Chains segments end to end from the start point of segment w, looked up by string key,
        ''' marking each used segment's Kullanildi and adding its ID to x. Returns True with the
        ''' outline in y when more than two points were collected, otherwise False with y untouched.
        ''' </summary>
        Private Function TraceRegion(ByVal w As Integer, ByRef x As List(Of Integer), ByRef y() As ObjLib.Vector) As Boolean
            Dim copy10 As New ArrayList
            Dim toleranc As Double = 0.01
            Dim SegmentlerStr As ObjLib.SegmentlerStr = EntityCommands.Dimensions(w.ToString)
            Dim currentBasPt As ObjLib.Vector = CType(SegmentlerStr.points(1), ObjLib.Vector)
            Dim EndPt As ObjLib.Vector = CType(SegmentlerStr.points(1), ObjLib.Vector)
            Dim iyield As Boolean
            Dim normal_Z_asagiYonluMu As ObjLib.Vector
            Do
                iyield = False
                ' Each pass scans all unused segments; a pass that links nothing ends the loop, so
                ' segments attach regardless of their order in the collection.
                For Each seg As ObjLib.SegmentlerStr In EntityCommands.Dimensions
                    If seg.Kullanildi = False Then
                        Dim curBaspt As ObjLib.Vector = CType(seg.points(1), ObjLib.Vector)
                        Dim fds As ObjLib.Vector = curBaspt - currentBasPt
                        ' A segment whose start lies within 0.01 (by norm2) of the chain end is
                        ' followed forward and the chain end moves to its last point; the first
                        ' match is usually segment w itself, since its start is the initial chain
                        ' end.
                        Select Case fds.norm2
                            Case Is < toleranc
                                currentBasPt = seg.points(seg.points.Count)
                                Select Case seg.Obje.EntityNameID
                                    ' Line types skip their first point, which equals the current
                                    ' chain end; arcs and circles go through AppendArcPoints;
                                    ' other entity types add no points but are still marked used.
                                    Case ObjLib.EntityType._Line, ObjLib.EntityType._LwLine, ObjLib.EntityType._Lw3DPolyline
                                        For xx As Integer = 2 To seg.points.Count
                                            copy10.Add(seg.points(xx))
                                        Next
                                    Case ObjLib.EntityType._Circle, ObjLib.EntityType._Arc
                                        AppendArcPoints(seg, copy10)
                                End Select
                                x.Add(seg.SecimID)
                                iyield = True
                                seg.Kullanildi = True
                            Case Else
                                ' Otherwise a segment whose end touches the chain end is followed
                                ' backwards: points go from second-to-last down to first and the
                                ' chain end moves to its first point.
                                Dim currEndPt As ObjLib.Vector = CType(seg.points(seg.points.Count), ObjLib.Vector)
                                fds = currEndPt - currentBasPt
                                Select Case fds.norm2
                                    Case Is < toleranc
                                        currentBasPt = CType(seg.points(1), ObjLib.Vector)
                                        Select Case seg.Obje.EntityNameID
                                            Case ObjLib.EntityType._Line, ObjLib.EntityType._LwLine, ObjLib.EntityType._Lw3DPolyline
                                                For xx As Integer = seg.points.Count - 1 To 1 Step -1
                                                    copy10.Add(seg.points(xx))
                                                Next
                                            Case ObjLib.EntityType._Circle, ObjLib.EntityType._Arc
                                                AppendArcPoints(seg, copy10)
                                        End Select
                                        x.Add(seg.SecimID)
                                        iyield = True
                                        seg.Kullanildi = True
                                End Select
                        End Select
                    End If
                Next
            Loop While iyield
            ' CalcNormalPolygon gives the outline's normal; a negative Z reverses the points so
            ' every stored outline winds the same way.
            normal_Z_asagiYonluMu = normal_Z_asagiYonluMu.CalcNormalPolygon(copy10)
            If normal_Z_asagiYonluMu.z < 0 Then copy10.Reverse()
            If copy10.Count > 2 Then
                ReDim y(copy10.Count - 1)
                For i As Integer = 0 To copy10.Count - 1
                    y(i) = copy10(i)
                Next
                copy10 = Nothing
            Else
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Appends sampled points of circle or arc segment w to chain x. First and last points
        ''' within 0.0001 mean a full circle, sampled from Center and _radius; otherwise an arc
        ''' about CenterPt with radius BZ, from points(1) counterclockwise to points(2).
        ''' </summary>
        Private Sub AppendArcPoints(ByVal w As ObjLib.SegmentlerStr, ByVal x As ArrayList)
            Dim ptq As ObjLib.Vector
            Dim toleranc As Double = 0.00000000001
            Dim ptq0 As ObjLib.Vector = CType(w.points(1), ObjLib.Vector)
            Dim ptq1 As ObjLib.Vector = CType(w.points(w.points.Count), ObjLib.Vector)
            Dim b As Integer = ObjLib.GeometryHelpers.segmentsayisi
            Dim fds As ObjLib.Vector = (ptq0 - ptq1)


            If fds.Lenght < 0.0001 Then
                'Circle
                Dim dirCircle As ObjLib.Circle = w.Obje
                Dim angleStart As Double = Math.PI * 2 / b
                Dim angleEnd As Double = (Math.PI * 2) - angleStart
                Dim angleIncr As Double = angleStart
                ' Steps of 2*PI/segmentsayisi from 0 to one step short of a full turn, then the
                ' point at 2*PI to close the loop; with segmentsayisi 36 that is normally 36
                ' points 10° apart plus a closing point equal to the first.
                For acc As Double = 0 To angleEnd Step angleIncr
                    ptq.X = dirCircle.Center.X + dirCircle._radius * Math.Cos(acc)
                    ptq.Y = dirCircle.Center.Y + dirCircle._radius * Math.Sin(acc)
                    x.Add(ptq)
                Next
                ptq.X = dirCircle.Center.X + dirCircle._radius * Math.Cos(Math.PI * 2)
                ptq.Y = dirCircle.Center.Y + dirCircle._radius * Math.Sin(Math.PI * 2)
                x.Add(ptq)
            Else
                'Arc
                Dim angle_steps As New List(Of ObjLib.Vector)
                Dim bx As Object = w.Obje

                Dim gg As New ObjLib.Vector(1, 0, 0)
                Dim zz As ObjLib.Vector = (w.points(1) - bx.CenterPt).to3Dpoint
                Dim Ang1 As Double = ObjLib.GeometryHelpers.GetAngle(gg, zz)
                Ang1 = Ang1 * Math.PI / 180

                Dim gg1 As New ObjLib.Vector(1, 0, 0)
                Dim zz1 As ObjLib.Vector = (w.points(2) - bx.CenterPt).to3Dpoint
                Dim Ang2 As Double = ObjLib.GeometryHelpers.GetAngle(gg1, zz1)
                Ang2 = Ang2 * Math.PI / 180

                Dim bdat As Object = bx.CenterPt
                Dim bHyp As Object = bx.BZ

                If Ang1 > Ang2 Then
                    Ang2 = Ang2 + 2 * Math.PI
                End If
                ' Here the step is the sweep divided by segmentsayisi: a 90° arc with
                ' segmentsayisi 36 gives 36 points 2.5° apart from 0° to 87.5°, plus the exact end
                ' at 90°.
                Dim angleIncr As Double = ((Math.Abs(Ang1 - Ang2))) / b
                For acc As Double = Ang1 To Ang2 - angleIncr Step angleIncr
                    ptq.X = bdat.X + bHyp * Math.Cos(acc)
                    ptq.Y = bdat.Y + bHyp * Math.Sin(acc)
                    angle_steps.Add(ptq)
                Next
                ptq.X = bdat.X + bHyp * Math.Cos(Ang2)
                ptq.Y = bdat.Y + bHyp * Math.Sin(Ang2)
                angle_steps.Add(ptq)

                Dim pts As ObjLib.Vector
                pts = angle_steps(0)
                ' Points are generated start to end. If the last is nearer than the first to the
                ' current chain end, the arc joins by its other end and is added reversed. On an
                ' empty list nothing is reversed.
                If x.Count > 0 Then
                    Dim ptr1 As ObjLib.Vector = x.Item(x.Count - 1)
                    Dim ptr2 As ObjLib.Vector = (pts - ptr1)
                    If ptr2.Lenght > (angle_steps(angle_steps.Count - 1) - ptr1).Lenght Then angle_steps.Reverse()
                End If
                For acc As Integer = 0 To angle_steps.Count - 1
                    x.Add(angle_steps(acc))
                Next
                angle_steps = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Sums, for each vertex of w flattened to Z 0, the unit cross product of the edges to its
        ''' previous and next vertices, wrapping at both ends. All these vectors lie along Z, so for
        ''' a convex outline the sign of the result's Z follows its winding.
        ''' </summary>
        Private Function PolygonNormal(ByVal w As ArrayList) As ObjLib.Vector
            Dim vector2prev As ObjLib.Vector
            Dim vector2Cur As ObjLib.Vector
            Dim vector2next As ObjLib.Vector
            For i As Integer = 0 To w.Count - 1

                If i > 0 Then
                    vector2prev = w(i - 1)
                Else
                    vector2prev = w(w.Count - 1)
                End If
                vector2Cur = w(i)
                If i < w.Count - 1 Then
                    vector2next = w(i + 1)
                Else
                    vector2next = w(0)
                End If
                Dim ptr1 As ObjLib.Vector = (New ObjLib.Vector(vector2prev.X, vector2prev.Y, 0) - New ObjLib.Vector(vector2Cur.X, vector2Cur.Y, 0))
                Dim ptr2 As ObjLib.Vector = (New ObjLib.Vector(vector2next.X, vector2next.Y, 0) - New ObjLib.Vector(vector2Cur.X, vector2Cur.Y, 0))
                PolygonNormal = PolygonNormal + ptr1.crossProduct(ptr1, ptr2).norm
            Next
        End Function
#Region "Hatch 2"
        ''' <summary>
        ''' Rebuilds the hatch draft from the current selection without a pixel pick: collects the
        ''' selected entities, builds regions and, if any exist, clears the previous TaslakHatch,
        ''' redraws the preview and repaints. The cursor is reset only on that path.
        ''' </summary>
        Public Sub RebuildHatchPreview()
            EntityCommands.CollectSelectedEntities()
            BuildRegions(True)
            ' Message 8002 is shown when no closed region was built.
            If EntityCommands.Texts.Count = 0 Then
                MsgBox(ObjLib.GeometryHelpers.GetStr("8002"))
            Else
                ObjLib.HatchTabForm.TaslakHatch = Nothing
                RibbonSetup.MainForm.HatchTaslakPreview()
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                RibbonSetup.MainForm.Cursor = Cursors.Default
            End If
        End Sub
#End Region
    End Module
End Namespace
