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
        ''' <summary>Only the selected page is shown, also when a Selected handler moves the selection on (the File tab does)
        ''' and Mono shows pages after raising Selected.</summary>
        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            For Each p As Control In TabPages
                p.Visible = p Is SelectedTab
            Next
            MyBase.OnSelectedIndexChanged(e)
        End Sub
    End Class
End Namespace
