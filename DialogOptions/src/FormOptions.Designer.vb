<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormOptions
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabDisplay = New System.Windows.Forms.TabPage()
        Me.TabFiles = New System.Windows.Forms.TabPage()
        Me.TabDrafting = New System.Windows.Forms.TabPage()
        Me.TabSelection = New System.Windows.Forms.TabPage()
        Me.LabelBackground = New System.Windows.Forms.Label()
        Me.ButtonBackground = New System.Windows.Forms.Button()
        Me.LabelCrosshair = New System.Windows.Forms.Label()
        Me.ButtonCrosshair = New System.Windows.Forms.Button()
        Me.LabelCrosshairSize = New System.Windows.Forms.Label()
        Me.NumericCrosshairSize = New System.Windows.Forms.NumericUpDown()
        Me.LabelArcSegments = New System.Windows.Forms.Label()
        Me.NumericArcSegments = New System.Windows.Forms.NumericUpDown()
        Me.LabelPolySegments = New System.Windows.Forms.Label()
        Me.NumericPolySegments = New System.Windows.Forms.NumericUpDown()
        Me.CheckAutoSave = New System.Windows.Forms.CheckBox()
        Me.LabelSaveMinutes = New System.Windows.Forms.Label()
        Me.NumericSaveMinutes = New System.Windows.Forms.NumericUpDown()
        Me.CheckBackup = New System.Windows.Forms.CheckBox()
        Me.LabelBackupExt = New System.Windows.Forms.Label()
        Me.TextBackupExt = New System.Windows.Forms.TextBox()
        Me.CheckSnapMarker = New System.Windows.Forms.CheckBox()
        Me.CheckMagnet = New System.Windows.Forms.CheckBox()
        Me.LabelSnapBox = New System.Windows.Forms.Label()
        Me.NumericSnapBox = New System.Windows.Forms.NumericUpDown()
        Me.LabelAperture = New System.Windows.Forms.Label()
        Me.NumericAperture = New System.Windows.Forms.NumericUpDown()
        Me.GroupGrid = New System.Windows.Forms.GroupBox()
        Me.LabelGridX = New System.Windows.Forms.Label()
        Me.NumericGridX = New System.Windows.Forms.NumericUpDown()
        Me.LabelGridY = New System.Windows.Forms.Label()
        Me.NumericGridY = New System.Windows.Forms.NumericUpDown()
        Me.LabelPickbox = New System.Windows.Forms.Label()
        Me.NumericPickbox = New System.Windows.Forms.NumericUpDown()
        Me.LabelGripSize = New System.Windows.Forms.Label()
        Me.NumericGripSize = New System.Windows.Forms.NumericUpDown()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabDisplay, Me.TabFiles, Me.TabDrafting, Me.TabSelection})
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(376, 232)
        Me.TabDisplay.Name = "TabDisplay"
        Me.TabDisplay.Text = "Display"
        Me.TabDisplay.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelBackground, Me.ButtonBackground, Me.LabelCrosshair, Me.ButtonCrosshair, Me.LabelCrosshairSize, Me.NumericCrosshairSize, Me.LabelArcSegments, Me.NumericArcSegments, Me.LabelPolySegments, Me.NumericPolySegments})
        Me.TabFiles.Name = "TabFiles"
        Me.TabFiles.Text = "Open and Save"
        Me.TabFiles.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckAutoSave, Me.LabelSaveMinutes, Me.NumericSaveMinutes, Me.CheckBackup, Me.LabelBackupExt, Me.TextBackupExt})
        Me.TabDrafting.Name = "TabDrafting"
        Me.TabDrafting.Text = "Drafting"
        Me.TabDrafting.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckSnapMarker, Me.CheckMagnet, Me.LabelSnapBox, Me.NumericSnapBox, Me.LabelAperture, Me.NumericAperture, Me.GroupGrid})
        Me.TabSelection.Name = "TabSelection"
        Me.TabSelection.Text = "Selection"
        Me.TabSelection.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelPickbox, Me.NumericPickbox, Me.LabelGripSize, Me.NumericGripSize})
        '
        'Display
        '
        Me.LabelBackground.Location = New System.Drawing.Point(12, 16) : Me.LabelBackground.Size = New System.Drawing.Size(200, 20)
        Me.LabelBackground.Name = "LabelBackground" : Me.LabelBackground.Text = "Model space background colour:"
        Me.ButtonBackground.Location = New System.Drawing.Point(250, 12) : Me.ButtonBackground.Size = New System.Drawing.Size(80, 24)
        Me.ButtonBackground.Name = "ButtonBackground" : Me.ButtonBackground.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabelCrosshair.Location = New System.Drawing.Point(12, 48) : Me.LabelCrosshair.Size = New System.Drawing.Size(200, 20)
        Me.LabelCrosshair.Name = "LabelCrosshair" : Me.LabelCrosshair.Text = "Crosshair colour:"
        Me.ButtonCrosshair.Location = New System.Drawing.Point(250, 44) : Me.ButtonCrosshair.Size = New System.Drawing.Size(80, 24)
        Me.ButtonCrosshair.Name = "ButtonCrosshair" : Me.ButtonCrosshair.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LabelCrosshairSize.Location = New System.Drawing.Point(12, 80) : Me.LabelCrosshairSize.Size = New System.Drawing.Size(200, 20)
        Me.LabelCrosshairSize.Name = "LabelCrosshairSize" : Me.LabelCrosshairSize.Text = "Crosshair size (% of screen):"
        Me.NumericCrosshairSize.Location = New System.Drawing.Point(250, 78) : Me.NumericCrosshairSize.Size = New System.Drawing.Size(80, 20)
        Me.NumericCrosshairSize.Name = "NumericCrosshairSize" : Me.NumericCrosshairSize.Minimum = 1 : Me.NumericCrosshairSize.Maximum = 100
        Me.LabelArcSegments.Location = New System.Drawing.Point(12, 112) : Me.LabelArcSegments.Size = New System.Drawing.Size(200, 20)
        Me.LabelArcSegments.Name = "LabelArcSegments" : Me.LabelArcSegments.Text = "Arc and circle segments:"
        Me.NumericArcSegments.Location = New System.Drawing.Point(250, 110) : Me.NumericArcSegments.Size = New System.Drawing.Size(80, 20)
        Me.NumericArcSegments.Name = "NumericArcSegments" : Me.NumericArcSegments.Minimum = 4 : Me.NumericArcSegments.Maximum = 1000
        Me.LabelPolySegments.Location = New System.Drawing.Point(12, 144) : Me.LabelPolySegments.Size = New System.Drawing.Size(200, 20)
        Me.LabelPolySegments.Name = "LabelPolySegments" : Me.LabelPolySegments.Text = "Segments per polyline curve:"
        Me.NumericPolySegments.Location = New System.Drawing.Point(250, 142) : Me.NumericPolySegments.Size = New System.Drawing.Size(80, 20)
        Me.NumericPolySegments.Name = "NumericPolySegments" : Me.NumericPolySegments.Minimum = 1 : Me.NumericPolySegments.Maximum = 1000
        '
        'Open and Save
        '
        Me.CheckAutoSave.Location = New System.Drawing.Point(12, 14) : Me.CheckAutoSave.Size = New System.Drawing.Size(220, 22)
        Me.CheckAutoSave.Name = "CheckAutoSave" : Me.CheckAutoSave.Text = "Automatic save"
        Me.LabelSaveMinutes.Location = New System.Drawing.Point(30, 44) : Me.LabelSaveMinutes.Size = New System.Drawing.Size(180, 20)
        Me.LabelSaveMinutes.Name = "LabelSaveMinutes" : Me.LabelSaveMinutes.Text = "Minutes between saves:"
        Me.NumericSaveMinutes.Location = New System.Drawing.Point(250, 42) : Me.NumericSaveMinutes.Size = New System.Drawing.Size(80, 20)
        Me.NumericSaveMinutes.Name = "NumericSaveMinutes" : Me.NumericSaveMinutes.Minimum = 1 : Me.NumericSaveMinutes.Maximum = 600
        Me.CheckBackup.Location = New System.Drawing.Point(12, 78) : Me.CheckBackup.Size = New System.Drawing.Size(300, 22)
        Me.CheckBackup.Name = "CheckBackup" : Me.CheckBackup.Text = "Create a backup copy with each save"
        Me.LabelBackupExt.Location = New System.Drawing.Point(30, 110) : Me.LabelBackupExt.Size = New System.Drawing.Size(180, 20)
        Me.LabelBackupExt.Name = "LabelBackupExt" : Me.LabelBackupExt.Text = "Backup file extension:"
        Me.TextBackupExt.Location = New System.Drawing.Point(250, 108) : Me.TextBackupExt.Size = New System.Drawing.Size(80, 20)
        Me.TextBackupExt.Name = "TextBackupExt"
        '
        'Drafting
        '
        Me.CheckSnapMarker.Location = New System.Drawing.Point(12, 12) : Me.CheckSnapMarker.Size = New System.Drawing.Size(220, 22)
        Me.CheckSnapMarker.Name = "CheckSnapMarker" : Me.CheckSnapMarker.Text = "Show the snap marker"
        Me.CheckMagnet.Location = New System.Drawing.Point(12, 36) : Me.CheckMagnet.Size = New System.Drawing.Size(220, 22)
        Me.CheckMagnet.Name = "CheckMagnet" : Me.CheckMagnet.Text = "Magnet"
        Me.LabelSnapBox.Location = New System.Drawing.Point(12, 66) : Me.LabelSnapBox.Size = New System.Drawing.Size(200, 20)
        Me.LabelSnapBox.Name = "LabelSnapBox" : Me.LabelSnapBox.Text = "Snap marker size (pixels):"
        Me.NumericSnapBox.Location = New System.Drawing.Point(250, 64) : Me.NumericSnapBox.Size = New System.Drawing.Size(80, 20)
        Me.NumericSnapBox.Name = "NumericSnapBox" : Me.NumericSnapBox.Minimum = 1 : Me.NumericSnapBox.Maximum = 50
        Me.LabelAperture.Location = New System.Drawing.Point(12, 94) : Me.LabelAperture.Size = New System.Drawing.Size(200, 20)
        Me.LabelAperture.Name = "LabelAperture" : Me.LabelAperture.Text = "Snap aperture size (pixels):"
        Me.NumericAperture.Location = New System.Drawing.Point(250, 92) : Me.NumericAperture.Size = New System.Drawing.Size(80, 20)
        Me.NumericAperture.Name = "NumericAperture" : Me.NumericAperture.Minimum = 1 : Me.NumericAperture.Maximum = 50
        Me.GroupGrid.Location = New System.Drawing.Point(8, 122) : Me.GroupGrid.Size = New System.Drawing.Size(352, 76)
        Me.GroupGrid.Name = "GroupGrid" : Me.GroupGrid.Text = "Snap and grid spacing of the drawing"
        Me.GroupGrid.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelGridX, Me.NumericGridX, Me.LabelGridY, Me.NumericGridY})
        Me.LabelGridX.Location = New System.Drawing.Point(8, 22) : Me.LabelGridX.Size = New System.Drawing.Size(200, 20)
        Me.LabelGridX.Name = "LabelGridX" : Me.LabelGridX.Text = "X spacing:"
        Me.NumericGridX.Location = New System.Drawing.Point(242, 20) : Me.NumericGridX.Size = New System.Drawing.Size(80, 20)
        Me.NumericGridX.Name = "NumericGridX" : Me.NumericGridX.DecimalPlaces = 3 : Me.NumericGridX.Minimum = 0.001D : Me.NumericGridX.Maximum = 1000000
        Me.LabelGridY.Location = New System.Drawing.Point(8, 48) : Me.LabelGridY.Size = New System.Drawing.Size(200, 20)
        Me.LabelGridY.Name = "LabelGridY" : Me.LabelGridY.Text = "Y spacing:"
        Me.NumericGridY.Location = New System.Drawing.Point(242, 46) : Me.NumericGridY.Size = New System.Drawing.Size(80, 20)
        Me.NumericGridY.Name = "NumericGridY" : Me.NumericGridY.DecimalPlaces = 3 : Me.NumericGridY.Minimum = 0.001D : Me.NumericGridY.Maximum = 1000000
        '
        'Selection
        '
        Me.LabelPickbox.Location = New System.Drawing.Point(12, 16) : Me.LabelPickbox.Size = New System.Drawing.Size(200, 20)
        Me.LabelPickbox.Name = "LabelPickbox" : Me.LabelPickbox.Text = "Pickbox size (pixels):"
        Me.NumericPickbox.Location = New System.Drawing.Point(250, 14) : Me.NumericPickbox.Size = New System.Drawing.Size(80, 20)
        Me.NumericPickbox.Name = "NumericPickbox" : Me.NumericPickbox.Minimum = 1 : Me.NumericPickbox.Maximum = 50
        Me.LabelGripSize.Location = New System.Drawing.Point(12, 48) : Me.LabelGripSize.Size = New System.Drawing.Size(200, 20)
        Me.LabelGripSize.Name = "LabelGripSize" : Me.LabelGripSize.Text = "Grip size (pixels):"
        Me.NumericGripSize.Location = New System.Drawing.Point(250, 46) : Me.NumericGripSize.Size = New System.Drawing.Size(80, 20)
        Me.NumericGripSize.Name = "NumericGripSize" : Me.NumericGripSize.Minimum = 1 : Me.NumericGripSize.Maximum = 50
        '
        'ButtonOK, ButtonCancel
        '
        Me.ButtonOK.Location = New System.Drawing.Point(220, 248) : Me.ButtonOK.Size = New System.Drawing.Size(80, 26)
        Me.ButtonOK.Name = "ButtonOK" : Me.ButtonOK.Text = "OK"
        Me.ButtonCancel.Location = New System.Drawing.Point(304, 248) : Me.ButtonCancel.Size = New System.Drawing.Size(80, 26)
        Me.ButtonCancel.Name = "ButtonCancel" : Me.ButtonCancel.Text = "Cancel"
        '
        'FormOptions
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(392, 282)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.Name = "FormOptions"
        Me.Text = "Options"
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabDisplay As System.Windows.Forms.TabPage
    Friend WithEvents TabFiles As System.Windows.Forms.TabPage
    Friend WithEvents TabDrafting As System.Windows.Forms.TabPage
    Friend WithEvents TabSelection As System.Windows.Forms.TabPage
    Friend WithEvents LabelBackground As System.Windows.Forms.Label
    Friend WithEvents ButtonBackground As System.Windows.Forms.Button
    Friend WithEvents LabelCrosshair As System.Windows.Forms.Label
    Friend WithEvents ButtonCrosshair As System.Windows.Forms.Button
    Friend WithEvents LabelCrosshairSize As System.Windows.Forms.Label
    Friend WithEvents NumericCrosshairSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelArcSegments As System.Windows.Forms.Label
    Friend WithEvents NumericArcSegments As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPolySegments As System.Windows.Forms.Label
    Friend WithEvents NumericPolySegments As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckAutoSave As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSaveMinutes As System.Windows.Forms.Label
    Friend WithEvents NumericSaveMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBackup As System.Windows.Forms.CheckBox
    Friend WithEvents LabelBackupExt As System.Windows.Forms.Label
    Friend WithEvents TextBackupExt As System.Windows.Forms.TextBox
    Friend WithEvents CheckSnapMarker As System.Windows.Forms.CheckBox
    Friend WithEvents CheckMagnet As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSnapBox As System.Windows.Forms.Label
    Friend WithEvents NumericSnapBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAperture As System.Windows.Forms.Label
    Friend WithEvents NumericAperture As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupGrid As System.Windows.Forms.GroupBox
    Friend WithEvents LabelGridX As System.Windows.Forms.Label
    Friend WithEvents NumericGridX As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelGridY As System.Windows.Forms.Label
    Friend WithEvents NumericGridY As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelPickbox As System.Windows.Forms.Label
    Friend WithEvents NumericPickbox As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelGripSize As System.Windows.Forms.Label
    Friend WithEvents NumericGripSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
