' Option Compare Text makes the string comparisons in this file ignore case. This covers the
' tab-name Select Case and If tests and the "<>" on LastCommand, but not String.Contains or
' Replace. ResetEditorState cancels whatever interaction is in progress. It clears state on
' optional plug-in objects that it reaches through CallByName, finishes pending text edits,
' empties selection and scratch collections, drops dead entity handles from layers and closes
' helper tabs, then sets DrawingMode to 0 and repaints. DeleteSelectedEntities removes selected
' entities, records each deletion for undo and follows attribute ids to delete or update related
' entities. Both methods store entities in layer and block collections as GCHandle IntPtrs and
' resolve each one with GCHandle.FromIntPtr(...).Target.
Option Compare Text
Imports System.Runtime.InteropServices
Imports App.Resources
Imports ObjLib
Imports Tao.OpenGl

Namespace App
    ''' <summary>
    ''' The module holds no state of its own. Everything it reads and resets lives in shared members
    ''' of frmMain, RibbonSetup.MainForm, GeometryHelpers, CanvasDrawing, CadCommandHelper,
    ''' EntityCommands and the other helper modules.
    ''' </summary>
    Module CommandCleanup

        ''' <summary>
        ''' The whole body runs inside one Try, so an exception at any step shows a message box and
        ''' skips every later step. The method returns early in three places: after pan mode is
        ''' ended, when the active page has no LayerCollection, and when DrawingMode is 1522. Only
        ''' the path that reaches the end sets DrawingMode to 0 and resets the command line.
        ''' </summary>
        Public Sub ResetEditorState()
            Try
                If frmMain.TesisatObj IsNot Nothing Then
                    ' The TesisatObj property is set late-bound to the distant vector (-10000,
                    ' -10000, 0).
                    CallByName(frmMain.TesisatObj, StringTable.CachedString123(), CallType.Let, New Vector(-10000.0, -10000.0, 0.0))
                End If
                If frmMain.planlamaobj IsNot Nothing Then
                    ' Each CallByName(..., CachedString343(), CallType.Get) is a separate
                    ' late-bound property read, so the getter runs again for every line below. The
                    ' IsNot Nothing test with AndAlso keeps the nested reads from being made on a
                    ' missing sub-object.
                    If frmMain.planlamaobj IsNot Nothing AndAlso CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get) IsNot Nothing Then
                        ' The reset below runs only when the sub-object's boolean property
                        ' (CachedString321) is True. It clears two references, sets two nested
                        ' counters to 0, restores the two colours to Control and Black, and writes
                        ' text into two properties.
                        If CBool(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString321(), CallType.Get)) Then
                            CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString344(), CallType.Let, New Object() {Nothing})
                            CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString345(), CallType.Let, New Object() {Nothing})
                            CallByName(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.GetString1139(), CallType.Get), StringTable.GetString1140(), CallType.Let, 0)
                            CallByName(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.GetString1141(), CallType.Get), StringTable.GetString1140(), CallType.Let, 0)
                            CallByName(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString346(), CallType.Get), StringTable.CachedString347(), CallType.Let, Color.FromKnownColor(KnownColor.Control))
                            CallByName(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString346(), CallType.Get), StringTable.CachedString348(), CallType.Let, Color.Black)
                            CallByName(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString346(), CallType.Get), StringTable.CachedString349(), CallType.Let, StringTable.GetString1142())
                            CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString343(), CallType.Get), StringTable.CachedString349(), CallType.Let, StringTable.GetString1143())
                        End If
                    End If
                    If CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get) IsNot Nothing Then
                        CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get), StringTable.GetString1044(), CallType.Method, False)
                        CallByName(frmMain.planlamaobj, StringTable.GetString1045(), CallType.Method, New Object() {CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get)})
                        CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get), StringTable.GetString1046(), CallType.Method)
                    End If
                    CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Let, New Object() {Nothing})
                    CallByName(frmMain.planlamaobj, StringTable.GetString1043(), CallType.Let, New Object() {Nothing})
                    ' AndAlso makes sure the boolean flag is only read when the sub-object exists.
                    ' The same pattern guards the method call on the GetString1145 sub-object
                    ' below.
                    If CallByName(frmMain.planlamaobj, StringTable.CachedString359(), CallType.Get) IsNot Nothing AndAlso CBool(CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString359(), CallType.Get), StringTable.CachedString321(), CallType.Get)) Then
                        CallByName(CallByName(frmMain.planlamaobj, StringTable.CachedString359(), CallType.Get), StringTable.GetString1144(), CallType.Method)
                    End If
                    If CallByName(frmMain.planlamaobj, StringTable.GetString1145(), CallType.Get) IsNot Nothing AndAlso CBool(CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1145(), CallType.Get), StringTable.CachedString321(), CallType.Get)) Then
                        CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1145(), CallType.Get), StringTable.GetString1144(), CallType.Method)
                    End If
                End If
                ' PosOk is moved to a far-away vector. The value-entry control's Left is set to
                ' -10,000,000 pixels, which places it outside any visible area without hiding it.
                RibbonSetup.MainForm.PosOk = New Vector(-1000000.0, -1000000.0, -1000000.0)
                RibbonSetup.MainForm.TextDegerGirisi.Left = -10000000
                CanvasDrawing.IsSnapEnabled = False
                RibbonSetup.MainForm.TesisatDrawing = False
                If CanvasDrawing.IsSnapEnabled Then
                    CanvasDrawing.IsSnapEnabled = False
                    Exit Sub
                End If

                RibbonSetup.MainForm.secimiptal()
                ' MatrixHistory is emptied, so no transform recorded by the cancelled command
                ' survives it.
                EntityCommands.MatrixHistory.Clear()
                ' Count > 0 is tested first, so AndAlso never indexes an empty collection. When
                ' the entry read differs from CachedString191, BlockInsertForm.BlockName is reset.
                If RibbonSetup.MainForm.LastCommand.Count > 0 AndAlso RibbonSetup.MainForm.LastCommand.Item(RibbonSetup.MainForm.LastCommand.Count) <> StringTable.CachedString191() Then
                    BlockInsertForm.BlockName = StringTable.CachedString122()
                End If
                If frmMain.Edsobj IsNot Nothing Then
                    ' The method on Edsobj's sub-object is called with a Nothing argument, and
                    ' only when that sub-object exists and its CachedString321 flag is True.
                    If CallByName(frmMain.Edsobj, StringTable.GetString1146(), CallType.Get) IsNot Nothing AndAlso CBool(CallByName(CallByName(frmMain.Edsobj, StringTable.GetString1146(), CallType.Get), StringTable.CachedString321(), CallType.Get)) Then
                        CallByName(CallByName(frmMain.Edsobj, StringTable.GetString1146(), CallType.Get), StringTable.CachedString360(), CallType.Method, New Object() {Nothing})
                    End If
                End If
                If frmMain.ENHObj IsNot Nothing Then
                    CallByName(frmMain.ENHObj, StringTable.CachedString315(), CallType.Let, New Object() {Nothing})
                    CallByName(frmMain.ENHObj, StringTable.GetString1147(), CallType.Let, New Object() {Nothing})
                End If
                ' These late-bound assignments clear planlamaobj's working references and strings.
                If frmMain.planlamaobj Is Nothing = False Then
                    CallByName(frmMain.planlamaobj, StringTable.GetString1148(), CallType.Let, New Object() {Nothing})
                    CallByName(frmMain.planlamaobj, StringTable.GetString1122(), CallType.Let, StringTable.CachedString122())
                    CallByName(frmMain.planlamaobj, StringTable.GetString1149(), CallType.Let, StringTable.CachedString122())
                    ' The two references at GetString970 and GetString966 are kept when
                    ' DrawingMode_alt is 756 and cleared in every other case.
                    If RibbonSetup.MainForm.DrawingMode_alt <> 756 Then
                        CallByName(frmMain.planlamaobj, StringTable.GetString970(), CallType.Let, New Object() {Nothing})
                        CallByName(frmMain.planlamaobj, StringTable.GetString966(), CallType.Let, New Object() {Nothing})
                    End If
                    CallByName(frmMain.planlamaobj, StringTable.GetString1150(), CallType.Let, New Object() {Nothing})
                End If
                If (RibbonSetup.MainForm.DrawingMode = 1600 _
                    Or RibbonSetup.MainForm.DrawingMode = 1602) _
                    AndAlso GeometryHelpers.HatchSecimID <> IntPtr.Zero _
                    Then
                    RibbonSetup.MainForm.MyKomutIsle(StringTable.CachedString211())
                End If

                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()

                GeometryHelpers.HatchSecimID = IntPtr.Zero
                ' One OpenGL display list is freed, the one whose id is stored in
                ' RibbonSetup.ErrorCodeDenied. OpenGL silently ignores names that are not in use.
                Gl.glDeleteLists(RibbonSetup.ErrorCodeDenied, 1)
                frmMain.CommandLineT.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                ' The custom colour form is closed and its reference set to Nothing, so the next
                ' use must create a new one.
                If frmMain.custoncolorform IsNot Nothing Then
                    frmMain.custoncolorform.Close()
                    frmMain.custoncolorform = Nothing
                End If
                If GeometryHelpers.MTextForm IsNot Nothing Then GeometryHelpers.MTextForm.Hide()
                ' The text-edit completions below run only while CursorTimer exists. The timer is
                ' then disposed and set to Nothing, so this block runs at most once per edit.
                If CadCommandHelper.CursorTimer IsNot Nothing Then
                    If RibbonSetup.MainForm.DrawingMode = 2020 Then
                        DrawingCommands.CreateTextFromTaslak()
                    End If
                    If RibbonSetup.MainForm.DrawingMode = 2022 Then
                        DrawingCommands.CommitMtextFromText()
                    End If
                    If RibbonSetup.MainForm.DrawingMode = 2023 Then
                        ' In mode 2023, StartIndex holds the GCHandle of the TextObj being edited.
                        ' Its Origin.X is copied from the draft text and the entity is
                        ' regenerated. The draft is then reset: CubeNo 0, EditMode off and X moved
                        ' to -1000000.
                        Dim t1 As GCHandle
                        t1 = GCHandle.FromIntPtr(DrawingCommands.StartIndex)
                        Dim ui As TextObj = CType(t1.Target, Entity)
                        ui.Origin.X = RibbonSetup.MainForm.TaslakText.Origin.X
                        ui.regen()
                        RibbonSetup.MainForm.TaslakText.CubeNo = 0
                        RibbonSetup.MainForm.TaslakText.EditMode = False
                        RibbonSetup.MainForm.TaslakText.Origin.X = -1000000
                        ' Setting DrawingMode to 0 here means the mode 2024 test below cannot also
                        ' match in the same call.
                        RibbonSetup.MainForm.DrawingMode = 0
                    End If
                    If RibbonSetup.MainForm.DrawingMode = 2024 Then
                        ' When the preview's CubeNo is -1, the text is committed through
                        ' CommitMtextFromText. Otherwise the Mtext behind the EndIndex handle gets
                        ' the preview's X and is regenerated, and the preview is reset the same
                        ' way as the 2023 draft.
                        If RubberBandPreview.MtextPreview.CubeNo = -1 Then
                            DrawingCommands.CommitMtextFromText()
                        Else
                            Dim t1 As GCHandle
                            t1 = GCHandle.FromIntPtr(DrawingCommands.EndIndex)
                            Dim ui As Mtext = CType(t1.Target, Entity)
                            ui.Origin.X = RubberBandPreview.MtextPreview.Origin.X
                            ui.regen()
                            RubberBandPreview.MtextPreview.CubeNo = 0
                            RubberBandPreview.MtextPreview.EditMode = False
                            RubberBandPreview.MtextPreview.Origin.X = -1000000
                            RibbonSetup.MainForm.DrawingMode = 0
                        End If
                    End If
                    ' The timer is disposed before its reference is cleared, so it stops firing
                    ' and releases its resources.
                    CadCommandHelper.CursorTimer.Dispose()
                    CadCommandHelper.CursorTimer = Nothing
                End If

                ' When panning, the cursor, toolbar image and grips are restored, the view is
                ' repainted and the method returns. This skips the clipboard, selection, tab and
                ' DrawingMode resets below. The clipboard is cleared only on the non-pan path.
                If RibbonSetup.MainForm.pan Then
                    RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
                    frmMain.gcAlan.Image = My.Resources.GetBitmap81()
                    RibbonSetup.MainForm.CursorChange()
                    RibbonSetup.MainForm.pan = False
                    RibbonSetup.MainForm.SecimGrips.Clear()
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    Exit Sub
                Else
                    Clipboard.Clear()
                End If
                If GeometryHelpers.PropertyForm IsNot Nothing Then GeometryHelpers.PropertyForm.clearSelection()

                ' Two boolean properties on the optional PhysicsObject are switched off through
                ' late binding.
                If frmMain.PhysicsObject IsNot Nothing Then
                    CallByName(frmMain.PhysicsObject, StringTable.GetString830(), CallType.Let, False)
                    CallByName(frmMain.PhysicsObject, StringTable.GetString1151(), CallType.Let, False)
                End If
                frmMain.STOPWATCH.Enabled = False
                GeometryHelpers.SolidPivotVertexPreview = False

                ' The pending polyline is completed only in the listed modes and when
                ' CadPolylinePoints has at least three entries. For example, a Count of 3 gives 3
                ' - 1 = 2 > 1, so it proceeds; a Count of 2 gives 1, so it does not.
                If (RibbonSetup.MainForm.DrawingMode = 1 _
                    Or RibbonSetup.MainForm.DrawingMode = 3 _
                    Or RibbonSetup.MainForm.DrawingMode = 300 _
                    Or RibbonSetup.MainForm.DrawingMode = 301 _
                    Or RibbonSetup.MainForm.DrawingMode = 13 _
                    Or RibbonSetup.MainForm.DrawingMode = 51) _
                    AndAlso RibbonSetup.MainForm.CadPolylinePoints.Count - 1 > 1 Then
                    ' Flag_Polyline is set to 60 only for the duration of DispatchDrawingCommand
                    ' and is put back to 0 right after.
                    RibbonSetup.MainForm.Flag_Polyline = 60
                    CadCommandHelper.DispatchDrawingCommand()
                    RibbonSetup.MainForm.Flag_Polyline = 0
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    If frmMain.planlamaobj IsNot Nothing Then
                        If CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get) IsNot Nothing Then
                            CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get), StringTable.GetString1044(), CallType.Method, False)
                            CallByName(frmMain.planlamaobj, StringTable.GetString1045(), CallType.Method, New Object() {CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get)})
                            CallByName(CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Get), StringTable.GetString1046(), CallType.Method)
                        End If
                        CallByName(frmMain.planlamaobj, StringTable.GetString966(), CallType.Let, New Object() {Nothing})
                        CallByName(frmMain.planlamaobj, StringTable.GetString970(), CallType.Let, New Object() {Nothing})
                        CallByName(frmMain.planlamaobj, StringTable.GetString1004(), CallType.Let, New Object() {Nothing})
                        CallByName(frmMain.planlamaobj, StringTable.GetString1043(), CallType.Let, New Object() {Nothing})

                        ' A history object is read back, or a new one is made when the property is
                        ' Nothing. Its AG2 is reset, and it is written back through the property
                        ' set, so the change reaches planlamaobj whether the getter returned a
                        ' copy or a shared instance.
                        Dim deneme = CallByName(frmMain.planlamaobj, StringTable.CachedString576(), CallType.Get)
                        Dim nhistory As iletken_history_type
                        If deneme Is Nothing Then
                            nhistory = New iletken_history_type
                        Else
                            nhistory = CType(deneme, iletken_history_type)
                        End If
                        nhistory.AG2 = StringTable.CachedString122()
                        CallByName(frmMain.planlamaobj, StringTable.CachedString576(), CallType.Let, nhistory)
                    End If
                End If
                ' The point array is replaced by a one-element array, with index 0 only. This is
                ' the starting shape the rest of the code expects after a reset.
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                RibbonSetup.MainForm.SecimGrips.Clear()
                RibbonSetup.MainForm.secilen3dObjeler.Clear()
                ' This pass drops handles whose Target is Nothing from every visible, unfrozen and
                ' unlocked layer. The dead handles are gathered into a list first and removed
                ' after the For Each has finished. Removing them from the collection during its
                ' own enumeration would break the enumerator.
                If RibbonSetup.MainForm.activePage.LayerCollection IsNot Nothing Then
                For Each sayfa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If sayfa.IsVisible And sayfa.isFrozen = False And sayfa.IsLocked = False Then
                        Dim list As New ArrayList
                        For Each insertPtr In sayfa.CollectionEntities
                            Dim t1 As GCHandle
                            t1 = GCHandle.FromIntPtr(insertPtr)
                            Dim ent1 = CType(t1.Target, Entity)
                            If ent1 Is Nothing Then list.Add(insertPtr)
                        Next
                        For i = 0 To list.Count - 1
                            Try
                                ' A failed Remove for one handle is swallowed, so the other dead
                                ' handles are still removed.
                                sayfa.CollectionEntities.Remove(list.Item(i))
                            Catch ex As Exception

                            End Try
                        Next
                        list = Nothing
                    End If
                Next
                End If

                ' While a block is being edited, every entity in it is deselected and the block's
                ' display is rebuilt. The lookup has no Contains check, so selectedBlockName must
                ' exist in BlokCollection whenever BlockEditBaslandi is True.
                If RibbonSetup.MainForm.BlockEditBaslandi Then
                    Dim blk = CType(RibbonSetup.MainForm.BlokCollection(RibbonSetup.MainForm.selectedBlockName), Block)
                    Dim t1 As GCHandle
                    For Each handle In blk.Objects
                        t1 = GCHandle.FromIntPtr(handle)
                        Dim ent1 = CType(t1.Target, Entity)
                        ent1.Selected = False
                    Next
                    RibbonSetup.MainForm.LayerGL_BlockEdit(RibbonSetup.MainForm.selectedBlockName)
                End If
                GeometryHelpers.PolylineVertexPreview = False
                FilletCommand.SelectedObjects.Clear()
                AttributeForm.AttributeMode = False
                If HatchTabForm.TaslakHatch IsNot Nothing Then
                    ' Only the draft hatch's display list is freed; the TaslakHatch object itself
                    ' is kept.
                    Gl.glDeleteLists(HatchTabForm.TaslakHatch.ID, 1)
                End If
                EntityCommands.Texts.Clear()
                RibbonSetup.MainForm.activeHatchSegment = 0
                EntityCommands.Dimensions.Clear()
                If GeometryHelpers.PropertyForm IsNot Nothing Then
                    ' A visible property form is pointed at NoSelectionClass1 rather than left
                    ' showing a deselected entity.
                    If GeometryHelpers.PropertyForm.Visible Then GeometryHelpers.PropertyForm.selectedObject = RibbonSetup.MainForm.NoSelectionClass1
                End If
                RibbonSetup.MainForm.OSNAP_GECICI = False
                ' Every step after this one enumerates or indexes the active page's layers, so a
                ' page without a LayerCollection stops the reset here.
                If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then
                    Exit Sub
                End If
                EntityCommands.Dimensions.Clear()
                EntityCommands.Blocks.Clear()
                EntityCommands.Groups.Clear()
                SelectionOps.ScratchCollection.Clear()
                ' ViewStacks becomes a one-slot array of Collection whose slot 0 is Nothing.
                EntityCommands.ViewStacks = New Collection(0) {}
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                If RibbonSetup.MainForm Is Nothing Then Exit Sub
                If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
                CanvasDrawing.HandlesByColor.Clear()
                ' Selected lines are cleared on every open page, not only on the active one.
                For Each ac In RibbonSetup.MainForm.ActivePages.Values
                    ac.SecilenCizgiler.Clear()
                Next

                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.SelectedGrips.Clear()
                SelectionOps.ScratchCollection.Clear()
                EntityCommands.EntitiesToDraw.Clear()
                RibbonSetup.MainForm.selectSimilarEntities.Clear()
                ' SecimOTracks is reset to a single slot at index 0. That slot gets a fresh Acilar
                ' list, so code that appends angles finds a list there.
                RibbonSetup.MainForm.SecimOTracks = New SecimInfoOtrack(0) {}
                RibbonSetup.MainForm.SecimOTracks(0).Acilar = New ArrayList
                CadCommandHelper.IsDirty = False
                ' This deselection pass covers visible, unfrozen layers, including locked ones,
                ' unlike the purge pass above. Entities of Type 12 stay selected unless
                ' SELECTION_MODE is 12.
                For Each sayfa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If sayfa.IsVisible And sayfa.isFrozen = False Then
                        For Each insertPtr In sayfa.CollectionEntities
                            Dim t1 As GCHandle
                            t1 = GCHandle.FromIntPtr(insertPtr)
                            Dim ent1 = CType(t1.Target, Entity)
                            If ent1 IsNot Nothing Then
                                If ent1.Selected Then
                                    If ent1.Type <> 12 Then
                                        ent1.Selected = False
                                    Else
                                        Dim pobj = CType(ent1, Solid3d)
                                        If RibbonSetup.MainForm.SELECTION_MODE = CType(12, secimTip) Then ent1.Selected = False

                                    End If
                                End If
                            End If

                        Next
                    End If
                Next

                ' Tab names are matched without regard to case. The CachedString565,
                ' CachedString440 and CachedString209 tabs are removed; the CachedString438 tab
                ' only sets tabsil. Removing the CachedString565 tab also disposes Arrayform.
                ' Removing the CachedString209 tab starts the CachedString210 command when
                ' hatcform exists.
                Dim tabsil As Boolean = False
                Gl.glDeleteLists(RibbonSetup.ErrorCodeTimeout, 1)
                For Each ab As TabPage In frmMain.Vs2010TabControl1.TabPages
                    Dim ac As String = ab.Name
                    Select Case ac
                        Case StringTable.CachedString565()
                            tabsil = True
                            frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                            ab = Nothing
                            If GeometryHelpers.Arrayform IsNot Nothing Then
                                GeometryHelpers.Arrayform.Dispose()
                                GeometryHelpers.Arrayform = Nothing
                            End If
                        Case StringTable.CachedString440()
                            tabsil = True
                            frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                            ab = Nothing
                        Case StringTable.CachedString438()
                            tabsil = True
                        Case StringTable.CachedString209()
                            tabsil = True
                            frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                            ab = Nothing
                            If GeometryHelpers.hatcform IsNot Nothing Then CadCommandHelper.StartCommand(StringTable.CachedString210())
                    End Select
                Next
                ' TabPages.Item is zero-based, so index 1 selects the second remaining tab. At
                ' least two tabs must remain.
                If tabsil = True Then
                    frmMain.Vs2010TabControl1.SelectedTab = frmMain.Vs2010TabControl1.TabPages.Item(1)
                End If
                SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                ' The control's top-left pixel and the pixel just past its bottom-right are
                ' converted to world points, and their absolute differences give the visible
                ' extent. For example, corners mapping to (10, 50) and (110, -25) give extX = 100
                ' and extY = 75.
                Dim genislik = CanvasDrawing.PickWorldPoint(0, 0, RibbonSetup.MainForm.activePage.activeViewPort)
                Dim genislik2 = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width + 1, RibbonSetup.MainForm.ActiveGlControl.Height + 1, RibbonSetup.MainForm.activePage.activeViewPort)
                Dim extX = Math.Abs(genislik2.X - genislik.X)
                Dim extY = Math.Abs(genislik2.Y - genislik.Y)
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

                RibbonSetup.MainForm.RawCoord = RibbonSetup.MainForm.newMousePt
                ' Mode 1522 keeps its DrawingMode and flags; only the background is saved before
                ' returning.
                If RibbonSetup.MainForm.DrawingMode = 1522 Then
                    RibbonSetup.MainForm.savebackgroundimage()
                    Exit Sub
                End If
                ' The final reset clears the interaction flags and DrawingMode, resets the command
                ' line prompt, updates the drawing list and repaints. savebackgroundimage runs
                ' after glControlPaint, the same order the pan branch uses.
                RibbonSetup.MainForm.ORBIT = False
                RibbonSetup.MainForm.pan = False
                RibbonSetup.MainForm.secimkaresiciziliyor = False
                RibbonSetup.MainForm.OSNAP_GECICI = False
                CadCommandHelper.IsCommandActive = False
                RibbonSetup.MainForm.DrawingMode = 0
                RibbonSetup.EmptySetting = StringTable.CachedString122()
                CadCommandHelper.SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString122())
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
            Catch ex As Exception
                ' The error is shown with a prefix and is not rethrown, so the caller continues as
                ' if the reset had finished.
                MsgBox(StringTable.GetString1152() + ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Selected entities are deleted in one of two ways. Inside block editing, they are dropped
        ''' from the edited block, with no undo record and no repaint. Otherwise, they are removed
        ''' from the active page's editable layers, together with the related entities they point
        ''' to, and every removal is recorded under one undo sequence number.
        ''' </summary>
        Public Sub DeleteSelectedEntities()
            ' The condition reduces to DrawingMode = 0 Or DrawingMode = 1523. For example, mode 5
            ' gives Not (True And True), which is False, so nothing is deleted.
            If Not (RibbonSetup.MainForm.DrawingMode <> 0 And Not RibbonSetup.MainForm.DrawingMode = 1523) Then
                Dim tabsil As Boolean = False
                Gl.glDeleteLists(RibbonSetup.ErrorCodeTimeout, 1)
                ' Unlike ResetEditorState, all four named tabs, including CachedString438, are
                ' removed here, and no helper form is disposed.
                For Each ab As TabPage In frmMain.Vs2010TabControl1.TabPages
                    Dim ac As String = ab.Name
                    If ac = StringTable.CachedString565() Then
                        frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                        tabsil = True
                    ElseIf ac = StringTable.CachedString440() Then
                        frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                        tabsil = True
                    ElseIf ac = StringTable.CachedString438() Then
                        frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                        tabsil = True
                    ElseIf ac = StringTable.CachedString209() Then
                        frmMain.Vs2010TabControl1.TabPages.Remove(ab)
                        tabsil = True
                    End If
                Next
                If tabsil = True Then
                    frmMain.Vs2010TabControl1.SelectedTab = frmMain.Vs2010TabControl1.TabPages.Item(1)
                End If

                GeometryHelpers.HatchSecimID = IntPtr.Zero

                ' The block's Objects collection is rebuilt from its unselected entities only.
                ' Each handle is keyed by its hash code as a string. Collection.Add throws if a
                ' key is added twice.
                If RibbonSetup.MainForm.BlockEditBaslandi Then
                    If RibbonSetup.MainForm.BlokCollection.Contains(RibbonSetup.MainForm.selectedBlockName) Then
                        Dim blk = CType(RibbonSetup.MainForm.BlokCollection(RibbonSetup.MainForm.selectedBlockName), Block)
                        Dim newlist = New Collection
                        For Each handle In blk.Objects
                            Dim t1 As GCHandle
                            t1 = GCHandle.FromIntPtr(handle)
                            Dim ent1 = CType(t1.Target, Entity)
                            If ent1.Selected = False Then newlist.Add(ent1.Handle, ent1.Handle.GetHashCode.ToString)
                        Next
                        blk.Objects = newlist
                        newlist = Nothing
                    End If
                Else
                    ' SiraNo is incremented once, so every UndoClass.Ekle call in this deletion
                    ' passes the same sequence number.
                    RibbonSetup.MainForm.UndoClass.SiraNo += 1
                    ' Selected solids are removed from their own layer only when SELECTION_MODE is
                    ' 12. The other listed modes match but do nothing.
                    For Each Solid As Solid3d In RibbonSetup.MainForm.secilen3dObjeler

                        Select Case RibbonSetup.MainForm.SELECTION_MODE
                            Case CType(12, secimTip)
                                Solid._Layer.CollectionEntities.Remove(Solid.Handle)
                            Case CType(120, secimTip)
                            Case CType(121, secimTip)
                            Case CType(122, secimTip)
                            Case CType(123, secimTip)
                        End Select
                    Next

                    ' For each visible, unfrozen and unlocked layer, list collects the handles to
                    ' remove. These are dead handles, selected entities other than Type 12, and
                    ' related entities found on other layers. They are removed together after
                    ' enumeration.
                    For Each sayfa In RibbonSetup.MainForm.activePage.LayerCollection.Values
                        If sayfa.IsVisible And sayfa.isFrozen = False And sayfa.IsLocked = False Then
                            Dim list As New ArrayList
                            For Each insertPtr In sayfa.CollectionEntities
                                Dim t1 As GCHandle
                                t1 = GCHandle.FromIntPtr(insertPtr)
                                Dim ent1 = CType(t1.Target, Entity)
                                If ent1 Is Nothing Then list.Add(insertPtr)
                                If ent1 IsNot Nothing AndAlso ent1.Selected Then

                                    Select Case ent1.Type
                                        Case 12


                                        Case Else
                                            list.Add(insertPtr)
                                            ' A TypeAlt 769 entity carries an id in attribute
                                            ' GetString1153. Val turns non-numeric text into 0,
                                            ' and ids of 0 or less skip the search. Every visible,
                                            ' unfrozen layer is then scanned for a TypeAlt 769
                                            ' TextObj whose Uniqid equals that id; each match is
                                            ' queued for removal and recorded for undo.
                                            If ent1.TypeAlt = 769 AndAlso ent1.Attributes IsNot Nothing Then
                                                If ent1.Attributes.ContainsKey(StringTable.GetString1153()) Then
                                                    Dim direkid = CLng(Val(ent1.Attributes(StringTable.GetString1153()).DefaultValue))
                                                    If direkid > 0 Then
                                                        ' The layer set is reached through three chained
                                                        ' late-bound property reads from ActiveDoc1, and
                                                        ' each item is cast to Layers.
                                                        For Each layr As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
                                                            If layr.IsVisible And Not layr.isFrozen Then
                                                                For Each insertPtr2 In layr.CollectionEntities
                                                                    Dim t2 As GCHandle
                                                                    t2 = GCHandle.FromIntPtr(insertPtr2)
                                                                    Dim ent_ = CType(t2.Target, Entity)
                                                                    Dim hyl_2 = ent_.Type
                                                                    Select Case hyl_2
                                                                        Case 7
                                                                            If ent_.TypeAlt = 769 Then
                                                                                Dim basliktextObj = CType(ent_, TextObj)
                                                                                If basliktextObj.Uniqid = direkid Then
                                                                                    list.Add(insertPtr2)
                                                                                    RibbonSetup.MainForm.UndoClass.Ekle(basliktextObj, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                                                                End If
                                                                            End If
                                                                    End Select
                                                                Next
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                            End If

                                            ' For these four TypeAlt values, the GetString868
                                            ' attribute gives KatId. For TypeAlt 761, the entity's
                                            ' GetString1154 value is also removed from
                                            ' VerilenDirekNoList.
                                            If (ent1.TypeAlt = 756 Or ent1.TypeAlt = 761 Or ent1.TypeAlt = 767 Or ent1.TypeAlt = 768) AndAlso ent1.Attributes IsNot Nothing Then
                                                If ent1.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                    Dim KatId As Long = ent1.Attributes(StringTable.GetString868()).DefaultValue
                                                    If ent1.TypeAlt = 761 Then
                                                        Dim insertblk = CType(ent1, BlockInsert)
                                                        If insertblk.Attributes.ContainsKey(StringTable.GetString1154()) Then
                                                            Dim direkNostr = insertblk.Attributes(StringTable.GetString1154()).DefaultValue
                                                            RibbonSetup.MainForm.VerilenDirekNoList.Remove(direkNostr)
                                                        End If
                                                    End If
                                                    ' A companion layer name is built from the entity's
                                                    ' layer name. If the name contains the GetString1063
                                                    ' token, that token is removed and GetString1155 is
                                                    ' appended. String.Contains and Replace are ordinal,
                                                    ' so Option Compare Text does not apply to them.
                                                    Dim KatAdistr As String = ent1._Layer.Name

                                                    If KatAdistr.Contains(StringTable.GetString1063()) Then KatAdistr = ent1._Layer.Name.Replace(StringTable.GetString1063(), StringTable.CachedString122()) + StringTable.GetString1155()
                                                    If KatAdistr.Contains(StringTable.GetString1102()) And Not KatAdistr.Contains(StringTable.GetString1155()) Then KatAdistr = ent1._Layer.Name.Replace(StringTable.GetString1102(), StringTable.CachedString122()) + StringTable.GetString1155()
                                                    ' The getter is called with the derived name as its
                                                    ' argument, and its result is used as a Boolean. The
                                                    ' layer is fetched through GetString1109 only when
                                                    ' that result is True.
                                                    If CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1156(), CallType.Get, KatAdistr) Then
                                                        Dim KatLayr = CType(CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1109(), CallType.Get, KatAdistr), Layers)
                                                        ' In the companion layer, every block insert (Type
                                                        ' 9) or polyline (Type 3) whose GetString868 id
                                                        ' equals KatId gets attribute GetString1157 set to
                                                        ' GetString1079. The attribute is added when missing
                                                        ' and overwritten when present.
                                                        For Each insertPtr2 In KatLayr.CollectionEntities
                                                            t1 = GCHandle.FromIntPtr(insertPtr2)
                                                            Dim ent_ = CType(t1.Target, Entity)
                                                            If ent_.Attributes IsNot Nothing Then
                                                                If ent_.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                                    Dim prntID = CLng(Val(ent_.Attributes(StringTable.GetString868()).DefaultValue))
                                                                    If KatId = prntID Then
                                                                        Select Case ent_.Type
                                                                            Case 9
                                                                                Dim blk_ = CType(ent_, BlockInsert)
                                                                                If Not ent_.Attributes.ContainsKey(StringTable.GetString1157()) Then

                                                                                    Dim atr As New AttributeStructureShort With {
                                                                                    .Name = StringTable.GetString1157(),
                                                                                    .DefaultValue = StringTable.GetString1079()
                                                                                }
                                                                                    blk_.AddAttribute(atr)
                                                                                Else
                                                                                    Dim atr = ent_.Attributes(StringTable.GetString1157())
                                                                                    atr.Name = StringTable.GetString1157()
                                                                                    atr.DefaultValue = StringTable.GetString1079()
                                                                                    ' The changed attribute is stored back under the
                                                                                    ' same key, so the update holds even when the
                                                                                    ' indexer returns a copy.
                                                                                    ent_.Attributes(StringTable.GetString1157()) = atr
                                                                                End If
                                                                            Case 3
                                                                                Dim plobj_ = CType(ent_, PolyLineObj)
                                                                                If Not ent_.Attributes.ContainsKey(StringTable.GetString1157()) Then

                                                                                    Dim atr As New AttributeStructureShort With {
                                                                                    .Name = StringTable.GetString1157(),
                                                                                    .DefaultValue = StringTable.GetString1079()
                                                                                }
                                                                                    plobj_.AddAttribute(atr)
                                                                                Else
                                                                                    Dim atr = ent_.Attributes(StringTable.GetString1157())
                                                                                    atr.Name = StringTable.GetString1157()
                                                                                    atr.DefaultValue = StringTable.GetString1079()
                                                                                    ent_.Attributes(StringTable.GetString1157()) = atr
                                                                                End If
                                                                        End Select
                                                                    End If
                                                                End If
                                                            End If
                                                        Next
                                                    End If

                                                    ' Every visible, unfrozen layer is scanned for
                                                    ' TypeAlt 769 entities tied to KatId. For a TextObj
                                                    ' the link is its Uniqid; for a block insert it is
                                                    ' its GetString868 attribute. Each match is queued
                                                    ' for removal and recorded for undo. CInt here,
                                                    ' unlike Val elsewhere, throws on a non-numeric
                                                    ' attribute value.
                                                    For Each layr As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
                                                        If layr.IsVisible And Not layr.isFrozen Then
                                                            For Each insertPtr3 In layr.CollectionEntities

                                                                Dim t2 As GCHandle
                                                                t2 = GCHandle.FromIntPtr(insertPtr3)

                                                                Dim ent3 = CType(t2.Target, Entity)
                                                                Dim hyl = ent3.Type
                                                                Select Case hyl
                                                                    Case 7
                                                                        If ent3.TypeAlt = 769 Then
                                                                            Dim entY = CType(ent3, TextObj)
                                                                            Dim txt = entY.textStr
                                                                            If entY.Uniqid = KatId Then
                                                                                list.Add(insertPtr3)
                                                                                RibbonSetup.MainForm.UndoClass.Ekle(entY, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                                                            End If
                                                                        End If
                                                                    Case 9
                                                                        If ent3.TypeAlt = 769 Then
                                                                            Dim entY = CType(ent3, BlockInsert)
                                                                            If entY.Attributes.ContainsKey(StringTable.GetString868()) AndAlso CInt(entY.Attributes(StringTable.GetString868()).DefaultValue) = KatId Then
                                                                                list.Add(insertPtr3)
                                                                                RibbonSetup.MainForm.UndoClass.Ekle(entY, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                                                            End If
                                                                        End If
                                                                End Select
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            End If
                                            ' When a deleted block insert has a positive parent
                                            ' id, each TypeAlt 761 insert sharing that id has its
                                            ' GetString1055 flags updated. The bit that matches
                                            ' the deleted insert's block name is cleared.
                                            If ent1.Type = 9 Then
                                                If ent1.Attributes IsNot Nothing AndAlso ent1.Attributes.ContainsKey(StringTable.GetString868()) Then
                                                    Dim prntid = CLng(Val(ent1.Attributes(StringTable.GetString868()).DefaultValue))

                                                    If prntid > 0 Then
                                                        Dim instblk = CType(ent1, BlockInsert)
                                                        For Each layr As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
                                                            If layr.IsVisible And Not layr.isFrozen Then
                                                                For Each insertPtr2 In layr.CollectionEntities
                                                                    Dim t2 As GCHandle
                                                                    t2 = GCHandle.FromIntPtr(insertPtr2)
                                                                    Dim ent_ = CType(t2.Target, Entity)
                                                                    Select Case ent_.Type
                                                                        Case 9
                                                                            If ent_.TypeAlt = 761 Then
                                                                                Dim entY = CType(ent_, BlockInsert)
                                                                                If entY.Attributes.ContainsKey(StringTable.GetString868()) AndAlso CInt(entY.Attributes(StringTable.GetString868()).DefaultValue) = prntid AndAlso entY.Attributes.ContainsKey(StringTable.GetString1055()) Then
                                                                                    Dim prntAtr = entY.Attributes(StringTable.GetString1055())
                                                                                    Dim direkoz = CType(prntAtr.DefaultValue, DirekOzellikFlag)
                                                                                    ' Each bit is subtracted only after HasFlag confirms
                                                                                    ' it is set, so the subtraction just clears that
                                                                                    ' bit. For example, flags 96 (32 + 64) with a name
                                                                                    ' matching the GetString1056 case become 64.
                                                                                    If direkoz.HasFlag(CType(32, DirekOzellikFlag)) And instblk.BlockName = StringTable.GetString1056() Then direkoz -= CType(32, DirekOzellikFlag)
                                                                                    If direkoz.HasFlag(CType(64, DirekOzellikFlag)) And instblk.BlockName = StringTable.GetString1057() Then direkoz -= CType(64, DirekOzellikFlag)
                                                                                    If direkoz.HasFlag(CType(128, DirekOzellikFlag)) And instblk.BlockName = StringTable.GetString1104() Then direkoz -= CType(128, DirekOzellikFlag)
                                                                                    If direkoz.HasFlag(CType(16, DirekOzellikFlag)) And instblk.BlockName.Contains(StringTable.CachedString342()) Then direkoz -= CType(16, DirekOzellikFlag)

                                                                                    ' The flags are written into the attribute and the
                                                                                    ' attribute is stored back under the GetString1055
                                                                                    ' key.
                                                                                    prntAtr.DefaultValue = direkoz
                                                                                    entY.Attributes(StringTable.GetString1055()) = prntAtr
                                                                                End If
                                                                            End If
                                                                    End Select

                                                                Next
                                                            End If
                                                        Next

                                                    End If
                                                End If
                                            End If
                                            ' The deleted entity is also dropped from the page's
                                            ' PowerLines and PowerBuses lists, so neither keeps a
                                            ' reference to it.
                                            If RibbonSetup.MainForm.activePage.PowerLines.Contains(ent1) Then
                                                RibbonSetup.MainForm.activePage.PowerLines.Remove(ent1)
                                            End If
                                            If RibbonSetup.MainForm.activePage.PowerBuses.Contains(ent1) Then
                                                RibbonSetup.MainForm.activePage.PowerBuses.Remove(ent1)
                                            End If
                                            If ent1.Type = 3 Then
                                                Dim poly = CType(ent1, PolyLineObj)
                                                ' For an IntPtr, <> Nothing compares against
                                                ' IntPtr.Zero. A polyline with a reference handle
                                                ' switches off clipregionvar on the block insert
                                                ' that the handle points to.
                                                If poly.spatial_filter_ref_handle <> Nothing Then
                                                    t1 = GCHandle.FromIntPtr(poly.spatial_filter_ref_handle)
                                                    Dim insblock = CType(t1.Target, BlockInsert)
                                                    insblock.clipregionvar = False
                                                End If
                                            End If
                                            ' The entity itself is recorded as deleted under the
                                            ' shared SiraNo, after any related entities recorded
                                            ' above.
                                            RibbonSetup.MainForm.UndoClass.Ekle(ent1, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                    End Select
                                End If
                            Next
                            ' Each queued handle is removed from the layer being scanned and then
                            ' from the entity's own _Layer. The second removal is what takes out
                            ' related entities that were found on other layers. A failure for one
                            ' handle is swallowed, so the rest are still processed.
                            For i = 0 To list.Count - 1
                                Try
                                    sayfa.CollectionEntities.Remove(list.Item(i))
                                    Dim pointptr = list.Item(i)
                                    Dim t1 As GCHandle
                                    t1 = GCHandle.FromIntPtr(pointptr)
                                    Dim ent1 = CType(t1.Target, Entity)
                                    If ent1 IsNot Nothing Then
                                        ent1._Layer.CollectionEntities.Remove(list.Item(i))
                                        ' After removal, Type 48 needs no follow-up. A TypeAlt 761
                                        ' block insert clears the whole VerilenDirekNoList. A
                                        ' TypeAlt 756 polyline re-links the inserts at its two
                                        ' ends.
                                        Select Case ent1.Type
                                            Case 48
                                            Case 9
                                                If ent1.TypeAlt <> 761 Then Exit Select
                                                RibbonSetup.MainForm.VerilenDirekNoList.Clear()
                                            Case 3
                                                ' The end-insert sync runs only when fewer than four
                                                ' handles were queued for this layer; for example, a
                                                ' list of 3 proceeds and a list of 4 does not.
                                                If list.Count < 4 Then
                                                    If ent1.TypeAlt = 756 Then
                                                        Dim poly = CType(ent1, PolyLineObj)
                                                        ' p2 is the polyline's last vertex and p3 its first.
                                                        ' Both are converted to PointF for the
                                                        ' BOundingBox.Contains tests.
                                                        Dim p2 = poly.Points(poly.Points.Count - 1).Location
                                                        Dim p2_ As New System.Drawing.PointF(CSng(p2.X), CSng(p2.Y))
                                                        Dim p3 = poly.Points(0).Location
                                                        Dim p3_ As New System.Drawing.PointF(CSng(p3.X), CSng(p3.Y))
                                                        Dim KatMdl As BlockInsert = Nothing
                                                        ' The layers from the GetString1072 getter are
                                                        ' searched for a TypeAlt 761 insert near p2. A match
                                                        ' needs a bounding box that contains the point and
                                                        ' an origin, with Z set to 0, closer to the point
                                                        ' than half the box width. For example, width 4 and
                                                        ' distance 1.5 match, since 1.5 < 2. The first match
                                                        ' ends both loops.
                                                        For Each layr As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
                                                            If layr.IsVisible And Not layr.isFrozen Then
                                                                For Each insertPtr In layr.CollectionEntities
                                                                    Dim t1_ As GCHandle
                                                                    t1_ = GCHandle.FromIntPtr(insertPtr)
                                                                    Dim ent3 = CType(t1_.Target, Entity)
                                                                    If ent3.Type = 9 Then
                                                                        If ent3.TypeAlt = 761 Then
                                                                            Dim entY = CType(ent3, BlockInsert)
                                                                            Dim entYVector = entY.Origin
                                                                            entYVector.Z = 0
                                                                            If entY.BOundingBox.Contains(p2_) Then
                                                                                Dim fark = entYVector - p2
                                                                                If fark.Lenght < entY.BOundingBox.Width / 2 Then
                                                                                    KatMdl = entY
                                                                                    Exit For
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                Next
                                                            End If
                                                            If KatMdl IsNot Nothing Then
                                                                Exit For
                                                            End If
                                                        Next
                                                        ' The same search is made around the first vertex
                                                        ' p3. When nothing is found, KatMdlPrvOne stays
                                                        ' Nothing.
                                                        Dim KatMdlPrvOne As BlockInsert = Nothing
                                                        For Each layr As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
                                                            If layr.IsVisible And Not layr.isFrozen Then
                                                                For Each insertPtr In layr.CollectionEntities
                                                                    Dim t1_ As GCHandle
                                                                    t1_ = GCHandle.FromIntPtr(insertPtr)
                                                                    Dim ent3 = CType(t1_.Target, Entity)
                                                                    If ent3.Type = 9 Then
                                                                        If ent3.TypeAlt = 761 Then
                                                                            Dim entY = CType(ent3, BlockInsert)
                                                                            Dim entYVector = entY.Origin
                                                                            entYVector.Z = 0
                                                                            If entY.BOundingBox.Contains(p3_) Then
                                                                                Dim fark = entYVector - p3
                                                                                If fark.Lenght < entY.BOundingBox.Width / 2 Then
                                                                                    KatMdlPrvOne = entY
                                                                                    Exit For
                                                                                End If
                                                                            End If
                                                                        End If
                                                                    End If

                                                                Next
                                                            End If
                                                            If KatMdlPrvOne IsNot Nothing Then
                                                                Exit For
                                                            End If
                                                        Next
                                                        ' Attributes are synced only when an insert was
                                                        ' found at the last vertex; the start-side insert
                                                        ' may be passed as Nothing.
                                                        If KatMdl IsNot Nothing Then
                                                            DrawingCommands.SyncBlockAttributes(KatMdl, KatMdlPrvOne)
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    End If

                                Catch ex As Exception
                                End Try

                            Next
                            list = Nothing
                        End If
                    Next


                    ' When the optional ENHObj exists and a profile object is selected, a method
                    ' on that profile object is called late-bound.
                    If frmMain.ENHObj IsNot Nothing Then
                        If RibbonSetup.MainForm.SecilenENHProfilObj IsNot Nothing Then
                            CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString822(), CallType.Method)
                        End If
                    End If

                    ' Selection state is cleared and the view is refreshed. This happens only on
                    ' the layer-deletion path, not after a block-edit deletion.
                    RibbonSetup.MainForm.SecimGrips.Clear()
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()

                    RibbonSetup.MainForm.selectSimilarEntities.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
            End If
        End Sub

    End Module
End Namespace
