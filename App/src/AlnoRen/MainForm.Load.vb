Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports WeifenLuo.WinFormsUI.Docking
Imports ObjLib
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits Form



    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Only when the current culture's decimal separator matches this cached string is a
            ' replacement culture built. Its number and currency separators are swapped for the
            ' cached pair, and it becomes the default culture and default UI culture for the
            ' application domain's threads.
            If Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = StringTable.CachedString426() Then
                Dim culture As New Globalization.CultureInfo(StringTable.GetString1331())
                culture.NumberFormat.CurrencySymbol = StringTable.GetString2364()
                culture.NumberFormat.NumberDecimalSeparator = StringTable.CachedString425()
                culture.NumberFormat.NumberGroupSeparator = StringTable.CachedString426()
                culture.NumberFormat.CurrencyDecimalSeparator = StringTable.CachedString425()
                culture.NumberFormat.CurrencyGroupSeparator = StringTable.CachedString426()
                Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
                Globalization.CultureInfo.DefaultThreadCurrentUICulture = culture
            End If
        Catch ex As Exception
            ' A failure here only shows its message. Loading continues with the culture unchanged.
            MsgBox(ex.Message)
        End Try
        RibbonSetup.StatusText = StringTable.GetString2365() & My.Application.Info.Title & StringTable.GetString2366() & My.Application.Info.Version.ToString
        Me.Text = RibbonSetup.StatusText
        TabPanelMap = MainTabControl.TabPages.Item(StringTable.GetString2367())
        Dim licenseData As String
        licenseData = GetSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString2368(), StringTable.DefaultValue())

        ' Fallback when the registry holds nothing: look for a serialized file under the common
        ' application-data folder and try to restore the registry value from it.
        If licenseData = StringTable.DefaultValue() Then
            Dim dataFolder As String
            dataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            dataFolder = dataFolder & StringTable.GetString2369()
            If Directory.Exists(dataFolder) Then
                If IO.File.Exists(dataFolder & StringTable.GetString2370()) Then
                    Try
                        ' The file is expected to hold a binary-serialized VB Collection. Item 1
                        ' (VB Collections are 1-based) goes to writekey, and the registry value is
                        ' then read again. Any exception is swallowed, so licenseData simply keeps
                        ' the default marker.
                        Dim objBinaryFormatter As New BinaryFormatter
                        Dim filestream2 As New System.IO.FileStream(dataFolder & StringTable.GetString2370(), System.IO.FileMode.Open)
                        Dim ocollection As Collection = objBinaryFormatter.Deserialize(filestream2)
                        filestream2.Close()
                        GeometryHelpers.RegisterForm.writekey(ocollection(1))
                        licenseData = GetSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString2368(), StringTable.DefaultValue())
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
        If (licenseData = StringTable.DefaultValue() Or (Not licenseData.Contains(StringTable.CachedString646()))) Then
            Dim eslemei As EvaluationStructure = New EvaluationStructure
            eslemei.UrunAdi = StringTable.DefaultValue()
            eslemei.user_PC = StringTable.DefaultValue()
            eslemei.DemoStartDate = New Date(1900, 1, 1)
            eslemei.DemoLastCheckDate = New Date(1900, 1, 1)
            eslemei.DemoCheckCount = 0
            eslemei.KeyStr = StringTable.DefaultValue()
            eslemei.UrunAdi = StringTable.DefaultValue()
            eslemei.user_GUID = StringTable.DefaultValue()
            eslemei.user_PC = StringTable.DefaultValue()
            eslemei.reg_date = New Date(1900, 1, 1)
            GeometryHelpers.EvaluationStructureCollection.Clear()
            GeometryHelpers.EvaluationStructureCollection.Add(eslemei)
        Else
            Dim diz() As String
            ' The stored value is pipe-delimited and must have at least 13 fields (indices 0 to
            ' 12). Fewer fields throw an IndexOutOfRangeException, and a bad date or number throws
            ' from CDate or CInt; neither is caught here. Fields 6 and 8 overwrite UrunAdi and
            ' user_PC taken from fields 0 and 1. For example, "A|B|...|X|Y|..." ends with UrunAdi
            ' = X and user_PC = Y.
            diz = licenseData.Split("|")
            Dim eslem As EvaluationStructure = New EvaluationStructure
            eslem.UrunAdi = diz(0)
            eslem.user_PC = diz(1)
            eslem.DemoStartDate = CDate(diz(2))
            eslem.DemoLastCheckDate = CDate(diz(3))
            eslem.DemoCheckCount = CInt(diz(4))
            eslem.KeyStr = diz(5)
            eslem.UrunAdi = diz(6)
            eslem.user_GUID = diz(7)
            eslem.user_PC = diz(8)
            eslem.reg_date = CDate(diz(9))
            eslem.CheckCount = CInt(diz(10))
            eslem.LastCheck = CDate(diz(11))
            eslem.LicensePeriod = CInt(diz(12))
            GeometryHelpers.EvaluationStructureCollection.Clear()
            GeometryHelpers.EvaluationStructureCollection.Add(eslem)
        End If
        Dim es As EvaluationStructure = GeometryHelpers.EvaluationStructureCollection.Item(1)
        Dim ishere As Boolean
        ' ishere is set True and never changed here, so the command-line file handling at the end
        ' depends only on the arguments.
        ishere = True
        demomode = False
        ' demomode starts False and is switched on only when IsRegistrationValid fails. The
        ' caption then shows the demo suffix.
        If Not IsRegistrationValid() Then
            demomode = True
            RibbonSetup.StatusText = RibbonSetup.StatusText & StringTable.GetString2371()
            Me.Text = RibbonSetup.StatusText
        End If
        DegisiklikYapma = True
        ' Falls back to the GetString1331 code when nothing is stored. If the stored value equals
        ' the empty marker, the code is chosen from the OS culture's three-letter ISO language
        ' name instead.
        Me._languageCode = GetSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString1330(), StringTable.GetString1331())

        If Me._languageCode = StringTable.DefaultValue() Then
            If Globalization.CultureInfo.CurrentCulture.ThreeLetterISOLanguageName <> StringTable.GetString1332() Then
                Me._languageCode = StringTable.GetString1333()
            Else
                Me._languageCode = StringTable.GetString1331()
            End If
        End If

        ' Normalizes the code to one of two supported values. GetString1331 maps to combo index 0,
        ' while GetString1333 and any unrecognized code map to index 1 and are rewritten to
        ' GetString1333.
        Select Case Me._languageCode
            Case StringTable.GetString1331()
                Me._languageCode = StringTable.GetString1331()
                GetLanguageComboBox().SelectedIndex = 0
            Case StringTable.GetString1333()
                Me._languageCode = StringTable.GetString1333()
                GetLanguageComboBox().SelectedIndex = 1
            Case Else
                Me._languageCode = StringTable.GetString1333()
                GetLanguageComboBox().SelectedIndex = 1
        End Select
        DegisiklikYapma = False
        Dim recentfilemenuitem As MenuItem
        ' Reads five recent-file slots in a fixed order (keys 1430 down to 1426). Each path is
        ' stored in a MenuItem's Tag and added only if it is non-empty and the file still exists.
        ' The list can therefore hold fewer than five entries, keeping slot order.
        For i As Integer = 1 To 5
            recentfilemenuitem = New MenuItem

            Select Case i
                Case 1
                    recentfilemenuitem.Tag = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1430(), StringTable.DefaultValue())
                Case 2
                    recentfilemenuitem.Tag = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1429(), StringTable.DefaultValue())
                Case 3
                    recentfilemenuitem.Tag = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1428(), StringTable.DefaultValue())
                Case 4
                    recentfilemenuitem.Tag = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1427(), StringTable.DefaultValue())
                Case 5
                    recentfilemenuitem.Tag = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1426(), StringTable.DefaultValue())
            End Select

            If recentfilemenuitem.Tag <> StringTable.DefaultValue() AndAlso System.IO.File.Exists(recentfilemenuitem.Tag) = True Then
                GetRecentFilesListBox().Items.Add(recentfilemenuitem)
            End If
        Next


        ' Startup data and profiles must load before the GetStr lookup below. If that lookup
        ' yields the empty marker, a message is shown, the form closes and the rest of the setup
        ' is skipped.
        StartupLoad()
        ProfilesLoad()
        If GeometryHelpers.GetStr(StringTable.GetString2372()) = StringTable.DefaultValue() Then
            MsgBox(GeometryHelpers.GetStr(StringTable.GetString2373()))
            Me.Close()
            Exit Sub
        End If
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        GeometryHelpers.DegerAta(Nothing, Me, Nothing, Nothing)
        MainTabControl.SendToBack()
        Dim bmp As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, 78, Imaging.PixelFormat.Format32bppArgb)
        Dim lineargradientbrush As LinearGradientBrush = New LinearGradientBrush(bmp.GetBounds(Drawing.GraphicsUnit.Pixel), Color.FromArgb(90, 90, 90), Color.FromArgb(80, 80, 80), LinearGradientMode.Vertical)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.FillRectangle(lineargradientbrush, bmp.GetBounds(Drawing.GraphicsUnit.Pixel))
        GetMainMenuStrip().Renderer = GeometryHelpers.ColorClass
        GetHelpToolStrip().Renderer = GeometryHelpers.ColorClass
        StatusStrip.SendToBack()
        Dim bmp2 As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, StatusStrip.ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim lineargradientbrush2 As LinearGradientBrush = New LinearGradientBrush(bmp.GetBounds(Drawing.GraphicsUnit.Pixel), Color.FromArgb(120, 120, 120), Color.FromArgb(60, 60, 60), LinearGradientMode.Horizontal)
        Dim g2 As Graphics = Graphics.FromImage(bmp2)
        g2.FillRectangle(lineargradientbrush2, bmp2.GetBounds(Drawing.GraphicsUnit.Pixel))
        g2.Dispose() : lineargradientbrush2.Dispose() : bmp2.Dispose()
        g.Dispose() : lineargradientbrush.Dispose() : bmp.Dispose()
        For Each tsi As Object In MainFileContextMenu.Items
            If tsi.GetType = GetType(ToolStripMenuItem) Then
                For Each dd As Object In tsi.DropDownItems
                    If dd.GetType = GetType(ToolStripMenuItem) Then
                        For Each dd1 As Object In dd.DropDownItems
                        Next
                    End If
                Next
            End If
        Next
        OsnapContextMenu.Renderer = GeometryHelpers.ColorClass
        GetContextMenu04().Renderer = GeometryHelpers.ColorClass
        For Each tsi As Object In GetContextMenu04().Items
        Next
        For Each tsi As Object In OsnapContextMenu.Items
        Next

        ' WinForms lays out docked controls from the back of the z-order forward. Sending
        ' StatusStrip to the back after bringing dockPanel to the front lets the status strip
        ' claim its edge first, and dockPanel fills what remains.
        DockCadPilotSayfasi.Panel1.SendToBack()
        StatusStrip.SendToBack()
        dockPanel.DocumentStyle = DocumentStyle.SystemMdi
        dockPanel.BackColor = Color.LightGray
        dockPanel.DockBackColor = Color.LightGray
        dockPanel.BringToFront()
        StatusStrip.SendToBack()

        ' Layout restore is optional. The three helper forms are cleared and recreated before
        ' LoadFromXml runs, and GetDockContentByName maps each persisted name to content. Any
        ' error, including a corrupt layout file, is swallowed and leaves the default layout.
        _deserializeDockContent = New WeifenLuo.WinFormsUI.Docking.DeserializeDockContent(AddressOf GetDockContentByName)
        Try
            Dim configFile As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), StringTable.GetString2374())

            If File.Exists(configFile) Then
                GeometryHelpers.PropertyForm = Nothing
                GeometryHelpers.SembollerForm = Nothing
                GeometryHelpers.formag = Nothing

                GeometryHelpers.PropertyForm = New PropForm()
                GeometryHelpers.SembollerForm = New Semboller()
                GeometryHelpers.formag = New LayerForm()
                dockPanel.LoadFromXml(configFile, _deserializeDockContent)
            End If
        Catch ex As Exception

        End Try

        ' A late-bound property set: the property named by the string on _lateTarget is assigned
        ' Nothing.
        CallByName(_lateTarget, StringTable.GetString2375(), CallType.Set, New Object() {Nothing})
        CadCommandHelper.RefreshTooltips()
        CadCommandHelper.SetCommandLineText(StringTable.CommandName(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandTextKey()) & StringTable.CommandTextSuffix())
        ' The strip is registered as the form's MainMenuStrip but then hidden, so the form still
        ' treats it as its main menu without showing it.
        Me.MainMenuStrip = GetMainMenuStrip()
        GetMainMenuStrip().Visible = False
        Me.Icon = My.Resources.GetIcon33()
        Me.MainTabControl.Height = 124
        ' Tab index 1 (the second tab) is selected both before and after InitializePanels, so it
        ' stays selected once the panels are built.
        MainTabControl.SelectedTab = MainTabControl.TabPages(1)
        ' _formReady becomes True only here, after layout and docking are done and just before the
        ' form is published as GeometryHelpers.ActiveMainform1.
        Me._formReady = True
        GeometryHelpers.ActiveMainform1 = Me

        RibbonSetup.InitializePanels()
        MainTabControl.SelectedTab = MainTabControl.TabPages(1)
        ' Refreshes the four property combos. Indexes 0 to 3 select layer, colour, line weight and
        ' line type respectively.
        ToolstripLayerLayerUpdateCurrent(ToolLayerLayerCombo, 0, Nothing, Nothing, Nothing, Nothing)
        ToolstripLayerLayerUpdateCurrent(ToolStripPropColor, 1, Nothing, Nothing, Nothing, Nothing)
        ToolstripLayerLayerUpdateCurrent(ToolStripPropLWeight, 2, Nothing, Nothing, Nothing, Nothing)
        ToolstripLayerLayerUpdateCurrent(ToolStripPropLType, 3, Nothing, Nothing, Nothing, Nothing)
        PropDockPanel.Show(Me)
        DockCadPilotSayfasi.Show(Me)
        ' RibbonSetup.MainForm is left Nothing here. Until it is assigned, checkStatusButtons
        ' skips its icon refresh and setting saves.
        RibbonSetup.MainForm = Nothing
        ' Language strings are loaded for the code chosen above before LanguageUpdate applies them
        ' to the UI.
        GeometryHelpers.GetLanguageSetting(Me._languageCode)
        LanguageUpdate()
        Dim hcell As Hatch = New Hatch
        Dim DPVertexes(3) As PolylineVertex

        ' Vertices scaled by 4 give (-40,-40), (40,-40), (40,40) and (0,40). Every pattern in
        ' HatchPatternsCollection is previewed into the same Hatch using this outline.
        DPVertexes(0).Location = New Vector(-10, -10, 0) * 4
        DPVertexes(1).Location = New Vector(10, -10, 0) * 4
        DPVertexes(2).Location = New Vector(10, 10, 0) * 4
        DPVertexes(3).Location = New Vector(0, 10, 0) * 4
        For Each item In GeometryHelpers.HatchPatternsCollection
            GeometryHelpers.HatcPreview(CType(item, HatcDefinitionStructure).PatternName, hcell, DPVertexes)
        Next
        StartupLoader.RunStartupChecks()
        Select Case My.Application.Info.ProductName
            Case StringTable.GetString904()
            Case StringTable.GetString907()
            Case StringTable.GetString838()
            Case StringTable.GetString909()
        End Select
        ' Removing and re-adding the help tab moves it to the last position among the tabs.
        MainTabControl.TabPages.Remove(GetHelpTabPage())
        MainTabControl.TabPages.Add(GetHelpTabPage())
        ' args(0) is the executable path, so args(1) is the first user argument. An existing file
        ' whose lowercased extension matches GetString1359 is opened. One matching GetString1362
        ' or GetString1363 is imported with False. Other or missing files are ignored.
        Dim args As String() = Environment.GetCommandLineArgs()
        If args.Count > 1 Then
            If ishere Then
                Dim s As String = args(1)
                If System.IO.File.Exists(s) Then
                    If System.IO.Path.GetExtension(s).ToLower = StringTable.GetString1359() Then
                        DrawingCommands2.OpenFile(s)
                    ElseIf System.IO.Path.GetExtension(s).ToLower = StringTable.GetString1362() OrElse System.IO.Path.GetExtension(s).ToLower = StringTable.GetString1363() Then
                        DrawingCommands2.ImportCadFile(s, False)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Timer tick handler that counts ticks in RibbonSetup.NoneIndex. In drawing mode 0, once the
    ''' count passes 15 it picks the first unselected grip within CursorX of OsnapCoord and offers
    ''' its vertex menu. In tracking mode it acts on tick 2 and again after tick 15. In every case
    ''' that finishes, the monitor timer is disabled.
    ''' </summary>
    Private Sub HandleOsnapTick(sender As Object, e As EventArgs)
        If RibbonSetup.MainForm.DrawingMode = 0 Then
            RibbonSetup.NoneIndex += 1
            If RibbonSetup.NoneIndex > 15 Then
                Dim secilenTextObj As Entity = Nothing
                ' Only the first qualifying grip is taken. Its index is added to SelectedGlListNo
                ' so a later tick will not pick the same grip again.
                For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
                    Dim vfark As Vector = RibbonSetup.MainForm.OsnapCoord - CType(RibbonSetup.MainForm.SecimGrips(i).Position, Vector)
                    If vfark.norm2 < RibbonSetup.CursorX AndAlso RibbonSetup.MainForm.SelectedGlListNo.Contains(i) = False Then
                        RibbonSetup.MainForm.SelectedGlListNo.Add(i)
                        ' The grip's Tag holds an IntPtr from a GCHandle. FromIntPtr recovers the
                        ' handle and its Target is the owning Entity, so the handle must still be
                        ' allocated when this runs.
                        secilenTextObj = CType(GCHandle.FromIntPtr(CType(RibbonSetup.MainForm.SecimGrips(i).Tag, IntPtr)).Target, Entity)
                        Exit For
                    End If
                Next
                If Not secilenTextObj Is Nothing Then
                    ' Only Text and Line entities get a menu. For any other type the grip index
                    ' stays added and the timer is still disabled.
                    Select Case secilenTextObj.Type
                        Case EntityType.Text
                            StretcVertexToolStripMenuItem.Text = StringTable.LoadString1979()
                            StretcVertexToolStripMenuItem.Visible = True
                            AddVertexToolStripMenuItem.Visible = True
                            RemoveVertexToolStripMenuItem.Visible = True
                            LenghthenToolStripMenuItem.Visible = False
                            ' The menu opens 15 px right of and below the cursor, and the cursor
                            ' then moves 20 px, so it lands inside the menu. With the cursor at
                            ' (100,100), the menu opens at (115,115) and the cursor moves to
                            ' (120,120).
                            GetContextAddVertex().Show(Cursor.Position.X + 15, Cursor.Position.Y + 15)
                            Cursor.Position = New Point(Cursor.Position.X + 20, Cursor.Position.Y + 20)
                            GetContextAddVertex().Focus()
                        Case EntityType.Line
                            StretcVertexToolStripMenuItem.Text = StringTable.GetString2093()
                            StretcVertexToolStripMenuItem.Visible = True
                            AddVertexToolStripMenuItem.Visible = False
                            RemoveVertexToolStripMenuItem.Visible = False
                            LenghthenToolStripMenuItem.Visible = True
                            GetContextAddVertex().Show(Cursor.Position.X + 15, Cursor.Position.Y + 15)
                            Cursor.Position = New Point(Cursor.Position.X + 20, Cursor.Position.Y + 20)
                            GetContextAddVertex().Focus()
                    End Select
                End If
                GetMonitorTimer().Enabled = False
            End If
        Else
            If RibbonSetup.MainForm.OTRACK Or RibbonSetup.MainForm.OTRACK_GECICI Then
                RibbonSetup.NoneIndex += 1
                ' On the second tick, the track whose point exactly equals OsnapCoord (X, Y and Z)
                ' and whose ObjeNo is positive becomes current. The loop does not stop early, so
                ' the last match wins. Ticks 3 to 15 do nothing.
                If RibbonSetup.NoneIndex = 2 Then
                    For f As Integer = 0 To RibbonSetup.MainForm.SecimOTracks.Count - 1
                        If RibbonSetup.MainForm.SecimOTracks(f).Pt.X = RibbonSetup.MainForm.OsnapCoord.X And RibbonSetup.MainForm.SecimOTracks(f).Pt.Y = RibbonSetup.MainForm.OsnapCoord.Y And RibbonSetup.MainForm.SecimOTracks(f).Pt.Z = RibbonSetup.MainForm.OsnapCoord.Z And RibbonSetup.MainForm.SecimOTracks(f).ObjeNo > 0 Then
                            RibbonSetup.MainForm.CurrentSecimOTracksNo = f
                        End If
                    Next
                    Exit Sub
                End If
                ' After 15 ticks, an existing active track at this exact point is switched off
                ' (ObjeNo = 0) and the canvas repainted. Otherwise a new tracking point is added,
                ' the temporary tracking flag is cleared and the point becomes the current one.
                If RibbonSetup.NoneIndex > 15 Then
                    For f As Integer = 0 To RibbonSetup.MainForm.SecimOTracks.Count - 1
                        If RibbonSetup.MainForm.SecimOTracks(f).Pt.X = RibbonSetup.MainForm.OsnapCoord.X And RibbonSetup.MainForm.SecimOTracks(f).Pt.Y = RibbonSetup.MainForm.OsnapCoord.Y And RibbonSetup.MainForm.SecimOTracks(f).Pt.Z = RibbonSetup.MainForm.OsnapCoord.Z And RibbonSetup.MainForm.SecimOTracks(f).ObjeNo > 0 Then
                            RibbonSetup.MainForm.SecimOTracks(f).ObjeNo = 0
                            GetMonitorTimer().Enabled = False
                            RibbonSetup.MainForm.glControlPaint()
                            Exit Sub
                        End If
                    Next
                    CanvasDrawing.AddTrackingPoint(RibbonSetup.MainForm.OsnapCoord)
                    RibbonSetup.MainForm.OTRACK_GECICI = False
                    GetMonitorTimer().Enabled = False
                    RibbonSetup.MainForm.currentOTRACTPt = RibbonSetup.MainForm.OsnapCoord
                End If
            Else
                ' With neither permanent nor temporary tracking on, the timer stops at once.
                GetMonitorTimer().Enabled = False
            End If
        End If
    End Sub

    Public Sub showDrawingAids(ByVal tabindex As Integer)
        GeometryHelpers.ShowGridSnap(tabindex)
    End Sub

    ''' <summary>
    ''' If no MDI child carries the drawing tag, the starting panel is shown and the ribbon, status
    ''' strip, input box, drawing panel and dock toolbars are disabled; this method never re-enables
    ''' them. The icon refresh runs only when RibbonSetup.MainForm is set.
    ''' </summary>
    Public Sub checkStatusButtons()
        Dim regBool As Boolean = False
        For Each Mdichild As Form In MdiChildren
            ' Under Option Compare Text this late-bound comparison of Tag against the string
            ' ignores case.
            If Mdichild.Tag = StringTable.CachedString1421() Then
                regBool = True : Exit For
            End If
        Next Mdichild

        If regBool = False Then
            GetStartingPanel().Visible = True
            MainTabControl.Enabled = False
            StatusStrip.Enabled = False
            GetInputTextBox().Enabled = False
            GetDrawingPanel().Enabled = False
            DockCadPilotSayfasi.ToolStrip1.Enabled = False
            DockCadPilotSayfasi.ToolStrip6.Enabled = False
            PropDockPanel.ToolStrip1.Enabled = False
            PropDockPanel.ToolStrip6.Enabled = False
            PropDockPanel.ToolStrip2.Enabled = False
            PropDockPanel.ToolStrip9.Enabled = False
        End If

        If RibbonSetup.MainForm IsNot Nothing Then
            ' Each toggle swaps between a pair of bitmaps. Eight flags are shown, but only six are
            ' saved below: ORTHO and DYN are displayed without being persisted.
            If RibbonSetup.MainForm.OSNAP Then
                GetToolOSNAP().Image = My.Resources.GetBitmap78()
            Else
                GetToolOSNAP().Image = My.Resources.GetBitmap77()
            End If
            If RibbonSetup.MainForm.GRID Then
                GridButton.Image = My.Resources.GetBitmap38()
            Else
                GridButton.Image = My.Resources.GetBitmap37()
            End If
            If RibbonSetup.MainForm.SNAP Then
                SnapButton.Image = My.Resources.GetBitmap109()
            Else
                SnapButton.Image = My.Resources.GetBitmap108()
            End If
            If RibbonSetup.MainForm.ORTHO Then
                OrthoButton.Image = My.Resources.GetBitmap76()
            Else
                OrthoButton.Image = My.Resources.GetBitmap75()
            End If
            If RibbonSetup.MainForm.POLAR Then
                PolarButton.Image = My.Resources.GetBitmap89()
            Else
                PolarButton.Image = My.Resources.GetBitmap88()
            End If
            If RibbonSetup.MainForm.OTRACK Then
                OtrackButton.Image = My.Resources.GetBitmap80()
            Else
                OtrackButton.Image = My.Resources.GetBitmap79()
            End If
            If RibbonSetup.MainForm.DYN Then
                DynButton.Image = My.Resources.GetBitmap27()
            Else
                DynButton.Image = My.Resources.GetBitmap26()
            End If
            If RibbonSetup.MainForm.ShowLineWeight Then
                GetToolLwtButton().Image = My.Resources.GetBitmap59()
            Else
                GetToolLwtButton().Image = My.Resources.GetBitmap58()
            End If
            ' SaveSetting stores each Boolean as its string form under the shared program key and
            ' the CachedString1471 section, where it can be read back on the next run.
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.OsnapSettingName(), RibbonSetup.MainForm.OSNAP)
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.GridSettingName(), RibbonSetup.MainForm.GRID)
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.SnapSettingName(), RibbonSetup.MainForm.SNAP)
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.PolarSettingName(), RibbonSetup.MainForm.POLAR)
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.CachedString1472(), RibbonSetup.MainForm.OTRACK)
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.CachedString1473(), RibbonSetup.MainForm.ShowLineWeight)
        End If
    End Sub
End Class
End Namespace
