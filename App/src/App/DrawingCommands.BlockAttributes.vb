' Option Compare Text makes every = and <> string test in these routines case-insensitive, which
' includes the type checks on block attributes and the prefix test in the material search.
' SyncBlockAttributes passes block inserts, chosen by a type attribute on the template, to
' late-bound methods on the main window's Edsobj and planlamaobj helpers, then copies a key
' attribute from the template to the target and refreshes both. A value on the active document is
' raised around this work and put back at one shared exit label. FormatMaterialEntry and
' FindPointEntityById each scan a collection and return the first match. InsertPolylineLeader
' turns the picked polyline points into one Leader of the current kind and can number labels by
' incrementing the last label stored on Edsobj.
Option Compare Text

Imports ObjLib
Imports OpenTK.Graphics.OpenGL4
Imports OpenTK.Graphics
Imports VectDraw
Imports App.Resources

Namespace App
Partial Module DrawingCommands


    Public Sub SyncBlockAttributes(ByVal templateBlock As ObjLib.BlockInsert, ByVal targetBlock As ObjLib.BlockInsert)
        ' The document value is set to 10000 only when it reads 0, and the check at ResetDocValue
        ' puts 0 back only when it still reads 10000, so a different value already present is left
        ' untouched at both ends.
        If CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Get) = 0 Then
            CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Let, 10000)
        End If
        ' Only the target section near the end reads this, where it is filled from the target's
        ' key attribute while still zero; a non-zero value there sends the target through two
        ' extra helper calls.
        Dim DimLevel As Integer = 0
        If Not My.Forms.MainWindow.Edsobj Is Nothing Then
            ' Unless both helper objects exist and the planlamaobj flag property reads true,
            ' control falls straight through to the reset at the end.
            If Not My.Forms.MainWindow.planlamaobj Is Nothing Then

                If CBool(CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1041(), CallType.Get)) Then

                    'TEMPLATE
                    If Not templateBlock Is Nothing Then
                        ' The template must carry this type attribute, because it is read without
                        ' a ContainsKey check, unlike the key attribute below.
                        Dim direktipi As String = templateBlock.Attributes(StringTable.CachedString575()).DefaultValue
                        ' For any of these five type values, the template and then the target go
                        ' through the same Edsobj method, and the jump below skips all further
                        ' target handling.
                        If direktipi = StringTable.GetString1068() OrElse direktipi = StringTable.GetString1023() OrElse direktipi = StringTable.GetString1069() OrElse direktipi = StringTable.GetString1016() OrElse direktipi = StringTable.GetString1017() Then
                            Dim direkblok_dim_key As Integer = CInt(templateBlock.Attributes(StringTable.GetString868()).DefaultValue)
                            CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, templateBlock)

                            If Not targetBlock Is Nothing Then
                                CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, targetBlock)
                                targetBlock.regen()
                            End If
                            ' Skips the target handling below and goes straight to the reset of the
                            ' document value at the end.
                            GoTo ResetDocValue
                        ElseIf direktipi = StringTable.GetString783() Then
                            ' For this type the early exit happens only when the key attribute
                            ' exists; without it no other branch runs, and control reaches the
                            ' target section further down.
                            If templateBlock.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                DimLevel = Val(templateBlock.Attributes(StringTable.GetString868()).DefaultValue)
                                CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, templateBlock)

                                If Not targetBlock Is Nothing Then
                                    CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, targetBlock)
                                End If
                                GoTo ResetDocValue
                            End If
                        ElseIf templateBlock.Attributes.ContainsKey(StringTable.GetString1071()) Then
                            ' Val reads the leading numeric part of the text and gives 0 when
                            ' there is none, so "12a" yields key 12 and "x" yields 0.
                            Dim direkblok_dim_key As Integer = Val(templateBlock.Attributes(StringTable.GetString1071()).DefaultValue)
                            Dim direkblok As BlockInsert = Nothing

                            ' The layer list is reached through three late-bound property gets on
                            ' the active document, and hidden or frozen layers are skipped, so a
                            ' matching block on such a layer is never found.
                            For Each lyr As ObjLib.Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
                                If lyr.IsVisible = True And lyr.isFrozen = False Then
                                    For Each en As IntPtr In lyr.CollectionEntities
                                        ' CollectionEntities stores GCHandle pointers; FromIntPtr
                                        ' recovers each handle and Target gives back the entity
                                        ' without freeing the handle.
                                        Dim gch As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(en)
                                        Dim ent As Entity = gch.Target
                                        If ent.Type = EntTypes.Blockinsert Then '9
                                            If ent.TypeAlt = acadobjtypes.acadblockinsert761 Then '761
                                                If ent.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                    If direkblok_dim_key = ent.Attributes(StringTable.GetString868()).DefaultValue Then
                                                        direkblok = ent
                                                        ' Exit For leaves only the entity loop; the Nothing
                                                        ' check after it then ends the layer loop at the
                                                        ' first match.
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                                If Not direkblok Is Nothing Then Exit For
                            Next
                            ' When no block matches, nothing is passed to Edsobj, but the target
                            ' still receives the key below.
                            If Not direkblok Is Nothing Then
                                CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, direkblok)

                            End If

                            ' The target gets the template's key attribute, either as a new entry
                            ' or by overwriting the existing one, so both blocks carry the same
                            ' key value.
                            If Not targetBlock Is Nothing Then
                                If Not targetBlock.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                    Dim atts As New ObjLib.AttributeStructureShort
                                    atts.Name = StringTable.GetString1071()
                                    atts.DefaultValue = direkblok_dim_key
                                    targetBlock.Attributes.Add(StringTable.GetString1071(), atts)
                                    targetBlock.regen()
                                Else
                                    ' The attribute is read, changed and stored back under the
                                    ' same key, so the change is kept even when the dictionary
                                    ' holds a value type.
                                    Dim atts As ObjLib.AttributeStructureShort = targetBlock.Attributes(StringTable.GetString1071())
                                    atts.DefaultValue = direkblok_dim_key
                                    targetBlock.Attributes(StringTable.GetString1071()) = atts
                                    targetBlock.regen()
                                End If
                                ' The same planlamaobj method runs on the target first and then on
                                ' the template, after the target already holds the copied key.
                                CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1045(), CallType.Method, targetBlock)
                                CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1045(), CallType.Method, templateBlock)

                                If targetBlock.Attributes.ContainsKey(StringTable.GetString1073()) Then
                                    Dim sonradantip As ObjLib.direktasimatip = CInt(targetBlock.Attributes(StringTable.GetString1073()).DefaultValue)
                                    If Not (sonradantip = ObjLib.direktasimatip.pergel_kombine Or sonradantip = ObjLib.direktasimatip.pergel_parcali) Then
                                        Dim direkozellik As ObjLib.DirekOzellikFlag = CInt(targetBlock.Attributes(StringTable.GetString1055()).DefaultValue)
                                        If direkozellik.HasFlag(ObjLib.DirekOzellikFlag.kombineTipiAlternatif) Then
                                        End If
                                    End If
                                    ' The template's attribute of this name is read without
                                    ' checking that it exists, so the template must have it
                                    ' whenever the target does.
                                    sonradantip = CType(templateBlock.Attributes(StringTable.GetString1073()).DefaultValue, ObjLib.direktasimatip)
                                    If Not (sonradantip = ObjLib.direktasimatip.pergel_kombine Or sonradantip = ObjLib.direktasimatip.pergel_parcali) Then
                                        Dim direkozellik As ObjLib.DirekOzellikFlag = templateBlock.Attributes(StringTable.GetString1055()).DefaultValue
                                        If direkozellik.HasFlag(ObjLib.DirekOzellikFlag.kombineTipiAlternatif) Then
                                        End If
                                    End If
                                    ' Each block's type update runs twice, alternating template
                                    ' and target, before the target and then the template are
                                    ' regenerated.
                                    templateBlock.DirekTipiGuncelle(False)
                                    targetBlock.DirekTipiGuncelle(False)
                                    templateBlock.DirekTipiGuncelle(False)
                                    targetBlock.DirekTipiGuncelle(False)
                                    targetBlock.regen()
                                    templateBlock.regen()

                                End If

                                ' The target is handed to a planlamaobj property only after its
                                ' attributes and type have been updated.
                                CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1022(), CallType.Let, targetBlock)
                            End If
                        End If
                    End If
                    'ODUL
                    Dim odulblok As BlockInsert = targetBlock
                    ' This section runs for any non-null target whose handling above did not jump
                    ' to the reset, including when the template is Nothing or matched none of the
                    ' type values.
                    If Not odulblok Is Nothing Then
                        Dim direktipi As String = odulblok.Attributes(StringTable.CachedString575()).DefaultValue
                        ' For this type value the target only goes through the Edsobj method;
                        ' every other type is updated, regenerated and, if DimLevel ends up
                        ' non-zero, passed on again.
                        If direktipi = StringTable.GetString783() Then
                            CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, odulblok)
                        Else
                            If DimLevel = 0 Then
                                If odulblok.Attributes.ContainsKey(StringTable.GetString1071()) Then
                                    ' A missing key attribute or one that parses to 0 leaves
                                    ' DimLevel at zero, so the two helper calls below are skipped.
                                    DimLevel = Val(odulblok.Attributes(StringTable.GetString1071()).DefaultValue)
                                End If
                            End If
                            odulblok.DirekTipiGuncelle(False)
                            odulblok.DirekTipiGuncelle(False)
                            odulblok.regen()
                            If DimLevel <> 0 Then
                                CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1070(), CallType.Method, odulblok)
                                CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1045(), CallType.Method, odulblok)
                            End If
                        End If

                    End If

                End If
            End If
        End If
' Reached both by falling through at the end and by the GoTo jumps in the template branches, so
' the document value is restored on every path.
ResetDocValue:
        If CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Get) = 10000 Then
            CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Let, 0)
        End If
    End Sub

    ''' <summary>
    ''' The result joins five fields with the same separator: entry prefix, material number, number
    ''' name, quantity and a trailing 0.
    ''' </summary>
    Public Function FormatMaterialEntry(ByVal entryPrefix As String, ByVal pozPrefix As String, ByVal materialName As String, ByVal quantity As Double) As String
        Dim malzeme As ObjLib.malzeme
        ' The material collection is reached through two late-bound property gets on planlamaobj
        ' and is walked in order; the first match ends the search.
        For Each eleman_detay_key As Object In CallByName(CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1074(), CallType.Get), StringTable.GetString1075(), CallType.Get)
            ' A Nothing entry is replaced by a new object, so the prefix test runs on that
            ' object's default fields instead of failing on Nothing.
            If eleman_detay_key Is Nothing Then
                malzeme = New ObjLib.malzeme
            Else
                malzeme = eleman_detay_key
            End If
            ' Left returns the whole number when it is shorter than the prefix, and under Option
            ' Compare Text the comparison ignores case.
            If Left(malzeme.pozno, pozPrefix.Length) = pozPrefix Then
                ' Both sides are lowered first, because Contains on its own compares
                ' case-sensitively.
                If malzeme.Malzemeadi.ToLower.Contains(materialName.ToLower) Then
                    ' CStr uses the current culture, so a quantity of 2.5 may appear as "2.5" or
                    ' "2,5" depending on the system settings.
                    Return entryPrefix & StringTable.GetString1076() & malzeme.pozno & StringTable.GetString1076() & malzeme.pozno_adi & StringTable.GetString1076() & CStr(quantity) & StringTable.GetString1076() & CStr(0)
                End If
            End If
        Next
        ' The default text is returned when no material has both the number prefix and the name.
        Return StringTable.GetDefaultText()
    End Function

    ''' <summary>
    ''' Every layer of the active page is searched, visible or not, and the first point entity with
    ''' the given ID is returned, or Nothing when there is none.
    ''' </summary>
    Public Function FindPointEntityById(ByVal entityId As Integer) As ObjLib.PointEnt
        For Each lyr As Layers In RibbonSetup.ActiveDrawing.activePage.LayerCollection.Values
            For Each ent As IntPtr In lyr.CollectionEntities
                Dim gch As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(ent)
                Dim objj As Entity = gch.Target
                If objj.Type = EntTypes.Point Then 'nokta
                    If objj.ID = entityId Then
                        Return objj
                    End If
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Sub InsertPolylineLeader()

        Dim llayer As ObjLib.Layers = Nothing
        Dim clr As New ObjLib.AciColor
        Dim lt As ObjLib.CizgiTipi = Nothing
        Dim lw As ObjLib.LineWeight = -1


        ' Both drawing modes are saved here and written back at the end, so the command leaves
        ' them as it found them.
        Dim vone As Integer = RibbonSetup.ActiveDrawing.DrawingMode
        Dim vone_alt As Integer = RibbonSetup.ActiveDrawing.DrawingMode_alt
        Dim isadded As Boolean = False

        Dim limit As Integer = RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 1
        ' Slots 0 and 1 take picked points 1 and 2 (point 0 is skipped), and slot 2 is rebuilt
        ' below. Point 2 is read directly, so at least three points are needed, and the three-slot
        ' array holds no more than four.
        Dim vertices(2) As PolylineVertex
        For cnt = 1 To RibbonSetup.ActiveDrawing.CadPolylinePoints.Count - 1
            vertices(cnt - 1).Location = RibbonSetup.ActiveDrawing.CadPolylinePoints(cnt).Location
            vertices(cnt - 1).Bulge = 0
        Next
        vertices(2) = Nothing
        ' The horizontal tail is 150 divided by the viewport X scale; at a scale of 0.5 that is
        ' 300 drawing units.
        Dim offset As Double = 150 / RibbonSetup.ActiveDrawing.activePage.activeViewPort.ScaleFactor.X
        ' When point 2 lies left of point 1, the tail is flipped so that it continues in the same
        ' horizontal direction as the last segment.
        If RibbonSetup.ActiveDrawing.CadPolylinePoints(2).Location.X < RibbonSetup.ActiveDrawing.CadPolylinePoints(1).Location.X Then
            offset *= -1
        End If
        vertices(2).Location = RibbonSetup.ActiveDrawing.CadPolylinePoints(2).Location + New Vector(offset, 0, 0)
        vertices(2).Bulge = 0

        ' The layer, colour, linetype and weight variables are passed to ReadActiveLayerStyle
        ' before any leader is built from them.
        Call ReadActiveLayerStyle(llayer, clr, lt, lw)
        Dim gid As Integer = GeometryHelpers.GetGlID
        ' While a block is being edited the new leader gets id 0 instead of a fresh GL id.
        If RibbonSetup.ActiveDrawing.BlockEditBaslandi = True Then
            gid = 0
        End If
        ' One leader is built for the current sub-mode; any other value adds nothing, yet the
        ' points are still cleared and the modes restored.
        Select Case RibbonSetup.ActiveDrawing.DrawingMode_alt
            Case vizisTipi.Madde
                Dim cadtext As String = InputBox(GeometryHelpers.GetStr(StringTable.GetString1077()), StringTable.GetDefaultText(), StringTable.GetDefaultText(),,)

                Dim leaderEnt As New Leader(EntTypes.Leader, gid, vertices, cadtext, llayer, clr, isadded, lt, lw)
                leaderEnt.TypeAlt = vizisTipi.Madde
                leaderEnt.regen()
                AddEntity(leaderEnt)

            Case vizisTipi.Y_Aynasi
                ' The Y mirror kind passes the first vertex's X as its numeric argument, while the
                ' X mirror kind below passes its Y.
                Dim leaderEnt As New Leader(EntTypes.Leader, gid, vertices, vertices(0).Location.X, llayer, clr, isadded, lt, lw)
                leaderEnt.TypeAlt = vizisTipi.Y_Aynasi
                leaderEnt.regen()
                AddEntity(leaderEnt)

            Case vizisTipi.X_Aynasi
                Dim leaderEnt As New Leader(EntTypes.Leader, gid, vertices, vertices(0).Location.Y, llayer, clr, isadded, lt, lw)
                leaderEnt.TypeAlt = vizisTipi.X_Aynasi
                leaderEnt.regen()
                AddEntity(leaderEnt)

            Case vizisTipi.Alfa_Kodu
                Dim cadtext As String = StringTable.GetDefaultText()
                If Not My.Forms.MainWindow.Edsobj Is Nothing Then
                    ' The next label comes from the last one stored on Edsobj: the text before the
                    ' first digit is kept and the rest is replaced by its Val plus one, so "AB7"
                    ' becomes "AB8", "AB09" becomes "AB10" and "P12x" becomes "P13".
                    cadtext = CStr(CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1078(), CallType.Get))
                    If cadtext <> StringTable.GetDefaultText() Then
                        Dim harfbulundu As Boolean = False
                        For harf_index As Integer = 1 To cadtext.Length
                            If IsNumeric(Mid(cadtext, harf_index, 1)) Then
                                Dim word1 As String = Mid(cadtext, 1, harf_index - 1)
                                Dim num1 As Integer = CInt(Val(Mid(cadtext, harf_index, cadtext.Length - harf_index + 1)))
                                cadtext = word1 & CStr(num1 + 1)
                                harfbulundu = True
                                Exit For
                            End If
                        Next
                        ' A label with no digit gets the GetString1079 text appended instead of a
                        ' number.
                        If Not harfbulundu Then cadtext &= StringTable.GetString1079()
                    End If
                End If
                ' The user is asked for the label only when Edsobj gave nothing usable or is
                ' missing.
                If cadtext = StringTable.GetDefaultText() Then cadtext = InputBox(GeometryHelpers.GetStr(StringTable.GetString1077()), StringTable.GetDefaultText(), StringTable.GetDefaultText(),,)


                ' The label is stored back on Edsobj so the next leader of this kind continues the
                ' sequence.
                If Not My.Forms.MainWindow.Edsobj Is Nothing And cadtext <> StringTable.GetDefaultText() Then
                    CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1078(), CallType.Let, cadtext)
                End If

                Dim leaderEnt As New Leader(EntTypes.Leader, gid, vertices, vertices(0).Location.Y, llayer, clr, isadded, lt, lw)
                leaderEnt.TypeAlt = vizisTipi.Alfa_Kodu
                leaderEnt.DimText = cadtext
                leaderEnt.regen()
                AddEntity(leaderEnt)

            Case vizisTipi.Iledeme_Noktasi
                Dim cadtext As String = StringTable.GetDefaultText()
                If Not My.Forms.MainWindow.Edsobj Is Nothing Then
                    ' The same numbering as the previous kind applies, and both kinds read and
                    ' write the same Edsobj property, so they share one label sequence.
                    cadtext = CStr(CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1078(), CallType.Get))
                    If cadtext <> StringTable.GetDefaultText() Then
                        Dim harfbulundu As Boolean = False
                        For harf_index As Integer = 1 To cadtext.Length
                            If IsNumeric(Mid(cadtext, harf_index, 1)) Then
                                Dim word1 As String = Mid(cadtext, 1, harf_index - 1)
                                Dim num1 As Integer = CInt(Val(Mid(cadtext, harf_index, cadtext.Length - harf_index + 1)))
                                cadtext = word1 & CStr(num1 + 1)
                                harfbulundu = True
                                Exit For
                            End If
                        Next
                        If Not harfbulundu Then cadtext &= StringTable.GetString1079()
                    End If
                End If
                If cadtext = StringTable.GetDefaultText() Then cadtext = InputBox(GeometryHelpers.GetStr(StringTable.GetString1077()), StringTable.GetDefaultText(), StringTable.GetDefaultText(),,)


                If Not My.Forms.MainWindow.Edsobj Is Nothing And cadtext <> StringTable.GetDefaultText() Then
                    CallByName(My.Forms.MainWindow.Edsobj, StringTable.GetString1078(), CallType.Let, cadtext)
                End If

                Dim leaderEnt As New Leader(EntTypes.Leader, gid, vertices, vertices(0).Location.Y, llayer, clr, isadded, lt, lw)
                leaderEnt.TypeAlt = vizisTipi.Iledeme_Noktasi
                leaderEnt.DimText = cadtext
                leaderEnt.regen()
                AddEntity(leaderEnt)

        End Select
        ' The point list is replaced by a one-slot array, which resets it for the next pick.
        RibbonSetup.ActiveDrawing.CadPolylinePoints = New PolylineVertex(0) {}

        RibbonSetup.ActiveDrawing.DrawingMode = vone
        RibbonSetup.ActiveDrawing.DrawingMode_alt = vone_alt

    End Sub


End Module
End Namespace
