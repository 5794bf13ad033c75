Imports ObjLib

Namespace App
''' <summary>The drawing commands that feed the editing commands, each from its word with points typed at the command line.</summary>
<Collection("App")>
Public Class DrawTests
    Private ReadOnly A As AppFixture

    Public Sub New(ByVal f As AppFixture)
        A = f
        A.NewDrawing()
        A.Esc()
    End Sub

    <Fact> Public Sub Line_TwoTypedPoints_Enter()
        A.Word("LINE")
        A.Typed("1,2") : A.Typed("4,6") : A.Enter()
        Dim ln = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
        Assert.Equal(1, ln.StartPt.X, 6) : Assert.Equal(2, ln.StartPt.Y, 6)
        Assert.Equal(4, ln.EndPt.X, 6) : Assert.Equal(6, ln.EndPt.Y, 6)
    End Sub

    <Fact> Public Sub Circle_TypedCentre_TypedRadius()
        A.Word("CIRCLE")
        A.Typed("3,4") : A.Typed("2")
        Dim c = Assert.IsType(Of Circle)(Assert.Single(A.Ents()))
        Assert.Equal(3, c.Center.X, 6) : Assert.Equal(4, c.Center.Y, 6) : Assert.Equal(2, c._radius, 6)
    End Sub

    ''' <summary>Two typed points, the Arc keyword and a clicked end, then Enter: one polyline whose second vertex
    ''' starts the arc (bulge 1 for the half circle tangent to the line).</summary>
    <Fact> Public Sub Polyline_LineThenArcSegment_Enter()
        A.Word("PLINE")
        A.Typed("0,0") : A.Typed("2,0") : A.Typed("A") : A.Click(2, 2) : A.Enter()
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal({0.0, 2, 2}, pl.Points.Select(Function(v) v.Location.X))
        Assert.Equal({0.0, 0, 2}, pl.Points.Select(Function(v) v.Location.Y))
        Assert.Equal(0, pl.Points(0).Bulge, 6) : Assert.Equal(1, pl.Points(1).Bulge, 6)
    End Sub

    ''' <summary>Two clicked corners finish the rectangle: a closed polyline through the four corners.</summary>
    <Fact> Public Sub Rectangle_TwoClicks()
        A.Word("RECTANGLE")
        A.Click(1, 2) : A.Click(4, 6)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.True(pl.Closed)
        Assert.Equal({1.0, 4, 4, 1}, pl.Points.Select(Function(v) Math.Round(v.Location.X, 6)))
        Assert.Equal({6.0, 6, 2, 2}, pl.Points.Select(Function(v) Math.Round(v.Location.Y, 6)))
    End Sub

    ''' <summary>Centre and corner clicked: the polygon (5 sides by default) through the second click.</summary>
    <Fact> Public Sub Polygon_CentreAndCornerClicked()
        A.Word("POLYGON")
        A.Click(1, 1) : A.Click(3, 1)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(5, pl.Points.Length)
        Assert.Equal(3, pl.Points(0).Location.X, 6) : Assert.Equal(1, pl.Points(0).Location.Y, 6)
        Assert.True(pl.Points.All(Function(v) Math.Abs((v.Location - New Vector(1, 1, 0)).norm2 - 2) < 0.000001))
    End Sub
End Class
End Namespace
