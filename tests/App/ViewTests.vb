Imports ObjLib

Namespace App
''' <summary>View, drafting aids and command line jobs, each through the handler a user reaches.</summary>
<Collection("App")>
Public Class ViewTests
    Private ReadOnly A As AppFixture

    Public Sub New(ByVal f As AppFixture)
        A = f
        A.NewDrawing()
        A.Esc()
    End Sub

    Private Function InView(ByVal x As Double, ByVal y As Double) As Boolean
        Dim p As Point = A.Pixel(x, y), s As Size
        A.Run(Sub() s = A.Doc.ActiveGlControl.ClientSize)
        Return p.X >= 0 AndAlso p.Y >= 0 AndAlso p.X <= s.Width AndAlso p.Y <= s.Height
    End Function

    Private Sub Mouse(ByVal handler As String, ByVal b As MouseButtons, ByVal p As Point)
        A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", handler, A.Doc.ActiveGlControl, New MouseEventArgs(b, If(b = MouseButtons.None, 0, 1), p.X, p.Y, 0)))
    End Sub

    ''' <summary>A click as the mouse gives it (no exact point): moved there twice (hover, then settle), pressed, released.</summary>
    Private Sub MouseClick(ByVal p As Point)
        Mouse("OnMouseMove", MouseButtons.None, p) : Mouse("OnMouseMove", MouseButtons.None, p)
        Mouse("OnMouseDown", MouseButtons.Left, p) : Mouse("OnMouseUp", MouseButtons.Left, p) : Mouse("OnMouseClick", MouseButtons.Left, p)
    End Sub

    Private Sub Key(ByVal k As Keys)
        A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnKeyDown", A.Doc.ActiveGlControl, New KeyEventArgs(k)))
    End Sub

    ''' <summary>A Friend item of the main window (menu item, status button).</summary>
    Private Function Item(ByVal name As String) As ToolStripItem
        Return CType(A.Main.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(A.Main), ToolStripItem)
    End Function

    ''' <summary>A right click in the view with no command (the context menu opens), then a click on one of its entries.</summary>
    Private Sub ContextMenuClick(ByVal name As String)
        Mouse("OnMouseClick", MouseButtons.Right, A.Pixel(0, 0))
        A.Run(Sub()
                  Dim r As ToolStripItem = Item(name)
                  Assert.True(r.Owner.Visible AndAlso r.Visible)
                  ' Under Mono a mouse click on an entry raises the menu's ItemClicked (PerformClick does not).
                  r.Owner.GetType().GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(r.Owner, {New ToolStripItemClickedEventArgs(r)})
                  r.Owner.Hide()
              End Sub)
    End Sub

    Private Function Scale() As Double
        Dim s As Double
        A.Run(Sub() s = A.Doc.activePage.activeViewPort.ScaleFactor.X)
        Return s
    End Function

    ''' <summary>ZOOMEXTENTS typed brings far lines into view, the whole drawing (higher than the view's shape) fitting it,
    ''' and leaves the command line empty; the context menu's Zoom Previous restores the view before it;
    ''' the wheel back zooms in and forward out, about the cursor (the point under it stays); a zoom window (the navigator's, the context
    ''' menu's) fills the view.</summary>
    <Fact> Public Sub Zoom_Extents_Previous_Wheel()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("5000,1000") : A.Typed("6000,-4000") : A.Enter()
        Dim before As Double = Scale()
        Assert.False(InView(5000, 1000))
        A.Typed("ZOOMEXTENTS")
        Assert.True(InView(5000, 1000)) : Assert.True(InView(0, 0)) : Assert.True(InView(6000, -4000))
        A.Run(Sub() Assert.Equal("", CType(A.Main.GetType().GetMethod("GetInputTextBox", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(A.Main, Nothing), TextBox).Text))
        ContextMenuClick("zoomPreviousToolStripMenuItem")
        Assert.Equal(before, Scale(), 6)
        ' The navigator's Zoom Extents fits the drawing; its Undo Zoom (tooltip Zoom Previous) restores the view before it.
        Dim navButton = Function(name As String) As ToolStripButton
                            Dim nav As Form = Application.OpenForms.OfType(Of AlnoRen.NavigateForm)().First()
                            Return CType(nav.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(nav), ToolStripButton)
                        End Function
        A.Run(Sub() navButton("ToolStripZoomExt").PerformClick())
        Assert.True(InView(5000, 1000)) : Assert.True(InView(0, 0)) : Assert.True(InView(6000, -4000))
        A.Run(Sub() navButton("ToolStripZoomUndo").PerformClick())
        Assert.Equal(before, Scale(), 6)
        For Each delta As Integer In {120, -120}
            Dim p As Point = A.Pixel(10, 10), s0 As Double = Scale()
            A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, delta)))
            Assert.True(If(delta < 0, Scale() > s0, Scale() < s0))
            Dim q As Point = A.Pixel(10, 10)
            Assert.InRange(q.X, p.X - 1, p.X + 1) : Assert.InRange(q.Y, p.Y - 1, p.Y + 1)
        Next
        ' The navigator's Zoom Window (its buttons, created disabled, are enabled with the drawing), then a window dragged
        ' from (0,0) to (40,20): it fills the view.
        A.Run(Sub()
                  Dim nav As Form = Application.OpenForms.OfType(Of AlnoRen.NavigateForm)().First()
                  Assert.Equal({True, True, True, True}, nav.Controls.OfType(Of ToolStrip)().Single().Items.OfType(Of ToolStripButton)().Select(Function(b) b.Enabled))
                  CType(nav.GetType().GetProperty("ToolStripZoomWin", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(nav), ToolStripButton).PerformClick()
              End Sub)
        Dim s1 As Double = Scale()
        A.Drag(0, 0, 40, 20)
        Assert.True(InView(0, 0)) : Assert.True(InView(40, 20)) : Assert.False(InView(-40, 0))
        ' The context menu's Zoom Window, then a window a fifth as large: the view zooms in to it.
        Mouse("OnMouseClick", MouseButtons.Right, A.Pixel(0, 0))
        A.Run(Sub()
                  Item("zoomWindowToolStripMenuItem").PerformClick()
                  Item("zoomWindowToolStripMenuItem").Owner.Hide()
              End Sub)
        A.Drag(0, 0, 8, 4)
        Assert.True(InView(8, 4)) : Assert.False(InView(20, 10))
    End Sub

    ''' <summary>ZoomHelper.ZoomToLayer with a layer's name fits that layer's lines, not another layer's far line.</summary>
    <Fact> Public Sub ZoomToLayer_Named_FitsThatLayerOnly()
        A.Lines(0, 0, 10, 10)
        A.Run(Sub()
                  Dim p = A.Doc.activePage
                  Dim k As New Layers("Far", New AciColor(7), False, False, True, p.ActiveLineType, LineWeight.Default, True)
                  k.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(Runtime.InteropServices.GCHandle.Alloc(k)) : k.Owner = p.id
                  p.LayerCollection.Add(k.Name, k)
                  A.Doc.CizimNesnesiEkleGonder(New Line(New Vector(5000, 5000, 0), New Vector(5010, 5000, 0), 1, Class1.GetGlID, k, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight))
                  AppFixture.CallApp("App.ZoomHelper", "ZoomToLayer", p.ActiveLayerIndex.Name)
              End Sub)
        Assert.True(InView(0, 0)) : Assert.True(InView(10, 10)) : Assert.False(InView(5000, 5000))
    End Sub

    ''' <summary>A middle-button drag moves the view with the mouse; a click afterwards picks a line with no command,
    ''' and still gives a point to LINE.</summary>
    <Fact> Public Sub Pan_MiddleDrag_ThenClicksWork()
        Dim ln As Line = A.Lines(10, 5, 20, 5)(0)
        Dim p1 As Point = A.Pixel(0, 0), p2 As New Point(p1.X + 40, p1.Y + 30)
        Mouse("OnMouseDown", MouseButtons.Middle, p1)
        Mouse("OnMouseMove", MouseButtons.Middle, p2)
        Mouse("OnMouseUp", MouseButtons.Middle, p2)
        Dim q As Point = A.Pixel(0, 0)
        Assert.InRange(q.X, p2.X - 1, p2.X + 1) : Assert.InRange(q.Y, p2.Y - 1, p2.Y + 1)
        A.Click(15, 5)
        Assert.True(ln.Selected)
        A.Esc()
        A.Word("LINE") : A.Click(1, 1) : A.Click(3, 1) : A.Enter()
        Assert.Equal(2, A.Ents().OfType(Of Line)().Count())
    End Sub

    ''' <summary>F8 and the status-strip ORTHO button flip ORTHO; with it on a LINE's second click goes horizontal.
    ''' F3, F9, F10 flip OSNAP, SNAP, POLAR.</summary>
    <Fact> Public Sub Toggles_FKeys_StatusButton_Ortho()
        Dim d = A.Doc, o As Boolean = d.OSNAP, sn As Boolean = d.SNAP, po As Boolean = d.POLAR
        Key(Keys.F3) : Key(Keys.F9) : Key(Keys.F10)
        Assert.Equal(Not o, d.OSNAP) : Assert.Equal(Not sn, d.SNAP) : Assert.Equal(Not po, d.POLAR)
        Key(Keys.F3) : Key(Keys.F9) : Key(Keys.F10)
        Dim orth As Boolean = d.ORTHO
        Key(Keys.F8) : Assert.Equal(Not orth, d.ORTHO)
        A.Run(Sub() Item("ToolORTHO").PerformClick()) : Assert.Equal(orth, d.ORTHO)
        If Not d.ORTHO Then Key(Keys.F8)
        Try
            A.Word("LINE") : A.Click(1, 1) : MouseClick(A.Pixel(6, 2)) : A.Enter()
        Finally
            Key(Keys.F8)
        End Try
        Dim ln = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
        Assert.InRange(ln.EndPt.X, 5.5, 6.5) : Assert.Equal(1, ln.EndPt.Y, 9)
    End Sub

    ''' <summary>A right click on the coordinates opens their style menu: Relative shows distance and angle, Absolute x, y, z,
    ''' Off leaves the text as it was while the mouse moves.</summary>
    <Fact> Public Sub Coordinates_StyleMenu_RelativeAbsoluteOff()
        Dim label As ToolStripItem = Item("ToolStripKoordinat"), text As String = Nothing
        Dim menu As ContextMenuStrip = Item("CoordinateOff").Owner
        Dim choose = Sub(name As String)
                         A.Run(Sub()
                                   label.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(label, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
                                   Assert.True(menu.Visible)
                                   Item(name).PerformClick()
                                   menu.Hide()
                               End Sub)
                     End Sub
        Dim moveTo = Sub(x As Double, y As Double)
                         Dim p As Point = A.Pixel(x, y)
                         A.Run(Sub()
                                   AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseMove", A.Doc.ActiveGlControl, New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0))
                                   text = label.Text
                               End Sub)
                     End Sub
        choose("CoordinateRelative") : moveTo(3, 4)
        Assert.Matches("^[-0-9.]+<[-0-9.]+$", text)
        choose("CoordinateAbsolute") : moveTo(3, 4)
        Assert.DoesNotContain("<", text) : Assert.Equal(3, text.Split({", "}, StringSplitOptions.RemoveEmptyEntries).Length)
        ' (The real pointer's moves also write the text while the display is on.)
        Dim shown As String = Nothing
        choose("CoordinateOff")
        A.Run(Sub() shown = label.Text)
        moveTo(6, 1)
        Assert.Equal(shown, text)
        choose("CoordinateOff") : moveTo(6, 1)
        Assert.NotEqual(shown, text)
    End Sub

    ''' <summary>OSNAP on with End point: the mouse moved near a line's end and clicked gives that end exactly; with
    ''' Intersection, near the crossing of two lines it gives the crossing.</summary>
    <Fact> Public Sub Osnap_ClickNearEnd_GivesEnd()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("10,0") : A.Enter()
        A.Run(Sub()
                  A.Doc.OSNAP = True
                  A.Doc.OSNAP_MODES.Endpoint = True
              End Sub)
        A.Word("LINE")
        Dim p As Point = A.Pixel(10, 0) : p.Offset(2, -2)
        MouseClick(p)
        A.Typed("20,5") : A.Enter()
        Dim ln = A.Ents().OfType(Of Line)().Single(Function(l) l.EndPt.X = 20)
        Assert.Equal(10, ln.StartPt.X, 9) : Assert.Equal(0, ln.StartPt.Y, 9)
        A.Word("LINE") : A.Typed("-100,20") : A.Typed("100,20") : A.Enter()
        A.Word("LINE") : A.Typed("30,-100") : A.Typed("30,100") : A.Enter()
        A.Run(Sub()
                  A.Doc.OSNAP_MODES.Intersection = True
                  A.Doc.SNAP = False
              End Sub)
        A.Word("LINE")
        p = A.Pixel(30, 20) : p.Offset(2, -2)
        MouseClick(p)
        A.Typed("-20,5") : A.Enter()
        ln = A.Ents().OfType(Of Line)().Single(Function(l) l.EndPt.X = -20)
        Assert.Equal(30, ln.StartPt.X, 9) : Assert.Equal(20, ln.StartPt.Y, 9)
    End Sub

    ''' <summary>OSNAP with Midpoint only: a click near the last vertex of an open polyline gives the point clicked (no
    ''' segment runs on from that vertex, so it is no midpoint).</summary>
    <Fact> Public Sub Osnap_Midpoint_OpenPolylineEnd_NoSnap()
        A.Run(Sub()
                  Dim v(2) As PolylineVertex
                  v(0).Location = New Vector(0, 0, 0) : v(1).Location = New Vector(10, 0, 0) : v(2).Location = New Vector(10, 10, 0)
                  Dim p = A.Doc.activePage
                  A.Doc.CizimNesnesiEkleGonder(New PolyLineObj(3, Class1.GetGlID, v, False, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight))
                  A.Doc.OSNAP = True : A.Doc.OSNAP_MODES = New ObjSnaps With {.Midpoint = True} : A.Doc.SNAP = False
              End Sub)
        A.Word("LINE")
        Dim q As Point = A.Pixel(10, 10) : q.Offset(2, -2)
        MouseClick(q)
        A.Typed("20,5") : A.Enter()
        Dim ln = A.Ents().OfType(Of Line)().Single()
        Assert.NotEqual(New Vector(10, 10, 0), ln.StartPt)
        Assert.InRange(ln.StartPt.X, 10, 11) : Assert.InRange(ln.StartPt.Y, 10, 11)
    End Sub

    ''' <summary>OSNAP with Tangent only: before LINE has its first point, a click near a circle gives the point clicked, not
    ''' a tangent point from the origin.</summary>
    <Fact> Public Sub Osnap_Tangent_NoPointYet_NoSnap()
        A.Run(Sub()
                  Dim p = A.Doc.activePage
                  A.Doc.CizimNesnesiEkleGonder(New Circle(1, Class1.GetGlID, New Vector(10, 0, 0), 5, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight))
                  A.Doc.OSNAP = True : A.Doc.OSNAP_MODES = New ObjSnaps With {.Tangent = True} : A.Doc.SNAP = False
              End Sub)
        A.Word("LINE")
        Dim q As Point = A.Pixel(7.5, Math.Sqrt(18.75)) : q.Offset(2, -2)
        MouseClick(q)
        A.Typed("20,5") : A.Enter()
        Dim ln = A.Ents().OfType(Of Line)().Single()
        Assert.InRange((ln.StartPt - New Vector(7.5, Math.Sqrt(18.75), 0)).Lenght, 0.1, 1)
    End Sub

    ''' <summary>Both object snaps off and no grip list (as closing a drawing leaves it): the mouse moves over the view
    ''' without an error.</summary>
    <Fact> Public Sub Osnap_BothOff_NoGripList_MouseMoves()
        A.Run(Sub()
                  A.Doc.OSNAP = False : A.Doc.OSNAP_GECICI = False : A.Doc.SecimGrips = Nothing
              End Sub)
        Try
            Mouse("OnMouseMove", MouseButtons.None, A.Pixel(1, 1))
        Finally
            A.Run(Sub() A.Doc.SecimGrips = New ArrayList)
        End Try
    End Sub

    ''' <summary>A right click with no command offers to repeat the last one (LINE runs again); the history window
    ''' lists the command and opens on the screen, from Command line > Command History and from the "..." button at the
    ''' command line's left (the control on top under the button's middle gets the click).</summary>
    <Fact> Public Sub CommandLine_RepeatLast_History()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("1,1") : A.Enter()
        Assert.Equal(0, A.Doc.DrawingMode)
        ContextMenuClick("repeatToolStripMenuItem")
        Assert.Equal(1, A.Doc.DrawingMode)
        A.Typed("2,2") : A.Typed("3,2") : A.Enter()
        Assert.Equal(2, A.Ents().OfType(Of Line)().Count())
        For Each fromButton As Boolean In {False, True}
            Dim txt As String = Nothing, onScreen As Boolean
            A.Run(Sub()
                      If fromButton Then
                          Dim b = CType(A.Main.GetType().GetProperty("Button1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(A.Main), Button)
                          Dim pt As Point = b.PointToScreen(New Point(b.Width \ 2, b.Height \ 2)), hit As Control = A.Main
                          Do While hit.GetChildAtPoint(hit.PointToClient(pt)) IsNot Nothing : hit = hit.GetChildAtPoint(hit.PointToClient(pt)) : Loop
                          Assert.Same(b, hit) : b.PerformClick()
                      Else
                          Item("CommandHistoryToolStripMenuItem").PerformClick()
                      End If
                      Dim f As Form = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Text = "Command History")
                      txt = f.Controls.OfType(Of TextBox)().Single().Text
                      onScreen = Screen.PrimaryScreen.Bounds.Contains(f.Bounds)
                      f.Close()
                  End Sub)
            Assert.Contains("LINE", txt, StringComparison.OrdinalIgnoreCase)
            Assert.True(onScreen)
        Next
    End Sub

    ''' <summary>Closing a changed drawing asks to save; No closes it without saving.</summary>
    <Fact> Public Sub Close_ChangedDrawing_AsksToSave_No()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("1,1") : A.Enter()
        Dim d = A.Doc, asked As String = Nothing
        A.Run(Sub()
                  Dim t As New Timer With {.Interval = 200}
                  AddHandler t.Tick, Sub()
                                         Dim m As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                         If m Is Nothing Then Exit Sub
                                         t.Stop()
                                         asked = m.Text
                                         m.DialogResult = DialogResult.No
                                     End Sub
                  t.Start()
                  d.Close()
                  t.Dispose()
              End Sub)
        Assert.NotNull(asked)
        Assert.True(d.IsDisposed)
    End Sub

    ''' <summary>A middle-button drag as the GL control raises it (its MouseDown, then MouseMove): the pan starts at the
    ''' press, so the drawing point under it follows the mouse.</summary>
    <Fact> Public Sub Pan_MiddleDragOnTheControl_FollowsTheMouse()
        Dim p1 As Point = A.Pixel(0, 0), p2 As New Point(p1.X + 40, p1.Y + 30)
        A.Run(Sub()
                  Dim c As Control = A.Doc.ActiveGlControl
                  For Each ev In {Tuple.Create("OnMouseDown", p1), Tuple.Create("OnMouseMove", p2), Tuple.Create("OnMouseUp", p2)}
                      GetType(Control).GetMethod(ev.Item1, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(MouseButtons.Middle, 1, ev.Item2.X, ev.Item2.Y, 0)})
                  Next
              End Sub)
        Dim q As Point = A.Pixel(0, 0)
        Assert.InRange(q.X, p2.X - 1, p2.X + 1) : Assert.InRange(q.Y, p2.Y - 1, p2.Y + 1)
    End Sub
End Class
End Namespace
