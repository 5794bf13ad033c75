Namespace Controls
    ''' <summary>The tab strip of the main window and of a drawing's pages: a TabControl with flat buttons that shows its pages.</summary>
    Public Class Vs2010TabControl
        Inherits TabControl

        Public Sub New()
            Appearance = TabAppearance.FlatButtons
            SizeMode = TabSizeMode.Normal
        End Sub
    End Class
End Namespace
