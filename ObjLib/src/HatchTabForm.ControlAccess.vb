Partial Public Class HatchTabForm
    ''' <summary>
    ''' These accessors give code outside the form the designer's hatch pattern, angle and scale
    ''' combo boxes.
    ''' </summary>
    Public Function ControlHatchPattern() As ToolStripComboBox
        Return ToolHatchHatchPattern
    End Function
    Public Function ControlFHattchAngle() As ToolStripComboBox
        Return ToolHatchHatchAngle
    End Function
    Public Function ControlHatcScale() As ToolStripComboBox
        Return ToolHatchHatchScale
    End Function
End Class
