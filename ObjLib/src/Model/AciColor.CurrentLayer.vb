Partial Public Class AciColor
    ''' <summary>Name of the active page's current layer in the active document.</summary>
    Public Shared ReadOnly Property CurrentLayerName As String
        Get
            Return Class1.ActiveDoc1.activePage.ActiveLayerIndex.Name
        End Get
    End Property
End Class
