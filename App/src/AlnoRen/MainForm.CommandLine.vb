' Connects the command-line input box, status-bar toggle tooltips, ribbon button highlights, tab
' switching and project file helpers to the shared main form reached through RibbonSetup.MainForm.
' When Enter is pressed in DrawingMode 0, the typed text is looked up as a command name. In any
' other mode it is forwarded to the running command through KomutDetayaGonder. Clicking a
' highlighted word in the command history forwards that option the same way. Tab changes depend on
' OnTabSelecting, on Deselected, saving the viewport and _lastTabName before OnTabSelectionChanged
' restores and redraws on SelectedIndexChanged, which WinForms raises afterwards. One shared
' _highlightEnabled flag drives every highlight paint handler.
Option Compare Text

Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows a 2-second balloon for the polar button: its title comes from the button, and its text
    ''' is a prefix plus one of two state strings picked by MainForm.POLAR. The point is built in
    ''' StatusStrip coordinates, with x at the button's left edge and y at the button height plus 50
    ''' above the strip. The form's Left and Top are then subtracted, because Show treats the point
    ''' as relative to this form. For a 20-pixel-high button, y starts 70 pixels above the strip.
    ''' </summary>
    Private Sub ShowPolarTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        If (RibbonSetup.MainForm IsNot Nothing) Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = PolarButton.ToolTipText
            GetHelpToolTip().Show(StringTable.StringAt2572() & IIf(RibbonSetup.MainForm.POLAR, StringTable.StringAt2567(), StringTable.StringAt2568()), Me, StatusStrip.PointToScreen(New System.Drawing.Point(PolarButton.Bounds.Left - Left, 0 - PolarButton.Bounds.Height - 50 - Top)), 2000)
        End If
    End Sub

    ''' <summary>
    ''' Same balloon layout as ShowPolarTooltip, with the state string picked by MainForm.OTRACK.
    ''' </summary>
    Private Sub ShowOTrackTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        If (RibbonSetup.MainForm IsNot Nothing) Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = OtrackButton.ToolTipText
            GetHelpToolTip().Show(StringTable.StringAt2573() & IIf(RibbonSetup.MainForm.OTRACK, StringTable.StringAt2567(), StringTable.StringAt2568()), Me, StatusStrip.PointToScreen(New System.Drawing.Point(OtrackButton.Bounds.Left - Left, 0 - OtrackButton.Bounds.Height - 50 - Top)), 2000)
        End If
    End Sub

    ''' <summary>
    ''' Same balloon layout, anchored on the OSNAP button, with the state string picked by
    ''' MainForm.OSNAP.
    ''' </summary>
    Private Sub ShowOSnapTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        If (RibbonSetup.MainForm IsNot Nothing) Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = GetToolOSNAP().ToolTipText
            GetHelpToolTip().Show(StringTable.StringAt2574() & IIf(RibbonSetup.MainForm.OSNAP, StringTable.StringAt2567(), StringTable.StringAt2568()), Me, StatusStrip.PointToScreen(New System.Drawing.Point(GetToolOSNAP().Bounds.Left - Left, 0 - GetToolOSNAP().Bounds.Height - 50 - Top)), 2000)
        End If
    End Sub

    ''' <summary>
    ''' Same balloon layout, anchored on the line-weight button, with the state string picked by
    ''' MainForm.ShowLineWeight.
    ''' </summary>
    Private Sub ShowLineWeightTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        If (RibbonSetup.MainForm IsNot Nothing) Then
            GetHelpToolTip().IsBalloon = True
            GetHelpToolTip().ToolTipTitle = GetToolLwtButton().ToolTipText
            GetHelpToolTip().Show(StringTable.StringAt2575() & IIf(RibbonSetup.MainForm.ShowLineWeight, StringTable.StringAt2567(), StringTable.StringAt2568()), Me, StatusStrip.PointToScreen(New System.Drawing.Point(GetToolLwtButton().Bounds.Left - Left, 0 - GetToolLwtButton().Bounds.Height - 50 - Top)), 2000)
        End If
    End Sub

    ''' <summary>
    ''' This and the seven hide handlers after it all dismiss the one shared help tooltip on this
    ''' form, so any of them closes whichever balloon is showing.
    ''' </summary>
    Private Sub HidePolarTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideOTrackTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideOSnapTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideLineWeightTooltip(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideTooltipFirst(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideTooltipSecond(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideTooltipThird(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    Private Sub HideTooltipFourth(ByVal df As Object, ByVal dg As System.EventArgs)
        GetHelpToolTip().Hide(Me)
    End Sub

    ''' <summary>
    ''' Putting the caret at the end when the mouse enters makes new typing append to the command
    ''' text instead of landing mid-line.
    ''' </summary>
    Private Sub MoveCaretToEnd(ByVal df As Object, ByVal dg As System.EventArgs) Handles CommandLine.MouseEnter
        CommandLine.SelectionStart = CommandLine.Text.Length
    End Sub

    ''' <summary>
    ''' Handles Enter and Escape in the command input box. Enter behaves differently for text
    ''' placement (2020), text editing (2023, 2024), idle (0) and every other drawing mode. Nothing
    ''' happens while MainForm is Nothing.
    ''' </summary>
    Sub TextBoxKomutGirisi_KeyDown(sender As Object, e As KeyEventArgs)


        If Not (RibbonSetup.MainForm Is Nothing) Then
            ' Once a command is running, autocomplete is switched off so that typed values are not
            ' completed as command names; this handler never turns it back on.
            If Not (RibbonSetup.MainForm.DrawingMode = 0) Then
                GetInputTextBox().AutoCompleteMode = AutoCompleteMode.None

            End If

            Select Case e.KeyCode
                Case Keys.Enter
                    Select Case RibbonSetup.MainForm.DrawingMode
                        ' Text placement mode. If EmptySetting equals the value the input box is
                        ' reset to, Enter commits the draft text and starts a new draft one line
                        ' further on. Otherwise the typed text goes to the running command.
                        Case 2020
                            If e.KeyCode = Keys.Enter Then
                                If (RibbonSetup.EmptySetting = StringTable.ClearedInputText()) Then
                                    ' The bounding box is refreshed before its corners are read,
                                    ' so the line offset reflects the draft's current content and
                                    ' rotation.
                                    RibbonSetup.MainForm.TaslakText.BBoxupdate()
                                    Dim corners(3) As ObjLib.Vector
                                    RibbonSetup.MainForm.TaslakText.GetRealBoundingBox(corners(0), corners(1), corners(2), corners(3))
                                    ' The offset runs along the direction from corners(3) toward
                                    ' corners(0) as returned by norm(), scaled by 1.5 times the
                                    ' font size. If norm() gives a unit vector, a font size of 10
                                    ' puts the next origin 15 units along that side.
                                    Dim lineOffset As ObjLib.Vector = RibbonSetup.MainForm.TaslakText.FontSize * 1.5 * (corners(0) - corners(3)).norm()
                                    DrawingCommands.CreateTextFromTaslak()
                                    ' The new origin comes from the draft's old origin, and the
                                    ' draft object is then reused for the next line with reset
                                    ' text and the mode set back to 2020.
                                    RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.TaslakText.Origin + lineOffset
                                    RibbonSetup.MainForm.DrawingMode_alt = 0
                                    RibbonSetup.MainForm.TaslakText.Origin = RibbonSetup.MainForm.newMousePt
                                    RibbonSetup.MainForm.TaslakText.textStr = StringTable.CachedString122()
                                    RibbonSetup.MainForm.DrawingMode = 2020
                                    RibbonSetup.EmptySetting = StringTable.CachedString633()
                                    CadCommandHelper.SetCommandLineText(StringTable.CommandSuffix(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.TextPromptKey()) & StringTable.TextPromptTail())
                                Else
                                    RibbonSetup.MainForm.KomutDetayaGonder(GetInputTextBox().Text)
                                    GetInputTextBox().Text = StringTable.ClearedInputText()
                                End If
                                ' Marking the key handled and returning keeps the general Enter
                                ' handling below from also running for this mode.
                                e.Handled = True
                                Return
                            End If

                        ' Commits the in-place text edit and releases the cursor timer. The field
                        ' is cleared after disposal so that no later code reuses a disposed timer.
                        Case 2023, 2024
                            If e.KeyCode = Keys.Enter Then
                                DrawingCommands.CommitTextEdit()
                                CadCommandHelper.CursorTimer.Dispose()
                                CadCommandHelper.CursorTimer = Nothing
                                e.Handled = True
                                Return
                            End If
                    End Select

                    ' In idle mode the upper-cased text is treated as a command. If it contains
                    ' the marker string, the part after the first "(" is used, with the
                    ' GetString1267 text removed and spaces trimmed.
                    If (RibbonSetup.MainForm.DrawingMode = 0) Then
                        Dim ddf As String = UCase(GetInputTextBox().Text)
                        If (ddf.Contains(StringTable.GetString734())) Then
                            GetInputTextBox().Text = StringTable.ClearedInputText()
                            CadCommandHelper.StartCommand(ddf.Split("("c)(1).Replace(StringTable.GetString1267(), StringTable.ClearedInputText()).Trim())
                        Else

                            ' The first registry entry whose Replacement or Name equals the typed
                            ' text wins, and its Replacement is always what gets started, so a
                            ' name and its replacement launch the same command. Option Compare
                            ' Text makes these = tests ignore case. If nothing matches, nothing
                            ' starts and the box keeps its text.
                            For Each hg As CadCommandHelper.CommandEntry In CadCommandHelper.CommandRegistry.Values
                                If (hg.Replacement = ddf) Then
                                    CadCommandHelper.StartCommand(hg.Replacement)
                                    Exit For
                                ElseIf (hg.Name = ddf) Then
                                    CadCommandHelper.StartCommand(hg.Replacement)
                                    Exit For
                                End If
                            Next
                        End If
                        e.Handled = True
                    Else
                        ' While a command is running, whatever was typed is passed to it unchanged
                        ' and the box is cleared for the next value.
                        RibbonSetup.MainForm.KomutDetayaGonder(GetInputTextBox().Text)
                        GetInputTextBox().Text = StringTable.ClearedInputText()
                        e.Handled = True

                    End If
                Case Keys.Escape
                    ' Escape is handed to the canvas key handler so that cancelling from the
                    ' command line behaves the same as pressing Escape on the drawing.
                    CanvasEventHandlers.OnKeyDown(sender, e)
                    e.Handled = True

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Assigning Text moves the caret, so its position is saved first and restored afterwards;
    ''' typing "lin" with the caret at 3 gives "LIN" with the caret still at 3.
    ''' </summary>
    Private Sub UppercaseCommandText(ByVal df As Object, ByVal dg As System.EventArgs)
        Dim caretPos As Integer = GetInputTextBox().SelectionStart
        GetInputTextBox().Text = UCase(GetInputTextBox().Text)
        GetInputTextBox().SelectionStart = caretPos
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over words that are clickable options and an I-beam elsewhere. A word
    ''' counts if it is in HighlightedWords as-is or with CommandSuffix appended. The cursor is only
    ''' assigned when it differs, which avoids resetting it on every mouse move.
    ''' </summary>
    Private Sub CommandLine_MouseMove(sender As Object, e As MouseEventArgs) Handles CommandLine.MouseMove
        If Not (RibbonSetup.MainForm Is Nothing) Then
            If CadCommandHelper.HighlightedWords.Count > 0 Then
                Dim tzr As String = CadCommandHelper.GetWordAtPosition(e.X, e.Y)



                If (tzr <> StringTable.ClearedInputText()) Then

                    If (CadCommandHelper.HighlightedWords.Contains(tzr) Or CadCommandHelper.HighlightedWords.Contains(tzr & StringTable.CommandSuffix())) Then


                        If Not (CommandLine.Cursor = Cursors.Hand) Then
                            CommandLine.Cursor = Cursors.Hand
                        End If
                    Else
                        If Not (CommandLine.Cursor = Cursors.IBeam) Then
                            CommandLine.Cursor = Cursors.IBeam
                        End If

                    End If
                Else
                    If Not (CommandLine.Cursor = Cursors.IBeam) Then
                        CommandLine.Cursor = Cursors.IBeam
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' On MouseUp over a highlighted word, the option is sent to the running command and focus goes
    ''' to the drawing. Any exception inside is swallowed, and the code after the Try always re-lays
    ''' out the command line and puts the caret at the end of the input box.
    ''' </summary>
    Private Sub CommandLineMouseClick(ByVal df As Object, ByVal dg As System.Windows.Forms.MouseEventArgs) Handles CommandLine.MouseUp
        Try

            Dim tzr As String = CadCommandHelper.GetWordAtPosition(dg.X, dg.Y)

            If (CadCommandHelper.HighlightedWords.Contains(tzr) Or CadCommandHelper.HighlightedWords.Contains(tzr & StringTable.CommandSuffix())) Then
                ' In mode 40001 a clicked option opens the select-similar settings window instead
                ' of being forwarded.
                If (RibbonSetup.MainForm.DrawingMode = 40001) Then

                    RibbonSetup.MainForm.ActiveGlControl.Focus()
                    RibbonSetup.MainForm.CursorChange()
                    ObjLib.GeometryHelpers.Select_Similar_Setting.showd()
                    Return
                Else

                    ' When EmptySetting equals GetString793, the whole word is forwarded.
                    ' Otherwise only its key is sent: two characters if it starts with a digit,
                    ' else one. So "2Points" sends "2P" and "Close" sends "C".
                    If (RibbonSetup.EmptySetting = StringTable.GetString793()) Then
                        RibbonSetup.MainForm.KomutDetayaGonder(tzr)
                        RibbonSetup.MainForm.ActiveGlControl.Focus()
                        RibbonSetup.MainForm.CursorChange()
                        Return

                    Else

                        If (IsNumeric(Microsoft.VisualBasic.Left(tzr, 1))) Then

                            RibbonSetup.MainForm.KomutDetayaGonder(Microsoft.VisualBasic.Left(tzr, 2))
                        Else
                            RibbonSetup.MainForm.KomutDetayaGonder(Microsoft.VisualBasic.Left(tzr, 1))
                        End If

                        RibbonSetup.MainForm.ActiveGlControl.Focus()
                        RibbonSetup.MainForm.CursorChange()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
        ' Runs whether or not the click was handled, so keyboard input stays in the command box
        ' after any click in the history.
        CadCommandHelper.LayoutCommandLine()
        GetInputTextBox().SelectionStart = GetInputTextBox().Text.Length
        GetInputTextBox().Focus()
    End Sub

    Private Sub ResetCommandState(ByVal df As Object, ByVal dg As System.EventArgs)
        ' Opens the command history window through CadCommandHelper, whatever the event arguments
        ' are.
        CadCommandHelper.ShowHistoryWindow()
    End Sub

    Private Sub RunStartupCommand(ByVal df As Object, ByVal dg As System.EventArgs)
        ClipboardActions.doc_Refresh(1)
    End Sub

    ''' <summary>
    ''' The title is re-read from RibbonSetup.StatusText each time the form is activated, so it
    ''' follows whatever status was set while another window had focus.
    ''' </summary>
    Private Sub SetWindowTitle(ByVal df As Object, ByVal dg As System.EventArgs) Handles Me.Activated
        Me.Text = RibbonSetup.StatusText
    End Sub

    Private Sub ResetDrawingState(ByVal df As Object, ByVal dg As System.EventArgs) Handles StretcVertexToolStripMenuItem.Click
        ' This menu click starts polyline drawing through DrawingCommands.BeginPolylineDrawing.
        DrawingCommands.BeginPolylineDrawing()
    End Sub

    ''' <summary>
    ''' cursorPt is the cursor in the menu's client coordinates, and farPt is the same screen point
    ''' moved right by the menu's width. The menu closes when either X test holds or, failing that,
    ''' either Y test holds, with a 15-pixel margin.
    ''' </summary>
    Private Sub CloseWhenCursorLeaves(ByVal df As Object, ByVal dg As System.EventArgs)
        Dim cursorPt As System.Drawing.Point = GetContextAddVertex().PointToClient(Cursor.Position)
        Dim farPt As System.Drawing.Point = GetContextAddVertex().PointToClient(New System.Drawing.Point(Cursor.Position.X + GetContextAddVertex().Width, Cursor.Position.Y))
        If (cursorPt.X < 15 Or farPt.X > 15) Then
            GetContextAddVertex().Close()
        ElseIf (cursorPt.Y < 15 Or farPt.Y > 15) Then
            GetContextAddVertex().Close()
        End If
    End Sub

    Private Sub StopDrawing(ByVal df As Object, ByVal dg As System.EventArgs) Handles LenghthenToolStripMenuItem.Click
        ' This menu click starts drawing through DrawingCommands.BeginAltPolylineDrawing.
        DrawingCommands.BeginAltPolylineDrawing()
    End Sub

    ''' <summary>
    ''' Restores the viewport for the newly selected tab and redraws if the previous or new tab is
    ''' one of two drawing tabs. Selecting the PositionTabName tab returns early, with no restore
    ''' and no redraw.
    ''' </summary>
    Private Sub OnTabSelectionChanged(ByVal df As Object, ByVal dg As System.EventArgs) Handles MainTabControl.SelectedIndexChanged
            If RibbonSetup.MainForm IsNot Nothing AndAlso Not (RibbonSetup.MainForm.activePage.activeViewPort Is Nothing) Then

                If Not (MainTabControl.SelectedTab Is Nothing) Then


                    If (MainTabControl.SelectedTab.Name = StringTable.PositionTabName()) Then

                        Return

                    ElseIf (MainTabControl.SelectedTab.Name = StringTable.GetString989()) Then
                        ' A zero X scale means no view was ever saved for this tab, so a default
                        ' view command is sent instead of restoring pan and scale.
                        If Not (RibbonSetup.MainForm.EnhTabActive_scalefac.X = 0) Then
                            RibbonSetup.MainForm.activePage.activeViewPort.PanPt = RibbonSetup.MainForm.EnhTabActive_panpt
                            RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor = RibbonSetup.MainForm.EnhTabActive_scalefac
                        Else
                            RibbonSetup.MainForm.KomutaGonder(StringTable.CachedString366())
                        End If

                        If Not (ENHObj Is Nothing) Then
                            ' ENHObj is late-bound. When its GetString1208 property is true, four
                            ' methods run and the flag is then set False, so they run once each
                            ' time the flag is set.
                            If (CallByName(ENHObj, StringTable.GetString1208(), CallType.Get)) Then


                                CallByName(ENHObj, StringTable.StringAt2576(), CallType.Method)
                                CallByName(ENHObj, StringTable.GetString822(), CallType.Method)
                                CallByName(ENHObj, StringTable.GetString1377(), CallType.Method)
                                CallByName(ENHObj, StringTable.GetString1375(), CallType.Method)

                                CallByName(ENHObj, StringTable.GetString1208(), CallType.Let, False)

                            End If
                        End If
                    Else
                        ' Every other tab shares one saved "real" pan and scale pair, again
                        ' skipped while its X scale is still zero.
                        If Not (RibbonSetup.MainForm.EnhTabActive_real_scalefac.X = 0) Then
                            RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor = RibbonSetup.MainForm.EnhTabActive_real_scalefac
                            RibbonSetup.MainForm.activePage.activeViewPort.PanPt = RibbonSetup.MainForm.EnhTabActive_real_panpt
                        End If
                    End If
                End If
                ' The viewport is applied after restoring so that pan and scale take effect before
                ' the cursor is refreshed and the drawing repainted.
                SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                RibbonSetup.MainForm.CursorChange()
                RibbonSetup.MainForm.cursorsizeupdate()
                ' _lastTabName is the tab just left, written by OnTabSelecting. Leaving one of the
                ' two named tabs, or entering one, rebuilds the draw list, repaints and saves the
                ' background image.
                If (_lastTabName = StringTable.GetString989() Or _lastTabName = StringTable.GetString1235()) Then
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If

                If (MainTabControl.SelectedTab.Name = StringTable.GetString989() Or MainTabControl.SelectedTab.Name = StringTable.GetString1235()) Then
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
            End If
    End Sub

    ''' <summary>
    ''' Runs when a tab is left and records its name plus the current pan and scale. The
    ''' GetString989 tab has its own slots, and all other tabs share the "real" slots that
    ''' OnTabSelectionChanged reads back. Nothing is saved while the form, page or viewport is
    ''' Nothing.
    ''' </summary>
    Private Sub OnTabSelecting(ByVal df As Object, ByVal dg As System.Windows.Forms.TabControlEventArgs) Handles MainTabControl.Deselected
        If Not (RibbonSetup.MainForm Is Nothing) AndAlso Not (RibbonSetup.MainForm.activePage Is Nothing) AndAlso Not (RibbonSetup.MainForm.activePage.activeViewPort Is Nothing) Then
            If Not IsNothing(dg.TabPage) Then
                _lastTabName = dg.TabPage.Name
                If (dg.TabPage.Name = StringTable.GetString989()) Then
                    RibbonSetup.MainForm.EnhTabActive_panpt = RibbonSetup.MainForm.activePage.activeViewPort.PanPt
                    RibbonSetup.MainForm.EnhTabActive_scalefac = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor

                Else
                    RibbonSetup.MainForm.EnhTabActive_real_scalefac = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor
                    RibbonSetup.MainForm.EnhTabActive_real_panpt = RibbonSetup.MainForm.activePage.activeViewPort.PanPt
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' When highlighting is on, paints a translucent blue fill (alpha 70 of 255) with an opaque
    ''' 1-pixel border over the whole button. A button tagged GetString1079 gets a darker fill.
    ''' Drawing starts at 0,0 because these Graphics belong to the button itself. Width-1 and
    ''' Height-1 keep the border inside, so a 24×24 button gets a rectangle covering pixels 0 to 23.
    ''' </summary>
    Private Sub PaintHighlightFirst(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetToolDrawCircleMore().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetToolDrawCircleMore().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same highlight as PaintHighlightFirst, sized and tag-tested on the circle button instead of
    ''' its "more" button.
    ''' </summary>
    Private Sub PaintHighlightSecond(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetToolDrawCircle().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetToolDrawCircle().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    ''' <summary>
    ''' Turning the shared flag on and invalidating both circle buttons makes the button and its
    ''' drop-down part repaint together as one highlighted unit.
    ''' </summary>
    Private Sub EnableHighlightOne(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolDrawCircle().Invalidate()
        GetToolDrawCircleMore().Invalidate()

    End Sub

    Private Sub EnableHighlightTwo(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolDrawCircle().Invalidate()
        GetToolDrawCircleMore().Invalidate()
    End Sub

    ''' <summary>
    ''' Clearing the flag and invalidating both buttons removes the highlight from the pair at once.
    ''' </summary>
    Private Sub DisableHighlightOne(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolDrawCircleMore().Invalidate()
        GetToolDrawCircle().Invalidate()
    End Sub

    Private Sub DisableHighlightTwo(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolDrawCircleMore().Invalidate()
        GetToolDrawCircle().Invalidate()

    End Sub

    ''' <summary>
    ''' Arc pair counterpart of EnableHighlightOne: it sets the shared flag and repaints both arc
    ''' buttons.
    ''' </summary>
    Private Sub EnableHighlightThree(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolDrawArc().Invalidate()
        GetToolDrawArcMore().Invalidate()

    End Sub

    Private Sub EnableHighlightFour(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolDrawArc().Invalidate()
        GetToolDrawArcMore().Invalidate()

    End Sub

    ''' <summary>
    ''' Same paint logic as the circle handlers, measured and tag-tested on the arc "more" button.
    ''' </summary>
    Private Sub PaintHighlightThird(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetToolDrawArcMore().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetToolDrawArcMore().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    ''' <summary>
    ''' Same paint logic, measured and tag-tested on the arc button.
    ''' </summary>
    Private Sub PaintHighlightFourth(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetToolDrawArc().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetToolDrawArc().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    ''' <summary>
    ''' Arc pair counterpart of the disable handlers: it clears the shared flag and repaints both
    ''' arc buttons.
    ''' </summary>
    Private Sub DisableHighlightThree(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolDrawArc().Invalidate()
        GetToolDrawArcMore().Invalidate()

    End Sub

    Private Sub DisableHighlightFour(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolDrawArc().Invalidate()
        GetToolDrawArcMore().Invalidate()

    End Sub

    ''' <summary>
    ''' Annotation-text pair counterpart: it sets the shared flag and repaints the text button and
    ''' its "more" button.
    ''' </summary>
    Private Sub EnableHighlightFive(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolAnnotationText().Invalidate()
        GetAnnotationTextMoreButton().Invalidate()

    End Sub

    ''' <summary>
    ''' Clears the shared flag and repaints both annotation-text buttons.
    ''' </summary>
    Private Sub DisableHighlightFive(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolAnnotationText().Invalidate()
        GetAnnotationTextMoreButton().Invalidate()

    End Sub

    ''' <summary>
    ''' Same paint logic, measured and tag-tested on the annotation-text button.
    ''' </summary>
    Private Sub PaintHighlightFifth(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetToolAnnotationText().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetToolAnnotationText().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    Private Sub EnableHighlightSix(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = True
        GetToolAnnotationText().Invalidate()
        GetAnnotationTextMoreButton().Invalidate()

    End Sub

    Private Sub DisableHighlightSix(ByVal df As Object, ByVal dg As System.EventArgs)
        _highlightEnabled = False
        GetToolAnnotationText().Invalidate()
        GetAnnotationTextMoreButton().Invalidate()

    End Sub

    ''' <summary>
    ''' Same paint logic, measured and tag-tested on the annotation-text "more" button.
    ''' </summary>
    Private Sub PaintHighlightSixth(ByVal df As Object, ByVal dg As System.Windows.Forms.PaintEventArgs)
        If (_highlightEnabled) Then
            Dim tf As Rectangle = GetAnnotationTextMoreButton().Bounds
            Dim drawpen As New Pen(Color.FromArgb(255, 29, 114, 243), 1)
            Dim fillcolor As Color = Color.FromArgb(70, 29, 114, 243)
            If (GetAnnotationTextMoreButton().Tag = StringTable.GetString1079()) Then

                fillcolor = Color.FromArgb(70, 19, 54, 150)
            End If

            Dim sb As New SolidBrush(fillcolor)
            dg.Graphics.FillRectangle(sb, 0, 0, tf.Width - 1, tf.Height - 1)
            dg.Graphics.DrawRectangle(drawpen, 0, 0, tf.Width - 1, tf.Height - 1)
        End If
    End Sub

    Private Sub RunHoveredCommand(ByVal df As Object, ByVal dg As System.EventArgs)
        ' Starts the command named by StringTable.HoveredCommandName, through the same
        ' StartCommand path the command line uses.
        CadCommandHelper.StartCommand(StringTable.HoveredCommandName())
    End Sub

    ''' <summary>
    ''' Right-clicking the drawing tabs shows a two-item menu. The items and their lambda handlers
    ''' are built only while the menu is empty, so later clicks reuse them and do not stack
    ''' duplicate handlers. The menu opens at the cursor, converted to this form's coordinates.
    ''' </summary>
    Private Sub OnRightClickMenu(ByVal df As Object, ByVal dg As System.Windows.Forms.MouseEventArgs) Handles TabDrawingForms.MouseDown
        If (dg.Button = Windows.Forms.MouseButtons.Right) Then
            If (_contextMenu.MenuItems.Count = 0) Then
                _contextMenu.MenuItems.Clear()
                Dim MenuItemPause As New System.Windows.Forms.MenuItem()
                MenuItemPause.Text = StringTable.CachedString1446()
                _contextMenu.MenuItems.Add(MenuItemPause)
                AddHandler MenuItemPause.Click,
                    Sub(ByVal cd As Object, ByVal ce As System.EventArgs)
                        CloseMatchingTabForm()
                    End Sub
                Dim menuScaleAlign As New System.Windows.Forms.MenuItem()
                menuScaleAlign.Text = StringTable.StringAt2577()
                _contextMenu.MenuItems.Add(menuScaleAlign)
                AddHandler menuScaleAlign.Click,
                    Sub(ByVal cd As Object, ByVal ce As System.EventArgs)
                        CloseOtherTabForms()
                    End Sub
            End If

            _contextMenu.Show(Me, PointToClient(Cursor.Position))
        End If
    End Sub

    Private Sub ShowRegisterForm(ByVal df As Object, ByVal dg As System.EventArgs)
        ' The deactivation flag is set before the registration dialog opens modally, so the dialog
        ' sees it from the start.
        ObjLib.GeometryHelpers.RegisterForm.Global_deaktivation = True
        ObjLib.GeometryHelpers.RegisterForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' In demo mode only the demo message is shown. Otherwise RibbonSetup.MainForm is saved to
    ''' Filename with the given layer name, and any save error is shown in a message box instead of
    ''' being raised.
    ''' </summary>
    Public Sub YeniFileCreate(ByVal Filename As String, ByVal doc As Object, ByVal katmanadi As String)
        If (demomode) Then
            DemoMessage()
        Else
            Try
                Dim bcz As New ObjLib.SaveFileClass1
                bcz.SaveFile(Filename, RibbonSetup.MainForm, katmanadi, False)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the project header before opening. The layout is an Integer length, that block, an
    ''' Integer header length and the header bytes. New Byte(n) holds n+1 elements and FileGet fills
    ''' the whole array, so a length of 10 reads 11 bytes. FileClose with no arguments closes every
    ''' file opened through FileOpen.
    ''' </summary>
    Public Sub YeniFilePlanlamaOpen(ByVal FileName As String)
        Try

            Dim version = My.Application.Info.Version.ToString()

            Dim FreeNr As Integer = FreeFile()
            FileOpen(FreeNr, FileName, OpenMode.Binary)
            Dim fileSize As Integer
            FileGet(FreeNr, fileSize) 'Read Envarsize from file header

            Dim fileContext As Byte() = New Byte(fileSize) {}
            FileGet(FreeNr, fileContext) 'Read ENVAR from file
            Dim headersize As Integer
            FileGet(FreeNr, headersize) 'Read headerSize from file header
            Dim fileheader As Byte() = New Byte(headersize) {}
            FileGet(FreeNr, fileheader)

            FileClose()
            ' The header is decoded as UTF-8 and split on CachedString426, and its first field is
            ' compared numerically with the application's major version. A file marked 4 opened by
            ' major version 3 is refused with a message instead of being read.
            Dim header As String() = Split(System.Text.Encoding.UTF8.GetString(fileheader), StringTable.CachedString426())
            If (Val(My.Application.Info.Version.Major.ToString()) < Val(header(0))) Then
                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.GetString1360()))
            Else
                DrawingCommands2.ReadProjectDrawing(FileName)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the first MDI child tagged CachedString1421 whose ProjeAdi equals FileName, updates
    ''' its file tab page and then closes it. Exit For stops after that first match, so any other
    ''' child with the same name stays open.
    ''' </summary>
    Public Sub YeniFilePlanlamaClose(ByVal FileName As String)
        Try
            For Each tcz As Form In Me.MdiChildren
                If (tcz.Tag = StringTable.CachedString1421()) Then
                    Dim fsd As Form1 = tcz
                    If (fsd.ProjeAdi = FileName) Then
                        fsd.FileTabPageUpdate(False, True)
                        fsd.Close()
                    Exit For
                    End If

                End If
        Next


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

''' <summary>
''' Builds a new, unshown document: a text style table holding only the default style at size 0,
''' then the default line types and a new page. CreateNewPage must run before activePage is used.
''' After createViewPort, activeViewPort is set to ViewPort(0) so that the document has a usable
''' view before it is returned.
''' </summary>
Public Function GetNewDoc() As Form1
        Dim DrawFileDoc As New Form1
        Dim GlobalDefaultText As Double = 0


        DrawFileDoc.TextStyles.Clear()
        Dim ts As New ObjLib.TextStylesInfo()
        ts.Name = StringTable.DefaultTextStyleName()
        ts.FontName = StringTable.CachedString1422()
        ts.FontSize = GlobalDefaultText
        ' The font object is looked up in GeometryHelpers.FontCollections by the same name stored
        ' in FontName, keeping the two fields in step.
        ts.AlnoRenFont = ObjLib.GeometryHelpers.FontCollections(StringTable.CachedString1422())
        DrawFileDoc.TextStyles.Add(StringTable.DefaultTextStyleName(), ts)
        ts = Nothing

        LayerDrawing.CreateDefaultLineTypes(DrawFileDoc)
        LayerDrawing.CreateNewPage(DrawFileDoc)

        DrawFileDoc.activePage.activeViewPortSay = 0 ' aktif görüntü noktasini atayalim
        DrawFileDoc.createViewPort(DrawFileDoc.activePage) ' Viewport kismini 1 e indirir

        DrawFileDoc.activePage.activeViewPort = DrawFileDoc.activePage.ViewPort(0)


        Return DrawFileDoc

    End Function

End Class
End Namespace
