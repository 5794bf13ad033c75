' Draws the cursor overlay in OpenGL at the form's raw cursor coordinate. It first draws a
' translucent square aligned to the user coordinate axes and sized by the zoom scale. It then
' draws extra glyphs, labels or highlights chosen by the form's DrawingMode. Finally it redraws
' the active entities and turns blending off. The shared state it reads comes from RibbonSetup,
' EntityCommands.HitHandles and SelectionOps.PendingSelectionIds. Option Compare Text makes every
' comparison against EmptySetting below case-insensitive.
Option Compare Text

Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources

Namespace App
Partial Module CanvasDrawing
    Public Sub DrawCursorOverlay(ByVal Location As ObjLib.Vector)
        ' The argument is overwritten here, so every glyph below is placed at the form's raw
        ' cursor coordinate.
        Location = RibbonSetup.MainForm.RawCoord
        Dim uX As ObjLib.Vector = RibbonSetup.MainForm.X_UCS
        Dim uY As ObjLib.Vector = RibbonSetup.MainForm.Y_UCS

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glPushMatrix()
        Gl.glLineWidth(1)
        ' LastPoint's X, Y and Z are used as red, green and blue with alpha 0.7. That alpha only
        ' has an effect because blending is enabled before the loop is drawn.
        Gl.glColor4f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z, 0.7F)

        Gl.glLineWidth(1)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Dim pt1 As New ObjLib.Vector
        Dim pt2 As New ObjLib.Vector
        Dim pt3 As New ObjLib.Vector
        Dim pt4 As New ObjLib.Vector

        ' The corners are Location plus or minus ZoomScale along each axis. For example, with
        ' Location (0,0,0), unit axes and ZoomScale 2, the corners are (2,2), (-2,2), (-2,-2) and
        ' (2,-2), a square of side 4 centred on the cursor.
        pt1 = Location + uX * RibbonSetup.ZoomScale
        pt1 += uY * RibbonSetup.ZoomScale
        pt2 = pt1 - uX * RibbonSetup.ZoomScale * 2
        pt3 = pt2 - uY * RibbonSetup.ZoomScale * 2
        pt4 = pt3 + uX * RibbonSetup.ZoomScale * 2


        ' GL_LINE_LOOP closes the square by joining pt4 back to pt1.
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3d(pt1.X, pt1.Y, pt1.Z)
        Gl.glVertex3d(pt2.X, pt2.Y, pt2.Z)
        Gl.glVertex3d(pt3.X, pt3.Y, pt3.Z)
        Gl.glVertex3d(pt4.X, pt4.Y, pt4.Z)
        Gl.glEnd()
        Gl.glPopMatrix()
        ' Modes not listed here draw only the square, followed by the active-entity redraw.
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 15082, 15083
                ' HitHandles stores IntPtr values of GCHandles. Only the first one is turned back
                ' into its object and cast to Entity, and the cast throws if the target is not an
                ' Entity.
                If EntityCommands.HitHandles.Count > 0 Then
                    Dim gch As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(EntityCommands.HitHandles.Item(0))
                    Select Case CType(gch.Target, ObjLib.Entity).Type
                        ' Only these four entity types get the yellow marker; any other hit type
                        ' draws nothing extra.
                        Case ObjLib.EntityType.HATCH, ObjLib.EntityType.CIRCLE, ObjLib.EntityType.ELLIPSE, ObjLib.EntityType.POLYLINE

                            Dim scl As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                            ' The marker is two parallel diagonal strokes offset by LineWidth.
                            ' With LineWidth 4 at (10,10), they run from (10,12) to (8,9) and from
                            ' (12,12) to (10,9), both at z 0.
                            Gl.glColor3f(1, 1, 0)
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3d(Location.X, Location.Y + RibbonSetup.LineWidth / 2, 0)
                            Gl.glVertex3d(Location.X - RibbonSetup.LineWidth / 2, Location.Y - RibbonSetup.LineWidth / 4, 0)
                            Gl.glVertex3d(Location.X + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, 0)
                            Gl.glVertex3d(Location.X, Location.Y - RibbonSetup.LineWidth / 4, 0)
                            Gl.glEnd()


                    End Select
                End If

            Case 1602
                ' The first pending selection is highlighted only when the setting matches and the
                ' list is non-empty. VB's And evaluates both sides, but counting an empty list is
                ' harmless.
                If RibbonSetup.EmptySetting = StringTable.GetString1282() And SelectionOps.PendingSelectionIds.Count <> 0 Then SelectionOps.DrawHighlight(SelectionOps.PendingSelectionIds.Item(0))
            Case 1508
                ' The glyph size is 20 divided by the viewport's X scale, so it shrinks in world
                ' units as the view scale grows. At a scale of 4 it is 5. A zero scale gives
                ' Infinity rather than an exception.
                Dim rayb = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Gl.glColor3f(1, 0, 0)


                ' The first dash is red when the setting matches the mode string and white
                ' otherwise, and the next two dashes take the opposite colour. With rayb 20 and
                ' LineWidth 0, the dashes span x-10 to x+10, x+17 to x+22 and x+29 to x+34.
                If RibbonSetup.EmptySetting <> StringTable.GetModeString() Then Gl.glColor3f(1, 1, 1)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X - rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()


                If RibbonSetup.EmptySetting <> StringTable.GetModeString() Then Gl.glColor3f(1, 0, 0)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + 1.7 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + 2.2 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + 2.9 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + 3.4 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()

                ' The diagonal stroke runs from (x, y-rayb) to (x+rayb, y+rayb) and takes the same
                ' colour as the first dash.
                If RibbonSetup.EmptySetting = StringTable.GetModeString() Then
                    Gl.glColor3f(1, 0, 0)
                Else
                    Gl.glColor3f(1, 1, 1)
                End If
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2 - rayb, Location.Z)
                Gl.glVertex3d(Location.X + rayb + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2 + rayb, Location.Z)
                Gl.glEnd()
                Gl.glColor3f(1, 1, 1)

                If RibbonSetup.EmptySetting = StringTable.CachedString430() Then
                    If SelectionOps.PendingSelectionIds.Count <> 0 Then
                        SelectionOps.DrawHighlight(SelectionOps.PendingSelectionIds.Item(0))
                        ' Leaving the Select here still runs the active-entity redraw and the
                        ' final glDisable(GL_BLEND) below.
                        Exit Select
                    End If
                End If
                Gl.glColor3f(1, 1, 1)
                Exit Select
            ' This mode uses the same three dashes as the mode above, but all three share one
            ' colour, which is the inverse of the first-dash rule above.
            Case 1512
                Dim rayb = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                If RibbonSetup.EmptySetting = StringTable.GetModeString() Then
                    Gl.glColor3f(1, 1, 1)
                Else
                    Gl.glColor3f(1, 0, 0)
                End If
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X - rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + 1.7 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + 2.2 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + 2.9 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glVertex3d(Location.X + 3.4 * rayb / 2 + RibbonSetup.LineWidth / 2, Location.Y + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()
                If RibbonSetup.EmptySetting = StringTable.GetModeString() Then
                    Gl.glColor3f(1, 0, 0)
                Else
                    Gl.glColor3f(1, 1, 1)
                End If
                ' When the setting matches, the first hit entity is previewed with the cursor
                ' position passed as both points.
                If RibbonSetup.EmptySetting = StringTable.CachedString433() Then
                    If EntityCommands.HitHandles.Count > 0 Then
                        Dim gch As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(EntityCommands.HitHandles.Item(0))
                        Dim ent As ObjLib.Entity = CType(gch.Target, ObjLib.Entity)
                        SelectionPicker.PreviewEntityDirection(Location, Location, ent, True)
                    End If

                End If
                ' This diagonal is shifted by a full LineWidth in X, rather than the half used in
                ' the mode above.
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + RibbonSetup.LineWidth, Location.Y + RibbonSetup.LineWidth / 2 - rayb, Location.Z)
                Gl.glVertex3d(Location.X + rayb + RibbonSetup.LineWidth, Location.Y + RibbonSetup.LineWidth / 2 + rayb, Location.Z)
                Gl.glEnd()
                Gl.glColor3f(1, 1, 1)
                Exit Select
            ' A text label is placed to the right of the cursor, offset by LineWidth plus half the
            ' glyph size. The setting chooses which of the two strings is shown.
            Case 1611, 2093
                Dim rayb = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                If RibbonSetup.EmptySetting = StringTable.GetModeString() Then
                    Gl.glColor3f(1, 1, 1)
                    DrawTextBox(ObjLib.GeometryHelpers.GetStr(StringTable.GetLabelString()), New ObjLib.Vector(Location.X + RibbonSetup.LineWidth + rayb / 2, Location.Y + RibbonSetup.LineWidth, 0), 18, 1)
                Else
                    Gl.glColor3f(1, 1, 1)
                    DrawTextBox(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2602()), New ObjLib.Vector(Location.X + RibbonSetup.LineWidth + rayb / 2, Location.Y + RibbonSetup.LineWidth, 0), 18, 1)
                End If

                ' A short tick and a horizontal stroke both start at (x+rayb, y+rayb). With rayb
                ' 20 and LineWidth 4, the tick ends at (x+22, y+22) and the stroke ends at x+32.
                Gl.glColor3f(1, 0, 0)
                If RibbonSetup.EmptySetting <> StringTable.GetModeString() Then Gl.glColor3f(1, 1, 1)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + rayb, Location.Y + rayb, Location.Z)
                Gl.glVertex3d(Location.X + rayb + RibbonSetup.LineWidth / 2, Location.Y + rayb + RibbonSetup.LineWidth / 2, Location.Z)
                Gl.glEnd()
                Gl.glColor3f(1, 1, 1)

                If RibbonSetup.EmptySetting <> StringTable.GetModeString() Then Gl.glColor3f(1, 0, 0)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(Location.X + rayb, Location.Y + rayb, Location.Z)
                Gl.glVertex3d(Location.X + 1.5 * rayb + RibbonSetup.LineWidth / 2, Location.Y + rayb, Location.Z)
                Gl.glEnd()
                Gl.glColor3f(1, 1, 1)

                ' A wide translucent line in the unselected-grip colour joins polyline points 1
                ' and 2, so CadPolylinePoints must hold at least three entries here.
                If RibbonSetup.EmptySetting = StringTable.CachedString533() Then
                    Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y, RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z, 0.3)
                    Gl.glLineWidth(5)
                    Gl.glEnable(Gl.GL_BLEND)
                    Gl.glDisable(Gl.GL_LINE_SMOOTH)
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                    Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)
                    Gl.glEnd()
                    Gl.glDisable(Gl.GL_BLEND)
                    Gl.glDisable(Gl.GL_LINE_SMOOTH)
                End If

        End Select

        Gl.glPushMatrix()
        ' The active entities are drawn after the overlay, inside their own push and pop so that
        ' matrix changes made while drawing them don't leak out. The same View is passed for both
        ' arguments.
        DrawActiveEntities(RibbonSetup.MainForm.activePage.activeViewPort.View, RibbonSetup.MainForm.activePage.activeViewPort.View)
        Gl.glPopMatrix()

        ' Blending is switched off here on every path, because it was enabled before the square
        ' was drawn.
        Gl.glDisable(Gl.GL_BLEND)
    End Sub
End Module
End Namespace
