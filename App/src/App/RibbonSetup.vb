' Holds application-wide state for the main window, steps the active page's undo level, routes
' ribbon menu clicks to CAD commands and builds every ribbon tab. InitializePanels runs five
' Layout routines in a fixed order. Each one sizes its panels with initialSize, selects its tab
' and clears it. It then either adds the default panels or rebuilds the layout saved under the
' tab's name with GetSetting, and finally styles its tool strips and calls panellerResize. Because
' of Option Compare Text, string comparisons with = and Select Case here ignore case, including
' menu-tag and panel-name matching.
Option Compare Text

Imports ObjLib
Imports App.Resources

Namespace App
''' <summary>
''' Module members are shared across the application; the initializers below run once, the first
''' time any member of the module is touched.
''' </summary>
Module RibbonSetup
    Public GlobalSettings As GlobalSettingsStructure
    Public CurrentCursor As Cursor
    Public LastPoint As Vector
    Public CurrentPoint As Vector
    Public StatusText As String
    Public IsBusy As Boolean
    Public IsLocked As Boolean
    Public ZoomScale As Double
    Public ModeCode As Integer
    Public CursorX As Double
    Public CursorY As Double
    Public CursorZ As Double
    Public SelectionCount As Integer
    Public UiFont As Font
    Public ClipPath As Drawing2D.GraphicsPath
    Public SnapEnabled As Boolean
    Public OrthoEnabled As Boolean
    Public GridVisible As Boolean
    Public PendingState As Object
    Public PendingIndex As Integer
    ''' <summary>
    ''' A single form instance is created during module initialization; Undo and Redo reach the
    ''' active page and its UndoClass through it, so it must be set up before either is called.
    ''' </summary>
    Public MainForm As New AlnoRen.Form1
    Public DefaultMargin As Integer = 20
    Public MaxPoints As Integer = 1000
    Public MaxEntities As Integer = 300000
    Public ErrorCodeMissing As Integer = -440000
    Public ErrorCodeInvalid As Integer = -440001
    Public ErrorCodeDenied As Integer = -440002
    Public ErrorCodeTimeout As Integer = -440003
    Public ErrorCodeCancelled As Integer = -440004
    Public ErrorCodeFull As Integer = -440005
    Public ErrorCodeEmpty As Integer = -440006
    Public ErrorCodeLocked As Integer = -440008
    Public ErrorCodeClosed As Integer = -440009
    Public ErrorCodeBusy As Integer = -440010
    Public ErrorCodeReadOnly As Integer = -440011
    Public ErrorCodeOffline As Integer = -440012
    Public ErrorCodeUnknown As Integer = -440013
    Public MaxNameLength As Integer = 32
    ''' <summary>
    ''' These string fields are read from StringTable during module initialization, so StringTable
    ''' must be usable before this module is first accessed.
    ''' </summary>
    Public DefaultTitle As String = StringTable.CachedString1528()
    Public NoneIndex As Integer = 0
    Public EmptySetting As String = StringTable.GetEmptyText()
    Public LineWidth As Double = 8
    ''' <summary>
    ''' The (0) bound makes each of these a one-element array whose only valid index is 0.
    ''' </summary>
    Public LineTypes(0) As CizgiTipi
    Public Vertices(0) As Vector
    Public FontCollection As New Drawing.Text.PrivateFontCollection
    Public UndoDepth As Integer = 0
    Public RegistryAppName As String = StringTable.CachedString426()
    Public RegistryKey As String = StringTable.CachedString425()
    Public ReleaseDate As Date = #3/28/2018#
    Private spareMenuItem1 As New ToolStripMenuItem
    Private spareMenuItem2 As New ToolStripMenuItem
    Private spareMenuItem3 As New ToolStripMenuItem
    Private spareMenuItem4 As New ToolStripMenuItem

    'geri al
    Public Sub Undo()
        ' Undo does nothing unless the Edit Undo item is enabled. It steps UndoRedoDuzey down by
        ' one, clamps the level at 0 and enables Redo whenever the level is below
        ' UndoClass.SiraNo. Example: with level 3 and SiraNo 3, UndoClass.Undo runs, the level
        ' becomes 2, and because 2 < 3 Redo is enabled and marked. Any exception is caught and
        ' discarded, so a failure part way through leaves the menu and level as they were at that
        ' point.
        Try
            If MainWindow.MenuForm.MenuEditUndocode.Enabled Then
                ' UndoClass.Undo runs only while the level is positive, but the decrement on the
                ' next line always runs, so the level can briefly reach -1 before the clamp below
                ' corrects it.
                If MainForm.activePage.UndoRedoDuzey > 0 Then MainForm.UndoClass.Undo()
                MainForm.activePage.UndoRedoDuzey -= 1

                ' At level 0 nothing is left to undo, so the level is pinned to 0 and the Undo
                ' item is disabled.
                If MainForm.activePage.UndoRedoDuzey < 1 Then MainForm.activePage.UndoRedoDuzey = 0 : MainWindow.MenuForm.MenuEditUndocode.Enabled = False
                ' The Tag set here is a marker that Redo checks. Its first call after an undo adds
                ' one extra step to the level before replaying.
                If MainForm.activePage.UndoRedoDuzey < MainForm.UndoClass.SiraNo Then
                    MainWindow.MenuForm.MenuEditRedoCode.Enabled = True
                    MainWindow.MenuForm.MenuEditRedoCode.Tag = StringTable.GetString1079()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Redo exits when the Redo item is disabled. Otherwise it may first add the one-step
    ''' correction left by Undo, replays when the level is still within the recorded steps, then
    ''' raises the level and clamps it at SiraNo. Example after the Undo trace: level 2 with the
    ''' marker tag becomes 3 and the tag is reset. Since 3 - 1 = 2 &lt; 3, UndoClass.redo runs. The
    ''' level goes to 4, is clamped back to 3 and Redo is disabled, while Undo is re-enabled because
    ''' 3 &gt; 0.
    ''' </summary>
    Public Sub Redo()
        Try
            If MainWindow.MenuForm.MenuEditRedoCode.Enabled = False Then Exit Sub
            ' The marker is consumed by resetting the Tag, so the extra increment happens once per
            ' Undo-to-Redo switch.
            If MainWindow.MenuForm.MenuEditRedoCode.Tag = StringTable.GetString1079() Then MainForm.activePage.UndoRedoDuzey += 1 : MainWindow.MenuForm.MenuEditRedoCode.Tag = StringTable.GetRedoTagIdle()
            If MainForm.activePage.UndoRedoDuzey - 1 < MainForm.UndoClass.SiraNo Then MainForm.UndoClass.redo()

            MainForm.activePage.UndoRedoDuzey += 1
            ' The level never rises above SiraNo; reaching the end of the recorded steps disables
            ' Redo.
            If MainForm.activePage.UndoRedoDuzey > MainForm.UndoClass.SiraNo Then MainForm.activePage.UndoRedoDuzey = MainForm.UndoClass.SiraNo : MainWindow.MenuForm.MenuEditRedoCode.Enabled = False

            ' Any positive level leaves something to undo, so Undo is re-enabled.
            If MainForm.activePage.UndoRedoDuzey > 0 Then MainWindow.MenuForm.MenuEditUndocode.Enabled = True

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each Layout routine selects its own tab while it works, so the order here also decides the
    ''' selected tab afterwards: the Output tab, set up last, is left selected.
    ''' </summary>
    Public Sub InitializePanels()
        LayoutMainPanels()
        LayoutInsertPanels()
        LayoutViewPanels()
        LayoutFormatPanels()
        LayoutOutputPanels()
    End Sub
    ''' <summary>
    ''' The clicked item's Tag is matched against a fixed set of keys from StringTable, and each key
    ''' starts its paired command through CadCommandHelper.StartCommand. A Tag that matches no case
    ''' does nothing. Because of Option Compare Text, the match ignores case.
    ''' </summary>
    Public Sub OnMenuItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        Select Case e.ClickedItem.Tag
            Case StringTable.CachedString1529()
                CadCommandHelper.StartCommand(StringTable.CachedString1530())
            Case StringTable.CachedString1531()
                CadCommandHelper.StartCommand(StringTable.CachedString1532())
            Case StringTable.CachedString1533()
                CadCommandHelper.StartCommand(StringTable.CachedString1534())
            Case StringTable.CachedString1535()
                CadCommandHelper.StartCommand(StringTable.CachedString1536())
            Case StringTable.CachedString1537()
                CadCommandHelper.StartCommand(StringTable.CachedString1538())
            Case StringTable.CachedString1539()
                CadCommandHelper.StartCommand(StringTable.CachedString1540())
            Case StringTable.CachedString1541()
                CadCommandHelper.StartCommand(StringTable.CachedString1542())
            Case StringTable.CachedString1543()
                CadCommandHelper.StartCommand(StringTable.CachedString1544())
            Case StringTable.CachedString1545()
                CadCommandHelper.StartCommand(StringTable.CachedString1546())
            Case StringTable.CachedString1547()
                CadCommandHelper.StartCommand(StringTable.CachedString1548())
            Case StringTable.CachedString1549()
                CadCommandHelper.StartCommand(StringTable.CachedString1550())
            Case StringTable.CachedString1551()
                CadCommandHelper.StartCommand(StringTable.CachedString1552())
            Case StringTable.CachedString1553()
                CadCommandHelper.StartCommand(StringTable.CachedString1554())
            Case StringTable.CachedString1555()
                CadCommandHelper.StartCommand(StringTable.CachedString1556())
            Case StringTable.CachedString1557()
                CadCommandHelper.StartCommand(StringTable.CachedString1558())
            Case StringTable.CachedString1559()
                CadCommandHelper.StartCommand(StringTable.CachedString1560())
            Case StringTable.CachedString1561()
                CadCommandHelper.StartCommand(StringTable.CachedString1562())
        End Select
    End Sub
    ''' <summary>
    ''' Fills in an existing item when tsi is given, or a new one when tsi is Nothing. It sets the
    ''' Tag from textt, the Text from yazi and the Image from resimm. OnMenuItemClicked dispatches
    ''' on Tag, so textt must be one of its keys for a click routed there to start a command.
    ''' </summary>
    Public Sub AddMenuItem(ByVal cms As ContextMenuStrip, ByVal tsic As ToolStripItemCollection, ByVal tsi As ToolStripMenuItem, ByVal textt As String, ByVal yazi As String, ByVal resimm As Image)
        Dim sb_GorunsuzCizgi As ToolStripMenuItem
        If tsi Is Nothing Then sb_GorunsuzCizgi = New ToolStripMenuItem Else sb_GorunsuzCizgi = tsi
        sb_GorunsuzCizgi.Tag = textt
        sb_GorunsuzCizgi.Text = yazi
        sb_GorunsuzCizgi.Image = resimm
        ' White pixels in the image are drawn as transparent, so icons with a white background
        ' blend into the menu.
        sb_GorunsuzCizgi.ImageTransparentColor = Color.White
        ' A given item collection takes priority; the context menu strip is used only when tsic is
        ' Nothing, so cms must then be non-null.
        If tsic Is Nothing Then
            cms.Items.Add(sb_GorunsuzCizgi)
        Else
            tsic.Add(sb_GorunsuzCizgi)
        End If
    End Sub
    ''' <summary>
    ''' Builds the Home-style tab with eight panels. The seven tool-strip panels are sized first.
    ''' The tab's saved layout string is then either replayed or, when missing or of the wrong
    ''' length, replaced by the default order, which also includes PanelMap. The ribbon height is
    ''' restored from settings as well.
    ''' </summary>
    Public Sub LayoutMainPanels()
        ' Every panel gets the same initialSize arguments 0 and 97, plus its name, a display title
        ' resolved through GeometryHelpers.GetStr, and an icon.
        MainWindow.Ribbon.PanelDrawing.initialSize(MainWindow.Ribbon.ToolStripDrawing, 0, 97, StringTable.CachedString1563(), GeometryHelpers.GetStr(StringTable.CachedString1564()), My.Resources.GetBitmap55())
        MainWindow.Ribbon.PanelModify.initialSize(MainWindow.Ribbon.ToolStripModify, 0, 97, StringTable.CachedString1565(), GeometryHelpers.GetStr(StringTable.CachedString1566()), My.Resources.GetBitmap67())
        MainWindow.Ribbon.PanelLayer.initialSize(MainWindow.Ribbon.ToolStripLayer, 0, 97, StringTable.GetString813(), GeometryHelpers.GetStr(StringTable.CachedString1567()), My.Resources.GetBitmap49())
        MainWindow.Ribbon.PanelProperties.initialSize(MainWindow.Ribbon.ToolStripProperties, 0, 97, StringTable.CachedString1568(), GeometryHelpers.GetStr(StringTable.CachedString1569()), My.Resources.GetBitmap14())
        MainWindow.Ribbon.PanelAnnotation.initialSize(MainWindow.Ribbon.ToolStripAnnotation, 0, 97, StringTable.CachedString1570(), GeometryHelpers.GetStr(StringTable.CachedString1571()), My.Resources.GetBitmap116())
        MainWindow.Ribbon.PanelInsert.initialSize(MainWindow.Ribbon.ToolStripInsert, 0, 97, StringTable.GetString818(), GeometryHelpers.GetStr(StringTable.CachedString1572()), My.Resources.GetBitmap4())
        MainWindow.Ribbon.PanelClipboard.initialSize(MainWindow.Ribbon.ToolStripClipboard, 0, 97, StringTable.CachedString1573(), GeometryHelpers.GetStr(StringTable.CachedString1574()), My.Resources.GetBitmap16())
        ' Expected number of saved entries for this tab, one per panel in the default list below.
        Dim defPageIndex = 8
        CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab = CType(MainWindow.Ribbon.PageTabs, TabControl).TabPages(StringTable.CachedString1402())
        Dim tb = CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab
        ' Clearing first stops repeated layout passes from stacking duplicate panels on the tab.
        tb.Controls.Clear()
        ' GetSetting reads the Visual Basic program-settings store and returns the default "124"
        ' when no value exists. The string result is converted implicitly to the Integer height.
        MainWindow.Ribbon.PageTabs.Height = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), StringTable.CachedString1576(), CStr(124))

        ' A stored height of exactly 23 turns on ribbongizlemode on the ribbon.
        If MainWindow.Ribbon.PageTabs.Height = 23 Then MainWindow.Ribbon.ribbongizlemode = True

        ' Layouts are stored per tab under the tab's Name, so renaming a tab page loses its saved
        ' layout.
        Dim index = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), tb.Name, StringTable.GetEmptyText())
        ' Saved strings end with a trailing '|', so the piece count minus one is the entry count.
        ' For example, eight entries give nine pieces and 9 - 1 = 8 passes. Any other count, such
        ' as a seven-entry string, discards the saved value and falls back to the defaults.
        If index <> StringTable.GetEmptyText() AndAlso index.Split("|"c).Count() - 1 <> defPageIndex Then
            index = StringTable.GetEmptyText()
        End If

        ' Default path: all eight panels are added in their standard order, then styled.
        If index = StringTable.GetEmptyText() Then
            With tb.Controls
                .Add(MainWindow.Ribbon.PanelDrawing)
                .Add(MainWindow.Ribbon.PanelModify)
                .Add(MainWindow.Ribbon.PanelLayer)
                .Add(MainWindow.Ribbon.PanelProperties)
                .Add(MainWindow.Ribbon.PanelAnnotation)
                .Add(MainWindow.Ribbon.PanelInsert)
                .Add(MainWindow.Ribbon.PanelClipboard)
                .Add(MainWindow.Ribbon.PanelMap)
            End With
            StyleMainPanels()
        Else
            Dim ss = index.Split("|"c)
            ' Styling runs before the saved panels are added and floated, whereas the default path
            ' styles after adding. Either way StyleMainPanels runs once per call.
            StyleMainPanels()
            ' The upper bound Count - 2 skips the empty piece after the trailing '|'.
            For i As Integer = 0 To ss.Count() - 2
                Dim dizii As String() = ss(i).Split(";"c)
                ' Each entry holds six ';'-separated fields: order number, panel name, X, Y, width
                ' and height. The numeric fields are converted implicitly, so a non-numeric field
                ' throws here, and this routine does not catch it.
                Dim panelSiraNo As Integer = dizii(0)
                Dim panelrName As String = dizii(1)
                Dim panelPositionX As Integer = dizii(2)
                Dim panelPositionY As Integer = dizii(3)
                Dim panelwidth As Integer = dizii(4)
                Dim panelheight As Integer = dizii(5)
                Dim item As CustomPanel = Nothing
                ' Panel names are matched against the same StringTable keys passed to initialSize,
                ' so a saved name and its panel stay linked only while those keys agree.
                Select Case panelrName
                    Case StringTable.CachedString1563() : item = MainWindow.Ribbon.PanelDrawing
                    Case StringTable.CachedString1565() : item = MainWindow.Ribbon.PanelModify
                    Case StringTable.GetString813() : item = MainWindow.Ribbon.PanelLayer
                    Case StringTable.CachedString1568() : item = MainWindow.Ribbon.PanelProperties
                    Case StringTable.CachedString1570() : item = MainWindow.Ribbon.PanelAnnotation
                    Case StringTable.GetString818() : item = MainWindow.Ribbon.PanelInsert
                    Case StringTable.CachedString1573() : item = MainWindow.Ribbon.PanelClipboard
                    Case StringTable.CachedString1577() : item = MainWindow.Ribbon.PanelMap
                End Select
                ' An entry whose name matches no panel is skipped, so that panel is left off the
                ' tab even though the entry count was accepted.
                If item IsNot Nothing Then
                    tb.Controls.Add(item)
                    ' The panel's Tag is rebuilt from the six parsed values, joined with the
                    ' separator string from GetString1076.
                    item.Tag = panelSiraNo & StringTable.GetString1076() & panelrName & StringTable.GetString1076() & panelPositionX & StringTable.GetString1076() & panelPositionY & StringTable.GetString1076() & panelwidth & StringTable.GetString1076() & panelheight
                    ' A saved X of 0 makes the panel open as a floating form with the saved width
                    ' and height instead of staying docked.
                    If panelPositionX = 0 Then item.FloatFormCreate(panelwidth, panelheight)
                End If
            Next
        End If
        ' Runs WalkToolStripItems over each of the seven main tool strips after the panels are
        ' placed.
        WalkToolStripItems(MainWindow.Ribbon.ToolStripDrawing)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripModify)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripLayer)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripProperties)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripAnnotation)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripInsert)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripClipboard)
        ' panellerResize is given the now-selected tab so it can arrange the panels just added.
        GeometryHelpers.panellerResize(CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab)
    End Sub
    ''' <summary>
    ''' Gives each main tool strip the shared ColorClass renderer, widens it by 200 pixels and
    ''' paints a background sized to the new width. The Drawing and Annotation panels also get their
    ''' lists of extra entries and have their more button turned on.
    ''' </summary>
    Public Sub StyleMainPanels()
        MainWindow.Ribbon.ToolStripDrawing.Renderer = GeometryHelpers.ColorClass
        ' The width grows on every call, so calling this routine twice widens each strip by 400
        ' pixels in total.
        MainWindow.Ribbon.ToolStripDrawing.Width += 200
        MainWindow.Ribbon.ToolStripDrawing.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripDrawing.Width, MainWindow.Ribbon.ToolStripDrawing.Height)
        ' A fresh Collection replaces any previous list, so the seven entries are not duplicated
        ' on repeat calls.
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection = New Collection
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem1())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem2())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem3())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem4())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem5())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem6())
        MainWindow.Ribbon.PanelDrawing.MoreButtonCollection.Add(StringTable.GetMoreDrawItem7())
        MainWindow.Ribbon.PanelDrawing._MoreButton = True
        MainWindow.Ribbon.ToolStripModify.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripModify.Width += 200
        MainWindow.Ribbon.ToolStripModify.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripModify.Width, MainWindow.Ribbon.ToolStripModify.Height)
        MainWindow.Ribbon.ToolStripLayer.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripLayer.Width += 200
        MainWindow.Ribbon.ToolStripLayer.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripLayer.Width, MainWindow.Ribbon.ToolStripLayer.Height)
        MainWindow.Ribbon.ToolStripProperties.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripProperties.Width += 200
        MainWindow.Ribbon.ToolStripProperties.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripProperties.Width, MainWindow.Ribbon.ToolStripProperties.Height)
        MainWindow.Ribbon.ToolStripAnnotation.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripAnnotation.Width += 200
        MainWindow.Ribbon.ToolStripAnnotation.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripAnnotation.Width, MainWindow.Ribbon.ToolStripAnnotation.Height)
        ' The Annotation panel gets a two-entry list the same way.
        MainWindow.Ribbon.PanelAnnotation.MoreButtonCollection = New Collection
        MainWindow.Ribbon.PanelAnnotation.MoreButtonCollection.Add(StringTable.CachedString379())
        MainWindow.Ribbon.PanelAnnotation.MoreButtonCollection.Add(StringTable.GetMoreAnnotationItem2())
        MainWindow.Ribbon.PanelAnnotation._MoreButton = True
        MainWindow.Ribbon.ToolStripInsert.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsert.Width += 200
        MainWindow.Ribbon.ToolStripInsert.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsert.Width, MainWindow.Ribbon.ToolStripInsert.Height)
        MainWindow.Ribbon.ToolStripClipboard.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripClipboard.Width += 200
        MainWindow.Ribbon.ToolStripClipboard.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripClipboard.Width, MainWindow.Ribbon.ToolStripClipboard.Height)
    End Sub
    ''' <summary>
    ''' Lays out the Insert-style tab with five panels using the same restore-or-default pattern as
    ''' LayoutMainPanels. Here the strips are styled after the panels are placed, and only three of
    ''' the five strips are walked.
    ''' </summary>
    Public Sub LayoutInsertPanels()
        MainWindow.Ribbon.PanelInsertInsert.initialSize(MainWindow.Ribbon.ToolStripInsertBlock, 0, 97, StringTable.CachedString1578(), StringTable.CachedString1579(), My.Resources.GetBitmap55())
        ' This panel passes the same StringTable value as both its name and its title.
        MainWindow.Ribbon.PanelInsertReference.initialSize(MainWindow.Ribbon.ToolStripInsertReference, 0, 97, StringTable.CachedString1580(), StringTable.CachedString1580(), My.Resources.GetBitmap44())
        MainWindow.Ribbon.PanelInsertBlockDef.initialSize(MainWindow.Ribbon.ToolStripInsertBlockDef, 0, 97, StringTable.CachedString1581(), StringTable.CachedString1582(), My.Resources.GetBitmap55())
        MainWindow.Ribbon.PanelInsertDesignCenter.initialSize(MainWindow.Ribbon.ToolStripInsertDesignCenter, 0, 97, StringTable.CachedString1583(), StringTable.CachedString1584(), My.Resources.GetBitmap55())
        MainWindow.Ribbon.PanelInsertPlugin.initialSize(MainWindow.Ribbon.ToolStripInsertPlugin, 0, 97, StringTable.CachedString1585(), StringTable.CachedString1584(), My.Resources.GetBitmap55())
        ' A saved layout must hold exactly five entries to be replayed.
        Dim defPageIndex = 5
        CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab = CType(MainWindow.Ribbon.PageTabs, TabControl).TabPages(StringTable.CachedString1586())
        Dim tb = CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab
        tb.Controls.Clear()
        Dim index = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), tb.Name, StringTable.GetEmptyText())
        If index <> StringTable.GetEmptyText() AndAlso index.Split("|"c).Count() - 1 <> defPageIndex Then
            index = StringTable.GetEmptyText()
        End If

        ' Default path adds the five panels in a fixed order.
        If index = StringTable.GetEmptyText() Then
            With tb.Controls
                .Add(MainWindow.Ribbon.PanelInsertInsert)
                .Add(MainWindow.Ribbon.PanelInsertReference)
                .Add(MainWindow.Ribbon.PanelInsertBlockDef)
                .Add(MainWindow.Ribbon.PanelInsertDesignCenter)
                .Add(MainWindow.Ribbon.PanelInsertPlugin)
            End With
        Else
            Dim ss = index.Split("|"c)
            ' Same entry parsing as the main tab: six fields per entry, the trailing empty piece
            ' skipped, and unknown names ignored.
            For i As Integer = 0 To ss.Count() - 2
                Dim dizii As String() = ss(i).Split(";"c)
                Dim panelSiraNo As Integer = dizii(0)
                Dim panelrName As String = dizii(1)
                Dim panelPositionX As Integer = dizii(2)
                Dim panelPositionY As Integer = dizii(3)
                Dim panelwidth As Integer = dizii(4)
                Dim panelheight As Integer = dizii(5)
                Dim item As CustomPanel = Nothing
                Select Case panelrName
                    Case StringTable.CachedString1578() : item = MainWindow.Ribbon.PanelInsertInsert
                    Case StringTable.CachedString1580() : item = MainWindow.Ribbon.PanelInsertReference
                    Case StringTable.CachedString1581() : item = MainWindow.Ribbon.PanelInsertBlockDef
                    Case StringTable.CachedString1583() : item = MainWindow.Ribbon.PanelInsertDesignCenter
                    Case StringTable.CachedString1585() : item = MainWindow.Ribbon.PanelInsertPlugin
                End Select
                If item IsNot Nothing Then
                    tb.Controls.Add(item)
                    item.Tag = panelSiraNo & StringTable.GetString1076() & panelrName & StringTable.GetString1076() & panelPositionX & StringTable.GetString1076() & panelPositionY & StringTable.GetString1076() & panelwidth & StringTable.GetString1076() & panelheight
                    If panelPositionX = 0 Then item.FloatFormCreate(panelwidth, panelheight)
                End If
            Next
        End If
        ' Styling here repeats the per-strip steps of StyleMainPanels inline: renderer, width plus
        ' 200, and a matching background.
        MainWindow.Ribbon.ToolStripInsertBlock.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsertBlock.Width += 200
        MainWindow.Ribbon.ToolStripInsertBlock.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsertBlock.Width, MainWindow.Ribbon.ToolStripInsertBlock.Height)
        MainWindow.Ribbon.ToolStripInsertReference.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsertReference.Width += 200
        MainWindow.Ribbon.ToolStripInsertReference.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsertReference.Width, MainWindow.Ribbon.ToolStripInsertReference.Height)
        MainWindow.Ribbon.ToolStripInsertBlockDef.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsertBlockDef.Width += 200
        MainWindow.Ribbon.ToolStripInsertBlockDef.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsertBlockDef.Width, MainWindow.Ribbon.ToolStripInsertBlockDef.Height)
        MainWindow.Ribbon.ToolStripInsertDesignCenter.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsertDesignCenter.Width += 200
        MainWindow.Ribbon.ToolStripInsertDesignCenter.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsertDesignCenter.Width, MainWindow.Ribbon.ToolStripInsertDesignCenter.Height)
        MainWindow.Ribbon.ToolStripInsertPlugin.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripInsertPlugin.Width += 200
        MainWindow.Ribbon.ToolStripInsertPlugin.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripInsertPlugin.Width, MainWindow.Ribbon.ToolStripInsertPlugin.Height)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripInsertBlock)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripInsertBlockDef)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripInsertDesignCenter)
        ' Arranges the panels on the Insert-style tab, which is still the selected one.
        GeometryHelpers.panellerResize(CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab)
    End Sub
    ''' <summary>
    ''' Lays out the View-style tab with its palettes panel and forms panel; the forms panel uses
    ''' toolStrip2.
    ''' </summary>
    Public Sub LayoutViewPanels()
        MainWindow.Ribbon.PanelViewPalettes.initialSize(MainWindow.Ribbon.ToolStripViewPalettes, 0, 97, StringTable.CachedString1587(), StringTable.CachedString1587(), My.Resources.GetBitmap55())
        MainWindow.Ribbon.PanelForms.initialSize(MainWindow.Ribbon.toolStrip2, 0, 97, StringTable.CachedString1589(), StringTable.CachedString1589(), My.Resources.GetBitmap55())
        ' Only a saved value with exactly two entries, one per panel below, is restored. Otherwise
        ' the two default panels are placed.
        Dim defPageIndex = 2
        ' Selecting the tab first means tb below refers to this page.
        CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab = CType(MainWindow.Ribbon.PageTabs, TabControl).TabPages(StringTable.CachedString1588())
        Dim tb = CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab
        tb.Controls.Clear()
        Dim index = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), tb.Name, StringTable.GetEmptyText())
        If index <> StringTable.GetEmptyText() AndAlso index.Split("|"c).Count() - 1 <> defPageIndex Then
            index = StringTable.GetEmptyText()
        End If

        ' Default path adds both panels.
        If index = StringTable.GetEmptyText() Then
            With tb.Controls
                .Add(MainWindow.Ribbon.PanelViewPalettes)
                .Add(MainWindow.Ribbon.PanelForms)
            End With
        Else
            Dim ss = index.Split("|"c)
            For i As Integer = 0 To ss.Count() - 2
                Dim dizii As String() = ss(i).Split(";"c)
                Dim panelSiraNo As Integer = dizii(0)
                Dim panelrName As String = dizii(1)
                Dim panelPositionX As Integer = dizii(2)
                Dim panelPositionY As Integer = dizii(3)
                Dim panelwidth As Integer = dizii(4)
                Dim panelheight As Integer = dizii(5)
                Dim item As CustomPanel = Nothing
                Select Case panelrName
                    Case StringTable.CachedString1587() : item = MainWindow.Ribbon.PanelViewPalettes
                    Case StringTable.CachedString1589() : item = MainWindow.Ribbon.PanelForms
                End Select
                If item IsNot Nothing Then
                    tb.Controls.Add(item)
                    item.Tag = panelSiraNo & StringTable.GetString1076() & panelrName & StringTable.GetString1076() & panelPositionX & StringTable.GetString1076() & panelPositionY & StringTable.GetString1076() & panelwidth & StringTable.GetString1076() & panelheight
                    If panelPositionX = 0 Then item.FloatFormCreate(panelwidth, panelheight)
                End If
            Next
        End If
        ' Only the palettes strip is styled and walked here; toolStrip2 is left as designed.
        MainWindow.Ribbon.ToolStripViewPalettes.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripViewPalettes.Width += 200
        MainWindow.Ribbon.ToolStripViewPalettes.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripViewPalettes.Width, MainWindow.Ribbon.ToolStripViewPalettes.Height)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripViewPalettes)
        GeometryHelpers.panellerResize(CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab)
    End Sub
    ''' <summary>
    ''' Lays out the Format-style tab, which has a single panel.
    ''' </summary>
    Public Sub LayoutFormatPanels()
        MainWindow.Ribbon.PanelFormatFormat.initialSize(MainWindow.Ribbon.ToolStripFormatFormat, 0, 97, StringTable.CachedString1590(), StringTable.CachedString1590(), My.Resources.GetBitmap55())

        ' A saved layout is accepted only with exactly one entry.
        Dim defPageIndex = 1
        CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab = CType(MainWindow.Ribbon.PageTabs, TabControl).TabPages(StringTable.CachedString1591())
        Dim tb = CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab
        tb.Controls.Clear()
        Dim index = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), tb.Name, StringTable.GetEmptyText())
        If index <> StringTable.GetEmptyText() AndAlso index.Split("|"c).Count() - 1 <> defPageIndex Then
            index = StringTable.GetEmptyText()
        End If

        If index = StringTable.GetEmptyText() Then
            tb.Controls.Add(MainWindow.Ribbon.PanelFormatFormat)
        Else
            Dim ss = index.Split("|"c)
            For i As Integer = 0 To ss.Count() - 2
                Dim dizii As String() = ss(i).Split(";"c)
                Dim panelSiraNo As Integer = dizii(0)
                Dim panelrName As String = dizii(1)
                Dim panelPositionX As Integer = dizii(2)
                Dim panelPositionY As Integer = dizii(3)
                Dim panelwidth As Integer = dizii(4)
                Dim panelheight As Integer = dizii(5)
                Dim item As CustomPanel = Nothing
                ' With one candidate panel, a single If replaces the Select Case used on the other
                ' tabs.
                If panelrName = StringTable.CachedString1590() Then item = MainWindow.Ribbon.PanelFormatFormat
                If item IsNot Nothing Then
                    tb.Controls.Add(item)
                    item.Tag = panelSiraNo & StringTable.GetString1076() & panelrName & StringTable.GetString1076() & panelPositionX & StringTable.GetString1076() & panelPositionY & StringTable.GetString1076() & panelwidth & StringTable.GetString1076() & panelheight
                    If panelPositionX = 0 Then item.FloatFormCreate(panelwidth, panelheight)
                End If
            Next
        End If
        ' The one Format strip gets the shared renderer, 200 extra pixels and a matching
        ' background.
        MainWindow.Ribbon.ToolStripFormatFormat.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripFormatFormat.Width += 200
        MainWindow.Ribbon.ToolStripFormatFormat.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripFormatFormat.Width, MainWindow.Ribbon.ToolStripFormatFormat.Height)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripFormatFormat)

        GeometryHelpers.panellerResize(CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab)
    End Sub
    ''' <summary>
    ''' Lays out the Output-style tab with print and export panels. Because it runs last in
    ''' InitializePanels, this tab stays selected afterwards.
    ''' </summary>
    Public Sub LayoutOutputPanels()
        MainWindow.Ribbon.PanelOutputPrint.initialSize(MainWindow.Ribbon.ToolStripOutputPrint, 0, 97, StringTable.CachedString1592(), StringTable.CachedString1592(), My.Resources.GetBitmap55())
        MainWindow.Ribbon.PanelOutputExport.initialSize(MainWindow.Ribbon.ToolStripOutputExport, 0, 97, StringTable.CachedString1593(), StringTable.CachedString1593(), My.Resources.GetBitmap55())

        ' Two entries are needed, one each for print and export.
        Dim defPageIndex = 2
        CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab = CType(MainWindow.Ribbon.PageTabs, TabControl).TabPages(StringTable.CachedString1594())
        Dim tb = CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab
        tb.Controls.Clear()
        Dim index = GetSetting(StringTable.GetString953(), StringTable.CachedString1575(), tb.Name, StringTable.GetEmptyText())
        If index <> StringTable.GetEmptyText() AndAlso index.Split("|"c).Count() - 1 <> defPageIndex Then
            index = StringTable.GetEmptyText()
        End If

        ' Default path adds print, then export.
        If index = StringTable.GetEmptyText() Then
            With tb.Controls
                .Add(MainWindow.Ribbon.PanelOutputPrint)
                .Add(MainWindow.Ribbon.PanelOutputExport)
            End With
        Else
            Dim ss = index.Split("|"c)
            For i As Integer = 0 To ss.Count() - 2
                Dim dizii As String() = ss(i).Split(";"c)
                Dim panelSiraNo As Integer = dizii(0)
                Dim panelrName As String = dizii(1)
                Dim panelPositionX As Integer = dizii(2)
                Dim panelPositionY As Integer = dizii(3)
                Dim panelwidth As Integer = dizii(4)
                Dim panelheight As Integer = dizii(5)
                Dim item As CustomPanel = Nothing
                Select Case panelrName
                    Case StringTable.CachedString1592() : item = MainWindow.Ribbon.PanelOutputPrint
                    Case StringTable.CachedString1593() : item = MainWindow.Ribbon.PanelOutputExport
                End Select
                If item IsNot Nothing Then
                    tb.Controls.Add(item)
                    item.Tag = panelSiraNo & StringTable.GetString1076() & panelrName & StringTable.GetString1076() & panelPositionX & StringTable.GetString1076() & panelPositionY & StringTable.GetString1076() & panelwidth & StringTable.GetString1076() & panelheight
                    If panelPositionX = 0 Then item.FloatFormCreate(panelwidth, panelheight)
                End If
            Next
        End If
        MainWindow.Ribbon.ToolStripOutputPrint.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripOutputPrint.Width += 200
        MainWindow.Ribbon.ToolStripOutputPrint.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripOutputPrint.Width, MainWindow.Ribbon.ToolStripOutputPrint.Height)
        MainWindow.Ribbon.ToolStripOutputExport.Renderer = GeometryHelpers.ColorClass
        MainWindow.Ribbon.ToolStripOutputExport.Width += 200
        MainWindow.Ribbon.ToolStripOutputExport.BackgroundImage = CreateGradientImage(MainWindow.Ribbon.ToolStripOutputExport.Width, MainWindow.Ribbon.ToolStripOutputExport.Height)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripOutputPrint)
        WalkToolStripItems(MainWindow.Ribbon.ToolStripOutputExport)
        ' Final resize for the Output-style tab.
        GeometryHelpers.panellerResize(CType(MainWindow.Ribbon.PageTabs, TabControl).SelectedTab)
    End Sub

    Public Structure PanelSlot
        Dim SlotX As Integer
        Dim SlotY As Integer
        Dim SlotName As String
        Dim SlotFlags As Integer
        Dim SlotTag As Object
    End Structure
    ''' <summary>
    ''' Returns a new 32-bit ARGB bitmap of w by h filled with light gray, used as a tool-strip
    ''' background. A width or height of 0 makes the Bitmap constructor throw ArgumentException.
    ''' </summary>
    Public Function CreateGradientImage(w As Integer, h As Integer) As Image
        Dim bit As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
        Dim rect As New Rectangle(0, 0, w, h)
        ' Both gradient end colors are (240, 240, 240), so the vertical gradient renders as one
        ' uniform color.
        Using penLazy0 As New Drawing2D.LinearGradientBrush(rect,
                                                          Color.FromArgb(240, 240, 240),
                                                          Color.FromArgb(240, 240, 240),
                                                          Drawing2D.LinearGradientMode.Vertical),
              graph As Graphics = Graphics.FromImage(bit)
            graph.FillRectangle(penLazy0, rect)
        End Using
        ' The Using block disposes only the brush and the Graphics; the bitmap itself goes to the
        ' caller, who owns it.
        Return bit
    End Function
    ''' <summary>
    ''' Visits every top-level item on the given strip and, for split and drop-down buttons, every
    ''' item in their drop-down lists.
    ''' </summary>
    Public Sub WalkToolStripItems(butonToolStrip As ToolStrip)
        For Each buton In butonToolStrip.Items
            ' GetType() Is compares exact runtime types, so an item whose class derives from one
            ' of these three types matches none of the branches.
            If buton.GetType() Is GetType(ToolStripButton) Then
            End If
            If buton.GetType() Is GetType(ToolStripSplitButton) Then
                ' buton is typed Object, so DropDownItems is resolved by late binding at run time.
                For Each altButon In buton.DropDownItems
                Next
            End If
            If buton.GetType() Is GetType(ToolStripDropDownButton) Then
                For Each altButon In buton.DropDownItems
                Next
            End If

        Next
    End Sub
End Module
End Namespace
