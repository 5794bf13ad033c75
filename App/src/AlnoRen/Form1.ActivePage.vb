' Keeps the form's active drawing page in step with the selected tab, and drives the tab strip:
' the "+" tab adds a page, a double-click opens an in-place rename box, and a right-click menu
' adds or deletes a page. bilgileriGuncelle is the central refresh after a tab change. It resolves
' the page, reconciles its viewports, resets layer, colour, weight and line-type toolbars, clears
' selection state on every page, then recomputes globals, rebuilds the drawing list and repaints.
' The rest covers middle-button panning, viewport screen rectangles, the status-bar coordinate
' readout and thin forwarders into command helpers. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text

Imports System.Globalization
Imports ObjLib
Imports Tao.OpenGl
Imports App

Namespace AlnoRen
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub bilgileriGuncelle()
        ' The page is looked up by the tab's caption, so a tab's text and its ActivePages key must
        ' stay identical.
        ActiveTab = PageTabs.SelectedTab.Text
        activePage = ActivePages(ActiveTab.ToString)
        ' Slot 0 is the page's primary viewport. If it holds the active viewport's ID, the active
        ' object is written back into it; otherwise the active viewport is reset to slot 0.
        If activePage.ViewPort(0) IsNot Nothing Then
            If activePage.ViewPort(0).ID = activePage.activeViewPort.ID Then
                activePage.ViewPort(0) = activePage.activeViewPort
            Else
                activePage.activeViewPort = activePage.ViewPort(0)
            End If
        End If

        ' A refreshed page starts on layer 0, line type 1 and ByLayer weight, whatever was chosen
        ' before the switch.
        RibbonSetup.MainForm.activePage.ActiveLayerIndex = GeometryHelpers.ActiveDoc1.Layers.Item(0)
        RibbonSetup.MainForm.activePage.ActiveLineType = GeometryHelpers.ActiveDoc1.LineTypes(1)
        RibbonSetup.MainForm.activePage.ActiveLineWeight = ObjLib.LineWeight.ByLayer

        RibbonSetup.MainForm.DrawingMode = 0

        Dim activecolor As Color
        activecolor = RibbonSetup.MainForm.activePage.ActiveColorIndex.ToColor
        activecolor = Color.FromArgb(1, 0, 0, 0)

        ' Each call updates one toolbar control. The index 0–3 matches the single non-Nothing
        ' argument passed: layer, colour, weight or line type.
        My.Forms.MainWindow.ToolstripLayerLayerUpdateCurrent(My.Forms.MainWindow.ToolLayerLayerCombo, 0, RibbonSetup.MainForm.activePage.ActiveLayerIndex, Nothing, Nothing, Nothing)
        My.Forms.MainWindow.ToolstripLayerLayerUpdateCurrent(My.Forms.MainWindow.ToolStripPropColor, 1, Nothing, activecolor, Nothing, Nothing)
        My.Forms.MainWindow.ToolstripLayerLayerUpdateCurrent(My.Forms.MainWindow.ToolStripPropLWeight, 2, Nothing, Nothing, RibbonSetup.MainForm.activePage.ActiveLineWeight, Nothing)
        My.Forms.MainWindow.ToolstripLayerLayerUpdateCurrent(My.Forms.MainWindow.ToolStripPropLType, 3, Nothing, Nothing, Nothing, RibbonSetup.MainForm.activePage.ActiveLineType)

        ' All selection and scratch state is reset only when the page has a layer collection.
        If activePage.LayerCollection IsNot Nothing Then
            EntityCommands.Dimensions.Clear()
            EntityCommands.Blocks.Clear()
            EntityCommands.Groups.Clear()
            SelectionOps.ScratchCollection.Clear()
            ' ViewStacks is replaced by a one-slot array whose element starts as Nothing.
            EntityCommands.ViewStacks = New Collection(0) {}
            SecimGrips.Clear()
            SelectedGrips.Clear()

            If RibbonSetup.MainForm IsNot Nothing Then
                If activePage.LayerCollection IsNot Nothing Then
                    CanvasDrawing.HandlesByColor.Clear()
                    ' Selections are cleared on every page, not only the active one, so no
                    ' selected lines survive a tab switch.
                    For Each page As SayfaStructure In RibbonSetup.MainForm.ActivePages.Values
                        page.SecilenCizgiler.Clear()
                    Next

                    activePage.SecilenCizgiler.Clear()
                    RibbonSetup.MainForm.SelectedGrips.Clear()

                    SelectionOps.ScratchCollection.Clear()

                    RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
                    RibbonSetup.MainForm.pan = False

                    ' Copying the active viewport into slot 0 first means an absent active
                    ' viewport leaves slot 0 Nothing. That triggers the creation of four fresh
                    ' viewports below.
                    activePage.ViewPort(0) = activePage.activeViewPort

                    ' Object-tracking state shrinks to a single entry with an empty angle list.
                    ReDim SecimOTracks(0)
                    SecimOTracks(0).Acilar = New ArrayList

                    If activePage.ViewPort(0) Is Nothing Then
                        For cc As Integer = 0 To 3
                            activePage.ViewPort(cc) = New ViewPortStructure
                        Next
                    End If

                    ' Rebinds the active viewport to slot 0, so both refer to the same object
                    ' before rendering.
                    If activePage.activeViewPort IsNot Nothing Then activePage.activeViewPort = activePage.ViewPort(0)

                    ' The viewport must be applied before PickWorldPoint so screen-to-world picks
                    ' use this page's projection.
                    SceneRenderer.ApplyViewport(activePage.activeViewPort)
                    Dim screenrect_flagp1p2 As Vector

                    screenrect_flagp1p2 = CanvasDrawing.PickWorldPoint(0, 0, activePage.activeViewPort)
                    Dim screenrect_flagp3p4 As Vector
                    screenrect_flagp3p4 = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width + 1, RibbonSetup.MainForm.ActiveGlControl.Height + 1, activePage.activeViewPort)

                    Dim width_x As Double
                    Dim height_y As Double

                    width_x = Math.Abs(screenrect_flagp3p4.X - screenrect_flagp1p2.X)
                    height_y = Math.Abs(screenrect_flagp3p4.Y - screenrect_flagp1p2.Y)
                    ' The order matters: globals are updated before the drawing list is rebuilt
                    ' and painted, and the background is saved only after painting, so it captures
                    ' the new page.
                    UpdateGlobalValues()
                    CizimListUpdate(0)
                    glControlPaint()

                    RibbonSetup.MainForm.savebackgroundimage()
                End If


            End If
        End If

    End Sub

    Private Sub OnNewTabClicked(sender As Object, e As EventArgs)

        ' The "+" tab acts as a button. Selecting it creates a page and refreshes immediately;
        ' selecting any other tab closes an open rename box.
        If PageTabs.TabPages(sender.SelectedIndex).Text = "+" Then
            TabEkle()
            bilgileriGuncelle()
        Else
            If TabTextControl IsNot Nothing Then
                Me.Controls.Remove(TabTextControl)
                TabTextControl = Nothing
            End If

        End If

    End Sub
    Public Sub YeniFileYap(projeadi As String)
        DrawingCommands2.CreateNewDrawing(projeadi)
    End Sub
    Private Sub OnTabDoubleClick(sender As Object, e As MouseEventArgs)

        ' The Model tab can never be renamed; with Option Compare Text, "model" is excluded too.
        If PageTabs.TabPages(sender.SelectedIndex).Text <> "Model" Then

            Dim aktiftab As TabPage = PageTabs.TabPages(sender.SelectedIndex)
            Dim rect = PageTabs.GetTabRect(sender.SelectedIndex)

            TabTextControl = New TextBox()
            TabTextControl.Font = PageTabs.Font
            ' The tab rectangle is relative to PageTabs, so PageTabs.Top converts it to form
            ' coordinates. For example, a tab at X=40, Y=2 with PageTabs.Top=100 gives a box at
            ' (47, 100).
            TabTextControl.Location = New Point(rect.X + 7, rect.Y + PageTabs.Top - 2)
            TabTextControl.Width = rect.Width - 7
            TabTextControl.Height = rect.Height + 2
            TabTextControl.Multiline = True
            TabTextControl.Visible = True
            TabTextControl.Text = PageTabs.TabPages(sender.SelectedIndex).Text
            Me.Controls.Add(TabTextControl)
            ' All text is selected and the box focused so typing replaces the old name at once.
            TabTextControl.SelectionStart = 0
            TabTextControl.BringToFront()
            TabTextControl.SelectAll()
            TabTextControl.Focus()

            AddHandler TabTextControl.KeyDown, AddressOf tabtextControlKeyDown1
            ' Losing focus ends the edit, and each text change resizes the box to fit.
            AddHandler TabTextControl.LostFocus, Sub() ClearEditedTabIndex()
            AddHandler TabTextControl.TextChanged, Sub() AdjustTabTextWidth()

        End If

    End Sub
    Private Sub OnTabMouseDown(sender As Object, e As MouseEventArgs)
        ' The tab under the pointer is selected first, so a right-click menu acts on that tab.
        For i = 0 To PageTabs.TabPages.Count - 1
            If PageTabs.GetTabRect(i).Contains(e.Location) Then
                PageTabs.SelectedTab = PageTabs.TabPages(i)
                Exit For
            End If
        Next

        If e.Button = Windows.Forms.MouseButtons.Right Then

            Dim settingStr As String = GetSetting(GeometryHelpers.RegistryRoot, GeometryHelpers.CadRootName, "KonumAyari", "screen")

            ' The menu is rebuilt on every right-click, so clearing it prevents duplicate items.
            _primaryContextMenu.Items.Clear()

            Dim worldscaletext As ToolStripMenuItem = New ToolStripMenuItem
            worldscaletext.Text = GeometryHelpers.GetStr(934)
            worldscaletext.Image = My.Resources.GetBitmap114()
            ' The first item adds a page and the second deletes one.
            AddHandler worldscaletext.Click, Sub() TabEkle()


            Dim worldscaleDetailText As ToolStripMenuItem = New ToolStripMenuItem
            worldscaleDetailText.Text = GeometryHelpers.GetStr(935)
            AddHandler worldscaleDetailText.Click, Sub() TabSil()

            _primaryContextMenu.Items.Add(worldscaletext)
            _primaryContextMenu.Items.Add(worldscaleDetailText)
            _primaryContextMenu.Show(PageTabs, e.Location)

            worldscaletext = Nothing
            worldscaleDetailText = Nothing

        End If

    End Sub
    Public Sub ScreenRectHesapla(viewport1 As ViewPortStructure)

        ' A top view maps screen axes directly onto world X and Y, so two opposite corners are
        ' enough to span the visible area.
        If viewport1.View = ViewPortName.TOP Then

            SceneRenderer.ApplyViewport(viewport1)

            Dim startpoint As Vector = CanvasDrawing.PickWorldPoint(0, 0, viewport1)
            Dim endpoint As Vector = CanvasDrawing.PickWorldPoint(viewport1.width, viewport1.Height, viewport1)
            Dim rectwidth = Math.Abs(endpoint.X - startpoint.X)
            Dim rectheight = Math.Abs(endpoint.Y - startpoint.Y)

            ' Spans above 100,000,000 are replaced by four times the viewport's pixel size. For
            ' example, an 800-pixel-wide viewport gets width 3200.
            If rectwidth > 100000000 Then
                rectwidth = viewport1.width * 4
            End If
            If rectheight > 100000000 Then
                rectheight = viewport1.Height * 4
            End If
            viewport1.ScreenRect = New RectangleF

            viewport1.ScreenRect = New RectangleF(startpoint.X, endpoint.Y, rectwidth, rectheight)

        Else

            SceneRenderer.ApplyViewport(viewport1)

            ' In other views the screen corners project to a rotated quadrilateral, so all four
            ' corners are picked and their bounding box is taken.
            Dim startpoint As Vector() = New Vector(3) {}
            startpoint(0) = CanvasDrawing.PickWorldPoint(0, 0, viewport1)
            startpoint(1) = CanvasDrawing.PickWorldPoint(0, viewport1.Height, viewport1)
            startpoint(2) = CanvasDrawing.PickWorldPoint(viewport1.width, 0, viewport1)
            startpoint(3) = CanvasDrawing.PickWorldPoint(viewport1.width, viewport1.Height, viewport1)

            Dim screenrect As Vector() = New Vector(3) {}

            Dim minx As Double = 1000000
            Dim miny As Double = 1000000
            Dim maxx As Double = -1000000
            Dim maxy As Double = -1000000
            For i As Integer = 0 To 3
                If startpoint(i).X < minx Then minx = startpoint(i).X
                If startpoint(i).Y < miny Then miny = startpoint(i).Y
                If startpoint(i).X > maxx Then maxx = startpoint(i).X
                If startpoint(i).Y > maxy Then maxy = startpoint(i).Y
            Next

            Dim rectwidth = Math.Abs(maxx - minx)
            Dim rectheight = Math.Abs(maxy - miny)

            If rectwidth > 100000000 Then
                rectwidth = viewport1.width * 4
            End If
            If rectheight > 100000000 Then
                rectheight = viewport1.Height * 4
            End If

            ' The rectangle starts at the minimum corner and covers the clamped extents.
            viewport1.ScreenRect = New RectangleF(minx, miny, rectwidth, rectheight)

        End If
    End Sub
    Private Sub OnGlControlEnter(sender As Object, e As EventArgs)
        ' Entering the container hands keyboard focus to the GL canvas so drawing keys reach it.
        RibbonSetup.MainForm.ActiveGlControl.Focus()
    End Sub
    Public Sub KomutaGonder(komut As String)
        ' The command equal to TextAt(5594) is ignored. Any other starts the command and marks the
        ' GL control inactive through formLostFocus.
        If komut <> TextAt(5594) Then
            CadCommandHelper.StartCommand(komut)
            formLostFocus()
        End If
    End Sub
    Public Sub okcizegonder()

    End Sub
    ''' <summary>
    ''' These members only forward to CadCommandHelper or DrawingCommands, so the form has no
    ''' command logic of its own.
    ''' </summary>
    Public Sub CizimBitirGonder()
        CadCommandHelper.DispatchDrawingCommand()
    End Sub
    Public Sub enhBitirGonder()
        DrawingCommands.FinishInstallation()
    End Sub
    Public Sub CizimNesnesiEkleGonder(ent1 As Entity)
        DrawingCommands.AddEntity(ent1)
    End Sub
    Public Sub CommandTextUpdateGonder(operator1 As String, KeyCode As Keys, str1 As String)
        CadCommandHelper.SetCommandLineText(operator1, KeyCode, str1)

    End Sub
    Public Function Image2dBitir_dortg() As IntPtr

        Return DrawingCommands.InsertImage()

    End Function
    ''' <summary>
    ''' The circle is only queued in CircleCandidates, not added to the drawing. The radius is set
    ''' through the _radius field.
    ''' </summary>
    Public Sub CircleKomut(Pt1 As Vector, ByVal r As Double)
        Dim circle As New Circle
        circle.Center = Pt1
        circle._radius = r
        EntityCommands.CircleCandidates.Add(circle)
        Exit Sub
    End Sub
    Public Sub formLostFocus()
        Me.GlControlActive = False
    End Sub
    Public Sub KomutDetayaGonder(komut As String)
        CommandProcessor.ProcessCommand(komut)
    End Sub
    Public Sub KomutProseseGonderDiger(komut_level As String)
        RibbonSetup.EmptySetting = komut_level
        ' Only drawing mode 1506 reacts. When the level equals PoygonArc, the prompt is set and
        ' the polyline point buffer is reset to one empty vertex.
        Select Case DrawingMode
            Case 1506
                If RibbonSetup.EmptySetting = PoygonArc Then
                    CadCommandHelper.SetCommandLineText("18", Keys.None, GeometryHelpers.GetStr(908) & " - ")
                    RibbonSetup.EmptySetting = PoygonArc
                    RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                End If
        End Select
    End Sub
    Public Sub HatchBoundaryErase()
        ' Segments in EntityCommands.Dimensions are deselected before the draft hatch is
        ' discarded.
        For Each showframeseg As SegmentlerStr In EntityCommands.Dimensions
            showframeseg.Selected = False
        Next
        If HatchTabForm.TaslakHatch IsNot Nothing Then

            ' The draft hatch's GL display list, named by its ID, is deleted before the reference
            ' is dropped; otherwise the list would stay allocated in GL.
            Gl.glDeleteLists(HatchTabForm.TaslakHatch.ID, 1)
            HatchTabForm.TaslakHatch = Nothing
        End If
        EntityCommands.Texts.Clear()
        RibbonSetup.MainForm.activeHatchSegment = 0
        glControlPaint()
    End Sub
    Public Sub ActiveGlControl_MouseMove(sender As Object, e As MouseEventArgs)
        CanvasEventHandlers.OnMouseMove(sender, e)
    End Sub
    Public Sub CoordinatStatusGoster(ByVal style As Integer)
        Select Case style
            Case 0
                ' Mode 0 shows polar values relative to the tracking point: distance, then the
                ' angle against the +X axis.
                Dim polarVector = newMousePt - currentOTRACTPt
                Dim polardistance = polarVector.norm2
                Dim rAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), polarVector.norm)

                My.Forms.MainWindow.ToolStripCoordinatStatusLabelCurrent.Text = polardistance.ToString(TextAt(6940), CultureInfo.InvariantCulture) + TextAt(1516) + rAngle.ToString(TextAt(6940), CultureInfo.InvariantCulture)
            Case 1
                ' Mode 1 shows absolute coordinates with the viewport's VirtualPan added back to X
                ' and Y. For example, X=1.5 with VirtualPan.X=1000 shows 1001.5 with four
                ' decimals.
                My.Forms.MainWindow.ToolStripCoordinatStatusLabelCurrent.Text = FormatNumber(newMousePt.X + RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.X, 4) + TextAt(1488) + FormatNumber(newMousePt.Y + RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.Y, 4) + TextAt(4831) + FormatNumber(newMousePt.Z, 4) + TextAt(4831)
        End Select
    End Sub
    Public Sub PhysicsMoveObj(e As MouseEventArgs)
        Dim fark As Vector
        ' The offset runs from the last stored window point to the current one. Storing e.X and
        ' e.Y afterwards makes each move pass an incremental delta.
        fark = CanvasDrawing.GetScaledOffsetVector(MouseWinPt.X, MouseWinPt.Y, e.X, e.Y, False)
        My.Forms.MainWindow.PhysicsObject.mousemove(fark, RibbonSetup.SnapEnabled)
        MouseWinPt.X = e.X
        MouseWinPt.Y = e.Y
    End Sub
    Public Sub panMiddle(e As System.Windows.Forms.MouseEventArgs)

        RibbonSetup.MainForm.SimpleOpenGlControl1.Cursor = handcursor
        Dim pan1 As Vector
        Dim pan2 As Vector

        ' Both the previous and current pointer positions are projected to world space, so the pan
        ' is measured in drawing units.
        pan1 = CanvasDrawing.PickWorldPoint((MouseWinPt.X), (MouseWinPt.Y), activePage.activeViewPort)
        pan2 = CanvasDrawing.PickWorldPoint((e.X), (e.Y), activePage.activeViewPort)

        pan = True
        IsPanning = True
        ' While Shift is held no panning happens; only the stored pointer position advances.
        If shiftBasili = False Then
            IsPanning = True
            pan = True

            Select Case activePage.activeViewPort.View
                Case ViewPortName.UNDEFINED
                    activePage.activeViewPort.PanPt += 1 * CanvasDrawing.GetMouseDragVectorFromPan(MouseWinPt.X, MouseWinPt.Y, e.X, e.Y, False)
                Case ViewPortName.TOP

                    Dim farkx As Double
                    Dim farky As Double
                    ' For a viewport in map mode with EPSG 4326 or 0, the map object is moved by
                    ' the raw pixel delta. Any other code pans the viewport in world units like a
                    ' plain top view.
                    If activePage.activeViewPort.mapkoordinatgecerli And EnhTabActive = False Then

                        If epsg_code = 4326 Or epsg_code = 0 Then
                            farkx = MouseWinPt.X - e.X
                            farky = MouseWinPt.Y - e.Y

                            My.Forms.MainWindow.MapObj.X += (farkx)
                            My.Forms.MainWindow.MapObj.Y += (farky)
                        Else
                            farkx = pan1.X - pan2.X
                            farky = pan1.Y - pan2.Y
                            ' Subtracting pan1 minus pan2 makes the content follow the cursor. For
                            ' example, pan1.X=10 and pan2.X=12 give farkx=-2, so PanPt.X grows by
                            ' 2.
                            activePage.activeViewPort.PanPt.X -= farkx
                            activePage.activeViewPort.PanPt.Y -= farky
                        End If
                    Else

                        farkx = pan1.X - pan2.X
                        farky = pan1.Y - pan2.Y

                        activePage.activeViewPort.PanPt.X -= farkx
                        activePage.activeViewPort.PanPt.Y -= farky
                    End If

                ' Each preset view changes a different pair of PanPt components, with signs
                ' matching that view's screen orientation.
                Case ViewPortName.SE
                    activePage.activeViewPort.PanPt.X -= (pan1.X - pan2.X)
                    activePage.activeViewPort.PanPt.Y += (pan1.Y - pan2.Y)
                Case ViewPortName.NW
                    activePage.activeViewPort.PanPt.X -= (pan1.X - pan2.X)
                    activePage.activeViewPort.PanPt.Z -= (pan1.Z - pan2.Z)
                Case ViewPortName.NE
                    activePage.activeViewPort.PanPt.X += (pan1.X - pan2.X)
                    activePage.activeViewPort.PanPt.Z -= (pan1.Z - pan2.Z)
                Case ViewPortName.SW
                    activePage.activeViewPort.PanPt.Y -= (pan1.Y - pan2.Y)
                    activePage.activeViewPort.PanPt.Z -= (pan1.Z - pan2.Z)
                Case ViewPortName.SEiso
                    activePage.activeViewPort.PanPt.Y += (pan1.Y - pan2.Y)
                    activePage.activeViewPort.PanPt.Z -= (pan1.Z - pan2.Z)
            End Select


            ' Repainting and map updates happen only when the pointer differs from MousePt.
            If Math.Abs(MousePt.X - e.X) > 0 Or Math.Abs(MousePt.Y - e.Y) > 0 Then
                If activePage.activeViewPort.mapkoordinatgecerli And EnhTabActive = False Then

                    If epsg_code = 4326 Or epsg_code = 0 Then

                        My.Forms.MainWindow.MapObj.MapPan()

                    Else

                        GeometryHelpers.ActiveMainform1.nmenu().MapPan()
                        GeometryHelpers.ActiveMainform1.nmenu().MapGetCenter()
                        GeometryHelpers.ActiveMainform1.nmenu().MapSetCenter()

                    End If
                End If
                glControlPaint()
            End If
            ' The current position becomes the reference for the next drag delta.
            MouseWinPt.X = e.X
            MouseWinPt.Y = e.Y

        Else

            MouseWinPt.X = e.X
            MouseWinPt.Y = e.Y
        End If

    End Sub

    Public Sub KomutLevelDegistir(Komutlev As String)
        RibbonSetup.EmptySetting = Komutlev
    End Sub
    Private Sub OnGlControlClick(sender As Object, e As EventArgs)
        ' A click re-runs the canvas resize handler, and a double-click runs the idle handler.
        CanvasEventHandlers.OnGlControlResize(sender, e)
    End Sub
    Private Sub OnGlControlDoubleClick(sender As Object, e As EventArgs)
        CanvasEventHandlers.OnGlControlIdle(sender, e)
    End Sub
End Class
End Namespace
