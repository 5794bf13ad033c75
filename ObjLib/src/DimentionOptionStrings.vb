''' <summary>
''' Texts and names the dimension-style dialog (DimentionOption.Lists) uses: colour list labels, the arrow block name
''' prefixes that DimentionModule.CreateDimArrows gives each style's arrows, the two built-in style names, the preview's
''' number format and the layer the preview draws on.
''' </summary>
Public NotInheritable Class LanguageStrings
    Public Const DefaultString As String = ""
    Public Const By_layerString As String = "ByLayer", By_blockString As String = "ByBlock"
    Public Const per_colorString As String = "Red", percolorP1String As String = "Yellow", percolorP2String As String = "Green"
    Public Const percolorP3String As String = "Cyan", percolorP4String As String = "Blue", percolorP5String As String = "Magenta"
    Public Const percolorP6String As String = "White", percolorP7String As String = "Gray", percolorP8String As String = "Light gray"
    Public Const ClosedFilledArrowString As String = DimentionModule.ADVANCE_STEEL, clsoedBlankArrowString As String = DimentionModule.DWT_Detail_Num
    Public Const OpenArrowString As String = DimentionModule.Accent1, ObliqueArrowString As String = Layers.Hidden
    Public Const StandardString As String = Layers.Standard, ISO25String As String = Layers.HighLevel
    Public Const LinearstyleDimFormatString As String = "0.00"
    Public Const ByLayerSpecialTerm As String = "0"
End Class

''' <summary>Texts and names of DimentionOption.ArrowsUnits: arrowhead labels, arrow block name prefixes, decimal separators, new style names.</summary>
Public NotInheritable Class OkunaDegerler
    Public NotInheritable Class okunanDegerler
        Public Const DotFilled As String = "Closed filled", DotOpen As String = "Closed blank", DotOpen30 As String = "Open 30"
        Public Const DotOriginIndicator As String = "Dot", DotOriginIndicator2 As String = "Oblique", DotOriginIndicator3 As String = "Origin indicator"
        Public Const CustomBlock As String = "User arrow", ScaleFactorText As String = ""
        Public Const CizgiEkstra1 As String = DimentionModule.ADVANCE_STEEL, CizgiEkstra2 As String = DimentionModule.DWT_Detail_Num
        Public Const CizgiEkstra3 As String = DimentionModule.Accent1, CizgiEkstra4 As String = Layers.Hidden
        Public Const Period As String = "Period (.)", Comma As String = "Comma (,)", Space As String = "Space"
        Public Const Dimstilname As String = "Dimstyle", FixedText As String = Layers.Standard
    End Class
End Class
