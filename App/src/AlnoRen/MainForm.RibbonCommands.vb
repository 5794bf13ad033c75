' Ribbon and toolbar event handlers for the main form turn clicks into CAD commands by passing a
' control's Tag string to CadCommandHelper.StartCommand. They also build right-click menus that
' list a tab's panels, paint the ribbon header, and load the settings profiles at startup. The
' circle and arc variant handlers copy the chosen sub-button's Tag and Image onto the parent
' button before starting the command, so the parent both shows the last variant and repeats it
' when clicked again. The ToolStrip click handlers share the _hasFocus flag, which decides whether
' clicking a split button starts its command. Option Compare Text makes the = and <> string and
' tag comparisons below case-insensitive.
Option Compare Text

Imports App
Imports App.Resources
Imports ObjLib

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Circle variant: the parent circle button takes the sub-button's Tag and Image, and the
    ''' command is then read back from the parent's Tag. The copy must therefore happen before
    ''' StartCommand. Unlike the arc variants, the circle variants leave the drawingmode fields
    ''' untouched.
    ''' </summary>
    Private Sub ApplyFirstTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        GetToolDrawCircle().Tag = GetToolDrawCircleCR().Tag
        GetToolDrawCircle().Image = GetToolDrawCircleCR().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    Private Sub ApplySecondTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        GetToolDrawCircle().Tag = GetToolDrawCircleCD().Tag
        GetToolDrawCircle().Image = GetToolDrawCircleCD().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    Private Sub ApplyThirdTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        GetToolDrawCircle().Tag = GetToolDrawCircle2P().Tag
        GetToolDrawCircle().Image = GetToolDrawCircle2P().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    Private Sub ApplyFourthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        GetToolDrawCircle().Tag = GetToolDrawCircle3P().Tag
        GetToolDrawCircle().Image = GetToolDrawCircle3P().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    ''' <summary>
    ''' Arc variants number drawingmode_alt_last from 1 here up to 10 in ApplyFourteenthTabCommand,
    ''' each time setting drawingmode_alt_yapildi to True. Those fields are set before the command
    ''' starts, so the value is already in place when the command begins.
    ''' </summary>
    Private Sub ApplyFifthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Renumbering these constants changes which arc variant the rest of the program sees as
        ' chosen, so all ten handlers must stay in step.
        RibbonSetup.MainForm.drawingmode_alt_last = 1 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArc3P().Tag
        GetToolDrawArc().Image = GetToolDrawArc3P().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplySixthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 2 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSCE().Tag
        GetToolDrawArc().Image = GetToolDrawArcSCE().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplySeventhTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 3 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSCA().Tag
        GetToolDrawArc().Image = GetToolDrawArcSCA().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyEighthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 4 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSCL().Tag
        GetToolDrawArc().Image = GetToolDrawArcSCL().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyNinthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 5 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSEA().Tag
        GetToolDrawArc().Image = GetToolDrawArcSEA().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyTenthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 6 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSED().Tag
        GetToolDrawArc().Image = GetToolDrawArcSED().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyEleventhTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 7 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcSER().Tag
        GetToolDrawArc().Image = GetToolDrawArcSER().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyTwelfthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 8 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcCSE().Tag
        GetToolDrawArc().Image = GetToolDrawArcCSE().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyThirteenthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 9 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcCSA().Tag
        GetToolDrawArc().Image = GetToolDrawArcCSA().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    Private Sub ApplyFourteenthTabCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.MainForm.drawingmode_alt_last = 10 : RibbonSetup.MainForm.drawingmode_alt_yapildi = True
        GetToolDrawArc().Tag = GetToolDrawArcCSL().Tag
        GetToolDrawArc().Image = GetToolDrawArcCSL().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawArc().Tag))
    End Sub

    ''' <summary>
    ''' Runs as the object-snap menu starts to close. Closing is cancelled when the cursor's X lies
    ''' strictly between the menu's left edge and 23 pixels to its right. For example, with the menu
    ''' at X = 400, a cursor at 401 to 422 keeps it open, while 400 or 423 lets it close.
    ''' </summary>
    Private Sub CancelCloseNearButton(ByVal sender As Object, ByVal e As ToolStripDropDownClosingEventArgs)
        Try
            If System.Windows.Forms.Cursor.Position.X < OsnapContextMenu.Location.X + 23 And System.Windows.Forms.Cursor.Position.X > OsnapContextMenu.Location.X Then
                e.Cancel = True
            End If
            ' Button states are refreshed whether or not the close was cancelled. Any exception
            ' from the position checks or the refresh is swallowed, so the menu closes normally.
            checkStatusButtons()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FocusToolbarOne(ByVal sender As Object, ByVal e As System.EventArgs)
        ' While RibbonSetup.IsLocked is set, the toolbar does not take focus. The same guard
        ' appears in the other Focus handlers.
        If Not RibbonSetup.IsLocked Then GetToolStripDrawing().Focus()
    End Sub

    Private Sub FocusToolbarTwo(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripModify().Focus()
    End Sub

    Private Sub FocusToolbarThree(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripLayer().Focus()
    End Sub

    ''' <summary>
    ''' Before any command runs, the three alternate drawing-mode fields on the active drawing are
    ''' reset to 0 and False. This clears a variant chosen earlier by the arc handlers. Items with
    ''' no Tag do nothing at all.
    ''' </summary>
    Private Sub HandleDrawingToolClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            RibbonSetup.ActiveDrawing.drawingmode_alt_yapildi = False
            RibbonSetup.ActiveDrawing.DrawingMode_alt = 0
            RibbonSetup.ActiveDrawing.drawingmode_alt_last = 0
            ' A plain item runs its Tag unless the Tag equals NoCommandTag. A split button runs
            ' its Tag, even NoCommandTag, but only while _hasFocus is False. The same branching is
            ' repeated in the layer, snap, option, view and mode handlers.
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub HandleLayerToolClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub HandleSnapToolClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Differs from the other click handlers in two ways. A split button named by GetString2213
    ''' whose Tag is still NoCommandTag is first given DefaultSplitCommandTag, so it always has a
    ''' real command to run. A click that arrives while _hasFocus is True starts nothing but clears
    ''' the flag, so the next click on the button runs the command.
    ''' </summary>
    Private Sub HandleSplitMenuClick(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If e.ClickedItem.Name = StringTable.GetString2213() Then
                    If e.ClickedItem.Tag = StringTable.NoCommandTag() Then
                        e.ClickedItem.Tag = StringTable.DefaultSplitCommandTag()
                    End If
                End If

                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                Else
                    _hasFocus = False
                End If
            End If
        End If
    End Sub

    Private Sub HandleOptionToolClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub HandleViewToolClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub HandleModeToolClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag IsNot Nothing Then
            If e.ClickedItem.GetType IsNot GetType(System.Windows.Forms.ToolStripSplitButton) Then
                If e.ClickedItem.Tag <> StringTable.NoCommandTag() Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            Else
                If Not _hasFocus Then
                    CadCommandHelper.StartCommand(CStr(e.ClickedItem.Tag))
                End If
            End If
        End If
    End Sub

    Private Sub ShowContextMenuForActiveTab(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        tabContextMenu(GetPageTab(), e)
    End Sub

    ''' <summary>
    ''' Shows a right-click menu listing every ObjLib.CustomPanel placed directly on the given tab.
    ''' Child controls nested deeper are not searched. A fresh TabPanelClickHandler, bound to this
    ''' form and the tab, receives the menu's item clicks.
    ''' </summary>
    Public Sub tabContextMenu(ByVal Tab1 As TabPage, ByVal e As MouseEventArgs)
        Dim clickHandler As New TabPanelClickHandler(Nothing)
        clickHandler.Host = Me
        clickHandler.OwnerTabPage = Tab1
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim a1 As New ContextMenuStrip
            a1.Renderer = GeometryHelpers.ColorClass
            Dim all As New ArrayList
            For Each d As Control In Tab1.Controls
                If d.GetType Is GetType(ObjLib.CustomPanel) Then
                    all.Add(d)
                End If
            Next

            For Each item As ObjLib.CustomPanel In all
                ' The panel descriptor comes from a property of the panel's ReferansForm, read by
                ' CallByName, when that form exists, and from the panel's own Tag otherwise.
                Dim etiket As String = StringTable.NoCommandTag()
                If item.ReferansForm IsNot Nothing Then
                    etiket = CStr(CallByName(item.ReferansForm, StringTable.GetString1226(), CallType.Get))
                Else
                    etiket = CStr(item.Tag)
                End If

                ' The descriptor is split on ';' and needs at least four fields, with whole
                ' numbers in fields 0, 2 and 3. Otherwise the index or CInt throws, and nothing
                ' here catches it. For example, "1;Draw;0;1" becomes a checked item whose text and
                ' Tag are both "Draw"; a first field other than 1 leaves the item unchecked.
                Dim o As String() = etiket.Split(";"c)
                Dim iV As Integer = CInt(o(0))
                Dim iAd As String = o(1)
                Dim iAtama As Integer = CInt(o(2))
                Dim iGoster As Integer = CInt(o(3))
                Dim a2 As New ToolStripMenuItem
                a2.Text = iAd
                a2.Checked = CBool(IIf(iV = 1, True, False))
                a2.Tag = iAd
                a1.Items.Add(a2)
            Next

            ' A separator and one extra fixed item follow the panel entries. That item's text and
            ' Tag come from StringAt2550, so the click handler can tell it apart from panel names
            ' by its Tag.
            a1.Items.Add(New System.Windows.Forms.ToolStripSeparator)
            Dim aXR As New ToolStripMenuItem
            aXR.Text = StringTable.StringAt2550()
            aXR.Tag = StringTable.StringAt2550()
            a1.Items.Add(aXR)
            AddHandler a1.ItemClicked, AddressOf clickHandler.OnToolStripItemClicked
            ' The click position is shifted by the form's Left and Top and then converted to
            ' screen coordinates through the tab before the menu is shown relative to this form.
            a1.Show(Me, Tab1.PointToScreen(New Point(e.X - Me.Left, e.Y - Me.Top)))
            all = Nothing
            a1 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Panels are laid out again for the selected tab and the header label is repainted. Resizes
    ''' that arrive before _formReady is True are ignored.
    ''' </summary>
    Private Sub RefreshPanelsOnResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTabControl.Resize
        If _formReady = True Then
            GeometryHelpers.panellerResize(MainTabControl.SelectedTab)
            GetLabelRibbonResize().Invalidate()
        End If
    End Sub

    Private Sub FocusPaletteOne(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripProperties().Focus()
    End Sub

    Private Sub FocusPaletteTwo(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripAnnotation().Focus()
    End Sub

    Private Sub FocusPaletteThree(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripInsert().Focus()
    End Sub

    Private Sub FocusPaletteFour(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not RibbonSetup.IsLocked Then GetToolStripClipboard().Focus()
    End Sub

    Private Sub ShowContextMenuForLeftTab(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        tabContextMenu(InsertTabPage, e)
    End Sub

    Private Sub ShowContextMenuForRightTab(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        tabContextMenu(GetTabView(), e)
    End Sub

    Private Sub ShowContextMenuForFirstTab(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        tabContextMenu(GetTabFormat(), e)
    End Sub

    Private Sub ShowContextMenuForSecondTab(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        tabContextMenu(GetTabOutput(), e)
    End Sub

    ''' <summary>
    ''' Any exception thrown while starting the default command is swallowed.
    ''' </summary>
    Private Sub RunDefaultCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CadCommandHelper.StartCommand(StringTable.DefaultCommandText())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps a persist string, which is a type's full name, to an existing form instance. PropForm
    ''' maps to GeometryHelpers.PropertyForm and Semboller to GeometryHelpers.SembollerForm. Every
    ''' other string returns Nothing, so no dock content is supplied for it.
    ''' </summary>
    Private Function GetDockContentByName(ByVal persistString As String) As WeifenLuo.WinFormsUI.Docking.IDockContent
        If persistString = GetType(PropForm).ToString() Then
            Return GeometryHelpers.PropertyForm
        ElseIf persistString = GetType(Semboller).ToString() Then
            Return GeometryHelpers.SembollerForm
        ElseIf persistString = GetType(LayerForm).ToString() Then
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the command stored in the design-center button's Tag. Any failure, including a missing
    ''' Tag, is swallowed.
    ''' </summary>
    Private Sub RunTaggedCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            CadCommandHelper.StartCommand(CStr(GetToolStripButtonDesignCenter().Tag))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Tag, compared case-insensitively against the StringTable
    ''' values. A Tag that matches none of them does nothing, and every exception is swallowed.
    ''' </summary>
    Private Sub HandleToolbarMenuAction(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            Dim stringA As Object = e.ClickedItem.Tag
            If stringA = StringTable.GetString2327() Then
                CadCommandHelper.StartCommand(StringTable.ToolbarCommandText())
                ' After this command starts, GlControlActive is turned off; the multi-line dialog
                ' branch below does the same.
                RibbonSetup.ActiveDrawing.GlControlActive = False
            ElseIf stringA = StringTable.GetString2309() Then
                GeometryHelpers.ShowLayer()
            ElseIf stringA = StringTable.GetString2312() Then
                ' The colour, line-weight and multi-line dialogs open modally at the cursor, moved
                ' 142 pixels down, and each is disposed once ShowDialog returns.
                Dim fs As System.Windows.Forms.Form = New ColorForm
                fs.Location = New Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y + 142)
                fs.ShowDialog()
                fs.Dispose()
            ElseIf stringA = StringTable.DirectCommandTag() Then
                CadCommandHelper.StartCommand(StringTable.DirectCommandTag())
            ElseIf stringA = StringTable.GetString2316() Then
                CadCommandHelper.StartCommand(StringTable.CachedString401())
            ElseIf stringA = StringTable.StringAt2551() Then
                Dim fs As System.Windows.Forms.Form = New LineWeightForm
                fs.Location = New Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y + 142)
                fs.ShowDialog()
                fs.Dispose()
            ElseIf stringA = StringTable.GetString2323() Then
                PluginLauncher.LoadMainForm()
            ElseIf stringA = StringTable.StringAt2552() Then
            ElseIf stringA = StringTable.GetString2335() Then
                Dim fs As System.Windows.Forms.Form = New MultiLineForm
                fs.Location = New Point(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y + 142)
                fs.ShowDialog()
                fs.Dispose()
                RibbonSetup.ActiveDrawing.GlControlActive = False
            ElseIf stringA = StringTable.GetString2331() Then
                ' The point-style form opens 200 pixels left of the cursor and 20 pixels below it;
                ' a cursor at (500, 300) gives (300, 320).
                Dim fwf2 As System.Drawing.Point = New Point
                fwf2 = System.Windows.Forms.Cursor.Position
                GeometryHelpers.ShowPointStylesForm(New Point(fwf2.X - 200, fwf2.Y + 20))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ShowPrintPreview(ByVal sender As Object, ByVal e As System.EventArgs)
        printprevshow()
    End Sub

    Private Sub ShowPrintPreviewAlternate(ByVal sender As Object, ByVal e As System.EventArgs)
        printprevshow()
    End Sub

    ''' <summary>
    ''' Turns on temporary object snapping for the active drawing. A new ObjSnaps object with nine
    ''' snap types enabled replaces the temporary set, and temporary tracking is switched on with
    ''' mode 0. Any exception is swallowed, which can leave only some of these fields set.
    ''' </summary>
    Private Sub EnableTemporarySnapModes(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
            Dim OSnapLocal As ObjSnaps
            OSnapLocal = New ObjSnaps
            OSnapLocal.Endpoint = True
            OSnapLocal.Midpoint = True
            OSnapLocal.Intersection = True
            OSnapLocal.Center = True
            OSnapLocal.Insertion = True
            OSnapLocal.Node = True
            OSnapLocal.Perpendicular = True
            OSnapLocal.Quadrant = True
            OSnapLocal.Tangent = True
            OSnapLocal.Insertion = True
            RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = OSnapLocal
            RibbonSetup.ActiveDrawing.OTRACK_GECICI = True
            RibbonSetup.ActiveDrawing.OTRACK_GECICI_mode = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the temporary snap set with a new ObjSnaps where only Endpoint is assigned, instead
    ''' of adding Endpoint to the modes already chosen. There is no exception guard here, so a
    ''' missing active drawing throws to the caller.
    ''' </summary>
    Private Sub EnableEndpointSnap(ByVal sender As Object, ByVal e As System.EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim OSnapLocal As ObjSnaps
        OSnapLocal = New ObjSnaps
        OSnapLocal.Endpoint = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = OSnapLocal
    End Sub

    ''' <summary>
    ''' While DegisiklikYapma is True, the selection change is ignored entirely. When the property
    ''' read from sender through StringAt2553 equals 0, only the starting panel is shown and no
    ''' drawing is activated.
    ''' </summary>
    Private Sub UpdateWindowMenuChecks(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabDrawingForms.SelectedIndexChanged
        If Not DegisiklikYapma Then
            If CallByName(sender, StringTable.StringAt2553(), CallType.Get) = 0 Then
                GetStartingPanel().Visible = True
            ElseIf TabDrawingForms.SelectedTab.Text = StringTable.CachedString661() Then
                ' The trailing "+" tab opens a new drawing, as the sheet tabs' "+" adds a sheet.
                DrawingCommands2.CreateNewDrawing(StringTable.GetDefaultDrawingName())
            Else
                ' The MDI child whose Text matches the selected tab's title, compared
                ' case-insensitively, is activated. That child is assumed to be a Form1, and the
                ' search stops at the first match.
                GetStartingPanel().Visible = False
                For Each child As Form In MdiChildren
                    If child.Text = CallByName(CallByName(sender, StringTable.StringAt2554(), CallType.Get), StringTable.GetString2202(), CallType.Get) Then
                        Dim f1 As Form1 = child
                        f1.Activate()

                        Try
                            ' The tab tooltip becomes the file-name part of the project path. If
                            ' that fails, the previous tooltip is kept.
                            TabDrawingForms.SelectedTab.ToolTipText = System.IO.Path.GetFileName(f1.ProjeAdi)
                        Catch ex As Exception
                        End Try

                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints the header label with a vertical dark-grey gradient. When the label's Tag equals
    ''' GetString1079, a semi-transparent white box is drawn behind the toggle icon. For a label 300
    ''' pixels wide, the icon covers X 276 to 288 and Y 3 to 15, and the highlight covers X 274 to
    ''' 292 and Y 2 to 17.
    ''' </summary>
    Private Sub PaintTabHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim addtabbutton_rectangle As New Rectangle(0, 0, GetLabelRibbonResize().Width, MainTabControl.Height)
        Dim Brush As New System.Drawing.Drawing2D.LinearGradientBrush(addtabbutton_rectangle,
               Color.FromArgb(50, 50, 50), Color.FromArgb(20, 20, 20),
               System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(Brush, addtabbutton_rectangle)
        Brush.Dispose()
        If GetLabelRibbonResize().Tag = StringTable.GetString1079() Then
            Using highlightBrush As New SolidBrush(Color.FromArgb(50, 255, 255, 255))
                e.Graphics.FillRectangle(highlightBrush, New Rectangle(GetLabelRibbonResize().Width - 26, 2, 18, 15))
            End Using
        End If
        ' The icon drawn depends on whether the tab control is exactly 124 pixels tall. Any other
        ' height selects the second bitmap.
        If MainTabControl.Height = 124 Then
            e.Graphics.DrawImage(My.Resources.GetBitmap94(), New System.Drawing.Rectangle(GetLabelRibbonResize().Width - 24, 3, 12, 12))
        Else
            e.Graphics.DrawImage(My.Resources.GetBitmap95(), New System.Drawing.Rectangle(GetLabelRibbonResize().Width - 24, 3, 12, 12))
        End If
    End Sub

    ''' <summary>
    ''' Sets the Tag that PaintTabHeader tests for the highlight and forces a repaint.
    ''' SetHeaderStateOff restores the normal Tag the same way.
    ''' </summary>
    Private Sub SetHeaderStateOn(ByVal sender As Object, ByVal e As System.EventArgs)
        GetLabelRibbonResize().Tag = StringTable.GetString1079()
        GetLabelRibbonResize().Invalidate()
    End Sub

    Private Sub SetHeaderStateOff(ByVal sender As Object, ByVal e As System.EventArgs)
        GetLabelRibbonResize().Tag = StringTable.HeaderNormalTag()
        GetLabelRibbonResize().Invalidate()
    End Sub

    Private Sub PaintFormBackground(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim addtabbutton_rectangle As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim Brush As New System.Drawing.Drawing2D.LinearGradientBrush(addtabbutton_rectangle,
                Color.FromArgb(200, 200, 200), Color.FromArgb(140, 140, 140),
                System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(Brush, addtabbutton_rectangle)
        Brush.Dispose()
    End Sub

    ''' <summary>
    ''' Opens a new drawing. If that throws, the message is shown and End then stops the whole
    ''' application. RunGuardedCommandA handles an open failure the same way.
    ''' </summary>
    Private Sub RunGuardedCommandC(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            DrawingCommands2.CreateNewDrawing(StringTable.NoCommandTag())
        Catch ex As Exception
            MsgBox(ex.Message)
            End
        End Try
    End Sub

    Private Sub RunGuardedCommandA(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            DrawingCommands2.OpenDrawingWithCheck()
        Catch ex As Exception
            MsgBox(ex.Message)
            End
        End Try
    End Sub

    Public Sub StartupLoad()
    End Sub

    ''' <summary>
    ''' Loads the settings profiles from a file beside the executable, or builds a one-profile
    ''' collection from the defaults when no such file exists. The active profile is then shared
    ''' with RibbonSetup, and automatic saving starts when it is enabled.
    ''' </summary>
    Public Sub ProfilesLoad()
        Try
            If System.IO.File.Exists(Application.StartupPath & StringTable.StringAt2555()) = True Then
                Dim bf1 As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                ' The custom binder vets each type named in the file before the formatter loads
                ' it. A rejected type raises a SerializationException, which ends the load here
                ' and is reported by the outer MsgBox.
                bf1.Binder = New ProfileSettingsBinder()
                Dim fls As New System.IO.FileStream(Application.StartupPath & StringTable.StringAt2555(), System.IO.FileMode.Open)
                Try
                    GeometryHelpers.GlobalSettingsCollection = bf1.Deserialize(fls)
                Finally
                    ' The stream is closed in Finally, so the file is released even when
                    ' deserialization fails.
                    fls.Close()
                End Try
                ' Microsoft.VisualBasic.Collection is 1-based, so index 1 is the first stored
                ' profile. An empty collection throws here, and the error is reported by the outer
                ' MsgBox.
                GeometryHelpers.ActiveGlobalSettings = CType(GeometryHelpers.GlobalSettingsCollection(1), ObjLib.GlobalSettingsStructure)
            Else
                GeometryHelpers.ActiveGlobalSettings = GeometryHelpers.GetDefaultProfileData
                GeometryHelpers.GlobalSettingsCollection = New Microsoft.VisualBasic.Collection
                ' The default profile is stored under its own Name as key, so it can later be
                ' found by name.
                GeometryHelpers.GlobalSettingsCollection.Add(GeometryHelpers.ActiveGlobalSettings, GeometryHelpers.ActiveGlobalSettings.Name, Nothing, Nothing)
            End If
            RibbonSetup.GlobalSettings = GeometryHelpers.ActiveGlobalSettings
            ' Automatic saving starts only when File_Safety_AutomaticSave is non-zero; 0 leaves it
            ' off.
            If GeometryHelpers.ActiveGlobalSettings.File_Safety_AutomaticSave <> 0 Then
                GeometryHelpers.SaveFileStart(GeometryHelpers.ActiveGlobalSettings)
            End If
        Catch ex As Exception
            ' On any error the message is shown and the method returns. If the failure comes
            ' before a new profile is assigned, ActiveGlobalSettings and
            ' RibbonSetup.GlobalSettings keep their earlier values.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private NotInheritable Class ProfileSettingsBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' The assembly's full display name is reduced to its simple name, so "ObjLib" matches
            ' whatever version or culture the file records.
            Dim shortName As String = New System.Reflection.AssemblyName(assemblyName).Name
            Dim allowed As String() = {"mscorlib", "System", "System.Drawing", "Microsoft.VisualBasic", "ObjLib"}
            ' A type is rejected when its assembly's simple name is not one of the five listed,
            ' compared case-sensitively by Array.IndexOf. It is also rejected when its name starts
            ' with System.DelegateSerializationHolder or System.Security., compared ordinally.
            If Array.IndexOf(allowed, shortName) < 0 OrElse
               typeName.StartsWith("System.DelegateSerializationHolder", StringComparison.Ordinal) OrElse
               typeName.StartsWith("System.Security.", StringComparison.Ordinal) Then
                Throw New System.Runtime.Serialization.SerializationException("Unexpected type in settings file: " & typeName)
            End If
            ' Returning Nothing for an accepted type lets the formatter resolve the type through
            ' its normal binding.
            Return Nothing
        End Function
    End Class

End Class
End Namespace
