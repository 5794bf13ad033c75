<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ArrayTabForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl() With {.Name = "TabControl1", .Dock = System.Windows.Forms.DockStyle.Fill}
        Me.TabArray = New System.Windows.Forms.TabPage() With {.Name = "TabArray", .Text = "Array", .BackColor = System.Drawing.Color.FromArgb(64, 64, 64), .ForeColor = System.Drawing.Color.White}
        Me.RadioRect = New System.Windows.Forms.RadioButton() With {.Name = "RadioRect", .Text = "Rectangular", .Location = New System.Drawing.Point(8, 8), .AutoSize = True, .Checked = True, .TabIndex = 0}
        Me.RadioPolar = New System.Windows.Forms.RadioButton() With {.Name = "RadioPolar", .Text = "Polar", .Location = New System.Drawing.Point(8, 32), .AutoSize = True, .TabIndex = 1}
        Me.LabelRows = New System.Windows.Forms.Label() With {.Name = "LabelRows", .Text = "Rows:", .Location = New System.Drawing.Point(110, 10), .AutoSize = True}
        Me.TextRows = New System.Windows.Forms.TextBox() With {.Name = "TextRows", .Text = "3", .Location = New System.Drawing.Point(190, 7), .Size = New System.Drawing.Size(50, 20), .TabIndex = 2}
        Me.LabelColumns = New System.Windows.Forms.Label() With {.Name = "LabelColumns", .Text = "Columns:", .Location = New System.Drawing.Point(110, 36), .AutoSize = True}
        Me.TextColumns = New System.Windows.Forms.TextBox() With {.Name = "TextColumns", .Text = "4", .Location = New System.Drawing.Point(190, 33), .Size = New System.Drawing.Size(50, 20), .TabIndex = 3}
        Me.LabelRowSpacing = New System.Windows.Forms.Label() With {.Name = "LabelRowSpacing", .Text = "Row spacing:", .Location = New System.Drawing.Point(250, 10), .AutoSize = True}
        Me.TextRowSpacing = New System.Windows.Forms.TextBox() With {.Name = "TextRowSpacing", .Text = "10", .Location = New System.Drawing.Point(340, 7), .Size = New System.Drawing.Size(60, 20), .TabIndex = 4}
        Me.LabelColumnSpacing = New System.Windows.Forms.Label() With {.Name = "LabelColumnSpacing", .Text = "Column spacing:", .Location = New System.Drawing.Point(250, 36), .AutoSize = True}
        Me.TextColumnSpacing = New System.Windows.Forms.TextBox() With {.Name = "TextColumnSpacing", .Text = "10", .Location = New System.Drawing.Point(340, 33), .Size = New System.Drawing.Size(60, 20), .TabIndex = 5}
        Me.LabelCount = New System.Windows.Forms.Label() With {.Name = "LabelCount", .Text = "Items:", .Location = New System.Drawing.Point(410, 10), .AutoSize = True}
        Me.TextCount = New System.Windows.Forms.TextBox() With {.Name = "TextCount", .Text = "6", .Location = New System.Drawing.Point(480, 7), .Size = New System.Drawing.Size(50, 20), .TabIndex = 6}
        Me.LabelFill = New System.Windows.Forms.Label() With {.Name = "LabelFill", .Text = "Fill angle:", .Location = New System.Drawing.Point(410, 36), .AutoSize = True}
        Me.TextFill = New System.Windows.Forms.TextBox() With {.Name = "TextFill", .Text = "360", .Location = New System.Drawing.Point(480, 33), .Size = New System.Drawing.Size(50, 20), .TabIndex = 7}
        Me.LabelCenter = New System.Windows.Forms.Label() With {.Name = "LabelCenter", .Text = "Center X, Y:", .Location = New System.Drawing.Point(540, 10), .AutoSize = True}
        Me.TextCenterX = New System.Windows.Forms.TextBox() With {.Name = "TextCenterX", .Text = "0", .Location = New System.Drawing.Point(620, 7), .Size = New System.Drawing.Size(60, 20), .TabIndex = 8}
        Me.TextCenterY = New System.Windows.Forms.TextBox() With {.Name = "TextCenterY", .Text = "0", .Location = New System.Drawing.Point(686, 7), .Size = New System.Drawing.Size(60, 20), .TabIndex = 9}
        Me.ButtonPickCenter = New System.Windows.Forms.Button() With {.Name = "ButtonPickCenter", .Text = "Pick center", .ForeColor = System.Drawing.Color.Black, .Location = New System.Drawing.Point(620, 32), .Size = New System.Drawing.Size(126, 23), .TabIndex = 10}
        Me.ButtonFinish = New System.Windows.Forms.Button() With {.Name = "ButtonFinish", .Text = "OK", .ForeColor = System.Drawing.Color.Black, .Location = New System.Drawing.Point(760, 6), .Size = New System.Drawing.Size(75, 23), .TabIndex = 11}
        Me.ButtonClose = New System.Windows.Forms.Button() With {.Name = "ButtonClose", .Text = "Close", .ForeColor = System.Drawing.Color.Black, .Location = New System.Drawing.Point(760, 32), .Size = New System.Drawing.Size(75, 23), .TabIndex = 12}
        Me.TabArray.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioRect, Me.RadioPolar, Me.LabelRows, Me.TextRows, Me.LabelColumns, Me.TextColumns, Me.LabelRowSpacing, Me.TextRowSpacing, Me.LabelColumnSpacing, Me.TextColumnSpacing, Me.LabelCount, Me.TextCount, Me.LabelFill, Me.TextFill, Me.LabelCenter, Me.TextCenterX, Me.TextCenterY, Me.ButtonPickCenter, Me.ButtonFinish, Me.ButtonClose})
        Me.TabControl1.Controls.Add(Me.TabArray)
        Me.SuspendLayout()
        '
        'ArrayTabForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(860, 124)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "ArrayTabForm"
        Me.Text = "ArrayTabForm"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabArray As System.Windows.Forms.TabPage
    Friend WithEvents RadioRect As System.Windows.Forms.RadioButton
    Friend WithEvents RadioPolar As System.Windows.Forms.RadioButton
    Friend WithEvents LabelRows As System.Windows.Forms.Label
    Friend WithEvents TextRows As System.Windows.Forms.TextBox
    Friend WithEvents LabelColumns As System.Windows.Forms.Label
    Friend WithEvents TextColumns As System.Windows.Forms.TextBox
    Friend WithEvents LabelRowSpacing As System.Windows.Forms.Label
    Friend WithEvents TextRowSpacing As System.Windows.Forms.TextBox
    Friend WithEvents LabelColumnSpacing As System.Windows.Forms.Label
    Friend WithEvents TextColumnSpacing As System.Windows.Forms.TextBox
    Friend WithEvents LabelCount As System.Windows.Forms.Label
    Friend WithEvents TextCount As System.Windows.Forms.TextBox
    Friend WithEvents LabelFill As System.Windows.Forms.Label
    Friend WithEvents TextFill As System.Windows.Forms.TextBox
    Friend WithEvents LabelCenter As System.Windows.Forms.Label
    Friend WithEvents TextCenterX As System.Windows.Forms.TextBox
    Friend WithEvents TextCenterY As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPickCenter As System.Windows.Forms.Button
    Friend WithEvents ButtonFinish As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
