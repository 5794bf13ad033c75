' Builds polyline entities from vertex arrays and adds them to the active page, first selecting
' and unhiding a layer of the given name when the page has one. CreatePolyline falls back to the
' active layer's name, links the polyline to the planning object's layer plan and label, sets the
' drawing mode, then calls AddEntity. CreateLabeledPolyline does the same, but in some sub-modes
' it first adds attributes. When ComboSebekeTuru is set, it also builds a second polyline from
' ActiveDrawing.CadPolylinePoints on a derived layer, swapping the planning object's
' current-object list and layer_history around that step and restoring them afterwards. It then
' syncs block attributes, may set Enerjili on the first polyline's attribute, and adds the first
' polyline last. Option Compare Text makes every string comparison in this file case-insensitive.
Option Compare Text

Imports ObjLib
Imports App.RibbonSetup
Imports App.Resources
Imports System.ComponentModel

Namespace App
Partial Friend Module DrawingCommands

    '########################################################################################################################################################################
    'POLYLINE OLUSTURMA KOMUTLARI
    '########################################################################################################################################################################

#Region "POLYLINE OLUSTURMA KOMUTLARI"

    Public Sub CreatePolyline(ByVal name As String, ByVal Visibility As Boolean, ByVal drawToModelSpace As Boolean,
                                      ByVal layer As Layers, ByVal Origcolor As AciColor, ByVal Orighiddenstate As Boolean, ByVal Orig_LineType As CizgiTipi, ByVal OrigWidth As LineWeight, ByVal Points As ObjLib.PolylineVertex())

        ' In VB a Nothing string compares equal to "", so both a missing and an empty name fall
        ' back to the active layer's name.
        If name Is Nothing Or name = "" Then
            name = ActiveDrawing.activePage.ActiveLayerIndex.Name
        End If

        ' If no layer has this name, the layer argument passed in is used unchanged, and the
        ' active layer is not touched.
        If ActiveDrawing.activePage.LayerCollection.ContainsKey(name) Then

            layer = ActiveDrawing.activePage.LayerCollection(name)
            ActiveDrawing.activePage.ActiveLayerIndex = layer

            If layer.IsVisible = False Then layer.IsVisible = True 'emin ol layerin Visible oldu?undan
        End If

        Dim pl As New ObjLib.PolyLineObj(ObjectType.PolyLine, ObjLib.GeometryHelpers.GetGlID, Points, drawToModelSpace, layer, Origcolor, Orighiddenstate, Orig_LineType, OrigWidth)
        ' e3 is the same object as pl, not a copy, so the setup below also applies to what
        ' AddEntity receives.
        Dim e3 = pl
        Dim eklendimi As Boolean = False
        ' This check runs before inheritFromLayerPlan, so it reads the current-object list as it
        ' was when the call began. It needs a non-Nothing list whose currentPlanlamaName is above
        ' zero.
        If My.Forms.MainForm.planlamaobj.tumCurrentNesneler IsNot Nothing AndAlso My.Forms.MainForm.planlamaobj.tumCurrentNesneler.currentPlanlamaName > 0 AndAlso My.Forms.MainForm.planlamaobj.tumCurrentNesneler(0).istatistik_gorunsun(StringTable.CachedString572()) Then
            eklendimi = True
        End If
        My.Forms.MainForm.planlamaobj.inheritFromLayerPlan(pl)
        pl.direk_etiket_ekle(pl)
        pl.ShowLabel = False 'gorunsun diye. flag kapali iken etiket eklediginde objenin etigeti gorunmuyor burdan ShowLabel=True yaparak cozum bulunuyor
        DirectCast(pl, ObjLib.Entity).TypeAlt = ActiveDrawing.DrawingMode_alt

        ' The default mode after creation is 3. It is reset to 0 when the check above passed or
        ' when Flag_Polyline is 60.
        ActiveDrawing.DrawingMode = 3

        If eklendimi Then ActiveDrawing.DrawingMode = 0
        If ActiveDrawing.Flag_Polyline = 60 Then
            ActiveDrawing.DrawingMode = 0
        End If

        ' The entity is added only after its layer plan data, label and TypeAlt are in place.
        AddEntity(e3)

    End Sub

    Public Sub CreateLabeledPolyline(ByVal name As String, ByVal Visibility As Boolean, ByVal drawToModelSpace As Boolean,
                                   ByVal layer As Layers, ByVal Origcolor As AciColor, ByVal Orighiddenstate As Boolean, ByVal Orig_LineType As CizgiTipi, ByVal OrigWidth As LineWeight, ByVal Points As ObjLib.PolylineVertex())

        ' With VB string rules, this is False for both Nothing and "", so either one takes the
        ' Else branch below.
        If name <> Nothing Then

            If ActiveDrawing.activePage.LayerCollection.ContainsKey(name) Then
                layer = ActiveDrawing.activePage.LayerCollection(name)
                ActiveDrawing.activePage.ActiveLayerIndex = layer
                If layer.IsVisible = False Then layer.IsVisible = True 'emin ol layerin Visible oldu?undan
            End If

            Dim pl As New ObjLib.PolyLineObj(ObjectType.PolyLine, ObjLib.GeometryHelpers.GetGlID, Points, drawToModelSpace, layer, Origcolor, Orighiddenstate, Orig_LineType, OrigWidth)
            Dim e3 = pl
            My.Forms.MainForm.planlamaobj.inheritFromLayerPlan(pl)
            Select Case ActiveDrawing.DrawingMode_alt
                ' Only these four sub-modes copy the preview transparency and add the two
                ' attributes. The attribute check stops a second Add of the same key.
                Case 767, 768, 770, 771
                    pl._alpha = RubberBandPreview.PolylinePreview._alpha

                    If My.Forms.MainForm.planlamaobj IsNot Nothing AndAlso Not DirectCast(pl, ObjLib.Entity).Attributes.ContainsKey(StringTable.GetString1032()) Then
                        Dim d As New ObjLib.AttributeStructureShort
                        d.Name = StringTable.GetString1032()
                        d.DefaultValue = StringTable.GetString1033()
                        DirectCast(pl, ObjLib.Entity).Attributes.Add(StringTable.GetString1032(), d)
                        d = New ObjLib.AttributeStructureShort
                        d.Name = StringTable.GetString1034()
                        d.DefaultValue = ""
                        DirectCast(pl, ObjLib.Entity).Attributes.Add(StringTable.GetString1034(), d)
                        DirectCast(pl, ObjLib.Entity).TypeAlt = ActiveDrawing.DrawingMode_alt
                        ' regen runs after the attributes and TypeAlt are set, before the polyline
                        ' is handed to the layer plan.
                        pl.regen()
                        My.Forms.MainForm.planlamaobj.add_gidici_polyline_to_layerPlan(pl)
                    End If
            End Select

            pl.direk_etiket_ekle(pl)
            pl.direk_etiket_guncelle()
            pl.ShowLabel = False 'gorunsun diye. flag kapali iken etiket eklediginde objenin etigeti gorunmuyor burdan ShowLabel=True yaparak cozum bulunuyor
            DirectCast(pl, ObjLib.Entity).TypeAlt = ActiveDrawing.DrawingMode_alt

            ' pas keeps the first polyline, because pl is reassigned below and
            ' eskiPompaNesneEtiketlerinideKullymy needs the original.
            Dim pas As PolyLineObj = pl

            If My.Forms.MainForm.planlamaobj.ComboSebekeTuru <> "" Then

                ' The current layer part is saved here so ComboIletkenTertibi can be restored to
                ' it at the end of this block.
                Dim eklentiAm As String = My.Forms.MainForm.planlamaobj.layer_history.getLayerPart

                ' This builds the second polyline's vertices from the in-progress points, skipping
                ' index 0. For example, with 4 points Points gets 3 slots, and points 1–3 go into
                ' slots 0–2. ReDim gives Points a new array, so the first polyline keeps its
                ' original vertices.
                ReDim Points(ActiveDrawing.CadPolylinePoints.Count - 2)
                For i As Integer = 1 To ActiveDrawing.CadPolylinePoints.Count - 1
                    Points(i - 1).Location = ActiveDrawing.CadPolylinePoints(i).Location
                    Points(i - 1).Bulge = ActiveDrawing.CadPolylinePoints(i).Bulge
                    Points(i - 1).StartWidth = ActiveDrawing.CadPolylinePoints(i).StartWidth
                    Points(i - 1).EndWidth = ActiveDrawing.CadPolylinePoints(i).EndWidth
                Next

                Dim hedefLayer As Layers = layer
                ' If the renamed layer does not exist, the second polyline goes on the original
                ' layer.
                Dim hedefLayerAdi As String = name.Replace(StringTable.GetString1036(), StringTable.GetString1037())
                If ActiveDrawing.activePage.LayerCollection.ContainsKey(hedefLayerAdi) Then
                    hedefLayer = ActiveDrawing.activePage.LayerCollection(hedefLayerAdi)
                    ActiveDrawing.activePage.ActiveLayerIndex = hedefLayer
                    If hedefLayer.IsVisible = False Then hedefLayer.IsVisible = True
                End If

                pl = New ObjLib.PolyLineObj(ObjectType.PolyLine, ObjLib.GeometryHelpers.GetGlID, Points, drawToModelSpace, hedefLayer, Origcolor, Orighiddenstate, Orig_LineType, OrigWidth)

                ' The current-object list is saved and replaced with gidici_yeni_nesne, so
                ' inheritFromLayerPlan at the next step builds on those objects. The saved list is
                ' put back after AddEntity.
                Dim liste As New List(Of String)
                For Each crm As String In My.Forms.MainForm.planlamaobj.tumCurrentNesneler
                    liste.Add(crm)
                Next

                My.Forms.MainForm.planlamaobj.tumCurrentNesneler.temizleCurrentNesneler()
                For Each crm As String In My.Forms.MainForm.planlamaobj.gidici_yeni_nesne
                    My.Forms.MainForm.planlamaobj.tumCurrentNesneler.eklentiCurrentNesne(crm)
                Next

                Dim itp As iletken_history_type = My.Forms.MainForm.planlamaobj.layer_history
                itp.ComboIletkenTertibi = My.Forms.MainForm.planlamaobj.ComboSebekeTuru
                itp.ComboIletkenTertibi = itp.AG2
                itp.ComboSebekeTuru = StringTable.GetString1012()

                ' layer_history is written back so the changed combo values are in place when
                ' inheritFromLayerPlan reads the plan for the second polyline.
                My.Forms.MainForm.planlamaobj.layer_history = itp
                My.Forms.MainForm.planlamaobj.inheritFromLayerPlan(pl)
                pl.direk_etiket_ekle(pl)
                DirectCast(pl, ObjLib.Entity).TypeAlt = ActiveDrawing.DrawingMode_alt

                If DirectCast(pl, ObjLib.Entity).Attributes.ContainsKey(StringTable.GetString1039()) Then
                    Dim f As ObjLib.AttributeStructureShort = DirectCast(pl, ObjLib.Entity).Attributes(StringTable.GetString1039())
                    f.DefaultValue = StringTable.GetString1012()
                    DirectCast(pl, ObjLib.Entity).Attributes(StringTable.GetString1039()) = f 'tekrar yaziyoruz hafizaya
                End If

                ' The second polyline is added before the first one, which is only added at the
                ' end of this method.
                AddEntity(pl)
                My.Forms.MainForm.planlamaobj.eskiPompaNesneEtiketlerinideKullymy(pas)
                My.Forms.MainForm.planlamaobj.tumCurrentNesneler.temizleCurrentNesneler()

                For Each crm As String In liste
                    My.Forms.MainForm.planlamaobj.tumCurrentNesneler.eklentiCurrentNesne(crm)
                Next
                liste = Nothing

                ' This restores the active layer, the saved ComboIletkenTertibi and layer_history,
                ' since the target layer and history were changed only for the second polyline.
                ActiveDrawing.activePage.ActiveLayerIndex = layer
                itp.ComboIletkenTertibi = eklentiAm
                itp.ComboSebekeTuru = StringTable.GetString1013()
                My.Forms.MainForm.planlamaobj.layer_history = itp
            End If

            ' Unlike CreatePolyline, only Flag_Polyline is checked here when choosing between
            ' modes 3 and 0.
            ActiveDrawing.DrawingMode = 3

            If ActiveDrawing.Flag_Polyline = 60 Then
                ActiveDrawing.DrawingMode = 0
            End If
            SyncBlockAttributes(My.Forms.MainForm.planlamaobj.eklenen_blok_ekleri_yeni, My.Forms.MainForm.planlamaobj.canli_blok_ekleri_yeni)
            ' Needs Edsobj, edsHatBagliModu and both block references. It changes the first
            ' polyline (e3), not the one built in the branch above.
            If My.Forms.MainForm.Edsobj IsNot Nothing AndAlso My.Forms.MainForm.planlamaobj IsNot Nothing AndAlso My.Forms.MainForm.planlamaobj.edsHatBagliModu Then
                If My.Forms.MainForm.planlamaobj.eklenen_blok_ekleri_yeni IsNot Nothing And My.Forms.MainForm.planlamaobj.canli_blok_ekleri_yeni IsNot Nothing Then
                    Dim atr As AttributeStructureShort = DirectCast(e3, ObjLib.Entity).Attributes(StringTable.GetString1042())
                    Dim bilg As ObjLib.EdsHatBagliBilgi = atr.DefaultValue
                    bilg.Enerjili = True
                    atr.DefaultValue = bilg
                    ' The attribute is fetched, changed and written back under the same key, then
                    ' regen redraws the object with the new value.
                    DirectCast(e3, ObjLib.Entity).Attributes(StringTable.GetString1042()) = atr
                    e3.regen()  'obje tekrar cizilerek ekle xdata'ya yaziliyor ve yeni degerler tekrar degistiriliyor
                End If
            End If

            If My.Forms.MainForm.planlamaobj.canli_blok_ekleri_yeni IsNot Nothing Then
                Dim ref As ObjLib.BlockInsert = My.Forms.MainForm.planlamaobj.canli_blok_ekleri_yeni
                ' eklenen_blok_ekleri_yeni is set to the same BlockInsert as
                ' canli_blok_ekleri_yeni, so both now point at one object.
                My.Forms.MainForm.planlamaobj.eklenen_blok_ekleri_yeni = ref

                If My.Forms.MainForm.planlamaobj.requiredLayer IsNot Nothing Then

                    ' historyseciliDurumu(False) is called before the layer is refreshed and
                    ' redrawn.
                    My.Forms.MainForm.planlamaobj.requiredLayer.historyseciliDurumu(False)
                    My.Forms.MainForm.planlamaobj.requiredLayerYenile(My.Forms.MainForm.planlamaobj.requiredLayer)
                    My.Forms.MainForm.planlamaobj.requiredLayer.regenRedraw()
                End If
            End If

            ' The first polyline is added last, after its attribute changes and the block and
            ' layer refresh.
            AddEntity(e3)
        Else
            ' On a missing or empty name, the message is shown and ReDim Preserve drops the last
            ' in-progress point. For example, 5 points become 4, and nothing is added.
            MsgBox(StringTable.GetString1047(), MsgBoxStyle.OkOnly)
            ReDim Preserve ActiveDrawing.CadPolylinePoints(ActiveDrawing.CadPolylinePoints.Count - 2)
        End If

    End Sub

#End Region

End Module
End Namespace
