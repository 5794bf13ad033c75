' Keeps the CAD canvas of the main form drawn and in sync with the document state, on OpenTK GL
' controls with Tao OpenGL calls. At load it sets up defaults on the form, builds one standard
' multiline style and creates the first viewport of the active page. At paint time it resets GL
' state, draws the optional map, then the scene, then an overlay display list, and swaps buffers.
' Other routines refresh line weights on every page, clear the selection, publish view extents to
' the property grid, and capture the front buffer into a bitmap that becomes a textured background
' display list and, for maps, a georeferenced image. Entities are held as GCHandle IntPtrs, so
' each use resolves the handle's Target first.
Option Compare Text

Imports System
Imports System.Threading.Thread
Imports ObjLib.GeometryHelpers
Imports System.Math
Imports Tao.OpenGl
Imports OpenTK
Imports OpenTK.GLControl
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports WeifenLuo.WinFormsUI.Docking
Imports System.ComponentModel
Imports ObjLib.Vector
Imports System.Windows.Forms.MouseEventArgs
Imports System.Windows.Forms
Imports ObjLib
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.String
Imports App
Imports App.Resources


Namespace AlnoRen
Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Only the active page gets the new default, but every layer on every open page reapplies its
    ''' own _LineWeight, and every entity recomputes its weight through its GCHandle target.
    ''' </summary>
    Sub LineWeightUpdate(ByVal defaultLineWeight As LineWeight)
        activePage.DefaultLineWeight = defaultLineWeight
        For Each aPage As SayfaStructure In ActivePages.Values
            For Each kvp As KeyValuePair(Of String, Layers) In aPage.LayerCollection
                kvp.Value.LineKalinlikAyarla(kvp.Value._LineWeight)

                For Each entityPtr As IntPtr In kvp.Value.CollectionEntities
                    Dim entity As Entity = DirectCast(GCHandle.FromIntPtr(entityPtr).Target, Entity)
                    entity.LineWeightUpdate()
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Runs only when the property form exists and nothing is selected. It picks the world points
    ''' under the top-left, centre and bottom-right pixels of the GL control to report the visible
    ''' extent. For example, if the corners map to (0,100) and (200,0), Width is 200 and Height is
    ''' 100.
    ''' </summary>
    Sub NoSelectionClassUpdate()
        If Not PropertyForm Is Nothing Then
            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count = 0 Then
                Dim noSelection As ObjLib.NoSelectionClass
                noSelection = RibbonSetup.MainForm.NoSelectionClass1
                Dim vnew = CanvasDrawing.PickWorldPoint(0, 0, activePage.activeViewPort)
                Dim vcanter = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width / 2, RibbonSetup.MainForm.ActiveGlControl.Height / 2, activePage.activeViewPort)
                Dim v1o = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width, RibbonSetup.MainForm.ActiveGlControl.Height, activePage.activeViewPort)
                noSelection.CenterX = vcanter.X
                noSelection.CenterY = vcanter.Y
                noSelection.CenterZ = vcanter.Z
                noSelection.Width = v1o.X - vnew.X
                noSelection.Height = vnew.Y - v1o.Y
                ' Only the X component of the viewport scale is reported.
                noSelection.Scale = activePage.activeViewPort.ScaleFactor.X

                If Not PropertyForm Is Nothing Then
                    If PropertyForm.Visible Then
                        PropertyForm.selectedObject = RibbonSetup.MainForm.NoSelectionClass1
                    End If

                End If
            End If
        End If


    End Sub
    Sub FormLoadProcess()
        Try

            ' MainForm must point at this form before anything that goes through
            ' RibbonSetup.MainForm below.
            RibbonSetup.MainForm = Me
            ProcessRunning = True
            ' KeyPreview lets the form see key presses before the focused control does.
            Me.KeyPreview = True
            DegerAta(Me, My.Forms.MainWindow, activePage.activeViewPort, RibbonSetup.LineTypes)
            Dim value As New MultilineStructure
            value.Name = "standard"
            value.Caps_Arc_End = False
            value.Caps_Arc_Start = False
            value.Caps_Line_End = False
            value.Caps_Line_Start = False
            value.DisplayJoints = False
            value.Scale = 1
            value.Justification = 0
            ' Array bound 1 gives two elements, filled with offsets +1 and -1 so the two lines sit
            ' symmetrically around the path.
            value.Elements = New MultiLineElement(1) {}
            Dim element1 As New MultiLineElement With {
                .offset = 1,
                .Color = New AciColor(256),
                .LineType = DirectCast(LineTypesCollection("Continuous"), CizgiTipi)
            }
            value.Elements(0) = element1
            Dim element2 As New MultiLineElement With {
                .offset = -1,
                .Color = New AciColor(256),
                .LineType = DirectCast(LineTypesCollection("Continuous"), CizgiTipi)
            }
            value.Elements(1) = element2
            ' The style is stored under its name, and that name becomes the default multiline
            ' style.
            multilineCollection.Add(value, value.Name)
            default_multilineStyle = value.Name

            ProcessRunning = False
            For Each kvp As SayfaStructure In ActivePages.Values

            Next
            ActiveTab = GetStr(StringTable.CachedString1444()) & StringTable.GetString1079()
            ' The page key is built from string table entries, and this page is the one that gets
            ' the viewport below.
            activePage = ActivePages(ActiveTab.ToString)


            With DrawingProperties
                ' Background colour components are given as fractions of 255.
                .BackColor = New AciColor(33 / 255, 40 / 255, 48 / 255)
                .DrawingUnits_LengtType = LinearUnitType.Decimal
                .DrawingUnits_LenghtPrecision = 4
                .DrawingUnits_AngleType = AngleUnitType.DecimalDegrees
                .DrawingUnits_AnglePrecision = 0
                .DrawingUnits_AngleClockwise = 0
                .DrawingUnits_insertionScale = DrawingUnits.Millimeters
            End With
            '*** viewport olusturma
            activePage.activeViewPortSay = 0
            ' The viewport counter is reset before creation, and the new viewport is then taken
            ' from index 0 as the active one.
            createViewPort(activePage)

            activePage.activeViewPort = activePage.ViewPort(0)
            EntityCommands.PickedEntities.Clear()

            RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyle = 1
            RibbonSetup.MainForm.SELECTION_MODE = secimTip.hepsi
            RibbonSetup.MainForm.GRID = True
            RubberBandPreview.ResetPreviewEntities()
        Catch ex As Exception
            ' Any failure during load is shown to the user with a fixed prefix rather than
            ' rethrown.
            MsgBox("000" & ex.Message)
        End Try
    End Sub
    Sub ContexMenu_Line()
        ' Builds a fresh two-item menu each time it is shown.
        _contextMenu = New ContextMenuStrip
        Dim tsmi As New ToolStripMenuItem()
        tsmi.Text = "Testttss"
        AddHandler tsmi.Click, AddressOf aif_test

        Dim tsmi2 As New ToolStripMenuItem()
        tsmi2.Text = "testt"
        AddHandler tsmi2.Click, AddressOf aif_test2

        _contextMenu.Items.Add(tsmi)
        _contextMenu.Items.Add(tsmi2)
        _contextMenu.Items.Item(0).[Select]()
        Dim shownMenu As ContextMenuStrip = _contextMenu
        ' The closure keeps its own reference to the menu, so clearing _contextMenu below does not
        ' stop disposal. BeginInvoke defers Dispose until the Closed event has finished.
        AddHandler shownMenu.Closed, Sub(s As Object, ev As ToolStripDropDownClosedEventArgs) Me.BeginInvoke(New MethodInvoker(AddressOf shownMenu.Dispose))
        ' The menu opens 40 px right of and 12 px below the last cursor position on the GL
        ' control. Show does not block, so the lines after it run while the menu is open.
        _contextMenu.Show(ActiveGlControl, CadPointWin.X + 40, CadPointWin.Y + 12)

        _contextMenu = Nothing
        tsmi = Nothing
        tsmi2 = Nothing

    End Sub

    ''' <summary>
    ''' This handler and the other Route handlers only forward control events to
    ''' CanvasEventHandlers.
    ''' </summary>
    Private Sub RouteKeyEvent(ByVal sender As Object, ByVal e As KeyEventArgs)
        CanvasEventHandlers.OnKeyDown(sender, e)
    End Sub

    Private Sub RouteEvent(ByVal sender As Object, ByVal e As EventArgs)
        CanvasEventHandlers.InitializeGl(sender, e)
    End Sub


    ''' <summary>
    ''' Captures the current top-view frame from the front buffer into a texture and a display list
    ''' that redraws it as a background quad. When a map is active with epsg_code 4326, it also
    ''' hands the bitmap, a second texture and the four world corners to planlamaobj. The viewport's
    ''' View is switched to ust for the capture and restored at the end.
    ''' </summary>
    Public Sub savebackgroundimage()
        '**normal background image *****************************************
        Dim view As ViewPortStructure = activePage.activeViewPort
        Dim p As ViewPortName
        p = view.View
        view.View = ViewPortName.ust
        ScreenRectHesapla(view)
        EntityCommands.EntitiesToDraw.Clear()
        IsPanning = False

        ' Scissor and blend are turned off before reading pixels and stay off after this routine.
        Gl.glDisable(Gl.GL_SCISSOR_TEST)

        Gl.glDisable(Gl.GL_BLEND)
        Gl.glReadBuffer(Gl.GL_FRONT)

        ' Create Bitmap 
        Dim wRem As Integer = view.width Mod 4
        ' Width and height are cut down to multiples of 4. A 24-bit row is then exactly w*3 bytes
        ' with no padding, so the tight pixels array copies straight onto the bitmap rows. For
        ' example, a width of 1023 gives wRem 3 and w 1020, which is a 3060-byte row.
        Dim hRem As Integer = view.Height Mod 4
        Dim w As Integer = view.width - wRem
        Dim h As Integer = view.Height - hRem
        Dim size As Integer = Marshal.SizeOf(GetType(Byte))

        Dim pixels(w * h * size * 3 - 1) As Byte
        Dim pophey As New Bitmap(w, h)

        Gl.glPixelStorei(Gl.GL_PACK_SWAP_BYTES, 1)
        ' GL returns RGB bytes starting at the bottom-left pixel. The bitmap holds them unchanged,
        ' and they are uploaded again as GL_RGB, so the texture keeps GL's byte and row order.
        Gl.glReadPixels(0, 0, pophey.Width, pophey.Height, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, pixels)

        ' Copy pixels to system bitmap
        Dim bmd As BitmapData = pophey.LockBits(New Rectangle(Nothing, pophey.Size), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)


        Runtime.InteropServices.Marshal.Copy(pixels, 0, bmd.Scan0, pixels.Length)

        pophey.UnlockBits(bmd)

        ' draw class begin 
        Dim rect As Rectangle = New Rectangle(0, 0, pophey.Width, pophey.Height)
        Dim bmpData1 As System.Drawing.Imaging.BitmapData = pophey.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

        Gl.glEnable(Gl.GL_TEXTURE_2D)
        ' The texture name PendingIndex is deleted and then bound again, so each capture replaces
        ' the previous background texture.
        Gl.glDeleteTextures(1, RibbonSetup.PendingIndex)
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, RibbonSetup.PendingIndex)
        Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, Gl.GL_RGB, pophey.Width, pophey.Height, 0, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, bmpData1.Scan0)
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_REPLACE)
        ' Only the last env mode set takes effect, so texels are modulated by the current colour,
        ' which is white at draw time.
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
        ' The minification filter must be non-mipmapped because only level 0 is uploaded. The
        ' default mipmap filter would leave the texture incomplete.
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)

        pophey.UnlockBits(bmpData1)
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        SceneRenderer.ApplyViewport(view)
        ' This is the world point of pixel (wRem, hRem), and it marks where the trimmed image ends
        ' on the right and at the top.
        Dim ptbackground As Vector = CanvasDrawing.PickWorldPoint(wRem, hRem, view)
        '***bakground image ****************

        Gl.glEnable(Gl.GL_TEXTURE_2D)

        ' The background display list is rebuilt each call, binding the texture when the list is
        ' executed.
        Gl.glDeleteLists(RibbonSetup.ErrorCodeMissing, 1)
        Gl.glNewList(RibbonSetup.ErrorCodeMissing, Gl.GL_COMPILE)
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, RibbonSetup.PendingIndex)

        Dim rectbackgound As RectangleF
        rectbackgound = view.ScreenRect

        ' The right edge moves in by wRem pixels and the top edge down by hRem pixels. This
        ' matches glReadPixels, which starts at the bottom-left corner, so the quad covers exactly
        ' the w by h pixels captured.
        rectbackgound.Width += rectbackgound.X - ptbackground.X
        rectbackgound.Height -= rectbackgound.Bottom - ptbackground.Y

        Gl.glColor3f(1, 1, 1)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)

        Gl.glBegin(Gl.GL_POLYGON)

        Gl.glTexCoord2f(0, 0)
        Gl.glVertex3f(rectbackgound.X, rectbackgound.Y, 0)

        Gl.glTexCoord2f(1, 0)
        Gl.glVertex3f(rectbackgound.X + rectbackgound.Width, rectbackgound.Y, 0)

        Gl.glTexCoord2f(1, 1)
        Gl.glVertex3f(rectbackgound.X + rectbackgound.Width, rectbackgound.Y + rectbackgound.Height, 1)

        Gl.glTexCoord2f(0, 1)
        Gl.glVertex3f(rectbackgound.X, rectbackgound.Y + rectbackgound.Height, 1)

        Gl.glEnd()

        Gl.glDisable(Gl.GL_TEXTURE_2D)
        Gl.glEndList()


        ''**backgorund image *****************************
        '**mapobject image
        SceneRenderer.ApplyViewport(view)
        If My.Forms.MainWindow.planlamaobj IsNot Nothing Then
            If epsg_code = 4326 Then
                My.Forms.MainWindow.planlamaobj.BackGroundimageBmp = pophey
                ' A fixed id is used as both a display list and a texture name for the map
                ' background, and both are deleted before reuse.
                My.Forms.MainWindow.planlamaobj.pophey_mapBackground = -908634
                Gl.glDeleteLists(-908634, 1)
                Gl.glDeleteTextures(1, -908634)

                Gl.glEnable(Gl.GL_TEXTURE_2D)

                Gl.glBindTexture(Gl.GL_TEXTURE_2D, -908634)
                bmpData1 = pophey.LockBits(rect, ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, Gl.GL_RGB, pophey.Width, pophey.Height, 0, Gl.GL_RGB, Gl.GL_UNSIGNED_BYTE, bmpData1.Scan0)
                Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_REPLACE)
                Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)
                Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
                Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)
                pophey.UnlockBits(bmpData1)
                Gl.glDisable(Gl.GL_TEXTURE_2D)

                ' The four screen-rect corners are converted for the map: X and Y are divided by
                ' ScalePt, RefPt is added, then the whole vector is divided by 10^8. For example,
                ' X 500 with ScalePt 2 and RefPt.X 3e9 gives (250 + 3e9) / 1e8 = 30.0000025.
                My.Forms.MainWindow.planlamaobj.ScreenRect = view.ScreenRect
                Dim rct As RectangleF
                rct = view.ScreenRect
                Dim pWorld1 As New Vector(rct.X, rct.Y, 0)
                Dim pWorld2 As New Vector(rct.X + rct.Width, rct.Y, 0)
                Dim pWorld3 As New Vector(rct.X + rct.Width, rct.Y + rct.Height, 0)
                Dim pWorld4 As New Vector(rct.X, rct.Y + rct.Height, 0)

                pWorld1.X /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld1.Y /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld1 = (pWorld1 + CType(My.Forms.MainWindow.MapObj.RefPt, Vector)) / 10 ^ 8


                pWorld2.X /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld2.Y /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld2 = (pWorld2 + CType(My.Forms.MainWindow.MapObj.RefPt, Vector)) / 10 ^ 8


                pWorld3.X /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld3.Y /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld3 = (pWorld3 + CType(My.Forms.MainWindow.MapObj.RefPt, Vector)) / 10 ^ 8


                pWorld4.X /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld4.Y /= My.Forms.MainWindow.MapObj.ScalePt
                pWorld4 = (pWorld4 + CType(My.Forms.MainWindow.MapObj.RefPt, Vector)) / 10 ^ 8

                My.Forms.MainWindow.planlamaobj.pWorld1 = pWorld1
                My.Forms.MainWindow.planlamaobj.pWorld2 = pWorld2
                My.Forms.MainWindow.planlamaobj.pWorld3 = pWorld3
                My.Forms.MainWindow.planlamaobj.pWorld4 = pWorld4

            End If
        End If
        ' When the EPSG branch ran, planlamaobj.BackGroundimageBmp still holds the bitmap;
        ' otherwise it is disposed here.
        If My.Forms.MainWindow.planlamaobj Is Nothing OrElse epsg_code <> 4326 Then
            pophey.Dispose()
        End If
        pophey = Nothing
        ' The original View is restored last, after all capture and upload work.
        view.View = p
    End Sub


    ''' <summary>
    ''' Captures the current frame like savebackgroundimage, but reads in GL_BGR order so the bitmap
    ''' matches GDI's BGR byte layout. It only stores the bitmap in BackGroundimageBmp and does not
    ''' touch textures, display lists or EntitiesToDraw.
    ''' </summary>
    Public Sub savebackgroundimage_print()
        '**normal background image *****************************************

        Dim view As ViewPortStructure = activePage.activeViewPort
        Dim p As ViewPortName
        p = view.View
        view.View = ViewPortName.ust
        ScreenRectHesapla(view)
        IsPanning = False

        Gl.glDisable(Gl.GL_SCISSOR_TEST)

        Gl.glDisable(Gl.GL_BLEND)
        Gl.glReadBuffer(Gl.GL_FRONT)
        ' This sets the current GL colour's alpha to the map opacity, and it stays in effect for
        ' drawing that follows.
        Gl.glColor4f(1, 1, 1, My.Forms.MainWindow.MapObj.Opacity)
        ' Create Bitmap 
        Dim wRem As Integer = view.width Mod 4
        Dim hRem As Integer = view.Height Mod 4
        Dim w As Integer = view.width - wRem
        Dim h As Integer = view.Height - hRem
        Dim size As Integer = Marshal.SizeOf(GetType(Byte))
        ' The same multiple-of-4 trimming as in savebackgroundimage keeps rows unpadded for the
        ' direct copy.
        Dim pixels(w * h * size * 3 - 1) As Byte
        Dim pophey As New Bitmap(w, h)

        Gl.glPixelStorei(Gl.GL_PACK_SWAP_BYTES, 1)
        Gl.glReadPixels(0, 0, pophey.Width, pophey.Height, Gl.GL_BGR, Gl.GL_UNSIGNED_BYTE, pixels)

        ' Copy pixels to system bitmap
        Dim bmd As BitmapData = pophey.LockBits(New Rectangle(Nothing, pophey.Size), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)


        Runtime.InteropServices.Marshal.Copy(pixels, 0, bmd.Scan0, pixels.Length)

        pophey.UnlockBits(bmd)

        BackGroundimageBmp = pophey

        view.View = p
    End Sub

    Private Sub RouteMouseEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
        CanvasEventHandlers.OnMouseClick(sender, e)
    End Sub

    Private Sub RouteMouseAction(ByVal sender As Object, ByVal e As MouseEventArgs)
        CanvasEventHandlers.OnMouseUp(sender, e)
    End Sub

    ''' <summary>
    ''' Clears the selection only in DrawingMode 0 and only while Shift is not held, which lets
    ''' Shift add to an existing selection. Entities are accessed late-bound as Object.
    ''' </summary>
    Public Sub secimiptal()
        Select Case DrawingMode
            Case 0 'ana moddaysa secili cizgileri iptal et
                Select Case DrawingMode
                    Case Is <> &H642
                        If Me.shiftBasili = False Then
                            '--drawing secim gripleri clear
                            RibbonSetup.MainForm.SecimGrips.Clear()
                            '-----------------------------
                            For Each aa As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler

                                Dim Obj As GCHandle = GCHandle.FromIntPtr(aa)

                                Dim entity As Object = Obj.Target
                                If Not entity Is Nothing Then
                                    ' Only entities whose SplineUnittteEditted is true get
                                    ' Selected cleared here. The list itself is emptied for all
                                    ' entities afterwards.
                                    If entity.SplineUnittteEditted Then
                                        entity.Selected = False
                                        If entity.Dimension_Type = EntityType.Direk Then
                                            DirectCast(entity, Direk).DirekSablonSecildi = False

                                        End If
                                    End If

                                End If
                            Next

                            activePage.SecilenCizgiler.Clear()
                            ' During block editing every object of the edited block is also
                            ' deselected, and its GL data is rebuilt.
                            If RibbonSetup.MainForm.BlockEditBaslandi = True Then
                                Dim b As Block
                                b = RibbonSetup.MainForm.BlokCollection(RibbonSetup.MainForm.selectedBlockName)
                                For Each ccPtr As IntPtr In b.Objects
                                    Dim bGC As GCHandle = GCHandle.FromIntPtr(ccPtr)
                                    Dim bentity As Entity = DirectCast(bGC.Target, Entity)
                                    bentity.Selected = False
                                Next
                                RibbonSetup.MainForm.LayerGL_BlockEdit(RibbonSetup.MainForm.selectedBlockName)
                            End If
                            ' The polyline buffer is reset to a one-element array, because bound 0
                            ' means one slot.
                            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}

                        End If

                End Select

        End Select



    End Sub

    Private Sub RouteMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        CanvasEventHandlers.OnMouseWheel(e)
    End Sub

    ''' <summary>
    ''' Paints one frame of the active viewport. It bails out while the app shows the wait cursor or
    ''' no viewport exists.
    ''' </summary>
    Public Sub glControlPaint()
        Try
            If Application.UseWaitCursor Then
                Exit Sub
            End If
            If activePage.activeViewPort Is Nothing Then
                Exit Sub
            End If
            Dim view As ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort
            ' The map scale overrides the viewport scale only when epsg_code is 4326 or 0. The
            ' condition reduces to epsg_code = 4326 Or epsg_code = 0, so 3857, for example, keeps
            ' the viewport's own scale.
            If view.mapkoordinatgecerli And Not EnhTabActive AndAlso Not (Not epsg_code = 4326 And epsg_code <> 0) Then
                ' The scale is read late-bound from a property whose name comes from the string
                ' table.
                Dim mapScale As Object = CallByName(My.Forms.MainWindow.MapObj, StringTable.GetString854(), CallType.Get)
                activePage.activeViewPort.ScaleFactor = New Vector(CDbl(mapScale), CDbl(mapScale), 1)
            End If
            Dim background As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
            Gl.glClearColor(CSng(background.X), CSng(background.Y), CSng(background.Z), 1)
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            ' GL state is reset at the start of every frame, so state left by earlier drawing or
            ' captures does not leak into this one.
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glDisable(Gl.GL_CULL_FACE)
            Gl.glCullFace(Gl.GL_BACK)
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glFrontFace(Gl.GL_CCW)
            CanvasDrawing.CurrentText.Outline = False
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            If view IsNot Nothing Then
                SceneRenderer.ApplyViewport(view)
                If view.MapObjVar And Not EnhTabActive Then
                    ' The map is drawn before the scene, so scene geometry lands on top of it.
                    mapciz(view)
                End If
                Gl.glEnable(Gl.GL_POLYGON_OFFSET_FILL)
                ' A negative offset pulls filled polygons slightly toward the viewer in depth, so
                ' fills win over coplanar geometry.
                Gl.glPolygonOffset(-0.1F, -0.1F)
                Gl.glEnable(Gl.GL_CULL_FACE)
                Gl.glCullFace(Gl.GL_BACK)
                SceneRenderer.DrawScene(view)
                If RibbonSetup.MainForm.DrawingMode <> 0 And RibbonSetup.MainForm.pan And IsPanning Then
                    CanvasDrawing.DrawPointPrompt(CadPointWin, newMousePt)
                End If
                ' The ErrorCodeDenied list is drawn after the scene as the last content before the
                ' swap.
                Gl.glCallList(RibbonSetup.ErrorCodeDenied)
                RibbonSetup.MainForm.ActiveGlControl.SwapBuffers()
                RibbonSetup.MainForm.ActiveGlControl.MakeCurrent()
                ' After the swap, the context is made current and the viewport reapplied, so GL
                ' calls outside paint, such as picking, see the active viewport's setup.
                SceneRenderer.ApplyViewport(activePage.activeViewPort)
            End If
        Catch ex As Exception
            ' Paint errors are shown in a message box rather than propagated to the control.
            MsgBox(StringTable.CachedString1456() & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same setup as glControlPaint but draws only the clear colour, the optional map and
    ''' the ErrorCodeDenied list, with no scene, point prompt or polygon offset. It has no exception
    ''' handler, so errors reach the caller.
    ''' </summary>
    Public Sub glControlPaint_print()
        If Not Application.UseWaitCursor AndAlso activePage.activeViewPort IsNot Nothing Then
            Dim view As ViewPortStructure = RibbonSetup.MainForm.activePage.activeViewPort
            If view.mapkoordinatgecerli And Not EnhTabActive AndAlso Not (Not epsg_code = 4326 And epsg_code <> 0) Then
                Dim mapScale As Object = CallByName(My.Forms.MainWindow.MapObj, StringTable.GetString854(), CallType.Get)
                activePage.activeViewPort.ScaleFactor = New Vector(CDbl(mapScale), CDbl(mapScale), 1)
            End If
            Dim background As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
            Gl.glClearColor(CSng(background.X), CSng(background.Y), CSng(background.Z), 1)
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Gl.glEnable(Gl.GL_DEPTH_TEST)
            Gl.glDisable(Gl.GL_CULL_FACE)
            Gl.glCullFace(Gl.GL_BACK)
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glFrontFace(Gl.GL_CCW)
            CanvasDrawing.CurrentText.Outline = False
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            If view IsNot Nothing Then
                SceneRenderer.ApplyViewport(view)
                If view.MapObjVar And Not EnhTabActive Then
                    mapciz(view)
                End If
                Gl.glCallList(RibbonSetup.ErrorCodeDenied)
                RibbonSetup.MainForm.ActiveGlControl.SwapBuffers()
                RibbonSetup.MainForm.ActiveGlControl.MakeCurrent()
                SceneRenderer.ApplyViewport(activePage.activeViewPort)
            End If
        End If
    End Sub

End Class
End Namespace
