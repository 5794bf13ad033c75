Partial Public Class FontEdit
    ''' <summary>An empty text box or style name; the style then falls back to "Standard".</summary>
    Friend Const StyleDef As String = ""
    Friend Const popupFontAyar As String = "Tahoma"
End Class
