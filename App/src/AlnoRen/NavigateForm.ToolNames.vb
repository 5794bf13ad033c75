Namespace AlnoRen
    Partial Public Class NavigateForm
        ''' <summary>
        ''' ToolStripButton1 to ToolStripButton4 give the numbered names to the pan and zoom
        ''' buttons: 1 is ToolStripPan, 2 ToolStripZoomUndo, 3 ToolStripZoomExt and 4
        ''' ToolStripZoomWin. Code that uses either name reaches the same control.
        ''' </summary>
        Friend ReadOnly Property ToolStripButton1 As ToolStripButton
            Get
                Return ToolStripPan
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton2 As ToolStripButton
            Get
                Return ToolStripZoomUndo
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton3 As ToolStripButton
            Get
                Return ToolStripZoomExt
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton4 As ToolStripButton
            Get
                Return ToolStripZoomWin
            End Get
        End Property
        ''' <summary>
        ''' ViewToolStrip and ViewPanel each return a single button typed as ToolStripItem, so
        ''' setting Enabled or Visible on them changes only ToolStripZoomUndo or ToolStripZoomExt,
        ''' not a whole strip.
        ''' </summary>
        Friend ReadOnly Property ViewToolStrip As ToolStripItem
            Get
                Return ToolStripZoomUndo
            End Get
        End Property
        Friend ReadOnly Property ViewPanel As ToolStripItem
            Get
                Return ToolStripZoomExt
            End Get
        End Property
        ''' <summary>The buttons again, as the main window disables them while no drawing is open (MainForm.checkStatusButtons).</summary>
        Friend ReadOnly Property ToolStrip1 As ToolStripItem
            Get
                ' ToolStrip1, ToolStrip2, ToolStrip6 and ToolStrip9 map one to one onto Pan,
                ' ZoomUndo, ZoomWin and ZoomExt, so disabling all four covers every navigator
                ' button.
                Return ToolStripPan
            End Get
        End Property
        Friend ReadOnly Property ToolStrip2 As ToolStripItem
            Get
                Return ToolStripZoomUndo
            End Get
        End Property
        Friend ReadOnly Property ToolStrip6 As ToolStripItem
            Get
                Return ToolStripZoomWin
            End Get
        End Property
        Friend ReadOnly Property ToolStrip9 As ToolStripItem
            Get
                Return ToolStripZoomExt
            End Get
        End Property
        ''' <summary>The navigator's buttons (with ViewToolStrip and ViewPanel), created disabled, as the document code enables them.</summary>
        Friend ReadOnly Property NavigateToolStrip As ToolStripItem
            Get
                ' NavigateToolStrip is ToolStripPan and NavigatePanel is ToolStripZoomWin;
                ' together with ViewToolStrip and ViewPanel they again reach all four buttons.
                Return ToolStripPan
            End Get
        End Property
        Friend ReadOnly Property NavigatePanel As ToolStripItem
            Get
                Return ToolStripZoomWin
            End Get
        End Property
    End Class
End Namespace
