Namespace AlnoRen
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents File4ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents File5ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem34 As ToolStripMenuItem
    Friend WithEvents ContextAddVertex As ContextMenuStrip
    Friend WithEvents ToolOSNAP As ToolStripButton
    Friend WithEvents SnapOverrideToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SnapOverTemporaryTrackPoint As ToolStripMenuItem
    Friend WithEvents SnapOverFrom As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As ToolStripSeparator
    Friend WithEvents SnapOverOsnapSetting As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem48 As ToolStripSeparator
    Friend WithEvents PanToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents TabView As TabPage
    Friend WithEvents InsertionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TangentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SnapOverEndPoint As ToolStripMenuItem
    Friend WithEvents SnapOverMidPoint As ToolStripMenuItem
    Friend WithEvents SnapOverIntersection As ToolStripMenuItem
    Friend WithEvents SnapOverAppIntersection As ToolStripMenuItem
    Friend WithEvents SnapOverExtention As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem54 As ToolStripSeparator
    Friend WithEvents SnapOverCenter As ToolStripMenuItem
    Friend WithEvents SnapOverQuadrant As ToolStripMenuItem
    Friend WithEvents SnapOverTangent As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As ToolStripSeparator
    Friend WithEvents SnapOverPerpendicular As ToolStripMenuItem
    Friend WithEvents SnapOverNode As ToolStripMenuItem
    Friend WithEvents SnapOverInsertion As ToolStripMenuItem
    Friend WithEvents SnapOverNearest As ToolStripMenuItem
    Friend WithEvents SnapOverNone As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem55 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem57 As ToolStripSeparator
    Friend WithEvents ToolStripDrawing As ToolStrip
    Friend WithEvents ToolDrawLine As ToolStripButton
    Friend WithEvents ToolDrawPline As ToolStripButton
    Friend WithEvents ToolDrawCircle As ToolStripButton
    Friend WithEvents ToolDrawCircleMore As ToolStripDropDownButton
End Class
End Namespace
