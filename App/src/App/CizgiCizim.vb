' Implements the interactive rotate and scale commands: two preview routines draw a live OpenGL
' ghost of the selection while the mouse moves, and two apply routines change the selected
' geometry once the pick points are complete. All four read the shared pick list
' MainForm.CadPolylinePoints, where index 1 is the pivot and later indices hold reference and
' target points. The apply routines change plain entities and Solid3d objects separately and give
' every undo entry from one call the same SiraNo. Afterwards they reset the command string,
' drawing mode and pick list, then repaint. Text comparison makes the Select Case on the command
' string below case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ObjLib
Imports Tao.OpenGl.Gl
Imports App.Resources

Namespace App
Module RotateTool

    ''' <summary>
    ''' Draws the rotate preview for the current command step, chosen by matching
    ''' RibbonSetup.EmptySetting against cached command strings; it draws nothing when neither
    ''' string matches.
    ''' </summary>
    Sub DrawRotatePreview()
        Select Case RibbonSetup.EmptySetting
            Case StringTable.CachedString561()
                Dim p As New Vector(1, 0, 0)
                ' In this step only a rubber-band line from the mouse to pick point 2 is drawn;
                ' pt3 and p are computed but not used.
                Dim pt3 As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).norm
                ' Stipple is switched off so the rubber band draws solid whatever state an earlier
                ' draw left.
                glDisable(GL_LINE_STIPPLE)
                glBegin(GL_LINES)
                glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
                glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z)
                glEnd()
            Case StringTable.CachedString558()
                Dim p As New Vector(1, 0, 0)
                Dim pt3 As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
                ' A zero-length direction, with the mouse on the pivot, gives no usable angle, so
                ' the whole preview is skipped for that frame.
                If pt3.norm2() <> 0 Then
                    ' GetAngle returns degrees, which glRotated expects directly; ApplyRotation
                    ' multiplies the same result by PI/180 for radians.
                    Dim Actover As Double = GeometryHelpers.GetAngle(p, pt3)
                    ' With four picks, the angle of the reference line from point 2 to point 3 is
                    ' subtracted, so the ghost turns by the relative angle. For example, a mouse
                    ' at 90° and a reference at 30° rotate it by 60°.
                    If RibbonSetup.MainForm.CadPolylinePoints.Count = 4 Then
                        pt3 = (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.CadPolylinePoints(2).Location).norm
                        Actover -= GeometryHelpers.GetAngle(p, pt3)
                    End If
                    ' The transform is pushed and popped around the display list, so the translate
                    ' and rotate affect only the ghost and not the rubber band drawn after it.
                    glPushMatrix()
                    glTranslated(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                    glRotated(Actover, 0, 0, 1)

                    glCallList(RibbonSetup.ErrorCodeFull)
                    glPopMatrix()
                    glDisable(GL_LINE_STIPPLE)
                    glBegin(GL_LINES)
                    glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
                    glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                    glEnd()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Commits the rotation about pick point 1 around the Z axis. The angle comes from a typed
    ''' LastAngle or from the picked points, and it is converted to radians before use.
    ''' </summary>
    Sub ApplyRotation()
        CadCommandHelper.IsDirty = False
        RibbonSetup.MainForm.SecimGrips.Clear()
        Dim xAxis As New Vector(1, 0, 0)
        Dim direction As Vector
        Dim angle As Double = 0
        Dim delta As Vector
        ' A LastAngle of zero means no angle was typed, so the angle is measured from pivot point
        ' 1 to point 2, or to point 4 when five points were picked.
        If CadCommandHelper.LastAngle = 0 Then
            xAxis = New Vector(1, 0, 0)
            delta = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
            direction = delta.norm
            If RibbonSetup.MainForm.CadPolylinePoints.Count = 5 Then
                delta = RibbonSetup.MainForm.CadPolylinePoints(4).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                direction = delta.norm
            End If
            angle = GeometryHelpers.GetAngle(xAxis, direction) * Math.PI / 180
            ' Repeats the five-point measurement above, giving the same radians value.
            If RibbonSetup.MainForm.CadPolylinePoints.Count = 5 Then
                delta = RibbonSetup.MainForm.CadPolylinePoints(4).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                direction = delta.norm
                angle = GeometryHelpers.GetAngle(xAxis, direction) * Math.PI / 180
            End If
        Else
            angle = CadCommandHelper.LastAngle * Math.PI / 180
        End If
        ' LastAngle is cleared so the next rotate command measures from points again unless a new
        ' value is typed.
        CadCommandHelper.LastAngle = 0
        ' SiraNo is incremented once, so every undo entry added in this call carries the same new
        ' number.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim baseAngle As Double
        ' With five picks and no drawing active, the reference angle from point 2 to point 3 is
        ' subtracted, even when the angle was typed. For example, a target at 120° and a reference
        ' at 45° give 75°, about 1.309 rad.
        If RibbonSetup.MainForm.CadPolylinePoints.Count = 5 And Not CadCommandHelper.IsDrawingActive Then
            delta = RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.CadPolylinePoints(2).Location
            direction = delta.norm
            baseAngle = GeometryHelpers.GetAngle(xAxis, direction)
            angle -= baseAngle * Math.PI / 180
        End If
        ' The list holds GCHandle pointers; FromIntPtr recovers each managed entity. Only selected
        ' entities on unlocked layers are rotated, and solids are left to the next loop.
        For Each objHandle As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim indexhandle As GCHandle = GCHandle.FromIntPtr(objHandle)
            Dim cizgi As Entity = indexhandle.Target
            If cizgi.Selected = True And cizgi._Layer.IsLocked = False Then
                If cizgi.Type <> EntityType.Solid3d Then
                    cizgi.RotateEnd(RibbonSetup.MainForm.CadPolylinePoints(1).Location, New Vector(0, 0, 1), angle)
                    RibbonSetup.MainForm.UndoClass.Ekle(cizgi, angle, RibbonSetup.MainForm.CadPolylinePoints(1).Location, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                End If
            End If
        Next
        ' Solids are rotated only in ObjeSec mode, by rewriting the three axis vectors stored at
        ' matrix indices 0–2, 4–6 and 8–10. Other matrix elements, including any translation, are
        ' not written here.
        For Each solid As Solid3d In RibbonSetup.MainForm.secilen3dObjeler
            Select Case RibbonSetup.MainForm.SELECTION_MODE
                Case secimTip.ObjeSec
                    Dim matrixX As New Vector(solid.matrix(0), solid.matrix(1), solid.matrix(2))
                    Dim matrixY As New Vector(solid.matrix(4), solid.matrix(5), solid.matrix(6))
                    Dim matrixZ As New Vector(solid.matrix(8), solid.matrix(9), solid.matrix(10))
                    Dim ucsX As New Vector(1, 0, 0)
                    Dim ucsY As New Vector(0, 1, 0)
                    Dim ucsZ As New Vector(0, 0, 1)
                    ' This replaces the radians angle used for entities with
                    ' CanvasDrawing.ViewScaleX, which cases 1, 2, 3 and 7 pass as is.
                    angle = CanvasDrawing.ViewScaleX
                    If RibbonSetup.MainForm.CoordinatUCSStyle = 0 Then
                        ucsX = New Vector(1, 0, 0)
                        ucsY = New Vector(0, 1, 0)
                        ucsZ = New Vector(0, 0, 1)
                    End If
                    ' Case 0 measures the mouse direction from the pivot in degrees and converts
                    ' it to radians. It moves the solid's centre around the pivot and turns its
                    ' axes about Z, logging a Move and a Rotate entry. Cases 1–3 turn the axes
                    ' about X, Y or Z by ViewScaleX.
                    Select Case RibbonSetup.MainForm.DrawingMode_alt
                        Case 0
                            Dim refDir As New Vector(1, 0, 0)
                            delta = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            angle = GeometryHelpers.GetAngle(refDir, delta.norm)
                            Dim newCenter As Vector = PolylineJoiner.RotateVectorAroundAxis(solid.Center - RibbonSetup.MainForm.CadPolylinePoints(1).Location, ucsZ, angle * Math.PI / 180) + RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, newCenter - solid.Center, ucsZ, UndoRedoEvent.Move, RibbonSetup.MainForm.UndoClass.SiraNo)
                            solid.Center = newCenter
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsZ, angle * Math.PI / 180)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsZ, angle * Math.PI / 180)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsZ, angle * Math.PI / 180)
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, angle * Math.PI / 180, ucsZ, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                        Case 1
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsX, angle)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsX, angle)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsX, angle)
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, angle, ucsX, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                        Case 2
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsY, angle)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsY, angle)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsY, angle)
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, angle, ucsY, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                        Case 3
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsZ, angle)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsZ, angle)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsZ, angle)
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, angle, ucsZ, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                        ' Case 7 turns the axes about Z by ViewScaleX and then about X by
                        ' ViewScaleY, recording both turns in one Ekle3d entry. Any other
                        ' DrawingMode_alt value writes the axes back unchanged.
                        Case 7
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsZ, angle)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsZ, angle)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsZ, angle)
                            matrixX = PolylineJoiner.RotateVectorAroundAxis(matrixX, ucsX, CanvasDrawing.ViewScaleY)
                            matrixY = PolylineJoiner.RotateVectorAroundAxis(matrixY, ucsX, CanvasDrawing.ViewScaleY)
                            matrixZ = PolylineJoiner.RotateVectorAroundAxis(matrixZ, ucsX, CanvasDrawing.ViewScaleY)
                            RibbonSetup.MainForm.UndoClass.Ekle3d(solid, angle, ucsZ, CanvasDrawing.ViewScaleY, ucsX, UndoRedoEvent.Rotate, RibbonSetup.MainForm.UndoClass.SiraNo)
                    End Select
                    solid.matrix(0) = matrixX.X
                    solid.matrix(1) = matrixX.Y
                    solid.matrix(2) = matrixX.Z
                    solid.matrix(4) = matrixY.X
                    solid.matrix(5) = matrixY.Y
                    solid.matrix(6) = matrixY.Z
                    solid.matrix(8) = matrixZ.X
                    solid.matrix(9) = matrixZ.Y
                    solid.matrix(10) = matrixZ.Z
                Case secimTip.YuzeyNormal
            End Select
            ' The bounding box and geometry are rebuilt for every solid in the list, whatever the
            ' selection mode.
            solid.BBoxupdate()
            solid.regen()
        Next
        ' The command string, drawing mode and pick list are reset so the next mouse move starts
        ' no preview.
        RibbonSetup.EmptySetting = StringTable.DefaultCommandName()
        RibbonSetup.MainForm.DrawingMode = 0
        ' GetSetting reads a stored per-user setting with a default of False; when it is true, the
        ' selection is cleared after the command.
        If GetSetting(StringTable.GetString1164(), StringTable.GetString954(), StringTable.GetString955(), False) Then
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.secimiptal()
        End If
        RibbonSetup.MainForm.CizimListUpdate(0)
        ' This leaves a one-element pick array, so index 1 is invalid until new points are added;
        ' the previews must not run before that.
        RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub

End Module

Module ScaleTool

    ''' <summary>
    ''' Draws the scale ghost at pick point 1 and a dashed yellow line from the mouse to that pivot.
    ''' </summary>
    Sub DrawScalePreview()
        ' The factor is 5 times norm2 of the mouse-to-pivot offset divided by the viewport's
        ' screen width in pixels. For example, a norm2 of 200 on a 1000-pixel viewport gives 1.0.
        Dim scalefactor As Double = (5 * (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm2) / (RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Width)
        glPushMatrix()
        glTranslated(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
        glScalef(scalefactor, scalefactor, scalefactor)
        glCallList(RibbonSetup.ErrorCodeFull)
        glPopMatrix()
        glEnable(GL_LINE_STIPPLE)
        ' Factor 10 with the alternating-bit pattern &HAAAA stretches each bit over 10 pixels,
        ' giving dashes of about 10 pixels on and 10 off.
        glLineStipple(10, &HAAAA)
        glColor3f(1, 1, 0)
        glBegin(GL_LINES)
        glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
        glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
        glEnd()
        ' Stipple is turned off again so later drawing is not dashed; the yellow colour is left
        ' set.
        glDisable(GL_LINE_STIPPLE)
    End Sub

    ''' <summary>
    ''' Commits a uniform scale of plain entities about pick point 1 by scalefactor. Selected solids
    ''' are scaled per axis by CanvasDrawing.DisplayCenter instead, and scalefactor does not reach
    ''' them.
    ''' </summary>
    Sub ApplyScale(ByVal scalefactor As Double)
        CadCommandHelper.IsDirty = False
        RibbonSetup.MainForm.SecimGrips.Clear()
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        ' Only selected entities on unlocked layers are scaled, and each gets an undo entry with
        ' the current SiraNo.
        For Each objHandle As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim indexhandle As GCHandle = GCHandle.FromIntPtr(objHandle)
            Dim cizgi As Entity = indexhandle.Target
            If cizgi.Selected = True And cizgi._Layer.IsLocked = False Then
                If cizgi.Type <> EntityType.Solid3d Then
                    cizgi.ScaleEnd(RibbonSetup.MainForm.CadPolylinePoints(1).Location, New Vector(scalefactor, scalefactor, scalefactor))
                    RibbonSetup.MainForm.UndoClass.Ekle(cizgi, scalefactor, RibbonSetup.MainForm.CadPolylinePoints(1).Location, UndoRedoEvent.Scale, RibbonSetup.MainForm.UndoClass.SiraNo)
                End If
            End If
        Next
        ' In ObjeSec mode, the solids in secilen3dObjeler only have their bounding boxes and
        ' geometry rebuilt here.
        For Each solid As Solid3d In RibbonSetup.MainForm.secilen3dObjeler
            Dim pts As New ArrayList


            Select Case RibbonSetup.MainForm.SELECTION_MODE
                Case secimTip.ObjeSec
                    Select Case RibbonSetup.MainForm.SELECTION_MODE
                        Case secimTip.ObjeSec
                            solid.BBoxupdate()
                            solid.regen()
                        Case secimTip.YuzeyNormal
                    End Select

                Case secimTip.YuzeyNormal

            End Select
        Next

        ' Only solids on visible layers are scaled; selected solids on hidden layers keep their
        ' matrices.
        For Each lay As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            If lay.IsVisible = True Then
                For Each objHandle As IntPtr In lay.CollectionEntities
                    Dim indexhandle As GCHandle = GCHandle.FromIntPtr(objHandle)
                    Dim temp_entity As Entity = indexhandle.Target
                    If temp_entity.Type = EntityType.Solid3d Then
                        Dim solid As Solid3d = temp_entity
                        If solid.Selected = True Then
                            Select Case RibbonSetup.MainForm.SELECTION_MODE
                                Case secimTip.ObjeSec

                                    ' Each axis vector is multiplied by the matching DisplayCenter
                                    ' component. For example, (2, 1, 1) doubles the solid along
                                    ' its own X axis only.
                                    solid.matrix(0) *= CanvasDrawing.DisplayCenter.X
                                    solid.matrix(1) *= CanvasDrawing.DisplayCenter.X
                                    solid.matrix(2) *= CanvasDrawing.DisplayCenter.X
                                    solid.matrix(4) *= CanvasDrawing.DisplayCenter.Y
                                    solid.matrix(5) *= CanvasDrawing.DisplayCenter.Y
                                    solid.matrix(6) *= CanvasDrawing.DisplayCenter.Y
                                    solid.matrix(8) *= CanvasDrawing.DisplayCenter.Z
                                    solid.matrix(9) *= CanvasDrawing.DisplayCenter.Z
                                    solid.matrix(10) *= CanvasDrawing.DisplayCenter.Z
                                    solid.BBoxupdate()
                                    solid.regen()
                                    ' The undo entry stores 1 as the factor and the DisplayCenter
                                    ' vector as the per-axis scales.
                                    RibbonSetup.MainForm.UndoClass.Ekle(solid, 1, CanvasDrawing.DisplayCenter, UndoRedoEvent.Scale, RibbonSetup.MainForm.UndoClass.SiraNo)
                                Case secimTip.YuzeyNormal
                            End Select
                        End If
                    End If
                Next
            End If
        Next
        ' DisplayCenter is reset to (1, 1, 1) so a later scale leaves solids unchanged unless it
        ' is set again.
        CanvasDrawing.DisplayCenter = New Vector(1, 1, 1)
        RibbonSetup.EmptySetting = StringTable.DefaultCommandName()
        RibbonSetup.MainForm.DrawingMode = 0
        ' GetSetting returns False when the stored value is absent, and only a true value cancels
        ' the selection after scaling.
        If GetSetting(StringTable.GetString1164(), StringTable.GetString954(), StringTable.GetString955(), False) Then
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.secimiptal()
        End If
        RibbonSetup.MainForm.CizimListUpdate(0)
        ' As after rotating, the pick list shrinks to one element and the display is repainted and
        ' its background saved.
        RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub

End Module
End Namespace
