Namespace App
    ''' <summary>The status holder DrawingCommands.Shapes switches after drawing: CK is the undo button.</summary>
    Friend NotInheritable Class StatusBut
        Friend Shared ReadOnly Property CK As ToolStripButton
            Get
                Return My.Forms.quickaccessform.BtnUndo
            End Get
        End Property
    End Class
End Namespace
