Option Compare Text

Imports System.Runtime.InteropServices
Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports App.Resources

Namespace App
Partial Module CadCommandHelper

    ''' <summary>
    ''' Starts the editing commands in the mode and state that DispatchDrawingCommand,
    ''' ProcessDrawingMode, RouteEntityCommand and Menuentergirisi finish them from, and returns 1
    ''' for them (and for the measure, zoom, hatch edit and dialog words whose routines exist). Case Else returns 0, so
    ''' StartCommand goes on to ExecuteCommand.
    ''' Commands that act on a selection take the selected objects at once (StateAwaitSelection,
    ''' passed on through HandleCommand); with nothing selected they ask for objects first
    ''' (StateAwaitValue), and Enter (Menuentergirisi) turns that into StateAwaitSelection.
    ''' </summary>
    Private Function ProcessCommand(ByVal w As String) As Integer
        Dim secili As Integer = CountSelectedEntities()
        Select Case w
            Case StringTable.CachedString417()
                BeginSelectionEdit(w, 1500, secili)
            Case StringTable.CachedString416()
                ' A typed angle left from an earlier rotation would be applied at the first pick.
                LastAngle = 0 : BeginSelectionEdit(w, 1501, secili)
            Case StringTable.CachedString415()
                BeginSelectionEdit(w, 1502, secili)
            Case StringTable.CachedString418()
                BeginSelectionEdit(w, 1503, secili)
            Case StringTable.CachedString419()
                ' Stretch moves the grips a crossing window selects (SelectInRectangle), whose list
                ' starts with one unnumbered entry, so the grips of earlier selections go first.
                RibbonSetup.MainForm.SecimGrips.Clear() : RibbonSetup.MainForm.SelectedGrips.Clear() : RibbonSetup.MainForm.SelectedGlListNo.Clear()
                BeginSelectionEdit(w, 1504, 0)
            Case StringTable.CachedString420()
                LastRadius = 0 : BeginSelectionEdit(w, 1505, secili)
            Case StringTable.CachedString421()
                ' Clicks in mode 1506 do not select, so the array tab opens at once for the
                ' current selection.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 1506 : CommandCounter = secili
                RibbonSetup.EmptySetting = StringTable.StateAwaitSelection() : HandleCommand(StringTable.CachedString122())
            Case StringTable.CachedString422()
                ' The next HandleCommand asks for the distance; then an object is picked and a
                ' point on the side to offset to.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 1507 : OffsetTool.CurrentEntity = Nothing
                RibbonSetup.EmptySetting = StringTable.StateAwaitSelection() : HandleCommand(StringTable.CachedString122())
            Case StringTable.CachedString429()
                BeginSelectionEdit(w, 1508, secili)
            Case StringTable.CachedString437()
                BeginPairEdit(w, 1509, StringTable.CachedString438())
            Case StringTable.CachedString439()
                BeginPairEdit(w, 1510, StringTable.CachedString440())
            Case StringTable.CachedString432()
                BeginSelectionEdit(w, 1512, secili)
            Case StringTable.CachedString442()
                BeginSelectionEdit(w, 1515, secili)
                ' The exploded objects' grips go with them, as JOIN's do.
                If secili > 0 Then RibbonSetup.MainForm.SecimGrips.Clear() : RibbonSetup.MainForm.SelectedGrips.Clear() : RibbonSetup.MainForm.glControlPaint() : RibbonSetup.MainForm.savebackgroundimage()
            Case StringTable.CachedString444()
                ' The first pick is the source (CachedString408), every later one a destination.
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 1520 : EntityAttributeSync.ReferenceEntity = Nothing
                RibbonSetup.EmptySetting = StringTable.CachedString408()
                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString445()) & StringTable.PromptTerminator())
            Case StringTable.CachedString441()
                RibbonSetup.MainForm.LastCommandEkle(w) : RibbonSetup.MainForm.DrawingMode = 1523 : CommandCounter = secili
                If secili > 0 Then
                    ' DeleteSelectedEntities runs only in mode 0 or 1523, and Menuentergirisi ends
                    ' mode 1523 the same way.
                    CommandCleanup.DeleteSelectedEntities() : RibbonSetup.MainForm.SecimKaresiCizilebilir = False : RibbonSetup.MainForm.DrawingMode = 0
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString122())
                Else
                    RibbonSetup.EmptySetting = StringTable.StateAwaitValue()
                    SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                End If
            Case StringTable.CachedString443()
                ' Join has no mode: it joins the selected pieces that meet end to end into one
                ' polyline. With nothing selected nothing changes.
                RibbonSetup.MainForm.LastCommandEkle(w)
                If secili > 0 Then
                    ' The joiner records its erasures under the current number without raising it.
                    RibbonSetup.MainForm.UndoClass.SiraNo += 1
                    PolylineJoiner.JoinSelectedEntities()
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear() : RibbonSetup.MainForm.SecimGrips.Clear() : RibbonSetup.MainForm.SelectedGrips.Clear()
                    RibbonSetup.MainForm.CizimListUpdate(0) : RibbonSetup.MainForm.glControlPaint() : RibbonSetup.MainForm.savebackgroundimage()
                End If
                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString122())
            Case StringTable.CachedString372()
                ' As the measure menu item: the picks that follow measure (mode 2091).
                RibbonSetup.MainForm.DrawingMode = 2091 : RibbonSetup.MainForm.DrawingMode_alt = 1 : RibbonSetup.MainForm.LastCommandEkle(w)
                RibbonSetup.EmptySetting = StringTable.CachedString375()
                SetCommandLineText(StringTable.AppNameText(), Keys.None, GetStr(StringTable.EnterTextPrompt()) + StringTable.CommandPromptSuffix())
            Case StringTable.CachedString366()
                ZoomHelper.ZoomToLayer(StringTable.GetAllLayersKey())
                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString122())
            Case StringTable.CachedString395()
                ' The hatch tab, filled from the hatch that the click put in HatchSecimID, edits that hatch;
                ' with none picked it opens unfilled.
                RibbonSetup.MainForm.LastCommandEkle(w)
                Dim tabs As TabControl = My.Forms.MainWindow.Vs2010TabControl1
                If Not tabs.TabPages.ContainsKey(StringTable.GetString209()) Then ObjLib.GeometryHelpers.HatchTabPageAdd(tabs)
                tabs.SelectedTab = tabs.TabPages(StringTable.GetString209())
                If ObjLib.GeometryHelpers.HatchSecimID <> IntPtr.Zero Then ObjLib.GeometryHelpers.HatchSecimisle()
                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString122())
            Case StringTable.CachedString401()
                My.Forms.MainWindow.ltypedialog()
            Case StringTable.DirectCommandTag()
                ObjLib.GeometryHelpers.UnitForm = New ObjLib.UnitForm() : ObjLib.GeometryHelpers.UnitForm.ShowDialog()
            Case StringTable.SettingsCommandText()
                ObjLib.GeometryHelpers.ShowGeneralSettingForm()
            Case StringTable.RecentCommandText()
                DrawingCommands2.OpenDrawingWithCheck()
            Case Else
                Return 0
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Modes whose finishing code reads the selection. With objects selected the command starts
    ''' at StateAwaitSelection (CommandCounter holds their number, which trim checks); otherwise it
    ''' asks for objects. Rotate asks in StateAwaitSelection, because Menuentergirisi sends mode
    ''' 1501 straight to HandleCommand; the others ask in StateAwaitValue, which Menuentergirisi
    ''' (PendingEditCommand) turns into StateAwaitSelection (ClearedEditCommand).
    ''' </summary>
    Private Sub BeginSelectionEdit(ByVal w As String, ByVal mode As Integer, ByVal secili As Integer)
        RibbonSetup.MainForm.LastCommandEkle(w)
        RibbonSetup.MainForm.DrawingMode = mode
        CommandCounter = secili
        If secili > 0 Then
            RibbonSetup.EmptySetting = StringTable.StateAwaitSelection()
            HandleCommand(StringTable.CachedString122())
        Else
            If mode = 1501 Then RibbonSetup.EmptySetting = StringTable.StateAwaitSelection() Else RibbonSetup.EmptySetting = StringTable.StateAwaitValue()
            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
        End If
    End Sub

    ''' <summary>
    ''' Fillet and chamfer: their option tab is opened once and brought forward, and the two picks
    ''' collect in FilletCommand.SelectedObjects from CachedString408 on.
    ''' </summary>
    Private Sub BeginPairEdit(ByVal w As String, ByVal mode As Integer, ByVal tabName As String)
        RibbonSetup.MainForm.LastCommandEkle(w)
        FilletCommand.SelectedObjects.Clear()
        Dim tabs As TabControl = My.Forms.MainWindow.Vs2010TabControl1
        Dim tabVar As Boolean = False
        For Each t As TabPage In tabs.TabPages
            If t.Name = tabName Then tabVar = True : Exit For
        Next
        If Not tabVar Then
            If mode = 1509 Then FilletCommand.AddFilletTabPage(tabs) Else ChamferCommands.AddChamferTab(tabs)
        End If
        For Each t As TabPage In tabs.TabPages
            If t.Name = tabName Then tabs.SelectedTab = t : Exit For
        Next
        RibbonSetup.MainForm.DrawingMode = mode
        RibbonSetup.EmptySetting = StringTable.CachedString408()
        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString540()) & StringTable.PromptTerminator())
    End Sub

    ''' <summary>Entities of the active page's selection list whose Selected flag is set.</summary>
    Private Function CountSelectedEntities() As Integer
        Dim n As Integer = 0
        For Each ptr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim ent As Entity = CType(GCHandle.FromIntPtr(ptr).Target, Entity)
            If ent IsNot Nothing AndAlso ent.Selected Then n += 1
        Next
        Return n
    End Function

End Module
End Namespace
