' Builds a route from the active drawing's CadPolylinePoints by reading its settings from the
' late-bound planlamaobj on the main form. It splits polyline segments into spans of a configured
' step length and adds a PolyLineObj for each one. For the first polyline in planlamaobj's
' collection only, it also clones the template BlockInsert at each span end and edits its flag
' attribute. A pipe-separated history attribute is parsed into an iletken_history_type and stored
' on planlamaobj before drawing, and the last insert origin is stored there during drawing.
' Afterwards the method either seeds a new two-point buffer from that origin for continued
' drawing, or clears planlamaobj's collection and template.
Option Compare Text

Imports App.Resources
Imports ObjLib

Namespace App
Partial Module DrawingCommands

    ''' <summary>
    ''' Every PolyLineObj built here gets these style arguments, but bsembol is ByVal and is swapped
    ''' for a layer found by name. That swap lasts for the rest of the call, including later
    ''' collection items, and the caller's variable is unaffected.
    ''' </summary>
    Public Sub CreateCableRoute(bsembolid As Boolean, bsembol As ObjLib.Layers, colorx As ObjLib.AciColor, sürekli As Boolean, lintype As ObjLib.CizgiTipi, linthickness As ObjLib.LineWeight)

        ' Becomes True when any collection polyline has the matching attribute value. That value
        ' then drives three choices: whether every segment from index 1 is drawn or only the last
        ' one, whether every span or only the last, and which reset branch runs at the end.
        Dim planlama_kutusu_topraklama As Boolean = False
        If Not My.Forms.MainForm.planlamaobj Is Nothing Then
            If CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString970(), CallType.Get) Is Nothing = False Then
                For Each Line1 As ObjLib.PolyLineObj In CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString970(), CallType.Get)
                    If Line1.Attributes(StringTable.GetString971()).DefaultValue = StringTable.GetString972() Then
                        planlama_kutusu_topraklama = True
                        Exit For
                    End If
                Next
            End If

        End If

        ' The template insert decides whether anything is drawn at all, and it is cloned again for
        ' each segment further down.
        Dim planlama_kutusu As ObjLib.BlockInsert = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString966(), CallType.Get), ObjLib.BlockInsert)

        ' 0 means there is no template, 1 means a template exists, and 2 means its label attribute
        ' equals a specific string. A value of 2 switches which step-length and even-spacing
        ' properties are read.
        Dim planlama_kutusu_tip As Integer = 0

        If Not planlama_kutusu Is Nothing Then
            Dim planlama_kutusu_etiket_text = planlama_kutusu.Attributes(StringTable.CachedString575()).DefaultValue
            planlama_kutusu_tip = 1

            If planlama_kutusu_etiket_text = StringTable.GetString967() Then
                planlama_kutusu_tip = 2
            End If
            ' Inside this branch planlama_kutusu_tip is at least 1, so the body runs whenever a
            ' template exists.
            If planlama_kutusu_topraklama Or planlama_kutusu_tip > 0 Then
                Dim insertlist As New List(Of ObjLib.BlockInsert)

                ' Cleared after the first collection item at the bottom of the loop, so block
                ' inserts are only placed while the first polyline is processed.
                Dim inserterase As Boolean = True

                For Each Lined As ObjLib.PolyLineObj In CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString970(), CallType.Get)

                    Dim sebeke_turu_etiket As String = Lined.Attributes(StringTable.GetString1039()).DefaultValue
                    Dim doseme_sekli As String = Lined.Attributes(StringTable.GetString971()).DefaultValue


                    Dim kullanicienum = Lined.Attributes(StringTable.GetString1048()).DefaultValue

                    Dim ILETKEN_TERtibi = Lined.Attributes(StringTable.GetString1049()).DefaultValue

                    ' The later ComboIletkenTertibi check relies on one of the history branches
                    ' below having filled this record.
                    Dim kullaniciilkayar As New ObjLib.iletken_history_type

                    ' Only the first attribute whose key contains the marker is parsed, because of
                    ' the Exit For at the end of this block.
                    For Each key In Lined.Attributes

                        If key.Key.Contains(StringTable.CachedString646()) Then
                            Dim ayar_string_bak As String = key.Value.DefaultValue.ToString()
                            ' For example, "a|b|3|c|d|e|2" gives 7 fields: index 0 is the cable
                            ' type, 1 the ordering, 2 the cable count, 4 ComboCinsi, 5 the network
                            ' type and 6 the circuit count. Index 3 is only read when there are
                            ' exactly 4 fields.
                            Dim histories = ayar_string_bak.Split("|")
                            Dim devre_adedi As Integer = 0
                            Dim kablo_adedi As Integer = 0
                            If histories.Count = 4 Then
                                devre_adedi = histories(3)
                            End If

                            Dim toprak_kesit As Boolean = False
                            Dim toprak_kesit_text As String = StringTable.CachedString122()
                            ' At least 3 fields are required here, and the field must convert to
                            ' Integer because of the implicit String-to-Integer conversion.
                            kablo_adedi = histories(2)
                            ' More than 6 fields fill the record entirely from the history. An
                            ' optional 8th field containing a marker is split on ";", and its
                            ' second part becomes the earth section text, so "p;q" gives "q".
                            If histories.Count > 6 Then
                                devre_adedi = histories(6)
                                If histories.Count > 7 AndAlso histories(7).Contains(StringTable.GetString1050()) Then
                                    Dim toprak_default = histories(7).Split(";")
                                    toprak_kesit_text = toprak_default(1)
                                    toprak_kesit = True
                                End If


                                kullaniciilkayar.AG2 = StringTable.CachedString122()
                                kullaniciilkayar.CheckGevsekBag = False

                                kullaniciilkayar.CheckToprak = toprak_kesit
                                kullaniciilkayar.CheckToprakKesit = toprak_kesit_text
                                kullaniciilkayar.ComboCinsi = histories(4)
                                kullaniciilkayar.ComboKabloAdedi = kablo_adedi
                                kullaniciilkayar.ComboDevreAdedi_ = devre_adedi
                                kullaniciilkayar.ComboTesisDurumu = CType(kullanicienum, HesaplaTipi)
                                kullaniciilkayar.ComboIletkenTertibi = histories(1)
                                kullaniciilkayar.ComboKabloTipi = histories(0)
                                kullaniciilkayar.ComboSebekeTuru = histories(5)
                                kullaniciilkayar.DosemeSekli = doseme_sekli

                            End If
                            ' A 3-field history takes the ordering, network type and laying style
                            ' from the polyline's own attributes and uses fixed strings for the
                            ' rest, with a circuit count of 0.
                            If histories.Count = 3 Then
                                kullaniciilkayar.AG2 = StringTable.CachedString122()
                                kullaniciilkayar.CheckGevsekBag = False

                                kullaniciilkayar.CheckToprak = False
                                kullaniciilkayar.CheckToprakKesit = StringTable.CachedString122()
                                kullaniciilkayar.ComboCinsi = StringTable.GetString972()
                                kullaniciilkayar.ComboKabloAdedi = kablo_adedi
                                kullaniciilkayar.ComboDevreAdedi_ = 0
                                kullaniciilkayar.ComboTesisDurumu = CType(kullanicienum, HesaplaTipi)
                                kullaniciilkayar.ComboIletkenTertibi = ILETKEN_TERtibi
                                kullaniciilkayar.ComboKabloTipi = StringTable.GetString1051()
                                kullaniciilkayar.ComboSebekeTuru = sebeke_turu_etiket
                                kullaniciilkayar.DosemeSekli = doseme_sekli

                            End If
                            ' The record is written to planlamaobj even when no branch filled it,
                            ' and it is read back further down as historyplc.
                            CallByName(My.Forms.MainForm.planlamaobj, StringTable.CachedString576(), CallType.Let, kullaniciilkayar)

                            Exit For
                        End If
                    Next

                    If Not kullaniciilkayar.ComboIletkenTertibi Is Nothing Then
                        ' The layer name depends on network type, laying style and the enum
                        ' attribute. When the layer exists it becomes the active layer, is forced
                        ' visible, and replaces bsembol for all following polylines.
                        Dim katman_adi As String = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString1027(), CallType.Get, sebeke_turu_etiket, doseme_sekli, kullanicienum), String)
                        If RibbonSetup.ActiveDrawing.activePage.LayerCollection.ContainsKey(katman_adi) Then
                            bsembol = RibbonSetup.ActiveDrawing.activePage.LayerCollection(katman_adi)
                            RibbonSetup.ActiveDrawing.activePage.ActiveLayerIndex = bsembol
                            If Not bsembol.IsVisible Then
                                bsembol.IsVisible = True
                            End If
                        End If

                        ' Every new polyline inherits this label unless it equals the
                        ' CachedString122 value.
                        Dim bolcenindirecttag As String = Lined.Etiket
                        ' The sub-object first receives a parameterless method call, then every
                        ' matching history attribute is passed to it. Unlike the parsing loop
                        ' above, this loop does not stop at the first match.
                        CallByName(CallByName(My.Forms.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get), StringTable.CachedString644(), CallType.Method)

                        For Each key In Lined.Attributes

                            If key.Key.Contains(StringTable.CachedString646()) Then
                                CallByName(CallByName(My.Forms.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get), StringTable.CachedString539(), CallType.Method, key.Value.DefaultValue)
                            End If
                        Next

                        Dim InserCounter As Integer = 0

                        Dim historyplc = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.CachedString576(), CallType.Get), iletken_history_type)

                        ' With grounding, segments start at index 1, skipping the segment from
                        ' point 0 to point 1. Without grounding, only the last segment is drawn:
                        ' for 5 points, that is index 3, from point 3 to point 4.
                        Dim stepcount As Integer = 1
                        If Not planlama_kutusu_topraklama Then
                            stepcount = RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 2
                        End If


                        For i0 = stepcount To RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 2

                            ' The step is reread for every segment because the even-spacing branch
                            ' below overwrites step_i.
                            Dim step_i As Double = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString973(), CallType.Get), Double)
                            If planlama_kutusu_tip = 2 Then
                                step_i = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString974(), CallType.Get), Double)
                            End If


                            Dim p0 As ObjLib.Vector = RibbonSetup.ActiveDrawing.CadPolylinePoints(i0).Location
                            Dim p1 As ObjLib.Vector = RibbonSetup.ActiveDrawing.CadPolylinePoints(i0 + 1).Location
                            Dim vec = p1 - p0
                            Dim mesafe = vec.Lenght()
                            Dim direk_sayisi As Integer = 1

                            ' The span count is the ceiling of length over step. For example, a
                            ' length of 95 with a step of 40 gives 2.375, rounded up to 3 spans; a
                            ' length at or below the step stays at 1.
                            If mesafe > step_i Then
                                direk_sayisi = Math.Ceiling(mesafe / step_i)

                            End If

                            ' With even spacing on, the step becomes 95 / 3 ≈ 31.67, so all spans
                            ' are equal. Otherwise the spans are 40, 40 and a shorter last one
                            ' that ends at p1.
                            If Not planlama_kutusu_tip = 2 Then
                                If CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString975(), CallType.Get), Boolean) Then
                                    step_i = mesafe / direk_sayisi

                                End If

                            Else
                                If CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString976(), CallType.Get), Boolean) Then
                                    step_i = mesafe / direk_sayisi

                                End If
                            End If


                            Dim vec_start = p0

                            ' Normalised only after the length is taken, so that step_i * vec
                            ' advances exactly step_i units.
                            vec = vec.norm()

                            ' Without grounding, only the final span is produced.
                            Dim baslangic As Integer = 1
                            If Not planlama_kutusu_topraklama Then
                                baslangic = direk_sayisi
                            End If

                            For i = baslangic To direk_sayisi
                                Dim myv As PolylineVertex() = New PolylineVertex(1) {}

                                myv(0).Location = vec_start

                                myv(1).Location = vec_start + step_i * vec

                                ' The last span always ends exactly on p1. This absorbs the
                                ' shorter remainder and any rounding, so spans never overshoot the
                                ' segment.
                                If i = direk_sayisi Then
                                    myv(1).Location = p1
                                End If

                                vec_start = myv(1).Location

                                ' Without grounding, the two-vertex span is discarded. The
                                ' polyline instead takes every buffered point from index 1 to the
                                ' end, so 5 points give 4 vertices.
                                If Not planlama_kutusu_topraklama Then
                                    myv = RibbonSetup.ActiveDrawing.CadPolylinePoints
                                    ReDim myv(0 To RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 2)
                                    For ii = 1 To RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 1

                                        myv(ii - 1) = RibbonSetup.ActiveDrawing.CadPolylinePoints(ii)
                                    Next
                                End If

                                Dim plo As New PolyLineObj(3, ObjLib.GeometryHelpers.GetGlID(), myv, bsembolid, bsembol, colorx, sürekli, lintype, linthickness)

                                ' The preview alpha is copied only for these DrawingMode_alt
                                ' values.
                                Select Case RibbonSetup.ActiveDrawing.DrawingMode_alt
                                    Case 767 To 768, 770 To 771
                                        plo._alpha = RubberBandPreview.PolylinePreview._alpha
                                End Select

                                If Not My.Forms.MainForm.planlamaobj Is Nothing Then
                                    If bolcenindirecttag <> StringTable.CachedString122() Then

                                        plo.Etiket = bolcenindirecttag

                                    End If

                                    ' The polyline is registered with planlamaobj before its
                                    ' labels are added and before it joins the drawing through
                                    ' AddEntity.
                                    CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString1031(), CallType.Method, plo)
                                    plo.direk_etiket_ekle(plo)
                                    plo.direk_etiket_guncelle()
                                End If
                                plo.ShowLabel = False
                                plo.TypeAlt = RibbonSetup.ActiveDrawing.DrawingMode_alt
                                AddEntity(plo)

                            Next


                            If inserterase Then
                                ' The walk restarts from p0 with the same step_i, so insert
                                ' origins land on the same span ends as the polylines drawn above.
                                vec_start = p0
                                vec = vec.norm()

                                Dim blockorjin = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString966(), CallType.Get), ObjLib.BlockInsert)

                                baslangic = 1
                                If Not planlama_kutusu_topraklama Then
                                    baslangic = direk_sayisi
                                End If

                                For i = baslangic To direk_sayisi


                                    Dim myv As ObjLib.PolylineVertex() = New ObjLib.PolylineVertex(1) {}

                                    myv(0).Location = vec_start

                                    myv(1).Location = vec_start + step_i * vec
                                    If i = direk_sayisi Then

                                        myv(1).Location = p1

                                    End If
                                    vec_start = myv(1).Location

                                    Dim bis As ObjLib.BlockInsert = Nothing

                                    ' Clone fills bis through its argument; bis is Nothing until
                                    ' then.
                                    blockorjin.Clone(bis)

                                    bis.ID = ObjLib.GeometryHelpers.GetGlID()

                                    Dim _ehandle0 As Runtime.InteropServices.GCHandle = New Runtime.InteropServices.GCHandle()

                                    ' The GCHandle is allocated but not freed here, so the pointer
                                    ' stored in the layer's CollectionEntities keeps bis
                                    ' reachable. Clearing the local variable does not release it.
                                    _ehandle0 = Runtime.InteropServices.GCHandle.Alloc(bis)

                                    bis.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(_ehandle0)

                                    ' The layer is looked up by the name held in the cloned
                                    ' insert, not by the active layer chosen above.
                                    Dim _layer As ObjLib.Layers = RibbonSetup.ActiveDrawing.activePage.LayerCollection(bis.Layer)

                                    bis._Layer = _layer

                                    _layer.CollectionEntities.Add(bis.Handle)
                                    _ehandle0 = Nothing

                                    ' The origin is the span end. Bounds and geometry are rebuilt
                                    ' only after it moves, so they match the new position.
                                    bis.Origin = myv(1).Location
                                    bis.BBoxupdate()

                                    bis.regen()

                                    ' Each insert overwrites this property. After the loops it
                                    ' holds the last insert's origin, which seeds the new point
                                    ' buffer at the end of the method.
                                    CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString1052(), CallType.Let, bis.Origin)


                                    bis.ShowLabel = True

                                    Dim ds As New List(Of String)

                                    ' The attribute is cleared and stored back through the
                                    ' indexer.
                                    Dim lineç As ObjLib.AttributeStructureShort = bis.Attributes(StringTable.GetString1053())
                                    Dim dsl = lineç.DefaultValue.ToString.Split("|")
                                    lineç.DefaultValue = StringTable.CachedString122()
                                    bis.Attributes(StringTable.GetString1053()) = lineç
                                    Dim direk_tip_tag As String = bis.Attributes(StringTable.GetString968()).DefaultValue


                                    ' For the first network type, only the very last insert (last
                                    ' span of last segment) is changed, and only when a
                                    ' planlamaobj flag is set. For the other two types, every
                                    ' insert is changed and always gets an earth symbol.
                                    Select Case sebeke_turu_etiket
                                        Case StringTable.GetString1012()
                                            If i = direk_sayisi AndAlso i0 = RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 2 Then
                                                If CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString1054(), CallType.Get), Boolean) Then

                                                    Dim sa = bis.Attributes(StringTable.GetString1055())

                                                    Dim ea As DirekOzellikFlag = CType(sa.DefaultValue, DirekOzellikFlag)


                                                    If ea.HasFlag(DirekOzellikFlag.OgClemens) Then
                                                        ' Subtracting a flag is only valid when its bit is
                                                        ' set, which is why HasFlag guards it; a mask with
                                                        ' OgClemens and X becomes just X.
                                                        ea -= DirekOzellikFlag.OgClemens
                                                    End If
                                                    If Not ea.HasFlag(DirekOzellikFlag.OgTopragaGidecek) Then

                                                        ' Adding the flag equals a bitwise Or here only
                                                        ' because the HasFlag check proves the bit is
                                                        ' absent.
                                                        sa.DefaultValue = CInt(ea) + DirekOzellikFlag.OgTopragaGidecek
                                                        bis.Attributes(StringTable.GetString1055()) = sa

                                                        ' The symbol sits 1.5 units below the insert origin
                                                        ' on the Y axis.
                                                        Dim top_base = bis.Origin - New ObjLib.Vector(0, 1, 0) * 1.5
                                                        Dim top_diry As New Vector(0, 0, 0)


                                                        Dim topraklama_kesiti1 = CInt(bis.Attributes(StringTable.GetString868()).DefaultValue)
                                                        bis.direk_topraklama__sembol_ekle(top_base, top_diry, StringTable.GetString1056(), CStr(topraklama_kesiti1), New AciColor(32), direk_tip_tag)
                                                    End If

                                                End If

                                            End If
                                        Case StringTable.GetString1013(), StringTable.GetString1014()
                                            Dim sa = bis.Attributes(StringTable.GetString1055())

                                            Dim ea As DirekOzellikFlag = CType(sa.DefaultValue, DirekOzellikFlag)


                                            If ea.HasFlag(DirekOzellikFlag.OgClemens) Then
                                                ea -= DirekOzellikFlag.OgClemens
                                            End If
                                            If Not ea.HasFlag(DirekOzellikFlag.OgTopraksız) Then

                                                sa.DefaultValue = CInt(ea) + DirekOzellikFlag.OgTopraksız
                                                bis.Attributes(StringTable.GetString1055()) = sa


                                            End If
                                            Dim top_base = bis.Origin - New ObjLib.Vector(0, 1, 0) * 1.5
                                            Dim top_diry As New Vector(0, 0, 0)

                                            Dim topraklama_kesiti1 = CInt(bis.Attributes(StringTable.GetString868()).DefaultValue)
                                            bis.direk_topraklama__sembol_ekle(top_base, top_diry, StringTable.GetString1057(), CStr(topraklama_kesiti1), New AciColor(32), direk_tip_tag)
                                    End Select

                                    Dim say = InserCounter / 2
                                    Dim say_int = CInt(InserCounter / 2)
                                    Dim iseven = False
                                    If say - say_int = 0 Then iseven = True

                                    InserCounter += 1

                                    bis.direk_etiket_ekle(bis)
                                    insertlist.Add(bis)
                                    ' The flags are reread after the Select Case saved its
                                    ' changes. OgClemens is then cleared and OgBackup set, so
                                    ' every placed insert ends with OgBackup and without
                                    ' OgClemens.
                                    Dim iletkenbackup_toprak = bis.Attributes(StringTable.GetString1055())
                                    Dim dtipbackup = CType(iletkenbackup_toprak.DefaultValue, DirekOzellikFlag)
                                    If dtipbackup.HasFlag(DirekOzellikFlag.OgClemens) Then
                                        dtipbackup -= DirekOzellikFlag.OgClemens
                                        iletkenbackup_toprak.DefaultValue = dtipbackup
                                        bis.Attributes(StringTable.GetString1055()) = iletkenbackup_toprak
                                    End If

                                    If Not dtipbackup.HasFlag(DirekOzellikFlag.OgBackup) Then
                                        dtipbackup += DirekOzellikFlag.OgBackup
                                        iletkenbackup_toprak.DefaultValue = dtipbackup
                                        bis.Attributes(StringTable.GetString1055()) = iletkenbackup_toprak
                                    End If


                                    Dim sebeke_turue As String = bis.Attributes(StringTable.CachedString575()).DefaultValue

                                    ' The same enum value is pushed into three properties of the
                                    ' main form's sub-object before the symbol check.
                                    Dim htr = CType(bis.Attributes(StringTable.GetString1048()).DefaultValue, HesaplaTipi)

                                    CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.CachedString569(), CallType.Get), StringTable.GetString1064(), CallType.Let, htr)
                                    CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.CachedString569(), CallType.Get), StringTable.GetString1065(), CallType.Let, htr)
                                    CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.CachedString569(), CallType.Get), StringTable.GetString1066(), CallType.Let, htr)

                                    ' The extra symbol goes 1 unit below the origin, since 3 / 3
                                    ' is 1, and only when the type attribute contains the marker.
                                    If sebeke_turue = StringTable.GetString1012() Then
                                        If bis.Attributes(StringTable.GetString968()).DefaultValue.Contains(StringTable.GetString1067()) Then


                                            Dim tipt0 = CType(bis.Attributes(StringTable.GetString868()).DefaultValue, Object)
                                            Dim ptm As New PolylineVertex
                                            ptm.Location = bis.Origin
                                            Dim top_base12 = ptm.Location - New ObjLib.Vector(0, 1, 0) * 3 / 3
                                            Dim top_diry12 As New Vector(0, 0, 0)
                                            Dim kesit_topla As String = bis.Attributes(StringTable.GetString968()).DefaultValue


                                            bis.direk_topraklama__sembol_ekle(top_base12, top_diry12, StringTable.GetString1057(), tipt0, New AciColor(32), kesit_topla)

                                        End If


                                    End If
                                Next
                            End If

                        Next

                    End If


                    ' From the second collection item onward, only polylines are drawn.
                    inserterase = False

                Next

                ' Type and label refreshes run only after all inserts exist and have their flags
                ' set.
                For Each ins As ObjLib.BlockInsert In insertlist
                    ins.DirekTipiGuncelle(False)
                    ins.DirekTipiGuncelle(False)
                    ins.direk_etiket_guncelle()

                Next

                insertlist = Nothing

            End If

        End If

        ' Without grounding, the document is reset for further drawing. The point buffer shrinks
        ' to two entries, with point 1 at the stored last insert origin, then the list is updated,
        ' the view repainted and the background saved.
        If Not planlama_kutusu_topraklama Then
            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString510(), CallType.Method, StringTable.CachedString167())
            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString574(), CallType.Let, CType(756, ObjLib.EntityType))
            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString579(), CallType.Let, True)
            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString580(), CallType.Let, CType(756, ObjLib.EntityType))
            ReDim RibbonSetup.ActiveDrawing.CadPolylinePoints(1)
            RibbonSetup.ActiveDrawing.CadPolylinePoints(1).Location = CType(CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString1052(), CallType.Get), ObjLib.Vector)
            Call RibbonSetup.ActiveDrawing.CizimListUpdate(0)
            Call RibbonSetup.ActiveDrawing.glControlPaint()
            Call RibbonSetup.ActiveDrawing.savebackgroundimage()
        Else
            ' With grounding, the collection and template on planlamaobj are cleared through
            ' property Set calls, and two document properties are zeroed.
            CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString970(), CallType.Set, New Object() {Nothing})
            CallByName(My.Forms.MainForm.planlamaobj, StringTable.GetString966(), CallType.Set, New Object() {Nothing})

            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString574(), CallType.Let, 0)
            CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Let, 0)
        End If
    End Sub


End Module

End Namespace
