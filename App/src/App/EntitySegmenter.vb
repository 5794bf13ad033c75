Namespace App
''' <summary>
''' SegmentEntity is the entry point here. It calls TrimOverlappingEntities for the same entity and
''' then reads SelectionOps.ScratchCollection, building each stretch between crossings as a
''' SegmentlerStr in EntityCommands.Dimensions. Both subs branch on the entity type with matching
''' cases. The 10000-unit extents for rays and construction lines are written out separately in each
''' sub, so the two have to stay equal.
''' </summary>
Module EntitySegmenter

    ''' <summary>
    ''' A running number shared by every call and never reset in this module. It also advances for
    ''' pieces that are then dropped as zero length, so the stored numbers can have gaps.
    ''' </summary>
    Public SegmentCounter As Integer = 0
    ''' <summary>
    ''' Cuts w into pieces at the crossing points recorded for it. Each piece goes into
    ''' EntityCommands.Dimensions with the next SegmentCounter value, used both as its SecimID and
    ''' as its key. Types with no case here, such as Point, get no pieces.
    ''' </summary>
    Public Sub SegmentEntity(w As ObjLib.Entity)
        ' Runs the intersection search first. The crossing points that every case below reads from
        ' SelectionOps.ScratchCollection have to be in place before the pieces are built.
        TrimOverlappingEntities(w)
        ' Each case takes the same three steps: gather w's crossings into a keyed Collection, put
        ' them in order along the shape, then emit pieces between consecutive points. Only the
        ' ordering step differs. Straight shapes and each polyline or spline edge sort by distance
        ' from a start point, circle and ellipse sort by angle around the center, and the arc is
        ' walked in small angle steps.
        Select Case w.Type
            Case ObjLib.EntityType.Line
                ' The cast relies on the Select having matched Type, so the object behind w has to
                ' be of the class that its Type value names.
                Dim line = CType(w, ObjLib.Line)
                ' Holds this line's crossing points keyed "1", "2", … in the order
                ' ScratchCollection yields them. Key and position both start at 1, so key "k" is
                ' also at position k until the sort starts removing items.
                Dim paralelKesisimler As New Collection
                ' Counts matches and supplies the next key. Once the loop ends it equals
                ' paralelKesisimler.Count, and a line with no recorded crossings leaves it at 0.
                Dim kesisimSayisi As Integer = 0
                ' Only points whose owner ID matches w are taken. SelectionOps.ScratchCollection
                ' is read here but never cleared, so any points still in it under the same ID are
                ' used again. The keys "1", "2", … come from the counter because a Collection
                ' throws on a repeated key.
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    ' Matching is by ID, not by object reference, so any entity point whose Obje
                    ' carries w's ID contributes a crossing here.
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                ' Receives the crossings in sorted order. Items go in without keys, so later code
                ' reads them only by position or by For Each.
                Dim newparalelKesisimler As New Collection
                ' nd2 is declared outside the loops and simply overwritten for each candidate.
                ' Only its comparison with kkd2 matters.
                Dim nd2 As Double
                ' The sort reference point. For a line it is StartPt, so the first point taken is
                ' the crossing nearest the start and the pieces then follow the line's direction.
                Dim vec = line.StartPt
                ' A selection sort by distance from vec. Each pass moves the nearest remaining
                ' point into newparalelKesisimler, so the points come out in order along the line
                ' from StartPt. n points take n passes of up to n comparisons each. Because the
                ' test is a strict <, a tie keeps the lower index.
                While paralelKesisimler.Count <> 0
                    ' 1e13 is only the starting value for the minimum. A point is picked only if
                    ' its norm2 from vec is below it; otherwise altindex stays 0.
                    Dim kkd2 As Double = 10000000000000.0
                    ' altindex keeps the 1-based position of the nearest candidate seen so far in
                    ' this pass.
                    Dim altindex As Integer = 0
                    ' The scan runs over the current, shrinking collection, so i always refers to
                    ' positions after earlier removals.
                    For i As Integer = 1 To paralelKesisimler.Count
                        ' The difference vector's norm2 is the only measure used. The sort
                        ' compares these values only with each other, so only their relative size
                        ' counts.
                        Dim vec2 As ObjLib.Vector = vec - paralelKesisimler(i)
                        nd2 = vec2.norm2()
                        ' The strict comparison means that of two crossings at equal distance, the
                        ' one found first in the collection is taken first.
                        If nd2 < kkd2 Then
                            kkd2 = nd2
                            altindex = i
                        End If
                    Next
                    ' Appending in pick order is what makes newparalelKesisimler the sorted
                    ' sequence. The point is copied out before its slot is removed.
                    newparalelKesisimler.Add(paralelKesisimler(altindex))
                    ' Remove with an Integer argument removes by 1-based position, not by key, so
                    ' the index found above is the one removed.
                    paralelKesisimler.Remove(altindex)
                End While
                ' Example: a line from (0,0,0) to (10,0,0) crossed at (7,0,0) and (3,0,0) gives
                ' the pieces 0–3 and 3–7 here and 7–10 below. That uses three SegmentCounter
                ' values.
                Dim sayac As Integer = 0
                ' ilk carries the start of the next piece from one loop pass to the next.
                Dim ilk As New ObjLib.Vector(0, 0, 0)
                ' Each sorted crossing closes the piece that began at ilk. Every piece built in
                ' this loop holds exactly two vectors, start then end.
                For Each vec3 As ObjLib.Vector In newparalelKesisimler
                    ' ilk starts at the origin only as a placeholder. The first pass replaces it
                    ' with StartPt, so the first piece begins at the line's start.
                    If sayac = 0 Then ilk = line.StartPt
                    ' sayac only marks the first pass. Pieces are numbered by SegmentCounter, not
                    ' by sayac.
                    sayac += 1
                    ' A fresh SegmentlerStr per piece, so every entry stored in Dimensions is its
                    ' own object even though all of them share Obje = line.
                    Dim seg2 As New ObjLib.SegmentlerStr
                    ' Obje ties the piece back to the source entity, which is all the pieces of
                    ' one line have in common.
                    seg2.Obje = line
                    seg2.points = New Collection
                    ' The start point goes in first and the end point second. Later readers of
                    ' points get them in that order.
                    seg2.points.Add(ilk)
                    seg2.points.Add(vec3)
                    ' The counter is advanced before the zero-length test. For a kept piece,
                    ' SecimID and the Dimensions key are therefore the same number.
                    SegmentCounter += 1
                    ' SecimID is set even on a piece that the next line may discard.
                    seg2.SecimID = SegmentCounter
                    ' A crossing exactly at ilk makes a zero-length piece, for example one at
                    ' StartPt or two equal crossings. Such a piece is dropped by exact coordinate
                    ' equality, but its number has already been used.
                    If ilk.X = vec3.X And ilk.Y = vec3.Y And ilk.Z = vec3.Z Then seg2 = Nothing Else EntityCommands.Dimensions.Add(seg2, SegmentCounter)
                    ' ilk moves to this crossing whether or not the piece was kept. The next piece
                    ' therefore always starts at the latest crossing in sorted order.
                    ilk = vec3
                Next
                ' The tail piece is built after the loop, so a line produces one more candidate
                ' piece than it has crossings before zero-length pieces are dropped.
                Dim seg As New ObjLib.SegmentlerStr
                seg.Obje = line
                seg.points = New Collection
                ' With no crossings, the single piece is the whole line from StartPt to EndPt.
                If newparalelKesisimler.Count = 0 Then seg.points.Add(line.StartPt) Else seg.points.Add(ilk)
                ' Every tail piece of a line ends at EndPt.
                seg.points.Add(line.EndPt)
                ' The tail takes the next counter value, so its number is higher than that of
                ' every other piece of this line.
                SegmentCounter += 1
                seg.SecimID = SegmentCounter
                ' The same zero-length rule applies to the tail piece: a crossing exactly at EndPt
                ' leaves no tail.
                If ilk.X = line.EndPt.X And ilk.Y = line.EndPt.Y And ilk.Z = line.EndPt.Z Then seg = Nothing Else EntityCommands.Dimensions.Add(seg, SegmentCounter)
                ' Only the local collections are released. The stored pieces keep their own points
                ' Collections, which are separate objects.
                paralelKesisimler = Nothing
                newparalelKesisimler = Nothing
            ' The same steps as the Line case. The only difference is the tail, which ends at a
            ' point 10000 units along the ray instead of at EndPt, so EndPt here only gives the
            ' direction.
            Case ObjLib.EntityType.RayLine
                Dim RayLine = CType(w, ObjLib.RayLine)
                Dim paralelKesisimler As New Collection
                Dim kesisimSayisi As Integer = 0
                ' In TrimOverlappingEntities the ray's crossings are found against a temporary
                ' 10000-unit Line, while the ray itself is passed as the third argument. That is
                ' why the ID filter here matches the ray.
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                Dim newparalelKesisimler As New Collection
                Dim nd2 As Double
                ' Sorting from StartPt puts the crossings in order of distance along the ray.
                Dim vec = RayLine.StartPt
                ' The same selection sort as the Line case, over this ray's crossings.
                While paralelKesisimler.Count <> 0
                    Dim kkd2 As Double = 10000000000000.0
                    Dim altindex As Integer = 0
                    For i As Integer = 1 To paralelKesisimler.Count
                        Dim vec2 As ObjLib.Vector = vec - paralelKesisimler(i)
                        nd2 = vec2.norm2()
                        If nd2 < kkd2 Then
                            kkd2 = nd2
                            altindex = i
                        End If
                    Next
                    ' The nearest remaining crossing is appended, and its slot is removed on the
                    ' next line by its 1-based position.
                    newparalelKesisimler.Add(paralelKesisimler(altindex))
                    paralelKesisimler.Remove(altindex)
                End While
                Dim sayac As Integer = 0
                Dim ilk As New ObjLib.Vector(0, 0, 0)
                ' Each sorted crossing closes the piece from ilk to it, as for a line.
                For Each vec3 As ObjLib.Vector In newparalelKesisimler
                    ' The first piece of a ray starts at the ray's own StartPt.
                    If sayac = 0 Then ilk = RayLine.StartPt
                    sayac += 1
                    Dim seg2 As New ObjLib.SegmentlerStr
                    seg2.Obje = RayLine
                    seg2.points = New Collection
                    seg2.points.Add(ilk)
                    seg2.points.Add(vec3)
                    ' As for a line, the number is used up even if the piece turns out to have
                    ' zero length.
                    SegmentCounter += 1
                    seg2.SecimID = SegmentCounter
                    ' A crossing that equals ilk on all three coordinates yields no piece for this
                    ' step.
                    If ilk.X = vec3.X And ilk.Y = vec3.Y And ilk.Z = vec3.Z Then seg2 = Nothing Else EntityCommands.Dimensions.Add(seg2, SegmentCounter)
                    ' ilk advances to this crossing for the next piece or the tail.
                    ilk = vec3
                Next
                Dim seg As New ObjLib.SegmentlerStr
                seg.Obje = RayLine
                seg.points = New Collection
                ' With no crossings, the single piece spans StartPt to the cut-off point computed
                ' below.
                If newparalelKesisimler.Count = 0 Then seg.points.Add(RayLine.StartPt) Else seg.points.Add(ilk)
                ' The ray is cut off 10000 units from StartPt along its direction. This matches
                ' the end TrimOverlappingEntities uses when it searches for crossings, so both
                ' places have to change together. If norm returns a unit vector, a ray from
                ' (0,0,0) through (3,4,0) ends at (6000,8000,0).
                Dim dir As ObjLib.Vector = RayLine.EndPt - RayLine.StartPt
                Dim ndir As ObjLib.Vector = dir.norm
                Dim ls2 As ObjLib.Vector = RayLine.StartPt + 10000.0 * (ndir)
                seg.points.Add(ls2)
                ' The tail's number follows the last middle piece.
                SegmentCounter += 1
                seg.SecimID = SegmentCounter
                ' A crossing exactly at the cut-off point leaves no tail, by the same
                ' exact-equality test as the line.
                If ilk.X = ls2.X And ilk.Y = ls2.Y And ilk.Z = ls2.Z Then seg = Nothing Else EntityCommands.Dimensions.Add(seg, SegmentCounter)
                paralelKesisimler = Nothing
                newparalelKesisimler = Nothing
            ' Treated as a 20000-unit segment centered on StartPt, so crossings behind StartPt are
            ' found and ordered as well, unlike the ray.
            Case ObjLib.EntityType.ConstLine
                Dim ConstLine = CType(w, ObjLib.ConstLine)

                ' EndPt only fixes the direction here. Its distance from StartPt has no effect on
                ' le1 or le2.
                Dim dir As ObjLib.Vector = ConstLine.EndPt - ConstLine.StartPt
                ' ndir scales the fixed 10000-unit offsets, so le1 and le2 are that distance from
                ' StartPt only if norm returns a unit vector.
                Dim ndir As ObjLib.Vector = dir.norm

                ' The construction line is treated as a segment from 10000 units behind StartPt to
                ' 10000 units ahead of it. This is the same segment TrimOverlappingEntities
                ' searched. Sorting from le1 orders the points along ndir.
                Dim le1 As ObjLib.Vector = ConstLine.StartPt - 10000.0 * (ndir)
                Dim le2 As ObjLib.Vector = ConstLine.StartPt + 10000.0 * (ndir)
                ' The same keyed collection of this construction line's crossings as in the other
                ' straight cases.
                Dim paralelKesisimler As New Collection
                Dim kesisimSayisi As Integer = 0
                ' The ID filter picks the points recorded with the construction line as owner,
                ' whichever candidate produced them.
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                Dim newparalelKesisimler As New Collection
                Dim nd2 As Double
                ' Sorting from le1 rather than StartPt lets crossings on both sides of StartPt
                ' come out in a single pass from the far back end.
                Dim vec = le1
                ' The same selection sort as the line case, with le1 as the reference point.
                While paralelKesisimler.Count <> 0
                    Dim kkd2 As Double = 10000000000000.0
                    Dim altindex As Integer = 0
                    For i As Integer = 1 To paralelKesisimler.Count
                        Dim vec2 As ObjLib.Vector = vec - paralelKesisimler(i)
                        nd2 = vec2.norm2()
                        If nd2 < kkd2 Then
                            kkd2 = nd2
                            altindex = i
                        End If
                    Next
                    newparalelKesisimler.Add(paralelKesisimler(altindex))
                    paralelKesisimler.Remove(altindex)
                End While
                Dim sayac As Integer = 0
                Dim ilk As New ObjLib.Vector(0, 0, 0)
                ' Each sorted crossing closes the piece from ilk, so the first piece runs from le1
                ' to the crossing nearest it.
                For Each vec3 As ObjLib.Vector In newparalelKesisimler
                    ' The first piece starts at le1, the far end behind StartPt.
                    If sayac = 0 Then ilk = le1
                    sayac += 1
                    Dim seg2 As New ObjLib.SegmentlerStr
                    seg2.Obje = ConstLine
                    seg2.points = New Collection
                    seg2.points.Add(ilk)
                    seg2.points.Add(vec3)
                    ' Pieces of the construction line are numbered in order from le1 toward le2.
                    SegmentCounter += 1
                    seg2.SecimID = SegmentCounter
                    ' As for the line, a piece whose two ends are exactly equal is dropped after
                    ' its number is taken.
                    If ilk.X = vec3.X And ilk.Y = vec3.Y And ilk.Z = vec3.Z Then seg2 = Nothing Else EntityCommands.Dimensions.Add(seg2, SegmentCounter)
                    ' ilk advances whether or not the piece was stored.
                    ilk = vec3
                Next
                Dim seg As New ObjLib.SegmentlerStr
                seg.Obje = ConstLine
                seg.points = New Collection
                ' With no crossings, the single piece spans le1 to le2.
                If newparalelKesisimler.Count = 0 Then seg.points.Add(le1) Else seg.points.Add(ilk)
                ' Every tail piece of a construction line ends at le2.
                seg.points.Add(le2)
                SegmentCounter += 1
                seg.SecimID = SegmentCounter
                ' A crossing exactly at le2 leaves no tail piece.
                If ilk.X = le2.X And ilk.Y = le2.Y And ilk.Z = le2.Z Then seg = Nothing Else EntityCommands.Dimensions.Add(seg, SegmentCounter)
                paralelKesisimler = Nothing
                newparalelKesisimler = Nothing
            ' Unlike the straight cases, crossings are grouped by their edge index No. Pieces run
            ' through the vertices between crossings, so one piece can hold many points.
            Case ObjLib.EntityType.PolyLine
                Dim PolyLineObj = CType(w, ObjLib.PolyLineObj)

                ' seg is the piece kept open across passes of the vertex loop. The pass with s = 0
                ' opens it, so it is set whenever later code in the loop uses it.
                Dim seg As ObjLib.SegmentlerStr = Nothing
                Dim ilkt As New ObjLib.Vector(0, 0, 0)
                ' kontrolSegment records whether a piece is open. It goes back to False only when
                ' the last vertex closes the final piece.
                Dim kontrolSegment As Boolean = False

                ' vertexler is rebuilt only when it is Nothing; an existing list is used as it is.
                If PolyLineObj.vertexler Is Nothing Then PolyLineObj.regenVertex()
                ' Sized by the ReDim below. For five stored vertices, svert gets four points,
                ' svert(0) to svert(3), copied from vertexler(1) to vertexler(4).
                Dim svert(0) As ObjLib.Vector
                ' svert is a 0-based copy of the 1-based vertexler, so svert(i - 1) holds
                ' vertexler(i). That way svert(s) is the start of edge s, the index that crossing
                ' points are tagged with.
                ReDim svert(PolyLineObj.vertexler.Count - 2)
                ' With a single stored vertex the bound is 0, so this loop and the walk below do
                ' not run, and the polyline gets no pieces.
                For i = 1 To PolyLineObj.vertexler.Count - 1
                    ' A new Vector is built from the three coordinates of Location, so svert holds
                    ' its own vertex copies.
                    svert(i - 1) = New ObjLib.Vector(PolyLineObj.vertexler(i).Location.X, PolyLineObj.vertexler(i).Location.Y, PolyLineObj.vertexler(i).Location.Z)
                Next
                ' Walks the vertices while keeping one piece open. Each vertex joins the open
                ' piece. Each crossing on the edge that starts at that vertex closes the piece and
                ' opens the next one at the crossing. Example: vertices A, B, C with one crossing
                ' X on edge 0 give A–X and X–B–C.
                For s = 0 To svert.Count - 1

                    ' After s = 0 the flag stays True until the last vertex. So this block opens
                    ' only the first piece, and every later piece is opened at a crossing.
                    If kontrolSegment = False Then
                        ' Opens the first piece of the polyline. Later pieces are opened where a
                        ' crossing splits the line.
                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = PolyLineObj
                        kontrolSegment = True
                        seg.points = New Collection
                        ' PolyLineSegNo records the edge the piece starts on, 0 for the first
                        ' piece.
                        seg.PolyLineSegNo = s
                    End If
                    ' The vertex joins the open piece before this edge's crossings are handled, so
                    ' each piece lists its vertices in polyline order.
                    seg.points.Add(svert(s))
                    ' A new Collection for each vertex, so keys restart at "1" for every edge.
                    Dim paralelKesisimler As New Collection
                    Dim kesisimSayisi As Integer = 0
                    For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                        ' No must equal s, so only crossings on the edge from svert(s) to svert(s
                        ' + 1) are used for this vertex.
                        If shared_trimpt.Obje.ID = w.ID And shared_trimpt.No = s Then
                            ' kesisimSayisi decides below between the single-crossing branch and
                            ' the sorting branch. Zero crossings just carry the open piece on to
                            ' the next vertex.
                            kesisimSayisi += 1
                            paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                        End If
                    Next
                    ' A single crossing needs no sorting: it closes the open piece and reopens one
                    ' at the same point.
                    If kontrolSegment = True And kesisimSayisi = 1 Then
                        ' One crossing on edge s: the open piece is stored ending at that
                        ' crossing.
                        seg.Obje = PolyLineObj
                        seg.points.Add(paralelKesisimler(1))
                        ' A piece is numbered only when it is stored. Numbers therefore follow the
                        ' order in which pieces close along the polyline.
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        ' The new piece starts at the crossing, lies on edge s and takes svert(s +
                        ' 1) on the next pass.
                        seg = New ObjLib.SegmentlerStr
                        seg.PolyLineSegNo = s
                        seg.Obje = PolyLineObj
                        kontrolSegment = True
                        seg.points = New Collection
                        seg.points.Add(paralelKesisimler(1))
                    End If
                    ' Two or more crossings on the same edge are sorted first and then closed off
                    ' one after another.
                    If kontrolSegment = True And kesisimSayisi > 1 Then
                        Dim newparalelKesisimler As New Collection
                        Dim nd2 As Double
                        ' Crossings on one edge are ordered by distance from that edge's start
                        ' vertex, so the pieces follow the polyline's direction.
                        Dim vec = svert(s)
                        ' The same selection sort as the line case, with svert(s) as the reference
                        ' point.
                        While paralelKesisimler.Count <> 0
                            Dim kkd2 As Double = 10000000000000.0
                            Dim altindex As Integer = 0
                            For i As Integer = 1 To paralelKesisimler.Count
                                Dim vec2 As ObjLib.Vector = vec - paralelKesisimler(i)
                                nd2 = vec2.norm2()
                                If nd2 < kkd2 Then
                                    kkd2 = nd2
                                    altindex = i
                                End If
                            Next
                            ' The nearest remaining crossing on this edge goes next, so crossings
                            ' come out in the order they lie along the edge.
                            newparalelKesisimler.Add(paralelKesisimler(altindex))
                            paralelKesisimler.Remove(altindex)
                        End While
                        seg.Obje = PolyLineObj
                        ' Each crossing ends the open piece and starts the next piece at the same
                        ' point. PolyLineSegNo records the edge on which the new piece begins.
                        For Each vec3 In newparalelKesisimler
                            ' The crossing closes the open piece. Example: crossings X1 and X2 on
                            ' edge s store …–X1 and X1–X2, and X2 opens the piece that continues
                            ' to svert(s + 1).
                            seg.points.Add(vec3)
                            SegmentCounter += 1
                            seg.SecimID = SegmentCounter
                            ' Each closed piece is stored with its own new number before the next
                            ' one is opened.
                            EntityCommands.Dimensions.Add(seg, SegmentCounter)
                            seg = New ObjLib.SegmentlerStr
                            seg.Obje = PolyLineObj
                            kontrolSegment = True
                            seg.points = New Collection
                            ' Every piece opened here gets PolyLineSegNo s, the edge on which its
                            ' crossing lies.
                            seg.PolyLineSegNo = s
                            seg.points.Add(vec3)
                        Next
                    End If
                    ' The last vertex closes the final open piece. There is no zero-length test on
                    ' this path. A crossing that coincides with a vertex is added next to it, so a
                    ' piece can hold the same point twice.
                    If s = svert.Count - 1 Then
                        ' Closes the final open piece after the last vertex has been added.
                        ' Vertices A, B and C with no crossings give one piece A–B–C with a single
                        ' number.
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        ' Resetting the flag has no further effect, since this happens on the last
                        ' pass of the walk.
                        kontrolSegment = False
                    End If
                    paralelKesisimler = Nothing
                Next
            ' Crossings are ordered by angle around Center, and the pieces wrap around so that the
            ' last one closes the loop through angle zero.
            Case ObjLib.EntityType.Circle
                Dim Circle = CType(w, ObjLib.Circle)

                Dim paralelKesisimler As New Collection
                Dim kesisimSayisi As Integer = 0
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    ' The same ID filter as the straight cases. The edge index No is not read for
                    ' a circle.
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                Dim coll As New Collection
                Dim newcoll As New Collection
                Dim nn As Double
                kesisimSayisi = 0
                ' dizi holds the angles and dizi2 the matching points at the same index. The two
                ' lists must stay equal in length and order for the pairing to hold.
                Dim dizi As New ArrayList
                Dim dizi2 As New ArrayList
                ' Each crossing is ranked by GetAngle between +X and the direction from Center.
                ' Only the order of these values is used.
                For k = 1 To paralelKesisimler.Count
                    ' p0 is the +X reference direction, the same for every crossing.
                    Dim p0 As New ObjLib.Vector(1, 0, 0)

                    ' The crossing is taken relative to Center. Only its direction matters, so it
                    ' is normalized before GetAngle.
                    Dim pp As ObjLib.Vector = paralelKesisimler(k) - Circle.Center
                    Dim np As ObjLib.Vector = pp.norm
                    Dim radyan As Double = ObjLib.GeometryHelpers.GetAngle(p0, np)
                    ' Angle and point are appended together, so index k - 1 in both lists refers
                    ' to the same crossing.
                    dizi.Add(radyan)
                    dizi2.Add(paralelKesisimler(k))
                Next
                ' A selection sort on the angles, smallest first. dizi and dizi2 are shrunk
                ' together so that each angle stays paired with its point.
                While dizi.Count <> 0
                    ' An angle is picked only if it is below this starting value. Otherwise altkey
                    ' stays 0 and the first remaining entry is taken.
                    Dim eski As Double = 1000000000000
                    Dim altkey As Integer = 0
                    For m As Integer = 0 To dizi.Count - 1
                        ' Strict comparison: among equal angles, the entry with the lowest index
                        ' is taken first.
                        If dizi(m) < eski Then
                            eski = dizi(m)
                            altkey = m
                        End If
                    Next
                    ' Points go into newcoll in ascending angle order. The angles are not kept
                    ' after this.
                    newcoll.Add(dizi2(altkey))
                    ' Remove by value deletes position altkey here, because the strict < makes
                    ' altkey the first index holding the minimum.
                    dizi.Remove(dizi(altkey))
                    dizi2.Remove(dizi2(altkey))
                End While
                ' From here on, coll holds the crossings in ascending angle order.
                coll = newcoll
                newcoll = Nothing
                Dim seg As ObjLib.SegmentlerStr = Nothing
                ' kesisimSayisi is reset to count points while pieces are built.
                kesisimSayisi = 0

                ' coll was just set to newcoll, which was created above, so the Count test decides
                ' which branch runs.
                If coll Is Nothing = False Then
                    If coll.Count > 0 Then
                        ' Consecutive sorted points become pieces. Each stored piece is followed
                        ' by a new one that starts at the same point.
                        For Each vec3 As ObjLib.Vector In coll
                            ' Counts points taken from coll. Only the first point opens a piece
                            ' here; later pieces are opened inside the If below.
                            kesisimSayisi += 1
                            If kesisimSayisi = 1 Then
                                seg = New ObjLib.SegmentlerStr
                                seg.Obje = Circle
                                seg.points = New Collection
                            End If
                            ' After the first point the piece holds one point, and each later
                            ' point brings it to two.
                            seg.points.Add(vec3)
                            ' With two points the piece is stored and the next one opens at the
                            ' same point. Example: sorted points P1, P2 and P3 store P1–P2 and
                            ' P2–P3 here.
                            If seg.points.Count > 1 Then
                                ' Pieces are numbered in ascending angle order, and the closing
                                ' piece below gets the highest number.
                                SegmentCounter += 1
                                seg.SecimID = SegmentCounter
                                EntityCommands.Dimensions.Add(seg, SegmentCounter)
                                seg = New ObjLib.SegmentlerStr
                                seg.Obje = Circle
                                seg.points = New Collection
                                seg.points.Add(vec3)
                            End If

                        Next
                        ' The closing piece runs from the largest-angle point back to the
                        ' smallest, across angle zero. Example: crossings at angles 0.5, 2 and 4
                        ' give 0.5–2, 2–4 and 4–0.5. With one crossing, this piece starts and ends
                        ' at that point and covers the whole circle.
                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = Circle
                        seg.points = New Collection
                        ' The largest-angle point is the closing piece's start, and the
                        ' smallest-angle point is its end.
                        seg.points.Add(coll(coll.Count))
                        seg.points.Add(coll(1))
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        ' Leaves the Select at once. The code after the Select only exits the sub.
                        Exit Select
                    Else
                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = Circle
                        seg.points = New Collection

                        ' With no crossings, the whole circle becomes one piece opened at the
                        ' point on +X from Center. Both of its points are this same point, and its
                        ' Z is 0 rather than Center.Z.
                        Dim vec3 As ObjLib.Vector = New ObjLib.Vector(Circle.Center.X + Circle._radius, Circle.Center.Y, 0.0)

                        ' The same point is added twice so that this piece has a start and an end
                        ' like the others.
                        seg.points.Add(vec3)
                        seg.points.Add(vec3)
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        Exit Select
                    End If
                End If

            ' Crossings are put in order by walking the arc in small angle steps and capturing
            ' each point as it is reached, not by sorting angles. The arc's own start and end
            ' points join the list so that the pieces reach both ends.
            Case ObjLib.EntityType.Arc
                ' segmentsayisi is read from GeometryHelpers and used only to set the step size
                ' below.
                Dim segmentsayisi = ObjLib.GeometryHelpers.segmentsayisi
                Dim Arc = CType(w, ObjLib.Arc)
                Dim paralelKesisimler As New Collection
                Dim kesisimSayisi As Integer = 0
                ' The same ID filter as the other cases. The arc's end points are appended after
                ' this loop.
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                ' coll is replaced by collcontrol after the walk, so its first value is not read.
                Dim coll As New Collection
                ' The point at _StartAngle on the circle of radius _Radius around Center. With
                ' Center (0,0,0), radius 2 and start angle 0 it is (2,0,0).
                Dim vec As ObjLib.Vector = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(Arc._StartAngle), Arc._Radius * Math.Sin(Arc._StartAngle), 0)
                ' The arc's start and end points are added to the list as if they were crossings,
                ' so the first and last pieces run out to the arc's ends. They continue the same
                ' key count, which keeps the Collection keys unique.
                kesisimSayisi += 1
                paralelKesisimler.Add(vec, kesisimSayisi.ToString)
                ' The same formula at _EndAngle. It runs before the 2π adjustment below, and since
                ' cos and sin repeat every 2π the point is the same either way.
                vec = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(Arc._EndAngle), Arc._Radius * Math.Sin(Arc._EndAngle), 0)
                kesisimSayisi += 1
                paralelKesisimler.Add(vec, kesisimSayisi.ToString)
                ' Gathers points in the order the walk reaches them, each keyed by its index in
                ' paralelKesisimler as text. It becomes coll after the walk.
                Dim collcontrol As New Collection
                kesisimSayisi = 0
                Dim aciartisi As Double
                ' When _StartAngle is larger than _EndAngle the arc passes through angle zero, so
                ' 2π is added to the end to keep the sweep positive. The sum is written into
                ' Arc._EndAngle. Example: start 5.5 and end 0.5 become start 5.5 and end 6.7832, a
                ' sweep of 1.2832 rad.
                If Arc._StartAngle > Arc._EndAngle Then Arc._EndAngle += 2 * Math.PI
                ' The sample step is the sweep divided by segmentsayisi and then by 2π. Example: a
                ' sweep of 1.5708 with segmentsayisi 10 gives 1.5708 / 10 / 6.2832 = 0.025 rad,
                ' which is about 63 samples along the arc.
                aciartisi = Math.Abs(Arc._StartAngle - Arc._EndAngle) / segmentsayisi / (2 * Math.PI)
                ' A zero sweep fails this test, and so does a step that comes out NaN. The arc
                ' then gets no pieces at all, not even one from end to end.
                If Not (aciartisi > 0) Then
                    Exit Select
                Else
                    ' pt1 and pt2 are the first two samples of the walk, one step apart.
                    Dim pt1 As ObjLib.Vector = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(Arc._StartAngle), Arc._Radius * Math.Sin(Arc._StartAngle), 0.0)
                    ' The step used here is the same aciartisi the walk below uses, so the
                    ' tolerance matches the real spacing between samples.
                    Dim pt2 As ObjLib.Vector = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(Arc._StartAngle + aciartisi), Arc._Radius * Math.Sin(Arc._StartAngle + aciartisi), 0.0)
                    Dim dif As ObjLib.Vector = (pt1 - pt2)
                    ' nd is the norm2 of the chord between the first two samples. It serves as the
                    ' capture tolerance: a point counts as reached when its norm2 to the current
                    ' sample is below nd. A coarser step therefore widens the tolerance.
                    Dim nd As Double = dif.norm2()

                    ' Walks the arc from _StartAngle in steps of aciartisi and takes at most one
                    ' new point per sample. Because of this, collcontrol fills in order along the
                    ' arc, starting with the arc's own start point added above.
                    For k As Double = Arc._StartAngle To Arc._EndAngle Step aciartisi
                        ' The sample at angle k. Its Z comes from Center, as for the end points
                        ' added above.
                        Dim p As ObjLib.Vector = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(k), Arc._Radius * Math.Sin(k), 0.0)
                        ' Candidates are scanned in collection order. When several lie within nd
                        ' of one sample, the first unclaimed index that passes the duplicate test
                        ' is taken, not necessarily the nearest.
                        For m As Integer = 1 To paralelKesisimler.Count
                            Dim dif2 As ObjLib.Vector = p - paralelKesisimler(m)
                            ' nd2 and nd are both norm2 values, so the capture test compares like
                            ' with like.
                            Dim nd2 As Double = dif2.norm2()
                            ' The key m.ToString marks a candidate as taken. The loop below also
                            ' rejects a different candidate lying within 0.0001 on every axis of a
                            ' point already taken, such as a crossing found exactly at an arc end.
                            If nd2 < nd And collcontrol.Contains(m.ToString) = False Then
                                Dim varmi As Boolean = False
                                For Each v As ObjLib.Vector In collcontrol
                                    If Math.Abs(v.X - paralelKesisimler(m).X) < 0.0001 And Math.Abs(v.Y - paralelKesisimler(m).Y) < 0.0001 And Math.Abs(v.Z - paralelKesisimler(m).Z) < 0.0001 Then
                                        varmi = True
                                        Exit For
                                    End If
                                Next
                                ' When the closest candidate is a near-duplicate, the whole
                                ' candidate scan for this sample ends. Any other point near the
                                ' same sample is left for a later sample.
                                If varmi = True Then Exit For
                                ' The key added here is what Contains checks above, so each
                                ' candidate index can be captured at most once.
                                collcontrol.Add(paralelKesisimler(m), m.ToString)
                                ' Two points closer together than one step can both lie near one
                                ' sample. The second is taken at the next sample if still within
                                ' nd of it, or otherwise only by the end check below.
                                Exit For
                            End If
                        Next

                    Next
                    ' Adding a Double step repeatedly can stop short of _EndAngle. So the exact
                    ' end point is tested once more, which catches points the walk did not reach.
                    Dim svec As ObjLib.Vector = Arc.Center + New ObjLib.Vector(Arc._Radius * Math.Cos(Arc._EndAngle), Arc._Radius * Math.Sin(Arc._EndAngle), 0.0)
                    ' The end check uses the walk's capture rule, tolerance and duplicate test,
                    ' and it also takes at most one point.
                    For m As Integer = 1 To paralelKesisimler.Count
                        Dim dif2 As ObjLib.Vector = svec - paralelKesisimler(m)
                        Dim nd2 As Double = dif2.norm2()

                        If nd2 < nd And collcontrol.Contains(m.ToString) = False Then
                            Dim varmi As Boolean = False
                            For Each v As ObjLib.Vector In collcontrol
                                If Math.Abs(v.X - paralelKesisimler(m).X) < 0.0001 And Math.Abs(v.Y - paralelKesisimler(m).Y) < 0.0001 And Math.Abs(v.Z - paralelKesisimler(m).Z) < 0.0001 Then
                                    varmi = True
                                    Exit For
                                End If
                            Next
                            If varmi = True Then Exit For
                            collcontrol.Add(paralelKesisimler(m), m.ToString)
                            Exit For
                        End If

                    Next
                End If

                ' Reached only when the step was positive. A zero sweep leaves the Select at the
                ' Exit Select above.
                coll = collcontrol
                collcontrol = Nothing
                Dim seg As ObjLib.SegmentlerStr = Nothing
                kesisimSayisi = 0
                ' collcontrol was created as a New Collection, so coll is set here and the loop
                ' decides the outcome.
                If coll Is Nothing = False Then
                    ' Pieces join consecutive points of coll. Unlike the circle, there is no
                    ' closing piece from the last point back to the first. Example: start S, one
                    ' crossing X and end E give the pieces S–X and X–E. With fewer than two points
                    ' in coll, no piece is stored.
                    For Each vec3 As ObjLib.Vector In coll
                        ' Counts the points taken from coll, so only the first one opens a piece
                        ' here.
                        kesisimSayisi += 1
                        If kesisimSayisi = 1 Then
                            seg = New ObjLib.SegmentlerStr
                            seg.Obje = Arc
                            seg.points = New Collection
                        End If
                        seg.points.Add(vec3)
                        ' Every point after the first closes one piece and opens the next at the
                        ' same point.
                        If seg.points.Count > 1 Then
                            SegmentCounter += 1
                            seg.SecimID = SegmentCounter
                            ' Arc pieces are numbered in walk order from the arc's start.
                            EntityCommands.Dimensions.Add(seg, SegmentCounter)
                            ' After the last point, the piece opened here holds a single point and
                            ' is not stored.
                            seg = New ObjLib.SegmentlerStr
                            seg.Obje = Arc
                            seg.points = New Collection
                            seg.points.Add(vec3)
                        End If

                    Next
                End If
            ' The same vertex walk as the polyline, with two differences. vertexler must already
            ' exist, since it is not rebuilt here. Its items are read as X, Y and Z directly.
            Case ObjLib.EntityType.Spline
                Dim spline = CType(w, ObjLib.Spline)
                Dim seg As ObjLib.SegmentlerStr = Nothing
                Dim ilkt As New ObjLib.Vector(0, 0, 0)
                Dim kontrolSegment As Boolean = False
                Dim svert(0) As ObjLib.Vector
                ' The same copy rule as the polyline: vertexler(1) to vertexler(Count - 1) become
                ' svert(0) onward, and a single stored vertex gives no pieces.
                ReDim svert(spline.vertexler.Count - 2)
                For i = 1 To spline.vertexler.Count - 1
                    svert(i - 1) = New ObjLib.Vector(spline.vertexler(i).X, spline.vertexler(i).Y, spline.vertexler(i).Z)
                Next
                ' Walks the spline's vertices as the polyline case does, with one piece kept open
                ' between crossings.
                For s = 0 To svert.Count - 1

                    If kontrolSegment = False Then
                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = spline
                        kontrolSegment = True
                        seg.points = New Collection
                        seg.PolyLineSegNo = s
                    End If
                    ' Each vertex joins the open piece before the crossings on the edge that
                    ' starts there are handled.
                    seg.points.Add(svert(s))
                    Dim paralelKesisimler As New Collection
                    Dim kesisimSayisi As Integer = 0
                    For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                        ' Crossings are matched by No to the edge that starts at svert(s).
                        ' TrimOverlappingEntities passes the edge index i when it splits this
                        ' spline against polyline, circle, arc, spline and ellipse candidates.
                        If shared_trimpt.Obje.ID = w.ID And shared_trimpt.No = s Then
                            kesisimSayisi += 1
                            paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                        End If
                    Next
                    ' As in the polyline walk, a single crossing on the edge closes the open piece
                    ' and opens the next one at that point.
                    If kontrolSegment = True And kesisimSayisi = 1 Then
                        seg.Obje = spline
                        seg.points.Add(paralelKesisimler(1))
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        seg = New ObjLib.SegmentlerStr
                        seg.PolyLineSegNo = s
                        seg.Obje = spline
                        kontrolSegment = True
                        seg.points = New Collection
                        seg.points.Add(paralelKesisimler(1))
                    End If
                    ' Several crossings on one edge are sorted by distance from svert(s) and then
                    ' closed off in turn.
                    If kontrolSegment = True And kesisimSayisi > 1 Then
                        Dim newparalelKesisimler As New Collection
                        Dim nd2 As Double
                        Dim vec = svert(s)
                        While paralelKesisimler.Count <> 0
                            Dim kkd2 As Double = 10000000000000.0
                            Dim altindex As Integer = 0
                            For i As Integer = 1 To paralelKesisimler.Count
                                Dim vec2 As ObjLib.Vector = vec - paralelKesisimler(i)
                                nd2 = vec2.norm2()
                                If nd2 < kkd2 Then
                                    kkd2 = nd2
                                    altindex = i
                                End If
                            Next
                            newparalelKesisimler.Add(paralelKesisimler(altindex))
                            paralelKesisimler.Remove(altindex)
                        End While
                        seg.Obje = spline
                        ' Each sorted crossing ends the open piece and starts the next, which
                        ' records edge s in PolyLineSegNo.
                        For Each vec3 In newparalelKesisimler
                            seg.points.Add(vec3)
                            SegmentCounter += 1
                            seg.SecimID = SegmentCounter
                            EntityCommands.Dimensions.Add(seg, SegmentCounter)
                            seg = New ObjLib.SegmentlerStr
                            seg.Obje = spline
                            kontrolSegment = True
                            seg.points = New Collection
                            seg.PolyLineSegNo = s
                            seg.points.Add(vec3)
                        Next
                    End If
                    ' The last vertex stores the open piece, as for the polyline.
                    If s = svert.Count - 1 Then
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        kontrolSegment = False
                    End If
                    paralelKesisimler = Nothing

                Next

            ' Crossings around m_center are sorted and paired as for the circle. Only the case
            ' with no crossings differs: it uses the major axis to place a single point.
            Case ObjLib.EntityType.Ellipse
                Dim line = CType(w, ObjLib.Ellipse)
                ' ang is the direction of m_MajorAxisPt measured from +X. It is used only when
                ' there are no crossings.
                Dim nd As ObjLib.Vector = line.m_MajorAxisPt.norm
                ' GetAngle is measured between +X and the normalized major-axis vector nd.
                Dim ang As Double = ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), nd)
                Dim paralelKesisimler As New Collection
                Dim kesisimSayisi As Integer = 0
                ' The same ID filter as the other cases. The edge index passed by
                ' TrimOverlappingEntities is not read here.
                For Each shared_trimpt As ObjLib.EntityPoint In SelectionOps.ScratchCollection
                    If shared_trimpt.Obje.ID = w.ID Then
                        kesisimSayisi += 1
                        paralelKesisimler.Add(shared_trimpt.Pt, kesisimSayisi.ToString)
                    End If
                Next
                Dim coll As New Collection

                Dim newcoll As New Collection
                Dim nd2 As Double
                kesisimSayisi = 0
                Dim dizi As New ArrayList
                Dim dizi2 As New ArrayList
                For k = 1 To paralelKesisimler.Count
                    Dim p0 As New ObjLib.Vector(1, 0, 0)

                    ' Crossings are ordered by angle around m_center exactly as for the circle,
                    ' including the closing piece from the last point back to the first.
                    Dim pp1 As ObjLib.Vector = paralelKesisimler(k) - line.m_center
                    Dim np1 As ObjLib.Vector = pp1.norm
                    Dim radyan As Double = ObjLib.GeometryHelpers.GetAngle(p0, np1)
                    dizi.Add(radyan)
                    dizi2.Add(paralelKesisimler(k))
                Next
                ' The same selection sort on angles as the circle case, keeping dizi and dizi2
                ' paired.
                While dizi.Count <> 0
                    Dim eski As Double = 1000000000000
                    Dim altkey As Integer = 0
                    For m As Integer = 0 To dizi.Count - 1
                        If dizi(m) < eski Then
                            eski = dizi(m)
                            altkey = m
                        End If
                    Next
                    ' newcoll fills in ascending angle order.
                    newcoll.Add(dizi2(altkey))
                    dizi.Remove(dizi(altkey))
                    dizi2.Remove(dizi2(altkey))
                End While
                coll = newcoll
                newcoll = Nothing
                Dim seg As ObjLib.SegmentlerStr = Nothing
                kesisimSayisi = 0

                ' coll was set to newcoll just above, so the Count test decides the branch.
                If coll IsNot Nothing Then
                    If coll.Count > 0 Then
                        For Each vec3 As ObjLib.Vector In coll
                            kesisimSayisi += 1
                            If kesisimSayisi = 1 Then
                                seg = New ObjLib.SegmentlerStr
                                seg.Obje = line
                                seg.points = New Collection
                            End If
                            seg.points.Add(vec3)
                            ' Every point after the first stores a piece and opens the next at the
                            ' same point.
                            If seg.points.Count > 1 Then
                                SegmentCounter += 1
                                seg.SecimID = SegmentCounter
                                EntityCommands.Dimensions.Add(seg, SegmentCounter)
                                seg = New ObjLib.SegmentlerStr
                                seg.Obje = line
                                seg.points = New Collection
                                seg.points.Add(vec3)

                            End If
                        Next

                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = line
                        seg.points = New Collection
                        ' The closing piece runs from the largest-angle crossing back to the
                        ' smallest, as for the circle.
                        seg.points.Add(coll(coll.Count))
                        seg.points.Add(coll(1))
                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        Exit Select
                    Else
                        seg = New ObjLib.SegmentlerStr
                        seg.Obje = line
                        seg.points = New Collection

                        ' rx is half the norm2 of m_MajorAxisPt, and ry is rx × Ratio × 2.
                        Dim rx As Double = line.m_MajorAxisPt.norm2 / 2
                        Dim ry As Double = rx * line.Ratio * 2

                        ' ang is converted here as if it were in degrees.
                        Dim ab1 As Double = ang * 3.1415926535897931 / 180.0
                        ' ab1 is the rotation applied to the parametric point below.
                        Dim sinbeta1 As Double = Math.Sin(ab1)
                        Dim cosbeta1 As Double = Math.Cos(ab1)

                        ' The parameter is 0, so sinrad is 0 and cosrad is 1. The ry terms then
                        ' drop out and the point lies rx along the rotated axis. Example: rx 5
                        ' with ab1 0 gives (5, 0, 0).
                        Dim sinrad As Double = Math.Sin(0.0)
                        Dim cosrad As Double = Math.Cos(0.0)

                        ' xx1 and yy1 rotate the parametric point (rx·cosrad, ry·sinrad) by ab1.
                        ' With ang = 90 and rx 5 they give (0, 5) before the center is added.
                        Dim xx1 As Double = rx * cosrad * cosbeta1 - ry * sinrad * sinbeta1
                        Dim yy1 As Double = rx * cosrad * sinbeta1 + ry * sinrad * cosbeta1

                        ' Z is 0 rather than m_center.Z, as in the circle's piece with no
                        ' crossings.
                        Dim vec3 As ObjLib.Vector = New ObjLib.Vector(line.m_center.X + xx1, line.m_center.Y + yy1, 0.0)

                        ' Unlike the circle's whole-shape piece, this piece holds one point, not
                        ' two.
                        seg.points.Add(vec3)

                        SegmentCounter += 1
                        seg.SecimID = SegmentCounter
                        EntityCommands.Dimensions.Add(seg, SegmentCounter)
                        Exit Select
                    End If

                End If

        End Select
        ' Reached after every case except those that leave the Select early, and it has the same
        ' effect as End Sub.
        Exit Sub
    End Sub
    ''' <summary>
    ''' SegmentEntity calls this first and then reads SelectionOps.ScratchCollection. It visits the
    ''' entities on the active page's visible, unfrozen layers and skips w itself and candidates
    ''' that fail a box screen. For each remaining candidate it calls the EntityCommands
    ''' Add…Intersections routine that matches the pair of types, with w as the third argument in
    ''' every call. Rays and construction lines on either side become temporary Lines first.
    ''' </summary>
    Public Sub TrimOverlappingEntities(w As ObjLib.Entity)
        ' Only the cases listed below search. Any other type of w adds nothing.
        Select Case w.Type
            Case ObjLib.EntityType.Line
                Dim line = CType(w, ObjLib.Line)

                ' Only layers that are visible and not frozen are searched, so entities on hidden
                ' or frozen layers never cut w. Every case in this sub uses this same layer
                ' filter.
                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            ' Layer entity lists hold GCHandle pointers, and FromIntPtr recovers
                            ' each object. h is late bound, so every member used on it below is
                            ' resolved at run time.
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            ' O.Target is the entity itself. Type, ID, eYapi and BOundingBox are
                            ' then read from it without a compile-time type.
                            h = O.Target
                            ' Only entities whose eYapi equals 1 are searched. Every other entity
                            ' is skipped before any box test.
                            If h.eYapi = 1 Then
                                ' This keeps w from being tested against itself. Here the ID test
                                ' comes before the box screen, while the other cases test it
                                ' after.
                                If h.ID <> w.ID Then

                                    Dim sonuc As Boolean = False
                                    ' Candidates are screened by comparing their bounding box with
                                    ' w's. The four tests accept containment in either direction
                                    ' and any intersection.
                                    If w.BOundingBox.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If w.BOundingBox.IntersectsWith(h.BOundingBox) Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.Contains(w.BOundingBox) Then
                                                sonuc = True
                                            Else
                                                If h.BOundingBox.IntersectsWith(w.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' Only candidates that passed one of the four box tests reach
                                    ' the type dispatch.
                                    If sonuc = True Then
                                        ' Point entities pass this screen but have no case below,
                                        ' so they add nothing.
                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' Assigning the object to a typed local converts it
                                                ' at run time. This works because the Select matched
                                                ' Type.
                                                Dim line2 As ObjLib.Line = h
                                                ' line is passed both as the geometry tested and as
                                                ' the third argument, which is w in every call of
                                                ' this sub.
                                                EntityCommands.AddLineIntersections(line, line2, line)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line2 As ObjLib.RayLine = h
                                                ' A ray candidate is cut to 10000 units from its
                                                ' start, the same extent used when a ray is w.
                                                Dim dir As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line2.StartPt
                                                tempLine.EndPt = ls2

                                                ' The temporary line is the candidate's geometry,
                                                ' and line remains the third argument.
                                                EntityCommands.AddLineIntersections(line, tempLine, line)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line2 As ObjLib.ConstLine = h

                                                ' A construction-line candidate becomes the segment
                                                ' from 10000 units behind StartPt to 10000 units
                                                ' ahead of it.
                                                Dim dir As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line2.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddLineIntersections(line, tempLine, line)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line2 As ObjLib.PolyLineObj = h
                                                ' -1, because a Line w has a single edge.
                                                EntityCommands.AddPolyLineIntersections(line, line2, line, -1)
                                            Case ObjLib.EntityType.Circle
                                                Dim line2 As ObjLib.Circle = h
                                                EntityCommands.AddLineCircleIntersections(line, line2, line, -1)
                                            Case ObjLib.EntityType.Arc
                                                Dim line2 As ObjLib.Arc = h
                                                ' An arc candidate is tested against the whole line,
                                                ' as the other non-straight candidates are.
                                                EntityCommands.AddArcIntersections(line, line2, line, -1)
                                            Case ObjLib.EntityType.Spline
                                                Dim line2 As ObjLib.Spline = h
                                                EntityCommands.AddSplineIntersections(line, line2, line, -1)
                                            Case ObjLib.EntityType.Ellipse
                                                Dim line2 As ObjLib.Ellipse = h
                                                EntityCommands.AddEllipseIntersections(line, line2, line, -1)
                                        End Select


                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            ' Point entities collect no crossings, and SegmentEntity has no Point case either.
            Case ObjLib.EntityType.Point
            ' Edges of w are tested one at a time, with edge index i, only against polyline,
            ' circle, arc, spline and ellipse candidates. Line, ray and construction-line
            ' candidates are handed the whole polyline with -1.
            Case ObjLib.EntityType.PolyLine
                Dim lineparalel = CType(w, ObjLib.PolyLineObj)
                ' A 0-based copy of the polyline's 1-based vertices, built once and reused for
                ' every candidate.
                Dim svert(0) As ObjLib.Vector
                ' With four stored vertices, svert gets three points and kjx is 3, so the copy
                ' loop reads vertexler(1) to vertexler(3).
                ReDim svert(lineparalel.vertexler.Count - 2)
                Dim kjx As Integer = lineparalel.vertexler.Count - 1
                For i = 1 To kjx
                    svert(i - 1) = New ObjLib.Vector(lineparalel.vertexler(i).Location.X, lineparalel.vertexler(i).Location.Y, lineparalel.vertexler(i).Location.Z)
                Next

                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target

                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                ' A candidate is searched only if one of the viewport tests below
                                ' sets sonuc.
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    ' Here candidates are screened against the active viewport's
                                    ' ScreenRect, not against w's box. Entities whose box stays
                                    ' outside the view are skipped even where they cross w, and
                                    ' Point entities never qualify.
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    ' The self-test comes after the viewport screen, so w is never
                                    ' searched against its own edges.
                                    If h.ID <> w.ID Then

                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' Here the line candidate is the first argument and
                                                ' the whole polyline the second, with -1 in place of
                                                ' an edge index.
                                                EntityCommands.AddPolyLineIntersections(h, lineparalel, lineparalel, -1)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line2 As ObjLib.RayLine = h
                                                Dim dir As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line2.StartPt
                                                tempLine.EndPt = ls2
                                                ' A ray candidate becomes its 10000-unit temporary
                                                ' Line, tested against the whole polyline.
                                                EntityCommands.AddPolyLineIntersections(tempLine, lineparalel, lineparalel, -1)
                                            Case ObjLib.EntityType.ConstLine
                                                Dim line2 As ObjLib.ConstLine = h
                                                Dim dir As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line2.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2
                                                ' A construction-line candidate becomes its
                                                ' 20000-unit temporary Line, tested against the
                                                ' whole polyline.
                                                EntityCommands.AddPolyLineIntersections(tempLine, lineparalel, lineparalel, -1)
                                            Case ObjLib.EntityType.PolyLine

                                                Dim line2 As ObjLib.PolyLineObj = h

                                                ' One tempLine is reused for every edge, and each
                                                ' pass overwrites both ends. The callee must
                                                ' therefore not keep it. The edge index i lets
                                                ' SegmentEntity match crossings to the edge that
                                                ' starts at svert(i).
                                                Dim tempLine As New ObjLib.Line()
                                                ' With n points in svert, edges 0 to n - 2 are
                                                ' tested, and edge i joins svert(i) to svert(i + 1).
                                                ' Four points give edges 0, 1 and 2.
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddPolyLineIntersections(tempLine, line2, lineparalel, i)

                                                Next


                                            Case ObjLib.EntityType.Circle
                                                Dim line2 As ObjLib.Circle = h

                                                Dim tempLine As New ObjLib.Line()
                                                ' The same edge walk against a circle candidate.
                                                ' Each edge is passed with its index i.
                                                For i = 0 To svert.Count - 2
                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddLineCircleIntersections(tempLine, line2, lineparalel, i)
                                                Next


                                            Case ObjLib.EntityType.Arc
                                                Dim line2 As ObjLib.Arc = h

                                                Dim tempLine As New ObjLib.Line()
                                                ' The same edge walk against an arc candidate,
                                                ' tagged with the edge index.
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddArcIntersections(tempLine, line2, lineparalel, i)

                                                Next

                                            Case ObjLib.EntityType.Spline
                                                Dim line2 As ObjLib.Spline = h

                                                Dim tempLine As New ObjLib.Line()
                                                ' The same edge walk against a spline candidate.
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddSplineIntersections(tempLine, line2, lineparalel, i)

                                                Next

                                            Case ObjLib.EntityType.Ellipse
                                                Dim line2 As ObjLib.Ellipse = h

                                                Dim tempLine As New ObjLib.Line()
                                                ' The same edge walk against an ellipse candidate.
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddEllipseIntersections(tempLine, line2, lineparalel, i)

                                                Next
                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            ' For a circle w, only the candidate's geometry is ever split into edges, never w's.
            ' Every call passes -1 or no edge index at all.
            Case ObjLib.EntityType.Circle
                Dim paralel1 = CType(w, ObjLib.Circle)
                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then

                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target


                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then

                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' The line candidate is the edge, and the circle is
                                                ' both the shape tested and the third argument.
                                                EntityCommands.AddLineCircleIntersections(h, paralel1, paralel1, -1)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line As ObjLib.RayLine = h
                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line.StartPt
                                                tempLine.EndPt = ls2

                                                ' A ray candidate is tested as its 10000-unit
                                                ' temporary Line.
                                                EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line As ObjLib.ConstLine = h

                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2

                                                ' A construction-line candidate is tested as its
                                                ' 20000-unit temporary Line.
                                                EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line As ObjLib.PolyLineObj = h

                                                Dim tempLine As New ObjLib.Line()

                                                ' The candidate polyline's vertices are copied again
                                                ' for each candidate, since a circle w has no edges
                                                ' of its own.
                                                Dim svert(0) As ObjLib.Vector
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).Location.X, line.vertexler(i).Location.Y, line.vertexler(i).Location.Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' For a circle w, the edges come from the other
                                                    ' entity. -1 is passed because circle crossings are
                                                    ' later sorted by angle, not by edge.
                                                    EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                                Next

                                            Case ObjLib.EntityType.Circle
                                                Dim line As ObjLib.Circle = h
                                                ' Circle or arc against a circle or arc goes
                                                ' straight to AddIntersectionPoints, with no split
                                                ' into edges.
                                                EntityCommands.AddIntersectionPoints(paralel1, line, paralel1)
                                            Case ObjLib.EntityType.Arc
                                                Dim line As ObjLib.Arc = h
                                                EntityCommands.AddIntersectionPoints(paralel1, line, paralel1)

                                            Case ObjLib.EntityType.Spline
                                                Dim line As ObjLib.Spline = h
                                                Dim tempLine As New ObjLib.Line()

                                                Dim svert(0) As ObjLib.Vector
                                                ' Spline candidates read X, Y and Z directly from
                                                ' vertexler, as SegmentEntity's spline case does.
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).X, line.vertexler(i).Y, line.vertexler(i).Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                                Next

                                            Case ObjLib.EntityType.Ellipse
                                                Dim line As ObjLib.Ellipse = h
                                                Dim tempLine As New ObjLib.Line()

                                                ' An ellipse candidate is tested through its
                                                ' vertexler polygon, one edge at a time, against the
                                                ' circle.
                                                Dim svert(0) As ObjLib.Vector
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).X, line.vertexler(i).Y, line.vertexler(i).Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                                Next
                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            Case ObjLib.EntityType.RayLine
                Dim RayLine = CType(w, ObjLib.RayLine)
                Dim dir As ObjLib.Vector = RayLine.EndPt - RayLine.StartPt
                Dim ndir As ObjLib.Vector = dir.norm
                ' The ray is searched as the 10000-unit line from its start, the same stretch
                ' SegmentEntity later cuts into pieces.
                Dim ls2 As ObjLib.Vector = RayLine.StartPt + 10000.0 * (ndir)
                ' tempLine is the geometry tested against every candidate, and RayLine is passed
                ' as the third argument.
                Dim tempLine As New ObjLib.Line()
                tempLine.StartPt = RayLine.StartPt
                tempLine.EndPt = ls2

                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target
                            ' For a ray w there is no viewport test and no Point exclusion. Only
                            ' the bounding boxes of w and the candidate are compared.
                            If h.eYapi = 1 Then
                                ' The screen compares candidates with w.BOundingBox, not with
                                ' tempLine, so it depends on the box the ray itself reports.
                                Dim sonuc As Boolean = False
                                If w.BOundingBox.Contains(h.BOundingBox) Then
                                    sonuc = True
                                Else
                                    If w.BOundingBox.IntersectsWith(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(w.BOundingBox) Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(w.BOundingBox) Then
                                                sonuc = True
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then
                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                Dim line2 As ObjLib.Line = h
                                                ' Every straight candidate goes through
                                                ' AddLineIntersections, and ray or construction-line
                                                ' candidates are first turned into temporary Lines.
                                                EntityCommands.AddLineIntersections(tempLine, line2, RayLine)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line2 As ObjLib.RayLine = h
                                                Dim dir2 As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir2 As ObjLib.Vector = dir2.norm
                                                Dim ls22 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir2)
                                                Dim tempLine2 As New ObjLib.Line()
                                                tempLine2.StartPt = line2.StartPt
                                                tempLine2.EndPt = ls22
                                                ' Two temporary lines, each 10000 units from its
                                                ' ray's start.
                                                EntityCommands.AddLineIntersections(tempLine, tempLine2, RayLine)
                                            Case ObjLib.EntityType.ConstLine
                                                Dim line2 As ObjLib.ConstLine = h
                                                Dim dir2 As ObjLib.Vector = line2.EndPt - line2.StartPt
                                                Dim ndir2 As ObjLib.Vector = dir2.norm
                                                Dim ls1 As ObjLib.Vector = line2.StartPt - 10000.0 * (ndir2)
                                                Dim ls22 As ObjLib.Vector = line2.StartPt + 10000.0 * (ndir2)
                                                Dim tempLine2 As New ObjLib.Line()
                                                tempLine2.StartPt = ls1
                                                tempLine2.EndPt = ls22
                                                EntityCommands.AddLineIntersections(tempLine, tempLine2, RayLine)
                                            Case ObjLib.EntityType.PolyLine
                                                Dim line2 As ObjLib.PolyLineObj = h
                                                ' The polyline candidate is passed whole with -1,
                                                ' unlike the polyline w case, which splits w into
                                                ' edges.
                                                EntityCommands.AddPolyLineIntersections(tempLine, line2, RayLine, -1)
                                            Case ObjLib.EntityType.Circle
                                                Dim line2 As ObjLib.Circle = h
                                                EntityCommands.AddLineCircleIntersections(tempLine, line2, RayLine, -1)
                                            Case ObjLib.EntityType.Arc
                                                Dim line2 As ObjLib.Arc = h
                                                EntityCommands.AddArcIntersections(tempLine, line2, RayLine, -1)
                                            Case ObjLib.EntityType.Spline
                                                Dim line2 As ObjLib.Spline = h
                                                EntityCommands.AddSplineIntersections(tempLine, line2, RayLine, -1)
                                            Case ObjLib.EntityType.Ellipse
                                                Dim line2 As ObjLib.Ellipse = h
                                                EntityCommands.AddEllipseIntersections(tempLine, line2, RayLine, -1)
                                        End Select
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            ' Screened against the viewport like the polyline case. A candidate whose box lies
            ' wholly outside the visible area is skipped even though le1 to le2 reaches further.
            Case ObjLib.EntityType.ConstLine
                Dim ConstLine = CType(w, ObjLib.ConstLine)
                Dim dir As ObjLib.Vector = ConstLine.EndPt - ConstLine.StartPt
                Dim ndir As ObjLib.Vector = dir.norm
                ' The construction line is searched from le1 to le2, the same span SegmentEntity
                ' cuts.
                Dim le1 As ObjLib.Vector = ConstLine.StartPt - 10000.0 * (ndir)
                Dim le2 As ObjLib.Vector = ConstLine.StartPt + 10000.0 * (ndir)
                ' tempLine is the geometry tested against every candidate, and ConstLine is passed
                ' as the third argument.
                Dim tempLine As New ObjLib.Line()
                tempLine.StartPt = le1
                tempLine.EndPt = le2

                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target

                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then

                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                Dim line As ObjLib.Line = h
                                                ' Each candidate is tested against the 20000-unit
                                                ' tempLine, with ConstLine as the third argument.
                                                EntityCommands.AddLineIntersections(tempLine, line, ConstLine)

                                            Case ObjLib.EntityType.RayLine
                                                Dim line As ObjLib.RayLine = h
                                                Dim dir2 As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir2 As ObjLib.Vector = dir2.norm
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir2)
                                                Dim tempLine2 As New ObjLib.Line()
                                                tempLine2.StartPt = line.StartPt
                                                tempLine2.EndPt = ls2
                                                ' A ray candidate becomes its own 10000-unit
                                                ' temporary Line before the line-line test.
                                                EntityCommands.AddLineIntersections(tempLine, tempLine2, ConstLine)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line As ObjLib.ConstLine = h
                                                Dim dir2 As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir2 As ObjLib.Vector = dir2.norm
                                                Dim ls1 As ObjLib.Vector = line.StartPt - 10000.0 * (ndir2)
                                                Dim ls22 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir2)
                                                Dim tempLine2 As New ObjLib.Line()
                                                tempLine2.StartPt = ls1
                                                tempLine2.EndPt = ls22
                                                EntityCommands.AddLineIntersections(tempLine, tempLine2, ConstLine)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line As ObjLib.PolyLineObj = h

                                                ' The polyline candidate is passed whole with -1.
                                                EntityCommands.AddPolyLineIntersections(tempLine, line, ConstLine, -1)
                                            Case ObjLib.EntityType.Circle
                                                Dim line As ObjLib.Circle = h
                                                EntityCommands.AddLineCircleIntersections(tempLine, line, ConstLine, -1)
                                            Case ObjLib.EntityType.Arc
                                                Dim line As ObjLib.Arc = h
                                                EntityCommands.AddArcIntersections(tempLine, line, ConstLine, -1)

                                            Case ObjLib.EntityType.Spline
                                                Dim line As ObjLib.Spline = h
                                                EntityCommands.AddSplineIntersections(tempLine, line, ConstLine, -1)
                                            Case ObjLib.EntityType.Ellipse
                                                Dim line As ObjLib.Ellipse = h
                                                EntityCommands.AddEllipseIntersections(tempLine, line, ConstLine, -1)


                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            ' As in the circle case, only the candidate is ever split into edges, never w.
            Case ObjLib.EntityType.Arc
                Dim paralel1 = CType(w, ObjLib.Arc)
                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then

                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target
                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then

                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' The line candidate is passed directly as the first
                                                ' argument, with the arc as both second and third
                                                ' argument.
                                                EntityCommands.AddArcIntersections(h, paralel1, paralel1, -1)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line As ObjLib.RayLine = h
                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line.StartPt
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line As ObjLib.ConstLine = h

                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddLineCircleIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line As ObjLib.PolyLineObj = h

                                                Dim tempLine As New ObjLib.Line()

                                                Dim svert(0) As ObjLib.Vector
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).Location.X, line.vertexler(i).Location.Y, line.vertexler(i).Location.Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' -1 is passed because arc crossings are ordered by
                                                    ' walking the arc, not by the edge they fall on.
                                                    EntityCommands.AddArcIntersections(tempLine, paralel1, paralel1, -1)

                                                Next


                                            Case ObjLib.EntityType.Circle
                                                Dim line As ObjLib.Circle = h
                                                ' Circle and arc candidates go to
                                                ' AddIntersectionPoints with the arc first and as
                                                ' the owner.
                                                EntityCommands.AddIntersectionPoints(paralel1, line, paralel1)

                                            Case ObjLib.EntityType.Arc
                                                Dim line As ObjLib.Arc = h
                                                EntityCommands.AddIntersectionPoints(paralel1, line, paralel1)

                                            Case ObjLib.EntityType.Spline
                                                Dim line As ObjLib.Spline = h
                                                Dim tempLine As New ObjLib.Line()
                                                Dim svert(0) As ObjLib.Vector
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).X, line.vertexler(i).Y, line.vertexler(i).Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' The spline candidate is tested edge by edge, each
                                                    ' edge tagged -1.
                                                    EntityCommands.AddArcIntersections(tempLine, paralel1, paralel1, -1)

                                                Next

                                            Case ObjLib.EntityType.Ellipse
                                                Dim line As ObjLib.Ellipse = h
                                                Dim tempLine As New ObjLib.Line()
                                                Dim svert(0) As ObjLib.Vector
                                                ReDim svert(line.vertexler.Count - 2)
                                                For i = 1 To line.vertexler.Count - 1
                                                    svert(i - 1) = New ObjLib.Vector(line.vertexler(i).X, line.vertexler(i).Y, line.vertexler(i).Z)
                                                Next
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)

                                                    ' The ellipse candidate is tested edge by edge
                                                    ' through its vertexler polygon.
                                                    EntityCommands.AddArcIntersections(tempLine, paralel1, paralel1, -1)

                                                Next
                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next
            Case ObjLib.EntityType.Spline
                Dim paralel1 = CType(w, ObjLib.Spline)

                ' The spline's vertices are copied once. Its edges go in with index i, so
                ' SegmentEntity's spline walk can match the crossings by No.
                Dim svert(0) As ObjLib.Vector
                ReDim svert(paralel1.vertexler.Count - 2)
                Dim kjx As Integer = paralel1.vertexler.Count - 1
                For i = 1 To kjx
                    svert(i - 1) = New ObjLib.Vector(paralel1.vertexler(i).X, paralel1.vertexler(i).Y, paralel1.vertexler(i).Z)
                Next

                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target
                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then
                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' A line candidate is passed whole, with -1 in place
                                                ' of a spline edge index.
                                                EntityCommands.AddSplineIntersections(h, paralel1, paralel1, -1)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line As ObjLib.RayLine = h
                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line.StartPt
                                                tempLine.EndPt = ls2

                                                ' A ray candidate is tested as its 10000-unit
                                                ' temporary Line against the whole spline, with -1.
                                                EntityCommands.AddSplineIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line As ObjLib.ConstLine = h

                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddSplineIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line As ObjLib.PolyLineObj = h

                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Edge i of the spline is tested against the whole
                                                    ' polyline candidate and tagged i.
                                                    EntityCommands.AddPolyLineIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Circle
                                                Dim line As ObjLib.Circle = h
                                                Dim tempLine As New ObjLib.Line()

                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each spline edge is tested against the circle
                                                    ' candidate and tagged with its index.
                                                    EntityCommands.AddLineCircleIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Arc
                                                Dim line As ObjLib.Arc = h
                                                Dim tempLine As New ObjLib.Line()

                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each spline edge is tested against the arc
                                                    ' candidate and tagged with its index.
                                                    EntityCommands.AddArcIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Spline
                                                Dim line As ObjLib.Spline = h

                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each spline edge is tested against the other
                                                    ' spline, with only this spline's edge index passed.
                                                    EntityCommands.AddSplineIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Ellipse
                                                Dim line As ObjLib.Ellipse = h
                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each spline edge is tested against the ellipse
                                                    ' candidate and tagged with its index.
                                                    EntityCommands.AddEllipseIntersections(tempLine, line, paralel1, i)

                                                Next

                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next

            Case ObjLib.EntityType.Ellipse
                Dim paralel1 = CType(w, ObjLib.Ellipse)

                ' The ellipse w is searched through its vertexler polygon, edge by edge. The edge
                ' index is passed, but SegmentEntity's ellipse case orders points by angle and
                ' does not read it.
                Dim svert(0) As ObjLib.Vector
                ReDim svert(paralel1.vertexler.Count - 2)
                Dim kjx As Integer = paralel1.vertexler.Count - 1
                For i = 1 To kjx
                    svert(i - 1) = New ObjLib.Vector(paralel1.vertexler(i).X, paralel1.vertexler(i).Y, paralel1.vertexler(i).Z)
                Next

                For Each aa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If aa.IsVisible = True And aa.isFrozen = False Then
                        For Each hh In aa.CollectionEntities
                            Dim h As Object
                            Dim O As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(hh)
                            h = O.Target
                            If h.eYapi = 1 Then
                                Dim sonuc As Boolean = True
                                sonuc = False
                                If h.Type <> ObjLib.EntityType.Point Then
                                    If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(h.BOundingBox) Then
                                        sonuc = True
                                    Else
                                        If h.BOundingBox.Contains(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                            sonuc = True
                                        Else
                                            If h.BOundingBox.IntersectsWith(RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect) = True Then
                                                sonuc = True
                                            Else
                                                If RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(h.BOundingBox) Then
                                                    sonuc = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                                If sonuc = True Then
                                    If h.ID <> w.ID Then
                                        Select Case h.Type
                                            Case ObjLib.EntityType.Line
                                                ' Line, ray and construction-line candidates are
                                                ' tested against the whole ellipse with -1.
                                                EntityCommands.AddEllipseIntersections(h, paralel1, paralel1, -1)
                                            Case ObjLib.EntityType.RayLine
                                                Dim line As ObjLib.RayLine = h
                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = line.StartPt
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddEllipseIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.ConstLine
                                                Dim line As ObjLib.ConstLine = h

                                                Dim dir As ObjLib.Vector = line.EndPt - line.StartPt
                                                Dim ndir As ObjLib.Vector = dir.norm
                                                Dim ls1 As ObjLib.Vector = line.StartPt - 10000.0 * (ndir)
                                                Dim ls2 As ObjLib.Vector = line.StartPt + 10000.0 * (ndir)
                                                Dim tempLine As New ObjLib.Line()
                                                tempLine.StartPt = ls1
                                                tempLine.EndPt = ls2

                                                EntityCommands.AddEllipseIntersections(tempLine, paralel1, paralel1, -1)

                                            Case ObjLib.EntityType.PolyLine
                                                Dim line As ObjLib.PolyLineObj = h

                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Edge i of the ellipse is tested against the
                                                    ' polyline candidate.
                                                    EntityCommands.AddPolyLineIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Circle
                                                Dim line As ObjLib.Circle = h
                                                Dim tempLine As New ObjLib.Line()

                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each ellipse edge is tested against the circle
                                                    ' candidate, with its index.
                                                    EntityCommands.AddLineCircleIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Arc
                                                Dim line As ObjLib.Arc = h
                                                Dim tempLine As New ObjLib.Line()

                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each ellipse edge is tested against the arc
                                                    ' candidate, with its index.
                                                    EntityCommands.AddArcIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Spline
                                                Dim line As ObjLib.Spline = h

                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each ellipse edge is tested against the spline
                                                    ' candidate, with its index.
                                                    EntityCommands.AddSplineIntersections(tempLine, line, paralel1, i)

                                                Next
                                            Case ObjLib.EntityType.Ellipse
                                                Dim line As ObjLib.Ellipse = h
                                                Dim tempLine As New ObjLib.Line()
                                                For i = 0 To svert.Count - 2

                                                    tempLine.StartPt = svert(i)
                                                    tempLine.EndPt = svert(i + 1)
                                                    ' Each ellipse edge is tested against another
                                                    ' ellipse, with only w's edge index passed.
                                                    EntityCommands.AddEllipseIntersections(tempLine, line, paralel1, i)

                                                Next

                                        End Select


                                    End If
                                End If
                            End If

                        Next
                    End If
                Next


        End Select
    End Sub

End Module
End Namespace
