' Draws the interactive UCS handle at MainForm.PosOk in three styles, and previews a move, rotate
' or scale of the selected solids while the mouse drags. DrawAxesWithDisks, DrawAxesWithPoints and
' DrawAxesWithCones each draw a center sphere and up to three colored axis lines along
' MainForm.X_UCS, Y_UCS and Z_UCS. Each part gets its own glLoadName, so a GL selection pass can
' tell the handles apart. The three styles differ only in the end marker, and each returns at once
' unless MainForm.DrawingMode is 0. DrawSelectedSolids clears the buffers, redraws the scene
' through SceneRenderer.DrawScene, draws a dashed guide chosen by MainForm.DrawingMode_alt, stores
' the drag offset in CanvasDrawing.RubberBandVector, and draws each solid in secilen3dObjeler
' through an edited copy of its matrix. The gizmo methods share the module's single GLU quadric,
' and DrawSelectedSolids leaves the previewed angle and scale factors in CanvasDrawing.ViewScaleX,
' ViewScaleY and DisplayCenter.
Option Compare Text

Imports ObjLib.GeometryHelpers
Imports Tao.OpenGl

Namespace App
Module UcsGizmoRenderer
    ''' <summary>
    ''' One GLU quadric is created with the module and shared by every gizmo draw; each method
    ''' resets its normals to smooth and its style to filled first, so a change made to this public
    ''' field elsewhere does not carry into the handles.
    ''' </summary>
    Public _quadric As Glu.GLUquadric = Glu.gluNewQuadric
    ''' <summary>
    ''' Draws the handle with a ring at the end of each axis. Every size is a world length divided
    ''' by scaleFactor: with scaleFactor 1 the sphere radius is 15 and the ring spans radii 40 to
    ''' 50, and with scaleFactor 2 these halve to 7.5 and 20 to 25.
    ''' </summary>
    Public Sub DrawAxesWithDisks(ByVal viewPort As ObjLib.ViewPortStructure, ByVal scaleFactor As Double)
        Try
            ' Returning here happens before culling is touched, and Exit Sub also skips the
            ' re-enable after the Try block, so the GL state stays as the caller left it.
            If RibbonSetup.MainForm.DrawingMode <> 0 Then Exit Sub
            ' gluDisk yields one flat surface; with culling on it would disappear whenever its
            ' back faces the viewer.
            Gl.glDisable(Gl.GL_CULL_FACE)
            ' Outer push, paired with the pop after the three axes; each marker below also pushes
            ' and pops its own transform, so their translations do not add up.
            Gl.glPushMatrix()
            Dim Pt3 As ObjLib.Vector
            Pt3 = RibbonSetup.MainForm.PosOk
            Gl.glLineWidth(1.0F)
            ' With scaleFactor 4 this is 50, so an axis line runs from 12.5 to 50 units out along
            ' a unit-length axis vector.
            Dim axisLength As Double = 200 / scaleFactor

            Glu.gluQuadricNormals(_quadric, Glu.GLU_SMOOTH)
            Glu.gluQuadricDrawStyle(_quadric, Glu.GLU_FILL)


            ' Selection name of the center sphere; the X, Y and Z handles take the next three
            ' values, and the points and cones styles use their own blocks of four, so a pick hit
            ' identifies both the handle and the style.
            Gl.glLoadName(-89673219)
            Gl.glColor3f(0.1F, 0.7F, 0.9F)
            Gl.glPushMatrix()

            ' Translating inside its own push keeps the sphere at PosOk without moving anything
            ' drawn later.
            Gl.glTranslatef(Pt3.X, Pt3.Y, Pt3.Z)

            Glu.gluSphere(_quadric, 15 / scaleFactor, 8, 8)
            Gl.glPopMatrix()
            Dim sVector, eVector As ObjLib.Vector

            ' The X handle is left out in the left and right views. Below, Y is
            ' left out in front and back views and Z in top and bottom views.
            If (Not viewPort.View = ObjLib.ViewPortName.Left) And (Not viewPort.View = ObjLib.ViewPortName.Right) Then
                Gl.glLoadName(-89673220)
                Gl.glColor3f(1.0F, 0.0F, 0.0F)
                ' The line starts a quarter of the way out, which leaves a gap around the center
                ' sphere; the offsets are multiples of X_UCS, so they equal a quarter and the
                ' whole of axisLength only when X_UCS has unit length.
                sVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                ' The ring is placed at the line's far end; the rotation below turns it so its
                ' normal, the local +Z of gluDisk, points along X_UCS.
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.X_UCS.Lenght
                ' 57.2957795 is 180/pi, which turns the arccos result from radians into the
                ' degrees glRotatef expects; the angle is the tilt from +Z to the axis, for
                ' example 90 for X_UCS = (1,0,0). A zero-length axis makes this 0/0, so the angle
                ' is NaN.
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.X_UCS.Z / lenght)
                ' For a negative Z both the angle and, through the Z factor below, the rotation
                ' axis change sign, which gives the same rotation; it equals turning about (-Y, X,
                ' 0), the cross product of +Z with the axis vector.
                If RibbonSetup.MainForm.X_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ' The 0.000001 offsets keep the axis from being all zero when Z is 0 or the vector
                ' lies on Z; glRotatef normalizes the axis, so only its direction matters. For
                ' (1,0,0), ax1 is about -1e-12 and ax2 about 1e-6, so the axis is +Y and a
                ' 90-degree turn carries +Z onto +X. For (0,0,-1) the angle is -180 about a small
                ' nonzero axis in the XY plane, which flips +Z to -Z.
                ax1 = -(RibbonSetup.MainForm.X_UCS.Y + 0.000001) * (RibbonSetup.MainForm.X_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.X_UCS.X + 0.000001) * (RibbonSetup.MainForm.X_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                ' The ring is drawn under the same name as its line, so picking either one returns
                ' this axis.
                Gl.glLoadName(-89673220)


                ' Inner radius 40 and outer radius 50 over scaleFactor, with 32 slices and one
                ' loop, give a thin annulus in the local XY plane, centered on the axis end and
                ' perpendicular to the axis after the rotation.
                Glu.gluDisk(_quadric, 40 / scaleFactor, 50 / scaleFactor, 32, 1)
                Gl.glPopMatrix()
            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_FRONT_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BACK_VIEW) Then
                Gl.glLoadName(-89673221)
                Gl.glColor3f(0.0F, 1.0F, 0.0F)
                ' Same steps as the X handle, with Y_UCS, green and the next selection name.
                sVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.Y_UCS.Lenght
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.Y_UCS.Z / lenght)
                If RibbonSetup.MainForm.Y_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ax1 = -(RibbonSetup.MainForm.Y_UCS.Y + 0.000001) * (RibbonSetup.MainForm.Y_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.Y_UCS.X + 0.000001) * (RibbonSetup.MainForm.Y_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                Gl.glLoadName(-89673221)


                Glu.gluDisk(_quadric, 40 / scaleFactor, 50 / scaleFactor, 32, 1)
                Gl.glPopMatrix()


            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_TOP_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BOTTOM_VIEW) Then
                Gl.glLoadName(-89673222)
                Gl.glColor3f(0.0F, 0.0F, 1.0F)
                sVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.Z_UCS.Lenght
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.Z_UCS.Z / lenght)
                If RibbonSetup.MainForm.Z_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ax1 = -(RibbonSetup.MainForm.Z_UCS.Y + 0.000001) * (RibbonSetup.MainForm.Z_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.Z_UCS.X + 0.000001) * (RibbonSetup.MainForm.Z_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                Gl.glLoadName(-89673222)


                Glu.gluDisk(_quadric, 40 / scaleFactor, 50 / scaleFactor, 32, 1)
                Gl.glPopMatrix()


            End If

            ' Pops the push made before the center sphere.
            Gl.glPopMatrix()
            ' Depth test is never switched off in this method; this line leaves it enabled for
            ' whatever draws next.
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glLineWidth(1.0F)

        Catch ex As Exception

        End Try
        ' This line sits after the Try block and the empty Catch discards any exception, so
        ' culling is turned on even when a call inside threw, whatever its state was before the
        ' call.
        Gl.glEnable(Gl.GL_CULL_FACE)
    End Sub


    ''' <summary>
    ''' Same handle as the disks version, but each axis end is marked with a 9-pixel point instead
    ''' of a ring, so no rotation is needed and culling is left alone; its selection names are the
    ''' four values just below those of the disks version.
    ''' </summary>
    Public Sub DrawAxesWithPoints(ByVal viewPort As ObjLib.ViewPortStructure, ByVal scaleFactor As Double)
        Try
            If RibbonSetup.MainForm.DrawingMode <> 0 Then Exit Sub

            Gl.glPushMatrix()
            Dim Pt3 As ObjLib.Vector
            Pt3 = RibbonSetup.MainForm.PosOk
            Gl.glLineWidth(1.0F)
            Dim axisLength As Double = 200 / scaleFactor

            Glu.gluQuadricNormals(_quadric, Glu.GLU_SMOOTH)
            Glu.gluQuadricDrawStyle(_quadric, Glu.GLU_FILL)


            Gl.glLoadName(-89673215)
            Gl.glColor3f(0.1F, 0.7F, 0.9F)
            Gl.glPushMatrix()

            Gl.glTranslatef(Pt3.X, Pt3.Y, Pt3.Z)

            Glu.gluSphere(_quadric, 15 / scaleFactor, 8, 8)
            Gl.glPopMatrix()
            Dim sVector, eVector As ObjLib.Vector

            If (Not viewPort.View = ObjLib.ViewPortName.Left) And (Not viewPort.View = ObjLib.ViewPortName.Right) Then
                Gl.glLoadName(-89673216)
                Gl.glColor3f(1.0F, 0.0F, 0.0F)
                sVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                ' Point size is in pixels, so the end marker keeps the same screen size at any
                ' scaleFactor; it is not reset afterwards, so later point drawing inherits 9
                ' unless it sets its own size.
                Gl.glPointSize(9)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()


            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_FRONT_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BACK_VIEW) Then
                Gl.glLoadName(-89673217)
                Gl.glColor3f(0.0F, 1.0F, 0.0F)
                sVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPointSize(9)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()
            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_TOP_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BOTTOM_VIEW) Then
                Gl.glLoadName(-89673218)
                Gl.glColor3f(0.0F, 0.0F, 1.0F)
                sVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPointSize(9)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

            End If

            Gl.glPopMatrix()
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glLineWidth(1.0F)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same handle again, with a solid cone at each axis end pointing outward; it aims the cone's
    ''' local +Z along the axis with the same rotation as the disks version, and uses the lowest
    ''' four of the three styles' selection names.
    ''' </summary>
    Public Sub DrawAxesWithCones(ByVal viewPort As ObjLib.ViewPortStructure, ByVal scaleFactor As Double)
        Try
            If RibbonSetup.MainForm.DrawingMode <> 0 Then Exit Sub
            ' gluCylinder with a top radius of 0 leaves the base open; with culling off, the
            ' inside shows through that opening instead of dropping out.
            Gl.glDisable(Gl.GL_CULL_FACE)
            Gl.glPushMatrix()
            Dim Pt3 As ObjLib.Vector
            Pt3 = RibbonSetup.MainForm.PosOk
            Gl.glLineWidth(1.0F)
            Dim axisLength As Double = 200 / scaleFactor

            Glu.gluQuadricNormals(_quadric, Glu.GLU_SMOOTH)
            Glu.gluQuadricDrawStyle(_quadric, Glu.GLU_FILL)


            Gl.glLoadName(-89673211)
            Gl.glColor3f(0.1F, 0.7F, 0.9F)
            Gl.glPushMatrix()

            Gl.glTranslatef(Pt3.X, Pt3.Y, Pt3.Z)

            Glu.gluSphere(_quadric, 15 / scaleFactor, 8, 8)
            Gl.glPopMatrix()
            Dim sVector, eVector As ObjLib.Vector

            If (Not viewPort.View = ObjLib.ViewPortName.Left) And (Not viewPort.View = ObjLib.ViewPortName.Right) Then
                Gl.glLoadName(-89673212)
                Gl.glColor3f(1.0F, 0.0F, 0.0F)
                sVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.X_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.X_UCS.Lenght
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.X_UCS.Z / lenght)
                If RibbonSetup.MainForm.X_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ax1 = -(RibbonSetup.MainForm.X_UCS.Y + 0.000001) * (RibbonSetup.MainForm.X_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.X_UCS.X + 0.000001) * (RibbonSetup.MainForm.X_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                Gl.glLoadName(-89673212)


                ' Base radius 20 and top radius 0 over scaleFactor make a cone 70 long along local
                ' +Z; with scaleFactor 1 and a unit axis its base sits at the line end, 200 out,
                ' and its tip at 270.
                Glu.gluCylinder(_quadric, 20 / scaleFactor, 0, 70 / scaleFactor, 20, 20)
                Gl.glPopMatrix()
            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_FRONT_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BACK_VIEW) Then
                Gl.glLoadName(-89673213)
                Gl.glColor3f(0.0F, 1.0F, 0.0F)
                sVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Y_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.Y_UCS.Lenght
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.Y_UCS.Z / lenght)
                If RibbonSetup.MainForm.Y_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ax1 = -(RibbonSetup.MainForm.Y_UCS.Y + 0.000001) * (RibbonSetup.MainForm.Y_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.Y_UCS.X + 0.000001) * (RibbonSetup.MainForm.Y_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                Gl.glLoadName(-89673213)


                Glu.gluCylinder(_quadric, 20 / scaleFactor, 0, 70 / scaleFactor, 20, 20)
                Gl.glPopMatrix()


            End If

            If (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_TOP_VIEW) And (Not viewPort.View = ObjLib.ViewPortName.ACTIVE_WCS_BOTTOM_VIEW) Then
                Gl.glLoadName(-89673214)
                Gl.glColor3f(0.0F, 0.0F, 1.0F)
                sVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength / 4
                eVector = Pt3 + RibbonSetup.MainForm.Z_UCS * axisLength


                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(sVector.X, sVector.Y, sVector.Z)
                Gl.glVertex3f(eVector.X, eVector.Y, eVector.Z)
                Gl.glEnd()

                Gl.glPushMatrix()
                Gl.glTranslatef(eVector.X, eVector.Y, eVector.Z)
                Dim lenght As Double, angle As Double
                lenght = RibbonSetup.MainForm.Z_UCS.Lenght
                angle = 57.2957795 * System.Math.Acos(RibbonSetup.MainForm.Z_UCS.Z / lenght)
                If RibbonSetup.MainForm.Z_UCS.Z < 0 Then
                    angle = -angle
                End If

                Dim ax1, ax2 As Double
                ax1 = -(RibbonSetup.MainForm.Z_UCS.Y + 0.000001) * (RibbonSetup.MainForm.Z_UCS.Z + 0.000001)
                ax2 = (RibbonSetup.MainForm.Z_UCS.X + 0.000001) * (RibbonSetup.MainForm.Z_UCS.Z + 0.000001)
                Gl.glRotatef(angle, ax1, ax2, 0)

                Gl.glLoadName(-89673214)


                Glu.gluCylinder(_quadric, 20 / scaleFactor, 0, 70 / scaleFactor, 20, 20)
                Gl.glPopMatrix()


            End If

            Gl.glPopMatrix()
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glLineWidth(1.0F)

        Catch ex As Exception

        End Try
        Gl.glEnable(Gl.GL_CULL_FACE)
    End Sub

    ''' <summary>
    ''' Redraws the viewport with a dashed guide and a live preview of the selected solids being
    ''' moved, rotated or scaled. moveVector is the drag offset used by the axis-constrained modes
    ''' and as the rotation input, and startPoint is the window position where the drag began. The
    ''' rotate and scale previews draw through an edited copy of each solid's matrix.
    ''' </summary>
    Public Sub DrawSelectedSolids(ByVal moveVector As ObjLib.Vector, ByVal startPoint As Point, ByVal viewPort As ObjLib.ViewPortStructure)
        ' EditMode is set before DrawScene and cleared per solid in the loop below, so the flag is
        ' on only while the scene is redrawn.
        For Each ENT As ObjLib.Solid3d In RibbonSetup.MainForm.secilen3dObjeler
            ENT.EditMode = True
        Next
        ' Starts the frame over, so everything drawn here lands on top of a fresh redraw of the
        ' scene.
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        SceneRenderer.DrawScene(viewPort)
        Gl.glColor3f(System.Drawing.Color.FromArgb(20, 20, 20).R / 255, System.Drawing.Color.FromArgb(20, 20, 20).G / 255, System.Drawing.Color.FromArgb(20, 20, 20).B / 255)

        Gl.glEnable(Gl.GL_DEPTH_TEST)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glEnable(Gl.GL_CULL_FACE)
        ' Front faces stay culled for the rest of this method and after it returns.
        Gl.glCullFace(Gl.GL_FRONT)


        Gl.glEnable(Gl.GL_LINE_STIPPLE)

        ' Factor 10 stretches each bit of the 16-bit pattern over 10 pixels; the stipple covers
        ' only the guide lines and is switched off before the solids are drawn.
        Gl.glLineStipple(10, &HAAAA)

        ' VB's / always gives a Double, so 255 / 255 is 1.0 and 20 / 255 is about 0.078, which is
        ' the 0-to-1 range glColor3f takes.
        Gl.glColor3f(System.Drawing.Color.FromArgb(255, 255, 0).R / 255, System.Drawing.Color.FromArgb(255, 255, 0).G / 255, System.Drawing.Color.FromArgb(255, 255, 0).B / 255)

        ' Components of the preview offset; any DrawingMode_alt not handled below leaves all three
        ' at 0, VB's default for a Double local.
        Dim X1, Y1, Z1 As Double
        Select Case RibbonSetup.MainForm.DrawingMode_alt
            Case ObjLib.MOVE
                ' The offset is the mouse point minus the reference point at index 1 of
                ' CadPolylinePoints, in X and Y only, so that collection must hold an element at
                ' that index.
                X1 = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                Y1 = RibbonSetup.MainForm.newMousePt.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                Z1 = 0
                ' The three flags below are applied in order and each zeroes components, so later
                ' ones win. With mouse (10,4) and reference (2,1) the offset is (8,3,0);
                ' SnapEnabled alone makes it (0,0,3), OrthoEnabled alone (8,0,0), GridVisible
                ' alone (0,3,0), and Snap with Grid (0,0,0).
                If RibbonSetup.SnapEnabled Then
                    Z1 = Y1
                    X1 = 0
                    Y1 = 0
                End If

                If RibbonSetup.OrthoEnabled Then
                    Y1 = 0
                    Z1 = 0
                End If
                If RibbonSetup.GridVisible Then
                    X1 = 0
                    Z1 = 0
                End If

                ' Dashed rubber band from the reference point to the current mouse point, drawn in
                ' the yellow set above.
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
                Gl.glEnd()
            Case ObjLib.XMOVE
                ' The offset is moveVector.X measured along X_UCS; moveVector.Y and moveVector.Z
                ' are ignored in this mode.
                Dim mvec As ObjLib.Vector = RibbonSetup.MainForm.X_UCS * moveVector.X
                X1 = mvec.X
                Y1 = mvec.Y
                Z1 = mvec.Z
                Gl.glColor3f(System.Drawing.Color.FromArgb(255, 0, 0).R / 255, System.Drawing.Color.FromArgb(255, 0, 0).G / 255, System.Drawing.Color.FromArgb(255, 0, 0).B / 255)

                Gl.glBegin(Gl.GL_LINES)
                ' The red guide spans a million units on either side of PosOk along X_UCS.
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X - 1000000 * RibbonSetup.MainForm.X_UCS.X, RibbonSetup.MainForm.PosOk.Y - 1000000 * RibbonSetup.MainForm.X_UCS.Y, RibbonSetup.MainForm.PosOk.Z - 1000000 * RibbonSetup.MainForm.X_UCS.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X + 1000000 * RibbonSetup.MainForm.X_UCS.X, RibbonSetup.MainForm.PosOk.Y + 1000000 * RibbonSetup.MainForm.X_UCS.Y, RibbonSetup.MainForm.PosOk.Z + 1000000 * RibbonSetup.MainForm.X_UCS.Z)
                Gl.glEnd()
            Case ObjLib.YMOVE
                Dim mvec As ObjLib.Vector = RibbonSetup.MainForm.Y_UCS * moveVector.Y
                X1 = mvec.X
                Y1 = mvec.Y
                Z1 = mvec.Z
                Gl.glColor3f(System.Drawing.Color.FromArgb(0, 255, 0).R / 255, System.Drawing.Color.FromArgb(0, 255, 0).G / 255, System.Drawing.Color.FromArgb(0, 255, 0).B / 255)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X - 1000000 * RibbonSetup.MainForm.Y_UCS.X, RibbonSetup.MainForm.PosOk.Y - 1000000 * RibbonSetup.MainForm.Y_UCS.Y, RibbonSetup.MainForm.PosOk.Z - 1000000 * RibbonSetup.MainForm.Y_UCS.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X + 1000000 * RibbonSetup.MainForm.Y_UCS.X, RibbonSetup.MainForm.PosOk.Y + 1000000 * RibbonSetup.MainForm.Y_UCS.Y, RibbonSetup.MainForm.PosOk.Z + 1000000 * RibbonSetup.MainForm.Y_UCS.Z)
                Gl.glEnd()
            Case ObjLib.ZMOVE
                Dim mvec As ObjLib.Vector = RibbonSetup.MainForm.Z_UCS * moveVector.Z
                X1 = mvec.X
                Y1 = mvec.Y
                Z1 = mvec.Z
                Gl.glColor3f(System.Drawing.Color.FromArgb(0, 0, 255).R / 255, System.Drawing.Color.FromArgb(0, 0, 255).G / 255, System.Drawing.Color.FromArgb(0, 0, 255).B / 255)
                Gl.glBegin(Gl.GL_LINES)
                ' + -1000000 is the same subtraction as on the other two components.
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X - 1000000 * RibbonSetup.MainForm.Z_UCS.X, RibbonSetup.MainForm.PosOk.Y - 1000000 * RibbonSetup.MainForm.Z_UCS.Y, RibbonSetup.MainForm.PosOk.Z + -1000000 * RibbonSetup.MainForm.Z_UCS.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X + 1000000 * RibbonSetup.MainForm.Z_UCS.X, RibbonSetup.MainForm.PosOk.Y + 1000000 * RibbonSetup.MainForm.Z_UCS.Y, RibbonSetup.MainForm.PosOk.Z + 1000000 * RibbonSetup.MainForm.Z_UCS.Z)
                Gl.glEnd()
                ' A cross along world X and Y marks PosOk, each arm 50/q long where q is the
                ' active viewport's ScaleFactor.X; with q = 2 each arm reaches 25 units.
                Dim q As Double = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X - 50 / q, RibbonSetup.MainForm.PosOk.Y, RibbonSetup.MainForm.PosOk.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X + 50 / q, RibbonSetup.MainForm.PosOk.Y, RibbonSetup.MainForm.PosOk.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X, RibbonSetup.MainForm.PosOk.Y - 50 / q, RibbonSetup.MainForm.PosOk.Z)
                Gl.glVertex3f(RibbonSetup.MainForm.PosOk.X, RibbonSetup.MainForm.PosOk.Y + 50 / q, RibbonSetup.MainForm.PosOk.Z)
                Gl.glEnd()
            Case ObjLib.Move_GraphMove
                ' Free move uses moveVector unchanged; the guide is a white leg in the Z = 0 plane
                ' from the reference point by (X1, Y1), then a blue vertical leg up to PosOk.Z +
                ' Z1.
                X1 = moveVector.X
                Y1 = moveVector.Y
                Z1 = moveVector.Z
                Gl.glColor3f(System.Drawing.Color.FromArgb(255, 255, 255).R / 255, System.Drawing.Color.FromArgb(255, 255, 255).G / 255, System.Drawing.Color.FromArgb(255, 255, 255).B / 255)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + X1, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + Y1, 0)
                Gl.glEnd()
                Gl.glColor3f(System.Drawing.Color.FromArgb(0, 0, 255).R / 255, System.Drawing.Color.FromArgb(0, 0, 255).G / 255, System.Drawing.Color.FromArgb(0, 0, 255).B / 255)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + X1, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + Y1, 0)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + X1, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + Y1, RibbonSetup.MainForm.PosOk.Z + Z1)
                Gl.glEnd()
            Case ObjLib.ROTATE
                ' Rotation sets all three components from moveVector.X and draws no guide.
                X1 = moveVector.X
                Y1 = X1
                Z1 = X1

        End Select

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        ' The offset is written to the shared CanvasDrawing.RubberBandVector after the guides,
        ' whichever mode was taken.
        CanvasDrawing.RubberBandVector.X = X1
        CanvasDrawing.RubberBandVector.Y = Y1
        CanvasDrawing.RubberBandVector.Z = Z1

        ' Lighting is on only while the solid previews are drawn and is turned off again after the
        ' loop.
        Gl.glEnable(Gl.GL_LIGHTING)
        Dim solid As ObjLib.Solid3d
        For Each solid In RibbonSetup.MainForm.secilen3dObjeler
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)

            solid.EditMode = False
            ' Shaded mode draws every solid in one grey, dimmed to a dark grey for unselected
            ' solids when the selection mode isn't USER; wireframe mode uses the solid's own
            ' color, or its layer's color when the color index is 256.
            If Not viewPort.Wireframe Then
                Gl.glColor3f(System.Drawing.Color.FromArgb(135, 139, 152).R / 255, System.Drawing.Color.FromArgb(135, 139, 152).G / 255, System.Drawing.Color.FromArgb(135, 139, 152).B / 255)
                If Not RibbonSetup.MainForm.SELECTION_MODE = ObjLib.secimTip.USER Then
                    If solid.Selected = False Then Gl.glColor3f(System.Drawing.Color.FromArgb(33, 37, 48).R / 255, System.Drawing.Color.FromArgb(33, 37, 48).G / 255, System.Drawing.Color.FromArgb(33, 37, 48).B / 255)
                End If
            Else
                If solid._Color.Index = 256 Then
                    Gl.glColor3f(solid._Layer.color.gl_r, solid._Layer.color.gl_g, solid._Layer.color.gl_b)
                Else
                    Gl.glColor3f(solid._Color.gl_r, solid._Color.gl_g, solid._Color.gl_b)
                End If
            End If


            ' Only USER selection mode draws a preview; under any other mode the loop sets a color
            ' and clears EditMode but draws nothing.
            Select Case RibbonSetup.MainForm.SELECTION_MODE
                Case ObjLib.secimTip.USER

                    ' A 16-element Single copy of the solid's matrix, which glMultMatrixf reads
                    ' column by column: elements 0-2, 4-6 and 8-10 are the three basis columns and
                    ' 12-14 the translation. Editing this new array leaves solid.matrix as it was.
                    Dim matrix(15) As Single
                    For i As Integer = 0 To 15
                        matrix(i) = solid.matrix(i)
                    Next
                    If RibbonSetup.MainForm.DrawingMode = ObjLib.DIMENSIONAL Then
                        solid.Move(X1, Y1, Z1)
                        If solid.TypeAlt = ObjLib.ShapeType.DIM_TEXT_ALT Then
                            Gl.glColor3f(1.0F, 1.0F, 1.0F)
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3f(0.0F, 0.0F, 0.0F)
                            Gl.glVertex3f(1000.0F, 0.0F, 0.0F)
                            Gl.glEnd()

                        End If
                    End If
                    If RibbonSetup.MainForm.DrawingMode = ObjLib.ROTATE Then
                        Dim ANGLE_ As Double
                        Dim smousepos As ObjLib.Vector = viewPort.DrawingPoint(moveVector.X, moveVector.Y, moveVector.Z)
                        ' The angle comes from the horizontal drag and is treated as radians
                        ' below: 50 pixels to the right at ScaleFactor.X 1 gives 5, and at 10
                        ' gives 0.5. When CadCommandHelper.IsDirty is set, LastPoint.X replaces
                        ' it.
                        ANGLE_ = (RibbonSetup.MainForm.CurMouseWinPt.X - startPoint.X) * 0.1 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                        If CadCommandHelper.IsDirty = True Then
                            ANGLE_ = CadCommandHelper.LastPoint.X
                        End If
                        ' Polar snapping converts the angle to degrees and snaps it to the first
                        ' multiple of PolarIncrementAngle within 10 degrees, from 0 up to 360
                        ' minus the increment. With an increment of 45 and an angle of 0.75 rad,
                        ' about 42.97 degrees, 0 is too far and 45 is within 10, so the angle
                        ' becomes 45 degrees, about 0.7854 rad.
                        If RibbonSetup.MainForm.POLAR = True Then
                            Dim toplamaci As Double = 360 - RibbonSetup.MainForm.PolarIncrementAngle
                            Dim aciadet As Double = RibbonSetup.MainForm.PolarIncrementAngle
                            For r = 0 To toplamaci Step aciadet
                                If ((Math.Abs(((ANGLE_ * 180) / Math.PI) - r)) < 10 Or (Math.Abs(((ANGLE_ * 180) / Math.PI) - r)) < 10) Then
                                    ANGLE_ = (r * (Math.PI)) / 180
                                    Exit For
                                End If
                            Next
                            ' The angles listed in PolarAcilar, in degrees, are then tried the
                            ' same way against the value that may already be snapped, and the
                            ' first one within 10 degrees wins.
                            For i As Integer = 0 To RibbonSetup.MainForm.PolarAcilar.Count - 1
                                If (((Math.Abs(((ANGLE_ * 180) / Math.PI) - RibbonSetup.MainForm.PolarAcilar(i))) < 10) Or ((Math.Abs(((ANGLE_ * 180) / Math.PI) - RibbonSetup.MainForm.PolarAcilar(i))) < 10)) Then
                                    ANGLE_ = (CDbl(RibbonSetup.MainForm.PolarAcilar(i)) * (Math.PI)) / 180
                                    Exit For
                                End If
                            Next
                        End If
                        ' The final angle is left in CanvasDrawing.ViewScaleX.
                        CanvasDrawing.ViewScaleX = ANGLE_
                        ' The three basis columns of the copied matrix. Only the MOVE case below
                        ' changes the translation, so in the other cases the solid turns about the
                        ' origin of its own matrix.
                        Dim newVector0 As New ObjLib.Vector(matrix(0), matrix(1), matrix(2))
                        Dim newVector1 As New ObjLib.Vector(matrix(4), matrix(5), matrix(6))
                        Dim newVector2 As New ObjLib.Vector(matrix(8), matrix(9), matrix(10))
                        Dim X1_ As New ObjLib.Vector(1, 0, 0)
                        Dim Y1_ As New ObjLib.Vector(0, 1, 0)
                        Dim Z1_ As New ObjLib.Vector(0, 0, 1)

                        ' The rotation axes are the world unit axes in every style.
                        If RibbonSetup.MainForm.CoordinatUCSStyle = ObjLib.UCS_WCS.UCS Then
                            X1_ = New ObjLib.Vector(1, 0, 0)
                            Y1_ = New ObjLib.Vector(0, 1, 0)
                            Z1_ = New ObjLib.Vector(0, 0, 1)
                        End If
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case ObjLib.MOVE
                                ' In this case the angle is not the drag value but GetAngle
                                ' between world +X and the direction from the reference point to
                                ' the mouse, treated as degrees and converted to radians. The
                                ' solid's center is rotated about a Z-parallel line through the
                                ' reference point and written into the translation, so the solid
                                ' swings around that point as well as turning.
                                ANGLE_ = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                                Dim newCent As ObjLib.Vector = PolylineJoiner.RotateVectorAroundAxis(solid.Center - RibbonSetup.MainForm.CadPolylinePoints(1).Location, Z1_, ANGLE_ * Math.PI / 180) + RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                matrix(12) = newCent.X
                                matrix(13) = newCent.Y
                                matrix(14) = newCent.Z
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, Z1_, ANGLE_ * Math.PI / 180)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, Z1_, ANGLE_ * Math.PI / 180)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, Z1_, ANGLE_ * Math.PI / 180)
                            Case ObjLib.XMOVE
                                ' Axis-constrained rotation about a world axis by the drag angle
                                ' in radians; the translation is kept, so the pivot is the matrix
                                ' origin.
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, X1_, ANGLE_)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, X1_, ANGLE_)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, X1_, ANGLE_)
                            Case ObjLib.YMOVE
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, Y1_, ANGLE_)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, Y1_, ANGLE_)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, Y1_, ANGLE_)
                            Case ObjLib.ZMOVE
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, Z1_, ANGLE_)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, Z1_, ANGLE_)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, Z1_, ANGLE_)
                            Case ObjLib.Move_GraphMove
                                ' The vertical drag gives a second angle, scaled like the
                                ' horizontal one and kept in ViewScaleY. The basis turns about Z
                                ' by the horizontal angle first and then about X by this one; the
                                ' opposite order would give a different orientation.
                                CanvasDrawing.ViewScaleY = (RibbonSetup.MainForm.CurMouseWinPt.Y - startPoint.Y) * 0.1 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, Z1_, ANGLE_)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, Z1_, ANGLE_)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, Z1_, ANGLE_)
                                newVector0 = PolylineJoiner.RotateVectorAroundAxis(newVector0, X1_, CanvasDrawing.ViewScaleY)
                                newVector1 = PolylineJoiner.RotateVectorAroundAxis(newVector1, X1_, CanvasDrawing.ViewScaleY)
                                newVector2 = PolylineJoiner.RotateVectorAroundAxis(newVector2, X1_, CanvasDrawing.ViewScaleY)
                        End Select

                        ' Writes the rotated columns back; elements 3, 7, 11 and 15 are left as
                        ' copied.
                        matrix(0) = newVector0.X
                        matrix(1) = newVector0.Y
                        matrix(2) = newVector0.Z
                        matrix(4) = newVector1.X
                        matrix(5) = newVector1.Y
                        matrix(6) = newVector1.Z
                        matrix(8) = newVector2.X
                        matrix(9) = newVector2.Y
                        matrix(10) = newVector2.Z

                        ' The copy is multiplied onto the current matrix inside a push/pop pair,
                        ' so the next solid starts from the same transform.
                        Gl.glPushMatrix()
                        Gl.glMultMatrixf(matrix)
                        solid.drawalt()
                        Gl.glPopMatrix()
                        If solid.TypeAlt = ObjLib.ShapeType.DIM_TEXT_ALT Then
                            Gl.glColor3f(1.0F, 1.0F, 1.0F)
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3f(0.0F, 0.0F, 0.0F)
                            Gl.glVertex3f(1000.0F, 0.0F, 0.0F)
                            Gl.glEnd()

                        End If


                    End If
                    If RibbonSetup.MainForm.DrawingMode = ObjLib.SCALE_3D Then

                        ' DisplayCenter holds the three scale factors. It restarts at (1,1,1) for
                        ' each solid unless IsDirty is set; then the earlier values are kept, and
                        ' only the assignments below that don't check IsDirty change them.
                        If CadCommandHelper.IsDirty = False Then CanvasDrawing.DisplayCenter = New ObjLib.Vector(1, 1, 1)
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case ObjLib.MOVE
                                Dim mVEC As ObjLib.Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                Dim ActulaDistance As Double = mVEC.norm2
                                ' Uniform scale from the X offset over the larger of the box's X
                                ' and Y extents, starting from 0 rather than 1. With X1 = 50 and
                                ' BBoxGen X 100 and Y 200, the factor is 50/200 = 0.25 on all
                                ' three axes.
                                CanvasDrawing.DisplayCenter.X = 0 + X1 / solid.BBoxGen.X
                                If solid.BBoxGen.Y > solid.BBoxGen.X Then
                                    CanvasDrawing.DisplayCenter.X = 0 + X1 / solid.BBoxGen.Y
                                End If
                                CanvasDrawing.DisplayCenter.Y = CanvasDrawing.DisplayCenter.X
                                CanvasDrawing.DisplayCenter.Z = CanvasDrawing.DisplayCenter.X
                            Case ObjLib.XMOVE
                                ' Stretch along X only: 1 plus the offset as a fraction of the
                                ' box's X extent, so X1 = 50 on a box 100 wide gives 1.5. A result
                                ' at or below 0, such as X1 = -150 giving -0.5, is clamped to
                                ' 0.01.
                                If CadCommandHelper.IsDirty = False Then CanvasDrawing.DisplayCenter.X = 1 + X1 / solid.BBoxGen.X
                                If CanvasDrawing.DisplayCenter.X <= 0 Then CanvasDrawing.DisplayCenter.X = 0.01
                            Case ObjLib.YMOVE
                                If CadCommandHelper.IsDirty = False Then CanvasDrawing.DisplayCenter.Y = 1 + Y1 / solid.BBoxGen.Y
                                If CanvasDrawing.DisplayCenter.Y <= 0 Then CanvasDrawing.DisplayCenter.Y = 0.01
                            Case ObjLib.ZMOVE
                                If CadCommandHelper.IsDirty = False Then CanvasDrawing.DisplayCenter.Z = 1 + Z1 / solid.BBoxGen.Z
                                If CanvasDrawing.DisplayCenter.Z <= 0 Then CanvasDrawing.DisplayCenter.Z = 0.01
                            Case ObjLib.Move_GraphMove
                                ' Uniform scale from the sum of the three offset fractions:
                                ' offsets 10, 20 and 0 on a 100 by 200 by 50 box give 1 + 0.1 +
                                ' 0.1 + 0 = 1.2.
                                If CadCommandHelper.IsDirty = False Then CanvasDrawing.DisplayCenter.X = 1 + X1 / solid.BBoxGen.X + Y1 / solid.BBoxGen.Y + Z1 / solid.BBoxGen.Z
                                If CanvasDrawing.DisplayCenter.X <= 0 Then CanvasDrawing.DisplayCenter.X = 0.01
                                CanvasDrawing.DisplayCenter.Y = CanvasDrawing.DisplayCenter.X
                                CanvasDrawing.DisplayCenter.Z = CanvasDrawing.DisplayCenter.X
                        End Select
                        ' Each basis column is scaled by the absolute factor of its own axis, so
                        ' the scaling is about the matrix origin. A negative factor, which the
                        ' MOVE case can produce, scales by its positive value rather than
                        ' mirroring.
                        matrix(0) = matrix(0) * Math.Abs(CanvasDrawing.DisplayCenter.X)
                        matrix(1) = matrix(1) * Math.Abs(CanvasDrawing.DisplayCenter.X)
                        matrix(2) = matrix(2) * Math.Abs(CanvasDrawing.DisplayCenter.X)
                        matrix(4) = matrix(4) * Math.Abs(CanvasDrawing.DisplayCenter.Y)
                        matrix(5) = matrix(5) * Math.Abs(CanvasDrawing.DisplayCenter.Y)
                        matrix(6) = matrix(6) * Math.Abs(CanvasDrawing.DisplayCenter.Y)
                        matrix(8) = matrix(8) * Math.Abs(CanvasDrawing.DisplayCenter.Z)
                        matrix(9) = matrix(9) * Math.Abs(CanvasDrawing.DisplayCenter.Z)
                        matrix(10) = matrix(10) * Math.Abs(CanvasDrawing.DisplayCenter.Z)
                        Gl.glPushMatrix()
                        Gl.glMultMatrixf(matrix)
                        solid.drawalt()
                        Gl.glPopMatrix()

                    End If
            End Select

        Next
        ' Leaves depth test on, lighting off and white as the current color for whatever draws
        ' next.
        Gl.glEnable(Gl.GL_DEPTH_TEST)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glColor3f(1.0F, 1.0F, 1.0F)
    End Sub


End Module
End Namespace
