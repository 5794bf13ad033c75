<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class LayerForm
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
        Me.ListLayers = New System.Windows.Forms.ListView() With {.Name = "ListLayers", .Location = New System.Drawing.Point(12, 12), .Size = New System.Drawing.Size(460, 260), .View = System.Windows.Forms.View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .TabIndex = 0}
        Me.ColumnName = New System.Windows.Forms.ColumnHeader() With {.Text = "Name", .Width = 150}
        Me.ColumnOn = New System.Windows.Forms.ColumnHeader() With {.Text = "On", .Width = 50}
        Me.ColumnFreeze = New System.Windows.Forms.ColumnHeader() With {.Text = "Frozen", .Width = 55}
        Me.ColumnLock = New System.Windows.Forms.ColumnHeader() With {.Text = "Locked", .Width = 55}
        Me.ColumnColor = New System.Windows.Forms.ColumnHeader() With {.Text = "Color", .Width = 60}
        Me.ColumnCurrent = New System.Windows.Forms.ColumnHeader() With {.Text = "Current", .Width = 60}
        Me.ListLayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnName, Me.ColumnOn, Me.ColumnFreeze, Me.ColumnLock, Me.ColumnColor, Me.ColumnCurrent})
        Me.LabelName = New System.Windows.Forms.Label() With {.Name = "LabelName", .Text = "Name:", .Location = New System.Drawing.Point(12, 285), .AutoSize = True}
        Me.TextName = New System.Windows.Forms.TextBox() With {.Name = "TextName", .Location = New System.Drawing.Point(60, 282), .Size = New System.Drawing.Size(170, 20), .TabIndex = 1}
        Me.ButtonNew = New System.Windows.Forms.Button() With {.Name = "ButtonNew", .Text = "New", .Location = New System.Drawing.Point(240, 280), .Size = New System.Drawing.Size(75, 24), .TabIndex = 2}
        Me.ButtonRename = New System.Windows.Forms.Button() With {.Name = "ButtonRename", .Text = "Rename", .Location = New System.Drawing.Point(320, 280), .Size = New System.Drawing.Size(75, 24), .TabIndex = 3}
        Me.ButtonCurrent = New System.Windows.Forms.Button() With {.Name = "ButtonCurrent", .Text = "Set current", .Location = New System.Drawing.Point(400, 280), .Size = New System.Drawing.Size(75, 24), .TabIndex = 4}
        Me.ButtonOn = New System.Windows.Forms.Button() With {.Name = "ButtonOn", .Text = "On/Off", .Location = New System.Drawing.Point(12, 314), .Size = New System.Drawing.Size(90, 24), .TabIndex = 5}
        Me.ButtonFreeze = New System.Windows.Forms.Button() With {.Name = "ButtonFreeze", .Text = "Freeze/Thaw", .Location = New System.Drawing.Point(108, 314), .Size = New System.Drawing.Size(90, 24), .TabIndex = 6}
        Me.ButtonLock = New System.Windows.Forms.Button() With {.Name = "ButtonLock", .Text = "Lock/Unlock", .Location = New System.Drawing.Point(204, 314), .Size = New System.Drawing.Size(90, 24), .TabIndex = 7}
        Me.ButtonClose = New System.Windows.Forms.Button() With {.Name = "ButtonClose", .Text = "Close", .Location = New System.Drawing.Point(400, 314), .Size = New System.Drawing.Size(75, 24), .TabIndex = 8}
        Me.SuspendLayout()
        '
        'LayerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 350)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListLayers, Me.LabelName, Me.TextName, Me.ButtonNew, Me.ButtonRename, Me.ButtonCurrent, Me.ButtonOn, Me.ButtonFreeze, Me.ButtonLock, Me.ButtonClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "LayerForm"
        Me.ShowInTaskbar = False
        Me.Text = "Layer Properties Manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents ListLayers As System.Windows.Forms.ListView
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnOn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFreeze As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnLock As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnColor As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnCurrent As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonNew As System.Windows.Forms.Button
    Friend WithEvents ButtonRename As System.Windows.Forms.Button
    Friend WithEvents ButtonCurrent As System.Windows.Forms.Button
    Friend WithEvents ButtonOn As System.Windows.Forms.Button
    Friend WithEvents ButtonFreeze As System.Windows.Forms.Button
    Friend WithEvents ButtonLock As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
End Class
