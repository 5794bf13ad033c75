Namespace App
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MultiLineForm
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
        Me.LabelStyles = New System.Windows.Forms.Label() With {.Name = "LabelStyles", .Text = "Styles:", .Location = New System.Drawing.Point(8, 8), .AutoSize = True}
        Me.ListStyles = New System.Windows.Forms.ListBox() With {.Name = "ListStyles", .Location = New System.Drawing.Point(8, 26), .Size = New System.Drawing.Size(150, 147), .IntegralHeight = False, .TabIndex = 0}
        Me.TextName = New System.Windows.Forms.TextBox() With {.Name = "TextName", .Location = New System.Drawing.Point(8, 180), .Size = New System.Drawing.Size(150, 20), .TabIndex = 1}
        Me.ButtonNew = New System.Windows.Forms.Button() With {.Name = "ButtonNew", .Text = "New", .Location = New System.Drawing.Point(8, 206), .Size = New System.Drawing.Size(72, 24), .TabIndex = 2}
        Me.ButtonDelete = New System.Windows.Forms.Button() With {.Name = "ButtonDelete", .Text = "Delete", .Location = New System.Drawing.Point(86, 206), .Size = New System.Drawing.Size(72, 24), .TabIndex = 3}
        Me.ButtonSetCurrent = New System.Windows.Forms.Button() With {.Name = "ButtonSetCurrent", .Text = "Set Current", .Location = New System.Drawing.Point(8, 236), .Size = New System.Drawing.Size(150, 24), .TabIndex = 4}
        Me.LabelCurrent = New System.Windows.Forms.Label() With {.Name = "LabelCurrent", .Location = New System.Drawing.Point(8, 268), .Size = New System.Drawing.Size(150, 16)}
        Me.LabelElements = New System.Windows.Forms.Label() With {.Name = "LabelElements", .Text = "Elements:", .Location = New System.Drawing.Point(170, 8), .AutoSize = True}
        Me.ListElements = New System.Windows.Forms.ListView() With {.Name = "ListElements", .Location = New System.Drawing.Point(170, 26), .Size = New System.Drawing.Size(300, 110), .View = System.Windows.Forms.View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .TabIndex = 5}
        Me.TextOffset = New System.Windows.Forms.TextBox() With {.Name = "TextOffset", .Location = New System.Drawing.Point(170, 142), .Size = New System.Drawing.Size(60, 20), .TabIndex = 6}
        Me.ComboColor = New System.Windows.Forms.ComboBox() With {.Name = "ComboColor", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(236, 142), .Size = New System.Drawing.Size(100, 21), .TabIndex = 7}
        Me.ComboLineType = New System.Windows.Forms.ComboBox() With {.Name = "ComboLineType", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(342, 142), .Size = New System.Drawing.Size(128, 21), .TabIndex = 8}
        Me.ButtonAdd = New System.Windows.Forms.Button() With {.Name = "ButtonAdd", .Text = "Add", .Location = New System.Drawing.Point(170, 168), .Size = New System.Drawing.Size(72, 24), .TabIndex = 9}
        Me.ButtonRemove = New System.Windows.Forms.Button() With {.Name = "ButtonRemove", .Text = "Remove", .Location = New System.Drawing.Point(248, 168), .Size = New System.Drawing.Size(72, 24), .TabIndex = 10}
        Me.CheckCapLineStart = New System.Windows.Forms.CheckBox() With {.Name = "CheckCapLineStart", .Text = "Line cap start", .Location = New System.Drawing.Point(170, 200), .AutoSize = True, .TabIndex = 11}
        Me.CheckCapLineEnd = New System.Windows.Forms.CheckBox() With {.Name = "CheckCapLineEnd", .Text = "Line cap end", .Location = New System.Drawing.Point(320, 200), .AutoSize = True, .TabIndex = 12}
        Me.CheckCapArcStart = New System.Windows.Forms.CheckBox() With {.Name = "CheckCapArcStart", .Text = "Arc cap start", .Location = New System.Drawing.Point(170, 222), .AutoSize = True, .TabIndex = 13}
        Me.CheckCapArcEnd = New System.Windows.Forms.CheckBox() With {.Name = "CheckCapArcEnd", .Text = "Arc cap end", .Location = New System.Drawing.Point(320, 222), .AutoSize = True, .TabIndex = 14}
        Me.CheckJoints = New System.Windows.Forms.CheckBox() With {.Name = "CheckJoints", .Text = "Display joints", .Location = New System.Drawing.Point(170, 244), .AutoSize = True, .TabIndex = 15}
        Me.LabelJustification = New System.Windows.Forms.Label() With {.Name = "LabelJustification", .Text = "Justification:", .Location = New System.Drawing.Point(170, 272), .AutoSize = True}
        Me.ComboJustification = New System.Windows.Forms.ComboBox() With {.Name = "ComboJustification", .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(250, 268), .Size = New System.Drawing.Size(80, 21), .TabIndex = 16}
        Me.LabelScale = New System.Windows.Forms.Label() With {.Name = "LabelScale", .Text = "Scale:", .Location = New System.Drawing.Point(340, 272), .AutoSize = True}
        Me.TextScale = New System.Windows.Forms.TextBox() With {.Name = "TextScale", .Location = New System.Drawing.Point(382, 268), .Size = New System.Drawing.Size(88, 20), .TabIndex = 17}
        Me.ButtonOK = New System.Windows.Forms.Button() With {.Name = "ButtonOK", .Text = "OK", .Location = New System.Drawing.Point(395, 300), .Size = New System.Drawing.Size(75, 24), .TabIndex = 18, .DialogResult = System.Windows.Forms.DialogResult.OK}
        Me.ListElements.Columns.Add("Offset", 70)
        Me.ListElements.Columns.Add("Color", 100)
        Me.ListElements.Columns.Add("Linetype", 110)
        Me.ComboJustification.Items.AddRange(New Object() {"Top", "Zero", "Bottom"})
        Me.SuspendLayout()
        '
        'MultiLineForm
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 334)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelStyles, Me.ListStyles, Me.TextName, Me.ButtonNew, Me.ButtonDelete, Me.ButtonSetCurrent, Me.LabelCurrent, Me.LabelElements, Me.ListElements, Me.TextOffset, Me.ComboColor, Me.ComboLineType, Me.ButtonAdd, Me.ButtonRemove, Me.CheckCapLineStart, Me.CheckCapLineEnd, Me.CheckCapArcStart, Me.CheckCapArcEnd, Me.CheckJoints, Me.LabelJustification, Me.ComboJustification, Me.LabelScale, Me.TextScale, Me.ButtonOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "MultiLineForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Multiline Style"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents LabelStyles As System.Windows.Forms.Label
    Friend WithEvents ListStyles As System.Windows.Forms.ListBox
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonNew As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonSetCurrent As System.Windows.Forms.Button
    Friend WithEvents LabelCurrent As System.Windows.Forms.Label
    Friend WithEvents LabelElements As System.Windows.Forms.Label
    Friend WithEvents ListElements As System.Windows.Forms.ListView
    Friend WithEvents TextOffset As System.Windows.Forms.TextBox
    Friend WithEvents ComboColor As System.Windows.Forms.ComboBox
    Friend WithEvents ComboLineType As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents CheckCapLineStart As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCapLineEnd As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCapArcStart As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCapArcEnd As System.Windows.Forms.CheckBox
    Friend WithEvents CheckJoints As System.Windows.Forms.CheckBox
    Friend WithEvents LabelJustification As System.Windows.Forms.Label
    Friend WithEvents ComboJustification As System.Windows.Forms.ComboBox
    Friend WithEvents LabelScale As System.Windows.Forms.Label
    Friend WithEvents TextScale As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
End Namespace
