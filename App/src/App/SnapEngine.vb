' Decides which point the cursor should lock onto in the drawing view, and draws the marker for
' that point. CollectOsnapCandidates takes one hovered entity and, for each enabled snap mode that
' fits its type, calls one of the SnapTo helpers. A helper writes a candidate point and a marker
' code through ByRef outputs when the point lies within an aperture of 4 × RibbonSetup.ZoomScale
' of the cursor. Candidates compete across calls through the shared EntityCommands.BestDistance,
' with the winning point kept in MainForm.OsnapCoord and its code in EntityCommands.PendingCount2.
' ResolveSnapPoint applies, in order, mode-specific picking, ortho or polar, grip magnets, entity
' snaps via EntityCommands.PickEntitiesAt, object tracking and grid snap, and DrawSnapMarker
' renders the result with OpenGL. Option Compare Text makes the string comparisons below
' case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports App.Resources
Imports Tao.OpenGl

Namespace App
    ''' <summary>
    ''' The module holds no fields of its own. Every member reads and writes state held by
    ''' RibbonSetup.MainForm and EntityCommands, so results depend on the order in which those
    ''' members are called.
    ''' </summary>
    Module SnapEngine

        ''' <summary>
        ''' Takes whichever of the two segment ends is nearer the cursor, measured in XY only, and
        ''' snaps to it only if that end is inside the 4 × ZoomScale aperture. The farther end is
        ''' never tried. Example: ZoomScale 0.5, cursor (0,0), ends (1,1) and (10,0): d1 ≈ 1.41 is
        ''' under 2, so the snap is (1,1) with code 1. A tie goes to the second end. When nothing is
        ''' in range the outputs are untouched, so osnapvar keeps whatever value the caller passed
        ''' in.
        ''' </summary>
        Public Sub SnapToSegmentEnds(ByVal nesnenoktalari() As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim d_step1 As Double = Math.Sqrt((nesnenoktalari(0).X - x) ^ 2 + (nesnenoktalari(0).Y - y) ^ 2)
            Dim d_step2 As Double = Math.Sqrt((nesnenoktalari(1).X - x) ^ 2 + (nesnenoktalari(1).Y - y) ^ 2)
            If d_step1 < d_step2 Then
                If d_step1 < 4 * RibbonSetup.ZoomScale Then
                    snap_nokta = nesnenoktalari(0)
                    snaptracknokta = 0
                    osnapvar = True
                    gecicisnapno = 1
                End If
            Else
                If d_step2 < 4 * RibbonSetup.ZoomScale Then
                    snap_nokta = nesnenoktalari(1)
                    snaptracknokta = 0
                    osnapvar = True
                    gecicisnapno = 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snaps to the average of the two endpoints. The range test has a Z term against the local
        ''' z, which keeps Double's default of 0, so the midpoint's own Z adds to the distance.
        ''' Example: ends (0,0,0) and (4,0,0), cursor (2,1), ZoomScale 1: the distance is 1, which
        ''' is under 4, so the snap is (2,0,0) with code 2.
        ''' </summary>
        Public Sub SnapToSegmentMidpoint(ByVal nesnenoktalari() As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim z As Double
            If Math.Sqrt(((nesnenoktalari(0).X + nesnenoktalari(1).X) / 2 - x) ^ 2 + ((nesnenoktalari(0).Y + nesnenoktalari(1).Y) / 2 - y) ^ 2 + ((nesnenoktalari(0).Z + nesnenoktalari(1).Z) / 2 - z) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                snap_nokta = New ObjLib.Vector((nesnenoktalari(0).X + nesnenoktalari(1).X) / 2, (nesnenoktalari(0).Y + nesnenoktalari(1).Y) / 2, (nesnenoktalari(0).Z + nesnenoktalari(1).Z) / 2)
                snaptracknokta = 0
                osnapvar = True
                gecicisnapno = 2
            End If
        End Sub

        ''' <summary>
        ''' Looks for where the hovered segment crosses another hit entity. If the other entity has
        ''' type 1, 2 or 3, it is flattened into a vertex list and each of its edges is tested
        ''' against the hovered segment. If it has type 4 or 44, the hovered entity is flattened
        ''' instead and each of its edges is tested against the other entity as a circle. The first
        ''' crossing inside the aperture wins, sets code 6 and ends the search.
        ''' </summary>
        Public Sub SnapToEntityIntersections(ByVal nesnenoktalari() As ObjLib.Vector, ByVal objnesne As Object, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer, ByVal dirtyrect As RectangleF)
            ' GCHandle.FromIntPtr turns the stored IntPtr back into the managed object it was
            ' allocated for. Target is typed Object, so every member read from it is resolved
            ' late-bound at run time.
            Dim gch As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
            Dim pobj_temp As Object = gch.Target
            ' HitHandles(0) is skipped in favour of HitHandles(1) when its ObjectName matches the
            ' hovered entity's. That is why the caller requires at least two handles.
            If pobj_temp.ObjectName = objnesne.ObjectName Then
                gch = GCHandle.FromIntPtr(EntityCommands.HitHandles(1))
                pobj_temp = gch.Target
            End If
            ' tip is Object, so the comparisons with numbers below are late-bound and use the
            ' runtime value of Type.
            Dim tip As Object = pobj_temp.Type
            Dim akt As Object
            Dim varmi As Boolean
            If tip = 1 OrElse tip = 2 OrElse tip = 3 Then
                Dim intsect As New ObjLib.Vector
                ' The array starts with a single slot. If the type matches none of the branches
                ' below, it keeps that size, and the edge loop, which runs to Count − 2, does not
                ' run at all.
                Dim intsectpts(0) As ObjLib.Vector
                akt = pobj_temp.Type
                ' akt is read from the same entity as tip. Type 1 contributes its StartPoint and
                ' EndPoint; the polyline types contribute every vertex Location in order.
                If akt = 1 Then
                    ReDim intsectpts(1)
                    intsectpts(0) = pobj_temp.StartPoint
                    intsectpts(1) = pobj_temp.EndPoint
                ElseIf akt = ObjLib.EntityType.POLYLINE2D OrElse akt = ObjLib.EntityType.POLYLINE3D Then
                    Dim plobj As ObjLib.PolyLineObj = pobj_temp
                    ReDim intsectpts(plobj.Points.Count - 1)
                    For i As Integer = 0 To plobj.Points.Count - 1
                        intsectpts(i) = plobj.Points(i).Location
                    Next
                    ' A closed polyline gets its first vertex appended, so the closing edge from
                    ' the last vertex back to the first is also tested. Example: a closed square
                    ' with 4 vertices becomes 5 entries, giving 4 edges instead of 3.
                    If plobj.Closed Then
                        ReDim Preserve intsectpts(plobj.Points.Count)
                        intsectpts(plobj.Points.Count) = plobj.Points(0).Location
                    End If
                End If
                ' Edges are the consecutive pairs (i, i+1). The line-line helper must report a
                ' crossing and IntersectionBoundControl must accept it on both point pairs; after
                ' that, the crossing's XY distance to the cursor decides.
                For i As Integer = 0 To intsectpts.Count - 2
                    If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(nesnenoktalari(0), nesnenoktalari(1), intsectpts(i), intsectpts(i + 1), intsect, varmi) = True Then
                        If ObjLib.GeometryHelpers.IntersectionBoundControl(nesnenoktalari(0), nesnenoktalari(1), intsectpts(i), intsectpts(i + 1), intsect) Then
                            If Math.Sqrt((intsect.X - x) ^ 2 + (intsect.Y - y) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                                snap_nokta = intsect
                                snaptracknokta = 0
                                osnapvar = True
                                dirtyrect = New RectangleF()
                                gecicisnapno = 6
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            ElseIf tip = 4 OrElse tip = 44 Then
                Dim pts(0) As ObjLib.Vector
                ' Type 1 gives the hovered entity's two ends. Types 2 and 3 are read as a
                ' PolyLineObj, with the first vertex appended again when Closed.
                akt = objnesne.Type
                If akt = 1 Then
                    ReDim pts(1)
                    pts(0) = objnesne.StartPoint
                    pts(1) = objnesne.EndPoint
                ElseIf akt = 2 OrElse akt = 3 Then
                    Dim plobj As ObjLib.PolyLineObj = objnesne
                    ReDim pts(plobj.Points.Count - 1)
                    For i As Integer = 0 To plobj.Points.Count - 1
                        pts(i) = plobj.Points(i).Location
                    Next
                    If plobj.Closed Then
                        ReDim Preserve pts(plobj.Points.Count)
                        pts(plobj.Points.Count) = plobj.Points(0).Location
                    End If
                End If
                For i As Integer = 0 To pts.Count - 2
                    Dim c1 As New ObjLib.Vector
                    Dim c2 As New ObjLib.Vector
                    ' Each edge can give two crossings, c1 and c2. Both are fresh vectors for
                    ' every edge, so results from one edge never leak into the next.
                    If ObjLib.GeometryHelpers.intersection_line_circle(pts(i), pts(i + 1), pobj_temp, c1, c2) = True Then
                        Dim d_step1 As Double = Math.Sqrt((c1.X - x) ^ 2 + (c1.Y - y) ^ 2)
                        Dim d_step1_2 As Double = Math.Sqrt((c2.X - x) ^ 2 + (c2.Y - y) ^ 2)
                        ' Either crossing being inside the aperture qualifies, but the nearer one
                        ' is taken, and a tie goes to c2. Example: aperture 2, c1 at 1.5 and c2 at
                        ' 3: the snap is c1.
                        If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step1_2 < 4 * RibbonSetup.ZoomScale Then
                            If d_step1 < d_step1_2 Then
                                snap_nokta = c1
                            Else
                                snap_nokta = c2
                            End If
                            snaptracknokta = 0
                            osnapvar = True
                            dirtyrect = New RectangleF()
                            gecicisnapno = 6
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Snaps to the foot of the perpendicular dropped from the last placed polyline point onto
        ''' the line through the segment's two points. Two diagonal probe lines through the cursor
        ''' are tried in turn: slope −1 first, then +1. Each probe must meet the segment according
        ''' to the line-line helper. A foot is accepted when half its distance to the cursor is
        ''' below 4 × ZoomScale, which means the foot lies within 8 × ZoomScale of the cursor.
        ''' Accepted points get code 8.
        ''' </summary>
        Public Sub SnapToPerpendicular(ByVal nesnenoktalari() As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            ' Reading the last element needs a non-empty CadPolylinePoints. CollectOsnapCandidates
            ' only calls this helper when that list has more than one point.
            Dim snap_line_P1 As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
            Dim snap_line_P0 As New ObjLib.Vector(x - 1, y + 1, 0)
            Dim snap_line_P3 As New ObjLib.Vector(x + 1, y - 1, 0)
            Dim snap_line As ObjLib.Line = New ObjLib.Line()
            snap_line.StartPt = snap_line_P0
            snap_line.EndPt = snap_line_P3
            Dim intsect As New ObjLib.Vector
            Dim varmi As Boolean
            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(nesnenoktalari(0), nesnenoktalari(1), snap_line.StartPt, snap_line.EndPt, intsect, varmi) = True Then
                ' The first probe also requires its crossing to lie within RibbonSetup.CursorX of
                ' the cursor. The second probe below has no such check.
                If Math.Sqrt((intsect.X - x) ^ 2 + (intsect.Y - y) ^ 2) < RibbonSetup.CursorX Then
                    ' t is the signed offset of the point from the line, taken along the normal
                    ' (dy, −dx) and divided by the squared segment length, so subtracting t times
                    ' the normal lands on the line. Example: segment (0,0)-(10,0), last point
                    ' (3,5): t = (0·3 − 10·5)/100 = −0.5, X2 = 3, Y2 = 5 + (−0.5)·10 = 0, so the
                    ' foot is (3,0). A zero-length segment gives a zero divisor, and Double
                    ' division then yields NaN or infinity.
                    Dim t As Double = ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) * (snap_line_P1.X - nesnenoktalari(0).X) - (nesnenoktalari(1).X - nesnenoktalari(0).X) * (snap_line_P1.Y - nesnenoktalari(0).Y)) / ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) ^ 2 + (nesnenoktalari(1).X - nesnenoktalari(0).X) ^ 2)
                    Dim X2 As Double = snap_line_P1.X - t * (nesnenoktalari(1).Y - nesnenoktalari(0).Y)
                    Dim Y2 As Double = snap_line_P1.Y + t * (nesnenoktalari(1).X - nesnenoktalari(0).X)
                    ' (X2+x)/2 − x is half the gap between the foot and the cursor. With ZoomScale
                    ' 1, a foot 7 units away passes (3.5 < 4) and one 9 units away fails (4.5).
                    If Math.Sqrt(((X2 + x) / 2 - x) ^ 2 + ((Y2 + y) / 2 - y) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                        snap_nokta = New ObjLib.Vector(X2, Y2, 0)
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 8
                        Exit Sub
                    End If
                End If
            End If
            ' The second probe uses the other diagonal, so a segment lying along the first probe's
            ' direction can still be crossed.
            snap_line_P0 = New ObjLib.Vector(x + 1, y + 1, 0)
            snap_line_P3 = New ObjLib.Vector(x - 1, y - 1, 0)
            snap_line.StartPt = snap_line_P0
            snap_line.EndPt = snap_line_P3
            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(nesnenoktalari(0), nesnenoktalari(1), snap_line.StartPt, snap_line.EndPt, intsect, varmi) Then
                Dim d_stepN2 As Double = Math.Sqrt((intsect.X - x) ^ 2 + (intsect.Y - y) ^ 2)
                Dim t2 As Double = ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) * (snap_line_P1.X - nesnenoktalari(0).X) - (nesnenoktalari(1).X - nesnenoktalari(0).X) * (snap_line_P1.Y - nesnenoktalari(0).Y)) / ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) ^ 2 + (nesnenoktalari(1).X - nesnenoktalari(0).X) ^ 2)
                Dim X2_2 As Double = snap_line_P1.X - t2 * (nesnenoktalari(1).Y - nesnenoktalari(0).Y)
                Dim Y2_2 As Double = snap_line_P1.Y + t2 * (nesnenoktalari(1).X - nesnenoktalari(0).X)
                If Math.Sqrt(((X2_2 + x) / 2 - x) ^ 2 + ((Y2_2 + y) / 2 - y) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                    snap_nokta = New ObjLib.Vector(X2_2, Y2_2, 0)
                    snaptracknokta = 0
                    osnapvar = True
                    gecicisnapno = 8
                    snap_line = Nothing
                    Exit Sub
                End If
            End If
            snap_line = Nothing
        End Sub

        ''' <summary>
        ''' Snaps to a point on the hovered segment's line near the cursor, with code 10. A diagonal
        ''' probe through the cursor, slope −1 first and then +1, must cross the segment within 4 ×
        ''' ZoomScale of the cursor. On the first probe the snap is the foot of the perpendicular
        ''' from the cursor itself. On the second probe the probe crossing is used directly. No
        ''' check against the segment's end points is made in this method.
        ''' </summary>
        Public Sub SnapToNearestPoint(ByVal nesnenoktalari() As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim snap_line_P0 As New ObjLib.Vector(x - 1, y + 1, 0)
            Dim snap_line_P3 As New ObjLib.Vector(x + 1, y - 1, 0)
            Dim snap_line As ObjLib.Line = New ObjLib.Line()
            snap_line.StartPt = snap_line_P0
            snap_line.EndPt = snap_line_P3
            Dim intsect As New ObjLib.Vector
            Dim varmi As Boolean
            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(nesnenoktalari(0), nesnenoktalari(1), snap_line.StartPt, snap_line.EndPt, intsect, varmi) = True Then
                If Math.Sqrt((intsect.X - x) ^ 2 + (intsect.Y - y) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                    ' This is the same foot-of-perpendicular formula as in SnapToPerpendicular,
                    ' with the cursor (x, y) in place of the last placed point. Example: segment
                    ' (0,0)-(10,0), cursor (4,1): t = (0 − 10·1)/100 = −0.1, so the foot is (4,0).
                    Dim t As Double = ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) * (x - nesnenoktalari(0).X) - (nesnenoktalari(1).X - nesnenoktalari(0).X) * (y - nesnenoktalari(0).Y)) / ((nesnenoktalari(1).Y - nesnenoktalari(0).Y) ^ 2 + (nesnenoktalari(1).X - nesnenoktalari(0).X) ^ 2)
                    Dim X2 As Double = x - t * (nesnenoktalari(1).Y - nesnenoktalari(0).Y)
                    Dim Y2 As Double = y + t * (nesnenoktalari(1).X - nesnenoktalari(0).X)
                    snap_nokta = New ObjLib.Vector(X2, Y2, 0)
                    snaptracknokta = 0
                    osnapvar = True
                    gecicisnapno = 10
                    snap_line = Nothing
                    Exit Sub
                End If
            End If
            snap_line_P0 = New ObjLib.Vector(x + 1, y + 1, 0)
            snap_line_P3 = New ObjLib.Vector(x - 1, y - 1, 0)
            snap_line.StartPt = snap_line_P0
            snap_line.EndPt = snap_line_P3
            ' The second probe has slope +1. Here the raw crossing is returned rather than a
            ' projected foot, so the result can differ from the perpendicular foot when the
            ' segment is not perpendicular to the probe.
            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(nesnenoktalari(0), nesnenoktalari(1), snap_line.StartPt, snap_line.EndPt, intsect, varmi) = True Then
                If Math.Sqrt((intsect.X - x) ^ 2 + (intsect.Y - y) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                    snap_nokta = intsect
                    snaptracknokta = 0
                    osnapvar = True
                    gecicisnapno = 10
                    snap_line = Nothing
                    Exit Sub
                End If
            End If
            snap_line = Nothing
        End Sub

        ''' <summary>
        ''' Intersects two circular entities: objnesne and the entity behind HitHandles(1), which
        ''' must have type 4 or 44. When either of the two crossings is inside the aperture, the
        ''' nearer one is taken, a tie goes to intsect2, and the code is 6. Nothing is written when
        ''' the helper finds no crossing.
        ''' </summary>
        Public Sub SnapToCircleIntersections(ByVal nesnenoktalari() As ObjLib.Vector, ByVal objnesne As Object, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim gch As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(1))
            Dim pobj_temp As ObjLib.Entity = gch.Target
            If pobj_temp.Type = 4 Or pobj_temp.Type = 44 Then
                Dim intsect1 As New ObjLib.Vector
                Dim intsect2 As New ObjLib.Vector
                If ObjLib.GeometryHelpers.intersection_circle_circle(objnesne, pobj_temp, intsect1, intsect2) Then
                    Dim d_step1 As Double = Math.Sqrt((intsect1.X - x) ^ 2 + (intsect1.Y - y) ^ 2)
                    Dim d_step2 As Double = Math.Sqrt((intsect2.X - x) ^ 2 + (intsect2.Y - y) ^ 2)
                    If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step2 < 4 * RibbonSetup.ZoomScale Then
                        If d_step1 < d_step2 Then
                            snap_nokta = intsect1
                        Else
                            snap_nokta = intsect2
                        End If
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 6
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snaps to a point on a circle near the cursor, with code 10. First the cursor must lie in
        ''' a band around the curve. The band compares the distance to Center with a numeric
        ''' property fetched through CallByName under a name from StringTable, and the tolerance is
        ''' 1000 / ScaleFactor.X. Then the two diagonal probes through the cursor, slope +1 first
        ''' and then −1, are intersected with the circle, and the nearer crossing within 4 ×
        ''' ZoomScale wins.
        ''' </summary>
        Public Sub SnapToCircleQuadrants(ByVal nesnenoktalari() As ObjLib.Vector, ByVal objnesne As Object, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim d_step As Double = Math.Sqrt((objnesne.Center.X - x) ^ 2 + (objnesne.Center.Y - y) ^ 2)
            ' Example: with ScaleFactor.X = 100 the band is 10 world units on either side, which
            ' is much wider than the aperture the crossings must then pass.
            If Math.Abs(d_step - CallByName(objnesne, StringTable.GetString850(), CallType.Get)) < 1000 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X Then
                ' Each probe spans ±100 units in X and Y around the cursor. A crossing found on it
                ' must still pass the far smaller aperture test.
                Dim P1 As New ObjLib.Vector(x - 100, y - 100, 0)
                Dim P2 As New ObjLib.Vector(x + 100, y + 100, 0)
                Dim intsect1 As New ObjLib.Vector
                Dim intsect2 As New ObjLib.Vector
                If ObjLib.GeometryHelpers.intersection_line_circle(P1, P2, objnesne, intsect1, intsect2) = True Then
                    Dim d_step1 As Double = Math.Sqrt((intsect1.X - x) ^ 2 + (intsect1.Y - y) ^ 2)
                    Dim d_step2 As Double = Math.Sqrt((intsect2.X - x) ^ 2 + (intsect2.Y - y) ^ 2)
                    If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step2 < 4 * RibbonSetup.ZoomScale Then
                        If d_step1 < d_step2 Then
                            snap_nokta = intsect1
                        Else
                            snap_nokta = intsect2
                        End If
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 10
                        Exit Sub
                    End If
                End If
                ' The second probe runs along the other diagonal. It is tried only when the first
                ' probe gave nothing inside the aperture.
                Dim P3 As New ObjLib.Vector(x + 100, y - 100, 0)
                P2 = New ObjLib.Vector(x - 100, y + 100, 0)
                If ObjLib.GeometryHelpers.intersection_line_circle(P3, P2, objnesne, intsect1, intsect2) = True Then
                    Dim d_step1 As Double = Math.Sqrt((intsect1.X - x) ^ 2 + (intsect1.Y - y) ^ 2)
                    Dim d_step2 As Double = Math.Sqrt((intsect2.X - x) ^ 2 + (intsect2.Y - y) ^ 2)
                    If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step2 < 4 * RibbonSetup.ZoomScale Then
                        If d_step1 < d_step2 Then
                            snap_nokta = intsect1
                        Else
                            snap_nokta = intsect2
                        End If
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 10
                        Exit Sub
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snaps to the circle's Center, with code 2. The cursor must be within 4 × ZoomScale of
        ''' the center, and a diagonal probe must meet the circle at a point also within 4 ×
        ''' ZoomScale of the cursor. By the triangle inequality both can hold only when the radius
        ''' is under 8 × ZoomScale. Example: ZoomScale 1, radius 3, cursor at the center: the
        ''' crossings are 3 away, so the center is taken. With radius 10 they are 10 away and
        ''' nothing is set.
        ''' </summary>
        Public Sub SnapToCircleTangents(ByVal nesnenoktalari() As ObjLib.Vector, ByVal objnesne As Object, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim d_step As Double = Math.Sqrt((objnesne.Center.X - x) ^ 2 + (objnesne.Center.Y - y) ^ 2)
            If d_step < 4 * RibbonSetup.ZoomScale Then
                Dim P1 As New ObjLib.Vector(x - 100, y - 100, 0)
                Dim P2 As New ObjLib.Vector(x + 100, y + 100, 0)
                Dim intsect1 As New ObjLib.Vector
                Dim intsect2 As New ObjLib.Vector
                Dim d_step1, d_step2 As Double
                If ObjLib.GeometryHelpers.intersection_line_circle(P1, P2, objnesne, intsect1, intsect2) = True Then
                    d_step1 = Math.Sqrt((intsect1.X - x) ^ 2 + (intsect1.Y - y) ^ 2)
                    d_step2 = Math.Sqrt((intsect2.X - x) ^ 2 + (intsect2.Y - y) ^ 2)
                    If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step2 < 4 * RibbonSetup.ZoomScale Then
                        ' The snap point is Center itself, not the probe crossing. The crossing
                        ' only proves the circle is small and near the cursor.
                        snap_nokta = objnesne.Center
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 2
                        Exit Sub
                    End If
                End If
                Dim P3 As New ObjLib.Vector(x + 100, y - 100, 0)
                P2 = New ObjLib.Vector(x - 100, y + 100, 0)
                If ObjLib.GeometryHelpers.intersection_line_circle(P3, P2, objnesne, intsect1, intsect2) = True Then
                    d_step1 = Math.Sqrt((intsect1.X - x) ^ 2 + (intsect1.Y - y) ^ 2)
                    d_step2 = Math.Sqrt((intsect2.X - x) ^ 2 + (intsect2.Y - y) ^ 2)
                    If d_step1 < 4 * RibbonSetup.ZoomScale Or d_step2 < 4 * RibbonSetup.ZoomScale Then
                        snap_nokta = objnesne.Center
                        snaptracknokta = 0
                        osnapvar = True
                        gecicisnapno = 2
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tests the four axis-aligned points of the circle through TrySnapToPoint, in the order
        ''' left, right, bottom, top. osnapvar is cleared first, so the caller sees True only if one
        ''' of them fell inside the aperture. Example: center (5,5), radius 2 gives (3,5), (7,5),
        ''' (5,3), (5,7). quadPt's Z stays 0 throughout, and its X and Y are reassigned for each
        ''' candidate.
        ''' </summary>
        Public Sub SnapToCircleCardinalPoints(ByVal nesnenoktalari() As ObjLib.Vector, ByVal circleObj As ObjLib.Circle, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            osnapvar = False
            Dim quadPt As New ObjLib.Vector(0, 0, 0)
            quadPt.X = circleObj.Center.X - circleObj._radius
            quadPt.Y = circleObj.Center.Y
            If Not TrySnapToPoint(quadPt, snap_nokta, x, y, snaptracknokta, osnapvar, gecicisnapno) Then
                quadPt.X = circleObj.Center.X + circleObj._radius
                quadPt.Y = circleObj.Center.Y
                If Not TrySnapToPoint(quadPt, snap_nokta, x, y, snaptracknokta, osnapvar, gecicisnapno) Then
                    quadPt.X = circleObj.Center.X
                    quadPt.Y = circleObj.Center.Y - circleObj._radius
                    If Not TrySnapToPoint(quadPt, snap_nokta, x, y, snaptracknokta, osnapvar, gecicisnapno) Then
                        quadPt.X = circleObj.Center.X
                        quadPt.Y = circleObj.Center.Y + circleObj._radius
                        TrySnapToPoint(quadPt, snap_nokta, x, y, snaptracknokta, osnapvar, gecicisnapno)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snaps to pt with code 2 when its 3-D distance to (x, y, 0) is under 4 × ZoomScale, so a
        ''' nonzero pt.Z counts against the match.
        ''' </summary>
        Private Function TrySnapToPoint(ByVal pt As ObjLib.Vector, ByRef snap_nokta As ObjLib.Vector, ByVal x As Double, ByVal y As Double, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer) As Boolean
            Dim z As Double = 0
            If Math.Sqrt((pt.X - x) ^ 2 + (pt.Y - y) ^ 2 + (pt.Z - z) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                snap_nokta = pt
                snaptracknokta = 0
                osnapvar = True
                gecicisnapno = 2
            End If
        End Function

        ''' <summary>
        ''' Snaps to the block's insertion Origin with code 1 when it lies within the aperture. The
        ''' cursor is taken at Z = 0, so the origin's Z adds to the distance.
        ''' </summary>
        Public Sub SnapToBlockInsert(ByVal nesnenoktalari() As ObjLib.Vector, ByVal blockObj As ObjLib.BlockInsert, ByVal x As Double, ByVal y As Double, ByRef snap_nokta As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef gecicisnapno As Integer)
            Dim z As Double = 0
            If Math.Sqrt((blockObj.Origin.X - x) ^ 2 + (blockObj.Origin.Y - y) ^ 2 + (blockObj.Origin.Z - z) ^ 2) < 4 * RibbonSetup.ZoomScale Then
                snap_nokta = blockObj.Origin
                snaptracknokta = 0
                osnapvar = True
                gecicisnapno = 1
            End If
        End Sub

        ''' <summary>
        ''' Runs the enabled snap modes for one hovered entity and folds each hit into a shared
        ''' best-so-far. A hit replaces the best only when its distance to the cursor beats
        ''' EntityCommands.BestDistance, except where noted; BestDistance, PendingCount2 and
        ''' MainForm.OsnapCoord are then updated together. Because these live outside the call,
        ''' calling this for several entities one after another keeps the overall nearest candidate.
        ''' For line-like types, nesnenoktalari must hold the segment's two points, since the
        ''' helpers index 0 and 1.
        ''' </summary>
        Public Sub CollectOsnapCandidates(ByVal objnesne As Object, ByVal x As Double, ByVal y As Double, ByVal nesnenoktalari() As ObjLib.Vector, ByRef pickIndex As Integer, ByRef snaptracknokta As Integer, ByRef osnapvar As Boolean, ByRef snap_nokta As ObjLib.Vector, ByRef gecicisnapno As Integer)
            Dim snapModes As ObjLib.ObjSnaps
            ' Only one mode set is consulted per call: OSNAP_MODES_GECICI when OSNAP_GECICI is on,
            ' otherwise OSNAP_MODES.
            If RibbonSetup.MainForm.OSNAP_GECICI Then
                snapModes = RibbonSetup.MainForm.OSNAP_MODES_GECICI
            Else
                snapModes = RibbonSetup.MainForm.OSNAP_MODES
            End If
            Dim dirtyrect As RectangleF
            ' cursorPt is the cursor at Z = 0. Every candidate's ranking distance is measured from
            ' it.
            Dim cursorPt As New ObjLib.Vector(x, y, 0)
            ' The bounds are read late-bound: a sub-object fetched under a StringTable name, then
            ' its X, Y, width and height under further names, each converted to Single. Entities
            ' whose bounds miss the cursor contribute nothing. RectangleF.Contains includes the
            ' left and top edges but excludes the right and bottom, so a rectangle of zero width
            ' or height contains no point.
            dirtyrect = New RectangleF(CSng(CallByName(CallByName(objnesne, StringTable.GetString872(), CallType.Get), StringTable.BoundsXName(), CallType.Get)), CSng(CallByName(CallByName(objnesne, StringTable.GetString872(), CallType.Get), StringTable.BoundsYName(), CallType.Get)), CSng(CallByName(CallByName(objnesne, StringTable.GetString872(), CallType.Get), StringTable.BoundsWidthName(), CallType.Get)), CSng(CallByName(CallByName(objnesne, StringTable.GetString872(), CallType.Get), StringTable.BoundsHeightName(), CallType.Get)))
            If dirtyrect.Contains(CSng(x), CSng(y)) Then
                Dim tip As Object = objnesne.Type
                ' These line-like types share the two-point path. Endpoint, Midpoint,
                ' Intersection, Perpendicular and Nearest are tried in that order. A recorded hit
                ' nearer than 2 × ZoomScale ends the call, and Intersection ends it on any
                ' accepted hit.
                If tip = ObjLib.EntityType.LINECAD OrElse tip = ObjLib.EntityType.POLYLINE2D OrElse tip = ObjLib.EntityType.RAYCAD OrElse tip = ObjLib.EntityType.XLINECAD OrElse tip = ObjLib.EntityType.TESISATCAD OrElse tip = ObjLib.EntityType.MLINECAD Then
                    If snapModes.Endpoint Then
                        SnapToSegmentEnds(nesnenoktalari, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            ' Endpoint uses <= where most later checks use <, so an endpoint at
                            ' exactly the current best distance still replaces it. Example:
                            ' ZoomScale 1 and a hit 1.5 away becomes the best and ends the call,
                            ' because 1.5 < 2. The recorded code is always 1.
                            If dist <= EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = 1
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                If EntityCommands.BestDistance < 2 * RibbonSetup.ZoomScale Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    If snapModes.Midpoint Then
                        SnapToSegmentMidpoint(nesnenoktalari, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                ' The code recorded is whatever the helper left in gecicisnapno,
                                ' which SnapToSegmentMidpoint sets to 2.
                                EntityCommands.PendingCount2 = gecicisnapno
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                If EntityCommands.BestDistance < 2 * RibbonSetup.ZoomScale Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' At least two hit handles are needed because SnapToEntityIntersections may
                    ' read HitHandles(1). An accepted intersection overwrites BestDistance without
                    ' comparing against it, then ends the call, so inside the aperture it wins
                    ' over anything found earlier.
                    If snapModes.Intersection AndAlso EntityCommands.HitHandles.Count > 1 Then
                        SnapToEntityIntersections(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno, dirtyrect)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < 4 * RibbonSetup.ZoomScale Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = 6
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Perpendicular needs more than one placed point, since SnapToPerpendicular
                    ' measures from the last of them. And here evaluates both sides.
                    If snapModes.Perpendicular And RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        SnapToPerpendicular(nesnenoktalari, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = 8
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                If EntityCommands.BestDistance < 2 * RibbonSetup.ZoomScale Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' Nearest never ends the call early. Coming last, it replaces an earlier, more
                    ' specific snap only when it is strictly closer.
                    If snapModes.Nearest Then
                        SnapToNearestPoint(nesnenoktalari, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = gecicisnapno
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            End If
                        End If
                    End If
                ElseIf tip = ObjLib.EntityType.CIRCLECAD Then
                    ' SnapToCircleCardinalPoints reports through its own flag, quadFound, so an
                    ' osnapvar already True from earlier is not cleared when no quadrant point is
                    ' found. A quadrant hit is recorded with code 1, and the call ends when the
                    ' new best is below RibbonSetup.CursorZ.
                    If snapModes.Quadrant Then
                        Dim quadFound As Boolean = False
                        SnapToCircleCardinalPoints(nesnenoktalari, CType(objnesne, ObjLib.Circle), x, y, snap_nokta, snaptracknokta, quadFound, gecicisnapno)
                        If quadFound Then
                            osnapvar = True
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = 1
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                If EntityCommands.BestDistance < RibbonSetup.CursorZ Then
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' HitHandles(0) is handed to SnapToCircleIntersections only when it is itself
                    ' a circle or an arc; that helper pairs it with HitHandles(1).
                    If snapModes.Intersection AndAlso EntityCommands.HitHandles.Count > 1 Then
                        Dim gch As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
                        Dim hitObj As Object = gch.Target
                        If hitObj.Type = ObjLib.EntityType.CIRCLECAD Or hitObj.Type = ObjLib.EntityType.ARCCAD Then
                            SnapToCircleIntersections(nesnenoktalari, hitObj, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                            If osnapvar Then
                                dirtyrect = New RectangleF()
                                Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                                If dist < EntityCommands.BestDistance Then
                                    EntityCommands.BestDistance = dist
                                    EntityCommands.PendingCount2 = gecicisnapno
                                    RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                    If EntityCommands.BestDistance < RibbonSetup.CursorZ Then
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' snap_nokta is preset about 1e9 units away. If SnapToCircleTangents sets
                    ' nothing, the distance check below fails and no center is recorded. A center
                    ' inside the aperture gets code 13 and overwrites BestDistance without
                    ' comparing against it.
                    If snapModes.Center Then
                        snap_nokta = New ObjLib.Vector(1000000000.0, 1000000000.0, 0)
                        SnapToCircleTangents(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                        If dist < 4 * RibbonSetup.ZoomScale Then
                            osnapvar = True
                            EntityCommands.BestDistance = dist
                            EntityCommands.PendingCount2 = 13
                            RibbonSetup.MainForm.OsnapCoord = snap_nokta
                        End If
                    End If
                    ' A hit from SnapToCircleQuadrants inside the aperture overwrites BestDistance
                    ' unconditionally and records the helper's code 10.
                    If snapModes.Nearest Then
                        Dim nearFound As Boolean = False
                        SnapToCircleQuadrants(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, nearFound, gecicisnapno)
                        If nearFound Then
                            osnapvar = True
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < 4 * RibbonSetup.ZoomScale Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = gecicisnapno
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            End If
                        End If
                    End If
                    ' Tangent points come from the last placed point, so they need points already
                    ' placed; with that point inside the circle, nothing changes. There is no
                    ' aperture test here. The nearer tangent point competes only against
                    ' BestDistance.
                    If snapModes.Tangent And RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        Dim circleObj As ObjLib.Circle = CType(objnesne, ObjLib.Circle)
                        Dim tan1, tan2 As ObjLib.Vector
                        Dim lastPt As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
                        ' The radius is narrowed to Single here, and GetTangentPoints works in
                        ' single precision. osnapvar becomes True whenever tangent points exist,
                        ' even if neither beats BestDistance.
                        If GetTangentPoints(circleObj.Center, CSng(circleObj._radius), lastPt, tan1, tan2) Then
                            Dim dist1 As Double = (cursorPt - tan1).Lenght()
                            Dim dist2 As Double = (cursorPt - tan2).Lenght()
                            osnapvar = True
                            ' Only the tangent point nearer the cursor is considered; the farther
                            ' one is never recorded. Both branches record code 6 and also hand the
                            ' point back through snap_nokta and gecicisnapno.
                            If dist1 < dist2 Then
                                If dist1 < EntityCommands.BestDistance Then
                                    EntityCommands.BestDistance = dist1
                                    EntityCommands.PendingCount2 = 6
                                    gecicisnapno = 6
                                    RibbonSetup.MainForm.OsnapCoord = tan1
                                    snap_nokta = tan1
                                End If
                            ElseIf dist2 < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist2
                                EntityCommands.PendingCount2 = 6
                                gecicisnapno = 6
                                RibbonSetup.MainForm.OsnapCoord = tan2
                                snap_nokta = tan2
                            End If
                        End If
                    End If
                ElseIf tip = ObjLib.EntityType.ARCCAD Then
                    ' The arc's ends are computed from Center, _Radius and the start and end
                    ' angles, which Math.Cos and Math.Sin take in radians. Example: center (0,0),
                    ' radius 10, angles 0 and π/2 give ends (10,0) and (0,10). ReDim gives the
                    ' local parameter a new array; the caller's array is unaffected because
                    ' nesnenoktalari is passed ByVal.
                    If snapModes.Endpoint Then
                        Dim arcObj As ObjLib.Arc = CType(objnesne, ObjLib.Arc)
                        Dim startPt As New ObjLib.Vector
                        Dim endPt As New ObjLib.Vector
                        startPt.X = arcObj.Center.X + arcObj._Radius * Math.Cos(arcObj._StartAngle)
                        startPt.Y = arcObj.Center.Y + arcObj._Radius * Math.Sin(arcObj._StartAngle)
                        endPt.X = arcObj.Center.X + arcObj._Radius * Math.Cos(arcObj._EndAngle)
                        endPt.Y = arcObj.Center.Y + arcObj._Radius * Math.Sin(arcObj._EndAngle)
                        ReDim nesnenoktalari(1)
                        nesnenoktalari(0) = startPt
                        nesnenoktalari(1) = endPt
                        SnapToSegmentEnds(nesnenoktalari, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            ' Besides beating BestDistance (with <=), an arc end must be closer
                            ' than 2 × ZoomScale, which is tighter than the helper's aperture.
                            ' osnapvar is cleared first and set True again only when the hit is
                            ' recorded and the call goes on.
                            osnapvar = False
                            If dist <= EntityCommands.BestDistance And dist < 2 * RibbonSetup.ZoomScale Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = 1
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                If EntityCommands.BestDistance < RibbonSetup.ZoomScale Then
                                    Exit Sub
                                End If
                                osnapvar = True
                            End If
                        End If
                    End If
                    ' This center check works as for circles, except that the center must beat
                    ' BestDistance, and osnapvar reflects only whether the center was recorded.
                    If snapModes.Center Then
                        snap_nokta = New ObjLib.Vector(1000000000.0, 1000000000.0, 0)
                        SnapToCircleTangents(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        osnapvar = False
                        Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                        If dist < EntityCommands.BestDistance Then
                            EntityCommands.BestDistance = dist
                            EntityCommands.PendingCount2 = 13
                            RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            osnapvar = True
                        End If
                    End If
                    ' The arc's midpoint sits at the average of the start and end angles. Example:
                    ' center (0,0), radius 10, angles 0 and π/2 give mid angle π/4, at about
                    ' (7.07, 7.07). It is prefiltered by RibbonSetup.CursorX rather than the
                    ' ZoomScale aperture. After the ReDim the local array has one empty slot, and
                    ' none of the later arc checks read it.
                    If snapModes.Midpoint Then
                        Dim arcMid As ObjLib.Arc = CType(objnesne, ObjLib.Arc)
                        Dim midPt As New ObjLib.Vector
                        midPt.X = arcMid.Center.X + arcMid._Radius * Math.Cos((arcMid._StartAngle + arcMid._EndAngle) / 2)
                        midPt.Y = arcMid.Center.Y + arcMid._Radius * Math.Sin((arcMid._StartAngle + arcMid._EndAngle) / 2)
                        ReDim nesnenoktalari(0)
                        If Math.Sqrt((midPt.X - x) ^ 2 + (midPt.Y - y) ^ 2) < RibbonSetup.CursorX Then
                            dirtyrect = New RectangleF()
                            snap_nokta = midPt
                            snaptracknokta = 0
                            gecicisnapno = 2
                            osnapvar = False
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist <= EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = gecicisnapno
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                                osnapvar = True
                            End If
                        End If
                    End If
                    ' Any hit from SnapToCircleQuadrants ends the call at once. BestDistance,
                    ' PendingCount2 and OsnapCoord are not touched, and the final copy-back at the
                    ' end of the method is skipped.
                    If snapModes.Nearest Then
                        SnapToCircleQuadrants(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Exit Sub
                        End If
                    End If
                    ' This second center check runs only when Nearest did not end the call, and it
                    ' uses the same far-away preset to mean "nothing found".
                    If snapModes.Center Then
                        snap_nokta = New ObjLib.Vector(1000000000.0, 1000000000.0, 0)
                        SnapToCircleTangents(nesnenoktalari, objnesne, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                        If dist < EntityCommands.BestDistance Then
                            EntityCommands.BestDistance = dist
                            EntityCommands.PendingCount2 = 13
                            RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            osnapvar = True
                        End If
                    End If
                    ' Tangents for arcs work as for circles, using the full circle through the
                    ' arc's Center and _Radius; the arc's angle span is not consulted.
                    If snapModes.Tangent And RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        Dim arcTan As ObjLib.Arc = CType(objnesne, ObjLib.Arc)
                        Dim tan1, tan2 As ObjLib.Vector
                        Dim lastPt As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
                        If GetTangentPoints(arcTan.Center, CSng(arcTan._Radius), lastPt, tan1, tan2) Then
                            Dim dist1 As Double = (cursorPt - tan1).Lenght()
                            Dim dist2 As Double = (cursorPt - tan2).Lenght()
                            osnapvar = True
                            If dist1 < dist2 Then
                                If dist1 < EntityCommands.BestDistance Then
                                    EntityCommands.BestDistance = dist1
                                    EntityCommands.PendingCount2 = 6
                                    gecicisnapno = 6
                                    RibbonSetup.MainForm.OsnapCoord = tan1
                                    snap_nokta = tan1
                                End If
                            ElseIf dist2 < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist2
                                EntityCommands.PendingCount2 = 6
                                gecicisnapno = 6
                                RibbonSetup.MainForm.OsnapCoord = tan2
                                snap_nokta = tan2
                            End If
                        End If
                    End If
                ElseIf tip = ObjLib.EntityType.BLOCKCAD AndAlso snapModes.Insertion Then
                    SnapToBlockInsert(nesnenoktalari, CType(objnesne, ObjLib.BlockInsert), x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                    If osnapvar Then
                        dirtyrect = New RectangleF()
                        Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                        If dist < EntityCommands.BestDistance Then
                            EntityCommands.BestDistance = dist
                            EntityCommands.PendingCount2 = gecicisnapno
                            RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            osnapvar = True
                        End If
                    End If
                End If
                ' This runs after the type-specific checks for any entity type that reached this
                ' point. When the first two hits are both circles or arcs, their crossings are
                ' tried, and a strictly nearer one replaces the best.
                If snapModes.Intersection AndAlso EntityCommands.HitHandles.Count > 1 Then
                    Dim gch2 As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
                    Dim firstObj As Object = gch2.Target
                    gch2 = GCHandle.FromIntPtr(EntityCommands.HitHandles(1))
                    Dim secondObj As Object = gch2.Target
                    Dim bothCircular As Boolean = False
                    If (firstObj.Type = ObjLib.EntityType.CIRCLECAD Or firstObj.Type = ObjLib.EntityType.ARCCAD) AndAlso (secondObj.Type = ObjLib.EntityType.CIRCLECAD Or secondObj.Type = ObjLib.EntityType.ARCCAD) Then
                        bothCircular = True
                    End If
                    If bothCircular Then
                        SnapToCircleIntersections(nesnenoktalari, firstObj, x, y, snap_nokta, snaptracknokta, osnapvar, gecicisnapno)
                        If osnapvar Then
                            dirtyrect = New RectangleF()
                            Dim dist As Double = (cursorPt - snap_nokta).Lenght()
                            If dist < EntityCommands.BestDistance Then
                                EntityCommands.BestDistance = dist
                                EntityCommands.PendingCount2 = gecicisnapno
                                RibbonSetup.MainForm.OsnapCoord = snap_nokta
                            End If
                        End If
                    End If
                End If
            End If
            ' Copies the overall best back to the caller. This also runs when the cursor was
            ' outside the bounds, so the caller then receives whatever best earlier calls left.
            ' The early Exit Sub paths above skip this step.
            snap_nokta = RibbonSetup.MainForm.OsnapCoord
            gecicisnapno = EntityCommands.PendingCount2
        End Sub

        ''' <summary>
        ''' Draws the marker selected by MainForm.OsnapType at positon, in world coordinates, using
        ''' RibbonSetup.CursorY as the half-size of the shape. When the Marker setting is 0, nothing
        ''' is drawn and the magnet step is skipped as well.
        ''' </summary>
        Public Sub DrawSnapMarker(ByVal P As System.Drawing.Point, ByVal positon As ObjLib.Vector)
            If RibbonSetup.GlobalSettings.Drafting_SnapSetting_Marker = 0 Then Exit Sub
            ' Magnet: when the best candidate is within the 4 × ZoomScale aperture, RawCoord and
            ' newMousePt jump onto OsnapCoord, so drawing continues from the snap point rather
            ' than from the real cursor.
            If RibbonSetup.GlobalSettings.Drafting_SnapSetting_Magnet <> 0 Then
                If EntityCommands.BestDistance < 4 * RibbonSetup.ZoomScale Then
                    RibbonSetup.MainForm.RawCoord = RibbonSetup.MainForm.OsnapCoord
                    RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.OsnapCoord
                End If
            End If

            ' The grip hover colour's X, Y and Z are used as red, green and blue.
            Gl.glColor3f(RibbonSetup.GlobalSettings.Selection_GripHoverColor.X, RibbonSetup.GlobalSettings.Selection_GripHoverColor.Y, RibbonSetup.GlobalSettings.Selection_GripHoverColor.Z)
            Gl.glLineWidth(2.0F)
            Gl.glEnable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            ' The shape is chosen from MainForm.OsnapType. This method does not read PendingCount2
            ' itself.
            Select Case RibbonSetup.MainForm.OsnapType
                ' Code 1 draws a square outline 2 × CursorY on a side, centred on the point.
                Case 1
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glEnd()
                ' Code 2 draws a triangle with a base 2 × CursorY wide, CursorY below the point,
                ' and an apex 16 / ScaleFactor.X above it, so the apex height scales inversely
                ' with ScaleFactor.X.
                Case 2
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X, positon.Y + 16 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, positon.Z)
                    Gl.glEnd()
                ' Code 13 draws a circle of radius CursorY, approximated by points every π/5
                ' radians (36 degrees) joined as a strip. The Z of these points is fixed at 0
                ' rather than taken from positon.
                Case 13
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For i As Double = 0 To 2 * Math.PI Step Math.PI / 5
                        Dim p22 As ObjLib.Vector = positon + New ObjLib.Vector(RibbonSetup.CursorY * Math.Cos(i), RibbonSetup.CursorY * Math.Sin(i), 0)
                        Gl.glVertex3d(p22.X, p22.Y, 0.0)
                    Next
                    Gl.glEnd()
                ' Code 6 draws an X made of two diagonal lines. In sub-mode 501 it instead draws a
                ' thick yellow line between the two points held by MainForm.TesisatObj, and
                ' returns before the closing colour and width reset.
                Case 6
                    If RibbonSetup.MainForm.DrawingMode_alt = 501 Then
                        Gl.glColor3f(1, 1, 0)
                        Gl.glLineWidth(4.0F)
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex2d(My.Forms.MainForm.TesisatObj.P1YouTesisatDialog.X, My.Forms.MainForm.TesisatObj.P1YouTesisatDialog.Y)
                        Gl.glVertex2d(My.Forms.MainForm.TesisatObj.P1EndYouTesisatDialog.X, My.Forms.MainForm.TesisatObj.P1EndYouTesisatDialog.Y)
                        Gl.glEnd()
                        Exit Sub
                    End If
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glEnd()
                ' Code 10 visits the corners in the order bottom-left, top-right, top-left,
                ' bottom-right. Closing that loop crosses itself into an hourglass.
                Case 10
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glEnd()
                ' Code 8 draws a closed triangle over the left and top sides of the box. Codes not
                ' listed draw nothing, but the colour and width set above are still reset below.
                Case 8
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y - RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X - RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glVertex3d(positon.X + RibbonSetup.CursorY, positon.Y + RibbonSetup.CursorY, positon.Z)
                    Gl.glEnd()
            End Select

            ' Restores white and width 1 for whatever is drawn next.
            Gl.glColor3f(1, 1, 1)
            Gl.glLineWidth(1.0F)
        End Sub

        ''' <summary>
        ''' Decides the point the cursor snaps to for the current drawing mode, and returns True
        ''' when some snap or track took over. phead and wparam are the window-space cursor
        ''' coordinates passed to EntityCommands.PickEntitiesAt; P is the raw world point. Later
        ''' stages can overwrite snap_nokta set by earlier ones. Results leave through snap_nokta,
        ''' snaptracknokta (the marker code) and MainForm fields such as OsnapCoord, RawCoord and
        ''' newMousePt.
        ''' </summary>
        Public Function ResolveSnapPoint(ByVal phead As Integer, ByVal wparam As Integer, ByVal P As ObjLib.Vector, ByRef snaptracknokta As Integer, ByRef snap_nokta As ObjLib.Vector) As Boolean
            ' The function name serves as the return variable. It starts as False, so tests of
            ' ResolveSnapPoint below read the result found so far.
            Dim snap_nokta_test As Boolean = False
            Dim snap_current_point As New ObjLib.Vector
            Dim aci, enyakinsnapno As Integer
            Dim snapno As Integer = 0
            ' snap_size, the pickbox size, is used for both width and height in every
            ' PickEntitiesAt call.
            Dim snap_size As Integer = RibbonSetup.GlobalSettings.Selection_PickboxSize
            Dim varm, varmi, kesisimvar As Boolean
            ' Several modes need only entity picking and skip snapping: they pick and return
            ' False. Mode 1600 returns False without picking.
            Select Case RibbonSetup.MainForm.DrawingMode
                Case 15083
                    ' When the setting equals the cached string, mode 15083 leaves the Select and
                    ' continues into the snap stages below.
                    If RibbonSetup.EmptySetting <> StringTable.CachedString588() Then
                        EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                        ResolveSnapPoint = False
                        Exit Function
                    End If
                Case 15082
                    EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                    ResolveSnapPoint = False
                    Exit Function
                Case 1600
                    ResolveSnapPoint = False
                    Exit Function
                Case 1507, 1509, 1510, 1609, 1610, 1611
                    EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                    ResolveSnapPoint = False
                    Exit Function
                Case 1508
                    ' Mode 1508 acts as a selector only with this setting. Otherwise it continues
                    ' after the Select into the snap stages.
                    If RibbonSetup.EmptySetting = StringTable.CachedString430() Then
                        ' When no selection box is being dragged, this picks under the cursor,
                        ' rebuilds segment display data for the first hit, collects tags in a
                        ' pickbox around CadPointWin, highlights the first tag and returns True.
                        If RibbonSetup.MainForm.secimkaresiciziliyor = False Then
                            EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                            If EntityCommands.HitHandles.Count > 0 Then
                                EntityCommands.Dimensions.Clear()
                                SelectionOps.ScratchCollection.Clear()
                                EntitySegmenter.SegmentCounter = 0
                                Dim gch As GCHandle = GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
                                EntitySegmenter.SegmentEntity(CType(gch.Target, ObjLib.Entity))
                                SelectionOps.BuildDisplayList()
                            End If
                            SelectionOps.PendingSelectionIds.Clear()
                            EntityCommands.CollectEntityTags(RibbonSetup.MainForm.CadPointWin.X, RibbonSetup.MainForm.CadPointWin.Y, snap_size, snap_size, SelectionOps.PendingSelectionIds)
                            If SelectionOps.PendingSelectionIds.Count <> 0 Then
                                SelectionOps.DrawHighlight(SelectionOps.PendingSelectionIds(0))
                            End If
                            ResolveSnapPoint = True
                            Exit Function
                        End If
                        ' While a box is being dragged, the query rectangle is centred between
                        ' MouseWinPt and the cursor, and sized by their gaps. Example: MouseWinPt
                        ' (100,50) and cursor (140,90) give centre (120,70) and size 40 × 40.
                        Dim mid As Integer = CInt((RibbonSetup.MainForm.MouseWinPt.X + phead) / 2)
                        Dim currV As Integer = CInt((RibbonSetup.MainForm.MouseWinPt.Y + wparam) / 2)
                        Dim genislik As Double = Math.Abs(RibbonSetup.MainForm.MouseWinPt.X - phead)
                        Dim yukseklik As Double = Math.Abs(RibbonSetup.MainForm.MouseWinPt.Y - wparam)
                        SelectionOps.PendingSelectionIds.Clear()
                        ' Exit Select only leaves the Select. Either way, control continues to the
                        ' stages below.
                        If EntityCommands.CollectEntityTags(mid, currV, CInt(genislik), CInt(yukseklik), SelectionOps.PendingSelectionIds) Then
                            Exit Select
                        End If
                    End If
                ' These modes pick, then fall into the normal snap stages.
                Case 2092, 2093
                    EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                Case 3
                    Dim p_temp2D As New ObjLib.Vector
                    If RibbonSetup.MainForm.DrawingMode_alt = 501 Then
                        If EntityCommands.HitHandles.Count > 0 Then
                            ' ResolveSnapPoint is still False here. With SNAP on, each axis of P
                            ' is rounded to the nearest grid node, and a remainder of exactly half
                            ' a cell rounds up. Int floors toward negative infinity, so negative
                            ' coordinates follow the same rule. Example: grid 10 and X = −3 give
                            ' Int(−0.3) = −1 and remainder 7 ≥ 5, so X becomes 0.
                            If RibbonSetup.MainForm.SNAP = True And ResolveSnapPoint = False Then
                                Dim x_step_half As Double = RibbonSetup.MainForm.GRID_SIZE.X / 2
                                Dim y_step_half As Double = RibbonSetup.MainForm.GRID_SIZE.Y / 2
                                Dim x_step_rest As Double = 1
                                x_step_rest = P.X - Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X
                                Dim y_step_rest As Double = P.Y - Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                                If x_step_rest < x_step_half Then
                                    p_temp2D.X = Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X
                                Else
                                    p_temp2D.X = Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X + RibbonSetup.MainForm.GRID_SIZE.X
                                End If
                                If y_step_rest < y_step_half Then
                                    p_temp2D.Y = Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                                Else
                                    p_temp2D.Y = Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y + RibbonSetup.MainForm.GRID_SIZE.Y
                                End If
                                ' With more than one placed point and ORTHO on, only Y is taken
                                ' from the grid point.
                                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Or RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Then
                                    If RibbonSetup.MainForm.ORTHO = True Then
                                        If RibbonSetup.MainForm.ORTHO Then
                                            RibbonSetup.MainForm.newMousePt.Y = p_temp2D.Y
                                        Else
                                            RibbonSetup.MainForm.newMousePt.X = p_temp2D.X
                                        End If
                                    Else
                                        RibbonSetup.MainForm.newMousePt = p_temp2D
                                    End If
                                Else
                                    RibbonSetup.MainForm.newMousePt = p_temp2D
                                End If
                            End If
                        End If
                    End If
            End Select

            ' irtifa_degistime records whether ortho chose the vertical direction; the grid stage
            ' later uses it to replace only Y. orthoApplied suppresses polar tracking.
            Dim irtifa_degistime As Boolean = False
            Dim orthoApplied As Boolean = False
            If RibbonSetup.MainForm.ORTHO = True Then
                Select Case RibbonSetup.MainForm.DrawingMode
                    Case 1, 2, 3, 300, 1500, 1501, 1502, 1503, 1504, 15001
                        ' Mode 2 with sub-mode 1 is exempt from ortho.
                        If RibbonSetup.MainForm.DrawingMode = 2 And RibbonSetup.MainForm.DrawingMode_alt = 1 Then

                        Else
                            If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Or RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Then
                                Dim P0 As New ObjLib.Vector
                                Dim pt1 As New ObjLib.Vector
                                Dim P1 As New ObjLib.Vector
                                ' P2 and P3 are 10000-unit lines through the mouse along X_UCS and
                                ' −Y_UCS, and pt1 and P1 are the same lines through the last
                                ' placed point P0. intsect1 is P0's horizontal crossing the
                                ' mouse's vertical; intsect2 is P0's vertical crossing the mouse's
                                ' horizontal. The one nearer the mouse wins. Example with the UCS
                                ' aligned to the world axes: P0 (0,0) and mouse (10,3) give
                                ' intsect1 (10,0) at distance 3 and intsect2 (0,3) at distance 10,
                                ' so the point locks to (10,0).
                                Dim P2 As ObjLib.Vector = RibbonSetup.MainForm.newMousePt + RibbonSetup.MainForm.X_UCS * 10000
                                Dim P3 As ObjLib.Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.Y_UCS * 10000
                                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                                    P0 = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
                                End If
                                pt1 = P0 + RibbonSetup.MainForm.X_UCS * 10000
                                P1 = P0 - RibbonSetup.MainForm.Y_UCS * 10000
                                Dim intsect1 As New ObjLib.Vector
                                Dim intsect2 As New ObjLib.Vector
                                ObjLib.GeometryHelpers.intersection_line_line_no_bbox(P0, pt1, RibbonSetup.MainForm.newMousePt, P3, intsect1, varm)
                                ObjLib.GeometryHelpers.intersection_line_line_no_bbox(P0, P1, RibbonSetup.MainForm.newMousePt, P2, intsect2, varm)
                                Dim irtifa_step_d1 As Double = Math.Sqrt((RibbonSetup.MainForm.newMousePt.X - intsect1.X) ^ 2 + (RibbonSetup.MainForm.newMousePt.Y - intsect1.Y) ^ 2 + (RibbonSetup.MainForm.newMousePt.Z - intsect1.Z) ^ 2)
                                Dim irtifa_step_d2 As Double = Math.Sqrt((RibbonSetup.MainForm.newMousePt.X - intsect2.X) ^ 2 + (RibbonSetup.MainForm.newMousePt.Y - intsect2.Y) ^ 2 + (RibbonSetup.MainForm.newMousePt.Z - intsect2.Z) ^ 2)
                                If irtifa_step_d1 < irtifa_step_d2 Then
                                    snap_nokta = intsect1
                                    ' P is ByVal, so assigning it affects only the grid stage
                                    ' later in this call.
                                    P = intsect1
                                Else
                                    snap_nokta = intsect2
                                    P = intsect2
                                    irtifa_degistime = True
                                End If
                                orthoApplied = True
                            End If
                        End If
                End Select
            End If

            ' Polar tracking runs only when ortho did not constrain the point. polarVar is cleared
            ' first, so it reports only this call's outcome.
            If orthoApplied = False Then
                RibbonSetup.MainForm.polarVar = False
                'polar
                If RibbonSetup.MainForm.POLAR = True Then
                    Dim ply As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    Dim yr As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    ' At least two placed points are needed, and the last one is the polar base.
                    If ply > 0 Or yr > 0 Then
                        Dim fb As New ObjLib.Vector(1, 0, 0)
                        Dim base_core As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(yr).Location

                        Dim DirectionVector As ObjLib.Vector = RibbonSetup.MainForm.newMousePt - base_core
                        Dim polar_start As ObjLib.Vector = DirectionVector.norm()

                        ' Angles here are compared in degrees: the loop steps up to 360 and
                        ' converts with π/180. With PolarCoordinatStyle 1 they are offset by the
                        ' angle of LastSegmentVec, so increments count from the last segment
                        ' rather than the X axis.
                        Dim current_angle_core As Double = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), polar_start)
                        Dim startAngle As Double = 0

                        If RibbonSetup.MainForm.PolarCoordinatStyle = 1 Then
                            startAngle = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), RibbonSetup.MainForm.LastSegmentVec)
                        End If
                        Dim stepAngle As Double = RibbonSetup.MainForm.PolarIncrementAngle

                        ' Each multiple of the increment, offset by startAngle, is tried. Within 3
                        ' degrees of the cursor direction, the point is rotated onto that angle at
                        ' the same distance from the base. Example: increment 45, cursor at 47
                        ' degrees and 10 from base (0,0): 45 matches, the snap is about (7.07,
                        ' 7.07) and ActivepolarAci is 45. Cos and Sin use i unwrapped, which gives
                        ' the same point as the wrapped angle.
                        For i As Double = 0 + startAngle To 360 + startAngle Step stepAngle
                            Dim now_angle_file As Double = i
                            If i > 360 = True Then
                                now_angle_file = i - 360
                            End If
                            If Math.Abs(current_angle_core - now_angle_file) < 3 Or Math.Abs(current_angle_core - now_angle_file) < 3 Then
                                DirectionVector = RibbonSetup.MainForm.newMousePt - base_core
                                Dim distance As Double = DirectionVector.Lenght()
                                Dim eski As Double = i * Math.PI / 180
                                snap_nokta.X = base_core.X + distance * Math.Cos(eski)
                                snap_nokta.Y = base_core.Y + distance * Math.Sin(eski)
                                RibbonSetup.MainForm.polarVar = True
                                ' ActivepolarAci stores the matched angle relative to startAngle,
                                ' normalised into [0, 360).
                                RibbonSetup.MainForm.ActivepolarAci = now_angle_file - startAngle
                                If RibbonSetup.MainForm.ActivepolarAci < 0 = True Then
                                    RibbonSetup.MainForm.ActivepolarAci += 360
                                End If
                                If RibbonSetup.MainForm.ActivepolarAci >= 360 = True Then
                                    RibbonSetup.MainForm.ActivepolarAci -= 360
                                End If
                                Exit For
                            End If
                        Next
                        ' When no increment matched, the extra angles in PolarAcilar are tried,
                        ' offset and wrapped the same way.
                        If RibbonSetup.MainForm.polarVar = False Then
                            For i As Integer = 0 To RibbonSetup.MainForm.PolarAcilar.Count - 1
                                Dim expr As Object = RibbonSetup.MainForm.PolarAcilar(i) + startAngle
                                If expr > 360 Then
                                    expr -= 360
                                End If
                                If Math.Abs(current_angle_core - expr) < 3 Or Math.Abs(current_angle_core - expr) < 3 Then
                                    DirectionVector = RibbonSetup.MainForm.newMousePt - base_core
                                    Dim distance As Double = DirectionVector.Lenght()
                                    Dim eski As Double = expr * Math.PI / 180
                                    snap_nokta.X = base_core.X + distance * Math.Cos(eski)
                                    snap_nokta.Y = base_core.Y + distance * Math.Sin(eski)
                                    RibbonSetup.MainForm.polarVar = True
                                    RibbonSetup.MainForm.ActivepolarAci = expr - startAngle
                                    If RibbonSetup.MainForm.ActivepolarAci < 0 = True Then
                                        RibbonSetup.MainForm.ActivepolarAci += 360
                                    End If

                                    If RibbonSetup.MainForm.ActivepolarAci >= 360 = True Then
                                        RibbonSetup.MainForm.ActivepolarAci -= 360
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            'Grips test
            If RibbonSetup.MainForm.SecimGrips IsNot Nothing Then
                ' A grip within 2 × CursorX of the mouse, by norm2 of the difference, takes
                ' precedence over entity snaps. It sets code 1, clears the tracking list, moves
                ' OsnapCoord, RawCoord and newMousePt onto the grip, turns on RedrawTimer and
                ' returns True. The test uses the grip point with Z set to 0.
                For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
                    Dim gr_pt As ObjLib.Vector = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                    gr_pt.Z = 0

                    Dim lenn As ObjLib.Vector = RibbonSetup.MainForm.newMousePt - gr_pt
                    If lenn.norm2() < RibbonSetup.CursorX * 2 Then
                        snaptracknokta = 1
                        snap_nokta_test = True
                        ResolveSnapPoint = True
                        RibbonSetup.MainForm.OTrackPtler.Clear()
                        RibbonSetup.MainForm.OsnapCoord = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                        RibbonSetup.MainForm.RawCoord = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                        RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                        My.Forms.MainForm.RedrawTimer.Enabled = True
                        ResolveSnapPoint = True

                        Exit Function
                    End If
                Next
            End If

            If RibbonSetup.MainForm.secimkaresiciziliyor = False Then
                ' Entity snap picking is skipped while a selection box is being dragged.
                ' PickEntitiesAt receives these ByRef locals, and the blocks below use
                ' snap_nokta_test as the hit flag, with snap_current_point and snapno as the
                ' result.
                EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
            End If

            ' The permanent and temporary OSNAP flags lead to the same action. The tracking list
            ' is cleared so tracking lines do not compete with an entity snap, and a redraw is
            ' requested only in a nonzero drawing mode. The point goes to OsnapCoord; snap_nokta
            ' is not set here.
            If RibbonSetup.MainForm.OSNAP = True Then
                If snap_nokta_test = True Then
                    snaptracknokta = snapno
                    RibbonSetup.MainForm.OsnapCoord = snap_current_point
                    ResolveSnapPoint = True

                    RibbonSetup.MainForm.OTrackPtler.Clear()
                    If RibbonSetup.MainForm.DrawingMode <> 0 Then
                        My.Forms.MainForm.RedrawTimer.Enabled = True
                    End If

                End If
            End If

            If RibbonSetup.MainForm.OSNAP_GECICI = True Then
                If snap_nokta_test = True Then
                    snaptracknokta = snapno
                    RibbonSetup.MainForm.OsnapCoord = snap_current_point
                    ResolveSnapPoint = True
                    RibbonSetup.MainForm.OTrackPtler.Clear()
                    If RibbonSetup.MainForm.DrawingMode <> 0 Then
                        My.Forms.MainForm.RedrawTimer.Enabled = True
                    End If
                End If
            End If

            ' With both OSNAP flags off, grips still act as a weaker magnet with radius CursorX,
            ' half the earlier one. The mouse moves onto the grip, but the result stays False, so
            ' the later stages still run.
            If RibbonSetup.MainForm.OSNAP = False And RibbonSetup.MainForm.OSNAP_GECICI = False AndAlso RibbonSetup.MainForm.SecimGrips IsNot Nothing Then
                For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1

                    Dim lenn As ObjLib.Vector = RibbonSetup.MainForm.newMousePt - CType(RibbonSetup.MainForm.SecimGrips(i).GripPoint, ObjLib.Vector)
                    If lenn.norm2() < RibbonSetup.CursorX = True Then
                        RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                        RibbonSetup.MainForm.RawCoord = RibbonSetup.MainForm.SecimGrips(i).GripPoint
                        Exit For
                    End If
                Next
            End If

            ' Object tracking runs only when nothing above produced a snap. A missing OTrackPtler
            ' list ends the call with False.
            If ResolveSnapPoint = False Then

                If RibbonSetup.MainForm.OTrackPtler Is Nothing Then
                    ResolveSnapPoint = False
                    Exit Function
                End If

                snaptracknokta = 0

                Dim nokta As ObjLib.Vector = P
                Dim t1 As New ObjLib.Vector(nokta.X - 1, nokta.Y + 1, nokta.Z)
                Dim t2 As New ObjLib.Vector(nokta.X + 1, nokta.Y - 1, nokta.Z)
                Dim p_track As New ObjLib.Vector

                ' OTrackPtler is rebuilt from scratch on each call, with the indices of the tracks
                ' the mouse currently lies on.
                RibbonSetup.MainForm.OTrackPtler.Clear()

                For i As Integer = 0 To RibbonSetup.MainForm.SecimOTracks.Count - 1

                    ' With only a single tracked point, no tracking is attempted.
                    If RibbonSetup.MainForm.SecimOTracks.Count = 1 Then
                        Exit For
                    End If
                    Dim sprung As Integer = i
                    If i = -1 = True Then
                        If RibbonSetup.MainForm.CurrentSecimOTracksNo < RibbonSetup.MainForm.SecimOTracks.Count Then
                            sprung = RibbonSetup.MainForm.CurrentSecimOTracksNo
                        End If
                    End If
                    ' Tracks with ObjeNo of 0 or below are ignored. Each of a track's angles
                    ' yields a 10000-unit ray from Pt: X_UCS rotated about Z_UCS by that angle.
                    If RibbonSetup.MainForm.SecimOTracks(sprung).ObjeNo > 0 Then
                        For j As Integer = 0 To RibbonSetup.MainForm.SecimOTracks(sprung).Acilar.Count - 1
                            Dim aci_real_deger As Object = RibbonSetup.MainForm.SecimOTracks(sprung).Acilar(j)

                            Dim v_donme As ObjLib.Vector = PolylineJoiner.RotateVectorAroundAxis(RibbonSetup.MainForm.X_UCS * 10000, RibbonSetup.MainForm.Z_UCS, aci_real_deger)

                            p_track = RibbonSetup.MainForm.SecimOTracks(sprung).Pt + v_donme
                            Dim intsect As New ObjLib.Vector
                            ' The line from cameraPos to the mouse must first cross the ray, as
                            ' reported by the line-line helper.
                            If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(RibbonSetup.MainForm.cameraPos, RibbonSetup.MainForm.newMousePt, RibbonSetup.MainForm.SecimOTracks(sprung).Pt, p_track, intsect, varmi) = True Then
                                Dim d_step1 As Double = (RibbonSetup.MainForm.SecimOTracks(sprung).Pt - p_track).Lenght()
                                Dim D_steptocurrV As Double = (RibbonSetup.MainForm.SecimOTracks(sprung).Pt - RibbonSetup.MainForm.newMousePt).Lenght()
                                Dim dabhicursorsnap As Double = (p_track - RibbonSetup.MainForm.newMousePt).Lenght()
                                ' The mouse is on the ray when |Pt − p_track| equals |Pt − mouse|
                                ' + |mouse − p_track| within 1 / ScaleFactor.X; the sum matches
                                ' only for points lying between the ends. Example: Pt (0,0), ray
                                ' end (10000,0), mouse (50, 0.001): the two sides differ by about
                                ' 1e-8, so the track matches, and Pt2 becomes Pt plus 50 times the
                                ' ray direction.
                                If Math.Abs(d_step1 - (D_steptocurrV + dabhicursorsnap)) < 1 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X Then
                                    RibbonSetup.MainForm.SecimOTracks(sprung).Pt2 = RibbonSetup.MainForm.SecimOTracks(sprung).Pt + v_donme.norm() * D_steptocurrV
                                    ' A track is added at most once per call, and only when Pt2 is
                                    ' more than 0.01 from Pt, so a mouse sitting on the track
                                    ' origin yields no track.
                                    If RibbonSetup.MainForm.OTrackPtler.Contains(sprung) = False And (RibbonSetup.MainForm.SecimOTracks(sprung).Pt - RibbonSetup.MainForm.SecimOTracks(sprung).Pt2).Lenght() > 0.01 Then
                                        RibbonSetup.MainForm.OTrackPtler.Add(sprung)
                                    End If

                                End If
                            End If
                            ' In perspective view, a vertical track along Z_UCS is also tested.
                            ' The camera-to-mouse line must pass within 16 / ScaleFactor.X of Pt
                            ' in X and Y, but farther than that in Z. Pt2 is then placed straight
                            ' above or below Pt, at the crossing's height, and Exit For leaves
                            ' this track's angle loop.
                            If RibbonSetup.MainForm.PERSFECTIVE Then
                                Dim po_dz As ObjLib.Vector = RibbonSetup.MainForm.Z_UCS * 10000
                                p_track = RibbonSetup.MainForm.SecimOTracks(sprung).Pt + po_dz
                                If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(RibbonSetup.MainForm.cameraPos, RibbonSetup.MainForm.newMousePt, RibbonSetup.MainForm.SecimOTracks(sprung).Pt, p_track, intsect, varmi) Then
                                    If Math.Abs(intsect.X - RibbonSetup.MainForm.SecimOTracks(sprung).Pt.X) < 16 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X And Math.Abs(intsect.Y - RibbonSetup.MainForm.SecimOTracks(sprung).Pt.Y) < 16 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X And Math.Abs(intsect.Z - RibbonSetup.MainForm.SecimOTracks(sprung).Pt.Z) > 16 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X Then
                                        If RibbonSetup.MainForm.OTrackPtler.Contains(sprung) = False Then
                                            RibbonSetup.MainForm.OTrackPtler.Add(sprung)
                                        End If
                                        RibbonSetup.MainForm.SecimOTracks(sprung).Pt2 = intsect
                                        RibbonSetup.MainForm.SecimOTracks(sprung).Pt2.X = RibbonSetup.MainForm.SecimOTracks(sprung).Pt.X
                                        RibbonSetup.MainForm.SecimOTracks(sprung).Pt2.Y = RibbonSetup.MainForm.SecimOTracks(sprung).Pt.Y

                                        RibbonSetup.MainForm.SecimOTracks(sprung).Pt2.Z = intsect.Z

                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next

                Dim selection_count As Integer = RibbonSetup.MainForm.OTrackPtler.Count

                ' With exactly one track under the mouse, an entity snap under the cursor still
                ' wins. Otherwise the point goes to that track's Pt2, the track is remembered as
                ' current, newMousePt follows and the code is 0.
                If selection_count = 1 = True Then

                    If RibbonSetup.MainForm.OSNAP = True Then
                        EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                        If snap_nokta_test = True Then
                            snap_nokta = snap_current_point
                            snaptracknokta = snapno
                            ResolveSnapPoint = True
                            RibbonSetup.MainForm.OsnapCoord = snap_current_point
                            RibbonSetup.MainForm.OTrackPtler.Clear()
                            My.Forms.MainForm.RedrawTimer.Enabled = True
                            Exit Function
                        End If

                    End If
                    RibbonSetup.MainForm.OsnapCoord = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(0)).Pt2

                    RibbonSetup.MainForm.currentOTRACTPt = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(0)).Pt
                    RibbonSetup.MainForm.CurrentSecimOTracksNo = RibbonSetup.MainForm.OTrackPtler(0)

                    snaptracknokta = 0
                    ResolveSnapPoint = True

                    RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.OsnapCoord

                    Exit Function
                ElseIf selection_count > 1 Then

                    ' With several tracks, consecutive pairs in OTrackPtler are intersected. A
                    ' crossing that lies on both track segments, within tolerance, becomes the
                    ' snap with code 6 and is stored as both tracks' Pt2.
                    Dim militart As New ObjLib.Vector
                    snaptracknokta = 0
                    For j As Integer = 0 To RibbonSetup.MainForm.OTrackPtler.Count - 2

                        Dim OTrackPtp1 As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j)).Pt
                        Dim OTrackPtp2 As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j)).Pt2
                        Dim OTrackPt22p1 As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j + 1)).Pt
                        Dim OTrackPt22p2 As ObjLib.Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j + 1)).Pt2
                        If ObjLib.GeometryHelpers.intersection_line_line_no_bbox(OTrackPtp1, OTrackPtp2, OTrackPt22p1, OTrackPt22p2, militart, kesisimvar) Then
                            Dim d1 As Double = Math.Sqrt((OTrackPtp1.X - OTrackPtp2.X) ^ 2 + (OTrackPtp1.Y - OTrackPtp2.Y) ^ 2 + (OTrackPtp1.Z - OTrackPtp2.Z) ^ 2)
                            Dim d2 As Double = Math.Sqrt((OTrackPtp1.X - militart.X) ^ 2 + (OTrackPtp1.Y - militart.Y) ^ 2 + (OTrackPtp1.Z - militart.Z) ^ 2)
                            Dim d3 As Double = Math.Sqrt((militart.X - OTrackPtp2.X) ^ 2 + (militart.Y - OTrackPtp2.Y) ^ 2 + (militart.Z - OTrackPtp2.Z) ^ 2)

                            ' The same between-the-ends test as above is used, but with a looser
                            ' tolerance of 64 / ScaleFactor.X, so crossings slightly past a
                            ' track's current Pt2 still count. Example: ScaleFactor.X = 32 allows
                            ' 2 world units.
                            If Math.Abs(d1 - (d2 + d3)) < 64 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = True Then
                                Dim d12 As Double = Math.Sqrt((OTrackPt22p1.X - OTrackPt22p2.X) ^ 2 + (OTrackPt22p1.Y - OTrackPt22p2.Y) ^ 2 + (OTrackPt22p1.Z - OTrackPt22p2.Z) ^ 2)
                                d2 = Math.Sqrt((OTrackPt22p1.X - militart.X) ^ 2 + (OTrackPt22p1.Y - militart.Y) ^ 2 + (OTrackPt22p1.Z - militart.Z) ^ 2)
                                d3 = Math.Sqrt((militart.X - OTrackPt22p2.X) ^ 2 + (militart.Y - OTrackPt22p2.Y) ^ 2 + (militart.Z - OTrackPt22p2.Z) ^ 2)
                                If Math.Abs(d12 - (d2 + d3)) < 64 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = True Then
                                    RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j)).Pt2 = militart
                                    RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(j + 1)).Pt2 = militart
                                    snap_nokta = militart
                                    snaptracknokta = 6
                                    ResolveSnapPoint = True
                                    RibbonSetup.MainForm.OsnapCoord = snap_nokta

                                    Exit Function
                                End If
                            End If
                        End If
                    Next

                    ' When no pair crossed, an entity snap is tried first; otherwise the first
                    ' track's Pt2 is used with code 0. OsnapCoord is not updated on this last
                    ' path.
                    If snaptracknokta = 0 Then
                        If RibbonSetup.MainForm.OSNAP = True Then

                            EntityCommands.PickEntitiesAt(phead, wparam, snap_size, snap_size, aci, enyakinsnapno, snap_nokta_test, snap_current_point, snapno)
                            If snap_nokta_test = True Then
                                snap_nokta = snap_current_point
                                snaptracknokta = snapno
                                ResolveSnapPoint = True
                                RibbonSetup.MainForm.OsnapCoord = snap_current_point
                                RibbonSetup.MainForm.OTrackPtler.Clear()
                                My.Forms.MainForm.RedrawTimer.Enabled = True
                                Exit Function
                            End If

                        End If
                        snap_nokta = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(0)).Pt2
                        snaptracknokta = 0
                        ResolveSnapPoint = True
                        Exit Function
                    End If
                End If
            End If

            ' Grid snap is the last stage. It needs SNAP on, nothing resolved yet and
            ' EntityCommands.ViewCount of 0. Z is rounded with GRID_SIZE.Y as its cell size.
            If RibbonSetup.MainForm.SNAP = True And ResolveSnapPoint = False And EntityCommands.ViewCount = 0 Then
                Dim x_step_half As Double = RibbonSetup.MainForm.GRID_SIZE.X / 2
                Dim y_step_half As Double = RibbonSetup.MainForm.GRID_SIZE.Y / 2
                Dim z_step_half As Double = y_step_half
                Dim x_step_rest As Double = 1
                Dim y_step_rest As Double = 1
                ' Each axis is rounded as in the mode-3 branch: floor to the grid, then step up
                ' when the remainder is half a cell or more. Example: grid 10 × 10 and P (27, 12)
                ' give remainders 7 and 2, so the grid point is (30, 10).
                x_step_rest = P.X - Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X

                y_step_rest = P.Y - Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                Dim z_step_rest As Double = P.Z - Int(P.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                Dim grid_pt As ObjLib.Vector
                If x_step_rest < x_step_half Then
                    grid_pt.X = Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X
                Else
                    grid_pt.X = Int(P.X / RibbonSetup.MainForm.GRID_SIZE.X) * RibbonSetup.MainForm.GRID_SIZE.X + RibbonSetup.MainForm.GRID_SIZE.X
                End If
                If y_step_rest < y_step_half Then
                    grid_pt.Y = Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                Else
                    grid_pt.Y = Int(P.Y / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y + RibbonSetup.MainForm.GRID_SIZE.Y
                End If
                If z_step_rest < z_step_half Then
                    grid_pt.Z = Int(P.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y
                Else
                    grid_pt.Z = Int(P.Z / RibbonSetup.MainForm.GRID_SIZE.Y) * RibbonSetup.MainForm.GRID_SIZE.Y + RibbonSetup.MainForm.GRID_SIZE.Y
                End If
                ' Modes 1500 and 1502 skip grid snap until at least two points exist.
                If (RibbonSetup.MainForm.DrawingMode <> 1500 AndAlso RibbonSetup.MainForm.DrawingMode <> 1502) OrElse RibbonSetup.MainForm.CadPolylinePoints.Count >= 2 Then
                    If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Or RibbonSetup.MainForm.CadPolylinePoints.Count > 1 = True Then

                        Select Case RibbonSetup.MainForm.DrawingMode
                            Case 1, 2, 3, 300
                                ' Under ortho, only the coordinate that runs along the chosen
                                ' ortho line is gridded: Y when ortho locked to the vertical
                                ' (irtifa_degistime), otherwise X. The other coordinate stays on
                                ' the ortho line, and newMousePt is left alone. Mode 2 with
                                ' sub-mode 1, which is exempt from ortho, takes the full grid
                                ' point.
                                If RibbonSetup.MainForm.ORTHO = True Then
                                    If RibbonSetup.MainForm.DrawingMode = 2 And RibbonSetup.MainForm.DrawingMode_alt = 1 Then
                                        snap_nokta = grid_pt
                                        RibbonSetup.MainForm.newMousePt = snap_nokta
                                    ElseIf irtifa_degistime = True Then
                                        snap_nokta.Y = grid_pt.Y
                                    Else
                                        snap_nokta.X = grid_pt.X
                                    End If
                                Else
                                    snap_nokta = grid_pt
                                    RibbonSetup.MainForm.newMousePt = snap_nokta
                                End If
                            Case Else
                                snap_nokta = grid_pt
                                RibbonSetup.MainForm.newMousePt = snap_nokta
                        End Select
                    Else
                        snap_nokta = grid_pt
                        RibbonSetup.MainForm.newMousePt = snap_nokta
                    End If

                    ' RawCoord follows the grid point only when CadCommandHelper.CursorTimer is
                    ' Nothing.
                    If CadCommandHelper.CursorTimer Is Nothing Then
                        RibbonSetup.MainForm.RawCoord = snap_nokta
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Finds the two points where lines from P touch the circle centred at P1 with radius r.
        ''' When P lies strictly inside the circle (squared distance below r²), both outputs are set
        ''' to (−1,−1,0) and False is returned. Otherwise the tangent length dq = √(d² − r²) becomes
        ''' the radius of a second circle around P. The tangent points are where the two circles
        ''' cross, because a tangent meets the radius at a right angle.
        ''' </summary>
        Public Function GetTangentPoints(ByVal P1 As ObjLib.Vector, ByVal r As Single, ByVal P As ObjLib.Vector, ByRef Rp1 As ObjLib.Vector, ByRef Rp2 As ObjLib.Vector) As Boolean

            Dim dx As Double = P1.X - P.X
            Dim dy As Double = P1.Y - P.Y
            Dim dxs As Double = dx * dx
            Dim dys As Double = dy * dy
            Dim ds As Double = dxs + dys
            If ds < r * r Then
                Rp1 = New ObjLib.Vector(-1, -1, 0)
                Rp2 = New ObjLib.Vector(-1, -1, 0)
                GetTangentPoints = False
                Exit Function
            End If

            ' Example: centre (0,0), r = 3, P (5,0): d² = 25 and dq = 4. IntersectCircles then
            ' gives (1.8, −2.4) and (1.8, 2.4), each 3 from the centre and 4 from P.
            Dim dq As Double = Math.Sqrt(ds - r * r)

            ' IntersectCircles returns an Integer count, and True is returned for either 1 or 2
            ' crossings.
            If IntersectCircles(P1.X, P1.Y, r, P.X, P.Y, dq, Rp1, Rp2) Then
                GetTangentPoints = True
            Else
                GetTangentPoints = False
            End If
        End Function

        ''' <summary>
        ''' Intersects the circle at (X1, Y1) with radius r and the circle at (X2, Y2) with radius
        ''' dq, carrying every coordinate at single precision, and narrows the results to Single as
        ''' well. It returns 0 with NaN points when the circles are apart, when one lies inside the
        ''' other, or when they coincide. It returns 1 when they touch externally and 2 otherwise.
        ''' </summary>
        Private Function IntersectCircles(ByVal X1 As Single, ByVal Y1 As Single, ByVal r As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal dq As Single, ByRef Rp1 As ObjLib.Vector, ByRef Rp2 As ObjLib.Vector) As Integer
            Dim dx As Single = X1 - X2
            Dim dy As Single = Y1 - Y2
            Dim dc As Double = Math.Sqrt(dx * dx + dy * dy)
            If dc > r + dq Then
                Rp1 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                Rp2 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                IntersectCircles = 0
                Exit Function
            ElseIf dc < Math.Abs(r - dq) Then
                Rp1 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                Rp2 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                IntersectCircles = 0
                Exit Function
            ElseIf (dc = 0) AndAlso (r = dq) Then
                Rp1 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                Rp2 = New ObjLib.Vector(Double.NaN, Double.NaN, 0)
                IntersectCircles = 0
                Exit Function
            End If

            ' a1 is the distance from the first centre to the chord's midpoint along the line
            ' between the centres, and h is half the chord length. The two points sit ±h
            ' perpendicular to that line. Example from above: dc = 5, a1 = (9 − 16 + 25)/10 = 1.8,
            ' h = √(9 − 3.24) = 2.4, base point (1.8, 0).
            Dim a1 As Double = (r * r - dq * dq + dc * dc) / (2 * dc)
            Dim h As Double = Math.Sqrt(r * r - a1 * a1)
            Dim P1 As Double = X1 + a1 * (X2 - X1) / dc
            Dim P2_ As Double = Y1 + a1 * (Y2 - Y1) / dc

            Rp1 = New ObjLib.Vector(CSng(P1 + h * (Y2 - Y1) / dc), CSng(P2_ - h * (X2 - X1) / dc), 0)

            Rp2 = New ObjLib.Vector(CSng(P1 - h * (Y2 - Y1) / dc), CSng(P2_ + h * (X2 - X1) / dc), 0)
            ' The touching case is decided by exact floating-point equality with r + dq. Any other
            ' result returns 2, even when the two points nearly coincide.
            If dc = r + dq Then
                IntersectCircles = 1
            Else
                IntersectCircles = 2
            End If
        End Function

    End Module
End Namespace
