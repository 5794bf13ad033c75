' Rebuilds the localized captions and tooltips of the main form's ribbon panels, menus, toolbars
' and status-bar buttons from StringTable, mostly through GetStr. It also lays out the
' status-strip overlays when the form resizes, and fits every MDI document to the dock panel's
' document area. Clicks on the drawing and tools menus are dispatched by each item's Tag, either
' to CadCommandHelper.StartCommand or by setting editor state directly. That state is shared
' through RibbonSetup and RibbonSetup.MainForm (drawing mode, polyline points, grips,
' EmptySetting). Option Compare Text makes the string comparisons here, including every Select
' Case on a Tag and the language-code test, ignore case.
Option Compare Text

Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Drawing.Drawing2D
Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports ObjLib.Controls
Imports OpenTK
Imports OpenTK.Graphics
Imports System.Globalization
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Class MainForm
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Assigns every caption in one straight sequence inside a single Try, so an exception from any
    ''' lookup or control stops all later assignments. Controls past that point keep their previous
    ''' text, and the message is shown to the user. Where a control is assigned twice in this
    ''' method, the later assignment is the one that remains.
    ''' </summary>
    Public Sub LanguageUpdate()


        Try
            ' Convert.ToChar(String) throws unless the separator is exactly one character, and
            ' that throw skips every caption below. For en-US the group separator is "," and the
            ' decimal separator "."; for de-DE they are reversed.
            RibbonSetup.RegistryAppName = CStr(System.Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator))
            RibbonSetup.RegistryKey = CStr(System.Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))

            ' Substitutes StringTable.CachedString502 for each occurrence of the app-name text in
            ' the raw table string; this line does not go through GetStr.
            AnnotationTextMoreButton.Text = Replace(StringTable.GetString2205(), StringTable.AppNameText(), StringTable.CachedString502())


            ' Each ribbon panel receives its localized title through PanelTagValidate, one table
            ' entry per panel.
            PanelDrawing.PanelTagValidate(GetStr(StringTable.CachedString1564()))
            PanelModify.PanelTagValidate(GetStr(StringTable.CachedString1566()))
            PanelLayer.PanelTagValidate(GetStr(StringTable.CachedString1567()))
            PanelProperties.PanelTagValidate(GetStr(StringTable.CachedString1569()))
            PanelAnnotation.PanelTagValidate(GetStr(StringTable.CachedString1571()))
            PanelInsert.PanelTagValidate(GetStr(StringTable.CachedString1572()))
            PanelClipboard.PanelTagValidate(GetStr(StringTable.CachedString1574()))
            PanelMap.PanelTagValidate(GetStr(StringTable.GetString2376()))
            PanelInsertInsert.PanelTagValidate(GetStr(StringTable.GetString2377()))
            PanelInsertReference.PanelTagValidate(GetStr(StringTable.GetString2378()))
            PanelInsertBlockDef.PanelTagValidate(GetStr(StringTable.GetString2379()))
            PanelInsertDesignCenter.PanelTagValidate(GetStr(StringTable.GetString2380()))
            PanelViewPalettes.PanelTagValidate(GetStr(StringTable.GetString2381()))
            PanelForms.PanelTagValidate(GetStr(StringTable.GetString2382()))
            PanelFormatFormat.PanelTagValidate(GetStr(StringTable.GetString2383()))
            PanelOutputPrint.PanelTagValidate(GetStr(StringTable.GetString2384()))
            PanelOutputExport.PanelTagValidate(GetStr(StringTable.GetString2385()))

            MenuItem36.Text = GetStr(StringTable.GetString2386())
            ImportMenuItem.Text = GetStr(StringTable.GetString2387())
            FileHeaderMenuItem.Text = GetStr(StringTable.GetString2388())
            OpenMenuItem.Text = GetStr(StringTable.GetString2389())
            PrintPreviewMenuItem.Text = GetStr(StringTable.GetString2390())
            SaveAsMenuItem.Text = GetStr(StringTable.GetString2391())
            SaveMenuItem.Text = GetStr(StringTable.GetString2392())
            ' My.Forms returns the default instance of each toolbar form. These tooltips reuse the
            ' same keys as the File menu items above, so a button and its menu entry show the same
            ' text.
            My.Forms.StandardToolbar.ToolStripButton1.ToolTipText = GetStr(StringTable.GetString2388())
            My.Forms.StandardToolbar.ToolStripButton2.ToolTipText = GetStr(StringTable.GetString2389())
            My.Forms.StandardToolbar.ToolStripButton3.ToolTipText = GetStr(StringTable.GetString2392())
            My.Forms.StandardToolbar.ToolStripButton4.ToolTipText = GetStr(StringTable.GetString2390())
            My.Forms.StandardToolbar.ToolStripButton5.ToolTipText = GetStr(StringTable.GetString2393())
            My.Forms.StandardToolbar.ToolStripButton6.ToolTipText = GetStr(StringTable.GetString2394())
            ' These keys are shared with MenuItem13 to MenuItem17 further down, keeping the view
            ' toolbar and those menu items in step.
            My.Forms.ViewToolbar.ToolStripButton3.ToolTipText = GetStr(StringTable.GetString2395())
            My.Forms.ViewToolbar.ToolStripButton4.ToolTipText = GetStr(StringTable.GetString2396())
            My.Forms.ViewToolbar.ToolStripButton2.ToolTipText = GetStr(StringTable.GetString2397())
            My.Forms.ViewToolbar.ToolStripButton1.ToolTipText = GetStr(StringTable.GetString2398())


            ToolStripButtonDesignCenter.Text = Replace(StringTable.GetString2259(), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripViewProperty.Text = GetStr(StringTable.GetString2399())

            ' Here the text is translated first and the app-name placeholder is replaced
            ' afterwards, so the substitution works on the localized string.
            ToolFormatDimStyle.Text = Replace(GetStr(StringTable.GetString2326()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatLineType.Text = Replace(GetStr(StringTable.GetString2315()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatLineWeight.Text = Replace(GetStr(StringTable.GetString2319()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatMlineStyle.Text = Replace(GetStr(StringTable.GetString2334()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatTextStyle.Text = Replace(GetStr(StringTable.GetString2322()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatLayer.Text = Replace(GetStr(StringTable.GetString2400()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatColor.Text = Replace(GetStr(StringTable.GetString2401()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolFormatPointStyle.Text = Replace(GetStr(StringTable.GetString2330()), StringTable.AppNameText(), StringTable.CachedString502())

            ToolStripInsertInsert.Text = Replace(GetStr(StringTable.GetString2272()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripInsertEditAttribute.Text = Replace(GetStr(StringTable.GetString2274()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripInsertCreateBlock.Text = Replace(GetStr(StringTable.GetString2262()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripInsertDefineAttributes.Text = Replace(GetStr(StringTable.GetString2265()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripInsertBlockEditor.Text = Replace(GetStr(StringTable.GetString2268()), StringTable.AppNameText(), StringTable.CachedString502())

            ToolDrawLine.Text = GetStr(StringTable.GetString2402())
            ToolDrawPline.Text = Replace(GetStr(StringTable.GetString2403()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolDrawCircleMore.Text = GetStr(StringTable.GetString2122())
            ToolDrawCircle.Text = GetStr(StringTable.GetString2404())
            ToolDrawCircleCR.Text = GetStr(StringTable.StringAt2405())
            ToolDrawCircleCD.Text = GetStr(StringTable.StringAt2406())
            ToolDrawCircle2P.Text = GetStr(StringTable.StringAt2407())
            ToolDrawCircle3P.Text = GetStr(StringTable.StringAt2408())
            ToolDrawArc.Text = GetStr(StringTable.StringAt2409())
            ToolDrawArcMore.Text = GetStr(StringTable.GetString2147())
            ToolDrawArc3P.Text = GetStr(StringTable.StringAt2410())
            ToolDrawArc3P.Text = GetStr(StringTable.StringAt2410())
            ToolDrawArcSCE.Text = GetStr(StringTable.StringAt2411())
            ToolDrawArcSCA.Text = GetStr(StringTable.StringAt2412())
            ToolDrawArcSCL.Text = GetStr(StringTable.StringAt2413())
            ToolDrawArcSEA.Text = GetStr(StringTable.StringAt2414())
            ToolDrawArcSED.Text = GetStr(StringTable.StringAt2415())
            ToolDrawArcSER.Text = GetStr(StringTable.StringAt2416())
            ToolDrawArcCSE.Text = GetStr(StringTable.StringAt2417())
            ToolDrawArcCSA.Text = GetStr(StringTable.StringAt2418())
            ToolDrawArcCSL.Text = GetStr(StringTable.StringAt2419())

            ToolModifyMove.Text = GetStr(StringTable.StringAt2420())
            ToolModifyCopy.Text = GetStr(StringTable.StringAt2421())
            StretchButton.Text = GetStr(StringTable.StringAt2422())
            ToolModifyRotate.Text = GetStr(StringTable.StringAt2423())
            ToolModifyMirror.Text = GetStr(StringTable.StringAt2424())
            ToolModifyScale.Text = GetStr(StringTable.StringAt2425())
            ToolModifyTrim.Text = GetStr(StringTable.StringAt2426())
            ToolModifyFillet.Text = GetStr(StringTable.StringAt2427())
            ToolModifyChamfer.Text = GetStr(StringTable.StringAt2428())
            ToolModifyArray.Text = GetStr(StringTable.StringAt2429())
            ToolModifyExplode.Text = GetStr(StringTable.StringAt2430())
            ToolModifyOffset.Text = GetStr(StringTable.StringAt2431())
            JoinButton.Text = GetStr(StringTable.StringAt2432())
            ExtentButton.Text = GetStr(StringTable.StringAt2433())
            ToolModifyErase.Text = GetStr(StringTable.StringAt2434())

            ' Uses the same key and substitution as ToolFormatLayer, so both layer buttons read
            ' alike.
            ToolLayer.Text = Replace(GetStr(StringTable.GetString2400()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolLayerChangetoCurrentLayer.Text = GetStr(StringTable.StringAt2435())
            ToolLayerMatch.Text = GetStr(StringTable.StringAt2436())

            ToolAnnotationText.Text = GetStr(StringTable.StringAt2437())
            ' This replaces the value set near the top of the method, so the substituted app-name
            ' text from that earlier line is not what remains.
            AnnotationTextMoreButton.Text = GetStr(StringTable.StringAt2438())
            TextMenuItem.Text = GetStr(StringTable.StringAt2438())
            MultilineTextMenuItem.Text = GetStr(StringTable.StringAt2439())

            ToolBlockInsert.Text = GetStr(StringTable.StringAt2440())

            PageTab.Text = GetStr(StringTable.StringAt2441())
            TabView.Text = GetStr(StringTable.StringAt2442())
            TabFormat.Text = GetStr(StringTable.StringAt2443())
            HelpTabPage.Text = GetStr(StringTable.StringAt2444())
            FileTabPage.Text = GetStr(StringTable.StringAt2445())
            InsertTabPage.Text = GetStr(StringTable.StringAt2446())
            TabOutput.Text = GetStr(StringTable.StringAt2447())

            ' Only the first drawing tab is renamed. TabPages(0) throws if the tab control has no
            ' pages, which ends the method through the Catch.
            TabDrawingForms.TabPages(0).Text = GetStr(StringTable.CachedString1513())


            ' LayerDropDown and FileMenuItem get the same localized string.
            LayerDropDown.Text = GetStr(StringTable.GetString2236())
            FileMenuItem.Text = GetStr(StringTable.GetString2236())
            EditMenuItem.Text = GetStr(StringTable.StringAt2448())

            InsertImageButton.Text = Replace(GetStr(StringTable.GetString2252()), StringTable.AppNameText(), StringTable.CachedString502())
            ToolStripButtonDesignCenter.Text = GetStr(StringTable.StringAt2449())
            ViewBlocksButton.Text = GetStr(StringTable.GetString2281())
            ToolStripOutputPrinter.Text = GetStr(StringTable.GetString2346())
            HelpAboutButton.Text = GetStr(StringTable.GetString2359())
            HelpActivateButton.Text = GetStr(StringTable.GetString2353())
            PrintButton.Text = GetStr(StringTable.StringAt2450())

            StartDrawButton.Text = GetStr(StringTable.LoadString2003())
            StartOpenButton.Text = GetStr(StringTable.LoadString2001())
            StartNewLabel.Text = GetStr(StringTable.LoadString1995())
            StartRecentProjectLabel.Text = GetStr(StringTable.LoadString1999())
            StartNewsLabel.Text = GetStr(StringTable.LoadString1997())
            ChangeLanguageLabel.Text = GetStr(StringTable.StringAt2451())


            ' Chooses between two fixed pairs of vertex menu texts by language code instead of
            ' using GetStr. Under Option Compare Text the match ignores case.
            If _languageCode = StringTable.GetString1331() Then
                AddVertexToolStripMenuItem.Text = StringTable.StringAt2452()
                RemoveVertexToolStripMenuItem.Text = StringTable.StringAt2453()
            Else
                AddVertexToolStripMenuItem.Text = StringTable.StringAt2454()
                RemoveVertexToolStripMenuItem.Text = StringTable.StringAt2455()
            End If

            MenuItem26.Text = GetStr(StringTable.StringAt2456())
            MenuItem25.Text = GetStr(StringTable.StringAt2457())
            SeventhMenuItem.Text = GetStr(StringTable.StringAt2458())
            EighthMenuItem.Text = GetStr(StringTable.StringAt2459())
            NinthMenuItem.Text = GetStr(StringTable.StringAt2460())
            TenthMenuItem.Text = GetStr(StringTable.StringAt2461())
            EleventhMenuItem.Text = GetStr(StringTable.StringAt2462())
            TwelfthMenuItem.Text = GetStr(StringTable.StringAt2463())
            MenuItem24.Text = GetStr(StringTable.StringAt2464())
            MenuItem23.Text = GetStr(StringTable.StringAt2465())
            MenuItem22.Text = GetStr(StringTable.StringAt2466())
            MenuItem21.Text = GetStr(StringTable.StringAt2467())
            SeventeenthMenuItem.Text = GetStr(StringTable.StringAt2468())
            EighteenthMenuItem.Text = GetStr(StringTable.StringAt2469())
            NineteenthMenuItem.Text = GetStr(StringTable.StringAt2470())
            TwentiethMenuItem.Text = GetStr(StringTable.StringAt2471())
            TwentyFirstMenuItem.Text = GetStr(StringTable.StringAt2472())
            TwentySecondMenuItem.Text = GetStr(StringTable.StringAt2473())
            MenuItem13.Text = GetStr(StringTable.GetString2396())
            MenuItem14.Text = GetStr(StringTable.GetString2397())
            MenuItem15.Text = GetStr(StringTable.GetString2395())
            MenuItem16.Text = GetStr(StringTable.GetString2393())
            MenuItem17.Text = GetStr(StringTable.GetString2394())
            MenuItem18.Text = GetStr(StringTable.StringAt2474())
            MenuItem19.Text = GetStr(StringTable.StringAt2475())
            MenuItem20.Text = GetStr(StringTable.StringAt2476())
            MenuItem27.Text = GetStr(StringTable.StringAt2477())
            MenuItem28.Text = GetStr(StringTable.StringAt2478())
            MenuItem29.Text = GetStr(StringTable.StringAt2479())
            MenuItem30.Text = GetStr(StringTable.StringAt2480())
            MenuItem31.Text = GetStr(StringTable.StringAt2481())
            MenuItem32.Text = GetStr(StringTable.StringAt2482())
            ThirteenthMenuItem.Text = GetStr(StringTable.StringAt2483())
            FourteenthMenuItem.Text = GetStr(StringTable.StringAt2484())
            FifteenthMenuItem.Text = GetStr(StringTable.StringAt2485())
            SixteenthMenuItem.Text = GetStr(StringTable.StringAt2486())
            SixthMenuItem.Text = GetStr(StringTable.StringAt2487())

            ToolDrawLine.ToolTipText = GetStr(StringTable.StringAt2488())
            ToolDrawPline.ToolTipText = GetStr(StringTable.StringAt2489())
            ToolDrawCircle.ToolTipText = GetStr(StringTable.StringAt2490())
            ToolDrawArc.ToolTipText = GetStr(StringTable.StringAt2491())
            RibbonGridButton.ToolTipText = GetStr(StringTable.StringAt2492())
            ToolDrawPoint.ToolTipText = GetStr(StringTable.StringAt2493())
            ToolDrawHatch.ToolTipText = GetStr(StringTable.StringAt2494())
            ToolModifyMove.ToolTipText = GetStr(StringTable.StringAt2495())
            ToolModifyCopy.ToolTipText = GetStr(StringTable.StringAt2496())
            ToolModifyRotate.ToolTipText = GetStr(StringTable.StringAt2497())
            ToolModifyMirror.ToolTipText = GetStr(StringTable.StringAt2498())
            ToolModifyScale.ToolTipText = GetStr(StringTable.StringAt2499())
            ToolModifyTrim.ToolTipText = GetStr(StringTable.StringAt2500())
            ToolLayer.ToolTipText = GetStr(StringTable.StringAt2501())
            ToolLayerChangetoCurrentLayer.ToolTipText = GetStr(StringTable.StringAt2502())
            ToolLayerHideAllExceptSelected.ToolTipText = GetStr(StringTable.StringAt2503())
            ToolLayerRestoreAfterLayISO.ToolTipText = GetStr(StringTable.StringAt2504())
            ToolLayerHideSelectedLayer.ToolTipText = GetStr(StringTable.StringAt2505())
            ToolLayerLockSelected.ToolTipText = GetStr(StringTable.StringAt2506())
            ToolLayerUnlockSelected.ToolTipText = GetStr(StringTable.StringAt2507())
            ToolLayerMatch.ToolTipText = GetStr(StringTable.StringAt2508())
            ToolLayerShowAll.ToolTipText = GetStr(StringTable.StringAt2509())
            ' These three labels take CommonText directly, without a GetStr lookup, so their
            ' tooltips do not change with the language.
            ColorLabel.ToolTipText = StringTable.CommonText()
            LineWeightLabel.ToolTipText = StringTable.CommonText()
            LineTypesLabel.ToolTipText = StringTable.CommonText()
            ToolAnnotationText.ToolTipText = GetStr(StringTable.StringAt2510())
            ZoomInButton.ToolTipText = GetStr(StringTable.StringAt2511())
            ZoomOutButton.ToolTipText = GetStr(StringTable.StringAt2512())
            DimRadiusButton.ToolTipText = GetStr(StringTable.StringAt2513())
            DimDiameterButton.ToolTipText = GetStr(StringTable.StringAt2514())
            RibbonSnapButton.ToolTipText = GetStr(StringTable.StringAt2515())
            PanButton.ToolTipText = GetStr(StringTable.StringAt2516())
            ToolBlockInsert.ToolTipText = GetStr(StringTable.StringAt2517())
            ToolBlockCreate.ToolTipText = GetStr(StringTable.StringAt2518())
            ToolBlockEdit.ToolTipText = GetStr(StringTable.StringAt2519())
            ToolBlockAttribute.ToolTipText = GetStr(StringTable.StringAt2520())


            ' Resets the command line's visible text to the localized default, discarding anything
            ' typed there.
            CommandLine.Text = GetStr(StringTable.CommandLineText())
            SnapButton.ToolTipText = GetStr(StringTable.StringAt2521())
            GridButton.ToolTipText = GetStr(StringTable.StringAt2522())
            OrthoButton.ToolTipText = GetStr(StringTable.StringAt2523())
            PolarButton.ToolTipText = GetStr(StringTable.StringAt2524())
            ToolOSNAP.ToolTipText = GetStr(StringTable.StringAt2525())
            OtrackButton.ToolTipText = GetStr(StringTable.StringAt2526())
            DynButton.ToolTipText = GetStr(StringTable.StringAt2527())
            ToolLwtButton.ToolTipText = GetStr(StringTable.StringAt2528())



            ' The canvas reset runs only once RibbonSetup.MainForm has been assigned; while it is
            ' Nothing, only the captions are updated.
            If Not RibbonSetup.MainForm Is Nothing Then
                CanvasDrawing.ResetState()
            End If

        Catch ex As Exception
            ' The exception is reported and not rethrown, so callers of LanguageUpdate carry on
            ' normally.
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every resize of the form and rebuilds the status-strip overlays from the current
    ''' sizes, so it must be kept free of side effects that build up over repeated calls.
    ''' </summary>
    Private Sub ArrangeControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Me.Text = RibbonSetup.StatusText

        ' The output box fills the form height below its top, less a fixed 230 px margin. For a
        ' 900 px form with OutputBox.Top at 400, the height becomes 270.
        Me.OutputBox.Height = Me.Height - Me.OutputBox.Top - 230
        ' Places the progress panel over CoordinateLabel by adding the label's offset inside the
        ' strip to the strip's own position, then insets it by 2 px left, 4 px top, 4 px narrower
        ' and 6 px shorter.
        PanelProgressBar.Top = StatusStrip.Bounds.Top + CoordinateLabel.Bounds.Top + 4
        PanelProgressBar.Left = StatusStrip.Bounds.Left + CoordinateLabel.Bounds.Left + 2
        PanelProgressBar.Width = CoordinateLabel.Width - 4
        PanelProgressBar.Height = CoordinateLabel.Height - 6

        MainProgressBar.Dock = DockStyle.Fill

        ' A maximized window has no outer border, so the resize label needs a 10 px right margin
        ' instead of 30.
        If Me.WindowState = FormWindowState.Maximized Then
            LabelRibbonResize.Left = Me.Width - LabelRibbonResize.Width - 10
        Else
            LabelRibbonResize.Left = Me.Width - LabelRibbonResize.Width - 30

        End If

        ' DrawingPanel is given the strip's height so it lines up with the status bar row.
        DrawingPanel.Height = StatusStrip.Height



        Dim pb_panel1_scrrenpoint As Point
        ' Subtracting Me.Left and Me.Top before PointToScreen roughly cancels the form's screen
        ' position that PointToScreen adds back. The panel starts about 5 px left of
        ' ViewDropDown's right edge and its own height plus 5 px above the strip, offset by the
        ' window frame.
        pb_panel1_scrrenpoint = StatusStrip.PointToScreen(New Point((ViewDropDown.Bounds.Left - Me.Left) + ViewDropDown.Bounds.Width - 5, -Me.Top - DrawingPanel.Height - 5))


        ' Brought to the front so the panel draws over the strip and any controls it overlaps.
        DrawingPanel.BringToFront()
        DrawingPanel.BackColor = Color.White

        DrawingPanel.Location = pb_panel1_scrrenpoint
        ' The width runs from the panel's left edge to 10 px short of the strip's right edge. It
        ' depends on the Location set just above, so these two lines must stay in this order.
        DrawingPanel.Width = StatusStrip.Width - DrawingPanel.Location.X - 10

        ' Runs last, after the status-strip controls have their final positions.
        CadCommandHelper.LayoutCommandLine()
    End Sub

    ''' <summary>
    ''' Fits each MDI document into the dock panel's document area. Each child is made 5 px smaller
    ''' than that area, and its parent container is undocked and placed over the same rectangle,
    ''' converted from dockPanel coordinates to this form's client coordinates.
    ''' </summary>
    Public Sub ResizeDocuments()
        For Each MdiChild As Form In Me.MdiChildren
            ' With implicit conversion, any MDI child that is not a Form1 throws
            ' InvalidCastException here before it is resized.
            Dim negafform As Form1 = MdiChild
            MdiChild.Width = Me.dockPanel.DocumentWindowBounds.Width - 5
            MdiChild.Height = Me.dockPanel.DocumentWindowBounds.Height - 5
            ' The parent must be undocked first; otherwise docking would override the Bounds set
            ' on the next line.
            MdiChild.Parent.Dock = DockStyle.None
            MdiChild.Parent.Bounds = RectangleToClient(dockPanel.RectangleToScreen(dockPanel.DocumentWindowBounds))
            MdiChild.Parent.BringToFront()
        Next
        ' The start page lies over the documents' area, in front of it while shown.
        GetStartingPanel().BringToFront()
        If Not RibbonSetup.MainForm Is Nothing Then
            Dim EPGS As Integer = RibbonSetup.MainForm.epsg_code
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Tag. A Tag that matches no case does nothing, and with
    ''' Option Compare Text the matching ignores case.
    ''' </summary>
    Sub HandleDrawingMenuClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        Select Case e.ClickedItem.Tag
            Case StringTable.GetString1286()


                ' Starts the command with a fresh one-element vertex array, so points from an
                ' earlier polyline are not carried over.
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}


                ' The command name is the second space-separated word of the item's text; for
                ' example, "Draw Line" gives "Line". Text with no space throws
                ' IndexOutOfRangeException, which is not caught here.
                Call CadCommandHelper.StartCommand(e.ClickedItem.ToString.Split(" ")(1))


            Case StringTable.SelectSimilarText()

                Select_Similar_Setting.selectsimilar()
            Case StringTable.CachedString1649()

                ' Clears both grip collections before resetting the editor, so no selection grips
                ' remain once the state is reset.
                RibbonSetup.MainForm.SelectedGrips.Clear()
                RibbonSetup.MainForm.SecimGrips.Clear()
                CommandCleanup.ResetEditorState()


            Case StringTable.CachedString1652()

                ' In this case the command started differs from the Tag string. In the cases that
                ' follow, the Tag itself is passed as the command name.
                CadCommandHelper.StartCommand(StringTable.EllipseCommandText())
            Case StringTable.CachedString441()

                CadCommandHelper.StartCommand(StringTable.CachedString441())
            Case StringTable.CachedString417()


                CadCommandHelper.StartCommand(StringTable.CachedString417())


            Case StringTable.CachedString415()


                CadCommandHelper.StartCommand(StringTable.CachedString415())


            Case StringTable.CachedString420()


                CadCommandHelper.StartCommand(StringTable.CachedString420())

            Case StringTable.CachedString416()

                CadCommandHelper.StartCommand(StringTable.CachedString416())


            Case StringTable.LoadString1744()


                ' Unlike the other cases, this one enters its mode by hand instead of through
                ' StartCommand. It sets both mode fields, records the last command, stores
                ' EmptySetting and then shows the text prompt on the command line.
                RibbonSetup.MainForm.DrawingMode = 2091
                RibbonSetup.MainForm.DrawingMode_alt = 1

                RibbonSetup.MainForm.LastCommandEkle(StringTable.CachedString372())

                RibbonSetup.EmptySetting = StringTable.CachedString375()

                CadCommandHelper.SetCommandLineText(StringTable.AppNameText(), Keys.None, GetStr(StringTable.EnterTextPrompt()) + StringTable.CommandPromptSuffix())

        End Select
    End Sub

    ''' <summary>
    ''' Uses the same Tag dispatch as HandleDrawingMenuClick; unmatched Tags are ignored.
    ''' </summary>
    Private Sub HandleToolsMenuClick(sender As Object, e As ToolStripItemClickedEventArgs)

        Select Case e.ClickedItem.Tag
            Case StringTable.GetString1286()

                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}

                ' The command name is again the second space-separated word of the item's text,
                ' and text without a space throws IndexOutOfRangeException.
                Dim menu() As String = e.ClickedItem.ToString.Split(" ")


                ' Multiline text does not go through StartCommand. It sets DrawingMode and the
                ' prompt directly and puts the multiline-text options into EmptySetting; every
                ' other name is started as a command.
                If menu(1) = StringTable.MultilineText() Then

                    RibbonSetup.MainForm.DrawingMode = 2020

                    CadCommandHelper.SetCommandLineText(StringTable.AppNameText(), Keys.None, GetStr(StringTable.EnterTextPrompt()) + StringTable.CommandPromptSuffix())
                    RibbonSetup.EmptySetting = StringTable.MTextOptionsText()
                Else

                    Call CadCommandHelper.StartCommand(menu(1))
                End If


            Case StringTable.CachedString1639()

            Case StringTable.CachedString1646()
                ' Opens the general settings form directly, while the next case reaches settings
                ' through the command pipeline instead.
                ObjLib.GeometryHelpers.ShowGeneralSettingForm()
            Case StringTable.CachedString1642()
                Call CadCommandHelper.StartCommand(StringTable.SettingsCommandText())
            Case StringTable.UndoText()

                ' Undo and redo are delegated to RibbonSetup, which holds the shared history for
                ' both.
                RibbonSetup.Undo()

            Case StringTable.RedoText()
                RibbonSetup.Redo()


            Case StringTable.CachedString1606()
                ' Zooms using the same CommonText value that the colour, line-weight and line-type
                ' labels receive as their tooltip.
                ZoomHelper.ZoomToLayer(StringTable.CommonText())

            Case StringTable.CachedString1614()
                ZoomHelper.RestoreZoom()

        End Select

    End Sub
End Class
End Namespace
