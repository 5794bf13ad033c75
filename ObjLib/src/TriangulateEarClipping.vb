''' <summary>
''' Ear-clipping triangulation of one outline with holes. The first reginfo of the collection is the outline, the others
''' are holes inside it; each hole is joined to the outline by a bridge to the nearest vertex it can see, then ears are cut.
''' A triangle corner gives its ring's SegmentPtler index (P1..P3), RegionNo (P*_Obj) and tehditli (P*_child_Obj).
''' The rings are projected on the plane of the outline, so 3D faces work too, and the triangles keep the outline's winding.
''' A closing point equal to the first and repeated points are left out.
''' </summary>
Public NotInheritable Class TriangulateEarClipping
    ''' <summary>
    ''' A ring corner in the 2D working plane. U and V are the projected coordinates, Halka is the
    ''' source reginfo and No is the index in its SegmentPtler. Triangles can therefore point back
    ''' to the source vertices even after bridging repeats corners.
    ''' </summary>
    Private Structure Kose
        Public U As Double, V As Double
        Public Halka As reginfo
        Public No As Integer
    End Structure

    ''' <summary>
    ''' Rings are projected and cleaned, their winding is normalised, holes are bridged into the
    ''' outline one by one, and the merged ring is ear-clipped. Any degenerate outline yields an
    ''' empty list.
    ''' </summary>
    Public Shared Function Triangulate(ByVal regions As Collection) As List(Of TriangleEski)
        Dim sonuc As New List(Of TriangleEski)
        If regions Is Nothing OrElse regions.Count = 0 Then Return sonuc
        ' Collection is 1-based, so regions(1) is the outline.
        Dim dis As reginfo = regions(1)
        If dis Is Nothing OrElse dis.SegmentPtler Is Nothing OrElse dis.SegmentPtler.Length < 3 Then Return sonuc
        Dim n As Vector = Vector.CalcNormalPolygon(dis.SegmentPtler)
        If n.norm2 = 0 Then Return sonuc
        ' Drops the axis where the normal is largest. n=(0,0,1) keeps X,Y. n=(0.9,0.1,0.3) gives
        ' eksen 0 and keeps Y,Z. A tie between X and Y picks X, and a tie with Z picks Z.
        Dim eksen As Integer = 2
        If Math.Abs(n.X) >= Math.Abs(n.Y) AndAlso Math.Abs(n.X) > Math.Abs(n.Z) Then
            eksen = 0
        ElseIf Math.Abs(n.Y) > Math.Abs(n.Z) Then
            eksen = 1
        End If
        Dim olcek As Double = 0
        For Each p As Vector In dis.SegmentPtler
            olcek = Math.Max(olcek, Math.Max(Math.Abs(p.X), Math.Max(Math.Abs(p.Y), Math.Abs(p.Z))))
        Next
        If olcek = 0 Then Return sonuc
        ' Tolerance is relative to the largest absolute coordinate, so coordinates up to 1000 give
        ' tol 1e-6.
        Dim tol As Double = olcek * 0.000000001
        Dim halkalar As New List(Of List(Of Kose))
        For k As Integer = 1 To regions.Count
            Dim r As reginfo = regions(k)
            If r Is Nothing OrElse r.SegmentPtler Is Nothing Then Continue For
            Dim h As New List(Of Kose)
            For i As Integer = 0 To r.SegmentPtler.Length - 1
                Dim p As Vector = r.SegmentPtler(i)
                ' No keeps the original index i, even when earlier points were skipped as
                ' duplicates.
                Dim c As New Kose With {.Halka = r, .No = i}
                Select Case eksen
                    Case 0 : c.U = p.Y : c.V = p.Z
                    Case 1 : c.U = p.Z : c.V = p.X
                    Case Else : c.U = p.X : c.V = p.Y
                End Select
                If h.Count > 0 AndAlso Ayni(h(h.Count - 1), c, tol) Then Continue For
                h.Add(c)
            Next
            ' Trailing points equal to the first are removed, and more than one is removed if
            ' present.
            Do While h.Count > 1 AndAlso Ayni(h(0), h(h.Count - 1), tol)
                h.RemoveAt(h.Count - 1)
            Loop
            ' A hole with fewer than three distinct corners is silently dropped, but such an
            ' outline ends the call.
            If h.Count >= 3 Then halkalar.Add(h)
            If k = 1 AndAlso h.Count < 3 Then Return sonuc
        Next
        ' Outline counter-clockwise in the working plane (mirrored if need be, which keeps the outline's winding in the
        ' triangles), holes clockwise.
        Dim ters As Boolean = Alan(halkalar(0)) < 0
        ' Negating U flips every ring together. Ekle reports original indices, so triangles
        ' counter-clockwise here have the outline's original winding in 3D.
        If ters Then
            For Each h As List(Of Kose) In halkalar
                For i As Integer = 0 To h.Count - 1
                    Dim c As Kose = h(i) : c.U = -c.U : h(i) = c
                Next
            Next
        End If
        ' A clockwise hole has negative Alan, which Kulak and KoseIcinde rely on after bridging.
        For i As Integer = 1 To halkalar.Count - 1
            If Alan(halkalar(i)) > 0 Then halkalar(i).Reverse()
        Next
        Dim poli As List(Of Kose) = halkalar(0)
        Dim delikler As List(Of List(Of Kose)) = halkalar.GetRange(1, halkalar.Count - 1)
        ' Holes are sorted by right-most U, largest first, so the right-most hole is bridged
        ' first.
        delikler.Sort(Function(a, b) EnSag(b).CompareTo(EnSag(a)))
        Do While delikler.Count > 0
            Dim h As List(Of Kose) = delikler(0)
            delikler.RemoveAt(0)
            ' Each call returns a new ring with one hole merged in. Holes not yet merged are
            ' passed so the bridge avoids their edges.
            poli = KopruKur(poli, h, delikler, tol)
        Loop
        ' eps compares with Capraz values (twice a triangle's area), so it scales with olcek
        ' squared. olcek 1000 gives eps 1e-6.
        KulakKes(poli, sonuc, olcek * olcek * 0.000000000001)
        Return sonuc
    End Function

    Private Shared Function Ayni(ByVal a As Kose, ByVal b As Kose, ByVal tol As Double) As Boolean
        Return Math.Abs(a.U - b.U) <= tol AndAlso Math.Abs(a.V - b.V) <= tol
    End Function
    Private Shared Function Alan(ByVal h As List(Of Kose)) As Double
        Dim s As Double = 0
        For i As Integer = 0 To h.Count - 1
            ' Shoelace sum, with Mod closing the ring. The square (0,0),(1,0),(1,1),(0,1) gives
            ' s=2, area 1, positive for counter-clockwise.
            Dim a As Kose = h(i), b As Kose = h((i + 1) Mod h.Count)
            s += a.U * b.V - b.U * a.V
        Next
        Return s / 2
    End Function
    Private Shared Function EnSag(ByVal h As List(Of Kose)) As Double
        Dim m As Double = Double.MinValue
        For Each c As Kose In h
            If c.U > m Then m = c.U
        Next
        Return m
    End Function
    ''' <summary>
    ''' Cross product of a→b and a→c, equal to twice the signed triangle area. It is positive when c
    ''' lies left of a→b. For a(0,0), b(1,0), c(0,1) it is 1.
    ''' </summary>
    Private Shared Function Capraz(ByVal a As Kose, ByVal b As Kose, ByVal c As Kose) As Double
        Return (b.U - a.U) * (c.V - a.V) - (b.V - a.V) * (c.U - a.U)
    End Function

    ''' <summary>True when the open segments p1-p2 and q1-q2 cross (touching at an end does not count).</summary>
    Private Shared Function Kesisir(ByVal p1 As Kose, ByVal p2 As Kose, ByVal q1 As Kose, ByVal q2 As Kose, ByVal tol As Double) As Boolean
        ' Shared endpoints within tol do not count as crossing, so a bridge may end on a vertex of
        ' the ring being tested.
        If Ayni(p1, q1, tol) OrElse Ayni(p1, q2, tol) OrElse Ayni(p2, q1, tol) OrElse Ayni(p2, q2, tol) Then Return False
        Dim d1 As Double = Capraz(p1, p2, q1), d2 As Double = Capraz(p1, p2, q2)
        Dim d3 As Double = Capraz(q1, q2, p1), d4 As Double = Capraz(q1, q2, p2)
        If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
        ' A vertex lying on the other segment blocks the bridge too.
        If d1 = 0 AndAlso Uzerinde(p1, p2, q1) Then Return True
        If d2 = 0 AndAlso Uzerinde(p1, p2, q2) Then Return True
        If d3 = 0 AndAlso Uzerinde(q1, q2, p1) Then Return True
        If d4 = 0 AndAlso Uzerinde(q1, q2, p2) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Only a bounding-box test. Callers use it after an exact zero cross product has shown
    ''' collinearity.
    ''' </summary>
    Private Shared Function Uzerinde(ByVal a As Kose, ByVal b As Kose, ByVal p As Kose) As Boolean
        Return p.U >= Math.Min(a.U, b.U) AndAlso p.U <= Math.Max(a.U, b.U) AndAlso p.V >= Math.Min(a.V, b.V) AndAlso p.V <= Math.Max(a.V, b.V)
    End Function
    ''' <summary>True when p lies inside the corner prev-v-next of a counter-clockwise ring.</summary>
    Private Shared Function KoseIcinde(ByVal onceki As Kose, ByVal v As Kose, ByVal sonraki As Kose, ByVal p As Kose) As Boolean
        ' At a convex corner, p must be strictly left of both edges. At a reflex corner, p is
        ' inside unless it falls in the outer convex wedge. This keeps the bridge leaving V into
        ' the ring's interior.
        If Capraz(onceki, v, sonraki) >= 0 Then Return Capraz(v, p, onceki) > 0 AndAlso Capraz(p, v, sonraki) > 0
        Return Not (Capraz(v, p, sonraki) >= 0 AndAlso Capraz(p, v, onceki) >= 0)
    End Function

    ''' <summary>Joins hole h to poli at the nearest poli vertex its right-most vertex sees: poli ... V, M, hole ..., M, V ...</summary>
    Private Shared Function KopruKur(ByVal poli As List(Of Kose), ByVal h As List(Of Kose), ByVal kalan As List(Of List(Of Kose)), ByVal tol As Double) As List(Of Kose)
        Dim mi As Integer = 0
        For i As Integer = 1 To h.Count - 1
            ' M is the hole's right-most vertex, with ties broken by lower V.
            If h(i).U > h(mi).U OrElse (h(i).U = h(mi).U AndAlso h(i).V < h(mi).V) Then mi = i
        Next
        Dim m As Kose = h(mi)
        ' Outline corners are ordered nearest first by squared distance to M.
        Dim sira As New List(Of Integer)(Enumerable.Range(0, poli.Count))
        sira.Sort(Function(a, b) ((poli(a).U - m.U) ^ 2 + (poli(a).V - m.V) ^ 2).CompareTo((poli(b).U - m.U) ^ 2 + (poli(b).V - m.V) ^ 2))
        Dim secilen As Integer = -1
        For Each j As Integer In sira
            Dim v As Kose = poli(j)
            If Not KoseIcinde(poli((j - 1 + poli.Count) Mod poli.Count), v, poli((j + 1) Mod poli.Count), m) Then Continue For
            ' The bridge must cross neither the current ring, the hole itself, nor any hole not
            ' yet merged.
            If Gorur(m, v, poli, tol) AndAlso Gorur(m, v, h, tol) AndAlso kalan.TrueForAll(Function(d) Gorur(m, v, d, tol)) Then
                secilen = j
                Exit For
            End If
        Next
        ' With no visible corner the nearest one is used anyway, so no hole is ever dropped.
        If secilen < 0 Then secilen = sira(0)
        ' V and M each appear twice. For poli A,B,C,D with secilen=1 and hole P,Q,R with mi=2, the
        ' result is A,B,R,P,Q,R,B,C,D: nine corners = 4+3+2.
        Dim yeni As New List(Of Kose)(poli.Count + h.Count + 2)
        yeni.AddRange(poli.GetRange(0, secilen + 1))
        For i As Integer = 0 To h.Count
            yeni.Add(h((mi + i) Mod h.Count))
        Next
        yeni.AddRange(poli.GetRange(secilen, poli.Count - secilen))
        Return yeni
    End Function
    Private Shared Function Gorur(ByVal m As Kose, ByVal v As Kose, ByVal halka As List(Of Kose), ByVal tol As Double) As Boolean
        For i As Integer = 0 To halka.Count - 1
            If Kesisir(m, v, halka(i), halka((i + 1) Mod halka.Count), tol) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Cuts ears off the counter-clockwise ring; a ring left without an ear drops its flattest corner.</summary>
    Private Shared Sub KulakKes(ByVal poli As List(Of Kose), ByVal sonuc As List(Of TriangleEski), ByVal eps As Double)
        Dim say As Integer = poli.Count
        ' onc/son form a circular doubly linked list over poli's indices. Removing a corner is
        ' O(1) and never shifts indices.
        Dim onc(say - 1) As Integer, son(say - 1) As Integer
        For i As Integer = 0 To say - 1
            onc(i) = (i - 1 + say) Mod say
            son(i) = (i + 1) Mod say
        Next
        Dim i0 As Integer = 0
        Do While say > 3
            Dim bulundu As Boolean = False
            Dim i As Integer = i0
            ' Scans every live corner once, starting at i0.
            For adim As Integer = 1 To say
                If Kulak(poli, onc, son, i, eps) Then
                    Ekle(sonuc, poli(onc(i)), poli(i), poli(son(i)))
                    Cikar(onc, son, i)
                    say -= 1
                    ' Resumes at the neighbour before the cut ear, whose ear status has just
                    ' changed.
                    i0 = onc(i)
                    bulundu = True
                    Exit For
                End If
                i = son(i)
            Next
            If bulundu Then Continue Do
            ' No ear: the ring is degenerate here. Drop the corner with the smallest turn (collinear or spike).
            Dim enk As Integer = i0, enkDeger As Double = Double.MaxValue
            i = i0
            For adim As Integer = 1 To say
                Dim c As Double = Math.Abs(Capraz(poli(onc(i)), poli(i), poli(son(i))))
                If c < enkDeger Then enkDeger = c : enk = i
                i = son(i)
            Next
            ' The dropped corner becomes a triangle only if it turns left by more than eps.
            ' Otherwise it is removed without output.
            If Capraz(poli(onc(enk)), poli(enk), poli(son(enk))) > eps Then Ekle(sonuc, poli(onc(enk)), poli(enk), poli(son(enk)))
            Cikar(onc, son, enk)
            say -= 1
            i0 = onc(enk)
        Loop
        ' The last three live corners form the final triangle unless they are flat or clockwise.
        If Capraz(poli(onc(i0)), poli(i0), poli(son(i0))) > eps Then Ekle(sonuc, poli(onc(i0)), poli(i0), poli(son(i0)))
    End Sub
    ''' <summary>
    ''' Only the neighbours are relinked. i keeps its own links, which callers read as onc(i)
    ''' afterwards.
    ''' </summary>
    Private Shared Sub Cikar(ByVal onc() As Integer, ByVal son() As Integer, ByVal i As Integer)
        son(onc(i)) = son(i)
        onc(son(i)) = onc(i)
    End Sub
    ''' <summary>
    ''' An ear needs a left turn above eps, and no reflex or flat corner may lie inside the triangle
    ''' or on its edges.
    ''' </summary>
    Private Shared Function Kulak(ByVal poli As List(Of Kose), ByVal onc() As Integer, ByVal son() As Integer, ByVal i As Integer, ByVal eps As Double) As Boolean
        Dim a As Kose = poli(onc(i)), b As Kose = poli(i), c As Kose = poli(son(i))
        If Capraz(a, b, c) <= eps Then Return False
        ' Walks every live corner except the three of the candidate triangle.
        Dim j As Integer = son(son(i))
        Do While j <> onc(i)
            Dim p As Kose = poli(j)
            ' Exact copies of a, b or c are skipped, because bridging duplicates M and V.
            If Not (SamePos(p, a) OrElse SamePos(p, b) OrElse SamePos(p, c)) Then
                If Capraz(poli(onc(j)), p, poli(son(j))) <= eps Then
                    If Capraz(a, b, p) >= 0 AndAlso Capraz(b, c, p) >= 0 AndAlso Capraz(c, a, p) >= 0 Then Return False
                End If
            End If
            j = son(j)
        Loop
        Return True
    End Function
    Private Shared Function SamePos(ByVal a As Kose, ByVal b As Kose) As Boolean
        Return a.U = b.U AndAlso a.V = b.V
    End Function
    Private Shared Sub Ekle(ByVal sonuc As List(Of TriangleEski), ByVal a As Kose, ByVal b As Kose, ByVal c As Kose)
        Dim tr As New TriangleEski
        ' Corners are stored as previous, corner, next in ring order, so the triangle keeps the
        ' ring's winding.
        tr.P1 = a.No : tr.P1_Obj = a.Halka.RegionNo : tr.P1_child_Obj = a.Halka.tehditli
        tr.P2 = b.No : tr.P2_Obj = b.Halka.RegionNo : tr.P2_child_Obj = b.Halka.tehditli
        tr.P3 = c.No : tr.P3_Obj = c.Halka.RegionNo : tr.P3_child_Obj = c.Halka.tehditli
        sonuc.Add(tr)
    End Sub
End Class
