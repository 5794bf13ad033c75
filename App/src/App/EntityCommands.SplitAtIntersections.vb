' Splits each entity in the input collection into pieces at the points stored for it in
' SelectionOps.ScratchCollection, and rebuilds the shared Dimensions collection with one
' SegmentlerStr per piece. ConvertEntities walks the input once and dispatches on enttype(). For
' each item it gathers the EntityPoint entries whose Obje.eid matches the item, orders them along
' the entity, and records consecutive points as segments. Straight kinds are ordered by distance
' from a reference point, polylines and splines span by span, circles and ellipses by angle around
' their centre, and arcs by sampling along their sweep. ScratchCollection must already hold the
' points before the call. One counter numbers every piece across all entities, so keys in
' Dimensions stay unique within a call.
Option Compare Text

Imports ObjLib

Namespace App
Partial Module EntityCommands
    ''' <summary>
    ''' Tmp holds the entities to split. Dimensions is cleared first, so afterwards it holds only
    ''' the pieces from this call. An item whose enttype() matches no case adds nothing.
    ''' </summary>
    Public Sub ConvertEntities(ByVal Tmp As Collection)
        Dimensions.Clear()
        ' Running piece number shared by every branch. Each piece takes the next value as its
        ' SecimID and as its key in Dimensions. The counter is also incremented for pieces that
        ' are then dropped, so the stored numbers can have gaps.
        Dim sayici As Integer = 0
        For Each item In Tmp
            Select Case item.enttype()
                Case 1
                    ' The item is cast to Line. Its pieces run from StartPt, through the ordered
                    ' points, to EndPt.
                    Dim ln As Line = item
                    Dim noktaListesi As New Collection

                    ' Only entries whose owner eid equals this item's are taken. Each is keyed by
                    ' the running match count as text, so two equal points from the same entity
                    ' still get distinct keys.
                    Dim tmpSayac As Integer = 0
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    ' The reference stays StartPt for the whole sort and is never moved to the
                    ' last chosen point.
                    Dim tmpNokta As Vector = ln.StartPt
                    ' Selection sort: each pass moves the point with the smallest norm2 from
                    ' StartPt into yenisiralamaListesi, which leaves the points ordered by
                    ' distance from the start and so by position along the line. Example: StartPt
                    ' (0,0,0) with points (7,0,0) and (3,0,0) gives the order (3,0,0), (7,0,0).
                    While noktaListesi.Count <> 0
                        ' The candidate minimum starts at 10^13. Strict < keeps the first of
                        ' several equally distant points.
                        Dim enKucuk As Double = 10 ^ 13
                        Dim maxNokta As Integer = 0
                        For i = 1 To noktaListesi.Count
                            Dim norm2 As Double = (tmpNokta - noktaListesi(i)).norm2
                            If norm2 < enKucuk Then enKucuk = norm2 : maxNokta = i
                        Next
                        yenisiralamaListesi.Add(noktaListesi.Item(maxNokta))
                        ' Removing by index shrinks the list, so the While loop ends once every
                        ' point has been moved.
                        noktaListesi.Remove(maxNokta)
                    End While
                    Dim noktaSayac As Integer = 0
                    Dim oncekiKonum As New Vector(0, 0, 0)
                    ' Builds one piece per ordered point, running from the previous position to
                    ' that point. The first piece starts at StartPt because oncekiKonum is set
                    ' there while noktaSayac is still 0.
                    For Each tmpobje As Vector In yenisiralamaListesi
                        If noktaSayac = 0 Then oncekiKonum = ln.StartPt
                        noktaSayac = noktaSayac + 1
                        Dim yenisegment As New SegmentlerStr
                        yenisegment.Obje = ln
                        yenisegment.points = New Collection
                        yenisegment.points.Add(oncekiKonum)
                        yenisegment.points.Add(tmpobje)
                        sayici += 1
                        yenisegment.SecimID = sayici
                        ' A piece whose two ends are exactly equal on all three coordinates is
                        ' discarded, for example when a point lies on StartPt. Its number is still
                        ' used up.
                        If oncekiKonum.X = tmpobje.X And oncekiKonum.Y = tmpobje.Y And oncekiKonum.Z = tmpobje.Z Then
                            yenisegment = Nothing
                        Else
                            Dimensions.Add(yenisegment, sayici)
                        End If
                        ' The next piece starts where this one ended.
                        oncekiKonum = tmpobje
                    Next
                    ' Closing piece from the last ordered point to EndPt. In the earlier example
                    ' with EndPt (10,0,0), the pieces are (0,0,0)-(3,0,0) numbered 1,
                    ' (3,0,0)-(7,0,0) numbered 2, and (7,0,0)-(10,0,0) numbered 3.
                    Dim yenisegment2 As New SegmentlerStr
                    yenisegment2.Obje = ln
                    yenisegment2.points = New Collection
                    ' With no points, the whole line becomes a single piece from StartPt to EndPt.
                    If yenisiralamaListesi.Count = 0 Then
                        oncekiKonum = ln.StartPt
                        yenisegment2.points.Add(ln.StartPt)
                    Else
                        yenisegment2.points.Add(oncekiKonum)
                    End If

                    yenisegment2.points.Add(ln.EndPt)
                    sayici += 1
                    yenisegment2.SecimID = sayici
                    ' Discarded when the last point lands exactly on EndPt, because the previous
                    ' loop already ended there.
                    If oncekiKonum.X = ln.EndPt.X And oncekiKonum.Y = ln.EndPt.Y And oncekiKonum.Z = ln.EndPt.Z Then
                        yenisegment2 = Nothing
                    Else
                        Dimensions.Add(yenisegment2, sayici)
                    End If
                    noktaListesi = Nothing
                    yenisiralamaListesi = Nothing
                Case EntityType.RayLine
                    ' The item is cast to RayLine and split the same way as the Line case. Only
                    ' the far end of the closing piece differs.
                    Dim ln As RayLine = item
                    Dim noktaListesi As New Collection

                    Dim tmpSayac As Integer = 0
                    ' The same eid filter and text keys as the Line case.
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    Dim tmpNokta As Vector = ln.StartPt
                    ' The same distance sort from StartPt as the Line case.
                    While noktaListesi.Count <> 0
                        Dim enKucuk As Double = 10 ^ 13
                        Dim maxNokta As Integer = 0
                        For i = 1 To noktaListesi.Count
                            Dim norm2 As Double = (tmpNokta - noktaListesi(i)).norm2
                            If norm2 < enKucuk Then enKucuk = norm2 : maxNokta = i
                        Next
                        yenisiralamaListesi.Add(noktaListesi.Item(maxNokta))
                        noktaListesi.Remove(maxNokta)
                    End While
                    Dim noktaSayac As Integer = 0

                    Dim oncekiKonum As New Vector(0, 0, 0)
                    ' One piece per ordered point, starting from StartPt. Exactly equal ends are
                    ' discarded but still numbered.
                    For Each tmpobje As Vector In yenisiralamaListesi
                        If noktaSayac = 0 Then oncekiKonum = ln.StartPt
                        noktaSayac = noktaSayac + 1
                        Dim yenisegment As New SegmentlerStr
                        yenisegment.Obje = ln
                        yenisegment.points = New Collection
                        yenisegment.points.Add(oncekiKonum)
                        yenisegment.points.Add(tmpobje)
                        sayici += 1
                        yenisegment.SecimID = sayici
                        If oncekiKonum.X = tmpobje.X And oncekiKonum.Y = tmpobje.Y And oncekiKonum.Z = tmpobje.Z Then
                            yenisegment = Nothing
                        Else
                            Dimensions.Add(yenisegment, sayici)
                        End If
                        oncekiKonum = tmpobje
                    Next
                    Dim yenisegment2 As New SegmentlerStr
                    yenisegment2.Obje = ln
                    yenisegment2.points = New Collection
                    If yenisiralamaListesi.Count = 0 Then
                        oncekiKonum = ln.StartPt
                        yenisegment2.points.Add(ln.StartPt)
                    Else
                        yenisegment2.points.Add(oncekiKonum)
                    End If
                    ' EndPt is used only to give the direction. The closing piece ends at StartPt
                    ' plus 10000 times yon.norm, measured from StartPt rather than from EndPt.
                    Dim yon As Vector = ln.EndPt - ln.StartPt
                    Dim yon_normal As Vector = yon.norm
                    Dim yon_1 As Vector = ln.StartPt + 10000 * yon_normal

                    yenisegment2.points.Add(yon_1)
                    sayici += 1
                    yenisegment2.SecimID = sayici
                    ' The closing piece is discarded when the last point coincides exactly with
                    ' that far point.
                    If oncekiKonum.X = yon_1.X And oncekiKonum.Y = yon_1.Y And oncekiKonum.Z = yon_1.Z Then
                        yenisegment2 = Nothing
                    Else
                        Dimensions.Add(yenisegment2, sayici)
                    End If
                    noktaListesi = Nothing
                    yenisiralamaListesi = Nothing
                Case EntityType.ConstLine
                    ' The item is cast to ConstLine. Both ends of its pieces are computed points
                    ' rather than stored endpoints.
                    Dim ln As ConstLine = item
                    ' yon_1 lies 10000 times yon.norm behind StartPt and yon_2 the same amount
                    ' ahead, so the pieces cover a finite stretch with StartPt in its middle.
                    Dim yon As Vector = ln.EndPt - ln.StartPt
                    Dim yon_norm As Vector = yon.norm
                    Dim yon_1 As Vector = ln.StartPt - 10000 * yon_norm
                    Dim yon_2 As Vector = ln.StartPt + 10000 * yon_norm
                    Dim noktaListesi As New Collection
                    Dim tmpSayac As Integer = 0
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    ' Sorting uses yon_1 as the reference, so the points come out ordered from the
                    ' back end towards the front end.
                    Dim tmpNokta As Vector = yon_1
                    While noktaListesi.Count <> 0
                        Dim enKucuk As Double = 10 ^ 13
                        Dim maxNokta As Integer = 0
                        For i = 1 To noktaListesi.Count
                            Dim norm2 As Double = (tmpNokta - noktaListesi(i)).norm2
                            If norm2 < enKucuk Then enKucuk = norm2 : maxNokta = i
                        Next
                        yenisiralamaListesi.Add(noktaListesi.Item(maxNokta))
                        noktaListesi.Remove(maxNokta)
                    End While
                    Dim noktaSayac As Integer = 0
                    Dim oncekiKonum As New Vector(0, 0, 0)
                    For Each tmpobje As Vector In yenisiralamaListesi
                        ' The first piece starts at yon_1 instead of StartPt.
                        If noktaSayac = 0 Then oncekiKonum = yon_1
                        noktaSayac = noktaSayac + 1
                        Dim yenisegment As New SegmentlerStr
                        yenisegment.Obje = ln
                        yenisegment.points = New Collection
                        yenisegment.points.Add(oncekiKonum)
                        yenisegment.points.Add(tmpobje)
                        sayici += 1
                        yenisegment.SecimID = sayici
                        If oncekiKonum.X = tmpobje.X And oncekiKonum.Y = tmpobje.Y And oncekiKonum.Z = tmpobje.Z Then
                            yenisegment = Nothing
                        Else
                            Dimensions.Add(yenisegment, sayici)
                        End If
                        oncekiKonum = tmpobje
                    Next
                    Dim yenisegment2 As New SegmentlerStr
                    yenisegment2.Obje = ln
                    yenisegment2.points = New Collection
                    ' With no points, one piece runs from yon_1 to yon_2.
                    If yenisiralamaListesi.Count = 0 Then
                        oncekiKonum = yon_1
                        yenisegment2.points.Add(yon_1)
                    Else
                        yenisegment2.points.Add(oncekiKonum)
                    End If
                    yenisegment2.points.Add(yon_2)
                    sayici += 1
                    yenisegment2.SecimID = sayici
                    ' Discarded when the last point equals yon_2 exactly.
                    If oncekiKonum.X = yon_2.X And oncekiKonum.Y = yon_2.Y And oncekiKonum.Z = yon_2.Z Then
                        yenisegment2 = Nothing
                    Else
                        Dimensions.Add(yenisegment2, sayici)
                    End If
                    noktaListesi = Nothing
                    yenisiralamaListesi = Nothing
                Case EntityType.PolyLine
                    ' Polyline pieces are built by accumulation. seg collects vertices until a
                    ' point on the current span closes it. The next piece then starts at that same
                    ' point, so one piece can pass through several vertices.
                    Dim pln As PolyLineObj = item
                    Dim seg As SegmentlerStr = Nothing
                    Dim ilk As Vector = New Vector(0, 0, 0)
                    Dim birincimi As Boolean = False
                    ' vertexler is generated on demand when it is Nothing. The indexing below
                    ' needs it populated.
                    If pln.vertexler Is Nothing Then pln.regenVertex()
                    ' k takes the vertices at indexes 1 to Count-1 of vertexler and stores them
                    ' from index 0. Span j is the stretch that starts at k(j).
                    Dim k(0) As Vector
                    ReDim k(pln.vertexler.Count - 2)
                    For i = 1 To pln.vertexler.Count - 1
                        k(i - 1) = New Vector(pln.vertexler(i).Location.X, pln.vertexler(i).Location.Y, pln.vertexler(i).Location.Z)
                    Next
                    ' Example: k = A, B, C and one point P whose No is 1. At j=0 seg is [A]. At
                    ' j=1 B is added and P closes [A, B, P], then [P] opens. At j=2 C is added and
                    ' the last step stores [P, C].
                    For j = 0 To k.Count - 1
                        ' birincimi is False only before the first vertex, so a fresh seg is
                        ' opened there. PolyLineSegNo records the span where the piece begins.
                        If Not birincimi Then
                            seg = New SegmentlerStr()
                            seg.Obje = pln
                            birincimi = True
                            seg.points = New Collection()
                            seg.PolyLineSegNo = j
                        End If
                        seg.points.Add(k(j))
                        Dim noktaListesi As New Collection

                        Dim tmpSayac As Integer = 0
                        For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                            ' A point must match both the entity and the span index No, so each
                            ' span is split only by its own points.
                            If NoktaInfo.Obje.eid = item.eid And NoktaInfo.No = j Then
                                tmpSayac = tmpSayac + 1
                                noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                            End If
                        Next
                        ' A single point on the span needs no sorting. It is appended to close the
                        ' current piece, which is stored, and a new piece starts at the same point
                        ' with this span number.
                        If birincimi And tmpSayac = 1 Then
                            seg.Obje = pln
                            seg.points.Add(noktaListesi.Item(1))
                            sayici += 1
                            seg.SecimID = sayici
                            Dimensions.Add(seg, sayici)
                            seg = New SegmentlerStr()
                            seg.PolyLineSegNo = j
                            seg.Obje = pln
                            birincimi = True
                            seg.points = New Collection()
                            seg.points.Add(noktaListesi.Item(1))
                        End If
                        ' Several points on one span are sorted by distance from the span's start
                        ' vertex k(j). Each one in turn closes the current piece and opens the
                        ' next.
                        If birincimi And tmpSayac > 1 Then
                            Dim yenisiralamaListesi As New Collection
                            Dim tmpNokta As Vector = k(j)
                            While noktaListesi.Count <> 0
                                Dim enKucuk As Double = 10 ^ 13
                                Dim maxNokta As Integer = 0
                                For i = 1 To noktaListesi.Count
                                    Dim norm2 As Double = (tmpNokta - noktaListesi(i)).norm2
                                    If norm2 < enKucuk Then enKucuk = norm2 : maxNokta = i
                                Next
                                yenisiralamaListesi.Add(noktaListesi.Item(maxNokta))
                                noktaListesi.Remove(maxNokta)
                            End While
                            seg.Obje = pln
                            ' Every ordered point ends one stored piece and becomes the first
                            ' point of the next, so neighbouring pieces share their end points.
                            For Each tmpobje In yenisiralamaListesi
                                seg.points.Add(tmpobje)
                                sayici += 1
                                seg.SecimID = sayici
                                Dimensions.Add(seg, sayici)
                                seg = New SegmentlerStr()
                                seg.Obje = pln
                                birincimi = True
                                seg.points = New Collection()
                                seg.PolyLineSegNo = j
                                seg.points.Add(tmpobje)
                            Next
                        End If
                        ' At the last vertex, the piece still open is numbered and stored, and
                        ' birincimi is cleared.
                        If j = k.Count - 1 Then
                            sayici += 1
                            seg.SecimID = sayici
                            Dimensions.Add(seg, sayici)
                            birincimi = False
                        End If
                        noktaListesi = Nothing
                    Next
                Case EntityType.Spline
                    ' The item is cast to Spline and uses the same accumulation as the polyline
                    ' case. Its vertexler entries expose X, Y and Z directly, and the list is not
                    ' regenerated, so it must already be populated.
                    Dim spl As Spline = item
                    Dim seg As SegmentlerStr = Nothing
                    Dim ilk As Vector = New Vector(0, 0, 0)
                    Dim birincimi As Boolean = False
                    Dim k(0) As Vector
                    ReDim k(spl.vertexler.Count - 2)
                    For i = 1 To spl.vertexler.Count - 1
                        k(i - 1) = New Vector(spl.vertexler(i).X, spl.vertexler(i).Y, spl.vertexler(i).Z)
                    Next
                    ' See the polyline example: pieces close at points whose No matches the span
                    ' and otherwise extend across vertices.
                    For j = 0 To k.Count - 1
                        If Not birincimi Then
                            seg = New SegmentlerStr()
                            seg.Obje = spl
                            birincimi = True
                            seg.points = New Collection()
                            seg.PolyLineSegNo = j
                        End If
                        seg.points.Add(k(j))
                        Dim noktaListesi As New Collection

                        Dim tmpSayac As Integer = 0
                        For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                            ' Points are matched by entity and by span index No, as in the
                            ' polyline case.
                            If NoktaInfo.Obje.eid = item.eid And NoktaInfo.No = j Then
                                tmpSayac = tmpSayac + 1
                                noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                            End If
                        Next
                        ' A single point closes the current piece and starts the next one at the
                        ' same location.
                        If birincimi And tmpSayac = 1 Then
                            seg.Obje = spl
                            seg.points.Add(noktaListesi.Item(1))
                            sayici += 1
                            seg.SecimID = sayici
                            Dimensions.Add(seg, sayici)
                            seg = New SegmentlerStr()
                            seg.PolyLineSegNo = j
                            seg.Obje = spl
                            birincimi = True
                            seg.points = New Collection()
                            seg.points.Add(noktaListesi.Item(1))
                        End If
                        ' Several points are sorted by distance from k(j) and each one splits the
                        ' run.
                        If birincimi And tmpSayac > 1 Then
                            Dim yenisiralamaListesi As New Collection
                            Dim tmpNokta As Vector = k(j)
                            While noktaListesi.Count <> 0
                                Dim enKucuk As Double = 10 ^ 13
                                Dim maxNokta As Integer = 0
                                For i = 1 To noktaListesi.Count
                                    Dim norm2 As Double = (tmpNokta - noktaListesi(i)).norm2
                                    If norm2 < enKucuk Then enKucuk = norm2 : maxNokta = i
                                Next
                                yenisiralamaListesi.Add(noktaListesi.Item(maxNokta))
                                noktaListesi.Remove(maxNokta)
                            End While
                            seg.Obje = spl
                            For Each tmpobje In yenisiralamaListesi
                                seg.points.Add(tmpobje)
                                sayici += 1
                                seg.SecimID = sayici
                                Dimensions.Add(seg, sayici)
                                seg = New SegmentlerStr()
                                seg.Obje = spl
                                birincimi = True
                                seg.points = New Collection()
                                seg.PolyLineSegNo = j
                                seg.points.Add(tmpobje)
                            Next
                        End If
                        ' The open piece is stored after the last vertex.
                        If j = k.Count - 1 Then
                            sayici += 1
                            seg.SecimID = sayici
                            Dimensions.Add(seg, sayici)
                            birincimi = False
                        End If
                        noktaListesi = Nothing
                    Next
                Case 4
                    ' The item is cast to Circle. Points are ordered by angle around Center and
                    ' split into arcs between neighbours. A closing piece joins the last point
                    ' back to the first, so the pieces go all the way round.
                    Dim ci As Circle = item
                    Dim noktaListesi As New Collection

                    Dim tmpSayac As Integer = 0
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    Dim sonuc As New Collection
                    tmpSayac = 0
                    Dim arraylist As New ArrayList
                    Dim acilari As New ArrayList
                    For i = 1 To noktaListesi.Count
                        Dim gc As New Vector(1, 0, 0)
                        Dim nok As Vector = noktaListesi(i)
                        Dim yonV As Vector = nok - ci.Center

                        ' Angle from the +X axis to the direction from Center to the point, as
                        ' returned by GetAngle. The values are only compared with each other when
                        ' sorting.
                        Dim ac_ = GeometryHelpers.GetAngle(gc, yonV.norm)
                        arraylist.Add(ac_)
                        acilari.Add(noktaListesi.Item(i))
                    Next
                    ' Selection sort on the angles, with arraylist and acilari kept as parallel
                    ' lists. Strict < keeps the first minimum, and ArrayList.Remove deletes the
                    ' first element equal to the given value, so the angle removed is the one at
                    ' index sira.
                    While arraylist.Count <> 0
                        ' The starting minimum is 10^12; the first smaller angle replaces it.
                        Dim mincik As Double = 10 ^ 12
                        Dim sira As Integer = 0
                        For i = 0 To arraylist.Count - 1
                            If arraylist(i) < mincik Then mincik = arraylist(i) : sira = i
                        Next
                        sonuc.Add(acilari.Item(sira))
                        arraylist.Remove(arraylist(sira))
                        acilari.Remove(acilari(sira))
                    End While

                    yenisiralamaListesi = sonuc
                    sonuc = Nothing
                    Dim yenisegment As SegmentlerStr = Nothing
                    tmpSayac = 0
                    If Not (yenisiralamaListesi Is Nothing) Then
                        If yenisiralamaListesi.Count > 0 Then
                            ' Each point after the first closes the current piece and opens the
                            ' next at the same point. Points a, b, c sorted by angle give pieces
                            ' a-b and b-c.
                            For Each tmpobje As Vector In yenisiralamaListesi
                                tmpSayac = tmpSayac + 1
                                If tmpSayac = 1 Then
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ci
                                    yenisegment.points = New Collection()
                                End If
                                yenisegment.points.Add(tmpobje)
                                If yenisegment.points.Count > 1 Then
                                    sayici += 1
                                    yenisegment.SecimID = sayici
                                    Dimensions.Add(yenisegment, sayici)
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ci
                                    yenisegment.points = New Collection()
                                    yenisegment.points.Add(tmpobje)
                                End If
                            Next
                            ' Closing piece c-a crosses the point where the angle order wraps
                            ' around. With a single point, both ends of this piece are that point,
                            ' and it is the only piece stored.
                            yenisegment = New SegmentlerStr()
                            yenisegment.Obje = ci
                            yenisegment.points = New Collection()
                            yenisegment.points.Add(yenisiralamaListesi(yenisiralamaListesi.Count))
                            yenisegment.points.Add(yenisiralamaListesi(1))

                            sayici += 1
                            yenisegment.SecimID = sayici
                            Dimensions.Add(yenisegment, sayici)
                        Else
                            ' With no points, the whole circle is one piece whose two ends are
                            ' both at Center + (radius, 0), with Z set to 0.
                            yenisegment = New SegmentlerStr()
                            yenisegment.Obje = ci
                            yenisegment.points = New Collection()
                            Dim ntk As Vector = New Vector(ci.Center.X + ci._radius, ci.Center.Y, 0)
                            yenisegment.points.Add(ntk)
                            yenisegment.points.Add(ntk)
                            sayici += 1
                            yenisegment.SecimID = sayici
                            Dimensions.Add(yenisegment, sayici)
                        End If
                    End If
                Case 44
                    ' The sampling resolution comes from GeometryHelpers.segmentsayisi; a larger
                    ' count gives a smaller step.
                    Dim TessSegCount As Integer = GeometryHelpers.segmentsayisi
                    ' The item is cast to ArcEntity. Points are ordered by walking the arc from
                    ' its start angle to its end angle and accepting candidates as the walk
                    ' reaches them.
                    Dim ar As ArcEntity = item
                    Dim noktaListesi As New Collection
                    Dim tmpSayac As Integer = 0
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    Dim tmp1 As Vector

                    ' The arc's own start and end points are added to the candidates, so the first
                    ' and last pieces reach the arc ends.
                    tmp1 = ar.Center + New Vector(ar._Radius * Math.Cos(ar._StartAngle), ar._Radius * Math.Sin(ar._StartAngle), 0)
                    tmpSayac = tmpSayac + 1
                    noktaListesi.Add(tmp1, tmpSayac.ToString)

                    tmp1 = ar.Center + New Vector(ar._Radius * Math.Cos(ar._EndAngle), ar._Radius * Math.Sin(ar._EndAngle), 0)
                    tmpSayac = tmpSayac + 1
                    noktaListesi.Add(tmp1, tmpSayac.ToString)

                    Dim karsilastirilanlarKoleksiyon As New Collection
                    tmpSayac = 0
                    ' When the start angle is greater than the end angle, 2π is added to the end
                    ' angle on the arc itself, and it stays changed after the call. Example: start
                    ' 6.0 and end 0.5 rad gives end 6.7832, a sweep of 0.7832.
                    If ar._StartAngle > ar._EndAngle Then ar._EndAngle += 2 * Math.PI
                    ' Step = sweep / TessSegCount / (2π). Example: a sweep of π with TessSegCount
                    ' 36 gives π/36/(2π) = 1/72, about 0.0139 rad.
                    Dim aci_ As Double = Math.Abs(ar._StartAngle - ar._EndAngle) / TessSegCount / (2 * Math.PI)
                    ' A zero sweep gives a zero step, and the arc then adds no pieces.
                    If aci_ > 0 Then
                        Dim maks_mesafe As Vector = ar.Center + New Vector(ar._Radius * Math.Cos(ar._StartAngle), ar._Radius * Math.Sin(ar._StartAngle), 0)
                        Dim yeni_mesafe As Vector = ar.Center + New Vector(ar._Radius * Math.Cos(ar._StartAngle + aci_), ar._Radius * Math.Sin(ar._StartAngle + aci_), 0)
                        ' The threshold is the norm2 of the chord from the start point to the
                        ' sample one step further. A candidate is reached when its norm2 from a
                        ' sample is below it.
                        Dim yari_Capcarpi2 As Double = (maks_mesafe - yeni_mesafe).norm2
                        Dim kontrol As Vector
                        ' The For loop walks the sweep in order, so candidates are accepted in the
                        ' order the arc passes them. Each sample accepts at most one candidate:
                        ' the first close one that has not been taken yet.
                        For i As Double = ar._StartAngle To ar._EndAngle Step aci_
                            kontrol = ar.Center + New Vector(ar._Radius * Math.Cos(i), ar._Radius * Math.Sin(i), 0)
                            For i2 = 1 To noktaListesi.Count
                                ' Contains checks the index keys of candidates already accepted,
                                ' so one candidate is never taken twice.
                                If ((kontrol - noktaListesi(i2)).norm2 < yari_Capcarpi2) And (Not karsilastirilanlarKoleksiyon.Contains(i2.ToString)) Then
                                    Dim Cakisirmi As Boolean = False
                                    For Each mevcut As Vector In karsilastirilanlarKoleksiyon
                                        ' A candidate within 0.0001 on every axis of an accepted
                                        ' point counts as the same location. The search for this
                                        ' sample then stops without adding it.
                                        If Math.Abs(mevcut.X - noktaListesi(i2).X) < 0.0001 And Math.Abs(mevcut.Y - noktaListesi(i2).Y) < 0.0001 And Math.Abs(mevcut.Z - noktaListesi(i2).Z) < 0.0001 Then
                                            Cakisirmi = True
                                            Exit For
                                        End If
                                    Next
                                    If Cakisirmi Then Exit For
                                    ' The candidate is keyed by its index so that later samples
                                    ' skip it.
                                    karsilastirilanlarKoleksiyon.Add(noktaListesi(i2), i2.ToString)
                                    Exit For
                                End If
                            Next
                        Next
                        ' The end point is checked once more after the loop. A Double loop can
                        ' stop before _EndAngle when the sweep is not a whole number of steps.
                        kontrol = ar.Center + New Vector(ar._Radius * Math.Cos(ar._EndAngle), ar._Radius * Math.Sin(ar._EndAngle), 0)
                        For i2 = 1 To noktaListesi.Count
                            If ((kontrol - noktaListesi(i2)).norm2 < yari_Capcarpi2) And (Not karsilastirilanlarKoleksiyon.Contains(i2.ToString)) Then
                                Dim Cakisirmi As Boolean = False
                                For Each mevcut As Vector In karsilastirilanlarKoleksiyon
                                    If Math.Abs(mevcut.X - noktaListesi(i2).X) < 0.0001 And Math.Abs(mevcut.Y - noktaListesi(i2).Y) < 0.0001 And Math.Abs(mevcut.Z - noktaListesi(i2).Z) < 0.0001 Then
                                        Cakisirmi = True
                                        Exit For
                                    End If
                                Next
                                If Cakisirmi Then Exit For
                                karsilastirilanlarKoleksiyon.Add(noktaListesi(i2), i2.ToString)
                                Exit For
                            End If
                        Next
                        ' Pieces join consecutive accepted points. There is no closing piece,
                        ' because the arc is open, and a single accepted point yields no piece.
                        yenisiralamaListesi = karsilastirilanlarKoleksiyon
                        karsilastirilanlarKoleksiyon = Nothing
                        Dim yenisegment As SegmentlerStr = Nothing
                        tmpSayac = 0
                        If Not (yenisiralamaListesi Is Nothing) Then
                            ' Same chaining as the circle case: every point after the first stores
                            ' one piece and opens the next.
                            For Each tmpobje As Vector In yenisiralamaListesi
                                tmpSayac = tmpSayac + 1
                                If tmpSayac = 1 Then
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ar
                                    yenisegment.points = New Collection()
                                End If
                                yenisegment.points.Add(tmpobje)
                                If yenisegment.points.Count > 1 Then
                                    sayici += 1
                                    yenisegment.SecimID = sayici
                                    Dimensions.Add(yenisegment, sayici)
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ar
                                    yenisegment.points = New Collection()
                                    yenisegment.points.Add(tmpobje)
                                End If
                            Next
                        End If
                    End If
                Case EntityType.Ellipse
                    ' The item is cast to Ellipse. Points are ordered by angle around m_center, as
                    ' in the circle case, and a closing piece joins the last point back to the
                    ' first.
                    Dim ar As Ellipse = item
                    ' fi is the angle from the +X axis to the direction of m_MajorAxisPt. It is
                    ' used only when there are no points.
                    Dim ilk As Vector = ar.m_MajorAxisPt.norm
                    Dim fi As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), ilk)
                    Dim noktaListesi As New Collection
                    Dim tmpSayac As Integer = 0
                    For Each NoktaInfo As EntityPoint In SelectionOps.ScratchCollection
                        If NoktaInfo.Obje.eid = item.eid Then
                            tmpSayac = tmpSayac + 1
                            noktaListesi.Add(NoktaInfo.Pt, tmpSayac.ToString)
                        End If
                    Next
                    Dim yenisiralamaListesi As New Collection
                    Dim sonuc As New Collection
                    tmpSayac = 0
                    Dim arraylist As New ArrayList
                    Dim acilari As New ArrayList
                    For i = 1 To noktaListesi.Count
                        Dim gc As New Vector(1, 0, 0)
                        Dim nok As Vector = noktaListesi(i)
                        Dim yonV As Vector = nok - ar.m_center

                        ' Angle from the +X axis to the direction from m_center to the point; the
                        ' values are only compared with each other.
                        Dim ac_ = GeometryHelpers.GetAngle(gc, yonV.norm)
                        arraylist.Add(ac_)
                        acilari.Add(noktaListesi.Item(i))
                    Next
                    ' The same selection sort as the circle case: arraylist and acilari stay
                    ' parallel, and the smallest angle is removed first.
                    While arraylist.Count <> 0
                        Dim mincik As Double = 10 ^ 12
                        Dim sira As Integer = 0
                        For i = 0 To arraylist.Count - 1
                            If arraylist(i) < mincik Then mincik = arraylist(i) : sira = i
                        Next
                        sonuc.Add(acilari.Item(sira))
                        arraylist.Remove(arraylist(sira))
                        acilari.Remove(acilari(sira))
                    End While

                    yenisiralamaListesi = sonuc
                    sonuc = Nothing
                    Dim yenisegment As SegmentlerStr = Nothing
                    tmpSayac = 0
                    If Not (yenisiralamaListesi Is Nothing) Then
                        If yenisiralamaListesi.Count > 0 Then
                            ' Each point after the first closes a piece and opens the next at the
                            ' same point.
                            For Each tmpobje As Vector In yenisiralamaListesi
                                tmpSayac = tmpSayac + 1
                                If tmpSayac = 1 Then
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ar
                                    yenisegment.points = New Collection()
                                End If
                                yenisegment.points.Add(tmpobje)
                                If yenisegment.points.Count > 1 Then
                                    sayici += 1
                                    yenisegment.SecimID = sayici
                                    Dimensions.Add(yenisegment, sayici)
                                    yenisegment = New SegmentlerStr()
                                    yenisegment.Obje = ar
                                    yenisegment.points = New Collection()
                                    yenisegment.points.Add(tmpobje)
                                End If
                            Next
                            ' Closing piece from the highest-angle point back to the lowest, so
                            ' the pieces go all the way round the ellipse.
                            yenisegment = New SegmentlerStr()
                            yenisegment.Obje = ar
                            yenisegment.points = New Collection()
                            yenisegment.points.Add(yenisiralamaListesi(yenisiralamaListesi.Count))
                            yenisegment.points.Add(yenisiralamaListesi(1))

                            sayici += 1
                            yenisegment.SecimID = sayici
                            Dimensions.Add(yenisegment, sayici)
                        Else
                            yenisegment = New SegmentlerStr()
                            yenisegment.Obje = ar
                            ' With no points, a single piece is stored that holds only one point,
                            ' unlike the two-point piece of the circle case.
                            yenisegment.points = New Collection()
                            ' Example: a major axis point whose norm2 is 10 with fi = 90 gives the
                            ' point (0, 5, 0) from m_center.
                            Dim uzunluk As Double = ar.m_MajorAxisPt.norm2 / 2

                            Dim majorAxisLength As Double = uzunluk * ar.Ratio * 2

                            Dim cosfi As Double
                            Dim sinfi As Double
                            Dim cos_fi As Double
                            Dim sin_fi As Double

                            ' fi is multiplied by π/180, so the result of GetAngle is used as
                            ' degrees here.
                            sinfi = Math.Sin(fi * Math.PI / 180)
                            cosfi = Math.Cos(fi * Math.PI / 180)
                            ' With parameter 0, sin_fi is 0 and cos_fi is 1. nx and ny then reduce
                            ' to uzunluk times (cos fi, sin fi), which places the point along the
                            ' major axis direction.
                            sin_fi = Math.Sin(0)
                            cos_fi = Math.Cos(0)

                            Dim nx As Double = uzunluk * cos_fi * cosfi - majorAxisLength * sin_fi * sinfi
                            Dim ny As Double = uzunluk * cos_fi * sinfi + majorAxisLength * sin_fi * cosfi
                            ' The point is placed relative to m_center, and Z stays 0.
                            yenisegment.points.Add(ar.m_center + New Vector(nx, ny, 0))
                            sayici += 1
                            yenisegment.SecimID = sayici
                            Dimensions.Add(yenisegment, sayici)
                        End If
                    End If
            End Select
        Next
    End Sub

End Module
End Namespace
