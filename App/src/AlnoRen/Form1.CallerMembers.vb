' Members of the drawing document that its own code, the App's commands, ObjLib, DxfLib and the plug-ins use.
Imports ObjLib
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class Form1

    ' Initial values of the fields declared in Form1.vb.
    Private Shared ReadOnly Property Form1_EnhprojeDosyaYolu As String
        Get
            Return StringTable.BlankString
        End Get
    End Property
    Private Shared ReadOnly Property form1_TextDegerGirisi As String
        Get
            Return StringTable.GetString733
        End Get
    End Property
    Private Shared ReadOnly Property Form1_selectedBlockName As String
        Get
            Return StringTable.BlankString
        End Get
    End Property
    Private Const Form1_Default_HatchPattern As String = "ANSI31"
    ''' <summary>The first page's name, as LayerDrawing.CreateNewPage builds it.</summary>
    Private Shared ReadOnly Property Form1_ActiveTab As String
        Get
            Return GeometryHelpers.GetStr(StringTable.CachedString1444()) & StringTable.GetString1079()
        End Get
    End Property
    Private Shared ReadOnly Property Form1_CurrentTextStyle As String
        Get
            Return StringTable.DefaultTextStyleName
        End Get
    End Property
    ''' <summary>The layer made active when a page has none.</summary>
    Private Shared ReadOnly Property kmtaralik As String
        Get
            Return StringTable.DefaultLayerName
        End Get
    End Property
    ''' <summary>The text of the add-page placeholder tab.</summary>
    Private Shared ReadOnly Property StartMenu As String
        Get
            Return StringTable.CachedString661
        End Get
    End Property
    ''' <summary>The command level a caller passes to KomutProseseGonderDiger for the arc step of mode 1506.</summary>
    Private Const PoygonArc As String = "PolygonArc"

    ''' <summary>Reset on every activation.</summary>
    Public LastUniqID As Integer
    ''' <summary>Page and layer counters that LayerDrawing.CreateNewPage reads and raises.</summary>
    Public SF_Count As Integer
    Public LG_Layercount As Integer
    ''' <summary>Number of line types after LayerDrawing.CreateDefaultLineTypes.</summary>
    Public typeslayer As Integer

    ''' <summary>The pages by name (the same dictionary as ActivePages).</summary>
    Public ReadOnly Property SayfaCollection As Dictionary(Of String, SayfaStructure)
        Get
            Return ActivePages
        End Get
    End Property
    ''' <summary>The pages in order.</summary>
    Public ReadOnly Property Pages As List(Of SayfaStructure)
        Get
            Return ActivePages.Values.ToList()
        End Get
    End Property

    ''' <summary>Shows a page already in ActivePages as a tab before the add-page placeholder (or its tab, when the
    ''' document already has one by that name, as the designer's first layout) and makes it active.</summary>
    Public Sub addPage(ByVal page As SayfaStructure)
        Dim placeholder As Integer = -1, existing As Integer = -1
        For i As Integer = 0 To PageTabs.TabPages.Count - 1
            If PageTabs.TabPages(i).Text = StringTable.CachedString661() Then placeholder = i
            If PageTabs.TabPages(i).Text = page.SayfaAdi Then existing = i
        Next
        If existing >= 0 Then
            ActiveTab = page.SayfaAdi : activePage = page : PageTabs.SelectedIndex = existing
            Exit Sub
        ElseIf placeholder >= 0 Then
            PageTabs.TabPages(placeholder).Text = page.SayfaAdi
        Else
            PageTabs.TabPages.Add(page.SayfaAdi, page.SayfaAdi)
        End If
        PageTabs.TabPages.Add(StringTable.CachedString661(), StringTable.CachedString661())
        ActiveTab = page.SayfaAdi
        activePage = page
        PageTabs.SelectedIndex = PageTabs.TabPages.Count - 2
    End Sub

    ''' <summary>Appends a point to the points of the running command. In a polyline's arc mode (Flag_Polyline 20) the
    ''' segment to pt is the arc the preview draws, leaving the last vertex along the incoming direction: the last
    ''' vertex takes its bulge (tan of a quarter of the included angle, positive counter-clockwise).</summary>
    Public Sub CadPolyPtEkle(ByVal pt As Vector)
        Dim q As Integer = CadPolylinePoints.Count
        If Flag_Polyline = 20 AndAlso q > 1 Then
            Dim s1 As Vector = CadPolylinePoints(q - 1).Location - If(CadPolylinePoints(q - 2).Bulge = 0, CadPolylinePoints(q - 2).Location, PolyLineSonSegment)
            Dim c As Vector = pt - CadPolylinePoints(q - 1).Location
            CadPolylinePoints(q - 1).Bulge = Math.Tan(Math.Atan2(s1.X * c.Y - s1.Y * c.X, s1.X * c.X + s1.Y * c.Y) / 2)
        End If
        ReDim Preserve CadPolylinePoints(q)
        CadPolylinePoints(q).Location = pt
    End Sub

    ''' <summary>Adds a point entity at pt with the active layer's style (the point command's plain case).</summary>
    Public Sub etiket_ekle_point(ByVal pt As Vector)
        Dim layer As Layers = Nothing
        Dim clr As New AciColor
        Dim lt As CizgiTipi = Nothing
        Dim lw As ObjLib.LineWeight = ObjLib.LineWeight.ByLayer
        DrawingCommands.ReadActiveLayerStyle(layer, clr, lt, lw)
        Dim p As New PointEnt(pt, 0, GeometryHelpers.GetGlID, layer, clr, lw)
        p.BBoxupdate()
        p.regen()
        DrawingCommands.AddEntity(p)
    End Sub

    ''' <summary>Texts of the status bar coordinate readout and the command word KomutaGonder ignores.</summary>
    Private Shared Function TextAt(ByVal index As Integer) As String
        Select Case index
            Case 6940 : Return "0.0000"
            Case 1516 : Return "<"
            Case 1488, 4831 : Return ", "
            Case 5594 : Return "_TxtStyle"
            Case Else : Return StringTable.BlankString
        End Select
    End Function

    ' The test items of ContexMenu_Line do nothing.
    Private Sub aif_test(sender As Object, e As EventArgs)
    End Sub
    Private Sub aif_test2(sender As Object, e As EventArgs)
    End Sub

    ' The text box laid over a sheet tab while it is renamed (OnTabDoubleClick).
    Private Sub tabtextControlKeyDown1(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' The tab being renamed is the one the double click selected.
            EditedTabIndex = PageTabs.SelectedIndex
            TabPageNameChange()
            ClearEditedTabIndex()
        ElseIf e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            ClearEditedTabIndex()
        End If
    End Sub
    Private Sub ClearEditedTabIndex()
        EditedTabIndex = -1
        Dim box As TextBox = TabTextControl
        TabTextControl = Nothing
        If box IsNot Nothing Then
            Me.Controls.Remove(box)
            box.Dispose()
        End If
    End Sub
    Private Sub AdjustTabTextWidth()
        If TabTextControl Is Nothing Then Exit Sub
        Dim need As Integer = TextRenderer.MeasureText(TabTextControl.Text, TabTextControl.Font).Width + 10
        If need > TabTextControl.Width Then TabTextControl.Width = need
    End Sub

    ' ---- The names ObjLib, DxfLib and the plug-ins reach the document by, late-bound (Class1.ActiveDoc1, DialogClass.ActiveDoc1, pdfclass.Document1) ----

    ''' <summary>The drawing's file path.</summary>
    Public Property FileName As String
        Get
            Return ProjeAdi
        End Get
        Set(ByVal value As String)
            ProjeAdi = value
        End Set
    End Property
    ''' <summary>The drawing has unsaved changes.</summary>
    Public Property Change As Boolean
        Get
            Return DegisiklikVar
        End Get
        Set(ByVal value As Boolean)
            DegisiklikVar = value
        End Set
    End Property
    ''' <summary>A project file (.enp) that Save clears before writing; empty when none.</summary>
    Public ClosedWithoutAsking As String = StringTable.BlankString
    ''' <summary>The product entries DrawingCommands.ApplyObjectSettings stores.</summary>
    Public Satis As Object

    ''' <summary>The line types, by number or by name.</summary>
    Public Function LineType() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function
    Public Function LineTypes() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function
    Public Function Cizgiler() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function
    Public Function GetLineTypeWithId() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function

    ''' <summary>The active page: its layers and its current layer, colour, line type and weight.</summary>
    Public Function Layers() As SayfaStructure
        Return activePage
    End Function
    Public Function Layers1() As SayfaStructure
        Return activePage
    End Function
    Public Function ModelSpace() As SayfaStructure
        Return activePage
    End Function
    Public Function ActiveView() As SayfaStructure
        Return activePage
    End Function
    ''' <summary>The document keeps its own layers (LayerManager.Layers).</summary>
    Public Function LayerManager() As Form1
        Return Me
    End Function

    ''' <summary>The dimension styles (DimentionStyles) with the lookups the dimension entities call.</summary>
    Public Function DimensionStyles() As NamedTable(Of DimensionStyle)
        Return New NamedTable(Of DimensionStyle)(DimentionStyles)
    End Function
    Public Function DimStyles() As NamedTable(Of DimensionStyle)
        Return New NamedTable(Of DimensionStyle)(DimentionStyles)
    End Function
    Public Function DimensionStyleTable() As NamedTable(Of DimensionStyle)
        Return New NamedTable(Of DimensionStyle)(DimentionStyles)
    End Function
    ''' <summary>The text styles as a keyed collection (DXF reader).</summary>
    Public Function CollectionTextStyles() As NamedTable(Of TextStylesInfo)
        Return New NamedTable(Of TextStylesInfo)(TextStyles)
    End Function
    ''' <summary>The last id given to a dimension style (ID, the counter the DXF reader also raises).</summary>
    Public Property NumberOfDimStyles As Integer
        Get
            Return ID
        End Get
        Set(ByVal value As Integer)
            ID = value
        End Set
    End Property

    ''' <summary>The block definitions by name.</summary>
    Public Function BlockTable() As Collection
        Return BlokCollection
    End Function
    Public Function Blocks() As Collection
        Return BlokCollection
    End Function
    Public Function GetBlock() As Collection
        Return BlokCollection
    End Function
    ''' <summary>The attribute definitions by name.</summary>
    Public Function Attributes() As CollectionTable
        Return New CollectionTable(AttributeCollection)
    End Function
    Public Function GetAttribute() As Collection
        Return AttributeCollection
    End Function
    Public Function GetAtt() As Collection
        Return AttributeCollection
    End Function
    ''' <summary>The multiline styles by name.</summary>
    Public Function MultilineStyles() As Collection
        Return multilineCollection
    End Function
    ''' <summary>Counter of layer GL ids.</summary>
    Public Property GlIDCounter As Integer
        Get
            Return LG_Layercount
        End Get
        Set(ByVal value As Integer)
            LG_Layercount = value
        End Set
    End Property

    ''' <summary>The current text style's name.</summary>
    Public Property ActiveTextStyleName As String
        Get
            Return CurrentTextStyle
        End Get
        Set(ByVal value As String)
            CurrentTextStyle = value
        End Set
    End Property
    ''' <summary>A text style by number (1 is the first) or by name.</summary>
    Public Function GetTextStyle(ByVal key As Object) As TextStylesInfo
        If TypeOf key Is String Then Return TextStyles(CStr(key))
        Return TextStyles.Values.ElementAt(CInt(key) - 1)
    End Function
    ''' <summary>The selected entities go to the layer (the properties panel's layer list).</summary>
    Public Sub MoveSelectedToLayer(ByVal layer As Layers)
        LayerDrawing.MoveSelectedToLayer(layer)
    End Sub
    ''' <summary>Text typed on the command line; a trailing Enter (Chr(13)) ends it.</summary>
    Public Sub SendCommandSzkc(ByVal text As String)
        KomutaGonder(text.TrimEnd(ChrW(13)))
    End Sub

    ''' <summary>The current line type scale new entities take.</summary>
    Public Function CizgiOlcegi() As Double
        Return activePage.ActiveLineTypeScale
    End Function
    ''' <summary>A point just inside the end of the last polyline arc: the direction the next segment continues from.</summary>
    Public Property Entitydic As Vector
        Get
            Return PolyLineSonSegment
        End Get
        Set(ByVal value As Vector)
            PolyLineSonSegment = value
        End Set
    End Property
    ''' <summary>How points are drawn (a PointType; kept under the setting PDMODE) and their size (PDSIZE).</summary>
    Public Property PointDisplayMode As Integer
        Get
            Return PointStyle
        End Get
        Set(ByVal value As Integer)
            PointStyle = value
        End Set
    End Property
    Public Property ModelUnitScale As Double
        Get
            Return PointSize
        End Get
        Set(ByVal value As Double)
            PointSize = value
        End Set
    End Property
    ''' <summary>Object or face selection (Ribbon3Dtool).</summary>
    Public Property Selecttype As secimTip
        Get
            Return SELECTION_MODE
        End Get
        Set(ByVal value As secimTip)
            SELECTION_MODE = value
        End Set
    End Property
    ''' <summary>How solids are drawn; ObjeYeni switches it while it draws a textured mesh.</summary>
    Public RenderMode As RenderModes
    ''' <summary>Number of solids created.</summary>
    Public EntityCount As Integer
    ''' <summary>A solid read from an OBJ file is drawn with phong fill.</summary>
    Public Fillphong As Boolean
    ''' <summary>New solids get no display list of their own (ID 0) while this is set.</summary>
    Public bitbmp As Boolean
    ''' <summary>Image borders also draw their corners as points.</summary>
    Public fillarea As Boolean
    ''' <summary>The drawing window the PDF export culls entities against.</summary>
    Public Extents1 As RectangleF
    ''' <summary>No external-reference layout is active in this document (the physics dialog then uses the page's layers).</summary>
    Public ActiveLayoutXref As Object
    ''' <summary>The solids (ObjeYeni) of the active page.</summary>
    Public Function ObjDoc11() As List(Of ObjeYeni)
        Return activePage.objects.OfType(Of ObjeYeni).ToList()
    End Function

    ''' <summary>Printing forces every colour to black (printPage's forceBlack).</summary>
    Public Function MonochromePrint() As Boolean
        Return MyforceBlack
    End Function
    Public Function BlackWhite() As Boolean
        Return MyforceBlack
    End Function
    Public Function PaperSpace() As Boolean
        Return MyforceBlack
    End Function
    Public Function workdraft() As Boolean
        Return MyforceBlack
    End Function
    Public Function aBw() As Boolean
        Return MyforceBlack
    End Function
    Public Function getwhiteasblack() As Boolean
        Return MyforceBlack
    End Function
    Public Function AllBlack() As Boolean
        Return MyforceBlack
    End Function
    ''' <summary>Line weights are shown (the LWT toggle).</summary>
    Public Function LineweightOnOff() As Boolean
        Return ShowLineWeight
    End Function
    Public Function UseLWeightt() As Boolean
        Return ShowLineWeight
    End Function
    ''' <summary>The offset the native writer adds to the coordinates of entities outside blocks.</summary>
    Public Function AAL() As Vector
        Return kaydirvec
    End Function
    Public Function MyMatrix() As Vector
        Return kaydirvec
    End Function

    ''' <summary>The hatch panel's pattern, angle and scale are the document's current ones; Os is an image hatch.</summary>
    Public Property [On] As String
        Get
            Return Default_HatchPattern
        End Get
        Set(ByVal value As String)
            Default_HatchPattern = value
        End Set
    End Property
    Public Property Op As Double
        Get
            Return Default_HatchAngle
        End Get
        Set(ByVal value As Double)
            Default_HatchAngle = value
        End Set
    End Property
    Public Property UW As Double
        Get
            Return Default_HatchScale
        End Get
        Set(ByVal value As Double)
            Default_HatchScale = value
        End Set
    End Property
    Public Property Os As Boolean
        Get
            Return HatchImage
        End Get
        Set(ByVal value As Boolean)
            HatchImage = value
        End Set
    End Property
    ''' <summary>Closing the hatch panel ends the hatch command (EX = 0).</summary>
    Public Property EX As Integer
        Get
            Return DrawingMode
        End Get
        Set(ByVal value As Integer)
            DrawingMode = value
        End Set
    End Property
    ''' <summary>The hatch panel's buttons: Ok picks the area, Or applies the panel to the selected hatch, Pt creates the hatch.</summary>
    Public Sub El(ByVal code As String)
        Select Case code
            Case "Ok" : KomutaGonder(StringTable.GetString205)
            Case "Or" : KomutaGonder(StringTable.GetString211)
            Case "Pt" : KomutaGonder(StringTable.GetString210)
        End Select
    End Sub
    ''' <summary>The steps that show the draft hatch again after its pattern, angle or scale changed.</summary>
    Public Sub AF()
        HatchTaslakList()
    End Sub
    Public Sub Dp(ByVal PanVar As Integer)
        CizimListUpdate(PanVar)
    End Sub
    Public Sub EE()
        glControlPaint()
    End Sub
    Public Sub CO()
        savebackgroundimage()
    End Sub
    ''' <summary>Repaints the view.</summary>
    Public Sub render()
        glControlPaint()
    End Sub
    ''' <summary>Rebuilds the drawing lists and repaints after a native file was read.</summary>
    Public Sub DrawArea()
        CizimListUpdate(0)
        glControlPaint()
    End Sub
    ''' <summary>Sets up the page's view (NewDocAfterOpen).</summary>
    Public Sub SetTransform(ByVal page As SayfaStructure)
        createViewPort(page)
    End Sub
    ' The DXF reader and writer (002 DxfMain, DxfSave2007) reach the document by these names.
    Public Function Ltypes() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function
    Public Function cmbLineType() As CollectionTable
        Return New CollectionTable(LineTypesCollection)
    End Function
    Public Function linetypeTablesi() As Collection
        Return LineTypesCollection
    End Function
    ''' <summary>Id of the line type the reader makes current.</summary>
    Public CurrentLtypeId As Integer
    ''' <summary>A line type, else a layer of the active page, by name; Nothing when there is none (DXF reader).</summary>
    Public Function GetByName(ByVal name As String) As Object
        If LineTypesCollection.Contains(name) Then Return LineTypesCollection(name)
        If activePage.LayerCollection.ContainsKey(name) Then Return activePage.LayerCollection(name)
        Return Nothing
    End Function
    ''' <summary>Adds a line type or a layer read from a file (DXF reader).</summary>
    Public Sub Add(ByVal item As Object, ByVal name As String)
        If TypeOf item Is Layers Then
            activePage.LayerCollection.Add(name, CType(item, Layers))
        Else
            LineTypesCollection.Add(item, name)
        End If
    End Sub
    ''' <summary>Closes the other drawing windows that are still untitled (ProjeAdi = name) and unchanged: the file read takes their place.</summary>
    Public Sub CloseUntitledProject(ByVal name As String)
        For Each d As Form1 In My.Forms.MainForm.MdiChildren.OfType(Of Form1)().Where(Function(f) f IsNot Me AndAlso f.ProjeAdi = name AndAlso Not f.DegisiklikVar).ToList()
            d.Close()
        Next
        ' A closed window's GL context, when current, leaves none: the reader's display lists (glGenLists) are this drawing's.
        ActiveGlControl.MakeCurrent()
    End Sub
    Public Function cmbBlock() As CollectionTable
        Return New CollectionTable(BlokCollection)
    End Function
    Public Function cmbAttribute() As Collection
        Return AttributeCollection
    End Function
    Public Function mDxflib() As CollectionTable
        Return New CollectionTable(AttributeCollection)
    End Function
    ''' <summary>The document's tables (Tables.cmbLayer: the layers of the active page by name).</summary>
    Public Function Tables() As Form1
        Return Me
    End Function
    Public Function cmbLayer() As NamedTable(Of Layers)
        Return New NamedTable(Of Layers)(activePage.LayerCollection)
    End Function
    Public Function [get]() As SayfaStructure
        Return activePage
    End Function
    Public Function GWBDIMSTYLETablosunuGetir() As NamedTable(Of DimensionStyle)
        Return New NamedTable(Of DimensionStyle)(DimentionStyles)
    End Function
    Public Function fontParentlari() As IEnumerable(Of TextStylesInfo)
        Return TextStyles.Values
    End Function
    Public Property MLineStyles As Collection
        Get
            Return multilineCollection
        End Get
        Set(ByVal value As Collection)
            multilineCollection = value
        End Set
    End Property
    ''' <summary>The header variables read from a DXF file.</summary>
    Public Property DetectedHeader As MyHeaderVariables
        Get
            Return DrawingVariable
        End Get
        Set(ByVal value As MyHeaderVariables)
            DrawingVariable = value
        End Set
    End Property
    ''' <summary>Grouped entities are picked as a group (ApplyDrawingDefaults turns it off).</summary>
    Public AutoGroups As Boolean
    Public Property Drawing_Properties As DrawingProperties
        Get
            Return DrawingProperties
        End Get
        Set(ByVal value As DrawingProperties)
            DrawingProperties = value
        End Set
    End Property
    Public Property ProjectProperties As DrawingProperties
        Get
            Return DrawingProperties
        End Get
        Set(ByVal value As DrawingProperties)
            DrawingProperties = value
        End Set
    End Property
    ''' <summary>The offset the DXF writer adds to coordinates (the same shift as the native writer's).</summary>
    Public Function getEcsPos() As Vector
        Return kaydirvec
    End Function
    Public Function OffsetUCS() As Vector
        Return kaydirvec
    End Function

    ' The planning file import (MainForm.OnOpenFilesClick) reaches these.
    Public Sub DocumentToScreen(ByVal rebuild As Boolean)
        glControlPaint()
    End Sub
    Public Sub DocumentReload()
        CizimListUpdate(0)
    End Sub
    Public Sub ZoomExtends()
        ZoomHelper.ZoomToLayer(StringTable.GetAllLayersKey())
    End Sub
    ''' <summary>The layers by name that NewDocAfterOpen starts empty.</summary>
    Public cmdOBJ As Dictionary(Of String, Layers)
    Public Function Commands() As Form1
        Return Me
    End Function

End Class
End Namespace
