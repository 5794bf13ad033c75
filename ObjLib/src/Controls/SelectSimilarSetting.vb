Imports System.Runtime.InteropServices

''' <summary>
''' Select similar: the properties an entity must share with a selected one (kind, layer, colour, line type, line weight),
''' chosen in a small dialog (showd); selectsimilar adds every such entity of the visible, unfrozen layers to the selection.
''' </summary>
Public Class SelectSimilarSetting
    Inherits Form
    Private ReadOnly Liste As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}

    Public Sub New()
        Text = "Select Similar"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(200, 150)
        Liste.Items.AddRange(New Object() {"Type", "Layer", "Color", "Linetype", "Lineweight"})
        For i As Integer = 0 To 1
            Liste.SetItemChecked(i, True)
        Next
        Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(Liste)
        Controls.Add(ok)
        AcceptButton = ok
    End Sub

    ''' <summary>Shows the settings dialog.</summary>
    Public Sub showd()
        ShowDialog(TryCast(ActiveMainform1, IWin32Window))
    End Sub

    Private Function Benzer(ByVal a As Entity, ByVal b As Entity) As Boolean
        If Liste.GetItemChecked(0) AndAlso (a.Type <> b.Type OrElse a.TypeAlt <> b.TypeAlt) Then Return False
        If Liste.GetItemChecked(1) AndAlso a.Layer <> b.Layer Then Return False
        If Liste.GetItemChecked(2) AndAlso (a._Color Is Nothing) <> (b._Color Is Nothing) Then Return False
        If Liste.GetItemChecked(2) AndAlso a._Color IsNot Nothing AndAlso (a._Color.Index <> b._Color.Index OrElse a._Color.ToColor <> b._Color.ToColor) Then Return False
        If Liste.GetItemChecked(3) AndAlso Not Object.ReferenceEquals(a.MyLineType, b.MyLineType) Then Return False
        Return Not Liste.GetItemChecked(4) OrElse a._LineWeight = b._LineWeight
    End Function

    ''' <summary>Selects every entity that is similar to one already selected, then redraws.</summary>
    Public Sub selectsimilar()
        Dim sayfa As SayfaStructure = ActiveDoc1.activePage
        Dim secili As New List(Of Entity)
        For Each p As IntPtr In sayfa.SecilenCizgiler
            secili.Add(CType(GCHandle.FromIntPtr(p).Target, Entity))
        Next
        If secili.Count = 0 Then Exit Sub
        For Each katman As Layers In sayfa.LayerCollection.Values
            If Not katman.IsVisible OrElse katman.isFrozen Then Continue For
            For Each p As IntPtr In katman.CollectionEntities
                Dim ent As Entity = CType(GCHandle.FromIntPtr(p).Target, Entity)
                If ent Is Nothing OrElse ent.Selected OrElse Not secili.Exists(Function(s) Benzer(s, ent)) Then Continue For
                ent.Selected = True
                sayfa.SecilenCizgiler.Add(ent.Handle)
            Next
        Next
        ActiveDoc1.CizimListUpdate(0)
        ActiveDoc1.glControlPaint()
    End Sub
End Class
