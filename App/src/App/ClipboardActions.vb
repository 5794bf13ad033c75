' Moves the drawing selection between the active page and the Windows clipboard, and sets the
' state of the edit menus to match. Cut and Copy each build a DataObject that holds the mouse
' point, the page's layer handles, the selected entity handles and GCHandle pointers to every
' attribute definition. All of these are raw IntPtr values that only resolve inside this running
' process. Cut also removes each selected entity from its layer and records a Delete undo entry.
' Paste reads those formats back, clones each entity into a new uniquely named block, adds any
' missing layers, block definitions and attribute definitions, then starts the block-insert
' command and clears the clipboard. Attribute handles from a Cut or Copy stay allocated in a
' module list until the next Cut or Copy frees them, which keeps the pointers on the clipboard
' valid in between.
Option Compare Text

Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports OpenTK
Imports Tao.OpenGl

Namespace App
Module ClipboardActions

    Public ScaleComboBox As ToolStripComboBox
    ''' <summary>
    ''' A zero-size rectangle at the origin, shared as a ready-made empty bounds value.
    ''' </summary>
    Public EmptyBounds As Rectangle = New Rectangle(0, 0, 0, 0)

    ' Attribute handles placed on the clipboard by the last Cut or Copy.
    Private AttributeClipboardHandles As New System.Collections.Generic.List(Of GCHandle)

    ' Releases the attribute handles of the previous clipboard entry before it is replaced.
    Private Sub FreeAttributeClipboardHandles()
        ' Only handles that are still allocated are freed. After this, the IntPtrs stored in the
        ' previous clipboard entry no longer resolve.
        For Each h As GCHandle In AttributeClipboardHandles
            If h.IsAllocated Then h.Free()
        Next
        ' The list is emptied so that it holds only the handles of the entry about to be written.
        AttributeClipboardHandles.Clear()
    End Sub

    ''' <summary>
    ''' Puts the selection on the clipboard and deletes it from the page. It does nothing when there
    ''' is no main form.
    ''' </summary>
    Public Sub CutSelection()

        If RibbonSetup.MainForm IsNot Nothing Then

            Dim dataObj As New DataObject()

            ' The current mouse point is stored here. PasteSelection uses it both as the new
            ' block's origin and as the offset subtracted from every pasted entity.
            dataObj.SetData(Resources.StringTable.GetString804(), RibbonSetup.MainForm.newMousePt)

            ''Layers
            Dim Layers As New Collection

            For Each item In RibbonSetup.MainForm.activePage.LayerCollection.Values

                ' Each layer's handle is keyed by the string form of its hash code. PasteSelection
                ' walks these handles to clone any layer the target page lacks.
                Layers.Add(item.Handle, item.Handle.GetHashCode.ToString)

            Next
            dataObj.SetData(Resources.StringTable.GetString805(), Layers)

            ''secilen nesneler
            Dim SecilenCizgiler As New Collection

            ' Each selected item is a GCHandle pointer. FromIntPtr turns it back into the entity
            ' so that its layer name can be read.
            For Each item As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler

                SecilenCizgiler.Add(item, item.ToString)
                Dim dIntPtr As GCHandle = Nothing
                dIntPtr = GCHandle.FromIntPtr(item)
                Dim k = dIntPtr.Target

                ' The entity is removed from the collection of its layer, found by layer name.
                ' This loop does not free its handle, so the pointer put on the clipboard still
                ' resolves when pasting.
                RibbonSetup.MainForm.activePage.LayerCollection(k.Layer).CollectionEntities.Remove(item)
                ' The entity is recorded as both the old and the new state with a Delete event.
                ' SiraNo is only read here, so every entity removed in this loop gets the same
                ' sequence number.
                RibbonSetup.MainForm.UndoClass.Ekle(k, k, Nothing, ObjLib.UndoRedoEvent.Delete, RibbonSetup.MainForm.UndoClass.SiraNo)

            Next
            ' The selection is cleared only after the loop, because clearing it inside the For
            ' Each would invalidate the enumeration.
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()

            ' Cut entries use this format, while copies use GetString812. UpdateClipboardMenus
            ' relies on the difference to enable Copy only for copied data.
            dataObj.SetData(Resources.StringTable.GetString807(), SecilenCizgiler)

            Dim Attributes As New Collection

            ' The old handles belong to the entry being replaced, so they are released before new
            ' ones are allocated.
            FreeAttributeClipboardHandles()
            For Each item In RibbonSetup.MainForm.AttributeCollection
                Dim AttGc As GCHandle = Nothing
                ' A normal GCHandle keeps the attribute definition alive while its pointer sits on
                ' the clipboard. The pointer is keyed by attribute name, and Paste looks it up by
                ' that name. Two attributes with the same name would make Collection.Add throw.
                AttGc = GCHandle.Alloc(item)
                AttributeClipboardHandles.Add(AttGc)
                Attributes.Add(GCHandle.ToIntPtr(AttGc), item.Name)
            Next
            dataObj.SetData(Resources.StringTable.GetString809(), Attributes)

            ' The entry holds in-process handles, so only this running application can make use of
            ' it.
            Clipboard.SetDataObject(dataObj)

            ' Grips are cleared, display lists are rebuilt, the view is repainted and the cached
            ' background is refreshed so the removed entities disappear.
            RibbonSetup.MainForm.SecimGrips.Clear()
            RibbonSetup.MainForm.SelectedGrips.Clear()
            RibbonSetup.MainForm.CizimListUpdate(EntityUpdate.Normal)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
        End If
    End Sub

    ''' <summary>
    ''' Same as CutSelection, but the entities stay on the page and no undo entry is written. It
    ''' also stores the EPSG code and the viewport pan.
    ''' </summary>
    Public Sub CopySelection()
        If RibbonSetup.MainForm IsNot Nothing Then
            Dim dataObj As New DataObject()

            dataObj.SetData(Resources.StringTable.GetString804(), RibbonSetup.MainForm.newMousePt)
            dataObj.SetData(Resources.StringTable.GetString810(), RibbonSetup.MainForm.epsg_code)
            dataObj.SetData(Resources.StringTable.GetString811(), RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan)

            ''layers
            Dim Layers As New Collection
            For Each item In RibbonSetup.MainForm.activePage.LayerCollection.Values
                Layers.Add(item.Handle, item.Handle.GetHashCode.ToString)
            Next
            dataObj.SetData(Resources.StringTable.GetString805(), Layers)

            ''secilen nesneler
            Dim SecilenCizgiler As New Collection
            ' The entity handles are copied as they are, so the clipboard points at the live
            ' entities on the page.
            For Each item In RibbonSetup.MainForm.activePage.SecilenCizgiler
                SecilenCizgiler.Add(item, item.ToString)
            Next
            ' This copy format is what lets UpdateClipboardMenus enable Copy as well as Paste.
            dataObj.SetData(Resources.StringTable.GetString812(), SecilenCizgiler)

            Dim Attributes As New Collection
            FreeAttributeClipboardHandles()
            For Each item In RibbonSetup.MainForm.AttributeCollection
                Dim AttGc As GCHandle = Nothing
                AttGc = GCHandle.Alloc(item)
                AttributeClipboardHandles.Add(AttGc)
                Attributes.Add(GCHandle.ToIntPtr(AttGc), item.Name)
            Next
            dataObj.SetData(Resources.StringTable.GetString809(), Attributes)

            Clipboard.SetDataObject(dataObj)

            ' Only the selection is cleared. The entities themselves remain on the page.
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
        End If
    End Sub

    ''' Creates an OpenGL texture from the specific image.
    ''' It handles Reading it, Creating the Texture name, and
    ''' setting up the mipmaps.
    Public Sub UploadBitmapTexture(ByVal bmp As Bitmap, ByVal texture As Integer)
        ''resim varsa baslatilir
        If bmp IsNot Nothing Then

            '' Bind the texture object.
            Dim bmp_data As System.Drawing.Imaging.BitmapData
            Dim bmpRect As New System.Drawing.Rectangle(0, 0, bmp.Width, bmp.Height)
            ' A 32bpp ARGB bitmap is stored in memory in B, G, R, A byte order, which matches the
            ' GL_BGRA_EXT with GL_UNSIGNED_BYTE upload below.
            bmp_data = bmp.LockBits(bmpRect, System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

            ' The texture name is deleted and then bound again, so the upload goes into a fresh
            ' texture object under the same name.
            Gl.glDeleteTextures(1, texture)
            Gl.glEnable(Gl.GL_TEXTURE_2D)
            Gl.glBindTexture(Gl.GL_TEXTURE_2D, texture)
            ' Only mipmap level 0 is uploaded, at the bitmap's own width and height.
            Gl.glTexImage2D(Gl.GL_TEXTURE_2D,
                            0,
                            Gl.GL_RGBA,
                            bmp.Width,
                            bmp.Height,
                            0,
                            Gl.GL_BGRA_EXT,
                            Gl.GL_UNSIGNED_BYTE,
                            bmp_data.Scan0)

            Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_REPLACE)  ''GL_DECAL ve GL_BLEND sikinti cikariyor
            Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)

            ' Both filters are plain linear, so sampling needs only the single uploaded level.
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
            Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)
            ' Unlocking happens after glTexImage2D because Scan0 must stay valid while GL reads
            ' the pixels.
            bmp.UnlockBits(bmp_data)
            bmp = Nothing
            bmp_data = Nothing
            bmpRect = Nothing
            ' Texturing is switched off again once the upload is done.
            Gl.glDisable(Gl.GL_TEXTURE_2D)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the clipboard entities as a new block and starts interactive insertion of that
    ''' block at the mouse.
    ''' </summary>
    Public Sub PasteSelection()
        If RibbonSetup.MainForm IsNot Nothing Then
            Dim dataObj As System.Windows.Forms.DataObject = Clipboard.GetDataObject()
            If dataObj Is Nothing Then Exit Sub

            ' Paste proceeds only if copy data or cut data is present. Otherwise it just redraws.
            If dataObj.GetDataPresent(Resources.StringTable.GetString812()) = True Or dataObj.GetDataPresent(Resources.StringTable.GetString807()) = True Then

                Dim SecilenCizgiler As Collection = Nothing

                If dataObj.GetDataPresent(Resources.StringTable.GetString812()) = True Then
                    SecilenCizgiler = Clipboard.GetData(Resources.StringTable.GetString812())
                End If

                ' When both formats are present, the cut collection wins because it is read
                ' second.
                If dataObj.GetDataPresent(Resources.StringTable.GetString807()) = True Then
                    SecilenCizgiler = Clipboard.GetData(Resources.StringTable.GetString807())
                End If

                Dim mp As ObjLib.Vector
                If dataObj.GetDataPresent(Resources.StringTable.GetString804()) = True Then
                    mp = Clipboard.GetData(Resources.StringTable.GetString804())
                End If

                Dim layerCollection As Collection = Nothing
                If dataObj.GetDataPresent(Resources.StringTable.GetString805()) = True Then
                    layerCollection = Clipboard.GetData(Resources.StringTable.GetString805())
                End If


                Dim attributeIntptrCollection As Collection = Nothing
                If dataObj.GetDataPresent(Resources.StringTable.GetString809()) = True Then
                    attributeIntptrCollection = Clipboard.GetData(Resources.StringTable.GetString809())
                End If

                Dim newBlock As ObjLib.Block = Nothing
                newBlock = New ObjLib.Block
                ' Candidate names are the GetString818 prefix plus Int(Rnd()*1000000), tried until
                ' one is not in BlokCollection. For example, Rnd()=0.4235 gives the suffix 423500.
                Dim blockName As String = Resources.StringTable.DefaultBlockName()
                Do Until blockName <> Resources.StringTable.DefaultBlockName()
                    Dim adi As String = Resources.StringTable.GetString818() & Int(Rnd() * 1000000)
                    If RibbonSetup.MainForm.BlokCollection.Contains(adi) = False Then
                        blockName = adi
                        Exit Do
                    End If
                Loop

                newBlock.Name = blockName

                ' Every entity is shifted by the negated mouse point, so block coordinates are
                ' relative to it. For example, mp=(10,5,0) and an entity at (12,7,0) gives
                ' (2,2,0).
                Dim dX As Double = -mp.X
                Dim dY As Double = -mp.Y
                Dim dZ As Double = -mp.Z

                newBlock.Origin = mp

                For Each item In SecilenCizgiler
                    Dim dIntPtr As GCHandle = Nothing
                    dIntPtr = GCHandle.FromIntPtr(item)

                    Dim k = dIntPtr.Target

                    ' A block insert can only be pasted if its block definition, the layers that
                    ' definition uses and its attribute definitions exist here, so these are
                    ' brought over first.
                    If k.Type = ObjLib.EntityType.linkedObject Then
                        Dim tempBlok As ObjLib.BlockInsert = k
                        ' The definition is cloned only when no block of that name exists yet. An
                        ' existing one is reused as it is.
                        If RibbonSetup.MainForm.BlokCollection.Contains(tempBlok.blok1.Name) = False Then
                            Dim newBlk As ObjLib.Block = Nothing
                            newBlk = tempBlok.blok1.Clone()
                            For Each oItem As IntPtr In newBlk.Objects
                                Dim dInt As GCHandle = Nothing
                                dInt = GCHandle.FromIntPtr(oItem)
                                Dim o As ObjLib.Entity = dInt.Target

                                ' A missing layer is cloned from the first clipboard layer handle
                                ' whose name matches the member's layer.
                                If RibbonSetup.MainForm.activePage.LayerCollection.ContainsKey(o.Layer) = False Then
                                    For Each layItem As IntPtr In layerCollection
                                        Dim dIntPtrLayers As GCHandle = Nothing
                                        dIntPtrLayers = GCHandle.FromIntPtr(layItem)
                                        Dim lay As ObjLib.Layers = dIntPtrLayers.Target

                                        If lay.Name = o.Layer = True Then
                                            Dim newLayer = lay.Clone()
                                            Dim ___newLayerGc As GCHandle = Nothing
                                            ___newLayerGc = GCHandle.Alloc(newLayer)
                                            newLayer.Handle = GCHandle.ToIntPtr(___newLayerGc)
                                            ___newLayerGc = Nothing
                                            ' Each new layer takes the next GL list number from
                                            ' SonGlListNo and is owned by the active page.
                                            RibbonSetup.MainForm.SonGlListNo += 1
                                            newLayer.GlID = RibbonSetup.MainForm.SonGlListNo
                                            newLayer.Owner = RibbonSetup.MainForm.activePage.id
                                            RibbonSetup.MainForm.activePage.LayerCollection.Add(o.Layer, newLayer)
                                            newLayer = Nothing
                                            Exit For
                                        End If
                                    Next

                                End If
                                ' The member is rebound to the layer object of the target page,
                                ' not to the one on the clipboard.
                                o._Layer = RibbonSetup.MainForm.activePage.LayerCollection.Item(o.Layer)
                            Next
                            ' The cloned definition is drawn before it is registered under its own
                            ' name.
                            newBlk.Draw()
                            RibbonSetup.MainForm.BlokCollection.Add(newBlk, newBlk.Name)
                        End If

                        If tempBlok.Attributes IsNot Nothing And attributeIntptrCollection IsNot Nothing Then
                            For ai As Int32 = 0 To tempBlok.Attributes.Count - 1
                                Dim att As ObjLib.AttributeStructureShort = tempBlok.Attributes.Item(ai)
                                ' An attribute definition is added only when no definition of that
                                ' name exists. It is rebuilt field by field from the clipboard
                                ' copy and typed as attdef.
                                If RibbonSetup.MainForm.AttributeCollection.Contains(att.Name) = False Then
                                    Dim attrgc As GCHandle = Nothing
                                    ' This lookup needs the handle allocated by the last Cut or
                                    ' Copy to still be allocated.
                                    attrgc = GCHandle.FromIntPtr(attributeIntptrCollection(att.Name))
                                    Dim ___attr As ObjLib.AttributeStructure = attrgc.Target
                                    Dim attdk As New ObjLib.AttributeStructure
                                    attdk.Type = ObjLib.EntityType.attdef
                                    attdk.Name = ___attr.Name
                                    attdk.DefaultValue = ___attr.DefaultValue
                                    attdk.Promt = ___attr.Promt
                                    attdk.TextStyle = ___attr.TextStyle
                                    attdk.TextJustification = ___attr.TextJustification
                                    attdk.TextHeight = ___attr.TextHeight
                                    attdk.TextRotation = ___attr.TextRotation
                                    attdk.Invisible = ___attr.Invisible
                                    attdk.Verify = ___attr.Verify
                                    attdk.Lock = ___attr.Lock
                                    attdk.Constant = ___attr.Constant
                                    attdk.InsertPt = ___attr.InsertPt
                                    RibbonSetup.MainForm.AttributeCollection.Add(attdk, attdk.Name)
                                End If
                            Next
                        End If

                    End If

                    Dim ent As Object = Nothing
                    ' Clone fills ent by reference. The clone gets its own GCHandle, and that
                    ' handle is stored on the clone as its Handle.
                    k.Clone(ent)
                    Dim ___gc As GCHandle = Nothing
                    ___gc = GCHandle.Alloc(ent)
                    ent.Handle = GCHandle.ToIntPtr(___gc)

                    ' The same layer-cloning rule used for block members is applied here to the
                    ' pasted entity.
                    If RibbonSetup.MainForm.activePage.LayerCollection.ContainsKey(ent.Layer) = False Then
                        For Each layItem As IntPtr In layerCollection
                            Dim dIntPtrLayers As GCHandle = Nothing
                            dIntPtrLayers = GCHandle.FromIntPtr(layItem)
                            Dim lay As ObjLib.Layers = dIntPtrLayers.Target

                            If lay.Name = ent.Layer Then

                                Dim newLayer = lay.Clone()
                                Dim newLayerGc As GCHandle = Nothing
                                newLayerGc = GCHandle.Alloc(newLayer)
                                newLayer.Handle = GCHandle.ToIntPtr(newLayerGc)
                                newLayerGc = Nothing
                                RibbonSetup.MainForm.SonGlListNo += 1
                                newLayer.GlID = RibbonSetup.MainForm.SonGlListNo
                                newLayer.Owner = RibbonSetup.MainForm.activePage.id
                                RibbonSetup.MainForm.activePage.LayerCollection.Add(ent.Layer, newLayer)
                                newLayer = Nothing

                                Exit For
                            End If
                        Next

                    End If

                    ent._Layer = RibbonSetup.MainForm.activePage.LayerCollection.Item(ent.Layer)
                    ' These members are set and invoked by name through late binding, so the calls
                    ' work for any entity type that exposes them.
                    CallByName(ent, Resources.StringTable.CachedString549(), CallType.Let, 0)
                    CallByName(ent, Resources.StringTable.GetString822(), CallType.Method)

                    ' The move happens between the two GetString822 calls, followed by a
                    ' GetString824 call, and only then is the entity added to the block relative
                    ' to mp.
                    ent.Move(dX, dY, dZ)
                    CallByName(ent, Resources.StringTable.GetString824(), CallType.Method)
                    CallByName(ent, Resources.StringTable.GetString822(), CallType.Method)
                    newBlock.AddEntity(ent, mp)

                Next

                ' The block gets a new GL id, is drawn and has its bounding box updated before it
                ' is registered, so it is ready for insertion.
                Dim blID = ObjLib.GeometryHelpers.GetGlID
                newBlock.ID = blID
                newBlock.Draw()
                newBlock.bboxupdate()
                RibbonSetup.MainForm.BlokCollection.Add(newBlock, newBlock.Name)
                ' The insert parameters are reset to unit scale and zero angle, so the block is
                ' placed exactly as it was cut or copied.
                ObjLib.GeometryHelpers.InsertForm.BlkScaleX = 1
                ObjLib.GeometryHelpers.InsertForm.BlkScaleY = 1
                ObjLib.GeometryHelpers.InsertForm.BlkScaleZ = 1
                ObjLib.GeometryHelpers.InsertForm.BlkAngle = 0
                ObjLib.BlockInsertForm.BlockName = newBlock.Name
                ' The array bound of 1 creates two vertices. Index 1 is seeded with the current
                ' mouse point as the starting insertion point.
                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {}
                RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.newMousePt
                DrawingCommands.BeginBlockInsert()

                ' The clipboard is cleared, so pasting again needs a new Cut or Copy.
                Clipboard.Clear()

            End If
            ' The redraw runs whether or not anything was pasted.
            RibbonSetup.MainForm.CizimListUpdate(EntityUpdate.Normal)
            RibbonSetup.MainForm.glControlPaint()
        End If
    End Sub

    ''' <summary>
    ''' Enables and shows the edit, selection, zoom and repeat menu items according to the clipboard
    ''' contents and the current selection.
    ''' </summary>
    Public Sub UpdateClipboardMenus()
        If RibbonSetup.MainForm IsNot Nothing Then
            Dim dataObj As System.Windows.Forms.DataObject = Clipboard.GetDataObject()
            ''yapistirmada xref bloklardan cikarmayi secme butonlariu kaldirir.
            My.Forms.MenuForm.ExtractFromXrefMenuItem.Visible = False
            My.Forms.MenuForm.ExtractFromXrefButton.Visible = False


            ' When either clipboard format or a selection exists, every edit item is disabled
            ' first and then re-enabled case by case. Otherwise those items keep their previous
            ' state.
            If dataObj.GetDataPresent(Resources.StringTable.GetString812()) = True Or dataObj.GetDataPresent(Resources.StringTable.GetString807()) = True Or RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then

                My.Forms.MenuForm.CutMenuItem.Enabled = False

                My.Forms.MenuForm.CutButton.Enabled = False
                My.Forms.MenuForm.CopyMenuItem.Enabled = False
                My.Forms.MenuForm.CopyButton.Enabled = False
                My.Forms.MenuForm.PasteMenuItem.Enabled = False
                My.Forms.MenuForm.PasteButton.Enabled = False
                My.Forms.MenuForm.PasteAsBlockMenuItem.Enabled = False
                My.Forms.MenuForm.CopyWithBasePointMenuItem.Enabled = False

                My.Forms.MenuForm.DeleteMenuItem.Enabled = False
                My.Forms.MenuForm.MoveMenuItem.Enabled = False
                My.Forms.MenuForm.RotateMenuItem.Enabled = False
                My.Forms.MenuForm.ScaleMenuItem.Enabled = False

                If dataObj.GetDataPresent(Resources.StringTable.GetString812()) = True Then
                    My.Forms.MenuForm.CopyMenuItem.Enabled = True
                    My.Forms.MenuForm.CopyButton.Enabled = True
                    My.Forms.MenuForm.PasteMenuItem.Enabled = True
                    My.Forms.MenuForm.PasteButton.Enabled = True
                    My.Forms.MenuForm.PasteAsBlockMenuItem.Enabled = True
                End If
                ' For example, with cut data on the clipboard and nothing selected, only Paste,
                ' the Paste button and Paste As Block end up enabled.
                If dataObj.GetDataPresent(Resources.StringTable.GetString807()) = True Then

                    My.Forms.MenuForm.PasteMenuItem.Enabled = True
                    My.Forms.MenuForm.PasteButton.Enabled = True
                    My.Forms.MenuForm.PasteAsBlockMenuItem.Enabled = True
                End If

                If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then
                    My.Forms.MenuForm.CutMenuItem.Enabled = True
                    My.Forms.MenuForm.CutButton.Enabled = True
                    My.Forms.MenuForm.CopyMenuItem.Enabled = True
                    My.Forms.MenuForm.CopyButton.Enabled = True
                    My.Forms.MenuForm.CopyWithBasePointMenuItem.Enabled = True
                    My.Forms.MenuForm.DeleteMenuItem.Enabled = True
                    My.Forms.MenuForm.MoveMenuItem.Enabled = True
                    My.Forms.MenuForm.RotateMenuItem.Enabled = True
                    My.Forms.MenuForm.ScaleMenuItem.Enabled = True
                End If

                If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then
                    ' The loop stops at the first xref. Non-xref entities are skipped.
                    For Each collCount As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler

                        Dim pyra As GCHandle
                        pyra = GCHandle.FromIntPtr(collCount)
                        Dim KilavuzCizgisi As ObjLib.Entity = pyra.Target
                        If KilavuzCizgisi IsNot Nothing Then
                            If KilavuzCizgisi.Type <> ObjLib.EntityType.xref Then
                                Continue For
                            Else
                                My.Forms.MenuForm.ExtractFromXrefMenuItem.Visible = True
                                My.Forms.MenuForm.ExtractFromXrefButton.Visible = True
                                Exit For
                            End If

                        Else
                            ' A handle whose target is Nothing clears the whole selection and ends
                            ' the scan.
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                            Exit For
                        End If
                    Next
                End If

            End If
            ' An image on the clipboard enables the Paste menu item only, not the Paste button.
            If Clipboard.ContainsImage = True Then
                My.Forms.MenuForm.PasteMenuItem.Enabled = True
            End If
            My.Forms.MenuForm.SelectionMenuItem1.Visible = False
            My.Forms.MenuForm.SelectionMenuItem2.Visible = False
            My.Forms.MenuForm.SelectionMenuItem3.Visible = False
            My.Forms.MenuForm.SelectionMenuItem4.Visible = False
            My.Forms.MenuForm.SelectionMenuItem5.Visible = False
            My.Forms.MenuForm.SelectionMenuItem6.Visible = False
            My.Forms.MenuForm.SelectionMenuItem7.Visible = False

            ' The seven selection items are visible only while something is selected.
            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then
                My.Forms.MenuForm.SelectionMenuItem1.Visible = True
                My.Forms.MenuForm.SelectionMenuItem2.Visible = True
                My.Forms.MenuForm.SelectionMenuItem3.Visible = True
                My.Forms.MenuForm.SelectionMenuItem4.Visible = True
                My.Forms.MenuForm.SelectionMenuItem5.Visible = True
                My.Forms.MenuForm.SelectionMenuItem6.Visible = True
                My.Forms.MenuForm.SelectionMenuItem7.Visible = True
            End If

            My.Forms.MenuForm.RepeatLastCommandMenuItem.Visible = False
            My.Forms.MenuForm.PanMenuItem.Enabled = True
            My.Forms.MenuForm.ZoomMenuItem.Enabled = True
            My.Forms.MenuForm.ZoomPreviousMenuItem.Enabled = False

            ' Zoom Previous is enabled only when earlier zoom states have been recorded.
            If RibbonSetup.MainForm.ZoomCollection.Count > 0 Then
                My.Forms.MenuForm.ZoomPreviousMenuItem.Enabled = True
            End If

            ' Entity editing is always disabled here.
            My.Forms.MenuForm.EditEntityMenuItem.Enabled = False
            My.Forms.MenuForm.EditEntityButton.Enabled = False

            My.Forms.MenuForm.RepeatLastCommandMenuItem.Visible = False
            ' Repeat Last Command is shown only when at least one command has been recorded.
            If RibbonSetup.MainForm.LastCommand.Count <> 0 Then
                My.Forms.MenuForm.RepeatLastCommandMenuItem.Visible = True
            End If

        End If
    End Sub
End Module
End Namespace
