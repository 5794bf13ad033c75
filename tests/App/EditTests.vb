Imports ObjLib

Namespace App
''' <summary>
''' The editing commands, each from its word given to StartCommand, with points typed at the command line
''' or clicked through the canvas handlers and the selection a pick leaves; then the drawing's entities are checked.
''' The entities are put in the drawing as the caller API puts them (Form1.CizimNesnesiEkleGonder).
''' </summary>
<Collection("App")>
Public Class EditTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    Private Shared Sub Seg(ByVal e As Entity, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim l As Line = Assert.IsType(Of Line)(e)
        Dim ok = Function(p As Vector, x As Double, y As Double) Math.Abs(p.X - x) < 0.000001 AndAlso Math.Abs(p.Y - y) < 0.000001
        Assert.True((ok(l.StartPt, x1, y1) AndAlso ok(l.EndPt, x2, y2)) OrElse (ok(l.StartPt, x2, y2) AndAlso ok(l.EndPt, x1, y1)),
                    $"line {l.StartPt.X},{l.StartPt.Y} - {l.EndPt.X},{l.EndPt.Y}; expected {x1},{y1} - {x2},{y2}")
    End Sub
    ''' <summary>The document's lines, ordered by their first coordinates.</summary>
    Private Function LinesNow() As List(Of Line)
        Return A.Ents().OfType(Of Line)().OrderBy(Function(l) Math.Min(l.StartPt.Y, l.EndPt.Y)).ThenBy(Function(l) Math.Min(l.StartPt.X, l.EndPt.X)).ToList()
    End Function

    ''' <summary>The quick access toolbar's Undo.</summary>
    Private Sub Undo()
        A.Run(Sub()
                  Dim q = Application.OpenForms.OfType(Of AlnoRen.quickaccessform)().First()
                  CType(q.GetType().GetField("_BtnUndo", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(q), ToolStripButton).PerformClick()
              End Sub)
    End Sub

    ''' <summary>An arc about (0,0) of radius 10 from start to end (radians), added as the caller API adds it.</summary>
    Private Function ArcOf(ByVal startAngle As Double, ByVal endAngle As Double) As Arc
        Dim a1 As Arc = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  a1 = New Arc(44, Class1.GetGlID, New Vector(0, 0, 0), 10, startAngle, endAngle, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(a1)
              End Sub)
        Return a1
    End Function

    <Fact> Public Sub Move_BasePointClicked_SecondTyped()
        A.SelectEnts(A.Lines(0, 0, 2, 0))
        A.Word("MOVE") : A.Click(0, 0) : A.Typed("5,5")
        Seg(Assert.Single(A.Ents()), 5, 5, 7, 5)
    End Sub

    <Fact> Public Sub Copy_TwoPoints_KeepsTheOriginal()
        A.SelectEnts(A.Lines(0, 0, 2, 0))
        A.Word("COPY") : A.Click(0, 0) : A.Click(0, 3) : A.Enter()
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), 0, 0, 2, 0) : Seg(l(1), 0, 3, 2, 3)
    End Sub

    ''' <summary>COPY of a hatch with an island: the original keeps its one outer region, the island its hole.</summary>
    <Fact> Public Sub Copy_HatchWithAnIsland_OriginalKeepsItsRegions()
        A.Word("RECTANGLE") : A.Click(0, 0) : A.Click(10, 10)
        A.Word("RECTANGLE") : A.Click(3, 3) : A.Click(7, 7)
        A.Word("HATCH") : A.Click(1, 1) : A.Typed("")
        Dim h = Assert.Single(A.Ents().OfType(Of Hatch)())
        Assert.Equal(1, h.Regions.Count)
        A.SelectEnts(h)
        A.Word("COPY") : A.Click(0, 0) : A.Click(20, 0) : A.Enter()
        Assert.Equal(2, A.Ents().OfType(Of Hatch)().Count())
        Assert.Equal(1, h.Regions.Count)
    End Sub

    <Fact> Public Sub Rotate_BasePointAndDirection()
        A.SelectEnts(A.Lines(0, 0, 2, 0))
        A.Word("ROTATE") : A.Click(0, 0) : A.Click(0, 1)
        Seg(Assert.Single(A.Ents()), 0, 0, 0, 2)
    End Sub

    <Fact> Public Sub Mirror_TwoPointsOfTheMirrorLine_AddsTheImage()
        A.SelectEnts(A.Lines(0, 0, 2, 0))
        A.Word("MIRROR") : A.Click(0, 1) : A.Click(1, 1)
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), 0, 0, 2, 0) : Seg(l(1), 0, 2, 2, 2)
    End Sub

    <Fact> Public Sub Scale_BasePoint_TypedFactor()
        A.SelectEnts(A.Lines(1, 0, 2, 0))
        A.Word("SCALE") : A.Click(0, 0) : A.Typed("3")
        Seg(Assert.Single(A.Ents()), 3, 0, 6, 0)
    End Sub

    <Fact> Public Sub Stretch_CrossingWindow_MovesTheEndInside()
        A.Lines(0, 0, 2, 0)
        ' The window's corner is the snapped cursor: grid snap (F9, kept in the saved settings) would put it on the 10-unit grid.
        A.Run(Sub() D.SNAP = False)
        A.Word("STRETCH") : A.Drag(1.5, -0.5, 2.5, 0.5) : A.Enter()
        A.Click(2, 0) : A.Click(3, 1)
        Seg(Assert.Single(A.Ents()), 0, 0, 3, 1)
    End Sub

    <Fact> Public Sub Stretch_CrossingWindowOnAPolylineEnd_MovesThatVertex()
        A.Run(Sub() D.SNAP = False)
        A.Word("PLINE") : A.Typed("0,0") : A.Typed("2,0") : A.Typed("2,2") : A.Enter()
        A.Word("STRETCH") : A.Drag(2.5, 2.5, 1.5, 1.5) : A.Enter()
        A.Click(2, 2) : A.Click(3, 3)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal({0.0, 2, 3}, pl.Points.Select(Function(v) Math.Round(v.Location.X, 6)))
        Assert.Equal({0.0, 0, 3}, pl.Points.Select(Function(v) Math.Round(v.Location.Y, 6)))
    End Sub

    ''' <summary>A click where the exploded polyline's corner grip was picks no grip of it (no grip edit starts).</summary>
    <Fact> Public Sub Explode_ClickedPolyline_ItsGripsGoWithIt()
        A.Run(Sub() D.SNAP = False)
        A.Word("PLINE") : A.Typed("0,0") : A.Typed("2,0") : A.Typed("2,2") : A.Enter() : A.Esc()
        A.Click(1, 0) : A.Word("EXPLODE") : A.Click(2, 2)
        Dim m As Integer : A.Run(Sub() m = D.DrawingMode)
        Assert.Equal(0, m)
        Assert.Equal({"Line", "Line"}, A.Ents().Select(Function(e) e.GetType().Name))
    End Sub

    <Fact> Public Sub Array_TabOpens_EnterMakesTheCopies()
        A.SelectEnts(A.Lines(0, 0, 1, 0))
        A.Word("ARRAY") : A.Enter()
        Assert.True(LinesNow().Count > 1)
    End Sub

    <Fact> Public Sub Offset_TypedDistance_PickThenSide()
        A.Lines(0, 0, 2, 0)
        A.Word("OFFSET") : A.Typed("1") : A.Click(1, 0) : A.Click(1, 3)
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), 0, 0, 2, 0) : Seg(l(1), 0, 1, 2, 1)
    End Sub

    ''' <summary>A circle of radius 2 offset by 3 to the outside: the new circle has radius 5.</summary>
    <Fact> Public Sub Offset_CircleOutwardPastItsRadius_NewCircle()
        A.Word("CIRCLE") : A.Typed("0,0") : A.Typed("2")
        A.Word("OFFSET") : A.Typed("3") : A.Click(2, 0) : A.Click(6, 0)
        Assert.Equal({2.0, 5}, A.Ents().OfType(Of Circle)().Select(Function(c) Math.Round(c._radius, 6)).OrderBy(Function(r) r))
    End Sub

    <Fact> Public Sub Trim_SelectedEdge_PickedPieceGoes()
        Dim ln = A.Lines(0, 0, 4, 0, 2, -1, 2, 1)
        A.SelectEnts(ln(1))
        A.Word("TRIM") : A.Click(3, 0)
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), 2, -1, 2, 1) : Seg(l(1), 0, 0, 2, 0)
    End Sub

    ''' <summary>A line across two edges, picked between them: the middle piece goes and both outer pieces stay.</summary>
    <Fact> Public Sub Trim_LineAcrossTwoEdges_MiddlePieceGoes()
        Dim ln = A.Lines(0, 0, 10, 0, 3, -1, 3, 1, 7, -1, 7, 1)
        A.SelectEnts(ln(1), ln(2))
        A.Word("TRIM") : A.Click(5, 0)
        Dim l = LinesNow()
        Assert.Equal(4, l.Count) : Seg(l(2), 0, 0, 3, 0) : Seg(l(3), 7, 0, 10, 0)
    End Sub

    ''' <summary>A ray and an xline trimmed at a vertical xline: each keeps its part beyond the edge, as a line.</summary>
    <Fact> Public Sub Trim_RayAndXlineAtAnXline_CutAtTheEdge()
        A.Run(Sub() D.SNAP = False)
        A.Word("XLINE") : A.Click(5, 0) : A.Click(5, 5) : A.Enter()
        A.Word("RAY") : A.Click(0, 0) : A.Click(10, 0) : A.Enter()
        A.Word("XLINE") : A.Click(0, 2) : A.Click(10, 2) : A.Enter()
        A.SelectEnts(A.Ents().OfType(Of ConstLine)().First(Function(x) x.EndPt.X = 5))
        A.Word("TRIM") : A.Click(2, 0) : A.Click(2, 2)
        Dim l = LinesNow().Where(Function(x) x.GetType() Is GetType(Line)).ToList()
        Assert.Equal(2, l.Count) : Seg(l(0), 5, 0, 10000, 0) : Seg(l(1), 5, 2, 10000, 2)
    End Sub

    ''' <summary>An ellipse with semi-axes 5 and 3, crossed by a circle of radius 4 (at the parameters ±t and π ± t,
    ''' cos t = √7/4) and by an xline along its major axis (at 0 and π). The piece picked, from π - t to π, goes: the
    ''' ellipse becomes the arc from π around to π - t.</summary>
    <Fact> Public Sub Trim_EllipseAtACircleAndAnXline_PickedPieceGoes()
        A.Run(Sub() D.SNAP = False)
        A.Word("ELLIPSE") : A.Click(-5, 0) : A.Click(5, 0) : A.Click(0, 3)
        A.Word("CIRCLE") : A.Typed("0,0") : A.Typed("4")
        A.Word("XLINE") : A.Click(0, 0) : A.Click(10, 0) : A.Enter()
        A.SelectEnts(A.Ents().Where(Function(e) Not TypeOf e Is Ellipse).ToArray())
        A.Word("TRIM") : A.Click(5 * Math.Cos(2.7), 3 * Math.Sin(2.7))
        Dim el = Assert.Single(A.Ents().OfType(Of Ellipse)())
        Dim t = Math.Acos(Math.Sqrt(7 / 16))
        Assert.InRange(el.m_startAngle, Math.PI - 0.01, Math.PI + 0.01)
        Assert.InRange(el.m_endAngle, 3 * Math.PI - t - 0.01, 3 * Math.PI - t + 0.01)
    End Sub

    ''' <summary>A circle crossed by a line, its upper half picked, then undo: the circle is back and the arc gone.</summary>
    <Fact> Public Sub Trim_CircleAtALine_UndoPutsItBack()
        A.Word("CIRCLE") : A.Typed("0,0") : A.Typed("5")
        A.SelectEnts(A.Lines(-10, 0, 10, 0))
        A.Word("TRIM") : A.Click(0, 5)
        Assert.Equal({"Arc", "Line"}, A.Ents().Select(Function(e) e.GetType().Name).OrderBy(Function(n) n))
        A.Esc() : Undo()
        Assert.Equal({"Circle", "Line"}, A.Ents().Select(Function(e) e.GetType().Name).OrderBy(Function(n) n))
    End Sub

    <Fact> Public Sub Extend_SelectedBoundary_PickedLineReachesIt()
        Dim ln = A.Lines(0, 0, 2, 0, 3, -1, 3, 1)
        A.SelectEnts(ln(1))
        A.Word("EXTEND") : A.Click(1.8, 0)
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), 3, -1, 3, 1) : Seg(l(1), 0, 0, 3, 0)
    End Sub

    ''' <summary>Two lines short of their corner, picked near their far ends; the default radius is 10.</summary>
    <Fact> Public Sub Fillet_TwoLinesAtACorner_TrimmedToTheArc()
        A.Lines(-15, 0, -1, 0, 0, 1, 0, 15)
        A.Word("FILLET") : A.Click(-12, 0) : A.Click(0, 12)
        Dim l = LinesNow()
        Assert.Equal(2, l.Count) : Seg(l(0), -15, 0, -10, 0) : Seg(l(1), 0, 10, 0, 15)
        Dim arc = Assert.Single(A.Ents().OfType(Of Arc)())
        Assert.Equal(-10, arc.Center.X, 6) : Assert.Equal(10, arc.Center.Y, 6) : Assert.Equal(10, arc._Radius, 6)
    End Sub

    ''' <summary>The fillet of two lines short of their corner, then undo: the arc goes and both lines are as drawn.</summary>
    <Fact> Public Sub Fillet_TwoLinesAtACorner_UndoPutsThemBack()
        A.Lines(-15, 0, -1, 0, 0, 1, 0, 15)
        A.Word("FILLET") : A.Click(-12, 0) : A.Click(0, 12) : Undo()
        Dim l = LinesNow()
        Assert.Equal(2, A.Ents().Count) : Seg(l(0), -15, 0, -1, 0) : Seg(l(1), 0, 1, 0, 15)
    End Sub

    ''' <summary>The same corner with the default distances 10 and 10: a chamfer line joins the trimmed ends.</summary>
    <Fact> Public Sub Chamfer_TwoLinesAtACorner_JoinedByAChamferLine()
        A.Lines(-15, 0, -1, 0, 0, 1, 0, 15)
        A.Word("CHAMFER") : A.Click(-12, 0) : A.Click(0, 12)
        Dim l = LinesNow()
        Assert.Equal(3, l.Count) : Seg(l(0), -15, 0, -10, 0) : Seg(l(1), -10, 0, 0, 10) : Seg(l(2), 0, 10, 0, 15)
    End Sub

    ''' <summary>The same corner drawn as two one-segment polylines: both polylines are trimmed to the chamfer line.</summary>
    <Fact> Public Sub Chamfer_TwoPolylinesAtACorner_BothTrimmed()
        Dim pl(1) As PolyLineObj
        A.Run(Sub()
                  Dim p = D.activePage
                  For i As Integer = 0 To 1
                      Dim v(1) As PolylineVertex
                      v(0).Location = If(i = 0, New Vector(-15, 0, 0), New Vector(0, 1, 0)) : v(1).Location = If(i = 0, New Vector(-1, 0, 0), New Vector(0, 15, 0))
                      pl(i) = New PolyLineObj(3, Class1.GetGlID, v, False, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight)
                      D.CizimNesnesiEkleGonder(pl(i))
                  Next
              End Sub)
        A.Word("CHAMFER") : A.Click(-12, 0) : A.Click(0, 12)
        Assert.Equal({-15.0, 0, -10, 0}, {pl(0).Points(0).Location.X, pl(0).Points(0).Location.Y, pl(0).Points(1).Location.X, pl(0).Points(1).Location.Y}.Select(Function(c) Math.Round(c, 6)))
        Assert.Equal({0.0, 10, 0, 15}, {pl(1).Points(0).Location.X, pl(1).Points(0).Location.Y, pl(1).Points(1).Location.X, pl(1).Points(1).Location.Y}.Select(Function(c) Math.Round(c, 6)))
        Seg(Assert.Single(LinesNow()), -10, 0, 0, 10)
    End Sub

    <Fact> Public Sub Explode_Polyline_BecomesLines()
        Dim pl As PolyLineObj = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  Dim v(2) As PolylineVertex
                  v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(2, 0, 0) : v(2).Location = New Vector(2, 2, 0)
                  pl = New PolyLineObj(3, Class1.GetGlID, v, False, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(pl)
              End Sub)
        A.SelectEnts(pl)
        A.Word("EXPLODE")
        Dim l = LinesNow()
        Assert.Equal(2, A.Ents().Count) : Seg(l(0), 0, 0, 2, 0) : Seg(l(1), 2, 0, 2, 2)
    End Sub

    ''' <summary>A rectangle and its hatch exploded, then one undo: both are back and none of the pieces is left.</summary>
    <Fact> Public Sub Explode_RectangleAndHatch_OneUndoBringsBothBack()
        A.Word("RECTANGLE") : A.Click(0, 0) : A.Click(4, 3)
        A.Word("HATCH") : A.Click(2, 1) : A.Typed("")
        Dim before = A.Ents()
        A.SelectEnts(before.ToArray())
        A.Word("EXPLODE") : Undo()
        Assert.Equal(before.OrderBy(Function(e) e.ID), A.Ents().OrderBy(Function(e) e.ID))
    End Sub

    <Fact> Public Sub Join_LinesEndToEnd_BecomeOnePolyline()
        A.SelectEnts(A.Lines(0, 0, 2, 0, 2, 0, 2, 2))
        A.Word("JOIN")
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(3, pl.Points.Count)
    End Sub

    ''' <summary>A quarter arc between two lines, the arc selected first: the three become one polyline.</summary>
    <Fact> Public Sub Join_ArcBetweenTwoLines_AllThreeJoined()
        Dim a1 = ArcOf(0, Math.PI / 2)
        A.SelectEnts(a1) : A.SelectEnts(A.Lines(20, 0, 10, 0, 0, 10, 0, 20))
        A.Word("JOIN")
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(4, pl.Points.Count)
    End Sub

    <Fact> Public Sub Join_ThenUndo_PiecesBackPolylineGone()
        Dim ln = A.Lines(0, 0, 2, 0, 2, 0, 2, 2)
        A.SelectEnts(ln)
        A.Word("JOIN") : Undo()
        Dim l = LinesNow()
        Assert.Equal(2, A.Ents().Count) : Seg(l(0), 0, 0, 2, 0) : Seg(l(1), 2, 0, 2, 2)
    End Sub

    ''' <summary>A quarter arc, then a polyline of two half circles touching the arc's start by its last point: the
    ''' joined polyline runs the half circles backward, each bulge on its own segment with its sign turned.</summary>
    <Fact> Public Sub Join_ArcThenPolylineByItsLastPoint_HalfCirclesKept()
        Dim pl As PolyLineObj = Nothing
        Dim a1 = ArcOf(0, Math.PI / 2)
        A.Run(Sub()
                  Dim p = D.activePage
                  Dim v(2) As PolylineVertex
                  v(0).Location = New Vector(30, 0, 0) : v(0).Bulge = 1 : v(1).Location = New Vector(20, 0, 0) : v(1).Bulge = 1 : v(2).Location = New Vector(10, 0, 0)
                  pl = New PolyLineObj(3, Class1.GetGlID, v, False, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(pl)
              End Sub)
        A.SelectEnts(a1, pl)
        A.Word("JOIN")
        Dim j = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal({0.0, 10, 20, 30}, j.Points.Select(Function(v) Math.Round(v.Location.X, 6)))
        Assert.Equal({-0.414214, -1, -1, 0}, j.Points.Select(Function(v) Math.Round(v.Bulge, 6)))
    End Sub

    <Fact> Public Sub MatchProperties_SourceColourGoesToTheTarget()
        Dim ln = A.Lines(0, 0, 2, 0, 0, 3, 2, 3)
        A.Run(Sub() ln(0)._Color = New AciColor(1))
        A.Word("MATCHPROP") : A.Click(1, 0) : A.Click(1, 3)
        Assert.Equal(1, ln(1)._Color.Index)
    End Sub

    <Fact> Public Sub Erase_Selection_IsRemoved()
        Dim ln = A.Lines(0, 0, 2, 0, 0, 3, 2, 3)
        A.SelectEnts(ln(0))
        A.Word("ERASE")
        Seg(Assert.Single(A.Ents()), 0, 3, 2, 3)
    End Sub

    ''' <summary>The mistake every selection path checks for: the command given with nothing selected asks for objects,
    ''' and Enter with none picked leaves the drawing as it was.</summary>
    <Fact> Public Sub NothingSelected_EachCommandAsksForObjects_DrawingUnchanged()
        A.Lines(0, 0, 2, 0)
        For Each w In {"MOVE", "COPY", "ROTATE", "MIRROR", "SCALE", "TRIM", "EXTEND", "EXPLODE", "JOIN", "ERASE"}
            A.Word(w) : A.Enter() : A.Esc()
            Seg(Assert.Single(A.Ents()), 0, 0, 2, 0)
        Next
    End Sub
End Class
End Namespace
