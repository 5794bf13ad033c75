Imports ObjLib

Namespace App
''' <summary>
''' Selection and grip editing with no command running, through the canvas handlers as the mouse gives them:
''' a click picks, a second click on a grip takes it and the next click puts it there (DrawingMode 15001 → GripMover.ApplyGripEdit);
''' a dragged window selects; the selection's context menu selects similar entities.
''' </summary>
<Collection("App")>
Public Class SelectTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
        ' Grid snap (kept in the saved settings) would move the window's corner.
        A.Run(Sub() D.SNAP = False)
    End Sub

    ''' <summary>An entity in the current layer and style, made by make(layer, colour, line type, weight), added to the drawing.</summary>
    Private Function Add(Of T As Entity)(ByVal make As Func(Of Layers, AciColor, CizgiTipi, LineWeight, T)) As T
        Dim r As T = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  r = make(p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(r)
              End Sub)
        Return r
    End Function

    Private Function NewLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Line
        Return Add(Function(l, c, t, w) New Line(New Vector(x1, y1, 0), New Vector(x2, y2, 0), 1, Class1.GetGlID, l, c, t, w))
    End Function

    Private Function Selected() As List(Of Entity)
        Dim r As New List(Of Entity)
        A.Run(Sub() r.AddRange(D.activePage.SecilenCizgiler.Cast(Of IntPtr)().Select(Function(h) CType(Runtime.InteropServices.GCHandle.FromIntPtr(h).Target, Entity))))
        Return r
    End Function

    ''' <summary>Click the entity at (x1, y1) to select it, click its grip at (x2, y2), click the new place (x3, y3).</summary>
    Private Sub GripEdit(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double)
        A.Click(x1, y1)
        A.Click(x2, y2)
        Assert.Equal(15001, D.DrawingMode)
        A.Click(x3, y3)
        Assert.Equal(0, D.DrawingMode)
    End Sub

    ''' <summary>A click picks the line (its grips appear); a click on the end grip and one on a new point move that end
    ''' there. A click on a selected line away from its grips takes it out of the selection.</summary>
    <Fact> Public Sub Grip_LineEnd_MovesToTheClickedPoint()
        Dim ln = NewLine(0, 0, 10, 0)
        A.Click(2, 0)
        Assert.Same(ln, Assert.Single(Selected()))
        Assert.Equal(3, D.SecimGrips.Count)
        A.Click(2, 0)
        Assert.Empty(Selected())
        A.Esc()
        GripEdit(2, 0, 10, 0, 12, 3)
        Assert.Equal(0, ln.StartPt.X, 9) : Assert.Equal(0, ln.StartPt.Y, 9)
        Assert.Equal(12, ln.EndPt.X, 9) : Assert.Equal(3, ln.EndPt.Y, 9)
    End Sub

    ''' <summary>A circle's quadrant grip sets its radius; the centre stays.</summary>
    <Fact> Public Sub Grip_CircleQuadrant_SetsTheRadius()
        Dim ci = Add(Function(l, c, t, w) New Circle(1, Class1.GetGlID, New Vector(0, 0, 0), 5, l, c, t, w))
        GripEdit(0, -5, 5, 0, 8, 0)
        Assert.Equal(8, ci._radius, 5) : Assert.Equal(0, ci.Center.X, 9)
    End Sub

    ''' <summary>A polyline's vertex grip moves that vertex only.</summary>
    <Fact> Public Sub Grip_PolylineVertex_MovesTheVertex()
        Dim pl = Add(Function(l, c, t, w)
                         Dim v(2) As PolylineVertex
                         v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(4, 0, 0) : v(2).Location = New Vector(4, 4, 0)
                         Return New PolyLineObj(3, Class1.GetGlID, v, False, l, c, False, t, w)
                     End Function)
        GripEdit(1, 0, 4, 0, 6, -2)
        Assert.Equal(New Vector(0, 0, 0), pl.Points(0).Location)
        Assert.Equal(6, pl.Points(1).Location.X, 9) : Assert.Equal(-2, pl.Points(1).Location.Y, 9)
        Assert.Equal(New Vector(4, 4, 0), pl.Points(2).Location)
    End Sub

    ''' <summary>Two vertex grips of a picked polyline taken, then Remove Vertex: both vertices go, the others stay.</summary>
    <Fact> Public Sub Grip_TwoPolylineVertices_RemoveVertex()
        Dim pl = Add(Function(l, c, t, w)
                         Dim v(4) As PolylineVertex
                         For i As Integer = 0 To 4
                             v(i).Location = New Vector(2 * i, 2 * (i Mod 2), 0)
                         Next
                         Return New PolyLineObj(3, Class1.GetGlID, v, False, l, c, False, t, w)
                     End Function)
        A.Click(1, 1)
        Assert.Same(pl, Assert.Single(Selected()))
        A.Run(Sub()
                  D.SelectedGlListNo.Clear() : D.SelectedGlListNo.Add(1) : D.SelectedGlListNo.Add(3)
                  A.Main.RemoveVertexToolStripMenuItem.PerformClick()
              End Sub)
        Assert.Equal({0.0, 4, 8}, pl.Points.Select(Function(v) v.Location.X))
        Assert.Equal({0.0, 0, 0}, pl.Points.Select(Function(v) v.Location.Y))
    End Sub

    ''' <summary>A window dragged left to right selects only what lies wholly inside; dragged right to left (crossing) it
    ''' also selects what it touches. The GL attributes the pick render pushes are popped again.</summary>
    <Fact> Public Sub Window_Inside_Crossing_Touched()
        Dim a1 = NewLine(0, 0, 4, 0), b1 = NewLine(3, 1, 9, 1)
        Dim depth = Function() As Integer
                        Dim v(0) As Integer
                        A.Run(Sub()
                                  D.ActiveGlControl.MakeCurrent()
                                  Tao.OpenGl.Gl.glGetIntegerv(&HBB0, v) ' GL_ATTRIB_STACK_DEPTH
                              End Sub)
                        Return v(0)
                    End Function
        Dim d0 As Integer = depth()
        A.Drag(-1, 2, 6, -2)
        Assert.Same(a1, Assert.Single(Selected()))
        A.Esc()
        Assert.Empty(Selected())
        A.Drag(6, -2, 3, 2)
        Assert.Equal({a1, b1}.ToList(), Selected().OrderBy(Function(e) If(e Is a1, 0, 1)).ToList())
        Assert.Equal(d0, depth())
    End Sub

    ''' <summary>The selection's context menu: Select Similar adds the other lines of the layer, not the circle.</summary>
    <Fact> Public Sub SelectSimilar_ContextMenu_AddsTheOtherLines()
        Dim l1 = NewLine(0, 0, 4, 0), l2 = NewLine(0, 3, 4, 3)
        Dim ci = Add(Function(l, c, t, w) New Circle(1, Class1.GetGlID, New Vector(10, 0, 0), 1, l, c, t, w))
        A.Click(2, 0)
        A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseClick", D.ActiveGlControl, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        A.Run(Sub()
                  Dim r = CType(A.Main.GetType().GetProperty("SelectSimilarToolStripMenuItem", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem)
                  Assert.True(r.Owner.Visible)
                  r.Owner.GetType().GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(r.Owner, {New ToolStripItemClickedEventArgs(r)})
                  r.Owner.Hide()
              End Sub)
        Dim s = Selected()
        Assert.Equal(2, s.Count) : Assert.Contains(l2, s) : Assert.DoesNotContain(ci, s)
    End Sub
End Class
End Namespace
