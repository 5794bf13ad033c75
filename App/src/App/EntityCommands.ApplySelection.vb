' Reacts when a drawing entity is selected: it turns the GCHandle pointer back into the entity and
' updates the shared selection state on MainForm.activePage, whose SecilenCizgiler list holds
' IntPtr handles. Grouped entities are pulled into the selection, and the entity is then routed by
' its Type and TypeAlt codes to the planning (planlamaobj) or Eds handlers when those objects
' exist. The selection list is loaded into the property palette and grips are added. Some polyline
' kinds return early after filling their own property grid. FindPolyLineById scans every layer of
' ActiveDoc1 for a polyline by ID. Option Compare Text makes the = string comparisons in this file
' case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices
Imports App.Resources

Namespace App
Partial Module EntityCommands

    Public Sub ApplyEntitySelection(ByVal entityHandle As IntPtr, ByVal selected As Boolean)
        ' Selection is handled only when DrawingMode is 0, so a selection made while a drawing
        ' command runs changes nothing here.
        If MainForm.DrawingMode <> 0 Then
            Return
        End If
        ' Comparing an IntPtr to Nothing tests for IntPtr.Zero, which cannot be passed to
        ' GCHandle.FromIntPtr.
        If entityHandle = Nothing Then
            Return
        End If
        ' The pointer is a GCHandle made from the entity, so Target gives back the managed object;
        ' a handle whose target is not an Entity makes the CType cast throw.
        Dim handle As GCHandle = GCHandle.FromIntPtr(entityHandle)
        Dim entity As ObjLib.Entity = CType(handle.Target, ObjLib.Entity)

        ' Entities of type 120 are ignored completely: no grips, no palette update.
        If entity.Type = 120 Then
            Return
        End If
        ' Group expansion is keyed on the first handle in the list. If that entity has a GroupNo
        ' above 0, every entity on every layer with the same GroupNo is given the same Selected
        ' flag as that first entity.
        If MainForm.activePage.SecilenCizgiler.Count > 0 Then
            Dim firstHandle As GCHandle = GCHandle.FromIntPtr(MainForm.activePage.SecilenCizgiler.Item(0))
            Dim firstEntity As ObjLib.Entity = CType(firstHandle.Target, ObjLib.Entity)
            If firstEntity.GroupNo > 0 Then
                Dim groupId As Long = firstEntity.GroupNo
                For Each layer As ObjLib.Layers In MainForm.activePage.LayerCollection.Values
                    For Each item As IntPtr In layer.CollectionEntities
                        Dim itemHandle As GCHandle = GCHandle.FromIntPtr(item)
                        Dim member As ObjLib.Entity = CType(itemHandle.Target, ObjLib.Entity)
                        If member.GroupNo = groupId Then
                            member.Selected = firstEntity.Selected

                            ' The Contains check keeps each handle in the list only once, so
                            ' selecting a group twice adds no duplicates.
                            If Not (MainForm.activePage.SecilenCizgiler.Contains(member.Handle)) Then
                                MainForm.activePage.SecilenCizgiler.Add(member.Handle)
                            End If

                        End If
                    Next
                Next
            End If
        End If
        ' activePage is looked up again from ActivePages by the ActiveTab string, so the rest of
        ' the method uses the page of the current tab.
        If MainForm.ActivePages.ContainsKey(MainForm.ActiveTab.ToString) Then
            MainForm.activePage = MainForm.ActivePages.Item(MainForm.ActiveTab.ToString)
        End If

        Dim entityLayer As ObjLib.Layers = MainForm.activePage.LayerCollection.Item(entity.Layer)

        ' For a type 12 solid, elements 12, 13 and 14 of its matrix become PosOk, and the solid is
        ' added to secilen3dObjeler.
        If entity.Type = 12 Then
            Dim solid As ObjLib.Solid3d = CType(entity, ObjLib.Solid3d)
            MainForm.PosOk = New ObjLib.Vector(solid.matrix(12), solid.matrix(13), solid.matrix(14))
            MainForm.secilen3dObjeler.Add(solid) 'Seçili 3d objelere ekleniyor'
        End If

        If entity.TypeAlt = 761 Then


            Dim block As ObjLib.BlockInsert = CType(entity, ObjLib.BlockInsert)
            If block.Attributes IsNot Nothing Then
                ' The attribute's default value is compared with the = operator, which is
                ' case-insensitive under Option Compare Text. A match makes this block the
                ' planning object's parselsec.
                If block.Attributes.Item(StringTable.CachedString575()).DefaultValue = StringTable.GetString783() Then
                    My.Forms.MainForm.planlamaobj.parselsec = block
                End If

            End If

        End If

        If entity.Type = 9 Then
            If My.Forms.MainForm.Edsobj IsNot Nothing Then
                Dim edsBlock As ObjLib.BlockInsert = CType(entity, ObjLib.BlockInsert)
                ' Only blocks that carry this attribute key are passed on, and only while the Eds
                ' active layer exists and is visible.
                If edsBlock.Attributes IsNot Nothing AndAlso edsBlock.Attributes.ContainsKey(StringTable.StringAt2649()) = True Then


                    If My.Forms.MainForm.Edsobj.ActiveLayer IsNot Nothing AndAlso My.Forms.MainForm.Edsobj.ActiveLayer._Visible Then
                        My.Forms.MainForm.Edsobj.ActiveLayer.secim_fonk_e(edsBlock)
                    End If
                End If
            End If
        End If

        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
            If entity.Type = 9 Then
                Dim planBlock As ObjLib.BlockInsert = CType(entity, ObjLib.BlockInsert)
                If planBlock.TypeAlt = 761 Then
                    If My.Forms.MainForm.planlamaobj.ActiveLayer IsNot Nothing AndAlso My.Forms.MainForm.planlamaobj.ActiveLayer._Visible Then
                        My.Forms.MainForm.planlamaobj.ActiveLayer.secim_fonk_e(planBlock)

                    End If
                End If
                ' String.Contains is an ordinal, case-sensitive match, so Option Compare Text does
                ' not apply to this block-name test.
                If planBlock.blok1.Name.Contains(StringTable.StringAt2632()) Then
                    If My.Forms.MainForm.planlamaobj.adsvarfunction IsNot Nothing AndAlso My.Forms.MainForm.planlamaobj.adsvarfunction._Visible Then
                        My.Forms.MainForm.planlamaobj.adsvarfunction.secim_fonk_e(planBlock)
                        ' After the planning function handles the block, its res1 is given a red
                        ' selection color, a white color and the default text function. The
                        ' property named by the string table, reached late-bound, then gets
                        ' KeepGeometry set to True.
                        My.Forms.MainForm.planlamaobj.adsvarfunction.res1.SelectionColor = System.Drawing.Color.Red
                        My.Forms.MainForm.planlamaobj.adsvarfunction.res1.Color = Color.White
                        My.Forms.MainForm.planlamaobj.adsvarfunction.res1.TextFunction = StringTable.DefaultTextFunction()
                        CallByName(My.Forms.MainForm.planlamaobj.adsvarfunction, StringTable.GetString1139(), CallType.Get).KeepGeometry = True
                    End If
                End If


            End If
            If entity.Type = 3 Then
                Dim bandPolyLine As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                ' A type 3 polyline on this named layer fills its own property grid, gets grips
                ' and returns. The shared palette fill and the label selection further down are
                ' skipped for it.
                If bandPolyLine._Layer.Name.ToUpper = StringTable.GetString1017() Or bandPolyLine._Layer.Name.ToUpper = StringTable.GetString1017() Then
                    bandPolyLine.PropGridisle()
                    AddGrips(entity)
                    Return
                End If
            End If
            If entity.Type = 3 Then
                Select Case entity.TypeAlt
                    Case 756
                        If My.Forms.MainForm.planlamaobj IsNot Nothing Then
                            If My.Forms.MainForm.planlamaobj.ActiveLayer IsNot Nothing Then
                                If My.Forms.MainForm.planlamaobj.ActiveLayer._Visible Then
                                    ' selected1 must be set before the parameterless secim_fonk_e
                                    ' call, which has no other way to receive the polyline.
                                    Dim pol As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                                    My.Forms.MainForm.planlamaobj.ActiveLayer.selected1 = pol
                                    My.Forms.MainForm.planlamaobj.ActiveLayer.secim_fonk_e()
                                End If
                            End If
                        End If
                        If My.Forms.MainForm.Edsobj IsNot Nothing Then
                            If ObjLib.GeometryHelpers.iletken_J_renk_goster Then
                                Dim pol As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                                ' The Eds method is called by the name held in the string table,
                                ' and only while the iletken_J_renk_goster flag is on. This case
                                ' does not return, so the polyline still reaches the palette,
                                ' grips and label steps below.
                                CallByName(My.Forms.MainForm.Edsobj, StringTable.StringAt2652(), CallType.Method, pol)
                            End If
                        End If

                    ' The two ranges leave out 328. So TypeAlt 328 falls through to the general
                    ' palette path, while 330 matches here and keeps the default layer name
                    ' because the inner Select has no case for it.
                    Case 299 To 327, 329 To 400
                        If ObjLib.GeometryHelpers.PropertyForm Is Nothing Then
                            ' With no PropertyForm the method ends here, before grips are added.
                            Exit Sub
                        End If

                        Dim polylinedto As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                        Dim layername1 As String = StringTable.DefaultLayerName()
                        Select Case polylinedto.TypeAlt
                            Case 302
                                layername1 = StringTable.StringAt2653()
                            Case 320
                                layername1 = StringTable.StringAt2654()
                            Case 310
                                layername1 = StringTable.StringAt2655()
                            Case 316
                                layername1 = StringTable.StringAt2656()
                            Case 301
                                layername1 = StringTable.StringAt2657()
                            Case 321
                                layername1 = StringTable.StringAt2658()
                            Case 303
                                layername1 = StringTable.StringAt2659()
                            Case 304
                                layername1 = StringTable.StringAt2660()
                            Case 313
                                layername1 = StringTable.StringAt2661()
                            Case 312
                                layername1 = StringTable.StringAt2662()
                            Case 309
                                layername1 = StringTable.StringAt2663()
                            Case 314
                                layername1 = StringTable.StringAt2664()
                            Case 306
                                layername1 = StringTable.StringAt2665()
                            Case 307
                                layername1 = StringTable.StringAt2666()
                            Case 311
                                layername1 = StringTable.StringAt2667()
                            Case 322
                                layername1 = StringTable.StringAt2668()
                            Case 308
                                layername1 = StringTable.StringAt2669()
                            Case 323
                                layername1 = StringTable.StringAt2670()
                            Case 324
                                layername1 = StringTable.StringAt2671()
                            Case 325
                                layername1 = StringTable.StringAt2672()
                            Case 326
                                layername1 = StringTable.StringAt2673()
                            Case 327
                                layername1 = StringTable.StringAt2674()
                        End Select
                        ' showEngelProp runs only while the palette is visible. The polyline's
                        ' property grid and grips are set up either way, and then the method
                        ' returns.
                        If ObjLib.GeometryHelpers.PropertyForm.Visible Then
                            ObjLib.GeometryHelpers.PropertyForm.showEngelProp(polylinedto, layername1)
                        End If

                        polylinedto.PropGridisle()
                        AddGrips(entity)
                        Return
                End Select

            End If
        End If

        If MainForm.activePage.SecilenCizgiler.Count > 0 Then
            ' upperIndex is the last index to fill, capped at the palette limit. With 50 selected
            ' and a limit of 20, upperIndex becomes 20, so New Object(20) has 21 slots and the
            ' loop stops after the 21st entry.
            Dim upperIndex As Integer = MainForm.activePage.SecilenCizgiler.Count - 1
            If ObjLib.GeometryHelpers.PropertyForm IsNot Nothing Then
                With ObjLib.GeometryHelpers.PropertyForm
                    If ObjLib.GeometryHelpers.PropertyForm.Visible = True Then
                        If upperIndex > GlobalSettings.Selection_Modes_ObjectLimitPropPalette Then
                            upperIndex = GlobalSettings.Selection_Modes_ObjectLimitPropPalette
                        End If
                        .PropertyGridObjeArray = New Object(upperIndex) {}
                        Dim index As Integer = 0
                        ' At 1000 or more selected handles the array is still created and
                        ' assigned, but every slot is left as Nothing.
                        If MainForm.activePage.SecilenCizgiler.Count < 1000 Then
                            For Each selectedItem As IntPtr In MainForm.activePage.SecilenCizgiler ' gruplugrou secince propertye gonderiyor
                                If index > upperIndex Then
                                    Exit For
                                End If
                                Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(selectedItem)
                                Dim selectedEntity As ObjLib.Entity = CType(selectedHandle.Target, ObjLib.Entity)
                                .PropertyGridObjeArray(index) = New Object
                                .PropertyGridObjeArray(index) = selectedEntity
                                index = index + 1
                            Next
                        End If
                        If .PropertyGridObjeArray IsNot Nothing Then
                            ' Any exception raised while assigning selectedObjects or repainting
                            ' is caught and discarded, so the grips and label steps still run.
                            Try
                                .selectedObjects = .PropertyGridObjeArray
                                .CustomObject_selected = Nothing
                                .Invalidate()
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End With
            End If
        End If

        ' Every path that reaches this point adds grips, whether or not the palette was updated.
        AddGrips(entity)

        If entity.Type = 3 Then
            Dim polyLine As ObjLib.PolyLineObj
            If entity.TypeAlt = 756 Then
                polyLine = CType(entity, ObjLib.PolyLineObj)
            End If
            ' A 756 polyline with this attribute stores an ID in it. Type 7 / TypeAlt 769 text on
            ' the polyline's layer whose Uniqid equals that ID is selected with it. These labels
            ' join the list after the palette was filled, so this call does not show them in the
            ' palette.
            If entity.TypeAlt = 756 AndAlso entity.Attributes IsNot Nothing Then
                If entity.Attributes.ContainsKey(StringTable.GetString868()) Then
                    Dim ids As Long = entity.Attributes.Item(StringTable.GetString868()).DefaultValue
                    Dim layername As String = entity._Layer.Name
                    ' The layer collection is reached late-bound through two property names on
                    ' ActiveDoc1, and the polyline's layer name is looked up in it.
                    If CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get).ContainsKey(layername) Then
                        Dim layer As ObjLib.Layers = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get).Item(layername)
                        For Each item As IntPtr In layer.CollectionEntities
                            Dim itemHandle As GCHandle = GCHandle.FromIntPtr(item)
                            Dim labelEntity As ObjLib.Entity = CType(itemHandle.Target, ObjLib.Entity)
                            Select Case labelEntity.Type
                                Case 7
                                    Select Case labelEntity.TypeAlt
                                        Case 769
                                            Dim textd As ObjLib.TextObj = CType(labelEntity, ObjLib.TextObj)
                                            Dim id1 As Long = textd.Uniqid
                                            If ids = id1 Then
                                                labelEntity.Selected = True
                                                If MainForm.activePage.SecilenCizgiler.Contains(labelEntity.Handle) = False Then
                                                    MainForm.activePage.SecilenCizgiler.Add(labelEntity.Handle)
                                                End If
                                            End If
                                    End Select
                            End Select
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Public Function FindPolyLineById(ByVal id As Integer) As ObjLib.PolyLineObj
        ' A third late-bound property gives the enumerable set of layers. Layers are scanned in
        ' the order it yields them, and the first type 3 / TypeAlt 756 entity whose ID matches is
        ' returned.
        For Each layer As ObjLib.Layers In CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
            For Each item As IntPtr In layer.CollectionEntities
                Dim itemHandle As GCHandle = GCHandle.FromIntPtr(item)
                Dim candidate As ObjLib.Entity = CType(itemHandle.Target, ObjLib.Entity)
                If candidate.Type = 3 AndAlso candidate.TypeAlt = 756 AndAlso candidate.ID = id Then
                    Return CType(candidate, ObjLib.PolyLineObj)

                End If
            Next
        Next
        ' If no layer holds a matching polyline, the caller gets Nothing and must check for it.
        Return Nothing
    End Function

End Module
End Namespace
