Partial Public Class DimentionModule
    ' Arrow block names are these prefixes followed by the dimension style name (DimentionOption compares the same words).
    Friend Const ADVANCE_STEEL As String = "_ClosedFilled", DWT_Detail_Num As String = "_ClosedBlank", Accent1 As String = "_Dot"
    Friend Const Point_symbol As String = "_PointSymbol", Breakline_Symbol As String = "_BreakLineSymbol"
    Friend Const Visibility_Gap_Symbol As String = "_VisibilityGapSymbol", Section_Symbol As String = "_SectionSymbol"
End Class
