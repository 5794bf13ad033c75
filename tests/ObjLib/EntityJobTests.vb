Imports ObjLib

''' <summary>
''' Drawing and editing jobs through ObjLib's entities, built with the arguments the App's drawing commands pass
''' (current layer, colour, line type and weight as ReadActiveLayerStyle reads them, a GL list id from GetGlID)
''' and finished with the calls the App's move, copy, rotate, mirror and scale code makes.
''' </summary>
<Collection("ActiveDoc")>
Public Class EntityJobTests
    Private ReadOnly doc As New TestDoc
    Private ReadOnly L As Layers = doc.activePage.LayerCollection(doc.activePage.ActiveLayerIndex.Name)
    Private ReadOnly C As AciColor = doc.activePage.ActiveColorIndex
    Private ReadOnly LT As CizgiTipi = doc.activePage.ActiveLineType
    Private ReadOnly LW As LineWeight = doc.activePage.ActiveLineWeight
    Private Shared ReadOnly Z As New Vector(0, 0, 1)

    ''' <summary>DrawingCommands.AddEntity: regen, then the box.</summary>
    Private Shared Function Add(Of T As Entity)(ByVal e As T) As T
        e.regen()
        e.BBoxupdate()
        Return e
    End Function
    Private Shared Sub Box(ByVal e As Entity, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double)
        Assert.Equal(x, e.BOundingBox.X, 3) : Assert.Equal(y, e.BOundingBox.Y, 3)
        Assert.Equal(w, e.BOundingBox.Width, 3) : Assert.Equal(h, e.BOundingBox.Height, 3)
    End Sub
    Private Shared Sub Near(ByVal v As Vector, ByVal x As Double, ByVal y As Double)
        Assert.Equal(x, v.X, 6) : Assert.Equal(y, v.Y, 6)
    End Sub
    ''' <summary>GripMover.CommitPolylineMove and CopyCommands: MoveEnd, box, regen, box.</summary>
    Private Shared Sub MoveCommit(ByVal e As Entity, ByVal dx As Double, ByVal dy As Double)
        e.MoveEnd(dx, dy, 0) : e.BBoxupdate() : e.regen() : e.BBoxupdate()
    End Sub
    ''' <summary>MirrorCommands.MirrorSelection: a clone mirrored, regenerated and boxed; the original stays.</summary>
    Private Shared Function MirrorCopy(ByVal e As Entity, ByVal p1 As Vector, ByVal p2 As Vector) As Entity
        Dim m As Entity = Nothing
        e.Clone(m)
        m.MirrorEnd(p1, p2) : m.regen() : m.BBoxupdate()
        Return m
    End Function

    <Fact> Public Sub Line_DrawnThenCopiedAndMoved()
        Dim ln = Add(New Line(New Vector(1, 2, 0), New Vector(4, 6, 0), 1, Class1.GetGlID, L, C, LT, LW))
        Box(ln, 1, 2, 3, 4)
        Assert.Contains("Lenght: 5", ln.GetList)
        Dim cp As Entity = Nothing
        ln.Clone(cp)
        MoveCommit(cp, 10, 0)
        Box(cp, 11, 2, 3, 4) : Box(ln, 1, 2, 3, 4)
        MoveCommit(ln, 0, -2)
        Box(ln, 1, 0, 3, 4)
    End Sub

    <Fact> Public Sub Line_RotatedMirroredScaled()
        Dim ln = Add(New Line(New Vector(0, 0, 0), New Vector(2, 0, 0), 1, Class1.GetGlID, L, C, LT, LW))
        ln.RotateEnd(New Vector(0, 0, 0), Z, Math.PI / 2)
        Near(ln.EndPt, 0, 2) : Box(ln, 0, 0, 0.01, 2)
        Dim m As Line = MirrorCopy(ln, New Vector(5, 0, 0), New Vector(5, 1, 0))
        Near(m.EndPt, 10, 2) : Box(m, 10, 0, 0.01, 2) : Near(ln.EndPt, 0, 2)
        ln.ScaleEnd(New Vector(0, 1, 0), New Vector(3, 3, 3))
        Near(ln.StartPt, 0, -2) : Near(ln.EndPt, 0, 4)
    End Sub

    <Fact> Public Sub Polyline_ArcSegment_BoxAndMirrorFlipsBulge()
        Dim pts(2) As PolylineVertex
        pts(0).Location = New Vector(0, 0, 0) : pts(0).Bulge = 1
        pts(1).Location = New Vector(2, 0, 0)
        pts(2).Location = New Vector(2, 3, 0)
        Dim pl = Add(New PolyLineObj(3, Class1.GetGlID, pts, False, L, C, False, LT, LW))
        Box(pl, 0, -1, 2, 4)
        Dim m As PolyLineObj = MirrorCopy(pl, New Vector(0, 0, 0), New Vector(1, 0, 0))
        Assert.Equal(-1, m.Points(0).Bulge)
        Box(m, 0, -3, 2, 4) : Box(pl, 0, -1, 2, 4)
    End Sub

    <Fact> Public Sub Circle_CentreRadius_Scaled()
        Dim c1 = Add(New Circle(1, Class1.GetGlID, New Vector(3, 4, 0), 2, L, C, LT, LW))
        Box(c1, 1, 2, 4, 4)
        c1.ScaleEnd(New Vector(1, 2, 0), New Vector(2, 2, 2))
        Box(c1, 1, 2, 8, 8)
    End Sub

    <Fact> Public Sub Circle_ThroughThreePoints_CollinearRefused()
        Dim cen As Vector, r As Double
        Assert.True(Class1.FindCircle_3Point(New Vector(0, 0, 0), New Vector(2, 0, 0), New Vector(0, 2, 0), cen, r))
        Dim c1 = Add(New Circle(1, Class1.GetGlID, New Vector(cen.X, cen.Y, 0), r, L, C, LT, LW))
        Dim s As Double = Math.Sqrt(2)
        Box(c1, 1 - s, 1 - s, 2 * s, 2 * s)
        Assert.False(Class1.FindCircle_3Point(New Vector(0, 0, 0), New Vector(1, 1, 0), New Vector(2, 2, 0), cen, r))
    End Sub

    Private Shared Function Tangent(ByVal k As Circle, ByVal c As Circle) As Boolean
        Dim d As Double = (k.Center - c.Center).norm2
        Return Math.Abs(d - (k._radius + c._radius)) < 0.000001 OrElse Math.Abs(d - Math.Abs(k._radius - c._radius)) < 0.000001
    End Function
    Private Function Found(ByVal x As Double, ByVal y As Double, ByVal r As Double) As Boolean
        Return doc.Candidates.Any(Function(k) Math.Abs(k.Center.X - x) < 0.000001 AndAlso Math.Abs(k.Center.Y - y) < 0.000001 AndAlso Math.Abs(k._radius - r) < 0.000001)
    End Function

    <Fact> Public Sub Circle_TangentToThreeCircles()
        Dim cs = {New Vector(0, 0, 0), New Vector(10, 0, 0), New Vector(0, 10, 0)}.Select(Function(p) New Circle(1, Class1.GetGlID, p, 1, L, C, LT, LW)).ToArray
        Dim solver As New Circle
        For Each s1 In {1, -1}
            For Each s2 In {1, -1}
                For Each s3 In {1, -1}
                    solver.circle_ttt_ciz_ttt(cs(0), cs(1), cs(2), s1, s2, s3)
                Next
            Next
        Next
        Assert.True(Found(5, 5, Math.Sqrt(50) - 1)) : Assert.True(Found(5, 5, Math.Sqrt(50) + 1))
        Assert.All(doc.Candidates, Sub(k) Assert.True(cs.All(Function(c) Tangent(k, c))))
    End Sub

    <Fact> Public Sub Circle_TangentToTwoCirclesWithRadius()
        Dim c1 = New Circle(1, Class1.GetGlID, New Vector(0, 0, 0), 1, L, C, LT, LW)
        Dim c2 = New Circle(1, Class1.GetGlID, New Vector(4, 0, 0), 1, L, C, LT, LW)
        Call New Circle().circle_ttr(c1, c2, 2)
        Assert.True(Found(2, Math.Sqrt(5), 2)) : Assert.True(Found(2, -Math.Sqrt(5), 2))
        Assert.All(doc.Candidates, Sub(k) Assert.True(k._radius = 2 AndAlso Tangent(k, c1) AndAlso Tangent(k, c2)))
    End Sub

    <Fact> Public Sub Arc_ThroughThreePoints_EitherWay_ThenMirrored()
        Dim preview As New Arc
        preview.FindCircleFrom3p(New Vector(1, 0, 0), New Vector(0, 1, 0), New Vector(-1, 0, 0))
        Dim a = Add(New Arc(2, Class1.GetGlID, New Vector(preview.Center.X, preview.Center.Y, 0), preview._Radius, preview._StartAngle, preview._EndAngle, L, C, LT, LW))
        Near(a.Center, 0, 0) : Assert.Equal(1, a._Radius, 6)
        Assert.Equal(0, a._StartAngle, 6) : Assert.Equal(Math.PI, a._EndAngle, 6)
        Dim cw As New Arc
        cw.FindCircleFrom3p(New Vector(-1, 0, 0), New Vector(0, 1, 0), New Vector(1, 0, 0))
        Assert.Equal(1, Math.Cos(cw._StartAngle), 6) : Assert.Equal(Math.PI, cw._EndAngle - cw._StartAngle, 6)
        Dim m As Arc = MirrorCopy(a, New Vector(0, 0, 0), New Vector(1, 0, 0))
        Assert.Equal(Math.PI, m._StartAngle, 6) : Assert.Equal(2 * Math.PI, m._EndAngle, 6)
    End Sub

    <Fact> Public Sub Ellipse_FromThreePicks_Rotated()
        Dim p1 As New Vector(0, 0, 0), p2 As New Vector(10, 0, 0), p3 As New Vector(5, 3, 0)
        Dim mtr As Vector = (p1 + p2) / 2, ax As Vector = p2 - p1
        Dim e = Add(New Ellipse(mtr, 0, 2 * Math.PI, ax, (p3 - mtr).norm2 / ax.norm2, 0, Class1.GetGlID, L, C, LT, LW))
        Box(e, 0, -3, 10, 6)
        e.RotateEnd(mtr, Z, Math.PI / 2)
        Box(e, 2, -5, 6, 10)
    End Sub

    <Fact> Public Sub Point_PlacedAndMoved()
        Dim p = Add(New PointEnt(New Vector(3, 4, 0), 0, Class1.GetGlID, L, C, LW))
        Assert.Same(L, p._Layer) : Box(p, -2, -1, 10, 10)
        MoveCommit(p, 1, -1)
        Assert.Equal(4, p.X) : Box(p, -1, -2, 10, 10)
    End Sub

    ''' <summary>A text style whose font has glyphs A (0.6 wide) and B (0.8 wide), both 0.7 high.</summary>
    Private Shared Function Style() As TextStylesInfo
        Dim glyphs As New Collection
        glyphs.Add(New Fonts With {.BBoxGen = New Vector(0.6, 0.7, 0)}, "_65")
        glyphs.Add(New Fonts With {.BBoxGen = New Vector(0.8, 0.7, 0)}, "_66")
        Return New TextStylesInfo With {.Name = "Standard", .FontSize = 1, .widthFactor = 1, .AlnoRenFont = New FontConnectionInfo With {.FontName = "T", .Fontlar = glyphs}}
    End Function

    <Fact> Public Sub Text_BoundingBox_FollowsGlyphsAndRotation()
        Dim t = Add(New TextObj(New Vector(10, 20, 0), 0, Class1.GetGlID, L, C, LT, LW, Style(), 2.5F, "AB", New Vector(0, 0, 0), False))
        Box(t, 10, 20, 3.5, 1.75)
        t.RotateEnd(New Vector(10, 20, 0), Z, Math.PI / 2)
        Box(t, 8.25, 20, 1.75, 3.5)
    End Sub

    <Fact> Public Sub BlockInsert_MoveAndScaleReachTheBlockGeometry()
        Dim ln = Add(New Line(New Vector(0, 0, 0), New Vector(10, 5, 0), 1, Class1.GetGlID, L, C, LT, LW))
        BlockDefinition.CreateBlock("B", New Vector(0, 0, 0), New List(Of Entity) From {ln})
        Dim ins = Add(New BlockInsert(New Vector(100, 50, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "B", Class1.GetGlID, L, C, LT, LW))
        Box(ins, 100, 50, 10, 5)
        MoveCommit(ins, 5, 5)
        Box(ins, 105, 55, 10, 5)
        ins.ScaleEnd(New Vector(105, 55, 0), New Vector(2, 2, 2))
        Box(ins, 105, 55, 20, 10)
    End Sub

    <Fact> Public Sub LinearDimension_MeasuresAlongItsDirection()
        doc.Styles("Standard") = New DimensionStyle With {.name = "Standard", .TextStyle = Style(), .TextHeight = 2.5, .DimScaleOverall = 1,
            .DimScaleLinear = 1, .LengthPrecision = 2, .ExtLineOffset = 0.625, .ExtLineExtend = 1.25, .TextOffset = 0.625}
        Dim h As New DimentionLinear(New Vector(0, 0, 0), New Vector(12.3456, 4, 0), 0, New Vector(6, 10, 0), 0, "Standard", Class1.GetGlID, L, C, LT, LW)
        Assert.Equal(CStr(12.35), h.DimText) : Assert.Contains(h.DimText, h.TextObj.textStr)
        Dim v As New DimentionLinear(New Vector(0, 0, 0), New Vector(12.3456, 4, 0), 0, New Vector(20, 2, 0), 90, "Standard", Class1.GetGlID, L, C, LT, LW)
        Assert.Equal("4", v.DimText)
    End Sub

    <Fact> Public Sub AciColor_IndexAndRgb()
        Dim orange As New AciColor(30)
        Assert.Equal({255, 127, 0}, {CInt(orange.R), CInt(orange.G), CInt(orange.B)})
        Assert.Equal({0, 191, 255}, {CInt(New AciColor(140).R), CInt(New AciColor(140).G), CInt(New AciColor(140).B)})
        Assert.Equal(30, orange.RgbToAci(255, 127, 0))
        Dim blue As New AciColor(0.0F, 0.0F, 1.0F)
        Assert.True(blue.UseTrueColor) : Assert.Equal(5, blue.Index)
    End Sub

    <Fact> Public Sub MatchProperties_PutsTheEntityOnTheReferenceLayer()
        Dim walls As Layers = doc.activePage.LayerCollection("Walls")
        Dim ref = Add(New Circle(1, Class1.GetGlID, New Vector(0, 0, 0), 1, walls, New AciColor(3), LT, LW))
        Dim ln = Add(New Line(New Vector(0, 0, 0), New Vector(1, 0, 0), 1, Class1.GetGlID, L, C, LT, LW))
        Dim props As ArrayList = Nothing
        ref.GetProperties(props)
        ln.SetProperties(props)
        Assert.Same(walls, ln._Layer) : Assert.Equal("Walls", ln.Layer) : Assert.Equal(3, ln._Color.Index)
        Assert.Equal(256, C.Index)
    End Sub
End Class
