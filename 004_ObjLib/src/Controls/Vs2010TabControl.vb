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
        ''' <summary>Mono shows the new page after raising Selected: a handler that selects another page there (the File tab)
        ''' left the first page shown over every page. Only the selected page stays shown.</summary>
        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            For Each p As Control In TabPages
                p.Visible = p Is SelectedTab
            Next
            MyBase.OnSelectedIndexChanged(e)
        End Sub
    End Class
End Namespace
