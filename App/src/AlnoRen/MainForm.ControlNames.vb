' The App's other names for the main window's own controls, and a few more controls the code uses.

Namespace AlnoRen
Partial Public Class MainForm

    ''' <summary>The main window itself, reached as MainWindow.Ribbon (its ribbon panels and tool strips).</summary>
    Friend ReadOnly Property Ribbon As MainForm
        Get
            ' Returns the form itself rather than a child control, so MainWindow.Ribbon.X and X
            ' reach the same member, and no object is created per read.
            Return Me
        End Get
    End Property
    ''' <summary>
    ''' CommandInput, CommandLineBox, CommandLineT, InputTextBox and GetInputTextBox all return the
    ''' same TextBoxKomutGirisi. Text, focus or handler changes made through one name show up under
    ''' all the others.
    ''' </summary>
    Friend ReadOnly Property CommandInput As System.Windows.Forms.TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    ''' <summary>
    ''' Another name for the command text box. The container around the command line is reached
    ''' through CommandLinePanel instead.
    ''' </summary>
    Friend ReadOnly Property CommandLineBox As System.Windows.Forms.TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    Friend ReadOnly Property CommandLinePanel As System.Windows.Forms.Panel
        Get
            ' Returns PanelCommand, the container and not the text box inside it, so resizing or
            ' hiding through this name affects the whole command line area.
            Return PanelCommand
        End Get
    End Property
    Friend ReadOnly Property CommandLineT As System.Windows.Forms.TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    ''' <summary>The docking area at the left of the drawings; the command history window opens just right of it.</summary>
    Friend ReadOnly Property DockingManager1 As WeifenLuo.WinFormsUI.Docking.DockWindow
        Get
            ' The lookup runs on every read, indexing dockPanel's DockWindows collection by
            ' DockState.DockLeft, so callers get whatever window dockPanel holds at that moment
            ' rather than a cached reference.
            Return dockPanel.DockWindows(WeifenLuo.WinFormsUI.Docking.DockState.DockLeft)
        End Get
    End Property
    ''' <summary>
    ''' Returns PanelStarting, the same panel that StartingPanel and GetStartingPanel return.
    ''' Showing or hiding through this name shows or hides the starting panel.
    ''' </summary>
    Friend ReadOnly Property FrmPropertiesWindow As System.Windows.Forms.Panel
        Get
            Return PanelStarting
        End Get
    End Property
    ''' <summary>
    ''' G, RedrawTimer and GetMonitorTimer all return timer1. Starting, stopping or changing the
    ''' interval through one of them affects every caller that uses another of these names.
    ''' </summary>
    Friend ReadOnly Property G As System.Windows.Forms.Timer
        Get
            Return timer1
        End Get
    End Property
    Friend ReadOnly Property InputTextBox As System.Windows.Forms.TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    ''' <summary>
    ''' PageTab and GetPageTab both return tabHome. The tab control that holds the pages comes from
    ''' PageTabs or Vs2010TabControl1.
    ''' </summary>
    Friend ReadOnly Property PageTab As System.Windows.Forms.TabPage
        Get
            Return tabHome
        End Get
    End Property
    Friend ReadOnly Property PageTabs As ObjLib.Controls.Vs2010TabControl
        Get
            ' PageTabs and Vs2010TabControl1 return the same MainTabControl, so selecting a page
            ' through either changes the one control.
            Return MainTabControl
        End Get
    End Property
    Friend ReadOnly Property RedrawTimer As System.Windows.Forms.Timer
        Get
            Return timer1
        End Get
    End Property
    Friend ReadOnly Property StartDrawButton As System.Windows.Forms.Button
        Get
            Return StartButtonStarDrawing
        End Get
    End Property
    Friend ReadOnly Property StartingPanel As System.Windows.Forms.Panel
        Get
            ' Second of three names for PanelStarting, alongside FrmPropertiesWindow and
            ' GetStartingPanel.
            Return PanelStarting
        End Get
    End Property
    Friend ReadOnly Property StartNewLabel As System.Windows.Forms.Label
        Get
            Return StartLabelNew
        End Get
    End Property
    Friend ReadOnly Property StartNewsLabel As System.Windows.Forms.Label
        Get
            Return StartLabelNews
        End Get
    End Property
    Friend ReadOnly Property StartOpenButton As System.Windows.Forms.Button
        Get
            Return StartButtonOpen
        End Get
    End Property
    Friend ReadOnly Property StartRecentProjectLabel As System.Windows.Forms.Label
        Get
            Return StartLabelRecentProject
        End Get
    End Property
    Friend ReadOnly Property ToolFormatLineType As System.Windows.Forms.ToolStripButton
        Get
            Return ToolFormatLType
        End Get
    End Property
    Friend ReadOnly Property ToolFormatLineWeight As System.Windows.Forms.ToolStripButton
        Get
            Return ToolFormatLWeight
        End Get
    End Property
    ''' <summary>
    ''' ToolLwtButton and GetToolLwtButton return the same ToolLWT button, so the Checked state read
    ''' through either always matches.
    ''' </summary>
    Friend ReadOnly Property ToolLwtButton As System.Windows.Forms.ToolStripButton
        Get
            Return ToolLWT
        End Get
    End Property
    Friend ReadOnly Property ToolStripCoordinatStatusLabelCurrent As System.Windows.Forms.ToolStripLabel
        Get
            ' CoordinateLabel is returned typed as ToolStripLabel, so callers reach its label
            ' members without a cast.
            Return CoordinateLabel
        End Get
    End Property
    Friend ReadOnly Property ToolStripFormatFormat As System.Windows.Forms.ToolStrip
        Get
            Return ToolStripFormat
        End Get
    End Property
    ''' <summary>
    ''' Each Insert and Format name maps to a differently named strip: FormatFormat to
    ''' ToolStripFormat, BlockDef to ToolStripBlockDefinition, DesignCenter to
    ''' ToolStripDesignCenter, Plugin to ToolStripPlugins and Reference to ToolStripInsertReferance.
    ''' </summary>
    Friend ReadOnly Property ToolStripInsertBlockDef As System.Windows.Forms.ToolStrip
        Get
            Return ToolStripBlockDefinition
        End Get
    End Property
    Friend ReadOnly Property ToolStripInsertDesignCenter As System.Windows.Forms.ToolStrip
        Get
            Return ToolStripDesignCenter
        End Get
    End Property
    Friend ReadOnly Property ToolStripInsertPlugin As System.Windows.Forms.ToolStrip
        Get
            Return ToolStripPlugins
        End Get
    End Property
    Friend ReadOnly Property ToolStripInsertReference As System.Windows.Forms.ToolStrip
        Get
            Return ToolStripInsertReferance
        End Get
    End Property
    Friend ReadOnly Property ViewBlocksButton As System.Windows.Forms.ToolStripButton
        Get
            Return ToolStripViewBlocks
        End Get
    End Property
    ''' <summary>
    ''' Although it is named ToolStripStatusLabel4, the field is typed ToolStripDropDownButton, so
    ''' callers can add DropDownItems to it through this name.
    ''' </summary>
    Friend ReadOnly Property ViewDropDown As System.Windows.Forms.ToolStripDropDownButton
        Get
            Return ToolStripStatusLabel4
        End Get
    End Property
    Friend ReadOnly Property Vs2010TabControl1 As ObjLib.Controls.Vs2010TabControl
        Get
            Return MainTabControl
        End Get
    End Property
    ''' <summary>
    ''' Unlike the properties above, these getters are called with parentheses. Each call returns
    ''' the field's current value, so callers see a replacement control if a field is reassigned.
    ''' </summary>
    Friend Function GetAnnotationTextMoreButton() As System.Windows.Forms.ToolStripDropDownButton
        Return AnnotationTextMoreButton
    End Function
    Friend Function GetContextAddVertex() As System.Windows.Forms.ContextMenuStrip
        Return ContextAddVertex
    End Function
    Friend Function GetContextMenu04() As System.Windows.Forms.ContextMenuStrip
        ' Returns the polar context strip itself. The items inside it are reached separately
        ' through the ordinal getters below.
        Return contextMenuPolar
    End Function
    Friend Function GetDrawingPanel() As Panel
        Return DrawingPanel
    End Function
    Friend Function GetFifthMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return ContexPolarMenu5
    End Function
    Friend Function GetFile4ToolStripMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return File4ToolStripMenuItem
    End Function
    Friend Function GetFile5ToolStripMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return File5ToolStripMenuItem
    End Function
    ''' <summary>
    ''' OnStoreSelectedIndexChanged reads this box's SelectedIndex and copies it into
    ''' CanvasDrawing.SelectionCount, including -1 when nothing is chosen.
    ''' </summary>
    Friend Function GetFirstComboBox() As System.Windows.Forms.ToolStripComboBox
        Return FirstComboBox
    End Function
    Friend Function GetFirstMenuItem() As System.Windows.Forms.ToolStripMenuItem
        ' The ordinal getters walk the polar items in descending order: GetFirstMenuItem gives
        ' ContexPolarMenu22, GetSecondMenuItem2 gives 18, GetThirdMenuItem 15, GetFourthMenuItem
        ' 10 and GetFifthMenuItem 5.
        Return ContexPolarMenu22
    End Function
    Friend Function GetFourthMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return ContexPolarMenu10
    End Function
    Friend Function GetHelpActivateButton() As System.Windows.Forms.ToolStripButton
        Return HelpActivateButton
    End Function
    Friend Function GetHelpTabPage() As System.Windows.Forms.TabPage
        Return HelpTabPage
    End Function
    Friend Function GetHelpToolStrip() As System.Windows.Forms.ToolStrip
        ' OnFocusDrawingClick moves focus to this strip, so replacing the strip changes where that
        ' handler sends the focus.
        Return HelpToolStrip
    End Function
    Friend Function GetHelpToolTip() As System.Windows.Forms.ToolTip
        Return ToolTip1
    End Function
    Friend Function GetInputTextBox() As System.Windows.Forms.TextBox
        Return TextBoxKomutGirisi
    End Function
    Friend Function GetInsertImageButton() As System.Windows.Forms.ToolStripButton
        Return InsertImageButton
    End Function
    Friend Function GetInsertionToolStripMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return InsertionToolStripMenuItem
    End Function
    Friend Function GetLabelRibbonResize() As System.Windows.Forms.Label
        Return LabelRibbonResize
    End Function
    Friend Function GetLanguageComboBox() As System.Windows.Forms.ComboBox
        Return ComboBoxLanguage
    End Function
    Friend Function GetMainMenuStrip() As System.Windows.Forms.MenuStrip
        Return MenuStrip2
    End Function
    Friend Function GetMenuItem37() As System.Windows.Forms.ToolStripMenuItem
        ' GetMenuItem37, 38 and 39 return contexPolarMenu90, 45 and 30 in that order. These are a
        ' separate set from the ordinal getters, and their field names start with a lower-case
        ' letter.
        Return contexPolarMenu90
    End Function
    Friend Function GetMenuItem38() As System.Windows.Forms.ToolStripMenuItem
        Return contexPolarMenu45
    End Function
    Friend Function GetMenuItem39() As System.Windows.Forms.ToolStripMenuItem
        Return contexPolarMenu30
    End Function
    Friend Function GetMonitorTimer() As System.Windows.Forms.Timer
        ' Third name for timer1, after G and RedrawTimer.
        Return timer1
    End Function
    Friend Function GetMove3DButton() As System.Windows.Forms.ToolStripButton
        ' The coordinate mode handlers check one of Move3D, Rotate3D and Scale3D and uncheck the
        ' other two through these three getters, so exactly one stays checked after each of those
        ' handlers.
        Return Move3DButton
    End Function
    Friend Function GetPageTab() As System.Windows.Forms.TabPage
        Return tabHome
    End Function
    Friend Function GetPolarButton() As System.Windows.Forms.ToolStripButton
        ' OnImportFilesClick sets this button's Enabled to False after the import dialog, whether
        ' the dialog was confirmed or cancelled.
        Return PolarButton
    End Function
    Friend Function GetRecentFilesListBox() As System.Windows.Forms.ListBox
        Return ListBoxFileRecent
    End Function
    Friend Function GetRotate3DButton() As System.Windows.Forms.ToolStripButton
        Return Rotate3DButton
    End Function
    Friend Function GetScale3DButton() As System.Windows.Forms.ToolStripButton
        Return Scale3DButton
    End Function
    Friend Function GetSecondComboBox() As System.Windows.Forms.ToolStripComboBox
        Return SecondComboBox
    End Function
    Friend Function GetSecondMenuItem() As System.Windows.Forms.ToolStripMenuItem
        ' Returns TanTanTanToolStripMenuItem, not a polar item. The polar item in the ordinal
        ' sequence is GetSecondMenuItem2.
        Return TanTanTanToolStripMenuItem
    End Function
    Friend Function GetSecondMenuItem2() As System.Windows.Forms.ToolStripMenuItem
        Return ContexPolarMenu18
    End Function
    Friend Function GetStartingPanel() As System.Windows.Forms.Panel
        Return PanelStarting
    End Function
    Friend Function GetTabFormat() As System.Windows.Forms.TabPage
        Return TabFormat
    End Function
    Friend Function GetTabOutput() As System.Windows.Forms.TabPage
        Return TabOutput
    End Function
    Friend Function GetTabView() As System.Windows.Forms.TabPage
        Return TabView
    End Function
    Friend Function GetTangentToolStripMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return TangentToolStripMenuItem
    End Function
    Friend Function GetTanTanRadiusMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return TanTanRadiusMenuItem
    End Function
    Friend Function GetThirdMenuItem() As System.Windows.Forms.ToolStripMenuItem
        Return ContexPolarMenu15
    End Function
    Friend Function GetToolAnnotationText() As System.Windows.Forms.ToolStripButton
        Return ToolAnnotationText
    End Function
    Friend Function GetToolDrawArc() As System.Windows.Forms.ToolStripButton
        ' The arc tools split into the ToolDrawArc button, the ToolDrawArcMore drop-down and the
        ' individual arc variants, which are typed ToolStripMenuItem rather than buttons.
        Return ToolDrawArc
    End Function
    Friend Function GetToolDrawArc3P() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArc3P
    End Function
    Friend Function GetToolDrawArcCSA() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcCSA
    End Function
    Friend Function GetToolDrawArcCSE() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcCSE
    End Function
    Friend Function GetToolDrawArcCSL() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcCSL
    End Function
    Friend Function GetToolDrawArcMore() As System.Windows.Forms.ToolStripDropDownButton
        Return ToolDrawArcMore
    End Function
    Friend Function GetToolDrawArcSCA() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSCA
    End Function
    Friend Function GetToolDrawArcSCE() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSCE
    End Function
    Friend Function GetToolDrawArcSCL() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSCL
    End Function
    Friend Function GetToolDrawArcSEA() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSEA
    End Function
    Friend Function GetToolDrawArcSED() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSED
    End Function
    Friend Function GetToolDrawArcSER() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawArcSER
    End Function
    Friend Function GetToolDrawCircle() As System.Windows.Forms.ToolStripButton
        ' The circle tools follow the same layout as the arcs: a main ToolDrawCircle button, a
        ' ToolDrawCircleMore drop-down and menu items for each circle variant.
        Return ToolDrawCircle
    End Function
    Friend Function GetToolDrawCircle2P() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawCircle2P
    End Function
    Friend Function GetToolDrawCircle3P() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawCircle3P
    End Function
    Friend Function GetToolDrawCircleCD() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawCircleCD
    End Function
    Friend Function GetToolDrawCircleCR() As System.Windows.Forms.ToolStripMenuItem
        Return ToolDrawCircleCR
    End Function
    Friend Function GetToolDrawCircleMore() As System.Windows.Forms.ToolStripDropDownButton
        Return ToolDrawCircleMore
    End Function
    Friend Function GetToolLwtButton() As System.Windows.Forms.ToolStripButton
        ' Returns the same ToolLWT as the ToolLwtButton property.
        Return ToolLWT
    End Function
    Friend Function GetToolOSNAP() As System.Windows.Forms.ToolStripButton
        Return ToolOSNAP
    End Function
    Friend Function GetToolStripAnnotation() As System.Windows.Forms.ToolStrip
        Return ToolStripAnnotation
    End Function
    Friend Function GetToolStripButtonDesignCenter() As System.Windows.Forms.ToolStripButton
        ' Returns a single button, whereas the ToolStripInsertDesignCenter property returns the
        ' whole ToolStripDesignCenter strip.
        Return ToolStripButtonDesignCenter
    End Function
    Friend Function GetToolStripClipboard() As System.Windows.Forms.ToolStrip
        Return ToolStripClipboard
    End Function
    Friend Function GetToolStripDrawing() As System.Windows.Forms.ToolStrip
        Return ToolStripDrawing
    End Function
    Friend Function GetToolStripInsert() As System.Windows.Forms.ToolStrip
        Return ToolStripInsert
    End Function
    Friend Function GetToolStripInsertBlockEditor() As System.Windows.Forms.ToolStripButton
        Return ToolStripInsertBlockEditor
    End Function
    Friend Function GetToolStripInsertCreateBlock() As System.Windows.Forms.ToolStripButton
        Return ToolStripInsertCreateBlock
    End Function
    Friend Function GetToolStripInsertDefineAttributes() As System.Windows.Forms.ToolStripButton
        Return ToolStripInsertDefineAttributes
    End Function
    Friend Function GetToolStripInsertEditAttribute() As System.Windows.Forms.ToolStripButton
        Return ToolStripInsertEditAttribute
    End Function
    Friend Function GetToolStripInsertInsert() As System.Windows.Forms.ToolStripButton
        Return ToolStripInsertInsert
    End Function
    Friend Function GetToolStripLayer() As System.Windows.Forms.ToolStrip
        Return ToolStripLayer
    End Function
    Friend Function GetToolStripModify() As System.Windows.Forms.ToolStrip
        Return ToolStripModify
    End Function
    Friend Function GetToolStripProperties() As System.Windows.Forms.ToolStrip
        Return ToolStripProperties
    End Function
    Friend Function GetViewportPerspectiveButton() As System.Windows.Forms.ToolStripButton
        ' OnToggleViewClick and OnSwapViewClick read this button and GetViewportTopButton, and
        ' always set one to checked and the other to unchecked alongside the active viewport's
        ' View.
        Return ToolStripViewportPers
    End Function
    Friend Function GetViewportTopButton() As System.Windows.Forms.ToolStripButton
        Return ToolStripViewportTop
    End Function

    ' Controls that the code uses, placed by InitializeComponent.
    Friend WithEvents DrawingPanel As New Panel
    ''' <summary>
    ''' As New creates each control while the form instance is built, before the constructor body
    ''' runs, so these fields hold objects when InitializeComponent and the handlers first read
    ''' them.
    ''' </summary>
    Friend WithEvents OutputBox As New RichTextBox
    Friend WithEvents MenuItem13 As New ToolStripMenuItem
    Friend WithEvents MenuItem14 As New ToolStripMenuItem
    Friend WithEvents MenuItem15 As New ToolStripMenuItem
    Friend WithEvents MenuItem16 As New ToolStripMenuItem
    Friend WithEvents MenuItem17 As New ToolStripMenuItem
    Friend WithEvents MenuItem18 As New ToolStripMenuItem
    Friend WithEvents MenuItem19 As New ToolStripMenuItem
    Friend WithEvents MenuItem20 As New ToolStripMenuItem
    Friend WithEvents MenuItem21 As New ToolStripMenuItem
    Friend WithEvents MenuItem22 As New ToolStripMenuItem
    Friend WithEvents MenuItem23 As New ToolStripMenuItem
    Friend WithEvents MenuItem24 As New ToolStripMenuItem
    Friend WithEvents MenuItem25 As New ToolStripMenuItem
    Friend WithEvents MenuItem26 As New ToolStripMenuItem
    Friend WithEvents MenuItem27 As New ToolStripMenuItem
    Friend WithEvents MenuItem28 As New ToolStripMenuItem
    Friend WithEvents MenuItem29 As New ToolStripMenuItem
    Friend WithEvents MenuItem30 As New ToolStripMenuItem
    Friend WithEvents MenuItem31 As New ToolStripMenuItem
    Friend WithEvents MenuItem32 As New ToolStripMenuItem
    Friend WithEvents MenuItem36 As New ToolStripMenuItem
    ''' <summary>
    ''' Handles clauses follow the object a WithEvents field holds. Assigning a new item detaches
    ''' the handlers from the old one and attaches them to the new one.
    ''' </summary>
    Friend WithEvents SixthMenuItem As New ToolStripMenuItem
    Friend WithEvents SeventhMenuItem As New ToolStripMenuItem
    Friend WithEvents EighthMenuItem As New ToolStripMenuItem
    Friend WithEvents NinthMenuItem As New ToolStripMenuItem
    Friend WithEvents TenthMenuItem As New ToolStripMenuItem
    Friend WithEvents EleventhMenuItem As New ToolStripMenuItem
    Friend WithEvents TwelfthMenuItem As New ToolStripMenuItem
    Friend WithEvents ThirteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents FourteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents FifteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents SixteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents SeventeenthMenuItem As New ToolStripMenuItem
    Friend WithEvents EighteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents NineteenthMenuItem As New ToolStripMenuItem
    Friend WithEvents TwentiethMenuItem As New ToolStripMenuItem
    Friend WithEvents TwentyFirstMenuItem As New ToolStripMenuItem
    Friend WithEvents TwentySecondMenuItem As New ToolStripMenuItem
    Friend WithEvents FileMenuItem As New ToolStripMenuItem
    Friend WithEvents EditMenuItem As New ToolStripMenuItem
    Friend WithEvents LayerDropDown As New ToolStripMenuItem
    Friend WithEvents Cartesion1ToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents PolarToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents CylindricalToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents SphericalToolStripMenuItem As New ToolStripMenuItem
    Friend WithEvents PrintButton As New ToolStripButton
    Friend WithEvents ZoomInButton As New ToolStripButton
    Friend WithEvents ZoomOutButton As New ToolStripButton
    Friend WithEvents PanButton As New ToolStripButton
    Friend WithEvents RibbonGridButton As New ToolStripButton
    Friend WithEvents RibbonSnapButton As New ToolStripButton
    Friend WithEvents gcAlan As New ToolStripButton
    ''' <summary>
    ''' As a Windows Forms timer, its Tick event runs on the UI thread. It stays disabled, with the
    ''' default 100 ms interval, until code enables it.
    ''' </summary>
    Friend WithEvents STOPWATCH As New System.Windows.Forms.Timer

    ''' <summary>The layer list popup's control that closes the colour picker popup when it loses focus.</summary>
    Private ReadOnly Property custoncolorpanel1 As ObjLib.CustomPanelControl
        Get
            ' A new wrapper around custoncolorform is built on every read, so state or handlers
            ' set on one returned instance are not present on the next read.
            Return New ObjLib.CustomPanelControl(custoncolorform)
        End Get
    End Property

    ''' <summary>The hatch pattern previews (HatcPreview adds one per pattern name; the hatch tab lists them) and the picture hatches, reached late-bound from ObjLib.</summary>
    Public ReadOnly Property Hatchos As System.Windows.Forms.ImageList
        Get
            ' Hatchos and Har00001 both return ImageList1. An image added through one appears in
            ' the other at the same index.
            Return ImageList1
        End Get
    End Property
    Public ReadOnly Property Har00001 As System.Windows.Forms.ImageList
        Get
            Return ImageList1
        End Get
    End Property
    Public ReadOnly Property Har00002 As System.Windows.Forms.ImageList
        Get
            ' Har00002 returns imageList2, a separate list whose indexes start at 0 independently
            ' of ImageList1.
            Return imageList2
        End Get
    End Property

End Class
End Namespace
