Partial Public Class SaveFileClass1
    ''' <summary>The filled arrow block of a dimension style: prefix and style name, as DimentionModule.CreateDimArrows builds it.</summary>
    Friend Const dim_arrows_prefix As String = DimentionModule.ADVANCE_STEEL
    Friend Const kapaliDosyaAcilamaz As String = "Error while reading a block insert: "
End Class
