Imports System.Runtime.InteropServices

Namespace AlnoRen
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets handlers anywhere in this partial class attach to these controls with
    ''' Handles clauses instead of AddHandler.
    ''' </summary>
    Friend WithEvents StartingTabPage As TabPage
    ''' <summary>
    ''' Public, unlike most neighbours, so it can be reached from outside this assembly.
    ''' </summary>
    Public WithEvents ToolStripPropLType As ToolStripButton
    Friend WithEvents ColorLabel As ToolStripLabel
    Friend WithEvents LineWeightLabel As ToolStripLabel
    Friend WithEvents LineTypesLabel As ToolStripLabel
    Friend WithEvents AnnotationTextMoreButton As ToolStripDropDownButton
    Friend WithEvents TextMenuItem As ToolStripMenuItem
    Friend WithEvents MultilineTextMenuItem As ToolStripMenuItem
    Friend WithEvents DimDiameterButton As ToolStripButton
    ''' <summary>
    ''' Its MouseUp opens the layer list popup through ShowLayerDropDown, and its Width is the
    ''' smallest width that popup may take.
    ''' </summary>
    Public WithEvents ToolLayerLayerCombo As ToolStripButton
    ''' <summary>
    ''' Its MouseUp opens the colour picker popup through ShowCustomColor, replacing any popup
    ''' already open.
    ''' </summary>
    Public WithEvents ToolStripPropColor As ToolStripButton
    ''' <summary>
    ''' Its MouseUp opens the line weight list, whose popup is exactly this button's width, so
    ''' resizing the button resizes that list.
    ''' </summary>
    Public WithEvents ToolStripPropLWeight As ToolStripButton
    Friend WithEvents RasterImageScaleMenuItem As ToolStripMenuItem
    Friend WithEvents DimRadiusButton As ToolStripButton
    Friend WithEvents StretchButton As ToolStripButton
    Friend WithEvents ExtentButton As ToolStripButton
    Friend WithEvents JoinButton As ToolStripButton
    Friend WithEvents InsertReferenceToolStrip As ToolStrip
    Friend WithEvents InsertImageButton As ToolStripButton
    Friend WithEvents RecentInputsMenuItem As ToolStripMenuItem
    Friend WithEvents RecentMenuItem As ToolStripMenuItem
    Friend WithEvents LastCommandMenuItem As ToolStripMenuItem
    Friend WithEvents RecentInputMenuItem As ToolStripMenuItem
    Friend WithEvents SeparatorFortyFive As ToolStripSeparator
    Friend WithEvents SeparatorFortySix As ToolStripSeparator
    Friend WithEvents EraseMenuItem As ToolStripMenuItem
    Friend WithEvents ChangeLanguageLabel As Label
    Friend WithEvents HelpTabPage As TabPage
    Friend WithEvents HelpToolStrip As ToolStrip
    Friend WithEvents HelpActivateButton As ToolStripButton
    Friend WithEvents HelpAboutButton As ToolStripButton
    Friend WithEvents SeparatorThirtyTwo As ToolStripSeparator


End Class
End Namespace
