' The main window's other names for its floating tool windows (DockCadPilotSayfasi = quickaccessform,
' PropDockPanel = NavigateForm), its menus (MenuForm), the undo/redo buttons (quickaccessform's BtnUndo/BtnRedo)
' and the clipboard, edit and view entries.

Namespace AlnoRen
    Partial Public Class MainForm
        ''' <summary>The floating quick access toolbar and navigation toolbar that Load shows with this window as owner.</summary>
        Friend ReadOnly Property DockCadPilotSayfasi As quickaccessform
            Get
                Return My.Forms.quickaccessform
            End Get
        End Property
        Friend ReadOnly Property PropDockPanel As NavigateForm
            Get
                Return My.Forms.NavigateForm
            End Get
        End Property
        Friend ReadOnly Property MenuForm As MainForm
            Get
                Return Me
            End Get
        End Property
        ''' <summary>Undo and redo: enabled when a step is recorded, and the guard RibbonSetup.Undo/Redo read.</summary>
        Friend ReadOnly Property UndoToolStripButton As ToolStripButton
            Get
                Return My.Forms.quickaccessform.BtnUndo
            End Get
        End Property
        Friend ReadOnly Property MenuEditUndocode As ToolStripButton
            Get
                Return My.Forms.quickaccessform.BtnUndo
            End Get
        End Property
        Friend ReadOnly Property MenuEditRedoCode As ToolStripButton
            Get
                Return My.Forms.quickaccessform.BtnRedo
            End Get
        End Property
        ' The clipboard, edit and view entries that ClipboardActions.UpdateClipboardMenus sets (context menus and the Home tab's clipboard panel).
        Friend ReadOnly Property CutMenuItem As ToolStripMenuItem
            Get
                Return CutToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property CopyMenuItem As ToolStripMenuItem
            Get
                Return CopyToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property PasteMenuItem As ToolStripMenuItem
            Get
                Return PasteToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property PasteAsBlockMenuItem As ToolStripMenuItem
            Get
                Return PasteAsBlockToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property CopyWithBasePointMenuItem As ToolStripMenuItem
            Get
                Return copySelectionToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property CutButton As ToolStripItem
            Get
                Return ToolClipboardCut
            End Get
        End Property
        Friend ReadOnly Property CopyButton As ToolStripItem
            Get
                Return ToolClipboardCopy
            End Get
        End Property
        Friend ReadOnly Property PasteButton As ToolStripItem
            Get
                Return ToolClipboardPaste
            End Get
        End Property
        Friend ReadOnly Property DeleteMenuItem As ToolStripMenuItem
            Get
                Return ToolStripMenuItemErase
            End Get
        End Property
        Friend ReadOnly Property MoveMenuItem As ToolStripMenuItem
            Get
                Return moveToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property RotateMenuItem As ToolStripMenuItem
            Get
                Return rotateToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property ScaleMenuItem As ToolStripMenuItem
            Get
                Return scaleToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property RepeatLastCommandMenuItem As ToolStripMenuItem
            Get
                Return repeatToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property PanMenuItem As ToolStripMenuItem
            Get
                Return PanToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property ZoomMenuItem As ToolStripMenuItem
            Get
                Return zoomWindowToolStripMenuItem
            End Get
        End Property
        Friend ReadOnly Property ZoomPreviousMenuItem As ToolStripMenuItem
            Get
                Return zoomPreviousToolStripMenuItem
            End Get
        End Property
        ' Entries the code switches that no menu of this window holds (xref extraction, entity edit, the
        ' selection-only entries): their state is kept here, unplaced, as with MenuItem13 and the others.
        Friend ReadOnly ExtractFromXrefMenuItem As New ToolStripMenuItem
        Friend ReadOnly ExtractFromXrefButton As New ToolStripButton
        Friend ReadOnly EditEntityMenuItem As New ToolStripMenuItem
        Friend ReadOnly EditEntityButton As New ToolStripButton
        Friend ReadOnly SelectionMenuItem1 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem2 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem3 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem4 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem5 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem6 As New ToolStripMenuItem
        Friend ReadOnly SelectionMenuItem7 As New ToolStripMenuItem
    End Class
End Namespace
