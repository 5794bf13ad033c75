Partial Public Class TesisatPriz
    ''' <summary>Attribute name of a block text that is not an attribute.</summary>
    Friend Const ATT_NONE As String = ""
    Friend Const ARMATUR_PRIZ_064 As String = "Priz_064.dxf", ARMATUR_PRIZ_034 As String = "Priz_034.dxf", ARMATUR_PRIZ_044 As String = "Priz_044.dxf"
End Class
