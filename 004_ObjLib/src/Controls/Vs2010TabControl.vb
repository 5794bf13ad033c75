Namespace Controls
    ''' <summary>The tab strip of the main window's ribbon and of a drawing's pages: a TabControl that shows its pages.</summary>
    Public Class Vs2010TabControl
        Inherits TabControl
        Private _regen As Boolean
        ''' <summary>Set after the pages were rebuilt: the strip is redrawn.</summary>
        Public Property Regen As Boolean
            Get
                Return _regen
            End Get
            Set(value As Boolean)
                _regen = value
                If value Then Invalidate()
            End Set
        End Property
    End Class
End Namespace
