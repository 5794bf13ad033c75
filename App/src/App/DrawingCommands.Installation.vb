' Draws an installation polyline from the points gathered on the main form and picks its path from
' values read off the planning object through late-bound CallByName calls. One case hands the
' whole job to AddDrawingPolylineSet, another builds the shape directly with CreatePolyline, and
' the rest create it through CreateLabeledPolyline on a layer taken from the planning object or
' the active page. One branch swaps out the form's point buffer and drawing modes to insert a
' block, then restores them before drawing. Option Compare Text makes every string =, <> and
' Select Case comparison below case-insensitive.
Option Compare Text

Imports ObjLib
Imports App.Resources

Namespace App
    Partial Module DrawingCommands

        ''' <summary>
        ''' The style parameters are never read here. They pass unchanged to whichever creation
        ''' routine is reached.
        ''' </summary>
        Sub DrawInstallation(bknot As Boolean, lyr As Layers, clr As AciColor, clrtype As Boolean, ltp As CizgiTipi, Lwg As LineWeight)


            ' Cleared on entry before any branch, so the flag is False on every exit path.
            RibbonSetup.MainForm.TesisatDrawing = False



            ' The last of the three nested gets takes an argument, and its result is used as a
            ' Boolean. When it is true, drawing is delegated and none of the code below runs.
            If CallByName(CallByName(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString576(), CallType.Get), StringTable.GetString1003(), CallType.Get), StringTable.CachedString501(), CallType.Get, StringTable.CachedString646()) Then
                AddDrawingPolylineSet(bknot, lyr, clr, clrtype, ltp, Lwg)
                Exit Sub
            End If


            Dim array As PolylineVertex()
            ' Sized to one fewer element than the point buffer because point 0 is skipped. For
            ' example, 5 collected points give ReDim array(3), so four slots hold points 1 to 4. A
            ' single point gives an empty array.
            ReDim array(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
            Dim i As Integer
            For i = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                array(i - 1).Location = RibbonSetup.MainForm.CadPolylinePoints(i).Location
                array(i - 1).Bulge = RibbonSetup.MainForm.CadPolylinePoints(i).Bulge
                array(i - 1).StartWidth = RibbonSetup.MainForm.CadPolylinePoints(i).StartWidth
                array(i - 1).EndWidth = RibbonSetup.MainForm.CadPolylinePoints(i).EndWidth
            Next


            Dim DrawingLayerChanged As Boolean = False
            Dim drwlayername As String = Nothing
            ' AndAlso short-circuits, so element 0 of the collection is read only after the
            ' collection is known to be non-null with a count above zero.
            If Not CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get) Is Nothing AndAlso CallByName(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get), StringTable.CachedString571(), CallType.Get) > 0 AndAlso CallByName(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get, 0), StringTable.CachedString501(), CallType.Get, StringTable.CachedString572()) Then
                DrawingLayerChanged = True
                ' The default name is used as the layer here. The active-page or planning-object
                ' layer is not looked up on this path.
                CreatePolyline(StringTable.DefaultName(), DrawingLayerChanged, bknot, lyr, clr, clrtype, ltp, Lwg, array)
                Exit Sub
            End If


            If DrawingLayerChanged = False Then
                Dim lyrnamectrl As String
                ' This uses And, not AndAlso, so both sides are evaluated. The branch runs only
                ' when that member is Nothing and DrawingMode_alt is 781, and it always ends with
                ' Exit Sub.
                If CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1004(), CallType.Get) Is Nothing And RibbonSetup.MainForm.DrawingMode_alt = 781 Then


                    ' DirectCast requires the returned object to be an iletken_history_type. Any
                    ' other type throws here.
                    Dim dosemeTuru As String = DirectCast(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString576(), CallType.Get), iletken_history_type).DosemeSekli
                    drwlayername = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name

                    ' The active layer is remembered here so it can be put back at the end of this
                    ' branch, after the layer switch further down.
                    Dim drwlayer As Layers = RibbonSetup.MainForm.activePage.ActiveLayerIndex
                    RibbonSetup.MainForm.DrawingMode = 9
                    Dim sarray As PolylineVertex()
                    ' The snapshot holds every point, including point 0. Only locations are
                    ' copied, so bulge and width are not carried back when the buffer is restored.
                    ReDim sarray(RibbonSetup.MainForm.CadPolylinePoints.Count - 1)
                    Dim j As Integer
                    For j = 0 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                        sarray(j) = New PolylineVertex
                        sarray(j).Location = RibbonSetup.MainForm.CadPolylinePoints(j).Location

                    Next
                    ' ReDim without Preserve discards the collected points. The buffer is rebuilt
                    ' with two slots, and only slot 1 is given a value, the location of the last
                    ' collected point.
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(1)
                    RibbonSetup.MainForm.CadPolylinePoints(1).Location = sarray(sarray.Count - 1).Location

                    RibbonSetup.MainForm.DrawingMode_alt = 761

                    Dim lst_endpt As New List(Of String)()
                    Dim s As String
                    For Each s In CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get)
                        lst_endpt.Add(s)
                    Next
                    CallByName(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Get), StringTable.CachedString644(), CallType.Method)

                    ' The block name is set on BlockInsertForm before InsertBlock is called.
                    BlockInsertForm.BlockName = CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1005(), CallType.Get)

                    InsertBlock()


                    CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString570(), CallType.Let, lst_endpt)
                    lst_endpt = Nothing
                    ' Restores the full point buffer from the snapshot, taken before the buffer
                    ' was shortened for the block insertion.
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(sarray.Count - 1)
                    For j = 0 To sarray.Count - 1
                        RibbonSetup.MainForm.CadPolylinePoints(j) = New PolylineVertex
                        RibbonSetup.MainForm.CadPolylinePoints(j).Location = sarray(j).Location
                    Next


                    ' Takes the second underscore-separated part of the remembered layer name. For
                    ' example, "A_B_C" gives "B". A name with no underscore throws an index error
                    ' here.
                    lyrnamectrl = drwlayername.Split("_"c)(1)
                    RibbonSetup.MainForm.DrawingMode = 3
                    RibbonSetup.MainForm.DrawingMode_alt = 756
                    ' The layer name is built from a fixed prefix, the floor type read earlier, a
                    ' separator and the part split from the layer name.
                    Dim str_lyr As String = StringTable.GetString1006() + dosemeTuru + StringTable.CachedString358() + lyrnamectrl


                    ' A layer with a fixed name is fetched first as a fallback. It is replaced
                    ' only when the existence check on the composed name succeeds.
                    Dim lyr_krs As Layers = DirectCast(CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1007(), CallType.Get, StringTable.GetString1008()), Layers)
                    If CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1009(), CallType.Get, str_lyr) Then

                        lyr_krs = DirectCast(CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1007(), CallType.Get, str_lyr), Layers)

                    End If

                    ' Assigns the chosen layer to a member of the document's nested object.
                    CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString965(), CallType.Let, lyr_krs)


                    ' The name is read again after that assignment, so the label goes on whichever
                    ' layer is active at this point, not the one saved earlier.
                    drwlayername = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name
                    CreateLabeledPolyline(drwlayername, False, bknot, lyr, clr, clrtype, ltp, Lwg, array)


                    ' Resets one document property to zero and sets two others to entity type 781
                    ' after the labeled polyline is created.
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Let, 0)
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString574(), CallType.Let, CType(781, EntityType))
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString580(), CallType.Let, CType(781, EntityType))

                    RibbonSetup.MainForm.LastCommandEkle(StringTable.LastCommandName())


                    ' Restores the active layer remembered before the block insertion and layer
                    ' switch.
                    RibbonSetup.MainForm.activePage.ActiveLayerIndex = drwlayer

                    Exit Sub
                End If


                ' This branch is reached when the member is not Nothing. The Nothing case with a
                ' mode other than 781 falls to the Else branch below.
                If CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1004(), CallType.Get) IsNot Nothing Then
                    Dim str_boru As String = CallByName(CallByName(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1004(), CallType.Get), StringTable.GetString1010(), CallType.Get, StringTable.CachedString575()), StringTable.GetString1011(), CallType.Get)
                    ' _Ents is fixed to MB2 here, so the Select Case on it further down always
                    ' matches its first case.
                    Dim _Ents = EnhTipProje.MB2

                    Dim kepr As String = StringTable.DefaultName()
                    ' Normalises the pipe type into kepr. Each listed value maps to itself, and
                    ' three values collapse to GetString783. Any other value leaves the default
                    ' name, which matches none of the ElseIf arms below, so no compatibility check
                    ' runs for it.
                    Select Case str_boru

                        Case StringTable.GetString1012()
                            kepr = StringTable.GetString1012()
                        Case StringTable.GetString967()
                            kepr = StringTable.GetString967()
                        Case StringTable.CachedString578()
                            kepr = StringTable.CachedString578()
                        Case StringTable.GetString1013()
                            kepr = StringTable.GetString1013()
                        Case StringTable.GetString1014()
                            kepr = StringTable.GetString1014()
                        Case StringTable.GetString1015()
                            kepr = StringTable.GetString1015()
                        Case StringTable.GetString783(), StringTable.GetString1016(), StringTable.GetString1017()
                            kepr = StringTable.GetString783()
                    End Select
                    Dim sebekeTuru As String
                    Dim borutertibi As String
                    Dim Dosemesekli As String
                    Dim TesisDurumu As HesaplaTipi
                    ' All four settings are read from the history object at once and used by the
                    ' checks and by the layer-name call.
                    With DirectCast(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString576(), CallType.Get), iletken_history_type)
                        sebekeTuru = .ComboSebekeTuru
                        borutertibi = .ComboIletkenTertibi
                        Dosemesekli = .DosemeSekli
                        TesisDurumu = .ComboTesisDurumu
                    End With

                    If kepr = StringTable.GetString1012() Then

                        ' Uses And, so every comparison is evaluated. The run is rejected when the
                        ' network type is none of the three accepted values.
                        If Not sebekeTuru = StringTable.GetString1012() And Not sebekeTuru = StringTable.GetString967() And Not sebekeTuru = StringTable.GetString1018() Then
                            MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1021())
                            ' On rejection, ReDim Preserve drops only the last collected point.
                            ' For example, 4 points become 3 (upper bound 2), and the drawing
                            ' modes are left unchanged.
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                            Exit Sub
                        End If
                    ElseIf kepr = StringTable.GetString1013() Then

                        If Not sebekeTuru = StringTable.GetString1012() And Not sebekeTuru = StringTable.GetString1013() And Not sebekeTuru = StringTable.GetString1014() And Not sebekeTuru = StringTable.GetString1018() Then
                            MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1021())
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                            Exit Sub
                        End If
                    ElseIf kepr = StringTable.GetString1015() Then

                        If Not sebekeTuru = StringTable.GetString1015() And Not sebekeTuru = StringTable.GetString1018() Then
                            MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1021())
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                            Exit Sub
                        End If

                    ElseIf kepr = StringTable.GetString783() Then
                        ' This check runs only when the planning object holds a block whose
                        ' attribute default value matches. If the block is Nothing, the run is
                        ' accepted.
                        Dim MRKBlok2 As BlockInsert = DirectCast(CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1022(), CallType.Get), BlockInsert)
                        If Not MRKBlok2 Is Nothing Then

                            If MRKBlok2.Attributes(StringTable.CachedString575()).DefaultValue = StringTable.GetString1023() Then
                                If sebekeTuru = StringTable.GetString1013() Or sebekeTuru = StringTable.GetString1014() Then
                                Else
                                    MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1024())
                                    ' Unlike the other rejections, this one keeps only the first
                                    ' point and resets both drawing modes to 0.
                                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(0)
                                    RibbonSetup.MainForm.DrawingMode = 0
                                    RibbonSetup.MainForm.DrawingMode_alt = 0
                                    Exit Sub
                                End If
                            End If
                        End If

                    ElseIf kepr = StringTable.GetString967() Then
                        ' By De Morgan, the run is accepted only when the network type equals
                        ' GetString967, or when it equals GetString1012 and the floor type equals
                        ' CachedString577.
                        If Not sebekeTuru = StringTable.GetString967() AndAlso (Not sebekeTuru = StringTable.GetString1012() Or Not Dosemesekli = StringTable.CachedString577()) Then
                            MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1021())
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                            Exit Sub
                        End If


                    ElseIf kepr = StringTable.GetString1014() Then
                        If Not Dosemesekli = StringTable.CachedString577() Then
                            Select Case _Ents
                                Case EnhTipProje.MB1, EnhTipProje.MB2, EnhTipProje.MB3, EnhTipProje.MB4
                                    If borutertibi.Contains(StringTable.GetString1025()) Then
                                    Else
                                    End If
                                Case EnhTipProje.MB6, EnhTipProje.MB7, EnhTipProje.MB8
                                    If borutertibi.Contains(StringTable.GetString1025()) Or borutertibi.Contains(StringTable.GetString1026()) Then
                                    Else
                                    End If
                                Case EnhTipProje.MB9, EnhTipProje.MB11, EnhTipProje.MB12, EnhTipProje.MB14
                                    If borutertibi.Contains(StringTable.GetString1025()) Or borutertibi.Contains(StringTable.GetString1026()) Then
                                    Else
                                    End If

                            End Select
                        End If

                    ElseIf kepr = StringTable.CachedString578() Then
                        ' Rejection here depends only on the floor type, although the message
                        ' still shows the network type.
                        If Dosemesekli = StringTable.GetString972() Then
                            MsgBox(StringTable.GetString1019() & kepr & StringTable.GetString1020() & sebekeTuru & StringTable.GetString1021())
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                            Exit Sub
                        End If
                    End If
                    ' The target layer name comes from a method on the planning object, given the
                    ' network type, floor type and installation state.
                    drwlayername = CallByName(AlnoRen.MainForm.planlamaobj, StringTable.GetString1027(), CallType.Get, sebekeTuru, Dosemesekli, TesisDurumu)
                Else
                    drwlayername = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name


                    ' DrawingMode is set to 3 before the check below, so it stays 3 even when the
                    ' check rejects the run.
                    RibbonSetup.MainForm.DrawingMode = 3


                    ' Continues only when DrawingMode_alt is 768 or 767. Otherwise a message is
                    ' shown and the sub exits without changing the point buffer.
                    If RibbonSetup.MainForm.DrawingMode_alt = 768 Or RibbonSetup.MainForm.DrawingMode_alt = 767 Then
                    Else
                        MsgBox(StringTable.GetString1028())
                        Exit Sub
                    End If

                End If

                ' Both branches join here. The polyline is created from the array that skips point
                ' 0, on the layer chosen above.
                CreateLabeledPolyline(drwlayername, False, bknot, lyr, clr, clrtype, ltp, Lwg, array)
            End If

        End Sub

    End Module
End Namespace
