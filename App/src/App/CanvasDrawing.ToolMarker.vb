' Draws the small per-tool badges beside the cursor, the object-snap marker with its dashed
' tracking lines, and the crosshair frame, all with immediate-mode OpenGL in world coordinates.
' DrawCursorMarker picks a badge shape from MainForm.DrawingMode and places it up and to the right
' of the pointer. It paints red the vertex or segment that the next click will define, judging
' progress from CadPolylinePoints.Count or from EmptySetting. DrawViewCube clears the buffers,
' draws the frame and crosshair under a Top view, draws the active entities and then swaps
' buffers, so it has to come last in a frame. Option Compare Text makes every EmptySetting
' comparison here case-insensitive.
Option Compare Text
Option Explicit On
Imports ObjLib
Imports System.Math
Imports Tao.OpenGl
Imports App.Resources

Namespace App
Partial Module CanvasDrawing

    ''' <summary>
    ''' A DrawingMode with no Case here draws nothing. Each badge is offset by CursorSize from
    ''' worldatpoint, and its size comes from RibbonSetup.LineWidth, so LineWidth works here as a
    ''' badge dimension in world units. Most branches end by resetting the colour to white so that
    ''' later drawing is not tinted.
    ''' </summary>
    Public Sub DrawCursorMarker(ByVal worldatpoint As ObjLib.Vector)

        Select Case RibbonSetup.MainForm.DrawingMode

            Case 1
                'DrawingMode 1 : Line.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X

                Gl.glColor3f(1.0#, 1.0#, 1.0#)
                ' A single diagonal stroke from the offset corner, LineWidth/2 long on each axis.
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                Gl.glEnd()

                Gl.glPointSize(4)
                ' Only one end of the stroke is marked red: the start when EmptySetting matches
                ' StringTable.bF(), otherwise the far end.
                If RibbonSetup.EmptySetting = StringTable.bF() Then
                    Gl.glColor3f(1.0#, 0, 0)
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                    Gl.glEnd()
                Else
                    Gl.glColor3f(1.0#, 0, 0)
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                    Gl.glEnd()
                End If
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
            Case 3, 47
                'DrawingMode 3 : Polyline.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
                ' A four-vertex zig-zag. The x offsets -LW/4, +LW/4, +LW/4 and +3LW/4, with y
                ' alternating between the base and base+LW/2, give two rising strokes joined by a
                ' drop.
                Gl.glBegin(Gl.GL_LINE_STRIP)
                Gl.glVertex3d(worldatpoint.X + CursorSize - RibbonSetup.LineWidth / 4, worldatpoint.Y + CursorSize, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 4, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 4, worldatpoint.Y + CursorSize, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 4 + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                Gl.glEnd()

                Gl.glPointSize(4)
                ' The red dot marks the first zig-zag vertex when EmptySetting matches
                ' StringTable.BJ(), otherwise the last one.
                If RibbonSetup.EmptySetting = StringTable.BJ() Then
                    Gl.glColor3f(1.0#, 0, 0)
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + CursorSize - RibbonSetup.LineWidth / 4, worldatpoint.Y + CursorSize, worldatpoint.Z)
                    Gl.glEnd()
                Else
                    Gl.glColor3f(1.0#, 0, 0)
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 4 + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                    Gl.glEnd()
                End If
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
            Case 4, 40, 41, 42
                'DrawingMode 4 : Polygon, 40 : Multiple Points, 41 : Dimension Linear, 42 : Dimension Angular.
                Dim CursorSize As Double = 15 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
                Gl.glBegin(Gl.GL_LINE_STRIP)
                ' The loop steps by π/6 up to one step past 2π, so the strip runs beyond its
                ' starting angle and the twelve-sided ring closes without a gap. The ring is
                ' centred at worldatpoint plus LineWidth/4 + CursorSize on each axis, and the
                ' sub-mode blocks below reuse that centre.
                For i As Double = 0 To 2 * PI + PI / 6 Step PI / 6
                    Dim tempx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Cos(i)
                    Dim tempy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Sin(i)
                    Gl.glVertex3d(tempx, tempy, 0)
                Next
                Gl.glEnd()

                ' Polygon badge: a centre dot plus a radius out to the ring's right edge (centre x
                ' + 1.5*CursorSize). The colour is still white from the ring, so exactly one of
                ' dot and radius ends up red: the dot when EmptySetting matches Cr(), the radius
                ' otherwise.
                If RibbonSetup.MainForm.DrawingMode = 4 Then
                    Gl.glPointSize(4)
                    If RibbonSetup.EmptySetting = StringTable.Cr() Then
                        Gl.glColor3f(1.0#, 0, 0)
                    End If
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glEnd()

                    ' Red is set first and then switched back to white under the same condition
                    ' that turned the dot red, which gives the radius the opposite colouring.
                    Gl.glColor3f(1.0#, 0, 0)
                    If RibbonSetup.EmptySetting = StringTable.Cr() Then
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                    End If
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 + 2.5 * CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glEnd()
                End If

                ' Three dots sit a third of a turn apart on the ring, at angles 0, 2π/3 and 4π/3.
                ' counter numbers them 1 to 3, and the dot equal to CadPolylinePoints.Count turns
                ' red, so Count 2 makes the dot at 2π/3 red. With Count 0 or above 3 all three
                ' stay white. Calling glColor between vertices inside glBegin/glEnd is legal and
                ' colours each point separately.
                If RibbonSetup.MainForm.DrawingMode = 40 Then
                    Gl.glPointSize(4)
                    Dim counter As Integer = 0
                    Gl.glBegin(Gl.GL_POINTS)
                    For i As Double = 0 To 2 * PI - 2 * PI / 3 Step 2 * PI / 3
                        counter += 1
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() = counter Then
                            Gl.glColor3f(1.0#, 0, 0)
                        End If
                        Dim tmpx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Cos(i)
                        Dim tmpy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Sin(i)
                        Gl.glVertex3d(tmpx, tmpy, 0)
                    Next
                    Gl.glEnd()
                    Gl.glColor3f(1.0#, 1.0#, 1.0#)
                End If

                ' Two dots, at angle 0 (counter 1, right side) and π (counter 2, left side); the
                ' one matching CadPolylinePoints.Count is drawn red.
                If RibbonSetup.MainForm.DrawingMode = 42 Then
                    Gl.glPointSize(4)
                    Dim counter As Integer = 0
                    Gl.glBegin(Gl.GL_POINTS)
                    For i As Double = 0 To PI Step PI
                        counter += 1
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() = counter Then
                            Gl.glColor3f(1.0#, 0, 0)
                        End If
                        Dim tmpx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Cos(i)
                        Dim tmpy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + 1.5 * CursorSize * Sin(i)
                        Gl.glVertex3d(tmpx, tmpy, 0)
                    Next
                    Gl.glEnd()
                    Gl.glColor3f(1.0#, 1.0#, 1.0#)
                End If

                ' A dot at the ring centre, then a horizontal segment through it running from -0.5
                ' to +2.5 CursorSize relative to worldatpoint. Count 1 makes the dot red and Count
                ' 2 the segment. The colour is reset to white between them so red never carries
                ' over from the dot to the segment.
                If RibbonSetup.MainForm.DrawingMode = 41 Then
                    Gl.glPointSize(4)

                    If RibbonSetup.MainForm.CadPolylinePoints.Count() = 1 Then
                        Gl.glColor3f(1.0#, 0, 0)
                    End If
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glEnd()

                    Gl.glColor3f(1.0#, 1.0#, 1.0#)

                    If RibbonSetup.MainForm.CadPolylinePoints.Count() = 2 Then
                        Gl.glColor3f(1.0#, 0, 0)
                    End If
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 - 0.5 * CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glVertex3d(worldatpoint.X + RibbonSetup.LineWidth / 4 + 2.5 * CursorSize, worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize, worldatpoint.Z)
                    Gl.glEnd()
                End If

                Gl.glColor3f(1.0#, 1.0#, 1.0#)

            Case 6
                'DrawingMode 6 : Circle with center point.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
                Gl.glBegin(Gl.GL_LINE_STRIP)
                ' A half circle of radius CursorSize, from 3π/2 (bottom) through 2π (right) to
                ' 5π/2 (top) in π/12 steps, around the same offset centre that the circle dots
                ' below use.
                For i As Double = 3 * PI / 2 To 2.5 * PI Step PI / 12
                    Dim tempx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Cos(i)
                    Dim tempy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i)
                    Gl.glVertex3d(tempx, tempy, 0)
                Next
                Gl.glEnd()

                Gl.glPointSize(4)
                ' DrawingMode_alt 1 places three dots at the bottom, right and top of the arc
                ' (step π/2), numbered 1 to 3; the one equal to CadPolylinePoints.Count is red.
                If RibbonSetup.MainForm.DrawingMode_alt = 1 Then
                    Gl.glBegin(Gl.GL_POINTS)
                    Dim counter As Integer = 0
                    For i As Double = 3 * PI / 2 To 2.5 * PI Step PI / 2
                        counter += 1
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() = counter Then
                            Gl.glColor3f(1.0#, 0, 0)
                        End If
                        Dim tmpx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Cos(i)
                        Dim tmpy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i)
                        Gl.glVertex3d(tmpx, tmpy, 0)
                    Next
                    Gl.glEnd()
                End If

                ' DrawingMode_alt 2 makes the arc's centre dot 1, then the step of π visits only
                ' the bottom (dot 2) and the top (dot 3). Count 1 makes the centre red, 2 the
                ' bottom and 3 the top.
                If RibbonSetup.MainForm.DrawingMode_alt = 2 Then
                    Gl.glColor3f(1.0#, 1.0#, 1.0#)
                    Gl.glBegin(Gl.GL_POINTS)
                    If RibbonSetup.MainForm.CadPolylinePoints.Count() = 1 Then
                        Gl.glColor3f(1.0#, 0, 0)
                    End If
                    Dim tmpx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize
                    Dim tmpy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize
                    Gl.glVertex3d(tmpx, tmpy, 0)

                    ' counter starts at 1 because the centre dot already took number 1.
                    Dim counter As Integer = 1
                    For i As Double = 3 * PI / 2 To 2.5 * PI Step PI
                        counter += 1
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() = counter Then
                            Gl.glColor3f(1.0#, 0, 0)
                        End If
                        Dim tmpx2 As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Cos(i)
                        tmpy = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i)
                        Gl.glVertex3d(tmpx2, tmpy, 0)
                    Next
                    Gl.glEnd()

                End If

                Gl.glColor3f(1.0#, 1.0#, 1.0#)

            Case 2
                'DrawingMode 2 : Rectangle.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
                ' Only DrawingMode_alt 1 draws anything for the rectangle; any other alt value
                ' leaves just the colour reset below. The outline is LineWidth/2 wide and
                ' LineWidth/3 tall, offset CursorSize from the pointer.
                If RibbonSetup.MainForm.DrawingMode_alt = 1 Then
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                    Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize, worldatpoint.Z)
                    Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 3, worldatpoint.Z)
                    Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 3, worldatpoint.Z)
                    Gl.glEnd()

                    Gl.glPointSize(4)
                    ' Two opposite corners mark the rectangle's defining points. With Count 1 the
                    ' lower-left corner is red and the upper-right white; any other Count swaps
                    ' the two colours.
                    If RibbonSetup.MainForm.CadPolylinePoints.Count() = 1 Then
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glColor3f(1.0#, 0, 0)
                        Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 3, worldatpoint.Z)
                        Gl.glEnd()
                    Else
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glColor3f(1.0#, 1.0#, 1.0#)
                        Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                        Gl.glColor3f(1.0#, 0, 0)
                        Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 3, worldatpoint.Z)
                        Gl.glEnd()
                    End If
                End If
                Gl.glColor3f(1.0#, 1.0#, 1.0#)

            Case 5
                'DrawingMode 5 : Ellipse with defining center.
                Dim CursorSize As Double = 15 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 0, 0)
                Gl.glBegin(Gl.GL_LINE_STRIP)
                For i As Double = 0 To 2 * PI + PI / 6 Step PI / 6
                    Dim tempx As Double = worldatpoint.X + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Cos(i) / 3
                    Dim tempy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i) / 3
                    Gl.glVertex3d(tempx, tempy, 0)
                Next
                Gl.glEnd()
                Gl.glColor3f(1.0#, 1.0#, 1.0#)

            Case 140
                'DrawingMode 140 : Xline.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                ' A red square, LineWidth/2 on a side, at the usual offset.
                Gl.glColor3f(1.0#, 0, 0.0#)
                Gl.glBegin(Gl.GL_LINE_LOOP)
                Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize, worldatpoint.Y + CursorSize + RibbonSetup.LineWidth / 2, worldatpoint.Z)
                Gl.glEnd()
                Gl.glColor3f(1.0#, 1.0#, 1.0#)

            Case 1600
                'DrawingMode 1600 : Hatch.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                ' A red X of two diagonals, each reaching CursorSize/2 either side of worldatpoint
                ' + LineWidth/2. Unlike the other badges it is centred near the pointer rather
                ' than pushed out by a full CursorSize.
                Gl.glColor3f(1.0#, 0, 0.0#)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(worldatpoint.X + CursorSize / 2 + RibbonSetup.LineWidth / 2, worldatpoint.Y + RibbonSetup.LineWidth / 2 + CursorSize / 2, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X - CursorSize / 2 + RibbonSetup.LineWidth / 2, worldatpoint.Y + RibbonSetup.LineWidth / 2 - CursorSize / 2, worldatpoint.Z)

                Gl.glVertex3d(worldatpoint.X - CursorSize / 2 + RibbonSetup.LineWidth / 2, worldatpoint.Y + RibbonSetup.LineWidth / 2 + CursorSize / 2, worldatpoint.Z)
                Gl.glVertex3d(worldatpoint.X + CursorSize / 2 + RibbonSetup.LineWidth / 2, worldatpoint.Y + RibbonSetup.LineWidth / 2 - CursorSize / 2, worldatpoint.Z)
                Gl.glEnd()
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
            Case 301
                'DrawingMode 301 : UserCoordinate.
                Dim CursorSize As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1.0#, 0, 0.0#)
                ' Two quarter arcs joined into one S-shaped strip. The first runs from π/2 to π
                ' around centre x = X + LW/2 + CursorSize and ends at x = X + LW/2, y = Y + LW/4 +
                ' CursorSize. The second runs from 2π down to 3π/2 around x = X + LW/2 −
                ' CursorSize and starts at that same point, so the strip has no jump between the
                ' arcs.
                Gl.glBegin(Gl.GL_LINE_STRIP)
                For i As Double = PI / 2 To PI Step PI / 12
                    Dim tempx As Double = worldatpoint.X + RibbonSetup.LineWidth / 2 + CursorSize + CursorSize * Cos(i)
                    Dim tempy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i)
                    Gl.glVertex3d(tempx, tempy, 0)
                Next
                For i As Double = 2 * PI To 3 * PI / 2 Step -PI / 12
                    Dim tempx As Double = worldatpoint.X + RibbonSetup.LineWidth / 2 - CursorSize + CursorSize * Cos(i)
                    Dim tempy As Double = worldatpoint.Y + RibbonSetup.LineWidth / 4 + CursorSize + CursorSize * Sin(i)
                    Gl.glVertex3d(tempx, tempy, 0)
                Next
                Gl.glEnd()
                Gl.glColor3f(1.0#, 1.0#, 1.0#)
            Case 19
                'DrawingMode 19 : Filled Rectangle.
                If RibbonSetup.MainForm.DrawingMode_alt = 5 Then
                    Select Case RibbonSetup.EmptySetting
                        Case StringTable.Br()
                            Gl.glLineWidth(5)
                            Gl.glColor3f(1.0#, 0.0#, 1.0#)
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(3).Location.X, RibbonSetup.MainForm.CadPolylinePoints(3).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(3).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(4).Location.X, RibbonSetup.MainForm.CadPolylinePoints(4).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(4).Location.Z)
                            Gl.glEnd()
                        Case StringTable.CachedString536()
                            Gl.glLineWidth(5)
                            Gl.glColor3f(1.0#, 0.0#, 1.0#)
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(3).Location.X, RibbonSetup.MainForm.CadPolylinePoints(3).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(3).Location.Z)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(4).Location.X, RibbonSetup.MainForm.CadPolylinePoints(4).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(4).Location.Z)
                            Gl.glEnd()
                    End Select
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Draws a yellow X at MainForm.OsnapCoord, 3 pixels wide when OsnapType is 6 and 1 pixel
    ''' otherwise, then draws every active tracking line dashed. Smoothing and stipple are switched
    ''' off before the X so that it stays solid.
    ''' </summary>
    Public Sub DrawOsnapAndTracks(ByVal worldatpoint As ObjLib.Vector)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        If RibbonSetup.MainForm.OsnapType <> 6 Then
            Gl.glLineWidth(1)
            Gl.glColor3f(1.0#, 1.0#, 0)
            ' ZoomScale serves as the X's half-extent in world units: with ZoomScale 3 the arms
            ' run from osnapPoint −3 to +3 on both axes.
            Dim markerSize As Double = RibbonSetup.ZoomScale
            Dim osnapPoint As ObjLib.Vector = RibbonSetup.MainForm.OsnapCoord
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(osnapPoint.X - markerSize, osnapPoint.Y - markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X + markerSize, osnapPoint.Y + markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X + markerSize, osnapPoint.Y - markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X - markerSize, osnapPoint.Y + markerSize, osnapPoint.Z)
            Gl.glEnd()
        Else
            'Draw MidPoint Osnap Points.
            Gl.glLineWidth(3)
            Gl.glColor3f(1.0#, 1.0#, 0)
            Dim markerSize As Double = RibbonSetup.ZoomScale
            Dim osnapPoint As ObjLib.Vector = RibbonSetup.MainForm.OsnapCoord
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(osnapPoint.X - markerSize, osnapPoint.Y - markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X + markerSize, osnapPoint.Y + markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X + markerSize, osnapPoint.Y - markerSize, osnapPoint.Z)
            Gl.glVertex3d(osnapPoint.X - markerSize, osnapPoint.Y + markerSize, osnapPoint.Z)
            Gl.glEnd()
        End If
        Gl.glLineWidth(1)
        ' The X, Y and Z of AutoTrackVector serve as the red, green and blue of the tracking
        ' lines.
        Dim AutotraceColor As ObjLib.Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.AutoTrackVector
        Gl.glColor3f(AutotraceColor.X, AutotraceColor.Y, AutotraceColor.Z)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        ' A factor of 3 with the alternating-bit pattern &HAAAA gives dashes of 3 pixels lit and 3
        ' unlit.
        Gl.glLineStipple(3, &HAAAA)

        ' OTrackPtler holds indices into SecimOTracks, and each selected entry adds one dashed
        ' segment from Pt to Pt2. An empty OTrackPtler draws no tracks.
        For counter As Integer = 0 To RibbonSetup.MainForm.OTrackPtler.Count - 1
            Dim trackStart As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(CInt(RibbonSetup.MainForm.OTrackPtler.Item(counter))).Pt
            Dim trackEnd As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(CInt(RibbonSetup.MainForm.OTrackPtler.Item(counter))).Pt2
            If RibbonSetup.MainForm.OsnapType = 6 Then
                trackEnd = RibbonSetup.MainForm.SecimOTracks(CInt(RibbonSetup.MainForm.OTrackPtler.Item(counter))).Pt2
            End If
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(trackStart.X, trackStart.Y, trackStart.Z)
            Gl.glVertex3d(trackEnd.X, trackEnd.Y, trackEnd.Z)
            Gl.glEnd()
        Next
        ' Stipple is switched off so that later drawing is solid; the colour remains the tracking
        ' colour.
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub

    ''' <summary>
    ''' Finishes a frame: clears colour and depth, draws the viewport frame and a crosshair under a
    ''' Top view, draws the active entities and swaps buffers. Because it starts with glClear,
    ''' anything drawn earlier in the same frame is erased, and anything drawn afterwards is not
    ''' shown until the next swap. The crosshair is placed at MainForm.RawCoord, which replaces the
    ''' value passed in w.
    ''' </summary>
    Public Sub DrawViewCube(ByVal w As Vector)
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        w = RibbonSetup.MainForm.RawCoord
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST)
        Gl.glLineWidth(1)
        ' The view is switched to Top around the frame drawing and then put back from savedView.
        ' DrawViewPortFrame makes the same switch internally and restores what it found, which is
        ' Top at this point.
        Dim viewPort As ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort
        Dim savedView As ViewPortName = viewPort.View
        viewPort.View = ViewPortName.Top
        SceneRenderer.ApplyViewport(viewPort)
        DrawViewPortFrame(viewPort)
        SceneRenderer.ApplyViewport(viewPort)

        viewPort.View = savedView
        SceneRenderer.ApplyViewport(viewPort)

        ' The crosshair is drawn in a pushed matrix translated to the pointer so its vertices can
        ' be given relative to the origin. glPopMatrix removes that translation before the
        ' entities are drawn.
        Gl.glPushMatrix()
        Gl.glRotatef(0, 0, 0, 1)
        Gl.glTranslated(w.X, w.Y, w.Z)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        ' The X, Y and Z of LastPoint serve as the crosshair's red, green and blue, at 0.7 alpha
        ' with blending enabled.
        Dim tmpCrosshairColor As Vector = RibbonSetup.LastPoint
        Gl.glColor4f(tmpCrosshairColor.X, tmpCrosshairColor.Y, tmpCrosshairColor.Z, 0.7F)
        ' Each arm runs from ZoomScale out to LineWidth + ZoomScale from the centre, leaving a gap
        ' of ZoomScale around the pointer: ZoomScale 2 and LineWidth 10 give arms from 2 to 12.
        Dim crosshairSize As Double = RibbonSetup.LineWidth + RibbonSetup.ZoomScale
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex2f(-RibbonSetup.ZoomScale, 0)
        Gl.glVertex2f(-crosshairSize, 0)
        Gl.glVertex2f(RibbonSetup.ZoomScale, 0)
        Gl.glVertex2f(crosshairSize, 0)
        Gl.glVertex2f(0, -RibbonSetup.ZoomScale)
        Gl.glVertex2f(0, -crosshairSize)
        Gl.glVertex2f(0, RibbonSetup.ZoomScale)
        Gl.glVertex2f(0, crosshairSize)
        ' When HitIndex is 0, four more vertex pairs add a square of half-size ZoomScale that
        ' exactly borders the gap between the arms.
        If EntityCommands.HitIndex = 0 Then
            Gl.glVertex2f(-RibbonSetup.ZoomScale, -RibbonSetup.ZoomScale)
            Gl.glVertex2f(RibbonSetup.ZoomScale, -RibbonSetup.ZoomScale)
            Gl.glVertex2f(RibbonSetup.ZoomScale, -RibbonSetup.ZoomScale)
            Gl.glVertex2f(RibbonSetup.ZoomScale, RibbonSetup.ZoomScale)
            Gl.glVertex2f(RibbonSetup.ZoomScale, RibbonSetup.ZoomScale)
            Gl.glVertex2f(-RibbonSetup.ZoomScale, RibbonSetup.ZoomScale)
            Gl.glVertex2f(-RibbonSetup.ZoomScale, RibbonSetup.ZoomScale)
            Gl.glVertex2f(-RibbonSetup.ZoomScale, -RibbonSetup.ZoomScale)
        End If
        Gl.glEnd()

        Gl.glPopMatrix()

        Gl.glPushMatrix()

        ' Entities are drawn after the crosshair inside their own pushed matrix, and the call
        ' receives both the saved view and Top.
        DrawActiveEntities(savedView, ViewPortName.Top)

        Gl.glPopMatrix()

        viewPort.View = savedView
        SceneRenderer.ApplyViewport(viewPort)

        ' Presents the frame; the state resets below only prepare for the next frame.
        RibbonSetup.MainForm.SimpleOpenGlControl1.SwapBuffers()

        Gl.glLineWidth(1)
        Gl.glColor3f(1.0#, 1.0#, 1.0#)
        Gl.glDisable(Gl.GL_BLEND)
        ' Depth testing was disabled at the start so the frame and crosshair are drawn in call
        ' order; here it is turned back on for the next frame's scene.
        Gl.glEnable(Gl.GL_DEPTH_TEST)
    End Sub


    ''' <summary>
    ''' Draws the display list whose id is RibbonSetup.ErrorCodeMissing with 2D texturing enabled,
    ''' under a Top view. It then restores w.View and re-applies it so the caller's projection
    ''' matches what it had before.
    ''' </summary>
    Public Sub DrawViewPortFrame(ByVal w As ObjLib.ViewPortStructure)
        Dim cam_v2e_holder As ViewPortName = w.View
        w.View = ViewPortName.Top
        SceneRenderer.ApplyViewport(w)
        Gl.glEnable(Gl.GL_TEXTURE_2D)
        Gl.glCallList(RibbonSetup.ErrorCodeMissing)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        w.View = cam_v2e_holder
        SceneRenderer.ApplyViewport(w)
    End Sub

    Public Sub ResetState()

    End Sub

End Module
End Namespace
