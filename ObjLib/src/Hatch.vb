' Builds and draws a hatch fill. Boundary pieces are stored in Segments relative to Origin and are
' chained into closed point loops. A loop lying wholly inside another becomes that loop's child,
' and each outer loop with its children is passed to TriangulateEarClipping.Triangulate. On
' screen, the triangles are either filled directly or written into the stencil buffer, so that
' unclipped pattern lines from the hatch definition show only inside the fill; regen compiles the
' result into the OpenGL display list numbered by ID. Printing and exploding instead clip each
' pattern line or dash against the boundary segments, then draw with GDI+ or create Line entities.
' After any geometry edit, HatchRegionBul, HatchRegionSirala, BBoxupdate and regen must run in
' that order, because each one reads what the previous one built.
Imports Tao.OpenGl
Imports System.ComponentModel
Imports System.Drawing
Imports CadCommon

Public Class Hatch
    Inherits Entity

    ''' <summary>
    ''' Base point of the hatch. Segment points, region points and triangle vertices are all stored
    ''' relative to it. Draw therefore translates by it, while BBoxupdate, hatchcizgiciz and Print
    ''' add it back to reach world or page coordinates.
    ''' </summary>
    Public Origin As Vector

    ''' <summary>
    ''' Key into HatchPatternsCollection. regen, drawalt, print2 and explodeHatch replace a key
    ''' missing from the collection with the name from ada.adp.abX(). A Nothing value makes drawalt,
    ''' print2 and explodeHatch return before drawing anything.
    ''' </summary>
    Public _PatternName As String
    Public _border As Boolean

    ''' <summary>
    ''' Pattern rotation in degrees. drawcizgiler, print2 and explodeHatch convert it to radians as
    ''' baseAngle. RotateEnd adds its rotation after converting from radians, and the PatternAngle
    ''' property rounds it to four decimals.
    ''' </summary>
    Public HatchAngle As Double

    ''' <summary>
    ''' Multiplies every pattern offset, spacing and dash length. The constructor turns 0 into 1.
    ''' The drawing methods replace a zero with a twentieth of the bounding box width before use.
    ''' </summary>
    Public HatchScale As Double
    ''' <summary>
    ''' Starts as a one-slot array whose slot 0 is empty, so entries appended by addTriangles begin
    ''' at index 1.
    ''' </summary>
    Public Triangles(0) As TriangleEski
    Public OzelRenk As Integer
    ''' <summary>
    ''' 1-based Collection of reginfo loops built by HatchRegionBul. After HatchRegionSirala it
    ''' holds only loops that no other loop contains, and each carries the loops inside it in
    ''' ChildRegions.
    ''' </summary>
    Public Regions As New Collection

    ''' <summary>
    ''' Boundary pieces as SegmentlerStr, keyed by the string form of SecimID. Segmentekle looks
    ''' segments up by that key, so anything adding segments must use the same key, as Clone does.
    ''' Each points collection is 1-based and relative to Origin.
    ''' </summary>
    Public Segments As New Collection
    Dim BoundingBoxListMaxMiliMetre As Double = 1000
    ''' <summary>
    ''' Rebuilt by RegenTriangulate on every regen. Each triangle names each vertex by a region
    ''' index, a child index (0 for the outer loop) and a point index into that loop's SegmentPtler.
    ''' </summary>
    Public myTriangs As List(Of TriangleEski)

    ''' <summary>
    ''' Scratch list shared by both line-clipping functions. It is cleared at the start of each call
    ''' and emptied again by the sorting loop, so nothing in it carries over between calls.
    ''' </summary>
    Dim IntersectionPoints As New List(Of Vector)
    ''' <summary>
    ''' Leaves every field at its default. Regions and Segments start empty, so BBoxupdate falls
    ''' back to its fixed box and drawalt draws nothing until boundary data is added.
    ''' </summary>
    Public Sub New()


    End Sub

    ''' <summary>
    ''' Segments and Regions are not filled here. Until boundary data is added and the regions are
    ''' rebuilt, BBoxupdate uses its fixed 80 by 80 box and drawalt has nothing to draw.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, Origin1 As Vector, ByVal Points() As PolylineVertex, ByVal LayerName As Layers, ByVal colors As AciColor,
                   ByVal CizgiTip As CizgiTipi,
                   ByVal HatchPattern As String, angle1 As Double, scale1 As Double, lineweight1 As LineWeight)
        Me.Type = EntityType.Hatch
        Me.ID = ID
        Me._Layer = LayerName
        Me._Color = colors
        Me._PatternName = HatchPattern
        If scale1 = 0 Then
            scale1 = 1
        End If
        ' The PatternScale setter already runs BBoxupdate and regen at this point, before Origin
        ' and MyLineType are assigned. That regen gives MyLineType the document's first line type,
        ' which the assignment below then replaces.
        Me.PatternScale = scale1
        Me.HatchScale = scale1
        Me.HatchAngle = angle1
        Me.Origin = Origin1

        Me.MyLineType = CizgiTip

        Me._LineTypeScale = 1
        Me._LineWeight = lineweight1
        ' The entity is registered with the drawing before the final regen. That regen compiles
        ' display list ID when ID is positive, and then draws.
        CadTools.DrawingEntityAdds(Me)
        regen()
    End Sub

    ''' <summary>
    ''' Region points are relative to Origin, so the extent is found in that frame and then shifted
    ''' by Origin. Example: region points spanning x −2..3 and y 1..4 with Origin (10, 20) give X 8,
    ''' Y 21, Width 5 and Height 3.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        ' With no regions the box is a fixed 80 by 80 square centred on the world origin, not on
        ' Origin, and the translation below is skipped.
        If Regions.Count = 0 Then
            BOundingBox.X = -40
            BOundingBox.Y = -40
            BOundingBox.Width = 80
            BOundingBox.Height = 80
            Exit Sub
        End If

        Dim maxpt As New Vector
        ' The minimum starts at 1e11 and the maximum at −1e11, so the first point replaces both.
        ' Only X and Y are tracked; Z plays no part in the box.
        Dim minpt As New Vector(1.0E+11, 1.0E+11, 0)
        maxpt.X = -1.0E+11
        maxpt.Y = -1.0E+11


        For k As Integer = 1 To Regions.Count
            Dim reg As reginfo = Regions(k)
            For i1 As Integer = 0 To reg.SegmentPtler.Count - 1
                Dim pt1 As Vector = reg.SegmentPtler(i1)
                If minpt.X > pt1.X Then
                    minpt.X = pt1.X
                End If
                If minpt.Y > pt1.Y Then
                    minpt.Y = pt1.Y
                End If
                If maxpt.X < pt1.X Then
                    maxpt.X = pt1.X
                End If
                If maxpt.Y < pt1.Y Then
                    maxpt.Y = pt1.Y
                End If
            Next


        Next

        Dim Width1 As Double = Math.Abs(minpt.X - maxpt.X)

        Dim Height1 As Double = Math.Abs(minpt.Y - maxpt.Y)

        ' Extents below 0.001 are widened to 0.01, so a flat or single-point region still yields a
        ' box with size. The pattern code sizes its line counts and its fallback scale from this
        ' box.
        If Width1 < 0.001 Then
            Width1 = 0.01
        End If
        If Height1 < 0.001 Then
            Height1 = 0.01
        End If
        BOundingBox.X = Origin.X + minpt.X
        BOundingBox.Y = Origin.Y + minpt.Y

        BOundingBox.Width = Width1
        BOundingBox.Height = Height1

    End Sub

    ''' <summary>
    ''' Region points are relative to Origin, hence the translate. The compiled list is used unless
    ''' there is no ID, OzelRenk is set or ColorDrawing is on (a pick or a highlight chooses the
    ''' colour), in which case the fill is redrawn directly.
    ''' </summary>
    Public Overrides Sub Draw()
        ' Face culling is switched off so fill triangles show whatever their winding. The matrix
        ' push and pop keep the Origin translation from leaking to entities drawn afterwards.
        Gl.glDisable(Gl.GL_CULL_FACE)
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
        Gl.glPushMatrix()


        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        If ID <> 0 And OzelRenk = 0 And ColorDrawing = False Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If


        ' Selection outlines are drawn in the same translated frame as the fill, one closed loop
        ' per top-level region. Child loops held in ChildRegions are not outlined.
        If selected = True Then

            For Each reg As reginfo In Me.Regions

                Gl.glBegin(Gl.GL_LINE_LOOP)

                For i1 As Integer = 0 To reg.SegmentPtler.Count - 1
                    Dim sec1 As Vector = reg.SegmentPtler(i1)

                    Gl.glVertex3f(sec1.X, sec1.Y, sec1.Z)
                Next
                Gl.glEnd()
            Next

        End If
        Gl.glPopMatrix()

    End Sub

    ''' <summary>
    ''' Clips one dash p1–p2 against one outer region and its holes, emits the kept part through
    ''' hatchcizgiciz, and returns True when something was emitted. Crossings come from
    ''' KenarKesisimTest, which returns the first crossing over all boundary segments, not just this
    ''' region's. A trimmed piece is kept only if its midpoint tests inside the outer polygon.
    ''' </summary>
    Private Function hatchedge(ByVal p1 As Vector, ByVal p2 As Vector, ByVal reg As reginfo) As Boolean

        Dim p As New Vector
        Dim test1 = Class1.TestPtinPolygon(reg.SegmentPtler, p1)
        Dim test2 = Class1.TestPtinPolygon(reg.SegmentPtler, p2)

        ' Nothing is emitted when both ends test outside the outer polygon, even if the dash
        ' passes across it.
        Select Case test1 Or test2
            Case True
                ' The first hole that contains either end decides the result and returns, so later
                ' holes are not checked. A dash with both ends in one hole is dropped. A dash with
                ' one end in a hole has that end moved to the boundary crossing.
                For Each reg2 As reginfo In reg.ChildRegions
                    Dim test3 = Class1.TestPtinPolygon(reg2.SegmentPtler, p1)
                    Dim test4 = Class1.TestPtinPolygon(reg2.SegmentPtler, p2)
                    Select Case test3 And test4
                        Case True
                            Return False
                    End Select
                    Select Case test3
                        Case True
                            If KenarKesisimTest(p1, p2, p) Then
                                p1 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(reg.SegmentPtler, mye)
                                    Case True
                                        hatchcizgiciz(p1, p2)
                                        Return True
                                End Select
                            End If
                            Return False
                    End Select
                    Select Case test4
                        Case True
                            If KenarKesisimTest(p1, p2, p) Then
                                p2 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(reg.SegmentPtler, mye)
                                    Case True
                                        hatchcizgiciz(p1, p2)
                                        Return True
                                End Select
                            End If
                            Return False
                    End Select
                Next

                ' Reached only when no hole contains either end. With both ends inside, a dash
                ' that crosses any boundary segment is dropped and only a crossing-free dash is
                ' drawn whole. With one end inside, the outside end is moved to the crossing.
                Select Case True
                    Case test1 And test2
                        Select Case KenarKesisimTest(p1, p2, p)
                            Case True
                                Exit Select
                            Case Else
                                hatchcizgiciz(p1, p2)
                                Return True
                        End Select

                    Case test1
                        Select Case KenarKesisimTest(p1, p2, p)
                            Case True
                                p2 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(reg.SegmentPtler, mye)
                                    Case True
                                        hatchcizgiciz(p1, p2)
                                        Return True
                                End Select
                            Case Else
                                Exit Select
                        End Select
                    Case test2
                        Select Case KenarKesisimTest(p1, p2, p)
                            Case True
                                p1 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(reg.SegmentPtler, mye)
                                    Case True
                                        hatchcizgiciz(p1, p2)
                                        Return True
                                End Select
                            Case Else
                                Exit Select
                        End Select
                End Select
        End Select

        Return False
    End Function
    ''' <summary>
    ''' In normal mode it only emits two vertices, so the caller must already be inside a
    ''' glBegin(GL_LINES) block. In explode mode it instead builds a Line in world coordinates by
    ''' adding Origin, using a new GL id and this hatch's layer, colour, line type and weight.
    ''' </summary>
    Public Sub hatchcizgiciz(ByVal p1 As Vector, ByVal p2 As Vector)
        If explodeMode = False Then
            Gl.glVertex2f(p1.X, p1.Y)

            Gl.glVertex2f(p2.X, p2.Y)
            Exit Sub
        End If
        Dim id1 = Class1.GetGlID
        Dim cizgii As New Line(p1 + Origin, p2 + Origin, 1, id1, Me._Layer, Me._Color,
                   Me.MyLineType,
                   Me._LineWeight)
        cizgii.BBoxupdate()


        ' The new line is handed to the active document through late-bound calls whose member
        ' names come from ada.adp, together with UndoRedoEvent.Yeni.
        CallByName(CallByName(ActiveDoc1, ada.adp.mz(), CallType.Get), ada.adp.NF(), CallType.Method, cizgii, Nothing, Nothing, UndoRedoEvent.Yeni, CallByName(CallByName(ActiveDoc1, ada.adp.mz(), CallType.Get), ada.adp.NA(), CallType.Get))

    End Sub
    ''' <summary>
    ''' GDI+ counterpart of hatchedge with the same case analysis. The outer polygon is the
    ''' SegmentPtler argument, and holes come from MainRegion1.ChildRegions by 1-based index. Points
    ''' map to the page as x·scale − pan and −(y·scale − pan); for example, (10, 5) with scale (2,
    ''' 2) and pan (4, 6) is drawn at (16, −4).
    ''' </summary>
    Public Function HatchEdgeDrawTest_Print(ByVal MainRegion1 As reginfo, ByVal p1 As Vector, ByVal p2 As Vector, ByVal SegmentPtler() As Vector, scale1 As Vector, panpt As Vector, gr As Graphics, pen1 As Pen) As Boolean


        Dim p As New Vector
        Dim test1 = Class1.TestPtinPolygon(SegmentPtler, p1)
        Dim test2 = Class1.TestPtinPolygon(SegmentPtler, p2)

        Select Case test1 Or test2
            Case True
                For i As Integer = 1 To MainRegion1.ChildRegions.Count
                    Dim reg As reginfo = MainRegion1.ChildRegions.Item(i)
                    Dim test3 = Class1.TestPtinPolygon(reg.SegmentPtler, p1)
                    Dim test4 = Class1.TestPtinPolygon(reg.SegmentPtler, p2)
                    Select Case test3 And test4
                        Case True
                            Return False
                    End Select
                    Select Case test3
                        Case True
                            If KenarKesisimTest(p1, p2, p) Then
                                p1 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(SegmentPtler, mye)
                                    Case True
                                        Dim p11 As New PointF(p1.X * scale1.X - panpt.X, p1.Y * scale1.Y - panpt.Y)
                                        Dim p22 As New PointF(p2.X * scale1.X - panpt.X, p2.Y * scale1.Y - panpt.Y)

                                        gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)
                                        Return True
                                End Select
                            End If
                            Return False
                    End Select
                    Select Case test4
                        Case True
                            If KenarKesisimTest(p1, p2, p) Then
                                p2 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(SegmentPtler, mye)
                                    Case True
                                        Dim p11 As New PointF(p1.X * scale1.X - panpt.X, p1.Y * scale1.Y - panpt.Y)
                                        Dim p22 As New PointF(p2.X * scale1.X - panpt.X, p2.Y * scale1.Y - panpt.Y)
                                        gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)
                                        Return True
                                End Select
                            End If
                            Return False
                    End Select
                Next

                Select Case True
                    Case test1 And test2
                        Select Case KenarKesisimTest(p1, p2, p)
                            ' This branch is empty: a dash with both ends inside that crosses the
                            ' boundary is not drawn and falls through to return False.
                            Case True

                            Case Else
                                Dim p11 As New PointF(p1.X * scale1.X - panpt.X, p1.Y * scale1.Y - panpt.Y)
                                Dim p22 As New PointF(p2.X * scale1.X - panpt.X, p2.Y * scale1.Y - panpt.Y)
                                gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)
                                Return True
                        End Select

                    Case test1
                        Select Case KenarKesisimTest(p1, p2, p)
                            Case True
                                p2 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(SegmentPtler, mye)
                                    Case True
                                        Dim p11 As New PointF(p1.X * scale1.X - panpt.X, p1.Y * scale1.Y - panpt.Y)
                                        Dim p22 As New PointF(p2.X * scale1.X - panpt.X, p2.Y * scale1.Y - panpt.Y)
                                        gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)
                                        Return True
                                End Select
                            Case Else
                                Exit Select
                        End Select
                    Case test2
                        Select Case KenarKesisimTest(p1, p2, p)
                            Case True
                                p1 = p
                                Dim mye As Vector = (p1 + p2) / 2
                                Select Case Class1.TestPtinPolygon(SegmentPtler, mye)
                                    Case True
                                        Dim p11 As New PointF(p1.X * scale1.X - panpt.X, p1.Y * scale1.Y - panpt.Y)
                                        Dim p22 As New PointF(p2.X * scale1.X - panpt.X, p2.Y * scale1.Y - panpt.Y)
                                        gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)
                                        Return True
                                End Select
                            Case Else
                                Exit Select
                        End Select
                End Select
        End Select

        Return False
    End Function

    ''' <summary>
    ''' Clips one long hatch line against every boundary segment. It gathers every crossing, orders
    ''' the crossings along the line from cizgNok_Start, then draws each span between consecutive
    ''' crossings whose midpoint is inside mainregion1 and outside all of its holes. It returns
    ''' False only when the line meets no segment.
    ''' </summary>
    Public Function KenarKesisimTest_duzcizgi(ByVal cizgNok_Start As Vector, cizgNok_end As Vector, ByVal mainregion1 As reginfo) As Boolean
        IntersectionPoints.Clear()
        Dim IntersectionPt As Vector

        For Each seg As SegmentlerStr In Segments
            ' The value read late-bound is compared with 1, 3, 4 and 44, and segments with any
            ' other value add no crossings. A value of 1 uses only stored points 1 and 2; a value
            ' of 3 uses every consecutive pair of stored points.
            Dim segType = CallByName(seg.Obje, ada.adp.Sc(), CallType.Get)
            If segType = 1 Then
                Dim start1 As Vector = seg.points(1)
                Dim end1 As Vector = seg.points(2)
                Dim olmadı As Boolean
                If Class1.intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt, olmadı) Then
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt) Then
                        ' A point equal to one already collected is not added again, so two
                        ' segments that produce the same crossing at a shared joint count once.
                        If IntersectionPoints.Contains(IntersectionPt) = False Then
                            IntersectionPoints.Add(IntersectionPt)
                        End If
                    End If
                End If
            ElseIf segType = 3 Then
                Dim obje As PolyLineObj = seg.Obje
                For i As Integer = 1 To seg.points.Count - 1
                    Dim start1 As Vector = seg.points(i)
                    Dim end1 As Vector = seg.points(i + 1)
                    Dim olmadı As Boolean
                    If Class1.intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt, olmadı) Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt) Then
                            If IntersectionPoints.Contains(IntersectionPt) = False Then
                                IntersectionPoints.Add(IntersectionPt)
                            End If

                        End If

                    End If
                Next
            ElseIf segType = 4 Then '' circle
                ' startCircle is a shared scratch Circle; only its centre and radius are set
                ' before intersecting. Each hit goes to IntersectionBoundControl with a diagonal
                ' span from hit − (1, 1) to hit + (1, 1) as the second segment, so the hit always
                ' lies within that span's box.
                startCircle.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startCircle._radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)
                Dim intpt1, intpt2 As Vector
                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startCircle, intpt1, intpt2) Then
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt1 + New Vector(-1, -1, 0), intpt1 + New Vector(1, 1, 0), intpt1) Then
                        If IntersectionPoints.Contains(intpt1) = False Then
                            IntersectionPoints.Add(intpt1)
                        End If

                    End If
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt2 + New Vector(-1, -1, 0), intpt2 + New Vector(1, 1, 0), intpt2) Then
                        If IntersectionPoints.Contains(intpt2) = False Then
                            IntersectionPoints.Add(intpt2)
                        End If

                    End If
                End If

            ElseIf segType = 44 Then '' Arc ise
                ' startArc is reused the same way, with centre, radius and both end angles copied
                ' from the segment entity before each test.
                startArc.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startArc._Radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)
                startArc._StartAngle = CallByName(seg.Obje, ada.adp.abT(), CallType.Get)
                startArc._EndAngle = CallByName(seg.Obje, ada.adp.abt_2(), CallType.Get)
                Dim intpt1, intpt2 As Vector
                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startArc, intpt1, intpt2) Then
                    Dim arcstart = startArc._StartAngle
                    Dim arcend = startArc._EndAngle

                    ' An arc whose start angle exceeds its end angle runs through angle 0, so the
                    ' end is pushed up one full turn. Example: start 300° (5.236) and end 60°
                    ' (1.047) become 5.236..7.330. A hit at 30° (0.524) fails the direct check,
                    ' but passes the retry at 0.524 + 6.283 = 6.807.
                    If arcstart > arcend Then
                        arcend += 360.0F / 180.0F * Math.PI
                    End If
                    Dim ref1 As New Vector(1, 0, 0)
                    ' The hit's angle is measured from the X axis to the unit vector from the arc
                    ' centre, then converted from degrees to radians to match the stored arc
                    ' angles.
                    Dim aci1 As Double = CadTools.GetAngle(ref1, (intpt1 - startArc.Center).norm()) * Math.PI / 180
                    Dim aralik As Boolean = False
                    If aci1 >= arcstart And aci1 <= arcend Then
                        If IntersectionPoints.Contains(intpt1) = False Then

                            IntersectionPoints.Add(intpt1)
                            aralik = True
                        End If

                    End If

                    ' The retry one turn up runs for the first hit only when the direct check
                    ' added nothing. For the second hit both checks run, and Contains stops a
                    ' duplicate entry.
                    If arcend > (360.0F / 180.0F * Math.PI) And aralik = False Then
                        If (aci1 + (360.0F / 180.0F * Math.PI)) >= arcstart And (aci1 + (360.0F / 180.0F * Math.PI)) <= arcend Then
                            If IntersectionPoints.Contains(intpt1) = False Then
                                IntersectionPoints.Add(intpt1)
                            End If
                        End If
                    End If


                    Dim ref2 As New Vector(1, 0, 0)
                    Dim aci2 As Double = CadTools.GetAngle(ref2, (intpt2 - startArc.Center).norm()) * Math.PI / 180
                    If aci2 >= arcstart And aci2 <= arcend Then

                        If IntersectionPoints.Contains(intpt2) = False Then
                            IntersectionPoints.Add(intpt2)
                        End If

                    End If
                    If arcend > (360.0F / 180.0F * Math.PI) Then
                        If (aci2 + (360.0F / 180.0F * Math.PI)) >= arcstart And (aci2 + (360.0F / 180.0F * Math.PI)) <= arcend Then

                            If IntersectionPoints.Contains(intpt2) = False Then
                                IntersectionPoints.Add(intpt2)
                            End If

                        End If
                    End If
                End If

            End If
        Next

        If IntersectionPoints.Count = 0 Then
            Return False
        End If

        ''önce intersectionları sırala yanii ilk nokta segmentin 


        Dim cizgiYonu As Vector = (cizgNok_end - cizgNok_Start).norm
        Dim tekbitekpointler As New Collection
        Dim point_1 As Vector = cizgNok_Start
        ' Selection sort: each pass moves the remaining crossing nearest to cizgNok_Start (by
        ' norm2) into tekbitekpointler, so crossings come out in order along the line. For
        ' example, crossings at distances 7, 2 and 5 come out as 2, 5, 7. The condition reads as
        ' "while the list is not empty".
        While IntersectionPoints.Count = 0 = False
            Dim enkucuk As Double = 1.0E+13
            Dim kaldirmaindex As Integer = 0
            For i As Integer = 0 To IntersectionPoints.Count - 1
                Dim newvect As Vector = point_1 - IntersectionPoints(i)
                Dim lenght1 = newvect.norm2
                If lenght1 < enkucuk Then
                    enkucuk = lenght1
                    kaldirmaindex = i
                End If
            Next
            tekbitekpointler.Add(IntersectionPoints(kaldirmaindex))
            IntersectionPoints.Remove(IntersectionPoints(kaldirmaindex))

        End While

        'end of intersection çizgilerinin sıralanması
        'Bu noktalar birlektep polygonla testinde kullanılacak. yani p1 ve p2 testi  ve mid1 işleminde polylogonla teste sokulacak.
        'ana polygon içinde childregion dan biriylede aynı anda değilmi onların testi yapılacak
        For i1 As Integer = 1 To tekbitekpointler.Count - 1 ''tekbitekpointkler kısmında bir liste olacak parçacıklar kısmında bu noktalar bir liste olacak
            Dim p1, p2 As Vector
            p1 = tekbitekpointler(i1)
            p2 = tekbitekpointler(i1 + 1)
            ' Consecutive crossings bound a span, and its midpoint decides inside or outside.
            ' After a span is drawn, the extra i1 += 1 skips the span starting at its far end. So
            ' with crossings c1..c4, the loop tests c1–c2, draws it, then tests c3–c4 without
            ' testing c2–c3.
            Dim midpointss As Vector = (p1 + p2) / 2


            Select Case Class1.TestPtinPolygon(mainregion1.SegmentPtler, midpointss)
                Case True
                    Dim esitmi1 As Boolean = False
                    For Each regi1 As reginfo In mainregion1.ChildRegions
                        ' A midpoint inside any hole stops the hole search at once and leaves the
                        ' span undrawn.
                        Dim test55 = Class1.TestPtinPolygon(regi1.SegmentPtler, midpointss)
                        If test55 = True Then
                            esitmi1 = True
                            Exit For
                        End If
                    Next
                    If esitmi1 = False Then
                        hatchcizgiciz(p1, p2)
                        i1 += 1
                    End If
            End Select
        Next
        tekbitekpointler = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Same clipping as KenarKesisimTest_duzcizgi, but each kept span is drawn with gr and pen1
    ''' through the same page mapping as HatchEdgeDrawTest_Print. The outer polygon is
    ''' myBoundingBox, which print2 fills with the region's own SegmentPtler. Holes come from
    ''' Mainregion1.ChildRegions.
    ''' </summary>
    Public Function KenarKesisimTest_duzcizgi_print(ByVal Mainregion1 As reginfo, ByVal cizgNok_Start As Vector, cizgNok_end As Vector, ByVal myBoundingBox() As Vector, scale1 As Vector, panpt As Vector, gr As Graphics, pen1 As Pen) As Boolean
        IntersectionPoints.Clear()
        Dim IntersectionPt As Vector

        For Each seg As SegmentlerStr In Segments
            Dim segType = CallByName(seg.Obje, ada.adp.Sc(), CallType.Get)
            If segType = 1 Then
                Dim start1 As Vector = seg.points(1)
                Dim end1 As Vector = seg.points(2)
                Dim olmadı As Boolean
                If Class1.intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt, olmadı) Then
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt) Then
                        If IntersectionPoints.Contains(IntersectionPt) = False Then
                            IntersectionPoints.Add(IntersectionPt)
                        End If
                    End If
                End If
            ElseIf segType = 3 Then
                Dim obje As PolyLineObj = seg.Obje
                For i As Integer = 1 To seg.points.Count - 1
                    Dim start1 As Vector = seg.points(i)
                    Dim end1 As Vector = seg.points(i + 1)
                    Dim olmadı As Boolean
                    If Class1.intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt, olmadı) Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start1, end1, IntersectionPt) Then
                            If IntersectionPoints.Contains(IntersectionPt) = False Then
                                IntersectionPoints.Add(IntersectionPt)
                            End If

                        End If

                    End If
                Next
            ElseIf segType = 4 Then '' circle
                startCircle.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startCircle._radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)
                Dim intpt1, intpt2 As Vector
                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startCircle, intpt1, intpt2) Then
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt1 + New Vector(-1, -1, 0), intpt1 + New Vector(1, 1, 0), intpt1) Then
                        If IntersectionPoints.Contains(intpt1) = False Then
                            IntersectionPoints.Add(intpt1)
                        End If

                    End If
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt2 + New Vector(-1, -1, 0), intpt2 + New Vector(1, 1, 0), intpt2) Then
                        If IntersectionPoints.Contains(intpt2) = False Then
                            IntersectionPoints.Add(intpt2)
                        End If

                    End If
                End If

            ElseIf segType = 44 Then '' Arc ise
                startArc.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startArc._Radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)
                startArc._StartAngle = CallByName(seg.Obje, ada.adp.abT(), CallType.Get)
                startArc._EndAngle = CallByName(seg.Obje, ada.adp.abt_2(), CallType.Get)
                Dim intpt1, intpt2 As Vector
                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startArc, intpt1, intpt2) Then
                    Dim arcstart = startArc._StartAngle
                    Dim arcend = startArc._EndAngle

                    If arcstart > arcend Then
                        arcend += 360.0F / 180.0F * Math.PI
                    End If
                    Dim ref1 As New Vector(1, 0, 0)
                    Dim aci1 = CadTools.GetAngle(ref1, (intpt1 - startArc.Center).norm()) * Math.PI / 180
                    Dim aralik As Boolean = False
                    If aci1 >= arcstart And aci1 <= arcend Then
                        If IntersectionPoints.Contains(intpt1) = False Then
                            IntersectionPoints.Add(intpt1)
                            aralik = True
                        End If


                    End If
                    If arcend > (360.0F / 180.0F * Math.PI) And aralik = False Then
                        If (aci1 + (360.0F / 180.0F * Math.PI)) >= arcstart And (aci1 + (360.0F / 180.0F * Math.PI)) <= arcend Then

                            If IntersectionPoints.Contains(intpt1) = False Then
                                IntersectionPoints.Add(intpt1)

                            End If

                        End If
                    End If

                    Dim ref2 As New Vector(1, 0, 0)
                    Dim aci2 = CadTools.GetAngle(ref2, (intpt2 - startArc.Center).norm()) * Math.PI / 180
                    If aci2 >= arcstart And aci2 <= arcend Then

                        If IntersectionPoints.Contains(intpt2) = False Then
                            IntersectionPoints.Add(intpt2)

                        End If


                    End If
                    If arcend > (360.0F / 180.0F * Math.PI) Then
                        If (aci2 + (360.0F / 180.0F * Math.PI)) >= arcstart And (aci2 + (360.0F / 180.0F * Math.PI)) <= arcend Then

                            If IntersectionPoints.Contains(intpt2) = False Then
                                IntersectionPoints.Add(intpt2)

                            End If


                        End If
                    End If

                End If

            End If
        Next

        If IntersectionPoints.Count = 0 Then
            Return False
        End If

        ''önce intersectionları sırala yanii ilk nokta segmentin 


        Dim cizgiYonu As Vector = (cizgNok_end - cizgNok_Start).norm
        Dim tekbitekpointler As New Collection
        Dim point_1 As Vector = cizgNok_Start
        While IntersectionPoints.Count = 0 = False
            Dim enkucuk As Double = 1.0E+13
            Dim kaldirmaindex As Integer = 0
            For i As Integer = 0 To IntersectionPoints.Count - 1
                Dim newvect As Vector = point_1 - IntersectionPoints(i)
                Dim lenght1 = newvect.norm2         '''burada daha düzgün bir simulasyon sonucu çıkartabilmek için lenght kullanıldı. 23 temm 2016
                If lenght1 < enkucuk Then
                    enkucuk = lenght1
                    kaldirmaindex = i
                End If
            Next
            tekbitekpointler.Add(IntersectionPoints(kaldirmaindex))
            IntersectionPoints.Remove(IntersectionPoints(kaldirmaindex))

        End While

        'end of intersection çizgilerinin sıralanması
        'Bu noktalar birlektep polygonla testinde kullanılacak. yani p1 ve p2 testi  ve mid1 işleminde polylogonla teste sokulacak.
        'ana polygon içinde childregion dan biriylede aynı anda değilmi onların testi yapılacak
        For i1 As Integer = 1 To tekbitekpointler.Count - 1 ''tekbitekpointkler kısmında bir liste olacak parçacıklar kısmında bu noktalar bir liste olacak
            ' The sorted crossings are held as Object here, so the midpoint uses late-bound
            ' arithmetic. The coordinates for the page points are read through CallByName with the
            ' property names from ada.adp.
            Dim p1, p2 As Object
            p1 = tekbitekpointler(i1)
            p2 = tekbitekpointler(i1 + 1)


            Dim midpointss As Vector = (p1 + p2) / 2

            Select Case Class1.TestPtinPolygon(myBoundingBox, midpointss)
                Case True
                    Dim esitmi1 As Boolean = False
                    For i As Integer = 1 To Mainregion1.ChildRegions.Count
                        Select Case Class1.TestPtinPolygon(CType(Mainregion1.ChildRegions(i), reginfo).SegmentPtler, midpointss)

                            Case True
                                esitmi1 = True
                                Exit For
                        End Select


                    Next
                    If esitmi1 = False Then
                        Dim p11 As New PointF(CallByName(p1, ada.adp.[If](), CallType.Get) * scale1.X - panpt.X, CallByName(p1, ada.adp.wJ_2(), CallType.Get) * scale1.Y - panpt.Y)
                        Dim p22 As New PointF(CallByName(p2, ada.adp.[If](), CallType.Get) * scale1.X - panpt.X, CallByName(p2, ada.adp.wJ_2(), CallType.Get) * scale1.Y - panpt.Y)

                        gr.DrawLine(pen1, p11.X, -p11.Y, p22.X, -p22.Y)

                        i1 += 1
                    End If


            End Select


        Next
        tekbitekpointler = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Reports through Out the first crossing of p1–p2 with any boundary segment and returns True.
    ''' When there is none, Out is left as the caller passed it.
    ''' </summary>
    Public Function KenarKesisimTest(p1 As Vector, p2 As Vector, ByRef Out As Vector) As Boolean
        Dim out1 As Vector = Nothing
        If KenarKesisimContour(p1, p2, out1) Then
            Out = out1
            Return True
        Else

            Return False

        End If
    End Function

    ''' <summary>
    ''' Scratch geometry shared by KenarKesisimContour and both clipping functions. Every call
    ''' overwrites these fields, so they carry no meaning from one call to the next.
    ''' </summary>
    Dim start As Vector, [end1] As Vector
    Dim startCircle As New Circle
    Dim startArc As New Arc

    ''' <summary>
    ''' Walks Segments in collection order and returns on the first accepted crossing. With several
    ''' crossings, the one returned therefore depends on segment order, not on distance from
    ''' cizgNok_Start. Line pieces are read from the entity's StartPt and EndPt, and polyline edges
    ''' from its vertexler list, rather than from seg.points.
    ''' </summary>
    Public Function KenarKesisimContour(cizgNok_Start As Vector, cizgNok_end As Vector, ByRef Out As Vector) As Boolean


        For Each seg As SegmentlerStr In Segments
            Dim segType = CallByName(seg.Obje, ada.adp.Sc(), CallType.Get)
            If segType = 1 Then
                Dim lineobj As Line = seg.Obje
                start = lineobj.StartPt
                [end1] = lineobj.EndPt
                Dim olmadı As Boolean
                Dim intpt As New Vector
                If intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start, [end1], intpt, olmadı) Then
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start, [end1], intpt) Then
                        Out = intpt
                        Return True
                    End If

                End If
                intpt = Nothing
            ElseIf segType = 3 Then
                Dim obje As PolyLineObj = seg.Obje
                ' The vertex list is built on demand when missing. The loop pairs entries i and i
                ' + 1 for i from 1 to Count − 2.
                If obje.vertexler Is Nothing Then obje.regenVertex()
                For i As Integer = 1 To obje.vertexler.Count - 2
                    start = obje.vertexler(i).Location
                    [end1] = obje.vertexler(i + 1).Location

                    Dim olmadı2 As Boolean
                    Dim intpt2 As New Vector
                    If intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, start, [end1], intpt2, olmadı2) Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, start, [end1], intpt2) Then
                            Out = intpt2
                            Return True
                        End If

                    End If
                    intpt2 = Nothing

                Next
            ElseIf segType = 4 Then '' circle

                startCircle.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startCircle._radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)

                Dim intpt1, intpt2 As Vector
                intpt1 = Nothing
                intpt2 = Nothing

                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startCircle, intpt1, intpt2) Then
                    ' Circle hits here are checked with a ±0.1 span, tighter than the ±1 span used
                    ' for arcs and by the clipping functions. The second hit is tried only when
                    ' the first is rejected.
                    If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt1 + New Vector(-0.1, -0.1, 0), intpt1 + New Vector(0.1, 0.1, 0), intpt1) Then
                        Out = intpt1
                        Return True


                    ElseIf IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt2 + New Vector(-0.1, -0.1, 0), intpt2 + New Vector(0.1, 0.1, 0), intpt2) Then
                        Out = intpt2
                        Return True

                    End If
                End If

            ElseIf segType = 44 Then '' Arc ise
                startArc.Center = CallByName(seg.Obje, ada.adp.abs_2(), CallType.Get)
                startArc._Radius = CallByName(seg.Obje, ada.adp.wj(), CallType.Get)
                startArc._StartAngle = CallByName(seg.Obje, ada.adp.abT(), CallType.Get)
                startArc._EndAngle = CallByName(seg.Obje, ada.adp.abt_2(), CallType.Get)


                ' Both hit vectors are reset before the call so a miss leaves no value from an
                ' earlier segment.
                Dim intpt1, intpt2 As New Vector
                intpt1 = Nothing
                intpt2 = Nothing
                If CadTools.KenarKesisimi(cizgNok_Start, cizgNok_end, startArc, intpt1, intpt2) Then
                    Dim arcstart = startArc._StartAngle
                    Dim arcend = startArc._EndAngle

                    If arcstart > arcend Then
                        arcend += 360.0F / 180.0! * Math.PI
                    End If
                    Dim ref1 As New Vector(1, 0, 0)
                    Dim aci1 = CadTools.GetAngle(ref1, (intpt1 - startArc.Center).norm()) * Math.PI / 180
                    ' For an arc running past 2π, hits are retried one turn up in this branch.
                    If arcend > (360.0F / 180.0F * Math.PI) Then
                        If aci1 + (360.0F / 180.0F * Math.PI) >= arcstart And aci1 + (360.0F / 180.0F * Math.PI) <= arcend Then
                            If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt1 + New Vector(-1, -1, 0), intpt1 + New Vector(1, 1, 0), intpt1) Then
                                Out = intpt1
                                Return True
                            End If

                        End If

                        Dim ref12 As New Vector(1, 0, 0)
                        Dim aci12 = CadTools.GetAngle(ref12, (intpt2 - startArc.Center).norm()) * Math.PI / 180
                        If aci12 + (360.0F / 180.0F * Math.PI) >= arcstart And aci12 + (360.0F / 180.0F * Math.PI) <= arcend Then
                            If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt2 + New Vector(-1, -1, 0), intpt2 + New Vector(1, 1, 0), intpt2) Then
                                Out = intpt2
                                Return True
                            End If

                        End If
                    End If
                    ' Direct range check in radians. It is reached when the one-turn-up checks
                    ' above accepted neither hit, or when the arc does not pass 2π.
                    If aci1 >= arcstart And aci1 <= arcend Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt1 + New Vector(-1, -1, 0), intpt1 + New Vector(1, 1, 0), intpt1) Then
                            Out = intpt1
                            Return True
                        End If

                    End If
                    Dim ref2 As New Vector(1, 0, 0)
                    Dim aci2 = CadTools.GetAngle(ref2, (intpt2 - startArc.Center).norm()) * Math.PI / 180
                    If aci2 >= arcstart And aci2 <= arcend Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, intpt2 + New Vector(-1, -1, 0), intpt2 + New Vector(1, 1, 0), intpt2) Then
                            Out = intpt2
                            Return True
                        End If

                    End If

                End If


                intpt2 = Nothing
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' Turns the flat list of loops into outer loops with holes. Each region is numbered, every
    ''' region whose points all lie inside another becomes that one's child and is flagged Counter,
    ''' and Regions is then replaced by the unflagged ones. It relies on fresh reginfo objects from
    ''' HatchRegionBul, since neither Counter nor ChildRegions is reset here.
    ''' </summary>
    Public Sub HatchRegionSirala()
        Dim simdikiRegs As New Collection
        For i As Integer = 1 To Regions.Count
            Regions(i).RegionNo = i
        Next
        ' A loop nested two levels deep has all its points inside both enclosing loops, so it
        ' becomes a child of each. It is then dropped from the top level like any other flagged
        ' loop.
        For i As Integer = 1 To Regions.Count
            Dim reg As reginfo = Nothing
            Me.subhatchregionsort(Regions(i), reg)
        Next
        For i As Integer = 1 To Regions.Count
            Dim reg1 As reginfo = Regions(i)
            If reg1.Counter = False Then
                simdikiRegs.Add(reg1)

            End If
        Next
        Regions = simdikiRegs
        simdikiRegs = Nothing
    End Sub
    ''' <summary>
    ''' Compares reg1 with every region of a different RegionNo. reg2 ends up holding the last
    ''' contained region found; the caller passes a throwaway variable for it.
    ''' </summary>
    Private Sub subhatchregionsort(ByVal reg1 As reginfo, ByRef reg2 As reginfo)
        For i As Integer = 1 To Regions.Count
            If Regions(i).RegionNo <> reg1.RegionNo Then
                Dim reg11 As reginfo = Regions(i)
                Dim counter1 As Integer = 0
                For i1 As Integer = 0 To reg11.SegmentPtler.Count - 1
                    Dim p = reg11.SegmentPtler(i1)
                    Dim test777 = Class1.TestPtinPolygon(reg1.SegmentPtler, p)
                    If test777 = True Then
                        counter1 += 1
                    End If
                Next
                ' Containment needs every point of the other loop to test inside. A loop with even
                ' one point outside, such as one that crosses reg1's outline, stays separate.
                If counter1 = reg11.SegmentPtler.Count Then
                    reg2 = Regions(i)
                    Regions(i).Counter = True
                    reg1.ChildRegions.Add(reg2)

                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds Regions from Segments. It optionally drops segments with a free end, chains the
    ''' rest into closed loops with Segmentekle, and records each loop's segment ids, its points
    ''' with near-duplicates removed, and its absolute area. RotateEnd, ScaleEnd, MirrorEnd and
    ''' Clone call it with UcuAcikKontrol False, which skips the pruning.
    ''' </summary>
    Public Sub HatchRegionBul(ByVal UcuAcikKontrol As Boolean)
        Regions.Clear()
        If Segments.Count = 0 Then Exit Sub
        If Segments.Item(1) Is Nothing Then Exit Sub

        ' Two points count as the same end when X, Y and Z each differ by less than 0.00001.
        Dim ortaklimit As Double = 0.00001 '''o zaman olurki orta birleştirme limitini bu hatchsegment olmadığında
        'regiondan tekrar olutşurma sırasında kullanalım. 
        If UcuAcikKontrol = True Then

            For Each segs As SegmentlerStr In Segments
                If segs.points.Count > 0 Then
                    Dim firstpt As Vector = segs.points(1)
                    Dim lastpt As Vector = segs.points(segs.points.Count)
                    Dim midpt As Vector = segs.points(2)

                    Dim test1 As Boolean = True
                    Dim test2 As Boolean = True
                    ' A segment whose first two points coincide jumps to atlayalim1. That ends the
                    ' pruning pass for all remaining segments, not just this one.
                    If Math.Abs(firstpt.X - midpt.X) < ortaklimit And Math.Abs(firstpt.Y - midpt.Y) < ortaklimit And Math.Abs(firstpt.Z - midpt.Z) < ortaklimit Then
                        GoTo atlayalim1
                    End If
                    ' test1 stays True when no other segment has any point at this segment's first
                    ' point, meaning the start is free. The following loop does the same for the
                    ' last point with test2.
                    For Each segs1 As SegmentlerStr In Segments

                        If segs1.SecimID <> segs.SecimID Then
                            For i As Integer = 1 To segs1.points.Count
                                If System.Math.Abs(firstpt.X - segs1.points(i).X) < ortaklimit And System.Math.Abs(firstpt.Y - segs1.points(i).Y) < ortaklimit And Math.Abs(firstpt.Z - segs1.points(i).Z) < ortaklimit Then
                                    test1 = False
                                    Exit For
                                End If

                            Next

                        End If
                    Next

                    For Each segs1 As SegmentlerStr In Segments

                        If segs1.SecimID <> segs.SecimID Then
                            For i As Integer = 1 To segs1.points.Count
                                If System.Math.Abs(lastpt.X - segs1.points(i).X) < ortaklimit And System.Math.Abs(lastpt.Y - segs1.points(i).Y) < ortaklimit And Math.Abs(lastpt.Z - segs1.points(i).Z) < ortaklimit Then
                                    test2 = False

                                    Exit For
                                End If
                            Next


                        End If
                    Next
                    ' A segment of more than two points that closes on itself keeps both ends, so
                    ' a lone closed polyline or sampled circle is not pruned.
                    If segs.points.Count > 2 Then

                        If Math.Abs(firstpt.X - lastpt.X) < ortaklimit And Math.Abs(firstpt.Y - lastpt.Y) < ortaklimit And Math.Abs(firstpt.Z - lastpt.Z) < ortaklimit Then
                            test1 = False
                            test2 = False
                        End If
                    End If

                    ' A segment with either end free is removed by its SecimID key. It therefore
                    ' cannot seed or join a loop below.
                    If test1 = True Or test2 = True Then
                        Segments.Remove(segs.SecimID.ToString)

                    End If

                End If

            Next
atlayalim1:
        End If


        ' Ids still waiting to seed a loop, each keyed by its own string. Ids used by a finished
        ' loop are removed so they do not seed a second copy of the same loop.
        Dim SegListIDs As New Collection
        SegListIDs.Clear()

        For Each segz1 As SegmentlerStr In Segments

            SegListIDs.Add(segz1.SecimID, segz1.SecimID.ToString)

        Next

        For Each item2 As Integer In SegListIDs
            Dim segmentNolar As New ArrayList

            Dim SegmentPtler(0) As Vector

            If Segmentekle(item2, segmentNolar, SegmentPtler) Then


                ' toparea starts at 0. The sum below is the trapezoid form of the shoelace formula
                ' over the closed outline. For the square (0,0), (1,0), (1,1), (0,1), the four
                ' terms are 0, 0, −1 and 0, giving an area of 1 after Math.Abs.
                Dim toparea As Double = 0.0F / 180.0F * Math.PI

                For i As Integer = 0 To SegmentPtler.Count - 1
                    If i = SegmentPtler.Count - 1 Then
                        toparea += (SegmentPtler(0).X - SegmentPtler(i).X) * (SegmentPtler(0).Y + SegmentPtler(i).Y) / 2

                    Else
                        toparea += (SegmentPtler(i + 1).X - SegmentPtler(i).X) * (SegmentPtler(i + 1).Y + SegmentPtler(i).Y) / 2

                    End If
                Next
                '''ilk nokta aynı daha kişinin olusturduğu regionların çerçevesi
                Dim segmentPtler1 As New ArrayList
                ' A point closer than 0.01 to any point already kept is dropped. This removes
                ' repeated joint points between chained segments and the closing sample of a
                ' circle. The area above is computed before this filtering.
                For i1 As Integer = 0 To SegmentPtler.Count - 1
                    Dim blok1 As Boolean = False
                    For Each p11 As Vector In segmentPtler1
                        Dim v1 As Vector = SegmentPtler(i1) - p11
                        If v1.Lenght < 0.01 Then
                            blok1 = True
                            Exit For
                        End If
                    Next
                    If blok1 = False Then
                        segmentPtler1.Add(SegmentPtler(i1))
                    End If
                Next
                ReDim SegmentPtler(segmentPtler1.Count - 1)

                For i1 As Integer = 0 To segmentPtler1.Count - 1
                    SegmentPtler(i1) = segmentPtler1(i1)
                Next
                segmentPtler1 = Nothing


                Dim reginfo1 As New reginfo
                reginfo1.segmentNolar = segmentNolar
                reginfo1.SegmentPtler = SegmentPtler
                reginfo1.RegionArea = Math.Abs(toparea)
                Regions.Add(reginfo1)

                For Each i1 As Integer In segmentNolar
                    If SegListIDs.Contains(i1.ToString) Then
                        SegListIDs.Remove(i1.ToString)

                    End If
                Next

            End If
            ' Usage flags are cleared after every seed so the next Segmentekle call sees all
            ' remaining segments. A seed that fails still has its own id removed below.
            For Each s1 As SegmentlerStr In Segments
                s1.Kullanildi = False
            Next
            If SegListIDs.Contains(CType(item2, String)) Then
                SegListIDs.Remove(item2.ToString)
            End If


        Next

    End Sub

    ''' <summary>
    ''' Builds one loop from segment SegNo. The current end starts at the seed's first point, so the
    ''' seed matches itself first and is appended forward. Each pass scans unused segments: one
    ''' whose first point is within 0.001 (norm2) of the current end is appended forward, one whose
    ''' last point is is appended reversed, and the current end moves to the far end. Passes repeat
    ''' until one adds nothing. Returns False with fewer than three points; otherwise ptler gets the
    ''' points and nolar the SecimIDs.
    ''' </summary>
    Private Function Segmentekle(ByVal SegNo As Integer, ByRef nolar As ArrayList, ByRef ptler() As Vector) As Boolean
        Dim Noktalar As New ArrayList

        Dim distancelimit As Double = 0.001 '''buradaki değerlerde distancelimit bence 0.001.0000001
        ''bö zole olunca aslında yapamıyor bu hatchi mesela.

        Dim nextsecmentpoint As Vector
        Dim segmentId1 As SegmentlerStr = Segments.Item(SegNo.ToString)
        '''bu aşağıdaki ilk segmenti nokta olarak eklendi concat için önemlidir.
        nextsecmentpoint = CType(segmentId1.points(1), Vector)
        Dim lastsecmentpoint As Vector = CType(segmentId1.points(1), Vector)

' The label restarts the scan from the first segment after any pass that used a segment, since a
' segment passed over earlier may now touch the new end.
ayni1:  Dim kullanildi As Boolean
        kullanildi = False

        For Each seg As SegmentlerStr In Segments
            If seg.Kullanildi = False Then


                Dim segmentpoint = (CType(seg.points(1), Vector))
                Dim uzaksec As Double = (segmentpoint - nextsecmentpoint).norm2()
                If uzaksec < distancelimit Then
                    '''burada duzgun bir simulayson için lenght kullanım olmak zorunda çünü o diğerlerini o şekilde

                    nextsecmentpoint = CType(seg.points(seg.points.Count), Vector)
                    ' Lines, polylines and splines contribute their stored points as they are.
                    ' Circles and arcs are resampled by Seg_eleman_ekle. Any other value still
                    ' records the id and marks the segment used, but adds no points.
                    Dim segtip1 = CallByName(seg.Obje, ada.adp.Sc(), CallType.Get)
                    If segtip1 = EntityType.Line OrElse segtip1 = EntityType.PolyLine OrElse segtip1 = EntityType.Spline Then

                        For i As Integer = 1 To seg.points.Count

                            Noktalar.Add(seg.points(i))

                        Next

                    ElseIf segtip1 = EntityType.Circle OrElse segtip1 = EntityType.Arc Then
                        Seg_eleman_ekle(seg, Noktalar)

                    End If

                    nolar.Add(seg.SecimID)
                    kullanildi = True
                    seg.Kullanildi = True
                Else
                    segmentpoint = (CType(seg.points(seg.points.Count), Vector))
                    uzaksec = (segmentpoint - nextsecmentpoint).norm2()
                    If uzaksec < distancelimit Then
                        '''burada duzgun bir simulayson için lenght kullanım olmak zorunda çünü o diğerlerini o şekilde
                        nextsecmentpoint = CType(seg.points(1), Vector)
                        Dim segtip1 = CallByName(seg.Obje, ada.adp.Sc(), CallType.Get)
                        If segtip1 = EntityType.Line OrElse segtip1 = EntityType.PolyLine OrElse segtip1 = EntityType.Spline Then

                            For i As Integer = seg.points.Count To 1 Step -1

                                Noktalar.Add(seg.points(i))
                            Next

                        ElseIf segtip1 = EntityType.Circle OrElse segtip1 = EntityType.Arc Then
                            Seg_eleman_ekle(seg, Noktalar)

                        End If

                        nolar.Add(seg.SecimID)
                        kullanildi = True
                        seg.Kullanildi = True
                    End If
                End If

            End If
        Next
        If kullanildi = True Then

            GoTo ayni1
        End If

        Dim sonuc As Vector
        ' CalcNormalPolygon's Z sign sets the winding: when Z is negative the point order is
        ' reversed, so loops leave here sharing one orientation as that method judges it.
        sonuc = sonuc.CalcNormalPolygon(Noktalar)

        If sonuc.Z < 0 Then
            Noktalar.Reverse()
        End If

        If Noktalar.Count > 2 Then
            ReDim ptler(Noktalar.Count - 1)

            For i As Integer = 0 To Noktalar.Count - 1

                ptler(i) = CType(Noktalar(i), Vector)

            Next
            Noktalar = Nothing
        Else
            Return False
        End If


        Return True
    End Function
    ''' <summary>
    ''' Appends sampled points for a circle or arc segment. A closed circle gets a point every
    ''' 2π/segmentsayisi from angle 0, plus one at exactly 2π; with 36 segments that is every 10°,
    ''' and the last point coincides with the first. Anything else is sampled as an arc between the
    ''' angles of its first and last stored points.
    ''' </summary>
    Private Sub Seg_eleman_ekle(ByVal seg1 As SegmentlerStr, ByVal Noktalar1 As ArrayList)
        Dim yeniNokta As Vector
        Dim distancelimit2 As Double = 0.00000000001

        Dim ilk, son As Vector
        ilk = CType(seg1.points(1), Vector)
        son = CType(seg1.points(seg1.points.Count), Vector)
        Dim sayi As Integer = Class1.segmentsayisi
        Dim Circle1 As Circle

        If (ilk - son).Lenght < 0.0001 And CallByName(seg1.Obje, ada.adp.Sc(), CallType.Get) = EntityType.Circle Then

            Circle1 = CType(seg1.Obje, Circle)
            Dim cx, cy As Double
            Dim aralik = (6.283185307179586 / sayi)

            For sayac As Double = 0.0F To 6.283185307179586 Step aralik
                cx = Circle1.Center.X + Circle1._radius * Math.Cos(sayac)
                cy = Circle1.Center.Y + Circle1._radius * Math.Sin(sayac)
                yeniNokta.X = cx
                yeniNokta.Y = cy
                Noktalar1.Add(yeniNokta)
            Next
            cx = Circle1.Center.X + Circle1._radius * Math.Cos(6.283185307179586)
            cy = Circle1.Center.Y + Circle1._radius * Math.Sin(6.283185307179586)
            yeniNokta.X = cx
            yeniNokta.Y = cy
            Noktalar1.Add(yeniNokta)
        Else
            Dim points3 As New List(Of Vector)

            Dim arc2 As Object = seg1.Obje
            Dim cx, cy As Double
            Dim BaslangicAngle As Double
            Dim BitisAngle As Double


            Dim ref As New Vector(1, 0, 0)
            ' Start and end angles are measured from the X axis to the vector from the centre
            ' (read late-bound) to the first and last stored point. They are then converted from
            ' degrees to radians.
            Dim vecrt As Vector = CallByName(seg1.points.Item(1) - CallByName(arc2, ada.adp.kI(), CallType.Get), ada.adp.abv_3(), CallType.Get)
            ''Burada eklendi ark ve circle için x kadar ve y kadra z yokmiş nedense
            '' hata tespit edildiğinde ekleniyor.

            BaslangicAngle = Class1.GetAngle(ref, vecrt) * Math.PI / 180

            ''test için yapılan kısım. - eklendi.
            Dim vecrt2 As Vector = CallByName(seg1.points.Item(seg1.points.Count) - CallByName(arc2, ada.adp.kI(), CallType.Get), ada.adp.abv_3(), CallType.Get)
            BitisAngle = Class1.GetAngle(ref, vecrt2) * Math.PI / 180

            ' When the first and last stored points meet, the arc is sampled as a full turn from 0
            ' to 2π regardless of the measured angles.
            If (ilk - son).Lenght < 0.0001 Then
                BaslangicAngle = 0.0F / 180.0F * Math.PI
                BitisAngle = 360.0F / 180.0F * Math.PI
            End If

            Dim Radius1 As Object

            Dim center1 As Object

            center1 = CallByName(arc2, ada.adp.kI(), CallType.Get)
            Radius1 = CallByName(arc2, ada.adp.wj(), CallType.Get)

            ' Keeps sampling counterclockwise through angle 0. Example: start 300° and end 60°
            ' become 300°..420°, a 120° sweep.
            If BaslangicAngle > BitisAngle Then
                BitisAngle += (360.0F / 180.0F * Math.PI)
            End If

            ' The step is the sweep divided by segmentsayisi. The loop stops one step short of the
            ' end, and the exact end point is added afterwards, so the arc always finishes at
            ' BitisAngle despite floating-point stepping.
            Dim aralik As Double = Math.Abs(BaslangicAngle - BitisAngle) / sayi ''değiştirildi.

            For aci1 As Double = BaslangicAngle To (BitisAngle - aralik) Step aralik
                cx = CallByName(center1, ada.adp.[If](), CallType.Get) + Radius1 * Math.Cos(aci1)
                cy = CallByName(center1, ada.adp.wJ_2(), CallType.Get) + Radius1 * Math.Sin(aci1)
                yeniNokta.X = cx
                yeniNokta.Y = cy

                points3.Add(yeniNokta)

            Next

            cx = CallByName(center1, ada.adp.[If](), CallType.Get) + Radius1 * Math.Cos(BitisAngle)
            cy = CallByName(center1, ada.adp.wJ_2(), CallType.Get) + Radius1 * Math.Sin(BitisAngle)
            yeniNokta.X = cx
            yeniNokta.Y = cy
            points3.Add(yeniNokta)

            Dim ilknokta As Vector = points3(0)

            ' When the arc's last sample is nearer the last collected point than its first sample,
            ' the samples are reversed to keep the outline continuous.
            If Noktalar1.Count > 0 Then
                Dim sonnokta As Vector = Noktalar1(Noktalar1.Count - 1)
                Dim uzaklikvector As Vector = ilknokta - sonnokta
                Dim uzaklik1 As Double = uzaklikvector.Lenght
                ' The reversal only happens when the first sample is farther than 1e-11 from the
                ' last point already collected, so an arc that already continues the outline keeps
                ' its order.
                If uzaklik1 > distancelimit2 AndAlso (points3(points3.Count - 1) - sonnokta).Lenght < uzaklik1 Then
                    points3.Reverse()
                End If
            End If
            For i1 As Integer = 0 To points3.Count - 1

                Noktalar1.Add(CType(points3(i1), Vector))
            Next
            points3 = Nothing
        End If


    End Sub

    ''' <summary>
    ''' For each vertex it takes the edges to the previous and next vertex (wrapping at both ends),
    ''' flattened to XY, and sums their normalised cross product. For non-collinear neighbours each
    ''' term is a unit vector along +Z or −Z, so the Z of the sum counts turns of each direction.
    ''' </summary>
    Private Function sonuc4(ByVal pts1 As ArrayList) As Vector
        Dim pToplami As Vector
        Dim Pre As Vector
        Dim Pci As Vector
        Dim pNext As Vector
        Dim minus1 As Vector
        Dim minus2 As Vector
        For i As Integer = 0 To pts1.Count - 1
            If i > 0 Then
                Pre = pts1(i - 1)
            Else
                Pre = pts1(pts1.Count - 1)
            End If
            Pci = pts1(i)
            If i < pts1.Count - 1 Then
                pNext = pts1(i + 1)
            Else
                pNext = pts1(0)
            End If
            minus1 = New Vector(Pre.X, Pre.Y, 0) - New Vector(Pci.X, Pci.Y, 0)
            minus2 = New Vector(pNext.X, pNext.Y, 0) - New Vector(Pci.X, Pci.Y, 0)
            pToplami += minus1.crossProduct(minus1, minus2).norm()

        Next
        Return pToplami
    End Function
    ''' <summary>
    ''' Preview only: the hatch is drawn at the shifted origin and Origin is restored at once. The
    ''' move is committed by MoveEnd.
    ''' </summary>
    Public Overrides Sub Move(dx As Double, dy As Double, dz As Double)
        Dim projectPointPrev As New Vector(Origin.X, Origin.Y, Origin.Z)
        Origin.X += dx
        Origin.Y += dy
        Origin.Z += dz
        Draw()
        Origin = projectPointPrev

    End Sub


    Public Overrides Function GetList() As String
        Return ada.adp.BF()
    End Function
    ''' <summary>
    ''' Segments, regions and triangles are relative to Origin, so moving the origin moves the whole
    ''' hatch. No redraw or rebuild happens here.
    ''' </summary>
    Public Overrides Sub MoveEnd(dx As Double, dy As Double, dz As Double)
        Origin.X += dx
        Origin.Y += dy
        Origin.Z += dz
    End Sub

    ''' <summary>
    ''' Any grip moves the whole hatch by rawcoord − Pt, as a preview through Move.
    ''' </summary>
    Public Overrides Sub MoveGrip(GripNo As Integer, Pt As Vector, rawcoord As Vector)
        Dim dx As Double = rawcoord.X - Pt.X
        Dim dy As Double = rawcoord.Y - Pt.Y
        Dim dz As Double = rawcoord.Z - Pt.Z
        Move(dx, dy, dz)

    End Sub

    Public Overrides Sub MoveGripEnd(GripNo As Integer, Pt As Vector, rawcoord As Vector)

    End Sub
    Public Overrides Sub Rotate(p1 As Vector, EksenPt2 As Vector, Aci As Double)

    End Sub
    ''' <summary>
    ''' Rotates Origin about p1 around axis EksenPt2 by Aci. Each segment entity is moved to world
    ''' coordinates with the old origin, rotated about p1 around Z, and moved back relative to the
    ''' new origin. The stored points are rotated around EksenPt2 instead. Regions, box and display
    ''' list are then rebuilt in dependency order.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim projectPointPrev As New Vector(Origin.X, Origin.Y, Origin.Z)

        Dim results As Vector
        results = New Vector(Origin.X, Origin.Y, Origin.Z) - p1
        results = CadTools.GetvectorRotation(results, EksenPt2, Aci)
        results = results + p1
        Origin = results
        For Each seg1 As SegmentlerStr In Segments
            Dim obj1 As Entity = seg1.Obje
            obj1.MoveEnd(projectPointPrev.X, projectPointPrev.Y, projectPointPrev.Z)
            obj1.RotateEnd(p1, New Vector(0, 0, 1), Aci)
            obj1.MoveEnd(-Origin.X, -Origin.Y, -Origin.Z)
            seg1.Obje = obj1
            Dim points0 As New Collection

            For i As Integer = 1 To seg1.points.Count
                Dim point1 As Vector = CType(seg1.points(i), Vector)
                results = point1 + projectPointPrev - p1
                results = CadTools.GetvectorRotation(results, EksenPt2, Aci)
                results = results + p1 - Origin
                points0.Add(results)
            Next
            seg1.points = points0
            points0 = Nothing

        Next



        ' Aci is in radians and HatchAngle in degrees, so a quarter turn of π/2 adds 90 to the
        ' pattern angle.
        HatchAngle += Aci * 180 / Math.PI
        HatchRegionBul(False)
        HatchRegionSirala()
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' Scales Origin and every segment point about p1 per axis: the offset's norm2 times its unit
    ''' direction with each component multiplied by the matching factor. Each entity goes through
    ''' the same move-to-world, ScaleEnd, move-back sequence as in RotateEnd. Only sFactor.X scales
    ''' the pattern, so a non-uniform factor stretches the boundary but not the pattern spacing.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim projectPointPrev As New Vector(Origin.X, Origin.Y, Origin.Z)

        Dim uzaklik As Vector = projectPointPrev - p1
        Dim normalvect = uzaklik.norm
        Dim newprojectionpoint As Vector

        uzaklik = projectPointPrev - p1
        newprojectionpoint = p1 + uzaklik.norm2 * New Vector(normalvect.X * sFactor.X, normalvect.Y * sFactor.Y, normalvect.Z * sFactor.Z)
        Origin = newprojectionpoint


        For Each seg1 As SegmentlerStr In Segments
            Dim obj1 As Entity = seg1.Obje
            obj1.MoveEnd(projectPointPrev.X, projectPointPrev.Y, projectPointPrev.Z)
            obj1.ScaleEnd(p1, sFactor)
            obj1.MoveEnd(-Origin.X, -Origin.Y, -Origin.Z)
            seg1.Obje = obj1
            Dim points0 As New Collection

            For i As Integer = 1 To seg1.points.Count

                uzaklik = CType(seg1.points(i), Vector) + projectPointPrev - p1
                Dim normalvect9 = uzaklik.norm
                Dim newprojectionpoint9 = (p1 - Origin) + uzaklik.norm2 * New Vector(normalvect9.X * sFactor.X, normalvect9.Y * sFactor.Y, normalvect9.Z * sFactor.Z)

                points0.Add(newprojectionpoint9)
            Next
            seg1.points = points0
            points0 = Nothing

        Next


        HatchRegionBul(False)
        HatchRegionSirala()
        HatchScale *= sFactor.X

        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies the fields shallowly, so segments are rebuilt here with copied
    ''' points, cloned entities and the same SecimID keys that Segmentekle needs. Origin and Regions
    ''' are replaced and the regions are rebuilt. Other reference fields, such as myTriangs and
    ''' IntersectionPoints, still point to the original's objects until something replaces them.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim KopyaHatch As New Hatch
        KopyaHatch = MemberwiseClone()
        KopyaHatch.Segments = New Collection
        For Each seg As SegmentlerStr In Segments
            Dim newseg As New SegmentlerStr
            newseg.points = New Collection
            For Each point1 As Vector In seg.points
                newseg.points.Add(New Vector(point1.X, point1.Y, point1.Z))
            Next
            Dim Link1 As Entity = Nothing
            seg.Obje.Clone(Link1)
            newseg.Obje = Link1
            Link1 = Nothing
            newseg.SecimID = seg.SecimID
            KopyaHatch.Segments.Add(newseg, seg.SecimID.ToString)
            newseg = Nothing
        Next
        KopyaHatch.Origin = New Vector(Origin.X, Origin.Y, Origin.Z)
        KopyaHatch.Regions = New Collection

        KopyaHatch.HatchRegionBul(False)
        KopyaHatch.HatchRegionSirala()
        Obj = KopyaHatch
    End Sub

    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub
    ''' <summary>
    ''' Reflects Origin and every segment point across the line p1–p2: each point is projected onto
    ''' the line and carried the same distance beyond the foot. Example: p1 (0,0,0), p2 (1,0,0) and
    ''' Origin (3,4,0) give t = 3, foot (3,0,0) and new Origin (3,−4,0). p1 and p2 must differ, or
    ''' the division below has a zero denominator.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        ' The first two points of the first segment are read before mirroring so the change in
        ' edge direction can adjust the pattern angle afterwards. This needs at least one segment
        ' with two points.
        Dim p11 As Vector = Segments(1).points(1)
        Dim p12 As Vector = Segments(1).points(2)
        Dim projectPointPrev As New Vector(Origin.X, Origin.Y, Origin.Z)

        Dim t1 = ((projectPointPrev.X - p1.X) * (p2.X - p1.X) +
            (projectPointPrev.Y - p1.Y) * (p2.Y - p1.Y) +
            (projectPointPrev.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) +
                                                            (p2.Y - p1.Y) * (p2.Y - p1.Y) +
                                                            (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim newprojectionpoint = New Vector(p1.X + t1 * (p2.X - p1.X), p1.Y + t1 * (p2.Y - p1.Y), p1.Z + t1 * (p2.Z - p1.Z))
        Dim distancemulti = (projectPointPrev - newprojectionpoint).norm2 '''buraya dikkat eski halinde conjugate yapıyor.
        Dim normalvect = (newprojectionpoint - projectPointPrev).norm
        Origin = newprojectionpoint + normalvect * distancemulti

        For Each seg1 As SegmentlerStr In Segments
            Dim obj1 As Entity = seg1.Obje
            obj1.MoveEnd(projectPointPrev.X, projectPointPrev.Y, projectPointPrev.Z)
            obj1.MirrorEnd(p1, p2)
            obj1.MoveEnd(-Origin.X, -Origin.Y, -Origin.Z)
            seg1.Obje = obj1
            Dim points0 As New Collection

            For i As Integer = 1 To seg1.points.Count
                Dim Point1 As Vector = CType(seg1.points(i), Vector)
                Dim writeme1 = Point1 + projectPointPrev
                Dim t11 = ((writeme1.X - p1.X) * (p2.X - p1.X) +
                    (writeme1.Y - p1.Y) * (p2.Y - p1.Y) +
                    (writeme1.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) +
                                                            (p2.Y - p1.Y) * (p2.Y - p1.Y) +
                                                            (p2.Z - p1.Z) * (p2.Z - p1.Z))
                Dim newprojectionpoint11 = New Vector(p1.X + t11 * (p2.X - p1.X), p1.Y + t11 * (p2.Y - p1.Y), p1.Z + t11 * (p2.Z - p1.Z))
                Dim distancemulti11 = (writeme1 - newprojectionpoint11).norm2
                Dim normalvect11 = (newprojectionpoint11 - writeme1).norm
                Dim writeme22 As Vector = newprojectionpoint11 + normalvect11 * distancemulti11 - Origin

                points0.Add(writeme22)
            Next
            seg1.points = points0
            points0 = Nothing

        Next

        Dim p111 As Vector = Segments(1).points(1)
        Dim p122 As Vector = Segments(1).points(2)

        ' The pattern angle is changed by the difference in the first edge's direction before and
        ' after mirroring, plus 180°. The PatternAngle setter runs BBoxupdate and regen once more
        ' before the regions are rebuilt below.
        Dim newpt1 As New Vector(1, 0, 0)
        Dim vect12 As Vector = p11 - p12
        Dim angl1 = CadTools.GetAngle(newpt1, vect12.norm)

        Dim newpt11 As New Vector(1, 0, 0)
        Dim vect121 As Vector = p111 - p122
        Dim angl11 = CadTools.GetAngle(newpt11, vect121.norm)
        PatternAngle = PatternAngle + 180 + (angl11 - angl1)

        HatchRegionBul(False)
        HatchRegionSirala()
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' The graphics origin is moved to the hatch origin on the page (Y negated), and print2 then
    ''' draws in Origin-relative coordinates with a zero pan.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim myx = Origin.X * scale1.X - Panpt.X
        Dim myy = Origin.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(myx, -myy)

        print2(scale1, New Vector(0, 0, 0), Gr, pen1)


    End Sub
    ''' <summary>
    ''' Prints the fill. The two names from ada.adp.XU() and ada.adp.abx_2() fill the triangles.
    ''' Every other pattern generates each family of lines from the definition and clips it against
    ''' every region, with solid lines going through KenarKesisimTest_duzcizgi_print and dashes
    ''' through HatchEdgeDrawTest_Print. Every path ends with ResetTransform, which also clears the
    ''' translation set by Print.
    ''' </summary>
    Public Sub print2(ByVal scaleprint As Vector, ByVal panpt As Vector, ByVal gr As Graphics, ByVal pen1 As Pen)
        If _PatternName Is Nothing Then
            Exit Sub
        End If
        Dim scale1 As Double = HatchScale


        If HatchPatternsCollection.Contains(_PatternName) = False Then
            _PatternName = ada.adp.abX()
        End If


        If _PatternName = ada.adp.XU() Or _PatternName = ada.adp.abx_2() Then
            draw4_print(scaleprint, panpt, gr, pen1)

            gr.ResetTransform()

            Exit Sub
        End If

        ' The same fixed offset of (0.01, −0.02) is added to each family's base point in print2,
        ' drawcizgiler and explodeHatch, so all three place lines alike.
        Dim initialPoint As New Vector(0.01, -0.02, 0)


        Dim hatchDefin As HatcDefinitionStructure = HatchPatternsCollection(_PatternName)
        Dim enUzunDash As Double

        Dim baseAngle As Double = Me.HatchAngle * Math.PI / 180

        If HatchScale = 0 Then
            HatchScale = BOundingBox.Width / 20
        End If

        Dim pattermCarpan As Double = HatchScale

        For i = 1 To hatchDefin.PatternItems.Count
            Dim hatchElement As HatcDefinitionDetailStructure = hatchDefin.PatternItems(i)
            Dim otelangle As Double

            ' Each pattern item draws lines at the hatch angle plus the item's own angle.
            ' insideVector is the unit direction along those lines.
            otelangle = (baseAngle + hatchElement.angle * Math.PI / 180)
            Dim insideVector As Vector = New Vector(Math.Cos(otelangle), Math.Sin(otelangle), 0).norm()
            ' Crossing inside with +Z and negating turns the direction 90° counterclockwise; for
            ' example, (1,0,0) gives (0,1,0).
            Dim perpendicularVector As Vector = insideVector.crossProduct(insideVector, New Vector(0, 0, 1)) * (-1)


            ' The item's base point is scaled by the pattern scale and rotated with the hatch
            ' angle, so the whole pattern turns about Origin.
            Dim translationVet As Vector = New Vector(hatchElement.x, hatchElement.y, 0) * pattermCarpan

            If baseAngle <> 0.0 Then

                translationVet = CadTools.GetvectorRotation(translationVet, New Vector(0, 0, 1), baseAngle)
            End If

            translationVet += initialPoint
            ' nitderah ends as the pattern's repeat length: the sum of absolute dash values, or 0
            ' for a continuous line. For example, dashes {0.5, −0.25} give 0.75 before scaling.
            Dim nitderah As Double = hatchElement.dashes.Length

            If hatchElement.dashes.Length > 0 Then

                Dim IlkDash As Double = hatchElement.dashes(0)
                nitderah = 0.0R
                For deg = 0 To hatchElement.dashes.Count - 1
                    nitderah += Math.Abs(hatchElement.dashes(deg))
                Next
                If enUzunDash < nitderah Then
                    enUzunDash = nitderah
                End If
            End If

            Dim _centerLine As New Vector
            Dim _Perpendicular As New Vector
            _centerLine.X = 0
            _centerLine.Y = 0
            _centerLine.Z = 0
            _Perpendicular.X = 0
            _Perpendicular.Y = 0
            _Perpendicular.Z = 0

            Dim maxHatchArea As Double = BOundingBox.Width
            If BOundingBox.Height > maxHatchArea Then
                maxHatchArea = BOundingBox.Height
            End If

            Dim NoughtWidth As Integer = 1
            Dim NoughtHeight As Integer = 1
            ' Line and repeat counts come from the larger box side. Example: a side of 100, dy
            ' 0.125 and scale 1 give ceil(300 / 1.125) = 267 lines on each side of the base line.
            ' Both counts are then capped at 600.
            If nitderah = 0 Then
                nitderah = 1
                NoughtWidth = Math.Ceiling(maxHatchArea * 4 / (1 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 8) / (pattermCarpan))
            Else
                NoughtWidth = Math.Ceiling(maxHatchArea * 3 / (1.0 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 2.5) / (1.0 + nitderah * pattermCarpan))
            End If
            If NoughtWidth > 600 Then
                NoughtWidth = 600
            End If
            If NoughtHeight > 600 Then
                NoughtHeight = 600
            End If


            ' The repeat length is scaled to drawing units so it can serve directly as the step of
            ' the dash loop below.
            nitderah *= pattermCarpan

            For deg = -NoughtWidth To NoughtWidth
                ' Line deg of a family is offset by deg·dy across the lines and deg·dx along them.
                ' This reproduces the definition's stagger between neighbouring lines.
                _centerLine = hatchElement.dy * pattermCarpan * perpendicularVector * deg
                _Perpendicular = hatchElement.dx * pattermCarpan * insideVector * deg


                Dim nextPoint As Vector = _Perpendicular + _centerLine + translationVet


                If hatchElement.dashes.Length = 0 Then

                    Dim p1, p2 As Vector

                    ' A continuous line is made 20000 units long around its base point so that it
                    ' spans any realistic boundary before clipping.
                    p1 = nextPoint - 10000 * insideVector
                    p2 = nextPoint + 10000 * insideVector

                    For i1 As Integer = 1 To Me.Regions.Count
                        KenarKesisimTest_duzcizgi_print(Regions(i1), p1, p2, Regions(i1).SegmentPtler, scaleprint, panpt, gr, pen1)

                    Next

                Else

                    Dim p1, p2 As Vector


                    ' Each repeat starts one pattern length further along the line. Inside it,
                    ' each dash advances the pen by its absolute length, so gaps move forward
                    ' without drawing.
                    For deg1 = -nitderah * NoughtHeight To nitderah * NoughtHeight Step nitderah
                        p1 = nextPoint + deg1 * insideVector
                        For i2 = 0 To hatchElement.dashes.Count - 1
                            Dim sablondegerli As Double = hatchElement.dashes(i2) * pattermCarpan
                            ' A positive value is a drawn dash, a negative one a gap, and zero
                            ' becomes a 0.1-unit dot. Only values of zero or more are passed on to
                            ' be clipped and drawn.
                            If sablondegerli > 0 Then
                                p2 = p1 + (sablondegerli * insideVector)
                            ElseIf sablondegerli < 0 Then
                                p2 = p1 + (Math.Abs(sablondegerli) * insideVector)
                            ElseIf sablondegerli = 0 Then
                                p2 = p1 + (0.1 * insideVector)
                            End If
                            If sablondegerli >= 0 Then
                                For i1 As Integer = 1 To Me.Regions.Count

                                    HatchEdgeDrawTest_Print(Regions(i1), p1, p2, Regions(i1).SegmentPtler, scaleprint, panpt, gr, pen1)

                                Next

                            End If
                            p1 = p2

                        Next
                    Next

                End If

            Next

        Next

        gr.ResetTransform()

    End Sub

    Public Overrides Sub LineWeightUpdate()
        ' The weight decision is delegated to CadTools with this entity, its layer and its own
        ' weight.
        CadTools.LineWeightBasildimi(Me, Me._Layer, Me._LineWeight)
    End Sub
    ''' <summary>
    ''' Values are listed in a fixed order (colour index, layer, line type, line type scale, line
    ''' weight), and SetProperties reads them back by the same positions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim PropList As New ArrayList
        PropList.Add(Me._Color.Index)
        PropList.Add(Me.Layer)
        PropList.Add(Me.MyLineType)
        PropList.Add(Me.LinetypeScale)
        PropList.Add(Me._LineWeight)
        Prop = PropList
        Exit Sub
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        ' A value whose string equals the one from ada.adp.EF leaves that property unchanged.
        ' Every other value is assigned.
        If Prop(0).ToString <> ada.adp.EF Then
            Me._Color.Index = Prop(0)
        End If
        If Prop(1).ToString <> ada.adp.EF Then
            Me.Layer = Prop(1)
        End If
        If Prop(2).ToString <> ada.adp.EF Then
            Me.MyLineType = (Prop(2))
        End If
        If Prop(3).ToString <> ada.adp.EF Then
            Me.LinetypeScale = Prop(3)
        End If
        If Prop(4).ToString <> ada.adp.EF Then
            _LineWeight = (Prop(4))
        End If

    End Sub

    Public Sub kesiklicizgigenerate()

    End Sub
    ''' <summary>
    ''' Refreshes everything drawing needs: the line type, the shared colour and alpha that
    ''' drawstencil reads, and the pattern name. It then rebuilds the triangles, recompiles display
    ''' list ID when ID is positive, and draws once.
    ''' </summary>
    Public Overrides Sub regen()
        If Me.MyLineType Is Nothing Then
            Me.MyLineType = ActiveDoc1.LineTypesCollection(1)
        End If
        ' Colour index 256 takes the layer's colour; any other index uses the entity's own colour.
        If Me._Color.Index = 256 Then
            colorActivedrawingcolor.gl_r = Me._Layer.color.gl_r
            colorActivedrawingcolor.gl_g = Me._Layer.color.gl_g
            colorActivedrawingcolor.gl_b = Me._Layer.color.gl_b
        Else
            colorActivedrawingcolor.gl_r = Me.Color.gl_r
            colorActivedrawingcolor.gl_g = Me.Color.gl_g
            colorActivedrawingcolor.gl_b = Me.Color.gl_b

        End If
        colorActivedrawingcoloralpha = _alpha
        ' The pattern named by ada.adp.abY() is replaced by the one named by ada.adp.aby_2()
        ' before the missing-name fallback runs.
        If _PatternName = ada.adp.abY() Then
            _PatternName = ada.adp.aby_2()

        End If
        If HatchPatternsCollection.Contains(_PatternName) = False Then
            _PatternName = ada.adp.abX()
        End If

        ' Triangles must be rebuilt before the list is compiled, because drawalt reads myTriangs
        ' through drawstencil or draw4.
        RegenTriangulate()
        If ID > 0 Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If


        Draw()

    End Sub
    ''' <summary>
    ''' Emits every pattern line as GL_LINES in Origin-relative coordinates without clipping;
    ''' drawstencil's stencil test limits them to the fill. Compared with print2 it halves the box
    ''' side and caps counts at 200. Example: a side of 100 gives 50, so dy 0.125 at scale 1 gives
    ''' ceil(200 / 1.125) = 178, or 357 lines per family.
    ''' </summary>
    Public Sub drawcizgiler()

        Dim initialPoint As New Vector(0.01, -0.02, 0)
        Dim startPoint As Vector
        Dim endPoint As Vector

        Dim hatchDefin As HatcDefinitionStructure = HatchPatternsCollection(_PatternName)
        Dim enUzunDash As Double
        Dim maxHatchArea As Double

        Gl.glBegin(Gl.GL_LINES)
        Dim baseAngle As Double = Me.HatchAngle * Math.PI / 180

        If HatchScale = 0 Then
            HatchScale = BOundingBox.Width / 20
        End If

        Dim pattermCarpan As Double = HatchScale

        For i = 1 To hatchDefin.PatternItems.Count
            Dim hatchElement As HatcDefinitionDetailStructure = hatchDefin.PatternItems(i)
            Dim otelangle As Double

            otelangle = (baseAngle + hatchElement.angle * Math.PI / 180)
            Dim insideVector As Vector = New Vector(Math.Cos(otelangle), Math.Sin(otelangle), 0).norm()
            Dim perpendicularVector As Vector = insideVector.crossProduct(insideVector, New Vector(0, 0, 1)) * (-1)


            Dim translationVet As Vector = New Vector(hatchElement.x, hatchElement.y, 0) * pattermCarpan

            If baseAngle <> 0.0 Then
                translationVet = CadTools.GetvectorRotation(translationVet, New Vector(0, 0, 1), baseAngle)
            End If

            translationVet += initialPoint
            Dim nitderah As Double

            ' A missing dash array is treated as empty, so the item is drawn as continuous lines.
            If hatchElement.dashes Is Nothing Then
                hatchElement.dashes = New Double() {}

            End If

            nitderah = hatchElement.dashes.Length
            If hatchElement.dashes.Length > 0 Then

                Dim IlkDash As Double = hatchElement.dashes(0)
                nitderah = 0.0R
                For deg = 0 To hatchElement.dashes.Count - 1
                    nitderah += Math.Abs(hatchElement.dashes(deg))
                Next
                If enUzunDash < nitderah Then
                    enUzunDash = nitderah
                End If
            End If

            Dim _centerLine As New Vector
            Dim _Perpendicular As New Vector
            _centerLine.X = 0
            _centerLine.Y = 0
            _centerLine.Z = 0
            _Perpendicular.X = 0
            _Perpendicular.Y = 0
            _Perpendicular.Z = 0

            maxHatchArea = BOundingBox.Width
            If BOundingBox.Height > maxHatchArea Then
                maxHatchArea = BOundingBox.Height
            End If
            maxHatchArea /= 2

            Dim NoughtWidth As Integer = 1
            Dim NoughtHeight As Integer = 1
            If nitderah = 0 Then
                nitderah = 1

                NoughtWidth = Math.Ceiling(maxHatchArea * 4 / (1 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 4) / (1 + pattermCarpan))
            Else

                NoughtWidth = Math.Ceiling(maxHatchArea * 4 / (1.0 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 4) / (1.0 + nitderah * pattermCarpan))
            End If
            If NoughtWidth > 200 Then
                NoughtWidth = 200
            End If
            If NoughtHeight > 200 Then
                NoughtHeight = 200
            End If
            nitderah *= pattermCarpan
            For deg = -NoughtWidth To NoughtWidth
                _centerLine = hatchElement.dy * pattermCarpan * perpendicularVector * deg
                _Perpendicular = hatchElement.dx * pattermCarpan * insideVector * deg


                Dim nextPoint As Vector = _Perpendicular + _centerLine + translationVet


                ' Continuous lines are sent in full and rely on the stencil for clipping.
                If hatchElement.dashes.Length = 0 Then

                    startPoint = nextPoint - 10000 * insideVector
                    endPoint = nextPoint + 10000 * insideVector
                    Gl.glVertex2d(startPoint.X, startPoint.Y)
                    Gl.glVertex2d(endPoint.X, endPoint.Y)

                Else

                    For deg1 = -nitderah * NoughtHeight To nitderah * NoughtHeight Step nitderah
                        startPoint = nextPoint + deg1 * insideVector
                        For i2 = 0 To hatchElement.dashes.Count - 1
                            Dim sablondegerli As Double = hatchElement.dashes(i2) * pattermCarpan
                            If sablondegerli > 0 Then
                                endPoint = startPoint + (sablondegerli * insideVector)
                            ElseIf sablondegerli < 0 Then
                                endPoint = startPoint + (Math.Abs(sablondegerli) * insideVector)
                            ElseIf sablondegerli = 0 Then
                                endPoint = startPoint + (0.1 * insideVector)
                            End If


                            ' A dash is sent only when its start point lies inside the bounding
                            ' box enlarged by a tenth of its size on each side. The box is shifted
                            ' by −Origin to match the Origin-relative frame. This trims the vertex
                            ' count for dense dashed patterns.
                            If sablondegerli >= 0 AndAlso startPoint.X + BOundingBox.Width / 10 > BOundingBox.X - Origin.X AndAlso startPoint.X - BOundingBox.Width / 10 < BOundingBox.X - Origin.X + BOundingBox.Width AndAlso startPoint.Y + BOundingBox.Height / 10 > BOundingBox.Y - Origin.Y AndAlso startPoint.Y - BOundingBox.Height / 10 < BOundingBox.Y - Origin.Y + BOundingBox.Height Then
                                Gl.glVertex2d(startPoint.X, startPoint.Y)
                                Gl.glVertex2d(endPoint.X, endPoint.Y)
                            End If

                            startPoint = endPoint

                        Next
                    Next

                End If

            Next

        Next
        Gl.glEnd()


    End Sub
    ''' <summary>
    ''' With no regions nothing is drawn. The two names from ada.adp.XU() and ada.adp.abx_2() fill
    ''' the triangles through draw4; every other pattern goes through drawstencil.
    ''' </summary>
    Public Overrides Sub drawalt()
        If Me.Regions.Count = 0 Then GoTo atla
        If _PatternName Is Nothing Then
            Exit Sub
        End If
        Dim scale1 As Double = HatchScale
        If _PatternName = ada.adp.abY() Then
            _PatternName = ada.adp.aby_2()
        End If

        If HatchPatternsCollection.Contains(_PatternName) = False Then
            _PatternName = ada.adp.abX()
        End If


        If _PatternName = ada.adp.XU() Or _PatternName = ada.adp.abx_2() Then
            draw4()

            Exit Sub
        End If
        drawstencil()

atla:

    End Sub

    ''' <summary>
    ''' Two-pass stencil fill. The triangles are first drawn with colour and depth writes off, which
    ''' sets the stencil to 1 wherever the fill covers. Pattern lines are then drawn only where the
    ''' stencil equals 1. When myTriangs is Nothing, the colour mask is re-enabled and nothing is
    ''' drawn.
    ''' </summary>
    Public Sub drawstencil()
        If myTriangs Is Nothing Then
            Gl.glDisable(Gl.GL_STENCIL_TEST)
            Gl.glColorMask(Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE)
            GoTo atla1
        End If
        Gl.glEnable(Gl.GL_STENCIL_TEST)
        ' The whole stencil buffer is cleared on each call, so only this hatch's triangles mark
        ' it.
        Gl.glClear(Gl.GL_STENCIL_BUFFER_BIT)

        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)

        Gl.glColorMask(Gl.GL_FALSE, Gl.GL_FALSE, Gl.GL_FALSE, Gl.GL_FALSE)
        Gl.glDepthMask(Gl.GL_FALSE)

        ' With GL_ALWAYS the test passes for every fragment, and GL_REPLACE on pass writes the
        ' reference value 1. The comparison mask of 0 only affects comparisons, not what is
        ' written.
        Gl.glStencilFunc(Gl.GL_ALWAYS, 1, &H0)
        Gl.glStencilOp(Gl.GL_KEEP, Gl.GL_KEEP, Gl.GL_REPLACE)

        Gl.glColor4f(0.0F, 0.0F, 0.0F, 0.0F)
        Gl.glBegin(Gl.GL_TRIANGLES)


        For i As Integer = 0 To myTriangs.Count - 1
            Dim regindex1 As Integer = myTriangs(i).P1_Obj
            Dim regindex2 As Integer = myTriangs(i).P2_Obj
            Dim regindex3 As Integer = myTriangs(i).P3_Obj
            Dim reg1 As reginfo
            Dim reg2 As reginfo
            Dim reg3 As reginfo
            ' A child index of 0 picks the outer loop; any other value picks that 1-based entry of
            ' its ChildRegions. The point index then selects a vertex of that loop.
            If myTriangs(i).P1_child_Obj = 0 Then
                reg1 = Regions(regindex1)
            Else
                reg1 = Regions(regindex1).ChildRegions(myTriangs(i).P1_child_Obj)
            End If
            If myTriangs(i).P2_child_Obj = 0 Then
                reg2 = Regions(regindex2)
            Else
                reg2 = Regions(regindex2).ChildRegions(myTriangs(i).P2_child_Obj)
            End If
            If myTriangs(i).P3_child_Obj = 0 Then
                reg3 = Regions(regindex3)
            Else
                reg3 = Regions(regindex3).ChildRegions(myTriangs(i).P3_child_Obj)
            End If

            Dim p1 As Vector = reg1.SegmentPtler(myTriangs(i).P1)
            Dim p2 As Vector = reg2.SegmentPtler(myTriangs(i).P2)
            Dim p3 As Vector = reg3.SegmentPtler(myTriangs(i).P3)

            If True = True Then

                Gl.glVertex2f(p1.X, p1.Y)

                Gl.glVertex2f(p2.X, p2.Y)

                Gl.glVertex2f(p3.X, p3.Y)

            End If

        Next

        Gl.glEnd()

        Gl.glColorMask(Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE, Gl.GL_TRUE)

        Gl.glDepthMask(Gl.GL_TRUE)
        ' Only pixels the triangles marked with 1 pass from now on, which clips the unclipped
        ' lines from drawcizgiler to the filled area.
        Gl.glStencilFunc(Gl.GL_EQUAL, &H1, &HFF)

        ' During a colour pass the flat colour from colordrawingcolor is used; otherwise the
        ' colour and alpha prepared by regen are used.
        If ColorDrawingYapiliyor = True Then
            Gl.glColor3f(colordrawingcolor.X, colordrawingcolor.Y, colordrawingcolor.Z)
        Else
            Gl.glColor4f(colorActivedrawingcolor.gl_r, colorActivedrawingcolor.gl_g, colorActivedrawingcolor.gl_b, colorActivedrawingcoloralpha)
        End If

        drawcizgiler()
        Gl.glDisable(Gl.GL_STENCIL_TEST)
atla1:


    End Sub
    ''' <summary>
    ''' Repeats drawcizgiler's line generation, but clips each line against the boundary instead of
    ''' drawing it. Continuous lines go through KenarKesisimTest_duzcizgi and dashes through
    ''' hatchedge. Both emit through hatchcizgiciz, which creates Line entities when explodeMode is
    ''' set. The two names that fill the triangles produce nothing here.
    ''' </summary>
    Public Sub explodeHatch()
        Dim initialPoint As New Vector(0.01, -0.02, 0)
        Dim startPoint As Vector
        Dim endPoint As Vector

        If _PatternName Is Nothing Then
            Exit Sub
        End If
        Dim scale1 As Double = HatchScale

        If HatchPatternsCollection.Contains(_PatternName) = False Then
            _PatternName = ada.adp.abX()
        End If

        If _PatternName = ada.adp.XU() Or _PatternName = ada.adp.abx_2() Then

            Exit Sub
        End If

        Dim hatchDefin As HatcDefinitionStructure = HatchPatternsCollection(_PatternName)
        Dim enUzunDash As Double
        Dim maxHatchArea As Double

        Dim baseAngle As Double = Me.HatchAngle * Math.PI / 180

        If HatchScale = 0 Then
            HatchScale = BOundingBox.Width / 20
        End If

        Dim pattermCarpan As Double = HatchScale

        For i = 1 To hatchDefin.PatternItems.Count
            Dim hatchElement As HatcDefinitionDetailStructure = hatchDefin.PatternItems(i)
            Dim otelangle As Double

            otelangle = (baseAngle + hatchElement.angle * Math.PI / 180)
            Dim insideVector As Vector = New Vector(Math.Cos(otelangle), Math.Sin(otelangle), 0).norm()
            Dim perpendicularVector As Vector = insideVector.crossProduct(insideVector, New Vector(0, 0, 1)) * (-1)


            Dim translationVet As Vector = New Vector(hatchElement.x, hatchElement.y, 0) * pattermCarpan

            If baseAngle <> 0.0 Then
                translationVet = CadTools.GetvectorRotation(translationVet, New Vector(0, 0, 1), baseAngle)
            End If

            translationVet += initialPoint
            Dim nitderah As Double

            If hatchElement.dashes Is Nothing Then
                hatchElement.dashes = New Double() {}

            End If

            nitderah = hatchElement.dashes.Length
            If hatchElement.dashes.Length > 0 Then

                Dim IlkDash As Double = hatchElement.dashes(0)
                nitderah = 0.0R
                For deg = 0 To hatchElement.dashes.Count - 1
                    nitderah += Math.Abs(hatchElement.dashes(deg))
                Next
                If enUzunDash < nitderah Then
                    enUzunDash = nitderah
                End If
            End If

            Dim _centerLine As New Vector
            Dim _Perpendicular As New Vector
            _centerLine.X = 0
            _centerLine.Y = 0
            _centerLine.Z = 0
            _Perpendicular.X = 0
            _Perpendicular.Y = 0
            _Perpendicular.Z = 0

            maxHatchArea = BOundingBox.Width
            If BOundingBox.Height > maxHatchArea Then
                maxHatchArea = BOundingBox.Height
            End If
            maxHatchArea /= 2

            Dim NoughtWidth As Integer = 1
            Dim NoughtHeight As Integer = 1
            If nitderah = 0 Then
                nitderah = 1

                NoughtWidth = Math.Ceiling(maxHatchArea * 4 / (1 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 4) / (1 + pattermCarpan))
            Else

                NoughtWidth = Math.Ceiling(maxHatchArea * 4 / (1.0 + Math.Abs(hatchElement.dy) * pattermCarpan))
                NoughtHeight = Math.Ceiling((maxHatchArea * 4) / (1.0 + nitderah * pattermCarpan))
            End If
            If NoughtWidth > 200 Then
                NoughtWidth = 200
            End If
            If NoughtHeight > 200 Then
                NoughtHeight = 200
            End If
            nitderah *= pattermCarpan
            For deg = -NoughtWidth To NoughtWidth
                _centerLine = hatchElement.dy * pattermCarpan * perpendicularVector * deg
                _Perpendicular = hatchElement.dx * pattermCarpan * insideVector * deg

                Dim nextPoint As Vector = _Perpendicular + _centerLine + translationVet

                If hatchElement.dashes.Length = 0 Then

                    startPoint = nextPoint - 10000 * insideVector
                    endPoint = nextPoint + 10000 * insideVector
                    ' Only Regions(1) serves as the clip region here and for dashes below, so
                    ' Regions must hold at least one loop.
                    KenarKesisimTest_duzcizgi(startPoint, endPoint, Regions(1))

                Else


                    For deg1 = -nitderah * NoughtHeight To nitderah * NoughtHeight Step nitderah
                        startPoint = nextPoint + deg1 * insideVector
                        For i2 = 0 To hatchElement.dashes.Count - 1
                            Dim sablondegerli As Double = hatchElement.dashes(i2) * pattermCarpan
                            If sablondegerli > 0 Then
                                endPoint = startPoint + (sablondegerli * insideVector)
                            ElseIf sablondegerli < 0 Then
                                endPoint = startPoint + (Math.Abs(sablondegerli) * insideVector)
                            ElseIf sablondegerli = 0 Then
                                endPoint = startPoint + (0.1 * insideVector)
                            End If


                            If sablondegerli >= 0 AndAlso startPoint.X + BOundingBox.Width / 10 > BOundingBox.X - Origin.X AndAlso startPoint.X - BOundingBox.Width / 10 < BOundingBox.X - Origin.X + BOundingBox.Width AndAlso startPoint.Y + BOundingBox.Height / 10 > BOundingBox.Y - Origin.Y AndAlso startPoint.Y - BOundingBox.Height / 10 < BOundingBox.Y - Origin.Y + BOundingBox.Height Then
                                hatchedge(startPoint, endPoint, Regions(1))
                            End If

                            startPoint = endPoint

                        Next
                    Next

                End If

            Next

        Next

    End Sub
    ''' <summary>
    ''' Rebuilds myTriangs by triangulating each top-level region together with its children. If any
    ''' top-level region has more than 1000 points, no region is triangulated and myTriangs stays
    ''' empty, so the fill covers nothing.
    ''' </summary>
    Public Sub RegenTriangulate()


        myTriangs = New List(Of TriangleEski)
        If Me.Regions.Count = 0 Then Exit Sub
        For i As Integer = 1 To Me.Regions.Count
            If CType(Me.Regions(i), reginfo).SegmentPtler.Count > 1000 Then

                GoTo atla
            End If

        Next


        Gl.glDisable(Gl.GL_CULL_FACE)
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)

        Dim reg11 As New Collection

        For i As Integer = 1 To Me.Regions.Count
            reg11.Clear()


            ' RegionNo and tehditli are set to the region index and the child index (0 for the
            ' outer loop) before triangulation. draw4 and drawstencil resolve each triangle vertex
            ' through that same pair of numbers.
            Regions(i).RegionNo = i
            Regions(i).tehditli = 0
            reg11.Add(Regions(i))

            For i11 As Object = 1 To Me.Regions(i).ChildRegions.Count
                Regions(i).ChildRegions(i11).RegionNo = i
                Regions(i).ChildRegions(i11).tehditli = i11
                reg11.Add(Regions(i).ChildRegions(i11))
            Next
            Dim trian1 As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(reg11)
            If trian1 IsNot Nothing Then


                For Each tr1 As TriangleEski In trian1

                    myTriangs.Add(tr1)

                Next
            End If

        Next


atla:
    End Sub
    ''' <summary>
    ''' Fills every triangle in one GL_TRIANGLES block, using the same vertex lookup as drawstencil.
    ''' </summary>
    Public Sub draw4()
        Gl.glBegin(Gl.GL_TRIANGLES)


        For i As Integer = 0 To myTriangs.Count - 1
            Dim regindex1 As Integer = myTriangs(i).P1_Obj
            Dim regindex2 As Integer = myTriangs(i).P2_Obj
            Dim regindex3 As Integer = myTriangs(i).P3_Obj
            Dim reg1 As reginfo
            Dim reg2 As reginfo
            Dim reg3 As reginfo
            If myTriangs(i).P1_child_Obj = 0 Then
                reg1 = Regions(regindex1)
            Else
                reg1 = Regions(regindex1).ChildRegions(myTriangs(i).P1_child_Obj)
            End If
            If myTriangs(i).P2_child_Obj = 0 Then
                reg2 = Regions(regindex2)
            Else
                reg2 = Regions(regindex2).ChildRegions(myTriangs(i).P2_child_Obj)
            End If
            If myTriangs(i).P3_child_Obj = 0 Then
                reg3 = Regions(regindex3)
            Else
                reg3 = Regions(regindex3).ChildRegions(myTriangs(i).P3_child_Obj)
            End If

            Dim p1 As Vector = reg1.SegmentPtler(myTriangs(i).P1)
            Dim p2 As Vector = reg2.SegmentPtler(myTriangs(i).P2)
            Dim p3 As Vector = reg3.SegmentPtler(myTriangs(i).P3)


            Gl.glVertex2f(p1.X, p1.Y)


            Gl.glVertex2f(p2.X, p2.Y)

            Gl.glVertex2f(p3.X, p3.Y)


        Next

        Gl.glEnd()
    End Sub
    ''' <summary>
    ''' Fills each triangle on the page with a brush of the pen's colour, using the same mapping as
    ''' the other print methods with Y negated. The two GL calls only change OpenGL state; the
    ''' drawing itself goes through gr.
    ''' </summary>
    Public Sub draw4_print(ByVal scale1 As Vector, panpt As Vector, gr As Graphics, pen1 As Pen)

        Gl.glDisable(Gl.GL_CULL_FACE)
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)


        For i As Integer = 0 To myTriangs.Count - 1
            Dim regindex1 As Integer = myTriangs(i).P1_Obj
            Dim regindex2 As Integer = myTriangs(i).P2_Obj
            Dim regindex3 As Integer = myTriangs(i).P3_Obj
            Dim reg1 As reginfo
            Dim reg2 As reginfo
            Dim reg3 As reginfo
            If myTriangs(i).P1_child_Obj = 0 Then
                reg1 = Regions(regindex1)
            Else
                reg1 = Regions(regindex1).ChildRegions(myTriangs(i).P1_child_Obj)
            End If
            If myTriangs(i).P2_child_Obj = 0 Then
                reg2 = Regions(regindex2)
            Else
                reg2 = Regions(regindex2).ChildRegions(myTriangs(i).P2_child_Obj)
            End If
            If myTriangs(i).P3_child_Obj = 0 Then
                reg3 = Regions(regindex3)
            Else
                reg3 = Regions(regindex3).ChildRegions(myTriangs(i).P3_child_Obj)
            End If

            Dim p1 As Vector = reg1.SegmentPtler(myTriangs(i).P1)
            Dim p2 As Vector = reg2.SegmentPtler(myTriangs(i).P2)
            Dim p3 As Vector = reg3.SegmentPtler(myTriangs(i).P3)
            Dim triangle1(2) As PointF
            triangle1(0) = New PointF(p1.X * scale1.X - panpt.X, (p1.Y * scale1.Y - panpt.Y) * (-1))
            triangle1(1) = New PointF(p2.X * scale1.X - panpt.X, (p2.Y * scale1.Y - panpt.Y) * (-1))
            triangle1(2) = New PointF(p3.X * scale1.X - panpt.X, (p3.Y * scale1.Y - panpt.Y) * (-1))
            Dim brush As New SolidBrush(pen1.Color)
            gr.FillPolygon(brush, triangle1)
            brush.Dispose()

        Next


    End Sub

    ''' <summary>
    ''' Grows the array by one and stores the triangle in the new last slot. Because the array
    ''' starts with one slot, the first call writes index 1.
    ''' </summary>
    Public Sub addTriangles(ByVal Triangle1 As TriangleEski)
        Dim ss As Integer = Triangles.Count

        ReDim Preserve Triangles(ss)
        Triangles(ss) = Triangle1

    End Sub
    ''' <summary>
    ''' The setter refreshes the box and rebuilds through regen, which also maps an unknown name to
    ''' the fallback pattern.
    ''' </summary>
    <DisplayName("Pattern name"), TypeConverter(GetType(HatchPatternNameConverter)), _
  CategoryAttribute("Pattern"), _
  DefaultValue(""), _
  DescriptionAttribute("Pattern name")> _
    Public Property PatternName() As String
        Get
            Return _PatternName

        End Get
        Set(ByVal value As String)
            _PatternName = value

            BBoxupdate()
            regen()
        End Set
    End Property

    <DisplayName("Pattern scale"), _
      [ReadOnly](False), _
      CategoryAttribute("Pattern"), _
      DefaultValue("1.0")> _
    Public Property PatternScale() As Double
        Get
            ' The property shows the scale rounded to four decimals, while the setter stores the
            ' value unrounded.
            Return System.Math.Round(HatchScale, 4)
        End Get
        Set(ByVal value As Double)
            HatchScale = value
            BBoxupdate()
            regen()
        End Set
    End Property


    <DisplayName("Pattern angle"), _
      [ReadOnly](False), _
      CategoryAttribute("Pattern"), _
      DefaultValue("1.0")> _
    Public Property PatternAngle() As Double
        Get
            Return System.Math.Round(HatchAngle, 4)
        End Get
        Set(ByVal value As Double)
            HatchAngle = value
            BBoxupdate()
            regen()
        End Set
    End Property

    <DisplayName("Origin X"), [ReadOnly](False), CategoryAttribute("Geometry"), DefaultValue("1.0")> Public Property OriginX() As Double
        Get
            Return System.Math.Round(Origin.X, 4)
        End Get
        Set(ByVal value As Double)
            Origin.X = value
            BBoxupdate()
            regen()
        End Set
    End Property


    <DisplayName("Origin Y"), [ReadOnly](False), CategoryAttribute("Geometry"), DefaultValue("1.0")> Public Property OriginY() As Double
        Get
            Return System.Math.Round(Origin.Y, 4)
        End Get
        Set(ByVal value As Double)
            Origin.Y = value
            BBoxupdate()
            regen()
        End Set
    End Property


    ''' <summary>
    ''' Unlike Origin X and Y, changing Z refreshes only the bounding box; the display list is not
    ''' rebuilt.
    ''' </summary>
    <DisplayName("Origin Z"), [ReadOnly](False), CategoryAttribute("Geometry"), DefaultValue("1.0")> Public Property OriginZ() As Double
        Get
            Return System.Math.Round(Origin.Z, 4)
        End Get
        Set(ByVal value As Double)
            Origin.Z = value
            BBoxupdate()

        End Set
    End Property

    ''' <summary>
    ''' When True, hatchcizgiciz creates Line entities in the document instead of emitting GL
    ''' vertices.
    ''' </summary>
    Public explodeMode As Boolean
End Class
