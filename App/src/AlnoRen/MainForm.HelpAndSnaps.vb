' Handlers for the main form's ribbon, help menu and status bar. They build the line type popup,
' toggle line weight display, start commands from button tags, set temporary object snap modes and
' dock the symbol and properties palettes. They also switch the interface language, owner-draw the
' recent files list with a hover highlight, check registration and show balloon tips. The popup is
' held in custoncolorform, the hovered row in _cursorState, and the registration result in
' demomode. CheckDemoMode shows the register dialog before IsRegistrationValid reads the data that
' dialog holds.
Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking
Imports ObjLib
Imports OpenTK
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Builds a new borderless popup on each mouse-up over the line type strip: a scrollable
    ''' CustomPanelControl list above an 18-pixel header panel, with ColorPanelHandlers carrying the
    ''' shared controls and font between the event handlers.
    ''' </summary>
    Private Sub ShowLineTypeDropdown(sender As Object, e As MouseEventArgs) Handles ToolStripPropLType.MouseUp
        Dim handlers As New ColorPanelHandlers(Nothing)
        handlers.Host = Me
        ' The font family and header font are made per popup and disposed together in the form's
        ' Disposed handler below.
        Dim sgFont As New FontFamily(StringTable.CachedString1521())
        handlers.HeaderFont = New Font(sgFont, 8, FontStyle.Regular)

        ' Closing any previous popup first keeps only one popup alive and releases its fonts
        ' through its Disposed handler.
        If custoncolorform IsNot Nothing Then
            custoncolorform.Close()
            custoncolorform = Nothing
        End If
        custoncolorform = New Form
        AddHandler custoncolorform.Disposed, Sub(s As Object, ev As EventArgs)
                                                 handlers.HeaderFont.Dispose()
                                                 sgFont.Dispose()
                                             End Sub
        custoncolorform.Tag = StringTable.StringAt2556()
        custoncolorform.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        custoncolorform.ShowInTaskbar = False
        custoncolorform.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        ' The location is chosen by three cases, each using fixed pixel offsets from the
        ' properties tool strip's parent. When the form is maximized, those offsets are used as
        ' they are. When the strip sits on a TabPage, the form's Left and Top are added, because
        ' the parent's location is relative to the form. Otherwise, the location is taken from the
        ' grandparent.
        If Me.WindowState = FormWindowState.Maximized Then

            custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + 36, GetToolStripProperties().Parent.Location.Y + (80 + 24 + 24))
        ElseIf GetToolStripProperties().Parent.Parent.GetType = GetType(System.Windows.Forms.TabPage) Then

            custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + Me.Left + 35 + 9, GetToolStripProperties().Parent.Location.Y + Me.Top + (80 + 31 + 24 + 24))
        Else
            custoncolorform.Location = New Point(GetToolStripProperties().Parent.Parent.Location.X, GetToolStripProperties().Parent.Parent.Location.Y + 98)
        End If


        ' Each row is 18 pixels high, plus one row for the header: 10 line types give 198. Up to
        ' 12 rows fit within 234; 13 rows give 252, which caps the height at 239 and adds a
        ' scrollbar.
        Dim itn As Integer = (RibbonSetup.ActiveDrawing.LineTypesCollection.Count * 18) + 18

        ' With 10 line types the popup is 205 pixels high, itn plus 7; any list taller than 234
        ' gets the fixed 239.
        custoncolorform.Size = New Size(ToolStripPropLType.Width + 50, CInt(IIf(itn > 234, 239, itn + 7)))

        custoncolorform.BackColor = Color.FromArgb(110, 110, 110)

        handlers.LineTypeList = New CustomPanelControl(custoncolorform)
        handlers.LineTypeList.Dock = DockStyle.None
        handlers.LineTypeList.MyStyle = 2
        handlers.LineTypeList.itemCount = RibbonSetup.ActiveDrawing.LineTypesCollection.Count
        handlers.LineTypeList.drawme()
        custoncolorform.Controls.Add(handlers.LineTypeList)



        ' Without a scrollbar, the list is widened by the 18 pixels the scrollbar would otherwise
        ' cover.
        If itn <= 234 Then
            With handlers.LineTypeList
                .Width += 18
            End With
        End If


        If itn > 234 Then

            Dim scrollHandlers As New ScrollBarHandlers()
            scrollHandlers.Handlers = handlers
            scrollHandlers.Scrollbar = New System.Windows.Forms.VScrollBar
            With scrollHandlers.Scrollbar

                ' The scroll range covers the rows past the 13 visible ones, plus two rows. With
                ' 20 line types, Maximum is 7*18+36 = 162, and both change steps are CInt(16.2) =
                ' 16.
                .Maximum = ((scrollHandlers.Handlers.LineTypeList.itemCount - 13) * 18) + 36
                .LargeChange = CInt(.Maximum / 10)
                .SmallChange = CInt(.Maximum / 10)
                .Dock = DockStyle.None
                .Location = New Drawing.Point(custoncolorform.Width - 18, 0)
                .Size = New Size(17, custoncolorform.Height - 18)


                ' Counts the layers that come before the active layer in the active page's layer
                ' collection. If no name matches, the loop ends with the full count.
                Dim counterNecessary As Integer = 0
                For Each lyr As Layers In RibbonSetup.ActiveDrawing.activePage.LayerCollection.Values
                    If lyr.Name = RibbonSetup.ActiveDrawing.activePage.ActiveLayerIndex.Name Then
                        Exit For
                    End If
                    counterNecessary += 1
                Next

                ' Picks the first scroll position: near the end when the count is past the last
                ' fully scrollable row, one row height per counted item plus 5 otherwise, or the
                ' top for zero. With 20 items and a count of 3, Value is 3*18+5 = 59.
                If counterNecessary > scrollHandlers.Handlers.LineTypeList.itemCount - 13 Then
                    .Value = .Maximum - 18
                ElseIf counterNecessary > 0 Then
                    .Value = (counterNecessary * 18) + 5
                Else
                    .Value = 0
                End If
                ' The list is shifted up by the scroll value so that the matching rows are in
                ' view; OnScroll and OnMouseWheel keep moving it after this.
                scrollHandlers.Handlers.LineTypeList.Top = 0 - .Value
                AddHandler scrollHandlers.Scrollbar.Scroll, AddressOf scrollHandlers.OnScroll
                AddHandler scrollHandlers.Handlers.LineTypeList.MouseWheel, AddressOf scrollHandlers.OnMouseWheel

            End With
            custoncolorform.Controls.Add(scrollHandlers.Scrollbar)
            scrollHandlers.Scrollbar.BringToFront()

        End If

        ' The header is docked to the bottom with the same 18-pixel height that itn reserves for
        ' it.
        handlers.HeaderPanel = New Panel()
        handlers.HeaderPanel.Dock = DockStyle.Bottom
        handlers.HeaderPanel.BackColor = Color.FromArgb(150, 150, 150)
        handlers.HeaderPanel.Height = 18

        custoncolorform.Controls.Add(handlers.HeaderPanel)
        ' The header and scrollbar are brought to the front and the list sent back, so the list,
        ' which is not docked, cannot cover them.
        handlers.HeaderPanel.BringToFront()
        handlers.LineTypeList.SendToBack()
        AddHandler handlers.HeaderPanel.Paint, AddressOf handlers.PaintHeader
        AddHandler handlers.HeaderPanel.MouseDown, AddressOf handlers.HighlightHeader
        AddHandler handlers.HeaderPanel.MouseUp, AddressOf handlers.ConfirmColorSelection
        AddHandler handlers.HeaderPanel.MouseEnter, AddressOf handlers.OnResetClicked
        AddHandler handlers.HeaderPanel.MouseLeave, AddressOf handlers.OnDefaultClicked
        AddHandler custoncolorform.Deactivate, AddressOf handlers.OnLineTypeClicked
        ' Mono raises no Deactivate when the popup, never activated, closes on a chosen row: its closing takes the
        ' choice, as the colour and line weight popups' closing does.
        AddHandler custoncolorform.FormClosing, AddressOf handlers.OnLineTypeClicked


        ' Showing the popup with the main form as owner keeps it above that form.
        custoncolorform.Show(Me)
    End Sub

    ''' <summary>
    ''' Flips the drawing's line weight display and swaps the button image to match, then refreshes
    ''' the cursor and redraws the GL view. Any exception, such as one raised when there is no
    ''' active drawing, is caught and ignored.
    ''' </summary>
    Private Sub ToggleLineWeight(sender As Object, e As EventArgs)
        Try
            If Not RibbonSetup.ActiveDrawing.ShowLineWeight Then
                RibbonSetup.ActiveDrawing.ShowLineWeight = True
                GetToolLwtButton().Image = My.Resources.GetBitmap59()
            Else
                RibbonSetup.ActiveDrawing.ShowLineWeight = False
                GetToolLwtButton().Image = My.Resources.GetBitmap58()
            End If
            RibbonSetup.ActiveDrawing.CursorChange()
            RibbonSetup.ActiveDrawing.glControlPaint()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OpenSettingsDocument(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(StringTable.SettingsCommandText())
    End Sub

    Private Sub OpenRecentDocument(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(StringTable.RecentCommandText())
    End Sub

    ''' <summary>
    ''' Each tool button stores its command text in Tag, and that text is handed to the command
    ''' starter as it stands.
    ''' </summary>
    Private Sub OpenToolButtonOneTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetToolStripInsertInsert().Tag))
    End Sub

    Private Sub OpenToolButtonTwoTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetToolStripInsertEditAttribute().Tag))
    End Sub

    Private Sub OpenToolButtonThreeTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetToolStripInsertCreateBlock().Tag))
    End Sub

    Private Sub OpenToolButtonFourTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetToolStripInsertDefineAttributes().Tag))
    End Sub

    Private Sub OpenToolButtonFiveTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetToolStripInsertBlockEditor().Tag))
    End Sub

    ''' <summary>
    ''' _hasFocus follows the panel's Enter and Leave events.
    ''' </summary>
    Private Sub OnPanelEnter(sender As Object, e As EventArgs)
        _hasFocus = True
    End Sub

    Private Sub OnPanelLeave(sender As Object, e As EventArgs)
        _hasFocus = False
    End Sub

    Private Sub OpenToolButtonSixTarget(sender As Object, e As EventArgs)
        CadCommandHelper.StartCommand(CStr(GetInsertImageButton().Tag))
    End Sub

    ''' <summary>
    ''' Each single-snap handler turns on the temporary snap flag and assigns a fresh ObjSnaps with
    ''' one mode set, so the modes set by an earlier click are replaced, not added to.
    ''' </summary>
    Private Sub EnableMidpointSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Midpoint = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableIntersectionSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Intersection = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableApparentIntersectionSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.ApparentIntersection = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableExtensionSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Extension = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableCenterSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Center = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableQuadrantSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Quadrant = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableTangentSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Tangent = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnablePerpendicularSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Perpendicular = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub EnableNodeSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Node = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    ''' <summary>
    ''' Sets the same temporary mode as EnableIntersectionSnap.
    ''' </summary>
    Private Sub EnableIntersectionSnapAlt(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Intersection = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    ''' <summary>
    ''' Assigns an ObjSnaps with no mode set here, while leaving the temporary flag on.
    ''' </summary>
    Private Sub ClearSnapModes(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    Private Sub ShowSnapAidsOverlay(sender As Object, e As EventArgs)
        showDrawingAids(2)
    End Sub

    Private Sub EnableNearestSnap(sender As Object, e As EventArgs)
        RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
        Dim snaps As New ObjSnaps
        snaps.Nearest = True
        RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
    End Sub

    ''' <summary>
    ''' Sets nine snap modes at once and turns on temporary object tracking with mode 1. Errors are
    ''' caught and ignored.
    ''' </summary>
    Private Sub EnableAllSnapsAndTracking(sender As Object, e As EventArgs)
        Try
            RibbonSetup.ActiveDrawing.OSNAP_GECICI = True
            Dim snaps As New ObjSnaps
            snaps.Endpoint = True
            snaps.Midpoint = True
            snaps.Intersection = True
            snaps.Center = True
            snaps.Insertion = True
            snaps.Node = True
            snaps.Perpendicular = True
            snaps.Quadrant = True
            snaps.Tangent = True
            RibbonSetup.ActiveDrawing.OSNAP_MODES_GECICI = snaps
            RibbonSetup.ActiveDrawing.OTRACK_GECICI = True
            RibbonSetup.ActiveDrawing.OTRACK_GECICI_mode = 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens whatever the clicked link carries as LinkData, passed to Process.Start as a string.
    ''' </summary>
    Private Sub OpenLinkLabelTarget(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub OpenHelpContents(sender As Object, e As EventArgs)
        DrawingCommands2.ShowDemoNotice()
    End Sub

    ''' <summary>
    ''' The symbol palette is closed and built anew on each call, docked at the left, and the GL
    ''' control is marked inactive. Errors are caught and ignored.
    ''' </summary>
    Private Sub ShowSymbolDockContent(sender As Object, e As EventArgs)
        Try
            If GeometryHelpers.SembollerForm IsNot Nothing Then
                GeometryHelpers.SembollerForm.Close()
                GeometryHelpers.SembollerForm = Nothing
            End If
            GeometryHelpers.ShowSembolForm()
            GeometryHelpers.SembollerForm.Show(dockPanel, DockState.DockLeft)
            RibbonSetup.ActiveDrawing.GlControlActive = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Docks the properties palette at the right, showing the selected entities, or the view's
    ''' data when nothing is selected.
    ''' </summary>
    Private Sub ShowPropertyDockContent(sender As Object, e As EventArgs)
        Try
            ' A palette closed by its caption's close button is disposed: it is built anew.
            If GeometryHelpers.PropertyForm IsNot Nothing AndAlso GeometryHelpers.PropertyForm.IsDisposed Then GeometryHelpers.PropertyForm = Nothing
            GeometryHelpers.ShowPropertyForm()
            GeometryHelpers.PropertyForm.Show(dockPanel, DockState.DockRight)
            ' The selection is held as GCHandle pointers; each one is turned back into its object
            ' to fill the grid. An empty list shows the no-selection data instead.
            Dim secilen As List(Of IntPtr) = RibbonSetup.MainForm.activePage.SecilenCizgiler
            If secilen.Count = 0 Then
                RibbonSetup.MainForm.NoSelectionClassUpdate()
            Else
                ' The palette's saved whole selection (which its type list's first entry gives back to the grid) is
                ' cleared, as Esc clears it for a shown palette, so that the grid keeps the objects given here.
                GeometryHelpers.PropertyForm.selectedObject = Nothing
                GeometryHelpers.PropertyForm.PropertyGridObjeArray = secilen.Select(Function(h) GCHandle.FromIntPtr(h).Target).ToArray()
                GeometryHelpers.PropertyForm.selectedObjects = GeometryHelpers.PropertyForm.PropertyGridObjeArray
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing while DegisiklikYapma is set. Combo index 0 or 1 picks a language code and
    ''' saves a matching setting; any other index leaves the code at StringTable.EmptyText() and
    ''' saves that. The setting is saved before GetLanguageSetting, LanguageUpdate and StartupLoad
    ''' reload the interface with the new code.
    ''' </summary>
    Private Sub ApplyLanguageSelection(sender As Object, e As EventArgs)
        If Not DegisiklikYapma Then
            Try
                _languageCode = StringTable.EmptyText()
                Select Case GetLanguageComboBox().SelectedIndex
                    Case 0
                        _languageCode = StringTable.GetString1331()
                        SaveSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.CachedString1492(), StringTable.GetString1331())
                    Case 1
                        _languageCode = StringTable.GetString1333()
                        SaveSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.CachedString1492(), StringTable.StringAt2559())
                End Select
                SaveSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString1330(), _languageCode)
                GeometryHelpers.GetLanguageSetting(_languageCode)
                LanguageUpdate()
                StartupLoad()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears the register form's Global_deaktivation flag before showing it modally.
    ''' </summary>
    Private Sub ShowRegisterDialog(sender As Object, e As EventArgs)
        GeometryHelpers.RegisterForm.Global_deaktivation = False
        GeometryHelpers.RegisterForm.ShowDialog()
    End Sub

    Private Sub ShowAboutBox(sender As Object, e As EventArgs)
        Dim about As New AboutBox1()
        about.ShowDialog()
    End Sub

    ''' <summary>
    ''' Owner-draws a recent files row with an icon and the file name only. The path is read through
    ''' a late-bound property on the item, and only indexes 0 to 4 are filled, so a sixth row draws
    ''' no name. The hovered row gets a light blue fill and a black border.
    ''' </summary>
    Private Sub DrawFileItem(sender As Object, e As DrawItemEventArgs)
        e.DrawBackground()
        Dim fileName As String = StringTable.EmptyText()
        Select Case e.Index
            Case 0
                fileName = Path.GetFileName(CStr(CallByName(GetRecentFilesListBox().Items(0), StringTable.StringAt2560(), CallType.Get)))
            Case 1
                fileName = Path.GetFileName(CStr(CallByName(GetRecentFilesListBox().Items(1), StringTable.StringAt2560(), CallType.Get)))
            Case 2
                fileName = Path.GetFileName(CStr(CallByName(GetRecentFilesListBox().Items(2), StringTable.StringAt2560(), CallType.Get)))
            Case 3
                fileName = Path.GetFileName(CStr(CallByName(GetRecentFilesListBox().Items(3), StringTable.StringAt2560(), CallType.Get)))
            Case 4
                fileName = Path.GetFileName(CStr(CallByName(GetRecentFilesListBox().Items(4), StringTable.StringAt2560(), CallType.Get)))
        End Select
        If _cursorState > -1 AndAlso _cursorState = e.Index Then
            e.Graphics.FillRectangle(Brushes.LightBlue, e.Bounds)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1))
        End If
        e.Graphics.DrawImage(My.Resources.GetBitmap43(), 2, e.Bounds.Top + 3)
        e.Graphics.DrawString(fileName, GetRecentFilesListBox().Font, Brushes.Black, 35, e.Bounds.Top + 10)
    End Sub

    ''' <summary>
    ''' Opens the file behind the selected row through the same late-bound property; any failure is
    ''' shown in a message box.
    ''' </summary>
    Private Sub OpenSelectedItem(sender As Object, e As MouseEventArgs)
        Try
            If GetRecentFilesListBox().SelectedIndex > -1 Then
                DrawingCommands2.openFile(CallByName(GetRecentFilesListBox().Items(GetRecentFilesListBox().SelectedIndex), StringTable.StringAt2560(), CallType.Get).ToString())
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Tracks the hovered row and repaints only the rows that change. IndexFromPoint gives -1 away
    ''' from the rows. The old row is checked against the item count because the list may have
    ''' shrunk since it was hovered.
    ''' </summary>
    Private Sub UpdateHoverItem(sender As Object, e As MouseEventArgs)
        Dim index As Integer = GetRecentFilesListBox().IndexFromPoint(e.Location)
        If index <> _cursorState Then
            If _cursorState > -1 Then
                Dim previous As Integer = _cursorState
                _cursorState = -1
                If previous <= GetRecentFilesListBox().Items.Count - 1 Then
                    GetRecentFilesListBox().Invalidate(GetRecentFilesListBox().GetItemRectangle(previous))
                End If
            End If
            _cursorState = index
            If _cursorState > -1 And _cursorState < GetRecentFilesListBox().Items.Count Then
                GetRecentFilesListBox().Invalidate(GetRecentFilesListBox().GetItemRectangle(_cursorState))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the register dialog, then sets demomode from the check below and shows the activate
    ''' button only when registration is valid.
    ''' </summary>
    Private Sub CheckDemoMode(sender As Object, e As EventArgs)
        GeometryHelpers.RegisterForm.ShowDialog()
        If Not IsRegistrationValid() Then
            demomode = True
            GetHelpActivateButton().Visible = False
        Else
            demomode = False
            GetHelpActivateButton().Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Checks the stored registration data in order. When the product name entry equals
    ''' StringTable.EmptyText(), the evaluation record and two settings are reset, and the next test
    ''' then returns False. A different product name returns False at once.
    ''' </summary>
    Private Function IsRegistrationValid() As Boolean
        Dim valid As Boolean = False
        Dim info As ArrayList = GeometryHelpers.RegisterForm.GetRegisterInfo()
        Dim checkDate As Date
        If info(0) = StringTable.EmptyText() Then
            info(0) = StringTable.EmptyText()
            Dim evaluation As New EvaluationStructure()
            evaluation.UrunAdi = StringTable.EmptyText()
            evaluation.user_PC = StringTable.EmptyText()
            evaluation.DemoStartDate = New Date(1900, 1, 1)
            evaluation.DemoLastCheckDate = Now
            evaluation.DemoCheckCount = 0
            evaluation.KeyStr = StringTable.EmptyText()
            evaluation.UrunAdi = StringTable.EmptyText()
            evaluation.user_GUID = StringTable.EmptyText()
            evaluation.user_PC = StringTable.EmptyText()
            evaluation.reg_date = New Date(1900, 1, 1)
            GeometryHelpers.EvaluationStructureCollection.Clear()
            GeometryHelpers.EvaluationStructureCollection.Add(evaluation)
            evaluation = Nothing
            SaveSetting(StringTable.GetString953(), StringTable.GetString1335(), StringTable.GetString1336(), CStr(0))
            SaveSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString2368(), StringTable.EmptyText())
        ElseIf Application.ProductName <> info(0) Then
            valid = False
            Return False
        End If
        ' Needs the first three entries set and info(4) below 10. The local expiry is info(5) plus
        ' info(6) months: with 12 months, a check a year and a day after the start gives a
        ' negative day difference, so the key dates are reset and valid becomes False.
        If info(0) <> StringTable.EmptyText() And info(1) <> StringTable.EmptyText() And info(2) <> StringTable.EmptyText() And info(4) < 10 Then
            valid = True
            Dim today As Date = Now
            Dim startDate As Date = CDate(info(5))
            Dim months As Object = info(6)
            Dim endDate As Date = DateAdd(DateInterval.Month, CDbl(months), startDate)
            valid = True
            If DateDiff(DateInterval.Day, today, endDate) < 0 Then
                valid = False
                GeometryHelpers.RegisterForm.RESETkeyDates()
            End If
        Else
            valid = False
            Return False
        End If
        ' The server is asked again only when the last check date in info(3) falls in a different
        ' month or year from now.
        checkDate = CDate(info(3))
        If Not (checkDate.Year = Now.Year) Or Not (checkDate.Month = Now.Month) Then
            Dim response As String = GeometryHelpers.RegisterForm.GetLicenceDateFromServer(info)
            ' The reply's markers choose the branch: a reset of the key dates, a raised check
            ' count, or a reset count with a new check date. Only the last branch parses the
            ' reply.
            If Not response.Contains(StringTable.StringAt2561()) And response.Contains(StringTable.CachedString660()) Then
                GeometryHelpers.RegisterForm.RESETkeyDates()
            ElseIf Not response.Contains(StringTable.StringAt2562()) Then
                GeometryHelpers.RegisterForm.SetCheckCount()
            Else
                GeometryHelpers.RegisterForm.ResetCheckCount()
                GeometryHelpers.RegisterForm.SetCheckDate()
                response = response.Replace(StringTable.StringAt2561(), StringTable.EmptyText())
                response = response.Replace(StringTable.StringAt2562(), StringTable.GetString769())
                response = response.Replace(StringTable.CachedString660(), StringTable.EmptyText()).Trim()
                ' Once the markers are removed, the reply splits on "R" into a server date, a
                ' registration date and a month count, each date written as year-month-day.
                Dim parts As String() = response.Split("R"c)
                Dim serverDate As New Date(CInt(parts(0).Trim().Split("-"c)(0)), CInt(parts(0).Trim().Split("-"c)(1)), CInt(parts(0).Trim().Split("-"c)(2)))
                Dim regDate As New Date(CInt(parts(1).Trim().Split("-"c)(0)), CInt(parts(1).Trim().Split("-"c)(1)), CInt(parts(1).Trim().Split("-"c)(2)))
                ' The expiry is the registration date plus the month count: with 6 months, a
                ' server date past that point makes the day difference negative and resets the key
                ' dates.
                Dim expiry As Date = DateAdd(DateInterval.Month, Int(parts(2).Trim()), regDate)
                GeometryHelpers.RegisterForm.SetRegDate(regDate)
                ' A successful server reply sets valid again, so it overrides the local expiry
                ' result above.
                valid = True
                If DateDiff(DateInterval.Day, serverDate, expiry) < 0 Then
                    GeometryHelpers.RegisterForm.RESETkeyDates()
                    valid = False
                End If
            End If
        End If
        If Not valid Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The circle button takes over the chosen menu item's command and image, so its next plain
    ''' click repeats that choice, then starts the command.
    ''' </summary>
    Private Sub OpenPrimaryToolButton(sender As Object, e As EventArgs)
        GetToolDrawCircle().Tag = GetTanTanRadiusMenuItem().Tag
        GetToolDrawCircle().Image = GetTanTanRadiusMenuItem().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    Private Sub OpenSecondaryToolButton(sender As Object, e As EventArgs)
        GetToolDrawCircle().Tag = GetSecondMenuItem().Tag
        GetToolDrawCircle().Image = GetSecondMenuItem().Image
        CadCommandHelper.StartCommand(CStr(GetToolDrawCircle().Tag))
    End Sub

    ''' <summary>
    ''' Starts the program named by the string table with the link text as its argument; failures
    ''' are shown in a message box.
    ''' </summary>
    Private Sub OpenClickedLink(sender As Object, e As LinkClickedEventArgs)
        Try
            Process.Start(StringTable.StringAt2563(), e.LinkText)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ShowSupportPage(sender As Object, e As EventArgs)
        DrawingCommands2.RunPdfExport()
    End Sub

    Private Sub ShowReleaseNotes(sender As Object, e As EventArgs)
        DrawingCommands2.RunPdfExport()
    End Sub

    ''' <summary>
    ''' Runs once, when the form is first shown, and maximizes it; errors are caught and ignored.
    ''' </summary>
    Private Sub MaximizeWindow(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            WindowState = FormWindowState.Maximized
            GetSetting(StringTable.GetString953(), StringTable.StringAt2564(), StringTable.StringAt2565(), StringTable.DefaultSettingText())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a two-second balloon titled with the button's tool tip, with a prefix and an on or off
    ''' text chosen from the drawing's flag. It is placed above the status bar button by subtracting
    ''' the form's Left and Top before converting to screen coordinates. Nothing is shown without an
    ''' active drawing.
    ''' </summary>
    Private Sub ShowGridBalloon(sender As Object, e As EventArgs)
        If RibbonSetup.ActiveDrawing IsNot Nothing Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = GridButton.ToolTipText
            GetHelpToolTip().Show(CStr(StringTable.StringAt2566() & IIf(RibbonSetup.ActiveDrawing.GRID, StringTable.StringAt2567(), StringTable.StringAt2568())), Me, StatusStrip.PointToScreen(New Point(GridButton.Bounds.Left - Me.Left, 0 - GridButton.Bounds.Height - 50 - Me.Top)), 2000)
        End If
    End Sub

    Private Sub ShowSnapBalloon(sender As Object, e As EventArgs)
        If RibbonSetup.ActiveDrawing IsNot Nothing Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = SnapButton.ToolTipText
            GetHelpToolTip().Show(CStr(StringTable.StringAt2569() & IIf(RibbonSetup.ActiveDrawing.SNAP, StringTable.StringAt2567(), StringTable.StringAt2568())), Me, StatusStrip.PointToScreen(New Point(SnapButton.Bounds.Left - Me.Left, 0 - SnapButton.Bounds.Height - 50 - Me.Top)), 2000)
        End If
    End Sub

    Private Sub ShowDynBalloon(sender As Object, e As EventArgs)
        If RibbonSetup.ActiveDrawing IsNot Nothing Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = DynButton.ToolTipText
            GetHelpToolTip().Show(CStr(StringTable.StringAt2570() & IIf(RibbonSetup.ActiveDrawing.DYN, StringTable.StringAt2567(), StringTable.StringAt2568())), Me, StatusStrip.PointToScreen(New Point(DynButton.Bounds.Left - Me.Left, 0 - DynButton.Bounds.Height - 50 - Me.Top)), 2000)
        End If
    End Sub

    Private Sub ShowOrthoBalloon(sender As Object, e As EventArgs)
        If RibbonSetup.ActiveDrawing IsNot Nothing Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = OrthoButton.ToolTipText
            GetHelpToolTip().Show(CStr(StringTable.StringAt2571() & IIf(RibbonSetup.ActiveDrawing.ORTHO, StringTable.StringAt2567(), StringTable.StringAt2568())), Me, StatusStrip.PointToScreen(New Point(OrthoButton.Bounds.Left - Me.Left, 0 - OrthoButton.Bounds.Height - 50 - Me.Top)), 2000)
        End If
    End Sub

End Class
End Namespace
