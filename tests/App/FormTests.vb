Imports System.Reflection
Imports ObjLib

Namespace App
''' <summary>
''' The App's dialogs, each opened by its own caller in the running program (the Format ribbon tab's buttons, the
''' LINETYPE word, the print preview's menu item), driven by a Timer on the program's thread that sets the controls and
''' presses OK; then the document is checked.
''' </summary>
<Collection("App")>
Public Class FormTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    ''' <summary>Runs open on the program's thread; the first modal window it shows is handed to reply, which must close
    ''' it (a window still open afterwards is closed). Returns that window.</summary>
    Private Function Modal(ByVal open As Action, ByVal reply As Action(Of Form)) As Form
        Dim shown As Form = Nothing, err As Exception = Nothing
        A.Run(Sub()
                  Dim t As New Timer With {.Interval = 100}
                  AddHandler t.Tick, Sub()
                                         Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                         If f Is Nothing Then Exit Sub
                                         t.Stop() : shown = f
                                         Try
                                             reply(f)
                                         Catch ex As Exception
                                             err = ex
                                         End Try
                                         If f.Visible Then f.Close()
                                     End Sub
                  t.Start()
                  Try
                      open()
                  Finally
                      t.Dispose()
                  End Try
              End Sub)
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
        Return shown
    End Function

    ''' <summary>A button of the Format tab's toolbar clicked by the mouse, the tab shown and, for a button on the toolbar's
    ''' overflow, the overflow opened: Mono raises ItemClicked on the strip under the mouse (ToolStrip.OnMouseUp), and
    ''' MainForm.HandleToolbarMenuAction opens the button's dialog.</summary>
    Private Sub Format(ByVal item As String)
        Dim ts = DirectCast(A.Main.Controls.Find("ToolStripFormat", True).Single(), ToolStrip), tab As Control = ts
        Do Until TypeOf tab Is TabPage : tab = tab.Parent : Loop
        DirectCast(tab.Parent, TabControl).SelectedTab = DirectCast(tab, TabPage) : Application.DoEvents()
        Dim it = ts.Items(item)
        If it.IsOnOverflow Then ts.OverflowButton.ShowDropDown() : Application.DoEvents()
        Dim strip = it.GetCurrentParent(), c As New Point(it.Bounds.X + it.Bounds.Width \ 2, it.Bounds.Y + it.Bounds.Height \ 2)
        For Each m In {"OnMouseMove", "OnMouseUp"}
            GetType(ToolStrip).GetMethod(m, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(strip, {New MouseEventArgs(If(m = "OnMouseUp", MouseButtons.Left, MouseButtons.None), 0, c.X, c.Y, 0)})
        Next
    End Sub

    Private Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>A line from LINE with two typed points: it takes the current colour, weight and type.</summary>
    Private Function NewLine() As Line
        A.Word("LINE") : A.Typed("0,0") : A.Typed("3,0") : A.Enter()
        Return A.Ents().OfType(Of Line)().Last()
    End Function

    <Fact> Public Sub Color_FormatButton_IndexColour_NewLinesTakeIt()
        Dim f = Modal(Sub() Format("ToolFormatColor"),
                      Sub(dlg)
                          Dim p = Ctl(Of Panel)(dlg, "PanelIndex")
                          p.GetType().GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(p, {New MouseEventArgs(MouseButtons.Left, 1, 3, 3, 0)})
                          Ctl(Of Button)(dlg, "ButtonOK").PerformClick()
                      End Sub)
        Assert.Equal("ColorForm", f.Name)
        A.Run(Sub() Assert.Equal(1, CInt(D.activePage.ActiveColorIndex.Index)))
        Dim c = NewLine()._Color
        Assert.Equal(1, CInt(c.Index)) : Assert.False(c.UseTrueColor)
    End Sub

    <Fact> Public Sub Color_ByLayer_Index256()
        A.Run(Sub() D.activePage.ActiveColorIndex = New AciColor(3))
        Modal(Sub() Format("ToolFormatColor"), Sub(dlg)
                                                 Ctl(Of Button)(dlg, "ButtonByLayer").PerformClick()
                                                 Ctl(Of Button)(dlg, "ButtonOK").PerformClick()
                                             End Sub)
        Assert.Equal(256, CInt(NewLine()._Color.Index))
    End Sub

    <Fact> Public Sub LineWeight_FormatButton_ChosenRowIsCurrent()
        Dim f = Modal(Sub() Format("ToolFormatLWeight"),
                      Sub(dlg)
                          dlg.Controls.OfType(Of ListBox)().Single().SelectedIndex = LineWeightForm.getindexfromType(LineWeight.Lw050)
                          DirectCast(dlg.AcceptButton, Button).PerformClick()
                      End Sub)
        Assert.IsType(Of LineWeightForm)(f)
        Assert.Equal(LineWeight.Lw050, NewLine()._LineWeight)
    End Sub

    <Fact> Public Sub LineType_Word_ChosenTypeIsCurrent()
        Dim name As String = Nothing
        Dim f = Modal(Sub() AppFixture.CallApp("App.CadCommandHelper", "StartCommand", "LINETYPE"),
                      Sub(dlg)
                          Dim lv = dlg.Controls.OfType(Of ListView)().Single()
                          Dim it = lv.Items.Cast(Of ListViewItem)().Last()
                          name = it.Text : it.Selected = True
                          DirectCast(dlg.AcceptButton, Button).PerformClick()
                      End Sub)
        Assert.IsType(Of LineTypeForm)(f)
        Assert.Equal(name, NewLine().MyLineType.name)
    End Sub

    <Fact> Public Sub MultilineStyle_FormatButton_NewStyleMadeCurrent()
        Modal(Sub() Format("ToolFormatMlineStyle"),
              Sub(dlg)
                  Ctl(Of TextBox)(dlg, "TextName").Text = "WALL"
                  Ctl(Of Button)(dlg, "ButtonNew").PerformClick()
                  Ctl(Of Button)(dlg, "ButtonSetCurrent").PerformClick()
                  Ctl(Of Button)(dlg, "ButtonOK").PerformClick()
              End Sub)
        A.Run(Sub()
                  Assert.Equal("WALL", D.default_multilineStyle)
                  Assert.True(D.multilineCollection.Contains("WALL"))
              End Sub)
    End Sub

    <Fact> Public Sub PrintPreview_MenuItem_RefusedInDemoMode()
        Dim f = Modal(Sub() DirectCast(A.Main.GetType().GetProperty("PrintPreviewToolStripMenuItem", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripMenuItem).PerformClick(),
                      Sub(m) m.Close())
        Assert.NotNull(f)
        A.Run(Sub() Assert.True(A.Main.ActivePrintPrev Is Nothing OrElse Not A.Main.ActivePrintPrev.Visible))
    End Sub

    ''' <summary>Past the demo check, printprevshow shows a new PrintPreview owned by the main window; its page is drawn by
    ''' the document's printPage: the line, fitted to the A4 page's width, runs across its middle.</summary>
    <Fact> Public Sub PrintPreview_PageDrawnByPrintPage()
        NewLine()
        A.Run(Sub()
                  A.Main.ActivePrintPrev = New PrintPreview
                  A.Main.ActivePrintPrev.Show(A.Main)
                  Try
                      Dim bmp = DirectCast(Ctl(Of PictureBox)(A.Main.ActivePrintPrev, "PicturePage").Image, Bitmap)
                      Assert.NotNull(bmp)
                      Dim inked = Function(x As Integer, y As Integer) Enumerable.Range(y - 3, 7).Any(Function(r) bmp.GetPixel(x, r).GetBrightness() < 0.9)
                      Assert.True(Enumerable.Range(1, 9).All(Function(i) inked(bmp.Width * i \ 10, bmp.Height \ 2)), "the line across the middle of the page")
                      Assert.False(Enumerable.Range(1, 9).Any(Function(i) inked(bmp.Width * i \ 10, bmp.Height \ 4)), "ink above the line")
                  Finally
                      A.Main.ActivePrintPrev.Close()
                  End Try
              End Sub)
    End Sub

    ''' <summary>The preview's Window button, then the window's corners picked from lower left to upper right: the print
    ''' window is the picked rectangle, from its lower left corner.</summary>
    <Fact> Public Sub PrintPreview_WindowPicked_LowerLeftThenUpperRight()
        A.Run(Sub()
                  A.Main.ActivePrintPrev = New PrintPreview
                  A.Main.ActivePrintPrev.Show(A.Main)
                  Ctl(Of Button)(A.Main.ActivePrintPrev, "ButtonWindow").PerformClick()
              End Sub)
        Try
            A.Click(10, 20) : A.Click(30, 50)
            A.Run(Sub()
                      Dim r As RectangleF = A.Main.ActivePrintPrev.PrinterWindowRect
                      Assert.Equal(10, r.X, 3) : Assert.Equal(20, r.Y, 3)
                      Assert.Equal(20, r.Width, 3) : Assert.Equal(30, r.Height, 3)
                  End Sub)
        Finally
            A.Run(Sub() A.Main.ActivePrintPrev.Close())
        End Try
    End Sub

    ''' <summary>The properties palette's grid.</summary>
    Private Function PaletteGrid() As PropertyGrid
        Return CType(GetType(PropForm).GetField("_formPropGrid", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(GeometryHelpers.PropertyForm), PropertyGrid)
    End Function

    ''' <summary>The End X row (a line's end point) of the object the grid shows.</summary>
    Private Function EndXItem(ByVal grid As PropertyGrid) As GridItem
        Dim root As GridItem = grid.SelectedGridItem
        While root.Parent IsNot Nothing : root = root.Parent : End While
        Return root.GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).Single(Function(g) g.Label = "End X")
    End Function

    ''' <summary>The properties palette hidden and let go, so that the next test builds it anew.</summary>
    Private Sub ClosePropertiesPalette()
        A.Run(Sub()
                  GeometryHelpers.PropertyForm.Hide()
                  GeometryHelpers.PropertyForm = Nothing
              End Sub)
    End Sub

    ''' <summary>The properties palette, built and docked as the program does from a saved layout that holds it (its grid
    ''' sets colours Mono's PropertyGrid lacks), shows the view of a drawing activated with nothing selected.</summary>
    <Fact> Public Sub PropertiesPalette_Docked_ShowsTheViewOfTheActivatedDrawing()
        A.Run(Sub()
                  GeometryHelpers.ShowPropertyForm()
                  GeometryHelpers.PropertyForm.Show(A.Main.dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockRight)
              End Sub)
        Try
            Dim d2 As AlnoRen.Form1 = A.NewDrawing()
            A.Run(Sub()
                      Dim v = Assert.IsType(Of NoSelectionClass)(GeometryHelpers.PropertyForm.selectedObject)
                      Assert.Equal(d2.activePage.activeViewPort.ScaleFactor.X, v.Scale, 9)
                  End Sub)
        Finally
            ClosePropertiesPalette()
        End Try
    End Sub

    ''' <summary>View > Palettes > Properties docks the palette; a line then picked by a window shows in it, and a value
    ''' typed there (End X, as the grid's edit box commits it) moves the line's end.</summary>
    <Fact> Public Sub PropertiesPalette_ViewButton_ShowsAndEditsTheWindowPickedLine()
        Dim ln As Line = A.Lines(0, 0, 4, 3)(0)
        A.Run(Sub() CType(A.Main.GetType().GetProperty("ToolStripViewProperty", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem).PerformClick())
        Try
            A.Run(Sub() Application.DoEvents()) ' the view takes its new size beside the palette
            A.Drag(-1, -1, 5, 4)
            A.Run(Sub()
                      Assert.True(GeometryHelpers.PropertyForm.Visible)
                      Dim grid As PropertyGrid = PaletteGrid()
                      Assert.Same(ln, Assert.Single(grid.SelectedObjects))
                      Dim endX As GridItem = EndXItem(grid)
                      Dim args As Object() = {"7", Nothing}
                      endX.GetType().GetMethod("SetValue", {GetType(Object), GetType(String).MakeByRefType()}).Invoke(endX, args)
                  End Sub)
            Assert.Equal(7, ln.EndPt.X, 9)
        Finally
            ClosePropertiesPalette()
        End Try
    End Sub

    ''' <summary>The properties palette built but not shown (as the program builds it at start from a saved layout), Esc
    ''' (which clears the palette's selection), a line picked, then the selection's context menu > Properties: the palette
    ''' docks and its grid shows the line.</summary>
    <Fact> Public Sub PropertiesPalette_SelectionMenu_ShowsThePickedLine()
        A.Run(Sub() GeometryHelpers.ShowPropertyForm())
        A.Esc()
        A.Lines(0, 0, 4, 3)
        A.Click(2, 1.5)
        A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseClick", D.ActiveGlControl, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)))
        Try
            A.Run(Sub()
                      Dim it = CType(A.Main.GetType().GetProperty("propertiesToolStripMenuItem", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem)
                      Assert.True(it.Owner.Visible)
                      it.PerformClick()
                      it.Owner.Hide()
                      Assert.True(GeometryHelpers.PropertyForm.Visible)
                      Dim grid As PropertyGrid = PaletteGrid()
                      Assert.NotNull(grid.SelectedGridItem)
                      Dim endX As GridItem = EndXItem(grid)
                      Assert.Equal(4.0, CDbl(endX.Value), 9)
                  End Sub)
        Finally
            ClosePropertiesPalette()
        End Try
    End Sub

    ''' <summary>The docked properties palette has a caption with a close button: clicked, it closes the palette and the
    ''' drawings' area widens back; View > Palettes > Properties docks it again.</summary>
    <Fact> Public Sub PropertiesPalette_CaptionCloseButton_ClosesIt_ViewButtonOpensItAgain()
        Dim viewButton As ToolStripItem = CType(A.Main.GetType().GetProperty("ToolStripViewProperty", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem)
        Dim drawingsWidth = Function() A.Main.Controls.OfType(Of MdiClient)().Single().ClientSize.Width
        Dim before, docked, closed As Integer
        Try
            A.Run(Sub()
                      before = drawingsWidth()
                      viewButton.PerformClick()
                      Application.DoEvents()
                      docked = drawingsWidth()
                      Dim caption As Control = GeometryHelpers.PropertyForm.Pane.Controls.OfType(Of WeifenLuo.WinFormsUI.Docking.DockPaneCaptionBase)().Single()
                      Assert.True(caption.Height > 0)
                      CType(caption.Controls("CloseButton"), Button).PerformClick()
                      Application.DoEvents()
                      closed = drawingsWidth()
                      Assert.False(GeometryHelpers.PropertyForm.Visible)
                      viewButton.PerformClick()
                      Application.DoEvents()
                      Assert.True(GeometryHelpers.PropertyForm.Visible)
                  End Sub)
            Assert.True(docked < before, "docked " & docked & ", before " & before)
            Assert.Equal(before, closed)
        Finally
            ClosePropertiesPalette()
        End Try
    End Sub

    ''' <summary>View > Palettes > Blocks docks the blocks palette at the left: the drawings' area lies beside it, not over it.</summary>
    <Fact> Public Sub BlocksPalette_Docked_DrawingsBesideIt()
        Dim palette, drawings As Rectangle
        A.Run(Sub()
                  CType(A.Main.GetType().GetProperty("ToolStripViewBlocks", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem).PerformClick()
                  Application.DoEvents()
                  Dim p As Form = GeometryHelpers.SembollerForm
                  palette = p.RectangleToScreen(p.ClientRectangle)
                  Dim m As MdiClient = A.Main.Controls.OfType(Of MdiClient)().Single()
                  drawings = m.RectangleToScreen(m.ClientRectangle)
                  p.Close()
                  GeometryHelpers.SembollerForm = Nothing
              End Sub)
        Assert.True(palette.Width > 0)
        Assert.False(palette.IntersectsWith(drawings), "the drawings " & drawings.ToString() & " cover the palette " & palette.ToString())
    End Sub

    ''' <summary>File > Save (past the demo check, the flag cleared for the step only) on a drawing saved before, with the
    ''' backup of an earlier save beside it: the older backup is numbered and the drawing written again.</summary>
    <Fact> Public Sub Save_BackupBesideIt_OlderBackupNumberedAndDrawingWritten()
        Dim path As String = Files.FileJobs.TempFile("twice.enh"), bak As String = IO.Path.ChangeExtension(path, ".bak")
        IO.File.WriteAllText(path, "old") : IO.File.WriteAllText(bak, "older")
        A.Run(Sub()
                  D.FileName = path
                  A.Main.demomode = False
                  Try
                      Assert.Empty(Files.FileJobs.Answer(Sub() A.Main.saveFile(D, False), AddressOf Files.FileJobs.Dismiss))
                  Finally
                      A.Main.demomode = True
                  End Try
              End Sub)
        Assert.Equal("older", IO.File.ReadAllText(bak & "2"))
        Assert.Equal("old", IO.File.ReadAllText(bak))
        Assert.True(New IO.FileInfo(path).Length > 3)
    End Sub

    ''' <summary>File > Save on a drawing whose name is not a native one (.dxf): Save As asks for the name, and the drawing,
    ''' not written when that is cancelled, stays changed.</summary>
    <Fact> Public Sub Save_DxfName_AsksForTheName_CancelledStaysChanged()
        Dim shown As List(Of String) = Nothing
        A.Run(Sub()
                  D.FileName = Files.FileJobs.TempFile("plan.dxf")
                  D.Change = True
                  A.Main.demomode = False
                  Try
                      shown = Files.FileJobs.Answer(Sub() A.Main.saveFile(D, False), AddressOf Files.FileJobs.Dismiss)
                  Finally
                      A.Main.demomode = True
                  End Try
                  Assert.True(D.Change)
              End Sub)
        Assert.Single(shown)
    End Sub

    ''' <summary>A right click on the drawing tabs, the main window away from the screen's corner: the tabs' menu opens at
    ''' the pointer.</summary>
    <Fact> Public Sub DrawingTabs_RightClick_MenuAtThePointer()
        Dim at, want As Point
        A.Run(Sub()
                  Dim was As Point = A.Main.Location, tabs As TabControl = A.Main.TabDrawingForms
                  A.Main.Location = New Point(40, 30) : Application.DoEvents()
                  want = tabs.PointToScreen(New Point(20, 5)) : Cursor.Position = want
                  Dim menu As Object = A.Main.GetType().GetField("_contextMenu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main)
                  Dim t As New Timer With {.Interval = 100}
                  AddHandler t.Tick, Sub()
                                         Dim w = CType(GetType(Menu).GetField("Wnd", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(menu), Control)
                                         If w Is Nothing OrElse Not w.Visible Then Exit Sub
                                         t.Stop() : at = w.Location : w.Hide()
                                     End Sub
                  t.Start()
                  Try
                      GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tabs, {New MouseEventArgs(MouseButtons.Right, 1, 20, 5, 0)})
                  Finally
                      t.Dispose() : A.Main.Location = was
                  End Try
              End Sub)
        Assert.Equal(want, at)
    End Sub

    ''' <summary>A native drawing opened for the planning (MainForm.YeniFilePlanlamaOpen): it opens in a window of its own
    ''' under its file name.</summary>
    <Fact> Public Sub PlanningOpen_NativeDrawing_OpensUnderItsName()
        Dim path As String = Files.FileJobs.TempFile("plan.enh")
        A.Run(Sub()
                  D.FileName = path
                  Call New SaveFileClass1().SaveFile(path, D, "", False)
                  A.Main.YeniFilePlanlamaOpen(path)
                  Assert.NotSame(D, A.Doc)
                  Assert.Equal(path, A.Doc.ProjeAdi)
              End Sub)
    End Sub

    ''' <summary>The Start tab of the drawing tabs shows the start page over the drawings' area; its Start Drawing button
    ''' opens a new drawing, which hides the page again.</summary>
    <Fact> Public Sub StartTab_ShowsTheStartPage_StartDrawingOpensADrawing()
        Dim n As Integer
        A.Run(Sub()
                  n = A.Main.MdiChildren.Length
                  Dim tabs As TabControl = A.Main.TabDrawingForms
                  tabs.SelectedIndex = 0
                  Dim page As Panel = CType(A.Main.GetType().GetProperty("PanelStarting", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), Panel)
                  Assert.Same(page, A.Main.GetChildAtPoint(New Point(page.Left + page.Width \ 2, page.Top + page.Height \ 2)))
                  page.Controls("StartButtonStarDrawing").GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.Controls("StartButtonStarDrawing"), {EventArgs.Empty})
                  Assert.Equal(n + 1, A.Main.MdiChildren.Length)
                  Assert.False(page.Visible)
              End Sub)
    End Sub
End Class
End Namespace
