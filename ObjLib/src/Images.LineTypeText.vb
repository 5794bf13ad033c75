Partial Public Class Images
    ''' <summary>Draws the text elements of the outline's line type.</summary>
    Friend TextObj As New TextObj
End Class
