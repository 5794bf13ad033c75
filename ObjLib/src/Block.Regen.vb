''' <summary>Block members the document's callers reach late-bound (DimentionModule.RegenDimArrows).</summary>
Partial Public Class Block
    ''' <summary>Rebuilds the block's display list.</summary>
    Public Sub regen()
        Draw()
    End Sub
End Class
