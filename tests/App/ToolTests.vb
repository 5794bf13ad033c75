Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ObjLib

Namespace App
''' <summary>
''' Undo/redo from the quick access buttons, the layer tools from their words and buttons, the list and measure words and the
''' properties colour and layer drop-downs, each as a user reaches it; then the drawing, its layers or the command
''' history is checked.
''' </summary>
<Collection("App")>
Public Class ToolTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    ''' <summary>A line from x1,y1 to x2,y2 on the named layer (made when missing), added as the caller API adds it.</summary>
    Private Function LineOn(ByVal layer As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Line
        Dim l As Line = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  If Not p.LayerCollection.ContainsKey(layer) Then
                      Dim k As New Layers(layer, New AciColor(7), False, False, True, p.ActiveLineType, LineWeight.Default, True)
                      k.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(k)) : k.Owner = p.id
                      p.LayerCollection.Add(layer, k)
                  End If
                  l = New Line(New Vector(x1, y1, 0), New Vector(x2, y2, 0), 1, Class1.GetGlID, p.LayerCollection(layer), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(l)
              End Sub)
        Return l
    End Function

    Private Function Layer(ByVal name As String) As Layers
        Return D.activePage.LayerCollection(name)
    End Function

    ''' <summary>A click on the quick access toolbar's button (it acts only while enabled).</summary>
    Private Sub Button(ByVal name As String)
        A.Run(Sub()
                  Dim q = Application.OpenForms.OfType(Of AlnoRen.quickaccessform)().First()
                  CType(q.GetType().GetField("_" & name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(q), ToolStripButton).PerformClick()
              End Sub)
    End Sub

    ''' <summary>The command history's lines added since the count n.</summary>
    Private Function HistoryFrom(ByVal n As Integer) As String
        Dim r As String = ""
        A.Run(Sub()
                  For i As Integer = n + 1 To D.KomutCollection.Count
                      r &= CStr(D.KomutCollection(i)) & vbLf
                  Next
              End Sub)
        Return r
    End Function

    Private Shared Sub At(ByVal l As Line, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Assert.Equal({x1, y1, x2, y2}, {Math.Round(l.StartPt.X, 6), Math.Round(l.StartPt.Y, 6), Math.Round(l.EndPt.X, 6), Math.Round(l.EndPt.Y, 6)})
    End Sub

    <Fact> Public Sub Undo_Line_RemovesIt_RedoBringsItBack()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("2,0") : A.Enter()
        Assert.Single(A.Ents())
        Button("BtnUndo")
        Assert.Empty(A.Ents())
        Button("BtnRedo")
        At(Assert.IsType(Of Line)(Assert.Single(A.Ents())), 0, 0, 2, 0)
    End Sub

    <Fact> Public Sub Undo_Move_PutsItBack_RedoMovesAgain()
        Dim l = LineOn("0", 0, 0, 2, 0)
        A.SelectEnts(l)
        A.Word("MOVE") : A.Click(0, 0) : A.Typed("5,5")
        At(l, 5, 5, 7, 5)
        Button("BtnUndo")
        At(l, 0, 0, 2, 0)
        Button("BtnRedo")
        At(l, 5, 5, 7, 5)
    End Sub

    <Fact> Public Sub Undo_Erase_RestoresIt_RedoErasesAgain()
        Dim l = LineOn("0", 0, 0, 2, 0)
        A.SelectEnts(l)
        A.Word("ERASE")
        Assert.Empty(A.Ents())
        Button("BtnUndo")
        Assert.Same(l, Assert.Single(A.Ents()))
        Button("BtnRedo")
        Assert.Empty(A.Ents())
    End Sub

    ''' <summary>A quarter arc about (0,0) of radius 5 whose start (5,0) a grip move (STRETCH) took to (6,1): the entry
    ''' GripMover.MoveSelectedGrips records for it (grip 1, the start), then undo puts the start back at (5,0).</summary>
    <Fact> Public Sub Undo_ArcStartGripMove_PutsTheStartBack()
        Dim a1 As Arc = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  Dim c As New Vector(0, 0, 0), r As Single
                  Class1.FindCircle_3Point(New Vector(6, 1, 0), New Vector(5 * Math.Cos(Math.PI / 4), 5 * Math.Sin(Math.PI / 4), 0), New Vector(0, 5, 0), c, r)
                  a1 = New Arc(44, Class1.GetGlID, c, r, Math.Atan2(1 - c.Y, 6 - c.X), Math.Atan2(5 - c.Y, -c.X), p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(a1)
                  D.UndoClass.SiraNo += 1
                  D.UndoClass.Ekle(a1, 1, New Vector(1, 1, 0), UndoRedoEvent.GripMove, D.UndoClass.SiraNo)
              End Sub)
        Button("BtnUndo")
        Assert.Equal(5, a1.Center.X + a1._Radius * Math.Cos(a1._StartAngle), 4) : Assert.Equal(0, a1.Center.Y + a1._Radius * Math.Sin(a1._StartAngle), 4)
        Assert.Equal(0, a1.Center.X + a1._Radius * Math.Cos(a1._EndAngle), 4) : Assert.Equal(5, a1.Center.Y + a1._Radius * Math.Sin(a1._EndAngle), 4)
    End Sub

    ''' <summary>An arc picked, then a leader whose first point is the arc's start (5,0): a click there takes both grips and a
    ''' click at (6,1) puts both there (the arc's grip, edited first, does not stop the leader's).</summary>
    <Fact> Public Sub Grip_ArcStartAndLeaderPoint_BothMove()
        Dim a1 As Arc = Nothing, ld As Leader = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  Dim v(1) As PolylineVertex
                  v(0).Location = New Vector(5, 0, 0) : v(1).Location = New Vector(9, -4, 0)
                  a1 = New Arc(44, Class1.GetGlID, New Vector(0, 0, 0), 5, 0, Math.PI / 2, p.LayerCollection("0"), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  ld = New Leader(18, Class1.GetGlID, v, "", p.LayerCollection("0"), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(a1) : D.CizimNesnesiEkleGonder(ld)
                  D.SNAP = False
              End Sub)
        A.Click(0, 5) : A.Click(7, -2) : A.Click(5, 0) : A.Click(6, 1)
        Assert.Equal(6, a1.Center.X + a1._Radius * Math.Cos(a1._StartAngle), 4) : Assert.Equal(1, a1.Center.Y + a1._Radius * Math.Sin(a1._StartAngle), 4)
        Assert.Equal(6, ld.points(0).Location.X, 4) : Assert.Equal(1, ld.points(0).Location.Y, 4)
    End Sub

    ''' <summary>A point picked, then a line ending at it (10,0): a click there takes both grips and a click at (12,3) still
    ''' puts the line's end there when the point's grip edit fails.</summary>
    <Fact> Public Sub Grip_PointAndLineEnd_LineEndMoves()
        A.Run(Sub()
                  Dim p = D.activePage
                  D.CizimNesnesiEkleGonder(New PointEnt(New Vector(10, 0, 0), 2, Class1.GetGlID, p.LayerCollection("0"), p.ActiveColorIndex, 0))
                  D.SNAP = False
              End Sub)
        Dim l = LineOn("0", 0, 0, 10, 0)
        A.Click(10, 0) : A.Click(5, 0) : A.Click(10, 0) : A.Click(12, 3)
        At(l, 0, 0, 12, 3)
    End Sub

    <Fact> Public Sub LayerOff_SelectionsLayerHidden_LayerOnShowsAll()
        A.SelectEnts(LineOn("B", 0, 0, 2, 0))
        A.Word("LAYOFF")
        Assert.False(Layer("B").IsVisible) : Assert.True(Layer("0").IsVisible)
        A.Word("LAYON")
        Assert.True(Layer("B").IsVisible)
    End Sub

    <Fact> Public Sub LayerLock_SelectionsLayer_UnlockByPick()
        Dim l = LineOn("B", 0, 0, 2, 0)
        A.SelectEnts(l)
        A.Word("LAYLCK")
        Assert.True(Layer("B").IsLocked)
        A.Word("LAYULK") : A.Click(1, 0)
        Assert.False(Layer("B").IsLocked)
    End Sub

    ''' <summary>Lock and Freeze with a selection are taken by the layer commands' handler (1), not left as unknown (0).</summary>
    <Fact> Public Sub LayerLockAndFreeze_Selection_TakenByTheLayerHandler()
        For Each w In {"LAYLCK", "LAYFRZ"}
            A.SelectEnts(LineOn("B", 0, 0, 2, 0))
            A.Run(Sub() Assert.Equal(1, CInt(AppFixture.CallApp("App.CadCommandHelper", "RunCommand", w))))
        Next
        Assert.True(Layer("B").IsLocked) : Assert.True(Layer("B").isFrozen)
    End Sub

    ''' <summary>The Layers panel's Freeze, Thaw All and Delete buttons (Delete answered Yes): the selection's layer frozen,
    ''' thawed, then emptied (the line picked again, with its grips) and the view repainted.</summary>
    <Fact> Public Sub LayerFreeze_SelectionsLayer_ThawAll_Delete()
        Dim press = Sub(name As String)
                        A.Run(Sub()
                                  Dim strip As ToolStrip = CType(A.Main.GetType().GetProperty("ToolStripLayer", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStrip)
                                  Dim b As ToolStripItem = strip.Items(name)
                                  Files.Answer(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(strip, {New ToolStripItemClickedEventArgs(b)}),
                                               Sub(f) f.DialogResult = DialogResult.Yes)
                              End Sub)
                    End Sub
        A.SelectEnts(LineOn("B", 0, 0, 2, 0))
        press("ToolLayerFreeze")
        Assert.True(Layer("B").isFrozen)
        press("ToolLayerThawAll")
        Assert.False(Layer("B").isFrozen)
        A.Click(1, 0)
        press("ToolLayerDelete")
        Assert.Empty(Layer("B").CollectionEntities)
    End Sub

    ''' <summary>Isolating the picked line's layer turns the other layers off; un-isolating turns them on again.</summary>
    <Fact> Public Sub LayerIsolate_PickedLayerAlone_UnisolateRestores()
        LineOn("0", 0, 3, 2, 3) : LineOn("B", 0, 0, 2, 0)
        A.Word("LAYISO") : A.Click(1, 0) : A.Enter()
        Assert.True(Layer("B").IsVisible) : Assert.False(Layer("0").IsVisible AndAlso Not Layer("0").IsLocked)
        A.Word("LAYUNISO")
        Assert.True(Layer("0").IsVisible AndAlso Not Layer("0").IsLocked)
    End Sub

    <Fact> Public Sub LayerMakeCurrent_PickedLinesLayer()
        LineOn("B", 0, 0, 2, 0)
        A.Word("LAYMCUR") : A.Click(1, 0)
        Assert.Equal("B", D.activePage.ActiveLayerIndex.Name)
    End Sub

    ''' <summary>Objects picked, Enter, then a line on the target layer picked: the objects move to that layer.</summary>
    <Fact> Public Sub LayerMoveTo_PickedObjectsGoToThePickedLinesLayer()
        Dim l = LineOn("0", 0, 0, 2, 0)
        LineOn("B", 0, 3, 2, 3)
        A.Word("LAYMCH") : A.Click(1, 0) : A.Enter() : A.Click(1, 3)
        Assert.Equal("B", l._Layer.Name)
        Assert.Contains(l.Handle, Layer("B").CollectionEntities.Cast(Of IntPtr)())
    End Sub

    ''' <summary>The data of the selected arc (layer, centre, radius, angles) and line go to the command history.</summary>
    <Fact> Public Sub List_SelectedArcAndLine_DataInTheHistory()
        Dim ar As Arc = Nothing, ln As Line = Nothing
        A.Run(Sub()
                  Dim p = D.activePage
                  ar = New Arc(44, Class1.GetGlID, New Vector(1, 2, 0), 7, 0, Math.PI / 2, p.LayerCollection("0"), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  ln = New Line(New Vector(0, 0, 0), New Vector(3, 4, 0), 1, Class1.GetGlID, p.LayerCollection("0"), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  D.CizimNesnesiEkleGonder(ar) : D.CizimNesnesiEkleGonder(ln)
              End Sub)
        A.SelectEnts(ar, ln)
        Dim n As Integer = D.KomutCollection.Count
        A.Word("LIST")
        Dim h = HistoryFrom(n)
        Assert.Contains("X=1 Y=2", h) : Assert.Contains(": 7" & vbTab, h) : Assert.Contains(": 90" & vbTab, h)
        Assert.Contains("Lenght: 5", h)
    End Sub

    <Fact> Public Sub Dist_TwoPoints_LengthAndDeltasInTheHistory()
        Dim n As Integer = D.KomutCollection.Count
        A.Word("DIST") : A.Click(1, 1) : A.Click(4, 5)
        Dim h = HistoryFrom(n)
        Assert.Contains("Distance = 5, Angle = ", h) : Assert.Contains("Delta X = 3, Delta Y = 4, Delta Z = 0", h)
    End Sub

    ''' <summary>ID, then a click, then ID and a typed point: each reports the point's X, Y, Z in the history and ends.</summary>
    <Fact> Public Sub Id_ClickedAndTypedPoint_CoordinatesInTheHistory()
        Dim n As Integer = D.KomutCollection.Count
        A.Word("ID") : A.Click(3, 4)
        Assert.Contains("3.000,4.000,0.000", HistoryFrom(n)) : Assert.Equal(0, D.DrawingMode)
        A.Word("ID") : A.Typed("5.5,-2")
        Assert.Contains("5.500,-2.000,0.000", HistoryFrom(n)) : Assert.Equal(0, D.DrawingMode)
    End Sub

    ''' <summary>The properties panel's colour button opens the picker; a click on the red swatch colours the selection. The
    ''' properties and layer buttons keep their size when repainted.</summary>
    <Fact> Public Sub ColourDropDown_RedSwatch_ColoursTheSelection()
        Dim buttons = {"ToolStripPropColor", "ToolStripPropLWeight", "ToolStripPropLType", "ToolLayerLayerCombo"}
        Dim widths = Function() buttons.Select(Function(n) CType(A.Main.GetType().GetProperty(n, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(A.Main), ToolStripItem).Width).ToArray()
        Dim before As Integer() = Nothing
        A.Run(Sub() before = widths())
        Dim l = LineOn("0", 0, 0, 2, 0)
        A.SelectEnts(l)
        A.Run(Sub()
                  Dim m = A.Main
                  m.GetType().GetMethod("OnCustomColorClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m, {Nothing, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                  Dim picker = m.custoncolorform.Controls.OfType(Of ThemeColorPicker)().Single()
                  picker.GetType().GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(picker, {New MouseEventArgs(MouseButtons.Left, 1, 8, 35, 0)})
              End Sub)
        Assert.Equal(1, l._Color.Index)
        ' The buttons repainted (the colour picked, a new drawing) keep their size.
        A.NewDrawing()
        A.Run(Sub() Assert.Equal(before, widths()))
    End Sub

    ''' <summary>The layer button, reached as the entry Layer of the Layers panel's list (on this screen the panel is too narrow
    ''' for its tools and lists them), opens the layer list; with a line selected, a click on the name Walls moves the line to
    ''' Walls and leaves the current layer as it was.</summary>
    <Fact> Public Sub LayerDropDown_Walls_MovesTheSelection()
        LineOn("Walls", 5, 5, 6, 5)
        Dim l = LineOn("0", 0, 0, 2, 0), cur As Layers = D.activePage.ActiveLayerIndex
        A.SelectEnts(l)
        A.Run(Sub()
                  Dim m = A.Main
                  Dim p As CustomPanel = m.PanelLayer
                  p.GetType().GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                  Dim strips = CType(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), IEnumerable)
                  Dim menu = strips.Cast(Of WeakReference)().Select(Function(w) TryCast(w.Target, ContextMenuStrip)).Last(Function(c) c IsNot Nothing AndAlso c.Visible)
                  menu.Items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = "Layer").PerformClick()
                  Dim list = m.custoncolorform.Controls.OfType(Of CustomPanelControl)().Single()
                  list.GetType().GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, {New MouseEventArgs(MouseButtons.Left, 1, 80, list.resultDic.IndexOf("Walls") * 18 + 9, 0)})
              End Sub)
        Assert.Same(Layer("Walls"), l._Layer)
        Assert.Same(cur, D.activePage.ActiveLayerIndex)
    End Sub

    ''' <summary>The line type button opens the line type list; with a line selected, a click on Continuous makes it current
    ''' and gives it to the line.</summary>
    <Fact> Public Sub LineTypeDropDown_Continuous_TypesTheSelection()
        Dim l = LineOn("0", 0, 0, 2, 0)
        A.SelectEnts(l)
        A.Run(Sub()
                  Dim m = A.Main
                  GetType(ToolStripItem).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m.ToolStripPropLType, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                  Dim list = m.custoncolorform.Controls.OfType(Of CustomPanelControl)().Single()
                  list.GetType().GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, {New MouseEventArgs(MouseButtons.Left, 1, 80, 2 * 18 + 9, 0)})
              End Sub)
        Assert.Equal("Continuous", D.activePage.ActiveLineType.Name)
        Assert.Same(D.activePage.ActiveLineType, l.MyLineType)
    End Sub

    ''' <summary>The colour dialog (LayerDrawing.ShowColorDialog) answered with ByLayer and OK: the current colour stays
    ''' by-layer, index 256 and not a true colour.</summary>
    <Fact> Public Sub ColourDialog_ByLayer_CurrentColourStaysByLayer()
        D.activePage.ActiveColorIndex = New AciColor(1)
        A.Run(Sub() Files.Answer(Sub() AppFixture.CallApp("App.LayerDrawing", "ShowColorDialog", New Point(0, 0)),
                                 Sub(f)
                                     CType(f.Controls("ButtonByLayer"), Button).PerformClick()
                                     CType(f.Controls("ButtonOK"), Button).PerformClick()
                                 End Sub))
        Assert.Equal(256, D.activePage.ActiveColorIndex.Index) : Assert.False(D.activePage.ActiveColorIndex.UseTrueColor)
    End Sub

    ''' <summary>The row the owner-drawn layer list (LayerDrawing.DrawLayerItem) draws for the red layer Walls shows its
    ''' red swatch.</summary>
    <Fact> Public Sub LayerListRow_Walls_ShowsItsRedSwatch()
        LineOn("Walls", 0, 0, 2, 0)
        Layer("Walls").color = New AciColor(1)
        Dim px As Color
        A.Run(Sub()
                  Using bmp As New Bitmap(200, 36), g As Graphics = Graphics.FromImage(bmp)
                      Dim row As Integer = D.activePage.LayerCollection.Keys.ToList().IndexOf("Walls")
                      AppFixture.CallApp("App.LayerDrawing", "DrawLayerItem", Nothing, New DrawItemEventArgs(g, SystemFonts.DefaultFont, New Rectangle(0, 18, 200, 18), row, DrawItemState.None))
                      px = bmp.GetPixel(72, 26)
                  End Using
              End Sub)
        Assert.Equal(Color.Red.ToArgb(), px.ToArgb())
    End Sub

    ''' <summary>The owner-drawn line type list (LayerDrawing.DrawLineTypeItem): the last row shows the last line type, so
    ''' renaming that type changes the row.</summary>
    <Fact> Public Sub LineTypeListLastRow_ShowsTheLastType()
        Dim t As New CizgiTipi With {.name = "Rail", .segments = New Collection}
        Dim lastRow = Function() As Byte()
                          Using bmp As New Bitmap(200, 18), g As Graphics = Graphics.FromImage(bmp), ms As New IO.MemoryStream
                              AppFixture.CallApp("App.LayerDrawing", "DrawLineTypeItem", Nothing, New DrawItemEventArgs(g, SystemFonts.DefaultFont, New Rectangle(0, 0, 200, 18), D.LineTypesCollection.Count - 1, DrawItemState.None))
                              bmp.Save(ms, Imaging.ImageFormat.Bmp)
                              Return ms.ToArray()
                          End Using
                      End Function
        Dim before As Byte() = Nothing, after As Byte() = Nothing
        A.Run(Sub()
                  D.LineTypesCollection.Add(t, t.name)
                  before = lastRow()
                  t.name = "Track"
                  after = lastRow()
              End Sub)
        Assert.NotEqual(before, after)
    End Sub

    ''' <summary>The status bar's Draw Order: Send under Objects puts the selected line before the other in its layer's
    ''' list (drawn under it), Bring above Objects after it.</summary>
    <Fact> Public Sub DrawOrder_UnderAndAboveObjects_ReorderTheLayer()
        Dim w = LineOn("0", 0, 0, 4, 4), r = LineOn("0", 0, 4, 4, 0)
        A.SelectEnts(r)
        Dim list = Layer("0").CollectionEntities
        For Each item In {"SendBackButton3", "BringFrontButton3"}
            A.Run(Sub() CType(A.Main.GetType().GetProperty(item, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem).PerformClick())
            Assert.Equal(item = "SendBackButton3", list.IndexOf(r.Handle) < list.IndexOf(w.Handle))
        Next
    End Sub
End Class
End Namespace
