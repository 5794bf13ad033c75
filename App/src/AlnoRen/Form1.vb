' Option Compare Text makes every string "=" in this file case-insensitive. Form1 is one drawing
' document window. Its fields hold that document's state: pages keyed by tab text, layers,
' viewport and map settings, snap, grid and polar modes, selection, cursors and undo.
' form_activate makes this window the ribbon's main form and syncs the selected page's first
' viewport. It then reapplies OpenGL state, refreshes toolbars, undo buttons, textures, map tiles
' and visible side forms, and repaints. getUsedBlockCount walks every page and layer to count
' inserts of a named block.
Option Compare Text

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ObjLib
Imports Tao.OpenGl
Imports App

Namespace AlnoRen
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Its Width and Height set the OpenGL viewport during activation.
    ''' </summary>
    Public ActiveGlControl As OpenTK.GLControl
    Public selectSimilarEntities As New List(Of Entity)
    Public MouseState As MouseButtons
    Public TaslakText As New TextObj
    ''' <summary>
    ''' On each activation every item's image is re-uploaded as a texture under its KeyNo.
    ''' </summary>
    Public InstalledImages As New Collection
    Public lineweightScaleFac As Single
    Public EdsCizgiGoster As Boolean
    Public YeniBirimFiyat2025 As Boolean = False
    Public TaslakDirek As New Direk
    Public Las_reader_file_var As Boolean
    Public TesisatDrawing As Boolean
    Public GuzergahCollection As New List(Of MapGuzergah)
    Public NoktaCollection As New Dictionary(Of String, MapNokta)
    Public EngelCollection As New List(Of MapEngel)
    Public SecilenENHSablon As Enhsablon = Nothing
    Public VerilenDirekNoList As New List(Of String)
    Public eklenennesneler As List(Of IntPtr)
    Private _pendingPanVector As Vector
    Private _pendingZoomVector As Vector
    Public EnhTabActive As Boolean
    Public formgllistno As Integer
    Public prevsecilennesnecount As Integer
    ''' <summary>
    ''' A value of 0 or 4326 selects the Harita/MapObj tile path and the createpaneltop panel. Any
    ''' other value selects the Arazi tile path and createpaneltop_new.
    ''' </summary>
    Public epsg_code As Integer
    Public utm_epsg_code As Integer
    Public ViewCenterPt As Vector
    Public width_half As Double
    Public mapprovidername As String
    Public lon As Integer
    Public lat As Integer
    ''' <summary>
    ''' These are copied into FormMain.MapObj on activation only when zoom is non-zero and epsg_code
    ''' is 0 or 4326.
    ''' </summary>
    Public panx, pany, zoom As Double
    Public kaydirvec As Vector
    Dim _cachedHalfWidth As Double
    Public secilen3dObjeler As New Collection
    Public PosOk As Vector
    Public CoordinatUCSStyle As Integer = 0
    Public CoordinatTransMode As Integer
    Public SecilenENHProfilObj
    Public EnhprojeDosyaYolu As String = Form1_EnhprojeDosyaYolu
    Public online_secim_kilit As Boolean = True
    ''' <summary>
    ''' Field initializers run in declaration order and Blankcursor is Nothing, so this cursor
    ''' starts as Nothing.
    ''' </summary>
    Private _activeCursor As Cursor = Blankcursor
    Public ActiveCustomPanelForm As New Collection
    Public TextDegerGirisi As TextBox
    Public TextDegerGirisiIslemYapildi As Boolean = False
    Private _formFont As New Font(form1_TextDegerGirisi, 9, FontStyle.Regular)
    Public dynCizimGeciciiptal As Boolean
    Public PointStyle As Integer = 0
    Public PointSize As Double = 15
    Public PointDrawSize As Double = 15
    Public PointSizeStyle As Integer = 0
    ''' <summary>
    ''' The icon handle is taken from a resource bitmap and kept in its own field. It is declared
    ''' before the cursor built from it, so it already exists when that initializer runs.
    ''' </summary>
    Private _handCursorHandle As IntPtr = My.Resources.GetBitmap41().GetHicon()
    Public handcursor As Cursor = IconCursor.FromHicon(_handCursorHandle)
    Private _zoomOutCursorHandle As IntPtr = My.Resources.GetBitmap121().GetHicon()
    Public zoomoutcursor As Cursor = IconCursor.FromHicon(_zoomOutCursorHandle)
    Private _zoomInCursorHandle As IntPtr = My.Resources.GetBitmap120().GetHicon()
    Public zoomincursor As Cursor = IconCursor.FromHicon(_zoomInCursorHandle)
    Public Blankcursor As Cursor = Nothing
    Public KomutCollection As New Collection
    Public LastAxis As Vector
    Public LastSegmentVec As Vector
    Public ColorCollection As New Collection
    Public lastPageCount As Integer
    Public KesiciDistance As Double = 2
    Public TransmissionObjDraw As Integer = 0
    Public Nesne3DVar As Boolean = False
    Public DrawingProperties As DrawingProperties = Nothing
    Public GlControlActive As Boolean
    Public LinyeMod As Boolean = False
    Public LinyeMod_PickPt As Vector = Nothing
    Public RawCoord As Vector = Nothing
    Public HatchImage As Boolean
    Public SonGlListNo As Integer = 280000
    Public EkrandakiHatchCizimNesneleri As New ArrayList
    Public ZoomCollection As New Collection
    Public ZoomSay As Integer = 0
    Public MyforceBlack As Boolean
    Public IsPanning As Boolean = False
    Public glInitialized As Boolean = False
    Public NoSelectionClass1 As New NoSelectionClass
    Public selectedBlockName As String = Form1_selectedBlockName
    Public BlockEditBaslandi As Boolean = False
    Public BlockEditPan As New Vector(0, 0, 0)
    Dim _blockEditFlag As Boolean = False
    Dim _lastClickPoint As Point
    Public shiftBasili As Boolean
    Public ctrltBasili As Boolean
    Public SELECTION_MODE As secimTip
    Public MouseBasisi As Boolean
    Private _gridPanel As DataGridView
    Public TabTextControl As TextBox
    Private EditedTabIndex As Int32
    Dim _primaryContextMenu As New ContextMenuStrip
    Public SecimKaresiCizilebilir As Boolean
    Public suruklenenPt As Point
    Public secimkaresiciziliyor As Boolean
    Public zoombasla As Boolean
    Public activePage As New SayfaStructure
    Public BlokCollection As New Collection
    Public BlockInsertImageList As New ImageList
    Public AttributeCollection As New Collection
    Public LineTypesCollection As New Collection
    Public LineTypeidCount As Integer
    Public SelectedGrips As New Collection
    Public DrawingVariable As MyHeaderVariables = Nothing
    Private _contextMenu As ContextMenuStrip
    Public ProjeAdi As String
    Public DegisiklikVar As Boolean = False
    Public UndoClass As New UndoRedo
    Public default_multilineStyle As String
    Public multilineCollection As New Collection
    Public Default_HatchPattern As String = Form1_Default_HatchPattern
    Public Default_HatchAngle As Double = 0
    Public Default_HatchScale As Double = 1
    Public Default_HatchOrigin As New Vector(0, 0, 0)
    Public activeHatchSegment As Integer = 0
    Public LastCommand As New Collection
    Public drawingmode_alt_yapildi As Boolean
    Public drawingmode_alt_last As Integer
    Public secimYapildi As Boolean
    Public AspectRat As Double
    Private _undoDepth As Int32
    Public PERSFECTIVE As Boolean = False
    Public SHOW_NORMAL As Boolean = False
    Public OnlineSeciliObj As Object
    ''' <summary>
    ''' This is a one-element array, so index 0 exists before any selection is stored.
    ''' </summary>
    Public SeciliObjeler(0) As Object
    Public SonSeciliObj As Object
    ''' <summary>
    ''' aktion_3Dface da kullanilir. Secili Face no'su saklanir.
    ''' </summary>
    Public OnlineSeciliFace, OnlineSeciliPtNo, OnlineSeciliKenarNo1, OnlineSeciliKenarNo2 As Integer

    ''' <summary>
    ''' This is keyed by tab text. form_activate looks the page up by the selected tab's Text, so
    ''' every tab caption must be a key, or activation stops in the outer Catch.
    ''' </summary>
    Public ActivePages As New Dictionary(Of String, SayfaStructure)
    Public ActiveTab As String = Form1_ActiveTab
    Public DimentionStyles As New Dictionary(Of String, DimensionStyle)
    Public TextStyles As New Dictionary(Of String, TextStylesInfo)
    Public glListNoCount As Integer
    Public polarVar As Boolean
    Public ActivepolarAci As Double
    Public DrawingMode, DrawingMode_alt, DrawingMode_asil As Integer
    Public OSNAP As Boolean = True
    Public OSNAP_MODES As New ObjSnaps
    Public OSNAP_GECICI As Boolean = False
    Public OTRACK_GECICI As Boolean = False
    Public OTRACK_GECICI_mode As Integer
    Public OSNAP_MODES_GECICI As New ObjSnaps
    ''' <summary>
    ''' osnapnoktasi varsa konumu
    ''' </summary>
    Public OsnapNoktaVar As Boolean
    ''' <summary>
    ''' Osnapnotkasi bir iki olabilir.
    ''' </summary>
    Public OsnapType As Integer
    ''' <summary>
    ''' Kullanicinin belirledigi UCS.
    ''' </summary>
    Public X_UCS As New Vector(1, 0, 0)
    Public Y_UCS As New Vector(0, 1, 0)
    Public Z_UCS As New Vector(0, 0, 1)
    Public GRID As Boolean = False
    Public GRID_SIZE As New Vector(10, 10, 10)
    Public GRID_BOLD_SIZE As New Vector(10, 10, 5)
    ''' <summary>
    ''' 1= Line, 0=Point, 2=Cross
    ''' </summary>
    Public GRID_TYPE As Integer
    Public GRID_BOLD_TYPE As Integer
    Public GRID_LEVEL As Integer
    Public SNAP As Boolean = False
    Public POLAR As Boolean = False

    Public PolarAcilar As New ArrayList
    ''' <summary>
    ''' polar cisme acisi.
    ''' </summary>
    Public PolarIncrementAngle As Double = 90
    ''' <summary>
    ''' Mutlak doğrusal mesafe sıfır açı
    ''' </summary>
    Public PolarCoordinatStyle As Integer = 0
    ''' <summary>
    ''' mouse imlecinin onsnap mode göre osnap noktasina yakinsa otomatik olarak yapistirildigi noktanin koordinati
    ''' </summary>
    Public OsnapCoord As Vector
    Public ORTHO As Boolean = False

    Public OTRACK As Boolean

    Public DYN As Boolean = False
    Public ZOOM_OUT As Boolean
    Public ZOOM_IN As Boolean
    Public ShowLineWeight As Boolean
    Public ORBIT As Boolean
    Public pan As Boolean = False
    Public BlockName As String
    Public Drawing As Boolean
    Public ProcessRunning As Boolean
    Public MousePt As Vector = New Vector(0, 0, 0)
    Public MouseWinPt As Vector = New Vector(0, 0, 0)
    Public CurMouseWinPt As Point
    Public newMousePt As Vector = New Vector(0, 0, 0)
    Public cameraPos As Vector = Nothing
    Public processOn As Boolean
    Public CadPointWin As Point
    Public CadPolylinePoints(0) As PolylineVertex
    ''' <summary>
    ''' kapali polyline cizimde ilk noktanin kayit edilmesini göstermek icin
    ''' </summary>
    Public Flag_Polyline As Integer
    Public PolyLineSonSegment As Vector = Nothing
    Public ID As Integer
    Public CurrentTextStyle As String = Form1_CurrentTextStyle
    Public CurrentDimStyle As DimensionStyle
    ''' <summary>
    ''' This is a one-element array from the start, like SeciliObjeler and CadPolylinePoints.
    ''' </summary>
    Public glListNo(0) As SecimInfo
    Public SelectedGlListNo As New ArrayList
    Public SecimGrips As New ArrayList
    Public SecimOTracks(0) As SecimInfoOtrack
    Public OTrackPtler As New ArrayList
    Public currentOTRACTPt As Vector
    Public CurrentSecimOTracksNo As Integer
    Private _handleSeed As Int32 = 908070126
    Public BackGroundimageBmp As Bitmap
    Public EnhTabActive_real_panpt As Vector, EnhTabActive_real_scalefac As Vector
    Public EnhTabActive_panpt As Vector, EnhTabActive_scalefac As Vector
    Public TabActive_panpt As Vector, TabActive_scalefac As Vector
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPageFirst As System.Windows.Forms.TabPage
    Public WithEvents PageTabs As ObjLib.Controls.Vs2010TabControl
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

    ''' <summary>
    ''' Field initializers above have already run when InitializeComponent builds the designer
    ''' controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Activation and direct calls share one refresh path through form_activate.
    ''' </summary>
    Private Sub OnFormActivated(sender As Object, e As EventArgs) Handles Me.Activated
        form_activate()

    End Sub

    Public Sub form_activate()

        ' With no page dictionary there is nothing to sync, so activation does nothing.
        If ActivePages Is Nothing Then Exit Sub

        ' The tab tooltip shows only the file name of ProjeAdi. Its own empty Catch means a
        ' failure here never stops the main activation steps below.
        Try
            CType(FormMain.TabDrawingForms, TabControl).SelectedTab.ToolTipText = System.IO.Path.GetFileName(ProjeAdi)

        Catch ex As Exception

        End Try

        ' Any exception in this block is traced and ends activation at the failing step, so later steps
        ' such as undo buttons, map tiles and panels are skipped.
        Try
            ' This is set first because almost every later step reads RibbonSetup.MainForm.
            RibbonSetup.MainForm = Me
            ' If the page has no active layer, the layer keyed by kmtaralik becomes active.
            If RibbonSetup.MainForm.activePage.ActiveLayerIndex Is Nothing Then RibbonSetup.MainForm.activePage.ActiveLayerIndex = RibbonSetup.MainForm.activePage.LayerCollection(kmtaralik)
            ActiveTab = PageTabs.SelectedTab.Text
            ' This throws when the tab text is not a key in ActivePages.
            activePage = ActivePages(ActiveTab.ToString)
            Dim activeviewport As ViewPortStructure = activePage.ViewPort(0)
            activeviewport.mapkoordinatgecerli = activePage.activeViewPort.mapkoordinatgecerli
            activeviewport.MapObjVar = activePage.activeViewPort.MapObjVar
            activeviewport.KoordinatStyle = activePage.activeViewPort.KoordinatStyle
            activeviewport.VirtualPan = activePage.activeViewPort.VirtualPan
            activePage.activeViewPort = activePage.ViewPort(0)

            ' The applied viewport is written back into slot 0 so the array and activeViewPort
            ' stay in step.
            SceneRenderer.ApplyViewport(activePage.activeViewPort)
            activePage.ViewPort(0) = activePage.activeViewPort
            resizeForm()
            ' From here on, this window is the active document for other modules.
            ActiveDoc1 = Me

            TextDegerGirisi.BringToFront()
            ' The top planning panel is built only when map coordinates are valid and the ENH tab
            ' is not active.
            If activePage.activeViewPort.mapkoordinatgecerli And Not EnhTabActive Then
                If FormMain.planlamaobj IsNot Nothing Then
                    FormMain.planlamaobj.createpaneltop_new()
                    FormMain.planlamaobj.PanelTopAddButtons = 1
                End If
            End If
            ' KontrolProfil runs when no ENH profile is selected, and profilkontrolyap runs
            ' otherwise.
            If FormMain.ENHObj IsNot Nothing Then
                If SecilenENHProfilObj Is Nothing Then
                    FormMain.ENHObj.KontrolProfil()
                Else
                    FormMain.ENHObj.profilkontrolyap()
                End If

            End If
            LastUniqID = 0
            FormMain.checkStatusButtons()
            LayerDrawing.RefreshLayerToolbar(activePage.ActiveLayerIndex, Nothing)
            'new dimn parri aare ari düzeltir
            DimentionModule.RegenDimArrows()

            ' The background vector's X, Y and Z are used as red, green and blue, with alpha fixed
            ' at 1.
            Dim bc As Vector = RibbonSetup.GlobalSettings.Window_2D_Model_Space.background
            Gl.glClearColor(bc.X, bc.Y, bc.Z, 1)

            Gl.glViewport(0, 0, RibbonSetup.MainForm.ActiveGlControl.Width, RibbonSetup.MainForm.ActiveGlControl.Height)


            ' The viewport is applied again after the GL viewport has changed to the control size.
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)

            EntityCommands.EntitiesToDraw.Clear()
            ' An empty undo history disables both buttons. Otherwise, level 0 disables Undo. Level
            ' 3 with SiraNo 2 disables Redo, while level 2 with SiraNo 2 keeps both enabled.
            If activePage.UndoRedoCollection.Count = 0 Then
                Form1.UndoRedoToolStripButton.UndoToolStripButton().Enabled = False
                Form1.UndoRedoToolStripButton.RedoToolStripButton1().Enabled = False

            Else
                Form1.UndoRedoToolStripButton.UndoToolStripButton().Enabled = True
                Form1.UndoRedoToolStripButton.RedoToolStripButton1().Enabled = True
                If RibbonSetup.MainForm.activePage.UndoRedoDuzey < 1 Then Form1.UndoRedoToolStripButton.UndoToolStripButton().Enabled = False
                If RibbonSetup.MainForm.activePage.UndoRedoDuzey > RibbonSetup.MainForm.UndoClass.SiraNo Then Form1.UndoRedoToolStripButton.RedoToolStripButton1().Enabled = False
                'aslinda Formag.activePage.UndoRedoDuzey < FormMain.UndoClass.SiraNo oldugunda aktif degil olmali
            End If
            ' Texture objects may not carry over between documents, so each installed image is
            ' uploaded again.
            For Each BCC In RibbonSetup.MainForm.InstalledImages
                ClipboardActions.UploadBitmapTexture(BCC.image, BCC.KeyNo)
            Next
            'activepage dan sonra yapilmali.
            NoSelectionClassUpdate()
            UpdateGlobalValues()

            ' Each side form is refreshed only if it exists and is visible.
            If InsertForm IsNot Nothing Then
                If InsertForm.visible Then
                    InsertForm.BlockListUpdate()
                End If
            End If

            If SembollerForm IsNot Nothing Then
                If SembollerForm.Visible Then SembollerForm.CheckSembolUpdate()
            End If


            If BlockManagerForm IsNot Nothing Then
                If BlockManagerForm.visible Then
                    BlockManagerForm.BlockListUpdate()
                End If
            End If
            FormMain.Invalidate()

            If FormMain.MapObj IsNot Nothing Then
                ' Not (a <> 4326 And a <> 0) is true only for 0 or 4326. For example, zoom 12 with
                ' epsg_code 0 copies panx, pany and zoom; any other EPSG code skips the copy.
                If zoom <> 0 Then
                    If Not (epsg_code <> 4326 And epsg_code <> 0) Then
                        FormMain.MapObj.PanX = panx
                        FormMain.MapObj.PanY = pany
                        FormMain.MapObj.zoom = zoom
                    End If
                End If

                SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                ' The global scaleFactor follows the X component of the active viewport's scale.
                scaleFactor = activePage.activeViewPort.ScaleFactor.X
                ' Tiles are reloaded only when the viewport has a map object or valid map
                ' coordinates. Hiding and then showing forces the tile layer to redraw.
                If activePage.activeViewPort.MapObjVar Or activePage.activeViewPort.mapkoordinatgecerli Then
                    If epsg_code <> 4326 And epsg_code <> 0 Then
                        ActiveMainform1.Arazi.UpdateMap(mapprovidername, False)
                        ActiveMainform1.Arazi.HideTiles()
                        ActiveMainform1.Arazi.ShowTiles()
                        ActiveMainform1.Arazi.Refresh()
                    Else
                        ' Harita reloads its map only when a map object exists, but MapObj tiles
                        ' are cycled either way.
                        If activePage.activeViewPort.MapObjVar Then ActiveMainform1.Harita.UpdateMap(mapprovidername, False)
                        FormMain.MapObj.HideTiles()
                        FormMain.MapObj.ShowTiles()

                    End If
                End If
            End If
            formag.layerupdate()
            If FormMain.TesisatObj IsNot Nothing Then
                FormMain.TesisatObj.checktesisatfromexistDB()
            End If
            If FormMain.planlamaobj IsNot Nothing Then
                ' A non-zero EPSG code builds the panel with createpaneltop_new; code 0 uses
                ' createpaneltop.
                If RibbonSetup.MainForm.epsg_code <> 0 Then
                    'utm yapilir
                    FormMain.planlamaobj.createpaneltop_new()
                Else
                    FormMain.planlamaobj.createpaneltop()
                End If

            End If
            CursorChange()
            cursorsizeupdate()
            ' The drawing is painted before savebackgroundimage runs, so the stored image reflects
            ' the refreshed view.
            RibbonSetup.MainForm.CizimListUpdate(0)

            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
            ' scaleFactor is read again in case the steps above changed the viewport scale.
            scaleFactor = activePage.activeViewPort.ScaleFactor.X
        Catch ex As Exception
            ' The full exception text goes to trace output, and the remaining steps of activation
            ' are skipped.
            System.Diagnostics.Trace.TraceError("form_activate: " & ex.ToString())
        End Try
    End Sub

#Region " blocuse"
    ''' <summary>
    ''' The count covers every page and every layer but visits only entities held directly in layer
    ''' collections. Under Option Compare Text the name match ignores case, so "Pole" and "POLE"
    ''' count together. The result is 0 when nothing matches.
    ''' </summary>
    Public Function getUsedBlockCount(BlokName As String) As Integer
        Dim BlkCount As Integer = 0
        For Each Page In ActivePages.Values
            For Each lay In Page.LayerCollection
                For Each child As IntPtr In lay.Value.CollectionEntities
                    ' Each entry is a GCHandle pointer, and FromIntPtr recovers the object it
                    ' pins. The cast fails if the target is not an Entity.
                    Dim e As Entity = CType(GCHandle.FromIntPtr(child).Target, Entity)

                    If e.Type = EntityType.BlockInsert Then
                        ' The cast is safe only because Type was checked to be BlockInsert first.
                        If CType(e, BlockInsert).blok1.Name = BlokName Then
                            BlkCount += 1
                        End If
                    End If

                Next
            Next

        Next
        Return BlkCount

    End Function


#End Region

End Class
End Namespace
