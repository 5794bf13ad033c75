' The App's other names for the main window's own controls, and the few controls the code uses that no declaration holds.

Namespace AlnoRen
Partial Public Class MainForm

    ''' <summary>The main window itself, reached as MainWindow.Ribbon (its ribbon panels and tool strips) and MyAccessors.MainWindow.GetInstance()/Instance()/B().</summary>
    Friend ReadOnly Property Ribbon As MainForm
        Get
            Return Me
        End Get
    End Property
    Friend Function GetInstance() As MainForm
        Return Me
    End Function
    Friend Function Instance() As MainForm
        Return Me
    End Function
    Friend Function B() As MainForm
        Return Me
    End Function
    Friend ReadOnly Property CommandInput As TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    Friend ReadOnly Property CommandLineBox As TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    Friend ReadOnly Property CommandLinePanel As Panel
        Get
            Return PanelCommand
        End Get
    End Property
    Friend ReadOnly Property CommandLineT As TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    Friend ReadOnly Property DockingManager1 As DockPanel
        Get
            Return dockPanel
        End Get
    End Property
    Friend ReadOnly Property FrmPropertiesWindow As Panel
        Get
            Return PanelStarting
        End Get
    End Property
    Friend ReadOnly Property InputTextBox As TextBox
        Get
            Return TextBoxKomutGirisi
        End Get
    End Property
    Friend ReadOnly Property PageTab As TabPage
        Get
            Return tabHome
        End Get
    End Property
    Friend ReadOnly Property PageTabs As Vs2010TabControl
        Get
            Return MainTabControl
        End Get
    End Property
    Friend ReadOnly Property StartDrawButton As Button
        Get
            Return StartButtonStarDrawing
        End Get
    End Property
    Friend ReadOnly Property StartingPanel As Panel
        Get
            Return PanelStarting
        End Get
    End Property
    Friend ReadOnly Property StartNewLabel As Label
        Get
            Return StartLabelNew
        End Get
    End Property
    Friend ReadOnly Property StartNewsLabel As Label
        Get
            Return StartLabelNews
        End Get
    End Property
    Friend ReadOnly Property StartOpenButton As Button
        Get
            Return StartButtonOpen
        End Get
    End Property
    Friend ReadOnly Property StartRecentProjectLabel As Label
        Get
            Return StartLabelRecentProject
        End Get
    End Property
    Friend ReadOnly Property ToolFormatLineType As ToolStripButton
        Get
            Return ToolFormatLType
        End Get
    End Property
    Friend ReadOnly Property ToolFormatLineWeight As ToolStripButton
        Get
            Return ToolFormatLWeight
        End Get
    End Property
    Friend ReadOnly Property ToolLwtButton As ToolStripButton
        Get
            Return ToolLWT
        End Get
    End Property
    Friend ReadOnly Property ToolStripCoordinatStatusLabelCurrent As ToolStripLabel
        Get
            Return CoordinateLabel
        End Get
    End Property
    Friend ReadOnly Property ViewBlocksButton As ToolStripButton
        Get
            Return ToolStripViewBlocks
        End Get
    End Property
    Friend ReadOnly Property ViewDropDown As ToolStripDropDownButton
        Get
            Return ToolStripStatusLabel4
        End Get
    End Property
    Friend ReadOnly Property Vs2010TabControl1 As Vs2010TabControl
        Get
            Return MainTabControl
        End Get
    End Property
    Friend Function get_DynButton() As ToolStripButton
        Return DynButton
    End Function
    Friend Function get_GridButton() As ToolStripButton
        Return GridButton
    End Function
    Friend Function get_MainFileContextMenu() As ContextMenuStrip
        Return MainFileContextMenu
    End Function
    Friend Function get_OrthoButton() As ToolStripButton
        Return OrthoButton
    End Function
    Friend Function get_OsnapContextMenu() As ContextMenuStrip
        Return OsnapContextMenu
    End Function
    Friend Function get_OtrackButton() As ToolStripButton
        Return OtrackButton
    End Function
    Friend Function get_PolarButton() As ToolStripButton
        Return PolarButton
    End Function
    Friend Function get_SnapButton() As ToolStripButton
        Return SnapButton
    End Function
    Friend Function get_StatusStrip() As ToolStrip
        Return StatusStrip
    End Function
    Friend Function GetAnnotationTextMoreButton() As ToolStripDropDownButton
        Return AnnotationTextMoreButton
    End Function
    Friend Function GetContextAddVertex() As ContextMenuStrip
        Return ContextAddVertex
    End Function
    Friend Function GetContextMenu04() As ContextMenuStrip
        Return contextMenuPolar
    End Function
    Friend Function GetDrawingPanel() As CustomPanel
        Return PanelDrawing
    End Function
    Friend Function GetFifthMenuItem() As ToolStripMenuItem
        Return ContexPolarMenu5
    End Function
    Friend Function GetFile4ToolStripMenuItem() As ToolStripMenuItem
        Return File4ToolStripMenuItem
    End Function
    Friend Function GetFile5ToolStripMenuItem() As ToolStripMenuItem
        Return File5ToolStripMenuItem
    End Function
    Friend Function GetFirstComboBox() As ToolStripComboBox
        Return FirstComboBox
    End Function
    Friend Function GetFirstMenuItem() As ToolStripMenuItem
        Return ContexPolarMenu22
    End Function
    Friend Function GetFourthMenuItem() As ToolStripMenuItem
        Return ContexPolarMenu10
    End Function
    Friend Function GetHelpActivateButton() As ToolStripButton
        Return HelpActivateButton
    End Function
    Friend Function GetHelpTabPage() As TabPage
        Return HelpTabPage
    End Function
    Friend Function GetHelpToolStrip() As ToolStrip
        Return HelpToolStrip
    End Function
    Friend Function GetHelpToolTip() As ToolTip
        Return ToolTip1
    End Function
    Friend Function GetInputTextBox() As TextBox
        Return TextBoxKomutGirisi
    End Function
    Friend Function GetInsertImageButton() As ToolStripButton
        Return InsertImageButton
    End Function
    Friend Function GetInsertionToolStripMenuItem() As ToolStripMenuItem
        Return InsertionToolStripMenuItem
    End Function
    Friend Function GetLabelRibbonResize() As Label
        Return LabelRibbonResize
    End Function
    Friend Function GetLanguageComboBox() As ComboBox
        Return ComboBoxLanguage
    End Function
    Friend Function GetMainMenuStrip() As MenuStrip
        Return MainMenuStrip
    End Function
    Friend Function GetMenuItem37() As ToolStripMenuItem
        Return contexPolarMenu90
    End Function
    Friend Function GetMenuItem38() As ToolStripMenuItem
        Return contexPolarMenu45
    End Function
    Friend Function GetMenuItem39() As ToolStripMenuItem
        Return contexPolarMenu30
    End Function
    Friend Function GetMonitorTimer() As Timer
        Return timer1
    End Function
    Friend Function GetMove3DButton() As ToolStripButton
        Return Move3DButton
    End Function
    Friend Function GetPageTab() As TabPage
        Return tabHome
    End Function
    Friend Function GetPolarButton() As ToolStripButton
        Return PolarButton
    End Function
    Friend Function GetRecentFilesListBox() As ListBox
        Return ListBoxFileRecent
    End Function
    Friend Function GetRotate3DButton() As ToolStripButton
        Return Rotate3DButton
    End Function
    Friend Function GetScale3DButton() As ToolStripButton
        Return Scale3DButton
    End Function
    Friend Function GetSecondComboBox() As ToolStripComboBox
        Return SecondComboBox
    End Function
    Friend Function GetSecondMenuItem() As ToolStripMenuItem
        Return TanTanTanToolStripMenuItem
    End Function
    Friend Function GetSecondMenuItem2() As ToolStripMenuItem
        Return ContexPolarMenu18
    End Function
    Friend Function GetStartingPanel() As Panel
        Return PanelStarting
    End Function
    Friend Function GetTabFormat() As TabPage
        Return TabFormat
    End Function
    Friend Function GetTabOutput() As TabPage
        Return TabOutput
    End Function
    Friend Function GetTabView() As TabPage
        Return TabView
    End Function
    Friend Function GetTangentToolStripMenuItem() As ToolStripMenuItem
        Return TangentToolStripMenuItem
    End Function
    Friend Function GetTanTanRadiusMenuItem() As ToolStripMenuItem
        Return TanTanRadiusMenuItem
    End Function
    Friend Function GetThirdMenuItem() As ToolStripMenuItem
        Return ContexPolarMenu15
    End Function
    Friend Function GetToolAnnotationText() As ToolStripButton
        Return ToolAnnotationText
    End Function
    Friend Function GetToolDrawArc() As ToolStripButton
        Return ToolDrawArc
    End Function
    Friend Function GetToolDrawArc3P() As ToolStripMenuItem
        Return ToolDrawArc3P
    End Function
    Friend Function GetToolDrawArcCSA() As ToolStripMenuItem
        Return ToolDrawArcCSA
    End Function
    Friend Function GetToolDrawArcCSE() As ToolStripMenuItem
        Return ToolDrawArcCSE
    End Function
    Friend Function GetToolDrawArcCSL() As ToolStripMenuItem
        Return ToolDrawArcCSL
    End Function
    Friend Function GetToolDrawArcMore() As ToolStripDropDownButton
        Return ToolDrawArcMore
    End Function
    Friend Function GetToolDrawArcSCA() As ToolStripMenuItem
        Return ToolDrawArcSCA
    End Function
    Friend Function GetToolDrawArcSCE() As ToolStripMenuItem
        Return ToolDrawArcSCE
    End Function
    Friend Function GetToolDrawArcSCL() As ToolStripMenuItem
        Return ToolDrawArcSCL
    End Function
    Friend Function GetToolDrawArcSEA() As ToolStripMenuItem
        Return ToolDrawArcSEA
    End Function
    Friend Function GetToolDrawArcSED() As ToolStripMenuItem
        Return ToolDrawArcSED
    End Function
    Friend Function GetToolDrawArcSER() As ToolStripMenuItem
        Return ToolDrawArcSER
    End Function
    Friend Function GetToolDrawCircle() As ToolStripButton
        Return ToolDrawCircle
    End Function
    Friend Function GetToolDrawCircle2P() As ToolStripMenuItem
        Return ToolDrawCircle2P
    End Function
    Friend Function GetToolDrawCircle3P() As ToolStripMenuItem
        Return ToolDrawCircle3P
    End Function
    Friend Function GetToolDrawCircleCD() As ToolStripMenuItem
        Return ToolDrawCircleCD
    End Function
    Friend Function GetToolDrawCircleCR() As ToolStripMenuItem
        Return ToolDrawCircleCR
    End Function
    Friend Function GetToolDrawCircleMore() As ToolStripDropDownButton
        Return ToolDrawCircleMore
    End Function
    Friend Function GetToolLwtButton() As ToolStripButton
        Return ToolLWT
    End Function
    Friend Function GetToolOSNAP() As ToolStripButton
        Return ToolOSNAP
    End Function
    Friend Function GetToolStripAnnotation() As ToolStrip
        Return ToolStripAnnotation
    End Function
    Friend Function GetToolStripButtonDesignCenter() As ToolStripButton
        Return ToolStripButtonDesignCenter
    End Function
    Friend Function GetToolStripClipboard() As ToolStrip
        Return ToolStripClipboard
    End Function
    Friend Function GetToolStripDrawing() As ToolStrip
        Return ToolStripDrawing
    End Function
    Friend Function GetToolStripInsert() As ToolStrip
        Return ToolStripInsert
    End Function
    Friend Function GetToolStripInsertBlockEditor() As ToolStripButton
        Return ToolStripInsertBlockEditor
    End Function
    Friend Function GetToolStripInsertCreateBlock() As ToolStripButton
        Return ToolStripInsertCreateBlock
    End Function
    Friend Function GetToolStripInsertDefineAttributes() As ToolStripButton
        Return ToolStripInsertDefineAttributes
    End Function
    Friend Function GetToolStripInsertEditAttribute() As ToolStripButton
        Return ToolStripInsertEditAttribute
    End Function
    Friend Function GetToolStripInsertInsert() As ToolStripButton
        Return ToolStripInsertInsert
    End Function
    Friend Function GetToolStripLayer() As ToolStrip
        Return ToolStripLayer
    End Function
    Friend Function GetToolStripModify() As ToolStrip
        Return ToolStripModify
    End Function
    Friend Function GetToolStripProperties() As ToolStrip
        Return ToolStripProperties
    End Function
    Friend Function GetViewportPerspectiveButton() As ToolStripButton
        Return ToolStripViewportPers
    End Function
    Friend Function GetViewportTopButton() As ToolStripButton
        Return ToolStripViewportTop
    End Function

    ' Controls that the code uses and no declaration holds (placed by InitializeComponent).
    Friend WithEvents DrawingPanel As New Panel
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

End Class
End Namespace
