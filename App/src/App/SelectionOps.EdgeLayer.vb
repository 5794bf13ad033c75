Imports App.Resources

Namespace App
    Partial Module SelectionOps
        ''' <summary>The layer of the temporary edge lines.</summary>
        Private Function LayerColor1() As String
            Return StringTable.DefaultLayerName
        End Function
    End Module
End Namespace
