' Draws the OpenGL content of a viewport: the transform gizmo around selected 3D objects, the
' shaded SOLID3D entities, and the rubber-band selection window with its fully-inside test.
' ComputeZoomScale turns the distance along the mouse ray into a size factor, and
' DrawWithCoordinateMode passes that factor to UcsGizmoRenderer. DrawShadedEntities walks the
' visible, unfrozen layers twice, drawing unselected solids opaque and then selected ones at alpha
' 0.5. DrawSelectionWindow and SelectEntitiesInWindow share one sequence: redraw every viewport,
' switch the active viewport to PLAN_VIEW to draw the rectangle, switch to UserView to project
' solid vertices, then restore the saved view. Only SelectEntitiesInWindow changes the selection
' and refreshes the form. All shared state lives on RibbonSetup.MainForm, GeometryHelpers and the
' current GL context.
Imports ObjLib
Imports Tao.OpenGl
Imports System.Runtime.InteropServices

Namespace App
Module ViewRenderer

    ''' <summary>
    ''' Draws the gizmo only while at least one 3D object is selected, using the viewport passed in.
    ''' CoordinatTransMode 0, 1 and 2 choose cones, disks or points; any other value draws nothing.
    ''' Depth test ends up enabled whatever it was on entry.
    ''' </summary>
    Sub DrawWithCoordinateMode(ByVal w As ObjLib.ViewPortStructure)
        Dim pixeloffset As Double = 0
        ' The factor comes from the modelview matrix that is current at this moment, so the
        ' viewport transform must already be applied before this method runs.
        pixeloffset = ComputeZoomScale()
        If RibbonSetup.MainForm.secilen3dObjeler.Count > 0 Then
            ' With depth testing off, the gizmo lines are not hidden by solids drawn earlier in
            ' the frame.
            Gl.glDisable(Gl.GL_DEPTH_TEST)
            Select Case RibbonSetup.MainForm.CoordinatTransMode
                Case 0 'pan
                    UcsGizmoRenderer.DrawAxesWithCones(w, pixeloffset)
                Case 1 'Scale

                    UcsGizmoRenderer.DrawAxesWithDisks(w, pixeloffset)
                Case 2 'Rotate
                    UcsGizmoRenderer.DrawAxesWithPoints(w, pixeloffset)
            End Select
            Gl.glEnable(Gl.GL_DEPTH_TEST)
        End If
    End Sub

    ''' <summary>
    ''' Returns 4000 divided by the distance along the mouse ray to a screen-parallel triangle
    ''' through the world origin, or 1 when that distance is not positive. Overwrites the shared
    ''' EntityCommands.TransformMatrix buffer and reads MainForm camera, pan and mouse state.
    ''' </summary>
    Function ComputeZoomScale() As Double
        Dim pixeloffset As Double
        Dim w As ObjLib.ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort

        ' Any other code that reads EntityCommands.TransformMatrix sees this modelview after the
        ' call.
        Gl.glGetDoublev(Gl.GL_MODELVIEW_MATRIX, EntityCommands.TransformMatrix)
        ' In OpenGL's column-major layout, entries 0, 4 and 8 form the first row of the upper 3x3.
        ' For a rotation-only modelview, each row is one eye-space axis expressed in world
        ' coordinates, so xv and yv span the screen plane. norm removes any uniform scale.
        Dim xv = New Vector(EntityCommands.TransformMatrix(0), EntityCommands.TransformMatrix(4), EntityCommands.TransformMatrix(8)).norm
        Dim yv = New Vector(EntityCommands.TransformMatrix(1), EntityCommands.TransformMatrix(5), EntityCommands.TransformMatrix(9)).norm
        Dim zv = New Vector(EntityCommands.TransformMatrix(2), EntityCommands.TransformMatrix(6), EntityCommands.TransformMatrix(10)).norm
        ' The three corners lie in the plane through the origin spanned by xv and yv, 10000 units
        ' out along each axis. This gives a triangle parallel to the screen and large enough to
        ' catch rays near the view centre.
        Dim pta As ObjLib.Vector = xv * (-10000.0) + yv * (-10000.0)

        Dim ptb As ObjLib.Vector = xv * (10000.0) + yv * (-10000.0)
        Dim ptc As ObjLib.Vector = yv * (10000.0)

        ' Z is zeroed so that only the pan's X and Y shift the ray origin away from cameraPos.
        Dim PanPt As ObjLib.Vector = RibbonSetup.MainForm.activePage.activeViewPort.PanPt
        PanPt.Z = 0.0#
        Dim ppop As ObjLib.Vector = RibbonSetup.MainForm.cameraPos + PanPt
        ''test ediyorum başlangıç
        Dim pntsor As ObjLib.Vector = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.CurMouseWinPt.X, RibbonSetup.MainForm.CurMouseWinPt.Y, RibbonSetup.MainForm.activePage.activeViewPort)
        Dim pnt3d As ObjLib.Vector = RibbonSetup.MainForm.cameraPos
        Dim oglline As ObjLib.Vector = (pntsor - pnt3d).norm
        Dim vect7 As ObjLib.Vector
        Dim sdd2 As Double
        ' TriIntersect receives the ray origin, its direction and the three corners; sdd2 is read
        ' after the call as the hit distance.
        If vect7.TriIntersect(ppop, oglline, pta, ptb, ptc, sdd2, vect7) Then

            Dim pwtdyg As ObjLib.Vector = RibbonSetup.MainForm.cameraPos + sdd2 * oglline
        End If

        'test ediyorum bitiş
        If sdd2 > 0.0# Then pixeloffset = 4000.0# / sdd2 Else pixeloffset = 1
        Return pixeloffset
    End Function
    Sub ReservedHook()


    End Sub
    ''' <summary>
    ''' Does nothing unless Nesne3DVar is set. It first fixes the material and three lights, then
    ''' draws SOLID3D entities in two passes over the same layers. Drawing unselected solids first
    ''' and selected ones at alpha 0.5 second lets the translucent selection blend over what is
    ''' already in the colour buffer.
    ''' </summary>
    Sub DrawShadedEntities()
        If RibbonSetup.MainForm.Nesne3DVar Then
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glShadeModel(Gl.GL_FLAT)
            Dim ambient(3) As Single
            Dim diffuse(3) As Single
            Dim specular(3) As Single
            Dim emission(3) As Single
            Dim shininess As Single
            ambient = New Single() {0.0#, 0.0#, 0.0#, 1.0#}
            diffuse = New Single() {0.6#, 0.6#, 0.6#, 1.0#}
            specular = New Single() {1.0#, 1.0#, 1.0#, 1.0#}
            emission = New Single() {0.1#, 0.1#, 0.1#, 1.0#}
            shininess = 200.0#
            ' Once GL_COLOR_MATERIAL is enabled further down, every glColor call in the passes
            ' below replaces the front ambient and diffuse set here. That is how per-entity
            ' colours reach the lit surfaces; specular, emission and shininess keep the values
            ' given here.
            Gl.glDisable(Gl.GL_COLOR_MATERIAL)
            Gl.glColorMaterial(Gl.GL_FRONT, Gl.GL_AMBIENT_AND_DIFFUSE)

            Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_AMBIENT, ambient)
            Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_DIFFUSE, diffuse)
            Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_SPECULAR, specular)
            Gl.glMaterialfv(Gl.GL_FRONT_AND_BACK, Gl.GL_EMISSION, emission)
            Gl.glMaterialf(Gl.GL_FRONT_AND_BACK, Gl.GL_SHININESS, shininess)
            ' The array named lightDirection is passed only as each light's specular colour, never
            ' as a position.
            Dim noAmbient() As Single = {0.1#, 0.1#, 0.1#, 1.0#}
            Dim ambient2() As Single = {0.2#, 0.2#, 0.2#, 1.0#}
            Dim lightDirection() As Single = {0.5#, 1.0#, 0.0#, 1.0#}
            Gl.glEnable(Gl.GL_LIGHT0)
            Gl.glEnable(Gl.GL_LIGHT1)
            Gl.glEnable(Gl.GL_LIGHT2)
            Gl.glEnable(Gl.GL_LIGHTING)
            Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_AMBIENT, noAmbient)
            Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_DIFFUSE, ambient2)
            Gl.glLightfv(Gl.GL_LIGHT0, Gl.GL_SPECULAR, lightDirection)
            Gl.glLightfv(Gl.GL_LIGHT1, Gl.GL_AMBIENT, noAmbient)
            Gl.glLightfv(Gl.GL_LIGHT1, Gl.GL_DIFFUSE, ambient2)
            Gl.glLightfv(Gl.GL_LIGHT1, Gl.GL_SPECULAR, lightDirection)
            Gl.glLightfv(Gl.GL_LIGHT2, Gl.GL_AMBIENT, noAmbient)
            Gl.glLightfv(Gl.GL_LIGHT2, Gl.GL_DIFFUSE, ambient2)
            Gl.glLightfv(Gl.GL_LIGHT2, Gl.GL_SPECULAR, lightDirection)
            ' A w of 0 makes LIGHT1 and LIGHT2 directional lights along these vectors. OpenGL
            ' transforms light positions by the modelview current at this call, so their direction
            ' depends on the matrix loaded when this method runs. LIGHT0 gets no position here.
            Dim pozisyon1() As Single = {10.0#, 10.0#, -10.0#, 0.0#}
            Dim pozisyon2() As Single = {10.0#, 10.0#, 10.0#, 0.0#}
            Gl.glLightfv(Gl.GL_LIGHT1, Gl.GL_POSITION, pozisyon1)
            Gl.glLightfv(Gl.GL_LIGHT2, Gl.GL_POSITION, pozisyon2)

            ' After this block, lighting, GL_COLOR_MATERIAL, depth test, blending, GL_NORMALIZE
            ' and back-face culling are all enabled. The earlier disables are undone by the later
            ' enables. The 0.1 grey is replaced by each entity's own colour before any drawing.
            Gl.glDisable(Gl.GL_LIGHTING)
            Gl.glDisable(Gl.GL_COLOR_MATERIAL)
            Gl.glEnable(Gl.GL_NORMALIZE)
            Gl.glColor3f(0.1, 0.1, 0.1)
            Gl.glDisable(Gl.GL_COLOR_MATERIAL)
            Gl.glDisable(Gl.GL_LIGHTING)
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glEnable(Gl.GL_COLOR_MATERIAL)
            Gl.glEnable(Gl.GL_LIGHTING)
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glEnable(Gl.GL_CULL_FACE)
            Gl.glCullFace(Gl.GL_BACK)
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glEnable(Gl.GL_CULL_FACE)
            Gl.glCullFace(Gl.GL_BACK)


            ' When ShowLineWeight is off, every line and point width in both passes stays 1.
            Dim hali3dSecili As Boolean = False
            If RibbonSetup.MainForm.ShowLineWeight Then hali3dSecili = True

            '1.adım renk bul.
            For Each de As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                ' Hidden or frozen layers are skipped entirely. The layer's own width is set once
                ' as the starting width for its entities.
                If de.IsVisible = True And de.isFrozen = False Then
                    If hali3dSecili = True Then
                        Gl.glLineWidth(de.Kalinlik)
                        Gl.glPointSize(de.Kalinlik)
                        ObjLib.GeometryHelpers.colorActivedrawingWidth = de.Kalinlik
                    Else
                        Gl.glLineWidth(1)
                        Gl.glPointSize(1)
                        ObjLib.GeometryHelpers.colorActivedrawingWidth = 1.0#
                    End If
                    ' Each entry is an IntPtr made from a GCHandle. FromIntPtr recovers the handle
                    ' and Target the entity, and an entry whose target is Nothing is skipped.
                    ' FromIntPtr throws InvalidOperationException for IntPtr.Zero.
                    For Each layeridd As IntPtr In de.CollectionEntities
                        Dim q31 As GCHandle = GCHandle.FromIntPtr(layeridd)
                        Dim entityy As ObjLib.Entity = q31.Target
                        If entityy Is Nothing = False Then
                            If entityy.Selected = False Then
                                ' This first pass draws only unselected SOLID3D entities; entities
                                ' of any other type are not drawn by this method.
                                If entityy.Type = EntTypeEnum.SOLID3D Then
                                    Dim dblr As Double = de.color.gl_r
                                    Dim dblg As Double = de.color.gl_g
                                    Dim dblb As Double = de.color.gl_b
                                    ' A true colour goes to GL unchanged with alpha 1. Index 256
                                    ' or 0 takes the layer colour. Any other index takes the
                                    ' entity colour scaled by 0.7.
                                    If entityy._Color.UseTrueColor Then
                                        Gl.glColor4f(entityy._Color.gl_r, entityy._Color.gl_g, entityy._Color.gl_b, 1.0#)
                                    Else
                                        ' The black and white swaps compare background components
                                        ' for exact equality. A background such as (0.01, 0, 0)
                                        ' therefore keeps a black layer colour unchanged.
                                        If entityy._Color.Index = 256 Or entityy._Color.Index = 0 Then
                                            dblr = de.color.gl_r
                                            dblg = de.color.gl_g
                                            dblb = de.color.gl_b
                                            Dim clr As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                            Select Case de.color.Index
                                                Case 0 'SIYAH
                                                    ' A black layer colour on a pure black background
                                                    ' becomes white, so the solid stays visible.
                                                    If clr.X = 0.0# And clr.Y = 0.0# And clr.Z = 0.0# Then
                                                        dblr = 1.0#
                                                        dblg = 1.0#
                                                        dblb = 1.0#
                                                    End If
                                                Case 7   'siyah beyaz
                                                    If (clr.X = 1) And (clr.Y = 1) And (clr.Z = 1) Then
                                                        dblr = 0.0#
                                                        dblg = 0.0#
                                                        dblb = 0.0#
                                                    End If

                                            End Select
                                            Gl.glColor3f(dblr, dblg, dblb)
                                        Else
                                            ' Example: an entity with gl_r 1.0, gl_g 0.5 and gl_b
                                            ' 0 is drawn as (0.7, 0.35, 0). Index 7 on a pure
                                            ' white (1, 1, 1) background gives black instead.
                                            dblr = entityy._Color.gl_r * 0.7
                                            dblg = entityy._Color.gl_g * 0.7
                                            dblb = entityy._Color.gl_b * 0.7
                                            Dim clr As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                            Select Case entityy._Color.Index
                                                Case 0 'SIYAH
                                                    If (clr.X = 0) And (clr.Y = 0) And (clr.Z = 0) Then
                                                        dblr = 1.0#
                                                        dblg = 1.0#
                                                        dblb = 1.0#
                                                    End If
                                                Case 7  'siyah beyaz
                                                    If (clr.X = 1) And (clr.Y = 1) And (clr.Z = 1) Then
                                                        dblr = 0.0#
                                                        dblg = 0.0#
                                                        dblb = 0.0#
                                                    End If

                                            End Select
                                            Gl.glColor3f(dblr, dblg, dblb)
                                        End If
                                    End If

                                    If hali3dSecili Then
                                        ' A solid with its own weight overrides the layer width
                                        ' only when the two differ. Otherwise the layer width is
                                        ' set again, as a solid before it may have changed it.
                                        If entityy._LineWeight <> ObjLib.LineWeight.ByLayer Then

                                            If entityy.kalinlik <> entityy._Layer.Kalinlik Then
                                                ObjLib.GeometryHelpers.colorActivedrawingWidth = entityy.kalinlik
                                                Gl.glLineWidth(entityy.kalinlik)
                                                Gl.glPointSize(entityy.kalinlik)
                                            Else
                                                Gl.glLineWidth(entityy._Layer.Kalinlik)
                                                Gl.glPointSize(entityy._Layer.Kalinlik)
                                            End If
                                        Else
                                            Gl.glLineWidth(entityy._Layer.Kalinlik)
                                            Gl.glPointSize(entityy._Layer.Kalinlik)
                                            ObjLib.GeometryHelpers.colorActivedrawingWidth = entityy._Layer.Kalinlik
                                        End If
                                    End If
                                    ' Whatever width was chosen above, the shared GeometryHelpers
                                    ' width and alpha are set back to 1 before drawing. The GL
                                    ' line and point widths set above stay in effect for drawalt.
                                    ObjLib.GeometryHelpers.colorActivedrawingcoloralpha = 1.0#
                                    ObjLib.GeometryHelpers.colorActivedrawingWidth = 1.0#
                                    Gl.glEnable(Gl.GL_DEPTH_TEST)

                                    ' Polygon smoothing and smooth shading set here stay on after
                                    ' the solid. The second pass relies on them, because it makes
                                    ' no such calls of its own.
                                    Gl.glHint(Gl.GL_POLYGON_SMOOTH_HINT, Gl.GL_FASTEST)
                                    Gl.glEnable(Gl.GL_POLYGON_SMOOTH)
                                    Gl.glShadeModel(Gl.GL_SMOOTH)
                                    ' The Type check above guards this conversion from Entity to
                                    ' Solid3d.
                                    Dim _Solid3d As Solid3d = entityy
                                    ' matrix is handed to glMultMatrixf as a column-major float
                                    ' array. The push and pop stop one solid's transform from
                                    ' leaking into the next entity.
                                    Gl.glPushMatrix()
                                    Gl.glMultMatrixf(_Solid3d.matrix)
                                    _Solid3d.drawalt()
                                    Gl.glPopMatrix()
                                End If
                            End If
                        End If
                    Next

                End If
            Next

            ' rng is the alpha used for every selected solid. With blending already enabled, the
            ' blend function set elsewhere mixes these solids at half weight over the opaque first
            ' pass.
            Dim rng As Double = 0.5
            ' This pass mirrors the first but only for selected solids, with two differences.
            ' Colours are not scaled by 0.7, so an index colour with gl_r 1.0 draws at 1.0 here
            ' instead of 0.7. Each chosen RGB is also copied into
            ' GeometryHelpers.colorActivedrawingcolor.
            For Each de As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If de.IsVisible = True And de.isFrozen = False Then
                    If hali3dSecili = True Then
                        Gl.glLineWidth(de.Kalinlik)
                        Gl.glPointSize(de.Kalinlik)
                        ObjLib.GeometryHelpers.colorActivedrawingWidth = de.Kalinlik
                    Else
                        Gl.glLineWidth(1)
                        Gl.glPointSize(1)
                        ObjLib.GeometryHelpers.colorActivedrawingWidth = 1.0#
                    End If

                    For Each layeridd As IntPtr In de.CollectionEntities
                        Dim q31 As GCHandle = GCHandle.FromIntPtr(layeridd)
                        Dim entityy As ObjLib.Entity = q31.Target
                        If entityy Is Nothing = False Then
                            If entityy.Selected = True Then
                                If entityy.Type = EntTypeEnum.SOLID3D Then

                                    ' True colour keeps its own RGB but takes alpha rng instead of
                                    ' 1.
                                    If entityy._Color.UseTrueColor Then
                                        Gl.glColor4f(entityy._Color.gl_r, entityy._Color.gl_g, entityy._Color.gl_b, rng)
                                        ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = entityy.Color.gl_r
                                        ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = entityy.Color.gl_g
                                        ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = entityy.Color.gl_b
                                    Else
                                        ' Index 256 or 0 takes the layer colour, with the same
                                        ' exact-match black and white background swaps as in the
                                        ' first pass.
                                        If entityy._Color.Index = 256 Or entityy._Color.Index = 0 Then
                                            Dim dblr As Double = de.color.gl_r
                                            Dim dblg As Double = de.color.gl_g
                                            Dim dblb As Double = de.color.gl_b
                                            Dim clr As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                            Select Case de.color.Index
                                                Case 0
                                                    If (clr.X = 0) And (clr.Y = 0) And (clr.Z = 0) Then
                                                        dblr = 1.0#
                                                        dblg = 1.0#
                                                        dblb = 1.0#
                                                    End If
                                                Case 7
                                                    If (clr.X = 1) And (clr.Y = 1.0) And (clr.Z = 1.0) Then
                                                        dblr = 0.0#
                                                        dblg = 0.0#
                                                        dblb = 0.0#
                                                    End If
                                            End Select
                                            Gl.glColor4f(dblr, dblg, dblb, rng)
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = dblr
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = dblg
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = dblb
                                        Else
                                            ' Any other index takes the entity colour unscaled,
                                            ' then applies the same background swaps.
                                            Dim dblr As Double = entityy._Color.gl_r
                                            Dim dblg As Double = entityy._Color.gl_g
                                            Dim dblb As Double = entityy._Color.gl_b
                                            Dim clr As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                            Select Case entityy._Color.Index
                                                Case 0
                                                    If (clr.X = 0) And (clr.Y = 0) And (clr.Z = 0) Then
                                                        dblr = 1.0#
                                                        dblg = 1.0#
                                                        dblb = 1.0#
                                                    End If
                                                Case 7
                                                    If (clr.X = 1) And (clr.Y = 1.0) And (clr.Z = 1.0) Then
                                                        dblr = 0.0#
                                                        dblg = 0.0#
                                                        dblb = 0.0#
                                                    End If
                                            End Select
                                            Gl.glColor4f(dblr, dblg, dblb, rng)
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = dblr
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = dblg
                                            ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = dblb
                                        End If
                                    End If
                                    ' Width handling matches the first pass: an entity weight
                                    ' overrides the layer width only when the two differ.
                                    If hali3dSecili Then
                                        If entityy._LineWeight <> ObjLib.LineWeight.ByLayer Then

                                            If entityy.kalinlik <> entityy._Layer.Kalinlik Then
                                                ObjLib.GeometryHelpers.colorActivedrawingWidth = entityy.kalinlik
                                                Gl.glLineWidth(entityy.kalinlik)
                                                Gl.glPointSize(entityy.kalinlik)
                                            Else
                                                Gl.glLineWidth(entityy._Layer.Kalinlik)
                                                Gl.glPointSize(entityy._Layer.Kalinlik)
                                            End If
                                        Else
                                            Gl.glLineWidth(entityy._Layer.Kalinlik)
                                            Gl.glPointSize(entityy._Layer.Kalinlik)
                                            ObjLib.GeometryHelpers.colorActivedrawingWidth = entityy._Layer.Kalinlik
                                        End If
                                    End If
                                    ObjLib.GeometryHelpers.colorActivedrawingcoloralpha = 1.0#
                                    ObjLib.GeometryHelpers.colorActivedrawingWidth = 1.0#
                                    Gl.glEnable(Gl.GL_DEPTH_TEST)

                                    ' No polygon-smoothing or shade-model call is made in this
                                    ' pass, so those settings come from what the first pass or
                                    ' earlier code left.
                                    Dim _Solid3d As Solid3d = entityy
                                    Gl.glPushMatrix()
                                    Gl.glMultMatrixf(_Solid3d.matrix)
                                    _Solid3d.drawalt()
                                    Gl.glPopMatrix()
                                    Gl.glEnable(Gl.GL_DEPTH_TEST)
                                End If

                            End If
                        End If
                    Next


                End If

            Next
            ' Only lighting is turned off on exit. Blending, culling, GL_COLOR_MATERIAL and
            ' GL_NORMALIZE stay enabled for the caller.
            Gl.glDisable(Gl.GL_LIGHTING)
        End If

    End Sub
    ''' <summary>
    ''' Preview drawn during a drag, which leaves the selection unchanged. It clears and redraws
    ''' every viewport and draws the window between MouseWinPt and the current mouse position. Every
    ''' solid whose projected vertices all fall strictly inside the window is drawn as a black
    ''' wireframe, and then the buffers are swapped. The saved view of the active viewport is
    ''' restored before returning.
    ''' </summary>
    Sub DrawSelectionWindow(ByVal e As System.Windows.Forms.MouseEventArgs)
        '
        Gl.glPushMatrix()
        ' Both colour and depth are cleared because the whole frame, every viewport included, is
        ' rebuilt here.
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        '
        If e.Button <> MouseButtons.Left Then RibbonSetup.MainForm.secimkaresiciziliyor = True

        ' The bound is inclusive, so activeViewPortSay acts as the last index: a value of 2
        ' redraws viewports 0, 1 and 2.
        For say As Integer = 0 To RibbonSetup.MainForm.activePage.activeViewPortSay
            CanvasDrawing.DrawViewPortFrame(RibbonSetup.MainForm.activePage.ViewPort(say))
            Gl.glDisable(Gl.GL_DEPTH_TEST)
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.ViewPort(say))
            ' Replays the display list whose id is in RibbonSetup.ErrorCodeDenied. The list in
            ' RibbonSetup.ErrorCodeTimeout is added while DrawingMode is DRAWLINE. Depth testing
            ' is off during both replays.
            Gl.glCallList(RibbonSetup.ErrorCodeDenied)


            If RibbonSetup.MainForm.DrawingMode = DrawingModeEnum.DRAWLINE Then
                Gl.glCallList(RibbonSetup.ErrorCodeTimeout)
            End If
            Gl.glEnable(Gl.GL_DEPTH_TEST)
        Next

        ' Applies the active viewport again after the loop, so the window and highlights below are
        ' drawn into it and not into the last viewport of the loop.
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST) 'derınlık  kapattık
        Gl.glLineWidth(1)
        '
        Dim selectionWindowcolor As Vector = RibbonSetup.GlobalSettings.Selection_Window_SelectionColor
        ' The value is used as the alpha of the fill. Example: an opacity setting of 25 gives 1 -
        ' 0.25 = 0.75; 100 gives 0 and 0 gives 1.
        Dim transparancy As Double = 1.0# - RibbonSetup.GlobalSettings.Selection_Window_SelectionAreaOpacity / 100.0#
        '
        Gl.glColor4f(selectionWindowcolor.X, selectionWindowcolor.Y, selectionWindowcolor.Z, transparancy)
        ' The current view is saved in viw and restored at the end. Switching to PLAN_VIEW first
        ' means both corners are picked and the rectangle is drawn under the same plan projection.
        Dim viw As ObjLib.ViewPortName = RibbonSetup.MainForm.activePage.activeViewPort.View
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.PLAN_VIEW
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        '------------
        RibbonSetup.MainForm.MousePt = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.MouseWinPt.X, RibbonSetup.MainForm.MouseWinPt.Y, RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.newMousePt = CanvasDrawing.PickWorldPoint(e.X, e.Y, RibbonSetup.MainForm.activePage.activeViewPort)
        '--------------
        If RibbonSetup.MainForm.MousePt.X > RibbonSetup.MainForm.newMousePt.X Then

            Dim crossingSelectionWindowcolor As Vector = RibbonSetup.GlobalSettings.Selection_Window_CrossingSelectionColor
            Gl.glColor4f(crossingSelectionWindowcolor.X, crossingSelectionWindowcolor.Y, crossingSelectionWindowcolor.Z, transparancy)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
        End If
        ' Sorting the corners into min and max keeps one vertex order for every drag direction.
        ' This matters because back faces are culled just below.
        Dim minx, maxx, miny, maxy As Double
        If RibbonSetup.MainForm.MousePt.X < RibbonSetup.MainForm.newMousePt.X Then
            minx = RibbonSetup.MainForm.MousePt.X
            maxx = RibbonSetup.MainForm.newMousePt.X
        Else
            maxx = RibbonSetup.MainForm.MousePt.X
            minx = RibbonSetup.MainForm.newMousePt.X
        End If
        If RibbonSetup.MainForm.MousePt.Y < RibbonSetup.MainForm.newMousePt.Y Then
            miny = RibbonSetup.MainForm.MousePt.Y
            maxy = RibbonSetup.MainForm.newMousePt.Y
        Else
            maxy = RibbonSetup.MainForm.MousePt.Y
            miny = RibbonSetup.MainForm.newMousePt.Y
        End If

        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glEnable(Gl.GL_CULL_FACE)
        Gl.glCullFace(Gl.GL_BACK)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)

        Gl.glBegin(Gl.GL_POLYGON)
        Gl.glVertex3d(minx, miny, 0.0#)
        Gl.glVertex3d(maxx, miny, 0.0#)
        Gl.glVertex3d(maxx, maxy, 0.0#)
        Gl.glVertex3d(minx, maxy, 0.0#)
        Gl.glEnd()
        '--------------------
        Gl.glColor3f(1.0#, 1.0#, 1.0#)


        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3d(minx, miny, 0.0#)
        Gl.glVertex3d(maxx, miny, 0.0#)
        Gl.glVertex3d(maxx, maxy, 0.0#)
        Gl.glVertex3d(minx, maxy, 0.0#)
        Gl.glEnd()
        '--------------------
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        '-------------------------------
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.UserView
        ' The vertex test below runs under UserView, whichever view was saved in viw.
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        '-----------------------------
        For Each de As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            ' Every solid on a visible, unfrozen layer is tested, whether or not it is already
            ' selected.
            If de.IsVisible = True And de.isFrozen = False Then
                For Each layerid As IntPtr In de.CollectionEntities
                    Dim q31 As GCHandle = GCHandle.FromIntPtr(layerid)
                    Dim entityy As ObjLib.Entity = q31.Target
                    If entityy Is Nothing = False Then
                        If entityy.Type = EntTypeEnum.SOLID3D Then
                            Dim _Solid3d As Solid3d = entityy
                            ' Each vertex is placed by the whole column-major matrix, its
                            ' rotation and scale columns and its translation in 12 to 14.
                            Dim TransformX As Single = _Solid3d.matrix(12)
                            Dim TransformY As Single = _Solid3d.matrix(13)
                            Dim Transformz As Single = _Solid3d.matrix(14)
                            Dim allpointsin As Boolean = True
                            ' pt is read three entries at a time as px, py and pz. If pt is empty
                            ' the loop never runs, allpointsin stays True, and the solid counts as
                            ' inside.
                            For v As Integer = 0 To _Solid3d.pt.Count - 1 Step 3
                                Dim px As Double = _Solid3d.pt(v)
                                Dim py As Double = _Solid3d.pt(v + 1)
                                Dim pz As Double = _Solid3d.pt(v + 2)
                                ' Example: with an identity rotation and a translation of (5, 0,
                                ' 0) in entries 12 to 14, the vertex (1, 2, 3) is projected from
                                ' world point (6, 2, 3).
                                Dim _vector As ObjLib.Vector = CanvasDrawing.ProjectToWindow(_Solid3d.matrix(0) * px + _Solid3d.matrix(4) * py + _Solid3d.matrix(8) * pz + TransformX, _Solid3d.matrix(1) * px + _Solid3d.matrix(5) * py + _Solid3d.matrix(9) * pz + TransformY, _Solid3d.matrix(2) * px + _Solid3d.matrix(6) * py + _Solid3d.matrix(10) * pz + Transformz)
                                Dim rtt As Boolean = False
                                ' Comparisons are strict, so a vertex on the edge counts as
                                ' outside. A vertex passes only when its window X and Y both lie
                                ' between MouseWinPt and the current mouse position, in
                                ' whichever direction the drag went.
                                If _vector.X > Math.Min(RibbonSetup.MainForm.MouseWinPt.X, e.X) And _vector.X < Math.Max(RibbonSetup.MainForm.MouseWinPt.X, e.X) Then
                                    If _vector.Y < Math.Max(RibbonSetup.MainForm.MouseWinPt.Y, e.Y) And _vector.Y > Math.Min(RibbonSetup.MainForm.MouseWinPt.Y, e.Y) Then
                                        rtt = True
                                    End If
                                End If
                                ' The first vertex outside the window ends the vertex loop; Exit
                                ' For leaves only this inner loop.
                                If rtt = False Then
                                    allpointsin = False
                                    Exit For
                                End If
                            Next
                            ' A solid that passes is drawn as 2-pixel black lines on both faces.
                            ' The polygon mode set here is not reset before the method returns.
                            If allpointsin = True Then
                                Gl.glDisable(Gl.GL_LIGHTING)
                                Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
                                Gl.glLineWidth(2)
                                Gl.glColor3f(0, 0, 0)
                                Gl.glPushMatrix()


                                Gl.glMultMatrixf(_Solid3d.matrix)
                                _Solid3d.drawalt()
                                Gl.glPopMatrix()
                                Gl.glDisable(Gl.GL_LIGHTING)
                            End If
                        End If
                    End If
                Next

            End If
        Next

        ' Switches back to PLAN_VIEW and applies it before presenting the frame. The pop then
        ' undoes the push made at entry, the saved view is restored and applied for later drawing,
        ' and depth testing is turned back on.
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.PLAN_VIEW
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.SimpleOpenGlControl1.SwapBuffers()
        Gl.glPopMatrix()
        RibbonSetup.MainForm.activePage.activeViewPort.View = viw
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Gl.glEnable(Gl.GL_DEPTH_TEST)

    End Sub
    ''' <summary>
    ''' Runs the same drawing steps as DrawSelectionWindow, without changing secimkaresiciziliyor
    ''' and without drawing the wireframe highlight. Any solid whose projected vertices all lie
    ''' strictly inside the window is added to the selection. After the saved view is restored, it
    ''' refreshes the list, repaints and saves the background image, in that order.
    ''' </summary>
    Sub SelectEntitiesInWindow(ByVal e As System.Windows.Forms.MouseEventArgs)
        '
        Gl.glPushMatrix()
        '
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        '
        For say As Integer = 0 To RibbonSetup.MainForm.activePage.activeViewPortSay
            ' Each viewport is framed and its display lists replayed exactly as in the preview, so
            ' the frame matches what the drag showed.
            CanvasDrawing.DrawViewPortFrame(RibbonSetup.MainForm.activePage.ViewPort(say))
            Gl.glDisable(Gl.GL_DEPTH_TEST)
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.ViewPort(say))
            Gl.glCallList(RibbonSetup.ErrorCodeDenied)


            If RibbonSetup.MainForm.DrawingMode = DrawingModeEnum.DRAWLINE Then
                Gl.glCallList(RibbonSetup.ErrorCodeTimeout)
            End If
            Gl.glEnable(Gl.GL_DEPTH_TEST)
        Next

        ' Applies the active viewport again so the rectangle lands in it, not in the last viewport
        ' of the loop.
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST) 'derınlık  kapattık
        Gl.glLineWidth(1)
        '
        Dim selectionWindowcolor As Vector = RibbonSetup.GlobalSettings.Selection_Window_SelectionColor
        ' Same alpha as in the preview: an opacity setting of 25 gives 0.75.
        Dim transparancy As Double = 1.0# - RibbonSetup.GlobalSettings.Selection_Window_SelectionAreaOpacity / 100.0#
        '   
        Gl.glColor4f(selectionWindowcolor.X, selectionWindowcolor.Y, selectionWindowcolor.Z, transparancy)
        ' The view saved here is restored after the selection test, before the form is refreshed.
        Dim viw As ObjLib.ViewPortName = RibbonSetup.MainForm.activePage.activeViewPort.View
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.PLAN_VIEW
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        '------------
        RibbonSetup.MainForm.MousePt = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.MouseWinPt.X, RibbonSetup.MainForm.MouseWinPt.Y, RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.newMousePt = CanvasDrawing.PickWorldPoint(e.X, e.Y, RibbonSetup.MainForm.activePage.activeViewPort)
        '--------------
        If RibbonSetup.MainForm.MousePt.X > RibbonSetup.MainForm.newMousePt.X Then


            ' The crossing colour and dash change only how the rectangle looks; the test below
            ' applies the same fully-inside rule in both drag directions.
            Dim crossingSelectionWindowcolor As Vector = RibbonSetup.GlobalSettings.Selection_Window_CrossingSelectionColor
            Gl.glColor4f(crossingSelectionWindowcolor.X, crossingSelectionWindowcolor.Y, crossingSelectionWindowcolor.Z, transparancy)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
        End If
        ' Sorting into min and max keeps one winding for the culled fill, whichever way the drag
        ' went.
        Dim minx, maxx, miny, maxy As Double
        If RibbonSetup.MainForm.MousePt.X < RibbonSetup.MainForm.newMousePt.X Then
            minx = RibbonSetup.MainForm.MousePt.X
            maxx = RibbonSetup.MainForm.newMousePt.X
        Else
            maxx = RibbonSetup.MainForm.MousePt.X
            minx = RibbonSetup.MainForm.newMousePt.X
        End If
        If RibbonSetup.MainForm.MousePt.Y < RibbonSetup.MainForm.newMousePt.Y Then
            miny = RibbonSetup.MainForm.MousePt.Y
            maxy = RibbonSetup.MainForm.newMousePt.Y
        Else
            maxy = RibbonSetup.MainForm.MousePt.Y
            miny = RibbonSetup.MainForm.newMousePt.Y
        End If

        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glEnable(Gl.GL_CULL_FACE)
        Gl.glCullFace(Gl.GL_BACK)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)

        Gl.glBegin(Gl.GL_POLYGON)
        Gl.glVertex3d(minx, miny, 0.0#)
        Gl.glVertex3d(maxx, miny, 0.0#)
        Gl.glVertex3d(maxx, maxy, 0.0#)
        Gl.glVertex3d(minx, maxy, 0.0#)
        Gl.glEnd()
        '--------------------
        Gl.glColor3f(1.0#, 1.0#, 1.0#)


        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3d(minx, miny, 0.0#)
        Gl.glVertex3d(maxx, miny, 0.0#)
        Gl.glVertex3d(maxx, maxy, 0.0#)
        Gl.glVertex3d(minx, maxy, 0.0#)
        Gl.glEnd()
        '--------------------
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        '-------------------------------
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.UserView
        ' As in the preview, vertices are projected under UserView whatever view was saved.
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        '---------------------------

        For Each de As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            ' Already-selected solids are tested too, but the check further down stops them being
            ' added twice.
            If de.IsVisible = True And de.isFrozen = False Then
                For Each layerid As IntPtr In de.CollectionEntities
                    Dim q31 As GCHandle = GCHandle.FromIntPtr(layerid)
                    Dim entityy As ObjLib.Entity = q31.Target
                    If entityy Is Nothing = False Then
                        If entityy.Type = EntTypeEnum.SOLID3D Then
                            Dim _Solid3d As Solid3d = entityy
                            Dim TransformX As Single = _Solid3d.matrix(12)
                            Dim TransformY As Single = _Solid3d.matrix(13)
                            Dim Transformz As Single = _Solid3d.matrix(14)
                            Dim allpointsin As Boolean = True
                            ' If pt is empty the loop does not run and the solid is treated as
                            ' fully inside.
                            For v As Integer = 0 To _Solid3d.pt.Count - 1 Step 3
                                Dim px As Double = _Solid3d.pt(v)
                                Dim py As Double = _Solid3d.pt(v + 1)
                                Dim pz As Double = _Solid3d.pt(v + 2)
                                ' The vertex is moved into world space by the solid's column-major
                                ' matrix before projection, exactly as in the preview.
                                Dim _vector As ObjLib.Vector = CanvasDrawing.ProjectToWindow(_Solid3d.matrix(0) * px + _Solid3d.matrix(4) * py + _Solid3d.matrix(8) * pz + TransformX, _Solid3d.matrix(1) * px + _Solid3d.matrix(5) * py + _Solid3d.matrix(9) * pz + TransformY, _Solid3d.matrix(2) * px + _Solid3d.matrix(6) * py + _Solid3d.matrix(10) * pz + Transformz)
                                Dim rtt As Boolean = False
                                If _vector.X > Math.Min(RibbonSetup.MainForm.MouseWinPt.X, e.X) And _vector.X < Math.Max(RibbonSetup.MainForm.MouseWinPt.X, e.X) Then
                                    If _vector.Y < Math.Max(RibbonSetup.MainForm.MouseWinPt.Y, e.Y) And _vector.Y > Math.Min(RibbonSetup.MainForm.MouseWinPt.Y, e.Y) Then
                                        rtt = True
                                    End If
                                End If
                                ' One vertex outside the window is enough to reject the solid.
                                If rtt = False Then
                                    allpointsin = False
                                    Exit For
                                End If
                            Next
                            If allpointsin = True Then
                                ' Solids already selected are skipped. The handle goes to
                                ' SecilenCizgiler and the object to secilen3dObjeler, so both
                                ' lists grow together.
                                If _Solid3d.Selected = False Then
                                    _Solid3d.Selected = True
                                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(_Solid3d.Handle)
                                    RibbonSetup.MainForm.secilen3dObjeler.Add(_Solid3d)
                                End If
                            End If
                        End If
                    End If
                Next

            End If
        Next

        ' The view and matrix are restored before the refresh calls, so the repaint and the saved
        ' background image use the view the user had.
        RibbonSetup.MainForm.activePage.activeViewPort.View = ObjLib.ViewPortName.PLAN_VIEW
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.SimpleOpenGlControl1.SwapBuffers()
        Gl.glPopMatrix()
        RibbonSetup.MainForm.activePage.activeViewPort.View = viw
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)

        ' CizimListUpdate, glControlPaint and savebackgroundimage run only after the selection
        ' lists are final, so each of them sees the new selection.
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
        ' Depth testing is turned back on because the window drawing above left it off.
        Gl.glEnable(Gl.GL_DEPTH_TEST)
    End Sub
End Module
End Namespace
