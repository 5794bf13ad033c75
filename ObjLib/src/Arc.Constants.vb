''' <summary>The texts of Arc's entity listing.</summary>
Partial Public Class Arc
    ''' <summary>
    ''' The labels start with two spaces so they indent under the "ARC" header line.
    ''' </summary>
    Friend Const nesneBilgisi As String = "ARC" & vbCrLf, printLayer As String = "  Layer: ", printcenter As String = "  Center: "
    Friend Const printradius As String = "  Radius: ", printStartAngle As String = "  Start angle: ", printEndAngle As String = "  End angle: "
End Class
