' Two grip-selection routines that work on the main form's active page. SelectInRectangle walks
' each visible, unfrozen, unlocked layer and resolves every stored entity pointer through a
' GCHandle. For each entity whose bounding box touches the rectangle, it records the grips lying
' inside into the form's SecimGrips and SelectedGrips lists, flags them on the entity, notes the
' handle in SelectedGlListNo and then repaints. PickAtPoint uses OpenGL selection mode to redraw
' only the coordinate-axis gizmo inside a small pick region around the cursor, then turns the
' nearest named hit into a HitIndex value. Neither routine returns anything; both leave their
' results in shared form and module state for later code to read.
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Tao.OpenGl
Imports ObjLib


Namespace App
Partial Module EntityCommands



    ''' <summary>
    ''' Only appends to the form's selection lists and never clears them, so entries from earlier
    ''' calls stay; a fresh selection needs SecimGrips, SelectedGrips and SelectedGlListNo emptied
    ''' beforehand.
    ''' </summary>
    Public Sub SelectInRectangle(ByVal r As RectangleF)  '''' gripleri cerceveleyen secim

        '' gripleri cerceveleyen secim

        Dim SecCount As Integer = 100

        ' Placeholder entry with ObjeNo 0, GripNo 0 and the origin as its point; when SecimGrips
        ' starts empty, the grips found below begin at index 1.
        Dim SecInfo As New SecimInfo
        SecInfo.Pt = New Vector
        SecInfo.ObjeNo = 0
        SecInfo.GripNo = 0
        SecInfo.Pt = New Vector(0, 0, 0)
        RibbonSetup.MainForm.SecimGrips.Add(SecInfo) '' 1. grip numarasız secilir

        '' diğer gripleri secer
        SecInfo = New SecimInfo

        ' Hidden, frozen or locked layers are skipped entirely, so none of their entities can gain
        ' grips here.
        For Each ly As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values

            If ly.IsVisible = True And ly.isFrozen = False And ly.IsLocked = False Then

                For Each ValuePointer As IntPtr In ly.CollectionEntities
                    ' Each pointer must come from a GCHandle that is still allocated; the handle
                    ' is only read here, never freed.
                    Dim gch As GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(ValuePointer)
                    Dim ent As Entity = gch.Target

                    ' Coarse bounding-box filter; grips are still tested one by one below, so an
                    ' entity that merely crosses the rectangle may yield no grips at all.
                    If r.Contains(ent.BOundingBox) = True Or r.IntersectsWith(ent.BOundingBox) = True Then
                        ''nesnein herhangi bir gripi cercevenin icine dahil mi
                        ''dahil ise grip numarsı kayıt degeri grip numarasıdır

                        If Not RibbonSetup.MainForm.SecimGrips.Count <= SecCount Then
                            ' Exit For leaves only this layer's entity loop once SecimGrips holds
                            ' more than 100 entries, and each later layer stops at its first
                            ' qualifying entity; since the test comes before adding, one entity
                            ' can push the count past 100, e.g. 95 entries plus a polyline with 20
                            ' inside vertices gives 115.
                            Exit For
                        End If

                        ' Grip numbers differ by type: lines use 1 and 2, circles, ellipses and
                        ' blocks use 1, arcs use 1 to 3, and vertex-based types use the zero-based
                        ' vertex index.
                        Select Case ent.Type

                            Case EntityTypeEnum.line
                                Dim Lin As Line

                                Lin = ent

                                ' Both end flags are cleared first, so an end that falls outside
                                ' the rectangle ends up unselected even if it was selected before.
                                Lin.Select1 = False
                                Lin.select2 = False

                                ' Contains(x, y) tests only X and Y, so Z is ignored; the left and
                                ' top edges count as inside, the right and bottom edges do not.
                                If r.Contains(Lin.StartPt.X, Lin.StartPt.Y) Then
                                    Dim sif As New SecimInfo
                                    sif.Pt = New Vector
                                    sif.ObjeNo = ent.Handle
                                    sif.GripNo = 1
                                    sif.Pt = New Vector
                                    sif.Pt = Lin.StartPt
                                    ' SecimGrips entries carry the grip's location in Pt, while
                                    ' the matching SelectedGrips entry holds only the handle and
                                    ' grip number.
                                    RibbonSetup.MainForm.SecimGrips.Add(sif)
                                    sif = Nothing
                                    ' A line with both ends inside adds its handle here and again
                                    ' for the end grip, so SelectedGlListNo can hold it twice.
                                    RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                    Lin.Select1 = True
                                    Dim SecimInfo As New SecimInfo
                                    SecimInfo.ObjeNo = ent.Handle
                                    SecimInfo.GripNo = 1
                                    RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo)
                                    SecimInfo = Nothing
                                End If

                                ' Continue For jumps to the next entity of the layer loop,
                                ' skipping the end grip when the end point lies outside.
                                If Not r.Contains(CType(Lin.EndPt.X, Single), CType(Lin.EndPt.Y, Single)) Then Continue For

                                Dim sif2 As New SecimInfo
                                sif2.Pt = New Vector
                                sif2.ObjeNo = ent.Handle
                                sif2.GripNo = 2
                                sif2.Pt = New Vector
                                sif2.Pt = Lin.EndPt
                                RibbonSetup.MainForm.SecimGrips.Add(sif2)
                                sif2 = Nothing
                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                Lin.select2 = True
                                Dim SecimInfo2 As New SecimInfo
                                SecimInfo2.ObjeNo = ent.Handle
                                SecimInfo2.GripNo = 2
                                RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo2)
                                SecimInfo2 = Nothing

                            Case EntityTypeEnum.polyline, EntityTypeEnum.Hatch

                                Dim poly As PolyLineObj
                                poly = CType(ent, PolyLineObj)

                                ' The handle is listed before any vertex is tested, so a polyline
                                ' or hatch touching the rectangle is listed even when none of its
                                ' vertices lie inside.
                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)


                                ' Clearing pass: each vertex is read into a local, its flag
                                ' changed, and assigned back to Points(m) so the list holds the
                                ' change.
                                For m = 0 To poly.Points.Count - 1
                                    Dim pv As PolylineVertex = poly.Points(m)
                                    pv.Selected = False
                                    poly.Points(m) = pv
                                Next


                                ' Second pass flags the inside vertices; GripNo is the zero-based
                                ' index m, so the first vertex gets GripNo 0, the same number as
                                ' the placeholder, and only ObjeNo tells them apart.
                                For m = 0 To poly.Points.Count - 1

                                    If r.Contains(CType(poly.Points(m).Location.X, Single), CType(poly.Points(m).Location.Y, Single)) Then
                                        Dim pv As PolylineVertex = poly.Points(m)
                                        pv.Selected = True
                                        poly.Points(m) = pv

                                        ' Two separate entries are built for the two lists, and
                                        ' neither carries a Pt.
                                        Dim sif3 As New SecimInfo
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SelectedGrips.Add(sif3)
                                        sif3 = New SecimInfo
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SecimGrips.Add(sif3)
                                    End If
                                Next




                            ' Handled like polylines: the handle is listed unconditionally, all
                            ' vertex flags are cleared, then the inside vertices are flagged with
                            ' zero-based grip numbers.
                            Case EntityTypeEnum.MultiLine
                                Dim poly As MultiLine
                                poly = CType(ent, MultiLine)

                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)

                                For m = 0 To poly.Points.Count - 1
                                    Dim pv As PolylineVertex = poly.Points(m)
                                    pv.Selected = False
                                    poly.Points(m) = pv
                                Next


                                For m = 0 To poly.Points.Count - 1

                                    If r.Contains(CType(poly.Points(m).Location.X, Single), CType(poly.Points(m).Location.Y, Single)) Then
                                        Dim pv As PolylineVertex = poly.Points(m)
                                        pv.Selected = True
                                        poly.Points(m) = pv


                                        ' Unlike the polyline case, the same sif3 variable is
                                        ' added to both lists after setting the same fields again.
                                        Dim sif3 As New SecimInfo
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SelectedGrips.Add(sif3)
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SecimGrips.Add(sif3)

                                    End If
                                Next

                            ' Splines follow the same clear-then-flag pattern over Points, again
                            ' with zero-based grip numbers.
                            Case EntityTypeEnum.Spline
                                Dim poly As Spline
                                poly = CType(ent, Spline)

                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)

                                For m = 0 To poly.Points.Count - 1
                                    Dim pv As PolylineVertex = poly.Points(m)
                                    pv.Selected = False
                                    poly.Points(m) = pv
                                Next


                                For m = 0 To poly.Points.Count - 1

                                    If r.Contains(CType(poly.Points(m).Location.X, Single), CType(poly.Points(m).Location.Y, Single)) Then
                                        Dim pv As PolylineVertex = poly.Points(m)
                                        pv.Selected = True
                                        poly.Points(m) = pv

                                        Dim sif3 As New SecimInfo
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SelectedGrips.Add(sif3)
                                        sif3.ObjeNo = ent.Handle
                                        sif3.GripNo = m
                                        RibbonSetup.MainForm.SecimGrips.Add(sif3)

                                    End If
                                Next


                            ' A circle offers only its centre as grip 1.
                            Case EntityTypeEnum.circle
                                Dim cic As Circle

                                cic = ent

                                ' A centre outside the rectangle moves on to the next entity with
                                ' nothing recorded and the handle not listed.
                                If Not r.Contains(CType(cic.Center.X, Single), CType(cic.Center.Y, Single)) Then Continue For

                                Dim sif As New SecimInfo
                                sif.Pt = New Vector
                                sif.ObjeNo = ent.Handle
                                sif.GripNo = 1
                                sif.Pt = New Vector
                                sif.Pt = cic.Center
                                RibbonSetup.MainForm.SecimGrips.Add(sif)
                                sif = Nothing
                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                Dim SecimInfo As New SecimInfo
                                SecimInfo.ObjeNo = ent.Handle
                                SecimInfo.GripNo = 1
                                RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo)
                                SecimInfo = Nothing

                            ' An arc can yield up to three grips, each tested on its own: centre
                            ' 1, start point 2, end point 3.
                            Case EntityTypeEnum.arc
                                Dim arc1 As ArcEntity
                                arc1 = ent

                                If r.Contains(CType(arc1.Center.X, Single), CType(arc1.Center.Y, Single)) Then
                                    Dim sif1 As New SecimInfo
                                    sif1.Pt = New Vector
                                    sif1.ObjeNo = ent.Handle
                                    sif1.GripNo = 1
                                    sif1.Pt = New Vector
                                    sif1.Pt = arc1.Center
                                    RibbonSetup.MainForm.SecimGrips.Add(sif1)
                                    sif1 = Nothing
                                    RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                    Dim SecimInfo1 As New SecimInfo
                                    SecimInfo1.ObjeNo = ent.Handle
                                    SecimInfo1.GripNo = 1
                                    RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo1)
                                    SecimInfo1 = Nothing

                                End If

                                ' Start grip = centre + radius·(cos, sin) of the start angle,
                                ' taken in radians as Math.Cos expects; for centre (10,5), radius
                                ' 2 and start angle 0 this gives (12,5).
                                Dim ac1 As Vector = arc1.Center + New Vector(arc1._Radius * Cos(arc1._StartAngle), arc1._Radius * Sin(arc1._StartAngle), 0)


                                If r.Contains(CType(ac1.X, Single), CType(ac1.Y, Single)) Then
                                    Dim sif As New SecimInfo
                                    sif.Pt = New Vector
                                    sif.ObjeNo = ent.Handle
                                    sif.GripNo = 2
                                    sif.Pt = New Vector
                                    sif.Pt = ac1
                                    RibbonSetup.MainForm.SecimGrips.Add(sif)
                                    sif = Nothing
                                    RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                    Dim SecimInfo As New SecimInfo
                                    SecimInfo.ObjeNo = ent.Handle
                                    SecimInfo.GripNo = 2
                                    RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo)
                                    SecimInfo = Nothing

                                End If

                                ' End grip is built the same way from the end angle; with the same
                                ' arc and an end angle of π/2 it lands at (10,7).
                                Dim ac2 As Vector = arc1.Center + New Vector(arc1._Radius * Cos(arc1._EndAngle), arc1._Radius * Sin(arc1._EndAngle), 0)

                                ' When only the centre or start grip was inside, the handle is
                                ' already listed; an end point outside just ends this entity's
                                ' handling.
                                If Not r.Contains(CType(ac2.X, Single), CType(ac2.Y, Single)) Then Continue For


                                Dim sif2 As New SecimInfo
                                sif2.Pt = New Vector
                                sif2.ObjeNo = ent.Handle
                                sif2.GripNo = 3
                                sif2.Pt = New Vector
                                sif2.Pt = ac2
                                RibbonSetup.MainForm.SecimGrips.Add(sif2)
                                sif2 = Nothing
                                RibbonSetup.MainForm.SelectedGlListNo.Add(ent.Handle)
                                Dim SecimInfo2 As New SecimInfo
                                SecimInfo2.ObjeNo = ent.Handle
                                SecimInfo2.GripNo = 3
                                RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo2)
                                SecimInfo2 = Nothing

                            ' An ellipse offers only its centre as grip 1, and unlike lines,
                            ' circles and arcs its handle is not added to SelectedGlListNo.
                            Case EntityTypeEnum.ellipse
                                Dim el1 As Ellipse
                                el1 = ent

                                If Not r.Contains(CType(el1.m_center.X, Single), CType(el1.m_center.Y, Single)) Then Continue For

                                Dim sif As New SecimInfo
                                sif.Pt = New Vector
                                sif.ObjeNo = ent.Handle
                                sif.GripNo = 1
                                sif.Pt = New Vector
                                sif.Pt = el1.m_center
                                RibbonSetup.MainForm.SecimGrips.Add(sif)
                                sif = Nothing
                                Dim SecimInfo As New SecimInfo
                                SecimInfo.ObjeNo = ent.Handle
                                SecimInfo.GripNo = 1
                                RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo)
                                SecimInfo = Nothing

                            ' A block insert offers only its origin as grip 1; its handle is also
                            ' not added to SelectedGlListNo.
                            Case EntityTypeEnum.block_reference

                                Dim bl As BlockInsert

                                bl = ent

                                ' Exit Select ends this entity's handling, with the same effect as
                                ' Continue For in the other cases, because nothing follows the
                                ' Select block in the loop.
                                If Not r.Contains(CType(bl.Origin.X, Single), CType(bl.Origin.Y, Single)) Then Exit Select


                                Dim sif As New SecimInfo
                                sif.Pt = New Vector
                                sif.ObjeNo = ent.Handle
                                sif.GripNo = 1
                                sif.Pt = New Vector
                                sif.Pt = bl.Origin
                                RibbonSetup.MainForm.SecimGrips.Add(sif)
                                sif = Nothing
                                Dim SecimInfo As New SecimInfo
                                SecimInfo.ObjeNo = ent.Handle
                                SecimInfo.GripNo = 1
                                RibbonSetup.MainForm.SelectedGrips.Add(SecimInfo)
                                SecimInfo = Nothing

                        End Select

                    End If
                Next
            End If
        Next

        ' Repaints once after all layers so the newly flagged grips become visible.
        RibbonSetup.MainForm.glControlPaint()
    End Sub



    ''' <summary>
    ''' x and y are control pixel coordinates with y counted from the top; the result goes to the
    ''' shared HitIndex, and while Shift is held nothing is changed.
    ''' </summary>
    Public Sub PickAtPoint(ByVal x As Integer, ByVal y As Integer)

        Dim SelectedObjectCode As Integer = 0

        ' Picking runs only when DrawingMode is 0 and Nesne3DVar is set; otherwise HitIndex keeps
        ' its previous value.
        If Not RibbonSetup.MainForm.DrawingMode = 0 Then Exit Sub
        If Not RibbonSetup.MainForm.Nesne3DVar Then Exit Sub

        If Not RibbonSetup.MainForm.shiftBasili Then

            Dim ViewPortSize As Integer
            ' Reset first so that every path below that finds no known gizmo part leaves HitIndex
            ' at 0.
            HitIndex = 0


            Dim Oran As Single

            Oran = (RibbonSetup.MainForm.activePage.activeViewPort.width / RibbonSetup.MainForm.activePage.activeViewPort.Height)

            'OPENGL SELECT KODU

            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            ' Both buffers are cleared and drawing is aimed at the back buffer, so nothing from
            ' the pick pass shows in the visible image.
            Gl.glDrawBuffer(Gl.GL_BACK)


            Gl.glDisable(Gl.GL_CULL_FACE)

            Gl.glCullFace(Gl.GL_BACK)

            ' A VB array bound of MaxPoints gives MaxPoints+1 elements, so passing MaxPoints as
            ' the size keeps OpenGL's hit writes inside the array.
            Dim parBuff_GL(MaxPoints) As Integer

            Gl.glSelectBuffer(MaxPoints, parBuff_GL)

            ' In GL_SELECT nothing is rasterised; each primitive inside the pick volume produces a
            ' hit record in parBuff_GL instead.
            Gl.glRenderMode(Gl.GL_SELECT)


            Gl.glInitNames()

            ' One name must be on the stack for glLoadName calls in the drawing code to replace; a
            ' hit still carrying this 0 has no object name and is ignored below.
            Gl.glPushName(0)



            Gl.glMatrixMode(Gl.GL_PROJECTION)

            ' Saves the current projection so it can be restored at the pop below once the pick
            ' pass is done.
            Gl.glPushMatrix()


            Gl.glLoadIdentity()


            Dim VPdummy As ObjLib.ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort

            ' y is flipped because OpenGL counts rows from the bottom; with a 600-pixel-high
            ' control, y = 100 becomes 500. The pick matrix multiplies the current matrix, so it
            ' must follow glLoadIdentity and come before the projection, narrowing it to an 8x8
            ' pixel region.
            Glu.gluPickMatrix(x, RibbonSetup.MainForm.SimpleOpenGlControl1.Height - y, 8, 8, PickViewport)

            SceneRenderer.ApplyProjection(VPdummy)
            ' dist is handed to the gizmo drawers so that the pick geometry is sized the same way
            ' as in normal drawing.
            Dim dist As Double = ViewRenderer.ComputeZoomScale()


            ' Only the gizmo is drawn in this pass, so only its parts can be hit; a mode not
            ' listed here draws nothing and gets no hits.
            Select Case RibbonSetup.MainForm.CoordinatTransMode

                Case CoordinatTrans3DTypeEnum.ViewDirectionBiewer
                    UcsGizmoRenderer.DrawAxesWithCones(RibbonSetup.MainForm.activePage.activeViewPort, dist)

                Case CoordinatTrans3DTypeEnum.TargetPoint
                    UcsGizmoRenderer.DrawAxesWithDisks(RibbonSetup.MainForm.activePage.activeViewPort, dist)

                Case CoordinatTrans3DTypeEnum.Free3d
                    UcsGizmoRenderer.DrawAxesWithPoints(RibbonSetup.MainForm.activePage.activeViewPort, dist)

            End Select
            ' Popping restores the projection saved before the pick matrix was applied.
            Gl.glMatrixMode(Gl.GL_PROJECTION)

            Gl.glPopMatrix()

            Gl.glMatrixMode(Gl.GL_MODELVIEW)


            ' Leaving select mode returns the number of hit records, which is -1 if the buffer
            ' overflowed; a zero or negative count means the loop below never runs.
            ViewPortSize = Gl.glRenderMode(Gl.GL_RENDER)

            ' Resetting the Projection Matrix to use
            ' modelview matrix again
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)

            If Not ViewPortSize = 0 Then


                Dim mn As Double = 1.0E+30


                ' Reads each record as four integers (name count, minimum depth, maximum depth,
                ' one name), which holds while the name stack stays one deep; record i = 2 reads
                ' its depth at index 5 and its name at index 7. The smallest depth with a non-zero
                ' name wins.
                For i As Long = 1 To ViewPortSize
                    If parBuff_GL((i - 1) * 4 + 1) < mn And Not parBuff_GL((i - 1) * 4 + 3) = 0 Then

                        mn = parBuff_GL((i - 1) * 4 + 1)
                        SelectedObjectCode = parBuff_GL((i - 1) * 4 + 3)
                    End If

                Next i


                ' The twelve codes below are matched to HitIndex values in three groups of four,
                ' one group per axis as the trailing comments mark; any other non-zero code falls
                ' to Case Else and leaves HitIndex at 0.
                If Not SelectedObjectCode = 0 Then

                    Select Case SelectedObjectCode

                        Case -89673211
                            HitIndex = 9083   'Component3D.x_yukari
                            Exit Sub
                        Case -89673212
                            HitIndex = 9080   'Component3D.x_sol
                            Exit Sub
                        Case -89673213
                            HitIndex = 9081   'Component3D.x_sag
                            Exit Sub
                        Case -89673214
                            HitIndex = 9082   'Component3D.x_asagi
                            Exit Sub

                        Case -89673215
                            HitIndex = 9087   'Component3D.y_yukari
                            Exit Sub
                        Case -89673216
                            HitIndex = 9084   'Component3D.y_sol
                            Exit Sub
                        Case -89673217
                            HitIndex = 9085   'Component3D.y_sag
                            Exit Sub
                        Case -89673218
                            HitIndex = 9086   'Component3D.y_asagi
                            Exit Sub

                        Case -89673219
                            HitIndex = 9091   'Component3D.z_yukari
                            Exit Sub
                        Case -89673220
                            HitIndex = 9088   'Component3D.z_sol
                            Exit Sub
                        Case -89673221
                            HitIndex = 9089   'Component3D.z_sag
                            Exit Sub
                        Case -89673222
                            HitIndex = 9090   'Component3D.z_asagi

                            Exit Sub

                        Case Else

                    End Select

                Else
                    ' Reached when there were hits but every one still carried the base name 0.
                    HitIndex = 0
                End If
            End If



        End If
    End Sub

End Module
End Namespace
