Imports System.Runtime.InteropServices

''' <summary>
''' Layer manager of the active drawing: lists the page's layers and adds, renames, sets current and switches them
''' on/off, frozen/thawed and locked/unlocked. Shown modeless by Class1.ShowLayer; Form1 calls layerupdate when another
''' drawing becomes active and LayerSil while a closing drawing drops its layers.
''' </summary>
Public Class LayerForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub LayerForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        layerupdate()
    End Sub

    ''' <summary>Fills the list again from the active page's layers; the current one is marked with *.</summary>
    Public Sub layerupdate()
        Dim sel As Layers = SelectedLayer()
        ListLayers.Items.Clear()
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim cur As Layers = ActiveDoc1.activePage.ActiveLayerIndex
        For Each lay As Layers In DialogDoc.Layers()
            Dim it As New ListViewItem(New String() {lay.Name, OnOff(lay.IsVisible), OnOff(lay.isFrozen), OnOff(lay.IsLocked),
                                                     If(lay.color Is Nothing, "", lay.color.Index.ToString), If(lay Is cur, "*", "")})
            it.Tag = lay
            ListLayers.Items.Add(it)
            If lay Is sel Then it.Selected = True
        Next
    End Sub

    ''' <summary>Takes a layer of a closing drawing out of the list.</summary>
    Public Sub LayerSil(ByVal kl As Layers)
        For Each it As ListViewItem In ListLayers.Items
            If it.Tag Is kl Then
                ListLayers.Items.Remove(it)
                Exit For
            End If
        Next
    End Sub

    Private Shared Function OnOff(ByVal b As Boolean) As String
        Return If(b, "Yes", "No")
    End Function

    Public Function SelectedLayer() As Layers
        If ListLayers.SelectedItems.Count = 0 Then Return Nothing
        Return TryCast(ListLayers.SelectedItems(0).Tag, Layers)
    End Function

    Public Sub SelectLayer(ByVal name As String)
        For Each it As ListViewItem In ListLayers.Items
            it.Selected = (it.Text = name)
        Next
    End Sub

    Public Shared Function FindLayer(ByVal name As String) As Layers
        For Each lay As Layers In DialogDoc.Layers()
            If String.Compare(lay.Name, name, True) = 0 Then Return lay
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a layer with the current layer's colour, line type and weight, registered as the App registers a layer
    ''' (GCHandle as Handle, the next GL list number, the page as owner). Nothing when the name is empty or taken.
    ''' </summary>
    Public Function NewLayer(ByVal name As String) As Layers
        name = name.Trim
        If name = "" OrElse FindLayer(name) IsNot Nothing Then Return Nothing
        Dim cur As Layers = ActiveDoc1.activePage.ActiveLayerIndex
        Dim lay As Layers
        If cur IsNot Nothing Then
            lay = cur.Clone()
        Else
            lay = New Layers(name, New AciColor(7S), False, False, True, Nothing, LineWeight.Default, True)
        End If
        lay.Name = name
        lay.IsVisible = True
        lay.isFrozen = False
        lay.IsLocked = False
        lay.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(lay))
        ActiveDoc1.SonGlListNo += 1
        lay.GlID = ActiveDoc1.SonGlListNo
        lay.Owner = ActiveDoc1.activePage.id
        DialogDoc.AddLayer(lay)
        layerupdate()
        SelectLayer(name)
        Return lay
    End Function

    ''' <summary>Renames a layer (not layer 0, not to a name in use); its entities follow, as they hold the layer itself.</summary>
    Public Function RenameLayer(ByVal lay As Layers, ByVal name As String) As Boolean
        name = name.Trim
        If lay Is Nothing OrElse name = "" OrElse lay.Name = "0" Then Return False
        Dim other As Layers = FindLayer(name)
        If other IsNot Nothing AndAlso other IsNot lay Then Return False
        DialogDoc.RemoveLayerKey(lay.Name)
        lay.Name = name
        DialogDoc.AddLayer(lay)
        layerupdate()
        SelectLayer(name)
        If lay Is ActiveDoc1.activePage.ActiveLayerIndex Then ShowCurrentOnToolbar(lay)
        DialogDoc.Repaint()
        Return True
    End Function

    ''' <summary>New entities go on this layer.</summary>
    Public Sub SetCurrent(ByVal lay As Layers)
        If lay Is Nothing Then Exit Sub
        ActiveDoc1.activePage.ActiveLayerIndex = lay
        ShowCurrentOnToolbar(lay)
        layerupdate()
    End Sub

    Private Shared Sub ShowCurrentOnToolbar(ByVal lay As Layers)
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolLayerLayerCombo, 0, lay, Nothing, Nothing, Nothing)
    End Sub

    Public Sub ToggleOn(ByVal lay As Layers)
        If lay Is Nothing Then Exit Sub
        lay.IsVisible = Not lay.IsVisible
        LayerChanged(lay)
    End Sub
    Public Sub ToggleFreeze(ByVal lay As Layers)
        If lay Is Nothing Then Exit Sub
        lay.isFrozen = Not lay.isFrozen
        LayerChanged(lay)
    End Sub
    Public Sub ToggleLock(ByVal lay As Layers)
        If lay Is Nothing Then Exit Sub
        lay.IsLocked = Not lay.IsLocked
        LayerChanged(lay)
    End Sub

    ''' <summary>As the App's layer commands do: the selection is dropped, then the view is rebuilt and repainted.</summary>
    Private Sub LayerChanged(ByVal lay As Layers)
        ActiveDoc1.secimiptal()
        ActiveDoc1.activePage.SecilenCizgiler.Clear()
        layerupdate()
        If lay Is ActiveDoc1.activePage.ActiveLayerIndex Then ShowCurrentOnToolbar(lay)
        DialogDoc.Repaint()
    End Sub

    Private Sub ListLayers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListLayers.SelectedIndexChanged
        Dim lay As Layers = SelectedLayer()
        If lay IsNot Nothing Then TextName.Text = lay.Name
    End Sub
    Private Sub ButtonNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNew.Click
        NewLayer(TextName.Text)
    End Sub
    Private Sub ButtonRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRename.Click
        RenameLayer(SelectedLayer(), TextName.Text)
    End Sub
    Private Sub ButtonCurrent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCurrent.Click, ListLayers.DoubleClick
        SetCurrent(SelectedLayer())
    End Sub
    Private Sub ButtonOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOn.Click
        ToggleOn(SelectedLayer())
    End Sub
    Private Sub ButtonFreeze_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonFreeze.Click
        ToggleFreeze(SelectedLayer())
    End Sub
    Private Sub ButtonLock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonLock.Click
        ToggleLock(SelectedLayer())
    End Sub
    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
