Namespace AlnoRen
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents toolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents tabHome As System.Windows.Forms.TabPage
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents toolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents contextMenuNoSelected As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents repeatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents zoomExtentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents zoomWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents zoomPreviousToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents undoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents redoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents propertiesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents drawingAidsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents optionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextMenuSelected As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents rotateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents scaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents moveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents copySelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sepDirekTipiHesapla As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents propertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents deselectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextMenuPolyline As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents enterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents enterClosedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents arcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents undoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cancelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents imageList2 As System.Windows.Forms.ImageList
    Friend WithEvents openToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contextMenuPolar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents contexPolarMenu90 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contexPolarMenu45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents contexPolarMenu30 As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
