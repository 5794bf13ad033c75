Imports System.Reflection
Imports ObjLib
Imports Tao.OpenGl

Namespace ObjLibTests
''' <summary>
''' ObjLib's dialogs, each opened the way the program opens it (a command word, a toolbar button), filled
''' through its controls and confirmed; then the drawing is checked. A modal dialog is filled from a timer on the
''' program's thread while ShowDialog waits, and is closed whatever happens.
''' </summary>
<Collection("App")>
Public Class DialogTests
    ''' <summary>
    ''' The fixture shared by the "App" collection; every step that touches a form or the drawing is
    ''' passed to its Run, and its Word, Click and Esc helpers drive the program.
    ''' </summary>
    Private ReadOnly A As AppFixture
    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so each test gets a drawing of its
    ''' own from NewDrawing; block names such as B4 and B5 can be reused across tests.
    ''' </summary>
    Private ReadOnly D As AlnoRen.Form1

    ''' <summary>
    ''' The fixture is injected by xUnit through the collection; Esc is sent only after NewDrawing,
    ''' so it reaches the drawing the test will use.
    ''' </summary>
    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    ''' <summary>
    ''' Searches every nested container (searchAllChildren True); Single throws when no control or
    ''' more than one has the name, and DirectCast throws when the control has another type, so a
    ''' renamed or retyped control fails the test at this call.
    ''' </summary>
    Private Shared Function C(Of T As Control)(ByVal f As Control, ByVal name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function
    ''' <summary>
    ''' Only visible instances count, so a hidden form of the same type that is still in OpenForms
    ''' is skipped; returns Nothing when none is up.
    ''' </summary>
    Private Shared Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
    End Function

    ''' <summary>Runs show (which shows a modal T) with a timer that fills the dialog once it is up; it never stays open.</summary>
    Private Sub Modal(Of T As Form)(ByVal show As Action, ByVal fill As Action(Of T))
        ' err carries an exception out of the Tick handler, so fill's failure is raised on the
        ' test's side after Run returns; seen records that a tick found the dialog at all.
        Dim err As Exception = Nothing, seen As Boolean = False
        A.Run(Sub()
                  ' The timer is made and started inside Run, on the thread that calls show;
                  ' ShowDialog's modal loop keeps pumping messages, so Tick fires every 100 ms
                  ' while show is blocked.
                  Dim tm As New Timer With {.Interval = 100}
                  AddHandler tm.Tick, Sub()
                                          Dim f As T = Open(Of T)()
                                          ' Until the dialog is visible the tick returns and the
                                          ' timer keeps polling.
                                          If f Is Nothing Then Return
                                          ' The timer is stopped before fill runs, so a later tick
                                          ' cannot enter fill a second time while the dialog is
                                          ' still up.
                                          tm.Stop() : seen = True
                                          Try
                                              fill(f)
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              ' A dialog that fill left open, because an assertion
                                              ' failed or no button closed it, is closed here, so
                                              ' ShowDialog returns and show can finish instead of
                                              ' blocking the test.
                                              If f.Visible Then f.Close()
                                          End Try
                                      End Sub
                  tm.Start()
                  Try
                      ' show blocks here for as long as the modal dialog is open.
                      show()
                  Finally
                      ' The timer is stopped and disposed whether show returns normally or throws,
                      ' so no tick outlives the call.
                      tm.Stop() : tm.Dispose()
                  End Try
              End Sub)
        ' The message is kept and the original exception becomes InnerException, so its stack
        ' trace is not lost.
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
        ' seen stays False when show returned before any tick saw a visible T, for example when
        ' the command opened no dialog.
        Assert.True(seen, GetType(T).Name & " was not shown")
    End Sub

    ''' <summary>A toolbar button of the main window clicked: its Click and its tool strip's ItemClicked handlers run.</summary>
    Private Function Tool(ByVal name As String) As ToolStripItem
        ' Reads a non-public instance property of the main window by name; VB compiles WithEvents
        ' fields as properties, which is why GetProperty finds the item. An unknown name makes
        ' GetProperty return Nothing and the call fail.
        Return DirectCast(A.Main.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), ToolStripItem)
    End Function
    Private Sub FormatToolbar(ByVal name As String)
        Dim it = Tool(name)
        ' Raises ItemClicked by calling the protected OnItemClicked on the strip that owns the
        ' item, with event args naming that item.
        GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(it.Owner, {New ToolStripItemClickedEventArgs(it)})
    End Sub

    ''' <summary>BLOCK: the selected objects become a block with the typed name and base point.</summary>
    Private Sub MakeBlock(ByVal name As String, ByVal x As Double, ByVal y As Double, ParamArray ents() As Entity)
        ' The objects are selected before BLOCK starts, and the dialog takes them from the
        ' selection.
        A.SelectEnts(ents)
        Modal(Of BlockDefinition)(Sub() CadStart("BLOCK"), Sub(f)
                                                                C(Of TextBox)(f, "TextBox1").Text = name
                                                                ' The coordinates are formatted with the current
                                                                ' culture, so for example 1.5 is typed with that
                                                                ' culture's decimal separator.
                                                                C(Of TextBox)(f, "TextX").Text = x.ToString
                                                                C(Of TextBox)(f, "TextY").Text = y.ToString
                                                                C(Of Button)(f, "ButtonOK").PerformClick()
                                                            End Sub)
    End Sub
    Private Shared Sub CadStart(ByVal w As String)
        ' Starts the command named by w through App.CadCommandHelper.StartCommand, called via the
        ' fixture's CallApp.
        AppFixture.CallApp("App.CadCommandHelper", "StartCommand", w)
    End Sub

    <Fact> Public Sub LayerManager_FromFormatToolbar_AddsRenamesSetsCurrentFreezes()
        ' FormatToolbar returns while the layer form is up, so this form is modeless: the next Run
        ' finds it with Open and closes it itself.
        A.Run(Sub() FormatToolbar("ToolFormatLayer"))
        A.Run(Sub()
                  Dim f As LayerForm = Open(Of LayerForm)()
                  Assert.NotNull(f)
                  Try
                      Dim name = C(Of TextBox)(f, "TextName")
                      ' New is pressed with "Walls" in the box, then Rename with "Doors"; the
                      ' asserts that follow show that Rename renamed Walls, and that Current and
                      ' Freeze act on that renamed layer.
                      name.Text = "Walls" : C(Of Button)(f, "ButtonNew").PerformClick()
                      name.Text = "Doors" : C(Of Button)(f, "ButtonRename").PerformClick()
                      C(Of Button)(f, "ButtonCurrent").PerformClick()
                      C(Of Button)(f, "ButtonFreeze").PerformClick()
                      Dim l As Layers = D.activePage.LayerCollection("Doors")
                      Assert.False(D.activePage.LayerCollection.ContainsKey("Walls"))
                      ' ActiveLayerIndex holds the layer object itself, hence Assert.Same rather
                      ' than an index compare.
                      Assert.Same(l, D.activePage.ActiveLayerIndex)
                      Assert.True(l.isFrozen)
                      ' a name in use is refused
                      Dim n = D.activePage.LayerCollection.Count
                      ' "0" is a name the drawing already uses; the count of layers must not
                      ' change.
                      name.Text = "0" : C(Of Button)(f, "ButtonNew").PerformClick()
                      Assert.Equal(n, D.activePage.LayerCollection.Count)
                  Finally
                      ' Closed in Finally, so a failed assert does not leave the layer form open
                      ' for later tests.
                      f.Close()
                  End Try
              End Sub)
    End Sub

    <Fact> Public Sub DimStyle_NewStyleSavedAndSetCurrent_UsedByTheNextDimension()
        ' The text height is typed after New, so it edits the new style; Set Current comes before
        ' OK, so the next dimension uses Big.
        Modal(Of DimentionOption)(Sub() CadStart("DIMSTYLE"), Sub(f)
                                                                   C(Of TextBox)(f, "TextBox1").Text = "Big"
                                                                   C(Of Button)(f, "ButtonNew").PerformClick()
                                                                   C(Of TextBox)(f, "TextBoxTextHeight").Text = "7"
                                                                   C(Of Button)(f, "ButtonSetCurrent").PerformClick()
                                                                   C(Of Button)(f, "ButtonOK").PerformClick()
                                                               End Sub)
        ' DIMLINEAR takes two measured points and then the placement of the dimension line;
        ' exactly one DimentionLinear must come out.
        A.Word("DIMLINEAR") : A.Click(0, 0) : A.Click(10, 0) : A.Click(5, 5)
        Dim d As DimentionLinear = Assert.Single(A.Ents().OfType(Of DimentionLinear)())
        Assert.Equal("Big", d.MyDimStyle.name)
        ' The third argument is xUnit's decimal precision: both values are rounded to 6 places
        ' before they are compared.
        Assert.Equal(7, d.MyDimStyle.TextHeight, 6)
    End Sub

    ''' <summary>Edits typed before a list change survive the list handlers' refill; the group separator key is dropped.</summary>
    <Fact> Public Sub DimStyle_ArrowColourAlignmentPrecisionAndOffsetSaved_UsedByTheNextDimension()
        Modal(Of DimentionOption)(Sub() CadStart("DIMSTYLE"), Sub(f)
                                                                   C(Of TextBox)(f, "TextBox1").Text = "Arr"
                                                                   C(Of Button)(f, "ButtonNew").PerformClick()
                                                                   ' The key press carries the first character of the
                                                                   ' current culture's group separator, the key the box
                                                                   ' is expected to drop.
                                                                   Dim off = C(Of TextBox)(f, "TextExtLineOffset"), k As New KeyPressEventArgs(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator(0))
                                                                   ' OnKeyPress is protected, so it is invoked by
                                                                   ' reflection to run the box's KeyPress handlers as a
                                                                   ' typed key would; Handled True means a handler
                                                                   ' swallowed it.
                                                                   GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(off, {k})
                                                                   Assert.True(k.Handled)
                                                                   ' The offset is typed before the list changes below,
                                                                   ' which is the order in which a refill of the lists
                                                                   ' could overwrite it.
                                                                   off.Text = (1.5).ToString
                                                                   C(Of ComboBox)(f, "ComboArrow1").SelectedIndex = 1
                                                                   C(Of ComboBox)(f, "ComboDimLineColor").SelectedIndex = 2
                                                                   C(Of ComboBox)(f, "ComboTextVertical").SelectedIndex = 0
                                                                   C(Of ComboBox)(f, "TextUnitPrecision").SelectedIndex = 3
                                                                   ' Set Current comes after every edit, so the style
                                                                   ' made current holds all of them.
                                                                   C(Of Button)(f, "ButtonSetCurrent").PerformClick()
                                                                   C(Of Button)(f, "ButtonOK").PerformClick()
                                                               End Sub)
        A.Word("DIMLINEAR") : A.Click(0, 0) : A.Click(10, 0) : A.Click(5, 5)
        Dim s = Assert.Single(A.Ents().OfType(Of DimentionLinear)()).MyDimStyle
        Assert.Equal("Arr", s.name)
        ' Choosing the second arrow gives an arrow named from
        ' LanguageStrings.clsoedBlankArrowString followed by the style name.
        Assert.Equal(LanguageStrings.clsoedBlankArrowString & "Arr", s.DimArrow1.Name)
        ' The test expects list position 2 of the colour list to give colour index 1, and the
        ' vertical and precision positions to carry over unchanged.
        Assert.Equal(1, CInt(s.DimLineColor.Index))
        Assert.Equal(0, s.DIMTAD) : Assert.Equal(3, CInt(s.LengthPrecision))
        Assert.Equal(1.5, s.ExtLineOffset, 6)
    End Sub

    ''' <summary>A style made in the dialog is deleted by its button; the first two (Standard, ISO-25) never are.</summary>
    <Fact> Public Sub DimStyle_NewStyleDeleted_BuiltInStylesKept()
        ' Written inside fill on the program's thread and read after Modal returns, when fill has
        ' finished.
        Dim builtIn As String = Nothing
        Modal(Of DimentionOption)(Sub() CadStart("DIMSTYLE"), Sub(f)
                                                                   Dim list = C(Of ListBox)(f, "ListBox1")
                                                                   ' The first entry of the list is taken as a built-in
                                                                   ' style.
                                                                   builtIn = CStr(list.Items(0))
                                                                   C(Of TextBox)(f, "TextBox1").Text = "Tmp"
                                                                   C(Of Button)(f, "ButtonNew").PerformClick()
                                                                   list.SelectedItem = "Tmp"
                                                                   C(Of Button)(f, "ButtonDelete").PerformClick()
                                                                   ' DeleteStyle is called directly: it must refuse the
                                                                   ' first entry and return False.
                                                                   Assert.False(f.DeleteStyle(builtIn))
                                                                   C(Of Button)(f, "ButtonOK").PerformClick()
                                                               End Sub)
        A.Run(Sub()
                  ' Checked after OK, so the deletion has reached D.DimentionStyles.
                  Assert.False(D.DimentionStyles.ContainsKey("Tmp"))
                  Assert.True(D.DimentionStyles.ContainsKey(builtIn))
              End Sub)
    End Sub

    ''' <summary>A drawing with a single dimension style: the dialog loads without an error; a close that is cancelled
    ''' leaves its lists as they were.</summary>
    <Fact> Public Sub DimStyle_OneStyle_Loads_CancelledCloseKeepsTheLists()
        ' Baseline of the errors the fixture has collected; loading the dialog must add none.
        Dim errs As Integer = A.Errors.Count
        A.Run(Sub()
                  ' ToList copies the keys first, because removing from the dictionary while
                  ' enumerating its own Keys would throw; only the current style is left.
                  For Each k In D.DimentionStyles.Keys.ToList()
                      If k <> D.CurrentDimStyle.name Then D.DimentionStyles.Remove(k)
                  Next
              End Sub)
        Modal(Of DimentionOption)(Sub() CadStart("DIMSTYLE"), Sub(f)
                                                                   Dim colors = C(Of ComboBox)(f, "ComboDimLineColor")
                                                                   ' The colour list's count is taken when the dialog
                                                                   ' loads and must be the same after the cancelled
                                                                   ' close.
                                                                   Assert.Equal(257, colors.Items.Count)
                                                                   Dim keep As FormClosingEventHandler = Sub(s, e) e.Cancel = True
                                                                   ' The cancelling handler is attached only around
                                                                   ' this Close and removed right after, so the later
                                                                   ' OK, and Modal's own Close, can still close the
                                                                   ' dialog.
                                                                   AddHandler f.FormClosing, keep : f.Close() : RemoveHandler f.FormClosing, keep
                                                                   ' Still visible means the close really was
                                                                   ' cancelled.
                                                                   Assert.True(f.Visible) : Assert.Equal(257, colors.Items.Count)
                                                                   C(Of Button)(f, "ButtonOK").PerformClick()
                                                               End Sub)
        Assert.Equal(errs, A.Errors.Count)
    End Sub

    ''' <summary>The style preview draws an arrow block's entities where they are: Block.AddEntity has already made them
    ''' relative to the block's origin.</summary>
    <Fact> Public Sub DimStyle_PreviewArrowBlock_DrawnAtItsOrigin()
        Dim blk As Block = Nothing
        ' The line runs from x 0.5 to 0.9 at y 0.1; the block's origin is at x 0.5, so inside the
        ' block the line spans x 0 to 0.4.
        Dim ln = A.Lines(0.5, 0.1, 0.9, 0.1)
        A.Run(Sub() blk = BlockDefinition.CreateBlock("ArrowAt", New Vector(0.5, 0, 0), New List(Of Entity)(ln)))
        Modal(Of DimentionOption)(Sub() CadStart("DIMSTYLE"), Sub(f)
                                                                   Dim g = C(Of OpenTK.GLControl)(f, "SimpleOpenGlControl1")
                                                                   ' The preview control's GL context is made current
                                                                   ' and both matrices are reset, so drawing
                                                                   ' coordinates are view coordinates from -1 to 1.
                                                                   g.MakeCurrent()
                                                                   Gl.glViewport(0, 0, g.Width, g.Height)
                                                                   Gl.glMatrixMode(Gl.GL_PROJECTION) : Gl.glLoadIdentity()
                                                                   Gl.glMatrixMode(Gl.GL_MODELVIEW) : Gl.glLoadIdentity()
                                                                   Gl.glClearColor(0, 0, 0, 1) : Gl.glClear(Gl.GL_COLOR_BUFFER_BIT)
                                                                   Gl.glColor3f(1, 1, 1)
                                                                   ' If the preview shifted the entities by the
                                                                   ' origin's 0.5 a second time, the line would land at
                                                                   ' x -0.5 to -0.1, which covers the -0.3 probed
                                                                   ' below.
                                                                   f.DrawBlokk(blk)
                                                                   ' The line runs from x 0 to 0.4 at y 0.1 of the view (-1 to 1).
                                                                   Dim stride As Integer = ((g.Width * 3 + 3) \ 4) * 4, px(stride * 5 - 1) As Byte
                                                                   ' Nothing is swapped after drawing, so the pixels
                                                                   ' are read from the back buffer.
                                                                   Gl.glReadBuffer(Gl.GL_BACK)
                                                                   ' y 0.1 maps to (0.1 + 1) / 2 = 0.55 of the height;
                                                                   ' starting 2 rows below reads five rows centred on
                                                                   ' the line.
                                                                   Gl.glReadPixels(0, CInt(g.Height * 0.55) - 2, g.Width, 5, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, px)
                                                                   ' Maps x in -1 to 1 to a pixel column and tests that
                                                                   ' pixel's red byte in each of the five rows; on the
                                                                   ' black background any nonzero value means drawn.
                                                                   Dim lit = Function(x As Double) Enumerable.Range(0, 5).Any(Function(r) px(r * stride + CInt((x + 1) / 2 * g.Width) * 3) > 0)
                                                                   Assert.True(lit(0.2)) : Assert.False(lit(-0.3))
                                                                   ' Cancel leaves the drawing's dimension styles as
                                                                   ' they were.
                                                                   C(Of Button)(f, "ButtonCancel").PerformClick()
                                                               End Sub)
    End Sub

    ''' <summary>The coordinate drawing options form builds its controls once: shown, typed into, and a close that is
    ''' cancelled, it keeps the same controls and the typed text.</summary>
    <Fact> Public Sub CoordinateDrawingOption_CancelledClose_KeepsControlsAndInput()
        A.Run(Sub()
                  ' Shown modeless inside Using, so the form is disposed at the end even when an
                  ' assert fails.
                  Using f As New CoordinateDrawingOption
                      f.Show()
                      ' n is the count of the form's direct controls; it is compared after the
                      ' close, together with the identity of the same text box.
                      Dim t = C(Of TextBox)(f, "TXTPoint"), n As Integer = f.Controls.Count
                      t.Text = "1,2"
                      Dim keep As FormClosingEventHandler = Sub(s, e) e.Cancel = True
                      AddHandler f.FormClosing, keep : f.Close() : RemoveHandler f.FormClosing, keep
                      Assert.Same(t, C(Of TextBox)(f, "TXTPoint")) : Assert.Equal("1,2", t.Text) : Assert.Equal(n, f.Controls.Count)
                      ' The second Close has no cancelling handler, so the form really closes.
                      f.Close()
                  End Using
              End Sub)
    End Sub

    <Fact> Public Sub DraftSettings_SnapAndGridWrittenToTheDrawing()
        ' DSETTINGS opens the form modeless, so Word returns and the next Run finds the form with
        ' Open.
        A.Word("DSETTINGS")
        A.Run(Sub()
                  Dim f As SnapGridSetting = Open(Of SnapGridSetting)()
                  C(Of CheckBox)(f, "CheckSnap").Checked = True
                  C(Of CheckBox)(f, "CheckGrid").Checked = True
                  C(Of TextBox)(f, "TextGridX").Text = (2.5).ToString
                  C(Of TextBox)(f, "TextGridY").Text = "4"
                  C(Of CheckBox)(f, "CheckOrtho").Checked = True
                  C(Of Button)(f, "ButtonOK").PerformClick()
                  Assert.False(f.Visible)
                  Assert.True(D.SNAP) : Assert.True(D.GRID) : Assert.True(D.ORTHO)
                  ' Both the grid size and the bold grid size are expected to take the typed X and
                  ' Y.
                  Assert.Equal(2.5, D.GRID_SIZE.X, 6) : Assert.Equal(4, D.GRID_SIZE.Y, 6)
                  Assert.Equal(2.5, D.GRID_BOLD_SIZE.X, 6) : Assert.Equal(4, D.GRID_BOLD_SIZE.Y, 6)
              End Sub)
    End Sub

    <Fact> Public Sub Units_ChosenTypesWrittenToTheDrawing()
        Modal(Of UnitForm)(Sub() CadStart("UNITS"), Sub(f)
                                                          ' The test expects list position 3 to be
                                                          ' Architectural for length and Radians for angle,
                                                          ' and precision position 2 to be stored as 2.
                                                          C(Of ComboBox)(f, "ComboLengthType").SelectedIndex = 3
                                                          C(Of ComboBox)(f, "ComboLengthPrecision").SelectedIndex = 2
                                                          C(Of ComboBox)(f, "ComboAngleType").SelectedIndex = 3
                                                          C(Of Button)(f, "ButtonOK").PerformClick()
                                                      End Sub)
        A.Run(Sub()
                  Assert.Equal(LinearUnitType.Architectural, D.DrawingProperties.DrawingUnits_LengtType)
                  Assert.Equal(2, CInt(D.DrawingProperties.DrawingUnits_LenghtPrecision))
                  Assert.Equal(AngleUnitType.Radians, D.DrawingProperties.DrawingUnits_AngleType)
              End Sub)
    End Sub

    <Fact> Public Sub PointStyle_FromFormatToolbar_SetsTheDrawingsPointMode()
        A.Run(Sub() FormatToolbar("ToolFormatPointStyle"))
        A.Run(Sub()
                  Dim f As PointStylesForm = Open(Of PointStylesForm)()
                  ' The test expects list position 3 to map to PointType.NOKTA_CARPI, and the
                  ' typed size to become ModelUnitScale.
                  C(Of ListBox)(f, "ListStyles").SelectedIndex = 3
                  C(Of TextBox)(f, "TextSize").Text = "3"
                  C(Of Button)(f, "ButtonOK").PerformClick()
                  Assert.Equal(PointType.NOKTA_CARPI, CType(D.PointDisplayMode, PointType))
                  Assert.Equal(3, CDbl(D.ModelUnitScale), 6)
              End Sub)
    End Sub

    ''' <summary>Sides, radius and angle typed in the dialog: the polygon needs only its centre picked.</summary>
    <Fact> Public Sub PolygonSettings_TypedSidesAndRadius_UsedByThePolygonCommand()
        ' The polygon settings are shared statics that outlive the drawing, so they are saved here
        ' and restored in Finally.
        Dim old = {GeometryHelpers.PolygonSide, GeometryHelpers.PolygonRadius, GeometryHelpers.PolygonAngle}
        Try
            Modal(Of PolygonForm)(Sub() CadStart("POLYGONSET"), Sub(f)
                                                                      C(Of NumericUpDown)(f, "NumericSides").Text = "7"
                                                                      ' With both screen checks off, the typed radius and
                                                                      ' angle are used and the command asks for nothing
                                                                      ' but the centre.
                                                                      C(Of CheckBox)(f, "CheckRadiusScreen").Checked = False
                                                                      C(Of CheckBox)(f, "CheckAngleScreen").Checked = False
                                                                      C(Of TextBox)(f, "TextRadius").Text = "2"
                                                                      C(Of TextBox)(f, "TextAngle").Text = "90"
                                                                      C(Of Button)(f, "ButtonOK").PerformClick()
                                                                  End Sub)
            A.Word("POLYGON") : A.Click(1, 1)
            Dim p As PolyLineObj = Assert.Single(A.Ents().OfType(Of PolyLineObj)())
            Assert.Equal(7, p.Points.Length)
            ' The first vertex lies at the centre (1, 1) plus radius 2 at 90 degrees, which is (1,
            ' 3).
            Assert.Equal(1, p.Points(0).Location.X, 6) : Assert.Equal(3, p.Points(0).Location.Y, 6)
        Finally
            GeometryHelpers.PolygonSide = CInt(old(0)) : GeometryHelpers.PolygonRadius = old(1) : GeometryHelpers.PolygonAngle = old(2)
            ' The screen flags are set back to True rather than to saved values.
            GeometryHelpers.PolygonRadiusScreenON = True : GeometryHelpers.PolygonAngleScreenON = True
        End Try
    End Sub

    <Fact> Public Sub BlockDefinition_SelectionBecomesANamedBlock()
        ' The block's base point (1, 0) is its origin; the single line becomes its one object.
        MakeBlock("B1", 1, 0, A.Lines(1, 0, 3, 0))
        A.Run(Sub()
                  Dim b As Block = D.BlokCollection("B1")
                  Assert.Equal(1, b.Objects.Count)
                  Assert.Equal(1, b.Origin.X, 6)
              End Sub)
    End Sub

    ''' <summary>Pick point: a click in the drawing brings the dialog back with the clicked point and the name typed before.</summary>
    <Fact> Public Sub BlockDefinition_PickPoint_ClickBringsTheDialogBackWithThePoint()
        A.SelectEnts(A.Lines(1, 0, 3, 0))
        Modal(Of BlockDefinition)(Sub() CadStart("BLOCK"), Sub(f)
                                                                C(Of TextBox)(f, "TextBox1").Text = "BP"
                                                                ' Pick hides the dialog to pick a point; Modal
                                                                ' closes it if Pick left it up.
                                                                C(Of Button)(f, "ButtonPick").PerformClick()
                                                            End Sub)
        Dim p As Point = A.Pixel(4, 5)
        ' The simulated click on the canvas brings BlockDefinition back modally inside the click
        ' handling, so the timer fills that second showing.
        Modal(Of BlockDefinition)(Sub()
                                      A.Mouse("OnMouseMove", MouseButtons.None, p)
                                      ' newMousePt is written after the move, so the clicks that
                                      ' follow see exactly (4, 5).
                                      D.newMousePt = New Vector(4, 5, 0)
                                      For Each h In {"OnMouseDown", "OnMouseUp", "OnMouseClick"}
                                          A.Mouse(h, MouseButtons.Left, p)
                                      Next
                                  End Sub,
                                  Sub(f)
                                      Assert.Equal("BP", C(Of TextBox)(f, "TextBox1").Text)
                                      Assert.Equal(4, Double.Parse(C(Of TextBox)(f, "TextX").Text), 6)
                                      Assert.Equal(5, Double.Parse(C(Of TextBox)(f, "TextY").Text), 6)
                                      C(Of Button)(f, "ButtonOK").PerformClick()
                                  End Sub)
        A.Run(Sub()
                  Assert.Equal(4, CType(D.BlokCollection("BP"), Block).Origin.X, 6)
                  ' After OK the drawing is back in mode 0.
                  Assert.Equal(0, D.DrawingMode)
              End Sub)
    End Sub

    <Fact> Public Sub Insert_BlockScaleRotationAndTypedPoint()
        MakeBlock("B2", 0, 0, A.Lines(0, 0, 1, 0))
        ' With OSNAP off, the scale checked below comes from the dialog alone.
        A.Run(Sub() D.OSNAP = False) ' the block preview, which also copies the dialog's scale, runs only with OSNAP on
        A.Word("INSERT")
        Try
            A.Run(Sub()
                      Dim f As BlockInsertForm = Open(Of BlockInsertForm)()
                      C(Of ComboBox)(f, "ComboBlocks").SelectedItem = "B2"
                      ' With the screen check off, the typed point (5, 6) is used; the click at
                      ' (20, 20) must not move the insert there.
                      C(Of CheckBox)(f, "CheckInsertScreen").Checked = False
                      C(Of TextBox)(f, "TextX").Text = "5" : C(Of TextBox)(f, "TextY").Text = "6"
                      For Each s In {"TextScaleX", "TextScaleY", "TextScaleZ"}
                          C(Of TextBox)(f, s).Text = "2"
                      Next
                      C(Of TextBox)(f, "TextAngle").Text = "30"
                      C(Of Button)(f, "ButtonOK").PerformClick()
                  End Sub)
            A.Click(20, 20)
            Dim ins As BlockInsert = Assert.Single(A.Ents().OfType(Of BlockInsert)())
            Assert.Equal("B2", ins.BlockName)
            Assert.Equal(5, ins.Origin.X, 6) : Assert.Equal(6, ins.Origin.Y, 6)
            Assert.Equal(2, ins.Scale.X, 6)
            ' The typed angle is stored as given, 30, in the Z component.
            Assert.Equal(30, ins.Angle.Z, 6)
        Finally
            ' The dialog's settings are shared statics, so they are put back to 1, 0 and on-screen
            ' in Finally.
            BlockInsertForm.InsertScreen = True : BlockInsertForm.BlkScaleX = 1 : BlockInsertForm.BlkScaleY = 1 : BlockInsertForm.BlkScaleZ = 1 : BlockInsertForm.BlkAngle = 0
        End Try
    End Sub

    <Fact> Public Sub BlocksManager_UnusedBlockDeleted()
        MakeBlock("B3", 0, 0, A.Lines(0, 0, 1, 0))
        Modal(Of BlocksManager)(Sub() CadStart("BLOCKS"), Sub(f)
                                                                Dim t = C(Of TreeView)(f, "TreeView1")
                                                                ' Nodes.Find matches node keys, searching the whole
                                                                ' tree; Single requires exactly one node keyed B3.
                                                                t.SelectedNode = t.Nodes.Find("B3", True).Single()
                                                                C(Of Button)(f, "ButtonDelete").PerformClick()
                                                                C(Of Button)(f, "ButtonClose").PerformClick()
                                                            End Sub)
        A.Run(Sub() Assert.False(D.BlokCollection.Contains("B3")))
    End Sub

    ''' <summary>An insert switched to another block in its properties (Block Name): that block is in use, so the blocks
    ''' manager does not delete it.</summary>
    <Fact> Public Sub BlocksManager_BlockChosenInAnInsertsProperties_NotDeleted()
        MakeBlock("B4", 0, 0, A.Lines(0, 0, 1, 0))
        MakeBlock("B5", 0, 0, A.Lines(0, 0, 0, 1))
        A.Run(Sub()
                  Dim s As Object() = {Nothing, New AciColor, Nothing, LineWeight.ByLayer}
                  ' The array is passed to ReadActiveLayerStyle through CallApp, and its elements
                  ' after the call supply the layer, colour, line type and weight of the new
                  ' insert.
                  AppFixture.CallApp("App.DrawingCommands", "ReadActiveLayerStyle", s)
                  Dim ins As New BlockInsert(New Vector(5, 5, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "B4", Class1.GetGlID, s(0), s(1), s(2), s(3))
                  AppFixture.CallApp("App.DrawingCommands", "AddEntity", ins)
                  ' The insert is switched to B5 after it is added, the change the properties'
                  ' Block Name makes.
                  ins.Style = "B5"
              End Sub)
        Modal(Of BlocksManager)(Sub() CadStart("BLOCKS"), Sub(f)
                                                                ' DeleteBlock is called directly: B5 is in use, so
                                                                ' it must return False.
                                                                Assert.False(f.DeleteBlock("B5"))
                                                                C(Of Button)(f, "ButtonClose").PerformClick()
                                                            End Sub)
        A.Run(Sub() Assert.True(D.BlokCollection.Contains("B5")))
    End Sub

    ''' <summary>ATTDEF places the tag; the tag made into a block with BLOCK, INSERT gives the insert the attribute
    ''' with its default value.</summary>
    <Fact> Public Sub AttributeDefinition_TypedPoint_PlacesTheTag_InsertCarriesItsDefault()
        A.Word("ATTDEF")
        A.Run(Sub()
                  Dim f As AttributeForm = Open(Of AttributeForm)()
                  C(Of TextBox)(f, "TextTag").Text = "NO"
                  C(Of TextBox)(f, "TextDefault").Text = "1"
                  ' With the screen check off, the typed point places the tag, so no click is
                  ' needed.
                  C(Of CheckBox)(f, "CheckSpecifyOnScreen").Checked = False
                  C(Of TextBox)(f, "TextX").Text = "1" : C(Of TextBox)(f, "TextY").Text = "2"
                  C(Of Button)(f, "ButtonOK").PerformClick()
              End Sub)
        Dim t As TextObj = Assert.Single(A.Ents().OfType(Of TextObj)())
        Assert.Equal("NO", t.AttributeName)
        Assert.Equal(1, t.Origin.X, 6) : Assert.Equal(2, t.Origin.Y, 6)
        ' The tag becomes the only object of block BA, based at (0, 0).
        MakeBlock("BA", 0, 0, t)
        A.Word("INSERT")
        A.Run(Sub()
                  Dim f As BlockInsertForm = Open(Of BlockInsertForm)()
                  C(Of ComboBox)(f, "ComboBlocks").SelectedItem = "BA"
                  ' The insert dialog's other fields stay at their defaults; the click that
                  ' follows places the insert.
                  C(Of Button)(f, "ButtonOK").PerformClick()
              End Sub)
        A.Click(10, 10)
        Dim ins As BlockInsert = Assert.Single(A.Ents().OfType(Of BlockInsert)())
        Assert.Equal("1", ins.Attributes("NO").DefaultValue)
    End Sub

    ''' <summary>ATTDEF twice with the same tag: both tags are placed, and the tag is defined once.</summary>
    <Fact> Public Sub AttributeDefinition_SameTagTwice_BothPlaced()
        ' The same tag is placed twice, at x 1 and x 5.
        For Each x In {"1", "5"}
            A.Word("ATTDEF")
            A.Run(Sub()
                      Dim f As AttributeForm = Open(Of AttributeForm)()
                      C(Of TextBox)(f, "TextTag").Text = "NO"
                      C(Of CheckBox)(f, "CheckSpecifyOnScreen").Checked = False
                      C(Of TextBox)(f, "TextX").Text = x : C(Of TextBox)(f, "TextY").Text = "2"
                      C(Of Button)(f, "ButtonOK").PerformClick()
                  End Sub)
        Next
        Assert.Equal(2, A.Ents().OfType(Of TextObj)().Count(Function(t) t.AttributeName = "NO"))
        ' The drawing's attribute collection holds the tag once, however many texts carry it.
        A.Run(Sub() Assert.Equal(1, D.AttributeCollection.Count))
    End Sub

    <Fact> Public Sub AttributeEdit_PickedInsert_ValueWrittenBack()
        Dim l = A.Lines(0, 0, 2, 0)(0)
        MakeBlock("B5", 0, 0, l)
        Dim ins As BlockInsert = Nothing
        A.Run(Sub()
                  ' The insert takes the block line's own layer, colour, line type and weight.
                  ins = New BlockInsert(New Vector(10, 0, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "B5", GeometryHelpers.GetGlID, l._Layer, l._Color, l.MyLineType, l._LineWeight)
                  ins.AddAttribute(New AttributeStructureShort With {.Name = "NO", .DefaultValue = "1", .InsertPt = New Vector(0, 0, 0)})
                  D.CizimNesnesiEkleGonder(ins)
              End Sub)
        ' (11, 0) lies on the inserted copy of the line, which runs from x 10 to 12.
        Dim p As Point = A.Pixel(11, 0)
        Modal(Of AttributeForm)(Sub()
                                    CadStart("ATTPLACE")
                                    ' The canvas click picks the insert under ATTPLACE, and the
                                    ' attribute dialog opens modally inside that handler.
                                    AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseClick", D.ActiveGlControl, New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0))
                                End Sub,
                                Sub(f)
                                    Dim g = C(Of DataGridView)(f, "GridValues")
                                    ' Row 0 lists the tag in its first cell and its value in the
                                    ' second.
                                    Assert.Equal("NO", g.Rows(0).Cells(0).Value)
                                    g.Rows(0).Cells(1).Value = "2"
                                    C(Of Button)(f, "ButtonOK").PerformClick()
                                End Sub)
        ' The same BlockInsert object is checked, so the new value was written into the insert
        ' itself.
        Assert.Equal("2", ins.Attributes("NO").DefaultValue)
    End Sub

    <Fact> Public Sub MTextBar_ShownDuringMText_PicksTheCurrentStyle()
        A.Run(Sub()
                  Dim st = D.TextStyles(D.CurrentTextStyle)
                  ' Notes copies the current style's font and size, so only the name differs.
                  D.TextStyles.Add("Notes", New TextStylesInfo With {.Name = "Notes", .FontName = st.FontName, .FontSize = st.FontSize})
              End Sub)
        ' The two corners of the text box open the MText bar.
        A.Word("MTEXT") : A.Click(0, 0) : A.Click(10, -5)
        A.Run(Sub()
                  Dim f As MTextEdit = GeometryHelpers.MTextForm
                  Try
                      Dim cb = C(Of ComboBox)(f, "ComboStyle")
                      cb.SelectedItem = "Notes"
                      ' Setting SelectedItem from code does not raise SelectionChangeCommitted,
                      ' which WinForms raises only for a user's choice, so the protected method is
                      ' invoked to run its handlers.
                      GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(cb, {EventArgs.Empty})
                      Assert.Equal("Notes", D.CurrentTextStyle)
                  Finally
                      ' The bar is kept in GeometryHelpers.MTextForm, so it is hidden rather than
                      ' closed.
                      f.Hide()
                  End Try
              End Sub)
        ' Esc ends the MTEXT command still running.
        A.Esc()
    End Sub

    <Fact> Public Sub ImageManager_AttachedImagePlacedByTwoPicks()
        Dim png = IO.Path.Combine(IO.Path.GetTempPath(), "dialogtests.png")
        ' A 4 by 2 bitmap is written to the temp folder; the image name expected later is the file
        ' name without its extension.
        Using b As New Bitmap(4, 2) : b.Save(png) : End Using
        A.Word("IMAGE")
        A.Run(Sub()
                  Dim f As ImageForm = Open(Of ImageForm)()
                  f.AttachImage(png)
                  C(Of Button)(f, "ButtonInsert").PerformClick()
              End Sub)
        ' The two picks give the image's corners, (0, 0) and (4, 2).
        A.Click(0, 0) : A.Click(4, 2)
        Assert.Equal("dialogtests", Assert.Single(A.Ents().OfType(Of Images)())._ImageName)
    End Sub

    <Fact> Public Sub SymbolPalette_DoubleClickedBlock_OpensTheInsertDialogWithIt()
        MakeBlock("B4", 0, 0, A.Lines(0, 0, 1, 0))
        A.Run(Sub() Tool("ToolStripViewBlocks").PerformClick())
        A.Run(Sub()
                  ' The symbol palette's form is kept in GeometryHelpers.SembollerForm.
                  Dim list = C(Of ListBox)(GeometryHelpers.SembollerForm, "ListSymbols")
                  list.SelectedItem = "B4"
                  ' OnDoubleClick is protected, so it is invoked by reflection to run the list's
                  ' DoubleClick handlers on the selected B4.
                  GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(list, {EventArgs.Empty})
                  Dim f As BlockInsertForm = Open(Of BlockInsertForm)()
                  Assert.Equal("B4", C(Of ComboBox)(f, "ComboBlocks").SelectedItem)
                  ' The insert dialog opened by the double-click is modeless and is closed here.
                  f.Close()
              End Sub)
    End Sub

    ''' <summary>Insert > Design Center docks the design center; a block double-clicked in its tree opens the insert dialog with it.</summary>
    <Fact> Public Sub DesignCenter_InsertButton_DoubleClickedBlockOpensTheInsertDialogWithIt()
        MakeBlock("B6", 0, 0, A.Lines(0, 0, 1, 0))
        A.Run(Sub() Tool("ToolStripButtonDesignCenter").PerformClick())
        A.Run(Sub()
                  Dim dc As FormDesignCenter = GeometryHelpers.FormDesignCenter
                  Assert.True(dc.Visible)
                  ' Nodes are looked up by key, first Blocks and then the block's name.
                  Dim node As TreeNode = C(Of TreeView)(dc, "TreeContent").Nodes("Blocks").Nodes("B6")
                  ' Invoked with a click count of 2 on the node, as a real double-click on it
                  ' would be reported.
                  GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(node.TreeView, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 2, 0, 0)})
                  Dim f As BlockInsertForm = Open(Of BlockInsertForm)()
                  Assert.Equal("B6", C(Of ComboBox)(f, "ComboBlocks").SelectedItem)
                  f.Close()
                  ' The design center is closed too, so it is not left docked for later tests.
                  dc.Close()
              End Sub)
    End Sub

    <Fact> Public Sub FilletTab_RadiusTyped_UsedByTheFillet()
        Dim old = GeometryHelpers.FilletRadius
        Try
            ' Two lines: one from (-15, 0) to (-1, 0) and one from (0, 1) to (0, 15); their ends
            ' do not meet, and the fillet must join them with an arc.
            A.Lines(-15, 0, -1, 0, 0, 1, 0, 15)
            A.Word("FILLET")
            A.Run(Sub()
                      ' The radius box is in a tab control of the main window, read by reflection,
                      ' not in a dialog.
                      Dim tabs = DirectCast(A.Main.GetType().GetProperty("Vs2010TabControl1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(A.Main), TabControl)
                      C(Of TextBox)(tabs, "TextRadius").Text = "4"
                  End Sub)
            ' One click on each line; exactly one arc of the typed radius 4 must come out.
            A.Click(-12, 0) : A.Click(0, 12)
            Assert.Equal(4, Assert.Single(A.Ents().OfType(Of Arc)())._Radius, 6)
        Finally
            ' FilletRadius is a shared static, so it is put back even when the test fails.
            GeometryHelpers.FilletRadius = old
        End Try
    End Sub

    <Fact> Public Sub About_FromHelpMenu_ShowsTheVersion()
        Dim v As String = Nothing
        ' The help menu item's PerformClick shows the about box modally, and fill reads the
        ' version label before Modal closes it.
        Modal(Of AboutBox1)(Sub() Tool("ToolStripHelpAbout").PerformClick(), Sub(f) v = C(Of Label)(f, "LabelVersion").Text)
        ' Only containment is checked, so text around the version is allowed.
        Assert.Contains(AppFixture.Asm.GetName().Version.ToString(), v)
    End Sub
End Class
End Namespace
