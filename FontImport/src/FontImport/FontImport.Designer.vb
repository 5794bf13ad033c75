Namespace FontImport
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FontImport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelStyles = New System.Windows.Forms.Label()
        Me.ListStyles = New System.Windows.Forms.ListBox()
        Me.LabelCurrent = New System.Windows.Forms.Label()
        Me.TextNewName = New System.Windows.Forms.TextBox()
        Me.ButtonNew = New System.Windows.Forms.Button()
        Me.ButtonDelete = New System.Windows.Forms.Button()
        Me.ButtonSetCurrent = New System.Windows.Forms.Button()
        Me.LabelFont = New System.Windows.Forms.Label()
        Me.ComboFont = New System.Windows.Forms.ComboBox()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.NumericHeight = New System.Windows.Forms.NumericUpDown()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.NumericWidth = New System.Windows.Forms.NumericUpDown()
        Me.LabelOblique = New System.Windows.Forms.Label()
        Me.NumericOblique = New System.Windows.Forms.NumericUpDown()
        Me.CheckBold = New System.Windows.Forms.CheckBox()
        Me.CheckItalic = New System.Windows.Forms.CheckBox()
        Me.CheckUnderline = New System.Windows.Forms.CheckBox()
        Me.CheckStrikeout = New System.Windows.Forms.CheckBox()
        Me.CheckUpsideDown = New System.Windows.Forms.CheckBox()
        Me.CheckBackwards = New System.Windows.Forms.CheckBox()
        Me.PanelPreview = New System.Windows.Forms.Panel()
        Me.ButtonApply = New System.Windows.Forms.Button()
        Me.ButtonApplySelected = New System.Windows.Forms.Button()
        Me.ButtonInstall = New System.Windows.Forms.Button()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.OpenFontDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        Me.LabelStyles.Location = New System.Drawing.Point(12, 10) : Me.LabelStyles.Size = New System.Drawing.Size(150, 18)
        Me.LabelStyles.Name = "LabelStyles" : Me.LabelStyles.Text = "Text styles:"
        Me.ListStyles.Location = New System.Drawing.Point(12, 30) : Me.ListStyles.Size = New System.Drawing.Size(150, 216)
        Me.ListStyles.Name = "ListStyles"
        Me.LabelCurrent.Location = New System.Drawing.Point(12, 250) : Me.LabelCurrent.Size = New System.Drawing.Size(150, 18)
        Me.LabelCurrent.Name = "LabelCurrent" : Me.LabelCurrent.Text = "Current style:"
        Me.TextNewName.Location = New System.Drawing.Point(12, 279) : Me.TextNewName.Size = New System.Drawing.Size(88, 20)
        Me.TextNewName.Name = "TextNewName"
        Me.ButtonNew.Location = New System.Drawing.Point(106, 276) : Me.ButtonNew.Size = New System.Drawing.Size(56, 26)
        Me.ButtonNew.Name = "ButtonNew" : Me.ButtonNew.Text = "New"
        Me.ButtonDelete.Location = New System.Drawing.Point(12, 306) : Me.ButtonDelete.Size = New System.Drawing.Size(72, 26)
        Me.ButtonDelete.Name = "ButtonDelete" : Me.ButtonDelete.Text = "Delete"
        Me.ButtonSetCurrent.Location = New System.Drawing.Point(90, 306) : Me.ButtonSetCurrent.Size = New System.Drawing.Size(72, 26)
        Me.ButtonSetCurrent.Name = "ButtonSetCurrent" : Me.ButtonSetCurrent.Text = "Set current"
        Me.LabelFont.Location = New System.Drawing.Point(176, 12) : Me.LabelFont.Size = New System.Drawing.Size(90, 18)
        Me.LabelFont.Name = "LabelFont" : Me.LabelFont.Text = "Font:"
        Me.ComboFont.Location = New System.Drawing.Point(270, 8) : Me.ComboFont.Size = New System.Drawing.Size(206, 21)
        Me.ComboFont.Name = "ComboFont"
        Me.ComboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LabelHeight.Location = New System.Drawing.Point(176, 40) : Me.LabelHeight.Size = New System.Drawing.Size(90, 18)
        Me.LabelHeight.Name = "LabelHeight" : Me.LabelHeight.Text = "Height:"
        Me.NumericHeight.Location = New System.Drawing.Point(270, 38) : Me.NumericHeight.Size = New System.Drawing.Size(90, 20)
        Me.NumericHeight.Name = "NumericHeight"
        Me.NumericHeight.DecimalPlaces = 2 : Me.NumericHeight.Maximum = 10000
        Me.LabelWidth.Location = New System.Drawing.Point(176, 68) : Me.LabelWidth.Size = New System.Drawing.Size(90, 18)
        Me.LabelWidth.Name = "LabelWidth" : Me.LabelWidth.Text = "Width factor:"
        Me.NumericWidth.Location = New System.Drawing.Point(270, 66) : Me.NumericWidth.Size = New System.Drawing.Size(90, 20)
        Me.NumericWidth.Name = "NumericWidth"
        Me.NumericWidth.DecimalPlaces = 2 : Me.NumericWidth.Increment = 0.1D : Me.NumericWidth.Minimum = 0.01D : Me.NumericWidth.Maximum = 100 : Me.NumericWidth.Value = 1
        Me.LabelOblique.Location = New System.Drawing.Point(176, 96) : Me.LabelOblique.Size = New System.Drawing.Size(90, 18)
        Me.LabelOblique.Name = "LabelOblique" : Me.LabelOblique.Text = "Oblique angle:"
        Me.NumericOblique.Location = New System.Drawing.Point(270, 94) : Me.NumericOblique.Size = New System.Drawing.Size(90, 20)
        Me.NumericOblique.Name = "NumericOblique"
        Me.NumericOblique.DecimalPlaces = 1 : Me.NumericOblique.Minimum = -85 : Me.NumericOblique.Maximum = 85
        Me.CheckBold.Location = New System.Drawing.Point(176, 122) : Me.CheckBold.Size = New System.Drawing.Size(84, 22)
        Me.CheckBold.Name = "CheckBold" : Me.CheckBold.Text = "Bold"
        Me.CheckItalic.Location = New System.Drawing.Point(262, 122) : Me.CheckItalic.Size = New System.Drawing.Size(100, 22)
        Me.CheckItalic.Name = "CheckItalic" : Me.CheckItalic.Text = "Italic"
        Me.CheckUnderline.Location = New System.Drawing.Point(364, 122) : Me.CheckUnderline.Size = New System.Drawing.Size(110, 22)
        Me.CheckUnderline.Name = "CheckUnderline" : Me.CheckUnderline.Text = "Underline"
        Me.CheckStrikeout.Location = New System.Drawing.Point(176, 146) : Me.CheckStrikeout.Size = New System.Drawing.Size(84, 22)
        Me.CheckStrikeout.Name = "CheckStrikeout" : Me.CheckStrikeout.Text = "Strike-out"
        Me.CheckUpsideDown.Location = New System.Drawing.Point(262, 146) : Me.CheckUpsideDown.Size = New System.Drawing.Size(100, 22)
        Me.CheckUpsideDown.Name = "CheckUpsideDown" : Me.CheckUpsideDown.Text = "Upside down"
        Me.CheckBackwards.Location = New System.Drawing.Point(364, 146) : Me.CheckBackwards.Size = New System.Drawing.Size(110, 22)
        Me.CheckBackwards.Name = "CheckBackwards" : Me.CheckBackwards.Text = "Backwards"
        Me.PanelPreview.Location = New System.Drawing.Point(176, 174) : Me.PanelPreview.Size = New System.Drawing.Size(300, 92)
        Me.PanelPreview.Name = "PanelPreview"
        Me.PanelPreview.BackColor = System.Drawing.Color.White : Me.PanelPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ButtonApply.Location = New System.Drawing.Point(176, 276) : Me.ButtonApply.Size = New System.Drawing.Size(90, 26)
        Me.ButtonApply.Name = "ButtonApply" : Me.ButtonApply.Text = "Apply"
        Me.ButtonApplySelected.Location = New System.Drawing.Point(272, 276) : Me.ButtonApplySelected.Size = New System.Drawing.Size(204, 26)
        Me.ButtonApplySelected.Name = "ButtonApplySelected" : Me.ButtonApplySelected.Text = "Apply to selected texts"
        Me.ButtonInstall.Location = New System.Drawing.Point(176, 306) : Me.ButtonInstall.Size = New System.Drawing.Size(130, 26)
        Me.ButtonInstall.Name = "ButtonInstall" : Me.ButtonInstall.Text = "Install font file..."
        Me.LabelProgress.Location = New System.Drawing.Point(312, 311) : Me.LabelProgress.Size = New System.Drawing.Size(90, 18)
        Me.LabelProgress.Name = "LabelProgress" : Me.LabelProgress.Text = ""
        Me.ButtonClose.Location = New System.Drawing.Point(404, 306) : Me.ButtonClose.Size = New System.Drawing.Size(72, 26)
        Me.ButtonClose.Name = "ButtonClose" : Me.ButtonClose.Text = "Close"
        Me.OpenFontDialog.Filter = "TrueType fonts (*.ttf)|*.ttf;*.TTF|All files (*.*)|*.*"
        Me.OpenFontDialog.Title = "Install font file"
        '
        'FontImport
        '
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(488, 342)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelStyles, Me.ListStyles, Me.LabelCurrent, Me.TextNewName, Me.ButtonNew, Me.ButtonDelete, Me.ButtonSetCurrent, Me.LabelFont, Me.ComboFont, Me.LabelHeight, Me.NumericHeight, Me.LabelWidth, Me.NumericWidth, Me.LabelOblique, Me.NumericOblique, Me.CheckBold, Me.CheckItalic, Me.CheckUnderline, Me.CheckStrikeout, Me.CheckUpsideDown, Me.CheckBackwards, Me.PanelPreview, Me.ButtonApply, Me.ButtonApplySelected, Me.ButtonInstall, Me.LabelProgress, Me.ButtonClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Name = "FontImport"
        Me.Text = "Text Styles"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents LabelStyles As System.Windows.Forms.Label
    Friend WithEvents ListStyles As System.Windows.Forms.ListBox
    Friend WithEvents LabelCurrent As System.Windows.Forms.Label
    Friend WithEvents TextNewName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonNew As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonSetCurrent As System.Windows.Forms.Button
    Friend WithEvents LabelFont As System.Windows.Forms.Label
    Friend WithEvents ComboFont As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents NumericHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents NumericWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelOblique As System.Windows.Forms.Label
    Friend WithEvents NumericOblique As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBold As System.Windows.Forms.CheckBox
    Friend WithEvents CheckItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CheckUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents CheckStrikeout As System.Windows.Forms.CheckBox
    Friend WithEvents CheckUpsideDown As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBackwards As System.Windows.Forms.CheckBox
    Friend WithEvents PanelPreview As System.Windows.Forms.Panel
    Friend WithEvents ButtonApply As System.Windows.Forms.Button
    Friend WithEvents ButtonApplySelected As System.Windows.Forms.Button
    Friend WithEvents ButtonInstall As System.Windows.Forms.Button
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents OpenFontDialog As System.Windows.Forms.OpenFileDialog
End Class
End Namespace
