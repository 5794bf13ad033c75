Imports System.Runtime.InteropServices

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and assigning a new control to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents RightMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' FrontMenuItem and the fields below it start as Nothing. A Handles clause naming one of them
    ''' attaches its handler only once a control is assigned to that field, so events raised before
    ''' then reach no handler here.
    ''' </summary>
    Friend WithEvents FrontMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BottomMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PerspectiveMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ContextMenuStrip shows only the items in its own Items collection. Declaring the menu
    ''' items below beside it does not put them in the menu, so each one must be added to Items
    ''' before it appears.
    ''' </summary>
    Friend WithEvents OsnapContextMenu As ContextMenuStrip
    Friend WithEvents EndPointMenuItem As ToolStripMenuItem
    Friend WithEvents MidpointMenuItem As ToolStripMenuItem
    Friend WithEvents CenterMenuItem As ToolStripMenuItem
    Friend WithEvents NodeMenuItem As ToolStripMenuItem
    Friend WithEvents QuadrantMenuItem As ToolStripMenuItem
    Friend WithEvents IntersectionMenuItem As ToolStripMenuItem
    Friend WithEvents ExtensionMenuItem As ToolStripMenuItem
    Friend WithEvents PerpendicularMenuItem As ToolStripMenuItem
    Friend WithEvents NearestMenuItem As ToolStripMenuItem
    Friend WithEvents SettingsSeparator As ToolStripSeparator
    Friend WithEvents SettingsMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Inside MainForm the field name StatusStrip hides the WinForms StatusStrip type imported by
    ''' name. Code in this class must write System.Windows.Forms.StatusStrip to refer to the type.
    ''' </summary>
    Friend WithEvents StatusStrip As ToolStrip
    Friend WithEvents CoordinateLabel As ToolStripLabel
    ''' <summary>
    ''' A ToolStripButton flips its Checked state on each click only when CheckOnClick is True. With
    ''' the default of False, the click handler has to set Checked itself.
    ''' </summary>
    Friend WithEvents SnapButton As ToolStripButton
    Friend WithEvents GridButton As ToolStripButton
    Friend WithEvents OrthoButton As ToolStripButton
    Friend WithEvents PolarButton As ToolStripButton
    Friend WithEvents OtrackButton As ToolStripButton
    Friend WithEvents DynButton As ToolStripButton
    Friend WithEvents InsertTabPage As TabPage
    Friend WithEvents FileTabPage As TabPage
    Friend WithEvents MainFileContextMenu As ContextMenuStrip
    Friend WithEvents FileHeaderMenuItem As ToolStripMenuItem
    Friend WithEvents OpenMenuItem As ToolStripMenuItem
    Friend WithEvents SaveMenuItem As ToolStripMenuItem
    Friend WithEvents SaveAsMenuItem As ToolStripMenuItem
    Friend WithEvents OpenSaveSeparator As ToolStripSeparator
    Friend WithEvents OpenDxfMenuItem As ToolStripMenuItem
    Friend WithEvents ExportMenuItem As ToolStripMenuItem
    Friend WithEvents ImportMenuItem As ToolStripMenuItem
    Friend WithEvents ObjFormatMenuItem As ToolStripMenuItem
    Friend WithEvents ImportSeparator As ToolStripSeparator
    Friend WithEvents PrintPreviewMenuItem As ToolStripMenuItem
    Friend WithEvents PrintSeparator As ToolStripSeparator
    ''' <summary>
    ''' These three fields give a fixed set of named slots. Each is Nothing until a menu item is
    ''' assigned, so code that fills them must check for Nothing or run after the items are created.
    ''' </summary>
    Friend WithEvents RecentFile1MenuItem As ToolStripMenuItem
    Friend WithEvents RecentFile2MenuItem As ToolStripMenuItem
    Friend WithEvents RecentFile3MenuItem As ToolStripMenuItem



End Class
End Namespace
