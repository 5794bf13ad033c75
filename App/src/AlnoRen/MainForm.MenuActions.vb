' Handles the main form's menu, toolbar and ribbon events. Drawing-tool clicks and Menuentergirisi
' pick an action from the clicked item's tag and the current DrawingMode. Most handlers read and
' write shared state on RibbonSetup.MainForm, such as DrawingMode, Flag_Polyline,
' CadPolylinePoints and SecimKaresiCizilebilir. Handlers that change what is drawn follow up with
' CizimListUpdate, glControlPaint and savebackgroundimage. On shutdown, the Closing handler saves
' layout and settings before the Closed handler releases shared references and ends the
' application. Option Compare Text makes every Select Case on strings here case-insensitive.
Option Compare Text
Option Strict Off

Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports OpenTK.Graphics.OpenGL
Imports System.Runtime.InteropServices
Imports System.IO
Imports OpenTK.Graphics
Imports WeifenLuo.WinFormsUI.Docking
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Directory
Imports System.IO.Path
Imports Microsoft.Win32
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Dispatches a drawing-toolbar click on the item's Tag, which late binding compares as text. A
    ''' tag that matches no case does nothing.
    ''' </summary>
    Private Sub OnDrawToolClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        Select Case e.ClickedItem.Tag

            Case StringTable.LoadString1749()

                ' Shares its logic with the keyboard-style finish routine, so both entry points
                ' behave the same.
                Menuentergirisi()

            Case StringTable.LoadString1764()

                ' Flag_Polyline holds 30 only while this branch runs; it is reset to 0 after
                ' either inner case, whatever path was taken.
                RibbonSetup.MainForm.Flag_Polyline = 30

                Select Case RibbonSetup.MainForm.DrawingMode
                    Case 16
                        ' Needs more than three array elements. The array then grows by one, and
                        ' the new last element copies the location of index 1, not index 0. The
                        ' reset in Menuentergirisi leaves a single element at index 0 before any
                        ' point is appended. Example: Count 5 gives cc 4, so ReDim makes indexes
                        ' 0..5, and index 5 gets the location of index 1.
                        If RibbonSetup.MainForm.CadPolylinePoints.Count > 3 Then

                            Dim cc As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(cc + 1)

                            RibbonSetup.MainForm.CadPolylinePoints(cc + 1).Location = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            EntityCommands.ViewCount = 1
                            ' Late-bound call that reads a property of setcadclass3d and invokes a
                            ' method on the result; both names come from StringTable. ViewCount is
                            ' set to 1 just before it.
                            CallByName(CallByName(setcadclass3d, StringTable.StringAt2529(), CallType.Get), StringTable.StringAt2530(), CallType.Method)
                        End If

                    Case Else
                        CadCommandHelper.DispatchDrawingCommand()
                End Select

                RibbonSetup.MainForm.Flag_Polyline = 0
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            Case StringTable.PolylineLineTag()

                RibbonSetup.MainForm.Flag_Polyline = 10

            Case StringTable.PolylineArcTag()

                RibbonSetup.MainForm.Flag_Polyline = 20

            Case StringTable.CloseTubeTag()
                ' Assigns the vector (-10000, -10000) to a late-bound property of TesisatObj, but
                ' only when that object exists.
                If Not (TesisatObj Is Nothing) Then


                    CallByName(TesisatObj, StringTable.TubeEndPointName(), CallType.Let, New Vector(-10000, -10000))

                End If
                ' Drops the last point only while at least three elements remain, so indexes 0 and
                ' 1 are never removed. Example: Count 4 is shrunk to upper bound 2, and
                ' PolyLineSonSegment becomes the location of index 2.
                If RibbonSetup.MainForm.CadPolylinePoints.Count - 1 > 1 Then
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                    RibbonSetup.MainForm.PolyLineSonSegment = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
                    ' A bulge of 0 marks a straight segment. The mode therefore continues with 10
                    ' after a straight last segment and 20 after a curved one.
                    If RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Bulge = 0 Then
                        RibbonSetup.MainForm.Flag_Polyline = 10

                    Else
                        RibbonSetup.MainForm.Flag_Polyline = 20

                    End If
                End If

            Case StringTable.LoadString1753()
                ' Mode 1 wraps the dispatch with Flag_Polyline 60 and resets it to 0 afterwards.
                ' Mode 1506 hands off to the array form, and any other mode starts the command
                ' from StringTable.
                Select Case RibbonSetup.MainForm.DrawingMode
                    Case 1
                        RibbonSetup.MainForm.Flag_Polyline = 60
                        CadCommandHelper.DispatchDrawingCommand()
                        RibbonSetup.MainForm.Flag_Polyline = 0
                    Case 1506
                        ObjLib.GeometryHelpers.Arrayform.arrayclosebutton()
                    Case Else
                        CadCommandHelper.StartCommand(StringTable.ContinueCommand())
                End Select
        End Select

    End Sub

    ''' <summary>
    ''' Finishes or confirms the current operation according to DrawingMode. It is public, so other
    ''' code can trigger the same behaviour as the toolbar tag that calls it.
    ''' </summary>
    Public Sub Menuentergirisi()
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 1
                RibbonSetup.MainForm.Flag_Polyline = 60
                CadCommandHelper.DispatchDrawingCommand()
                RibbonSetup.MainForm.Flag_Polyline = 0
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            Case 4
                ' Appends newMousePt as a new vertex: ReDim to upper bound Count adds exactly one
                ' element. Example: Count 3 gives indexes 0..3, and the point lands at index 3.
                Dim polylineVertexCount As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(polylineVertexCount)
                RibbonSetup.MainForm.CadPolylinePoints(polylineVertexCount).Location = RibbonSetup.MainForm.newMousePt
                CadCommandHelper.DispatchDrawingCommand()

            Case 51
                ' Same Flag_Polyline 60-then-0 bracket as mode 1, but the point placement goes
                ' through PlaceDirekOnProfile instead of the generic dispatcher.
                RibbonSetup.MainForm.Flag_Polyline = 60
                DrawingCommands.PlaceDirekOnProfile()
                RibbonSetup.MainForm.Flag_Polyline = 0
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            Case 2, 3, 300, 301
                RibbonSetup.MainForm.Flag_Polyline = 60
                CadCommandHelper.DispatchDrawingCommand()
                RibbonSetup.MainForm.Flag_Polyline = 0
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            Case 1501
                CadCommandHelper.HandleCommand(StringTable.DefaultCommandText())

            Case 2090
                DrawingCommands.AddPolylineArea()

            Case 1506
                ObjLib.GeometryHelpers.Arrayform.arraybitirButton()

            Case Else
                If RibbonSetup.MainForm.DrawingMode = 2090 Then
                    DrawingCommands.AddPolylineArea()

                ElseIf RibbonSetup.MainForm.DrawingMode = 1523 Then
                    ' Deletes the selection, then returns to DrawingMode 0 so the next input is
                    ' not treated as part of this command.
                    CommandCleanup.DeleteSelectedEntities()
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    RibbonSetup.MainForm.DrawingMode = 0

                ElseIf RibbonSetup.MainForm.DrawingMode = 1513 Then
                    CadCommandHelper.StartCommand(StringTable.CachedString434())
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    RibbonSetup.MainForm.DrawingMode = 0

                Else
                    ' With no special mode active, the result depends on RibbonSetup.EmptySetting.
                    ' The pending value is swapped for the cleared value before the default
                    ' command runs. The next two values run the default command but keep
                    ' DrawingMode.
                    Select Case RibbonSetup.EmptySetting
                        Case StringTable.PendingEditCommand()
                            RibbonSetup.EmptySetting = StringTable.ClearedEditCommand()
                            CadCommandHelper.HandleCommand(StringTable.DefaultCommandText())
                            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                        Case StringTable.CachedString428(), StringTable.CachedString567()
                            CadCommandHelper.HandleCommand(StringTable.DefaultCommandText())
                            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                        Case Else
                            ' Full reset: both mode fields go to 0, and the point array goes back
                            ' to a single element at index 0 before the default command runs.
                            RibbonSetup.MainForm.DrawingMode = 0
                            RibbonSetup.MainForm.DrawingMode_alt = 0
                            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
                            CadCommandHelper.HandleCommand(StringTable.DefaultCommandText())
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Double-clicking the tab strip switches it between 124 and 23 pixels. When ribbongizlemode is
    ''' set, it always expands and clears the flag. Otherwise a height of 124 collapses and sets the
    ''' flag, and any other height expands.
    ''' </summary>
    Private Sub ToggleRibbonHeight(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainTabControl.MouseDoubleClick

        If ribbongizlemode = True Then
            MainTabControl.Height = 124
            ribbongizlemode = False
            Exit Sub
        End If

        If MainTabControl.Height = 124 Then
            MainTabControl.Height = 23
            ribbongizlemode = True
        Else
            MainTabControl.Height = 124
            ribbongizlemode = False
        End If

    End Sub
    ''' <summary>
    ''' Expands a collapsed ribbon on focus but leaves ribbongizlemode True. The next double-click
    ''' then only clears the flag, and a second double-click collapses the ribbon again.
    ''' </summary>
    Private Sub RestoreRibbonHeight(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainTabControl.Enter
        If ribbongizlemode = True Then
            MainTabControl.Height = 124
        End If
    End Sub

    ''' <summary>
    ''' Closing the form raises the Closing and then the Closed handlers further down, so settings
    ''' are saved and resources released through this path too.
    ''' </summary>
    Public Sub exitProg()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Matches on the item's Text, not its Tag. The last listed text, and any unmatched text,
    ''' leaves PolarIncrementAngle unchanged.
    ''' </summary>
    Private Sub SetPolarIncrementAngle(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        Select Case e.ClickedItem.Text

            Case StringTable.LoadString1843()
                RibbonSetup.MainForm.PolarIncrementAngle = 45

            Case StringTable.LoadString1841()
                RibbonSetup.MainForm.PolarIncrementAngle = 90

            Case StringTable.LoadString1845()
                RibbonSetup.MainForm.PolarIncrementAngle = 30

            Case StringTable.LoadString1847()
                RibbonSetup.MainForm.PolarIncrementAngle = 22.5

            Case StringTable.LoadString1849()
                RibbonSetup.MainForm.PolarIncrementAngle = 18

            Case StringTable.LoadString1851()
                RibbonSetup.MainForm.PolarIncrementAngle = 15

            Case StringTable.LoadString1853()
                RibbonSetup.MainForm.PolarIncrementAngle = 10

            Case StringTable.GetString1243()
                RibbonSetup.MainForm.PolarIncrementAngle = 5

            Case StringTable.LoadString1857()

        End Select
    End Sub

    ''' <summary>
    ''' In demo mode it shows a message and returns. Otherwise it reuses the preview window only
    ''' while it is visible; a missing or hidden one is replaced by a new instance. Any failure is
    ''' shown in a message box.
    ''' </summary>
    Public Sub printprevshow()

        If demomode Then
            DemoMessage()
            Exit Sub
        End If

        Try

            If ActivePrintPrev Is Nothing Then
                ActivePrintPrev = New PrintPreview
            End If

            If Not ActivePrintPrev.Visible Then
                ActivePrintPrev = New PrintPreview
            End If

            ActivePrintPrev.Show(Me)

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub AlignRightPanel(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Puts the menu strip's right edge 30 pixels inside the form's width. Example: width 1200
        ' with a 300-pixel strip gives Left 870.
        GetMainMenuStrip().Left = Me.Width - GetMainMenuStrip().Width - 30

    End Sub

    ''' <summary>
    ''' Moves each selected entity one place toward index 0 in its layer's CollectionEntities.
    ''' Entities are stored as GCHandle pointers and resolved with GCHandle.FromIntPtr. Example:
    ''' index 3 is removed and reinserted at 2. Index 0 or not found is left alone.
    ''' </summary>
    Private Sub MoveEntitiesBackward(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itm As System.Collections.Generic.List(Of IntPtr).Enumerator
        Try
            itm = RibbonSetup.MainForm.activePage.SecilenCizgiler.GetEnumerator
            Do While itm.MoveNext

                Dim eByRef As Entity = GCHandle.FromIntPtr(itm.Current).Target

                Dim currentindex As Integer = eByRef._Layer.CollectionEntities.IndexOf(eByRef.Handle)

                If currentindex > 0 Then

                    eByRef._Layer.CollectionEntities.Remove(eByRef.Handle)

                    If currentindex > 0 Then

                        eByRef._Layer.CollectionEntities.Insert(currentindex - 1, eByRef.Handle)

                    End If

                End If

            Loop
        Finally
            ' Disposes the list enumerator even if resolving an entity throws. The exception still
            ' propagates, and the refresh below is then skipped.
            itm.Dispose()
        End Try

        ' Rebuilds the draw list, repaints and stores the background once, after all entities have
        ' moved.
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

    End Sub

    ''' <summary>
    ''' Moves every selected entity to index 0. Entities are handled in selection order, so the last
    ''' one processed ends up first. Example: selecting A then B leaves B at 0 and A at 1.
    ''' </summary>
    Private Sub SendEntitiesToBack(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itm As System.Collections.Generic.List(Of IntPtr).Enumerator
        Try
            itm = RibbonSetup.MainForm.activePage.SecilenCizgiler.GetEnumerator
            Do While itm.MoveNext

                Dim eByRef As Entity = GCHandle.FromIntPtr(itm.Current).Target

                Dim currentindex As Integer = eByRef._Layer.CollectionEntities.IndexOf(eByRef.Handle)

                If currentindex > 0 Then

                    eByRef._Layer.CollectionEntities.Remove(eByRef.Handle)
                    eByRef._Layer.CollectionEntities.Insert(0, eByRef.Handle)
                End If

            Loop
        Finally
            itm.Dispose()
        End Try

        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

    End Sub

    ''' <summary>
    ''' Swaps each selected entity with its next neighbour. After Remove, Count has dropped by one,
    ''' so an entity that was already last fails the inner test and goes back to the end. Example:
    ''' with Count 5, index 2 moves to 3, while index 4 is reinserted at 4.
    ''' </summary>
    Private Sub MoveEntitiesForward(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itm As System.Collections.Generic.List(Of IntPtr).Enumerator
        Try
            itm = RibbonSetup.MainForm.activePage.SecilenCizgiler.GetEnumerator
            Do While itm.MoveNext


                Dim eByRef As Entity = GCHandle.FromIntPtr(itm.Current).Target

                Dim currentindex As Integer = eByRef._Layer.CollectionEntities.IndexOf(eByRef.Handle)

                If currentindex <> eByRef._Layer.CollectionEntities.Count Then


                    eByRef._Layer.CollectionEntities.Remove(eByRef.Handle)

                    If currentindex < eByRef._Layer.CollectionEntities.Count Then
                        eByRef._Layer.CollectionEntities.Insert(currentindex + 1, eByRef.Handle)
                    Else
                        eByRef._Layer.CollectionEntities.Insert(currentindex, eByRef.Handle)
                    End If
                End If

            Loop
        Finally
            itm.Dispose()
        End Try

        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()


    End Sub

    ''' <summary>
    ''' Removes each selected entity and appends it at the end of its layer list. The last entity
    ''' processed in selection order ends up last.
    ''' </summary>
    Private Sub BringEntitiesToFront(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim itm As System.Collections.Generic.List(Of IntPtr).Enumerator
        Try
            itm = RibbonSetup.MainForm.activePage.SecilenCizgiler.GetEnumerator
            Do While itm.MoveNext


                Dim eByRef As Entity = GCHandle.FromIntPtr(itm.Current).Target

                Dim currentindex As Integer = eByRef._Layer.CollectionEntities.IndexOf(eByRef.Handle)

                If currentindex <> eByRef._Layer.CollectionEntities.Count Then
                    eByRef._Layer.CollectionEntities.Remove(eByRef.Handle)

                    eByRef._Layer.CollectionEntities.Insert(eByRef._Layer.CollectionEntities.Count, eByRef.Handle)


                End If

            Loop
        Finally
            itm.Dispose()
        End Try

        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

    End Sub

    ''' <summary>
    ''' The three coordinate-style handlers pass 0, 1 or 2 to KoordinatStyleChange, and do nothing
    ''' before MainForm exists.
    ''' </summary>
    Private Sub SetCoordinateStyleNone(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not RibbonSetup.MainForm Is Nothing Then

            RibbonSetup.MainForm.KoordinatStyleChange(0)

        End If

    End Sub

    Private Sub SetCoordinateStyleSecond(ByVal sender As System.Object, ByVal e As System.EventArgs)


        If Not RibbonSetup.MainForm Is Nothing Then

            RibbonSetup.MainForm.KoordinatStyleChange(1)

        End If

    End Sub
    Private Sub SetCoordinateStyleThird(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not RibbonSetup.MainForm Is Nothing Then

            RibbonSetup.MainForm.KoordinatStyleChange(2)

        End If

    End Sub
    ''' <summary>
    ''' Flips KoordinatStyleOFF on the active viewport only. No repaint is requested here.
    ''' </summary>
    Private Sub ToggleCoordinateStyleOff(ByVal sender As Object, ByVal e As System.EventArgs)


        If Not RibbonSetup.MainForm Is Nothing Then

            If RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyleOFF = False Then
                RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyleOFF = True
            Else
                RibbonSetup.MainForm.activePage.activeViewPort.KoordinatStyleOFF = False
            End If

        End If


    End Sub

    Public Sub ltypedialog()

        Dim newltypeForm As ObjLib.LineTypeForm

        newltypeForm = New ObjLib.LineTypeForm

        ' Centres the dialog horizontally on the cursor, 20 pixels below it. Example: cursor X 500
        ' and width 300 give Left 350. Int floors odd half-widths.
        newltypeForm.Location = New Point(CInt(System.Windows.Forms.Cursor.Position.X - Int(newltypeForm.Width / 2)), System.Windows.Forms.Cursor.Position.Y + 20)

        newltypeForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly after it returns.
        newltypeForm.Dispose()

    End Sub

    Public Sub layercombocolorupdate()

    End Sub

    Public Sub extention()
        Try


            ' CreateSubKey opens or creates three keys under HKEY_CLASSES_ROOT and writes string
            ' values into them. The second value holds the executable path plus a suffix, and the
            ' third holds the startup folder plus a suffix. Errors, such as lacking rights to
            ' write that hive, appear in a message box.
            Using key As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(StringTable.GetString1359())

                key.SetValue(StringTable.DefaultCommandText(), StringTable.CachedString527(), RegistryValueKind.String)
            End Using

            Using key2 As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(StringTable.StringAt2531())
                key2.SetValue(StringTable.DefaultCommandText(), Application.ExecutablePath & StringTable.StringAt2532(), RegistryValueKind.String)
            End Using

            Using key3 As RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey(StringTable.StringAt2533())
                key3.SetValue(StringTable.DefaultCommandText(), Application.StartupPath & StringTable.StringAt2534())
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public Sub registerproduct()
    End Sub

    ''' <summary>
    ''' Clears RibbonSetup.IsLocked whenever a mouse button is released over the tab control.
    ''' </summary>
    Private Sub OnCanvasMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainTabControl.MouseUp
        RibbonSetup.IsLocked = False
    End Sub
    ''' <summary>
    ''' Runs after the form has closed. The late-bound cleanup of RenderObject's two properties sits
    ''' in its own Try, so a failure there does not stop the reference clearing and Application.Exit
    ''' below.
    ''' </summary>
    Private Sub CleanupAndExit(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

        Try

            If RenderObject IsNot Nothing Then

                ' Reads two properties of RenderObject by name and calls the same named method on
                ' each. It is skipped when RenderObject is Nothing.
                CallByName(CallByName(RenderObject, StringTable.StringAt2535(), CallType.Get), StringTable.CachedString644(), CallType.Method)
                CallByName(CallByName(RenderObject, StringTable.StringAt2536(), CallType.Get), StringTable.CachedString644(), CallType.Method)

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try


            ' Drops the references and resets the flags held in shared GeometryHelpers fields
            ' before the application ends.
            PowerFlowObj = Nothing
            ENHObj = Nothing
            RenderObject = Nothing
            ObjLib.GeometryHelpers.AttributeForm = Nothing
            ObjLib.GeometryHelpers.BlockCathegories = Nothing
            ObjLib.GeometryHelpers.BlockDefinitionForm = Nothing
            ObjLib.GeometryHelpers.BlockManagerForm = Nothing
            ObjLib.GeometryHelpers.ColorDrawing = False
            ObjLib.GeometryHelpers.culture = Nothing
            ObjLib.GeometryHelpers.displayMilimeter = False
            ObjLib.GeometryHelpers.FontEdit1 = Nothing
            ObjLib.GeometryHelpers.formag = Nothing
            ObjLib.GeometryHelpers.HatchPatternsCollection = Nothing
            ObjLib.GeometryHelpers.ImageForm = Nothing
            ObjLib.GeometryHelpers.InsertForm = Nothing
            ObjLib.GeometryHelpers.MyKomutClass = Nothing
            ObjLib.GeometryHelpers.PolygonForm = Nothing
            ObjLib.GeometryHelpers.PropertyForm = Nothing
            ObjLib.GeometryHelpers.SembollerForm = Nothing

            ' Application.Exit closes any remaining forms and ends the message loop.
            Application.Exit()


        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub SetLayerComboTagToLayer(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The layer combo's Tag carries a string marker that these two handlers set and reset.
        ToolLayerLayerCombo.Tag = StringTable.StringAt2537()
    End Sub
    Private Sub ResetLayerComboTag(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToolLayerLayerCombo.Tag = StringTable.DefaultCommandText()
    End Sub
    ''' <summary>
    ''' Runs before Closed. When MainForm is Nothing it returns without saving. Errors are only
    ''' shown in a message box; e.Cancel is never set, so the close always proceeds.
    ''' </summary>
    Private Sub SaveSettingsOnClose(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try

            If (RibbonSetup.MainForm Is Nothing) Then Exit Sub

            ' The docking layout XML is written to the folder that holds the executable.
            Dim file2 As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), StringTable.GetString2374())

            dockPanel.SaveAsXml(file2)

            ' SaveSetting stores DYN as text in Visual Basic's per-user registry settings area.
            SaveSetting(StringTable.GetString953(), StringTable.CachedString1474(), StringTable.CachedString1475(), CStr(RibbonSetup.MainForm.DYN))

            ObjLib.GeometryHelpers.PanellerSave()
            ObjLib.GeometryHelpers.RegisterForm.GetRegisterInfo()
            licenceinfosave()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Public Sub licenceinfosave()
        Try

            ' Writes the entry at index 1 of EvaluationStructureCollection.
            ObjLib.GeometryHelpers.RegisterForm.writekey(ObjLib.GeometryHelpers.EvaluationStructureCollection(1))

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try
    End Sub

    Public Sub dockPaneRefresh()

        Try
            ' Any exception from showing the tooltips is silently ignored.
            CadCommandHelper.ShowCommandTooltips()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Each recognised tag flips one menu item's check mark. All eleven snap flags are then rebuilt
    ''' from the menu items, so those check marks decide the final OSNAP_MODES. Exceptions are
    ''' ignored.
    ''' </summary>
    Private Sub ToggleOsnapMode(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)

        Try

            Dim osnap_option As New ObjSnaps
            ' The new ObjSnaps is replaced at once by the current modes. The assignment at the end
            ' then writes the rebuilt flags back.
            osnap_option = RibbonSetup.MainForm.OSNAP_MODES

            Select Case e.ClickedItem.Tag

                Case StringTable.LoadString1779()

                    If EndPointMenuItem.Checked Then
                        EndPointMenuItem.Checked = False
                    Else
                        EndPointMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1783()

                    If MidpointMenuItem.Checked Then
                        MidpointMenuItem.Checked = False
                    Else
                        MidpointMenuItem.Checked = True
                    End If

                Case StringTable.GetString1168()

                    If CenterMenuItem.Checked Then
                        CenterMenuItem.Checked = False
                    Else
                        CenterMenuItem.Checked = True
                    End If

                Case StringTable.GetString1023()

                    If NodeMenuItem.Checked Then
                        NodeMenuItem.Checked = False
                    Else
                        NodeMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1801()

                    If QuadrantMenuItem.Checked Then
                        QuadrantMenuItem.Checked = False
                    Else
                        QuadrantMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1787()

                    If IntersectionMenuItem.Checked Then
                        IntersectionMenuItem.Checked = False
                    Else
                        IntersectionMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1794()

                    If ExtensionMenuItem.Checked Then
                        ExtensionMenuItem.Checked = False
                    Else
                        ExtensionMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1885()

                    If GetInsertionToolStripMenuItem().Checked Then
                        GetInsertionToolStripMenuItem().Checked = False
                    Else
                        GetInsertionToolStripMenuItem().Checked = True
                    End If

                Case StringTable.LoadString1809()

                    If PerpendicularMenuItem.Checked Then
                        PerpendicularMenuItem.Checked = False
                    Else
                        PerpendicularMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1890()

                    If GetTangentToolStripMenuItem().Checked Then
                        GetTangentToolStripMenuItem().Checked = False
                    Else
                        GetTangentToolStripMenuItem().Checked = True
                    End If

                Case StringTable.LoadString1819()

                    If NearestMenuItem.Checked Then
                        NearestMenuItem.Checked = False
                    Else
                        NearestMenuItem.Checked = True
                    End If

                Case StringTable.LoadString1895()

                    ' This tag toggles nothing: it opens the drawing-aids view with argument 2 and
                    ' closes the context menu, though the flags are still rewritten from the
                    ' unchanged check marks.
                    showDrawingAids(2)

                    OsnapContextMenu.Close()

            End Select

            osnap_option.Endpoint = EndPointMenuItem.Checked
            osnap_option.Midpoint = MidpointMenuItem.Checked
            osnap_option.Center = CenterMenuItem.Checked
            osnap_option.Node = NodeMenuItem.Checked
            osnap_option.Quadrant = QuadrantMenuItem.Checked
            osnap_option.Intersection = IntersectionMenuItem.Checked
            osnap_option.Extension = ExtensionMenuItem.Checked
            osnap_option.Insertion = GetInsertionToolStripMenuItem().Checked
            osnap_option.Perpendicular = PerpendicularMenuItem.Checked
            osnap_option.Tangent = GetTangentToolStripMenuItem().Checked
            osnap_option.Nearest = NearestMenuItem.Checked

            RibbonSetup.MainForm.OSNAP_MODES = osnap_option

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Toggles panning. The hand cursor is used while pan is on, and RibbonSetup.CurrentCursor is
    ''' restored when it is off. GlControlActive is cleared before the redraw sequence runs.
    ''' </summary>
    Public Sub pancontrol()

        Try

            If RibbonSetup.MainForm.pan = False Then
                RibbonSetup.MainForm.pan = True
                RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.MainForm.handcursor
            Else
                RibbonSetup.MainForm.pan = False
                RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
            End If

            RibbonSetup.MainForm.GlControlActive = False

            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.savebackgroundimage()

        Catch ex As Exception

        End Try


    End Sub

    Private Sub EnableOrbit(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            ' Only ever turns orbit on; nothing in this handler turns it off.
            RibbonSetup.MainForm.ORBIT = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub OnRightClickDrawingAids(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Opens the drawing-aids view with argument 0 only for a right-button click once MainForm
        ' exists. And evaluates both operands.
        If RibbonSetup.MainForm IsNot Nothing And e.Button = Windows.Forms.MouseButtons.Right Then
            showDrawingAids(0)
        End If
    End Sub

    Private Sub ToggleSnap(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            ' Flips SNAP and swaps the button bitmap to match. Unlike the grid toggle, it does not
            ' repaint.
            If RibbonSetup.MainForm.SNAP = False Then

                RibbonSetup.MainForm.SNAP = True

                SnapButton.Image = My.Resources.GetBitmap109()
            Else

                RibbonSetup.MainForm.SNAP = False

                SnapButton.Image = My.Resources.GetBitmap108()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToggleGrid(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            ' Flips GRID, swaps the button bitmap, then repaints and stores the background so the
            ' change shows at once.
            If RibbonSetup.MainForm.GRID = False Then

                RibbonSetup.MainForm.GRID = True

                GridButton.Image = My.Resources.GetBitmap38()

            Else

                RibbonSetup.MainForm.GRID = False

                GridButton.Image = My.Resources.GetBitmap37()

            End If

            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()

        Catch ex As Exception

        End Try

    End Sub


End Class
End Namespace
