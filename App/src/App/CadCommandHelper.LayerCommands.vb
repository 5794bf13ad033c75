' Runs the layer commands by name from one Select Case, and returns 1 when the name matched and 0
' when it did not. Most branches work on the layers of the current selection, which is read from
' the active page's SecilenCizgiler list of GCHandle pointers and from selectSimilarEntities. When
' those sets yield nothing, the branch instead records the command, sets a DrawingMode value and
' writes a command-line prompt. Branches that change layers or entities directly finish with
' CizimListUpdate(0), glControlPaint and savebackgroundimage, in that order. Option Compare Text
' makes the Case matches and the TextCommandMode comparison ignore letter case.
Option Compare Text

Imports System.Runtime.InteropServices
Imports ObjLib
Imports App.Resources

Namespace App
Partial Module CadCommandHelper

    ''' <summary>
    ''' Any matched name gives 1, even when nothing changes, such as an empty selection or a
    ''' declined delete. Only an unknown name gives 0.
    ''' </summary>
    Private Function RunCommand(ByVal command As String) As Integer
        Dim result As Integer
        Select Case command
            ' Layer-off has two paths: if a selected entity has a nonzero group number, that
            ' group's entities are hidden; otherwise whole layers are hidden.
            Case StringTable.LayerOffCommand
                Dim groupNumber As Long = 0
                ' The first selected entity with a nonzero GroupNo decides the group, and Exit For
                ' stops the scan. With selected groups 0, 3 and 5, groupNumber becomes 3 and group
                ' 5 is left alone.
                For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                    ' Each list entry is an IntPtr made from a GCHandle; FromIntPtr rebuilds the
                    ' handle and Target gives back the Entity object.
                    Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                    Dim item As Entity = DirectCast(handle.Target, Entity)
                    If item.Selected AndAlso item.GroupNo <> 0 Then
                        groupNumber = CLng(item.GroupNo)
                        Exit For
                    End If
                Next
                If groupNumber <> 0 Then
                    For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                        Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                        Dim item As Entity = DirectCast(handle.Target, Entity)
                        ' Only selected entities in the selection list are marked; group members
                        ' outside that list keep their state.
                        If item.Selected AndAlso item.GroupNo = groupNumber Then
                            ' A negative value marks the entity; the show-all branch further down
                            ' resets negative values to 1 on visible, unfrozen, unlocked layers.
                            item.cizilebilir = -1000
                        End If
                    Next
                    ' This path empties only the selection list before the refresh, whereas the
                    ' layer path below also clears grips and the similar set.
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
                ' groupNumber does not change after the check above, so exactly one of the two If
                ' blocks runs.
                If groupNumber = 0 Then
                    ' Layers come from selected entities and from selectSimilarEntities;
                    ' List.Contains keeps each layer in the list once.
                    Dim layerList As New List(Of Layers)
                    For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                        Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                        Dim item As Entity = DirectCast(handle.Target, Entity)
                        If item.Selected AndAlso Not layerList.Contains(item._Layer) Then layerList.Add(item._Layer)
                    Next
                    ' Entries in the similar set are added without checking their Selected flag.
                    For Each similar As Entity In RibbonSetup.MainForm.selectSimilarEntities
                        If Not layerList.Contains(similar._Layer) Then layerList.Add(similar._Layer)
                    Next
                    If layerList.Count > 0 Then
                        For Each layer As Layers In layerList
                            layer.IsVisible = False
                        Next
                        layerList.Clear()
                        ' secimiptal runs before the lists are emptied, so it still sees the old
                        ' selection state.
                        RibbonSetup.MainForm.secimiptal()
                        RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                        EntityCommands.EntitiesToDraw.Clear()
                        RibbonSetup.MainForm.SelectedGrips.Clear()
                        RibbonSetup.MainForm.SecimGrips.Clear()
                        RibbonSetup.MainForm.selectSimilarEntities.Clear()
                        ' Refreshes in a fixed order: rebuild the draw list, repaint the control,
                        ' then save the background image.
                        RibbonSetup.MainForm.CizimListUpdate(0)
                        RibbonSetup.MainForm.glControlPaint()
                        RibbonSetup.MainForm.savebackgroundimage()
                    Else
                        ' An empty layer set switches to interactive mode. The command is
                        ' recorded, DrawingMode is set, a prompt is built from string-table parts,
                        ' CommandCounter is reset and CadPolylinePoints is replaced by a
                        ' one-element array, since an upper bound of 0 gives one slot.
                        RibbonSetup.MainForm.LastCommandEkle(command)
                        RibbonSetup.MainForm.DrawingMode = 1524
                        SetCommandLineText(StringTable.Bt, Keys.None, StringTable.Cz & GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                        RibbonSetup.EmptySetting = StringTable.Br
                        CommandCounter = 0
                        RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                    layerList = Nothing
                End If
                result = 1
            Case StringTable.LayerLockCommand
                ' Lock uses the same collect-then-apply pattern as the layer path of layer-off,
                ' but sets IsLocked and has no group handling.
                Dim layerList As New List(Of Layers)
                For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                    Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                    Dim item As Entity = DirectCast(handle.Target, Entity)
                    If item.Selected AndAlso Not layerList.Contains(item._Layer) Then layerList.Add(item._Layer)
                Next
                For Each similar As Entity In RibbonSetup.MainForm.selectSimilarEntities
                    If Not layerList.Contains(similar._Layer) Then layerList.Add(similar._Layer)
                Next
                If layerList.Count > 0 Then
                    For Each layer As Layers In layerList
                        layer.IsLocked = True
                    Next
                    layerList.Clear()
                    RibbonSetup.MainForm.secimiptal()
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                    EntityCommands.EntitiesToDraw.Clear()
                    RibbonSetup.MainForm.SelectedGrips.Clear()
                    RibbonSetup.MainForm.SecimGrips.Clear()
                    RibbonSetup.MainForm.selectSimilarEntities.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                Else
                    RibbonSetup.MainForm.LastCommandEkle(command)
                    ' Same prompt setup as layer-off with its own DrawingMode value and prompt
                    ' prefix.
                    RibbonSetup.MainForm.DrawingMode = 1525
                    SetCommandLineText(StringTable.Bt, Keys.None, StringTable.cB & GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                    RibbonSetup.EmptySetting = StringTable.Br
                    CommandCounter = 0
                    RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                End If
                layerList = Nothing
                result = 1
            Case StringTable.LayerUnlockCommand
                ' Unlock never reads the selection: it cancels it through secimiptal and always
                ' enters its prompt mode.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.DrawingMode = 1526
                SetCommandLineText(StringTable.Bt, Keys.None, StringTable.cC & GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                RibbonSetup.EmptySetting = StringTable.Br
                CommandCounter = 0
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                result = 1
            Case StringTable.LayerIsolateCommand
                ' Isolate also always prompts, and its prompt has no string-table suffix.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                RibbonSetup.MainForm.DrawingMode = 1527
                SetCommandLineText(StringTable.Bt, Keys.None, StringTable.cD)
                ' HighlightCommands reads the command line text that SetCommandLineText has just
                ' written, so the two calls must stay in this order.
                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                RibbonSetup.EmptySetting = StringTable.Br
                CommandCounter = 0
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                result = 1
            Case StringTable.LayerFreezeCommand
                ' Freeze collects layers the same way and sets isFrozen on each before the full
                ' clear and refresh.
                Dim layerList As New List(Of Layers)
                For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                    Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                    Dim item As Entity = DirectCast(handle.Target, Entity)
                    If item.Selected AndAlso Not layerList.Contains(item._Layer) Then layerList.Add(item._Layer)
                Next
                For Each similar As Entity In RibbonSetup.MainForm.selectSimilarEntities
                    If Not layerList.Contains(similar._Layer) Then layerList.Add(similar._Layer)
                Next
                If layerList.Count > 0 Then
                    For Each layer As Layers In layerList
                        layer.isFrozen = True
                    Next
                    layerList.Clear()
                    RibbonSetup.MainForm.secimiptal()
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                    EntityCommands.EntitiesToDraw.Clear()
                    RibbonSetup.MainForm.SelectedGrips.Clear()
                    RibbonSetup.MainForm.SecimGrips.Clear()
                    RibbonSetup.MainForm.selectSimilarEntities.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                Else
                    RibbonSetup.MainForm.LastCommandEkle(command)
                    RibbonSetup.MainForm.DrawingMode = 1528
                    SetCommandLineText(StringTable.Bt, Keys.None, StringTable.cE & GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                    RibbonSetup.EmptySetting = StringTable.Br
                    CommandCounter = 0
                    RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                End If
                layerList = Nothing
                result = 1
            Case StringTable.LayerUnisolateCommand
                ' Only layers whose names are in GizlenenLayerler are restored. The
                ' TextCommandMode check decides whether they become visible again or unlocked,
                ' never both. The name list itself and the selection stay as they are.
                RibbonSetup.MainForm.LastCommandEkle(command)
                For Each layer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If My.Forms.MainWindow.GizlenenLayerler.Contains(layer.Name) Then
                        If CommandProcessor.TextCommandMode = StringTable.cF Then
                            layer.IsVisible = True
                        Else
                            layer.IsLocked = False
                        End If
                    End If
                Next
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                result = 1
            Case StringTable.LayerCurrentCommand
                ' Layer-current prompts with no prefix before the shared string and does not
                ' repaint before prompting.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                RibbonSetup.MainForm.DrawingMode = 1529
                SetCommandLineText(StringTable.Bt, Keys.None, GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                RibbonSetup.EmptySetting = StringTable.Br
                CommandCounter = 0
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                result = 1
            Case StringTable.LayerMoveCommand
                ' Layer-move cancels the selection, repaints and then prompts with its own prefix
                ' and DrawingMode value.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.DrawingMode = 1530
                SetCommandLineText(StringTable.Bt, Keys.None, StringTable.cg & GeometryHelpers.GetStr(StringTable.cA) & StringTable.Bu)
                RibbonSetup.EmptySetting = StringTable.Br
                CommandCounter = 0
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                result = 1
            Case StringTable.cH
                ' Shows everything: first every layer is made visible, then entities marked
                ' negative by group-off are reset to 1.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                For Each layer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    layer.IsVisible = True
                Next
                ' All layers are visible by now, so in practice the test only skips frozen or
                ' locked layers; entities on those keep their negative value.
                For Each layer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    If layer.IsVisible And layer.isFrozen = False And layer.IsLocked = False Then
                        For Each handlePtr As IntPtr In layer.CollectionEntities
                            Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                            Dim item As Entity = DirectCast(handle.Target, Entity)
                            If item.cizilebilir < 0 Then item.cizilebilir = 1
                        Next
                    End If
                Next
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                result = 1
            Case StringTable.LayerThawAllCommand
                ' Thaw-all clears isFrozen on every layer and leaves visibility and locks
                ' unchanged.
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.secimiptal()
                For Each layer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                    layer.isFrozen = False
                Next
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                result = 1
            Case StringTable.LayerDeleteCommand
                ' The command is recorded before the question, so it is logged even when the user
                ' answers No; DefaultButton2 makes No the default button.
                RibbonSetup.MainForm.LastCommandEkle(command)
                If MsgBox(GeometryHelpers.GetStr(StringTable.ci), MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, GeometryHelpers.GetStr(StringTable.cJ)) = MsgBoxResult.Yes Then
                    ' A VB Collection keyed by layer name holds each layer once; locked layers and
                    ' layers with no entities are skipped. Collection keys compare without regard
                    ' to letter case.
                    Dim layersToClear As New Collection
                    For Each handlePtr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                        Dim handle As GCHandle = GCHandle.FromIntPtr(handlePtr)
                        Dim item As Entity = DirectCast(handle.Target, Entity)
                        If item.Selected And item._Layer.IsLocked = False AndAlso item._Layer.CollectionEntities.Count > 0 AndAlso Not layersToClear.Contains(item._Layer.Name) Then layersToClear.Add(item._Layer, item._Layer.Name)
                    Next
                    ' Each collected layer is passed once to LayerDrawing.ClearLayerEntities.
                    For Each layer As Layers In layersToClear
                        LayerDrawing.ClearLayerEntities(layer)
                    Next
                    layersToClear = Nothing
                    ' Of all the branches, only this one clears HitHandles; the grip lists and the
                    ' selection list are emptied as well, before the refresh.
                    EntityCommands.HitHandles.Clear()
                    EntityCommands.EntitiesToDraw.Clear()
                    RibbonSetup.MainForm.SelectedGrips.Clear()
                    RibbonSetup.MainForm.SecimGrips.Clear()
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
                ' Declining the confirmation still returns 1 because the name was matched.
                result = 1
            Case Else
                ' Unmatched names return 0 without touching any state.
                result = 0
        End Select
        Return result
    End Function
End Module
End Namespace
