Imports App.Resources

Namespace App
    ''' <summary>Holders of the planning blocks' attribute tags and block type names.</summary>
    Public Module PlanningNames
        Public Const InsertTip As String = "TIP"
        Public Const InsertTuru As String = "TURU"
        Public Const Direkler As String = "Direk"
        Public Const TrafoDirek As String = "TrafoDirek"
        Public Const TrafoMerkezi As String = "TrafoMerkezi"
        Public Const Pano As String = "Pano"
        Public Const TrafoAyak As String = "TrafoAyak"
    End Module

    ''' <summary>The layer the pole command draws on.</summary>
    Public NotInheritable Class DRAWING_LAYER
        Public Shared ReadOnly Property dLayer As String
            Get
                Return StringTable.DefaultLayerName
            End Get
        End Property
    End Class
End Namespace
