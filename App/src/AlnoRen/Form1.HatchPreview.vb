' Builds a draft hatch preview from the regions under the cursor, and also holds OpenGL
' display-list helpers for block editing and a few small form handlers. HatchTaslakPreview picks
' boundary regions from EntityCommands.Texts. It copies their segments from
' EntityCommands.Dimensions, shifted so they are relative to the hatch origin, and merges them
' into HatchTabForm's running HatchRegionsPrev and HatchSegmentsPrev collections. It then calls
' HatchTaslakList, which records the draft hatch into the display list named by
' RibbonSetup.ErrorCodeOffline, translated back by that origin. When no region is hit,
' TaslakHatcSil deletes that list instead. Option Compare Text makes string comparisons here, such
' as the tab-text check, case-insensitive.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Security.Permissions
Imports Tao.OpenGl
Imports System.Runtime.InteropServices
Imports System.Runtime
Imports ObjLib
Imports App

Namespace AlnoRen
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' State carries over between calls. Each call toggles the picked regions in
    ''' HatchTabForm.HatchRegionsPrev and appends its segments to HatchSegmentsPrev, so the draft
    ''' grows or shrinks with each pick.
    ''' </summary>
    Public Sub HatchTaslakPreview()
        Dim HatchSinir_temp As New Collection
        Dim HatchSegmentleri_temp As New Collection


        ' This is a 1-based index into EntityCommands.Texts. It stays 0 in mode 1600 when no
        ' region contains the mouse point.
        Dim selectRegion As Integer = 0

        If RibbonSetup.MainForm.DrawingMode = 1600 Then
            ' The huge starting area lets the first containing region win, and later ones replace
            ' it only if smaller. For nested regions of area 100 and 40 that both contain the
            ' mouse, 40 is picked. On a tie, the strict comparison keeps the earlier index.
            Dim arealar As Double = 999999999999.0

            For I = 1 To EntityCommands.Texts.Count
                If GeometryHelpers.TestPtinPolygon(EntityCommands.Texts(I).segmentPtler, RibbonSetup.MainForm.newMousePt) Then
                    If EntityCommands.Texts(I).RegionArea < arealar Then
                        selectRegion = I
                        arealar = EntityCommands.Texts(I).RegionArea
                    End If
                End If

            Next

            If selectRegion = 0 Then
                ' The preview lists are cleared and the method leaves before any hatch state is
                ' touched.
                TaslakHatcSil()
                Exit Sub
            ElseIf selectRegion <> 0 Then

                Dim SelReg As reginfo = EntityCommands.Texts(selectRegion)
                SelReg.MainRegion = True
                Dim IcRegs As New ArrayList
                ' A region counts as inner only if every one of its segment points lies inside the
                ' picked polygon. One point outside excludes it, so partly overlapping regions are
                ' left out.
                For I = 1 To EntityCommands.Texts.Count
                    If I <> selectRegion Then
                        Dim IcidemiReg As Boolean = True
                        Dim SubReg As reginfo = EntityCommands.Texts(I)
                        For J = 0 To SubReg.segmentPtler.Count - 1
                            Dim pt As Vector = SubReg.segmentPtler(J)
                            If GeometryHelpers.TestPtinPolygon(SelReg.segmentPtler, pt) = False Then
                                IcidemiReg = False
                                Exit For

                            End If
                        Next
                        If IcidemiReg Then IcRegs.Add(SubReg)

                    End If
                Next

                ' Every region flagged MainRegion is added, including the one just flagged.
                ' Segment numbers are de-duplicated per region while keeping their first-seen
                ' order.
                For Each reg As reginfo In EntityCommands.Texts
                    If reg.MainRegion = True Then

                        Dim AddedList As New ArrayList
                        For J = 0 To reg.segmentNolar.Count - 1
                            If AddedList.Contains(reg.segmentNolar(J)) = False Then AddedList.Add(reg.segmentNolar(J))
                        Next

                        HatchSinir_temp.Add(AddedList)

                    End If
                Next
                ' Inner regions are appended after the main ones, so the boundary list starts with
                ' the outer boundaries.
                For Each reg As reginfo In EntityCommands.Texts
                    If reg.MainRegion = False AndAlso IcRegs.Contains(reg) Then
                        Dim AddedList As New ArrayList
                        For J = 0 To reg.segmentNolar.Count - 1
                            If AddedList.Contains(reg.segmentNolar(J)) = False Then AddedList.Add(reg.segmentNolar(J))

                        Next

                        HatchSinir_temp.Add(AddedList)
                    End If
                Next

            End If
        End If
        ' In mode 1602 every region becomes a boundary, and selectRegion is forced to 1 so the
        ' first region is used below.
        If RibbonSetup.MainForm.DrawingMode = 1602 Then
            selectRegion = 1
            For Each reg As reginfo In EntityCommands.Texts
                Dim AddedList As New ArrayList
                For J = 0 To reg.segmentNolar.Count - 1
                    If AddedList.Contains(reg.segmentNolar(J)) = False Then AddedList.Add(reg.segmentNolar(J))

                Next
                HatchSinir_temp.Add(AddedList)
            Next
        End If
        ' Once a draft exists, its origin becomes the default, so later picks share one origin
        ' with the segments already collected.
        If HatchTabForm.TaslakHatch.ID <> 0 Then
            RibbonSetup.MainForm.Default_HatchOrigin = HatchTabForm.TaslakHatch.Origin
        End If
        Dim HatchOrigin As Vector = RibbonSetup.MainForm.Default_HatchOrigin
        Dim Pts As Vector() = EntityCommands.Texts(selectRegion).Points
        Dim ptArray(Pts.Count - 1) As PolylineVertex
        For I = 0 To Pts.Count - 1
            ptArray(I).Location = New Vector(Pts(I).x, Pts(I).y, 0.0)
            ptArray(I).Bulge = 0.0
        Next

        ' Each boundary holds segment numbers, which key into EntityCommands.Dimensions as
        ' strings.
        For Each arr In HatchSinir_temp
            For mm = 0 To arr.count - 1
                Dim Seg_temp As SegmentlerStr = EntityCommands.Dimensions(arr(mm).ToString)
                ' Segments are stored under their SecimID string, so a segment already taken from
                ' another boundary in this call is skipped.
                If HatchSegmentleri_temp.Contains(Seg_temp.SecimID) Then Continue For
                Seg_temp.Selected = True
                Dim apointlarimiz As New Collection
                For m4 = 1 To Seg_temp.points.Count
                    ' Points are made relative to the hatch origin, and HatchTaslakList translates
                    ' back by Origin. For example, point (105,20) with origin (100,0) is stored as
                    ' (5,20).
                    apointlarimiz.Add(Seg_temp.points(m4) - HatchOrigin)
                Next

                Seg_temp.points = apointlarimiz
                apointlarimiz = Nothing
                Select Case Seg_temp.Obje.type
                    Case EntityType.line
                        Dim sp As Vector
                        Dim ep As Vector
                        ' SecimPtNo sets the direction: 1 keeps the stored point order, and any
                        ' other value reverses the line.
                        If Seg_temp.SecimPtNo = 1 Then
                            sp = Seg_temp.points(1)
                            ep = Seg_temp.points(2)
                        Else
                            sp = Seg_temp.points(2)
                            ep = Seg_temp.points(1)
                        End If
                        Dim obje As New Line
                        obje.Type = EntityType.line
                        obje.StartPt = New Vector(sp.X, sp.Y, sp.Z)
                        obje.EndPt = New Vector(ep.X, ep.Y, ep.Z)
                        Seg_temp.Obje = obje
                        HatchSegmentleri_temp.Add(Seg_temp, Seg_temp.SecimID.ToString)

                    Case EntityType.polyline3d, EntityType.polylines
                        ' Both polyline kinds are rebuilt as a flat polylines object, with z set
                        ' to 0 and no bulge.
                        Dim yeniarray(Seg_temp.points.Count - 1) As PolylineVertex
                        For i = 1 To Seg_temp.points.Count
                            yeniarray(i - 1).Location = New Vector(Seg_temp.points(i).X, Seg_temp.points(i).Y, 0)
                            yeniarray(i - 1).Bulge = 0
                        Next
                        Dim obje As New PolyLineObj
                        obje.Type = EntityType.polylines
                        obje.Points = yeniarray
                        ' The array is declared with upper bound Count, giving Count+1 slots. It
                        ' is filled from index 1, which leaves index 0 at its default.
                        obje.vertexler = New PolylineVertex(obje.Points.Count) {}

                        For i = 1 To Seg_temp.points.Count
                            obje.vertexler(i).Location = Seg_temp.points(i)
                        Next
                        Seg_temp.Obje = obje
                        HatchSegmentleri_temp.Add(Seg_temp, Seg_temp.SecimID.ToString)

                    Case EntityType.Circle, EntityType.Arc
                        Dim sp As Vector
                        Dim ep As Vector
                        sp = Seg_temp.points(1)
                        ep = Seg_temp.points(2)
                        ' Coincident first and last points make a full circle; otherwise the
                        ' segment is an arc. The centre is shifted by the same origin as the
                        ' points.
                        If sp.x = ep.x And sp.y = ep.y And sp.Z = ep.Z Then
                            Dim obje As New Circle
                            obje.Type = EntityType.Circle
                            obje.Center = Seg_temp.Obje.Center - HatchOrigin
                            obje.radius = Seg_temp.Obje.radius
                            Seg_temp.Obje = obje
                            HatchSegmentleri_temp.Add(Seg_temp, Seg_temp.SecimID.ToString)

                        Else
                            Dim obje As New ArcEntity
                            obje.Type = EntityType.Arc
                            obje.Center = Seg_temp.Obje.Center - HatchOrigin
                            obje.Radius = Seg_temp.Obje.radius
                            Dim ReferanceVec As New Vector(1, 0, 0)
                            Dim ara As New Vector
                            ara = (Seg_temp.points(1) - obje.Center)
                            ' The start and end angles are measured from the +X axis and scaled by
                            ' PI/180 from degrees to radians, so a returned 90 becomes about
                            ' 1.5708.
                            Dim aci_temp As Double = ReferanceVec.getAngle(ara.norm) * Math.PI / 180
                            ReferanceVec = New Vector(1, 0, 0)
                            ara = (Seg_temp.points(2) - obje.Center)
                            Dim aci_temp2 As Double = ReferanceVec.getAngle(ara.norm) * Math.PI / 180

                            obje.StartAngle = aci_temp
                            obje.EndAngle = aci_temp2

                            Seg_temp.Obje = obje
                            HatchSegmentleri_temp.Add(Seg_temp, Seg_temp.SecimID.ToString)
                        End If

                End Select

            Next
        Next
        ' A zero scale is replaced by 1 before it is copied onto the draft.
        If RibbonSetup.MainForm.Default_HatchScale = 0.0 Then RibbonSetup.MainForm.Default_HatchScale = 1.0
        ' For a new preview, the origin is set only when at least one region was picked.
        If HatchTabForm.TaslakHatch.ID = 0 Then
            For Each reg In HatchSinir_temp
                HatchTabForm.TaslakHatch.Origin = HatchOrigin
                Exit For
            Next
        End If
        With HatchTabForm.TaslakHatch
            ' A nonzero ID marks the draft as existing, so the next call keeps its origin as the
            ' default.
            .ID = -3487934
            ._Layer = activePage.LayerCollection(Global.App.Resources.StringTable.DefaultLayerName())
            ._Color = New AciColor(256)
            ._PatternName = RibbonSetup.MainForm.Default_HatchPattern
            .HatchScale = RibbonSetup.MainForm.Default_HatchScale
            .HatchAngle = RibbonSetup.MainForm.Default_HatchAngle
            ._LineTypeScale = RibbonSetup.MainForm.activePage.ActiveLineTypeScale
            .Regions = HatchSinir_temp
            .Segments = HatchSegmentleri_temp
        End With

        ' These run on the regions and segments gathered in this call only, before they are merged
        ' into the accumulated collections.
        HatchTabForm.TaslakHatch.HatchRegionBul(False)
        HatchTabForm.TaslakHatch.HatchRegionSirala()

        ' This is a toggle merge. A new region equal to a stored one is removed from
        ' HatchRegionsPrev; otherwise it is added. Picking the same region twice therefore adds it
        ' and then removes it. Equality needs an exact area, the same point count and the same x/y
        ' at each index, so the same polygon starting at a different vertex counts as different.
        For Each reg In HatchTabForm.TaslakHatch.Regions
            Dim aynisi As Boolean = False
            Dim sayac As Integer = 0
            For Each reg2 In HatchTabForm.HatchRegionsPrev
                sayac += 1
                If reg.RegionArea = reg2.RegionArea Then
                    If reg.segmentPtler.Count = reg2.segmentPtler.Count Then
                        Dim farkliyor As Boolean = False
                        For sayaci = 0 To reg.segmentPtler.Count - 1

                            If reg.segmentPtler(sayaci).x - reg2.segmentPtler(sayaci).x <> 0 Or reg.segmentPtler(sayaci).y - reg2.segmentPtler(sayaci).y <> 0 Then
                                farkliyor = True
                                Exit For
                            End If

                        Next
                        If farkliyor = False Then
                            aynisi = True
                            Exit For
                        End If
                    End If
                End If

            Next
            If aynisi = False Then
                HatchTabForm.HatchRegionsPrev.Add(reg)
            Else
                ' sayac holds the 1-based position of the matching entry at the moment the scan
                ' stopped.
                HatchTabForm.HatchRegionsPrev.Remove(sayac)
            End If
        Next

        ' Segments are renumbered to follow the stored ones. If HatchSegmentsPrev holds 3, the
        ' next segment gets SecimID 4 and key "4". Segments are only appended, even when their
        ' region was toggled off.
        For Each Sg In HatchTabForm.TaslakHatch.Segments
            Sg.SecimID = HatchTabForm.HatchSegmentsPrev.Count + 1
            HatchTabForm.HatchSegmentsPrev.Add(Sg, Sg.SecimID.ToString)
        Next
        With HatchTabForm.TaslakHatch
            ' The draft now points at the accumulated collections rather than this call's
            ' temporary ones.
            .Regions = HatchTabForm.HatchRegionsPrev
            .Segments = HatchTabForm.HatchSegmentsPrev
        End With

        HatchSinir_temp = Nothing
        HatchSegmentleri_temp = Nothing
        HatchTabForm.TaslakHatch.BBoxupdate()

        ' The hatch display list is rebuilt first, then the draft list is re-recorded.
        SceneRenderer.BuildHatchDisplayList()
        HatchTaslakList()

    End Sub
    Public Sub HatchTaslakList()
        ' The old list is deleted and then recompiled under the same name. GL_COMPILE records the
        ' commands without drawing them.
        Tao.OpenGl.Gl.glDeleteLists(RibbonSetup.ErrorCodeOffline, 1)
        Tao.OpenGl.Gl.glNewList(RibbonSetup.ErrorCodeOffline, Tao.OpenGl.Gl.GL_COMPILE)
        If RibbonSetup.MainForm.HatchImage = True Then
            HatchTabForm.TaslakHatch.HatchImage = True
        Else
            HatchTabForm.TaslakHatch.HatchImage = False
        End If
        Tao.OpenGl.Gl.glPushMatrix()
        ' This translation restores the origin offset that was subtracted from every segment
        ' point.
        Tao.OpenGl.Gl.glTranslated(HatchTabForm.TaslakHatch.Origin.x, HatchTabForm.TaslakHatch.Origin.y, HatchTabForm.TaslakHatch.Origin.z)
        ' The active drawing colour takes its r, g and b from LastPoint's x, y and z, with full
        ' alpha.
        GeometryHelpers.colorActivedrawingcolor.gl_r = RibbonSetup.LastPoint.x
        GeometryHelpers.colorActivedrawingcolor.gl_g = RibbonSetup.LastPoint.y
        GeometryHelpers.colorActivedrawingcolor.gl_b = RibbonSetup.LastPoint.z
        GeometryHelpers.colorActivedrawingcoloralpha = 1
        ' Triangulation, bounding-box update, regen and drawalt all run inside the list compile,
        ' so whatever they emit is recorded.
        HatchTabForm.TaslakHatch.RegenTriangulate()
        HatchTabForm.TaslakHatch.BBoxupdate()
        HatchTabForm.TaslakHatch.regen()
        HatchTabForm.TaslakHatch.drawalt()

        Tao.OpenGl.Gl.glPopMatrix()
        Tao.OpenGl.Gl.glEndList()
    End Sub
    ''' <summary>
    ''' Removes both the draft hatch list and the list named by ErrorCodeUnknown.
    ''' </summary>
    Public Sub TaslakHatcSil()
        Tao.OpenGl.Gl.glDeleteLists(RibbonSetup.ErrorCodeOffline, 1)
        Tao.OpenGl.Gl.glDeleteLists(RibbonSetup.ErrorCodeUnknown, 1)
    End Sub

    Public Function getCameraPos() As Vector
        ' The active viewport is applied before cameraPos is read and returned.
        SceneRenderer.ApplyViewport(activePage.activeViewPort)
        Return cameraPos
    End Function

    Private Sub RouteKeyEvent2(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Key events routed here are handled as key-up by CanvasEventHandlers.
        CanvasEventHandlers.OnKeyUp(sender, e)
    End Sub

    ''' <summary>
    ''' Records every entity of the named block into the display list named by ErrorCodeInvalid,
    ''' replacing any earlier contents.
    ''' </summary>
    Public Sub LayerGL_BlockEdit(ByVal BlockName As String)


        Gl.glDeleteLists(RibbonSetup.ErrorCodeInvalid, 1)
        Gl.glNewList(RibbonSetup.ErrorCodeInvalid, Gl.GL_COMPILE)
        Dim selectedBlock As Block = BlokCollection(BlockName)


        For Each ObjHandle As IntPtr In selectedBlock.Objects
            ' Block objects are stored as GCHandle pointers, and FromIntPtr plus Target recovers
            ' each entity.
            Dim obj As GCHandle = GCHandle.FromIntPtr(ObjHandle)
            Dim obj1 As Entity = obj.Target
            ' Line width comes from the entity's layer. Colour is white, or red when the entity is
            ' selected.
            Gl.glLineWidth(activePage.LayerCollection(obj1.Layer).Kalinlik)
            Gl.glColor3f(1, 1, 1)
            If obj1.Selected = True Then Gl.glColor3f(1, 0, 0)

            Select Case obj1.Type

                Case EntityType.line, EntityType.polylines, EntityType.circle, EntityType.MultiLine, EntityType.polyline3d, EntityType.RayLine, EntityType.ConstLine, EntityType.Arc
                    obj1.drawalt()

                ' These types replay their own display list, named by the entity ID, with no extra
                ' transform.
                Case 7, 10, 11, 18, 19

                    Gl.glPushMatrix()
                    Gl.glCallList(obj1.ID)
                    Gl.glPopMatrix()


                Case EntityType.blockinsert
                    Dim ent2 As BlockInsert = obj1
                    Gl.glPushMatrix()
                    Gl.glTranslated(ent2.Origin.x, ent2.Origin.y, ent2.Origin.Z)
                    ' A nonzero fixscale gives a uniform scale of fixscale over the viewport's
                    ' ScaleFactor.x, so 2 over 4 becomes 0.5 on all axes. Otherwise the insert's
                    ' own per-axis scale is used.
                    If ent2.fixscale <> 0 Then
                        Gl.glScalef(ent2.fixscale / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.x, ent2.fixscale / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.x, ent2.fixscale / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X)
                    Else
                        Gl.glScalef(ent2.Scale.x, ent2.Scale.y, ent2.Scale.z)
                    End If
                    ' The transform order is translate, scale, then rotate in degrees about X,
                    ' then Y, then Z.
                    Gl.glRotated(ent2.Angle.x, 1, 0, 0)
                    Gl.glRotated(ent2.Angle.y, 0, 1, 0)
                    Gl.glRotated(ent2.Angle.z, 0, 0, 1)
                    Gl.glCallList(obj1.ID)
                    Gl.glPopMatrix()


                ' The remaining listed types draw nothing in this list.
                Case EntityType.point
                Case EntityType.camera
                Case EntityType.annodimension
                Case EntityType.lwpolyline
                Case EntityType.attdef
                Case EntityType.light
                Case EntityType.xline
                Case EntityType.ray
                Case EntityType.solid3d
                Case EntityType.dimension
            End Select

        Next

        Gl.glEndList()

    End Sub


    Private Sub RefreshSelectedTab(sender As Object, e As EventArgs)
        ' Refreshes the tab strip. Page info is updated unless the tab text equals StartMenu, a
        ' comparison made case-insensitive by Option Compare Text.
        If PageTabs.SelectedTab IsNot Nothing Then
            PageTabs.Refresh()
            If PageTabs.SelectedTab.Text <> StartMenu Then
                bilgileriGuncelle()
            End If
        End If

    End Sub


End Class
End Namespace
