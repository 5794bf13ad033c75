' Drags the selected grip points to the cursor, editing arcs, polyline arc segments, radius,
' diameter and angular dimensions, and leaders in place. MoveSelectedGrips resolves the object
' snap, then walks the selected grip indices. For each one it recovers the entity from a GCHandle
' stored on its grip, moves that grip's point, recomputes the dependent geometry and writes an
' undo entry under one shared sequence number. After all grips it refreshes the selection state,
' grip points, drawing list and view, then empties the selected-grip list, so grips must be
' reselected before the next call does anything. Option Compare Text makes string comparisons in
' this file case-insensitive.
Option Compare Text

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ObjLib
Imports System.Math
Imports Tao.OpenGl

Namespace App
Partial Module GripMover
    ''' <summary>
    ''' Entity members are reached by late binding on Object, so a missing member shows up only at
    ''' run time and lands in the per-grip catch.
    ''' </summary>
    Public Sub MoveSelectedGrips(ByVal mousex As Integer, ByVal mousey As Integer, ByVal cursorPosition As Vector)
        ' An exception while editing one grip is traced and ends that grip's edit; the remaining
        ' grips and the refresh steps still run.
        Try
            Dim oldDrawingMode As Integer = RibbonSetup.MainForm.DrawingMode
            ' DrawingMode is 100 only while the snap point is looked up; the snap result is stored
            ' in OsnapNoktaVar, while the edits below use cursorPosition.
            RibbonSetup.MainForm.DrawingMode = 100
            RibbonSetup.MainForm.OsnapNoktaVar = SnapEngine.ResolveSnapPoint(mousex, mousey, cursorPosition, RibbonSetup.MainForm.OsnapType, cursorPosition)
            RibbonSetup.MainForm.DrawingMode = 0


            ' One increment per call, so every undo entry written during this drag carries the
            ' same SiraNo.
            RibbonSetup.MainForm.UndoClass.SiraNo += 1
            For i As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1
                Try
                ' A selected index past the end of SecimGrips stops the whole loop, and the
                ' selected grips after it are not processed.
                If RibbonSetup.MainForm.SelectedGlListNo(i) > RibbonSetup.MainForm.SecimGrips.Count - 1 Then
                    Exit For
                End If
                ' The grip's Nesne holds a GCHandle converted to IntPtr, and Target gives back the
                ' entity. The handle is only read here, never freed.
                Dim pntr As GCHandle = GCHandle.FromIntPtr(CType(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)).Nesne, IntPtr))
                Dim nesne As Object = pntr.Target
                Dim layer As Layers = RibbonSetup.MainForm.ActivePages(RibbonSetup.MainForm.ActiveTab.ToString).LayerCollection(nesne.Layer)

                Dim gripno As Integer = CInt(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)).GripNo)

                ' Types of 0 or below are skipped. Any type with no branch below is still marked
                ' selected and regenerated after the Select.
                If nesne.Type > 0 Then
                    Select Case nesne.Type
                        Case EntityType.ARC

                            With nesne
                                ' undoGrip and undoDelta hold back the end-grip undo entry until
                                ' after the endpoint swap below, so the entry names whichever slot
                                ' ends up holding the moved point.
                                Dim undoGrip As Integer = 0
                                Dim undoDelta As Vector = Nothing
                                Select Case gripno
                                    Case 1
                                        ' ardışık islem yapmak için
                                        undoGrip = 1
                                        undoDelta = cursorPosition - CType(.startposition, Vector)
                                        ' Assigned after the delta is taken, so the stored delta is
                                        ' measured from the old start point.
                                        .startposition = cursorPosition
                                    Case 2
                                        ' ardışık islem yapmak için
                                        undoGrip = 2
                                        undoDelta = cursorPosition - CType(.endposition, Vector)
                                        .endposition = cursorPosition
                                    Case 3

                                        Dim oldMidposition As Object = .midposition
                                        Dim direction As Object = (.endposition - .startposition).norm
                                        Dim normalizeStartMid As Vector
                                        ' Unit vector perpendicular to the chord in the XY plane,
                                        ' obtained by crossing the chord direction with the Z
                                        ' axis.
                                        normalizeStartMid = normalizeStartMid.crossProduct(CType(direction, Vector), New Vector(0, 0, 1)).norm
                                        Dim newstartstartnormal As New Vector
                                        Dim paralel2 As Boolean

                                        ' Intersecting the chord's line with a 200-unit line
                                        ' through the cursor along that perpendicular gives the
                                        ' foot of the perpendicular from the cursor. For example,
                                        ' chord (0,0,0)-(10,0,0) and cursor (3,4,0) give a foot of
                                        ' (3,0,0). The parallel flag is not checked.
                                        GeometryHelpers.intersection_line_line_no_bbox(CType(.startposition, Vector), CType(.endposition, Vector), cursorPosition + (normalizeStartMid * 100), cursorPosition - (normalizeStartMid * 100), newstartstartnormal, paralel2)

                                        ' The cursor's distance from the chord (norm2 of cursor
                                        ' minus foot) becomes the radius, and the midpoint goes
                                        ' that far from the chord midpoint, on the cursor's side.
                                        .radius = (cursorPosition - newstartstartnormal).norm2()
                                        normalizeStartMid = (cursorPosition - newstartstartnormal).norm
                                        .midposition = ((.endposition + .startposition) / 2) + (normalizeStartMid * .radius)
                                        ' Grip 3's undo entry is written here, before the axis
                                        ' choice below moves the midpoint again.
                                        RibbonSetup.MainForm.UndoClass.Ekle(nesne, 3, .midposition - oldMidposition, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                End Select
                                If gripno = 3 Then
                                    ' Axis choice for a middle-grip drag: if the cursor X is
                                    ' beyond both ends' Ih values, sweepangle becomes 90; if the
                                    ' cursor Y is beyond both ends' HO values, it becomes 0. The Y
                                    ' tests run last, so they win when both hold, and a cursor
                                    ' inside both ranges leaves sweepangle unchanged.
                                    If cursorPosition.X < .startposition.Ih And cursorPosition.X < .endposition.Ih Then .sweepangle = 90
                                    If cursorPosition.X > .startposition.Ih And cursorPosition.X > .endposition.Ih Then .sweepangle = 90
                                    If cursorPosition.Y < .startposition.HO And cursorPosition.Y < .endposition.HO Then .sweepangle = 0
                                    If cursorPosition.Y > .startposition.HO And cursorPosition.Y > .endposition.HO Then .sweepangle = 0

                                End If
                                ' The endpoints are kept ordered along the arc's axis: ascending
                                ' HO when sweepangle is 90, ascending Ih otherwise. A swap maps
                                ' grip 1 to 2 and 2 to 1 through 3 - undoGrip, so dragging the
                                ' start past the end records the move against grip 2.
                                If .sweepangle = 90 Then

                                    If .startposition.HO > .endposition.HO Then
                                        Dim tempp As Vector = .startposition
                                        .startposition = .endposition
                                        .endposition = tempp
                                        If undoGrip > 0 Then undoGrip = 3 - undoGrip
                                    End If
                                ElseIf .startposition.Ih > .endposition.Ih Then
                                    Dim tempp As Vector = .startposition
                                    .startposition = .endposition
                                    .endposition = tempp
                                    If undoGrip > 0 Then undoGrip = 3 - undoGrip
                                End If
                                If undoGrip > 0 Then
                                    RibbonSetup.MainForm.UndoClass.Ekle(nesne, undoGrip, undoDelta, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                End If
                                If gripno = 3 Then
                                    If .sweepangle = 0 Then
                                        ' With sweepangle 0 the midpoint sits over the centre of
                                        ' the Ih span at the cursor's Y. The radius is signed
                                        ' here, negative when the cursor Y is below the end
                                        ' point's HO.
                                        .midposition = New Vector(((.startposition.Ih + .endposition.Ih) / 2), cursorPosition.Y, cursorPosition.Z)
                                        .radius = cursorPosition.Y - .endposition.HO
                                    Else

                                        ' With sweepangle 90 the same rule applies across the HO
                                        ' span, using the cursor's X, with radius signed against
                                        ' the end point's Ih.
                                        .midposition = New Vector(cursorPosition.X, ((.startposition.HO + .endposition.HO) / 2), cursorPosition.Z)
                                        .radius = cursorPosition.X - .endposition.Ih
                                    End If
                                End If
                                ' Grips 1 and 2 change only the endpoints (and maybe their order);
                                ' radius and midposition are left as they were before this
                                ' rebuild.
                                .dimdataUpdate()
                                .Move()
                                .regen()


                            End With

                        Case EntityType.POLYLINE
                            With nesne
                                Dim direction As Object = (.endposition - .startposition).norm
                                Dim normalizeStartMid As Vector
                                normalizeStartMid = normalizeStartMid.crossProduct(CType(direction, Vector), New Vector(0, 0, 1)).norm
                                Dim firstPosition As Vector = ((.endposition + .startposition) / 2) + (normalizeStartMid * .radius)
                                Dim firstORlast As Integer = 1
                                ' firstORlast records which side of the chord the current midpoint
                                ' lies on. It is -1 when the midpoint is nearer to chord-midpoint
                                ' minus perpendicular times radius than to the plus point. For
                                ' example, a midpoint exactly at the minus point gives norm2 0
                                ' against the distance to the plus point, so -1.
                                If (((.endposition + .startposition) / 2) - (normalizeStartMid * .radius) - CType(.midposition, Vector)).norm2() < (firstPosition - CType(.midposition, Vector)).norm2() Then firstORlast = -1

                                Select Case gripno
                                    Case 1
                                        ' End grips keep the radius and the bulge side. The undo
                                        ' delta is taken before the move, then the perpendicular
                                        ' is recomputed for the new chord and the midpoint is set
                                        ' radius away from the new chord midpoint on the same
                                        ' side.
                                        RibbonSetup.MainForm.UndoClass.Ekle(nesne, 1, cursorPosition - CType(.startposition, Vector), UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        .startposition = cursorPosition
                                        direction = (.endposition - .startposition).norm
                                        normalizeStartMid = normalizeStartMid.crossProduct(CType(direction, Vector), New Vector(0, 0, 1)).norm
                                        .midposition = ((.endposition + .startposition) / 2) + ((firstORlast * normalizeStartMid) * .radius)
                                    Case 2
                                        RibbonSetup.MainForm.UndoClass.Ekle(nesne, 2, cursorPosition - CType(.endposition, Vector), UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        .endposition = cursorPosition
                                        direction = (.endposition - .startposition).norm
                                        normalizeStartMid = normalizeStartMid.crossProduct(CType(direction, Vector), New Vector(0, 0, 1)).norm
                                        .midposition = ((.endposition + .startposition) / 2) + ((firstORlast * normalizeStartMid) * .radius)
                                    Case 3
                                        Dim oldMidposition As Object = .midposition
                                        Dim newstartstartnormal As New Vector
                                        Dim paralel2 As Boolean
                                        ' Same perpendicular-foot construction as the arc's middle
                                        ' grip, but without the axis snapping, so the bulge
                                        ' follows the cursor to either side of the chord.
                                        GeometryHelpers.intersection_line_line_no_bbox(CType(.startposition, Vector), CType(.endposition, Vector), cursorPosition + (normalizeStartMid * 100), cursorPosition - (normalizeStartMid * 100), newstartstartnormal, paralel2)
                                        .radius = (cursorPosition - newstartstartnormal).norm2()
                                        normalizeStartMid = (cursorPosition - newstartstartnormal).norm
                                        .midposition = ((.endposition + .startposition) / 2) + (normalizeStartMid * .radius)
                                        RibbonSetup.MainForm.UndoClass.Ekle(nesne, 3, .midposition - oldMidposition, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                End Select

                                .dimdataUpdate()
                                .Move()
                                .regen()

                            End With


                        Case EntityType.DIMENTION_RADIUS
                            With CType(nesne, DimentionRadius)
                                Dim oldMPoint As Vector = .midTextPoint

                                ' Whatever grip is dragged, the text point is then projected onto
                                ' the ray from firstreferencepoint towards secondreferencepoint,
                                ' keeping its distance from the first point. For example, first
                                ' (0,0,0), second (10,0,0) and grip 3 at cursor (3,4,0) give
                                ' Lenght 5 and a text point of (5,0,0).
                                If gripno = 3 Then .midTextPoint = cursorPosition

                                Dim lenght = (.midTextPoint - .firstreferencepoint).Lenght
                                Dim NormalX As Vector = (.secondreferencepoint - .firstreferencepoint).norm
                                .midTextPoint = .firstreferencepoint + (lenght * NormalX)
                                .DimDataUpdate()
                                .Move(0, 0, 0)
                                .BBoxupdate()
                                .regen()
                                ' The delta is measured after projection, so it is the text
                                ' point's net move. It is zero for other grips when the point
                                ' already lay on the ray.
                                RibbonSetup.MainForm.UndoClass.Ekle(nesne, 3, .midTextPoint - oldMPoint, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End With

                        Case EntityType.DIMENTION_DIAMETER
                            With CType(nesne, DimentionDiameter)
                                Dim oldMPoint As Vector = .midTextPoint
                                If gripno = 3 Then .midTextPoint = cursorPosition
                                ' Same projection as the radius dimension, with the distance taken
                                ' from norm2.
                                Dim lenght = (.midTextPoint - .firstreferencepoint).norm2
                                Dim NormalX = (.secondreferencepoint - .firstreferencepoint).norm
                                .midTextPoint = .firstreferencepoint + (lenght * NormalX)
                                .DimDataUpdate()
                                .Move(0, 0, 0)
                                .BBoxupdate()
                                .regen()
                                RibbonSetup.MainForm.UndoClass.Ekle(nesne, 3, .midTextPoint - oldMPoint, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End With

                        Case EntityType.DIMENTION_ANGULAR
                            With CType(nesne, DimentionAngular)
                                Dim oldMPoint As Vector = .midTextPoint
                                ' The angular text point is not projected: grip 3 moves it freely
                                ' and sets offset from its norm2 distance to firstreferencepoint.
                                ' Other grips still write an undo entry, with a zero delta.
                                If gripno = 3 Then
                                    .midTextPoint = cursorPosition
                                    .offset = (.midTextPoint - .firstreferencepoint).norm2
                                End If
                                .DimDataUpdate()
                                .Move(0, 0, 0)
                                .BBoxupdate()
                                .regen()
                                RibbonSetup.MainForm.UndoClass.Ekle(nesne, 3, .midTextPoint - oldMPoint, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End With

                        Case EntityType.Leader
                            Dim leaderEntity As Leader = CType(nesne, Leader)
                            With leaderEntity
                                For k As Integer = 0 To .points.Count - 1
                                    ' Grip numbers map 1-based onto points. A grip number outside
                                    ' 1..Count moves nothing, but the leader is still refreshed.
                                    If k = gripno - 1 Then
                                        RibbonSetup.MainForm.UndoClass.Ekle(leaderEntity, k, cursorPosition - .points(k).Location, UndoRedoEvent.Grip, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        .points(k).Location = cursorPosition
                                    End If
                                Next
                                .BBoxupdate()
                                .DimDataUpdate()
                                .regen()
                            End With


                    End Select

                    ' Every entity that reaches this point is marked selected and regenerated,
                    ' including types with no edit branch above.
                    nesne.selected = True
                    nesne.regen()

                End If
                Catch ex As Exception
                    System.Diagnostics.Trace.WriteLine(ex.ToString())
                End Try


            Next
            Try
                ' A nonzero setting drops the whole selection after the edit. Otherwise the
                ' selection is redrawn and CadPolylinePoints is reset to a one-element array.
                ' Failures in either path are ignored.
                If RibbonSetup.GlobalSettings.Selection_Modes_UnselectEntityAfterEdit <> 0 Then

                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    RibbonSetup.MainForm.secimiptal()
                Else
                    Call SceneRenderer.DrawSelection()
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                End If
            Catch ex As Exception

            End Try

            ' The refresh runs once, after all grips. Clearing SelectedGlListNo last means a
            ' repeated call without reselecting grips edits nothing.
            UpdateGripPoints()
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
            RibbonSetup.MainForm.SelectedGlListNo.Clear()
        Catch ex As Exception


        End Try


    End Sub
End Module

End Namespace
