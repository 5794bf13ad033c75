Namespace AlnoRen
    Partial Public Class Form1
        ''' <summary>The undo/redo buttons' holder, reached through the type name in Form1's activation.</summary>
        Friend Shared ReadOnly Property UndoRedoToolStripButton As quickaccessform
            Get
                Return My.Forms.quickaccessform
            End Get
        End Property
    End Class
End Namespace
