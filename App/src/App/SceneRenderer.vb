Option Compare Text
Imports System.Runtime.InteropServices
Imports App.Resources
Imports ObjLib
Imports Tao.OpenGl

Namespace App
Module SceneRenderer
    ''' <summary>
    ''' Public byte array of 8 rows by 16 bytes, 128 bytes in all, which is the size of the 32 by 32
    ''' bit mask that glPolygonStipple reads.
    ''' </summary>
    Public StipplePattern() As Byte = {&HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, _
        &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0, &HAA, &HAA, &HAA, &HAA, &H0, &H0, &H0, &H0}
    ''' <summary>
    ''' Per-frame entry point for one viewport, drawing nothing at all when MainForm or w is
    ''' Nothing. Lighting and texturing are switched off first because everything below is coloured
    ''' with plain glColor calls. The pan branch draws a reduced scene and returns early; the other
    ''' branch adds the hatch preview, the DrawingMode display lists, the physics flag for
    ''' DrawLayers and, at the end, the overlays and coordinate-mode drawing.
    ''' </summary>
    Sub DrawScene(ByVal w As ViewPortStructure)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        If RibbonSetup.MainForm IsNot Nothing Then
            If w Is Nothing = False Then
                Gl.glColor3f(1, 1, 1)
                ' Runs before any geometry is drawn, so whatever it computes from w is current for
                ' the rest of this frame.
                RibbonSetup.MainForm.ScreenRectHesapla(w)
                ' While pan is True, only the grid, the layers (with btnDown passed as False) and
                ' the alignment lines are drawn, which keeps redraws during a pan cheaper.
                If RibbonSetup.MainForm.pan = True Then
                    If RibbonSetup.MainForm.GRID = True Then
                        DrawGridLines(w)
                        DrawAxisIndicator(w)
                    End If
                    ' When BlockEditBaslandi is set, the whole layer walk is replaced by one call
                    ' to the display list whose ID RibbonSetup.ErrorCodeInvalid holds; the non-pan
                    ' branch below does the same.
                    If RibbonSetup.MainForm.BlockEditBaslandi = False Then
                        DrawLayers(w, False)
                    Else
                        Gl.glCallList(RibbonSetup.ErrorCodeInvalid)
                    End If
                    If My.Forms.MainFrame.Edsobj IsNot Nothing Then
                        If RibbonSetup.MainForm.EdsCizgiGoster = True Then
                            My.Forms.MainFrame.Edsobj.HizalamaCizgileriCiz()
                        End If
                    End If

                    ' When Nesne3DVar is set, the method returns with depth testing enabled,
                    ' lighting and texturing off and the current colour cyan instead of white.
                    If RibbonSetup.MainForm.Nesne3DVar = True Then
                        Gl.glColor3f(0.1, 1, 1)
                        Gl.glEnable(Gl.GL_DEPTH_TEST)
                        Gl.glDisable(Gl.GL_LIGHTING)
                        Gl.glDisable(Gl.GL_TEXTURE_2D)
                    End If
                    Exit Sub
                Else
                    ' basariliFillet is True only for DrawingMode 1500 or 1502, and in those modes
                    ' DrawOverlays and DrawWithCoordinateMode are skipped at the end of this
                    ' branch.
                    Dim basariliFillet As Boolean = False
                    Select Case RibbonSetup.MainForm.DrawingMode
                        Case 1500, 1502
                            basariliFillet = True
                    End Select
                    If RibbonSetup.MainForm.GRID = True Then
                        DrawGridLines(w)
                        DrawAxisIndicator(w)
                    End If
                    ' The hatch preview is a display list whose ID is taken from TaslakHatch.ID,
                    ' called only while a preview object exists.
                    If HatchTabForm.TaslakHatch Is Nothing = False Then
                        Gl.glCallList(HatchTabForm.TaslakHatch.ID)
                    End If

                    If RibbonSetup.MainForm.DrawingMode = 1506 Then
                        Gl.glCallList(RibbonSetup.ErrorCodeTimeout)
                    End If
                    ' In mode 1602 the ErrorCodeUnknown list is recompiled from
                    ' EntityCommands.Dimensions on every frame, before the mode 1600/1602 block
                    ' further down calls it, so that call always shows the current segments.
                    If RibbonSetup.MainForm.DrawingMode = 1602 Then
                        BuildHatchDisplayList()
                    End If
                    Gl.glLineWidth(1)
                    If RibbonSetup.MainForm.BlockEditBaslandi = False Then
                        Dim basildi As Boolean = False
                        ' basildi becomes True only when a PhysicsObject exists and reports
                        ' IsAlive; it reaches DrawLayers as btnDown.
                        If My.Forms.MainFrame.PhysicsObject IsNot Nothing Then 'Physic
                            If My.Forms.MainFrame.PhysicsObject.IsAlive Then
                                basildi = True
                            End If
                        End If

                        DrawLayers(w, basildi)

                        ' Two lists are layered over the drawing here: ErrorCodeOffline in cyan at
                        ' alpha 0.6, which needs the blending just enabled, then ErrorCodeUnknown
                        ' in yellow at width 2. Width and colour go back to 1 and white so the
                        ' alignment lines and overlays start from the defaults.
                        If RibbonSetup.MainForm.DrawingMode = 1600 Or RibbonSetup.MainForm.DrawingMode = 1602 Then
                            Gl.glEnable(Gl.GL_BLEND)
                            Gl.glColor4f(0, 1, 1, 0.6)
                            Gl.glCallList(RibbonSetup.ErrorCodeOffline)
                            Gl.glColor3f(1, 1, 0)
                            Gl.glLineWidth(2)
                            Gl.glCallList(RibbonSetup.ErrorCodeUnknown)
                            Gl.glLineWidth(1)
                            Gl.glColor3f(1, 1, 1)
                        End If
                    Else
                        Gl.glCallList(RibbonSetup.ErrorCodeInvalid)
                    End If
                    If My.Forms.MainFrame.Edsobj IsNot Nothing Then
                        If RibbonSetup.MainForm.EdsCizgiGoster = True Then
                            My.Forms.MainFrame.Edsobj.HizalamaCizgileriCiz()
                        End If
                    End If
                    ' Texturing and lighting are forced off again before GridTazele and the
                    ' overlays, whatever the layer and alignment-line passes left enabled.
                    Gl.glDisable(Gl.GL_TEXTURE_2D)
                    Gl.glDisable(Gl.GL_LIGHTING)
                    Gl.glDisable(Gl.GL_TEXTURE_2D)
                    RibbonSetup.MainForm.GridTazele(w)
                    ' pan is already False on this path, so in practice only the mode 1500/1502
                    ' flag decides whether the overlays and the coordinate-mode drawing are added.
                    If basariliFillet = False Then
                        If RibbonSetup.MainForm.pan = False Then
                            DrawOverlays(w)
                            ViewRenderer.DrawWithCoordinateMode(w)
                        End If
                    End If
                    Gl.glColor3f(1, 1, 1)
                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws short-lived markers over the finished scene. It first updates PowerFlowObj when it
    ''' exists and is Activated. In modes 1509 and 1510 it puts a blue cross at each fillet
    ''' selection's PickPoint, and while GeometryHelpers.PolylineVertexPreview is set it puts a
    ''' yellow X at the preview point.
    ''' </summary>
    Sub DrawOverlays(ByVal w As ViewPortStructure)
        If My.Forms.MainFrame.PowerFlowObj Is Nothing = False Then
            If My.Forms.MainFrame.PowerFlowObj.Activated = True Then My.Forms.MainFrame.PowerFlowObj.Update()
        End If
        Gl.glLineWidth(1)
        Dim er As Double
        If RibbonSetup.MainForm.DrawingMode = 1509 Or RibbonSetup.MainForm.DrawingMode = 1510 Then
            ' er is the half-length of each cross arm in world units. With ScaleFactor.X = 3 it is
            ' 15 / 3 = 5, so each arm spans 10 units; doubling the zoom halves that, which keeps
            ' the cross the same size on screen.
            er = 15 / w.ScaleFactor.X
            For Each fo As FilletSecilenObj In FilletCommand.SelectedObjects
                Gl.glColor3f(0, 0, 1)
                Gl.glLineWidth(2)
                ' GL_LINES takes the four vertices as two separate segments, first the horizontal
                ' arm and then the vertical one, both at the pick point's Z.
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(fo.PickPoint.X - er, fo.PickPoint.Y, fo.PickPoint.Z)
                Gl.glVertex3f(fo.PickPoint.X + er, fo.PickPoint.Y, fo.PickPoint.Z)
                Gl.glVertex3f(fo.PickPoint.X, fo.PickPoint.Y - er, fo.PickPoint.Z)
                Gl.glVertex3f(fo.PickPoint.X, fo.PickPoint.Y + er, fo.PickPoint.Z)
                Gl.glEnd()
                Gl.glLineWidth(1)
            Next
        End If
        If GeometryHelpers.PolylineVertexPreview = True Then
            ' start holds the viewport scale, not a position. The two diagonals run from
            ' (-15/start, -15/start) to (+15/start, +15/start) and from (-15/start, +15/start) to
            ' (+15/start, -15/start) around p, forming an X drawn at width 4.
            Dim p As Vector = GeometryHelpers.PolylineVertexPreviewPoint
            Dim start As Double = w.ScaleFactor.X
            Gl.glLineWidth(4)
            Gl.glColor3f(1, 1, 0)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(p.X - 15 / start, p.Y - 15 / start, p.Z)
            Gl.glVertex3f(p.X + 15 / start, p.Y + 15 / start, p.Z)
            Gl.glVertex3f(p.X - 15 / start, p.Y + 15 / start, p.Z)
            Gl.glVertex3f(p.X + 15 / start, p.Y - 15 / start, p.Z)
            Gl.glEnd()
            Gl.glLineWidth(1)
            Gl.glColor3f(1, 1, 1)
        End If
    End Sub
    ''' <summary>
    ''' Draws every visible, unfrozen layer of the active page, then shaded entities, the selection
    ''' passes (DrawSelection), an optional point cloud and the TesisatObj lines, in that order.
    ''' Nothing at all is drawn when LayerCollection is Nothing. For each entity it resolves the
    ''' object from its GCHandle pointer, works out its colour and width, and publishes them in
    ''' GeometryHelpers so that the entity's own Draw can read the values in effect.
    ''' </summary>
    Sub DrawLayers(ByVal w As ViewPortStructure, ByVal btnDown As Boolean)
        If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing = False Then
            Gl.glLineWidth(1)
            Gl.glPointSize(1)
            Gl.glColor3f(1, 1, 1)
            Gl.glDisable(Gl.GL_LIGHTING)
            ' Depth testing is on for the layer walk and is enabled again per entity, so entities
            ' at different Z hide one another instead of simply being painted in collection order.
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            Gl.glEnable(Gl.GL_POINT_SMOOTH)
            Gl.glHint(Gl.GL_LINE_SMOOTH_HINT, Gl.GL_NICEST)
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
            Gl.glLineWidth(1)
            Gl.glPointSize(1)

            Dim Entity As Entity
            Dim gcpointer As GCHandle
            Dim renk3ucoord As Vector
            Dim renk3ucoordH As Vector

            Dim LineWeight As Boolean = False
            ' With ShowLineWeight off, every layer and entity is drawn at width and point size 1;
            ' with it on, widths come from the layer's and entity's Kalinlik values.
            If RibbonSetup.MainForm.ShowLineWeight Then LineWeight = True
            ' thresholdFac converts the display-resolution threshold setting into world units for
            ' the current zoom. For example, a setting of 10 with ScaleFactor.X = 2 gives 5;
            ' entity code reads it from GeometryHelpers during Draw.
            GeometryHelpers.thresholdFac = (RibbonSetup.GlobalSettings.Window_DisplayResAppearanceThreshold / w.ScaleFactor.X)

            For Each lyr As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If lyr.IsVisible And lyr.isFrozen = False Then
                    If LineWeight = True Then
                        ' The layer's Kalinlik is the default width for its entities; the
                        ' per-entity block below can override it when the entity carries its own
                        ' line weight.
                        Gl.glLineWidth(lyr.Kalinlik)
                        Gl.glPointSize(lyr.Kalinlik)
                        GeometryHelpers.colorActivedrawingWidth = lyr.Kalinlik
                    Else
                        Gl.glLineWidth(1)
                        Gl.glPointSize(1)
                        GeometryHelpers.colorActivedrawingWidth = 1
                    End If

                    For Each ptr As IntPtr In lyr.CollectionEntities
                        ' CollectionEntities holds IntPtr values of GCHandles, so the entity is
                        ' reached through the handle's Target, and a Nothing target is skipped
                        ' instead of drawn.
                        gcpointer = GCHandle.FromIntPtr(ptr)
                        Entity = gcpointer.Target
                        If Entity Is Nothing = False Then
                            ' Entities of Type 12 are never drawn by this walk; the selection
                            ' highlight in DrawSelection skips the same type.
                            If Entity.Type = 12 Then Continue For

                            ' Only entities whose cizilebilir equals 1 get colour, width and a
                            ' draw call; any other value is skipped silently.
                            If Entity.cizilebilir = 1 Then
                                '>RENK VE KALINLIK AYARLARI
                                If Entity._Color.UseTrueColor = True Then
                                    Gl.glColor3f(Entity._Color.gl_r, Entity._Color.gl_g, Entity._Color.gl_b)
                                    ' The chosen RGB is mirrored into colorActivedrawingcolor so
                                    ' that code inside Entity.Draw can read the colour this loop
                                    ' selected.
                                    GeometryHelpers.colorActivedrawingcolor.gl_r = Entity.Color.gl_r
                                    GeometryHelpers.colorActivedrawingcolor.gl_g = Entity.Color.gl_g
                                    GeometryHelpers.colorActivedrawingcolor.gl_b = Entity.Color.gl_b
                                Else
                                    ' The swap keeps dark or light entities visible. Index 0 on a
                                    ' pure black background (0,0,0) becomes white, and index 7 on
                                    ' a pure white background (1,1,1) becomes black. For example,
                                    ' a layer with index 7 on a white background is drawn in
                                    ' (0,0,0); any other background leaves the layer colour
                                    ' unchanged.
                                    If Entity._Color.Index = 256 Or Entity._Color.Index = 0 Then
                                        renk3ucoordH.X = lyr.color.gl_r
                                        renk3ucoordH.Y = lyr.color.gl_g
                                        renk3ucoordH.Z = lyr.color.gl_b
                                        renk3ucoord = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                        Select Case lyr.color.Index
                                            Case 0
                                                If renk3ucoord.X = 0 And renk3ucoord.Y = 0 And renk3ucoord.Z = 0 Then
                                                    renk3ucoordH = New Vector(1, 1, 1)
                                                End If
                                            Case 7
                                                If renk3ucoord.X = 1 And renk3ucoord.Y = 1 And renk3ucoord.Z = 1 Then
                                                    renk3ucoordH = New Vector(0, 0, 0)
                                                End If
                                        End Select
                                    Else
                                        renk3ucoordH.X = Entity._Color.gl_r
                                        renk3ucoordH.Y = Entity._Color.gl_g
                                        renk3ucoordH.Z = Entity._Color.gl_b
                                        renk3ucoord = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                        ' The contrast swap tests the entity's colour index, as
                                        ' the colour here comes from the entity.
                                        Select Case Entity._Color.Index
                                            Case 0
                                                If renk3ucoord.X = 0 And renk3ucoord.Y = 0 And renk3ucoord.Z = 0 Then
                                                    renk3ucoordH = New Vector(1, 1, 1)
                                                End If
                                            Case 7
                                                If renk3ucoord.X = 1 And renk3ucoord.Y = 1 And renk3ucoord.Z = 1 Then
                                                    renk3ucoordH = New Vector(0, 0, 0)
                                                End If
                                        End Select
                                    End If
                                    Gl.glColor3f(renk3ucoordH.X, renk3ucoordH.Y, renk3ucoordH.Z)
                                    GeometryHelpers.colorActivedrawingcolor.gl_r = renk3ucoordH.X
                                    GeometryHelpers.colorActivedrawingcolor.gl_g = renk3ucoordH.Y
                                    GeometryHelpers.colorActivedrawingcolor.gl_b = renk3ucoordH.Z
                                End If
                                ' Alpha and the published width are reset for every entity because
                                ' DrawSelection sets the alpha to 0.3 and earlier entities may
                                ' have raised the width; only the LineWeight branches below change
                                ' the width again.
                                GeometryHelpers.colorActivedrawingcoloralpha = 1
                                GeometryHelpers.colorActivedrawingWidth = 1
                                If LineWeight = True Then
                                    ' When _LineWeight is -1 the layer's Kalinlik is used for the
                                    ' GL width and the published width. Otherwise the entity's
                                    ' kalinlik is used only when it differs from its layer's, and
                                    ' the layer value is used when the two match.
                                    If Entity._LineWeight <> -1 Then
                                        If Entity.kalinlik <> Entity._Layer.Kalinlik Then
                                            GeometryHelpers.colorActivedrawingWidth = Entity.kalinlik
                                            Gl.glLineWidth(Entity.kalinlik)
                                            Gl.glPointSize(Entity.kalinlik)
                                        Else
                                            Gl.glLineWidth(Entity._Layer.Kalinlik)
                                            Gl.glPointSize(Entity._Layer.Kalinlik)
                                        End If
                                    Else
                                        Gl.glLineWidth(Entity._Layer.Kalinlik)
                                        Gl.glPointSize(Entity._Layer.Kalinlik)
                                        GeometryHelpers.colorActivedrawingWidth = Entity._Layer.Kalinlik
                                    End If
                                End If
                                '<RENK VE KALINLIK AYARLARI

                                Gl.glEnable(Gl.GL_DEPTH_TEST)
                                ' Line, type 2, PolyLine, Images and type 46 are always drawn in
                                ' full. Every other type is drawn as a single 5-pixel point at its
                                ' bounding box's X,Y when the average of the box's width and
                                ' height is under 20 / GeometryHelpers.scaleFactor. For example,
                                ' with scaleFactor 4 the limit is 5, so a 3 by 5 box (average 4)
                                ' becomes a point.
                                Select Case Entity.Type
                                    Case EntityType.Line, 2, EntityType.PolyLine, EntityType.Images, 46
                                        Entity.Draw()
                                    Case Else
                                        If (Entity.BOundingBox.Width + Entity.BOundingBox.Height) / 2 < (20 / GeometryHelpers.scaleFactor) Then
                                            Gl.glPointSize(5)
                                            Gl.glBegin(Gl.GL_POINTS)
                                            Gl.glVertex2f(Entity.BOundingBox.X, Entity.BOundingBox.Y)
                                            Gl.glEnd()
                                        Else
                                            Entity.Draw()
                                        End If

                                End Select
                            End If
                        End If

                    Next
                End If
            Next

            ' Shaded entities and then the selection passes come after all layers, so highlights
            ' and grips are painted over the normal geometry.
            ViewRenderer.DrawShadedEntities()
            DrawSelection()
            If My.Forms.MainFrame.planlamaobj Is Nothing = False Then
                ' The point cloud is drawn only when planlamaobj exists and Las_reader_file_var is
                ' set. Its points are shifted by minus PointCloudRendererOffset inside a push/pop
                ' pair, so the modelview matrix is back to its previous value afterwards;
                ' glScalef(1,1,1) leaves the scale unchanged.
                If RibbonSetup.MainForm.Las_reader_file_var Then
                    Dim PointCloudRendererOffset As Vector = My.Forms.MainFrame.planlamaobj.PointCloudRendererOffset
                    Gl.glColor3f(1.0F, 1.0F, 1.0F)
                    Gl.glPushMatrix()

                    Gl.glScalef(1, 1, 1)
                    Gl.glTranslatef(-PointCloudRendererOffset.X, -PointCloudRendererOffset.Y, -PointCloudRendererOffset.Z)
                    Gl.glEnableClientState(Gl.GL_VERTEX_ARRAY)
                    Gl.glEnableClientState(Gl.GL_COLOR_ARRAY)
                    ' Both client arrays are read as 3 floats per point with no stride, and
                    ' ArrayLenght points are drawn from index 0, so both arrays must hold at least
                    ' 3 × ArrayLenght floats.
                    Gl.glVertexPointer(3, Gl.GL_FLOAT, 0, My.Forms.MainFrame.planlamaobj.PointCloudRenderer)
                    Gl.glColorPointer(3, Gl.GL_FLOAT, 0, My.Forms.MainFrame.planlamaobj.ColorCloud)
                    Gl.glPointSize(1)
                    Gl.glDrawArrays(Gl.GL_POINTS, 0, My.Forms.MainFrame.planlamaobj.ArrayLenght)
                    ' The client arrays are disabled right after the draw so that later
                    ' immediate-mode drawing does not pick up vertex or colour pointers.
                    Gl.glDisableClientState(Gl.GL_VERTEX_ARRAY)
                    Gl.glDisableClientState(Gl.GL_COLOR_ARRAY)
                    Gl.glPopMatrix()
                End If
            End If

            If My.Forms.MainFrame.TesisatObj Is Nothing = False Then My.Forms.MainFrame.TesisatObj.Goster_Cizgiler()

            ' The defaults are restored before returning to DrawScene, which expects width 1 and
            ' blending off.
            Gl.glLineWidth(1)
            Gl.glPointSize(1)
            Gl.glDisable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)


        End If
    End Sub
    ''' <summary>
    ''' Walks Line and PolyLine entities of visible, unfrozen layers and has each one append to the
    ''' shared coordinate and colour arrays through vboHazirlik. Vbo_Index is the start position for
    ''' the next entity and is set from ByteIndex after each call, so the chain advances only when
    ''' vboHazirlik updates ByteIndex through its parameter. Other entity types and Nothing targets
    ''' are skipped.
    ''' </summary>
    Sub PrepareVboBuffers()
        'VBO oluşturma
        Dim CoklumCizgiArrayCoords(0) As Double
        Dim CoklumCizgiArrayColors(0) As Double
        ' VB array bounds are inclusive, so VboIndexler has 2,000,001 slots, and the loop fills
        ' each slot with its own position, 0 to 2000000.
        Dim VboIndexler(2000000) As Integer
        For Nesneler_Index As Integer = 0 To 2000000
            VboIndexler(Nesneler_Index) = Nesneler_Index
        Next
        Dim Vbo_Index As Integer = 0
        Dim ByteIndex As Integer = 0
        Dim ramHandle As GCHandle
        For Each Layer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            If Layer.IsVisible And Layer.isFrozen = False Then

                For Each ptr As IntPtr In Layer.CollectionEntities
                    ramHandle = GCHandle.FromIntPtr(ptr)
                    Dim rm As Entity = ramHandle.Target
                    If rm Is Nothing Then Continue For
                    Select Case rm.Type
                        Case EntityType.Line
                            CType(rm, Line).vboHazirlik(CoklumCizgiArrayColors, CoklumCizgiArrayCoords, Vbo_Index, ByteIndex)
                            Vbo_Index = ByteIndex
                        Case EntityType.PolyLine
                            CType(rm, PolyLineObj).vboHazirlik(CoklumCizgiArrayColors, CoklumCizgiArrayCoords, Vbo_Index, ByteIndex)
                            Vbo_Index = ByteIndex
                    End Select
                Next
            End If
        Next

        ' CInt rounds to the nearest integer, with halves going to the even neighbour; for
        ' example, a final Vbo_Index of 300 gives 100 and 301 gives 100.
        Dim DefaultVBOdatalenght As Integer = CInt(Vbo_Index / 3)

    End Sub
    ''' <summary>
    ''' Draws every selection-related pass over the layers. It first redraws EntitiesToDraw in their
    ''' own colours, then paints a wide translucent band over each entity in SecilenCizgiler.
    ''' Everything after that, including the product-specific start/end markers and table, the
    ''' select-similar highlight and the grips, runs only while
    ''' GeometryHelpers.iletken_J_renk_goster is False. The current colour is set back to white at
    ''' the end.
    ''' </summary>
    Sub DrawSelection()
        Dim Renk_Grip_border_ColorGl As Vector = RibbonSetup.GlobalSettings.Selection_GripBorderColor
        Gl.glEnable(Gl.GL_DEPTH_TEST)
        For Each sec As IntPtr In EntityCommands.EntitiesToDraw
            Dim gcpointer As GCHandle = GCHandle.FromIntPtr(sec)
            Dim ent As Entity = gcpointer.Target
            If ent Is Nothing = False Then
                If ent.cizilebilir = 1 Then
                    ' Index 256 takes the layer colour; unlike DrawLayers, index 0 and the
                    ' background contrast swap are not handled here.
                    If ent._Color.Index = 256 Then
                        Gl.glColor3f(ent._Layer.color.gl_r, ent._Layer.color.gl_g, ent._Layer.color.gl_b)
                    Else
                        Gl.glColor3f(ent._Color.gl_r, ent._Color.gl_g, ent._Color.gl_b)
                    End If

                    Gl.glLineWidth(1)
                    Gl.glPointSize(1)
                    ' With line weights shown, the width starts from the layer's Kalinlik and
                    ' switches to the entity's kalinlik only when _LineWeight is not -1 and the
                    ' two values differ.
                    If RibbonSetup.MainForm.ShowLineWeight = True Then
                        Gl.glLineWidth(ent._Layer.Kalinlik)
                        Gl.glPointSize(ent._Layer.Kalinlik)
                        If ent._LineWeight <> -1 Then
                            If ent.kalinlik <> ent._Layer.Kalinlik Then
                                Gl.glLineWidth(ent.kalinlik)
                                Gl.glPointSize(ent.kalinlik)
                            End If
                        End If
                    End If

                    Gl.glEnable(Gl.GL_BLEND)
                    ent.Draw()
                End If

            End If
        Next
        ' The GL colour uses alpha 0.35 while the published alpha is 0.3, and ColorDrawing stays
        ' True for the whole pass. Each entity's Move(0, 0, 0) is called with a zero offset inside
        ' push/pop, so any matrix change it makes does not carry over to the next entity.
        If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then
            Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.X, RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Y, RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Z, 0.35)
            GeometryHelpers.colorActivedrawingcolor.gl_r = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.X
            GeometryHelpers.colorActivedrawingcolor.gl_g = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Y
            GeometryHelpers.colorActivedrawingcolor.gl_b = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Z
            GeometryHelpers.colorActivedrawingcoloralpha = 0.3

            GeometryHelpers.ColorDrawing = True
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)

            Dim gcpointer As New GCHandle()
            Dim eD_ent As Entity = Nothing
            ' Width and point size 7 make the highlight a broad band around the thin entity lines
            ' already drawn underneath.
            Gl.glLineWidth(7)
            Gl.glPointSize(7)
            For i As Integer = 0 To RibbonSetup.MainForm.activePage.SecilenCizgiler.Count - 1
                gcpointer = GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler.Item(i))
                eD_ent = gcpointer.Target

                If eD_ent Is Nothing = False Then
                    If eD_ent.cizilebilir = 1 And Not eD_ent.Type = 12 Then
                        Gl.glPushMatrix()
                        eD_ent.Move(0, 0, 0)
                        Gl.glPopMatrix()
                    End If
                End If
            Next

            Gl.glLineWidth(1)
            Gl.glPointSize(1)
            GeometryHelpers.ColorDrawing = False
        End If

        'Çizgi boyu renklendirme
        If GeometryHelpers.iletken_J_renk_goster = False Then
            Dim Y_j_renk_gorunsun As Boolean = False
            ' Option Compare Text makes this product-name comparison case-insensitive. Only on a
            ' match does Edsobj draw its start and end points, and only then is the table search
            ' below run.
            If My.Application.Info.ProductName = StringTable.GetString838() Then
                Y_j_renk_gorunsun = True
                GeometryHelpers.ColorDrawing = True
                Gl.glEnable(Gl.GL_BLEND)
                Gl.glDisable(Gl.GL_LINE_SMOOTH)
                Gl.glLineWidth(7)
                Gl.glPointSize(7)
                My.Forms.MainFrame.Edsobj.SelectedObjStartAndEndPointLineDraw()
                My.Forms.MainFrame.Edsobj.startAndEndpoint()
                Gl.glLineWidth(1)
                Gl.glPointSize(1)
                GeometryHelpers.ColorDrawing = False
            End If
            'CIZELGE RENDER
            If Y_j_renk_gorunsun = True Then
                Dim tabloEntitiy As BlockInsert = Nothing
                ' The table search runs only for selections of fewer than 5000 entries. It stops
                ' at the first entity whose late-bound type property is Insert and whose insertTyp
                ' is 761.
                If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count < 5000 Then
                    Dim gcpointer As GCHandle
                    For ce As Integer = 0 To RibbonSetup.MainForm.activePage.SecilenCizgiler.Count - 1
                        gcpointer = GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler(ce))
                        Dim obj As Object = gcpointer.Target
                        If obj Is Nothing = False Then
                            ' The type is read by late binding through CallByName with the
                            ' property name from StringTable.CachedString542, because obj is typed
                            ' As Object.
                            If CallByName(obj, StringTable.CachedString542(), CallType.Get) = EntityType.Insert Then
                                If obj.insertTyp = CType(761, EntityType) Then
                                    tabloEntitiy = obj
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If tabloEntitiy Is Nothing = False Then
                        GeometryHelpers.ColorDrawing = True
                        Gl.glEnable(Gl.GL_BLEND)
                        Gl.glDisable(Gl.GL_LINE_SMOOTH)
                        Gl.glLineWidth(7)
                        Gl.glPointSize(7)
                        Dim de As BlockInsert = tabloEntitiy
                        ' The counter is still 0 when the colour is picked, so the table found
                        ' above is drawn in magenta at alpha 0.65.
                        Dim olcekRenkSayici As Integer = 0
                        If Y_j_renk_gorunsun = True Then
                            If de.Type = EntityType.Insert Then
                                If de.TypeAlt = 761 Then
                                    If My.Forms.MainFrame.Edsobj Is Nothing = False Then
                                        Select Case olcekRenkSayici
                                            Case 0
                                                Gl.glColor4f(1, 0, 1, 0.65)
                                            Case 1
                                                Gl.glColor4f(1, 1, 0, 0.65)
                                            Case 2
                                                Gl.glColor4f(0, 1, 1, 0.65)
                                            Case 3
                                                Gl.glColor4f(1, 0, 0, 0.65)
                                            Case 4
                                                Gl.glColor4f(0, 1, 0, 0.65)
                                            Case 5
                                                Gl.glColor4f(0, 0, 1, 0.65)
                                            Case 6
                                                Gl.glColor4f(1, 0, 1, 0.65)
                                            Case Else
                                                Gl.glColor4f(1, 1, 1, 0.65)
                                        End Select


                                        My.Forms.MainFrame.Edsobj.yazPosCizimSekliSecimliCizimSatirinaGoreBoyutVer(de)

                                        Y_j_renk_gorunsun = False
                                        olcekRenkSayici += 1
                                    End If
                                End If
                            End If
                        End If
                        Gl.glLineWidth(1)
                        Gl.glPointSize(1)
                        GeometryHelpers.ColorDrawing = False
                    End If
                End If
            End If


            ' Similar entities are highlighted like the selection band above. sayici counts only
            ' drawable entities, and the loop exits once it passes 10000, so at most 10001
            ' entities are drawn in one frame.
            If RibbonSetup.MainForm.selectSimilarEntities.Count > 0 Then
                Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.X, RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Y, RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Z, 0.35)
                GeometryHelpers.colorActivedrawingcolor.gl_r = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.X
                GeometryHelpers.colorActivedrawingcolor.gl_g = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Y
                GeometryHelpers.colorActivedrawingcolor.gl_b = RibbonSetup.GlobalSettings.Selection_Modes_SelectionColor.Z
                GeometryHelpers.colorActivedrawingcoloralpha = 0.3

                Gl.glLineWidth(7)
                Gl.glPointSize(7)
                GeometryHelpers.ColorDrawing = True
                Gl.glEnable(Gl.GL_BLEND)
                Gl.glDisable(Gl.GL_LINE_SMOOTH)
                Dim sayici As Integer = 0
                For Each v As Entity In RibbonSetup.MainForm.selectSimilarEntities
                    If v.cizilebilir = 1 Then
                        v.Move(0, 0, 0)
                        sayici += 1
                        If sayici > 10000 Then Exit For
                    End If
                Next
                Gl.glLineWidth(1)
                Gl.glPointSize(1)
                GeometryHelpers.ColorDrawing = False
            End If

            'Seçilen gripslerin çizimi
            If RibbonSetup.MainForm.SelectedGrips Is Nothing = False Then
                For Each Secim As SecimInfo In RibbonSetup.MainForm.SelectedGrips

                    Dim rhandle As GCHandle = GCHandle.FromIntPtr(Secim.ObjeNo)
                    Dim Selecteditem As Object = rhandle.Target

                    ' Both Case branches make the same gripDraw call; entity types not listed draw
                    ' no grip.
                    Select Case CallByName(rhandle.Target, StringTable.CachedString542(), CallType.Get)
                        Case EntityType.Ellipse
                            Selecteditem.gripDraw(Secim.GripNo)
                        Case EntityType.Line, EntityType.PolyLine, EntityType.Circle, EntityType.Arc, EntityType.MultiLine, EntityType.Spline, EntityType.Insert
                            Selecteditem.gripDraw(Secim.GripNo)
                    End Select
                    Selecteditem = Nothing
                Next
                If RibbonSetup.MainForm.SelectedGrips.Count = 0 And RibbonSetup.MainForm.SecimGrips.Count > 0 Then
                    ' gripcollen is half the side of each grip square in world units, taken from
                    ' RibbonSetup.CursorX; every square spans from location minus gripcollen to
                    ' location plus gripcollen.
                    Dim gripcollen As Double = RibbonSetup.CursorX
                    Dim gripswidth As Integer = 18
                    Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
                    Dim pointer As GCHandle
                    For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
                        ' Indices run from 0 and the loop exits once i passes 5000, so at most
                        ' 5001 grips are drawn.
                        If i > 5000 Then Exit For
                        ' A zero SBjct has no handle behind it, so that grip is skipped before
                        ' GCHandle.FromIntPtr is reached.
                        If RibbonSetup.MainForm.SecimGrips(i).SBjct <> 0 Then
                            pointer = GCHandle.FromIntPtr(RibbonSetup.MainForm.SecimGrips(i).SBjct)
                            Dim ent As Entity = pointer.Target
                            Dim mnn As Vector = RibbonSetup.MainForm.SecimGrips(i).Grp_Loc

                            Dim secilenobje As Object = RibbonSetup.MainForm.SecimGrips(i)
                            'Grip seçildi değilse
                            If secilenobje.IsSelected = 0 Then

                                Gl.glColor3f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z)
                                If CallByName(secilenobje, StringTable.CachedString542(), CallType.Get) = 1 Then
                                    Gl.glColor3f(1, 1, 0)
                                End If

                                '---KARE--- DOLU
                                Gl.glBegin(Gl.GL_POLYGON)
                                Gl.glVertex3d(mnn.X - gripcollen, mnn.Y - gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X + gripcollen, mnn.Y - gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X + gripcollen, mnn.Y + gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X - gripcollen, mnn.Y + gripcollen, mnn.Z)
                                Gl.glEnd()

                                '---CERCEVE---
                                Gl.glColor3f(Renk_Grip_border_ColorGl.X, Renk_Grip_border_ColorGl.Y, Renk_Grip_border_ColorGl.Z)
                                If CallByName(secilenobje, StringTable.CachedString542(), CallType.Get) = 1 Then
                                    Gl.glColor3f(1, 1, 0)
                                End If

                                Gl.glBegin(Gl.GL_LINE_LOOP)
                                Gl.glVertex3d(mnn.X - gripcollen, mnn.Y - gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X + gripcollen, mnn.Y - gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X + gripcollen, mnn.Y + gripcollen, mnn.Z)
                                Gl.glVertex3d(mnn.X - gripcollen, mnn.Y + gripcollen, mnn.Z)
                                Gl.glEnd()


                            ElseIf secilenobje.IsSelected = 1 Then
                                Gl.glColor3f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z)
                                Gl.glLineWidth(5)
                                Dim shandle As GCHandle = GCHandle.FromIntPtr(secilenobje.SBjct)
                                ent = shandle.Target
                                If ent Is Nothing = False Then
                                    Select Case ent.Type
                                        Case EntityType.PolyLine, 51, 501, 760
                                            Dim pll As PolyLineObj = ent
                                            ' yon points from the grip vertex to the segment
                                            ' vertex and a is that direction scaled to gripswidth
                                            ' / ScaleFactor.X. For example, with the grip at
                                            ' (0,0), the segment point at (10,0) and ScaleFactor.X
                                            ' = 2, a = (9,0), and the two lines run from the grip
                                            ' to (9,0) and to (-9,0).
                                            Dim yon As Vector = pll.Points(secilenobje.PointNumberSegment).Location - pll.Points(secilenobje.POintNumberGrip).Location
                                            Dim a As Vector = yon.norm() * gripswidth / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                                            Dim a1, a2 As Vector
                                            a1 = CType(RibbonSetup.MainForm.SecimGrips(i).Grp_Loc, Vector) + a
                                            a2 = CType(RibbonSetup.MainForm.SecimGrips(i).Grp_Loc, Vector) - a
                                            Gl.glBegin(Gl.GL_LINES)
                                            Gl.glVertex3d(mnn.X, mnn.Y, mnn.Z)
                                            Gl.glVertex3d(a1.X, a1.Y, a1.Z)
                                            Gl.glVertex3d(mnn.X, mnn.Y, mnn.Z)
                                            Gl.glVertex3d(a2.X, a2.Y, a2.Z)
                                            Gl.glEnd()
                                        Case EntityType.Images
                                            Dim img As Images = ent
                                            Dim minn(3) As Vector
                                            img.GetRealBoundingBox(minn(0), minn(1), minn(2), minn(3))
                                            ' The grip numbers minus 5 index the four corners
                                            ' returned by GetRealBoundingBox, so only values 5 to
                                            ' 8 are valid; o is the midpoint of the two named
                                            ' corners. For example, segment 6 and grip 7 give the
                                            ' midpoint of corners 1 and 2.
                                            Dim o As Vector = (minn(secilenobje.PointNumberSegment - 5) + minn(secilenobje.POintNumberGrip - 5)) / 2

                                            Gl.glColor3f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z)
                                            Gl.glBegin(Gl.GL_POLYGON)
                                            Gl.glVertex3d(o.X - gripcollen, o.Y - gripcollen, o.Z)
                                            Gl.glVertex3d(o.X + gripcollen, o.Y - gripcollen, o.Z)
                                            Gl.glVertex3d(o.X + gripcollen, o.Y + gripcollen, o.Z)
                                            Gl.glVertex3d(o.X - gripcollen, o.Y + gripcollen, o.Z)
                                            Gl.glEnd()

                                            '---CERCEVE---
                                            Gl.glColor3f(Renk_Grip_border_ColorGl.X, Renk_Grip_border_ColorGl.Y, Renk_Grip_border_ColorGl.Z)
                                            Gl.glBegin(Gl.GL_LINE_LOOP)
                                            Gl.glVertex3d(o.X - gripcollen, o.Y - gripcollen, o.Z)
                                            Gl.glVertex3d(o.X + gripcollen, o.Y - gripcollen, o.Z)
                                            Gl.glVertex3d(o.X + gripcollen, o.Y + gripcollen, o.Z)
                                            Gl.glVertex3d(o.X - gripcollen, o.Y + gripcollen, o.Z)
                                            Gl.glEnd()
                                        Case EntityType.Text
                                            Dim text As TextObj = ent
                                            Dim minn(3) As Vector
                                            text.GetRealBoundingBox(minn(0), minn(1), minn(2), minn(3))
                                            Dim merkez As Vector = (minn(secilenobje.PointNumberSegment - 5) + minn(secilenobje.POintNumberGrip - 5)) / 2
                                            Gl.glLineWidth(1)


                                            '---KARE--- DOLU
                                            Gl.glColor3f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z)
                                            Gl.glBegin(Gl.GL_POLYGON)
                                            Gl.glVertex3d(merkez.X - gripcollen, merkez.Y - gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X + gripcollen, merkez.Y - gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X + gripcollen, merkez.Y + gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X - gripcollen, merkez.Y + gripcollen, merkez.Z)
                                            Gl.glEnd()


                                            '---CERCEVE---
                                            Gl.glColor3f(Renk_Grip_border_ColorGl.X, Renk_Grip_border_ColorGl.Y, Renk_Grip_border_ColorGl.Z)
                                            Gl.glBegin(Gl.GL_LINE_LOOP)
                                            Gl.glVertex3d(merkez.X - gripcollen, merkez.Y - gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X + gripcollen, merkez.Y - gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X + gripcollen, merkez.Y + gripcollen, merkez.Z)
                                            Gl.glVertex3d(merkez.X - gripcollen, merkez.Y + gripcollen, merkez.Z)
                                            Gl.glEnd()

                                    End Select
                                End If
                                ' The width raised to 5 for the marker lines goes back to 1 for
                                ' the next grip.
                                Gl.glLineWidth(1)
                            End If
                            secilenobje = Nothing
                        End If
                    Next
                    Gl.glColor3f(1, 1, 1)

                End If

            End If
        End If

        Gl.glColor3f(1, 1, 1)

    End Sub
    ''' <summary>
    ''' Redraws the selected segments in EntityCommands.Dimensions in magenta at width 10 and labels
    ''' each with its SecimID. The shape comes from the object's late-bound type value: 1 is a
    ''' single line between points(1) and points(2), PolyLine is a strip through every point, and 4
    ''' or 44 is an arc or circle around the object's centre. All coordinates are read through
    ''' CallByName using property names from StringTable.
    ''' </summary>
    Sub DrawSegmentHighlights()

        Gl.glLineWidth(10)
        Gl.glColor3f(1, 0, 1)
        For Each seg As SegmentlerStr In EntityCommands.Dimensions
            If seg.Obje Is Nothing = False Then
                If seg.Selected Then
                    Dim tr = CallByName(seg.Obje, StringTable.CachedString488(), CallType.Get)
                    If tr = 1 Then
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3f(CSng(CallByName(seg.points(1), StringTable.GetString847(), CallType.Get)), CSng(CallByName(seg.points(1), StringTable.GetString756(), CallType.Get)), CSng(CallByName(seg.points(1), StringTable.GetString848(), CallType.Get)))
                        Gl.glVertex3f(CSng(CallByName(seg.points(2), StringTable.GetString847(), CallType.Get)), CSng(CallByName(seg.points(2), StringTable.GetString756(), CallType.Get)), CSng(CallByName(seg.points(2), StringTable.GetString848(), CallType.Get)))
                        Gl.glEnd()
                    ElseIf tr = EntityType.PolyLine Then
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        For Each v As Object In seg.points
                            Gl.glVertex3f(CSng(CallByName(v, StringTable.GetString847(), CallType.Get)), CSng(CallByName(v, StringTable.GetString756(), CallType.Get)), CSng(CallByName(v, StringTable.GetString848(), CallType.Get)))
                        Next

                        Gl.glEnd()
                    ElseIf tr = 4 OrElse tr = 44 Then
                        Dim arc As New ArcEntity
                        arc.Center = CallByName(seg.Obje, StringTable.GetString849(), CallType.Get)
                        arc._Radius = CallByName(seg.Obje, StringTable.GetString850(), CallType.Get)
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        If seg.points.Count > 0 Then
                            Dim segmentsayisi As Integer = GeometryHelpers.segmentsayisi
                            ' GetAngle returns degrees, which are turned into radians. When the
                            ' start angle is larger, a full turn is added to the end so the sweep
                            ' runs counter-clockwise across zero. For example, 350° to 10° becomes
                            ' 6.109 to 6.458 radians, a 20° sweep.
                            arc._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), CallByName(seg.points(1) - CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get)) * Math.PI / 180
                            arc._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), CallByName(seg.points(2) - CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get)) * Math.PI / 180
                            If arc._StartAngle > arc._EndAngle Then arc._EndAngle += 2 * Math.PI
                            ' The step is the sweep divided by segmentsayisi and then by 2π. For
                            ' example, a sweep of π with segmentsayisi 32 gives π / 32 / 2π = 1/64
                            ' radian per step.
                            Dim a As Double = Math.Abs(arc._StartAngle - arc._EndAngle) / segmentsayisi / (2 * Math.PI)
                            Dim P As Vector
                            For i As Double = arc._StartAngle To arc._EndAngle Step a
                                P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                Gl.glVertex3f(P.X, P.Y, 0)
                            Next

                            ' A Step loop over Doubles can stop short of its end value, so the
                            ' exact end point is added to close the arc.
                            P = New Vector(arc.Center.X + arc._Radius * Math.Cos(arc._EndAngle), arc.Center.Y + arc._Radius * Math.Sin(arc._EndAngle), 0)
                            Gl.glVertex3f(P.X, P.Y, 0)
                        Else
                            Dim segmentsayisi As Integer = GeometryHelpers.segmentsayisi
                            Dim P As Vector
                            Dim da As Double = Math.PI / segmentsayisi
                            For i As Double = 0 To 2 * Math.PI Step da
                                P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                Gl.glVertex3f(P.X, P.Y, 0)
                            Next
                        End If
                        Gl.glEnd()
                    End If
                    Dim p1 As New Vector
                    ' For type 44 the label sits at the centroid of the two points and the centre;
                    ' for example, (0,0), (6,0) and centre (3,3) give (3,1). For every other type
                    ' it sits at the midpoint of points(1) and points(2).
                    If CallByName(seg.Obje, StringTable.CachedString542(), CallType.Get) = 44 Then
                        p1 = New Vector((CallByName(seg.points(1), StringTable.GetString847(), CallType.Get) + CallByName(seg.points(2), StringTable.GetString847(), CallType.Get) + CallByName(CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetCoordinateNameA(), CallType.Get)) / 3, (CallByName(seg.points(1), StringTable.GetCoordinateNameB(), CallType.Get) + CallByName(seg.points(2), StringTable.GetCoordinateNameB(), CallType.Get) + CallByName(CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetCoordinateNameB(), CallType.Get)) / 3, 0)
                    Else
                        p1 = New Vector((CallByName(seg.points(1), StringTable.GetString847(), CallType.Get) + CallByName(seg.points(2), StringTable.GetString847(), CallType.Get)) / 2, (CallByName(seg.points(1), StringTable.GetCoordinateNameB(), CallType.Get) + CallByName(seg.points(2), StringTable.GetCoordinateNameB(), CallType.Get)) / 2, 0)
                    End If
                    CanvasDrawing.DrawTextBox(StringTable.GetString852() & seg.SecimID.ToString(), p1, 18, 1)
                End If
            End If
        Next
        Gl.glLineWidth(1)
        Gl.glColor3f(1, 1, 1)
    End Sub
    ''' <summary>
    ''' Recompiles the display list whose ID RibbonSetup.ErrorCodeUnknown holds, using the same
    ''' per-type shapes as DrawSegmentHighlights but for every segment, selected or not, shifted to
    ''' TaslakHatch.Origin. TaslakHatch must be set before this runs, since its Origin is read
    ''' without a check. GL_COMPILE only records the commands, so nothing appears until DrawScene
    ''' calls the list.
    ''' </summary>
    Sub BuildHatchDisplayList()
        If RibbonSetup.EmptySetting <> StringTable.GetString853() Then
            ' The old list is deleted before glNewList so the ID is rebuilt from scratch each time
            ' instead of keeping stale segments.
            Gl.glDeleteLists(RibbonSetup.ErrorCodeUnknown, 1)
            Gl.glNewList(RibbonSetup.ErrorCodeUnknown, Gl.GL_COMPILE)
            Gl.glPushMatrix()
            Gl.glTranslated(HatchTabForm.TaslakHatch.Origin.X, HatchTabForm.TaslakHatch.Origin.Y, HatchTabForm.TaslakHatch.Origin.Z)

            For Each seg As SegmentlerStr In EntityCommands.Dimensions
                If seg.Obje Is Nothing = False Then

                    Dim tr = CallByName(seg.Obje, StringTable.CachedString488(), CallType.Get)
                    If tr = 1 Then
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3f(CSng(CallByName(seg.points(1), StringTable.GetString847(), CallType.Get)), CSng(CallByName(seg.points(1), StringTable.GetString756(), CallType.Get)), CSng(CallByName(seg.points(1), StringTable.GetString848(), CallType.Get)))
                        Gl.glVertex3f(CSng(CallByName(seg.points(2), StringTable.GetString847(), CallType.Get)), CSng(CallByName(seg.points(2), StringTable.GetString756(), CallType.Get)), CSng(CallByName(seg.points(2), StringTable.GetString848(), CallType.Get)))
                        Gl.glEnd()

                    ElseIf tr = EntityType.PolyLine Then
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        For Each v As Object In seg.points
                            Gl.glVertex3f(CSng(CallByName(v, StringTable.GetString847(), CallType.Get)), CSng(CallByName(v, StringTable.GetString756(), CallType.Get)), CSng(CallByName(v, StringTable.GetString848(), CallType.Get)))
                        Next

                        Gl.glEnd()
                    ElseIf tr = 4 OrElse tr = 44 Then
                        Dim arc As New ArcEntity
                        arc.Center = CallByName(seg.Obje, StringTable.GetString849(), CallType.Get)
                        arc._Radius = CallByName(seg.Obje, StringTable.GetString850(), CallType.Get)
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        If seg.points.Count > 0 Then
                            arc._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), CallByName(seg.points(1) - CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get)) * Math.PI / 180
                            arc._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), CallByName(seg.points(2) - CallByName(seg.Obje, StringTable.GetString849(), CallType.Get), StringTable.GetString851(), CallType.Get)) * Math.PI / 180
                            ' Arcs use 32 fixed steps. When start is below end, one loop covers
                            ' the sweep. Otherwise the arc is split at 2π: first start to 2π, then
                            ' 0 to end with the same step. For example, 300° to 30° draws 300–360°
                            ' and then 0–30° at 60/32 degrees per step.
                            If arc._StartAngle < arc._EndAngle Then
                                Dim P As Vector
                                Dim da As Double = Math.Abs(arc._StartAngle - arc._EndAngle) / 32
                                For i As Double = arc._StartAngle To arc._EndAngle Step da
                                    P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                    Gl.glVertex3f(P.X, P.Y, 0)
                                Next
                                P = New Vector(arc.Center.X + arc._Radius * Math.Cos(arc._EndAngle), arc.Center.Y + arc._Radius * Math.Sin(arc._EndAngle), 0)
                                Gl.glVertex3f(P.X, P.Y, 0)
                            Else
                                Dim P As Vector
                                Dim da As Double = Math.Abs(arc._StartAngle - 2 * Math.PI) / 32
                                For i As Double = arc._StartAngle To 2 * Math.PI Step da
                                    P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                    Gl.glVertex3f(P.X, P.Y, 0)
                                Next
                                For i As Double = 0 To arc._EndAngle Step da
                                    P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                    Gl.glVertex3f(P.X, P.Y, 0)
                                Next
                                P = New Vector(arc.Center.X + arc._Radius * Math.Cos(arc._EndAngle), arc.Center.Y + arc._Radius * Math.Sin(arc._EndAngle), 0)
                                Gl.glVertex3f(P.X, P.Y, 0)
                            End If

                        Else
                            Dim P As Vector
                            ' A segment with no points is drawn as a full circle of 128 steps of
                            ' 2π / 128 each.
                            Dim da As Double = 2 * Math.PI / 128
                            For i As Double = 0 To 2 * Math.PI Step da
                                P = New Vector(arc.Center.X + arc._Radius * Math.Cos(i), arc.Center.Y + arc._Radius * Math.Sin(i), 0)
                                Gl.glVertex3f(P.X, P.Y, 0)
                            Next
                        End If
                        Gl.glEnd()
                    End If

                End If
            Next
            ' The matrix is popped inside the list so that calling the list does not leave the
            ' hatch origin translation on the modelview stack.
            Gl.glPopMatrix()
            Gl.glEndList()
        End If
    End Sub
#Region "GRID ÇİZİMİ"

    'Orijin noktası etrafına çizilen grid çizgileri
    Sub DrawGridLines(ByVal w As ViewPortStructure)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glPushMatrix()

        Dim GridMinorLine As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.GridMinorLine
        Dim GridMajorLine As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.GridMajorLine
        ' GK is the zoom times the size stored in GRID_BOLD_SIZE.Z. Each level is drawn only when
        ' GK exceeds its threshold (5, 3, 1, 0.1, 0.01) and takes the major colour when GK also
        ' exceeds the next-higher threshold. For example, GK = 2 skips the first two lists, draws
        ' -430002 in the minor colour, -430003 in the major colour and -430004 in the minor
        ' colour.
        Dim GK As Double = w.ScaleFactor.X * RibbonSetup.MainForm.GRID_BOLD_SIZE.Z

        If GK > 5 Then
            ' GRID_TYPE 0 draws opaque grid lines; any other value draws them at alpha 0.3, which
            ' the blending enabled above makes translucent.
            If RibbonSetup.MainForm.GRID_TYPE = 0 Then
                Gl.glColor3f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z)
            Else
                Gl.glColor4f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z, 0.3)
            End If
            Gl.glCallList(-430000)
        End If

        If GK > 3 Then
            If RibbonSetup.MainForm.GRID_TYPE = 0 Then
                If GK > 5 Then
                    Gl.glColor3f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z)
                Else
                    Gl.glColor3f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z)
                End If
            Else
                If GK > 5 Then
                    Gl.glColor4f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z, 0.3)
                Else
                    Gl.glColor4f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z, 0.3)
                End If
            End If

            Gl.glCallList(-430001)
        End If

        If GK > 1 Then
            If RibbonSetup.MainForm.GRID_TYPE = 0 Then
                If GK > 3 Then
                    Gl.glColor3f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z)
                Else
                    Gl.glColor3f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z)
                End If
            Else
                If GK > 3 Then
                    Gl.glColor4f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z, 0.3)
                Else
                    Gl.glColor4f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z, 0.3)
                End If
            End If

            Gl.glCallList(-430002)
        End If

        If GK > 0.1 Then
            If RibbonSetup.MainForm.GRID_TYPE = 0 Then
                If GK > 1 Then
                    Gl.glColor3f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z)
                Else
                    Gl.glColor3f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z)
                End If
            Else
                If GK > 1 Then
                    Gl.glColor4f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z, 0.3)
                Else
                    Gl.glColor4f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z, 0.3)
                End If
            End If

            Gl.glCallList(-430003)
        End If

        If GK > 0.01 Then
            If RibbonSetup.MainForm.GRID_TYPE = 0 Then
                Gl.glColor3f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z)
            Else
                Gl.glColor4f(GridMinorLine.X, GridMinorLine.Y, GridMinorLine.Z, 0.3)
            End If

            Gl.glCallList(-430004)
        End If

        ' The negative half-axes run 10,000,000 / ScaleFactor.X units from the origin, a length
        ' that stays the same on screen at any zoom; DrawAxisIndicator draws the positive halves
        ' in red and green.
        Gl.glColor4f(GridMajorLine.X, GridMajorLine.Y, GridMajorLine.Z, 0.3)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(0, 0, 0)
        Gl.glVertex3f((-10000000 / w.ScaleFactor.X), 0, 0)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(0, 0, 0)
        Gl.glVertex3f(0, (-10000000 / w.ScaleFactor.X), 0)
        Gl.glEnd()

        Gl.glPopMatrix()
        Gl.glColor3f(1, 1, 1)
    End Sub

    ''' <summary>
    ''' Draws the positive X axis in translucent red and the positive Y axis in translucent green
    ''' from the origin, then a white axis icon near the viewport corner given by w.Left and w.Top.
    ''' The icon has two arms with an X-shaped glyph past the right arm, a Y-shaped glyph above the
    ''' upper arm, and a small square at its corner. All its sizes are divided by ScaleFactor.X so
    ''' the icon keeps its screen size.
    ''' </summary>
    Sub DrawAxisIndicator(ByVal w As ViewPortStructure)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glHint(Gl.GL_LINE_SMOOTH_HINT, Gl.GL_NICEST)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glLineWidth(1)

        Gl.glColor4f(1, 0, 0, 0.5)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(0, 0, 0)
        Gl.glVertex3f(10000000 / w.ScaleFactor.X, 0, 0)
        Gl.glEnd()

        Gl.glColor4f(0, 1, 0, 0.5)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(0, 0, 0)
        Gl.glVertex3f(0, 10000000 / w.ScaleFactor.X, 0)
        Gl.glEnd()

        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glEnable(Gl.GL_BLEND)

        ' For example, with ScaleFactor.X = 2 the glyph half-size is 6, the corner inset is 15 and
        ' each arm is 50 world units long.
        Dim size As Double = 12 / w.ScaleFactor.X
        Dim cbSize As Double = 30 / w.ScaleFactor.X
        Dim rectsize As Double = 100 / w.ScaleFactor.X
        ' The viewport corner is turned into a world point and moved inward by cbSize on both axes
        ' so that the icon clears the edge.
        Dim P As Vector = CanvasDrawing.PickWorldPoint(w.Left, w.Top, w)
        P = P + New Vector(cbSize, cbSize, 0)
        Gl.glPushMatrix()

        Gl.glColor4f(1, 1, 1, 0.5)

        '-->Cubuklari cizdirir
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(P.X, P.Y, 0) 'sağ
        Gl.glVertex3f(P.X + rectsize, P.Y, 0)
        ' px and py centre the X glyph 2 × size beyond the end of the right arm and one size above
        ' it; the two crossing diagonals form the letter.
        Dim px As Double = P.X + rectsize + 2 * size
        Dim py As Double = P.Y + size
        Gl.glVertex3f(px - size, py + size, 0)
        Gl.glVertex3f(px + size, py - size, 0)
        Gl.glVertex3f(px + size, py + size, 0)
        Gl.glVertex3f(px - size, py - size, 0)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(P.X, P.Y, 0)
        Gl.glVertex3f(P.X, P.Y + rectsize, 0)
        Dim ppx As Double = P.X + size
        ' The Y glyph sits 3 × size above the upper arm: two strokes meet at py - size and a stem
        ' runs down to py - 2 × size.
        py = P.Y + rectsize + 3 * size
        Gl.glVertex3f(ppx - size, py, 0) 'üst
        Gl.glVertex3f(ppx, py - size, 0)
        Gl.glVertex3f(ppx + size, py, 0)


        Gl.glVertex3f(ppx, py - size, 0)

        Gl.glVertex3f(ppx, py - size, 0)
        Gl.glVertex3f(ppx, py - 2 * size, 0)
        Gl.glEnd()
        '<--Cubuklari cizdirir
        size *= 0.95
        '-->ortada kare cizer
        Gl.glColor4f(1, 1, 1, 0.5)
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3f(P.X - size, P.Y - size, 0)
        Gl.glVertex3f(P.X + size, P.Y - size, 0)
        Gl.glVertex3f(P.X + size, P.Y + size, 0)
        Gl.glVertex3f(P.X - size, P.Y + size, 0)
        Gl.glEnd()
        '<--ortada kare cizer
        Gl.glPopMatrix()

    End Sub

#End Region

#Region "OPENGL SCENE BOYUTLANDIRMA"

    ''' <summary>
    ''' AutoCAD RenderArea esitligi
    ''' </summary>
    Sub ApplyViewport(ByVal w As ViewPortStructure)
        'https://wiki.gis.com/wiki/index.php/Geodetic_system#Projection

        If w.mapkoordinatgecerli = True And RibbonSetup.MainForm.EnhTabActive = False Then
            ' By De Morgan, this condition is True when epsg_code is 4326 or 0, and only then is
            ' the map's vectorsf copied into ScaleFactor for X and Y, with Z set to 1.
            If Not (Not (RibbonSetup.MainForm.epsg_code = 4326) And (RibbonSetup.MainForm.epsg_code <> 0)) Then
                Dim Sf = My.Forms.MainFrame.MapObj.vectorsf
                w.ScaleFactor = New Vector(Sf, Sf, 1)
            End If
        End If

        Try
            ' A pickbox size of 0 returns before glViewport, so the viewport and projection keep
            ' their previous values.
            If RibbonSetup.GlobalSettings.Selection_PickboxSize = 0 Then Exit Sub
            ' OpenGL counts viewport coordinates from the bottom-left corner, so w.Top is the
            ' lower edge here, as GL measures it.
            Gl.glViewport(w.Left, w.Top, w.width, w.Height)
            ' AspectRat is stored on MainForm because ApplyCamera reads it instead of computing
            ' its own.
            RibbonSetup.MainForm.AspectRat = w.width / w.Height

            Gl.glMatrixMode(Gl.GL_PROJECTION)
            Gl.glLoadIdentity()
            ApplyProjection(w)
        Catch ex As Exception
            ' Any exception raised while setting the viewport or projection is shown in a message
            ' box and not passed to the caller.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the projection and modelview matrices for w's view. Every non-perspective view uses an
    ''' orthographic -1..1 box with a depth range of ±1,000,000, then a modelview that scales by
    ''' ScaleFactor.X over the control width and pans, with view-specific rotations. GL applies the
    ''' last matrix call first, so vertices are rotated, then panned, then scaled.
    ''' </summary>
    Sub ApplyProjection(ByVal w As ViewPortStructure)
        Dim asp As Double = w.width / w.Height

        ' halfh holds the full control width. For example, with width 800, a viewport 400 high and
        ' ScaleFactor.X = 2, x scales by 2/800 and y by 4/800, so one world unit maps to one pixel
        ' on both axes when w.width equals the control width.
        Dim halfh As Integer = RibbonSetup.MainForm.SimpleOpenGlControl1.Width
        If Not w.View = ViewPortName.Perspective Then
            Gl.glOrtho(-1, 1, -1, 1, -1000000, 1000000)
        End If

        Select Case w.View
            Case ViewPortName.Top 'Ust Gorunum 'TOP

                'WORLDS
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                Gl.glScaled(w.ScaleFactor.X / halfh, (w.ScaleFactor.X * asp) / halfh, 1)
                Gl.glTranslated(w.PanPt.X, w.PanPt.Y, 0)
            Case ViewPortName.Front 'Front
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                ' A Z scale of 0.01 lets world depths up to ±100,000,000 fit inside the ±1,000,000
                ' orthographic depth range.
                Gl.glScaled(w.ScaleFactor.X / halfh, (w.ScaleFactor.X * asp) / halfh, 0.01)
                Gl.glTranslated(w.PanPt.X, w.PanPt.Y, -w.PanPt.Z)
                Gl.glRotated(0, 0, 0, 1)
                ' A 180° turn about X flips Y and Z, which changes how the scene faces relative to
                ' the Top view.
                Gl.glRotated(180, 1, 0, 0)
                Gl.glRotated(0, 0, 1, 0)
            Case ViewPortName.Back ' Back
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                Gl.glScaled(-w.ScaleFactor.X / halfh, (-w.ScaleFactor.X * asp) / halfh, -0.01)
                Gl.glTranslated(-w.PanPt.X, -w.PanPt.Z, -w.PanPt.Y)
                Gl.glRotated(180, 0, 0, 1)
                Gl.glRotated(-90, 1, 0, 0)
                Gl.glRotated(0, 0, 1, 0)
            Case ViewPortName.Isometric
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                Gl.glScaled(-w.ScaleFactor.X / halfh, (-w.ScaleFactor.X * asp) / halfh, -0.01)
                Gl.glTranslated(-w.PanPt.X, -w.PanPt.Z, -w.PanPt.Y)
                Gl.glRotated(180, 0, 0, 1)
                Gl.glRotated(90, 1, 0, 0)
                Gl.glRotated(180, 0, 1, 0)

            Case ViewPortName.Left
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                Gl.glScaled(-w.ScaleFactor.X / halfh, (-w.ScaleFactor.X * asp) / halfh, -0.01)
                Gl.glTranslated(w.PanPt.Y, -w.PanPt.Z, -w.PanPt.X)
                Gl.glRotated(-90, 0, 0, 1)
                Gl.glRotated(0, 1, 0, 0)
                Gl.glRotated(90, 0, 1, 0)
            Case ViewPortName.Right
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()

                Gl.glScaled(-w.ScaleFactor.X / halfh, (-w.ScaleFactor.X * asp) / halfh, -0.01)
                Gl.glTranslated(w.PanPt.Y, -w.PanPt.Z, -w.PanPt.X)
                Gl.glRotated(90, 0, 0, 1)
                Gl.glRotated(0, 1, 0, 0)
                Gl.glRotated(-90, 0, 1, 0)

            Case ViewPortName.Perspective
                ' gluPerspective multiplies onto the identity loaded by ApplyViewport: a 20° field
                ' of view, near plane 0.1 and far plane 1000, with the eye at z = 15 looking at
                ' the origin.
                Glu.gluPerspective(20, asp, 0.1, 1000)
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()
                Glu.gluLookAt(0, 0, 15, 0, 0, 0, 0, 1, 0)

                ' The scale here is uniform at ScaleFactor.X / 200. Vertices are panned first,
                ' then rotated about Z, Y and X by RotationAngle, then scaled.
                Gl.glScaled(w.ScaleFactor.X / 200, w.ScaleFactor.X / 200, w.ScaleFactor.X / 200)
                Gl.glRotated(w.RotationAngle.X, 1, 0, 0)
                Gl.glRotated(w.RotationAngle.Y, 0, 1, 0)
                Gl.glRotated(w.RotationAngle.Z, 0, 0, 1)
                Gl.glTranslated(w.PanPt.X, w.PanPt.Y, w.PanPt.Z)

        End Select
    End Sub

    ''' <summary>
    ''' Sets the viewport to the whole control and rebuilds the matrices from the active viewport,
    ''' either flat or in perspective, depending on MainForm.PERSFECTIVE. It reads
    ''' MainForm.AspectRat, so ApplyViewport must have run for the current size first.
    ''' </summary>
    Public Sub ApplyCamera()

        Dim persp As Boolean = True
        Gl.glViewport(0, 0, RibbonSetup.MainForm.SimpleOpenGlControl1.Width, RibbonSetup.MainForm.SimpleOpenGlControl1.Height)   'bu cagrilmali

        Select Case RibbonSetup.MainForm.PERSFECTIVE
            Case False
                ' In the flat case the projection stays identity with no glOrtho, so the modelview
                ' scale alone maps world units to the -1..1 range. Unlike ApplyProjection's Top
                ' view, Z is scaled like X.
                Gl.glMatrixMode(Gl.GL_PROJECTION)
                Gl.glLoadIdentity()
                Gl.glMatrixMode(Gl.GL_MODELVIEW)

                Gl.glLoadIdentity()
                Gl.glScaled(RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X / RibbonSetup.MainForm.SimpleOpenGlControl1.Width, (RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X * RibbonSetup.MainForm.AspectRat) / RibbonSetup.MainForm.SimpleOpenGlControl1.Width, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X / RibbonSetup.MainForm.SimpleOpenGlControl1.Width)
                Gl.glTranslated(RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y, 0)
                Exit Sub
            ' persp is True, so this Case matches PERSFECTIVE = True.
            Case persp
                Gl.glMatrixMode(Gl.GL_PROJECTION)
                Gl.glLoadIdentity()
                Glu.gluPerspective(20, RibbonSetup.MainForm.AspectRat, 0.1, 1000)
                Gl.glMatrixMode(Gl.GL_MODELVIEW)
                Gl.glLoadIdentity()
                ' A zero ScaleFactor.X would collapse the glScaled below to nothing, so it is
                ' replaced with (10,10,10), which gives a uniform scale of 0.1.
                If RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 0 Then
                    RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor = New Vector(10, 10, 10)
                End If

                Glu.gluLookAt(0, 0, 15, 0, 0, 0, 0, 1, 0)

                Gl.glScaled(RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X / 100, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X / 100, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X / 100)
                Gl.glTranslated(RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y, 0)
                Exit Sub
        End Select

    End Sub
#End Region

End Module
End Namespace
