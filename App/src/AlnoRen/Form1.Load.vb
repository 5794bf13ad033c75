' Hosts the OpenGL canvas of the CAD form and the hidden text box that takes typed commands and
' values. Load sets up the GL control, the off-screen TextDegerGirisi box, the colour list and the
' saved toggles. On each resize, resizeForm rebuilds the orthographic projection, then calls
' CizimListUpdate to pick which entities go into EntityCommands.Entities, paints them and updates
' the cursor sizes in cursorsizeupdate. TextDegerGirisi_Keydown_preview uses the box's Tag to
' track whether typed text goes to PrimaryInput or SecondaryInput. Option Compare Text makes every
' string "=" and Select Case in the file ignore case, including the Tag checks and the
' command-name lookup.
Option Compare Text

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Tao.OpenGl
Imports WeifenLuo.WinFormsUI.Docking
Imports ObjLib
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' The OpenTK control that every Gl call here draws into; resizeForm makes it the current
    ''' context before issuing projection calls.
    ''' </summary>
    Public WithEvents SimpleOpenGlControl1 As OpenTK.GLControl

    ''' <summary>
    ''' Draws the map layer by calling, through late binding, a method named by a cached string on
    ''' either MapObj_itrf or MapObj. The MapObj_itrf branch runs with whatever matrix is current.
    ''' The other branch scales by 2/width and 2/height, so an 800-pixel-wide viewport gives 0.0025
    ''' per unit and a pixel-based map spans the -1..1 range set by glOrtho.
    ''' </summary>
    Public Sub mapciz(ByVal viewport1 As ViewPortStructure)

        Try
            ' Any epsg_code other than 4326 or 0 goes to MapObj_itrf. Those two values take the
            ' scaled path.
            If epsg_code <> 4326 And epsg_code <> 0 Then
                ' CallByName resolves the method at run time, so a missing method name shows up as
                ' an exception in the Catch below, not at compile time.
                CallByName(My.Forms.MainForm.MapObj_itrf, StringTable.CachedString1424, CallType.Method)
            Else
                ' The push/pop pair keeps the identity-plus-scale set here from leaking into
                ' drawing that follows mapciz.
                Gl.glPushMatrix()
                Gl.glLoadIdentity()
                Gl.glScalef(2 / viewport1.width, 2 / viewport1.Height, 1.0F)
                Gl.glTranslated(0, 0, 0)
                CallByName(My.Forms.MainForm.MapObj, StringTable.CachedString1424, CallType.Method)

                Gl.glPopMatrix()
            End If

        Catch ex As Exception
            ' A failed map draw shows a message box and does not propagate, so the caller's paint
            ' continues.
            MsgBox(StringTable.CachedString1457() & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When the form loses focus, the active GL control gets RibbonSetup.CurrentCursor back. Any
    ''' exception here is ignored.
    ''' </summary>
    Private Sub SetGlControlCursor(sender As Object, e As System.EventArgs) Handles Me.LostFocus

        If RibbonSetup.MainForm IsNot Nothing Then
            Try
                If (Not RibbonSetup.MainForm.ActiveGlControl Is Nothing) Then
                    RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Every resize goes through resizeForm, which also does nothing until GL is initialised.
    ''' </summary>
    Private Sub HandleFormResize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        resizeForm()
    End Sub

    ''' <summary>
    ''' Keeps the projection, the viewport records and the drawable-entity list in step with the
    ''' control's pixel size. It returns early without a main form or before glInitialized, because
    ''' the Gl calls need a live context. The later calls run in a set order: list rebuild, paint,
    ''' background capture, then cursor sizes. Any exception is swallowed silently, so a failed
    ''' resize leaves the previous frame.
    ''' </summary>
    Sub resizeForm()

        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If Not glInitialized Then Exit Sub
            GlControlActive = False
            RibbonSetup.MainForm.ActiveGlControl = SimpleOpenGlControl1
            ' GL commands go to the current context, so MakeCurrent has to come before
            ' glMatrixMode and glOrtho below.
            RibbonSetup.MainForm.ActiveGlControl.MakeCurrent()
            RibbonSetup.MainForm.ActiveGlControl.Focus()
            RibbonSetup.MainForm.ActiveGlControl.BringToFront()

            ' ViewPort(0) takes the control's pixel size, and ViewPort(1) is anchored at the
            ' top-left corner.
            RibbonSetup.MainForm.activePage.ViewPort(0).width = SimpleOpenGlControl1.Width
            RibbonSetup.MainForm.activePage.ViewPort(0).Height = SimpleOpenGlControl1.Height
            RibbonSetup.MainForm.activePage.ViewPort(1).Left = 0
            RibbonSetup.MainForm.activePage.ViewPort(1).Top = 0

            ' With an 800×400 control, AspectRat is 2, so glOrtho spans x -1..1 and y -0.5..0.5.
            ' One unit then covers the same number of pixels on both axes.
            AspectRat = RibbonSetup.MainForm.ActiveGlControl.Width / RibbonSetup.MainForm.ActiveGlControl.Height
            Gl.glMatrixMode(Gl.GL_PROJECTION)
            Gl.glLoadIdentity()
            ' The near and far planes of ±100000 keep geometry with large z values from being
            ' clipped in this flat view.
            Gl.glOrtho(-1, 1, -1 / AspectRat, 1 / AspectRat, -100000, 100000)
            Gl.glMatrixMode(Gl.GL_MODELVIEW)

            ' The viewport transform is applied after the projection is reset, so it builds on the
            ' new projection.
            SceneRenderer.ApplyViewport(activePage.activeViewPort)

            activePage.ViewPort(0) = activePage.activeViewPort
            ' GeometryHelpers.scaleFactor is refreshed before the list rebuild and paint, so both
            ' see the new zoom.
            GeometryHelpers.scaleFactor = activePage.activeViewPort.ScaleFactor.X
            ' The list must be rebuilt before glControlPaint draws it. The background snapshot is
            ' taken after the paint so it holds the new frame.
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
            CursorChange()
            cursorsizeupdate()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds EntityCommands.Entities from scratch for the current view. It walks visible,
    ''' unfrozen layers and resolves each stored IntPtr through GCHandle to its Entity. It sets
    ''' cizilebilir to 1 for entities that overlap the screen and are big enough on screen, and adds
    ''' every entity whose value ends up non-zero.
    ''' </summary>
    Sub CizimListUpdate(ByVal PanVar As Integer)

        Try
            ' With no layers or a pickbox size of 0, it exits before Clear, so the previous list
            ' stays as it was.
            If activePage.LayerCollection Is Nothing Then Exit Sub
            If RibbonSetup.GlobalSettings.Selection_PickboxSize = 0 Then Exit Sub
            Dim viewport1 As ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort
            ' ScreenRectHesapla has to fill the viewport's ScreenRect before it is read on the
            ' next line.
            ScreenRectHesapla(viewport1)
            Dim screenrect As RectangleF = RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect
            EntityCommands.Entities.Clear()
            ' Converts the display threshold into drawing units. With a threshold of 2 and a scale
            ' of 4, linewidth is 0.5, so an entity whose box is 0.4×0.3 keeps cizilebilir = 0 and
            ' is left out.
            Dim linewidth As Double = RibbonSetup.GlobalSettings.Window_DisplayResAppearanceThreshold / activePage.activeViewPort.ScaleFactor.X
            GeometryHelpers.thresholdFac = linewidth
            Dim blockerase As GCHandle
            Dim blockinside As Boolean = True
            EnhTabActive = False
            ' On the tab whose name matches this string, the bounds test below is skipped. Only
            ' Seqend and the five listed types can then reach the size test.
            If (My.Forms.MainForm.PageTabs.SelectedTab.Name = StringTable.GetString989()) Then EnhTabActive = True
            For Each layer1 As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If layer1.IsVisible = True And layer1.isFrozen = False Then
                    For Each ptr As IntPtr In layer1.CollectionEntities
                        blockerase = GCHandle.FromIntPtr(ptr)
                        ' Handles whose Target is Nothing fail the check below and are skipped.
                        Dim ciziment As Entity = blockerase.Target
                        If Not ciziment Is Nothing Then
                            ' A negative cizilebilir marks an entity as excluded. It is pinned to
                            ' -1000 so it stays negative on every later pass. Other entities are
                            ' reset to 0 before being tested again.
                            If ciziment.cizilebilir < 0 Then
                                ciziment.cizilebilir = -1000
                                Continue For
                            Else
                                ciziment.cizilebilir = 0
                            End If

                            blockinside = False
                            If EnhTabActive = False Then

                                ' Any overlap between the bounding box and the screen rect, in
                                ' either direction, counts as inside. Entities entirely off screen
                                ' keep blockinside False.
                                If screenrect.Contains(ciziment.BOundingBox) Then
                                    blockinside = True
                                ElseIf screenrect.IntersectsWith(ciziment.BOundingBox) Then
                                    blockinside = True
                                ElseIf ciziment.BOundingBox.Contains(screenrect) Then
                                    blockinside = True
                                ElseIf ciziment.BOundingBox.IntersectsWith(screenrect) Then
                                    blockinside = True
                                End If
                            End If
                            ' Seqend entities count as inside whatever their bounds.
                            If ciziment.Type = EntityType.Seqend Then blockinside = True
                            Select Case ciziment.Type
                                Case EntityType.ToleranceSymbol, EntityType.Hatch, EntityType.XLine,
                                    EntityType.ellipse, EntityType.Helix
                                    ' On the Enh tab these types are always drawn. Elsewhere they
                                    ' keep the result of the bounds test.
                                    If EnhTabActive = True Then
                                        ciziment.cizilebilir = 1
                                        blockinside = True
                                    End If
                            End Select
                            ' The size test can only raise cizilebilir to 1, never lower it.
                            ' Entities already set to 1 above stay drawable even when tiny. When
                            ' linewidth is 0 or negative, every inside entity is drawable.
                            If blockinside = True Then
                                If linewidth > 0 Then

                                    If ciziment.BOundingBox.Width > linewidth Then
                                        ciziment.cizilebilir = 1
                                    Else
                                        If ciziment.BOundingBox.Height > linewidth Then _
                                            ciziment.cizilebilir = 1
                                    End If
                                Else
                                    ciziment.cizilebilir = 1
                                End If
                            End If

                            ' An image whose name ends in the fixed four-character suffix,
                            ' compared in lower case, is regenerated and drawn on every rebuild,
                            ' whether it is inside the view or not.
                            If ciziment.Type = EntityType.Image Then
                                If Microsoft.VisualBasic.Right(CType(ciziment, Images).ImageName, 4).ToLower =
                                    StringTable.CachedString1458() Then
                                    ciziment.regen()
                                    ciziment.cizilebilir = 1

                                End If
                            End If

                            ' The list holds at most 5000 entities, taken in layer and entity
                            ' order. Later entities still get their cizilebilir value but are not
                            ' added.
                            If ciziment.cizilebilir <> 0 Then
                                If EntityCommands.Entities.Count < 5000 Then EntityCommands.Entities.Add(ciziment)
                            End If
                        End If

                    Next
                End If
            Next

            screenrect = New RectangleF(screenrect.X - screenrect.Width / 2, screenrect.Y - screenrect.Height / 2,
                                        screenrect.Width, screenrect.Height)
            ' The block-edit overlay, grid, cursor sizes and selection are drawn after the list is
            ' built, so they use this pass's viewport state.
            If BlockEditBaslandi Then
                LayerGL_BlockEdit(selectedBlockName)
            End If
            CanvasDrawing.DrawGrid(RibbonSetup.MainForm.activePage.activeViewPort)

            RibbonSetup.MainForm.cursorsizeupdate()
            SceneRenderer.DrawSelection()

        Catch ex As Exception
            MsgBox(StringTable.CachedString1459() & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns pixel-based settings into drawing units by dividing each one by the view's scale; the
    ''' isometric view uses ComputeZoomScale instead. For example, a pickbox of 3 at scale 1.5 gives
    ''' ZoomScale 2. A crosshair size of 5 at scale 1 gives LineWidth 0.5·5·20 = 50, and size 100
    ''' doubles the result.
    ''' </summary>
    Sub cursorsizeupdate()
        Dim lb As Vector, ub As Vector
        getScreenRect(lb, ub)
        Dim xscrrat As Double
        xscrrat = Math.Abs(lb.X - ub.X)
        Dim viewy As Double = activePage.activeViewPort.ScaleFactor.X
        If activePage.activeViewPort.View = ViewPortName.ISOMETRIC Then viewy = ViewRenderer.ComputeZoomScale()
        RibbonSetup.ZoomScale = RibbonSetup.GlobalSettings.Selection_PickboxSize / viewy
        RibbonSetup.CursorX = RibbonSetup.GlobalSettings.Selection_GripSize / viewy
        RibbonSetup.LineWidth = 0.5 * RibbonSetup.GlobalSettings.Window_Cursor_CrosshairSize * 20 / viewy
        If RibbonSetup.GlobalSettings.Window_Cursor_CrosshairSize = 100 Then RibbonSetup.LineWidth *= 2
        RibbonSetup.CursorY = RibbonSetup.GlobalSettings.Drafting_SnapBoxSize / viewy
        RibbonSetup.CursorZ = RibbonSetup.GlobalSettings.Drafting_SnapApertureSize / viewy
        ' Palette is resized to n·n·3 entries for an n-pixel box with three values per pixel. A
        ' pickbox of 3 gives 27 entries (upper bound 26). DrawingMode 0 uses the pickbox size, and
        ' any other mode uses the snap aperture. ReDim drops the previous contents.
        If DrawingMode = 0 Then
            ReDim EntityCommands.Palette(RibbonSetup.GlobalSettings.Selection_PickboxSize * RibbonSetup.GlobalSettings.Selection_PickboxSize * 3 - 1)
            RibbonSetup.SelectionCount = RibbonSetup.GlobalSettings.Selection_PickboxSize / viewy
        Else
            ReDim EntityCommands.Palette(RibbonSetup.GlobalSettings.Drafting_SnapApertureSize * RibbonSetup.GlobalSettings.Drafting_SnapApertureSize * 3 - 1)
            RibbonSetup.SelectionCount = RibbonSetup.GlobalSettings.Drafting_SnapApertureSize / viewy
        End If

        ' The crosshair colour is taken from settings. Below, it is flipped when it matches a pure
        ' white or pure black background so it stays visible. Other equal colour pairs are left
        ' alone.
        RibbonSetup.LastPoint = RibbonSetup.GlobalSettings.Window_2D_Model_Space.crosshair
        Dim backgroundrenkcross As Vector
        backgroundrenkcross = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
        If backgroundrenkcross.X = 1 And backgroundrenkcross.Y = 1 And backgroundrenkcross.Z = 1 Then
            If RibbonSetup.LastPoint.X = 1 And RibbonSetup.LastPoint.Y = 1 And RibbonSetup.LastPoint.Z = 1 Then
                RibbonSetup.LastPoint.X = 0
                RibbonSetup.LastPoint.Y = 0
                RibbonSetup.LastPoint.Z = 0
            End If
        End If
        If backgroundrenkcross.X = 0 And backgroundrenkcross.Y = 0 And backgroundrenkcross.Z = 0 Then
            If RibbonSetup.LastPoint.X = 0 And RibbonSetup.LastPoint.Y = 0 And RibbonSetup.LastPoint.Z = 0 Then
                RibbonSetup.LastPoint.X = 1
                RibbonSetup.LastPoint.Y = 1
                RibbonSetup.LastPoint.Z = 1
            End If
        End If

        ' CanvasDrawing's state is reset after the new sizes are in place.
        CanvasDrawing.ResetState()

    End Sub

    ''' <summary>
    ''' The viewport is applied before the grid is drawn, so the grid uses that viewport's transform
    ''' and not the one left by earlier drawing.
    ''' </summary>
    Public Sub GridTazele(ByVal viewp As ViewPortStructure)
        SceneRenderer.ApplyViewport(viewp)
        CanvasDrawing.DrawGrid(viewp)
    End Sub

    Sub MyKomutIsle(ByVal komut As String)
        CadCommandHelper.StartCommand(komut)
    End Sub

    ''' <summary>
    ''' Form setup runs in Load, once the GL control exists. glGenTextures stores one new texture
    ''' name in RibbonSetup.PendingIndex, and formgllistno takes a fresh id from
    ''' GeometryHelpers.GetGlID.
    ''' </summary>
    Private Sub InitializeCadForm(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Splitter1.Visible = False
        SimpleOpenGlControl1.Dock = DockStyle.Fill
        SimpleOpenGlControl1.BringToFront()
        Gl.glGenTextures(1, RibbonSetup.PendingIndex)
        ActiveGlControl = SimpleOpenGlControl1
        formgllistno = GeometryHelpers.GetGlID
        ' TextDegerGirisi stays Visible but is parked at x = -10000, off screen. WinForms only
        ' gives focus to visible controls, so the box can take keystrokes while hidden. The
        ' preview handler moves it back out of view after each entry.
        TextDegerGirisi = New TextBox
        TextDegerGirisi.BorderStyle = BorderStyle.FixedSingle
        TextDegerGirisi.Size = New Size(100, 22)
        TextDegerGirisi.Multiline = False
        TextDegerGirisi.Name = StringTable.CachedString1460()
        Controls.Add(TextDegerGirisi)
        TextDegerGirisi.Location = New Point(-10000, 0)
        TextDegerGirisi.Visible = True
        TextDegerGirisi.BringToFront()
        TextDegerGirisi.Font = _formFont
        AddHandler TextDegerGirisi.LostFocus,
            Sub(sender1, e1)
                Dim popupPos As Integer = TextDegerGirisi.Left
            End Sub

        ' KeyDown fires after PreviewKeyDown, so TextDegerGirisi_Keydown_preview has already
        ' handled Enter, Escape and Tab before this handler runs. Status keys are toggled first on
        ' every keystroke. Space starts the typed text as a command.
        AddHandler TextDegerGirisi.KeyDown,
            Sub(sender1, e1)
                CanvasEventHandlers.ToggleStatusKeys(e1)
                If e1.KeyCode = Keys.Space Then
                    e1.Handled = True
                    CadCommandHelper.StartCommand(TextDegerGirisi.Text)
                    TextDegerGirisi.Text = StringTable.BJ()
                End If
                If e1.KeyCode = Keys.Enter Then
                    Try
                        If Not TextDegerGirisi.Text = StringTable.BJ() Then
                            ' Text containing the marker runs only the part after the first "(",
                            ' with a second fixed string removed and the result trimmed. Text with
                            ' no "(" makes index 1 throw, and the empty Catch silently drops it.
                            If TextDegerGirisi.Text.Contains(StringTable.GetString734()) Then
                                CadCommandHelper.StartCommand(TextDegerGirisi.Text.Split(New [Char]() {"("c})(1).
                                    Replace(StringTable.GetString1267(), StringTable.BJ()).Trim)
                                TextDegerGirisi.Text = StringTable.BJ()
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                End If

            End Sub

        AddHandler TextDegerGirisi.PreviewKeyDown, New PreviewKeyDownEventHandler(AddressOf TextDegerGirisi_Keydown_preview)
        ' Forces upper case while keeping the caret where it was. If the assignment raises
        ' TextChanged again, that pass leaves the text unchanged.
        AddHandler TextDegerGirisi.TextChanged,
            Sub(sender0, e1)
                Dim selstart As Integer = TextDegerGirisi.SelectionStart
                TextDegerGirisi.Text = UCase(TextDegerGirisi.Text)
                TextDegerGirisi.SelectionStart = selstart
            End Sub

        AddHandler TextDegerGirisi.KeyPress,
            Sub(sender1, e1)
                ' Carriage return, the Bt() character and Escape (27) are kept out of the text.
                ' Any other character turns snapping on and sets TextDegerGirisiIslemYapildi,
                ' which the preview handler reads on Enter and Tab to tell typed input from none.
                If e1.KeyChar = ControlChars.Cr Or e1.KeyChar = StringTable.Bt() Then
                    e1.Handled = True
                ElseIf e1.KeyChar = ChrW(27) Then
                    e1.Handled = True
                Else
                    CanvasDrawing.IsSnapEnabled = True
                    TextDegerGirisiIslemYapildi = True
                End If
            End Sub
        ' A wheel turn over the box is passed on to the canvas as a left-button event at
        ' CadPointWin, so zooming works while a value is being typed.
        AddHandler TextDegerGirisi.MouseWheel, Sub(sender1 As Object, e1 As System.Windows.Forms.MouseEventArgs)
                                                   Dim newMouseevent As New MouseEventArgs(MouseButtons.Left, 0, CadPointWin.X, CadPointWin.Y, e1.Delta)
                                                   CanvasEventHandlers.OnMouseWheel(newMouseevent)
                                               End Sub

        Dim myBrush As Bitmap
        myBrush = New Bitmap(1, 1)
        Dim hicon As System.IntPtr
        hicon = myBrush.GetHicon()
        Blankcursor = IconCursor.FromHicon(hicon)
        activePage.activeViewPort.ScaleFactor.X += 0.001
        ' TaslakText is a template text entity: blue, size 1.5, at the origin, using the style
        ' stored under the BD() key.
        TaslakText = New TextObj
        With TaslakText
            .Angle = New Vector(0, 0, 0)
            .AttributeName = StringTable.BJ()
            .ID = 0
            .Type = EntityType.Text
            .textStr = StringTable.GetString1254()
            .FontSize = 1.5
            .Origin = New Vector(0, 0, 0)
            ._Color = New AciColor(0.0!, 0.0!, 1.0!)
            .TextStyle = RibbonSetup.MainForm.TextStyles(StringTable.BD())
        End With
        TabPageFirst.Text = GeometryHelpers.GetStr(StringTable.CachedString1444()) & StringTable.GetString1079()
        ' The list is cleared first so repeated loads do not add the same keys twice. The first
        ' two entries are both black, followed by AciColor indices 1 through 9.
        ColorCollection.Clear()
        ColorCollection.Add(New AciColor(0.0!, 0.0!, 0.0!), StringTable.GetString855())
        ColorCollection.Add(New AciColor(0.0!, 0.0!, 0.0!), StringTable.CachedString1461())
        ColorCollection.Add(New AciColor(1), StringTable.CachedString1462())
        ColorCollection.Add(New AciColor(2), StringTable.CachedString1463())
        ColorCollection.Add(New AciColor(3), StringTable.CachedString1464())
        ColorCollection.Add(New AciColor(4), StringTable.CachedString1465())
        ColorCollection.Add(New AciColor(5), StringTable.CachedString1466())
        ColorCollection.Add(New AciColor(6), StringTable.CachedString1467())
        ColorCollection.Add(New AciColor(7), StringTable.CachedString1468())
        ColorCollection.Add(New AciColor(8), StringTable.CachedString1469())
        ColorCollection.Add(New AciColor(9), StringTable.CachedString1470())

        ' The ready prompt goes into the command history and onto the command line before any
        ' command runs.
        RibbonSetup.MainForm.KomutCollection.Add(GeometryHelpers.GetStr(StringTable.ReadyPromptKey()) & StringTable.Bu())
        CadCommandHelper.ShowCommandTooltips()
        RibbonSetup.MainForm.SELECTION_MODE = secimTip.STANDART
        CadCommandHelper.SetCommandLineText(StringTable.Bt(), Keys.None, GeometryHelpers.GetStr(StringTable.ReadyPromptKey()) & StringTable.Bu())
        CursorChange()
        RibbonSetup.MainForm.activePage.ActiveLayerIndex = RibbonSetup.MainForm.activePage.LayerCollection.Item(StringTable.Bk())
        ' The active line weight is copied from the layer just made active.
        RibbonSetup.MainForm.activePage.ActiveLineWeightKalinlik = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Kalinlik
        RibbonSetup.MainForm.activePage.ActiveColorIndex = New AciColor(256)
        ' Saved toggles are read from the VB settings store. When a value is absent, OSNAP and
        ' GRID default on, SNAP, POLAR, OTRACK, ShowLineWeight and DYN default off, PointStyle
        ' defaults to 8 and PointSize to 30.
        OSNAP = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.aM(), True)
        GRID = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.S(), True)
        SNAP = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.Bb(), False)
        POLAR = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.ar(), False)
        OTRACK = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.CachedString1472(), False)
        ShowLineWeight = GetSetting(StringTable.GetString953(), StringTable.CachedString1471(), StringTable.CachedString1473(), False)
        DYN = GetSetting(StringTable.GetString953(), StringTable.CachedString1474(), StringTable.CachedString1475(), False)
        PointStyle = GetSetting(StringTable.GetString953(), StringTable.CachedString1476(), StringTable.CachedString1477(), 8)
        PointSize = GetSetting(StringTable.GetString953(), StringTable.CachedString1476(), StringTable.CachedString1478(), 30)

    End Sub

    ''' <summary>
    ''' Runs before KeyDown for each key in TextDegerGirisi. The Tag selects the mode: GetString1239
    ''' means command entry, Bk() means the primary input and GetString1079 the secondary one. Enter
    ''' commits text in the current mode, Escape resets the editor and Tab switches between the two
    ''' inputs. Any other key only unlocks the current input.
    ''' </summary>
    Sub TextDegerGirisi_Keydown_preview(ByVal sender1 As System.Object, ByVal e1 As PreviewKeyDownEventArgs)
        ' Autocomplete is turned off whenever DrawingMode is non-zero.
        If DrawingMode <> 0 Then
            If DrawingMode <> 0 Then
                TextDegerGirisi.AutoCompleteMode = AutoCompleteMode.None
            Else
                TextDegerGirisi.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            End If
        End If

        ' In command-entry mode, marker text runs the part after "(". Other text is matched
        ' against CommandRegistry by Replacement or Name, ignoring case under Option Compare Text.
        ' The first match in enumeration order wins and its Replacement is started. With no match,
        ' nothing starts, but the box is still hidden and reset.
        If TextDegerGirisi.Tag = StringTable.GetString1239() And e1.KeyCode = Keys.Enter Then
            CanvasDrawing.IsSnapEnabled = False
            TextDegerGirisiIslemYapildi = False
            If TextDegerGirisi.Text.Contains(StringTable.GetString734()) Then
                CadCommandHelper.StartCommand(TextDegerGirisi.Text.Split(New [Char]() {"("c})(1).
                                    Replace(StringTable.GetString1267(), StringTable.BJ()).Trim)
                TextDegerGirisi.Text = StringTable.BJ()
            Else
                For Each indtstr As CadCommandHelper.CommandEntry In CadCommandHelper.CommandRegistry.Values
                    If indtstr.Replacement = TextDegerGirisi.Text Then
                        CadCommandHelper.StartCommand(indtstr.Replacement)
                        Exit For
                    End If
                    If indtstr.Name = TextDegerGirisi.Text Then
                        CadCommandHelper.StartCommand(indtstr.Replacement)
                        Exit For
                    End If
                Next
            End If

            ' The box is hidden, the canvas gets focus back, the Tag returns to primary input and
            ' autocomplete is cleared. Exit Sub keeps this Enter from also being handled as a
            ' value below.
            TextDegerGirisi.Left = -10000000
            RibbonSetup.MainForm.ActiveGlControl.Focus()
            TextDegerGirisi.Tag = StringTable.Bk()
            TextDegerGirisi.AutoCompleteMode = AutoCompleteMode.None
            TextDegerGirisi.AutoCompleteSource = AutoCompleteSource.CustomSource
            TextDegerGirisi.AutoCompleteCustomSource = Nothing
            Exit Sub
        End If

        ' Escape resets the editor state, hides the box and returns focus to the canvas without
        ' committing any text.
        If e1.KeyCode = Keys.Escape Then

            CommandCleanup.ResetEditorState()


            TextDegerGirisi.Left = -100000000
            RibbonSetup.MainForm.ActiveGlControl.Focus()
            GlControlActive = False
            CanvasDrawing.IsSnapEnabled = False
            Exit Sub
        End If
        ' IsDrawingActive is True only if a character was typed since the last commit, as recorded
        ' by the KeyPress handler.
        If (e1.KeyCode = Keys.Enter) Then
            CanvasDrawing.IsSnapEnabled = False
            CadCommandHelper.IsDrawingActive = False
            If TextDegerGirisiIslemYapildi = True Then
                CadCommandHelper.IsDrawingActive = True
            Else
                If e1.KeyCode = Keys.Space Then
                    My.Forms.MainForm.Menuentergirisi()
                End If
            End If
            ' Primary input goes through ProcessCommand. The two EmptySetting values,
            ' Flag_Polyline 90–93 and non-numeric text all redraw and leave the box focused for
            ' the next value. Only numeric text in other states goes on to hide the box: "25" is
            ' processed, then the box moves off screen and PrimaryInput is cleared and unlocked.
            If TextDegerGirisi.Tag = StringTable.Bk() Then
                CadCommandHelper.PrimaryInput.Text = TextDegerGirisi.Text
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString588(), StringTable.CachedString595()

                        CommandProcessor.ProcessCommand(TextDegerGirisi.Text)
                        CanvasDrawing.DrawDynamicDimension()
                        dynCizimGeciciiptal = True
                        TextDegerGirisi.Text = StringTable.BJ()
                        TextDegerGirisi.Focus()
                        CanvasDrawing.IsSnapEnabled = False

                        CadCommandHelper.PrimaryInput.Text = StringTable.BJ()
                        Exit Sub
                End Select
                Select Case Flag_Polyline
                    Case 90, 91, 92, 93
                        CommandProcessor.ProcessCommand(TextDegerGirisi.Text)
                        CanvasDrawing.DrawDynamicDimension()
                        dynCizimGeciciiptal = True
                        TextDegerGirisi.Text = StringTable.BJ()
                        TextDegerGirisi.Focus()
                        CanvasDrawing.IsSnapEnabled = False

                        CadCommandHelper.PrimaryInput.Text = StringTable.BJ()
                        Exit Sub
                End Select
                If IsNumeric(TextDegerGirisi.Text) Then
                    CommandProcessor.ProcessCommand(TextDegerGirisi.Text)
                Else
                    CommandProcessor.ProcessCommand(TextDegerGirisi.Text)
                    CanvasDrawing.DrawDynamicDimension()
                    dynCizimGeciciiptal = True
                    TextDegerGirisi.Text = StringTable.BJ()
                    TextDegerGirisi.Focus()
                    CanvasDrawing.IsSnapEnabled = False

                    CadCommandHelper.PrimaryInput.Text = StringTable.BJ()
                    Exit Sub
                End If
                dynCizimGeciciiptal = True
                TextDegerGirisi.Left = -10000000
                CanvasDrawing.IsSnapEnabled = False
                CadCommandHelper.PrimaryInput.Text = TextDegerGirisi.Text
                CadCommandHelper.PrimaryInput.Lock = False
                CadCommandHelper.PrimaryInput.Text = StringTable.BJ()
                CanvasDrawing.DrawDynamicDimension()
                Exit Sub
            End If
            ' In secondary mode with nothing typed, the current mouse point is appended to
            ' CadPolylinePoints. The array grows from q to q+1 elements, and the new last slot
            ' takes newMousePt. With typed text, the text goes to SecondaryInput after a fixed
            ' string is removed. Either way HandleCommand runs and the Tag returns to primary.
            If TextDegerGirisi.Tag = StringTable.GetString1079() Then

                If Not CadCommandHelper.IsDrawingActive Then
                    Dim q As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(q)
                    RibbonSetup.MainForm.CadPolylinePoints(q).Location = RibbonSetup.MainForm.newMousePt
                Else
                    CadCommandHelper.SecondaryInput.Text = Replace(TextDegerGirisi.Text, StringTable.CachedString1479(), StringTable.BJ())
                End If
                CadCommandHelper.HandleCommand(StringTable.BJ())
                TextDegerGirisi.Left = -10000000
                TextDegerGirisi.Tag = StringTable.Bk()
                TextDegerGirisi.Text = StringTable.BJ()

                CanvasDrawing.IsSnapEnabled = False
                RibbonSetup.MainForm.ActiveGlControl.Focus()
                dynCizimGeciciiptal = True
                CanvasDrawing.IsSnapEnabled = False
                CadCommandHelper.PrimaryInput.Lock = False
                CanvasDrawing.DrawDynamicDimension()
                Exit Sub
            End If
        Else
            ' Tab switches between primary and secondary input. If text was typed, it is stored in
            ' the field being left and locked, and the flag is cleared so the next Tab does not
            ' store it again unless more is typed. The field being entered is cleared and
            ' unlocked.
            If e1.KeyCode = Keys.Tab Then
                CanvasDrawing.IsSnapEnabled = False
                If TextDegerGirisi.Tag = StringTable.Bk() Then
                    TextDegerGirisi.Tag = StringTable.GetString1079()
                    If TextDegerGirisiIslemYapildi = True Then
                        CadCommandHelper.PrimaryInput.Text = TextDegerGirisi.Text
                        CadCommandHelper.PrimaryInput.Lock = True
                        TextDegerGirisiIslemYapildi = False
                    End If
                    CadCommandHelper.SecondaryInput.Text = StringTable.BJ()
                    CadCommandHelper.SecondaryInput.Lock = False
                Else
                    TextDegerGirisi.Tag = StringTable.Bk()
                    If TextDegerGirisiIslemYapildi = True Then
                        CadCommandHelper.SecondaryInput.Text = TextDegerGirisi.Text
                        CadCommandHelper.SecondaryInput.Lock = True
                        TextDegerGirisiIslemYapildi = False
                    End If
                    CadCommandHelper.PrimaryInput.Text = StringTable.BJ()
                    CadCommandHelper.PrimaryInput.Lock = False
                End If
                CanvasDrawing.DrawDynamicDimension()

            Else
                ' Any other key unlocks the field that the current Tag points to, so typing after
                ' a Tab makes that field editable again.
                If TextDegerGirisi.Tag = StringTable.Bk() Then
                    If CadCommandHelper.PrimaryInput.Lock Then
                        CadCommandHelper.PrimaryInput.Lock = False
                    End If
                Else
                    If CadCommandHelper.SecondaryInput.Lock Then
                        CadCommandHelper.SecondaryInput.Lock = False
                    End If
                End If
            End If
        End If
    End Sub
End Class
End Namespace
