<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SnapGridSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl() With {.Name = "TabControl1", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(380, 250), .TabIndex = 0}
        Me.TabSnapGrid = New System.Windows.Forms.TabPage() With {.Name = "TabSnapGrid", .Text = "Snap and Grid", .UseVisualStyleBackColor = True}
        Me.TabPolar = New System.Windows.Forms.TabPage() With {.Name = "TabPolar", .Text = "Polar Tracking", .UseVisualStyleBackColor = True}
        Me.TabObjectSnap = New System.Windows.Forms.TabPage() With {.Name = "TabObjectSnap", .Text = "Object Snap", .UseVisualStyleBackColor = True}
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabSnapGrid, Me.TabPolar, Me.TabObjectSnap})
        Me.CheckSnap = New System.Windows.Forms.CheckBox() With {.Name = "CheckSnap", .Text = "Snap On (F9)", .Location = New System.Drawing.Point(10, 12), .AutoSize = True, .TabIndex = 0}
        Me.CheckGrid = New System.Windows.Forms.CheckBox() With {.Name = "CheckGrid", .Text = "Grid On (F7)", .Location = New System.Drawing.Point(190, 12), .AutoSize = True, .TabIndex = 1}
        Me.LabelGridX = New System.Windows.Forms.Label() With {.Name = "LabelGridX", .Text = "Snap and grid X spacing:", .Location = New System.Drawing.Point(10, 48), .AutoSize = True}
        Me.TextGridX = New System.Windows.Forms.TextBox() With {.Name = "TextGridX", .Location = New System.Drawing.Point(190, 45), .Size = New System.Drawing.Size(80, 20), .TabIndex = 2}
        Me.LabelGridY = New System.Windows.Forms.Label() With {.Name = "LabelGridY", .Text = "Snap and grid Y spacing:", .Location = New System.Drawing.Point(10, 76), .AutoSize = True}
        Me.TextGridY = New System.Windows.Forms.TextBox() With {.Name = "TextGridY", .Location = New System.Drawing.Point(190, 73), .Size = New System.Drawing.Size(80, 20), .TabIndex = 3}
        Me.LabelMajor = New System.Windows.Forms.Label() With {.Name = "LabelMajor", .Text = "Major line every:", .Location = New System.Drawing.Point(10, 104), .AutoSize = True}
        Me.TextMajor = New System.Windows.Forms.TextBox() With {.Name = "TextMajor", .Location = New System.Drawing.Point(190, 101), .Size = New System.Drawing.Size(80, 20), .TabIndex = 4}
        Me.LabelGridType = New System.Windows.Forms.Label() With {.Name = "LabelGridType", .Text = "Grid style:", .Location = New System.Drawing.Point(10, 132), .AutoSize = True}
        Me.ComboGridType = New System.Windows.Forms.ComboBox() With {.Name = "ComboGridType", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(190, 129), .Size = New System.Drawing.Size(120, 21), .TabIndex = 5}
        Me.ComboGridType.Items.AddRange(New Object() {"Dots", "Lines", "Crosses"})
        Me.TabSnapGrid.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckSnap, Me.CheckGrid, Me.LabelGridX, Me.TextGridX, Me.LabelGridY, Me.TextGridY, Me.LabelMajor, Me.TextMajor, Me.LabelGridType, Me.ComboGridType})
        Me.CheckPolar = New System.Windows.Forms.CheckBox() With {.Name = "CheckPolar", .Text = "Polar Tracking On (F10)", .Location = New System.Drawing.Point(10, 12), .AutoSize = True, .TabIndex = 0}
        Me.CheckOrtho = New System.Windows.Forms.CheckBox() With {.Name = "CheckOrtho", .Text = "Ortho On (F8)", .Location = New System.Drawing.Point(190, 12), .AutoSize = True, .TabIndex = 1}
        Me.LabelIncrement = New System.Windows.Forms.Label() With {.Name = "LabelIncrement", .Text = "Increment angle:", .Location = New System.Drawing.Point(10, 48), .AutoSize = True}
        Me.ComboIncrement = New System.Windows.Forms.ComboBox() With {.Name = "ComboIncrement", .Location = New System.Drawing.Point(190, 45), .Size = New System.Drawing.Size(80, 21), .TabIndex = 2}
        Me.ComboIncrement.Items.AddRange(New Object() {"90", "45", "30", "22.5", "18", "15", "10", "5"})
        Me.TabPolar.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckPolar, Me.CheckOrtho, Me.LabelIncrement, Me.ComboIncrement})
        Me.CheckOsnap = New System.Windows.Forms.CheckBox() With {.Name = "CheckOsnap", .Text = "Object Snap On (F3)", .Location = New System.Drawing.Point(10, 12), .AutoSize = True, .TabIndex = 0}
        Me.CheckOtrack = New System.Windows.Forms.CheckBox() With {.Name = "CheckOtrack", .Text = "Object Snap Tracking On (F11)", .Location = New System.Drawing.Point(190, 12), .AutoSize = True, .TabIndex = 1}
        Me.CheckEndpoint = New System.Windows.Forms.CheckBox() With {.Name = "CheckEndpoint", .Text = "Endpoint", .Location = New System.Drawing.Point(10, 44), .AutoSize = True, .TabIndex = 2}
        Me.CheckMidpoint = New System.Windows.Forms.CheckBox() With {.Name = "CheckMidpoint", .Text = "Midpoint", .Location = New System.Drawing.Point(10, 68), .AutoSize = True, .TabIndex = 3}
        Me.CheckCenter = New System.Windows.Forms.CheckBox() With {.Name = "CheckCenter", .Text = "Center", .Location = New System.Drawing.Point(10, 92), .AutoSize = True, .TabIndex = 4}
        Me.CheckNode = New System.Windows.Forms.CheckBox() With {.Name = "CheckNode", .Text = "Node", .Location = New System.Drawing.Point(10, 116), .AutoSize = True, .TabIndex = 5}
        Me.CheckQuadrant = New System.Windows.Forms.CheckBox() With {.Name = "CheckQuadrant", .Text = "Quadrant", .Location = New System.Drawing.Point(10, 140), .AutoSize = True, .TabIndex = 6}
        Me.CheckIntersection = New System.Windows.Forms.CheckBox() With {.Name = "CheckIntersection", .Text = "Intersection", .Location = New System.Drawing.Point(10, 164), .AutoSize = True, .TabIndex = 7}
        Me.CheckExtension = New System.Windows.Forms.CheckBox() With {.Name = "CheckExtension", .Text = "Extension", .Location = New System.Drawing.Point(190, 44), .AutoSize = True, .TabIndex = 8}
        Me.CheckInsertion = New System.Windows.Forms.CheckBox() With {.Name = "CheckInsertion", .Text = "Insertion", .Location = New System.Drawing.Point(190, 68), .AutoSize = True, .TabIndex = 9}
        Me.CheckPerpendicular = New System.Windows.Forms.CheckBox() With {.Name = "CheckPerpendicular", .Text = "Perpendicular", .Location = New System.Drawing.Point(190, 92), .AutoSize = True, .TabIndex = 10}
        Me.CheckTangent = New System.Windows.Forms.CheckBox() With {.Name = "CheckTangent", .Text = "Tangent", .Location = New System.Drawing.Point(190, 116), .AutoSize = True, .TabIndex = 11}
        Me.CheckNearest = New System.Windows.Forms.CheckBox() With {.Name = "CheckNearest", .Text = "Nearest", .Location = New System.Drawing.Point(190, 140), .AutoSize = True, .TabIndex = 12}
        Me.CheckParallel = New System.Windows.Forms.CheckBox() With {.Name = "CheckParallel", .Text = "Parallel", .Location = New System.Drawing.Point(190, 164), .AutoSize = True, .TabIndex = 13}
        Me.TabObjectSnap.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckOsnap, Me.CheckOtrack, Me.CheckEndpoint, Me.CheckMidpoint, Me.CheckCenter, Me.CheckNode, Me.CheckQuadrant, Me.CheckIntersection, Me.CheckExtension, Me.CheckInsertion, Me.CheckPerpendicular, Me.CheckTangent, Me.CheckNearest, Me.CheckParallel})
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(236, 270), .Size = New System.Drawing.Size(75, 24), .TabIndex = 1}
        Me.ButtonCancel = New System.Windows.Forms.Button() With {.Name = "ButtonCancel", .Text = "Cancel", .Location = New System.Drawing.Point(317, 270), .Size = New System.Drawing.Size(75, 24), .TabIndex = 2, .DialogResult = System.Windows.Forms.DialogResult.Cancel}
        Me.SuspendLayout()
        '
        'SnapGridSetting
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 306)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.ButtonOK, Me.ButtonCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SnapGridSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drafting Settings"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabSnapGrid As System.Windows.Forms.TabPage
    Friend WithEvents TabPolar As System.Windows.Forms.TabPage
    Friend WithEvents TabObjectSnap As System.Windows.Forms.TabPage
    Friend WithEvents CheckSnap As System.Windows.Forms.CheckBox
    Friend WithEvents CheckGrid As System.Windows.Forms.CheckBox
    Friend WithEvents LabelGridX As System.Windows.Forms.Label
    Friend WithEvents TextGridX As System.Windows.Forms.TextBox
    Friend WithEvents LabelGridY As System.Windows.Forms.Label
    Friend WithEvents TextGridY As System.Windows.Forms.TextBox
    Friend WithEvents LabelMajor As System.Windows.Forms.Label
    Friend WithEvents TextMajor As System.Windows.Forms.TextBox
    Friend WithEvents LabelGridType As System.Windows.Forms.Label
    Friend WithEvents ComboGridType As System.Windows.Forms.ComboBox
    Friend WithEvents CheckPolar As System.Windows.Forms.CheckBox
    Friend WithEvents CheckOrtho As System.Windows.Forms.CheckBox
    Friend WithEvents LabelIncrement As System.Windows.Forms.Label
    Friend WithEvents ComboIncrement As System.Windows.Forms.ComboBox
    Friend WithEvents CheckOsnap As System.Windows.Forms.CheckBox
    Friend WithEvents CheckOtrack As System.Windows.Forms.CheckBox
    Friend WithEvents CheckEndpoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckMidpoint As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCenter As System.Windows.Forms.CheckBox
    Friend WithEvents CheckNode As System.Windows.Forms.CheckBox
    Friend WithEvents CheckQuadrant As System.Windows.Forms.CheckBox
    Friend WithEvents CheckIntersection As System.Windows.Forms.CheckBox
    Friend WithEvents CheckExtension As System.Windows.Forms.CheckBox
    Friend WithEvents CheckInsertion As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPerpendicular As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTangent As System.Windows.Forms.CheckBox
    Friend WithEvents CheckNearest As System.Windows.Forms.CheckBox
    Friend WithEvents CheckParallel As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
