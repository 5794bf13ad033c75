' Handles a mouse pick or a window drag in the main GL view and turns it into a selection or into
' input for the active drawing command. A single pick (bWindow False) takes the first entry of
' HitHandles, filling it through PickEntitiesAt when it is empty. Depending on DrawingMode, that
' entity goes to a command (polyline edit, copying geometry into Arcs and PickPoints,
' RouteEntityCommand), or has its Selected flag and its place in activePage.SecilenCizgiler
' toggled. A window drag renders entities in identifying colours, reads the pixels back, maps
' colours to handles through CanvasDrawing.HandlesByColor, then sweeps the visible layers for
' entities inside the world rectangle. Both paths finish at SUB3 by rebuilding the draw list,
' repainting and calling SceneRenderer.DrawSelection; Option Compare Text makes the EmptySetting
' comparisons case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources

Namespace App
Partial Module EntityCommands



#Region "Main Window Functions"
    ''' <summary>
    ''' x, y, w and h are a window-pixel rectangle used by PickEntitiesAt and the pixel read-back,
    ''' while bWindow picks the path. It returns False while panning or zooming, when a single pick
    ''' finds nothing, or after ExecuteFillet in the window path; otherwise True. shiftBasili, when
    ''' True, lets every pixel hit count without the bounding-box containment test.
    ''' </summary>
    Public Function SelectInRegion(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal bWindow As Boolean, ByVal shiftBasili As Boolean) As Boolean

        ' Pan and zoom modes leave the selection untouched, and nothing is repainted.
        If RibbonSetup.MainForm.pan Then Return False
        If RibbonSetup.MainForm.ZOOM_OUT Or RibbonSetup.MainForm.ZOOM_IN Then Return False

        ' tt is reused in turn as the property-palette count, then as the fill index into that
        ' palette array, and at the end as the total number of entities collected.
        Dim tt As Integer = 0
        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
            If My.Forms.MainForm.planlamaobj.obje_ IsNot Nothing Then

                ' With CorlumanClick set, KalemClear and BlockInserts are cleared so a new pick
                ' does not add to the previous planning state; the window path recreates
                ' BlockInserts further down.
                If My.Forms.MainForm.planlamaobj.obje_.CorlumanClick Then

                    My.Forms.MainForm.planlamaobj.obje_.KalemClear = Nothing
                    My.Forms.MainForm.planlamaobj.obje_.BlockInserts = Nothing
                End If
            End If

        End If
        ' The 3D selection list is emptied on every call, so 3D objects never carry over from an
        ' earlier selection.
        If RibbonSetup.MainForm.Nesne3DVar Then
            RibbonSetup.MainForm.secilen3dObjeler.Clear()
        End If
        Dim EntityHandle As IntPtr = Nothing
        Dim secKaresi As Boolean
        Dim secildi As Boolean
        secKaresi = GetSetting(My.Resources.registryAlnoRen, My.Resources.registrySecimKaresiYonSoldan, My.Resources.registrySoldan, True)
        secildi = GetSetting(My.Resources.registryAlnoRen, My.Resources.registrySecimKaresiYonSoldan, My.Resources.registrySagdan, True)
        ' Both window points are converted to world coordinates in the active viewport, so rect1
        ' is in world units and can be compared directly with each entity's BOundingBox.
        Dim mpt As Vector = RibbonSetup.MainForm.MouseWinPt
        Dim pt As Point = RibbonSetup.MainForm.CurMouseWinPt
        Dim rect1 As New RectangleF
        Dim p As Vector = CanvasDrawing.PickWorldPoint(CInt(mpt.X), CInt(mpt.Y), RibbonSetup.MainForm.activePage.activeViewPort)
        Dim curPt As Vector = CanvasDrawing.PickWorldPoint(pt.X, pt.Y, RibbonSetup.MainForm.activePage.activeViewPort)

        Dim selBoxSize As Integer = CInt(RibbonSetup.SelectionCount / 2)

        GeometryHelpers.ActiveVertex = 1

        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
            ' Cleared on every call; the single-pick path sets it again to the picked entity
            ' further down, once that entity's layer is neither frozen nor locked.
            My.Forms.MainForm.planlamaobj.CorlumanSecKareYazi = Nothing
        End If

        ' The rectangle is centred on the midpoint of the two world points. A zero side becomes
        ' 100 world units so a flat drag still has area: p=(0,0) and curPt=(10,0) give width 10,
        ' height 100, centre (5,0) and a RectangleF of (0,-50,10,100).
        If bWindow Then
            Dim adjWidth As Double = System.Math.Abs(p.X - curPt.X)
            Dim adjHeight As Double = System.Math.Abs(p.Y - curPt.Y)
            Dim cp As Vector = (p + curPt) / 2

            If adjWidth = 0 Then adjWidth = 100
            If adjHeight = 0 Then adjHeight = 100
            rect1 = New RectangleF(CSng(cp.X - adjWidth / 2), CSng(cp.Y - adjHeight / 2), CSng(adjWidth), CSng(adjHeight))
        Else
            rect1 = New RectangleF(CSng(p.X - 8), CSng(p.Y - 8), 16, 16)
        End If


#Region "NOT POLY"

        ' Single-pick path: only the first hit is used, and every branch below either returns
        ' directly or jumps to SUB3.
        If Not bWindow Then

#Region "IF POLY"
            Dim shiftbasil As Boolean = False
            Dim snapPt As Vector = Nothing
            Dim snapType As Integer = 0
            Dim snapIndex As Integer
            Dim snapCount As Integer

            ' ForceInclude is raised only around PickEntitiesAt, and only when no cached hits
            ' exist, then lowered so later code does not see it set.
            ForceInclude = False

            If HitHandles.Count = 0 Then
                ForceInclude = True
                PickEntitiesAt(x, y, w, h, snapIndex, snapCount, shiftbasil, snapPt, snapType)
                ForceInclude = False
            End If
            If HitHandles.Count > 0 Then
                EntityHandle = HitHandles.Item(0)

                ' The IntPtr is a GCHandle turned back into the managed entity; a Nothing Target
                ' skips all selection work but still repaints at SUB3.
                Dim tempEntHandle As GCHandle = GCHandle.FromIntPtr(EntityHandle)
                Dim tempEnt As Entity = tempEntHandle.Target

                If tempEnt Is Nothing Then
                    GoTo SUB3
                End If

                ' Modes listed here return early for the cases they handle; any other case falls
                ' out of this Select into the generic routing and toggling below.
                Select Case RibbonSetup.MainForm.DrawingMode
                    Case 1506
                        ' When EmptySetting differs from the polyline-edit setting, the command
                        ' point array is reset to two vertices with the current mouse point at
                        ' index 1, and the pick is consumed.
                        If RibbonSetup.EmptySetting <> StringTable.PolyEditSetting() Then
                            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(1) {}
                            RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.newMousePt
                            Return True
                        End If

                    Case 98431
                        ' Only Type 3 entities are cast to PolyLineObj and passed to
                        ' SelectPolyline; other types fall through to ordinary selection.
                        If tempEnt.Type = 3 Then
                            Dim polyLineEditSelectedEntity As PolyLineObj

                            polyLineEditSelectedEntity = CType(tempEnt, PolyLineObj)
                            My.Forms.MainForm.planlamaobj.SelectPolyline(polyLineEditSelectedEntity)

                            Return True
                        End If

                    ' Both modes store a fresh copy of the picked geometry in Arcs and the click
                    ' point in PickPoints, so the later command works on copies instead of the
                    ' drawing's own entities. Type 2 and unlisted types add nothing.
                    Case 15082, 15083
                        Select Case tempEnt.Type
                            Case 1
                                Dim l As Line = CType(tempEnt, Line)
                                Dim l2 As New Line
                                l2.StartPt = l.StartPt
                                l2.EndPt = l.EndPt
                                CType(l2, Entity).Type = 1
                                Arcs.Add(l2)
                                PickPoints.Add(RibbonSetup.MainForm.newMousePt)
                            Case 4
                                Dim c As Circle = CType(tempEnt, Circle)
                                Dim c2 As New Circle
                                c2.Center = c.Center
                                c2._radius = c._radius
                                CType(c2, Entity).Type = 4
                                Arcs.Add(c2)
                                PickPoints.Add(RibbonSetup.MainForm.newMousePt)

                            ' An arc is stored as a full circle with the same centre and radius,
                            ' typed 4, so the commands only ever receive lines and circles.
                            Case 44
                                Dim c As ArcEntity = CType(tempEnt, ArcEntity)
                                Dim c2 As New Circle
                                c2.Center = c.Center
                                c2._radius = c._Radius
                                CType(c2, Entity).Type = 4
                                Arcs.Add(c2)
                                PickPoints.Add(RibbonSetup.MainForm.newMousePt)
                            Case 3
                                Dim poly As PolyLineObj = CType(tempEnt, PolyLineObj)
                                ' A negative index means no segment was found; then neither
                                ' PickPoints nor Arcs gets an entry.
                                Dim selectedIndex As Integer = poly.GetClosestIndex(RibbonSetup.MainForm.newMousePt)

                                If selectedIndex > -1 Then
                                    PickPoints.Add(RibbonSetup.MainForm.newMousePt)

                                    If poly.Points(selectedIndex).Bulge = 0 Then
                                        ' --- dealing with STRAIGHT line
                                        Dim l As New Line
                                        l.StartPt = poly.Points(selectedIndex).Location
                                        ' The last vertex's segment wraps to vertex 0, closing the
                                        ' shape: with 4 points, index 3 gives a line from point 3
                                        ' to point 0.
                                        If selectedIndex < poly.Points.Count - 1 Then
                                            l.EndPt = poly.Points(selectedIndex + 1).Location
                                        Else
                                            l.EndPt = poly.Points(0).Location
                                        End If
                                        CType(l, Entity).Type = 1
                                        Arcs.Add(l)

                                    Else
                                        ' --- dealing with BULGE line
                                        Dim a As ArcEntity = poly.GetArcFromIndex(selectedIndex)
                                        ' A bulged segment is turned into its arc through
                                        ' GetArcFromIndex and then stored as the arc's full
                                        ' circle, just as for Type 44.
                                        Dim c As New Circle
                                        c.Center = a.Center
                                        c._radius = a._Radius
                                        CType(c, Entity).Type = 4
                                        Arcs.Add(c)

                                    End If


                                End If
                            Case 2

                        End Select

                        ' In mode 15082 the count in Arcs drives the prompts: the first pick asks
                        ' for the next item, the second asks for another, and a third calls
                        ' ExecuteFillet.
                        If RibbonSetup.MainForm.DrawingMode = 15082 Then
                            If Arcs.Count = 1 Then CadCommandHelper.SetCommandLineText(My.Resources.uyarikenarAl, Keys.None, GeometryHelpers.GetStr(My.Resources.secGenislikOn) & My.Resources.enterGecis)
                            If Arcs.Count = 2 Then CadCommandHelper.SetCommandLineText(My.Resources.uyarikenarAl, Keys.None, GeometryHelpers.GetStr(My.Resources.secGenislikArka) & My.Resources.enterGecis)
                            If Arcs.Count > 2 Then
                                ExecuteFillet()
                            End If
                        End If

                        ' In mode 15083 one item brings a prompt, and any second item calls
                        ' RunTangentCommand.
                        If RibbonSetup.MainForm.DrawingMode = 15083 Then
                            If Arcs.Count = 1 Then
                                CadCommandHelper.SetCommandLineText(My.Resources.uyarikenarAl, Keys.None, GeometryHelpers.GetStr(My.Resources.secTabla) & My.Resources.enterGecis)
                            End If
                            If Arcs.Count > 1 Then
                                RunTangentCommand()
                            End If
                        End If

                        ' Both modes consume the pick even when the entity type added nothing, so
                        ' such a click never toggles selection.
                        Return True

                End Select

                ' AndAlso keeps RouteEntityCommand from running in mode 0; a result of 1 means the
                ' command took the entity, so the view is refreshed and SecimKaresiCizilebilir is
                ' cleared before returning.
                If RibbonSetup.MainForm.DrawingMode <> 0 AndAlso RouteEntityCommand(tempEnt, EntityHandle) = 1 Then
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    Return True
                End If

                ' Entities on frozen or locked layers are never toggled, routed to the attribute
                ' form or passed to ApplyEntitySelection; they only reach the repaint at SUB3.
                If Not tempEnt._Layer.isFrozen And Not tempEnt._Layer.IsLocked Then

                    If tempEnt.Type = 48 Then
                        Dim selectedDirek As Direk = CType(tempEnt, Direk)
                        ' For a Type 48 entity with DirekNo above 0, a click more than 2 world
                        ' units left of its start point toggles DirekSablonSecildi and leaves the
                        ' entity itself unselected.
                        If RibbonSetup.MainForm.newMousePt.X < CType(selectedDirek, Line).StartPt.X - 2 And selectedDirek.DirekNo > 0 Then
                            If selectedDirek.DirekSablonSecildi Then
                                selectedDirek.DirekSablonSecildi = False
                            Else
                                selectedDirek.DirekSablonSecildi = True
                            End If
                            tempEnt.Selected = False
                        ElseIf tempEnt.Selected Then
                            tempEnt.Selected = False
                            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(EntityHandle) Then
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(EntityHandle)
                                CadCommandHelper.CommandCounter -= 1
                            End If
                        Else
                            tempEnt.Selected = True
                            If Not RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(EntityHandle) Then
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(EntityHandle)
                                CadCommandHelper.CommandCounter += 1
                            End If
                        End If
                    ElseIf tempEnt.Selected Then
                        tempEnt.Selected = False
                        If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(EntityHandle) Then
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(EntityHandle)
                            CadCommandHelper.CommandCounter -= 1
                        End If
                    Else
                        tempEnt.Selected = True
                        If Not RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(EntityHandle) Then
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(EntityHandle)
                            CadCommandHelper.CommandCounter += 1
                        End If
                    End If

                    ' Similar entities join SecilenCizgiler without touching CommandCounter or
                    ' their Selected flag, and duplicates are skipped.
                    If RibbonSetup.MainForm.selectSimilarEntities.Count > 0 Then
                        For Each similarEnt As Entity In RibbonSetup.MainForm.selectSimilarEntities
                            If Not RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(similarEnt.Handle) Then
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(similarEnt.Handle)
                            End If
                        Next
                    End If

                    ' A Type 9 pick in mode 2035 opens AttributeForm modally, centred on the
                    ' primary screen the first time (a 1920x1080 screen and a 400x300 form give
                    ' 760,390), otherwise at lastattributeLocation. Returning here skips
                    ' ApplyEntitySelection.
                    If tempEnt.Type = 9 And RibbonSetup.MainForm.DrawingMode = 2035 Then
                        Dim attrForm As New AttributeForm
                        If GeometryHelpers.lastattributeLocation.X = 0 And GeometryHelpers.lastattributeLocation.Y = 0 Then
                            attrForm.Location = New Point(CInt(Screen.PrimaryScreen.Bounds.Width / 2 - attrForm.Width / 2), CInt(Screen.PrimaryScreen.Bounds.Height / 2 - attrForm.Height / 2))
                        Else
                            attrForm.Location = GeometryHelpers.lastattributeLocation
                        End If
                        attrForm.BlockInsertSelected = CType(tempEnt, BlockInsert)
                        attrForm.ShowDialog()
                        Return True
                    End If

                    If My.Forms.MainForm.planlamaobj IsNot Nothing Then
                        My.Forms.MainForm.planlamaobj.CorlumanSecKareYazi = tempEnt
                    End If

                    ' A hatch that has just become selected in mode 0 stores its handle in
                    ' HatchSecimID before its command starts.
                    If tempEnt.Type = 10 And tempEnt.Selected And RibbonSetup.MainForm.DrawingMode = 0 Then
                        GeometryHelpers.HatchSecimID = CType(CType(tempEnt, Hatch), Entity).Handle
                        CadCommandHelper.StartCommand(StringTable.CachedString395())
                    End If

                    ApplyEntitySelection(EntityHandle, True)
                    LayerDrawing.RefreshLayerToolbar(tempEnt._Layer, tempEnt)

                    ' Either setting value triggers the follow-up command after the pick has been
                    ' applied.
                    If RibbonSetup.EmptySetting = StringTable.PolyEditSetting() Or RibbonSetup.EmptySetting = StringTable.CachedString433() Then
                        CadCommandHelper.HandleCommand(StringTable.FollowUpCommand())
                    End If
                End If

                GoTo SUB3

            End If ' if HitHandles.Count > 0 Then

#End Region ' IF POLY

            ' No hit at all: False is returned with no repaint.
            Return False

        End If
#End Region ' NOT POLY


#Region "IF Time for FAST ZOOM"
        ' Clearing the hit cache makes the next single pick call PickEntitiesAt again instead of
        ' reusing stale hits.
        HitHandles.Clear()
        EntityHandle = Nothing

        ' w and h are rounded down to even numbers, then to multiples of 4, with a minimum of 8.
        ' For example 37 becomes 36, 30 becomes 28 and 5 becomes 8. A width that is a multiple of
        ' 4 makes each RGB row 3*w bytes long and 4-byte aligned, matching OpenGL's default pack
        ' alignment, so the rows fill data with no padding.
        w = CInt(Int(w / 2) * 2)
        h = CInt(Int(h / 2) * 2)

        Dim w4_side As Integer = w Mod 4    'yatay eksende bukulen pixeller
        Dim h4_side As Integer = h Mod 4    'dikey eksende bukulen pixeller

        w -= w4_side
        h -= h4_side

        If w < 8 Then w = 8
        If h < 8 Then h = 8

        ' The buffer holds exactly w*h pixels of three bytes each, in the order glReadPixels
        ' writes them.
        Dim data(w * h * 3 - 1) As Byte

        ' When the shift-to-add setting is -1 and shift is not held on the main form, the old
        ' grips are dropped before the new window result.
        If RibbonSetup.GlobalSettings.Selection_Modes_UseShiftToAdd = -1 Then
            If RibbonSetup.MainForm.shiftBasili = False Then RibbonSetup.MainForm.SecimGrips.Clear()
        End If

        ' The background is scaled to 0..255 so it can be compared byte for byte; pixels matching
        ' it carry no entity.
        Dim bkRenk As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255

        ' Keys are handle strings, so the Contains checks below keep each entity in the set only
        ' once; adding an existing key to a Collection throws.
        Dim uniqueEntityCollection As New Collection

        Dim toplam_secilen_obj_adedi As Integer
        ' Each pass from STARTSECIM renders and reads back again, and the pass repeats while it
        ' found at least one new entity by colour, up to 100 passes.
        Dim trials As Integer = 1
STARTSECIM:

        ' Lighting, blending, dithering, fog, textures and stipple are switched off so every drawn
        ' pixel keeps its exact identifying colour; glPopAttrib restores them at the end of each
        ' pass.
        Gl.glPushAttrib(Gl.GL_ENABLE_BIT Or Gl.GL_COLOR_BUFFER_BIT)
        Gl.glDisable(Gl.GL_COLOR_MATERIAL)
        Gl.glDisable(Gl.GL_COLOR_LOGIC_OP)
        Gl.glDisable(Gl.GL_FOG)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        Gl.glDisable(Gl.GL_DITHER)
        Gl.glDisable(Gl.GL_LIGHTING)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_POLYGON_STIPPLE)
        Gl.glDisable(Gl.GL_CULL_FACE)
        Gl.glDisable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_ALPHA_TEST)

        ' Only new pixel hits in this pass are counted; entities added by the layer sweep below do
        ' not extend the loop.
        toplam_secilen_obj_adedi = 0

        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)

        Gl.glPushMatrix()
        ' Which display list is replayed depends on BlockEditBaslandi; only the non-block-edit
        ' path also calls SelectInRectangle, with the rectangle's y moved up by h.
        If Not RibbonSetup.MainForm.BlockEditBaslandi Then
            Gl.glCallList(RibbonSetup.ErrorCodeLocked)
            SelectInRectangle(x, y - h, w, h, shiftBasili, False)
        Else
            Gl.glCallList(RibbonSetup.ErrorCodeInvalid)
        End If

        Gl.glPopMatrix()

        ' OpenGL measures y from the bottom of the control, so the window y is flipped with the
        ' control's height.
        Gl.glReadPixels(x, RibbonSetup.MainForm.ActiveGlControl.Height - y, w, h, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, data)

        For i As Integer = 0 To w * h * 3 - 3 Step 3
            If data(i) <> bkRenk.X Or data(i + 1) <> bkRenk.Y Or data(i + 2) <> bkRenk.Z Then

                ' The three bytes form a 24-bit number, red lowest, and 1000000 is subtracted:
                ' bytes (64,66,15) give 64+16896+983040-1000000 = 0.
                Dim colorIndex As Integer = CInt(data(i)) + (CInt(data(i + 1)) << 8) + (CInt(data(i + 2)) << 16) - 1000000

                ' Colours without an entry in HandlesByColor are ignored.
                If CanvasDrawing.HandlesByColor.Contains(colorIndex.ToString) Then
                    EntityHandle = CType(CanvasDrawing.HandlesByColor.Item(colorIndex.ToString), IntPtr)

                    If Not uniqueEntityCollection.Contains(EntityHandle.ToString) Then

                        Dim b2yap As Boolean = True

                        ' Target is held as Object, so _Layer, BOundingBox and sirasirala are
                        ' resolved by late binding at run time.
                        Dim eles As Object = GCHandle.FromIntPtr(EntityHandle).Target
                        If eles IsNot Nothing Then
                            If eles._Layer.isFrozen = False And eles._Layer.IsLocked = False Then

                                ' Unless shiftBasili is set, a pixel hit alone is not enough; the
                                ' entity's whole bounding box must also lie inside rect1.
                                If Not shiftBasili Then
                                    b2yap = rect1.Contains(eles.BOundingBox)
                                End If

                                If b2yap = True Then
                                    toplam_secilen_obj_adedi += 1
                                    eles.sirasirala = 1
                                    uniqueEntityCollection.Add(EntityHandle, EntityHandle.ToString)
                                End If

                            End If
                        End If

                    End If
                End If
            End If
        Next

        ' Second sweep over visible, unfrozen layers: any unselected entity that has cizilebilir
        ' above -1, is not Type 12 and lies wholly inside rect1 is marked Selected and added. With
        ' EnhTabActive only types 46 and 48 are examined.
        For Each lay As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            If lay.IsVisible = True And lay.isFrozen = False Then
                For Each idx As IntPtr In lay.CollectionEntities
                    Dim selectedDent As GCHandle = GCHandle.FromIntPtr(idx)
                    Dim selectedEnt As Entity = CType(selectedDent.Target, Entity)

                    If selectedEnt IsNot Nothing Then

                        If selectedEnt.cizilebilir > -1 Then

                            Dim b2can As Boolean = False

                            If RibbonSetup.MainForm.EnhTabActive Then
                                Select Case selectedEnt.Type
                                    Case 46, 48
                                    Case Else
                                        b2can = True
                                End Select
                            End If

                            If b2can = False Then
                                If selectedEnt.Selected = False And selectedEnt.Type <> 12 Then

                                    Dim contains As Boolean = False

                                    If rect1.Contains(selectedEnt.BOundingBox) Then

                                        contains = True

                                    Else
                                        Dim yaniciersin As Boolean = rect1.IntersectsWith(selectedEnt.BOundingBox)

                                    End If

                                    If contains = True Then


                                        If Not uniqueEntityCollection.Contains(idx.ToString) Then
                                            selectedEnt.Selected = True
                                            uniqueEntityCollection.Add(idx, idx.ToString)
                                        End If
                                    End If

                                End If
                            End If 'If b2can = False Then

                        End If
                    End If
                Next
            End If ' check if layer visible/frozen
        Next

        ' Attributes are restored before deciding whether to stop, so both exits and the next pass
        ' start from the saved state.
        Gl.glPopAttrib()
        If toplam_secilen_obj_adedi = 0 Then GoTo ENDSECIM

        trials += 1
        If trials > 100 Then GoTo ENDSECIM

        GoTo STARTSECIM
#End Region


ENDSECIM:

        ' When the property palette is visible, an array is sized to the number of collected
        ' entities other than types 12, 120 and 121, capped at the palette limit. For example, 250
        ' eligible entities with a limit of 100 give 100 empty slots, and none give an empty
        ' array.
        If GeometryHelpers.PropertyForm IsNot Nothing Then
            If GeometryHelpers.PropertyForm.Visible = True Then
                GeometryHelpers.PropertyForm.PropertyGridObjeArray = New Object(0) {}
                For Each ele As Object In uniqueEntityCollection
                    Dim selectedDent As GCHandle = GCHandle.FromIntPtr(CType(ele, IntPtr))
                    Dim selectedEnt As Entity = CType(selectedDent.Target, Entity)

                    Select Case selectedEnt.Type
                        Case 12, 120, 121
                            Continue For
                        Case Else
                            tt += 1

                    End Select

                Next

                If tt > RibbonSetup.GlobalSettings.Selection_Modes_ObjectLimitPropPalette Then tt = RibbonSetup.GlobalSettings.Selection_Modes_ObjectLimitPropPalette
                GeometryHelpers.PropertyForm.PropertyGridObjeArray = New Object(tt - 1) {}
                For i As Integer = 0 To tt - 1
                    GeometryHelpers.PropertyForm.PropertyGridObjeArray(i) = New Object
                    GeometryHelpers.PropertyForm.PropertyGridObjeArray(i) = Nothing
                Next
            End If ' if prop = visible
        End If ' if prop <> nothing

        ' In mode 15082, more than two selected lines call ExecuteFillet and return False without
        ' the repaint at SUB3.
        If RibbonSetup.MainForm.DrawingMode = 15082 Then
            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 2 Then
                ExecuteFillet()
                Return False
            End If
        End If
        tt = 0
        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
            If My.Forms.MainForm.planlamaobj.obje_ IsNot Nothing Then
                ' BlockInserts is rebuilt from scratch and then filled below with collected block
                ' inserts whose block name contains Sasde; String.Contains compares ordinally,
                ' whatever Option Compare says.
                My.Forms.MainForm.planlamaobj.obje_.BlockInserts = New System.Collections.Generic.List(Of BlockInsert)
            End If
        End If

        Dim sadell_secilsede As Boolean = False
        Dim sadell_tt As Integer = 0

        For Each ele As Object In uniqueEntityCollection

            Dim eleHandle As IntPtr = CType(ele, IntPtr)
            Dim selectedDent As GCHandle = GCHandle.FromIntPtr(eleHandle)
            Dim selectedEnt As Entity = CType(selectedDent.Target, Entity)


            If selectedEnt.Type = 9 Then

                ' Any exception while checking the block name skips only that entity's
                ' BlockInserts entry; the per-mode handling below still runs for it.
                Try

                    If CType(selectedEnt, BlockInsert).blok1.Name.Contains("Sasde") Then


                        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
                            If My.Forms.MainForm.planlamaobj.obje_ IsNot Nothing Then

                                If My.Forms.MainForm.planlamaobj.obje_.BlockInserts IsNot Nothing Then
                                    If My.Forms.MainForm.planlamaobj.obje_.BlockInserts.Contains(selectedEnt) = False Then
                                        My.Forms.MainForm.planlamaobj.obje_.BlockInserts.Add(selectedEnt)

                                    End If

                                End If
                            End If
                        End If

                    End If
                Catch ex As Exception

                End Try


            End If


            ' Modes 1524 to 1528 collect nothing; mode 0 adds grips, palette entries and selection
            ' for entities on unlocked, unfrozen layers; other modes offer each entity to
            ' RouteEntityCommand first and select it only when the command declines.
            Select Case RibbonSetup.MainForm.DrawingMode

                Case 1524, 1525, 1526, 1528

                Case 0

                    If selectedEnt._Layer.isFrozen = False And selectedEnt._Layer.IsLocked = False Then


                        AddGrips(selectedEnt)

                        If GeometryHelpers.PropertyForm IsNot Nothing Then
                            If GeometryHelpers.PropertyForm.Visible = True Then
                                ' Palette slots are filled in collection order until the array
                                ' sized above is full; later entities are still selected but not
                                ' shown in the palette.
                                If tt < GeometryHelpers.PropertyForm.PropertyGridObjeArray.Count Then
                                    GeometryHelpers.PropertyForm.PropertyGridObjeArray(tt) = selectedEnt
                                    tt += 1
                                End If
                            End If
                        End If
                        selectedEnt.Selected = True
                        If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(eleHandle) = False Then
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(eleHandle)
                            CadCommandHelper.CommandCounter += 1
                        End If
                    End If

                Case Else
                    If RouteEntityCommand(selectedEnt, eleHandle) = 1 Then
                        sadell_secilsede = True
                    Else
                        selectedEnt.Selected = True
                        If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(eleHandle) = False Then
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(eleHandle)
                            CadCommandHelper.CommandCounter += 1
                        End If
                    End If

            End Select

            sadell_tt += 1
            If tt > RibbonSetup.GlobalSettings.Selection_Modes_ObjectLimitPropPalette Then
                Exit For
            End If
        Next

        ' tt ends as the total number of collected entities, and the collection is released.
        tt = uniqueEntityCollection.Count
        uniqueEntityCollection = Nothing

        ' When any entity was taken by a command, the command points are reset to a single vertex
        ' and the view is repainted. The function returns before the palette update and before
        ' SUB3, so DrawSelection is not called.
        If sadell_secilsede = True Then

            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
            Return True

        End If
        If RibbonSetup.MainForm.DrawingMode = 0 Then
            If GeometryHelpers.PropertyForm IsNot Nothing Then
                If GeometryHelpers.PropertyForm.Visible = True Then
                    If GeometryHelpers.PropertyForm.PropertyGridObjeArray IsNot Nothing Then
                        If GeometryHelpers.PropertyForm.PropertyGridObjeArray.Count > 0 Then
                            Try
                                ' Any exception while handing the array to the property form is
                                ' ignored, and the selection itself stays as built.
                                GeometryHelpers.PropertyForm.selectedObjects = GeometryHelpers.PropertyForm.PropertyGridObjeArray
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If
            End If

        End If

        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
            If My.Forms.MainForm.planlamaobj.obje_ IsNot Nothing Then
                ' BlockInserts was recreated above whenever obje_ exists, so it is never Nothing
                ' here; its count feeds the status text, and the Kalem lists are reset to no
                ' selection.
                Dim BlockObjects As System.Collections.Generic.List(Of BlockInsert) = My.Forms.MainForm.planlamaobj.obje_.BlockInserts

                My.Forms.MainForm.planlamaobj.obje_.Text = BlockObjects.Count & My.Resources.adetteNesneSecildi
                My.Forms.MainForm.planlamaobj.obje_.SayiLbl.ForeColor = Color.Red
                My.Forms.MainForm.planlamaobj.obje_.SayiLbl.BackColor = Color.White
                My.Forms.MainForm.planlamaobj.obje_.SayiLbl.Text = StringTable.SelectionLabelText()
                My.Forms.MainForm.planlamaobj.obje_.Kalem.Visible = False
                My.Forms.MainForm.planlamaobj.obje_.Kalem.SelectedIndex = -1

                My.Forms.MainForm.planlamaobj.obje_.KalemRenk.SelectedIndex = -1

            End If
        End If

' Common ending for a consumed or processed pick and for the window path: the draw list is
' rebuilt, the control repainted, the background image saved, and only then is the selection
' overlay drawn on top.
SUB3:
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

        SceneRenderer.DrawSelection()

        Return True

    End Function

#End Region
End Module
End Namespace
