' Partial Windows Forms dialog that declares the controls for editing dimension style options:
' text appearance, angular and linear unit formatting, center marks, extension lines and an OpenTK
' preview surface. The constructor must run InitializeComponent before any control is touched.
' Dispose releases the designer's component container before the base form tears down.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers on these controls be attached with Handles clauses rather
    ''' than AddHandler.
    ''' </summary>
    Friend WithEvents GroupBoxTextAppearance As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTextTextHeight As System.Windows.Forms.Label
    Friend WithEvents TextBoxTextHeight As System.Windows.Forms.TextBox
    Friend WithEvents LabelTextTextColor As System.Windows.Forms.Label
    Friend WithEvents ComboTextColor As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTextTextStyle As System.Windows.Forms.Label
    Friend WithEvents ComboTextStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelOverallScale As System.Windows.Forms.Label
    Friend WithEvents TextUnitOverallScale As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Angular settings pair a unit-format combo with a precision combo and a suppress check box.
    ''' </summary>
    Friend WithEvents GroupBoxAngularDimention As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxAngularSupress As System.Windows.Forms.CheckBox
    Friend WithEvents LabelAngularPrecision As System.Windows.Forms.Label
    Friend WithEvents ComboAngularPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAngularUnitFormat As System.Windows.Forms.Label
    Friend WithEvents ComboAngularUnit As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The linear unit controls, despite their Text prefix, are mostly combo boxes (format,
    ''' precision, decimal separator) alongside text boxes for round-off, prefix, suffix and
    ''' measurement scale.
    ''' </summary>
    Friend WithEvents GroupBoxUnitTextAppearance As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxTextSupress As System.Windows.Forms.CheckBox
    Friend WithEvents LabelUnitMeasurementScale As System.Windows.Forms.Label
    Friend WithEvents TextUnitMeasurementScale As System.Windows.Forms.TextBox
    Friend WithEvents LabelUnitSuffix As System.Windows.Forms.Label
    Friend WithEvents TextUnitSuffix As System.Windows.Forms.TextBox
    Friend WithEvents LabelUnitPrefix As System.Windows.Forms.Label
    Friend WithEvents TextUnitPrefix As System.Windows.Forms.TextBox
    Friend WithEvents LabelUnitDecimalSeperator As System.Windows.Forms.Label
    Friend WithEvents ComboUnitDecimalSep As System.Windows.Forms.ComboBox
    Friend WithEvents LabelUnitRoundOff As System.Windows.Forms.Label
    Friend WithEvents TextUnitRoundOff As System.Windows.Forms.TextBox
    Friend WithEvents LabelUnitPrecision As System.Windows.Forms.Label
    Friend WithEvents TextUnitPrecision As System.Windows.Forms.ComboBox
    Friend WithEvents LabelUnitUnitFormat As System.Windows.Forms.Label
    Friend WithEvents TextUnitFormat As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Three radio buttons choose the center mark style: line, mark or none.
    ''' </summary>
    Friend WithEvents RadioButtonCenterMarkLine As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCenterMarkMark As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCenterMarkNone As System.Windows.Forms.RadioButton
    Friend WithEvents LabelExtentionLinesExtent As System.Windows.Forms.Label
    Friend WithEvents TextExtLineExtent As System.Windows.Forms.TextBox
    Friend WithEvents LabelPreview As System.Windows.Forms.Label
    ''' <summary>
    ''' The OpenGL control behind the preview label draws the dimension preview.
    ''' </summary>
    Friend WithEvents SimpleOpenGlControl1 As OpenTK.GLControl

    ''' <summary>
    ''' The dimension style whose values this dialog edits.
    ''' </summary>
    Private dimStyle As DimensionStyle
    ''' <summary>
    ''' Starts False for each new dialog instance, marking no edits made yet.
    ''' </summary>
    Private isChanged As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components can be Nothing when the designer created no component-based items, so it
            ' is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
