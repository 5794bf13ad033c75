' The App's other names for its floating tool windows and their buttons (see the README's list of joins):
' StandardToolbar, TrackBarForm, ToolbarForm, MainScreen and DockCadPilotSayfasi = quickaccessform (New, Open, Save,
' Print preview, Undo, Redo); ViewToolbar and PropDockPanel = NavigateForm (Pan, Zoom previous, Zoom extents, Zoom window);
' MenuForm = the main window's own menus. Every undo/redo button holder is quickaccessform's BtnUndo/BtnRedo.

Namespace My
    Partial Friend Module MyProject
        Partial Friend NotInheritable Class MyForms
            Public ReadOnly Property MenuForm As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            Public ReadOnly Property StandardToolbar As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property TrackBarForm As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property ToolbarForm As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property MainScreen As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property ViewToolbar As Global.AlnoRen.NavigateForm
                Get
                    Return NavigateForm
                End Get
            End Property
        End Class
    End Module
End Namespace

Namespace AlnoRen
    Partial Public Class quickaccessform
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
    End Class

    Partial Public Class NavigateForm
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
    End Class

    Partial Public Class Form1
        ''' <summary>The undo/redo buttons' holder, reached through the type name in Form1's activation.</summary>
        Friend Shared ReadOnly Property UndoRedoToolStripButton As quickaccessform
            Get
                Return My.Forms.quickaccessform
            End Get
        End Property
    End Class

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

Namespace App
    ''' <summary>The status holder DrawingCommands.6 switches after drawing: CK is the undo button.</summary>
    Friend NotInheritable Class StatusBut
        Friend Shared ReadOnly Property CK As ToolStripButton
            Get
                Return My.Forms.quickaccessform.BtnUndo
            End Get
        End Property
    End Class
End Namespace
