''' <summary>
''' Block manager: the drawing's blocks by category. A block is inserted (insert dialog), opened in the block editor
''' (the drawing shows only the block's objects until the editor is closed with the App's block-close command), or
''' deleted when no insert uses it.
''' </summary>
Public Class BlocksManager

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BlocksManager_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        BlockListUpdate()
    End Sub

    ''' <summary>Fills the tree from the active drawing's blocks, one branch per Cathegory.</summary>
    Public Sub BlockListUpdate()
        TreeView1.Nodes.Clear()
        For Each name As String In DialogDoc.BlockNames()
            Dim b As Block = ActiveDoc1.BlokCollection(name)
            Dim cat As String = If(String.IsNullOrEmpty(b.Cathegory), "", b.Cathegory)
            Dim parent As TreeNode = If(TreeView1.Nodes.ContainsKey(cat), TreeView1.Nodes(cat), TreeView1.Nodes.Add(cat, If(cat = "", "Blocks", cat)))
            parent.Nodes.Add(name, name).Tag = b
        Next
        TreeView1.ExpandAll()
    End Sub

    Public Function SelectedBlock() As Block
        If TreeView1.SelectedNode Is Nothing Then Return Nothing
        Return TryCast(TreeView1.SelectedNode.Tag, Block)
    End Function

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim b As Block = SelectedBlock()
        LabelInfo.Text = If(b Is Nothing, "", b.Name & vbCrLf & b.Objects.Count & " object(s)" & vbCrLf & "Base point: " & b.Origin.X & ", " & b.Origin.Y & ", " & b.Origin.Z)
    End Sub

    ''' <summary>True when an insert of the drawing uses the block.</summary>
    Public Shared Function BlockInUse(ByVal name As String) As Boolean
        For Each ent As Entity In DialogDoc.Entities()
            If TypeOf ent Is BlockInsert AndAlso String.Compare(DirectCast(ent, BlockInsert).BlockName, name, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>Removes an unused block from the drawing with its display list; False when an insert uses it.</summary>
    Public Function DeleteBlock(ByVal name As String) As Boolean
        If BlockInUse(name) Then Return False
        Dim b As Block = ActiveDoc1.BlokCollection(name)
        ActiveDoc1.BlokCollection.Remove(name)
        DialogDoc.MakeCurrent()
        Tao.OpenGl.Gl.glDeleteLists(b.ID, 1)
        BlockListUpdate()
        Return True
    End Function

    ''' <summary>Opens the block in the App's block editor: its objects alone are drawn and new objects go into it.</summary>
    Public Sub EditBlock(ByVal name As String)
        ActiveDoc1.selectedBlockName = name
        ActiveDoc1.BlockEditBaslandi = True
        DialogDoc.MakeCurrent()
        ActiveDoc1.LayerGL_BlockEdit(name)
        DialogDoc.Command(DialogDoc.BlockEditWord)
        ActiveDoc1.glControlPaint()
    End Sub

    Private Sub ButtonInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonInsert.Click, TreeView1.DoubleClick
        Dim b As Block = SelectedBlock()
        If b Is Nothing Then Exit Sub
        BlockInsertForm.BlockName = b.Name
        Close()
        DialogDoc.Command(DialogDoc.InsertWord)
    End Sub
    Private Sub ButtonEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonEdit.Click
        Dim b As Block = SelectedBlock()
        If b Is Nothing Then Exit Sub
        Close()
        EditBlock(b.Name)
    End Sub
    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDelete.Click
        Dim b As Block = SelectedBlock()
        If b Is Nothing Then Exit Sub
        If Not DeleteBlock(b.Name) Then MessageBox.Show(Me, "The block is inserted in the drawing.", Text)
    End Sub
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
