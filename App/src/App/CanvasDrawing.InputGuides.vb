' Draws the dynamic input guides on the canvas with OpenGL immediate mode: dashed linear
' dimensions for the X and Y legs, an angle arc, the command prompt text and X/Y coordinate
' labels. Each routine also places the floating TextDegerGirisi box in window coordinates next to
' its guide. The routines read shared state from RibbonSetup.MainForm (newMousePt, the UCS axes,
' the ORTHO and polarVar flags, the active viewport scale) and from CadCommandHelper's
' PrimaryInput and SecondaryInput, where a locked input replaces the value taken from the mouse.
' Offsets are written as screen-like amounts divided by ScaleFactor.X, and ProjectToWindow turns
' model points into window positions for the box. The box's Tag picks which value is being edited,
' so that value goes into the box and the other is drawn as GL text. Option Compare Text makes the
' string comparisons here ignore case.
Option Compare Text
Imports System.Math
Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources
Namespace App
Partial Module CanvasDrawing
    ''' <summary>
    ''' Splits the vector from CadPolylinePoints(1) to the mouse into legs along X_UCS and Y_UCS and
    ''' draws a dashed dimension for each leg. The parameter w is overwritten before use, and the
    ''' midpoint of each dimension line anchors its label or the input box.
    ''' </summary>
    Sub DrawLinearDimension(ByVal w As ObjLib.Vector, ByVal x As ObjLib.Vector)

        Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)


        Dim MousePointVector As Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim MousePointVectorNorm As Vector = MousePointVector.norm
        Dim MousePointVectorNorm2 As Double = MousePointVector.norm2
        ' GetAngle's result is treated as degrees and converted to radians for Cos and Sin. For a
        ' mouse offset of (3,4) and an angle of 53.13 degrees, norm2 is 5 and the legs come out as
        ' 3 and 4.
        Dim ang As Double = ObjLib.GeometryHelpers.GetAngle(RibbonSetup.MainForm.X_UCS, MousePointVectorNorm) * PI / 180
        Dim cosinus, sinus As Double
        cosinus = Cos(ang)
        sinus = Sin(ang)

        Dim xMesafe As Double = cosinus * (MousePointVectorNorm2)
        Dim YMesafe As Double = sinus * (MousePointVectorNorm2)
        ' A locked primary input fixes the X leg length, but the Y leg still follows the mouse.
        If CadCommandHelper.PrimaryInput.Lock Then
            xMesafe = Val(CadCommandHelper.PrimaryInput.Text)
        End If
        Dim vectorOrtoPOlarX As Vector = RibbonSetup.MainForm.X_UCS * xMesafe
        Dim vectorOrtoPOlarY As Vector = RibbonSetup.MainForm.Y_UCS * YMesafe

        ' v1 is the base point, v2 ends the X leg and v3 ends the Y leg, so v1-v2-v3 traces the
        ' two sides of the right triangle that the dimensions measure.
        Dim v1, v2, v3, v4 As Vector
        v1 = New Vector
        v2 = New Vector
        v3 = New Vector
        v1 = (RibbonSetup.MainForm.CadPolylinePoints(1).Location)
        v2 = v1 + vectorOrtoPOlarX
        v3 = v2 + vectorOrtoPOlarY
        v4 = v1 + vectorOrtoPOlarY

        ' The offset side flips when both mouse components share a sign. For example, (3,4) and
        ' (-3,-4) give -1, while (-3,4) gives 1. This keeps the dimension on one side of the leg
        ' as the mouse changes quadrant.
        Dim dir1Int, dir2Int As Integer
        dir1Int = 1
        If MousePointVector.X > 0 And MousePointVector.Y > 0 Then
            dir1Int = -1
        End If
        If MousePointVector.X < 0 And MousePointVector.Y < 0 Then
            dir1Int = -1
        End If
        Dim vTextPointX1, vTextPointX2 As Vector

        Dim vDimX As Vector = v2 - v1
        Dim vDimXOpQNorm As Vector
        ' The cross product of the unit leg direction with the Z axis gives an in-plane
        ' perpendicular, which is then turned to the side chosen by dir1Int.
        Dim vDimXOpQ As Vector = vDimXOpQNorm.crossProduct(vDimX.norm, New Vector(0, 0, 1))
        vDimXOpQNorm = vDimXOpQ.norm * -1 * dir1Int
        ' DimStartPoint and DimEndPoint are assigned rather than declared here, so the offset X
        ' dimension line stays in state shared with the rest of the module. The 100 is divided by
        ' the viewport scale factor, so the model-space offset shrinks as the scale factor grows.
        DimStartPoint = v1 + vDimXOpQNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        DimEndPoint = v2 + vDimXOpQNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X

        ' The midpoint of the offset X dimension line becomes w and, projected to window
        ' coordinates, anchors the X input box.
        w = (DimStartPoint + DimEndPoint) / 2
        vTextPointX1 = ProjectToWindow(w.X, w.Y, 0)

        ' Same quadrant rule as dir1Int, applied to the offset of the Y leg.
        Dim dir2 As Integer = 1
        If MousePointVector.Y > 0 And MousePointVector.X > 0 Then
            dir2 = -1
        End If
        If MousePointVector.Y < 0 And MousePointVector.X < 0 Then
            dir2 = -1
        End If

        Dim vDimY As Vector = v3 - v2
        Dim vDimYOpQ As Vector = vDimXOpQNorm.crossProduct(vDimY.norm, New Vector(0, 0, 1))
        Dim vDimYOpQNorm As Vector = vDimYOpQ.norm * -1 * dir2
        Dim vOff2P1 As Vector = v2 + vDimYOpQNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        Dim vOff2P2 As Vector = v3 + vDimYOpQNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X

        Dim vMidY As Vector = (vOff2P1 + vOff2P2) / 2
        vMidY.X = vMidY.X
        vTextPointX2 = ProjectToWindow(vMidY.X, vMidY.Y, 0)

        ' The formatted leg length is the default label. Any primary input text other than the
        ' unset marker replaces it, whether or not the input is locked.
        Dim txtX As String = Format(xMesafe, StringTable.CachedString424())
        If CadCommandHelper.PrimaryInput.Text <> StringTable.UnsetValueText() Then
            txtX = CadCommandHelper.PrimaryInput.Text
        End If
        Dim txtWidhtX As Double = System.Windows.Forms.TextRenderer.MeasureText(txtX, RibbonSetup.MainForm.Font).Width * 1
        ' A stipple factor of 2 with pattern AAAA draws the following lines dashed. The points
        ' mark both ends of the dimension line.
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(2, &HAAAA)
        Gl.glPointSize(4)

        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)
        Gl.glEnd()

        ' The first two segments are extension lines from the measured points to the offset line.
        ' The third is the dimension line itself.
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(v1.X, v1.Y, v1.Z)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(v2.X, v2.Y, v2.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)
        Gl.glEnd()

        ' When the box's Tag marks X as the field being edited, the X label goes into the box
        ' instead of being drawn. TextDegerGirisiIslemYapildi stops the box from being rewritten
        ' on each redraw, and selecting all of the text lets typing replace it.
        If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.XInputTag() Then
            If Not (RibbonSetup.MainForm.TextDegerGirisiIslemYapildi) Then
                RibbonSetup.MainForm.TextDegerGirisi.Text = txtX
                RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(txtX, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
                RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vTextPointX1.X, vTextPointX1.Y - 10)
                RibbonSetup.MainForm.TextDegerGirisi.Focus()
                RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
            End If
        Else
            ' In ORTHO mode the X label is not drawn at all. Otherwise it is drawn 7 scaled units
            ' below the midpoint, with a suffix appended when the primary input is locked.
            If Not (RibbonSetup.MainForm.ORTHO) Then
                Dim txt As String = txtX
                Dim vt As Vector = w + New Vector(0 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -7 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                If CadCommandHelper.PrimaryInput.Lock Then
                    DrawTextBox(txt + StringTable.StringAt2609(), vt, 18, 1)
                Else
                    DrawTextBox(txt, vt, 18, 1)
                End If
            End If
        End If


        ' The Y leg repeats the X steps using SecondaryInput, vOff2P1/vOff2P2 as the offset line
        ' and vMidY as the label anchor.
        Dim txtY As String = Format(YMesafe, StringTable.CachedString424())
        If CadCommandHelper.SecondaryInput.Text <> StringTable.UnsetValueText() Then
            txtY = CadCommandHelper.SecondaryInput.Text
        End If
        Dim txtWidhtY As Double = System.Windows.Forms.TextRenderer.MeasureText(txtY, RibbonSetup.MainForm.Font).Width * 1
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(2, &HAAAA)
        Gl.glPointSize(4)

        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(vOff2P1.X, vOff2P1.Y, vOff2P1.Z)
        Gl.glVertex3f(vOff2P2.X, vOff2P2.Y, vOff2P2.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(v2.X, v2.Y, v2.Z)
        Gl.glVertex3f(vOff2P1.X, vOff2P1.Y, vOff2P1.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(v3.X, v3.Y, v3.Z)
        Gl.glVertex3f(vOff2P2.X, vOff2P2.Y, vOff2P2.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(vOff2P1.X, vOff2P1.Y, vOff2P1.Z)
        Gl.glVertex3f(vOff2P2.X, vOff2P2.Y, vOff2P2.Z)
        Gl.glEnd()

        ' The colour is set to white before the Y label, so the Y text is white while the X text
        ' uses the dimension-line colour.
        Gl.glColor3f(1, 1, 1)
        If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.GetString1079() Then
            If Not (RibbonSetup.MainForm.TextDegerGirisiIslemYapildi) Then
                RibbonSetup.MainForm.TextDegerGirisi.Text = txtY
                RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(txtY, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
                RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vTextPointX2.X - 15, vTextPointX2.Y - 10)
                RibbonSetup.MainForm.TextDegerGirisi.Focus()
                RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
            End If
        Else
            If Not (RibbonSetup.MainForm.ORTHO) Then
                Dim txt As String = txtY
                ' The Y label is pulled 30 scaled units left and 10 down from the midpoint of the
                ' Y dimension.
                Dim vt As Vector = vMidY + New Vector(-30 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                If CadCommandHelper.SecondaryInput.Lock Then
                    DrawTextBox(txt + StringTable.StringAt2609(), vt, 18, 1)
                Else
                    DrawTextBox(txt, vt, 18, 1)
                End If
            End If
        End If

        ' Setting the stipple factor back to 4 and disabling stippling leaves later drawing solid.
        Gl.glLineStipple(4, &HAAAA)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    ''' <summary>
    ''' Draws an angle guide centred on x: a dashed arc from 0 degrees to the current angle and a
    ''' radial line along 0 degrees. The label or input box is placed at the half-angle point of the
    ''' arc. Nothing is drawn in ORTHO or polar mode, and nothing is drawn when the radius is zero.
    ''' The parameter y is not read.
    ''' </summary>
    Sub DrawAngleDimension(ByVal w As ObjLib.Vector, ByVal x As ObjLib.Vector, ByVal y As Double)
        Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)
        Dim vtextdegerleri As Vector
        Dim txt, txtA As String
        If Not (RibbonSetup.MainForm.ORTHO Or RibbonSetup.MainForm.polarVar) Then
            Dim Angle As Double
            Dim ax As Double
            Dim vAng, VectStart As Vector

            ' Angle holds the radius here. It is the locked primary input value when one is set,
            ' otherwise the distance from x to the mouse.
            If CadCommandHelper.PrimaryInput.Text <> StringTable.UnsetValueText() And CadCommandHelper.PrimaryInput.Lock Then
                Angle = Val(CadCommandHelper.PrimaryInput.Text)
            Else
                VectStart = x - RibbonSetup.MainForm.newMousePt
                Angle = VectStart.norm2
            End If

            If Angle <> 0 Then
                ' Any secondary input text other than the unset marker gives the angle in degrees
                ' directly. Otherwise the angle is measured from the world X axis, not the UCS
                ' axis, to the mouse direction.
                If CadCommandHelper.SecondaryInput.Text <> StringTable.UnsetValueText() Then
                    ax = Val(CadCommandHelper.SecondaryInput.Text)
                Else
                    Dim xv As New Vector(1, 0, 0)
                    vAng = RibbonSetup.MainForm.newMousePt - x
                    ax = ObjLib.GeometryHelpers.GetAngle(xv, vAng.norm)
                End If

                ' Angles above 180 become negative so the arc sweeps clockwise. For example, 270
                ' becomes -90.
                If ax > 180 Then
                    ax = -(360 - ax)
                End If
                Dim vInc As New Vector

                ' vInc lies on the circle of radius Angle at angle ax around x.
                vInc.X = x.X + Angle * Cos(ax * PI / 180)
                vInc.Y = x.Y + Angle * Sin(ax * PI / 180)
                ' Int rounds toward negative infinity, so -89.6 is labelled -90 plus the suffix.
                txt = Int(ax) & StringTable.CachedString1479()
                If CadCommandHelper.SecondaryInput.Text <> StringTable.UnsetValueText() Then
                    txt = CadCommandHelper.SecondaryInput.Text
                End If
                VectStart = vInc - x

                Dim OrthoNorm As Vector
                Dim Ortho = OrthoNorm.crossProduct(VectStart.norm, New Vector(0, 0, 1))
                OrthoNorm = Ortho.norm * -1

                Dim vOff1P1 As Vector = x + OrthoNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Dim vOff1P2 As Vector = vInc + OrthoNorm * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                VectStart = (vInc - x)
                ' Angle15 is the distance from x to vInc, which equals the absolute value of
                ' Angle, so the arc radius is never negative.
                Dim Angle15 As Double = VectStart.norm2

                txtA = Format(Angle15, StringTable.CachedString424())
                DrawArc(x, Angle15, 0, ax)
                If Not (IsSnapEnabled) Then
                    ' The label sits on the arc at half the swept angle, so a 90 degree sweep puts
                    ' it at 45 degrees.
                    w.X = x.X + Angle15 * Cos(ax * 0.5 * PI / 180)
                    w.Y = x.Y + Angle15 * Sin(ax * 0.5 * PI / 180)
                    vtextdegerleri = ProjectToWindow(w.X, w.Y, 0)
                    If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.GetString1079() Then
                        RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vtextdegerleri.X + 10, vtextdegerleri.Y - 20)
                        RibbonSetup.MainForm.TextDegerGirisi.Text = txt
                        RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(txt, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
                        RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                        ' This leaves the last two characters out of the selection. Text shorter
                        ' than two characters gets an empty selection.
                        RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Math.Max(0, Len(RibbonSetup.MainForm.TextDegerGirisi.Text) - 2)
                        RibbonSetup.MainForm.TextDegerGirisi.Focus()
                    Else
                        ' When the box is not editing this value, the label is drawn in GL 10
                        ' scaled units right of and 10 below the arc midpoint. A locked primary
                        ' input adds a different suffix from the one used by the linear
                        ' dimensions.
                        Dim vt As Vector = w + New Vector(10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                        If CadCommandHelper.PrimaryInput.Lock Then
                            DrawTextBox(txt + StringTable.StringAt2608(), vt, 18, 1)
                        Else
                            DrawTextBox(txt, vt, 18, 1)
                        End If
                    End If
                End If
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the command-line prompt under the cursor point w and puts the input box just after it,
    ''' loaded with the text x. In polar mode the box is moved far off-screen instead.
    ''' </summary>
    Sub DrawPromptText(ByVal w As ObjLib.Vector, ByVal x As String)
        If RibbonSetup.MainForm.polarVar Then
            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
        Else

            Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)

            ' Only the text before the first "[" is used. If there is no "[", the whole command
            ' line is used.
            Dim txtInfo As String = My.Forms.MainWindow.CommandLine.Text.Split("["c)(0)
            Dim vText As Vector = w + New Vector(15 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -60 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
            DrawTextBox(txtInfo, vText, 18, 1)
            ' CurrentText's bounding box width is read after DrawTextBox, so the box is placed
            ' right after the prompt text that was just drawn.
            vText += New Vector(CurrentText.BOundingBox.Width, 0, 0)

            ' The projection uses w's Y rather than the shifted prompt Y. The box is then placed
            ' 15 pixels below that window point and 5 to the right.
            Dim vtextdegerleri As Vector = ProjectToWindow(vText.X, w.Y, 0)
            RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vtextdegerleri.X + 5, vtextdegerleri.Y + 15)
            RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(x, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
            ' While snapping, the box keeps its old text and selection and only its position and
            ' width are updated.
            If Not (IsSnapEnabled) Then
                RibbonSetup.MainForm.TextDegerGirisi.Text = x
                RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text) - 2
                RibbonSetup.MainForm.TextDegerGirisi.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws a dashed arc of radius x around w, starting at y degrees and sweeping z degrees,
    ''' positive counter-clockwise. It then draws a radial line with end points from w to the start
    ''' of the arc.
    ''' </summary>
    Sub DrawArc(ByVal w As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(2, &HAAAA)

        Dim vect1 As New Vector(0, 0, 0)
        Dim u As Double
        If z > 0 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)
            ' 5.625 is 360/64. The loop stops at the last step not past y+z, and a final vertex at
            ' y+z completes the arc. For example, z = 10 gives vertices at 0, 5.625 and 10. When
            ' z = 0, no arc is drawn.
            For u = y To y + z Step 5.625
                vect1.X = w.X + x * Cos(u * PI / 180)
                vect1.Y = w.Y + x * Sin(u * PI / 180)
                Gl.glVertex3f(vect1.X, vect1.Y, 0)
            Next
            vect1.X = w.X + x * Cos((y + z) * PI / 180)
            vect1.Y = w.Y + x * Sin((y + z) * PI / 180)
            Gl.glVertex3f(vect1.X, vect1.Y, 0)
            Gl.glEnd()
        End If
        ' A negative sweep steps backwards from y, with the same final vertex at y+z. For example,
        ' z = -10 gives vertices at 0, -5.625 and -10.
        If z < 0 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)
            For u = y To y + z Step -5.625
                vect1.X = w.X + x * Cos(u * PI / 180)
                vect1.Y = w.Y + x * Sin(u * PI / 180)
                Gl.glVertex3f(vect1.X, vect1.Y, 0)
            Next
            vect1.X = w.X + x * Cos((y + z) * PI / 180)
            vect1.Y = w.Y + x * Sin((y + z) * PI / 180)
            Gl.glVertex3f(vect1.X, vect1.Y, 0)
            Gl.glEnd()
        End If
        ' The radial line always marks the start angle y, never the end angle, so for an angle
        ' guide it lies along 0 degrees.
        Dim vect2 As Vector = w + x * New Vector(Cos(y * PI / 180), Sin(y * PI / 180), 0)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(w.X, w.Y, w.Z)
        Gl.glVertex3f(vect2.X, vect2.Y, w.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(w.X, w.Y, w.Z)
        Gl.glVertex3f(vect2.X, vect2.Y, w.Z)
        Gl.glEnd()

        ' Stipple is restored to factor 4 and turned off, as in DrawLinearDimension.
        Gl.glLineStipple(4, &HAAAA)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub


    ''' <summary>
    ''' Shows the current mouse X and Y beside the prompt. The coordinate named by the box's Tag is
    ''' edited in the box, and the other coordinate is drawn as GL text. A locked input shows its
    ''' typed text instead of the rounded mouse value.
    ''' </summary>
    Sub DrawCoordinateLabels(ByVal w As ObjLib.Vector)
        Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)
        Dim txtInfo As String = My.Forms.MainWindow.CommandLine.Text.Split("["c)(0)
        Dim vText As Vector = w + New Vector(15 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -60 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
        DrawTextBox(txtInfo, vText, 18, 1)
        vText += New Vector(CurrentText.BOundingBox.Width, 0, 0)

        Dim vtextdegerleri As Vector = ProjectToWindow(vText.X, w.Y, 0)
        ' Neither branch runs for any other Tag, so only the prompt is drawn.
        Dim txt As String = StringTable.UnsetValueText()
        If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.XInputTag() Then

            If Not (CadCommandHelper.PrimaryInput.Lock) Then
                ' Rounding to 4 places and converting to the string gives, for example, "12.3457"
                ' for 12.345678.
                txt = Math.Round(RibbonSetup.MainForm.newMousePt.X, 4)
            Else
                txt = CadCommandHelper.PrimaryInput.Text
            End If
            RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(txt, RibbonSetup.MainForm.TextDegerGirisi.Font).Width

            RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
            RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
            RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vtextdegerleri.X + 5, vtextdegerleri.Y + 15)
            ' While snapping, the box is moved but keeps its text, and the Y label is not drawn.
            If IsSnapEnabled Then
                Exit Sub
            End If
            RibbonSetup.MainForm.TextDegerGirisi.Text = txt
            RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
            RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
            If Not (CadCommandHelper.SecondaryInput.Lock) Then
                txt = Math.Round(RibbonSetup.MainForm.newMousePt.Y, 4)
            Else
                txt = CadCommandHelper.SecondaryInput.Text
            End If

            ' The Y label is pushed right by the box's pixel width times 2.3, converted to model
            ' units by the scale factor.
            Dim vText2 As Vector = New Vector(vText.X + RibbonSetup.MainForm.TextDegerGirisi.Width * 2.3 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, vText.Y, 0)

            If CadCommandHelper.SecondaryInput.Lock Then
                DrawTextBox(txt + StringTable.StringAt2609(), vText2, 18, 1)
            Else
                DrawTextBox(txt, vText2, 18, 1)
            End If
            RibbonSetup.MainForm.TextDegerGirisi.Focus()

        End If
        ' When Y is being edited, the order is reversed: the X value is drawn as GL text first and
        ' the box for Y follows it.
        If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.GetString1079() Then

            If Not (CadCommandHelper.PrimaryInput.Lock) Then
                txt = Math.Round(RibbonSetup.MainForm.newMousePt.X, 4)
            Else
                txt = CadCommandHelper.PrimaryInput.Text
            End If
            If Not (IsSnapEnabled) Then
                Dim vText2 As Vector = New Vector(vText.X + 10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, w.Y - 60 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                If CadCommandHelper.PrimaryInput.Lock Then
                    DrawTextBox(txt + StringTable.StringAt2609(), vText2, 18, 1)
                Else
                    DrawTextBox(txt, vText2, 18, 1)
                End If
                ' CurrentText now holds the X text just drawn, so the box starts 10 scaled units
                ' after its right edge at w's height.
                vText = ProjectToWindow(vText2.X + CurrentText.BOundingBox.Width + 10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, w.Y, 0)

                RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(vText.X, vText.Y + 15)
                If Not (CadCommandHelper.SecondaryInput.Lock) Then
                    txt = Math.Round(RibbonSetup.MainForm.newMousePt.Y, 4)
                Else
                    txt = CadCommandHelper.SecondaryInput.Text
                End If
                RibbonSetup.MainForm.TextDegerGirisi.Width = System.Windows.Forms.TextRenderer.MeasureText(txt, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
                RibbonSetup.MainForm.TextDegerGirisi.Text = txt
                RibbonSetup.MainForm.TextDegerGirisi.Text = txt
                RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
                RibbonSetup.MainForm.TextDegerGirisi.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the object-snap cursor through DrawOsnapCursor, with line width set to 1 and the
    ''' colour set to opaque white first.
    ''' </summary>
    Sub DrawPointPrompt(ByVal w As Point, ByVal x As Vector)
        Gl.glLineWidth(1)
        Gl.glColor4f(1, 1, 1, 1)
        DrawOsnapCursor(w, x)
    End Sub

End Module
End Namespace
