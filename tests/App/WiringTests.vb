Imports System.Reflection
Imports ObjLib

Namespace App
''' <summary>
''' Jobs reached through the handlers that MainForm.InitializeComponent wires with AddHandler (no Handles clause),
''' each from the real control of the running program.
''' </summary>
<Collection("App")>
Public Class WiringTests
    Private ReadOnly A As AppFixture
    Private ReadOnly D As AlnoRen.Form1

    Public Sub New(ByVal f As AppFixture)
        A = f
        D = A.NewDrawing()
        A.Esc()
    End Sub

    Private Function Item(ByVal name As String) As ToolStripItem
        Return CType(A.Main.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(A.Main), ToolStripItem)
    End Function

    Private Shared Sub Raise(ByVal it As ToolStripItem, ByVal method As String, ByVal e As EventArgs)
        GetType(ToolStripItem).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(it, {e})
    End Sub

    ''' <summary>The ribbon's Paste button (ToolClipboardPaste): a click on its button part pastes the copied selection at
    ''' the view's centre (MainForm.OnCenterViewIdleClick); with the pointer over its arrow (OnPanelMouseMove, x past 20)
    ''' the click only opens the drop-down, and leaving the button (OnPointerLeavePanel) clears that.</summary>
    <Fact> Public Sub PasteButton_PastesAtTheViewCentre_NotFromTheArrow()
        A.Word("LINE") : A.Typed("0,0") : A.Typed("2,0") : A.Enter()
        Dim centre As Vector
        A.Run(Sub()
                  Dim src = D.activePage.LayerCollection.Values.SelectMany(Function(l) l.CollectionEntities.Cast(Of IntPtr)()).Single()
                  D.activePage.SecilenCizgiler.Add(src)
                  D.newMousePt = New Vector(0, 0, 0)
                  Item("ToolClipboardCopy").PerformClick()
                  D.ActiveGlControl.MakeCurrent()
                  centre = CType(AppFixture.CallApp("App.CanvasDrawing", "PickWorldPoint", CInt(D.ActiveGlControl.Width / 2), CInt(D.ActiveGlControl.Height / 2), D.activePage.activeViewPort), Vector)
                  Dim paste = Item("ToolClipboardPaste")
                  Raise(paste, "OnMouseEnter", EventArgs.Empty)
                  Raise(paste, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 30, 5, 0))
                  paste.PerformClick()
              End Sub)
        Assert.Single(A.Ents())
        A.Run(Sub()
                  Dim paste = Item("ToolClipboardPaste")
                  Raise(paste, "OnMouseLeave", EventArgs.Empty)
                  paste.PerformClick()
              End Sub)
        Dim pasted = A.Ents().OfType(Of Line)().Single(Function(l) Math.Abs(l.StartPt.X) > 0.000001 OrElse Math.Abs(l.StartPt.Y) > 0.000001)
        Assert.Equal(2, A.Ents().Count)
        Assert.Equal(centre.X, pasted.StartPt.X, 6) : Assert.Equal(centre.Y, pasted.StartPt.Y, 6)
        Assert.Equal(centre.X + 2, pasted.EndPt.X, 6)
    End Sub

    ''' <summary>The File menu's Recent Files entry itself (ToolStripMenuItem34, MainForm.OpenRecentDocument) runs the
    ''' open command word: the Open dialog shows (and is cancelled here).</summary>
    <Fact> Public Sub RecentFilesEntry_ShowsTheOpenDialog()
        Dim shown As Form = Nothing
        A.Run(Sub()
                  Dim t As New Timer With {.Interval = 200}
                  AddHandler t.Tick, Sub()
                                         Dim f = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                         If f Is Nothing Then Exit Sub
                                         t.Stop() : shown = f
                                         f.DialogResult = DialogResult.Cancel : f.Close()
                                     End Sub
                  t.Start()
                  Try
                      Item("ToolStripMenuItem34").PerformClick()
                  Finally
                      t.Dispose()
                      Application.UseWaitCursor = False
                  End Try
              End Sub)
        Assert.NotNull(shown)
        Assert.Equal("Open", shown.Text)
    End Sub

    ''' <summary>The Home tab at start: its panels side by side (a panel that no code sets up, Map, must not stop the layout).</summary>
    <Fact> Public Sub HomeTab_PanelsSideBySide()
        Dim l As Integer = 0
        A.Run(Sub() l = A.Main.PanelModify.Left)
        Assert.True(l > 0, "the Modify panel lies over the Draw panel")
    End Sub

    ''' <summary>The Format panel holds all its tools, with their texts in the current language, none on the overflow.</summary>
    <Fact> Public Sub FormatPanel_ShowsAllItsTools()
        Dim hidden As String = ""
        A.Run(Sub()
                  Dim p As CustomPanel = A.Main.PanelFormatFormat
                  For Each it As ToolStripItem In p.Controls.OfType(Of ToolStrip)().First().Items
                      If it.Placement <> ToolStripItemPlacement.Main OrElse it.Bounds.Right > p.Width Then hidden &= it.Text & " "
                  Next
              End Sub)
        Assert.Equal("", hidden)
    End Sub

    ''' <summary>The ribbon's File tab (MainForm.OnTabDrawingFormsSelecting moves the selection on to Home at once), then the
    ''' Format tab: only the Format page is shown, not the File tab's empty page over it.</summary>
    <Fact> Public Sub RibbonFileTab_ThenFormat_ShowsTheFormatPage()
        Dim tabs As TabControl = A.Main.MainTabControl
        A.Run(Sub()
                  tabs.SelectedIndex = 0
                  tabs.SelectedTab = tabs.TabPages("TabFormat")
                  Assert.Equal({"TabFormat"}, tabs.TabPages.Cast(Of TabPage)().Where(Function(p) p.Visible).Select(Function(p) p.Name))
              End Sub)
    End Sub

    ''' <summary>The Format strip's Units button (tag UNITS, MainForm.HandleToolbarMenuAction) opens the units dialog.</summary>
    <Fact> Public Sub FormatUnitsButton_OpensTheUnitsDialog()
        Dim shown As List(Of String) = Nothing
        A.Run(Sub()
                  Dim strip As ToolStrip = CType(A.Main.GetType().GetProperty("ToolStripFormat", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(A.Main), ToolStrip)
                  Dim units As ToolStripItem = strip.Items.Cast(Of ToolStripItem)().Single(Function(i) "UNITS".Equals(i.Tag))
                  shown = Files.Answer(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(strip, {New ToolStripItemClickedEventArgs(units)}), Sub(f) f.Close())
              End Sub)
        Assert.Equal({"UnitForm"}, shown)
    End Sub

    ''' <summary>Home > Layers > Layer Properties (ToolLayer) opens the layer manager, as Format > Layer does.</summary>
    <Fact> Public Sub LayerPropertiesButton_OpensTheLayerManager()
        Dim shown As Boolean
        A.Run(Sub()
                  Item("ToolLayer").PerformClick()
                  Dim f = Application.OpenForms.OfType(Of LayerForm)().SingleOrDefault(Function(x) x.Visible)
                  shown = f IsNot Nothing
                  If shown Then f.Close()
              End Sub)
        Assert.True(shown)
    End Sub
End Class
End Namespace
