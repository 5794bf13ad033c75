Imports System.Runtime.InteropServices

Namespace App
Partial Module ClipboardActions
    ''' <summary>
    ''' Paste of the clipboard's cut or copied entities as separate entities (PasteSelection pastes them as a block):
    ''' mode 0 puts the copy's base point on newMousePt (the right-clicked point, or the screen centre from the ribbon);
    ''' mode 1 keeps the original coordinates, shifted by the difference of the source's and this view's VirtualPan.
    ''' Each clone goes on the page's layer of the same name (the source layer is cloned onto the page when missing),
    ''' becomes one undo step with the others and is selected; the clipboard is cleared as PasteSelection does.
    ''' </summary>
    Public Sub doc_Refresh(ByVal mode As Integer)
        If RibbonSetup.MainForm Is Nothing Then Exit Sub
        Dim dataObj As DataObject = Clipboard.GetDataObject()
        If dataObj Is Nothing Then Exit Sub
        Dim secilen As Collection = Nothing
        If dataObj.GetDataPresent(Resources.StringTable.GetString812()) Then secilen = Clipboard.GetData(Resources.StringTable.GetString812())
        If dataObj.GetDataPresent(Resources.StringTable.GetString807()) Then secilen = Clipboard.GetData(Resources.StringTable.GetString807())
        If secilen Is Nothing Then Exit Sub
        Dim doc As AlnoRen.Form1 = RibbonSetup.MainForm
        Dim kayma As New ObjLib.Vector(0, 0, 0)
        If mode = 0 Then
            If dataObj.GetDataPresent(Resources.StringTable.GetString804()) Then kayma = doc.newMousePt - CType(Clipboard.GetData(Resources.StringTable.GetString804()), ObjLib.Vector)
        ElseIf dataObj.GetDataPresent(Resources.StringTable.GetString811()) Then
            kayma = CType(Clipboard.GetData(Resources.StringTable.GetString811()), ObjLib.Vector) - doc.activePage.activeViewPort.VirtualPan
        End If
        doc.activePage.SecilenCizgiler.Clear()
        doc.UndoClass.SiraNo += 1
        For Each item In secilen
            Dim k As ObjLib.Entity = GCHandle.FromIntPtr(item).Target
            Dim ent As ObjLib.Entity = Nothing
            k.Clone(ent)
            ent.ID = ObjLib.GeometryHelpers.GetGlID()
            ent.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(ent))
            If Not doc.activePage.LayerCollection.ContainsKey(k.Layer) Then
                Dim newLayer As ObjLib.Layers = k._Layer.Clone()
                newLayer.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(newLayer))
                doc.SonGlListNo += 1
                newLayer.GlID = doc.SonGlListNo
                newLayer.Owner = doc.activePage.id
                doc.activePage.LayerCollection.Add(k.Layer, newLayer)
            End If
            ent._Layer = doc.activePage.LayerCollection.Item(k.Layer)
            ent._Layer.CollectionEntities.Add(ent.Handle)
            ent.MoveEnd(kayma.X, kayma.Y, kayma.Z)
            ent.BBoxupdate()
            ent.regen()
            ent.BBoxupdate()
            ent.Selected = True
            doc.activePage.SecilenCizgiler.Add(ent.Handle)
            doc.UndoClass.Ekle(ent, ent, Nothing, ObjLib.UndoRedoEvent.YaratmaGeriAlindi, doc.UndoClass.SiraNo)
        Next
        My.Forms.ToolbarForm.UndoButton.Enabled = True
        Clipboard.Clear()
        doc.CizimListUpdate(EntityUpdate.Normal)
        doc.glControlPaint()
        doc.savebackgroundimage()
    End Sub
End Module
End Namespace
