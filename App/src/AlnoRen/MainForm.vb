Imports WeifenLuo.WinFormsUI.Docking
Namespace AlnoRen
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds non-visual components such as timers, which are not child controls of the form.
    ''' Disposing a Container disposes every component added to it, so components created outside it
    ''' need their own Dispose call.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' This name begins with the Turkish dotted capital İ, not the ASCII letter I. The other
    ''' members whose names start with İ follow the same rule, which matters when searching the code
    ''' for them.
    ''' </summary>
    Friend WithEvents İmportDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These five entries and the settings item below are separate ToolStripMenuItem fields with no
    ''' built-in radio grouping, so checking one does not uncheck the others. Any one-of-many rule
    ''' must be kept by the code that sets Checked.
    ''' </summary>
    Friend WithEvents ContexPolarMenu22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContexPolarMenu18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContexPolarMenu15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContexPolarMenu10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContexPolarMenu5 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared as a ToolStripSeparator despite the numbered menu-item name. It has no Checked
    ''' state and no DropDownItems, and the user cannot select it.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem31 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContexPolarMenuSettings As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A form may hold several MenuStrips, but only the one assigned to Form.MainMenuStrip receives
    ''' Alt-key activation and MDI menu merging.
    ''' </summary>
    Friend WithEvents MenuStrip2 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Despite its name this is a ToolStripDropDownButton, not a ToolStripStatusLabel. It carries a
    ''' DropDownItems list and opens a drop-down when clicked.
    ''' </summary>
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' Despite the word Button in their names, the SendBack and BringFront fields are
    ''' ToolStripMenuItem objects. They support Checked, ShortcutKeys and their own DropDownItems
    ''' like any menu entry.
    ''' </summary>
    Friend WithEvents SendBackButton1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendBackButton2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendBackButton3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringFrontButton1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringFrontButton2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringFrontButton3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The four Coordinate items declared after this menu each keep their own Checked flag. Nothing
    ''' in the menu type limits them to one checked entry, so exclusivity has to be kept wherever
    ''' Checked is set.
    ''' </summary>
    Friend WithEvents ContextCoordinat As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CoordinateRelative As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoordinateAbsolute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoordinateGeografic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoordinateOff As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAsBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToOriginalCoordinatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Label never takes focus. A mnemonic in its Text therefore moves focus to the next control
    ''' in tab order rather than to the label itself.
    ''' </summary>
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' This is the same UI-thread timer type as Timer1, and its resolution is about 55
    ''' milliseconds. An Interval below that does not tick faster, and Tick cannot fire while
    ''' another UI-thread handler is still running.
    ''' </summary>
    Friend WithEvents TimerAnimation As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton22 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton35 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton36 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton37 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' SelectedIndexChanged on a ToolStripComboBox fires for programmatic changes to SelectedIndex
    ''' as well as for user picks. A handler can therefore run while the form itself is filling or
    ''' resetting the list.
    ''' </summary>
    Friend WithEvents ToolStripComboRender As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A split button has two parts: clicking the main part raises ButtonClick, and the arrow opens
    ''' DropDownItems. Handling only DropDownItemClicked misses clicks on the main part.
    ''' </summary>
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuObjectEditSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeftToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PerfpectiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The nine items after this menu, up to the separator, each have an independent Checked state.
    ''' Any combination of them can be on at the same time unless code clears the others.
    ''' </summary>
    Friend WithEvents ContextMenuOsnap As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EndPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MidpointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuadrantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IntersectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtentionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PerpendicularToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NearestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is declared as a plain ToolStrip despite its name. StatusStrip-only behaviour, such as
    ''' the sizing grip and Spring on ToolStripStatusLabel items, does not apply to it.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' With AutoSize left at its default of True, each change in the length of Text resizes this
    ''' label and shifts every item after it on the strip.
    ''' </summary>
    Friend WithEvents ToolStripKoordinat As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' These six buttons toggle Checked on click only if CheckOnClick is True. Otherwise their
    ''' Checked value changes only when code assigns it.
    ''' </summary>
    Friend WithEvents ToolSnap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolGRID As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolORTHO As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolPOLAR As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolOTRACK As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolDYN As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Setting Visible on a TabPage does not hide its tab header. A page is hidden only by removing
    ''' it from its TabControl's TabPages collection, and shown again by inserting it back.
    ''' </summary>
    Friend WithEvents TabInsert As System.Windows.Forms.TabPage
    Friend WithEvents TabFile As System.Windows.Forms.TabPage
    ''' <summary>
    ''' A ContextMenuStrip appears when it is assigned to a control's ContextMenuStrip property and
    ''' that control is right-clicked, or when its Show method is called with a location.
    ''' </summary>
    Friend WithEvents ContextMainFile As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenCADFileDXFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents İmportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObjFileFormatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Each of these three items shows whatever its Text holds. An item left with empty Text still
    ''' occupies a row in the menu unless its Visible is set to False.
    ''' </summary>
    Friend WithEvents File1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents File2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents File3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawCircleCR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolDrawCircleCD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolDrawCircle2P As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawCircle3P As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolDrawArc is a plain button, while ToolDrawArcMore is a drop-down button. Unlike a split
    ''' button, a ToolStripDropDownButton has no separate click area, and any click on it opens its
    ''' DropDownItems.
    ''' </summary>
    Friend WithEvents ToolDrawArc As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolDrawArcMore As System.Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' The arc items and the separators between them are placed in the drop-down by their order in
    ''' DropDownItems, not by the order of these declarations.
    ''' </summary>
    Friend WithEvents ToolDrawArc3P As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem49 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolDrawArcSCE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcSCA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcSCL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem50 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolDrawArcSEA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcSED As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcSER As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem51 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolDrawArcCSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcCSA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawArcCSL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolDrawHatch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolDrawPoint As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A click on any button in this strip raises that button's Click and also the strip's
    ''' ItemClicked. One handler on the strip can therefore serve all its buttons by checking
    ''' e.ClickedItem.
    ''' </summary>
    Friend WithEvents ToolStripModify As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolModifyMove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyRotate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyMirror As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyTrim As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyChamfer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyFillet As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyArray As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyErase As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyExplode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyOffset As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ToolStripLayer and the other strips below each hold their own Items list. A ToolStripItem
    ''' belongs to only one strip at a time, and adding it to another strip removes it from the
    ''' first.
    ''' </summary>
    Friend WithEvents ToolStripLayer As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerHideSelectedLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerHideAllExceptSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerLockSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerChangetoCurrentLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerShowAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerRestoreAfterLayISO As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerUnlockSelected As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolLayerMatch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripClipboard As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolClipboardCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolClipboardCopy As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolClipboardMatch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripProperties As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripInsert As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolBlockInsert As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolBlockCreate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolBlockEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolBlockAttribute As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripAnnotation As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolAnnotationText As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripInsertBlock As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripInsertInsert As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripInsertEditAttribute As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBlockDefinition As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripInsertCreateBlock As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripInsertDefineAttributes As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripInsertBlockEditor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDesignCenter As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonDesignCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabOutput As System.Windows.Forms.TabPage
    Friend WithEvents TabFormat As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripViewPalettes As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripViewProperty As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripFormat As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolFormatLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatLType As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatLWeight As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatTextStyle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatDimStyle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatPointStyle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolFormatMlineStyle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripOutputPrint As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripOutputPrinter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripOutputExport As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents LabelRibbonResize As System.Windows.Forms.Label
    ''' <summary>
    ''' A Panel shows or hides all its child controls together through its own Visible property.
    ''' Controls added to it are disposed when the panel is disposed.
    ''' </summary>
    Friend WithEvents PanelStarting As System.Windows.Forms.Panel
    ''' <summary>
    ''' A Button's Click is raised for a mouse click and also for Space or Enter while the button
    ''' has focus.
    ''' </summary>
    Friend WithEvents StartButtonStarDrawing As System.Windows.Forms.Button
    Friend WithEvents StartButtonOpen As System.Windows.Forms.Button
    Friend WithEvents StartLabelRecentProject As System.Windows.Forms.Label
    Friend WithEvents StartLabelNews As System.Windows.Forms.Label
    Friend WithEvents TabPageStarting As System.Windows.Forms.TabPage
    Friend WithEvents ToolLWT As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' ToolStripLabel items cannot be selected, so they never take keyboard focus, though they
    ''' still raise Click when pressed with the mouse.
    ''' </summary>
    Friend WithEvents ToolStripColor As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLineWeight As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLineTypes As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolAnnotationTextMore As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MultilineTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAnnotationDimDiameter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScaleRasterimageRaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAnnotationDimRadius As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyStretch As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyExtent As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolModifyJoin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripInsertReferance As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripInsertImage As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' RecentInputsToolStripMenuItem, RecentToolStripMenuItem and RecentinputToolStripMenuItem look
    ''' alike. VB identifiers are case-insensitive, so two of these names that matched when case is
    ''' ignored would collide; they stay distinct only through their other letters.
    ''' </summary>
    Friend WithEvents RecentInputsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LastCommandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentinputToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem45 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem46 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemErase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartLabelNew As System.Windows.Forms.Label
    Friend WithEvents ToolStripViewBlocks As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' As with the list box, SelectedIndex is -1 whenever no language entry is selected.
    ''' </summary>
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents LabelChangeLanguage As System.Windows.Forms.Label
    Friend WithEvents TabHelp As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripHelp As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripHelpActivate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripHelpAbout As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' SelectedIndex is -1 and SelectedItem is Nothing whenever no entry is selected, including
    ''' while the list is empty.
    ''' </summary>
    Friend WithEvents ListBoxFileRecent As System.Windows.Forms.ListBox
    ''' <summary>
    ''' If Button1 or Button2 is assigned to the form's AcceptButton or CancelButton, pressing Enter
    ''' or Escape anywhere on the form also raises its Click.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TanTanRadiusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolAnnotationDimLineer As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' This name and the two grouping items below it contain non-ASCII letters (ç, ı, Ç, ö). A
    ''' search typed with plain ASCII letters does not find them.
    ''' </summary>
    Friend WithEvents EskiVersiyonAçToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents İmportDwgdxfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripEcwimport As System.Windows.Forms.ToolStripButton
    Friend WithEvents MalzemeListesiHesaplaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' ToolStripViewportTop and ToolStripViewportPers are independent buttons. Nothing in the
    ''' ToolStrip type makes one release when the other is pressed.
    ''' </summary>
    Friend WithEvents ToolStripViewportTop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripViewportPers As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMove3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripRotate3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripScale3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' DropDownStyle defaults to DropDown, which accepts typed text. Text can therefore hold a
    ''' value that is not in Items while SelectedIndex stays -1.
    ''' </summary>
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripGrup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GruplandırToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GrubuÇözToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripGrupSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button1 As System.Windows.Forms.Button

#Region "Declarations"

    ''' <summary>
    ''' This is the DockPanel Suite callback type. DockPanel.LoadFromXml calls it with each saved
    ''' persist string and uses the IDockContent it returns to rebuild that window.
    ''' </summary>
    Dim _deserializeDockContent As DeserializeDockContent
    ''' <summary>
    ''' A Const with no access modifier inside a class is Private, just like the Dim fields in this
    ''' region. Its value is fixed at compile time.
    ''' </summary>
    Const StateValueOne As Integer = 178
    Const StateValueTwo As Integer = 179
    ''' <summary>
    ''' Private fields such as _formReady are shared by all partial files of MainForm, so any of
    ''' them can read or set it, while no other class can.
    ''' </summary>
    Dim _formReady As Boolean
    ''' <summary>
    ''' As a Public field, demomode can be changed at any time by any code holding the form, and no
    ''' event reports the change. Readers see only its value at the moment they check it.
    ''' </summary>
    Public demomode As Boolean


    ''' <summary>
    ''' Unlike the Object fields that follow, this field has the compile-time type
    ''' ObjLib.PrintPreview, so calls on it are checked when the code is built. It is still Nothing
    ''' until assigned.
    ''' </summary>
    Public ActivePrintPrev As ObjLib.PrintPreview
    ''' <summary>
    ''' This and the other Object fields that follow are late-bound in the same way, so their
    ''' members are not checked at compile time. Each is Nothing until assigned, and any member call
    ''' made before then throws NullReferenceException.
    ''' </summary>
    Public ActivePDFObj As Object
    Public PluginObj As Object
    Public MapObj As Object
    Public MapObj_itrf As Object
    Public RotaObj As Object
    Public planlamaobj As Object
    Public Edsobj As Object
    Public TesisatObj As Object
    ''' <summary>
    ''' mainformsizeChange and _isResizing are separate flags, and setting one does not change the
    ''' other, so each holds only what was last assigned to it.
    ''' </summary>
    Public mainformsizeChange As Boolean

    Private _isResizing As Boolean


    ''' <summary>
    ''' TabPanelMap has no WithEvents either, so its handlers also need AddHandler.
    ''' </summary>
    Public TabPanelMap As TabPage

    ''' <summary>
    ''' Boolean fields start as False and Integer fields as 0 until something assigns them.
    ''' </summary>
    Dim _isDrawingActive As Boolean
    ''' <summary>
    ''' _isDrawingActive and _isCommandActive are independent, so all four combinations of their
    ''' values are possible unless the code assigning them rules some out.
    ''' </summary>
    Dim _isCommandActive As Boolean

    Public PowerFlowObj As Object
    Public ENHObj As Object
    ''' <summary>
    ''' The same Collection rules apply here as for plugincollection: indexes start at 1, keys are
    ''' case-insensitive, and the field is Nothing until assigned.
    ''' </summary>
    Public ENHObjCollection As Collection
    Public RenderObject As Object
    Public PhysicsObject As Object

    Public setcadclass3d As Object
    ''' <summary>
    ''' A String field starts as Nothing until assigned, and member calls such as Trim or Length on
    ''' it throw NullReferenceException before then.
    ''' </summary>
    Dim _lastCommandText As String

    ''' <summary>
    ''' A reference held in an Object field keeps its target reachable. The object is not
    ''' garbage-collected while the form is alive unless the field is set back to Nothing.
    ''' </summary>
    Public secilenObje As Object

    ''' <summary>
    ''' Double fields start at 0. Dividing by a Double that is 0 gives Infinity or NaN instead of
    ''' throwing, so any rate computed from a zero value passes through silently. For example, 1 /
    ''' 0.016 gives 62.5, while 1 / 0 gives Infinity.
    ''' </summary>
    Public FrameDelta As Double
    Public FramesPerSecond As Double
    ''' <summary>
    ''' Summing small Double steps is not exact: adding 0.1 ten times gives 0.9999999999999999, not
    ''' 1.0. Comparing an accumulated time with = can fail where &gt;= works.
    ''' </summary>
    Dim _elapsedSeconds As Double

    ''' <summary>
    ''' Like _lastCommandText, this String is Nothing until assigned.
    ''' </summary>
    Dim _languageCode As String


    ''' <summary>
    ''' _hasFocus is a plain field and does not follow the form's real focus by itself. Its value
    ''' changes only when code assigns it.
    ''' </summary>
    Dim _hasFocus As Boolean

    ''' <summary>
    ''' The same Show-and-close disposal rule applies to this form reference as to TaslakForm.
    ''' </summary>
    Public custoncolorform As Form

    ''' <summary>
    ''' Like _lastCommandText, this String is Nothing until assigned.
    ''' </summary>
    Dim _lastTabName As String








#End Region

End Class
End Namespace
