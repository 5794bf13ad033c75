' Draws and commits grip-driven moves of the selected entities in an OpenGL view.
' RebuildSelectionList compiles the colour state of the selected entities into display list
' RibbonSetup.ErrorCodeFull, calls Move on each of them with the negated offset, and gathers
' type-12 entities into secilen3dObjeler. DrawRubberBand replays that list, shifted by the
' cursor's offset from the first picked point, and draws a dashed yellow rubber line.
' CommitPolylineMove then applies the offset between picked points 1 and 2 to the real entities,
' records undo entries and resets the drawing mode. DrawGripGuides draws guide lines for dragged
' line grips, and SnapToGrid rounds a point to the grid.
Option Compare Text

Imports System.Runtime.InteropServices
Imports App.Resources
Imports ObjLib
Imports Tao.OpenGl
Imports Tao.OpenGl.Gl

Namespace App
    ''' <summary>
    ''' This part of GripMover handles drawing, selection, snapping, and geometry/rendering support.
    ''' </summary>
    Partial Module GripMover
        Public CurrentIndex As Integer

        ''' <summary>
        ''' Live move preview. Index 1 of CadPolylinePoints is the base point, and the offset is
        ''' cursor minus base point. For example, a base of (10, 5, 0) and a cursor at (13, 9, 0)
        ''' give dx=3 and dy=4, so the list is redrawn 3 right and 4 up. A Count of 1 is the
        ''' single-slot state that CommitPolylineMove leaves after ReDim (0), so nothing is drawn
        ''' until a base point exists.
        ''' </summary>
        Public Sub DrawRubberBand()
            Dim dx As Double
            Dim dy As Double
            Dim dz As Double

            If RibbonSetup.MainForm.CadPolylinePoints.Count <> 1 Then
                glEnable(GL_BLEND)
                glEnable(GL_LINE_STIPPLE)
                ' Factor 10 stretches each bit of the 16-bit pattern over 10 pixels, which gives
                ' long dashes.
                glLineStipple(10, &HAAAA)
                glColor3f(1, 1, 0)
                dx = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                dy = RibbonSetup.MainForm.newMousePt.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                dz = RibbonSetup.MainForm.newMousePt.Z - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z
                glBegin(GL_LINES)
                glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
                glEnd()
                glDisable(GL_DEPTH_TEST)
                glDisable(GL_LINE_STIPPLE)
                ' Push/pop keeps the translation from leaking into later drawing. The list
                ' replayed here is the one compiled by RebuildSelectionList.
                glPushMatrix()
                glTranslated(dx, dy, dz)
                glCallList(RibbonSetup.ErrorCodeFull)
                glPopMatrix()

                ' Only the first selected type-48 entity is handled, because of the Exit For
                ' below. Its start point is shifted temporarily for drawing and then put back, so
                ' the entity's stored data is unchanged after the preview.
                If My.Forms.MainForm.ENHObj IsNot Nothing Then
                    For i As Integer = 0 To RibbonSetup.MainForm.activePage.SecilenCizgiler.Count - 1
                        Dim adr As GCHandle = GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler(i))
                        Dim ent As ObjLib.Entity = adr.Target
                        If ent.Type = 48 And ent.Selected Then
                            Dim pole As ObjLib.Direk = CType(ent, ObjLib.Direk)
                            Dim originalX As Double = DirectCast(pole, ObjLib.Line).StartPt.X
                            Dim originalY As Double = DirectCast(pole, ObjLib.Line).StartPt.Y
                            ' Only X follows the cursor here. dy and dz are not applied to this
                            ' entity.
                            DirectCast(pole, ObjLib.Line).StartPt.X += dx
                            Dim kotPoints As ObjLib.KotPtStructure() = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1086(), CallType.Get)
                            For k As Integer = 0 To kotPoints.Count - 1
                                Dim kotX As Double = kotPoints(k).Gercek_Coord.X
                                ' Snaps to the first point in the array within 2 × ZoomScale. For
                                ' example, ZoomScale 0.5 gives a tolerance of 1, so a shifted X of
                                ' 10.7 becomes a point at X 10 (difference 0.7).
                                If Math.Abs(DirectCast(pole, ObjLib.Line).StartPt.X - kotX) < 2 * RibbonSetup.ZoomScale Then
                                    DirectCast(pole, ObjLib.Line).StartPt.X = kotX
                                    Exit For
                                End If
                            Next
                            ' A returned Z of -1 or lower is treated as no result, and the start
                            ' point is kept as it is.
                            Dim kot As ObjLib.Vector = pole.KotBul(DirectCast(pole, ObjLib.Line).StartPt.X)
                            If kot.Z > -1 Then
                                DirectCast(pole, ObjLib.Line).StartPt.X = kot.X
                                DirectCast(pole, ObjLib.Line).StartPt.Y = kot.Y
                            End If
                            pole.Draw()
                            ' Late-bound count minus one. With an empty collection this is -1, and
                            ' the loop below does not run.
                            Dim lastIndex As Object = CallByName(CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemMemberName(), CallType.Get), StringTable.GetCountMemberName(), CallType.Get) - 1
                            For idx As Object = 0 To lastIndex
                                Dim item As Object = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemMemberName(), CallType.Get, idx)
                                ' For the profile item matching the pole's ID, the late-bound
                                ' method is called with that item when it isn't the first, and
                                ' with the following item when it isn't the last.
                                If CallByName(item, StringTable.GetString1162(), CallType.Get) = DirectCast(pole, ObjLib.Entity).ID Then
                                    If idx > 0 Then
                                        CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1163(), CallType.Method, item, Nothing)
                                    End If
                                    If idx < lastIndex Then
                                        Dim nextItem As Object = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemMemberName(), CallType.Get, idx + 1)
                                        CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1163(), CallType.Method, nextItem, Nothing)
                                    End If
                                End If
                            Next
                            ' X and Y are restored from the saved values.
                            DirectCast(pole, ObjLib.Line).StartPt.X = originalX
                            DirectCast(pole, ObjLib.Line).StartPt.Y = originalY
                            Exit For
                        End If
                    Next
                End If

                ' Restores the GL state for normal drawing: blending off, white colour, depth test
                ' on, stipple off.
                glDisable(GL_BLEND)
                glColor3f(1, 1, 1)
                glEnable(GL_DEPTH_TEST)
                glDisable(GL_LINE_STIPPLE)
                ' In ENDLINEMOVEOBJ mode the list is drawn a second time, now with depth testing
                ' back on.
                Select Case RibbonSetup.MainForm.SELECTION_MODE
                    Case ObjLib.secimTip.ENDLINEMOVEOBJ
                        glPushMatrix()
                        glTranslated(dx, dy, dz)
                        glCallList(RibbonSetup.ErrorCodeFull)
                        glPopMatrix()
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Returns the point unchanged when SNAP is off. Otherwise each coordinate rounds to the
        ''' nearest grid multiple, and exact halves round up. With a spacing of 10: 27 gives
        ''' Int(2.7)=2 and remainder 7 ≥ 5, so 30; 24 gives 20. Int floors negatives, so -27 gives
        ''' Int(-2.7)=-3 and remainder 3, so -30.
        ''' </summary>
        Public Function SnapToGrid(ByVal point As ObjLib.Vector) As ObjLib.Vector
            If Not RibbonSetup.MainForm.SNAP Then Return point
            Dim snapped As ObjLib.Vector
            snapped = New ObjLib.Vector
            Dim halfX As Double = RibbonSetup.MainForm.GRID_SIZE.X / 2
            Dim halfY As Double = RibbonSetup.MainForm.GRID_SIZE.Y / 2
            Dim halfZ As Double = RibbonSetup.MainForm.GRID_SIZE.Y / 2

            ' Because Int floors, the remainder lies in [0, spacing) for a positive spacing, even
            ' when the coordinate is negative.
            Dim remX As Double = point.X - Int(point.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X
            Dim remY As Double = point.Y - Int(point.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
            Dim remZ As Double = point.Z - Int(point.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
            If remX < halfX Then
                snapped.X = Int(point.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X
            Else
                snapped.X = Int(point.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X + RibbonSetup.MainForm.GRID_SIZE.X
            End If

            If remY < halfY Then
                snapped.Y = Int(point.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
            Else
                snapped.Y = Int(point.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y + RibbonSetup.MainForm.GRID_SIZE.Y
            End If

            If remZ < halfZ Then
                snapped.Z = Int(point.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
            Else
                snapped.Z = Int(point.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y + RibbonSetup.MainForm.GRID_SIZE.Y
            End If

            Return snapped

        End Function

        Public CurrentOffset As Double = 0
        Private _lastDrawPoint As ObjLib.Vector
        Private _pendingEntities As New ArrayList
        Private _polyLineObj As New ObjLib.PolyLineObj

        ''' <summary>
        ''' Recompiles display list ErrorCodeFull. Between glNewList in compile mode and glEndList,
        ''' GL calls are stored in the list rather than run, so the colours set here become part of
        ''' what DrawRubberBand replays. secilen3dObjeler is cleared first, so afterwards it holds
        ''' only this pass's type-12 entities, which CommitPolylineMove moves.
        ''' </summary>
        Public Sub RebuildSelectionList(ByVal offset As ObjLib.Vector)

            Try
                glDeleteLists(RibbonSetup.ErrorCodeFull, 1)
                glNewList(RibbonSetup.ErrorCodeFull, GL_COMPILE)
                glDisable(GL_LINE_SMOOTH)
                glEnable(GL_POINT_SMOOTH)
                glHint(GL_LINE_SMOOTH_HINT, GL_NICEST)
                glEnable(GL_BLEND)
                glDisable(GL_LINE_STIPPLE)
                glPolygonMode(GL_FRONT, GL_FILL)
                glLineWidth(1)
                glPointSize(1)
                RibbonSetup.MainForm.secilen3dObjeler.Clear()

                For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                    Dim adr As GCHandle = GCHandle.FromIntPtr(handlePtr)
                    Dim ent As ObjLib.Entity = adr.Target
                    ' A handle whose target is Nothing is skipped.
                    If ent IsNot Nothing Then
                        ' Type 48 is left out here. DrawRubberBand draws that type separately.
                        If ent.Selected And Not (ent._Layer.IsLocked) AndAlso ent.Type <> 48 Then


                            ' First colour pass. With UseTrueColor off, index 256 or 0 takes the
                            ' layer's colour and any other index takes the entity's own. With true
                            ' colour on, the entity's colour is used. The block below sets the
                            ' colour again, and that later setting is the one in effect.
                            If ent._Color.UseTrueColor = False Then
                                If ent._Color.Index = 256 Or ent._Color.Index = 0 Then
                                    Gl.glColor3f(ent._Layer.color.gl_r, ent._Layer.color.gl_g, ent._Layer.color.gl_b)
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = ent._Layer.color.gl_r
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = ent._Layer.color.gl_g
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = ent._Layer.color.gl_b
                                Else
                                    Gl.glColor3f(ent._Color.gl_r, ent._Color.gl_g, ent._Color.gl_b)
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = ent.Color.gl_r
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = ent.Color.gl_g
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = ent.Color.gl_b
                                End If
                            Else
                                Gl.glColor3f(ent._Color.gl_r, ent._Color.gl_g, ent._Color.gl_b)
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = ent.Color.gl_r
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = ent.Color.gl_g
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = ent.Color.gl_b
                            End If

                            'ekrandaki cizginin renk tonunu layer renk tonuyla degistir.
                            If ent._Color.UseTrueColor = True Then
                                Gl.glColor3f(ent._Color.gl_r, ent._Color.gl_g, ent._Color.gl_b)
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = ent.Color.gl_r
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = ent.Color.gl_g
                                ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = ent.Color.gl_b

                            Else
                                If ent._Color.Index = 256 Or ent._Color.Index = 0 Then
                                    Dim gl_red As Double
                                    Dim gl_green As Double
                                    Dim gl_blue As Double
                                    gl_red = ent._Layer.color.gl_r
                                    gl_green = ent._Layer.color.gl_g
                                    gl_blue = ent._Layer.color.gl_b
                                    Dim ss As Short

                                    ' Each background component is compared for exact equality
                                    ' with 0 or 1, so near-black or near-white backgrounds get no
                                    ' swap.
                                    Dim ax As ObjLib.Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                    ss = ent._Layer.color.Index
                                    Select Case ss
                                        Case 0
                                            If ax.X = 0 And ax.Y = 0 And ax.Z = 0 Then
                                                gl_red = 1
                                                gl_green = 1
                                                gl_blue = 1
                                            End If
                                        Case 7
                                            If ax.X = 1 And ax.Y = 1 And ax.Z = 1 Then
                                                gl_red = 0
                                                gl_green = 0
                                                gl_blue = 0
                                            End If
                                    End Select
                                    Gl.glColor3f(gl_red, gl_green, gl_blue)
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = gl_red
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = gl_green
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = gl_blue
                                Else
                                    Dim gl_red As Double
                                    Dim gl_green As Double
                                    Dim gl_blue As Double
                                    gl_red = ent._Color.gl_r
                                    gl_green = ent._Color.gl_g
                                    gl_blue = ent._Color.gl_b
                                    Dim ss As Short

                                    Dim ax As ObjLib.Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
                                    ' The background swap tests the entity's own index here.
                                    ss = ent._Color.Index
                                    Select Case ss
                                        Case 0
                                            If ax.X = 0 And ax.Y = 0 And ax.Z = 0 Then
                                                gl_red = 1
                                                gl_green = 1
                                                gl_blue = 1
                                            End If
                                        Case 7
                                            If ax.X = 1 And ax.Y = 1 And ax.Z = 1 Then
                                                gl_red = 0
                                                gl_green = 0
                                                gl_blue = 0
                                            End If
                                    End Select
                                    Gl.glColor3f(gl_red, gl_green, gl_blue)
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_r = gl_red
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_g = gl_green
                                    ObjLib.GeometryHelpers.colorActivedrawingcolor.gl_b = gl_blue
                                End If
                            End If


                            ' The entity is moved by the negated offset; an offset of (2, 3, 0)
                            ' moves it by (-2, -3, 0). Since this runs inside the list being
                            ' compiled, any GL calls Move makes are recorded too.
                            ent.Move(-offset.X, -offset.Y, -offset.Z)

                            ' Type-12 entities are gathered for the 3D pass in CommitPolylineMove,
                            ' which casts them to Solid3d.
                            If ent.Type = 12 Then
                                RibbonSetup.MainForm.secilen3dObjeler.Add(ent)
                            End If
                        End If
                    End If

                Next

                glEndList()


            Catch ex As Exception
                ' Closes the list so GL is not left in compile mode, then reports the error.
                glEndList()
                MsgBox(ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' Ends the move command. Points 1 and 2 of CadPolylinePoints define the delta; for
        ''' example, (0,0,0) to (5,0,2) gives dx=5, dy=0, dz=2. When there are more than two points
        ''' and dx and dy are both zero, it only resets DrawingMode and returns, before the undo
        ''' counter changes. A Z-only difference does not count as a move.
        ''' </summary>
        Public Sub CommitPolylineMove()
            Dim dx As Double
            Dim dy As Double
            Dim dz As Double

            If RibbonSetup.MainForm.CadPolylinePoints.Count > 2 Then
                dx = RibbonSetup.MainForm.CadPolylinePoints(2).Location.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                dy = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                dz = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z
                If dx = 0 And dy = 0 Then
                    RibbonSetup.MainForm.DrawingMode = 0

                    Exit Sub
                End If
            End If

            ' A single increment before the loops, so every Ekle call in this pass carries the
            ' same sequence number.
            RibbonSetup.MainForm.UndoClass.SiraNo += 1

            ' Grips are cleared because the positions they were built from are about to change.
            RibbonSetup.MainForm.SecimGrips.Clear()

            If RibbonSetup.MainForm.CadPolylinePoints.Count > 2 Then
                dx = RibbonSetup.MainForm.CadPolylinePoints(2).Location.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                dy = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                dz = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z

                For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                    Dim adr As GCHandle = GCHandle.FromIntPtr(handlePtr)
                    Dim ent As ObjLib.Entity = adr.Target
                    If ent IsNot Nothing Then
                        ' Type 12 is left out here and handled in the solid pass below. Locked
                        ' layers are skipped.
                        If ent.Selected And Not (ent._Layer.IsLocked) And Not (ent.Type = 12) Then
                            ' After MoveEnd, the bounding box is updated both before and after
                            ' regen.
                            ent.MoveEnd(dx, dy, dz)
                            ent.BBoxupdate()
                            ent.regen()
                            ent.BBoxupdate()
                            ' Type 48 also triggers a late-bound method call on a member of
                            ' ActiveDoc1.
                            If ent.Type = 48 Then
                                CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString996(), CallType.Get), StringTable.GetString1094(), CallType.Method)
                            End If

                            'eger sectigim cizgi planlama emri ise..
                            If ent.TypeAlt = ObjLib.Entity.tipAlt.KAPAMAOBJ AndAlso My.Forms.MainForm.planlamaobj IsNot Nothing Then
                                My.Forms.MainForm.planlamaobj.KapamaObjesiUpdate(ent)
                            End If


                            ' The undo record stores the applied delta as a vector, together with
                            ' this pass's sequence number.
                            RibbonSetup.MainForm.UndoClass.Ekle(ent, New ObjLib.Vector(dx, dy, dz), Nothing, UndoRedoEvent.Move, RibbonSetup.MainForm.UndoClass.SiraNo)

                        End If
                    End If

                Next

            End If

            ' The 3D pass runs only when RebuildSelectionList collected type-12 entities.
            If RibbonSetup.MainForm.secilen3dObjeler.Count = 0 Then

            Else
                If CadCommandHelper.IsDirty Then
                    CadCommandHelper.IsDirty = False
                End If
                Dim moveX As Double
                Dim moveY As Double
                Dim moveZ As Double

                ' DrawingMode_alt picks the source of the delta. In mode 0 the X/Y offset of the
                ' cursor from point 1 is rerouted by the flags in order, so later flags override
                ' earlier ones. For example, a Y offset of 4 with SnapEnabled on becomes moveZ=4
                ' with X and Y zero. OrthoEnabled then clears Y and Z, and GridVisible clears X
                ' and Z.
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 0
                        moveX = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                        moveY = RibbonSetup.MainForm.newMousePt.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                        moveZ = 0

                        If RibbonSetup.SnapEnabled = True Then
                            moveZ = moveY
                            moveX = 0
                            moveY = 0
                        End If
                        If RibbonSetup.OrthoEnabled = True Then
                            moveY = 0
                            moveZ = 0
                        End If
                        If RibbonSetup.GridVisible = True Then
                            moveX = 0
                            moveZ = 0
                        End If

                    Case 5
                        moveX = CanvasDrawing.RubberBandVector.X
                        moveY = CanvasDrawing.RubberBandVector.X
                        moveZ = CanvasDrawing.RubberBandVector.X
                    ' Other modes take the delta from CanvasDrawing.RubberBandVector.
                    Case Else
                        moveX = CanvasDrawing.RubberBandVector.X
                        moveY = CanvasDrawing.RubberBandVector.Y
                        moveZ = CanvasDrawing.RubberBandVector.Z
                End Select

                For Each solid As Solid3d In RibbonSetup.MainForm.secilen3dObjeler

                    ' Only ENDLINEMOVEOBJ moves solids. SOLIDPART_EDITION_MODE leaves the loop
                    ' before any regen. The vertical and horizontal modes leave it for sub-modes
                    ' 0–4. Any other mode falls through to regen with no move.
                    Select Case RibbonSetup.MainForm.SELECTION_MODE

                        Case ObjLib.secimTip.ENDLINEMOVEOBJ
                            solid.MoveEnd(moveX, moveY, moveZ)
                            If solid.BagliinsertObject IsNot Nothing Then
                                ' The attached insert's origin is set from matrix elements 12–14,
                                ' the same values stored in PosOk below.
                                solid.BagliinsertObject.Origin = New Vector(solid.matrix(12), solid.matrix(13), solid.matrix(14))
                            End If
                            solid.BBoxupdate()
                            ' PosOk is overwritten for each solid, so after several solids it
                            ' holds the last one's position.
                            RibbonSetup.MainForm.PosOk = New Vector(solid.matrix(12), solid.matrix(13), solid.matrix(14))
                            RibbonSetup.MainForm.UndoClass.Ekle(solid, New Vector(moveX, moveY, moveZ), Nothing, UndoRedoEvent.Move, RibbonSetup.MainForm.UndoClass.SiraNo)

                        Case ObjLib.secimTip.SOLIDPART_EDITION_MODE
                            Exit For
                        Case ObjLib.secimTip.VERTICAL_SECIM_MODE, ObjLib.secimTip.HORIZONTAL_SECIM_MODE
                            Select Case RibbonSetup.MainForm.DrawingMode_alt
                                Case 0, 1, 2, 3, 4
                                    Exit For
                            End Select

                    End Select

                    solid.regen()
                    solid.BBoxupdate()
                Next
            End If

            ' GetSetting falls back to "False" when nothing is stored. That default takes the else
            ' branch, which keeps the selection.
            RibbonSetup.EmptySetting = StringTable.GetEmptySettingValue()
            RibbonSetup.MainForm.DrawingMode = 0
            If CBool(GetSetting(StringTable.GetString1164(), StringTable.GetString954(), StringTable.GetString955(), CStr(False))) Then
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                RibbonSetup.MainForm.secimiptal()
                ' When the stored setting is true, the selection is cancelled before it is
                ' redrawn.
                SceneRenderer.DrawSelection()
            Else
                SceneRenderer.DrawSelection()
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                ' Shrinks the point array to one slot. DrawRubberBand reads a Count of 1 as no
                ' base point, so the preview stops.
                ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
            End If
            ' Repaints first and then saves the background image, so the saved image includes the
            ' moved entities.
            RibbonSetup.MainForm.glControlPaint()


            RibbonSetup.MainForm.savebackgroundimage()

        End Sub
        ''' <summary>
        ''' Draws guides while grips are dragged. For each index in SelectedGlListNo it reads the
        ''' grip's entity from SecimGrips. Lines get a guide for their moved end, and then a dashed
        ''' yellow line runs from the grip's ilk_nokta to the cursor. Any exception is swallowed, so
        ''' a failed guide leaves the frame without it.
        ''' </summary>
        Sub DrawGripGuides(ByVal screenPoint As System.Drawing.Point, ByVal worldPoint As ObjLib.Vector)
            Try
                Dim cursorPt As Vector = worldPoint

                Dim yos As Vector

                For i As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1
                    ' The first out-of-range grip index ends the whole loop; it does not just skip
                    ' that grip.
                    If RibbonSetup.MainForm.SelectedGlListNo.Item(i) > RibbonSetup.MainForm.SecimGrips.Count - 1 Then Exit For

                    Dim adr As GCHandle = GCHandle.FromIntPtr(RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i))._SHadress)
                    Dim ent As ObjLib.Entity = adr.Target
                    Dim grpno As Integer = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i)).GripNo
                    Dim grptip As Integer = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i)).GripTip
                    Dim grplistno As Integer = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i)).glList
                    Dim ggrpobj As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i)).GripObject
                    ' yos is set only for entities with a positive Type. When several grips
                    ' qualify, the dashed line starts from the last one.
                    If ent.Type > 0 Then
                        yos = CType(RibbonSetup.MainForm.SecimGrips.Item(RibbonSetup.MainForm.SelectedGlListNo.Item(i)).ilk_nokta, ObjLib.Vector)

                        Select Case ent.Type

                            Case ObjLib.EntityType.LINE
                                Dim enth = CType(ent, ObjLib.Line)
                                Dim yon As Vector
                                yon = enth.StartPt
                                Dim nes As Vector
                                nes = enth.EndPt
                                yon = worldPoint - yon
                                Dim myint1 As Double = yon.Lenght
                                yon = worldPoint - nes
                                Dim myint2 As Double = yon.Lenght

                                Select Case grpno
                                    ' Guide for the dragged start point. For example, a line from
                                    ' (0,0) to (10,0) with the cursor at (3,4): the distance to
                                    ' the start is 5 and the distance to the end is about 8.06.
                                    ' Since 8.06 < 10, the direction flips from (-1,0) to (1,0),
                                    ' so the guide runs from (10,0) to (5,0) in the Z=0 plane.
                                    Case 1
                                        Dim ada As ObjLib.Vector
                                        yon = enth.StartPt - enth.EndPt
                                        ada = yon.norm
                                        If myint2 < (enth.EndPt - enth.StartPt).Lenght Then
                                            ada *= -1
                                        End If
                                        Dim cahall As ObjLib.Vector
                                        cahall = enth.StartPt + (worldPoint - enth.StartPt).Lenght * ada
                                        glBegin(GL_LINES)
                                        glVertex3d(enth.EndPt.X, enth.EndPt.Y, 0)
                                        glVertex3d(cahall.X, cahall.Y, 0)
                                        glEnd()
                                    ' Mirror of case 1 for the dragged end point. The guide starts
                                    ' at StartPt, and the direction flips when the cursor is
                                    ' closer to the start than the line's length.
                                    Case 2
                                        Dim ada As ObjLib.Vector
                                        yon = enth.EndPt - enth.StartPt
                                        ada = yon.norm
                                        If myint1 < (enth.EndPt - enth.StartPt).Lenght Then
                                            ada *= -1
                                        End If
                                        Dim cahall As ObjLib.Vector
                                        cahall = enth.EndPt + (worldPoint - enth.EndPt).Lenght * ada
                                        glBegin(GL_LINES)
                                        glVertex3d(enth.StartPt.X, enth.StartPt.Y, 0)
                                        glVertex3d(cahall.X, cahall.Y, 0)
                                        glEnd()
                                End Select
                        End Select
                    End If
                Next

                ' The same dashed yellow style as the rubber band in DrawRubberBand.
                glEnable(GL_LINE_STIPPLE)
                glLineStipple(10, &HAAAA)
                glColor3f(1, 1, 0)
                glBegin(GL_LINES)
                glVertex3d(yos.X, yos.Y, yos.Z)
                glVertex3d(cursorPt.X, cursorPt.Y, cursorPt.Z)
                glEnd()

                ' Turns stipple off and sets the colour back to white, so later drawing is not
                ' dashed or yellow.
                glColor3f(1.0, 1.0, 1.0)
                glDisable(GL_LINE_STIPPLE)
            Catch ex As Exception
            End Try

        End Sub

    End Module
End Namespace
