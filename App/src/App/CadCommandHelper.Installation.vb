' Turns typed command strings into drawing-tool setups and shows the recent command history.
' ExecuteCommand picks a layer and configures the shared CanvasDrawing.BlockInsertTool: scale,
' layer, BYLAYER color and the block taken from MainForm.BlokCollection. It then records the
' command and sets MainForm.DrawingMode and DrawingMode_alt, returning 1 when the command was
' handled and 0 otherwise. HandleCommand passes each command through three handlers in a fixed
' order and falls back to ShowCommandTooltips, which shows history either as up to three floating
' tooltips or in the help text box. Option Compare Text makes every string comparison here
' case-insensitive, including the Select Case matching on command.
Option Compare Text

Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports App.Resources

Namespace App
Partial Module CadCommandHelper


#Region "Hide Caret"
    ''' <summary>
    ''' Win32 user32 HideCaret hides the caret of the given window handle and returns False if that
    ''' fails.
    ''' </summary>
    Public Declare Function HideCaret Lib "user32" Alias "HideCaret" (ByVal hWnd As IntPtr) As Boolean
#End Region

    ''' <summary>
    ''' Returns 1 when command matched one of the branches and the main form now waits for input in
    ''' a new drawing mode, and 0 otherwise, so a caller can try other handlers on 0.
    ''' </summary>
    Public Function ExecuteCommand(ByVal command As String) As Integer
        ' Without the plumbing object nothing is reset or configured, and the command counts as
        ' unhandled.
        If My.Forms.MainWindow.TesisatObj Is Nothing Then Return 0

        ' Only the Z rotation of the shared insert tool is cleared, and that happens for every
        ' command, even one that falls through to Case Else.
        CanvasDrawing.BlockInsertTool.Angle.Z = 0.0
        ' Late-bound method call on TesisatObj, with its name read from the string table and no
        ' arguments; it also runs before unmatched commands return 0.
        CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString453(), CallType.Method)
        ' The first Case whose list holds the command wins, so a string placed in two lists only
        ' ever reaches the earlier branch.
        Select Case command
            Case StringTable.CachedString454() 'flanş
                'katman kısmı yavaşlıyor

                Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString455())
                ' Mode 2 with Insert_Flans; this branch does not set the insert tool's block,
                ' layer, scale or color, so those keep whatever an earlier command left there.
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF
                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.DrawingMode = 2
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_Flans
                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex

                Return 1

            ' Seven commands share one layer; the nested Selects map the command to an index and
            ' the index to a block key. Most keys are the command string itself, but
            ' CachedString462 gives 3 and then key CachedString464, and CachedString461 gives 6
            ' and then key CachedString465.
            Case StringTable.CachedString456(), StringTable.CachedString457(), StringTable.CachedString458(), StringTable.CachedString459(), StringTable.CachedString460(), StringTable.CachedString461(), StringTable.CachedString462()  'gömlekli dirsek, gömlekli te, sancaklı dirsek, sancaklı te, pisuar sifonu
                Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString463())
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                ' Unit scale, the chosen layer and a BYLAYER color, so the inserted block takes
                ' its color from that layer.
                CanvasDrawing.BlockInsertTool.Scale = New Vector(1, 1, 1)
                CanvasDrawing.BlockInsertTool._Layer = layerPaftaF
                CanvasDrawing.BlockInsertTool._Color = New AciColor(AciColor.ColorTypeAci.BYLAYER)

                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.DrawingMode = 9
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_Tesisat

                ' The inner Select holds each of the seven outer strings, so every command in this
                ' branch gets an explicit index.
                Dim sayi As Integer = 0
                Select Case command
                    Case StringTable.CachedString456()
                        sayi = 0 'gömlekli dirsek
                    Case StringTable.CachedString457()
                        sayi = 1 'gömlekli te
                    Case StringTable.CachedString462()
                        sayi = 3 'pisuar sifonu
                    Case StringTable.CachedString459()
                        sayi = 4 'sancakli te
                    Case StringTable.CachedString458()
                        sayi = 2 'sancakli dirsek
                    Case StringTable.CachedString460()
                        sayi = 5 'gumlekli te 90
                    Case StringTable.CachedString461()
                        sayi = 6 'sancaklı te 90
                End Select

                ' TypeAlt matches DrawingMode_alt set above, so the insert tool and the main form
                ' agree on what is being placed.
                CanvasDrawing.BlockInsertTool.TypeAlt = ObjLib.EntityTypeAlt.Insert_Tesisat

                ' The value of blok1 comes straight from the BlokCollection lookup by key; what a
                ' missing key yields depends on that collection.
                Select Case sayi
                    Case 0
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString456()) 'gömlekli dirsek
                    Case 1
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString457()) 'gömlekli te
                    Case 2
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString458()) 'sancakli dirsek
                    Case 3
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString464())
                    Case 4
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString459()) 'sancakli te
                    Case 5
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString460()) 'gömlekli te 90
                    Case 6
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString465()) 'sancaklı te 90
                End Select

                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints  'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex
                Return 1

            ' Two commands enter this branch, and the layer is always the one named by the first
            ' of them, whichever was typed.
            Case StringTable.CachedString466(), StringTable.CachedString467() 'sifon dreni bölme duvarlı,
                Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString466())
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                CanvasDrawing.BlockInsertTool.Scale = New Vector(1, 1, 1)
                CanvasDrawing.BlockInsertTool._Layer = layerPaftaF
                CanvasDrawing.BlockInsertTool._Color = New AciColor(AciColor.ColorTypeAci.BYLAYER)

                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.DrawingMode = 9
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_SifonDreni

                ' CachedString466 maps to 0 and CachedString467 to 1, and both indexes pick the
                ' block keyed by that same command string.
                Dim sayi As Integer = 0
                Select Case command
                    Case StringTable.CachedString466()
                        sayi = 0 'sifon dreni bölme duvarlı
                    Case StringTable.CachedString467()
                        sayi = 1 'sifon dreni bölme duvarsız
                    Case StringTable.CachedString468()
                        sayi = 2 'spiral yangin dolabı
                    Case StringTable.CachedString469()
                        sayi = 3
                    Case StringTable.CachedString470()
                        sayi = 4
                    Case StringTable.CachedString471()
                        sayi = 5
                    Case StringTable.CachedString472()
                        sayi = 6
                    Case StringTable.CachedString473()
                        sayi = 7
                    Case StringTable.CachedString474()
                        sayi = 8
                End Select

                ' Set before the block, as in the other insert branches.
                CanvasDrawing.BlockInsertTool.TypeAlt = ObjLib.EntityTypeAlt.Insert_SifonDreni

                Select Case sayi
                    Case 0
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString466()) 'sifon dreni bölme duvarlı,
                    Case 1
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString467()) 'sifon dreni bölme duvarsız
                    Case 8
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString475())
                End Select

                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex
                Return 1

            ' Fan branch with its own layer key CachedString480. The indexes differ from the order
            ' of the strings (CachedString478 gives 3, CachedString479 gives 2), but each index
            ' leads back to the block keyed by the same command string.
            Case StringTable.CachedString476(), StringTable.CachedString477(), StringTable.CachedString478(), StringTable.CachedString479()
                Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString480())
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                CanvasDrawing.BlockInsertTool.Scale = New Vector(1, 1, 1)
                CanvasDrawing.BlockInsertTool._Layer = layerPaftaF
                CanvasDrawing.BlockInsertTool._Color = New AciColor(AciColor.ColorTypeAci.BYLAYER)

                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.DrawingMode = 9
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_Fan

                Dim sayi As Integer = 0
                Select Case command
                    Case StringTable.CachedString476()
                        sayi = 0 'fan tesisat museyi
                    Case StringTable.CachedString477()
                        sayi = 1 'fan
                    Case StringTable.CachedString478()
                        sayi = 3
                    Case StringTable.CachedString479()
                        sayi = 2
                End Select

                CanvasDrawing.BlockInsertTool.TypeAlt = ObjLib.EntityTypeAlt.Insert_Fan

                Select Case sayi
                    Case 1
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString477()) 'fan
                    Case 0
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString476()) 'fan tesisat museyi
                    Case 3
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString478())
                    Case 2
                        CanvasDrawing.BlockInsertTool.blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString479())
                End Select

                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex
                Return 1

            ' Four text-style commands; each one selects the layer named by the command itself
            ' rather than a fixed key.
            Case StringTable.CachedString481(), StringTable.CachedString482(), StringTable.CachedString483(), StringTable.CachedString484()    'ölçek yazısı, ör. 1 cm=20 m
                ' The inner CallByName reads a property of ActiveMainform1, and the outer one
                ' assigns Nothing to a property of the returned object; both names come from the
                ' string table.
                CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.CachedString485(), CallType.Get), StringTable.CachedString486(), CallType.Let, New Object() {Nothing})

                Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(command)
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                ' Read back after the assignment above, so the polyline tool gets the layer just
                ' chosen.
                CanvasDrawing.PolyLineTool._Layer = RibbonSetup.MainForm.activePage.ActiveLayerIndex


                RibbonSetup.MainForm.LastCommandEkle(command)
                ' Mode 3 with alt Text; unlike the block branches, the insert tool is left
                ' untouched here.
                RibbonSetup.MainForm.DrawingMode = 3 'Insert
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Text

                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex
                Return 1

            ' Returns 1 even when nothing is selected or the first selection is not a polyline, so
            ' callers treat the command as handled with no mode change.
            Case StringTable.CachedString487()
                If RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then

                    ' The whole angle and the scale are reset before the type check, so they
                    ' change even when the mode is not entered.
                    CanvasDrawing.BlockInsertTool.Angle = New Vector(0.0, 0.0, 0.0)
                    CanvasDrawing.BlockInsertTool.Scale = New Vector(1, 1, 1)


                    ' SecilenCizgiler holds GCHandle pointers; FromIntPtr(...).Target gives back
                    ' the entity, and a late-bound property read on it is compared with
                    ' EntityType.Poly. Only the first selected entry is checked.
                    If CallByName(Runtime.InteropServices.GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler(0)).Target, StringTable.CachedString488(), CallType.Get) = ObjLib.EntityType.Poly Then
                        CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.CachedString485(), CallType.Get), StringTable.CachedString486(), CallType.Let, New Object() {Nothing})

                        ' The layer comes from a fixed key and not from the command, unlike the
                        ' text branch above.
                        Dim layerPaftaF As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString481())
                        RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                        RibbonSetup.MainForm.LastCommandEkle(command)
                        RibbonSetup.MainForm.DrawingMode = 3 'Insert
                        RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_OlcekYazisi

                        ' EmptySetting is filled with the default text as the mode starts.
                        RibbonSetup.EmptySetting = StringTable.DefaultSettingText()

                        Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                        Dim pLine(0) As PolylineVertex
                    End If
                End If
                Return 1 '.ölçek yazısı ayarla

            ' Nine control-panel commands all go on the layer named by CachedString489.
            Case StringTable.CachedString489(), StringTable.CachedString490(), StringTable.CachedString491(), StringTable.CachedString492(), StringTable.CachedString493(), StringTable.CachedString494(), StringTable.CachedString495(), StringTable.CachedString496(), StringTable.CachedString497() 'basınç rezistans kumanda paneli, rezistans kumanda paneli, pid sağlam kp1r, pid arızalı kp1r, 
                Dim layerPaftaF As ObjLib.Layers
                layerPaftaF = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.CachedString489())
                RibbonSetup.MainForm.activePage.ActiveLayerIndex = layerPaftaF

                CanvasDrawing.BlockInsertTool.Scale = New Vector(1, 1, 1)
                CanvasDrawing.BlockInsertTool._Layer = layerPaftaF
                CanvasDrawing.BlockInsertTool._Color = New AciColor(AciColor.ColorTypeAci.BYLAYER)

                RibbonSetup.MainForm.LastCommandEkle(command)
                RibbonSetup.MainForm.DrawingMode = 9 'Blok
                RibbonSetup.MainForm.DrawingMode_alt = ObjLib.EntityTypeAlt.Insert_Kumanda

                ' The mapping is 489 to 0, 490 to 1, 491 to 2, then 492 to 497 to 7 through 12,
                ' and each index reads the block keyed by the same command string.
                Dim sayi As Integer = 0
                Select Case command
                    Case StringTable.CachedString489()
                        sayi = 0
                    Case StringTable.CachedString490()
                        sayi = 1
                    Case StringTable.CachedString491()
                        sayi = 2
                    Case StringTable.CachedString492()
                        sayi = 7
                    Case StringTable.CachedString493()
                        sayi = 8
                    Case StringTable.CachedString494()
                        sayi = 9
                    Case StringTable.CachedString495()
                        sayi = 10
                    Case StringTable.CachedString496()
                        sayi = 11
                    Case StringTable.CachedString497()
                        sayi = 12
                End Select

                ' Every property set inside the With block goes to the shared insert tool.
                With CanvasDrawing.BlockInsertTool
                    .TypeAlt = ObjLib.EntityTypeAlt.Insert_Kumanda
                    Select Case sayi
                        Case 0
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString489())

                        Case 1
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString490())

                        Case 2
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString491())

                        Case 4
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString498())

                        Case 5
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString499())

                        Case 6
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString500())
                        Case 8
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString493())

                        Case 7
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString492())
                        Case 9
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString494())

                        Case 10
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString495())

                        Case 11
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString496())

                        Case 12
                            .blok1 = RibbonSetup.MainForm.BlokCollection(StringTable.CachedString497())

                    End Select
                    ' Unit scale is set again after the block is chosen, so the scale stays (1, 1,
                    ' 1) whatever happened in between.
                    .Scale = New Vector(1, 1, 1)
                End With

                Dim initPline = RibbonSetup.MainForm.CadPolylinePoints   'yeni polyline oluştur
                Dim pLine(0) As PolylineVertex
                Return 1

            ' Unrecognized commands return 0, but the Z angle reset and the late-bound call above
            ' have already run.
            Case Else
                Return 0

        End Select
    End Function

    ''' <summary>
    ''' Son kullanılan komutlar mesajı gösterilir.
    ''' </summary>
    Public Sub ShowCommandTooltips()
        ' Any exception in layout or late-bound calls is shown to the user in a message box and
        ' not rethrown.
        Try
            ' Kullanılan komut yoksa
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            ' Nothing is shown when there is no main form or no recorded command.
            If RibbonSetup.MainForm.KomutCollection.Count = 0 Then Exit Sub
            ' Screen-space anchor at the left edge of the command box, 30 pixels above the box's
            ' height within the panel; tooltips stack upward from here.
            Dim CommandPoint = My.Forms.MainWindow.CommandLinePanel.PointToScreen(New System.Drawing.Point(My.Forms.MainWindow.CommandLineBox.Bounds.Left - 0, My.Forms.MainWindow.CommandLineBox.Bounds.Height - 30))
            ' All three tooltips are hidden first, so stale ones vanish when fewer than three
            ' entries qualify or when the help form is open.
            PrimaryToolTip.Visible = False
            SecondaryToolTip.Visible = False
            TertiaryToolTip.Visible = False

            ' When the help form exists, history goes to its text box below and the tooltips stay
            ' hidden; otherwise the tooltips are filled.
            If Not _helpForm Is Nothing Then
            Else
                ' The comment claims at least 1, but sayi counts only entries that pass the
                ' filters and stays 0 when none do.
                Dim sayi As Integer = 0  'kumulatif tooltip label adedi sayılır. Enaz 1 olmalıdır.
                ' Walks from the newest entry at index Count down to PendingCommandCount; the loop
                ' does not run if PendingCommandCount is greater than Count.
                For i As Integer = RibbonSetup.MainForm.KomutCollection.Count To PendingCommandCount Step -1
                    ' Index 0 is skipped even when the lower bound reaches it.
                    If i > 0 Then
                        ' A late-bound call on each entry, with the filter text as its argument,
                        ' drops entries for which it returns True; blank entries are dropped next.
                        If CallByName(RibbonSetup.MainForm.KomutCollection(i), StringTable.CachedString501(), CallType.Get, StringTable.CommandFilterText()) = False Then
                            If RibbonSetup.MainForm.KomutCollection(i) <> StringTable.BlankCommandText() Then
                                sayi += 1
                                ' Only the first three qualifying entries get a tooltip; later
                                ' ones raise sayi but are never shown.
                                Select Case sayi
                                    Case 1
                                        PrimaryToolTip.Label1.Text = RibbonSetup.MainForm.KomutCollection(i)
                                        ' Y offset is sayi times 21 pixels, so the newest entry
                                        ' sits 21 px above the anchor, the next 42 px and the
                                        ' third 63 px.
                                        PrimaryToolTip.Location = New System.Drawing.Point(CommandPoint.X, CommandPoint.Y - sayi * 21)
                                        ' Each tooltip's timer is restarted with a 5000 ms
                                        ' interval every time it is refilled.
                                        PrimaryToolTip.Timer1.Interval = 5000
                                        PrimaryToolTip.Timer1.Enabled = True
                                        PrimaryToolTip.ResizeMe()
                                        PrimaryToolTip.Visible = True
                                    Case 2
                                        SecondaryToolTip.Label1.Text = RibbonSetup.MainForm.KomutCollection(i)
                                        SecondaryToolTip.Location = New System.Drawing.Point(CommandPoint.X, CommandPoint.Y - sayi * 21)
                                        SecondaryToolTip.Timer1.Interval = 5000
                                        SecondaryToolTip.Timer1.Enabled = True
                                        SecondaryToolTip.ResizeMe()
                                        SecondaryToolTip.Visible = True
                                    Case 3
                                        TertiaryToolTip.Label1.Text = RibbonSetup.MainForm.KomutCollection(i)
                                        TertiaryToolTip.Location = New System.Drawing.Point(CommandPoint.X, CommandPoint.Y - sayi * 21)
                                        TertiaryToolTip.Timer1.Interval = 5000
                                        TertiaryToolTip.Timer1.Enabled = True
                                        TertiaryToolTip.ResizeMe()
                                        TertiaryToolTip.Visible = True
                                End Select
                            End If
                        End If
                    End If
                Next
            End If
            If Not _helpForm Is Nothing Then
                ' The text box fits (Height - 25) / 15 lines, and this division is floating-point.
                ' With Height 110 and 12 commands, 85 / 15 = 5.67, and 12 - 5.67 = 6.33 is rounded
                ' to 6, so entries 6 to 12 are shown.
                Dim satirsayisi As Integer = RibbonSetup.MainForm.KomutCollection.Count - ((_helpTextBox.Height - 25) / 15)
                ' Clamped so the loop never starts below index 1 when the box holds more lines
                ' than there are commands.
                If satirsayisi < 1 Then satirsayisi = 1

                Dim Sonuc As String = StringTable.BlankCommandText()
                For i As Integer = satirsayisi To RibbonSetup.MainForm.KomutCollection.Count
                    ' The first entry replaces the initial blank text, and each later one is
                    ' appended after the separator CachedString502.
                    If i > satirsayisi Then
                        Sonuc = Sonuc & StringTable.CachedString502() & RibbonSetup.MainForm.KomutCollection(i)
                    Else
                        Sonuc = RibbonSetup.MainForm.KomutCollection(i)
                    End If
                Next
                _helpTextBox.Text = Sonuc
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Every command is ignored while panning is active.
    ''' </summary>
    Public Sub HandleCommand(ByVal command As String)
        If RibbonSetup.MainForm.pan Then
        Else
            ' Temporary object-snap and object-tracking overrides are cleared before each command,
            ' so they last for at most one command.
            RibbonSetup.MainForm.OSNAP_GECICI = False
            RibbonSetup.MainForm.OTRACK_GECICI = False
            ' A one-element array, not an empty one; it replaces the previous tracking selections.
            RibbonSetup.MainForm.SecimOTracks = New SecimInfoOtrack(0) {}
            ' Index of the last polyline point, or -1 when no points have been collected yet.
            Dim KomutIndex As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1

            ' The handlers run in order and the first to return 1 ends processing, so drawing
            ' input is consumed before command dispatch and mode handling.
            If ProcessDrawingInput(KomutIndex, command) = 1 Then Exit Sub
            If DispatchDrawingCommand(KomutIndex, command) = 1 Then Exit Sub
            If ProcessDrawingMode(KomutIndex) = 1 Then Exit Sub
            ' Reached only when no handler claimed the command, and then it refreshes the command
            ' history display.
            ShowCommandTooltips()

        End If
    End Sub


End Module
End Namespace
