Namespace AlnoRen
    Partial Public Class quickaccessform
        ''' <summary>
        ''' ToolStripButton1 to ToolStripButton4 map onto ToolNewFile, ToolOpenFile, ToolSaveFile
        ''' and ToolPrint in that order.
        ''' </summary>
        Friend ReadOnly Property ToolStripButton1 As ToolStripButton
            Get
                Return ToolNewFile
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton2 As ToolStripButton
            Get
                Return ToolOpenFile
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton3 As ToolStripButton
            Get
                Return ToolSaveFile
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton4 As ToolStripButton
            Get
                Return ToolPrint
            End Get
        End Property
        ''' <summary>
        ''' ToolStripButton5, UndoButton and UndoToolStripButton all return BtnUndo, and
        ''' ToolStripButton6 and RedoToolStripButton1 both return BtnRedo. Enabling or disabling any
        ''' of these names changes the same button.
        ''' </summary>
        Friend ReadOnly Property ToolStripButton5 As ToolStripButton
            Get
                Return BtnUndo
            End Get
        End Property
        Friend ReadOnly Property ToolStripButton6 As ToolStripButton
            Get
                Return BtnRedo
            End Get
        End Property
        Friend ReadOnly Property UndoButton As ToolStripButton
            Get
                Return BtnUndo
            End Get
        End Property
        Friend ReadOnly Property UndoToolStripButton As ToolStripButton
            Get
                Return BtnUndo
            End Get
        End Property
        Friend ReadOnly Property RedoToolStripButton1 As ToolStripButton
            Get
                Return BtnRedo
            End Get
        End Property
        ''' <summary>The strip and the window, as the main window disables them while no drawing is open (MainForm.checkStatusButtons).</summary>
        Friend ReadOnly Property ToolStrip1 As ToolStrip
            Get
                ' ToolStrip1 and Panel1 are both MenuStrip. ToolStrip6 is the form itself, so
                ' disabling it disables every control on the window.
                Return MenuStrip
            End Get
        End Property
        Friend ReadOnly Property ToolStrip6 As Control
            Get
                Return Me
            End Get
        End Property
        Friend ReadOnly Property Panel1 As Control
            Get
                Return MenuStrip
            End Get
        End Property
        ''' <summary>The quick access strip and its window, as the document code enables them.</summary>
        Friend ReadOnly Property QuickAccessToolStrip As ToolStrip
            Get
                ' QuickAccessToolStrip is the same MenuStrip as ToolStrip1, and QuickAccessPanel
                ' is the same form as ToolStrip6. The enable and disable paths therefore act on
                ' identical controls.
                Return MenuStrip
            End Get
        End Property
        Friend ReadOnly Property QuickAccessPanel As Control
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace
