Imports System.Runtime.InteropServices

''' <summary>
''' Block definition: makes a block of the drawing from the selected objects, with a name and a base point (typed, or
''' picked in the drawing: "Pick point" hands over to the App's base-point mode 200, which sets BasePt and opens this
''' dialog again). When opened to edit a block (name locked) OK redefines that block.
''' </summary>
Public Class BlockDefinition
    Public Shared BasePt As New Vector(0, 0, 0)
    ' The name typed before a base point is picked, shown again when the dialog comes back.
    Private Shared PendingName As String = ""

    Public Sub New()
        InitializeComponent()
        TextBox1.Text = PendingName
    End Sub

    Private Sub BlockDefinition_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TextX.Text = BasePt.X.ToString
        TextY.Text = BasePt.Y.ToString
        TextZ.Text = BasePt.Z.ToString
        LabelSelected.Text = DialogDoc.Selected().Count & " object(s) selected"
        ' Back from Pick point: the base-point mode ends, so the App's mode 200 step gives the Command prompt back.
        If ActiveDoc1.DrawingMode = 200 Then ActiveDoc1.DrawingMode = 0
    End Sub

    ''' <summary>
    ''' Makes (or, for an existing name, redefines) the block from copies of ents, moved so that basePt becomes the
    ''' block's origin, and adds it to the drawing's blocks. The drawn objects stay as they are.
    ''' </summary>
    Public Shared Function CreateBlock(ByVal name As String, ByVal basePt As Vector, ByVal ents As List(Of Entity)) As Block
        Dim blocks As Collection = ActiveDoc1.BlokCollection
        Dim blk As Block
        DialogDoc.MakeCurrent()
        If blocks.Contains(name) Then
            blk = CType(blocks(name), Block)
            blk.Objects = New Collection
        Else
            blk = New Block
            blk.Name = name
            blk.ID = GetGlID()
            blocks.Add(blk, name)
        End If
        blk.Origin = basePt
        For Each ent As Entity In ents
            Dim c As Entity = Nothing
            ent.Clone(c)
            H.copyentity(ent, c)
            c.ID = 0
            c.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(c))
            blk.AddEntity(c, basePt)
        Next
        blk.Draw()
        blk.bboxupdate()
        Return blk
    End Function

    ''' <summary>Lets the user pick the base point in the drawing; the App reopens the dialog with it.</summary>
    Public Sub PickBasePoint()
        PendingName = TextBox1.Text
        Close()
        ActiveDoc1.CadPolylinePoints = New PolylineVertex(0) {}
        ActiveDoc1.DrawingMode = 200
        DialogDoc.Prompt("Specify insertion base point:")
    End Sub

    Private Sub ButtonPick_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPick.Click
        PickBasePoint()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Dim name As String = TextBox1.Text.Trim
        If name = "" Then Exit Sub
        If TextBox1.Enabled AndAlso CType(ActiveDoc1.BlokCollection, Collection).Contains(name) Then
            MessageBox.Show(Me, "A block with this name already exists.", Text)
            Exit Sub
        End If
        Dim ents As List(Of Entity) = DialogDoc.Selected()
        If ents.Count = 0 Then
            MessageBox.Show(Me, "Select the objects of the block first.", Text)
            Exit Sub
        End If
        BasePt = New Vector(DialogDoc.Num(TextX.Text, BasePt.X), DialogDoc.Num(TextY.Text, BasePt.Y), DialogDoc.Num(TextZ.Text, BasePt.Z))
        CreateBlock(name, BasePt, ents)
        PendingName = ""
        DialogResult = DialogResult.OK
        Close()
        DialogDoc.Repaint()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        PendingName = ""
        Close()
    End Sub
End Class
