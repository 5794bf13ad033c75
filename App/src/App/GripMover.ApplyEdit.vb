' Finishes a grip drag: it snaps the point, edits the entity behind each selected grip, then
' refreshes grips, selection and view. For each index in SelectedGlListNo it turns the grip's
' handle back into an object and dispatches on nesneSM to a per-type edit. Every undo entry it
' records carries the one SiraNo value raised at the start. State is shared through
' RibbonSetup.MainForm: DrawingMode, SecimGrips, SelectedGlListNo and UndoClass. A failure while
' editing one grip is traced and ends only that grip's edit; a failure outside the inner handlers
' ends the whole call silently. SelectedGlListNo is cleared only as the last step, after
' MoveSelectedGrips and the redraw calls have run.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ObjLib.GeometryHelpers
Imports System.Math
Imports App.Resources
Namespace App
Partial Module GripMover

    ''' <summary>
    ''' Applies a grip drag to every selected grip's entity. p is the target point in drawing
    ''' coordinates. An exception while editing one grip is traced and ends that grip's edit;
    ''' the remaining grips and the refresh steps still run.
    ''' </summary>
    Public Sub ApplyGripEdit(ByVal X As Integer, ByVal y As Integer, ByVal p As ObjLib.Vector)
        ' Outer handler. An exception in the snap setup, the grip move or the refresh calls,
        ' outside the per-grip and selection handlers, stops the method with no trace. Every step
        ' after the failing one is skipped, including the final clear of SelectedGlListNo.
        Try
            ' The mode in force before this call is kept because it later picks the edit style for
            ' Case 1 entities. DrawingMode itself is set to 100 for the snap and then to 0, and
            ' this method does not set it back to the saved value.
            Dim oldcizimmode As Integer
            oldcizimmode = RibbonSetup.MainForm.DrawingMode
            RibbonSetup.MainForm.DrawingMode = 100

            ' ResolveSnapPoint receives X, y, the OsnapType and p, with p passed twice, and its
            ' result goes into OsnapNoktaVar. Every edit below reads p after this call, so the
            ' snap has to run before the loop.
            RibbonSetup.MainForm.OsnapNoktaVar = SnapEngine.ResolveSnapPoint(X, y, p, RibbonSetup.MainForm.OsnapType, p)
            RibbonSetup.MainForm.DrawingMode = 0
            ' The prompt text is built from cached string-table entries; the middle part passes
            ' through GetStr before concatenation.
            CadCommandHelper.SetCommandLineText(StringTable.CachedString143(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString144()) & StringTable.CachedString145())
            CadCommandHelper.ShowCommandTooltips()
            ' Raised once per call, before any edit, so every Ekle call made during this drag
            ' passes the same SiraNo value.
            RibbonSetup.MainForm.UndoClass.SiraNo += 1
            ' K walks positions in SelectedGlListNo. Each item there is an index into SecimGrips,
            ' not an entity index.
            For K As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1 Step 1
                ' Per-grip handler: anything thrown from here to the end of this grip's edit is
                ' traced, and the loop then continues with the next K.
                Try
                ' An out-of-range index stops the whole loop, not just this grip. With
                ' SecimGrips.Count = 5, a stored index of 5 gives 5 > 4, and no later selected
                ' grip is edited either.
                If RibbonSetup.MainForm.SelectedGlListNo.Item(K) > RibbonSetup.MainForm.SecimGrips.Count - 1 Then Exit For
                ' GetHandle's value is converted to IntPtr and rebuilt as a GCHandle, whose Target
                ' is the entity. GCHandle.FromIntPtr throws on IntPtr.Zero, and the per-grip
                ' handler catches that.
                Dim olusturulanptr As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(CType(RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).GetHandle, IntPtr))
                ' Held as Object. With Option Strict Off, members such as nesneSM, Center or regen
                ' are bound at run time, so a member the entity lacks throws
                ' MissingMemberException, which again ends only this grip's edit.
                Dim CizimTemp As Object = olusturulanptr.Target
                Dim layer3 As ObjLib.Layers = RibbonSetup.MainForm.ActivePages.Item(RibbonSetup.MainForm.ActiveTab.ToString()).LayerCollection.Item(CizimTemp.LayerName)
                ' deneme is the grip's number within its entity. Every case below reads it to
                ' decide which handle was dragged, and several cases treat 0 as the whole-entity
                ' move grip.
                Dim deneme As Integer = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).GripNo

                ' Entities with nesneSM of zero or below are skipped completely: they are neither
                ' edited nor flagged Modified.
                If CizimTemp.nesneSM > 0 Then
                    ' Numeric Case labels are compared against nesneSM as they stand; the named
                    ' labels come from ObjLib.EntityType.
                    Select Case CizimTemp.nesneSM
                        ' Case 1 entities are handled as ObjLib.Line. Neither branch below adds an
                        ' undo entry.
                        Case 1
                            ' When the mode saved before this call was 1500123, grips 1 and 2 only
                            ' change the line's length along its own direction. Otherwise the drag
                            ' is passed to SetGripPointTo with a zero vector and p.
                            If oldcizimmode = 1500123 Then

                                Dim ldr As ObjLib.Line = CizimTemp
                                Dim startX As ObjLib.Vector = ldr.StartPt
                                Dim endX As ObjLib.Vector = ldr.EndPt
                                ' Distances from p to each end. Each grip case compares the
                                ' distance to the opposite end with the line length to choose
                                ' between lengthening and shortening.
                                Dim startlenght As Double = (p - startX).Lenght
                                Dim endlenght As Double = (p - endX).Lenght
                                Dim vec1 As ObjLib.Vector
                                Select Case deneme
                                    ' Grip 1 moves StartPt along the line. vec1 first points from
                                    ' end to start and flips when p is nearer the end than the
                                    ' line is long. With start (0,0) and end (10,0), p = (-3,2) is
                                    ' 13.15 from the end, so start becomes (-3.61,0). p = (3,1) is
                                    ' 7.07 from the end, so vec1 flips to (1,0) and start becomes
                                    ' (3.16,0).
                                    Case 1
                                        vec1 = (startX - endX).norm
                                        If endlenght < (endX - startX).Lenght Then vec1 *= -1
                                        ldr.StartPt = startX + (p - startX).Lenght * vec1
                                        ldr.BBoxupdate()
                                        ldr.regen()
                                    ' Grip 2 mirrors grip 1 for EndPt. The direction runs from
                                    ' start to end and is reversed when p is nearer the start than
                                    ' the line length. The new end sits |p - endX| from the old
                                    ' end.
                                    Case 2
                                        vec1 = (endX - startX).norm
                                        If startlenght < (endX - startX).Lenght Then vec1 *= -1
                                        ldr.EndPt = endX + (p - endX).Lenght * vec1
                                        ldr.BBoxupdate()
                                        ldr.regen()
                                    ' Any other grip number leaves the line unchanged in this
                                    ' mode.
                                    Case Else

                                End Select
                            Else
                                ' The zero vector goes in as the second argument and the snapped p
                                ' as the third.
                                CizimTemp.SetGripPointTo(deneme, New ObjLib.Vector(0.0#, 0.0#, 0.0#), p)
                            End If

                        ' Cases 41 and 42 share code. Both keep a Center and a radiusnoktasi point
                        ' and differ only in the undo event chosen for grip 1.
                        Case 41, 42
                            Select Case deneme
                                ' Grip 0 shifts Center and radiusnoktasi by the same offset, so
                                ' their distance is kept. With Center (1,1), radiusnoktasi (4,1)
                                ' and p (2,3), the offset is (1,2) and the new points are (2,3)
                                ' and (5,3). The MOVEEND undo entry is recorded after the change.
                                Case 0
                                    Dim movevecx As Double = p.X - CizimTemp.Center.X
                                    Dim movevecy As Double = p.Y - CizimTemp.Center.Y
                                    Dim movevecz As Double = p.Z - CizimTemp.Center.Z
                                    ' newcen works out to p itself. Building it from the offsets
                                    ' keeps it in step with newrad.
                                    Dim newcen As ObjLib.Vector = New ObjLib.Vector(CizimTemp.Center.X + movevecx, CizimTemp.Center.Y + movevecy, CizimTemp.Center.Z + movevecz)
                                    Dim newrad As ObjLib.Vector = New ObjLib.Vector(CizimTemp.radiusnoktasi.X + movevecx, CizimTemp.radiusnoktasi.Y + movevecy, CizimTemp.radiusnoktasi.Z + movevecz)
                                    CizimTemp.Center = newcen
                                    CizimTemp.radiusnoktasi = newrad
                                    ' MoveEnd gets zero offsets because the fields were already
                                    ' set directly. The MoveEnd, BBoxupdate, regen sequence is the
                                    ' same one the other cases use after direct edits.
                                    CizimTemp.MoveEnd(0, 0, 0)
                                    CizimTemp.BBoxupdate()
                                    CizimTemp.regen()
                                    RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                                ' Grip 1 moves only radiusnoktasi to p. The offset from its old
                                ' position is computed and logged before the assignment.
                                Case 1
                                    Dim movevecx As Double = p.X - CizimTemp.radiusnoktasi.X
                                    Dim movevecy As Double = p.Y - CizimTemp.radiusnoktasi.Y
                                    Dim movevecz As Double = p.Z - CizimTemp.radiusnoktasi.Z
                                    ' The undo event depends on nesneSM: UDaireYaricap for 41,
                                    ' UArkYaricap for 42.
                                    Select Case CizimTemp.nesneSM
                                        Case 41
                                            RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.UDaireYaricap, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Case 42
                                            RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.UArkYaricap, RibbonSetup.MainForm.UndoClass.SiraNo)
                                    End Select
                                    CizimTemp.radiusnoktasi = p
                                    CizimTemp.MoveEnd(0, 0, 0)
                                    CizimTemp.BBoxupdate()
                                    CizimTemp.regen()
                            End Select

                        ' Case 2: the offset for the undo entry is measured from PosX/PosY/PosZ,
                        ' but only CenterX and CenterY are set from p. No Z value is written here.
                        Case 2
                            Dim movevecx As Double = p.X - CizimTemp.PosX
                            Dim movevecy As Double = p.Y - CizimTemp.PosY
                            Dim movevecz As Double = p.Z - CizimTemp.PosZ
                            CizimTemp.CenterX = p.X
                            CizimTemp.CenterY = p.Y
                            CizimTemp.MoveEnd(0, 0, 0)
                            CizimTemp.BBoxupdate()
                            CizimTemp.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)

                        ' One branch handles all five polyline kinds. isCable chooses between
                        ' general vertex editing and a fixed three-grip layout.
                        Case ObjLib.EntityType.Polyline, ObjLib.EntityType.ProjePolyline, ObjLib.EntityType.LwPolyline, ObjLib.EntityType.KabloPolyline, ObjLib.EntityType.EnhHat
                            Dim isCable As Boolean = False
                            ' Only an EnhHat whose TransmissionType is Kablo counts as cable; the
                            ' other four kinds never do.
                            If CizimTemp.nesneSM = ObjLib.EntityType.EnhHat AndAlso CizimTemp.TransmissionType = ObjLib.TransmissionType.Kablo Then
                                isCable = True
                            End If
                            Dim PL As ObjLib.PolyLineObj = CType(CizimTemp, ObjLib.PolyLineObj)
                            ' The offset is taken from the grip's stored Location, not from a
                            ' vertex. It is reused for the undo entries and for MoveLabels below.
                            Dim movevecx As Double = p.X - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.X
                            Dim movevecy As Double = p.Y - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Y
                            Dim movevecz As Double = p.Z - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Z
                            ' The same grip read as SecimInfo supplies Type, GripNo and Gripno2,
                            ' which separate vertex grips from segment grips.
                            Dim secim As ObjLib.SecimInfo = CType(RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)), ObjLib.SecimInfo)
                            ' Both endpoints are read before any vertex changes. The relinking
                            ' code later searches for blocks around them as the polyline's old
                            ' ends.
                            Dim firstPoint As ObjLib.Vector = PL.Points(0).Location
                            Dim lastPoint As ObjLib.Vector = PL.Points(PL.Points.Count - 1).Location
                            If Not isCable Then
                                ' Type 0 is a vertex grip: grip number deneme maps to vertex
                                ' deneme - 1, and only X and Y are set from p. Grip 3 therefore
                                ' moves Points(2).
                                If secim.Type = 0 Then
                                    PL.Points(deneme - 1).Location.X = p.X
                                    PL.Points(deneme - 1).Location.Y = p.Y
                                ElseIf PL.Points(deneme).Bulge = 0 Then
                                    Dim moveVec As ObjLib.Vector = p - (PL.Points(secim.GripNo).Location + PL.Points(secim.Gripno2).Location) / 2
                                    PL.Points(secim.GripNo).Location.X += moveVec.X
                                    PL.Points(secim.GripNo).Location.Y += moveVec.Y
                                    PL.Points(secim.Gripno2).Location.X += moveVec.X
                                    PL.Points(secim.Gripno2).Location.Y += moveVec.Y
                                Else
                                    Dim arcTmp As New ObjLib.Arc
                                    arcTmp.FindCircleFrom3p(_polyLineObj.Points(secim.GripNo).Location, p, _polyLineObj.Points(secim.Gripno2).Location)
                                    Dim startAng As Double = arcTmp._StartAngle
                                    Dim endAng As Double = arcTmp._EndAngle
                                    ' midPt lies on the fitted arc at the average of its start and
                                    ' end angles.
                                    Dim midPt As ObjLib.Vector = arcTmp.Center + New ObjLib.Vector(arcTmp._Radius * Math.Cos((startAng + endAng) / 2), arcTmp._Radius * Math.Sin((startAng + endAng) / 2), 0.0#)
                                    Dim chordMid As ObjLib.Vector = (PL.Points(secim.GripNo).Location + PL.Points(secim.Gripno2).Location) / 2
                                    Dim halfChord As Double = (PL.Points(secim.GripNo).Location - PL.Points(secim.Gripno2).Location).Lenght / 2
                                    ' Bulge magnitude = sagitta / halfChord. With ends (0,0) and
                                    ' (4,0) and midPt (2,1), halfChord is 2, sagitta is 1, and
                                    ' |Bulge| is 0.5.
                                    Dim sagitta As Double = (midPt - chordMid).Lenght
                                    Dim vecEnd As ObjLib.Vector = PL.Points(secim.Gripno2).Location - midPt
                                    Dim vecStart As ObjLib.Vector = PL.Points(secim.GripNo).Location - midPt
                                    Dim cross As ObjLib.Vector
                                    ' The Z of crossProduct(vecEnd, vecStart), both measured from
                                    ' midPt, sets the sign written to Bulge: positive Z gives a
                                    ' positive bulge.
                                    cross = cross.crossProduct(vecEnd, vecStart)
                                    If cross.Z > 0 Then
                                        ' The bulge is stored on Points(deneme).
                                        PL.Points(deneme).Bulge = sagitta / halfChord
                                    Else
                                        PL.Points(deneme).Bulge = -sagitta / halfChord
                                    End If
                                End If
                                ' Only polylines that are both closed and filled are
                                ' retriangulated after their vertices change.
                                If PL._Closed And PL._Filled Then
                                    PL.TriangulateAyarla()
                                End If
                                ' For TypeAlt 756 with a planlamaobj present, the edited polyline
                                ' goes to UpdatePolyline. With AutoConnect on, the code then
                                ' relinks blocks found at the polyline's old and new ends.
                                If PL.TypeAlt = 756 AndAlso AlnoRen.MainForm.planlamaobj IsNot Nothing Then
                                    AlnoRen.MainForm.planlamaobj.UpdatePolyline(CizimTemp)
                                    If AlnoRen.MainForm.planlamaobj IsNot Nothing AndAlso AlnoRen.MainForm.planlamaobj.AutoConnect AndAlso PL.TypeAlt = 756 Then
                                        ' The new ends are read after the edit. New and old ends
                                        ' are both made single-precision PointF values for
                                        ' BOundingBox.Contains.
                                        Dim newLast As ObjLib.Vector = PL.Points(PL.Points.Count - 1).Location
                                        Dim newLastPt As New PointF(CSng(newLast.X), CSng(newLast.Y))
                                        Dim newFirst As ObjLib.Vector = PL.Points(0).Location
                                        Dim newFirstPt As New PointF(CSng(newFirst.X), CSng(newFirst.Y))
                                        Dim oldFirstPt As New PointF(CSng(firstPoint.X), CSng(firstPoint.Y))
                                        Dim oldLastPt As New PointF(CSng(lastPoint.X), CSng(lastPoint.Y))

                                        ' Four scans follow. Each goes over visible, unfrozen
                                        ' layers of ActiveDoc1.activePage, looks only at Type 9
                                        ' entities with TypeAlt 761, and takes the first match. A
                                        ' block matches when its bounding box contains the point
                                        ' and its origin, with Z set to 0, lies closer than half
                                        ' the box width. With width 10, an origin 4 away is
                                        ' accepted and one 6 away is rejected.
                                        Dim oldEndBlock As ObjLib.BlockInsert = Nothing
                                        For Each lyr As ObjLib.Layers In ObjLib.GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                                            If lyr.IsVisible And Not lyr.isFrozen Then
                                                For Each entPtr As IntPtr In lyr.CollectionEntities
                                                    ' Entities are stored as IntPtr values and turned
                                                    ' back into objects through GCHandle, just as the
                                                    ' grips are.
                                                    Dim entHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
                                                    Dim ent As ObjLib.Entity = CType(entHandle.Target, ObjLib.Entity)
                                                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                                                        Dim blkIns As ObjLib.BlockInsert = CType(ent, ObjLib.BlockInsert)
                                                        Dim blkOrigin As ObjLib.Vector = blkIns.Origin
                                                        blkOrigin.Z = 0
                                                        ' Only this scan, for the old end, also requires the
                                                        ' block to carry the GetString1071 attribute key.
                                                        If blkIns.BOundingBox.Contains(oldLastPt) AndAlso (blkOrigin - lastPoint).Lenght < blkIns.BOundingBox.Width / 2 AndAlso blkIns.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                                            oldEndBlock = blkIns
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            ' The inner Exit For leaves only the entity loop; this
                                            ' check ends the layer loop once a block is found.
                                            If oldEndBlock IsNot Nothing Then Exit For
                                        Next

                                        ' Same search around the polyline's old first point,
                                        ' without the attribute requirement.
                                        Dim oldStartBlock As ObjLib.BlockInsert = Nothing
                                        For Each lyr As ObjLib.Layers In ObjLib.GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                                            If lyr.IsVisible And Not lyr.isFrozen Then
                                                For Each entPtr As IntPtr In lyr.CollectionEntities
                                                    Dim entHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
                                                    Dim ent As ObjLib.Entity = CType(entHandle.Target, ObjLib.Entity)
                                                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                                                        Dim blkIns As ObjLib.BlockInsert = CType(ent, ObjLib.BlockInsert)
                                                        Dim blkOrigin As ObjLib.Vector = blkIns.Origin
                                                        blkOrigin.Z = 0
                                                        If blkIns.BOundingBox.Contains(oldFirstPt) AndAlso (blkOrigin - firstPoint).Lenght < blkIns.BOundingBox.Width / 2 Then
                                                            oldStartBlock = blkIns
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If oldStartBlock IsNot Nothing Then Exit For
                                        Next

                                        ' Same search around the new last point.
                                        Dim newEndBlock As ObjLib.BlockInsert = Nothing
                                        For Each lyr As ObjLib.Layers In ObjLib.GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                                            If lyr.IsVisible And Not lyr.isFrozen Then
                                                For Each entPtr As IntPtr In lyr.CollectionEntities
                                                    Dim entHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
                                                    Dim ent As ObjLib.Entity = CType(entHandle.Target, ObjLib.Entity)
                                                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                                                        Dim blkIns As ObjLib.BlockInsert = CType(ent, ObjLib.BlockInsert)
                                                        Dim blkOrigin As ObjLib.Vector = blkIns.Origin
                                                        blkOrigin.Z = 0
                                                        If blkIns.BOundingBox.Contains(newLastPt) AndAlso (blkOrigin - newLast).Lenght < blkIns.BOundingBox.Width / 2 Then
                                                            newEndBlock = blkIns
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If newEndBlock IsNot Nothing Then Exit For
                                        Next

                                        ' Same search around the new first point. Its result
                                        ' decides the branch that follows.
                                        Dim newStartBlock As ObjLib.BlockInsert = Nothing
                                        For Each lyr As ObjLib.Layers In ObjLib.GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                                            If lyr.IsVisible And Not lyr.isFrozen Then
                                                For Each entPtr As IntPtr In lyr.CollectionEntities
                                                    Dim entHandle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
                                                    Dim ent As ObjLib.Entity = CType(entHandle.Target, ObjLib.Entity)
                                                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                                                        Dim blkIns As ObjLib.BlockInsert = CType(ent, ObjLib.BlockInsert)
                                                        Dim blkOrigin As ObjLib.Vector = blkIns.Origin
                                                        blkOrigin.Z = 0
                                                        If blkIns.BOundingBox.Contains(newFirstPt) AndAlso (blkOrigin - newFirst).Lenght < blkIns.BOundingBox.Width / 2 Then
                                                            newStartBlock = blkIns
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If
                                            If newStartBlock IsNot Nothing Then Exit For
                                        Next

                                        ' When the new start lands on no block, the block found at
                                        ' the old end, if any, has its GetString1071 attribute
                                        ' reset to 0. If the attribute is missing, it is created
                                        ' with value 0.
                                        If newStartBlock Is Nothing Then
                                            Dim blk As ObjLib.BlockInsert = oldEndBlock
                                            If blk IsNot Nothing Then
                                                If Not blk.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                                    Dim attr As New ObjLib.AttributeStructureShort
                                                    attr.Name = StringTable.GetString1071()
                                                    attr.DefaultValue = 0
                                                    blk.Attributes.Add(StringTable.GetString1071(), attr)
                                                    blk.regen()
                                                Else
                                                    ' The old value is read before the reset because it
                                                    ' is needed below to find the linked block.
                                                    Dim attr As ObjLib.AttributeStructureShort = blk.Attributes(StringTable.GetString1071())
                                                    Dim oldValue As String = attr.DefaultValue
                                                    attr.DefaultValue = 0
                                                    blk.Attributes(StringTable.GetString1071()) = attr
                                                    blk.regen()
                                                    ' CDbl throws on non-numeric text. The per-grip Catch
                                                    ' then traces it and ends this grip's edit; the
                                                    ' other grips and the view refresh still run.
                                                    If CDbl(oldValue) <> 0 Then
                                                        ' A non-zero old value is looked up with
                                                        ' FindBlockWithValue. A block found this way
                                                        ' replaces blk and both old-block variables, and
                                                        ' ClearMatchingAttributeValues then runs with the
                                                        ' old value.
                                                        Dim linked As ObjLib.BlockInsert = FindBlockWithValue(oldValue)
                                                        If linked IsNot Nothing Then
                                                            blk = linked
                                                            oldStartBlock = blk
                                                            oldEndBlock = blk
                                                            ClearMatchingAttributeValues(oldValue)
                                                        End If
                                                    End If
                                                End If
                                                ' Runs whenever an old end block existed, with
                                                ' whatever the two old-block variables hold at this
                                                ' point; oldStartBlock may still be Nothing.
                                                DrawingCommands.SyncBlockAttributes(oldStartBlock, oldEndBlock)
                                            End If
                                        End If

                                        ' When the new end lands on no block, the same reset is
                                        ' applied to oldEndBlock. If the branch above replaced
                                        ' oldEndBlock with a linked block, that block is the one
                                        ' reset here.
                                        If newEndBlock Is Nothing Then
                                            Dim blk2 As ObjLib.BlockInsert = Nothing
                                            If oldEndBlock IsNot Nothing Then
                                                blk2 = oldEndBlock
                                            End If
                                            If blk2 IsNot Nothing Then
                                                If Not blk2.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                                    Dim attr As New ObjLib.AttributeStructureShort
                                                    attr.Name = StringTable.GetString1071()
                                                    attr.DefaultValue = 0
                                                    blk2.Attributes.Add(StringTable.GetString1071(), attr)
                                                    blk2.regen()
                                                Else
                                                    Dim attr As ObjLib.AttributeStructureShort = blk2.Attributes(StringTable.GetString1071())
                                                    Dim oldValue As String = attr.DefaultValue
                                                    attr.DefaultValue = 0
                                                    blk2.Attributes(StringTable.GetString1071()) = attr
                                                    blk2.regen()
                                                    ' Same numeric test as in the branch above; a
                                                    ' non-numeric value ends this grip's edit in the
                                                    ' same way.
                                                    If CDbl(oldValue) <> 0 Then
                                                        Dim linked As ObjLib.BlockInsert = FindBlockWithValue(oldValue)
                                                        If linked IsNot Nothing Then
                                                            blk2 = linked
                                                            ClearMatchingAttributeValues(oldValue)
                                                        End If
                                                    End If
                                                End If
                                                ' Inside this branch newEndBlock is Nothing, so the
                                                ' first call receives Nothing as its second
                                                ' argument. blk2 is then synced with itself on both
                                                ' paths.
                                                If oldStartBlock IsNot Nothing Then
                                                    DrawingCommands.SyncBlockAttributes(oldStartBlock, newEndBlock)
                                                    DrawingCommands.SyncBlockAttributes(blk2, blk2)
                                                Else
                                                    DrawingCommands.SyncBlockAttributes(blk2, blk2)
                                                End If
                                            End If
                                        End If

                                        ' When both new ends sit on blocks and the new start
                                        ' carries the GetString1071 key, that value is used to
                                        ' find the linked block.
                                        If newStartBlock IsNot Nothing AndAlso newEndBlock IsNot Nothing AndAlso newStartBlock.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                            Dim value As String = newStartBlock.Attributes(StringTable.GetString1071()).DefaultValue
                                            Dim linked As ObjLib.BlockInsert = FindBlockWithValue(value)
                                            ' If no linked block is found and the new start
                                            ' block's name contains CachedString353, that block
                                            ' itself is taken. The value is then read from its
                                            ' GetString868 attribute instead.
                                            If linked Is Nothing AndAlso newStartBlock.blok1.Name.Contains(StringTable.CachedString353()) Then
                                                linked = newStartBlock
                                                value = newStartBlock.Attributes(StringTable.GetString868()).DefaultValue
                                            End If
                                            If linked IsNot Nothing Then
                                                newEndBlock = linked
                                                ClearMatchingAttributeValues(value)
                                                ' The argument order of SyncBlockAttributes depends
                                                ' on whether the linked block's name contains
                                                ' CachedString353.
                                                If Not newEndBlock.blok1.Name.Contains(StringTable.CachedString353()) Then
                                                    DrawingCommands.SyncBlockAttributes(newEndBlock, newStartBlock)
                                                Else
                                                    DrawingCommands.SyncBlockAttributes(newStartBlock, newEndBlock)
                                                End If
                                            End If
                                            ' Separately from the lookup, a new start block whose
                                            ' name contains GetString1179 gets the clear and a
                                            ' start-to-end sync.
                                            If newStartBlock.blok1.Name.Contains(StringTable.GetString1179()) Then
                                                ClearMatchingAttributeValues(value)
                                                DrawingCommands.SyncBlockAttributes(newStartBlock, newEndBlock)
                                            End If
                                        End If
                                    End If
                                End If
                                ' The undo entry uses index deneme - 1 and the grip offset for
                                ' every non-cable grip type. It is added after all changes and
                                ' relinking.
                                RibbonSetup.MainForm.UndoClass.Ekle(PL, deneme - 1, New ObjLib.Vector(movevecx, movevecy, movevecz), ObjLib.UndoRedoEvent.UPoints, RibbonSetup.MainForm.UndoClass.SiraNo)
                            ElseIf secim.GripNo = 1 Or secim.GripNo = 2 Or secim.GripNo = 4 Then
                                Dim gripIndex As Integer = secim.GripNo - 1
                                ' Grip 4 shifts vertices 0 and 1 together by the grip offset;
                                ' grips 1 and 2 put vertex 0 or 1 on p, X and Y only. The undo
                                ' index is GripNo - 1, so grip 4 records index 3.
                                If secim.GripNo = 4 Then
                                    PL.Points(0).Location.X += movevecx
                                    PL.Points(0).Location.Y += movevecy
                                    PL.Points(1).Location.X += movevecx
                                    PL.Points(1).Location.Y += movevecy
                                Else
                                    Dim moveVec As ObjLib.Vector = p - PL.Points(gripIndex).Location
                                    PL.Points(gripIndex).Location.X += moveVec.X
                                    PL.Points(gripIndex).Location.Y += moveVec.Y
                                End If
                                RibbonSetup.MainForm.UndoClass.Ekle(PL, gripIndex, New ObjLib.Vector(movevecx, movevecy, movevecz), ObjLib.UndoRedoEvent.UPoints, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End If
                            ' Finishing steps for both branches; here regen runs before
                            ' BBoxupdate.
                            PL.MoveEnd(0.0#, 0.0#, 0.0#)
                            PL.regen()
                            PL.BBoxupdate()
                            ' TypeAlt 10 polylines also move their labels by the grip offset in X
                            ' and Y.
                            If PL.TypeAlt = 10 Then
                                CizimTemp.MoveLabels(movevecx, movevecy)
                            End If
                            ' Called after the finishing steps, so UpdatePolyline receives the
                            ' final geometry.
                            If PL.TypeAlt = 756 AndAlso AlnoRen.MainForm.planlamaobj IsNot Nothing Then
                                AlnoRen.MainForm.planlamaobj.UpdatePolyline(PL)
                            End If
                            ' TypeAlt 774 polylines are refreshed through direk_etiket_guncelle.
                            If PL.TypeAlt = 774 Then
                                PL.direk_etiket_guncelle()
                            End If

                        ' MultiLine: grip 0 moves the whole entity by the grip offset via MoveEnd.
                        ' Any other grip sets vertex deneme - 1 to p, Z included. The trailing
                        ' zero-offset MoveEnd runs in both cases.
                        Case 13

                            Dim ML As New ObjLib.MultiLine
                            ML = CType(CizimTemp, ObjLib.MultiLine)
                            Dim movevecx As Double = p.X - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.X
                            Dim movevecy As Double = p.Y - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Y
                            Dim movevecz As Double = p.Z - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Z
                            If deneme = 0 Then
                                ML.MoveEnd(movevecx, movevecy, movevecz)
                                ML.BBoxupdate()
                                ML.regen()
                                RibbonSetup.MainForm.UndoClass.Ekle(ML, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Else
                                ML.Points(deneme - 1).Location = p
                                RibbonSetup.MainForm.UndoClass.Ekle(ML, deneme - 1, New ObjLib.Vector(movevecx, movevecy, movevecz), ObjLib.UndoRedoEvent.UPoints, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End If
                            ML.MoveEnd(0.0#, 0.0#, 0.0#)
                            ML.BBoxupdate()
                            ML.regen()

                        ' Spline: grip 0 shifts every point by the offset in X and Y only, while
                        ' its MOVEEND entry carries the full offset including Z. Other grips set
                        ' vertex deneme - 1 to p.
                        Case 14

                            Dim Spl As New ObjLib.Spline
                            Spl = CType(CizimTemp, ObjLib.Spline)
                            Dim movevecx As Double = p.X - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.X
                            Dim movevecy As Double = p.Y - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Y
                            Dim movevecz As Double = p.Z - RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location.Z
                            If deneme = 0 Then
                                For idx As Integer = 0 To Spl.Points.Count - 1
                                    Spl.Points(idx).Location.X += movevecx
                                    Spl.Points(idx).Location.Y += movevecy
                                Next

                                RibbonSetup.MainForm.UndoClass.Ekle(Spl, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Else
                                Spl.Points(deneme - 1).Location = p
                                RibbonSetup.MainForm.UndoClass.Ekle(Spl, deneme - 1, New ObjLib.Vector(movevecx, movevecy, movevecz), ObjLib.UndoRedoEvent.UPoints, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End If
                            Spl.MoveEnd(0.0#, 0.0#, 0.0#)
                            Spl.BBoxupdate()
                            Spl.regen()

                        Case ObjLib.EntityType.Elips

                            Dim EL As ObjLib.Ellipse
                            EL = CType(CizimTemp, ObjLib.Ellipse)

                            ' chord_length is Ratio times the major axis norm2. Grips 1 and 2 hold
                            ' it fixed while they change the major axis.
                            Dim chord_length As Double = EL.Ratio * EL.m_MajorAxisPt.norm2
                            ' Grip 0 moves the ellipse by the grip offset through MoveEnd and
                            ' records MOVEEND.
                            If deneme = 0 Then
                                Dim oldLocation As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location
                                Dim movevecx As Double = p.X - oldLocation.X
                                Dim movevecy As Double = p.Y - oldLocation.Y
                                Dim movevecz As Double = p.Z - oldLocation.Z
                                EL.MoveEnd(movevecx, movevecy, movevecz)
                                EL.BBoxupdate()
                                EL.regen()

                                RibbonSetup.MainForm.UndoClass.Ekle(EL, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Else
                                ' Unit direction of the major axis. Grips 1 and 2 keep this
                                ' direction and change only the axis vector's size.
                                Dim major_axis_normal As ObjLib.Vector = EL.m_MajorAxisPt.norm

                                Select Case deneme
                                    ' Grips 1 and 2 scale the old direction by twice the distance
                                    ' from m_center to p. Ratio becomes chord_length / a.norm2, so
                                    ' Ratio times the axis norm2 still equals chord_length. Ratio
                                    ' 0.5 with axis norm2 10 gives 5; a new a whose norm2 is 20
                                    ' gives Ratio 0.25.
                                    Case 1, 2
                                        Dim a_length As Double = (EL.m_center - p).norm2
                                        Dim a As ObjLib.Vector = a_length * major_axis_normal * 2
                                        Dim ratio1 As Double = chord_length / a.norm2

                                        '.....setting up a undo command
                                        RibbonSetup.MainForm.UndoClass.Ekle(EL, 1, a - EL.m_MajorAxisPt, ObjLib.UndoRedoEvent.UEllipse, RibbonSetup.MainForm.UndoClass.SiraNo)

                                        EL.m_MajorAxisPt = a
                                        EL.Ratio = ratio1

                                    Case 3, 4

                                        major_axis_normal.crossProduct(New ObjLib.Vector(0.0#, 0.0#, 1.0#), major_axis_normal)

                                        ' Grips 3 and 4 keep the major axis and set Ratio to the
                                        ' distance from m_center to p over the major axis norm2.
                                        Dim new_cir_rad As ObjLib.Vector = EL.m_center - p
                                        Dim ratio2 As Double = new_cir_rad.norm2 / EL.m_MajorAxisPt.norm2


                                        ' The logged value is the factor between new and old
                                        ' Ratio, taken before Ratio changes: old 0.5 and new 0.75
                                        ' give 1.5.
                                        RibbonSetup.MainForm.UndoClass.Ekle(EL, ratio2 / EL.Ratio, New ObjLib.Vector(0.0#, 0.0#, 0.0#), ObjLib.UndoRedoEvent.UEllipse, RibbonSetup.MainForm.UndoClass.SiraNo)

                                        EL.Ratio = ratio2
                                End Select

                                ' These finishing steps run only for grips other than 0, which
                                ' already made its own calls.
                                EL.MoveEnd(0.0#, 0.0#, 0.0#)
                                EL.BBoxupdate()
                                EL.regen()
                            End If
                        ' Images: every grip uses the offset from the grip's stored Location. Grip
                        ' 0 moves the image, grips 1 to 4 and 5 to 8 are handled as two groups,
                        ' and other numbers change nothing.
                        Case 40
                            Dim Resim As ObjLib.Images = CType(CizimTemp, ObjLib.Images)
                            Dim oldLocation As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location
                            Dim movevecx As Double = p.X - oldLocation.X
                            Dim movevecy As Double = p.Y - oldLocation.Y
                            Dim movevecz As Double = p.Z - oldLocation.Z
                            Dim k1 As Integer = CInt(RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).GlListNo)

                            Select Case deneme

                                Case 0
                                    ' Grip 0 calls Move with the offset; the only refresh after
                                    ' this is the regen that follows the Select.
                                    Resim.Move(movevecx, movevecy, movevecz)


                                    RibbonSetup.MainForm.UndoClass.Ekle(Resim, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                                ' The four current points are read into oldPoints, changed, and
                                ' written back through Resim.Points, followed by BBoxupdate.
                                Case 1 To 4 'kose gripleri
                                    Dim startPoint As ObjLib.Vector
                                    Dim oldPoints(3) As ObjLib.Vector
                                    For idx As Integer = 0 To 3
                                        oldPoints(idx) = Resim.Points(idx)
                                    Next
                                    ' startPoint is the drag offset rotated about Z by minus
                                    ' _Rotation, with degrees converted to radians. The cases
                                    ' below add its X and Y to the points along fixed axes. With
                                    ' _Rotation 0 it equals (movevecx, movevecy, 0).
                                    startPoint = PolylineJoiner.RotateVectorAroundAxis(New ObjLib.Vector(movevecx, movevecy, 0.0#), New ObjLib.Vector(0.0#, 0.0#, 1.0#), -Resim._Rotation * Math.PI / 180.0#)
                                    Select Case deneme
                                        Case 1
                                            ' Grip 1 moves the whole image by the offset.
                                            Resim.MoveEnd(movevecx, movevecy, 0.0#)
                                            Resim.BBoxupdate()
                                            Resim.regen()
                                        Case 2
                                            ' Grip 2 moves points 1 and 2 by the X part of
                                            ' startPoint only.
                                            oldPoints(1) += New ObjLib.Vector(startPoint.X, 0.0#, 0.0#)
                                            oldPoints(2) += New ObjLib.Vector(startPoint.X, 0.0#, 0.0#)
                                        Case 3
                                            ' With FixSize, grip 3 takes the width from p,
                                            ' measured in the rotated-back frame relative to
                                            ' Points(0), and sets height to width / Ratio. Width 8
                                            ' and Ratio 2 give height 4, and points 1 to 3 are
                                            ' rebuilt from point 0.
                                            If Resim.FixSize Then
                                                Dim vec1 As ObjLib.Vector = PolylineJoiner.RotateVectorAroundAxis(p - Resim._origin, New ObjLib.Vector(0.0#, 0.0#, 1.0#), -Resim._Rotation * Math.PI / 180.0#) - Resim.Points(0)
                                                Dim heightY As Double = vec1.Y
                                                heightY = vec1.X / Resim.Ratio
                                                oldPoints(1) = oldPoints(0) + New ObjLib.Vector(vec1.X, 0.0#, 0.0#)
                                                oldPoints(2) = oldPoints(0) + New ObjLib.Vector(vec1.X, heightY, 0.0#)
                                                oldPoints(3) = oldPoints(0) + New ObjLib.Vector(0.0#, heightY, 0.0#)
                                            Else
                                                ' Without FixSize, grip 3 adds X to points 1 and 2
                                                ' and Y to points 2 and 3, so point 2 takes both.
                                                oldPoints(1) += New ObjLib.Vector(startPoint.X, 0.0#, 0.0#)
                                                oldPoints(2) += New ObjLib.Vector(startPoint.X, startPoint.Y, 0.0#)
                                                oldPoints(3) += New ObjLib.Vector(0.0#, startPoint.Y, 0.0#)
                                            End If
                                        Case 4
                                            ' Grip 4 moves points 2 and 3 by the Y part of
                                            ' startPoint only.
                                            oldPoints(2) += New ObjLib.Vector(0.0#, startPoint.Y, 0.0#)
                                            oldPoints(3) += New ObjLib.Vector(0.0#, startPoint.Y, 0.0#)
                                    End Select
                                    Resim.Points = oldPoints
                                    Resim.BBoxupdate()


                                Case 5 To 8 'orta gripleri

                                    Dim startPoint As ObjLib.Vector
                                    Dim oldPoints(3) As ObjLib.Vector
                                    Dim KoseGripNo1 As Integer
                                    Dim KoseGripNo2 As Integer
                                    Dim YON_vec As ObjLib.Vector
                                    Dim lenghtYON As Double
                                    For idx As Integer = 0 To 3
                                        oldPoints(idx) = Resim.Points(idx)
                                    Next

                                    ' Grip n works on points n-4 and n-3, with grip 8 wrapping to
                                    ' 4 and 1. These numbers are 1-based, hence the -1 when
                                    ' indexing oldPoints. Grip 6 moves oldPoints(1) and (2); grip
                                    ' 8 moves oldPoints(3) and (0).
                                    KoseGripNo1 = deneme - 4
                                    KoseGripNo2 = deneme - 3
                                    If deneme = 8 Then KoseGripNo2 = 1

                                    startPoint = PolylineJoiner.RotateVectorAroundAxis(New ObjLib.Vector(movevecx, movevecy, 0.0#), New ObjLib.Vector(0.0#, 0.0#, 1.0#), -Resim._Rotation * Math.PI / 180.0#)

                                    ' Direction times signed length always yields one component of
                                    ' startPoint on its own axis. Grip 5 gives (0,-1) * -Y =
                                    ' (0,Y), and grip 8 gives (-1,0) * -X = (X,0).
                                    Select Case deneme
                                        Case 5
                                            YON_vec = New ObjLib.Vector(0.0#, -1.0#, 0.0#)
                                            lenghtYON = -startPoint.Y
                                        Case 6
                                            YON_vec = New ObjLib.Vector(1.0#, 0.0#, 0.0#)
                                            lenghtYON = startPoint.X
                                        Case 7
                                            YON_vec = New ObjLib.Vector(0.0#, 1.0#, 0.0#)
                                            lenghtYON = startPoint.Y
                                        Case 8
                                            YON_vec = New ObjLib.Vector(-1.0#, 0.0#, 0.0#)
                                            lenghtYON = -startPoint.X
                                    End Select
                                    oldPoints(KoseGripNo1 - 1) += YON_vec * lenghtYON
                                    oldPoints(KoseGripNo2 - 1) += YON_vec * lenghtYON

                                    Resim.Points = oldPoints
                                    Resim.BBoxupdate()

                                Case Else
                            End Select

                        ' Case 11 changes nothing; it only gets the Modified flag and regen below.
                        Case 11

                        ' Hatch responds only to grip 0, moving by the grip offset; other grips
                        ' change nothing.
                        Case 10

                            Dim HATCH As ObjLib.Hatch = CType(CizimTemp, ObjLib.Hatch)
                            Dim oldLocation As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location
                            Dim movevecx As Double = p.X - oldLocation.X
                            Dim movevecy As Double = p.Y - oldLocation.Y
                            Dim movevecz As Double = p.Z - oldLocation.Z
                            If deneme = 0 Then

                                HATCH.MoveEnd(movevecx, movevecy, movevecz)
                                HATCH.BBoxupdate()
                                HATCH.regen()

                                RibbonSetup.MainForm.UndoClass.Ekle(HATCH, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                            End If


                        ' Circle grip 0 puts Center on p and logs MOVEEND with the offset before
                        ' the change.
                        Case 4
                            Dim Circle As ObjLib.Circle = CType(CizimTemp, ObjLib.Circle)
                            Select Case deneme
                                Case 0
                                    Dim movevecx As Double = p.X - Circle.Center.X
                                    Dim movevecy As Double = p.Y - Circle.Center.Y
                                    Dim movevecz As Double = p.Z - Circle.Center.Z
                                    RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                                    Circle.Center = p
                                    Circle.MoveEnd(0.0#, 0.0#, 0.0#)
                                    Circle.BBoxupdate()
                                    Circle.regen()

                                ' Any positive grip sets the radius to the planar distance from
                                ' Center to p, as a Single. Center (0,0) and p (3,4) give 5. The
                                ' scaleCircle entry receives the difference from the old _radius
                                ' and is logged first. Negative grip numbers change nothing.
                                Case Is > 0
                                    Dim Yaricap As Single = CSng(Math.Sqrt(Math.Pow(Circle.Center.X - p.X, 2) + Math.Pow(Circle.Center.Y - p.Y, 2)))

                                    RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, Yaricap - Circle._radius, Nothing, ObjLib.UndoRedoEvent.scaleCircle, RibbonSetup.MainForm.UndoClass.SiraNo)

                                    Circle._radius = Yaricap
                                    Circle.MoveEnd(0.0#, 0.0#, 0.0#)
                                    Circle.BBoxupdate()
                                    Circle.regen()

                            End Select
                        ' Arc: the arc is rebuilt from start, middle and end points, with the
                        ' dragged one replaced by p, and a circle through the three points gives
                        ' the new arc. Grip 0 moves only the center.
                        Case 44

                            Dim ARK As New ObjLib.Arc
                            ARK = CType(CizimTemp, ObjLib.Arc)
                            Dim newCenter As New ObjLib.Vector
                            Dim oldarc As ObjLib.Arc = Nothing
                            ' Clone is given oldarc, which is later passed to Ekle next to ARK.
                            ARK.Clone(oldarc)
                            Select Case deneme
                                Case 0
                                    newCenter = p
                                Case Else
                                    newCenter = ARK.Center
                            End Select

                            Dim onNokta As New ObjLib.Vector(0.0#, 0.0#, 0.0#)
                            Dim ortaNokta As New ObjLib.Vector(0.0#, 0.0#, 0.0#)
                            Dim sonNokta As New ObjLib.Vector(0.0#, 0.0#, 0.0#)
                            onNokta.X = newCenter.X + ARK._Radius * Cos(ARK._StartAngle)
                            onNokta.Y = newCenter.Y + ARK._Radius * Sin(ARK._StartAngle)
                            ' Without a wrap, the middle angle is the plain average. When start is
                            ' not below end, the formula works out to (start + end) / 2 + π. Start
                            ' 5.5 and end 0.5 give 6.14, halfway along the arc through 2π.
                            If ARK._StartAngle < ARK._EndAngle Then
                                ortaNokta.X = newCenter.X + ARK._Radius * Cos((ARK._StartAngle + ARK._EndAngle) / 2)
                                ortaNokta.Y = newCenter.Y + ARK._Radius * Sin((ARK._StartAngle + ARK._EndAngle) / 2)
                            Else
                                Dim sweep_angle As Double = (2.0 * Math.PI - ARK._StartAngle) / 2
                                sweep_angle = ARK._StartAngle + sweep_angle + (ARK._EndAngle / 2)
                                ortaNokta.X = newCenter.X + ARK._Radius * Math.Cos(sweep_angle)
                                ortaNokta.Y = newCenter.Y + ARK._Radius * Math.Sin(sweep_angle)
                            End If
                            sonNokta.X = newCenter.X + ARK._Radius * Cos(ARK._EndAngle)
                            sonNokta.Y = newCenter.Y + ARK._Radius * Sin(ARK._EndAngle)
                            ' Grip 1, 2 or 3 replaces the start, middle or end point with p.
                            Select Case deneme
                                Case 1
                                    onNokta = p
                                Case 2
                                    ortaNokta = p
                                Case 3
                                    sonNokta = p
                            End Select
                            If deneme = 0 Then

                                Dim movevecx As Double = p.X - ARK.Center.X
                                Dim movevecy As Double = p.Y - ARK.Center.Y
                                Dim movevecz As Double = p.Z - ARK.Center.Z
                                CizimTemp.Center = newCenter
                                CizimTemp.MoveEnd(0, 0, 0)
                                CizimTemp.BBoxupdate()
                                CizimTemp.regen()

                                RibbonSetup.MainForm.UndoClass.Ekle(CizimTemp, New ObjLib.Vector(movevecx, movevecy, movevecz), Nothing, ObjLib.UndoRedoEvent.MOVEEND, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Else
                                Dim vec0 As New ObjLib.Vector(0.0#, 0.0#, 0.0#)
                                Dim changedRad As Double
                                ' When FindCircle_3Point returns False, the arc keeps its values
                                ' and no undo entry is added.
                                If ObjLib.GeometryHelpers.FindCircle_3Point(onNokta, ortaNokta, sonNokta, vec0, changedRad) Then

                                    Dim sonvec As ObjLib.Vector = (sonNokta - ortaNokta).norm
                                    Dim onvec As ObjLib.Vector = (onNokta - ortaNokta).norm


                                    Dim clockvise As Boolean = False
                                    ' Z of crossProduct(sonvec, onvec), both taken from the middle
                                    ' point, below 0 marks the arc clockvise; the start and end
                                    ' angles are then swapped.
                                    If sonvec.crossProduct(sonvec, onvec).Z < 0 Then
                                        clockvise = True
                                    End If

                                    Dim newStartAngle As Double
                                    Dim newEndAngle As Double


                                    Dim xVector As New ObjLib.Vector(1.0#, 0.0#, 0.0#)
                                    Dim sonNoktaYeniAci As New ObjLib.Vector
                                    sonNoktaYeniAci = (onNokta - vec0).norm
                                    ' Acos of the dot product with the X axis yields 0 to π, and a
                                    ' negative Y reflects it to 2π minus that angle. For unit
                                    ' (0,-1), Acos 0 = π/2, which is reflected to 3π/2.
                                    newStartAngle = Math.Acos(xVector.dot_product(xVector, sonNoktaYeniAci))
                                    If sonNoktaYeniAci.Y < 0 Then newStartAngle = 2 * Math.PI - newStartAngle
                                    Dim ilkNoktaYeniAci As New ObjLib.Vector
                                    ilkNoktaYeniAci = (sonNokta - vec0).norm
                                    newEndAngle = Math.Acos(xVector.dot_product(xVector, ilkNoktaYeniAci))
                                    If ilkNoktaYeniAci.Y < 0 Then newEndAngle = 2 * Math.PI - newEndAngle

                                    If clockvise Then
                                        Dim sayac2 As Double = newStartAngle
                                        newStartAngle = newEndAngle
                                        newEndAngle = sayac2
                                    End If
                                    CizimTemp._Radius = changedRad
                                    CizimTemp.Center = vec0
                                    CizimTemp._StartAngle = newStartAngle
                                    CizimTemp._EndAngle = newEndAngle
                                    CizimTemp.MoveEnd(0, 0, 0)
                                    CizimTemp.BBoxupdate()
                                    CizimTemp.regen()

                                    ' Ekle receives ARK, oldarc and newCenter under the Uarc
                                    ' event, after the new values are written.
                                    RibbonSetup.MainForm.UndoClass.Ekle(ARK, oldarc, newCenter, ObjLib.UndoRedoEvent.Uarc, RibbonSetup.MainForm.UndoClass.SiraNo)
                                End If
                            End If
                            ' Clears only this local variable.
                            ARK = Nothing
                        ' Text entities handle the grip themselves through MoveGripEnd, given the
                        ' grip number, the grip's stored location and p. No undo entry is added
                        ' here.
                        Case ObjLib.EntityType.MText
                            Dim TextObject As ObjLib.TextObj = CType(CizimTemp, ObjLib.TextObj)

                            Dim oldLocation As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location
                            TextObject.MoveGripEnd(deneme, oldLocation, p)
                        Case ObjLib.EntityType.Mtext2
                            Dim TextObject As ObjLib.Mtext = CType(CizimTemp, ObjLib.Mtext)
                            Dim oldLocation As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(K)).Location
                            TextObject.MoveGripEnd(deneme, oldLocation, p)
                        ' All block-like kinds go to ApplyGripMove with the grip number and p.
                        Case 9, ObjLib.EntityType.ProjeEntity, ObjLib.EntityType.Block, ObjLib.EntityType.zincirprofil, ObjLib.EntityType.schemeontrafod
                            Dim blokobj As ObjLib.BlockInsert = CType(CizimTemp, ObjLib.BlockInsert)
                            ApplyGripMove(CType(CizimTemp, ObjLib.BlockInsert), deneme, p)
                        ' With ENHObj present, the first selected Type 48 entity in
                        ' SecilenCizgiler is edited. The loop ends after that entity whether or
                        ' not the new position was accepted.
                        Case ObjLib.EntityType.eskienh
                            If AlnoRen.MainForm.ENHObj IsNot Nothing Then
                                For idx As Integer = 0 To RibbonSetup.MainForm.activePage.SecilenCizgiler.Count - 1
                                    olusturulanptr = System.Runtime.InteropServices.GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler.Item(idx))
                                    Dim ccc As ObjLib.Entity = CType(olusturulanptr.Target, ObjLib.Entity)
                                    If ccc.Type = 48 And ccc.Selected Then
                                        Dim dr As ObjLib.Direk = CType(ccc, ObjLib.Direk)
                                        ' KotBul is given p.X only. A result with Z above -1 is
                                        ' accepted, and its X and Y become the new StartPt.
                                        Dim kot As ObjLib.Vector = dr.KotBul(p.X)
                                        If kot.Z > -1 Then
                                            dr.StartPt.X = kot.X
                                            dr.StartPt.Y = kot.Y
                                            ' HesaplamaYapildi is reset and the detail points are
                                            ' cleared before Direkyeniden_sablon rebuilds them.
                                            dr.HesaplamaYapildi = False
                                            dr.ENHsablonDetayNokta.Clear()
                                            RibbonSetup.MainForm.SecilenENHProfilObj.Direkyeniden_sablon(dr, Nothing)
                                            ' Neighbours on both sides in Direkler are rebuilt the
                                            ' same way when they exist. DirekNo 0 has no previous
                                            ' one, and DirekNo = Direkler.Count - 1 has no next
                                            ' one.
                                            If dr.DirekNo > 0 Then
                                                Dim dr2 As ObjLib.Direk = CType(RibbonSetup.MainForm.SecilenENHProfilObj.Direkler(dr.DirekNo - 1), ObjLib.Direk)
                                                dr2.ENHsablonDetayNokta.Clear()
                                                RibbonSetup.MainForm.SecilenENHProfilObj.Direkyeniden_sablon(dr2, Nothing)
                                                dr2.HesaplamaYapildi = False
                                                dr2.BBoxupdate()
                                                dr2.regen()
                                            End If
                                            If dr.DirekNo < RibbonSetup.MainForm.SecilenENHProfilObj.Direkler.Count - 1 Then
                                                Dim dr2 As ObjLib.Direk = CType(RibbonSetup.MainForm.SecilenENHProfilObj.Direkler(dr.DirekNo + 1), ObjLib.Direk)
                                                dr2.ENHsablonDetayNokta.Clear()
                                                RibbonSetup.MainForm.SecilenENHProfilObj.Direkyeniden_sablon(dr2, Nothing)
                                                dr2.HesaplamaYapildi = False
                                                dr2.BBoxupdate()
                                                dr2.regen()
                                            End If
                                            dr.BBoxupdate()
                                            dr.regen()
                                            dr.BBoxupdate()
                                            ' The profile-wide calls follow once the edited entity
                                            ' and its neighbours are rebuilt.
                                            RibbonSetup.MainForm.SecilenENHProfilObj.REMetaleksinTemizle()
                                            RibbonSetup.MainForm.SecilenENHProfilObj.ENHprojedegistimi()
                                        End If
                                        Exit For
                                    End If
                                Next
                            End If
                        ' Unlisted codes get no geometry change, only the Modified flag and regen
                        ' below.
                        Case Else


                    End Select

                    ' Reached for every entity with nesneSM above 0 whose case finished without
                    ' throwing, including cases that changed nothing.
                    CizimTemp.Modified = True
                    CizimTemp.regen()
                End If
                Catch ex As Exception
                    ' The full exception text goes to the trace listeners, and the loop moves on
                    ' to the next selected grip.
                    System.Diagnostics.Trace.WriteLine(ex.ToString())
                End Try
            Next

            ' Runs once, after all entities are edited, with the same X, y and p.
            MoveSelectedGrips(X, y, p)
            ' Failures in the selection step are ignored, so the grip update and redraw still run.
            Try
                ' The setting chooses between dropping the selection and redrawing it. Both
                ' branches set SecimKaresiCizilebilir to False.
                If RibbonSetup.GlobalSettings.Selection_Modes_UnselectEntityAfterEdit Then
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    RibbonSetup.MainForm.secimiptal()
                Else
                    SceneRenderer.DrawSelection()
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    ' CadPolylinePoints becomes a one-element array, since New T(0) {} has upper
                    ' bound 0.
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                End If
            Catch ex As Exception
            End Try
            ' Refresh order: grip points, then CizimListUpdate(0), the paint, then the background
            ' image. SelectedGlListNo is cleared last.
            UpdateGripPoints()
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
            ' After this, the next call starts with no selected grips unless the list is filled
            ' again.
            RibbonSetup.MainForm.SelectedGlListNo.Clear()
        Catch ex As Exception
        End Try

    End Sub

End Module
End Namespace
