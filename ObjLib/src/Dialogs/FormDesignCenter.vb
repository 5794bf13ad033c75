''' <summary>
''' Design center: the named content of the active drawing (blocks, layers, text styles, dimension styles) in a tree.
''' Double-clicking a block inserts it; a layer is made current.
''' </summary>
Public Class FormDesignCenter

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FormDesignCenter_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        ' The tree is refilled each time the form becomes visible, so it shows the drawing that is
        ' active then; with no open drawing the old tree stays.
        If Visible AndAlso ActiveDoc1 IsNot Nothing Then ContentUpdate()
    End Sub

    Public Sub ContentUpdate()
        TreeContent.Nodes.Clear()
        ' The keys "Blocks" and "Layers" are what the double-click handler matches against
        ' Parent.Name, so changing them stops insert and set-current.
        Dim nBlocks As TreeNode = TreeContent.Nodes.Add("Blocks", "Blocks")
        For Each n As String In DialogDoc.BlockNames()
            nBlocks.Nodes.Add(n, n)
        Next
        Dim nLayers As TreeNode = TreeContent.Nodes.Add("Layers", "Layers")
        For Each lay As Layers In DialogDoc.Layers()
            nLayers.Nodes.Add(lay.Name, lay.Name).Tag = lay
        Next
        Dim nText As TreeNode = TreeContent.Nodes.Add("TextStyles", "Text styles")
        ' Style nodes get no key or Tag, so a double-click on them matches no case and does
        ' nothing.
        For Each k As Object In ActiveDoc1.TextStyles.Keys
            nText.Nodes.Add(CStr(k))
        Next
        Dim nDim As TreeNode = TreeContent.Nodes.Add("DimStyles", "Dimension styles")
        For Each k As Object In ActiveDoc1.DimentionStyles.Keys
            nDim.Nodes.Add(CStr(k))
        Next
        TreeContent.ExpandAll()
    End Sub

    Private Sub TreeContent_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles TreeContent.NodeMouseDoubleClick
        If e.Node.Parent Is Nothing Then Exit Sub
        Select Case e.Node.Parent.Name
            Case "Blocks"
                ' The block name goes through BlockInsertForm.BlockName before the INSERT word is
                ' sent, as in BlocksManager.
                BlockInsertForm.BlockName = e.Node.Text
                DialogDoc.Command(DialogDoc.InsertWord)
            Case "Layers"
                ' Tag holds the layer object itself, which becomes the page's current layer, and
                ' the toolbar combo is updated to match.
                ActiveDoc1.activePage.ActiveLayerIndex = e.Node.Tag
                If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolLayerLayerCombo, 0, e.Node.Tag, Nothing, Nothing, Nothing)
        End Select
    End Sub
End Class
