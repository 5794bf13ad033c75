' Turns one command word into a change of drawing state on the shared main form, or opens a form
' or tab page for it. Option Compare Text makes the Select Case matching below case-insensitive.
' Most branches follow the same order: record the command with LastCommandEkle, set DrawingMode
' and often DrawingMode_alt, reset CadPolylinePoints, write a prompt with SetCommandLineText, and
' set RibbonSetup.EmptySetting. The function returns 1 when a branch handles the word. It returns
' 0 when no Case matches, and also when the block-insert branch finds no such block.
Option Compare Text

Imports Tao.OpenGl
Imports App.Resources
Imports ObjLib.GeometryHelpers

Namespace App
Partial Module CadCommandHelper

    ''' <summary>
    ''' Cases are tested from the top, so a word listed under more than one Case only ever reaches
    ''' the first one. Because of Option Compare Text, typing "Line" or "LINE" picks the same
    ''' branch. Falling out of the Select without a Return gives the Integer default of 0, the same
    ''' result as Case Else.
    ''' </summary>
    Private Function ExecuteCommand2(w As String) As Integer

        Select Case w

            Case StringTable.GetString124
                ' DrawingMode goes back to 0. New PolylineVertex(0) {} has upper bound 0, so this
                ' "reset" leaves a one-element array, not an empty one; every branch below that
                ' clears the points uses the same form.
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString144) & StringTable.GetString145) : RibbonSetup.MainForm.DrawingMode = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString146, StringTable.GetString147, StringTable.GetString148, StringTable.GetString149
                ' This branch only copies the selected entity's text. It leaves DrawingMode and
                ' the prompt as they were.
                CopySelectedEntityText() : Return 1
            Case StringTable.GetString150, StringTable.GetString151, StringTable.GetString152, StringTable.GetString153, StringTable.GetString154, StringTable.GetString155
                ' The typed word itself is passed on, so RunEntityCommand can tell the polyline
                ' aliases apart. PendingState is cleared only after that call returns.
                PolylineCommandModule.RunEntityCommand(ObjLib.EntityType.Polyline, w, 0) : RibbonSetup.PendingState = Nothing : Return 1
            Case StringTable.GetString156, StringTable.GetString156, StringTable.GetString157
                ' PolylinePreview is shared between commands, so its fill and closed flags are
                ' cleared here. Otherwise a circle preview would keep the flags of whatever used
                ' the preview last.
                PolylineCommandModule.RunEntityCommand(ObjLib.EntityType.Circle, w, 0) : RubberBandPreview.PolylinePreview._Filled = False : RubberBandPreview.PolylinePreview._Closed = False : Return 1
            Case StringTable.GetString158, StringTable.GetString159
                ' DrawingMode and DrawingMode_alt are both set to 2, and the prompt is written
                ' before the centre check below.
                RibbonSetup.MainForm.LastCommandEkle(w) : RubberBandPreview.PolylinePreview._Filled = False : RubberBandPreview.PolylinePreview._Closed = False : RibbonSetup.MainForm.DrawingMode = 2 : RibbonSetup.MainForm.DrawingMode_alt = 2 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                ' When PolygonCenterScreenON is False, the array grows to two slots (upper bound
                ' 1). Slot 1 gets PolygonCenter copied one component at a time, and slot 0 keeps
                ' its default value. When the flag is True, the points array is left as it was.
                If PolygonCenterScreenON = False Then
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {} : RibbonSetup.MainForm.CadPolylinePoints(1).Location.X = PolygonCenter.X : RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y = PolygonCenter.Y : RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z = PolygonCenter.Z
                End If
                Return 1
            Case StringTable.GetString161, StringTable.GetString162, StringTable.GetString163, StringTable.GetString164
                ' Mode 133 starts from a one-vertex points array. EmptySetting uses GetString166,
                ' the value most drawing branches below also use.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 133 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString165) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString167, StringTable.GetString168, StringTable.GetString167, StringTable.GetString169, StringTable.GetString170
                ' DrawingMode_alt goes back to drawingmode_alt_last only when
                ' drawingmode_alt_yapildi is set. Otherwise it keeps whatever value an earlier
                ' command left in it.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.EmptySetting = StringTable.GetString166 : RibbonSetup.MainForm.DrawingMode = 3 : If RibbonSetup.MainForm.drawingmode_alt_yapildi Then RibbonSetup.MainForm.DrawingMode_alt = RibbonSetup.MainForm.drawingmode_alt_last 'yani orjinali
                ' HighlightCommands runs after SetCommandLineText, so GetCommandLineText returns
                ' the prompt that was just written. Flag_Polyline and the preview flags are reset
                ' before the fresh points array is assigned.
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString171) & StringTable.GetString145) : HighlightCommands(GetCommandLineText()) : RibbonSetup.MainForm.Flag_Polyline = 0 : RubberBandPreview.PolylinePreview._Filled = False : RubberBandPreview.PolylinePreview._Closed = False : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString172
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 11 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : Return 1
            Case StringTable.GetString173
                ' The five words from GetString173 to GetString177 all enter mode 18 with the same
                ' prompt. They differ only in DrawingMode_alt, which runs 0, 1, 2, 3 and 4 in that
                ' order.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 18 : RibbonSetup.MainForm.DrawingMode_alt = 0 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                HighlightCommands(GetCommandLineText()) : Return 1
            Case StringTable.GetString174
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 18 : RibbonSetup.MainForm.DrawingMode_alt = 1 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                HighlightCommands(GetCommandLineText()) : Return 1
            Case StringTable.GetString175
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 18 : RibbonSetup.MainForm.DrawingMode_alt = 2 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                HighlightCommands(GetCommandLineText()) : Return 1
            Case StringTable.GetString176
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 18 : RibbonSetup.MainForm.DrawingMode_alt = 3 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                HighlightCommands(GetCommandLineText()) : Return 1
            Case StringTable.GetString177
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 18 : RibbonSetup.MainForm.DrawingMode_alt = 4 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                HighlightCommands(GetCommandLineText()) : Return 1
            ' BasePt is taken from newMousePt before ShowBlockForm opens, so the form starts with
            ' the last mouse position as the block's base point.
            Case StringTable.GetString178, StringTable.GetString179, StringTable.GetString180
                ' block script commandi bu
                ObjLib.BlockDefinition.BasePt = RibbonSetup.MainForm.newMousePt : ObjLib.GeometryHelpers.ShowBlockForm() : Return 1
            Case StringTable.GetString181
                ' Block editing runs in its own page, which is added to Vs2010TabControl1 of the
                ' main window.
                ObjLib.GeometryHelpers.BlockEditTabPageEkle(My.Forms.MainWindow.Vs2010TabControl1) : Return 1
            Case StringTable.GetString182
                ' Closing block edit: unless selectedBlockName equals GetString122, the named
                ' block is looked up in BlokCollection. If the lookup gives an object, the block
                ' is redrawn and then its bounding box is updated.
                Dim blkname As String = RibbonSetup.MainForm.selectedBlockName
                If Not blkname = StringTable.GetString122 Then
                    Dim blk = CType(RibbonSetup.MainForm.BlokCollection(blkname), ObjLib.Block)
                    If Not blk Is Nothing Then
                        blk.Draw() : blk.bboxupdate()
                    End If
                End If
                ' BlockEditBaslandi is cleared whether or not a block was found.
                RibbonSetup.MainForm.BlockEditBaslandi = False
                ' The page is found by its key GetString183, and the loop then removes the page
                ' with the same Name. Exit For right after Remove is required, because a For Each
                ' cannot go on over a collection that has just changed.
                Dim cnt As TabPage = My.Forms.MainWindow.Vs2010TabControl1.TabPages(StringTable.GetString183)
                For Each t As TabPage In My.Forms.MainWindow.Vs2010TabControl1.TabPages
                    If t.Name = cnt.Name Then
                        My.Forms.MainWindow.Vs2010TabControl1.TabPages.Remove(t)
                        t = Nothing
                        Exit For
                    End If
                Next
                ' After the removal, the second page (index 1) is selected. At least two pages
                ' must still be there, or Item(1) throws.
                My.Forms.MainWindow.Vs2010TabControl1.SelectedTab = My.Forms.MainWindow.Vs2010TabControl1.TabPages.Item(1)
                Return 1
            Case StringTable.GetString184
                ' This is the same lookup as the close branch above, but it only refreshes the
                ' bounding box and does not redraw. It then clears BlockEditBaslandi and opens the
                ' block manager.
                Dim blkname As String = RibbonSetup.MainForm.selectedBlockName
                If Not blkname = StringTable.GetString122 Then
                    Dim blk = CType(RibbonSetup.MainForm.BlokCollection(blkname), ObjLib.Block)
                    If Not blk Is Nothing Then
                        blk.bboxupdate()
                    End If
                End If
                RibbonSetup.MainForm.BlockEditBaslandi = False
                ObjLib.GeometryHelpers.ShowBlockManagerForm() : Return 1
            Case StringTable.GetString185
                ' Mode 2035 resets CommandCounter and Flag_Polyline together with the points.
                ' EmptySetting takes GetString139, like the dimension branches further down.
                RibbonSetup.MainForm.DrawingMode = 2035 : RibbonSetup.MainForm.DrawingMode_alt = 0 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString186) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : CommandCounter = 0 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString187
                ' This branch only opens the attribute form and changes no drawing state.
                ObjLib.GeometryHelpers.ShowAttributeForm() : Return 1
            Case StringTable.DesignCenterWord
                ' The design center is docked at the left, built anew as the blocks palette is (MainForm.ShowSymbolDockContent).
                If ObjLib.GeometryHelpers.FormDesignCenter IsNot Nothing Then ObjLib.GeometryHelpers.FormDesignCenter.Close() : ObjLib.GeometryHelpers.FormDesignCenter = Nothing
                ' The Show call depends on ShowDesignCenter having assigned FormDesignCenter
                ' again. The form is then docked on the left of the main window's dockPanel
                ' through the WeifenLuo docking library.
                ObjLib.GeometryHelpers.ShowDesignCenter() : ObjLib.GeometryHelpers.FormDesignCenter.Show(My.Forms.MainWindow.dockPanel, WeifenLuo.WinFormsUI.Docking.DockState.DockLeft) : Return 1
            Case StringTable.GetString188, StringTable.GetString189, StringTable.GetString190
                ' After the insert dialog, the GL control's OpenGL context is made current and the
                ' control gets focus back, so the drawing surface receives the next GL calls and
                ' key presses.
                ObjLib.GeometryHelpers.ShowInsertForm() : RibbonSetup.MainForm.ActiveGlControl.MakeCurrent() : RibbonSetup.MainForm.ActiveGlControl.Focus() : Return 1
            Case StringTable.GetString191
                ' The insert tool is only built when BlokCollection holds the name chosen in the
                ' insert form. For an unknown name, control falls past End Select and the function
                ' returns 0.
                If RibbonSetup.MainForm.BlokCollection.Contains(ObjLib.BlockInsertForm.BlockName) Then
                    ' Any previous tool is dropped and a fresh BlockInsert is built. Its 1,1,1
                    ' scale is replaced a line later by the dialog's values.
                    RibbonSetup.MainForm.LastCommandEkle(w) : CanvasDrawing.BlockInsertTool = Nothing : CanvasDrawing.BlockInsertTool = New ObjLib.BlockInsert() : CanvasDrawing.BlockInsertTool.Scale = New ObjLib.Vector(1, 1, 1) : CanvasDrawing.BlockInsertTool.BlockName = ObjLib.BlockInsertForm.BlockName
                    ' The dialog's scale and angle go on the tool at once; the preview frame, which copies
                    ' them again, runs only with OSNAP on.
                    CanvasDrawing.BlockInsertTool.Scale = New ObjLib.Vector(ObjLib.BlockInsertForm.BlkScaleX, ObjLib.BlockInsertForm.BlkScaleY, ObjLib.BlockInsertForm.BlkScaleZ) : CanvasDrawing.BlockInsertTool.Angle.Z = ObjLib.BlockInsertForm.BlkAngle
                    ' The tool points at the chosen Block object and at the layer found under key
                    ' GetString125 in the active page's LayerCollection. It gets AciColor(256) as
                    ' its colour.
                    CanvasDrawing.BlockInsertTool.blok1 = CType(RibbonSetup.MainForm.BlokCollection(ObjLib.BlockInsertForm.BlockName), ObjLib.Block) : CanvasDrawing.BlockInsertTool._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.GetString125) : CanvasDrawing.BlockInsertTool._Color = New ObjLib.AciColor(256)
                    ' regen runs only after the block, scale, angle, layer and colour are all on
                    ' the tool, so it rebuilds with the final values. Mode 9 takes
                    ' drawingmode_alt_last without checking drawingmode_alt_yapildi, unlike the
                    ' branch that sets mode 3.
                    CanvasDrawing.BlockInsertTool.regen() : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : RibbonSetup.MainForm.DrawingMode = 9 : RibbonSetup.MainForm.DrawingMode_alt = RibbonSetup.MainForm.drawingmode_alt_last : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString192) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString193 : Return 1
                End If
            Case StringTable.GetString194, StringTable.GetString195, StringTable.GetString196, StringTable.GetString197
                ' All four text aliases are recorded as GetString194, so the last-command entry is
                ' the same whichever alias was typed. The current text style is read once here and
                ' used for both the draft text and the preview.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString194) : Dim txtstyle As ObjLib.TextStylesInfo = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                ' The draft text TaslakText is reset to a new, non-edit entry: CubeNo 0, text
                ' GetString122 and the current style.
                RibbonSetup.MainForm.TaslakText.CubeNo = 0 : RibbonSetup.MainForm.TaslakText.EditMode = False : RibbonSetup.MainForm.TaslakText.textStr = StringTable.GetString122 : RibbonSetup.MainForm.TaslakText.TextStyle = txtstyle
                ' Points(1) is zeroed before BBoxupdate, so the box is computed from the reset
                ' point and not from the last text placed.
                RibbonSetup.MainForm.TaslakText.Points(1) = New ObjLib.Vector(0, 0, 0) : RibbonSetup.MainForm.TaslakText.BBoxupdate()
                ' MtextPreview gets the same style, and its Origin.X is set to -10000000 before
                ' mode 2020 starts. DrawingMode_alt is cleared as well.
                RubberBandPreview.MtextPreview.TextStyle = txtstyle : RubberBandPreview.MtextPreview.textStr = StringTable.GetString122 : RubberBandPreview.MtextPreview.Origin.X = -10000000 : RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString194) : RibbonSetup.MainForm.DrawingMode_alt = 0
                ' Mode 2020 is also used by the GetString199 branch below, which differs in its
                ' EmptySetting value.
                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : RibbonSetup.MainForm.DrawingMode = 2020 : RibbonSetup.EmptySetting = StringTable.GetString166
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : Return 1
            Case StringTable.GetString198
                ' FontEdit1 is kept between calls. If the kept form is not visible, it is thrown
                ' away and a new one is made, so the position logic below works on the new form.
                If FontEdit1 Is Nothing Then FontEdit1 = New ObjLib.FontEdit()
                If FontEdit1.Visible = False Then FontEdit1 = Nothing : FontEdit1 = New ObjLib.FontEdit
                FontEdit1.StartPosition = FormStartPosition.Manual : Dim p1 As Point = FontEdit1.Location
                ' An X of 0 is taken to mean "not placed yet", and the form starts at the cursor.
                ' A form that really sat at X = 0 is moved there as well.
                If p1.X = 0 Then p1 = Cursor.Position
                ' The form is kept on the primary screen with a 50-pixel margin. For example, with
                ' a screen 1920 wide, a form 400 wide and the cursor at X 1700: 1700 + 400 > 1920,
                ' so X becomes 1920 - 400 - 50 = 1470.
                If p1.X + FontEdit1.Width > Screen.PrimaryScreen.Bounds.Width Then p1.X = Screen.PrimaryScreen.Bounds.Width - FontEdit1.Width - 50
                If p1.Y + FontEdit1.Height > Screen.PrimaryScreen.Bounds.Height Then p1.Y = Screen.PrimaryScreen.Bounds.Height - FontEdit1.Height - 50
                ' The clamps to 0 run after the right and bottom corrections, because those can go
                ' negative when the form is wider or taller than the screen.
                If p1.X < 0 Then p1.X = 0
                If p1.Y < 0 Then p1.Y = 0
                ' Show with MainWindow as owner opens the form without blocking, unlike the
                ' ShowDialog calls elsewhere in this function.
                FontEdit1.Location = p1 : FontEdit1.FontEditText.Focus() : FontEdit1.Show(My.Forms.MainWindow) : Return 1
            Case StringTable.GetString199
                ' This branch records GetString198 as the last command and enters the same mode
                ' 2020 as the text branch. It resets only EditMode and Points(1), so TaslakText
                ' keeps its earlier string and style.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString198) : RibbonSetup.MainForm.TaslakText.EditMode = False : RibbonSetup.MainForm.TaslakText.Points(1) = New ObjLib.Vector(0, 0, 0)
                RibbonSetup.MainForm.TaslakText.BBoxupdate() : RibbonSetup.MainForm.DrawingMode_alt = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                RibbonSetup.MainForm.DrawingMode = 2020 : RibbonSetup.EmptySetting = StringTable.GetString200 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : Return 1
            Case StringTable.GetString201
                ' Mode 2022 clears DrawingMode_alt and the points and sets EmptySetting to
                ' GetString202, then writes the GetString203 prompt.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString201) : RibbonSetup.MainForm.DrawingMode_alt = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : RibbonSetup.MainForm.DrawingMode = 2022 : RibbonSetup.EmptySetting = StringTable.GetString202
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString203) & StringTable.GetString145) : Dim txtstyle As ObjLib.TextStylesInfo = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                ' The preview takes its font size from the current text style, and its Z angle is
                ' set to 0.
                RubberBandPreview.MtextPreview.TextStyle = txtstyle : RubberBandPreview.MtextPreview.Angle.Z = 0 : RubberBandPreview.MtextPreview.FontSize = txtstyle.FontSize
                ' A style with FontSize 0 would give a preview of zero size, so 12 is used
                ' instead.
                If RubberBandPreview.MtextPreview.FontSize = 0 Then RubberBandPreview.MtextPreview.FontSize = 12
                Return 1
            Case StringTable.GetString204
                If PolygonForm Is Nothing Then PolygonForm = New ObjLib.PolygonForm()
                ' PolygonForm is created once and reused. It opens modally at the cursor position,
                ' so the function waits here until the dialog closes.
                PolygonForm.Location = New System.Drawing.Point(Cursor.Position.X, Cursor.Position.Y) : PolygonForm.ShowDialog() : Return 1
            Case StringTable.GetString205, StringTable.GetString206, StringTable.GetString207
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString205)
                ' The old draft hatch's display list (its ID, count 1) is deleted before the
                ' object is replaced, so the GL list does not outlive the object.
                If Not ObjLib.HatchTabForm.TaslakHatch Is Nothing Then Gl.glDeleteLists(ObjLib.HatchTabForm.TaslakHatch.ID, 1)
                ' Dimensions is cleared, and the two display lists whose IDs are held in
                ' ErrorCodeUnknown and ErrorCodeOffline are deleted, before the draft hatch is set
                ' to Nothing.
                EntityCommands.Dimensions.Clear() : Gl.glDeleteLists(RibbonSetup.ErrorCodeUnknown, 1) : Gl.glDeleteLists(RibbonSetup.ErrorCodeOffline, 1) : ObjLib.HatchTabForm.TaslakHatch = Nothing
                ' Each new hatch session starts with a new draft Hatch and new, empty region and
                ' segment collections.
                ObjLib.HatchTabForm.TaslakHatch = New ObjLib.Hatch() : ObjLib.HatchTabForm.HatchRegionsPrev = New Microsoft.VisualBasic.Collection() : ObjLib.HatchTabForm.HatchSegmentsPrev = New Microsoft.VisualBasic.Collection()
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString208) & StringTable.GetString145) : Dim tabpagevar As Boolean = False
                ' The hatch page is searched by Name and only added when it is missing, so running
                ' the command again does not create a second page.
                For i = 0 To My.Forms.MainWindow.Vs2010TabControl1.TabPages.Count - 1
                    If My.Forms.MainWindow.Vs2010TabControl1.TabPages(i).Name = StringTable.GetString209 Then tabpagevar = True : Exit For
                Next
                If tabpagevar = False Then ObjLib.GeometryHelpers.HatchTabPageAdd(My.Forms.MainWindow.Vs2010TabControl1)

                ' A second pass finds the page by Name again to select it. The page may have been
                ' added just now, so its index is not known before.
                For i = 0 To My.Forms.MainWindow.Vs2010TabControl1.TabPages.Count - 1
                    If My.Forms.MainWindow.Vs2010TabControl1.TabPages(i).Name = StringTable.GetString209 Then My.Forms.MainWindow.Vs2010TabControl1.SelectedTab = My.Forms.MainWindow.Vs2010TabControl1.TabPages(i) : Exit For
                Next
                ' The selection SecilenCizgiler is cleared and the cursor is set back to the
                ' default before mode 1600 starts.
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear() : My.Forms.MainWindow.Cursor = System.Windows.Forms.Cursors.Default : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : RibbonSetup.MainForm.DrawingMode = 1600
                ' The draft hatch is made fully opaque, HatchSecimID is cleared, and the GL
                ' control gets focus so the next picks go to the drawing.
                ObjLib.HatchTabForm.TaslakHatch._alpha = 1 : HatchSecimID = Nothing : RibbonSetup.MainForm.ActiveGlControl.Focus() : Return 1
            Case StringTable.GetString210
                ' DrawingMode is set to 0 before CreateHatch runs, and the preview collections are
                ' released afterwards.
                RibbonSetup.MainForm.DrawingMode = 0 : DrawingCommands.CreateHatch() : ObjLib.HatchTabForm.HatchRegionsPrev = Nothing : ObjLib.HatchTabForm.HatchSegmentsPrev = Nothing
                ' ViewStacks becomes a one-slot array of Collection whose slot holds Nothing. The
                ' repaint runs before savebackgroundimage, so the saved image already shows the
                ' new hatch.
                EntityCommands.ViewStacks = New Microsoft.VisualBasic.Collection(0) {} : RibbonSetup.MainForm.CizimListUpdate(0) : RibbonSetup.MainForm.glControlPaint() : RibbonSetup.MainForm.savebackgroundimage() : Return 1
            Case StringTable.GetString211
                ' Editing the selected hatch follows the same order as creating one: mode 0, then
                ' the hatch call, then the ViewStacks reset, list update, repaint and background
                ' save.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 0 : DrawingCommands.UpdateSelectedHatch() : EntityCommands.ViewStacks = New Microsoft.VisualBasic.Collection(0) {}
                RibbonSetup.MainForm.CizimListUpdate(0) : RibbonSetup.MainForm.glControlPaint() : RibbonSetup.MainForm.savebackgroundimage() : Return 1
            Case StringTable.GetString212
                ' Mode 300 writes its prompt before HighlightCommands reads it back, then resets
                ' Flag_Polyline and the points.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 300 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166
                HighlightCommands(GetCommandLineText()) : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString213
                ' GetString213, GetString214 and GetString215 are all recorded as GetString213 and
                ' all enter mode 301. GetString214 sets ActiveIndex and DrawingMode_alt to 0, and
                ' GetString215 sets both to 1.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString213) : ActiveIndex = 0
                If ActiveIndex = 0 Then RibbonSetup.MainForm.DrawingMode_alt = 0 Else RibbonSetup.MainForm.DrawingMode_alt = 1
                RibbonSetup.MainForm.DrawingMode = 301 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166 : RibbonSetup.MainForm.Flag_Polyline = 0
                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString214
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString213) : RibbonSetup.MainForm.DrawingMode_alt = 0 : ActiveIndex = 0 : RibbonSetup.MainForm.DrawingMode = 301 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166
                RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString215
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString213) : RibbonSetup.MainForm.DrawingMode_alt = 1 : ActiveIndex = 1 : RibbonSetup.MainForm.DrawingMode = 301 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166
                RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString216
                ' This branch records the command and opens the image form without changing the
                ' mode.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString216) : ObjLib.GeometryHelpers.showImageForm() : Return 1
            Case StringTable.GetString217
                ' Mode 140 is entered without LastCommandEkle, so the last-command entry keeps the
                ' earlier command.
                RibbonSetup.MainForm.DrawingMode = 140 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : Return 1
            Case StringTable.GetString218
                ' ImportFile is called with False. No other state is set here.
                DrawingCommands2.ImportFile(False) : Return 1
            Case StringTable.GetString219, StringTable.GetString220
                ' A new dimension-option dialog is built on each call and shown modally in the
                ' centre of the screen. Afterwards the GL context is made current again and
                ' GlControlActive is set to False.
                Dim objDimentionoption As New ObjLib.DimentionOption : objDimentionoption.StartPosition = FormStartPosition.CenterScreen : objDimentionoption.ShowDialog() : RibbonSetup.MainForm.ActiveGlControl.MakeCurrent() : RibbonSetup.MainForm.GlControlActive = False : Return 1
            Case StringTable.GetString221, StringTable.GetString222
                ' Linear, aligned, radius, diameter and angular dimensions share mode 19 and are
                ' told apart by DrawingMode_alt, which is 1 to 5 in that order. Each one sets up
                ' its own preview with the current dim style.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 19 : RibbonSetup.MainForm.DrawingMode_alt = 1 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RubberBandPreview.LinearDimPreview.dimensionType = ObjLib.DimensionType.Linear : RubberBandPreview.LinearDimPreview.MyDimStyle = RibbonSetup.MainForm.CurrentDimStyle : RubberBandPreview.LinearDimPreview._Color = New ObjLib.AciColor(256) : Return 1
            Case StringTable.GetString223, StringTable.GetString224
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 19 : RibbonSetup.MainForm.DrawingMode_alt = 2 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145)
                RubberBandPreview.AlignedDimPreview.dimensionType = ObjLib.DimensionType.Aligned : RubberBandPreview.AlignedDimPreview.MyDimStyle = RibbonSetup.MainForm.CurrentDimStyle : RubberBandPreview.AlignedDimPreview._Color = New ObjLib.AciColor(256) : Return 1
            Case StringTable.GetString225, StringTable.GetString226
                RibbonSetup.MainForm.LastCommandEkle(w)
                ' The result depends on the mode at the time of the call. Typed while DrawingMode
                ' is 0, it enters mode 1609 and resets CommandCounter. Typed during another
                ' command (say mode 6), it becomes mode 19 with DrawingMode_alt 3 and sets up
                ' RadiusDimPreview.
                If RibbonSetup.MainForm.DrawingMode = 0 Then
                    RibbonSetup.MainForm.DrawingMode = 1609 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString227) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : CommandCounter = 0 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                Else
                    RibbonSetup.MainForm.DrawingMode = 19 : RibbonSetup.MainForm.DrawingMode_alt = 3 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString227) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : RubberBandPreview.RadiusDimPreview.dimensionType = ObjLib.DimensionType.Radius
                    RubberBandPreview.RadiusDimPreview.MyDimStyle = RibbonSetup.MainForm.CurrentDimStyle : RubberBandPreview.RadiusDimPreview._Color = New ObjLib.AciColor(256)
                End If
                Return 1
            Case StringTable.GetString228, StringTable.GetString229
                RibbonSetup.MainForm.LastCommandEkle(w)
                ' This is the diameter form of the same rule: mode 1610 when idle, otherwise mode
                ' 19 with DrawingMode_alt 4 and DiameterDimPreview.
                If RibbonSetup.MainForm.DrawingMode = 0 Then
                    RibbonSetup.MainForm.DrawingMode = 1610 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString227) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : CommandCounter = 0 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                Else
                    RibbonSetup.MainForm.DrawingMode = 19 : RibbonSetup.EmptySetting = StringTable.GetString139 : RibbonSetup.MainForm.DrawingMode_alt = 4 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString227) & StringTable.GetString145)
                    RubberBandPreview.DiameterDimPreview.dimensionType = ObjLib.DimensionType.Diameter : RubberBandPreview.DiameterDimPreview.MyDimStyle = RibbonSetup.MainForm.CurrentDimStyle : RubberBandPreview.DiameterDimPreview._Color = New ObjLib.AciColor(256)
                End If
                Return 1

            Case StringTable.GetString230, StringTable.GetString231
                ' CizimListUpdate(0) runs before the mode check. Then the angular rule follows:
                ' mode 1611 when idle, otherwise mode 19 with DrawingMode_alt 5.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.CizimListUpdate(0)
                If RibbonSetup.MainForm.DrawingMode = 0 Then
                    RibbonSetup.MainForm.DrawingMode = 1611 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString232) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : CommandCounter = 0 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                Else
                    RibbonSetup.MainForm.DrawingMode = 19 : RibbonSetup.EmptySetting = StringTable.GetString139 : RibbonSetup.MainForm.DrawingMode_alt = 5 : RibbonSetup.MainForm.Flag_Polyline = 0 : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString232) & StringTable.GetString145)
                    RubberBandPreview.AngularDimPreview.dimensionType = ObjLib.DimensionType.Angular : RubberBandPreview.AngularDimPreview.MyDimStyle = RibbonSetup.MainForm.CurrentDimStyle : RubberBandPreview.AngularDimPreview._Color = New ObjLib.AciColor(256)
                End If
                Return 1

            Case StringTable.GetString233, StringTable.GetString234, StringTable.GetString235
                ' All three aliases open the drawing-aids page 0 and change no drawing state.
                My.Forms.MainWindow.showDrawingAids(0) : Return 1
            Case StringTable.GetString236
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString236)
                For Each circle As ObjLib.Circle In EntityCommands.CircleCandidates : Next
                ' The circle candidates, pick points and arcs are emptied before the mode is set,
                ' so mode 15082 does not start with picks left from an earlier run.
                EntityCommands.CircleCandidates.Clear() : EntityCommands.PickPoints.Clear() : EntityCommands.Arcs.Clear() : RibbonSetup.MainForm.DrawingMode = 15082 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString237) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : Return 1
            Case StringTable.GetString238
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString238)
                For Each circle As ObjLib.Circle In EntityCommands.CircleCandidates : Next
                ' This is the same reset as the previous branch, followed by mode 15083 and its
                ' own prompt GetString239.
                EntityCommands.CircleCandidates.Clear() : EntityCommands.PickPoints.Clear() : EntityCommands.Arcs.Clear() : RibbonSetup.MainForm.DrawingMode = 15083 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString239) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString139 : Return 1
            Case StringTable.GetString240, StringTable.GetString241
                ' The GetString240, 241, 244, 247 and 248 words are all recorded as GetString240.
                ' They enter modes 4, 40, 41 and 42, and only modes 4 and 40 call
                ' HighlightCommands.
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString240) : RibbonSetup.MainForm.DrawingMode = 4 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString242) & StringTable.GetString145) : HighlightCommands(GetCommandLineText()) : RibbonSetup.EmptySetting = StringTable.GetString243 : Return 1
            Case StringTable.GetString244
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString240) : RibbonSetup.MainForm.DrawingMode = 40 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString245) & StringTable.GetString145) : HighlightCommands(GetCommandLineText()) : RibbonSetup.EmptySetting = StringTable.GetString246 : Return 1
            Case StringTable.GetString247
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString240) : RibbonSetup.MainForm.DrawingMode = 41 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString245) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString243 : Return 1
            Case StringTable.GetString248
                RibbonSetup.MainForm.LastCommandEkle(StringTable.GetString240) : RibbonSetup.MainForm.DrawingMode = 42 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString160) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString246 : Return 1
            Case StringTable.GetString249, StringTable.GetString250, StringTable.GetString251
                ' Mode 5 with DrawingMode_alt 1 uses the GetString252 prompt, which mode 7 below
                ' also uses.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 5 : RibbonSetup.MainForm.DrawingMode_alt = 1 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString252) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString166 : Return 1

            Case StringTable.GetString126, StringTable.GetString128, StringTable.GetString127
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {} : RibbonSetup.MainForm.DrawingMode = 6
                ' The sub-mode (DrawingMode_alt 1 to 10) is the one an Arc sub-menu item chose
                ' (drawingmode_alt_last, as PLINE takes it), else the 3-point arc. 8, 9 and 10 ask
                ' for the centre first.
                RibbonSetup.MainForm.DrawingMode_alt = If(RibbonSetup.MainForm.drawingmode_alt_yapildi, RibbonSetup.MainForm.drawingmode_alt_last, 1) : RibbonSetup.MainForm.drawingmode_alt_yapildi = False
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 8, 9, 10
                        SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString253) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString254
                    Case Else
                        SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString255) & StringTable.GetString145) : RibbonSetup.EmptySetting = StringTable.GetString256
                End Select

                ' Here HighlightCommands reads CommandLine.Text directly, after SetCommandLineText
                ' has written it.
                HighlightCommands(My.Forms.MainWindow.CommandLine.Text) : Return 1
            Case StringTable.GetString257
                ' Mode 7 always starts with DrawingMode_alt 1, and the points array is not reset
                ' here.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 7 : RibbonSetup.MainForm.DrawingMode_alt = 1 : SetCommandLineText(StringTable.GetString143, 0, GetStr(StringTable.GetString252) & StringTable.GetString145) : Return 1
            Case Else
                ' The word matched none of the cases above.
                Return 0
        End Select

    End Function


End Module
End Namespace
