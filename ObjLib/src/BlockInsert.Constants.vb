Partial Public Class BlockInsert
    Friend Const Karisik As String = Class1.Farkli
    ''' <summary>Name of the active page's current layer, which an insert built without a line type goes on.</summary>
    Friend Shared ReadOnly Property CurrentLayer As String
        Get
            Return AciColor.CurrentLayerName
        End Get
    End Property
End Class
