Namespace Controls
    ''' <summary>The tab strip of the main window's ribbon and of a drawing's pages: a TabControl that shows its pages.</summary>
    Public Class Vs2010TabControl
        Inherits TabControl
    End Class
End Namespace
