Namespace AlnoRen
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents TanTanRadiusMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TanTanTanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichNewsTextBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents EkleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelCommand As System.Windows.Forms.Panel
    Friend WithEvents TextBoxKomutGirisi As System.Windows.Forms.TextBox
    Public WithEvents CommandLine As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolCommandButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents CommandHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripPlugins As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonPlugin As System.Windows.Forms.ToolStripButton
    Public WithEvents LenghthenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents AddVertexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents RemoveVertexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents StretcVertexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainProgressBar As System.Windows.Forms.ProgressBar
    Public WithEvents PanelProgressBar As System.Windows.Forms.Panel
    Friend WithEvents ToolAnnotationDimLinear As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolAnnotationDimAligned As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolAnnotationDimLeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolAnnotationDimAngular As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolDrawRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton16 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolClipboardPaste As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents PasteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToOriginalCoordinatesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextDialogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelectSimilarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDeactivate As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveAsSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTaslakLine As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripTaslakLineDraw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DirekTipiHesaplaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EskiVersiyonAcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrafoEnerjilendirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
