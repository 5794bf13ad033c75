' Converts between mouse window coordinates and world coordinates for the active viewport, and
' draws the per-frame cursor overlay. PickWorldPoint unprojects a mouse position using matrices it
' reads into shared EntityCommands arrays. For the 3D ObjectUCS view it then refines the point by
' casting a ray from MainForm.cameraPos onto a picked solid's triangle or onto large helper
' triangles, and stores the result in MainForm.RawCoord. The drag-vector functions intersect two
' rays with a screen-parallel triangle and subtract the hits, while ProjectToWindow maps world to
' window. DrawOverlay reads RawCoord, MatrixHistory and CadPolylinePoints to draw markers,
' rubber-band feedback and the cursor, then swaps buffers; the conversions read the live GL
' matrices, so these must be set for the active viewport first.
Imports System.Runtime.InteropServices
Imports ObjLib
Imports App.Resources
Imports Tao.OpenGl.Gl
Imports Tao.OpenGl.Glu

Namespace App
Partial Module CanvasDrawing
    ''' <summary>
    ''' Returns the world point under the mouse. It returns MainForm.newMousePt unchanged when
    ''' snapping is on, and a zero vector when no viewport is given. mouseY arrives with its origin
    ''' at the top of the control. The PickViewport, TransformMatrix and InverseMatrix arrays are
    ''' overwritten and depth testing is left disabled. In the ObjectUCS and Aksonometrik views
    ''' MainForm.cameraPos is recomputed, and every path past the early returns writes the result
    ''' into RawCoord.
    ''' </summary>
    Public Function PickWorldPoint(mouseX As Integer, mouseY As Integer, viewPort As ViewPortStructure) As Vector
        glDisable(GL_DEPTH_TEST)
        If IsSnapEnabled Then Return RibbonSetup.MainForm.newMousePt
        Dim res As New Vector
        If viewPort Is Nothing Then Return res
        ' OpenGL window coordinates start at the bottom-left, so Y is flipped: with a
        ' 600-pixel-high control, mouse Y 100 becomes 500.
        mouseY = RibbonSetup.MainForm.SimpleOpenGlControl1.Height - mouseY
        glReadBuffer(GL_BACK)
        glEnable(GL_DEPTH)
        ' These arrays live on EntityCommands and are read again later in this function and by the
        ' drag-vector functions, so the translation zeroing done below stays in TransformMatrix
        ' until the next read.
        glGetIntegerv(GL_VIEWPORT, EntityCommands.PickViewport)                          ' Retrieves The Viewport Values (X, Y, Width, Height)
        glGetDoublev(GL_MODELVIEW_MATRIX, EntityCommands.TransformMatrix)                 ' Retrieves The Modelview Matrix
        glGetDoublev(GL_PROJECTION_MATRIX, EntityCommands.InverseMatrix)                  ' Retrieves The Projection Matrix

        Dim winX As Integer = mouseX
        Dim winY As Integer = mouseY
        Select Case viewPort.View
            Case ViewPortName.PlanView
                ' Elements 12 to 14 hold the modelview translation in OpenGL's column-major
                ' layout; zeroing them makes the unprojection ignore it, and the pan is removed by
                ' hand with PanPt afterwards.
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim winZ As Double = 0
                glReadPixels(winX, winY, 1, 1, GL_DEPTH_COMPONENT, GL_FLOAT, winZ)
                Dim wX_, wY_, wZ_ As Double
                ' Window depth 0 maps to the near clipping plane.
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_) 'wZ_ yaklasik 0 olmasi lazim
                res.X = wX_ - viewPort.PanPt.X
                res.Y = wY_ - viewPort.PanPt.Y
                res.Z = 0
                ' PlanView returns here, so it skips the ObjectUCS refinement below and writes
                ' RawCoord itself.
                RibbonSetup.MainForm.RawCoord = res
                If RibbonSetup.MainForm.pan Then
                End If
                Return res
            Case ViewPortName.ObjectFront
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim winZ As Double = 0
                glReadPixels(winX, winY, 1, 1, GL_DEPTH_COMPONENT, GL_FLOAT, winZ)
                Dim wX_, wY_, wZ_ As Double
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_)

                res.X = wX_ - viewPort.PanPt.X
                ' ObjectFront adds PanPt.Y where PlanView subtracts it.
                res.Y = wY_ + viewPort.PanPt.Y
                res.Z = 0

            Case ViewPortName.ObjectUCS, ViewPortName.Aksonometrik
                ' Aksonometrik icin once 0 clip icin yapiliyor
                Dim winZ As Double = 1
                Dim wX_1, wY_1, wZ_1 As Double
                ' Unprojecting the same pixel at depth 0 and at depth 1 gives two points on the
                ' pick ray, one on the near and one on the far clipping plane.
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_1, wY_1, wZ_1)

                Dim wX_2, wY_2, wZ_2 As Double
                gluUnProject(winX, winY, 1, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_2, wY_2, wZ_2)

                ' The centre of the control unprojected at the near plane becomes
                ' MainForm.cameraPos, the ray origin used by the intersection code below and by
                ' the drag-vector functions.
                gluUnProject(RibbonSetup.MainForm.SimpleOpenGlControl1.Width / 2, RibbonSetup.MainForm.SimpleOpenGlControl1.Height / 2, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, RibbonSetup.MainForm.cameraPos.X, RibbonSetup.MainForm.cameraPos.Y, RibbonSetup.MainForm.cameraPos.Z)
                ' tr is the fraction of the way from the near point to the far point at which Z
                ' reaches 0, so (gx, gy) is where the ray crosses the Z = 0 plane. Example: wZ_1 =
                ' 10 and wZ_2 = -30 give tr = 10 / 40 = 0.25, a quarter of the way toward the far
                ' point.
                Dim tr As Double = (wZ_1 - 0) / (wZ_1 - wZ_2)
                Dim gx As Double = wX_1 + (wX_2 - wX_1) * tr
                Dim gy As Double = wY_1 + (wY_2 - wY_1) * tr

                res.X = gx
                res.Y = gy
                res.Z = 0

            Case ViewPortName.PlanLeft
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim wX_, wY_, wZ_ As Double
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_)

                ' PlanLeft and PlanRight fill X and Z and fix Y at 0.
                res.X = wX_ - viewPort.PanPt.X
                res.Z = wZ_ - viewPort.PanPt.Z
                res.Y = 0
            Case ViewPortName.PlanRight
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim wX_, wY_, wZ_ As Double
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_)

                ' PlanRight adds PanPt.X where PlanLeft subtracts it.
                res.X = wX_ + viewPort.PanPt.X
                res.Z = wZ_ - viewPort.PanPt.Z
                res.Y = 0
            Case ViewPortName.PlanTop
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim wX_, wY_, wZ_ As Double
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_)

                ' PlanTop and PlanBottom fill Y and Z and fix X at 0; PlanBottom adds PanPt.Y
                ' instead of subtracting it.
                res.Y = wY_ - viewPort.PanPt.Y
                res.Z = wZ_ - viewPort.PanPt.Z
                res.X = 0
            Case ViewPortName.PlanBottom
                EntityCommands.TransformMatrix(12) = 0 : EntityCommands.TransformMatrix(13) = 0 : EntityCommands.TransformMatrix(14) = 0
                Dim wX_, wY_, wZ_ As Double
                gluUnProject(winX, winY, 0, EntityCommands.TransformMatrix, EntityCommands.InverseMatrix, EntityCommands.PickViewport, wX_, wY_, wZ_)

                res.Y = wY_ + viewPort.PanPt.Y
                res.Z = wZ_ - viewPort.PanPt.Z
                res.X = 0
        End Select

        ' Aksonometrik icin 3D katilari 3D noktalarin Intersection'undan Cursor posizyonu hesaplaniyor
        If viewPort.View = ViewPortName.ObjectUCS Then
            ' Drawing modes 1500 to 1502 skip the snap onto a solid's surface. Other modes use the
            ' first hit record, but only when the last pick left a HitId of 0 or more.
            Select Case RibbonSetup.MainForm.DrawingMode
                Case 1500 To 1502
                Case Else
                    If EntityCommands.HitId > -1 AndAlso EntityCommands.HitHandles.Count > 0 Then
                        ' The hit list stores GCHandle pointers; converting the first back yields
                        ' the picked entity, and only entities of Type 12 are treated as a
                        ' Solid3d.
                        Dim hand As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
                        Dim ent = CType(hand.Target, Entity)
                        If ent.Type = 12 Then
                            Dim solid = CType(ent, Solid3d)
                            Dim i = EntityCommands.HitId
                            ' tri holds vertex indices, and the three corners of the hit triangle
                            ' sit 3 entries apart starting at HitId. If HitId + 6 runs past the
                            ' list, the surface snap is abandoned and res keeps the plane point.
                            If i + 6 >= solid.tri.Count Then Exit Select
                            ' Each vertex index is multiplied by 3 because pt is a flat X, Y, Z
                            ' array: vertex index 4 reads pt(12), pt(13) and pt(14).
                            Dim ai = solid.tri(i) * 3
                            Dim bi = solid.tri(i + 3) * 3
                            Dim ci = solid.tri(i + 6) * 3
                            Dim p1 As Vector
                            p1.X = solid.pt(ai + 0)
                            p1.Y = solid.pt(ai + 1)
                            p1.Z = solid.pt(ai + 2)
                            Dim p2 As Vector
                            p2.X = solid.pt(bi + 0)
                            p2.Y = solid.pt(bi + 1)
                            p2.Z = solid.pt(bi + 2)
                            Dim p3 As Vector
                            p3.X = solid.pt(ci + 0)
                            p3.Y = solid.pt(ci + 1)
                            p3.Z = solid.pt(ci + 2)

                            ' Corners are moved from the solid's own space into world space with
                            ' its matrix, the space the camera ray is in.
                            p1 = p1.ToWorld(p1, solid.matrix)
                            p2 = p1.ToWorld(p2, solid.matrix)
                            p3 = p1.ToWorld(p3, solid.matrix)

                            Dim org As Vector = RibbonSetup.MainForm.cameraPos
                            ' The ray starts at the camera and passes through the plane point
                            ' found above.
                            Dim dir As Vector = (res - org).norm()

                            Dim t1 As Double
                            Dim norm As New Vector
                            ' If the triangle is missed in this vertex order, it is tested again
                            ' reversed. On a hit, res becomes the point at distance t1 along the
                            ' ray; otherwise it keeps the plane point.
                            If norm.TriIntersect(org, dir, p1, p2, p3, t1, norm) Then
                                res = org + t1 * dir
                            ElseIf norm.TriIntersect(org, dir, p3, p2, p1, t1, norm) Then
                                res = org + t1 * dir
                            End If
                        End If
                    End If
            End Select
        End If

        ' A second refinement runs when CoordinatUCSStyle is 3 or the lower-cased EmptySetting
        ' contains the StringTable keyword; it moves the point onto a large helper triangle.
        If viewPort.View = ViewPortName.ObjectUCS AndAlso ((RibbonSetup.MainForm.CoordinatUCSStyle = 3) Or LCase(RibbonSetup.EmptySetting).Contains(StringTable.GetKeyword())) Then
            Dim p0, p1, p2, norm As Vector
            ' With the keyword and at least three polyline points, the triangle lies in a plane of
            ' constant Y through CadPolylinePoints(2). It reaches 10000 units either side in X and
            ' from -10000 to +20000 in Z around that point.
            If LCase(RibbonSetup.EmptySetting).Contains(StringTable.GetKeyword()) And RibbonSetup.MainForm.CadPolylinePoints.Count > 2 Then
                p0 = New Vector(-10000, 0, -10000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location
                p1 = New Vector(10000, 0, -10000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location
                p2 = New Vector(0, 0, 20000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location
            Else
                ' Otherwise the triangle is built from the first three rows of the modelview
                ' rotation, which in column-major layout are the world directions of the view's X,
                ' Y and Z axes. Its corners reach 10000 units along them from the world origin.
                Dim res2 As New Vector(EntityCommands.TransformMatrix(0), EntityCommands.TransformMatrix(4), EntityCommands.TransformMatrix(8))
                Dim res3 As New Vector(EntityCommands.TransformMatrix(1), EntityCommands.TransformMatrix(5), EntityCommands.TransformMatrix(9))
                Dim res4 As New Vector(EntityCommands.TransformMatrix(2), EntityCommands.TransformMatrix(6), EntityCommands.TransformMatrix(10))

                res2 = res2.norm()
                res3 = res3.norm()
                res4 = res4.norm()
                p0 = (res2 * -10000) + (res3 * -10000)
                p1 = (res2 * 10000) + (res3 * -10000)
                p2 = (res4 * 10000)
            End If

            Dim org As Vector = RibbonSetup.MainForm.cameraPos
            Dim dir As Vector = (res - RibbonSetup.MainForm.cameraPos).norm()
            Dim t1 As Double
            ' Both vertex orders are tried. If the ray still misses and there are at least three
            ' polyline points, a third triangle in a plane of constant X through
            ' CadPolylinePoints(2) is tried; if every test misses, res is kept.
            If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
                res = RibbonSetup.MainForm.cameraPos + t1 * dir
            ElseIf norm.TriIntersect(org, dir, p2, p1, p0, t1, norm) Then
                res = RibbonSetup.MainForm.cameraPos + t1 * dir
            ElseIf RibbonSetup.MainForm.CadPolylinePoints.Count > 2 Then
                p0 = New Vector(0, -10000, -10000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location
                p1 = New Vector(0, 10000, -10000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location
                p2 = New Vector(0, 0, 20000) + RibbonSetup.MainForm.CadPolylinePoints(2).Location

                If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
                    res = RibbonSetup.MainForm.cameraPos + t1 * dir
                ElseIf norm.TriIntersect(org, dir, p2, p1, p0, t1, norm) Then
                    res = RibbonSetup.MainForm.cameraPos + t1 * dir
                End If
            End If
        End If

        ' The final point is stored in RawCoord, which DrawOverlay reads to decide which markers
        ' get the green highlight cross.
        RibbonSetup.MainForm.RawCoord = res
        If RibbonSetup.MainForm.pan Then
        End If
        Return res
    End Function
    ''' <summary>
    ''' Returns the world-space move from MousePt to newMousePt, optionally snapped to the grid.
    ''' Each position becomes a ray from cameraPos, intersected with a large triangle through the
    ''' world origin spanned by the view's horizontal and vertical axes; the end hit minus the start
    ''' hit is the move. A ray that misses leaves its hit at the zero vector.
    ''' </summary>
    Public Function GetMouseDragVector(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, snap As Boolean) As Vector
        Dim yp = RibbonSetup.MainForm.activePage.activeViewPort

        glGetDoublev(GL_MODELVIEW_MATRIX, EntityCommands.TransformMatrix)                 ' Retrieves The Modelview Matrix

        Dim res2 As New Vector(EntityCommands.TransformMatrix(0), EntityCommands.TransformMatrix(4), EntityCommands.TransformMatrix(8))
        Dim res3 As New Vector(EntityCommands.TransformMatrix(1), EntityCommands.TransformMatrix(5), EntityCommands.TransformMatrix(9))
        Dim res4 As New Vector(EntityCommands.TransformMatrix(2), EntityCommands.TransformMatrix(6), EntityCommands.TransformMatrix(10))

        res2 = res2.norm()
        res3 = res3.norm()
        res4 = res4.norm()
        Dim p0 = (res2 * -10000) + (res3 * -10000)
        Dim p1 = (res2 * 10000) + (res3 * -10000)
        Dim p2 = (res3 * 10000)

        Dim org As Vector = RibbonSetup.MainForm.cameraPos + RibbonSetup.MainForm.activePage.activeViewPort.PanPt
        Dim dir As Vector = (RibbonSetup.MainForm.MousePt - RibbonSetup.MainForm.cameraPos).norm
        Dim t1 As Double
        Dim norm As New Vector
        Dim ene As New Vector
        If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
            ene = RibbonSetup.MainForm.cameraPos + t1 * dir
        End If

        dir = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.cameraPos).norm
        Dim stk As New Vector
        If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
            stk = RibbonSetup.MainForm.cameraPos + t1 * dir
        End If

        ' Example: hits at (5, 2, 0) and (8, 6, 0) give a move of (3, 4, 0) before snapping.
        Dim res5 As Vector = stk - ene
        If snap Then res5 = GripMover.SnapToGrid(res5)

        Return res5
    End Function
    ''' <summary>
    ''' Same intersection as GetMouseDragVector, with three differences: the start ray passes
    ''' through PickWorldPoint(x1, y1) rather than MousePt, the pan is applied without its Z part,
    ''' and the result is returned unsnapped.
    ''' </summary>
    Public Function GetMouseDragVectorFromPan(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, snap As Boolean) As Vector
        Dim yp = RibbonSetup.MainForm.activePage.activeViewPort

        glGetDoublev(GL_MODELVIEW_MATRIX, EntityCommands.TransformMatrix)                 ' Retrieves The Modelview Matrix

        Dim res2 As New Vector(EntityCommands.TransformMatrix(0), EntityCommands.TransformMatrix(4), EntityCommands.TransformMatrix(8))
        Dim res3 As New Vector(EntityCommands.TransformMatrix(1), EntityCommands.TransformMatrix(5), EntityCommands.TransformMatrix(9))
        Dim res4 As New Vector(EntityCommands.TransformMatrix(2), EntityCommands.TransformMatrix(6), EntityCommands.TransformMatrix(10))

        res2 = res2.norm()
        res3 = res3.norm()
        res4 = res4.norm()
        Dim p0 = (res2 * -10000) + (res3 * -10000)
        Dim p1 = (res2 * 10000) + (res3 * -10000)
        Dim p2 = (res3 * 10000)

        Dim zeropan = RibbonSetup.MainForm.activePage.activeViewPort.PanPt
        zeropan.Z = 0
        Dim org As Vector = RibbonSetup.MainForm.cameraPos + zeropan
        ' PickWorldPoint rewrites the shared matrices, RawCoord and, in the 3D views, cameraPos.
        ' The triangle corners were already taken from TransformMatrix, and the end ray below uses
        ' the refreshed cameraPos.
        Dim dir As Vector = (PickWorldPoint(x1, y1, RibbonSetup.MainForm.activePage.activeViewPort) - RibbonSetup.MainForm.cameraPos).norm
        Dim t1 As Double
        Dim norm As New Vector
        Dim ene As New Vector
        If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
            ene = RibbonSetup.MainForm.cameraPos + t1 * dir
        End If

        dir = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.cameraPos).norm
        Dim stk As New Vector
        If norm.TriIntersect(org, dir, p0, p1, p2, t1, norm) Then
            stk = RibbonSetup.MainForm.cameraPos + t1 * dir
        End If

        Return stk - ene
    End Function
    ''' <summary>
    ''' Turns a screen drag into an offset along the fixed world X, Y and Z axes, using the
    ''' viewport's ScaleFactor.X for both directions. Example: x1 = 110, x2 = 100, y1 = 100, y2 =
    ''' 110 and a scale of 4 give dx = -2 * 10 / 4 = -5 and dy = 2 * -10 / 4 = -5. The unit Z axis
    ''' is added as is, so before snapping the result is (dx, dy, 1).
    ''' </summary>
    Public Function GetScaledOffsetVector(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, snap As Boolean) As Vector
        ' Ekrandaki hareketen modelview matixine gore donusturulmesi
        ' farenin ekrandaki dx,dy hareketi pano olarak kullanilacaksa

        Dim port = RibbonSetup.MainForm.activePage.activeViewPort
        Dim res5 As New Vector
        Dim k As New Vector

        glGetDoublev(GL_MODELVIEW_MATRIX, EntityCommands.TransformMatrix)                 ' Retrieves The Modelview Matrix

        Dim res2 As New Vector(1, 0, 0)
        Dim res3 As New Vector(0, 1, 0)
        Dim res4 As New Vector(0, 0, 1)

        Dim dx As Double = (-2 * (x1 - x2) / port.ScaleFactor.X)
        Dim dy As Double = 2 * (y1 - y2) / port.ScaleFactor.X
        k = New Vector(dx, dy, 0)
        res5 = (res2 * dx) + (res3 * dy) + res4

        If snap Then res5 = GripMover.SnapToGrid(res5)
        Return res5
    End Function
    ''' <summary>
    ''' Projects a world point to window pixels with the current GL viewport and matrices. It then
    ''' flips Y so the origin is the top-left of ActiveGlControl, matching mouse coordinates; the
    ''' result's Z stays 0.
    ''' </summary>
    Public Function ProjectToWindow(objX As Double, objY As Double, objZ As Double) As Vector
        Dim res, res1 As New Vector()
        Dim viewport(3) As Integer
        Dim mvmatrix(15) As Double
        Dim projmatrix(15) As Double
        glGetIntegerv(GL_VIEWPORT, viewport)
        glGetDoublev(GL_MODELVIEW_MATRIX, mvmatrix)
        glGetDoublev(GL_PROJECTION_MATRIX, projmatrix)
        Dim winX, winY, winZ As Integer
        gluProject(objX, objY, objZ, mvmatrix, projmatrix, viewport, winX, winY, winZ)
        res1.X = winX
        res1.Y = RibbonSetup.MainForm.ActiveGlControl.Height - winY
        res = res1
        Return res
    End Function

    ''' <summary>
    ''' Redraws the overlay frame (viewport frame, markers, rubber-band feedback and cursor), then
    ''' presents it. Nothing is drawn while the cursor timer is enabled or while panning. Both
    ''' buffers are cleared first, so anything drawn to the back buffer before this call is lost.
    ''' </summary>
    Public Sub DrawOverlay(mousePt As Point, worldPt As Vector)
        If Not CadCommandHelper.CursorTimer Is Nothing Then
            If CadCommandHelper.CursorTimer.Enabled = True Then Exit Sub
        End If
        If RibbonSetup.MainForm.pan Then Exit Sub
        glClear(GL_DEPTH_BUFFER_BIT Or GL_COLOR_BUFFER_BIT)                    ' Clear The Screen And The Depth Buffer
        glDisable(GL_LINE_STIPPLE)
        glDisable(GL_DEPTH_TEST)
        glEnable(GL_BLEND)
        glDisable(GL_LINE_SMOOTH)
        glEnable(GL_POINT_SMOOTH)
        glHint(GL_LINE_SMOOTH_HINT, GL_NICEST)

        Call DrawViewPortFrame(RibbonSetup.MainForm.activePage.activeViewPort)

        glDisable(GL_DEPTH_TEST)
        If EntityCommands.MatrixHistory.Count > 0 Then
            glLineWidth(1.0F)
            Dim res As Vector = RibbonSetup.MainForm.RawCoord
            ' posz is the half-width of every marker, 2 * ZoomScale; the highlight distance used
            ' below is twice that.
            Dim posz = 2 * RibbonSetup.ZoomScale
            ' Each MatrixHistory entry holds X, Y, Z in items 0 to 2 and a marker kind in item 3.
            ' The kind picks the colour here and the shape in the next Select, where kind 7
            ' overrides its colour with yellow.
            For Each item In EntityCommands.MatrixHistory
                glLineStipple(1, &HAAAA)
                glEnable(GL_LINE_STIPPLE)
                Select Case item(3)
                    Case 1 : glColor3f(0.0, 0.0, 0.7)
                    Case 2 : glColor3f(0.7, 0.7, 0)
                    Case 4 : glColor3f(0.7, 0, 0.7)
                    Case 6 : glColor3f(0, 0.7, 0.7)
                    Case 7 : glColor3f(0, 0.7, 0.7)
                    Case Else : glColor3f(0.7, 0.7, 0.7)
                End Select
                Select Case item(3)
                    ' Kind 7 is a thick solid X whose arms run posz out from the point along both
                    ' diagonals.
                    Case 7
                        glDisable(GL_LINE_STIPPLE)
                        glLineWidth(3)
                        glColor3f(0.7, 0.7, 0)
                        glBegin(GL_LINES)
                        glVertex3f(item(0) - posz, item(1) - posz, item(2))
                        glVertex3f(item(0) + posz, item(1) + posz, item(2))
                        glVertex3f(item(0) - posz, item(1) + posz, item(2))
                        glVertex3f(item(0) + posz, item(1) - posz, item(2))
                        glEnd()
                    ' Kind 6 draws two thick strokes of length 4 * ZoomScale from the point: one
                    ' toward the last polyline point, and one perpendicular to it in the XY plane
                    ' from the cross product with the Z axis. It reads the last entry of
                    ' CadPolylinePoints, so at least one point must exist.
                    Case 6
                        glDisable(GL_LINE_STIPPLE)
                        glLineWidth(3)
                        Dim p As New Vector(item(0), item(1), 0)
                        Dim n As Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location - p
                        n = n.norm
                        Dim u As Vector = n.crossProduct(n, New Vector(0, 0, 1))
                        Dim v, w, z As Vector
                        v = p + n * RibbonSetup.ZoomScale * 4
                        w = p + u * RibbonSetup.ZoomScale * 4
                        z = (p + v) / 2
                        Dim z2 As Vector = (p + w) / 2

                        Dim z3 As New Vector(z2.X, z.Y, 0)
                        Dim z4 As New Vector(z.X, z2.Y, 0)
                        ' Looping through p, v, p, w traces each stroke out and back, so only the
                        ' two arms of the corner show.
                        glBegin(GL_LINE_LOOP)
                        glVertex2d(p.X, p.Y)
                        glVertex2d(v.X, v.Y)
                        glVertex2d(p.X, p.Y)
                        glVertex2d(w.X, w.Y)
                        glEnd()
                        glDisable(GL_LINE_STIPPLE)
                    ' Any other kind is a stippled square. When RawCoord lies within 4 * ZoomScale
                    ' of the marker in both X and Y, a green cross is added.
                    Case Else : glBegin(GL_LINE_LOOP)
                        glVertex3f(item(0) - posz, item(1) - posz, item(2))
                        glVertex3f(item(0) + posz, item(1) - posz, item(2))
                        glVertex3f(item(0) + posz, item(1) + posz, item(2))
                        glVertex3f(item(0) - posz, item(1) + posz, item(2))
                        glEnd()
                        glDisable(GL_LINE_STIPPLE)
                        If Math.Abs(res.X - item(0)) < 4 * RibbonSetup.ZoomScale AndAlso Math.Abs(res.Y - item(1)) < 4 * RibbonSetup.ZoomScale Then
                            glColor3f(0, 1, 0)
                            glBegin(GL_LINES)
                            glVertex2d(item(0) - posz, item(1))
                            glVertex2d(item(0) + posz, item(1))
                            glVertex2d(item(0), item(1) - posz)
                            glVertex2d(item(0), item(1) + posz)
                            glEnd()
                        End If
                End Select
            Next

            ' Polyline points get the same square-and-cross treatment from index 1 on, so point 0
            ' is not marked. This loop sits inside the MatrixHistory check and draws nothing when
            ' that list is empty.
            For i = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                Dim p = RibbonSetup.MainForm.CadPolylinePoints(i).Location
                glColor3f(0.5, 0.5, 0.5)
                glLineStipple(1, &HAAAA)
                glEnable(GL_LINE_STIPPLE)
                glBegin(GL_LINE_LOOP)
                glVertex2d(p.X - posz, p.Y - posz)
                glVertex2d(p.X + posz, p.Y - posz)
                glVertex2d(p.X + posz, p.Y + posz)
                glVertex2d(p.X - posz, p.Y + posz)
                glEnd()
                glDisable(GL_LINE_STIPPLE)
                If Math.Abs(res.X - p.X) < 4 * RibbonSetup.ZoomScale AndAlso Math.Abs(res.Y - p.Y) < 4 * RibbonSetup.ZoomScale Then
                    glColor3f(0, 1, 0)
                    glBegin(GL_LINES)
                    glVertex2d(p.X - posz, p.Y)
                    glVertex2d(p.X + posz, p.Y)
                    glVertex2d(p.X, p.Y - posz)
                    glVertex2d(p.X, p.Y + posz)
                    glEnd()
                End If
            Next
        End If

        ' Drawing mode 1506 replays a GL display list whose id is ErrorCodeTimeout.
        If RibbonSetup.MainForm.DrawingMode = 1506 Then
            glCallList(RibbonSetup.ErrorCodeTimeout)
        End If

        If RibbonSetup.MainForm.activePage.ActiveLineWeightKalinlik = 0 Then GeometryHelpers.GetLayerLineKalinlik(RibbonSetup.MainForm.activePage.ActiveLayerIndex, RibbonSetup.MainForm.activePage.ActiveLineWeight)

        glDisable(GL_DEPTH_TEST)
        Dim focusPanelObjectUCS As Boolean = False
        ' Rubber-band feedback runs only with selected 3D objects, one of the listed drawing modes
        ' and at least two polyline points, with point 1 as the drag base.
        If RibbonSetup.MainForm.secilen3dObjeler.Count > 0 Then
            Select Case RibbonSetup.MainForm.DrawingMode
                Case 33, 34, 1500 To 1502, 1505
                    If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        Dim res3 As New Vector
                        Dim vp As ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort
                        ' Outside the ObjectUCS view, or when DrawingMode_alt is 0, the move is
                        ' newMousePt minus polyline point 1 per axis. Otherwise it comes from ray
                        ' hits on the screen-parallel plane, snapped to the grid.
                        If RibbonSetup.MainForm.DrawingMode_alt = 0 Or vp.View <> ViewPortName.ObjectUCS Then
                            res3.X = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                            res3.Y = RibbonSetup.MainForm.newMousePt.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                            res3.Z = RibbonSetup.MainForm.newMousePt.Z - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z
                        Else
                            res3 = GetMouseDragVector(RibbonSetup.MainForm.MouseWinPt.X, RibbonSetup.MainForm.MouseWinPt.Y, RibbonSetup.MainForm.CadPointWin.X, RibbonSetup.MainForm.CadPointWin.Y, True)
                        End If
                        focusPanelObjectUCS = True
                        ' RubberBandVector keeps the computed move even when IsDirty then swaps in
                        ' LastPoint for the drawing below.
                        RubberBandVector = res3
                        If CadCommandHelper.IsDirty Then
                            res3 = CadCommandHelper.LastPoint
                        End If

                        ' The selected solids are drawn at the offset only for HitIndex 0 with
                        ' exactly two polyline points; the osnap cursor is drawn whenever this
                        ' block is reached.
                        If EntityCommands.HitIndex = 0 AndAlso RibbonSetup.MainForm.CadPolylinePoints.Count - 1 = 1 Then Call UcsGizmoRenderer.DrawSelectedSolids(res3, mousePt, vp)
                        Call DrawOsnapCursor(mousePt, worldPt)
                    End If
            End Select
        End If


        ' focusPanelObjectUCS stops the ordinary cursor from being drawn once the rubber-band
        ' block has drawn the osnap cursor.
        If Not focusPanelObjectUCS Then
            Call DrawCursor(mousePt, worldPt)
        End If

        ' Swapping presents the back buffer, so every draw call above must be issued before this
        ' point.
        RibbonSetup.MainForm.SimpleOpenGlControl1.SwapBuffers()

        ' seffaflik
        glDisable(GL_BLEND)

        ' Depth testing is switched back on for the drawing that follows, since this method and
        ' PickWorldPoint turn it off.
        glEnable(GL_DEPTH_TEST)
    End Sub

End Module
End Namespace
