' Computes intersections between every pair of distinct entities in a collection, choosing a
' helper routine of EntityCommands from the types of the two entities. Rays and construction lines
' have no end, so each is turned into a temporary Line that reaches 10000 units from its start
' point. Polylines, splines and ellipses are often reduced to the straight segments between their
' stored vertices. Each helper call receives a segment, the other entity, an owner that is the
' outer entity of the pair, and either -1 or the index of the segment within that owner. Every
' ordered pair is visited, so two entities are processed twice, once from each side, and the whole
' pass runs inside a Try whose empty Catch discards any error.
Option Compare Text
Imports ObjLib
Namespace App
Partial Module EntityCommands
    ''' <summary>
    ''' w is an untyped Collection, so x and ent are Object, and efv(), EnK and the assignments to
    ''' typed locals are resolved at run time. An element that lacks these members, or that cannot
    ''' be converted to the type its Case expects, raises an exception that ends the whole pass. An
    ''' entity whose efv() value matches no Case is skipped, both as an outer entity and as a
    ''' partner.
    ''' </summary>
    Public Sub IntersectAll(ByVal w As Collection)

        ' The Try wraps both loops, so one failure abandons every remaining pair, not just the
        ' current one. Nothing here undoes the work that helpers finished before the failure.
        Try

            ' The outer loop picks the entity whose type chooses the branch, and each branch walks
            ' the same collection again for partners. With n entries that all have different keys
            ' there are n*(n-1) ordered pairings. For example, 3 entities give 6 pairings.
            For Each x In w

                ' efv() is called once for each outer entity, and each partner's efv() is read
                ' again inside every branch.
                Select Case x.efv()

                    ' A LINE needs no conversion, so la is passed both as the segment and as the
                    ' owner, with -1 because it is a single piece.
                    Case EntityType.LINE
                        Dim la As Line = x
                        For Each ent In w
                            ' Comparing keys keeps an entity from being paired with itself. Two
                            ' entries that share an EnK value are never intersected either. If EnK
                            ' holds strings, Option Compare Text makes this test ignore case.
                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv
                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' Line against line hands la to the helper twice, once as
                                        ' the segment and once as the owner.
                                        AddLineIntersections(la, l2, la)

                                    ' A ray is stood in for by a segment that runs from StartPt
                                    ' for 10000 units in the direction of EndPt, so crossings
                                    ' farther out than that are not reached. For example, start
                                    ' (0,0,0), end (3,4,0) and a unit nv of (0.6,0.8,0) give b =
                                    ' (6000,8000,0).
                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        AddLineIntersections(la, ln, la)

                                    ' A construction line becomes a segment that runs 10000 units
                                    ' each way from StartPt, 20000 units in total. With StartPt
                                    ' (5,0,0) and a unit nv of (1,0,0), the ends are (-9995,0,0)
                                    ' and (10005,0,0).
                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddLineIntersections(la, ln, la)

                                    ' Curved and multi-segment partners each go to their own
                                    ' helper with the whole line, la as owner and -1.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        AddPolyLineIntersections(la, pl, la, -1)

                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        AddLineCircleIntersections(la, ci, la, -1)

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        AddArcIntersections(la, ar, la, -1)

                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        AddSplineIntersections(la, sp, la, -1)

                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        AddEllipseIntersections(la, el, la, -1)

                                End Select
                            End If
                        Next

                    ' The outer ray is converted to ln once, before the inner loop, and that
                    ' segment is reused for every partner. The owner passed on is ry, the RayLine
                    ' itself, not the temporary Line.
                    Case EntityType.RAY
                        Dim ry As RayLine = x
                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                        Dim b = ry.StartPt + 10000 * nv
                        Dim ln As New Line
                        ln.StartPt = ry.StartPt
                        ln.EndPt = b
                        For Each ent In w
                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' The ray's segment comes first and the partner line
                                        ' second, so the argument order follows the outer entity.
                                        AddLineIntersections(ln, l2, ry)

                                    ' A partner ray gets its own segment, ln2. The names nn and b2
                                    ' are used because nv and b are already declared in the
                                    ' enclosing Case block, and VB does not allow a nested block
                                    ' to redeclare them.
                                    Case EntityType.RAY
                                        Dim ry2 As RayLine = ent
                                        Dim nn = (ry2.EndPt - ry2.StartPt).norm()
                                        Dim b2 = ry2.StartPt + 10000 * nn
                                        Dim ln2 As New Line
                                        ln2.StartPt = ry2.StartPt
                                        ln2.EndPt = b2
                                        AddLineIntersections(ln, ln2, ry)

                                    ' A partner construction line is pushed out 10000 units both
                                    ' ways before it meets the outer ray's segment.
                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nn = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nn
                                        Dim b2 = rx.StartPt + 10000 * nn
                                        Dim ln2 As New Line
                                        ln2.StartPt = a
                                        ln2.EndPt = b2
                                        AddLineIntersections(ln, ln2, ry)

                                    ' Non-line partners receive the ray's segment whole, with ry
                                    ' as owner and -1.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        AddPolyLineIntersections(ln, pl, ry, -1)


                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        AddLineCircleIntersections(ln, ci, ry, -1)

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        AddArcIntersections(ln, ar, ry, -1)

                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        AddSplineIntersections(ln, sp, ry, -1)

                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        AddEllipseIntersections(ln, el, ry, -1)

                                End Select
                            End If
                        Next

                    ' The outer construction line is stretched to 20000 units once, before the
                    ' loop, and rx is the owner passed to every helper.
                    Case EntityType.XLINE
                        Dim rx As ConstLine = x
                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                        Dim a = rx.StartPt - 10000 * nv
                        Dim b = rx.StartPt + 10000 * nv
                        Dim ln As New Line
                        ln.StartPt = a
                        ln.EndPt = b
                        For Each ent In w
                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' A plain line partner is used as stored. Only the outer
                                        ' construction line is a temporary segment here.
                                        AddLineIntersections(ln, l2, rx)

                                    Case EntityType.RAY
                                        Dim ry2 As RayLine = ent
                                        Dim nn = (ry2.EndPt - ry2.StartPt).norm()
                                        Dim b2 = ry2.StartPt + 10000 * nn
                                        Dim ln2 As New Line
                                        ln2.StartPt = ry2.StartPt
                                        ln2.EndPt = b2
                                        AddLineIntersections(ln, ln2, rx)

                                    Case EntityType.XLINE
                                        ' a2 and b2 are needed because a and b already exist in
                                        ' the enclosing Case block.
                                        Dim rx2 As ConstLine = ent
                                        Dim nn = (rx2.EndPt - rx2.StartPt).norm()
                                        Dim a2 = rx2.StartPt - 10000 * nn
                                        Dim b2 = rx2.StartPt + 10000 * nn
                                        Dim ln2 As New Line
                                        ln2.StartPt = a2
                                        ln2.EndPt = b2
                                        AddLineIntersections(ln, ln2, rx)

                                    ' Every non-line partner gets the construction line's single
                                    ' segment with -1, so no segment index is passed.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        AddPolyLineIntersections(ln, pl, rx, -1)

                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        AddLineCircleIntersections(ln, ci, rx, -1)

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        AddArcIntersections(ln, ar, rx, -1)

                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        AddSplineIntersections(ln, sp, rx, -1)

                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        AddEllipseIntersections(ln, el, rx, -1)

                                End Select
                            End If
                        Next

                    ' The polyline's vertices are copied into allI starting at vertexler(1), so
                    ' allI holds Count-1 points. Consecutive points in allI form the segments that
                    ' are used against polyline, circle, arc, spline and ellipse partners. For
                    ' example, 4 vertices give 3 points and segments 0 and 1.
                    Case EntityType.POLYLINE
                        Dim pl As PolyLineObj = x
                        ' allI is declared with one slot and then sized by ReDim at once. Because
                        ' there is no Preserve, the first slot is discarded.
                        Dim allI(0) As Vector
                        ReDim allI(pl.vertexler.Count - 2)
                        For i = 1 To pl.vertexler.Count - 1
                            ' Each point is built as a new Vector from the X, Y and Z of the
                            ' vertex Location, so allI holds separate Vector objects, not the
                            ' vertex objects themselves.
                            allI(i - 1) = New Vector(pl.vertexler(i).Location.X, pl.vertexler(i).Location.Y, pl.vertexler(i).Location.Z)
                        Next
                        For Each ent In w

                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' A line partner is passed against the whole polyline pl.
                                        ' pl is also the owner, and the index is -1.
                                        AddPolyLineIntersections(l2, pl, pl, -1)

                                    ' Rays and construction lines are extended to finite segments
                                    ' exactly as in the other branches, then tested against the
                                    ' whole polyline.
                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        AddPolyLineIntersections(ln, pl, pl, -1)

                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddPolyLineIntersections(ln, pl, pl, -1)

                                    ' Against another polyline, each segment of pl is sent
                                    ' separately along with its index i. The helper receives pl as
                                    ' owner and the position of the segment in allI.
                                    Case EntityType.POLYLINE
                                        Dim pl2 As PolyLineObj = ent
                                        ' A single Line instance, lx, is reused for all segments.
                                        ' Its StartPt and EndPt are overwritten on each pass
                                        ' before the helper is called.
                                        Dim lx As New Line
                                        ' allI.Count - 2 is the index of the last segment's start
                                        ' point, so with 3 points i runs from 0 to 1. If allI has
                                        ' fewer than two points, the loop body never runs.
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddPolyLineIntersections(lx, pl2, pl, i)
                                        Next

                                    ' Circle, arc, spline and ellipse partners follow the same
                                    ' pattern: one call per polyline segment, with pl as owner and
                                    ' i as the segment index.
                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, pl, i)
                                        Next

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, pl, i)
                                        Next

                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddSplineIntersections(lx, sp, pl, i)
                                        Next

                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddEllipseIntersections(lx, el, pl, i)
                                        Next

                                End Select
                            End If

                        Next

                    ' A circle is not broken into segments. Line, ray and construction line
                    ' partners go whole to AddLineCircleIntersections, with ci as target and owner
                    ' and -1.
                    Case EntityType.CIRCLE
                        Dim ci As Circle = x

                        For Each ent In w

                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        AddLineCircleIntersections(l2, ci, ci, -1)

                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        AddLineCircleIntersections(ln, ci, ci, -1)

                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddLineCircleIntersections(ln, ci, ci, -1)

                                    ' A polyline partner is flattened here in the same way as the
                                    ' outer POLYLINE branch, from vertexler(1) onward, and each
                                    ' segment is tested against ci. The index stays -1 on every
                                    ' call, so the segments are not told apart.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(pl.vertexler.Count - 2)
                                        For i = 1 To pl.vertexler.Count - 1
                                            allI(i - 1) = New Vector(pl.vertexler(i).Location.X, pl.vertexler(i).Location.Y, pl.vertexler(i).Location.Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, ci, -1)
                                        Next

                                    ' Circle against circle or arc goes to AddIntersectionPoints,
                                    ' with ci first and as owner, instead of going through line
                                    ' segments.
                                    Case EntityType.CIRCLE
                                        Dim ci2 As Circle = ent
                                        AddIntersectionPoints(ci, ci2, ci)

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        AddIntersectionPoints(ci, ar, ci)

                                    ' Spline vertexler entries carry X, Y and Z directly, not
                                    ' through Location. Here the spline is reduced to the straight
                                    ' segments between its stored points, from index 1 onward.
                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(sp.vertexler.Count - 2)
                                        For i = 1 To sp.vertexler.Count - 1
                                            allI(i - 1) = New Vector(sp.vertexler(i).X, sp.vertexler(i).Y, sp.vertexler(i).Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, ci, -1)
                                        Next

                                    ' An ellipse partner is handled like the spline: its stored
                                    ' points are joined into segments, and each segment is tested
                                    ' against ci with -1.
                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(el.vertexler.Count - 2)
                                        For i = 1 To el.vertexler.Count - 1
                                            allI(i - 1) = New Vector(el.vertexler(i).X, el.vertexler(i).Y, el.vertexler(i).Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, ci, -1)
                                        Next

                                End Select
                            End If

                        Next


                    ' An arc is not broken into segments. It is the target and owner of every call
                    ' in this branch, and every call passes -1.
                    Case EntityType.ARC
                        Dim ar As ArcEntity = x

                        For Each ent In w

                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' A plain line partner goes to AddArcIntersections with
                                        ' the arc as target and owner.
                                        AddArcIntersections(l2, ar, ar, -1)

                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        ' A ray's finite segment reaches the arc through
                                        ' AddLineCircleIntersections, with ar as both target and
                                        ' owner.
                                        AddLineCircleIntersections(ln, ar, ar, -1)

                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddLineCircleIntersections(ln, ar, ar, -1)

                                    ' A polyline partner is broken into segments from vertexler(1)
                                    ' onward, and each segment is sent to AddArcIntersections with
                                    ' -1.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(pl.vertexler.Count - 2)
                                        For i = 1 To pl.vertexler.Count - 1
                                            allI(i - 1) = New Vector(pl.vertexler(i).Location.X, pl.vertexler(i).Location.Y, pl.vertexler(i).Location.Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, ar, -1)
                                        Next

                                    ' Circle and arc partners go to AddIntersectionPoints with ar
                                    ' first and as owner, which mirrors the CIRCLE branch.
                                    Case EntityType.CIRCLE
                                        Dim ci2 As Circle = ent
                                        AddIntersectionPoints(ar, ci2, ar)

                                    Case EntityType.ARC
                                        Dim ar2 As ArcEntity = ent
                                        AddIntersectionPoints(ar, ar2, ar)

                                    ' Spline and ellipse partners are reduced to segments between
                                    ' their stored points, and each segment is tested against the
                                    ' arc with -1.
                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(sp.vertexler.Count - 2)
                                        For i = 1 To sp.vertexler.Count - 1
                                            allI(i - 1) = New Vector(sp.vertexler(i).X, sp.vertexler(i).Y, sp.vertexler(i).Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, ar, -1)
                                        Next

                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        Dim lx As New Line
                                        Dim allI(0) As Vector
                                        ReDim allI(el.vertexler.Count - 2)
                                        For i = 1 To el.vertexler.Count - 1
                                            allI(i - 1) = New Vector(el.vertexler(i).X, el.vertexler(i).Y, el.vertexler(i).Z)
                                        Next
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, ar, -1)
                                        Next

                                End Select
                            End If

                        Next

                    ' The outer spline's points are copied into allI once, before the loop,
                    ' starting at vertexler(1). Line-like partners are tested against the whole
                    ' spline with -1, while every other partner is tested segment by segment with
                    ' index i.
                    Case EntityType.SPLINE
                        Dim sp As Spline = x
                        Dim allI(0) As Vector
                        ReDim allI(sp.vertexler.Count - 2)
                        For i = 1 To sp.vertexler.Count - 1
                            allI(i - 1) = New Vector(sp.vertexler(i).X, sp.vertexler(i).Y, sp.vertexler(i).Z)
                        Next
                        For Each ent In w

                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' A plain line partner is passed whole against sp, which
                                        ' is also the owner.
                                        AddSplineIntersections(l2, sp, sp, -1)

                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        ' Rays and construction lines meet the spline through
                                        ' AddSplineIntersections with the spline itself as
                                        ' both target and owner. Their segments are cut off at
                                        ' 10000 units like everywhere else.
                                        AddSplineIntersections(ln, sp, sp, -1)

                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddSplineIntersections(ln, sp, sp, -1)

                                    ' Segment i of the spline goes against the whole polyline pl,
                                    ' with sp as owner. The polyline's own segments are not formed
                                    ' here.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddPolyLineIntersections(lx, pl, sp, i)
                                        Next

                                    ' Circle and arc partners get one call for each spline
                                    ' segment, and each call carries that segment's index.
                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, sp, i)
                                        Next

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, sp, i)
                                        Next

                                    ' Spline against spline forms segments of the outer spline
                                    ' only, and sp2 is passed whole. The other direction is
                                    ' covered when sp2 becomes the outer entity.
                                    Case EntityType.SPLINE
                                        Dim sp2 As Spline = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddSplineIntersections(lx, sp2, sp, i)
                                        Next

                                    ' Ellipse partners are handled the same way, with each spline
                                    ' segment sent to AddEllipseIntersections together with its
                                    ' index.
                                    Case EntityType.ELLIPSE
                                        Dim el As Ellipse = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddEllipseIntersections(lx, el, sp, i)
                                        Next

                                End Select
                            End If

                        Next

                    ' The outer ellipse's stored points are copied into allI from vertexler(1)
                    ' onward, before the inner loop, and the same copy serves every partner.
                    Case EntityType.ELLIPSE
                        Dim el As Ellipse = x
                        Dim allI(0) As Vector
                        ReDim allI(el.vertexler.Count - 2)
                        For i = 1 To el.vertexler.Count - 1
                            allI(i - 1) = New Vector(el.vertexler(i).X, el.vertexler(i).Y, el.vertexler(i).Z)
                        Next
                        For Each ent In w

                            If ent.EnK <> x.EnK Then
                                Select Case ent.efv()

                                    Case EntityType.LINE
                                        Dim l2 As Line = ent
                                        ' A plain line is passed against the whole ellipse with
                                        ' -1. Rays and construction lines go to
                                        ' AddEllipseIntersections with the ellipse.
                                        AddEllipseIntersections(l2, el, el, -1)

                                    Case EntityType.RAY
                                        Dim ry As RayLine = ent
                                        Dim nv = (ry.EndPt - ry.StartPt).norm()
                                        Dim b = ry.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = ry.StartPt
                                        ln.EndPt = b
                                        ' The ray's finite segment is tested against the whole
                                        ' ellipse. Intersections past 10000 units from the ray
                                        ' start are not covered.
                                        AddEllipseIntersections(ln, el, el, -1)

                                    Case EntityType.XLINE
                                        Dim rx As ConstLine = ent
                                        Dim nv = (rx.EndPt - rx.StartPt).norm()
                                        Dim a = rx.StartPt - 10000 * nv
                                        Dim b = rx.StartPt + 10000 * nv
                                        Dim ln As New Line
                                        ln.StartPt = a
                                        ln.EndPt = b
                                        AddEllipseIntersections(ln, el, el, -1)

                                    ' Polyline, circle, arc, spline and ellipse partners receive
                                    ' one call for each ellipse segment, with el as owner and i as
                                    ' the segment index.
                                    Case EntityType.POLYLINE
                                        Dim pl As PolyLineObj = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            ' With allI holding k points, this makes k-1 calls.
                                            ' For example, 5 points give segments 0 to 3.
                                            AddPolyLineIntersections(lx, pl, el, i)
                                        Next

                                    Case EntityType.CIRCLE
                                        Dim ci As Circle = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddLineCircleIntersections(lx, ci, el, i)
                                        Next

                                    Case EntityType.ARC
                                        Dim ar As ArcEntity = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddArcIntersections(lx, ar, el, i)
                                        Next

                                    Case EntityType.SPLINE
                                        Dim sp As Spline = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            AddSplineIntersections(lx, sp, el, i)
                                        Next

                                    ' Ellipse against ellipse forms segments of the outer ellipse
                                    ' only, and el2 is passed whole. The reverse pairing runs when
                                    ' el2 is the outer entity.
                                    Case EntityType.ELLIPSE
                                        Dim el2 As Ellipse = ent
                                        Dim lx As New Line
                                        For i = 0 To allI.Count - 2
                                            lx.StartPt = allI(i)
                                            lx.EndPt = allI(i + 1)
                                            ' lx is the same object for every i, so each call sees
                                            ' the endpoints set just before it.
                                            AddEllipseIntersections(lx, el2, el, i)
                                        Next

                                End Select
                            End If

                        Next

                End Select
            Next
            ' Setting w to Nothing clears only this ByVal parameter. The caller's Collection and
            ' its entities are not affected. This line is skipped when an exception jumps to the
            ' Catch.
            w = Nothing
        Catch ex As Exception

        End Try


    End Sub


End Module
End Namespace
