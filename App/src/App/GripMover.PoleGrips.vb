' Applies the drag of one selection grip on a block insert and keeps the drawing consistent with
' it. Grip indexes 0 to 2 move the block itself. The move then drags along point entities and
' polyline ends that sat on the old origin, shifts label entities linked by stored ids by the same
' delta, clears two flag bits and records undo entries. Higher indexes move the insertion point of
' one attribute instead. In every case the grip list is cleared and rebuilt from the block at the
' end. Option Compare Text makes the string comparisons and Select Case matches on block names and
' attribute values case-insensitive.
Option Compare Text

Imports System.Math
Imports System.Runtime.InteropServices
Imports App.Resources
Imports ObjLib
Imports OpenTK
Imports Tao.OpenGl


Namespace App
Partial Module GripMover

    ''' <summary>
    ''' mainblok is the block being edited, cizgiulusturmahandlesekli is the index of the dragged
    ''' grip in RibbonSetup.MainForm.SecimGrips, and pt is the grip's dropped position; the method
    ''' reads and then rebuilds that shared grip list and appends entries to the main form's
    ''' UndoClass.
    ''' </summary>
    Public Sub ApplyGripMove(ByVal mainblok As BlockInsert, ByVal cizgiulusturmahandlesekli As Integer, ByVal pt As Vector)

        ' Origin before the move, used by the later scans as the position that connected points
        ' and polyline ends must match.
        Dim blokyeriOld As Vector
        Dim blokAdi As String

        ' Holds the displacement finally applied to the origin; the undo entry, the flag clearing
        ' test and every label shift reuse this same delta.
        Dim ptOld As Vector
        Dim ptPaste As Vector

        Select Case cizgiulusturmahandlesekli
            ' For grips 0 to 2, ptOld starts as pt minus the current origin, which is already the
            ' right delta for grip 0, and ptPaste starts at zero.
            Case 0 To 2
                blokyeriOld = mainblok.Origin
                ptOld = pt - mainblok.Origin
                ptPaste = New Vector(0, 0, 0)

                Select Case cizgiulusturmahandlesekli
                    Case Is = 0
                        ' Grip 0 sits on the origin itself, so the origin simply becomes pt.
                        mainblok.Origin = pt

                    Case Is = 1
                        blokAdi = mainblok.blok1.Name

                        Select Case blokAdi
                            ' For grip 1 the handle sits at a fixed offset from the origin that
                            ' depends on the block definition's name; this group's handle is 19
                            ' units along X.
                            Case StringTable.GetString1185(), StringTable.GetString1186(), StringTable.GetString1185(), StringTable.GetString1187(), StringTable.GetString1188(), StringTable.GetString1189(), StringTable.GetString1190(), StringTable.GetString1191(), StringTable.GetString1192(), StringTable.GetString1193(), StringTable.GetString1194(), StringTable.GetString1195()
                                ptPaste = New Vector(19, 0, 0)

                            Case StringTable.GetString1196(), StringTable.GetString1197()
                                ptPaste = New Vector(25, 0, 0)

                            Case StringTable.GetString1198(), StringTable.GetString1199(), StringTable.GetString1200(), StringTable.GetString1201()
                                ptPaste = New Vector(0, -20, 0)

                            Case StringTable.GetString1202(), StringTable.GetString1203()
                                ptPaste = New Vector(0, -2, 0)

                            Case StringTable.GetString1204(), StringTable.GetString1205()
                                ptPaste = New Vector(0, -8.5, 0)

                            Case StringTable.GetString1206()
                                ptPaste = New Vector(0, -10, 0)
                            ' Names not listed keep a zero offset, so grip 1 then behaves like
                            ' grip 0.
                            Case Else

                        End Select
                        ' Worked example: origin (100,50), a name from the 19-unit group and pt
                        ' (130,50) give ptOld = (130,50) - (119,50) = (11,0). The new origin is
                        ' (111,50), so origin plus offset lands exactly on pt.
                        ptOld = pt - (mainblok.Origin + ptPaste)
                        mainblok.Origin += ptOld

                    Case Is = 2
                        blokAdi = mainblok.blok1.Name

                        Select Case blokAdi
                            ' Grip 2 uses its own offset table, so the same name can place this
                            ' handle elsewhere; the first group's handle is at (9.5,-35) from the
                            ' origin.
                            Case StringTable.GetString1185(), StringTable.GetString1186(), StringTable.GetString1185(), StringTable.GetString1187(), StringTable.GetString1188(), StringTable.GetString1189(), StringTable.GetString1190()
                                ptPaste = New Vector(9.5, -35, 0)
                            Case StringTable.GetString1196()
                                ptPaste = New Vector(25, 0, 0)

                            Case StringTable.GetString1191(), StringTable.GetString1192()
                                ptPaste = New Vector(19, -30, 0)

                            Case StringTable.GetString1194(), StringTable.GetString1195()
                                ptPaste = New Vector(0, -30, 0)

                            Case StringTable.GetString1198(), StringTable.GetString1199(), StringTable.GetString1200(), StringTable.GetString1201()
                                ptPaste = New Vector(0, -20, 0)

                            Case StringTable.GetString1202(), StringTable.GetString1203()
                                ptPaste = New Vector(0, -2, 0)

                            Case StringTable.GetString1204(), StringTable.GetString1205()
                                ptPaste = New Vector(0, -8.5, 0)

                            Case Else
                        End Select

                        ' Same rule as grip 1: the origin moves so that origin plus this grip's
                        ' offset equals pt, and ptOld keeps that displacement.
                        ptOld = pt - (mainblok.Origin + ptPaste)
                        mainblok.Origin += ptOld
                End Select

                ' Called with a zero displacement after the origin has already been set, before
                ' the bounding box is recomputed and the block redrawn.
                mainblok.MoveEnd(0, 0, 0)

                mainblok.BBoxupdate()
                mainblok.regen()

                ''''''undoredo işlemi'''
                RibbonSetup.MainForm.UndoClass.Ekle(mainblok, ptOld, Nothing, UndoRedoEvent.MoveEntLastBase, RibbonSetup.MainForm.UndoClass.SiraNo)


                ' For AG1_direk blocks whose attribute value equals one of two strings and which
                ' carry a particular attribute, a property on ENHObj is set to True through late
                ' binding, but only when that object exists.
                If mainblok.TypeAlt = EntTypes.AG1_direk Then
                    Dim direkTipi As String = mainblok.Attributes(StringTable.CachedString575()).DefaultValue
                    If direkTipi = StringTable.GetString1014() Or direkTipi = StringTable.GetString783() Then
                        If mainblok.Attributes.ContainsKey(StringTable.GetString1207()) Then
                            If My.Forms.EditorForm.ENHObj IsNot Nothing Then CallByName(My.Forms.EditorForm.ENHObj, StringTable.GetString1208(), CallType.Let, True)
                        End If
                    End If
                End If


                ' Scans every visible, unfrozen, unlocked layer of the active page for entities
                ' anchored on the old origin.
                If mainblok.Attributes IsNot Nothing Then


                    For Each layer In RibbonSetup.MainForm.activePage.LayerCollection.Values

                        If layer.IsVisible And layer.isFrozen = False And layer.IsLocked = False Then
                            ' An exception while walking one layer shows its message and abandons
                            ' the rest of that layer; the scan then continues with the next layer.
                            Try

                                For Each h In layer.CollectionEntities
                                    ' Layer collections store GCHandle pointers, so each entity is
                                    ' recovered from the handle's Target.
                                    Dim ent = CType(GCHandle.FromIntPtr(h).Target, Entity)

                                    ' Type 2 entities are handled as points and type 3 as
                                    ' polylines. Matching compares only X and Y within 0.01, so Z
                                    ' is ignored.
                                    Select Case ent.Type

                                        Case Is = 2

                                            Dim linept As PointEnt
                                            linept = CType(ent, PointEnt)
                                            ' A point within 0.01 of the old origin is set to pt's
                                            ' X and Y exactly, rather than shifted by the delta.
                                            If Abs(linept._x - blokyeriOld.X) < 0.01 AndAlso Abs(linept._y - blokyeriOld.Y) < 0.01 Then
                                                linept._x = pt.X
                                                linept._y = pt.Y
                                                linept.regen()
                                                linept.BBoxupdate()
                                            End If

                                        Case Is = 9
                                            If ent.TypeAlt = EntTypes.AG1_direk Then
                                            End If

                                        Case Is = 3
                                            If ent.TypeAlt = EntTypes.AG1_Hat Then

                                                Dim line1 As PolyLineObj
                                                line1 = CType(ent, PolyLineObj)
                                                ' Checks the first vertex. With an old origin of
                                                ' (100,50), a vertex at (100.005,50) matches and is
                                                ' set to pt.
                                                If Abs(line1.Points(0).Location.X - blokyeriOld.X) < 0.01 AndAlso Abs(line1.Points(0).Location.Y - blokyeriOld.Y) < 0.01 Then
                                                    Dim ptNew As Vector
                                                    ' The vertex offset is taken before the vertex is
                                                    ' overwritten, because the EditVertex undo entry
                                                    ' needs it.
                                                    ptNew = pt - line1.Points(0).Location

                                                    line1.Points(0).Location = pt
                                                    line1.BBoxupdate()
                                                    line1.direk_etiket_guncelle()
                                                    line1.regen()

                                                    ' The planning object, if one exists, is notified
                                                    ' through a late-bound method call that receives the
                                                    ' edited polyline.
                                                    If line1.TypeAlt = EntTypes.AG1_Hat AndAlso My.Forms.EditorForm.planlamaobj IsNot Nothing Then
                                                        CallByName(My.Forms.EditorForm.planlamaobj, StringTable.GetString1040(), CallType.Method, line1)
                                                    End If

                                                    RibbonSetup.MainForm.UndoClass.Ekle(line1, 0, New Vector(ptNew.X, ptNew.Y, ptNew.Z), UndoRedoEvent.EditVertex, RibbonSetup.MainForm.UndoClass.SiraNo)
                                                End If


                                                ' The last vertex is tested independently. A
                                                ' polyline with both ends on the old origin gets
                                                ' both moved and two undo entries.
                                                If Abs(line1.Points(line1.Points.Count - 1).Location.X - blokyeriOld.X) < 0.01 AndAlso Abs(line1.Points(line1.Points.Count - 1).Location.Y - blokyeriOld.Y) < 0.01 Then

                                                    Dim ptNew As Vector
                                                    ptNew = pt - line1.Points(line1.Points.Count - 1).Location


                                                    line1.Points(line1.Points.Count - 1).Location = pt
                                                    line1.BBoxupdate()
                                                    line1.direk_etiket_guncelle()
                                                    line1.regen()

                                                    If line1.TypeAlt = EntTypes.AG1_Hat AndAlso My.Forms.EditorForm.planlamaobj IsNot Nothing Then
                                                        CallByName(My.Forms.EditorForm.planlamaobj, StringTable.GetString1040(), CallType.Method, line1)
                                                    End If

                                                    ' Passing the vertex index Count - 1 lets undo
                                                    ' restore the correct vertex.
                                                    RibbonSetup.MainForm.UndoClass.Ekle(line1, line1.Points.Count - 1, New Vector(ptNew.X, ptNew.Y, ptNew.Z), UndoRedoEvent.EditVertex, RibbonSetup.MainForm.UndoClass.SiraNo)

                                                End If

                                            End If

                                    End Select

                                Next

                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try

                        End If

                    Next
                End If


                ' Runs only when the block actually moved in X or Y. Bits 8 and 4 are cleared from
                ' the stored flag value, and HasFlag before each subtraction ensures only a set
                ' bit is removed; for example, 13 becomes 1.
                If (ptOld.X <> 0 Or ptOld.Y <> 0) AndAlso mainblok.Attributes IsNot Nothing AndAlso mainblok.Attributes.ContainsKey(StringTable.GetString1055()) Then
                    Dim ozellikAttr As AttributeStructureShort = mainblok.Attributes(StringTable.GetString1055())
                    Dim ozellik As DirekOzellikFlag = CType(CInt(ozellikAttr.DefaultValue), DirekOzellikFlag)
                    If ozellik.HasFlag(CType(8, DirekOzellikFlag)) Then ozellik = CType(ozellik - 8, DirekOzellikFlag)
                    If ozellik.HasFlag(CType(4, DirekOzellikFlag)) Then ozellik = CType(ozellik - 4, DirekOzellikFlag)
                    ozellikAttr.DefaultValue = ozellik
                    ' The edited attribute value is stored back under the same key.
                    mainblok.Attributes(StringTable.GetString1055()) = ozellikAttr
                End If


                ' Labels are moved only when the block has one of two identifying attributes, has
                ' the attribute read as key1, and has more than three attributes in total.
                If mainblok.Attributes IsNot Nothing AndAlso (mainblok.Attributes.ContainsKey(StringTable.CachedString575()) Or mainblok.Attributes.ContainsKey(StringTable.GetString1153())) AndAlso (mainblok.Attributes.ContainsKey(StringTable.GetString868()) And mainblok.Attributes.Count > 3) Then
                    Dim key1 As Long
                    key1 = CLng(mainblok.Attributes(StringTable.GetString868()).DefaultValue)
                    Dim isadbirim As Boolean = False

                    ' When this attribute exists it replaces key1, and isadbirim later limits text
                    ' labels to the IdDirekAdet kind.
                    If mainblok.Attributes.ContainsKey(StringTable.GetString1153()) Then
                        key1 = CLng(mainblok.Attributes(StringTable.GetString1153()).DefaultValue)
                        isadbirim = True
                    End If

                    ' The layer collection is reached through three late-bound property gets on
                    ' ActiveDoc1. Only layers with the same name as the block's own layer, and
                    ' which are visible, unfrozen and unlocked, are scanned.
                    For Each layer As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)

                        If layer.IsVisible And layer.isFrozen = False And layer.IsLocked = False Then

                            If layer.Name = mainblok._Layer.Name Then

                                For Each h In layer.CollectionEntities
                                    Dim ent = CType(GCHandle.FromIntPtr(h).Target, Entity)


                                    Select Case ent.Type


                                        Case Is = EntTypes.Text

                                            If ent.TypeAlt = EntTypes.EtiketDirek Then

                                                Dim attrib1 As TextObj
                                                attrib1 = CType(ent, TextObj)
                                                Dim tt = attrib1.textStr

                                                ' A text label belongs to this block when its Uniqid
                                                ' equals key1; it is shifted by the same ptOld as
                                                ' the block, so it keeps its relative position.
                                                If attrib1.Uniqid = key1 Then

                                                    Dim etiketguncelle As Boolean = True
                                                    If isadbirim = True Then
                                                        If attrib1.EtiketTipi <> EtiketType.IdDirekAdet Then etiketguncelle = False
                                                    End If

                                                    If etiketguncelle = True Then


                                                        ' Only X and Y are shifted; Z is left unchanged.
                                                        attrib1.Origin.X += ptOld.X
                                                        attrib1.Origin.Y += ptOld.Y


                                                        attrib1.BBoxupdate()
                                                        attrib1.regen()

                                                        ''''''undoredo işlemi'''
                                                        CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1142(), CallType.Method, attrib1, ptOld, Nothing, UndoRedoEvent.MoveEntLastBase, CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1210(), CallType.Get))
                                                    End If

                                                End If
                                            End If

                                        ' Block labels of type 9 are matched through their own
                                        ' copy of the key attribute, compared as an Integer
                                        ' against key1.
                                        Case Is = 9
                                            If ent.TypeAlt = EntTypes.EtiketDirek Then

                                                Dim attrib1 As BlockInsert
                                                attrib1 = CType(ent, BlockInsert)
                                                If attrib1.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                    If CInt(attrib1.Attributes(StringTable.GetString868()).DefaultValue) = key1 Then
                                                        attrib1.Origin.X += ptOld.X
                                                        attrib1.Origin.Y += ptOld.Y


                                                        attrib1.BBoxupdate()
                                                        attrib1.regen()

                                                        ''''''undoredo işlemi'''
                                                        CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1142(), CallType.Method, attrib1, ptOld, Nothing, UndoRedoEvent.MoveEntLastBase, CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1210(), CallType.Get))

                                                        '////////////////////////////////////////////////////////////////

                                                        If attrib1.Attributes.ContainsKey(StringTable.GetString1153()) Then

                                                            ' When the label block carries its own index
                                                            ' attribute, a nested scan of the same layer moves
                                                            ' the text labels whose Uniqid equals that index.
                                                            Dim LeDirekIsadIndex = CLng(attrib1.Attributes(StringTable.GetString1153()).DefaultValue)

                                                            For Each layerD As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)

                                                                ' Applies the same layer filter as the outer scan,
                                                                ' so only the block's own layer is searched.
                                                                If If(layerD.IsVisible And layerD.isFrozen = False And layerD.IsLocked = False, True, False) _
                                                                AndAlso If(layerD.Name = mainblok._Layer.Name, True, False) Then

                                                                    For Each hD In layerD.CollectionEntities
                                                                        Dim entD = CType(GCHandle.FromIntPtr(hD).Target, Entity)


                                                                        Select Case entD.Type


                                                                            Case Is = EntTypes.Text

                                                                                If entD.TypeAlt = EntTypes.EtiketDirek Then

                                                                                    Dim attribD As TextObj
                                                                                    attribD = CType(entD, TextObj)
                                                                                    Dim ttD = attribD.textStr

                                                                                    ' The isadbirim restriction is not applied in this
                                                                                    ' nested scan, so any text label with this Uniqid is
                                                                                    ' shifted, with its own undo entry.
                                                                                    If attribD.Uniqid = LeDirekIsadIndex Then

                                                                                        attribD.Origin.X += ptOld.X
                                                                                        attribD.Origin.Y += ptOld.Y


                                                                                        attribD.BBoxupdate()
                                                                                        attribD.regen()

                                                                                        ''''''undoredo işlemi'''
                                                                                        CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1142(), CallType.Method, attribD, ptOld, Nothing, UndoRedoEvent.MoveEntLastBase, CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1209(), CallType.Get), StringTable.GetString1210(), CallType.Get))


                                                                                    End If
                                                                                End If

                                                                        End Select

                                                                    Next

                                                                End If

                                                            Next
                                                        End If
                                                        '/////////////////////////////////////////////////////////////////
                                                    End If

                                                End If
                                            End If

                                    End Select

                                Next

                            End If
                        End If

                    Next
                End If

                ' Runs after every move so DirekTipiGuncelle sees the final origin and attributes.
                If mainblok.TypeAlt = EntTypes.AG1_direk Then mainblok.DirekTipiGuncelle(False)

                ' Final redraw after attribute and label changes.
                mainblok.regen()

            ' Any other grip index selects one attribute: index n picks the value at position n -
            ' 1 in the dictionary's enumeration, and ElementAtOrDefault returns a default value
            ' when the index is out of range.
            Case Else
                Dim attrs As Dictionary(Of String, AttributeStructureShort)
                Dim secilenAttr As AttributeStructureShort
                With mainblok
                    attrs = .Attributes
                    secilenAttr = attrs.Values.ElementAtOrDefault(cizgiulusturmahandlesekli - 1)

                    ' Looks for the text object in the block definition that is bound to the
                    ' chosen attribute; if none matches, InsertPt stays unchanged.
                    For Each h In .blok1.Objects
                        Dim ent = CType(GCHandle.FromIntPtr(h).Target, Entity)
                        If ent.Type = EntTypes.Text Then
                            Dim attribText As TextObj = CType(ent, TextObj)
                            If attribText.AttributeName = secilenAttr.Name Then
                                Dim eskiAttr = .Attributes(attribText.AttributeName)
                                ' The insertion point moves by pt minus the grip's current
                                ' position, read through a late-bound property on SecimGrips. For
                                ' example, a grip at (10,5) dropped at (12,8) adds (2,3). This
                                ' read must happen before the grip list is cleared below.
                                secilenAttr.InsertPt += pt - CType(CallByName(RibbonSetup.MainForm.SecimGrips(cizgiulusturmahandlesekli), StringTable.CachedString545(), CallType.Get), Vector)
                                Exit For
                            End If
                        End If
                    Next
                End With

                ' Removing and re-adding stores the updated value under the same key, and the
                ' dictionary is then assigned back to the block.
                attrs.Remove(secilenAttr.Name)
                attrs.Add(secilenAttr.Name, secilenAttr)
                mainblok.Attributes = attrs
        End Select

        ' The grips are rebuilt from the block's new geometry for every grip index, so old handles
        ' never stay in the list after a move.
        RibbonSetup.MainForm.SecimGrips.Clear()
        EntityCommands.AddGrips(mainblok)
    End Sub

End Module
End Namespace
