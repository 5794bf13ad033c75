Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources

Namespace App
''' <summary>
''' The drawing document's GL view events (wired by Form1's InitializeComponent and routed by Form1's handlers).
''' Each handler works on the document that owns the control and hands the work to the routines that hold it:
''' painting and the saved background (Form1), snapping (SnapEngine), the command chain (CadCommandHelper),
''' picking and window selection (EntityCommands, CanvasDrawing), panning (Form1.panMiddle) and zoom (ZoomHelper).
''' </summary>
Module CanvasEventHandlers
    ''' <summary>A press that moved more than this many pixels is a window drag, not a click.</summary>
    Private Const DragPixels As Integer = 3
    Private _dragged As Boolean
    ''' <summary>Pan mode (the context menu's Pan) as it was at the press: a middle-button drag pans only while held.</summary>
    Private _panMode As Boolean

    Private Function DocOf(ByVal sender As Object) As AlnoRen.Form1
        Dim c As Control = TryCast(sender, Control)
        Dim f As AlnoRen.Form1 = If(c Is Nothing, Nothing, TryCast(c.FindForm(), AlnoRen.Form1))
        Return If(f, RibbonSetup.MainForm)
    End Function

    ''' <summary>True while a click should pick objects rather than give a point: no command, or a command asking for objects.</summary>
    Private Function PicksObjects(ByVal doc As AlnoRen.Form1) As Boolean
        If doc.DrawingMode = 0 Then Return True
        Dim s As String = RibbonSetup.EmptySetting
        Return s = StringTable.StateAwaitSelection() OrElse s = StringTable.GetModeString() OrElse s = StringTable.CachedString430() OrElse
            s = StringTable.CachedString433() OrElse s = StringTable.CachedString649() OrElse s = StringTable.CachedString543() OrElse s = StringTable.CachedString533()
    End Function

    ''' <summary>The entity of EntityCommands.HitHandles(i): the pick under the cursor, or a hit of the window.</summary>
    Private Function HitEntity(ByVal i As Integer) As Entity
        Return CType(Runtime.InteropServices.GCHandle.FromIntPtr(EntityCommands.HitHandles(i)).Target, Entity)
    End Function

    ''' <summary>GL setup when the control is created: states the drawing code expects, then the first layout and paint.</summary>
    Public Sub InitializeGl(ByVal sender As Object, ByVal e As EventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing Then Exit Sub
        doc.ActiveGlControl = doc.SimpleOpenGlControl1
        doc.ActiveGlControl.MakeCurrent()
        Gl.glShadeModel(Gl.GL_SMOOTH)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
        Gl.glEnable(Gl.GL_DEPTH_TEST)
        doc.glInitialized = True
        doc.resizeForm()
    End Sub

    Public Sub OnGlControlResize(ByVal sender As Object, ByVal e As EventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc IsNot Nothing Then doc.resizeForm()
    End Sub

    ''' <summary>Paint: the scene, then the background copy that the cursor overlay is drawn on.</summary>
    Public Sub OnGlControlIdle(ByVal sender As Object, ByVal e As EventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing OrElse Not doc.glInitialized OrElse doc.activePage Is Nothing Then Exit Sub
        If Not doc Is RibbonSetup.MainForm Then Exit Sub
        doc.ActiveGlControl.MakeCurrent()
        doc.glControlPaint()
        doc.savebackgroundimage()
    End Sub

    Public Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing Then Exit Sub
        doc.ActiveGlControl.Focus()
        doc.GlControlActive = True
        doc.MouseWinPt = New Vector(e.X, e.Y, 0)
        doc.CurMouseWinPt = e.Location
        doc.MousePt = CanvasDrawing.PickWorldPoint(e.X, e.Y, doc.activePage.activeViewPort)
        _dragged = False
        _panMode = doc.pan
        ' A press on the Move, Rotate or Scale gizmo of picked solids (PickAtPoint: HitIndex 9080 to 9091, four a gizmo:
        ' X, Y, Z, centre) starts that edit (modes 1500, 1501, 1505) from the press point along the axis (DrawingMode_alt
        ' 1 to 3, the centre 4); the drag shows it (DrawOverlay) and the release gives its second point.
        If e.Button = MouseButtons.Left AndAlso doc.DrawingMode = 0 AndAlso doc.secilen3dObjeler.Count > 0 AndAlso Not doc.ORBIT Then
            EntityCommands.PickAtPoint(e.X, e.Y)
            If EntityCommands.HitIndex < 9080 Then Exit Sub
            doc.DrawingMode = {1500, 1501, 1505}(doc.CoordinatTransMode)
            doc.DrawingMode_alt = (EntityCommands.HitIndex - 9080) Mod 4 + 1
            EntityCommands.HitIndex = 0
            doc.CadPolylinePoints = New PolylineVertex(1) {}
            doc.CadPolylinePoints(1).Location = doc.MousePt
            RibbonSetup.EmptySetting = StringTable.CachedString556()
            _dragged = True
        End If
    End Sub

    Public Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing OrElse Not doc.glInitialized OrElse doc.activePage Is Nothing Then Exit Sub
        doc.CurMouseWinPt = e.Location
        doc.CadPointWin = e.Location
        Dim p As Vector = CanvasDrawing.PickWorldPoint(e.X, e.Y, doc.activePage.activeViewPort)
        doc.RawCoord = p
        doc.newMousePt = p
        If doc.ORBIT AndAlso e.Button = MouseButtons.Left Then
            ' Orbit (View > Forms > View > Orbit; Esc ends it): a left drag turns the view (SceneRenderer's perspective
            ' turns by RotationAngle), a quarter of a degree a pixel: across about Z, up and down about X.
            doc.activePage.activeViewPort.RotationAngle += New Vector(e.Y - doc.MouseWinPt.Y, 0, e.X - doc.MouseWinPt.X) / 4
            doc.MouseWinPt = New Vector(e.X, e.Y, 0)
            doc.glControlPaint()
            doc.savebackgroundimage()
            Exit Sub
        End If
        If e.Button = MouseButtons.Middle OrElse (doc.pan AndAlso e.Button = MouseButtons.Left) Then
            doc.panMiddle(e)
            Exit Sub
        End If
        Dim snapPt As Vector = p
        doc.OsnapNoktaVar = SnapEngine.ResolveSnapPoint(e.X, e.Y, p, doc.OsnapType, snapPt)
        If doc.OsnapNoktaVar OrElse snapPt <> p Then doc.newMousePt = snapPt
        If e.Button = MouseButtons.Left AndAlso PicksObjects(doc) AndAlso
           (Math.Abs(e.X - doc.MouseWinPt.X) > DragPixels OrElse Math.Abs(e.Y - doc.MouseWinPt.Y) > DragPixels) Then
            _dragged = True
            CanvasDrawing.DrawSelectionWindow(e)
            Exit Sub
        End If
        ' The coordinates in the viewport's style (CoordinatStatusGoster: 0 distance<angle from the tracking point, 1 x, y, z), none while switched off.
        If Not doc.activePage.activeViewPort.KoordinatStyleOFF Then doc.CoordinatStatusGoster(If(doc.activePage.activeViewPort.KoordinatStyle = CoordType.Polar, 0, 1))
        ' Extend previews and extends the entity under the cursor (SnapEngine picks it only for the other single-pick modes).
        If RibbonSetup.EmptySetting = StringTable.CachedString433() Then EntityCommands.PickEntitiesAt(e.X, e.Y, RibbonSetup.GlobalSettings.Selection_PickboxSize, RibbonSetup.GlobalSettings.Selection_PickboxSize, 0, 0, False, Nothing, 0)
        ' A gizmo drag's preview (UcsGizmoRenderer.DrawSelectedSolids) turns by the mouse's way from the press point.
        CanvasDrawing.DrawOverlay(If(_dragged AndAlso e.Button = MouseButtons.Left, New Point(doc.MouseWinPt.X, doc.MouseWinPt.Y), e.Location), doc.newMousePt)
    End Sub

    ''' <summary>The end of a press: a window drag selects what the window holds (extend: extends each entity it crosses;
    ''' zoom window: zooms to it); a pan leaves the new view saved.</summary>
    Public Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing OrElse Not doc.glInitialized Then Exit Sub
        If doc.IsPanning Then
            doc.IsPanning = False
            If e.Button = MouseButtons.Middle AndAlso Not _panMode Then doc.pan = False : doc.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
            doc.CizimListUpdate(0)
            doc.glControlPaint()
            doc.savebackgroundimage()
        ElseIf _dragged AndAlso doc.DrawingMode_alt > 0 AndAlso RibbonSetup.EmptySetting = StringTable.CachedString556() Then
            ' The end of a gizmo drag: the release point finishes the edit, which leaves the axis.
            doc.CadPolyPtEkle(doc.newMousePt)
            CadCommandHelper.HandleCommand(StringTable.BJ())
            doc.DrawingMode_alt = 0
        ElseIf _dragged AndAlso e.Button = MouseButtons.Left Then
            doc.CurMouseWinPt = e.Location
            If doc.ZOOM_OUT Then
                ' Zoom window (Z, the navigator's button): the dragged window fills the view.
                doc.ZOOM_OUT = False
                ZoomHelper.ZoomToExtents(doc.MousePt, CanvasDrawing.PickWorldPoint(e.X, e.Y, doc.activePage.activeViewPort))
            ElseIf RibbonSetup.EmptySetting = StringTable.CachedString433() Then
                Dim releasePt As Vector = CanvasDrawing.PickWorldPoint(e.X, e.Y, doc.activePage.activeViewPort)
                For i As Integer = 0 To EntityCommands.HitHandles.Count - 1
                    SelectionPicker.PickEntityInWindow(doc.MousePt, releasePt, HitEntity(i), False)
                Next
            Else
                CanvasDrawing.DrawSelectionRectangle(e.Location)
            End If
        End If
    End Sub

    ''' <summary>Left click: picks objects when no point is asked for (trim: cuts the piece picked; extend: extends the
    ''' entity picked), else gives the (snapped) point to the command. Right click: Enter during a command, else the
    ''' selection's context menu.</summary>
    Public Sub OnMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim doc As AlnoRen.Form1 = DocOf(sender)
        If doc Is Nothing OrElse Not doc.glInitialized Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If _dragged OrElse doc.pan OrElse doc.ORBIT Then Exit Sub
            If RibbonSetup.EmptySetting = StringTable.CachedString433() Then
                If EntityCommands.HitHandles.Count > 0 Then SelectionPicker.PreviewEntityDirection(doc.newMousePt, doc.newMousePt, HitEntity(0), False)
            ElseIf doc.DrawingMode = 0 AndAlso EntityCommands.SelectGripsNear(e.X, e.Y, e.X, e.Y, Control.ModifierKeys = Keys.Control, doc.newMousePt, 0) Then
                DrawingCommands.BeginPolylineDrawing()
            ElseIf PicksObjects(doc) Then
                Dim box As Integer = Math.Max(1, RibbonSetup.GlobalSettings.Selection_PickboxSize)
                EntityCommands.SelectInRegion(e.X, e.Y, box, box, False, Control.ModifierKeys = Keys.Shift)
                If doc.DrawingMode = 1508 AndAlso RibbonSetup.EmptySetting = StringTable.CachedString430() Then SelectionOps.TrimSelectedEntities()
            Else
                doc.CadPolyPtEkle(doc.newMousePt)
                ' The block's base point (mode 200, BlockDefinition's Pick point) has no step in HandleCommand's chain.
                If doc.DrawingMode = 200 Then CadCommandHelper.DispatchDrawingCommand() Else CadCommandHelper.HandleCommand(StringTable.BJ())
            End If
        ElseIf e.Button = MouseButtons.Right Then
            If doc.DrawingMode <> 0 Then
                My.Forms.MainForm.Menuentergirisi()
            ElseIf doc.activePage.SecilenCizgiler.Count > 0 Then
                My.Forms.MainForm.contextMenuSelected.Show(doc.ActiveGlControl, e.Location)
            Else
                ' The Repeat entry names the last command; HandleToolsMenuClick starts its second word.
                Dim r As ToolStripMenuItem = My.Forms.MenuForm.RepeatLastCommandMenuItem
                If doc.LastCommand.Count > 0 Then r.Text = Split(r.Text, " ")(0) & " " & doc.LastCommand(doc.LastCommand.Count)
                My.Forms.MainForm.contextMenuNoSelected.Show(doc.ActiveGlControl, e.Location)
            End If
        End If
    End Sub

    ''' <summary>The wheel zooms about the point under the cursor (CanvasDrawing.HandleMouseWheelZoom); the view is then drawn anew.</summary>
    Public Sub OnMouseWheel(ByVal e As MouseEventArgs)
        Dim doc As AlnoRen.Form1 = RibbonSetup.MainForm
        If doc Is Nothing OrElse Not doc.glInitialized OrElse e.Delta = 0 Then Exit Sub
        ' The routine's first picks read the GL matrices: the view's own, not what the last drawing left.
        doc.ActiveGlControl.MakeCurrent()
        SceneRenderer.ApplyViewport(doc.activePage.activeViewPort)
        CanvasDrawing.HandleMouseWheelZoom(e)
        SceneRenderer.ApplyViewport(doc.activePage.activeViewPort)
        doc.CizimListUpdate(0)
        doc.glControlPaint()
        doc.savebackgroundimage()
    End Sub

    ''' <summary>While a text waits for its letters (modes 2020 to 2024), letter, digit, space, Backspace and Delete keys
    ''' edit the draft text and Enter ends it as in the command box; other keys go to the command keys.</summary>
    Public Sub OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If RibbonSetup.MainForm Is Nothing Then Exit Sub
        Dim m As Integer = RibbonSetup.MainForm.DrawingMode, k As Keys = e.KeyCode
        If (m = 2020 Or m = 2022 Or m = 2023 Or m = 2024) AndAlso RibbonSetup.EmptySetting = StringTable.CachedString633() Then
            ' The command box's Enter shows the next line's prompt and focuses the box (SetCommandLineText): the view
            ' keeps the focus, so that the next line's letters come here too.
            If k = Keys.Enter Then My.Forms.MainWindow.TextBoxKomutGirisi_KeyDown(sender, e) : RibbonSetup.MainForm.ActiveGlControl.Focus() : Exit Sub
            If k = Keys.Back Or k = Keys.Delete Or k = Keys.Space Or (k >= Keys.D0 And k <= Keys.Z) Then
                CadCommandHelper.SetCommandLineText(StringTable.CachedString661(), k, If(k = Keys.Back Or k = Keys.Delete, "", If(e.Shift, ChrW(k), LCase(ChrW(k)))))
                e.SuppressKeyPress = True : Exit Sub
            End If
        End If
        CadCommandHelper.HandleKeyDown(e)
    End Sub

    ''' <summary>Key releases change nothing on the canvas.</summary>
    Public Sub OnKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
    End Sub

    ''' <summary>The drafting-aid function keys (F1 to F12) from any box of the document; other keys are left alone.</summary>
    Public Sub ToggleStatusKeys(ByVal e As KeyEventArgs)
        If RibbonSetup.MainForm Is Nothing Then Exit Sub
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then CadCommandHelper.HandleKeyDown(e)
    End Sub

    ''' <summary>Files dragged over the view are accepted as a copy.</summary>
    Public Sub OnDragOver(ByVal sender As Object, ByVal e As DragEventArgs)
        If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
End Module
End Namespace
