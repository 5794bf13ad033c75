Imports ObjLib
Imports System.Reflection

Namespace App
''' <summary>Orbit, views, render modes, sheet tabs, document tabs and the block editor, each through the handler a user reaches.</summary>
<Collection("App")>
Public Class ViewportTests
    Private ReadOnly A As AppFixture
    Private Const F As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Sub New(ByVal f As AppFixture)
        A = f
        A.NewDrawing()
        A.Esc()
    End Sub

    Private Function Member(ByVal o As Object, ByVal name As String) As Object
        Dim p = o.GetType().GetProperty(name, F)
        Return If(p IsNot Nothing, p.GetValue(o), o.GetType().GetField(name, F).GetValue(o))
    End Function
    Private Sub Invoke(ByVal o As Object, ByVal name As String, ParamArray args() As Object)
        o.GetType().GetMethod(name, F).Invoke(o, args)
    End Sub

    ''' <summary>Answers each modal window (a message box or dialog) that opens from now on, from the program's thread.</summary>
    Private Shared Function Answer(ByVal act As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 200}, before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        AddHandler t.Tick, Sub()
                               Dim m As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso Not before.Contains(x))
                               If m Is Nothing Then Exit Sub
                               before.Add(m)
                               act(m)
                           End Sub
        t.Start()
        Return t
    End Function

    ''' <summary>An entry of the View tab's Forms panel, as a user reaches it (run it on the program's thread): the View
    ''' tab, then a click on the panel, which on this screen is too narrow for its tools and lists them; the path leads
    ''' through sub-lists.</summary>
    Private Function ViewTool(ParamArray path() As String) As ToolStripMenuItem
        Dim tabs As TabControl = A.Main.MainTabControl
        tabs.SelectedTab = tabs.TabPages("TabView")
        Dim p As CustomPanel = A.Main.PanelForms
        Assert.True(p.Visible, "the View tab does not show the Forms panel")
        Invoke(p, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Dim strips = CType(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), IEnumerable)
        Dim items As ToolStripItemCollection = strips.Cast(Of WeakReference)().Select(Function(w) TryCast(w.Target, ContextMenuStrip)).Last(Function(m) m IsNot Nothing AndAlso m.Visible).Items
        Dim entry As ToolStripMenuItem = Nothing
        For Each t As String In path
            entry = items.OfType(Of ToolStripMenuItem)().Single(Function(i) i.Text = t)
            items = entry.DropDownItems
        Next
        Return entry
    End Function

    ''' <summary>View > Forms > View > Orbit turns orbit on; Esc turns it off.</summary>
    <Fact> Public Sub Orbit_MenuOn_EscOff()
        A.Run(Sub() ViewTool("View", "Orbit").PerformClick())
        Assert.True(A.Doc.ORBIT)
        A.Esc()
        Assert.False(A.Doc.ORBIT)
    End Sub

    ''' <summary>The Perspective and Top buttons switch the active viewport's view (a new sheet starts in Top, wireframe);
    ''' the drawing repaints in perspective without error.</summary>
    <Fact> Public Sub Views_PerspectiveAndTopButtons()
        Dim vp = A.Doc.activePage.activeViewPort, n As Integer = A.Errors.Count
        Assert.Equal(ViewPortName.Top, vp.View) : Assert.True(vp.Wireframe)
        A.Word("LINE") : A.Typed("0,0") : A.Typed("10,10") : A.Enter()
        A.Run(Sub()
                  ViewTool("Perspective").PerformClick()
                  Assert.Equal(ViewPortName.Perspective, A.Doc.activePage.activeViewPort.View)
                  A.Doc.glControlPaint()
                  ViewTool("Top").PerformClick()
              End Sub)
        Assert.Equal(ViewPortName.Top, A.Doc.activePage.activeViewPort.View)
        Assert.Equal(n, A.Errors.Count)
    End Sub

    ''' <summary>The 3D gizmo's Move, Rotate and Scale buttons set the transform mode the gizmo draws.</summary>
    <Fact> Public Sub Gizmo_RotateScaleMove_SetTheTransformMode()
        For Each t In {Tuple.Create("Rotate", 1), Tuple.Create("Scale", 2), Tuple.Create("Move", 0)}
            A.Run(Sub() ViewTool(t.Item1).PerformClick())
            Assert.Equal(t.Item2, A.Doc.CoordinatTransMode)
        Next
    End Sub

    ''' <summary>The shading list: a shading entry turns GL lighting on in the drawing's context.</summary>
    <Fact> Public Sub RenderMode_Shading_TurnsLightingOn()
        Dim lit As Boolean
        A.Run(Sub()
                  A.Doc.ActiveGlControl.MakeCurrent()
                  OpenTK.Graphics.OpenGL.GL.Disable(OpenTK.Graphics.OpenGL.EnableCap.Lighting)
                  ViewTool("Wireframe").PerformClick() : ViewTool("Smooth").PerformClick()
                  lit = OpenTK.Graphics.OpenGL.GL.IsEnabled(OpenTK.Graphics.OpenGL.EnableCap.Lighting)
              End Sub)
        Assert.True(lit)
    End Sub

    ''' <summary>Line weights shown (LWT): a line of 0.00 mm, the layer's width, drawn after a 2.11 mm line is drawn thin.</summary>
    <Fact> Public Sub LineWeights_Shown_ThinLineAfterAHeavyOne_DrawnThin()
        A.Run(Sub() A.Doc.activePage.ActiveLineWeight = LineWeight.Lw211)
        A.Word("LINE") : A.Typed("0,0") : A.Typed("10,0") : A.Enter()
        A.Run(Sub() A.Doc.activePage.ActiveLineWeight = LineWeight.Lw000)
        A.Word("LINE") : A.Typed("0,5") : A.Typed("10,5") : A.Enter()
        A.Run(Sub()
                  A.Doc.GRID = False : A.Doc.ShowLineWeight = True
                  A.Doc.glControlPaint()
              End Sub)
        Dim p As Point = A.Pixel(5, 5)
        Assert.NotEqual(A.ViewPixels(p), A.ViewPixels(p + New Size(0, 5)))
    End Sub

    ''' <summary>On a white background (Options), a line in colour 7 on a red layer is drawn black, not white.</summary>
    <Fact> Public Sub WhiteBackground_LineInColour7_DrawnBlack()
        A.Run(Sub()
                  A.Doc.activePage.ActiveLayerIndex.color = New AciColor(1)
                  A.Doc.activePage.ActiveColorIndex = New AciColor(7)
              End Sub)
        A.Word("LINE") : A.Typed("0,5") : A.Typed("10,5") : A.Enter()
        Dim colors As GlobalSettingColors = CType(AppFixture.CallApp("App.RibbonSetup", "GlobalSettings"), GlobalSettingsStructure).Window_2D_Model_Space
        Dim bg As Vector = colors.background, p As Point = A.Pixel(5, 5)
        Dim onLine, beside As Byte()
        Try
            A.Run(Sub()
                      colors.background = New Vector(1, 1, 1) : A.Doc.GRID = False
                      A.Doc.glControlPaint()
                  End Sub)
            onLine = A.ViewPixels(p) : beside = A.ViewPixels(p + New Size(0, 5))
        Finally
            colors.background = bg
        End Try
        Assert.NotEqual(beside, onLine)
    End Sub

    ''' <summary>After an OBJ import (File > Import > OBJ File) and a click that picks a solid, Shaded and the mouse over
    ''' the view: the move's pick pass (select mode, lighting on) returns.</summary>
    <Fact> Public Sub RenderMode_ShadedAfterObjImport_MouseMoveAnswers()
        A.NewDrawing()
        A.Run(Sub() Files.Answer(AddressOf Files.MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Files.Choose(IO.Path.Combine(Files.DataFolder, "house.obj"))))
        Dim middle As New Point(A.Doc.ActiveGlControl.Width \ 2, A.Doc.ActiveGlControl.Height \ 2)
        A.Run(Sub() A.Mouse("OnMouseClick", MouseButtons.Left, middle))
        Assert.NotEmpty(A.Doc.secilen3dObjeler)
        A.Run(Sub() ViewTool("Shaded").PerformClick())
        A.Run(Sub() A.Mouse("OnMouseMove", MouseButtons.None, middle + New Size(20, 20)))
    End Sub

    ''' <summary>Sheet tabs: the "+" tab adds a layout page; a double-click and a typed name renames it; the tab's
    ''' Delete entry (answered Yes) removes it.</summary>
    <Fact> Public Sub Sheets_Add_Rename_Delete()
        Dim d = A.Doc, tabs As TabControl = d.PageTabs, n As Integer = d.ActivePages.Count
        A.Run(Sub()
                  tabs.SelectedIndex = tabs.TabPages.Count - 1
                  Invoke(d, "OnNewTabClicked", tabs, EventArgs.Empty)
              End Sub)
        Assert.Equal(n + 1, d.ActivePages.Count)
        Dim added As String = d.ActiveTab
        Assert.Equal(added, tabs.SelectedTab.Text)
        Assert.Equal("+", tabs.TabPages(tabs.TabPages.Count - 1).Text)
        A.Run(Sub()
                  Invoke(d, "OnTabDoubleClick", tabs, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
                  d.TabTextControl.Text = "Plan A"
                  Invoke(d, "tabtextControlKeyDown1", d.TabTextControl, New KeyEventArgs(Keys.Enter))
              End Sub)
        Assert.True(d.ActivePages.ContainsKey("Plan A")) : Assert.False(d.ActivePages.ContainsKey(added))
        Assert.Equal("Plan A", tabs.SelectedTab.Text)
        Dim asked As String = Nothing
        A.Run(Sub()
                  Using t = Answer(Sub(m)
                                       asked = m.Text
                                       m.DialogResult = DialogResult.Yes
                                   End Sub)
                      d.TabSil()
                  End Using
              End Sub)
        Assert.NotNull(asked)
        Assert.Equal(n, d.ActivePages.Count) : Assert.False(d.ActivePages.ContainsKey("Plan A"))
        Assert.Equal(d.ActiveTab, tabs.SelectedTab.Text)
    End Sub

    ''' <summary>Document tabs: with three drawings open, Close All But This on the selected tab leaves only that one;
    ''' Close on it closes it; the "+" tab then opens a new drawing, which enables the navigator's buttons again.</summary>
    <Fact> Public Sub DocumentTabs_CloseOthers_Close()
        A.NewDrawing() : Dim keep = A.NewDrawing()
        Dim dtabs As TabControl = CType(Member(A.Main, "TabDrawingForms"), TabControl)
        A.Run(Sub()
                  dtabs.SelectedTab = dtabs.TabPages.Cast(Of TabPage)().First(Function(t) t.Text = keep.Text)
                  ' Drawings left changed by other tests ask to save: No.
                  Using t = Answer(Sub(m) m.DialogResult = DialogResult.No)
                      Invoke(A.Main, "CloseOtherTabForms")
                  End Using
              End Sub)
        Assert.Equal(keep, Assert.Single(A.Main.MdiChildren.OfType(Of AlnoRen.Form1)()))
        Assert.Equal({keep.Text, "+"}, dtabs.TabPages.Cast(Of TabPage)().Skip(1).Select(Function(t) t.Text).ToArray())
        A.Run(Sub()
                  dtabs.SelectedTab = dtabs.TabPages.Cast(Of TabPage)().First(Function(t) t.Text = keep.Text)
                  Invoke(A.Main, "CloseMatchingTabForm")
              End Sub)
        Assert.True(keep.IsDisposed)
        A.Run(Sub() dtabs.SelectedTab = dtabs.TabPages.Cast(Of TabPage)().Last())
        Dim made = Assert.Single(A.Main.MdiChildren.OfType(Of AlnoRen.Form1)())
        Assert.Equal(made.Text, dtabs.SelectedTab.Text)
        A.Run(Sub() Assert.True(Application.OpenForms.OfType(Of AlnoRen.NavigateForm)().Single().Controls.OfType(Of ToolStrip)().Single().Items.OfType(Of ToolStripButton)().All(Function(b) b.Enabled)))
    End Sub

    ''' <summary>Block editor: BLOCKS, the block picked and Edit opens the editor tab; a LINE drawn goes into the block;
    ''' Save and Close Block Editor closes the tab and the block definition holds the line.</summary>
    <Fact> Public Sub BlockEditor_AddLine_SaveClose()
        Dim blk As Block = Nothing
        A.Run(Sub()
                  Dim d = A.Doc, p = d.activePage
                  blk = New Block With {.Name = "B1", .ID = Class1.GetGlID, .Scale = New Vector(1, 1, 1)}
                  Dim l As New Line(New Vector(0, 0, 0), New Vector(5, 0, 0), 1, 0, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                  blk.AddEntity(l, blk.Origin)
                  blk.Draw()
                  d.BlokCollection.Add(blk, blk.Name)
              End Sub)
        A.Run(Sub()
                  Using t = Answer(Sub(m)
                                       Dim tv = CType(m.Controls.Find("TreeView1", True).Single(), TreeView)
                                       tv.SelectedNode = tv.Nodes.Find("B1", True).Single()
                                       CType(m.Controls.Find("ButtonEdit", True).Single(), Button).PerformClick()
                                   End Sub)
                      AppFixture.CallApp("App.CadCommandHelper", "StartCommand", "BLOCKS")
                  End Using
              End Sub)
        Assert.True(A.Doc.BlockEditBaslandi)
        Dim bar As TabControl = CType(Member(A.Main, "Vs2010TabControl1"), TabControl)
        Dim page As TabPage = bar.TabPages("TabBlockEdit")
        Assert.NotNull(page)
        A.Word("LINE") : A.Typed("0,0") : A.Typed("0,5") : A.Enter()
        A.Run(Sub() page.Controls.OfType(Of ToolStrip)().Single().Items("ToolStripButtonClose").PerformClick())
        Assert.False(A.Doc.BlockEditBaslandi)
        Assert.False(bar.TabPages.ContainsKey("TabBlockEdit"))
        Assert.Equal(2, blk.Objects.Count)
    End Sub
End Class
End Namespace
