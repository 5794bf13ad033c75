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

    ''' <summary>A length with a decimal part and an angle, typed as length&lt;angle: the next point lies that length
    ''' from the last one.</summary>
    <Fact> Public Sub Line_TypedLengthAndAngle_FractionalLength()
        A.Word("LINE")
        A.Typed("1,2") : A.Typed("2.5<90") : A.Enter()
        Dim ln = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
        Assert.Equal(1, ln.EndPt.X, 6) : Assert.Equal(4.5, ln.EndPt.Y, 6)
    End Sub

    ''' <summary>RAY and XLINE: a base and two clicks draw two rays (lines) through the base; Enter ends the command.</summary>
    <Fact> Public Sub RayAndXline_BaseTwoClicks_Enter()
        For Each w In {"RAY", "XLINE"}
            A.NewDrawing() : A.Esc()
            A.Word(w)
            A.Click(0, 0) : A.Click(10, 0) : A.Click(0, 10) : A.Enter()
            Dim m As Integer : A.Run(Sub() m = A.Doc.DrawingMode)
            Assert.Equal(0, m)
            Dim ls = A.Ents()
            Assert.Equal(2, ls.Count)
            Assert.All(ls, Sub(e) Assert.IsType(If(w = "RAY", GetType(RayLine), GetType(ConstLine)), e))
        Next
    End Sub

    <Fact> Public Sub Circle_TypedCentre_TypedRadius()
        A.Word("CIRCLE")
        A.Typed("3,4") : A.Typed("2")
        Dim c = Assert.IsType(Of Circle)(Assert.Single(A.Ents()))
        Assert.Equal(3, c.Center.X, 6) : Assert.Equal(4, c.Center.Y, 6) : Assert.Equal(2, c._radius, 6)
    End Sub

    ''' <summary>The 2P keyword of CIRCLE: two clicks are the ends of a diameter.</summary>
    <Fact> Public Sub Circle_2PKeyword_TwoClicks()
        A.Word("CIRCLE") : A.Typed("2P")
        A.Click(1, 1) : A.Click(5, 1)
        Dim c = Assert.IsType(Of Circle)(Assert.Single(A.Ents()))
        Assert.Equal(3, c.Center.X, 6) : Assert.Equal(1, c.Center.Y, 6) : Assert.Equal(2, c._radius, 6)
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

    ''' <summary>The Arc keyword, then CL: the polyline closes with the arc that leaves the last point along the incoming
    ''' direction, here the half circle from (10,0) up and round to (0,0) (bulge 1 on the last vertex).</summary>
    <Fact> Public Sub Polyline_ArcKeywordThenClose_ClosingArc()
        A.Word("PLINE")
        A.Typed("0,0") : A.Typed("10,-10") : A.Typed("10,0") : A.Typed("A") : A.Typed("CL")
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.True(pl.Closed)
        Assert.Equal(1, pl.Points(2).Bulge, 6)
        ' The closing arc is drawn: the drawn points run on past (10,0) and end at the start.
        Assert.True(pl.vertexler.Length > 5) : Assert.Equal(0, pl.vertexler.Last().Location.norm2, 6)
    End Sub

    ''' <summary>LINE's typed-value step given the close keyword after three points: the closing line is drawn and the
    ''' command ends with the point list back to its one placeholder slot.</summary>
    <Fact> Public Sub Line_CloseKeywordStep_EndsTheCommand()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("10,0") : A.Typed("10,10")
        A.Run(Sub() AppFixture.CallApp("App.PolylineCommandModule", "RunEntityStep", EntityType.Polyline, "C"))
        Assert.Equal(3, A.Ents().OfType(Of Line)().Count())
        A.Run(Sub() Assert.Equal({0, 1}, {A.Doc.DrawingMode, A.Doc.CadPolylinePoints.Length}))
    End Sub

    ''' <summary>Tangent snap on a circle with no point placed yet offers nothing (there is no point to draw the tangents from).</summary>
    <Fact> Public Sub TangentSnap_CircleBeforeAnyPoint_NoSnap()
        A.Run(Sub()
                  Dim p = A.Doc.activePage
                  Dim c As New Circle(1, Class1.GetGlID, New Vector(10, 0, 0), 5, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  A.Doc.CizimNesnesiEkleGonder(c)
                  A.Doc.OSNAP_GECICI = False : A.Doc.OSNAP_MODES = New ObjSnaps With {.Tangent = True}
                  A.Doc.CadPolylinePoints = New PolylineVertex(0) {}
                  Dim args As Object() = {c, 7.6, 4.2, New Vector() {}, 0, 0, False, New Vector(), 0}
                  AppFixture.CallApp("App.SnapEngine", "CollectOsnapCandidates", args)
                  Assert.False(CBool(args(6)))
              End Sub)
    End Sub

    ''' <summary>PLINE's dynamic input box: a length, Tab, an angle with the program's decimal comma, Enter: the next
    ''' point lies at that angle, fraction included.</summary>
    <Fact> Public Sub Polyline_DynamicInput_AngleWithDecimalComma()
        A.Word("PLINE") : A.Typed("0,0")
        A.Run(Sub()
                  Dim tb As TextBox = A.Doc.TextDegerGirisi
                  For Each t In {Tuple.Create("10", Keys.Tab), Tuple.Create("12,5", Keys.Enter)}
                      tb.Text = t.Item1 : A.Doc.TextDegerGirisiIslemYapildi = True
                      A.Doc.TextDegerGirisi_Keydown_preview(tb, New PreviewKeyDownEventArgs(t.Item2))
                  Next
              End Sub)
        A.Enter()
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(10 * Math.Cos(12.5 * Math.PI / 180), pl.Points(1).Location.X, 6)
        Assert.Equal(10 * Math.Sin(12.5 * Math.PI / 180), pl.Points(1).Location.Y, 6)
    End Sub

    ''' <summary>POINT's dynamic input box: an X, Tab, then text that is no number, Enter: the point takes the typed X
    ''' and, as for an empty box, the cursor's Y.</summary>
    <Fact> Public Sub Point_DynamicInput_NonNumericY_TakesCursorY()
        A.Word("POINT")
        A.Run(Sub()
                  A.Doc.newMousePt = New Vector(7, 8, 0)
                  Dim tb As TextBox = A.Doc.TextDegerGirisi
                  For Each t In {Tuple.Create("5", Keys.Tab), Tuple.Create("y", Keys.Enter)}
                      tb.Text = t.Item1 : A.Doc.TextDegerGirisiIslemYapildi = True
                      A.Doc.TextDegerGirisi_Keydown_preview(tb, New PreviewKeyDownEventArgs(t.Item2))
                  Next
              End Sub)
        Dim p = Assert.IsType(Of PointEnt)(Assert.Single(A.Ents()))
        Assert.Equal(5, p._x, 6) : Assert.Equal(8, p._y, 6)
    End Sub

    ''' <summary>POLYGON's dynamic input box: the centre given as an X and text that is no number (the cursor's Y is
    ''' taken), then the corner as X and Y offsets, the Y with the program's decimal comma.</summary>
    <Fact> Public Sub Polygon_DynamicInput_NonNumericCentreY_CornerWithDecimalComma()
        A.Word("POLYGON")
        A.Run(Sub()
                  A.Doc.newMousePt = New Vector(7, 8, 0)
                  Dim tb As TextBox = A.Doc.TextDegerGirisi
                  For Each t In {Tuple.Create("2", Keys.Tab), Tuple.Create("y", Keys.Enter), Tuple.Create("3", Keys.Tab), Tuple.Create("2,5", Keys.Enter)}
                      tb.Text = t.Item1 : A.Doc.TextDegerGirisiIslemYapildi = True
                      A.Doc.TextDegerGirisi_Keydown_preview(tb, New PreviewKeyDownEventArgs(t.Item2))
                  Next
              End Sub)
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(5, pl.Points(0).Location.X, 6) : Assert.Equal(10.5, pl.Points(0).Location.Y, 6)
        Assert.True(pl.Points.All(Function(v) Math.Abs((v.Location - New Vector(2, 8, 0)).norm2 - Math.Sqrt(15.25)) < 0.000001))
    End Sub

    ''' <summary>ARC with the Centre keyword, the centre clicked, then in the dynamic input box the angle (with the
    ''' program's decimal comma) typed first, Tab, the length, Enter: the arc starts that length from the centre at
    ''' that angle, fraction included; the end is clicked.</summary>
    <Fact> Public Sub Arc_CentreThenDynamicInput_AngleWithDecimalCommaFirst()
        A.Word("ARC") : A.Typed("C") : A.Click(0, 0)
        A.Run(Sub()
                  Dim tb As TextBox = A.Doc.TextDegerGirisi
                  For Each t In {Tuple.Create("", Keys.Tab), Tuple.Create("12,5", Keys.Tab), Tuple.Create("10", Keys.Enter)}
                      tb.Text = t.Item1 : A.Doc.TextDegerGirisiIslemYapildi = t.Item1 <> ""
                      A.Doc.TextDegerGirisi_Keydown_preview(tb, New PreviewKeyDownEventArgs(t.Item2))
                  Next
              End Sub)
        A.Click(0, 10)
        Dim a1 = Assert.IsType(Of Arc)(Assert.Single(A.Ents()))
        Assert.Equal(10, a1._Radius, 6)
        Assert.Equal(12.5 * Math.PI / 180, a1._StartAngle, 6) : Assert.Equal(Math.PI / 2, a1._EndAngle, 6)
    End Sub

    ''' <summary>PLINE's Width keyword with a start and an end width typed: the first segment takes both as given.</summary>
    <Fact> Public Sub Polyline_WidthKeyword_StartAndEndWidth()
        A.Word("PLINE")
        A.Typed("0,0") : A.Typed("W") : A.Typed("2") : A.Typed("3") : A.Typed("4,0") : A.Enter()
        Dim pl = Assert.IsType(Of PolyLineObj)(Assert.Single(A.Ents()))
        Assert.Equal(2, pl.Points(0).StartWidth, 6) : Assert.Equal(3, pl.Points(0).EndWidth, 6)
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

    ''' <summary>ARC, the Centre keyword typed, then centre, start and end clicked: the arc about (1,0) of radius 2
    ''' from the start's direction (0) counter-clockwise to the end's (pi/2).</summary>
    <Fact> Public Sub Arc_CentreKeyword_CentreStartEndClicked()
        A.Word("ARC")
        A.Typed("C") : A.Click(1, 0) : A.Click(3, 0) : A.Click(1, 2)
        Dim a1 = Assert.IsType(Of Arc)(Assert.Single(A.Ents()))
        Assert.Equal(1, a1.Center.X, 6) : Assert.Equal(0, a1.Center.Y, 6) : Assert.Equal(2, a1._Radius, 6)
        Assert.Equal(0, a1._StartAngle, 6) : Assert.Equal(Math.PI / 2, a1._EndAngle, 6)
    End Sub

    ''' <summary>ARC (after a RAY left its own sub-mode), then start, second and end point clicked: the 3-point arc
    ''' through (0,0), (20,20) and (40,0), about (20,0) with radius 20 (the arc follows the cursor's preview, to the pixel).</summary>
    <Fact> Public Sub Arc_ThreePointsClicked()
        A.Word("RAY") : A.Esc()
        A.Word("ARC")
        A.Click(0, 0) : A.Click(20, 20) : A.Click(40, 0)
        Dim a1 = Assert.IsType(Of Arc)(Assert.Single(A.Ents()))
        Assert.Equal(20, a1.Center.X, 0) : Assert.Equal(0, a1.Center.Y, 0) : Assert.Equal(20, a1._Radius, 0)
        ' Counter-clockwise from the end click to the start click.
        Assert.Equal(40, a1.Center.X + 20 * Math.Cos(a1._StartAngle), 0) : Assert.Equal(0, 20 * Math.Sin(a1._StartAngle), 0)
        Assert.Equal(0, a1.Center.X + 20 * Math.Cos(a1._EndAngle), 0) : Assert.Equal(0, 20 * Math.Sin(a1._EndAngle), 0)
    End Sub

    ''' <summary>The Arc sub-menu's Start, Center, End and Center, Start, End: each item's clicks in its own order give
    ''' the quarter arc about (0,0) of radius 20 from (20,0) to (0,20).</summary>
    <Fact> Public Sub Arc_SubMenuItems_TheirOwnPickOrder()
        For Each it In {"ToolDrawArcSCE", "ToolDrawArcCSE"}
            A.Run(Sub() CType(A.Main.GetType().GetProperty(it, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(A.Main), ToolStripItem).PerformClick())
            If it.EndsWith("SCE") Then A.Click(20, 0) : A.Click(0, 0) Else A.Click(0, 0) : A.Click(20, 0)
            A.Click(0, 20)
            Dim a1 = Assert.IsType(Of Arc)(A.Ents().Last())
            Assert.Equal(0, a1.Center.X, 6) : Assert.Equal(0, a1.Center.Y, 6) : Assert.Equal(20, a1._Radius, 6)
            Assert.Equal(0, a1._StartAngle, 6) : Assert.Equal(Math.PI / 2, a1._EndAngle, 6)
        Next
        Assert.Equal(2, A.Ents().Count)
    End Sub

    ''' <summary>LEADER, two clicks: the note asked for in the input box, and a leader through both points with its
    ''' landing drawn on from the second.</summary>
    <Fact> Public Sub Leader_TwoClicks_TextAsked()
        Dim t As New Timer With {.Interval = 200}
        A.Run(Sub()
                  AddHandler t.Tick, Sub()
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                             f.Controls.OfType(Of TextBox)().First().Text = "note" : f.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
                  t.Start()
              End Sub)
        A.Word("LEADER")
        A.Click(0, 0) : A.Click(3, 3)
        A.Run(Sub() t.Dispose())
        Dim ld = Assert.IsType(Of Leader)(Assert.Single(A.Ents()))
        Assert.Equal("note", ld.DimText)
        Assert.Equal({0.0, 3}, ld.points.Take(2).Select(Function(v) v.Location.X))
        Assert.Equal({0.0, 3, 3}, ld.points.Select(Function(v) v.Location.Y))
        Assert.True(ld.points(2).Location.X > 3)
    End Sub

    <Fact> Public Sub Multiline_ThreeClicks_Enter()
        A.Word("MLINE")
        A.Click(0, 0) : A.Click(4, 0) : A.Click(4, 3) : A.Enter()
        Dim ml = Assert.IsType(Of MultiLine)(Assert.Single(A.Ents()))
        Assert.Equal({0.0, 4, 4}, ml.Points.Select(Function(v) v.Location.X))
        Assert.Equal({0.0, 0, 3}, ml.Points.Select(Function(v) v.Location.Y))
    End Sub

    <Fact> Public Sub Spline_ThreeClicks_Enter()
        A.Word("SPLINE")
        A.Click(0, 0) : A.Click(2, 2) : A.Click(4, 0) : A.Enter()
        Dim sp = Assert.IsType(Of Spline)(Assert.Single(A.Ents()))
        Assert.Equal({0.0, 2, 4}, sp.Points.Select(Function(v) v.Location.X))
        Assert.Equal({0.0, 2, 0}, sp.Points.Select(Function(v) v.Location.Y))
    End Sub

    ''' <summary>The other dimensions through their words: aligned from (0,0) to (3,4) measures 5; the radius and
    ''' diameter of a picked circle of radius 2 measure 2 and 4; the angle between two picked lines measures 90. The
    ''' diameter and angle texts show their signs in the Standard stroke font.</summary>
    <Fact> Public Sub DimAligned_ThreeClicks()
        A.Word("DIMALIGNED")
        A.Click(0, 0) : A.Click(3, 4) : A.Click(0, 5)
        Dim d = Assert.IsType(Of DimentionAligned)(Assert.Single(A.Ents()))
        Assert.Equal("5", d.DimText)
    End Sub

    <Fact> Public Sub DimRadius_CirclePicked()
        A.Word("CIRCLE") : A.Typed("0,0") : A.Typed("2")
        A.Word("DIMRADIUS")
        A.Click(2, 0) : A.Click(3, 1)
        Dim d = Assert.IsType(Of DimentionRadius)(A.Ents()(1))
        Assert.Equal("2", d.DimText)
    End Sub

    <Fact> Public Sub DimDiameter_CirclePicked()
        A.Word("CIRCLE") : A.Typed("0,0") : A.Typed("2")
        A.Word("DIMDIAMETER")
        A.Click(2, 0) : A.Click(3, 1)
        Dim d = Assert.IsType(Of DimentionDiameter)(A.Ents()(1))
        Assert.Equal("4", d.DimText)
        ' Shown with the diameter sign, each character a glyph of the text's font.
        Assert.Equal(ChrW(216) & "4", d.TextObj.textStr)
        A.Run(Sub() Assert.All(d.TextObj.textStr, Sub(ch) Assert.True(d.TextObj.TextStyle.AlnoRenFont.Fontlar.Contains("_" & Asc(ch)), ch)))
    End Sub

    ''' <summary>DIMDIAMETER on a circle away from the origin: its box stays around the circle and the text.</summary>
    <Fact> Public Sub DimDiameter_AwayFromTheOrigin_BoxStaysThere()
        A.Word("CIRCLE") : A.Typed("20,20") : A.Typed("2")
        A.Word("DIMDIAMETER")
        A.Click(22, 20) : A.Click(23, 21)
        Dim d = Assert.IsType(Of DimentionDiameter)(A.Ents()(1))
        Assert.Equal("4", d.DimText)
        Assert.InRange(d.BOundingBox.X, 17.0, 23.0) : Assert.InRange(d.BOundingBox.Y, 17.0, 23.0)
        Assert.InRange(d.BOundingBox.Width, 0.0, 7.0) : Assert.InRange(d.BOundingBox.Height, 0.0, 7.0)
    End Sub

    <Fact> Public Sub DimAngular_TwoLinesPicked()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("4,0") : A.Enter()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("0,4") : A.Enter()
        A.Word("DIMANGULAR")
        A.Click(2, 0) : A.Click(0, 2) : A.Click(1, 1)
        Dim d = Assert.IsType(Of DimentionAngular)(A.Ents()(2))
        Assert.Equal("90", d.DimText)
        Assert.Contains("90" & ChrW(176), d.TextObj.textStr)
        A.Run(Sub() Assert.All(d.TextObj.textStr, Sub(ch) Assert.True(d.TextObj.TextStyle.AlnoRenFont.Fontlar.Contains("_" & Asc(ch)), ch)))
    End Sub
    ''' <summary>DIMANGULAR on two parallel lines: they have no corner, so the dimension keeps the lines as picked.</summary>
    <Fact> Public Sub DimAngular_TwoParallelLinesPicked_LinesKept()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("4,0") : A.Enter()
        A.Word("LINE") : A.Typed("0,2") : A.Typed("4,2") : A.Enter()
        A.Word("DIMANGULAR")
        A.Click(2, 0) : A.Click(2, 2) : A.Click(5, 1)
        Dim d = Assert.IsType(Of DimentionAngular)(A.Ents()(2))
        Assert.Equal(0, d.FirstLineStrtPt.X, 6) : Assert.Equal(0, d.FirstLineStrtPt.Y, 6)
        Assert.Equal(4, d.FirstLineEndPt.X, 6) : Assert.Equal(0, d.FirstLineEndPt.Y, 6)
        Assert.Equal(0, d.SecondLineStrtPt.X, 6) : Assert.Equal(2, d.SecondLineStrtPt.Y, 6)
        Assert.Equal(4, d.SecondLineEndPt.X, 6) : Assert.Equal(2, d.SecondLineEndPt.Y, 6)
    End Sub
    ''' <summary>HATCH inside a rectangle, then a click on the hatch (on a pattern line through the pick point): its
    ''' edit opens filled with its pattern, angle and scale, and a scale typed there with Enter changes the hatch.</summary>
    <Fact> Public Sub Hatch_PickInsideClosedPolyline_EnterTyped()
        A.Word("RECTANGLE") : A.Click(0, 0) : A.Click(4, 3)
        A.Word("HATCH") : A.Click(2, 1) : A.Typed("")
        Dim h = Assert.IsType(Of Hatch)(A.Ents()(1))
        Assert.Equal(1, h.Regions.Count)
        ' Shown in the Model view (in the draw list), where the rectangle is.
        A.Run(Sub() Assert.Contains(h, CType(AppFixture.CallApp("App.EntityCommands", "Entities"), List(Of Entity))))
        Assert.Equal(0, h.BOundingBox.X, 6) : Assert.Equal(0, h.BOundingBox.Y, 6)
        Assert.Equal(4, h.BOundingBox.Width, 6) : Assert.Equal(3, h.BOundingBox.Height, 6)
        A.Esc() : A.Click(2, 1)
        A.Run(Sub()
                  Dim tabs = DirectCast(A.Main.GetType().GetProperty("Vs2010TabControl1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(A.Main), TabControl)
                  Assert.Equal("TabHatch", tabs.SelectedTab.Name)
                  Dim f = GeometryHelpers.hatcform
                  Assert.Equal({h._PatternName, h.HatchAngle.ToString(), h.HatchScale.ToString()}, {f.ControlHatchPattern().Text, f.ControlFHattchAngle().Text, f.ControlHatcScale().Text})
                  f.ControlHatcScale().Text = "2"
                  GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.ControlHatcScale().ComboBox, {New KeyEventArgs(Keys.Enter)})
              End Sub)
        Assert.Equal(2, h.HatchScale, 6)
    End Sub
    ''' <summary>The hatch tab's Pick button with the angle box emptied: the pick starts as HATCH does, the angle read as
    ''' 0, and a click inside a rectangle makes the hatch.</summary>
    <Fact> Public Sub Hatch_TabPickWithEmptyAngle_PicksTheArea()
        A.Word("RECTANGLE") : A.Click(0, 0) : A.Click(4, 3)
        A.Typed("HATCHEDIT")
        A.Run(Sub()
                  Dim f = GeometryHelpers.hatcform
                  f.ControlFHattchAngle().Text = ""
                  f.ControlHatcScale().Text = "1"
                  DirectCast(GetType(HatchTabForm).GetProperty("ToolHatchButtonPick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(f), ToolStripButton).PerformClick()
              End Sub)
        A.Click(2, 1) : A.Typed("")
        Dim h = Assert.IsType(Of Hatch)(A.Ents()(1))
        Assert.Equal(0, h.HatchAngle, 6)
    End Sub
    ''' <summary>HATCH picked inside a rectangle that a second one overlaps across its right side: the second rectangle is
    ''' no boundary of the hatch (it is not inside the picked one), so nothing right of the picked rectangle is hatched.</summary>
    <Fact> Public Sub Hatch_PickInsideARectangle_AnOverlappingOneIsNoBoundary()
        A.Word("RECTANGLE") : A.Click(0, 0) : A.Click(4, 3)
        A.Word("RECTANGLE") : A.Click(3, 1) : A.Click(6, 2)
        A.Word("HATCH") : A.Click(1, 1) : A.Typed("")
        Dim h = Assert.IsType(Of Hatch)(A.Ents().Last())
        Assert.Equal(1, h.Regions.Count)
        Assert.Equal(0, h.BOundingBox.X, 6) : Assert.Equal(4, h.BOundingBox.Width, 6)
    End Sub
    ''' <summary>HATCHEDIT typed with no hatch picked opens the hatch tab, empty, and leaves the command box clear.</summary>
    <Fact> Public Sub HatchEdit_NoHatchPicked_OpensTheHatchTab()
        A.Typed("HATCHEDIT")
        A.Run(Sub()
                  Dim tabs = DirectCast(A.Main.GetType().GetProperty("Vs2010TabControl1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(A.Main), TabControl)
                  Assert.Equal("TabHatch", tabs.SelectedTab.Name)
                  Assert.Equal("", CType(A.Main.GetType().GetMethod("GetInputTextBox", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(A.Main, Nothing), TextBox).Text)
              End Sub)
    End Sub
End Class
End Namespace
