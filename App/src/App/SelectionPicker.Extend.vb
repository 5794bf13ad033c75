Imports System.Runtime.InteropServices
Imports ObjLib
Imports Tao.OpenGl

Namespace App
''' <summary>
''' Extend (mode 1512, CachedString433): the boundaries are the entities of SecilenCizgiler, a line
''' or an open polyline whose end segment is straight is lengthened from one end to the nearest
''' boundary ahead of it. Everything is measured in the XY plane.
''' </summary>
Partial Module SelectionPicker

    ''' <summary>
    ''' Extends w at the end nearer to the middle of p1 and p2 (a single pick passes the same point
    ''' twice). With preview only the added piece is drawn; otherwise the end is moved, recorded for
    ''' undo and the view is rebuilt. Nothing happens when no boundary lies ahead of that end.
    ''' </summary>
    Public Sub PreviewEntityDirection(ByVal p1 As Vector, ByVal p2 As Vector, ByVal w As Entity, ByVal preview As Boolean)
        Dim endNo As Integer
        Dim endPt, newPt As Vector
        If w Is Nothing OrElse Not FindExtension(w, (p1 + p2) / 2, endNo, endPt, newPt) Then Exit Sub
        If preview Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Gl.glColor3f(1, 1, 0)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(endPt.X, endPt.Y, endPt.Z)
            Gl.glVertex3d(newPt.X, newPt.Y, newPt.Z)
            Gl.glEnd()
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Exit Sub
        End If
        ' Recorded as a grip move of that end (1/2 for a line, the vertex index for a polyline),
        ' which undo takes back by the same offset.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        If w.Type = 1 Then
            Dim ln As Line = CType(w, Line)
            If endNo = 1 Then ln.StartPt = newPt Else ln.EndPt = newPt
        Else
            Dim pl As PolyLineObj = CType(w, PolyLineObj)
            pl.Points(endNo).Location = newPt
            pl.regenVertex()
        End If
        RibbonSetup.MainForm.UndoClass.Ekle(w, endNo, newPt - endPt, UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
        w.BBoxupdate()
        w.regen()
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub

    ''' <summary>
    ''' The window form of PreviewEntityDirection for an entity the window from p1 to p2 crosses:
    ''' the end lying inside the window is extended, or the end nearer its middle when both or
    ''' neither lie inside.
    ''' </summary>
    Public Sub PickEntityInWindow(ByVal p1 As Vector, ByVal p2 As Vector, ByVal w As Entity, ByVal preview As Boolean)
        Dim a, b As Vector
        If w Is Nothing OrElse Not EntityEnds(w, a, b) Then Exit Sub
        Dim inA As Boolean = InWindow(a, p1, p2), inB As Boolean = InWindow(b, p1, p2)
        If inA <> inB Then
            If inA Then PreviewEntityDirection(a, a, w, preview) Else PreviewEntityDirection(b, b, w, preview)
        Else
            PreviewEntityDirection(p1, p2, w, preview)
        End If
    End Sub

    Private Function InWindow(ByVal p As Vector, ByVal p1 As Vector, ByVal p2 As Vector) As Boolean
        Return p.X >= Math.Min(p1.X, p2.X) AndAlso p.X <= Math.Max(p1.X, p2.X) AndAlso p.Y >= Math.Min(p1.Y, p2.Y) AndAlso p.Y <= Math.Max(p1.Y, p2.Y)
    End Function

    ''' <summary>First and last point of a line or of an open polyline; False for other entities.</summary>
    Private Function EntityEnds(ByVal w As Entity, ByRef a As Vector, ByRef b As Vector) As Boolean
        If w.Type = 1 Then
            a = CType(w, Line).StartPt : b = CType(w, Line).EndPt
            Return True
        End If
        If w.Type = 3 Then
            Dim pl As PolyLineObj = CType(w, PolyLineObj)
            If pl.Closed OrElse pl.Points Is Nothing OrElse pl.Points.Count < 2 Then Return False
            a = pl.Points(0).Location : b = pl.Points(pl.Points.Count - 1).Location
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Chooses the end of w nearer to refPt (endNo 1 or 2 for a line, 0 or the last index for a
    ''' polyline) and finds in newPt the nearest point ahead of it, along the direction of its end
    ''' segment, where that direction meets a boundary.
    ''' </summary>
    Private Function FindExtension(ByVal w As Entity, ByVal refPt As Vector, ByRef endNo As Integer, ByRef endPt As Vector, ByRef newPt As Vector) As Boolean
        Dim a, b, fromPt As Vector
        If Not EntityEnds(w, a, b) Then Return False
        Dim nearA As Boolean = (a - refPt).norm2() <= (b - refPt).norm2()
        If w.Type = 1 Then
            If nearA Then endNo = 1 : endPt = a : fromPt = b Else endNo = 2 : endPt = b : fromPt = a
        Else
            ' Only a straight end segment (bulge 0 at its first vertex) is extended.
            Dim pl As PolyLineObj = CType(w, PolyLineObj)
            Dim n As Integer = pl.Points.Count - 1
            If nearA Then
                If pl.Points(0).Bulge <> 0 Then Return False
                endNo = 0 : endPt = a : fromPt = pl.Points(1).Location
            Else
                If pl.Points(n - 1).Bulge <> 0 Then Return False
                endNo = n : endPt = b : fromPt = pl.Points(n - 1).Location
            End If
        End If
        Dim d As Vector = New Vector(endPt.X - fromPt.X, endPt.Y - fromPt.Y, 0).norm()
        If d.norm2() = 0 Then Return False
        Dim hits As New List(Of Vector)
        For Each ptr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim bnd As Entity = CType(GCHandle.FromIntPtr(ptr).Target, Entity)
            If bnd Is Nothing OrElse bnd Is w Then Continue For
            Select Case bnd.Type
                Case 1
                    SegmentHits(CType(bnd, Line).StartPt, CType(bnd, Line).EndPt, endPt, d, hits)
                Case 3
                    Dim pl As PolyLineObj = CType(bnd, PolyLineObj)
                    For i As Integer = 0 To pl.Points.Count - 1
                        If i = pl.Points.Count - 1 And Not pl.Closed Then Exit For
                        Dim nextPt As Vector = pl.Points(If(i = pl.Points.Count - 1, 0, i + 1)).Location
                        If pl.Points(i).Bulge = 0 Then
                            SegmentHits(pl.Points(i).Location, nextPt, endPt, d, hits)
                        ElseIf i < pl.Points.Count - 1 Then
                            Dim arc As ObjLib.Arc = pl.GetArcFromIndex(i)
                            CircleHits(arc.Center, arc._Radius, endPt, d, hits, arc)
                        End If
                    Next
                Case 4
                    CircleHits(CType(bnd, Circle).Center, CType(bnd, Circle)._radius, endPt, d, hits, Nothing)
                Case 44
                    Dim arc As ObjLib.Arc = CType(bnd, ObjLib.Arc)
                    CircleHits(arc.Center, arc._Radius, endPt, d, hits, arc)
            End Select
        Next
        ' TryNearerPoint keeps the nearest candidate ahead of agg.StartPt along d; a boundary
        ' already touching the end is not a target.
        agg.StartPt = endPt
        Dim best As Double = Double.MaxValue
        Dim found As Boolean = False
        For Each c As Vector In hits
            If (c - endPt).norm2() > 0.000001 AndAlso TryNearerPoint(endPt, d, best, newPt, c) Then found = True
        Next
        Return found
    End Function

    ''' <summary>Where the line through p along d meets the segment a-b (ends included).</summary>
    Private Sub SegmentHits(ByVal a As Vector, ByVal b As Vector, ByVal p As Vector, ByVal d As Vector, ByVal hits As List(Of Vector))
        Dim ex As Double = b.X - a.X, ey As Double = b.Y - a.Y
        Dim den As Double = d.X * ey - d.Y * ex
        If Math.Abs(den) < 0.000000001 Then Exit Sub
        Dim t As Double = ((a.X - p.X) * ey - (a.Y - p.Y) * ex) / den
        Dim u As Double = ((a.X - p.X) * d.Y - (a.Y - p.Y) * d.X) / den
        If u >= -0.000001 AndAlso u <= 1.000001 Then hits.Add(New Vector(p.X + t * d.X, p.Y + t * d.Y, p.Z))
    End Sub

    ''' <summary>Where the line through p along the unit d meets the circle; with arc, only points on its sweep.</summary>
    Private Sub CircleHits(ByVal c As Vector, ByVal r As Double, ByVal p As Vector, ByVal d As Vector, ByVal hits As List(Of Vector), ByVal arc As ObjLib.Arc)
        Dim fx As Double = p.X - c.X, fy As Double = p.Y - c.Y
        Dim k As Double = fx * d.X + fy * d.Y
        Dim disc As Double = k * k - (fx * fx + fy * fy - r * r)
        If disc < 0 Then Exit Sub
        For Each t As Double In New Double() {-k - Math.Sqrt(disc), -k + Math.Sqrt(disc)}
            Dim q As New Vector(p.X + t * d.X, p.Y + t * d.Y, p.Z)
            If arc Is Nothing Then
                hits.Add(q)
            Else
                ' Arc angles run counter-clockwise from _StartAngle to _EndAngle, in radians.
                Dim s As Double = arc._StartAngle, e As Double = arc._EndAngle
                If e < s Then e += 2 * Math.PI
                Dim ang As Double = Math.Atan2(q.Y - c.Y, q.X - c.X)
                While ang < s : ang += 2 * Math.PI : End While
                While ang >= s + 2 * Math.PI : ang -= 2 * Math.PI : End While
                If ang <= e + 0.000001 Then hits.Add(q)
            End If
        Next
    End Sub

End Module
End Namespace
