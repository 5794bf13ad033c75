Imports ObjLib

''' <summary>
''' ObjLib's entity model as the running program joins it: entities drawn by their command words with points
''' typed or clicked, or put in the drawing on the App's thread with the active layer's style (ReadActiveLayerStyle,
''' AddEntity), then edited by the App's commands; the rules these jobs rest on are checked on what the drawing holds.
''' </summary>
<Collection("App")>
Public Class EntityJobTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    ''' <summary>On the App's thread: each entity made with the active layer's style (layer, colour, line type, weight)
    ''' and added as the drawing commands add one.</summary>
    Private Sub Add(ParamArray make() As Func(Of Layers, AciColor, CizgiTipi, LineWeight, Entity))
        A.Run(Sub()
                  Dim s As Object() = {Nothing, New AciColor, Nothing, LineWeight.ByLayer}
                  AppFixture.CallApp("App.DrawingCommands", "ReadActiveLayerStyle", s)
                  For Each m In make
                      AppFixture.CallApp("App.DrawingCommands", "AddEntity", m(s(0), s(1), s(2), s(3)))
                  Next
              End Sub)
    End Sub
    Private Shared Sub Box(ByVal e As Entity, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double)
        Assert.Equal(x, e.BOundingBox.X, 3) : Assert.Equal(y, e.BOundingBox.Y, 3)
        Assert.Equal(w, e.BOundingBox.Width, 3) : Assert.Equal(h, e.BOundingBox.Height, 3)
    End Sub
    Private Shared Sub Near(ByVal v As Vector, ByVal x As Double, ByVal y As Double)
        Assert.Equal(x, v.X, 6) : Assert.Equal(y, v.Y, 6)
    End Sub

    ''' <summary>A polyline whose first segment is a half circle bulging below (bulge 1), mirrored by the command about
    ''' the X axis: the image's bulge changes sign and its box lies below. MirrorEnd alone, with no regen after it, on the
    ''' original, whose arc points are already built, gives the same box.</summary>
    <Fact> Public Sub Mirror_PolylineArcSegment_BulgeFlips()
        Add(Function(l, c, t, w)
                Dim v(2) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(0).Bulge = 1 : v(1).Location = New Vector(2, 0, 0) : v(2).Location = New Vector(2, 3, 0)
                Return New PolyLineObj(3, Class1.GetGlID, v, False, l, c, False, t, w)
            End Function)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Box(pl, 0, -1, 2, 4)
        A.SelectEnts(pl)
        A.Word("MIRROR") : A.Click(-5, 0) : A.Click(5, 0)
        Dim m = Assert.Single(A.Ents().OfType(Of PolyLineObj)().Where(Function(p) p IsNot pl))
        Assert.Equal(-1, m.Points(0).Bulge, 6) : Box(m, 0, -3, 2, 4)
        A.Run(Sub() pl.MirrorEnd(New Vector(-5, 0, 0), New Vector(5, 0, 0)))
        Box(pl, 0, -3, 2, 4)
    End Sub

    ''' <summary>A closed square with its border on, the polyline green and its fill red: its display list, replayed with
    ''' no depth test to hide a second coplanar fill, shows the fill colour inside, not the border's.</summary>
    <Fact> Public Sub Polyline_FilledWithBorder_InsideInFillColour()
        Add(Function(l, c, t, w)
                Dim v(3) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(10, 0, 0) : v(2).Location = New Vector(10, 10, 0) : v(3).Location = New Vector(0, 10, 0)
                Dim p As New PolyLineObj(3, Class1.GetGlID, v, True, l, New AciColor(3), False, t, w)
                p._Fillcolor = New AciColor(1) : p._Border = True : p._Filled = True
                Return p
            End Function)
        Dim pl = A.Ents().OfType(Of PolyLineObj)().Single(), m = A.Pixel(5, 5), px(3) As Byte
        A.Run(Sub()
                  A.Doc.ActiveGlControl.MakeCurrent()
                  AppFixture.CallApp("App.SceneRenderer", "ApplyViewport", A.Doc.activePage.activeViewPort)
                  Tao.OpenGl.Gl.glClear(Tao.OpenGl.Gl.GL_COLOR_BUFFER_BIT Or Tao.OpenGl.Gl.GL_DEPTH_BUFFER_BIT)
                  For Each s In {Tao.OpenGl.Gl.GL_DEPTH_TEST, Tao.OpenGl.Gl.GL_TEXTURE_2D, Tao.OpenGl.Gl.GL_BLEND, Tao.OpenGl.Gl.GL_LIGHTING}
                      Tao.OpenGl.Gl.glDisable(s)
                  Next
                  Tao.OpenGl.Gl.glCallList(pl.ID)
                  Tao.OpenGl.Gl.glReadBuffer(Tao.OpenGl.Gl.GL_BACK)
                  Tao.OpenGl.Gl.glReadPixels(m.X, A.Doc.ActiveGlControl.Height - m.Y - 1, 1, 1, Tao.OpenGl.Gl.GL_RGB, Tao.OpenGl.Gl.GL_UNSIGNED_BYTE, px)
              End Sub)
        Assert.Equal({255, 0, 0}, px.Take(3).Select(Function(b) CInt(b)))
    End Sub

    ''' <summary>A filled closed quadrilateral running counter-clockwise, (0,0) (10,0) (10,10) (-20,10): it keeps its
    ''' order, and its fill triangles add up to its area, 200.</summary>
    <Fact> Public Sub Polyline_FilledCounterClockwise_KeptAndTrianglesGiveTheArea()
        Add(Function(l, c, t, w)
                Dim v(3) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(10, 0, 0) : v(2).Location = New Vector(10, 10, 0) : v(3).Location = New Vector(-20, 10, 0)
                Dim p As New PolyLineObj(3, Class1.GetGlID, v, True, l, c, False, t, w)
                p._Filled = True
                Return p
            End Function)
        Dim pl = A.Ents().OfType(Of PolyLineObj)().Single()
        Near(pl.Points(1).Location, 10, 0)
        Assert.Equal(200, pl.CalcArea_trimethod(), 6)
    End Sub

    ''' <summary>A filled closed square running clockwise whose first side, (0,0) to (0,10), is a half circle bulging
    ''' out to the left and widens from 1 to 2: turned counter-clockwise for the fill, the arc and the widths stay on
    ''' that side.</summary>
    <Fact> Public Sub Polyline_FilledClockwise_ArcAndWidthsStayOnTheirSide()
        Add(Function(l, c, t, w)
                Dim v(3) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(0, 10, 0) : v(2).Location = New Vector(10, 10, 0) : v(3).Location = New Vector(10, 0, 0)
                v(0).Bulge = -1 : v(0).StartWidth = 1 : v(0).EndWidth = 2
                Dim p As New PolyLineObj(3, Class1.GetGlID, v, True, l, c, False, t, w)
                p._Filled = True
                Return p
            End Function)
        Dim pl = A.Ents().OfType(Of PolyLineObj)().Single()
        Box(pl, -5, 0, 15, 10)
        Near(pl.Points(2).Location, 0, 10) : Assert.Equal({2.0, 1.0}, {pl.Points(2).StartWidth, pl.Points(2).EndWidth})
    End Sub

    ''' <summary>An image 4 by 2 with its origin at a corner, mirrored by the command about the X axis: the image's
    ''' outline is the reflection, below the axis, not a copy turned about the origin.</summary>
    <Fact> Public Sub Mirror_Image_OutlineReflected()
        Add(Function(l, c, t, w) New Images(Class1.GetGlID, New Vector(0, 0, 0), {New Vector(0, 0, 0), New Vector(4, 0, 0), New Vector(4, 2, 0), New Vector(0, 2, 0)}, {New Vector(0, 0, 0), New Vector(1, 0, 0), New Vector(1, 1, 0), New Vector(0, 1, 0)}, l, 1.0, Nothing, c, t, w))
        Dim img = Assert.IsType(Of Images)(Assert.Single(A.Ents()))
        Box(img, 0, 0, 4, 2)
        A.SelectEnts(img)
        A.Word("MIRROR") : A.Click(-5, 0) : A.Click(5, 0)
        Dim m = Assert.Single(A.Ents().OfType(Of Images)().Where(Function(p) p IsNot img))
        Box(m, 0, -2, 4, 2)
    End Sub

    ''' <summary>An image with a contour (as a native file gives it), copied by the command: the copy has the contour's
    ''' points in arrays of its own.</summary>
    <Fact> Public Sub Copy_ImageWithContour_ContourCopied()
        Add(Function(l, c, t, w)
                Dim i As New Images(Class1.GetGlID, New Vector(0, 0, 0), {New Vector(0, 0, 0), New Vector(4, 0, 0), New Vector(4, 2, 0), New Vector(0, 2, 0)}, {New Vector(0, 0, 0), New Vector(1, 0, 0), New Vector(1, 1, 0), New Vector(0, 1, 0)}, l, 1.0, Nothing, c, t, w)
                i.addContour({New Vector(1, 0.5, 0), New Vector(2, 0.5, 0), New Vector(2, 1.5, 0)})
                Return i
            End Function)
        Dim img = Assert.IsType(Of Images)(Assert.Single(A.Ents()))
        A.SelectEnts(img)
        A.Word("COPY") : A.Click(0, 0) : A.Click(0, 3) : A.Enter()
        Dim m = Assert.Single(A.Ents().OfType(Of Images)().Where(Function(p) p IsNot img))
        Box(m, 0, 3, 4, 2)
        Assert.Equal(2, m.Contours.Count) : Assert.NotSame(img.Contours(1).Points, m.Contours(1).Points)
        Assert.Equal({1.0, 2.0, 2.0}, m.Contours(1).Points.Select(Function(p) p.Location.X))
    End Sub

    ''' <summary>The three-point circle as its third point reaches DispatchDrawingCommand (mode 40): collinear points
    ''' give no circle and the command waits on.</summary>
    <Fact> Public Sub Circle3P_ThroughThreePoints_CollinearRefused()
        Dim pick = Sub(p As Double())
                       A.Run(Sub()
                                 D.DrawingMode = 40
                                 D.CadPolylinePoints = New PolylineVertex(3) {}
                                 For i As Integer = 1 To 3 : D.CadPolylinePoints(i).Location = New Vector(p(2 * i - 2), p(2 * i - 1), 0) : Next
                                 AppFixture.CallApp("App.CadCommandHelper", "DispatchDrawingCommand")
                             End Sub)
                   End Sub
        pick({0, 0, 1, 1, 2, 2})
        Assert.Empty(A.Ents()) : Assert.Equal(40, D.DrawingMode)
        pick({0, 0, 2, 0, 0, 2})
        Dim c = Assert.IsType(Of Circle)(Assert.Single(A.Ents()))
        Near(c.Center, 1, 1) : Assert.Equal(Math.Sqrt(2), c._radius, 6) : Assert.Equal(0, D.DrawingMode)
    End Sub

    Private Shared Function Tangent(ByVal k As Circle, ByVal c As Circle) As Boolean
        Dim d As Double = (k.Center - c.Center).norm2
        Return Math.Abs(d - (k._radius + c._radius)) < 0.000001 OrElse Math.Abs(d - Math.Abs(k._radius - c._radius)) < 0.000001
    End Function
    ''' <summary>Runs a tangent-circle solver on the App's thread; returns the candidates it handed to the document
    ''' (Form1.CircleKomut puts them in EntityCommands.CircleCandidates).</summary>
    Private Function Solve(ByVal solver As Action) As List(Of Circle)
        Dim r As New List(Of Circle)
        A.Run(Sub()
                  Dim l = CType(AppFixture.CallApp("App.EntityCommands", "CircleCandidates"), IList)
                  l.Clear() : solver() : r.AddRange(l.Cast(Of Circle)()) : l.Clear()
              End Sub)
        Return r
    End Function
    Private Shared Function Has(ByVal ks As List(Of Circle), ByVal x As Double, ByVal y As Double, ByVal r As Double) As Boolean
        Return ks.Any(Function(k) Math.Abs(k.Center.X - x) < 0.000001 AndAlso Math.Abs(k.Center.Y - y) < 0.000001 AndAlso Math.Abs(k._radius - r) < 0.000001)
    End Function

    ''' <summary>CIRCLETTT's solver as EntityCommands.ExecuteFillet runs it on three circles: the eight sign choices give
    ''' circles touching all three, among them the one around them and the one between them.</summary>
    <Fact> Public Sub CircleTTT_Solver_CirclesTouchingAllThree()
        Dim cs = {New Vector(0, 0, 0), New Vector(10, 0, 0), New Vector(0, 10, 0)}.Select(Function(p) New Circle With {.Center = p, ._radius = 1}).ToArray()
        Dim ks = Solve(Sub()
                           For Each s1 In {1, -1} : For Each s2 In {1, -1} : For Each s3 In {1, -1}
                                       Call New Circle().circle_ttt_ciz_ttt(cs(0), cs(1), cs(2), s1, s2, s3)
                                   Next : Next : Next
                       End Sub)
        Assert.True(Has(ks, 5, 5, Math.Sqrt(50) - 1)) : Assert.True(Has(ks, 5, 5, Math.Sqrt(50) + 1))
        Assert.All(ks, Sub(k) Assert.True(cs.All(Function(c) Tangent(k, c))))
    End Sub

    ''' <summary>CIRCLETTR's solver (Circle.circle_ttr) on two unit circles 4 apart with radius 2: the circles of radius 2
    ''' touching both.</summary>
    <Fact> Public Sub CircleTTR_Solver_RadiusGiven()
        Dim c1 As New Circle With {.Center = New Vector(0, 0, 0), ._radius = 1}, c2 As New Circle With {.Center = New Vector(4, 0, 0), ._radius = 1}
        Dim ks = Solve(Sub() Call New Circle().circle_ttr(c1, c2, 2))
        Assert.True(Has(ks, 2, Math.Sqrt(5), 2)) : Assert.True(Has(ks, 2, -Math.Sqrt(5), 2))
        Assert.All(ks, Sub(k) Assert.True(k._radius = 2 AndAlso Tangent(k, c1) AndAlso Tangent(k, c2)))
    End Sub

    ''' <summary>The arc through three points (Arc.FindCircleFrom3p, as the ARC preview and DrawCircle use it) runs
    ''' counter-clockwise whichever end comes first; MIRROR about the X axis puts its image below, angles pi to 2 pi.</summary>
    <Fact> Public Sub Arc_ThroughThreePoints_EitherWay_ThenMirrored()
        Dim cw As New Arc
        cw.FindCircleFrom3p(New Vector(-1, 0, 0), New Vector(0, 1, 0), New Vector(1, 0, 0))
        Assert.Equal(1, Math.Cos(cw._StartAngle), 6) : Assert.Equal(Math.PI, cw._EndAngle - cw._StartAngle, 6)
        Add(Function(l, c, t, w)
                Dim p As New Arc
                p.FindCircleFrom3p(New Vector(1, 0, 0), New Vector(0, 1, 0), New Vector(-1, 0, 0))
                Return New Arc(2, Class1.GetGlID, New Vector(p.Center.X, p.Center.Y, 0), p._Radius, p._StartAngle, p._EndAngle, l, c, t, w)
            End Function)
        Dim arc = Assert.IsType(Of Arc)(Assert.Single(A.Ents()))
        Near(arc.Center, 0, 0) : Assert.Equal(1, arc._Radius, 6) : Assert.Equal(0, arc._StartAngle, 6) : Assert.Equal(Math.PI, arc._EndAngle, 6)
        A.SelectEnts(arc)
        A.Word("MIRROR") : A.Click(-3, 0) : A.Click(3, 0)
        Dim m = Assert.Single(A.Ents().OfType(Of Arc)().Where(Function(x) x IsNot arc))
        Assert.Equal(Math.PI, m._StartAngle, 6) : Assert.Equal(2 * Math.PI, m._EndAngle, 6)
    End Sub

    ''' <summary>An arc's chord length set to 0 in its properties: the two angles would meet, so the end becomes the start
    ''' plus 0.1.</summary>
    <Fact> Public Sub Arc_ChordLengthSetToZero_EndJustPastTheStart()
        Add(Function(l, c, t, w) New Arc(2, Class1.GetGlID, New Vector(0, 0, 0), 1, 1, 2, l, c, t, w))
        Dim arc = Assert.IsType(Of Arc)(Assert.Single(A.Ents()))
        A.Run(Sub() arc.ChordLenght = 0)
        Assert.Equal(1, arc._StartAngle, 6) : Assert.Equal(1.1, arc._EndAngle, 6)
    End Sub

    ''' <summary>ELLIPSE: the two ends of an axis, then a point giving the other half axis; ROTATE by 90 degrees about the
    ''' centre turns its box.</summary>
    <Fact> Public Sub Ellipse_ThreePicks_ThenRotated()
        A.Word("ELLIPSE") : A.Typed("0,0") : A.Typed("10,0") : A.Click(5, 3)
        Dim e = Assert.IsType(Of Ellipse)(Assert.Single(A.Ents()))
        Assert.Equal(0.3, e.Ratio, 6) : Box(e, 0, -3, 10, 6)
        A.Run(Sub() Assert.Contains(e, CType(AppFixture.CallApp("App.EntityCommands", "Entities"), List(Of Entity))))
        A.SelectEnts(e)
        A.Word("ROTATE") : A.Click(5, 0) : A.Click(5, 1)
        Box(e, 2, -5, 6, 10)
    End Sub

    ''' <summary>POINT at a typed position; with the drawing's default point style its mark shows in the view.</summary>
    <Fact> Public Sub Point_TypedPosition()
        Dim before As Byte() = A.ViewPixels(A.Pixel(3, 4), 7)
        A.Word("POINT") : A.Typed("3,4") : A.Esc()
        Dim p = Assert.IsType(Of PointEnt)(Assert.Single(A.Ents()))
        Assert.Equal(3, p._x, 6) : Assert.Equal(4, p._y, 6)
        Assert.NotEqual(before, A.ViewPixels(A.Pixel(3, 4), 7))
    End Sub

    ''' <summary>TEXT: position, height and rotation typed; the characters (typed into the draft text) are committed by
    ''' Enter on an empty command line. ROTATE by 90 degrees about the insertion point turns the text's box.</summary>
    <Fact> Public Sub Text_PlacedThenRotated_BoxFollows()
        A.Word("TEXT") : A.Typed("10,20") : A.Typed("3") : A.Typed("0")
        A.Run(Sub() D.TaslakText.textStr = "AB")
        A.Typed("") : A.Esc()
        Dim t = Assert.IsType(Of TextObj)(Assert.Single(A.Ents()))
        Assert.Equal("AB", t.textStr) : Assert.Equal(3, t.FontSize, 6)
        Dim w As Double = t.BOundingBox.Width, h As Double = t.BOundingBox.Height
        Box(t, 10, 20, w, h)
        A.SelectEnts(t)
        A.Word("ROTATE") : A.Click(10, 20) : A.Click(10, 21)
        Box(t, 10 - h, 20, h, w)
    End Sub

    ''' <summary>A block of one line inserted at (100,50): MOVE, then SCALE on the
    ''' selection MOVE leaves, reach the block's geometry.</summary>
    <Fact> Public Sub BlockInsert_MoveAndScale_ReachTheBlockGeometry()
        Add(Function(l, c, t, w)
                BlockDefinition.CreateBlock("B", New Vector(0, 0, 0), New List(Of Entity) From {New Line(New Vector(0, 0, 0), New Vector(10, 5, 0), 1, Class1.GetGlID, l, c, t, w)})
                Return New BlockInsert(New Vector(100, 50, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "B", Class1.GetGlID, l, c, t, w)
            End Function)
        Dim ins = A.Ents().OfType(Of BlockInsert)().Single()
        Box(ins, 100, 50, 10, 5)
        A.SelectEnts(ins) : A.Word("MOVE") : A.Click(100, 50) : A.Typed("105,55")
        Box(ins, 105, 55, 10, 5)
        A.Word("SCALE") : A.Click(105, 55) : A.Typed("2")
        Box(ins, 105, 55, 20, 10)
    End Sub

    ''' <summary>A fixture whose symbol block is a line from (0,0) to (2,1), inserted at (-100,-50): its box is the
    ''' symbol's, at the insertion point.</summary>
    <Fact> Public Sub Fixture_AtNegativePosition_BoxOnTheSymbol()
        Dim f As TesisatArmatur = Nothing
        A.Run(Sub()
                  Dim p = A.Doc.activePage, l = p.LayerCollection(p.ActiveLayerIndex.Name)
                  BlockDefinition.CreateBlock("F", New Vector(0, 0, 0), New List(Of Entity) From {New Line(New Vector(0, 0, 0), New Vector(2, 1, 0), 1, Class1.GetGlID, l, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)})
                  f = New TesisatArmatur(New Vector(-100, -50, 0), 0, "F", Class1.GetGlID, l, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  f.BBoxupdate()
              End Sub)
        Box(f, -100, -50, 2, 1)
    End Sub

    ''' <summary>A socket, and a block insert, whose symbol holds an attribute placed top left (justification 7):
    ''' drawn, the value hangs its full height below the attribute's point.</summary>
    <Fact> Public Sub Socket_TopLeftAttribute_HangsBelowItsPoint()
        Dim b As Block = Nothing, s As TesisatPriz = Nothing, ins As BlockInsert = Nothing
        A.Run(Sub()
                  Dim p = A.Doc.activePage, l = p.LayerCollection(p.ActiveLayerIndex.Name), st = A.Doc.TextStyles.Values.First()
                  A.Doc.GetAttribute().Add(New AttributeStructure With {.Name = "TL", .DefaultValue = "AB", .TextStyle = st, .TextJustification = 7, .TextHeight = 2}, "TL")
                  Dim t As New TextObj(New Vector(0, 0, 0), 0, Class1.GetGlID, l, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight, st, 2, "TL", New Vector(0, 0, 0), False)
                  t.AttributeName = "TL"
                  b = BlockDefinition.CreateBlock("S", New Vector(0, 0, 0), New List(Of Entity) From {t})
                  s = New TesisatPriz(New Vector(0, 0, 0), 0, "S", Class1.GetGlID, l, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  ins = New BlockInsert(New Vector(0, 0, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "S", Class1.GetGlID, l, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
              End Sub)
        Dim v = CType(Runtime.InteropServices.GCHandle.FromIntPtr(CType(b.Objects(1), IntPtr)).Target, TextObj)
        For Each e As Entity In New Entity() {s, ins}
            A.Run(Sub()
                      CallByName(e, "AddAttribute", CallType.Method, New AttributeStructureShort With {.Name = "TL", .DefaultValue = "AB", .InsertPt = New Vector(3, 4, 0)})
                      A.Doc.ActiveGlControl.MakeCurrent()
                      e.drawalt()
                  End Sub)
            Assert.Equal("AB", v.textStr) : Assert.True(v.BOundingBox.Height > 0)
            Near(v.Origin, 3, 4 - v.BOundingBox.Height)
        Next
    End Sub

    ''' <summary>DIMLINEAR: two points, then the dimension line's place above them: it measures along X (12), not the
    ''' distance between the points.</summary>
    <Fact> Public Sub DimLinear_PlacedAbove_MeasuresAlongX()
        A.Word("DIMLINEAR") : A.Click(0, 0) : A.Click(12, 4) : A.Click(6, 10)
        Dim d = Assert.IsType(Of DimentionLinear)(Assert.Single(A.Ents()))
        Assert.Equal("12", d.DimText) : Assert.Contains("12", d.TextObj.textStr)
    End Sub

    ''' <summary>An angular dimension between the X and Y axes with horizontal text: each arrow turns with the arc at
    ''' its end (0.05 radian past the tangent), whatever the text alignment.</summary>
    <Fact> Public Sub DimAngular_HorizontalText_ArrowsAlongTheArc()
        Add(Function(l, c, t, w) New DimentionAngular(New Vector(0, 0, 0), New Vector(10, 0, 0), 2, New Vector(5, 5, 0), 0, "Standard", Class1.GetGlID, l, c, t, w))
        Dim d = Assert.IsType(Of DimentionAngular)(Assert.Single(A.Ents()))
        A.Run(Sub()
                  d.FirstLineEndPt = New Vector(10, 0, 0) : d.SecondLineEndPt = New Vector(0, 10, 0) : d.midTextPoint = New Vector(5, 5, 0)
                  d.MyDimStyle.DIMTIH = 0 : d.DimDataUpdate()
              End Sub)
        Assert.Equal("90", d.DimText) : Assert.Equal("90" & ChrW(176), d.TextObj.textStr)
        For Each p In {Tuple.Create(d.Dimp1_text.X, Math.PI / 2 + 0.05), Tuple.Create(d.Dimp2_text.X, -0.05)}
            Assert.Equal(Math.Cos(p.Item2), Math.Cos(p.Item1 * Math.PI / 180), 6) : Assert.Equal(Math.Sin(p.Item2), Math.Sin(p.Item1 * Math.PI / 180), 6)
        Next
    End Sub

    ''' <summary>An angular dimension whose 10 degree arc wraps through 0 (355 to 5 degrees) printed: the arc is drawn in
    ''' its own steps, and no line runs from its end to the drawing's origin.</summary>
    <Fact> Public Sub DimAngular_WrappedArcPrinted_NoLineToTheOrigin()
        Dim r As Double = 5 * Math.PI / 180
        Add(Function(l, c, t, w) New DimentionAngular(New Vector(50, 50, 0), New Vector(80, 50, 0), 2, New Vector(70, 50, 0), 0, "Standard", Class1.GetGlID, l, c, t, w))
        Dim d = Assert.IsType(Of DimentionAngular)(Assert.Single(A.Ents()))
        Using bmp As New Drawing.Bitmap(200, 200)
            A.Run(Sub()
                      d.FirstLineStrtPt = d.firstreferencepoint : d.FirstLineEndPt = New Vector(50 + 30 * Math.Cos(r), 50 - 30 * Math.Sin(r), 0)
                      d.SecondLineStrtPt = d.firstreferencepoint : d.SecondLineEndPt = New Vector(50 + 30 * Math.Cos(r), 50 + 30 * Math.Sin(r), 0)
                      d.midTextPoint = New Vector(70, 50, 0)
                      d.DimDataUpdate()
                      Using g = Drawing.Graphics.FromImage(bmp), pen As New Drawing.Pen(Drawing.Color.Black, 1)
                          g.Clear(Drawing.Color.White)
                          ' (x, y) prints at (x + 10, 110 - y): the origin at (10, 110).
                          d.Print(g, pen, New Vector(-10, 110, 0), New Vector(1, 1, 1))
                      End Using
                  End Sub)
            Assert.Equal("10", d.DimText)
            For x As Integer = 20 To 40 : For y As Integer = 85 To 105
                    Assert.Equal(Drawing.Color.White.ToArgb(), bmp.GetPixel(x, y).ToArgb())
                Next : Next
        End Using
    End Sub

    ''' <summary>Prints e onto a white 200 by 200 bitmap, with (x, y) at (x + 10, 110 - y), and returns the bitmap.</summary>
    Private Function Printed(ByVal e As Entity) As Drawing.Bitmap
        Dim bmp As New Drawing.Bitmap(200, 200)
        A.Run(Sub()
                  Using g = Drawing.Graphics.FromImage(bmp), pen As New Drawing.Pen(Drawing.Color.Black, 1)
                      g.Clear(Drawing.Color.White)
                      e.Print(g, pen, New Vector(-10, 110, 0), New Vector(1, 1, 1))
                  End Using
              End Sub)
        Return bmp
    End Function
    ''' <summary>Whether a pixel within one of (x, y) is not white.</summary>
    Private Shared Function Inked(ByVal bmp As Drawing.Bitmap, ByVal x As Integer, ByVal y As Integer) As Boolean
        Return Enumerable.Range(-1, 3).Any(Function(dx) Enumerable.Range(-1, 3).Any(Function(dy) bmp.GetPixel(x + dx, y + dy).ToArgb() <> Drawing.Color.White.ToArgb()))
    End Function

    ''' <summary>An insert at (50,10) of a block holding an insert, at (20,0) turned 90 degrees, of a block holding an
    ''' insert at (0,30) of a block of one line (0,0)-(10,0): printed, the line lies where the three places compose,
    ''' (40,10) to (40,20), not at the outer insert's place.</summary>
    <Fact> Public Sub BlockInsert_NestedTwoDeepPrinted_PlacesCompose()
        Dim ins As BlockInsert = Nothing
        A.Run(Sub()
                  Dim p = A.Doc.activePage, l = p.LayerCollection(p.ActiveLayerIndex.Name), c = p.ActiveColorIndex, t = p.ActiveLineType, w = p.ActiveLineWeight
                  BlockDefinition.CreateBlock("N1", New Vector(0, 0, 0), New List(Of Entity) From {New Line(New Vector(0, 0, 0), New Vector(10, 0, 0), 1, 0, l, c, t, w)})
                  BlockDefinition.CreateBlock("N2", New Vector(0, 0, 0), New List(Of Entity) From {New BlockInsert(New Vector(0, 30, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "N1", 0, l, c, t, w)})
                  BlockDefinition.CreateBlock("N3", New Vector(0, 0, 0), New List(Of Entity) From {New BlockInsert(New Vector(20, 0, 0), New Vector(1, 1, 1), New Vector(0, 0, 90), "N2", 0, l, c, t, w)})
                  ins = New BlockInsert(New Vector(50, 10, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "N3", 0, l, c, t, w)
              End Sub)
        Using bmp = Printed(ins)
            Assert.True(Inked(bmp, 50, 95)) : Assert.False(Inked(bmp, 65, 100))
        End Using
    End Sub

    ''' <summary>A closed square 10 wide, width 2, printed: its closing side, (0,10) to (0,0), is inked too.</summary>
    <Fact> Public Sub Polyline_ClosedWithWidthPrinted_ClosingSideInked()
        Add(Function(l, c, t, w)
                Dim v(3) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(10, 0, 0) : v(2).Location = New Vector(10, 10, 0) : v(3).Location = New Vector(0, 10, 0)
                For i As Integer = 0 To 3 : v(i).StartWidth = 2 : v(i).EndWidth = 2 : Next
                Return New PolyLineObj(3, Class1.GetGlID, v, True, l, c, False, t, w)
            End Function)
        Using bmp = Printed(Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents())))
            Assert.True(Inked(bmp, 10, 105))
        End Using
    End Sub

    ''' <summary>A closed square whose last side, (0,10) to (0,0), is a half circle bulging left, picked at (-5,5) as
    ''' the tangent and fillet edge picks do (GetClosestIndex, then GetArcFromIndex): the closing side, index 3, is
    ''' found and its arc is centred on (0,5), radius 5.</summary>
    <Fact> Public Sub Polyline_ClosingArcPicked_ArcOfTheClosingSide()
        Add(Function(l, c, t, w)
                Dim v(3) As PolylineVertex
                v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(10, 0, 0) : v(2).Location = New Vector(10, 10, 0) : v(3).Location = New Vector(0, 10, 0)
                v(3).Bulge = 1
                Return New PolyLineObj(3, Class1.GetGlID, v, True, l, c, False, t, w)
            End Function)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents())), i As Integer, k As Arc = Nothing
        A.Run(Sub()
                  i = pl.GetClosestIndex(New Vector(-5, 5, 0))
                  k = pl.GetArcFromIndex(3)
              End Sub)
        Assert.Equal(3, i) : Near(k.Center, 0, 5) : Assert.Equal(5, k._Radius, 6)
    End Sub

    ''' <summary>A radius dimension (centre (10,10), rim (15,10)) boxed around its points, then SCALE by 2 about the
    ''' origin: centre, rim and text all move outward along their own directions.</summary>
    <Fact> Public Sub DimRadius_BoxAroundItsPoints_ScaledAboutTheOrigin()
        Add(Function(l, c, t, w) New DimentionRadius(New Vector(10, 10, 0), New Vector(15, 10, 0), 4, New Vector(13, 10, 0), 0, "Standard", Class1.GetGlID, l, c, t, CInt(w)))
        Dim d = Assert.IsType(Of DimentionRadius)(Assert.Single(A.Ents()))
        Assert.Equal(10, d.BOundingBox.X, 3) : Assert.Equal(10, d.BOundingBox.Y, 3)
        A.SelectEnts(d)
        A.Word("SCALE") : A.Click(0, 0) : A.Typed("2")
        Near(d.firstreferencepoint, 20, 20) : Near(d.secondreferencepoint, 30, 20) : Near(d.midTextPoint, 26, 20)
    End Sub

    <Fact> Public Sub AciColor_IndexAndRgb()
        Dim orange As New AciColor(30)
        Assert.Equal({255, 127, 0}, {CInt(orange.R), CInt(orange.G), CInt(orange.B)})
        Assert.Equal({0, 191, 255}, {CInt(New AciColor(140).R), CInt(New AciColor(140).G), CInt(New AciColor(140).B)})
        Assert.Equal(30, orange.RgbToAci(255, 127, 0))
        Dim blue As New AciColor(0.0F, 0.0F, 1.0F)
        Assert.True(blue.UseTrueColor) : Assert.Equal(5, blue.Index)
    End Sub
End Class
