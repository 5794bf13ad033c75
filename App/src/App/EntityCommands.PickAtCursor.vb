' Picks drawing entities under the cursor by rendering them in id colors and reading the pixels
' back. A small window around the cursor is read with glReadPixels, and each non-background pixel
' becomes an integer id: its bytes form a 24-bit number, and 1000000 is subtracted from it.
' PickEntitiesAt maps those ids through CanvasDrawing.LayerCollection and HandlesByColor to
' GCHandle pointers in the shared HitHandles list. It then passes the hits to CollectSnapPoints or
' SnapEngine, which return snap results through its ByRef outputs. CollectEntityTags uses the same
' readback to list the ids in a rectangle and resolve those found in Dimensions, and
' AddLineCircleIntersections adds line–circle intersection points to
' SelectionOps.ScratchCollection without duplicates. Option Compare Text makes string comparisons
' in this file case-insensitive.
Option Compare Text

Imports Tao.OpenGl
Imports ObjLib
Imports App.Resources

Namespace App
Partial Module EntityCommands


    ''' <summary>
    ''' Picks at cursor pixel (w, x) with a y by z window, fills HitHandles and HitId, and returns
    ''' snap results through aa to ae. It returns early, with the outputs untouched, while zoom or
    ''' pan is active. A match against MatrixHistory or the polyline points can also return before
    ''' any pixel is read.
    ''' </summary>
    Public Sub PickEntitiesAt(ByVal w As Integer, ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByRef aa As Integer, ByRef ab As Integer, ByRef ac As Boolean, ByRef ad As Vector, ByRef ae As Integer)
        Dim ak As Integer
        If RibbonSetup.MainForm.ZOOM_OUT Or RibbonSetup.MainForm.ZOOM_IN Then Exit Sub
        If RibbonSetup.MainForm.pan = True Then Exit Sub
        HitId = -1
        ' PickAtPoint runs only in DrawingMode 0 and only while PosOk.X differs from -1000000. It
        ' may run again below when 3D objects are selected.
        If RibbonSetup.MainForm.DrawingMode = 0 And RibbonSetup.MainForm.PosOk.X <> -1000000 Then
            PickAtPoint(w, x)
        End If
        If My.Forms.MainForm.TesisatObj IsNot Nothing Then
            If RibbonSetup.MainForm.TesisatDrawing = True Then
                ' While drawing with TesisatObj present, modes 9 and 3 replace the caller's size
                ' with a 32 by 32 pixel window.
                If RibbonSetup.MainForm.DrawingMode = 9 Or RibbonSetup.MainForm.DrawingMode = 3 Then y = 32 : z = 32 'Tesisat Dolgusu
            End If
        End If
        ' The background color is scaled to the 0 to 255 range so that each component can be
        ' compared with a byte read back from the buffer.
        Dim renkByte = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255
        Dim bytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(Byte))
        ' Width and height are rounded down to a multiple of 4, so 30 becomes 28. Each RGB row is
        ' then a multiple of 4 bytes, which the default 4-byte pack alignment of glReadPixels does
        ' not pad, so Palette holds exactly y*z*3 bytes.
        y = y - (y Mod 4)
        z = z - (z Mod 4)
        ReDim Palette(y * z * bytes * 3 - 1)
        Dim renk As Integer
        If RibbonSetup.MainForm.DrawingMode = 0 AndAlso (RibbonSetup.MainForm.secilen3dObjeler.Count > 0 And RibbonSetup.MainForm.PosOk.X <> -1000000) Then PickAtPoint(w, x)
        ' Earlier hover and selection results and the hit list are reset before each pick, so an
        ' early return below leaves them empty.
        RibbonSetup.MainForm.OnlineSeciliObj = Nothing
        RibbonSetup.MainForm.SonSeciliObj = Nothing
        HitHandles.Clear()
        If MatrixHistory.Count > 0 Then
            Dim pti As New Vector
            pti = RibbonSetup.MainForm.RawCoord
            ' Each MatrixHistory entry holds X, Y and Z in elements 0 to 2. A point within
            ' 4*ZoomScale of RawCoord on both X and Y wins at once with zero distance and becomes
            ' the snap output ad.
            For Each dogrudirekt As Double() In MatrixHistory
                If Math.Abs(pti.X - dogrudirekt(0)) < 4 * RibbonSetup.ZoomScale AndAlso Math.Abs(pti.Y - dogrudirekt(1)) < 4 * RibbonSetup.ZoomScale Then
                    ac = False
                    BestDistance = 0.0
                    ae = 0
                    RibbonSetup.MainForm.OsnapCoord = New Vector(dogrudirekt(0), dogrudirekt(1), dogrudirekt(2))
                    RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.OsnapCoord
                    ad = RibbonSetup.MainForm.OsnapCoord
                    If RibbonSetup.MainForm.DrawingMode <> 0 Then
                        My.Forms.MainForm.G.Enabled = True
                    End If
                    ' After such a snap, only DrawingMode_alt 756 or 765 goes on to the pixel
                    ' pick; every other mode returns here.
                    Select Case RibbonSetup.MainForm.DrawingMode_alt
                        Case 756, 765
                        Case Else
                            Exit Sub
                    End Select
                End If
            Next
            ' Runs the same proximity snap against the points of the polyline being drawn,
            ' starting at index 1, so the entry at index 0 is not tested.
            For i As Integer = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                Dim pt = RibbonSetup.MainForm.CadPolylinePoints(i).Location
                If Math.Abs(pti.X - pt.X) < 4 * RibbonSetup.ZoomScale AndAlso Math.Abs(pti.Y - pt.Y) < 4 * RibbonSetup.ZoomScale Then
                    ac = False
                    BestDistance = 0.0
                    ae = 0
                    RibbonSetup.MainForm.OsnapCoord = pt
                    RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.OsnapCoord
                    ad = RibbonSetup.MainForm.OsnapCoord
                    If RibbonSetup.MainForm.DrawingMode <> 0 Then
                        My.Forms.MainForm.G.Enabled = True
                    End If
                    Select Case RibbonSetup.MainForm.DrawingMode_alt
                        Case 756, 765
                        Case Else
                            Exit Sub
                    End Select
                End If
            Next
        End If

        renk = 0

        ' Attributes that would change the flat id colors (lighting, blending, dithering, fog,
        ' textures, stipple, culling) are saved and disabled, so each pixel keeps the exact color
        ' it was drawn with. glPopAttrib below restores them.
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

        ' The clear leaves only what this pick draws in the color and depth buffers.
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)

        Gl.glPushMatrix()

        ' Outside block editing, the ErrorCodeLocked display list is drawn first.
        ' SelectInRectangle runs in both branches with the same window centred on the cursor.
        If RibbonSetup.MainForm.BlockEditBaslandi = False Then
            Gl.glCallList(RibbonSetup.ErrorCodeLocked)
            SelectInRectangle(w - y / 2, x - z / 2, y, z, True, True)
        Else
            SelectInRectangle(w - y / 2, x - z / 2, y, z, True, True)
        End If

        Gl.glPopMatrix()

        If RibbonSetup.MainForm.DrawingMode <> 0 Then
            If RibbonSetup.MainForm.CadPolylinePoints.Count > 3 Then
                ' In modes 1, 3, 300 and 301 with more than three points, the polyline under
                ' construction is drawn in the color for 1000000. Its bytes are 64, 66 and 15, and
                ' 64 + 66*256 + 15*65536 = 1000000 decodes to id 0, which the scan below records
                ' in mtsok.
                If RibbonSetup.MainForm.DrawingMode = 1 Or RibbonSetup.MainForm.DrawingMode = 3 Or RibbonSetup.MainForm.DrawingMode = 300 Or RibbonSetup.MainForm.DrawingMode = 301 Then
                    Dim Opt = 1000000
                    Dim op As New Byte
                    Dim og As New Byte
                    Dim ob As New Byte

                    op = Opt And &HFF
                    og = (Opt And &HFF00) >> 8
                    ob = (Opt And &HFF0000) >> 16
                    Gl.glColor3f(op / 255, og / 255, ob / 255)
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For i As Integer = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                        Dim pt1 = RibbonSetup.MainForm.CadPolylinePoints(i).Location
                        Gl.glVertex3f(pt1.X, pt1.Y, 0)
                    Next
                    Gl.glEnd()
                End If
            End If
        End If
        Gl.glPopAttrib()

        Dim mtsok As Boolean = False

        Dim IlkSelEnt As IntPtr

        ' The window origin is the cursor minus half the size, and the row is flipped with the
        ' control height because OpenGL counts rows from the bottom. With w=100, x=50, y=z=8 and
        ' height 600, the read starts at (96, 546).
        Gl.glReadPixels(w - y / 2, RibbonSetup.MainForm.ActiveGlControl.Height - x - z / 2, y, z, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, Palette)

        ' Each pixel takes three bytes. Pixels equal to the background are skipped, and the rest
        ' decode to an id as R + G*256 + B*65536 - 1000000.
        For i As Integer = 0 To y * z * 3 - 3 Step 3
            If Not (Palette(i) = renkByte.X And Palette(i + 1) = renkByte.Y And Palette(i + 2) = renkByte.Z) Then

                renk = CInt(Palette(i)) + (CInt(Palette(i + 1)) << 8) + (CInt(Palette(i + 2)) << 16) - 1000000

                If renk = 0 Then
                    mtsok = True
                End If
                ' A layer id must be positive, below LayerCollection.Count + 2 and present as a
                ' string key. The property read gives a pointer in element 0, turned back into a
                ' GCHandle, and an id in element 1 that goes to HitId, so the last such pixel
                ' scanned sets HitId.
                If renk > 0 And renk < CanvasDrawing.LayerCollection.Count + 2 Then
                    If CanvasDrawing.LayerCollection.Contains(renk.ToString) Then
                        Dim pt As Long = CallByName(CanvasDrawing.LayerCollection(renk.ToString), StringTable.StringAt2642(), CallType.Get, StringTable.CachedString646())(0)
                        Dim No = CallByName(CanvasDrawing.LayerCollection(renk.ToString), StringTable.StringAt2642(), CallType.Get, StringTable.CachedString646())(1)
                        Dim hOb As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(pt)
                        If HitHandles.Count > 0 Then
                            If HitHandles.Contains(hOb) = False Then
                                HitHandles.Add(hOb)
                            End If
                        Else
                            HitHandles.Add(hOb)
                        End If
                        HitId = No
                    End If
                End If
                ' Entity ids go through HandlesByColor to a GCHandle pointer. IlkSelEnt keeps the
                ' last one seen, even when the filters below reject it.
                If renk > 0 And renk < CanvasDrawing.HandlesByColor.Count + 2 Then
                    If CanvasDrawing.HandlesByColor.Contains(renk.ToString) Then
                        Dim pt As IntPtr = CanvasDrawing.HandlesByColor(renk.ToString)
                        IlkSelEnt = pt
                        Dim seloke As Boolean = True
                        ' In DrawingMode 3 with DrawingMode_alt 756 and no tesisat drawing, only
                        ' Compound entities whose TypeAlt is Grup, Pafta, Kesit, klayer or
                        ' model2Las are accepted.
                        If Not RibbonSetup.MainForm.TesisatDrawing Then
                            Select Case RibbonSetup.MainForm.DrawingMode
                                Case 3
                                    Select Case RibbonSetup.MainForm.DrawingMode_alt
                                        Case 756
                                            Dim f As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(pt)
                                            Dim ent As Entity = f.Target
                                            If ent.Type <> Entity.Types.Compound Then
                                                seloke = False
                                            Else
                                                Select Case ent.TypeAlt
                                                    Case PolyLineObj.Multilinetypes.Grup, PolyLineObj.Multilinetypes.Pafta, PolyLineObj.Multilinetypes.Kesit, PolyLineObj.Multilinetypes.klayer, PolyLineObj.Multilinetypes.model2Las
                                                    Case Else
                                                        seloke = False
                                                End Select
                                            End If
                                    End Select
                            End Select
                        End If
                        ' With DrawingMode_alt 50002, a Compound entity is accepted only when its
                        ' TypeAlt is klayer; entities of other types pass.
                        If RibbonSetup.MainForm.DrawingMode_alt = 50002 Then
                            Dim f As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(pt)
                            Dim ent As Entity = f.Target
                            If ent.Type = Entity.Types.Compound Then
                                If ent.Type <> Entity.Types.Compound Then
                                    seloke = False
                                Else
                                    Select Case ent.TypeAlt
                                        Case PolyLineObj.Multilinetypes.klayer
                                        Case Else
                                            seloke = False
                                    End Select
                                End If
                            End If
                        End If
                        If seloke = True Then
                            If HitHandles.Count > 0 Then
                                If HitHandles.Contains(pt) = False Then
                                    HitHandles.Add(pt)
                                End If
                            Else
                                HitHandles.Add(pt)
                            End If

                            If HitHandles.Count > 0 Then
                                If HitHandles.Contains(pt) = False Then
                                    HitHandles.Add(pt)
                                End If
                            Else
                                HitHandles.Add(pt)
                            End If
                            ' Once two distinct entries are hit, the scan stops. The first hit is
                            ' dropped if it is a Grup, and control jumps past the loop.
                            If HitHandles.Count > 1 Then
                                Dim eilk = HitHandles(0)
                                Dim hOb As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(eilk)
                                Dim ent As Entity = hOb.Target
                                If ent.Type = Entity.Types.Grup Then
                                    HitHandles.Remove(eilk)
                                End If
                                GoTo devam14
                            Else
                                ' With a single hit, a handle whose target is Nothing ends the
                                ' pick. Otherwise, trailing MatrixHistory entries whose element 3
                                ' is not 1 are removed until the last entry is flagged 1. For
                                ' example, flags 1, 0, 0 leave only the first entry.
                                Dim hOb1 As Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(pt)
                                Dim ent1 As Entity = hOb1.Target
                                If ent1 Is Nothing Then Exit Sub
                                For k As Integer = MatrixHistory.Count - 1 To 0 Step -1
                                    If MatrixHistory(MatrixHistory.Count - 1)(3) <> 1 Then
                                        MatrixHistory.RemoveAt(MatrixHistory.Count - 1)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
        Next
devam14:
        ' If every candidate was filtered out, the last handle seen is used so that the cursor
        ' still has a hit.
        If HitHandles.Count = 0 Then
            If IlkSelEnt <> Nothing Then
                HitHandles.Add(IlkSelEnt)
            End If
        End If

        ' With tesisat drawing and TesisatObj present, any hit draws the cursor overlay at
        ' newMousePt.
        If HitHandles.Count > 0 AndAlso RibbonSetup.MainForm.TesisatDrawing = True Then
            If My.Forms.MainForm.TesisatObj IsNot Nothing Then
                CanvasDrawing.DrawCursorOverlay(RibbonSetup.MainForm.newMousePt)
            End If
        End If
        ' Snap outputs are reset here, and BestDistance starts at a large value so that a snap
        ' candidate can replace it.
        ae = 0
        BestDistance = 1000000000.0
        If RibbonSetup.MainForm.OSNAP Or RibbonSetup.MainForm.OSNAP_GECICI Then
            ' One hit snaps on that entity alone. Two or more snap between the second hit (ent1)
            ' and the first (ent0).
            If HitHandles.Count = 1 Then
                CollectSnapPoints(CType(System.Runtime.InteropServices.GCHandle.FromIntPtr(HitHandles(0)).Target, Entity), Nothing, RibbonSetup.MainForm.RawCoord.X, RibbonSetup.MainForm.RawCoord.Y, RibbonSetup.MainForm.RawCoord.Z, ak, ab, ac, ad, ae)
            End If
            If HitHandles.Count > 1 Then
                Dim hOb1 As Runtime.InteropServices.GCHandle
                hOb1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(HitHandles(1))
                Dim ent1 As Entity = hOb1.Target
                hOb1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(HitHandles(0))
                Dim ent0 As Entity = hOb1.Target
                ' If the second hit is a klayer Compound, snapping uses it and the first hit, and
                ' the pick ends. The test reads ent1, so its result is settled on the first pass.
                For Each ecık In HitHandles
                    hOb1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(ecık)
                    Dim entx As Entity = hOb1.Target
                    If ent1.Type = Entity.Types.Compound AndAlso ent1.TypeAlt = PolyLineObj.Multilinetypes.klayer Then
                        CollectSnapPoints(ent1, ent0, RibbonSetup.MainForm.RawCoord.X, RibbonSetup.MainForm.RawCoord.Y, RibbonSetup.MainForm.RawCoord.Z, ak, ab, ac, ad, ae)
                        Exit Sub
                    End If
                Next
                ' Hits whose TypeAlt is one of the four listed pafta types are removed. Index 1 is
                ' removed before index 0, so the second index is still valid. ent1 and ent0 were
                ' read beforehand and are still passed to CollectSnapPoints below.
                If ent1.TypeAlt = PolyLineObj.Multilinetypes.paftahatantžrkesme Or ent1.TypeAlt = PolyLineObj.Multilinetypes.paftahatantžrkesmeiki_nokta Or ent1.TypeAlt = PolyLineObj.Multilinetypes.paftagriplinesnap Or ent1.TypeAlt = PolyLineObj.Multilinetypes.paftagriplinesnapiki_nokta Then
                    HitHandles.Remove(HitHandles(1))
                End If
                If ent0.TypeAlt = PolyLineObj.Multilinetypes.paftahatantžrkesme Or ent0.TypeAlt = PolyLineObj.Multilinetypes.paftahatantžrkesmeiki_nokta Or ent0.TypeAlt = PolyLineObj.Multilinetypes.paftagriplinesnap Or ent0.TypeAlt = PolyLineObj.Multilinetypes.paftagriplinesnapiki_nokta Then
                    HitHandles.Remove(HitHandles(0))
                End If
                CollectSnapPoints(ent1, ent0, RibbonSetup.MainForm.RawCoord.X, RibbonSetup.MainForm.RawCoord.Y, RibbonSetup.MainForm.RawCoord.Z, ak, ab, ac, ad, ae)
            End If
            ' When the in-progress polyline was hit (id 0), a temporary PolyLineObj is built from
            ' CadPolylinePoints from index 1 on, with newMousePt as its last vertex. With 4 points
            ' it gets 4 vertices: three copied ones and the mouse point at index 3.
            If mtsok = True Then
                Dim pkl As New PolyLineObj
                For i As Integer = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    ReDim Preserve pkl.Points(i - 1)
                    pkl.Points(i - 1).Location = RibbonSetup.MainForm.CadPolylinePoints(i).Location
                Next
                Dim yek = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                ReDim Preserve pkl.Points(yek)
                pkl.Points(yek).Location = RibbonSetup.MainForm.newMousePt
                pkl.BBoxupdate()
                pkl.Type = Entity.Types.PolyLine
                Dim Coord6(1) As Vector
                ' Segments are tested pairwise from vertex 0. With 4 vertices, segments 0-1 and
                ' 1-2 are tested, and the segment ending at the mouse point is not. Results go to
                ' aa rather than ak.
                For i As Integer = 0 To pkl.Points.Count - 3
                    Coord6(0) = pkl.Points(i).Location
                    Coord6(1) = pkl.Points(i + 1).Location
                    SnapEngine.CollectOsnapCandidates(pkl, RibbonSetup.MainForm.RawCoord.X, RibbonSetup.MainForm.RawCoord.Y, Coord6, aa, ab, ac, ad, ae)
                Next
                pkl = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads a y by z window around (w, x) after drawing only the ErrorCodeEmpty display list, and
    ''' collects each distinct positive decoded id into aa. Ids that are keys of Dimensions also add
    ''' their object's property value to HitHandles. Returns True when at least one id was found,
    ''' and False during zoom, with aa and HitHandles already cleared.
    ''' </summary>
    Public Function CollectEntityTags(ByVal w As Integer, ByVal x As Integer, ByVal y As Integer, ByVal z As Integer, ByRef aa As List(Of Integer)) As Boolean
        Dim renk As Integer = 0
        aa.Clear()
        HitHandles.Clear()
        If RibbonSetup.MainForm.ZOOM_OUT Or RibbonSetup.MainForm.ZOOM_IN Then Return False
        y = y - (y Mod 4)
        z = z - (z Mod 4)
        Dim bytes As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(Byte))
        Dim veri(y * z * bytes * 3 - 1) As Byte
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
        Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
        Gl.glPushMatrix()
        Gl.glCallList(RibbonSetup.ErrorCodeEmpty)
        Gl.glPopMatrix()
        Gl.glPopAttrib()
        Dim renk2 = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background * 255
        ' PickViewport(3) takes the place of the control height when flipping the cursor row, and
        ' the sizes were rounded to multiples of 4 as in PickEntitiesAt.
        Gl.glReadPixels(w - y / 2, PickViewport(3) - x - z / 2, y, z, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, veri)
        ' bytes is 1 for Byte, so this bound covers the same y*z*3 bytes as the buffer.
        For i As Integer = 0 To y * z * bytes * 3 - 3 Step 3
            If Not (veri(i) = renk2.X And veri(i + 1) = renk2.Y And veri(i + 2) = renk2.Z) Then
                renk = CInt(veri(i)) + (CInt(veri(i + 1)) << 8) + (CInt(veri(i + 2)) << 16) - 1000000
                If renk > 0 Then
                    If aa.Contains(renk) = False Then
                        aa.Add(renk)
                        If Dimensions.Contains(renk.ToString) Then
                            Dim seg As SegmentlerStr = Dimensions(renk.ToString)
                            HitHandles.Add(CallByName(seg.Obje, StringTable.GetString820(), CallType.Get))
                        End If
                    End If
                End If
            End If
        Next
        If aa.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Intersects line w with circle x. Each intersection that lies on the segment is added to
    ''' ScratchCollection as an EntityPoint owned by y and numbered z, unless z is -1. Any exception
    ''' is shown in a message box and does not propagate.
    ''' </summary>
    Public Sub AddLineCircleIntersections(ByVal w As Line, ByVal x As Object, ByVal y As Object, ByVal z As Integer)
        Try
            Dim p1, p2 As New Vector
            If GeometryHelpers.intersection_line_circle(w.StartPt, w.EndPt, x, p1, p2) Then
                Dim d1, d2, d3 As Double, yx As Vector
                ' A point counts as on the segment when its distances to both ends sum to the
                ' segment length within 0.1. If norm2 is a length, start (0,0), end (10,0) and p1
                ' (4,0) give 4 + 6 = 10 and pass, while (12,0) gives 12 + 2 = 14 and fails.
                yx = w.StartPt - w.EndPt : d1 = yx.norm2
                yx = w.StartPt - p1 : d2 = yx.norm2
                yx = w.EndPt - p1 : d3 = yx.norm2
                Dim zyctrl1 As Boolean
                If Math.Abs(d1 - (d2 + d3)) < 0.1 Then
                    zyctrl1 = False
                    For Each pnt In SelectionOps.ScratchCollection
                        ' An existing scratch point blocks the add when its owner property equals
                        ' y's and it lies within 0.0001 of the new point, so repeated calls for
                        ' the same pair add nothing.
                        If CallByName(CallByName(pnt, StringTable.StringAt2643(), CallType.Get), StringTable.CachedString549(), CallType.Get) = CallByName(y, StringTable.GetString1162(), CallType.Get) And (CType(CallByName(pnt, StringTable.GetString1137(), CallType.Get), Vector) - p1).norm2 < 0.0001 Then
                            zyctrl1 = True : Exit For
                        End If
                    Next
                    If zyctrl1 = False Then
                        Dim bfor As New EntityPoint
                        bfor.Pt = p1
                        bfor.Obje = y
                        If z <> -1 Then bfor.No = z
                        SelectionOps.ScratchCollection.Add(bfor)
                    End If
                End If

                ' d1 is reused here, and only the distances to p2 are recomputed.
                yx = w.StartPt - p2 : d2 = yx.norm2
                yx = w.EndPt - p2 : d3 = yx.norm2

                If Math.Abs(d1 - (d2 + d3)) < 0.1 Then
                    Dim zyctrl2 As Boolean
                    zyctrl2 = False
                    For Each pnt In SelectionOps.ScratchCollection
                        If CallByName(CallByName(pnt, StringTable.StringAt2643(), CallType.Get), StringTable.CachedString549(), CallType.Get) = CallByName(y, StringTable.GetString1162(), CallType.Get) And (CType(CallByName(pnt, StringTable.GetString1137(), CallType.Get), Vector) - p2).norm2 < 0.0001 Then zyctrl2 = True : Exit For
                    Next
                    If zyctrl2 = False Then
                        Dim bfor As New EntityPoint
                        bfor.Pt = p2
                        bfor.Obje = y
                        If z <> -1 Then bfor.No = z
                        SelectionOps.ScratchCollection.Add(bfor)
                    End If
                End If
            End If
            p1 = Nothing
            p2 = Nothing
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Module
End Namespace
