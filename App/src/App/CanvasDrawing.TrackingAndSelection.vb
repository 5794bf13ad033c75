' Builds object-tracking angle sets for a picked point and draws the drag-selection rectangle
' while gathering the entities inside it by colour picking. AddTrackingPoint appends an entry to
' the main form's SecimOTracks array holding polar-increment angles and, when Extension snap is
' on, the directions of lines and polyline segments in EntityCommands.HitHandles, then redraws the
' overlay. DrawSelectionWindow switches the active viewport to TOP to turn the mouse position into
' a world point, has CollectEntitiesUnderCursor refill HitHandles, redraws entities, rectangle,
' cursor and highlights, and restores the previous view. CollectEntitiesUnderCursor renders
' through SelectInRectangle, reads the pixels back and maps each pixel colour to a handle through
' HandlesByColor. HitHandles is thus shared state: AddTrackingPoint uses whatever the last
' collection left in it.
Option Compare Text
Imports ObjLib
Imports Tao.OpenGl
Imports System.Runtime.InteropServices

Namespace App
Partial Module CanvasDrawing

    Private Structure SlotState
        Dim Origin As Vector
        Dim Slot As Integer
        Dim [Step] As Integer
        Dim Sides As Integer
        Dim Scale As Double
        Dim IsClosed As Boolean
    End Structure

    Public Structure PointArrays
        Dim Points() As Vector
        Dim Directions() As Vector
    End Structure

    ''' <summary>
    ''' Records w as a new tracking point and builds its candidate angle list, all in radians, then
    ''' makes it the current tracking point.
    ''' </summary>
    Public Sub AddTrackingPoint(ByVal w As Vector)
        ' The array grows by one and the new entry sits at the old count, e.g. three entries give
        ' ReDim 0 To 3 and x = 3.
        Dim x As Integer = RibbonSetup.MainForm.SecimOTracks.Count
        ReDim Preserve RibbonSetup.MainForm.SecimOTracks(0 To x)
        RibbonSetup.MainForm.SecimOTracks(x).Pt = w
        RibbonSetup.MainForm.CurrentSecimOTracksNo = x


        RibbonSetup.MainForm.SecimOTracks(x).Acilar = New ArrayList

        ' Polar angles run from 0 up to 360 minus the increment, so an increment of 90 adds 0, 90,
        ' 180 and 270 degrees as 0, π/2, π and 3π/2.
        If RibbonSetup.MainForm.OTRACK Or RibbonSetup.MainForm.OTRACK_GECICI Then

            Dim StopA As Double = 360 - RibbonSetup.MainForm.PolarIncrementAngle
            Dim StepA As Double = RibbonSetup.MainForm.PolarIncrementAngle
            For State As Double = 0 To StopA Step StepA
                RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(State * Math.PI / 180)
            Next

            ' Additional polar angles are appended after the increments without a duplicate check.
            For i = 0 To RibbonSetup.MainForm.PolarAcilar.Count - 1
                RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(RibbonSetup.MainForm.PolarAcilar(i) * Math.PI / 180)
            Next
        End If

        'Snap modu - Extension
        Dim osnap As ObjSnaps
        osnap = Nothing
        ' Temporary snap modes take precedence over the persistent ones.
        If RibbonSetup.MainForm.OSNAP_GECICI Then
            osnap = RibbonSetup.MainForm.OSNAP_MODES_GECICI
        Else
            osnap = RibbonSetup.MainForm.OSNAP_MODES
        End If

        If osnap.Extension Then
            If EntityCommands.HitHandles.Count > 0 Then
                Dim girdi As Entity
                Dim hnd As GCHandle

                For i = 0 To EntityCommands.HitHandles.Count - 1
                    ' Each stored IntPtr is turned back into its GCHandle so the entity object can
                    ' be reached.
                    hnd = GCHandle.FromIntPtr(EntityCommands.HitHandles(i))
                    girdi = hnd.Target
                    Select Case (girdi.Type)
                        Case ObjectType.LINE
                            Dim obj As Line = girdi
                            Dim v5 As ObjLib.Vector = obj.StartPt - obj.EndPt
                            Dim v9 As ObjLib.Vector = v5.norm
                            ' GetAngle's result is treated as degrees and converted; both the line
                            ' direction and its reverse are added so tracking runs both ways.
                            ' Contains compares doubles exactly, so nearly equal angles can both
                            ' be stored.
                            Dim t8 As Double = GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), v9) * Math.PI / 180

                            If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(t8) Then
                                RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(t8)
                            End If

                            t8 = GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), v9 * -1) * Math.PI / 180
                            If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(t8) Then
                                RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(t8)
                            End If

                        Case ObjectType.PLINE
                            Dim obj As PolyLineObj = girdi
                            Dim v5 As New ObjLib.Vector
                            Dim v6 As New ObjLib.Vector
                            ' Only a vertex within 0.01 of w counts, and Exit For stops at the
                            ' first such vertex.
                            For k = 0 To obj.Points.Count - 1
                                Dim v9 As ObjLib.Vector = w - obj.Points(k).Location
                                Dim uz As Double = v9.Lenght
                                If uz < 0.01 Then
                                    Dim k1 As Double
                                    ' v5 points to the previous vertex and v6 to the next; at the
                                    ' ends of a closed polyline v5 wraps to the opposite end,
                                    ' while at the last vertex v6 points back to the previous
                                    ' vertex.
                                    Select Case (k)
                                        Case 0
                                            If obj._Closed Then
                                                v9 = obj.Points(obj.Points.Count - 1).Location - w
                                                v5 = v9.norm
                                            End If
                                            v9 = obj.Points(k + 1).Location - w
                                            v6 = v9.norm
                                        Case obj.Points.Count - 1
                                            If obj._Closed Then
                                                v9 = obj.Points(0).Location - w
                                                v5 = v9.norm
                                            End If
                                            v9 = obj.Points(k - 1).Location - w
                                            v6 = v9.norm
                                        Case Else
                                            v9 = obj.Points(k - 1).Location - w
                                            v5 = v9.norm
                                            v9 = obj.Points(k + 1).Location - w
                                            v6 = v9.norm
                                    End Select

                                    ' For an open polyline's end vertex v5 keeps its initial value
                                    ' from New, and this length test decides whether it
                                    ' contributes.
                                    If v5.Lenght > 0 Then
                                        k1 = GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), v5) * Math.PI / 180
                                        If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(k1) Then
                                            RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(k1)
                                        End If
                                        ' The opposite direction is k1 + π with no wrap, so stored
                                        ' angles can exceed 2π.
                                        If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(k1 + Math.PI) Then
                                            RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(k1 + Math.PI)
                                        End If
                                    End If

                                    If v6.Lenght > 0 Then
                                        Dim k2 As Double
                                        k2 = GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), v6) * Math.PI / 180

                                        If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(k2) Then
                                            RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(k2)
                                        End If

                                        If Not RibbonSetup.MainForm.SecimOTracks(x).Acilar.Contains(k2 + Math.PI) Then
                                            RibbonSetup.MainForm.SecimOTracks(x).Acilar.Add(k2 + Math.PI)
                                        End If
                                    End If
                                    Exit For
                                End If
                            Next
                    End Select
                Next
            End If
        End If
        ' Tracking points are always stored with a +Z surface normal.
        RibbonSetup.MainForm.SecimOTracks(x).ObjeNo = 1
        RibbonSetup.MainForm.currentOTRACTPt = w
        RibbonSetup.MainForm.SecimOTracks(x).YuzeyNormal = New ObjLib.Vector(0, 0, 1)
        ' Redraws the overlay so the new tracking point and its angles appear at once.
        DrawOverlay(New Point(0, 0), RibbonSetup.MainForm.newMousePt)
    End Sub

    Public Sub ProcessEntity(ByVal w As Entity)
    End Sub

    ''' <summary>
    ''' Draws the rubber-band rectangle from the press point MousePt to the current mouse position,
    ''' refreshing the hit list and highlights before swapping buffers.
    ''' </summary>
    Public Sub DrawSelectionWindow(ByVal w As MouseEventArgs)
        Dim ilkPt As ObjLib.Vector = RibbonSetup.MainForm.MousePt
        Dim prevview As ViewPortName = RibbonSetup.MainForm.activePage.activeViewPort.View
        ' The view is forced to TOP only while the mouse position is unprojected, so both corners
        ' lie in the same plan coordinates.
        RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.TOP
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Dim ikincipt As ObjLib.Vector = PickWorldPoint(w.X, w.Y, RibbonSetup.MainForm.activePage.activeViewPort)

        'CROSSİNG OR WİNDOW SELECTİON
        Dim CrossinOrWindow As Boolean = False

        ' The flag is False only when the drag goes toward +X and −Y in world space; every other
        ' direction gives True, which is passed on as the last argument of SelectInRectangle.
        If Not (ilkPt.X < ikincipt.X And ilkPt.Y > ikincipt.Y) Then
            CrossinOrWindow = True
        End If


        'seçim penceresinin büyüklü ve merkezini hesaplıyoruz.
        Dim genislik As Double = Math.Abs((w.X - RibbonSetup.MainForm.MouseWinPt.X))
        Dim yukseklik As Double = Math.Abs((w.Y - RibbonSetup.MainForm.MouseWinPt.Y))
        ' The centre is the pixel midpoint with VB rounding, e.g. X values 100 and 301 give 200.5,
        ' stored as 200.
        Dim mx As Integer = (w.X + RibbonSetup.MainForm.MouseWinPt.X) / 2
        Dim my As Integer = (w.Y + RibbonSetup.MainForm.MouseWinPt.Y) / 2

        ' The previous view is restored before collecting, so picking renders the scene as the
        ' user sees it.
        RibbonSetup.MainForm.activePage.activeViewPort.View = prevview
        'BLOK SECIMI ÖZELLİKLİ SEÇİM
        If Not (RibbonSetup.MainForm.ZOOM_OUT Or RibbonSetup.MainForm.ZOOM_IN) Then
            ' No hits are collected while zooming, leaving HitHandles as it was.
            CollectEntitiesUnderCursor(mx, my, genislik, yukseklik, CrossinOrWindow)
        End If

        Gl.glPushMatrix()
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST)
        Gl.glLineWidth(1)


        'MOUSE WİNDOW POİNTİNE BAKARAK HESAPLARIZ
        DrawViewPortFrame(RibbonSetup.MainForm.activePage.activeViewPort)

        ' Any button other than Left marks the rectangle as being drawn.
        If w.Button <> MouseButtons.Left Then
            RibbonSetup.MainForm.secimkaresiciziliyor = True
        End If

        If Not (RibbonSetup.MainForm.zoombasla) Then
            If Not (RibbonSetup.MainForm.ZOOM_OUT Or RibbonSetup.MainForm.ZOOM_IN) Then
                'bir önceki viewporta geçiyoruz
                DrawActiveEntities(prevview, ViewPortName.TOP)
            End If
        End If

        Gl.glLineWidth(1)
        Dim fgc As ObjLib.Vector = RibbonSetup.GlobalSettings.Selection_Window_SelectionColor
        Dim fgk As ObjLib.Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
        ' A selection colour equal to a pure white or pure black background is replaced by its
        ' opposite so the fill stays visible.
        If fgk.X = 1 And fgk.Y = 1 And fgk.Z = 1 Then
            If fgc.X = 1 And fgc.Y = 1 And fgc.Z = 1 Then
                fgc.X = 0
                fgc.Y = 0
                fgc.Z = 0
            End If
        End If
        If fgk.X = 0 And fgk.Y = 0 And fgk.Z = 0 Then
            If fgc.X = 0 And fgc.Y = 0 And fgc.Z = 0 Then
                fgc.X = 1
                fgc.Y = 1
                fgc.Z = 1
            End If
        End If

        ' The setting is a transparency percentage; 25 gives alpha 0.75.
        Dim myopacty = 1 - (RibbonSetup.GlobalSettings.Selection_Window_SelectionAreaOpacity / 100)
        Gl.glColor4f(fgc.X, fgc.Y, fgc.Z, myopacty)

        ' TOP is applied again so the rectangle is drawn in the same plan coordinates as ilkPt and
        ' ikincipt.
        RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.TOP
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Dim startX, startY, endX, endY As Double

        ' Colour and dashing depend only on the X direction, whereas the flag passed to collection
        ' also tests Y.
        If ilkPt.X > ikincipt.X Then ' yani crossing seçim olursa

            Dim fgc2 As ObjLib.Vector = RibbonSetup.GlobalSettings.Selection_Window_CrossingSelectionColor
            Gl.glColor4f(fgc2.X, fgc2.Y, fgc2.Z, myopacty)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
        End If

        ' Sorting the corners keeps the vertex order the same for every drag direction, so the
        ' polygon always has the same winding under back-face culling.
        If ilkPt.X < ikincipt.X Then
            startX = ilkPt.X
            endX = ikincipt.X
        Else
            endX = ilkPt.X
            startX = ikincipt.X
        End If

        If ilkPt.Y < ikincipt.Y Then
            startY = ilkPt.Y
            endY = ikincipt.Y
        Else
            endY = ilkPt.Y
            startY = ikincipt.Y
        End If

#Region "Bu Bölümün Devam Ettiği Kısımda Seçim Yapılıyor"
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)

        Gl.glEnable(Gl.GL_CULL_FACE)
        Gl.glCullFace(Gl.GL_BACK)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)

        Gl.glBegin(Gl.GL_POLYGON)
        Gl.glVertex3d(startX, startY, 0)
        Gl.glVertex3d(endX, startY, 0)
        Gl.glVertex3d(endX, endY, 0)
        Gl.glVertex3d(startX, endY, 0)
        Gl.glEnd()

        ' The outline uses LastPoint's components as an RGB colour.
        Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3d(startX, startY, 0)
        Gl.glVertex3d(endX, startY, 0)
        Gl.glVertex3d(endX, endY, 0)
        Gl.glVertex3d(startX, endY, 0)
        Gl.glEnd()

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
#End Region

        'Secim kareleri çiziliyor
        Gl.glLineWidth(1)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glColor4f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z, 0.7)

        ' A small crosshair of half-length LineWidth is drawn at the cursor only when SonSeciliObj
        ' is Nothing.
        If RibbonSetup.MainForm.SonSeciliObj Is Nothing Then

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(ikincipt.X - RibbonSetup.LineWidth, ikincipt.Y, ikincipt.Z)
            Gl.glVertex3f(ikincipt.X + RibbonSetup.LineWidth, ikincipt.Y, ikincipt.Z)

            Gl.glVertex3f(ikincipt.X, ikincipt.Y - RibbonSetup.LineWidth, ikincipt.Z)
            Gl.glVertex3f(ikincipt.X, ikincipt.Y + RibbonSetup.LineWidth, ikincipt.Z)
            Gl.glEnd()

        End If


        ' −1 is VB's True, so the aperture box of half-size CursorZ is drawn only when the setting
        ' holds True.
        If RibbonSetup.GlobalSettings.Drafting_SnapSetting_DisplaySnapAperture = -1 Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(1, &HAAAA)
            Gl.glBegin(Gl.GL_LINE_LOOP)
            Gl.glVertex3f(ikincipt.X - RibbonSetup.CursorZ, ikincipt.Y - RibbonSetup.CursorZ, ikincipt.Z)
            Gl.glVertex3f(ikincipt.X + RibbonSetup.CursorZ, ikincipt.Y - RibbonSetup.CursorZ, ikincipt.Z)

            Gl.glVertex3f(ikincipt.X + RibbonSetup.CursorZ, ikincipt.Y + RibbonSetup.CursorZ, ikincipt.Z)
            Gl.glVertex3f(ikincipt.X - RibbonSetup.CursorZ, ikincipt.Y + RibbonSetup.CursorZ, ikincipt.Z)
            Gl.glEnd()
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        End If

        ' Option Compare Text makes these string cases match without regard to letter case.
        Select Case RibbonSetup.EmptySetting 'seçili objeler varsa
            Case App.Resources.StringTable.CachedString430()
                If EntityCommands.HitHandles.Count > 0 Then
                    ' Cached dimensions, scratch items and the segment counter are reset only when
                    ' the hit count differs from the previous call.
                    If EntityCommands.HitHandles.Count <> RibbonSetup.MainForm.prevsecilennesnecount Then
                        EntityCommands.Dimensions.Clear()
                        SelectionOps.ScratchCollection.Clear()
                        EntitySegmenter.SegmentCounter = 0
                    End If

                    SelectionOps.BuildDisplayList()

                    If SelectionOps.PendingSelectionIds.Count <> 0 Then
                        For i = 0 To SelectionOps.PendingSelectionIds.Count - 1
                            SelectionOps.DrawHighlight(SelectionOps.PendingSelectionIds(i))
                        Next
                    End If

                End If

                ' The count is saved so the next call can tell whether the hit set changed size.
                RibbonSetup.MainForm.prevsecilennesnecount = EntityCommands.HitHandles.Count

            Case App.Resources.StringTable.CachedString433()  ' yer işaretleme aktifse
                If EntityCommands.HitHandles.Count = 0 Then Exit Select
                Dim girdi As Entity
                Dim hnd As GCHandle
                For i = 0 To EntityCommands.HitHandles.Count - 1
                    hnd = GCHandle.FromIntPtr(EntityCommands.HitHandles(i))
                    girdi = hnd.Target
                    ' Each hit entity is tested against the two world corners of the rectangle.
                    SelectionPicker.PickEntityInWindow(ilkPt, ikincipt, girdi, True)
                Next

        End Select

        'Ön Yüzeye rengi çiziyoruz
        RibbonSetup.MainForm.ActiveGlControl.SwapBuffers()
        Gl.glPopMatrix()

        ' Restores the user's view and viewport and re-enables depth testing turned off above.
        RibbonSetup.MainForm.activePage.activeViewPort.View = prevview
        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        Gl.glEnable(Gl.GL_DEPTH_TEST)
    End Sub


    ''' <summary>
    ''' Fills EntityCommands.HitHandles with the entities whose identifier colours appear in the
    ''' pixel rectangle centred on (mx, my). Any exception is swallowed, leaving HitHandles with
    ''' whatever was collected so far.
    ''' </summary>
    Public Sub CollectEntitiesUnderCursor(ByVal mx As Integer, ByVal my As Integer, ByVal genislik As Integer, ByVal yukseklik As Integer, ByVal aa As Boolean)
        Try
            '4 kat oranına indirgiyoruz ki çok kasmasın
            genislik -= (genislik Mod 4)
            ' Sizes are rounded down to multiples of 4, e.g. 203 becomes 200; with OpenGL's
            ' default pack alignment of 4 this also keeps each RGB row at 3·width bytes with no
            ' padding, matching the buffer below.
            yukseklik -= (yukseklik Mod 4)
            Dim SizeOfByte As Integer = Marshal.SizeOf(GetType(Byte))
            ' Three bytes per pixel, one each for R, G and B as read by glReadPixels.
            ReDim EntityCommands.Palette(genislik * yukseklik * SizeOfByte * 3 - 1)
            EntityCommands.HitHandles.Clear()

            ' Lighting, blending, dithering, fog, textures and stipples are disabled so each drawn
            ' pixel keeps its exact colour; the attributes are restored before reading back.
            Gl.glPushAttrib(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_ENABLE_BIT)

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

            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)

            Gl.glPushMatrix()
            If Not (RibbonSetup.MainForm.BlockEditBaslandi) Then
                Gl.glCallList(RibbonSetup.ErrorCodeLocked)
                HandlesByColor.Clear()
                ' The rectangle is passed by its top-left pixel corner; the decode loop below
                ' relies on HandlesByColor being refilled during this call.
                EntityCommands.SelectInRectangle(mx - (genislik / 2), my - (yukseklik / 2), genislik, yukseklik, aa, False)
            Else
                Gl.glCallList(RibbonSetup.ErrorCodeInvalid)
            End If
            ' The background is scaled to 0–255 so it can be compared with the read bytes.
            Dim fgg As ObjLib.Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255
            Gl.glPopMatrix()
            Gl.glPopAttrib()

            ' OpenGL's pixel origin is the bottom-left, so the window Y is flipped using the
            ' control height.
            Gl.glReadPixels(mx - (genislik / 2), RibbonSetup.MainForm.ActiveGlControl.Height - my - (yukseklik / 2), genislik, yukseklik, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, EntityCommands.Palette)

            For i = 0 To genislik * yukseklik * 3 - 3 Step 3
                If Not (EntityCommands.Palette(i) = fgg.X And EntityCommands.Palette(i + 1) = fgg.Y And EntityCommands.Palette(i + 2) = fgg.Z) Then 'zemin rengi değilse
                    ' Colours decode as R + G·256 + B·65536 − 1000000; e.g. R 65, G 66, B 15 gives
                    ' 1000001 − 1000000 = 1, used as the string key "1".
                    Dim ColorNumber As String = EntityCommands.Palette(i) + (CInt(EntityCommands.Palette(i + 1)) << 8) + (CInt(EntityCommands.Palette(i + 2)) << 16) - 1000000
                    Dim SecimVarmi As Double = ColorNumber
                    ' Zero or negative results, such as colours below the offset, are not
                    ' identifiers and are skipped.
                    If SecimVarmi > 0 Then
                        If HandlesByColor.Contains(ColorNumber) Then
                            Dim key As String = ColorNumber
                            Dim objhndptr As IntPtr = HandlesByColor(key)
                            If Not (EntityCommands.HitHandles.Contains(objhndptr)) Then 'eğer listede varsa eklemiyoruz 
                                EntityCommands.HitHandles.Add(objhndptr)
                                ' Collection stops once more than 5000 distinct handles are
                                ' gathered, so HitHandles ends with 5001 entries.
                                If EntityCommands.HitHandles.Count > 5000 Then 'daha fazla seçmek yavaşlatabilir
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Module
End Namespace
