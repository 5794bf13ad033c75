' Interprets one entry typed on the CAD command line as a coordinate, a polar offset, a bare
' distance or an option keyword, and applies it to the current drawing command. ProcessCommand
' first records and highlights the text, then parses w into a point cadpt and a distance
' duzMesafe, using the viewport pan, the last point of MainForm.CadPolylinePoints, the tracking
' point or a locked angle. It then branches on MainForm.DrawingMode and, inside a mode, on
' Flag_Polyline, RibbonSetup.EmptySetting and DrawingMode_alt. These act as step state shared with
' CadCommandHelper and the drawing modules. Many branches append to CadPolylinePoints, call
' HandleCommand or DispatchDrawingCommand and exit; the rest fall through to a closing history
' entry. Option Compare Text makes the = comparisons and string Select Case matches here
' case-insensitive.
Option Compare Text

Imports App.Resources
Imports ObjLib

Namespace App
Friend Module CommandProcessor
    ''' <summary>
    ''' Text shown in the prompt when mode 1527 receives the GetString795 keyword. The GetString798
    ''' and CachedString152 keywords replace it with CachedString270 or GetString801, and being
    ''' module-level it keeps that value across calls.
    ''' </summary>
    Public TextCommandMode$ = StringTable.GetString738

    ''' <summary>
    ''' Handles one submitted entry w in a fixed order: record and highlight the text, parse w into
    ''' cadpt and duzMesafe, clear temporary tracking, then branch on DrawingMode. Branches that
    ''' finish their step exit early, so only modes that fall through reach the closing history
    ''' entry and tooltip refresh. Double.Parse failures propagate to the caller, except in the
    ''' single-distance parse, which catches them.
    ''' </summary>
    Sub ProcessCommand(w$)

        ' Captured before w is parsed. Absolute X and Y typed as separate parts are later made
        ' relative to this pan offset by subtracting it.
        Dim MousePoint As Vector = RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan

        ' Trimming first means the prefix checks with Left(w, 1) see the first non-blank
        ' character.
        w = w.Trim


        ' The raw command-line text is highlighted and stored in KomutCollection before any branch
        ' can exit, so every entry is recorded even when it only changes a sub-state.
        CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

        RibbonSetup.MainForm.KomutCollection.Add(CadCommandHelper.GetCommandLineText())
        CadCommandHelper.ShowCommandTooltips()


        ' deg starts as a one-element array holding CachedString122, so code that reads deg(0)
        ' finds an element even when no split has run. Each split below reassigns it.
        Dim deg$() = {StringTable.CachedString122}
        ' A leading GetString739 is replaced everywhere in w, not only at the start. If
        ' CachedString635 then becomes the first character, the angle-lock check below still
        ' catches it, so both prefixes lead to the same lock.
        If Left(w, 1) = StringTable.GetString739 Then
            w = Replace(w, StringTable.GetString739, StringTable.CachedString122)
            deg = Split(w, StringTable.CachedString635, , CompareMethod.Text)
        End If

        ' A leading CachedString635 locks an angle. deg(1), the text after the first separator, is
        ' stored in ZoomFactor and IsCommandActive is set. A later bare distance is then laid out
        ' along this angle, in degrees, from the last polyline point. This entry adds no point
        ' itself.
        If Left(w, 1) = StringTable.CachedString635 Then
            deg = Split(w, StringTable.CachedString635, , CompareMethod.Text)
            CadCommandHelper.IsCommandActive = True
            CadCommandHelper.ZoomFactor = deg(1)
            CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString740) & StringTable.CachedString145)
            Exit Sub

        End If


        ' When CachedString145 is present, w is cut to the segment between the first and second
        ' colon before any parsing.
        If w.Contains(StringTable.CachedString145) Then w = w.Split(":")(1)
        ' Holds the point that the parsing steps below produce. Branches that read it later get
        ' whatever the matching parse step stored, and it keeps its initial value when no step
        ' applies.
        Dim cadpt As New Vector
        ' Relative polar entry with no GetString741: a distance, CachedString635, then an angle in
        ' degrees, placed from the last entry of CadPolylinePoints. A last point at (10, 0) with 5
        ' and 90 gives about (10, 5). The point is stored with X and Y only, and the method exits,
        ' so no mode branch, dispatch or history entry runs for this input.
        If w.Contains(StringTable.CachedString635) And Not w.Contains(StringTable.GetString741) Then
            w = Replace(w, StringTable.GetString741, StringTable.CachedString122, , , CompareMethod.Text)

            deg = Split(w, StringTable.CachedString635, , CompareMethod.Text)
            ' Both parts have CachedString426 swapped for CachedString425 before parsing, the same
            ' swap the coordinate parse below applies to each part.
            deg(0) = Replace(deg(0), StringTable.CachedString426, StringTable.CachedString425)
            deg(1) = Replace(deg(1), StringTable.CachedString426, StringTable.CachedString425)
            Dim angle As Double = Double.Parse(deg(1))
            ' The last index is read before the array grows, so the offset is always from the
            ' current final point. With only slot 0 present, that slot is the base.
            Dim cadpolylinePtCount As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
            cadpt.X = RibbonSetup.MainForm.CadPolylinePoints(cadpolylinePtCount).Location.X + CDbl(deg(0)) * Math.Cos(angle * Math.PI / 180)
            cadpt.Y = RibbonSetup.MainForm.CadPolylinePoints(cadpolylinePtCount).Location.Y + CDbl(deg(0)) * Math.Sin(angle * Math.PI / 180)
            ' ReDim Preserve keeps the existing points and adds one slot, which is filled in next.
            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(cadpolylinePtCount + 1)
            RibbonSetup.MainForm.CadPolylinePoints(cadpolylinePtCount + 1).Location = New Vector(cadpt.X, cadpt.Y)
            Exit Sub
        End If

        ' The split on CachedString425 decides the entry's shape. Two or three parts are
        ' coordinates and one part is a distance. Each part has CachedString426 swapped for
        ' CachedString425 before Double.Parse.
        deg = Split(w, StringTable.CachedString425, , CompareMethod.Text)
        ' Stays 0 unless a single part parses. Several mode branches below read it as the typed
        ' distance or width.
        Dim duzMesafe# = 0
        If deg.Count > 0 AndAlso Not deg Is Nothing Then
            ' X and Y are offset by MousePoint, the viewport pan, while a third part sets Z
            ' unchanged. Parts 10 and 20 with a pan of (2, 3) give (8, 17).
            If deg.Count > 1 Then
                cadpt.X = Double.Parse(Replace(deg(0), StringTable.CachedString426, StringTable.CachedString425)) - MousePoint.X
                cadpt.Y = Double.Parse(Replace(deg(1), StringTable.CachedString426, StringTable.CachedString425)) - MousePoint.Y
                If deg.Count > 2 Then
                    cadpt.Z = Double.Parse(Replace(deg(2), StringTable.CachedString426, StringTable.CachedString425))
                End If
            End If

            ' A single part that fails to parse is ignored and duzMesafe stays 0. That lets option
            ' keywords reach the mode branches without raising an exception here.
            If deg.Count = 1 Then
                Try
                    duzMesafe = Double.Parse(Replace(deg(0), StringTable.CachedString426, StringTable.CachedString425))
                Catch ex As Exception
                End Try
                ' With an angle locked by an earlier entry, the distance runs along ZoomFactor
                ' degrees from the last polyline point: last point (0, 0), angle 30 and distance
                ' 10 give about (8.66, 5). IsCommandActive is not cleared here, so the lock also
                ' applies to later distances.
                If CadCommandHelper.IsCommandActive Then
                    cadpt.X = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.X + duzMesafe * Math.Cos(CadCommandHelper.ZoomFactor * Math.PI / 180)
                    cadpt.Y = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.Y + duzMesafe * Math.Sin(CadCommandHelper.ZoomFactor * Math.PI / 180)
                Else
                    ' Without a locked angle, the distance follows the cursor. With more than one
                    ' tracking entry it runs from currentOTRACTPt toward newMousePt; otherwise it
                    ' runs from the last polyline point toward newMousePt. The unit direction is
                    ' scaled, so a base at (0, 0), a cursor at (3, 4) and a distance of 10 give
                    ' (6, 8, 0).
                    If RibbonSetup.MainForm.SecimOTracks.Count > 1 Then

                        Dim mouseVec As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt).norm
                        cadpt.X = RibbonSetup.MainForm.currentOTRACTPt.X + duzMesafe * mouseVec.X
                        cadpt.Y = RibbonSetup.MainForm.currentOTRACTPt.Y + duzMesafe * mouseVec.Y
                        cadpt.Z = RibbonSetup.MainForm.currentOTRACTPt.Z + duzMesafe * mouseVec.Z
                    ElseIf RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        Dim mouseVec As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location).norm
                        cadpt.X = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.X + duzMesafe * mouseVec.X
                        cadpt.Y = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.Y + duzMesafe * mouseVec.Y
                        cadpt.Z = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.Z + duzMesafe * mouseVec.Z
                    End If
                End If

            End If
        End If

        ' Whenever the temporary tracking mode is 1 or OTRACK is on, tracking is switched off and
        ' its points cleared. This happens after parsing and before the mode branches run.
        If RibbonSetup.MainForm.OTRACK_GECICI_mode = 1 Or RibbonSetup.MainForm.OTRACK = True Then
            RibbonSetup.MainForm.OTRACK_GECICI_mode = 0
            RibbonSetup.MainForm.OTrackPtler.Clear()
        End If

        ' DrawingMode selects the active command. Inside a mode, Flag_Polyline,
        ' RibbonSetup.EmptySetting and DrawingMode_alt hold the step the command has reached. Each
        ' keyword branch sets the next step and prompt, so the next call lands in a different
        ' branch.
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 2

                ' Mode 2 passes the raw trimmed text to RunEntityStep as a circle step, then falls
                ' through to the history entry at the end of the method.
                PolylineCommandModule.RunEntityStep(EntityType.Circle, w)

            Case 1, 3, 300, 301

                ' States 90 and 92 read the first width. In state 92 the typed value is doubled
                ' before it is stored, and state 92 shows half of the stored value. When w equals
                ' CachedString122, the previous WorldMinX and WorldMinY stay.
                If RibbonSetup.MainForm.Flag_Polyline = 90 Or RibbonSetup.MainForm.Flag_Polyline = 92 Then

                    If w <> StringTable.CachedString122 Then

                        ' Example: in state 92 an entry of 4 stores 8 in both WorldMinX and
                        ' WorldMinY, and the prompt then shows 4.
                        CadCommandHelper.WorldMinX = If(RibbonSetup.MainForm.Flag_Polyline = 92, duzMesafe * 2, duzMesafe)
                        CadCommandHelper.WorldMinY = If(RibbonSetup.MainForm.Flag_Polyline = 92, duzMesafe * 2, duzMesafe)
                    End If
                    If RibbonSetup.MainForm.Flag_Polyline = 90 Then
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString742 & Math.Round(CadCommandHelper.WorldMinY, 2).ToString & StringTable.CachedString427)

                    Else
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString743 & Math.Round(CadCommandHelper.WorldMinY / 2, 2).ToString & StringTable.CachedString427)

                    End If

                    ' WorldMinY is copied from WorldMinX after the prompt, so both widths match
                    ' before the state moves to 91, which reads the second width.
                    CadCommandHelper.WorldMinY = CadCommandHelper.WorldMinX
                    RibbonSetup.MainForm.Flag_Polyline = 91

                    ' Both widths of the last point receive the first width now. The second-width
                    ' step later overwrites only EndWidth.
                    Dim lastPtCountIndex As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    RibbonSetup.MainForm.CadPolylinePoints(lastPtCountIndex).StartWidth = CadCommandHelper.WorldMinY
                    RibbonSetup.MainForm.CadPolylinePoints(lastPtCountIndex).EndWidth = CadCommandHelper.WorldMinY
                    Exit Sub
                ElseIf RibbonSetup.MainForm.Flag_Polyline = 91 Or RibbonSetup.MainForm.Flag_Polyline = 93 Then

                    ' States 91 and 93 read the second width without doubling and return the
                    ' polyline to state 10. When w equals CachedString122, WorldMinY keeps the
                    ' value set at the first-width step, so the end width matches the start.
                    If w <> StringTable.CachedString122 Then

                        CadCommandHelper.WorldMinY = duzMesafe
                    End If

                    RibbonSetup.MainForm.Flag_Polyline = 10
                    ' Count - 1 > 2 means at least three points beyond slot 0. The prompt shown
                    ' differs between that case and fewer points.
                    If RibbonSetup.MainForm.CadPolylinePoints.Count - 1 > 2 Then
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString744))
                    Else
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString582) & StringTable.CachedString145)
                    End If

                    CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                    Dim lastPtCountIndex As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    RibbonSetup.MainForm.CadPolylinePoints(lastPtCountIndex).EndWidth = CadCommandHelper.WorldMinY
                    Exit Sub

                ElseIf w = StringTable.CachedString241 Or w = StringTable.CachedString653 Or w = StringTable.GetString745 Or w = StringTable.GetString746 Then

                    ' These four keywords finish the polyline. Just before DispatchDrawingCommand,
                    ' Flag_Polyline 10, or 0 (False compares as 0), becomes 70, and 20 becomes 80;
                    ' other values pass through unchanged.
                    If RibbonSetup.MainForm.Flag_Polyline = 10 Or RibbonSetup.MainForm.Flag_Polyline = False Then
                        RibbonSetup.MainForm.Flag_Polyline = 70

                    End If
                    If RibbonSetup.MainForm.Flag_Polyline = 20 Then
                        RibbonSetup.MainForm.Flag_Polyline = 80

                    End If

                    CadCommandHelper.DispatchDrawingCommand()
                    ' After dispatch the command is reset: flag and mode return to 0 and the point
                    ' list shrinks to slot 0 alone. The next command's first point therefore lands
                    ' at index 1, the index many branches read as the base point.
                    RibbonSetup.MainForm.Flag_Polyline = 0
                    RibbonSetup.MainForm.DrawingMode = 0
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString144) & StringTable.CachedString145)
                    Exit Sub

                ElseIf w = StringTable.CachedString170 Or w = StringTable.GetString747 Then

                    ' Sets flag 40 before the dispatch, then resets the mode and point list the
                    ' same way as the finishing keywords above.
                    RibbonSetup.MainForm.Flag_Polyline = 40


                    CadCommandHelper.DispatchDrawingCommand()
                    RibbonSetup.MainForm.Flag_Polyline = 0
                    RibbonSetup.MainForm.DrawingMode = 0
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString144) & StringTable.CachedString145)
                    Exit Sub

                ElseIf w = StringTable.GetString748 Or w = StringTable.GetString749 Or w = StringTable.GetString750 Or w = StringTable.GetString751 Then

                    ' Dispatch with flag 60 runs only if at least one point exists beyond slot 0.
                    ' The mode and the point list are reset in either case.
                    If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                        RibbonSetup.MainForm.Flag_Polyline = 60

                        CadCommandHelper.DispatchDrawingCommand()
                        RibbonSetup.MainForm.Flag_Polyline = 0

                    End If
                    RibbonSetup.MainForm.DrawingMode = 0
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString144) & StringTable.CachedString145)
                    Exit Sub

                ElseIf w = StringTable.CachedString655 Or w = StringTable.CachedString654 Or w = StringTable.GetString752 Or w = StringTable.GetString753 Then

                    ' Undo drops the last point unless only slot 0 remains, so Count 4 becomes 3.
                    ' The overlay is then redrawn for the current mouse position.
                    Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                    If pinp_index > 0 Then ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index - 1)
                    CanvasDrawing.DrawOverlay(RibbonSetup.MainForm.CurMouseWinPt, RibbonSetup.MainForm.newMousePt)

                    Exit Sub


                ElseIf w = StringTable.GetString754 Or w = StringTable.GetString755 Or w = StringTable.GetString756 Or w = StringTable.CachedString325 Then
                    ' Switches the polyline to state 20 without a dispatch. A later finish keyword
                    ' turns 20 into 80.
                    RibbonSetup.MainForm.Flag_Polyline = 20

                    Exit Sub

                ElseIf w = StringTable.CachedString152 Or w = StringTable.CachedString651 Or w = StringTable.GetString757 Or w = StringTable.GetString758 Then
                    ' Returns the polyline to state 10, which a finish keyword turns into 70.
                    RibbonSetup.MainForm.Flag_Polyline = 10
                    Exit Sub
                ElseIf w = StringTable.GetString759 Or w = StringTable.GetString760 Then
                    ' Starts width entry at state 90. The prompt shows the current width from
                    ' WorldMinX, rounded to two places.
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString761 & Math.Round(CadCommandHelper.WorldMinX, 2).ToString & StringTable.CachedString427)
                    RibbonSetup.MainForm.Flag_Polyline = 90
                    Exit Sub
                ElseIf w = StringTable.GetString762 Or w = StringTable.GetString763 Then
                    ' Starts the state 92 entry. The prompt shows half of WorldMinX, matching the
                    ' doubling applied when the value is stored.
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString764 & Math.Round(CadCommandHelper.WorldMinX / 2, 2).ToString & StringTable.CachedString427)
                    RibbonSetup.MainForm.Flag_Polyline = 92
                    Exit Sub

                Else
                    ' If statement: Is 'w' contains coordinate

                    deg = Split(w, StringTable.CachedString425, , vbTextCompare)
                    ' Any entry that is not a keyword is treated as a point. When IsDrawingActive
                    ' is False, cadpt is appended with X and Y only before DispatchDrawingCommand,
                    ' so the dispatch sees the new point. When it is True, nothing is appended
                    ' here.
                    If Not deg Is Nothing Then

                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1

                        If Not CadCommandHelper.IsDrawingActive Then
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index + 1)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index + 1).Location = New Vector(cadpt.X, cadpt.Y)
                        End If


                        CadCommandHelper.DispatchDrawingCommand()
                        ' pinp_index still holds the index that was last before the append, so
                        ' pinp_loc is the previous point. It is passed with its index to
                        ' otrackPolyPtEkle after HandleCommand and the overlay redraw.
                        Dim pinp_loc As Vector = RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location

                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.RawCoord = RibbonSetup.MainForm.newMousePt
                        CanvasDrawing.DrawOverlay(RibbonSetup.MainForm.CadPointWin, RibbonSetup.MainForm.newMousePt)
                        RibbonSetup.MainForm.otrackPolyPtEkle(pinp_loc, pinp_index)

                        Exit Sub
                    End If
                End If
            Case 6
                ' In mode 6 the parsed cadpt is replaced by ReadCursorPoint, and a numeric entry
                ' is read separately below as a length or an angle. pinp_index is reassigned in
                ' each branch that appends.
                Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1


                cadpt = PolylineCommandModule.ReadCursorPoint()
                ' GetString765 is stripped so that an entry carrying it can still pass IsNumeric.
                If w.Contains(StringTable.GetString765) Then
                    w = w.Replace(StringTable.GetString765, StringTable.CachedString122).Trim
                End If
                If IsNumeric(w) Then


                    ' Numeric entries are applied according to EmptySetting, and each handled
                    ' branch hides the value box and exits. A value under CachedString604 with a
                    ' DrawingMode_alt other than 7 is not handled here and continues to the
                    ' keyword Select below.
                    Select Case RibbonSetup.EmptySetting
                        Case StringTable.CachedString604
                            If RibbonSetup.MainForm.DrawingMode_alt = 7 Then
                                ' Sets exactly four slots. Point 3 is point 2 moved along +X by
                                ' the typed value, so point 2 at (5, 5) with 3 gives (8, 5).
                                ' DrawArcByRadiusThroughPoints then runs.
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(3)
                                RibbonSetup.MainForm.CadPolylinePoints(3).Location = RibbonSetup.MainForm.CadPolylinePoints(2).Location + Double.Parse(w) * New Vector(1, 0, 0)
                                DrawingCommands.DrawArcByRadiusThroughPoints()
                                ' Moving TextDegerGirisi far to the left takes the value box off
                                ' screen. The same step follows most completed inputs in this
                                ' method.
                                RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                                Exit Sub
                            End If
                        Case StringTable.CachedString254, StringTable.CachedString612, StringTable.CachedString613
                            ' In these states the typed number does not set the position. The
                            ' cursor point from ReadCursorPoint is appended and HandleCommand
                            ' runs.
                            pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count

                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                            Exit Sub
                        Case StringTable.CachedString616

                            ' The typed value is a length from a base point toward the cursor. The
                            ' base is point 1, or point 2 when DrawingMode_alt is 10. A base at
                            ' (0, 0), a cursor at (3, 4) and a value of 10 give (6, 8).
                            If RibbonSetup.MainForm.DrawingMode_alt <> 10 Then
                                pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                                Dim yon As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
                                cadpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + yon * Double.Parse(w)
                            Else
                                pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                                Dim yon As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).norm
                                cadpt = RibbonSetup.MainForm.CadPolylinePoints(2).Location + yon * Double.Parse(w)

                            End If
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                            Exit Sub
                        Case StringTable.CachedString602
                            If RibbonSetup.MainForm.DrawingMode_alt = 5 Then

                                'Daire Yayı Çizici
                                Dim NewChord As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                Dim ChordMidPt As Vector = (RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2

                                ' The computed point is offset from the chord midpoint along
                                ' midptDirection by (half chord) / tan(angle / 2). midptDirection
                                ' comes from crossProduct of the chord's unit vector with the Z
                                ' axis, negated. A chord of 10 and 90 degrees give 5 / tan(45°) =
                                ' 5.
                                Dim midptDirection As Vector = NewChord.crossProduct(NewChord.norm, New Vector(0, 0, 1)) * -1
                                Dim midPtDistance As Double = (NewChord.Lenght * 0.5) / Math.Tan(Double.Parse(w * Math.PI / 180 / 2))

                                Dim newMidPT As Vector = ChordMidPt + midptDirection * midPtDistance

                                ' The chord ends are copied to locals because ReDim without
                                ' Preserve clears the array. The computed point is then stored at
                                ' index 1 and the old ends at indices 2 and 3 before
                                ' DrawArcCenterThroughPoints.
                                Dim OLDCHORDConnectPT As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location

                                Dim newChordConnectPT As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location

                                ReDim RibbonSetup.MainForm.CadPolylinePoints(3)

                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = newMidPT
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = OLDCHORDConnectPT
                                RibbonSetup.MainForm.CadPolylinePoints(3).Location = newChordConnectPT


                                DrawingCommands.DrawArcCenterThroughPoints()
                                RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000

                                Exit Sub
                            Else


                                ' Places a point at the chord's length from point 1, at the typed
                                ' absolute angle. Point 1 at (0, 0), point 2 at (3, 4) and 90
                                ' degrees give about (0, 5).
                                Dim angle As Double = Double.Parse(w)
                                angle *= (Math.PI / 180)
                                Dim NewChord As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                Dim cirdLength As Double = NewChord.Lenght

                                cadpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(cirdLength * Math.Cos(angle), cirdLength * Math.Sin(angle), 0)


                                pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                                RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                                CadCommandHelper.HandleCommand(StringTable.CachedString122)
                                RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                                Exit Sub
                            End If
                        Case StringTable.CachedString600
                            ' The angle sets only a direction: the point is placed 100 units from
                            ' point 1 along it and appended. The arc is then drawn directly
                            ' through DrawArcThroughThreePoints, not through HandleCommand.
                            Dim angle As Double = Double.Parse(w)
                            angle *= (Math.PI / 180)
                            cadpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(100 * Math.Cos(angle), 100 * Math.Sin(angle), 0)
                            pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                            DrawingCommands.DrawArcThroughThreePoints()
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                            Exit Sub
                    End Select

                End If

                ' Reached for entries the numeric stage did not finish. Under CachedString602 the
                ' entry becomes an angle from point 2. Under the other states it is an option
                ' keyword that chooses the next EmptySetting, prompt and DrawingMode_alt, which
                ' the numeric stage above then reads.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString602
                        Dim angle As Double = Double.Parse(w)
                        angle *= (Math.PI / 180)
                        Dim NewChord As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim cirdLength As Double = NewChord.Lenght

                        ' Like the numeric angle case, but based at point 2: the chord length is
                        ' kept and the direction is the typed absolute angle. DrawingMode_alt is
                        ' forced to 3 before the dispatch.
                        cadpt = RibbonSetup.MainForm.CadPolylinePoints(2).Location + New Vector(cirdLength * Math.Cos(angle), cirdLength * Math.Sin(angle), 0)


                        pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt

                        RibbonSetup.MainForm.DrawingMode_alt = 3
                        CadCommandHelper.DispatchDrawingCommand()

                    Case StringTable.CachedString598
                        ' Leads to CachedString602 with DrawingMode_alt 3, or to CachedString616
                        ' with DrawingMode_alt 4.
                        Select Case w
                            Case StringTable.GetString754, StringTable.GetString755
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString614) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString602
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 3
                            Case StringTable.CachedString241, StringTable.CachedString653, StringTable.GetString745, StringTable.GetString746
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString615) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString616
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 4
                        End Select

                    Case StringTable.CachedString620
                        ' Leads to CachedString602 with alt 5 (the chord-angle path above),
                        ' CachedString600 with alt 6, or CachedString604 with alt 7. Alt 7 is the
                        ' only alt value the radius path accepts.
                        Select Case w
                            Case StringTable.GetString754, StringTable.GetString755
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString614) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString602
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 5
                            Case StringTable.GetString766, StringTable.GetString767, StringTable.GetString745, StringTable.GetString746
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString768) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString600
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 6
                            Case StringTable.GetString769, StringTable.GetString770, StringTable.GetString756, StringTable.CachedString325
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString771) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString604
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 7
                        End Select

                    Case StringTable.CachedString605
                        Select Case w
                            Case StringTable.CachedString241, StringTable.CachedString653, StringTable.GetString772, StringTable.GetString773
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString253) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString254
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 8
                        End Select
                    Case StringTable.CachedString613
                        ' Alt 9 leads to the angle path. Alt 10 makes the length path measure from
                        ' point 2 instead of point 1.
                        Select Case w
                            Case StringTable.GetString754, StringTable.GetString755
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString614) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString602
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 9
                            Case StringTable.CachedString241, StringTable.CachedString653, StringTable.GetString745, StringTable.GetString746
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString615) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString616
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 10
                        End Select
                    Case StringTable.CachedString607
                        ' One option leads to CachedString609 with alt 2. The other moves to
                        ' CachedString598 with alt 5, whose own options then set alt 3 or 4.
                        Select Case w
                            Case StringTable.CachedString241, StringTable.CachedString653, StringTable.GetString772, StringTable.GetString773

                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString774) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString609
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                                RibbonSetup.MainForm.DrawingMode_alt = 2
                            Case StringTable.GetString748, StringTable.GetString749, StringTable.GetString750, StringTable.GetString751
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString608) & StringTable.CachedString145)
                                RibbonSetup.EmptySetting = StringTable.CachedString598
                                CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                                RibbonSetup.MainForm.DrawingMode_alt = 5
                        End Select

                End Select
                ' Mode 6 always ends here, so it never adds the closing history entry.
                Exit Sub

            Case 15083
                ' Runs only under CachedString588. deg(0) is the first part of the earlier split
                ' on CachedString425, and Val yields 0 for text it cannot read instead of
                ' throwing. The list is fixed at three slots, and point 2 is point 1 moved along
                ' +X, so point 1 at (2, 2) with 5 gives (7, 2).
                If RibbonSetup.EmptySetting = StringTable.CachedString588 Then
                    duzMesafe = Val(deg(0))
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(2)
                    Dim PT3 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(duzMesafe, 0, 0)
                    RibbonSetup.MainForm.CadPolylinePoints(2).Location = PT3
                    CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    Exit Sub
                End If

            Case 4, 41
                ' Option keywords switch to mode 42, 40, 15083 or 41 and set a prompt and
                ' EmptySetting. All except the switch to 41 also reset the point list to slot 0.
                If w = StringTable.GetString775 Or w = StringTable.GetString776 Then

                    RibbonSetup.MainForm.DrawingMode = 42
                    RibbonSetup.EmptySetting = StringTable.CachedString246
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString245) & StringTable.CachedString145)
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    Exit Sub
                End If
                If w = StringTable.GetString777 Or w = StringTable.GetString778 Then

                    RibbonSetup.MainForm.DrawingMode = 40
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString245) & StringTable.CachedString145)
                    RibbonSetup.EmptySetting = StringTable.CachedString246
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    Exit Sub
                End If
                ' The stored circle candidates, pick points and arcs are cleared before entering
                ' mode 15083, so that mode starts without earlier selections.
                If w = StringTable.CachedString197 Or w = StringTable.GetString779 Then

                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    For Each comm As Circle In EntityCommands.CircleCandidates
                    Next

                    EntityCommands.CircleCandidates.Clear()

                    EntityCommands.PickPoints.Clear()
                    EntityCommands.Arcs.Clear()

                    RibbonSetup.MainForm.DrawingMode = 15083
                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString239) & StringTable.CachedString145)
                    RibbonSetup.EmptySetting = StringTable.CachedString139

                    Exit Sub

                End If
                If w = StringTable.GetString767 Or w = StringTable.GetString766 Or w = StringTable.GetString757 Or w = StringTable.GetString757 Then


                    RibbonSetup.MainForm.DrawingMode = 41


                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString594) & StringTable.CachedString145)

                    RibbonSetup.EmptySetting = StringTable.CachedString595
                    Exit Sub

                End If
                ' Non-keyword entries in modes 4 and 41 depend on EmptySetting. Under
                ' CachedString243, the parsed point is appended with X and Y only.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString243
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = New Vector(cadpt.X, cadpt.Y)

                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                        Exit Sub

                    ' Under CachedString588 or CachedString595, a single value is a distance along
                    ' +X from point 1, stored at index 2. ReDim Preserve to index 2 drops any
                    ' later points; dispatch follows and the method falls through to the history
                    ' entry. An entry with several parts appends the current mouse point, not the
                    ' parsed coordinates.
                    Case StringTable.CachedString588, StringTable.CachedString595
                        deg = Split(w, StringTable.CachedString425, , vbTextCompare)
                        If Not deg Is Nothing Then

                            If deg.Count = 1 Then
                                duzMesafe = Val(deg(0))

                                Dim PT3 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(duzMesafe, 0, 0)
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(2)
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = PT3
                                CadCommandHelper.DispatchDrawingCommand()
                            Else
                                Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                                RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = RibbonSetup.MainForm.newMousePt
                                CadCommandHelper.HandleCommand(StringTable.CachedString122)
                                RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                                Exit Sub
                            End If

                        End If
                End Select

            Case 2022

                ' Mode 2022 works with the MtextPreview text object. Under CachedString166, the
                ' parsed point becomes point 1, the mouse point and the tracking point, and the
                ' list is cut or grown to exactly two slots.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString166
                        RibbonSetup.MainForm.newMousePt = cadpt
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(1)
                        RibbonSetup.MainForm.CadPolylinePoints(1).Location = cadpt

                        RibbonSetup.MainForm.currentOTRACTPt = cadpt
                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Case StringTable.CachedString633
                        ' Any non-blank entry calls HandleCommand. An entry equal to
                        ' CachedString122 does nothing.
                        If w <> StringTable.CachedString122 AndAlso w.Trim <> StringTable.CachedString122 Then
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        End If

                    Case Else
                        ' Option keywords set the next prompt and EmptySetting. Several of them
                        ' also move the preview's Origin to point 1 and copy it into
                        ' currentOTRACTPt.
                        Select Case w
                            Case StringTable.GetString769
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString637) & StringTable.CachedString635 & CType(RubberBandPreview.MtextPreview, TextObj).Rotation & StringTable.CachedString427)
                                RibbonSetup.EmptySetting = StringTable.CachedString638


                                CType(RubberBandPreview.MtextPreview, TextObj).Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RibbonSetup.MainForm.currentOTRACTPt = CType(RubberBandPreview.MtextPreview, TextObj).Origin

                            Case StringTable.CachedString152


                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString780)
                                RibbonSetup.EmptySetting = StringTable.CachedString629

                            Case StringTable.GetString781, StringTable.GetString782, StringTable.GetString783, StringTable.GetString784, StringTable.GetString785, StringTable.GetString786, StringTable.GetString787, StringTable.GetString788, StringTable.GetString789
                                RibbonSetup.EmptySetting = StringTable.CachedString630
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString631) & StringTable.CachedString145)
                                CadCommandHelper.HighlightCommands(GeometryHelpers.GetStr(StringTable.CachedString631))

                            Case StringTable.GetString762
                                ' The current text style is applied to the preview first. A style
                                ' whose FontSize is 0 leads to CachedString636, with a prompt
                                ' showing the preview's FontSize. Any other style skips that step
                                ' and goes straight to the CachedString638 prompt showing
                                ' Rotation.
                                Dim ts As TextStylesInfo = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                                CType(RubberBandPreview.MtextPreview, TextObj).TextStyle = ts
                                If ts.FontSize = 0 Then
                                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString634) & StringTable.CachedString635 & CType(RubberBandPreview.MtextPreview, TextObj).FontSize & StringTable.CachedString427)
                                    RibbonSetup.EmptySetting = StringTable.CachedString636


                                Else
                                    CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString637) & StringTable.CachedString635 & CType(RubberBandPreview.MtextPreview, TextObj).Rotation & StringTable.CachedString427)
                                    RibbonSetup.EmptySetting = StringTable.CachedString638
                                End If
                                CType(RubberBandPreview.MtextPreview, TextObj).Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RibbonSetup.MainForm.currentOTRACTPt = CType(RubberBandPreview.MtextPreview, TextObj).Origin
                            Case StringTable.GetString790, StringTable.GetString791
                                CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString792)
                                RibbonSetup.EmptySetting = StringTable.GetString793
                                CadCommandHelper.HighlightCommands(StringTable.GetString794)

                                CType(RubberBandPreview.MtextPreview, TextObj).Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RibbonSetup.MainForm.currentOTRACTPt = CType(RubberBandPreview.MtextPreview, TextObj).Origin
                        End Select

                End Select
            Case 2020
                ' Mode 2020 handles CachedString166 and CachedString633 the same way as mode 2022,
                ' and adds two value steps.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString166
                        RibbonSetup.MainForm.newMousePt = cadpt
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(1)
                        RibbonSetup.MainForm.CadPolylinePoints(1).Location = cadpt
                        RibbonSetup.MainForm.currentOTRACTPt = cadpt
                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Case StringTable.CachedString636
                        'veri
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        If w = StringTable.CachedString122 Then
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(CadCommandHelper.EntityActions, 0, 0)
                        Else
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(Double.Parse(w), 0, 0)
                        End If

                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    Case StringTable.CachedString638

                        'veri
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        Dim pinp_Angle As Double = 0
                        If w <> StringTable.CachedString122 Then
                            pinp_Angle = Double.Parse(w) * Math.PI / 180
                        Else
                            pinp_Angle = CDbl(CadCommandHelper.WorldMaxY) * Math.PI / 180
                        End If

                        Dim pinp_loc As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location + 100 * New Vector(Math.Cos(pinp_Angle), Math.Sin(pinp_Angle), 0)
                        RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = pinp_loc


                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    Case StringTable.CachedString633

                        If w <> StringTable.CachedString122 AndAlso w.Trim <> StringTable.CachedString122 Then
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        End If
                End Select
            Case 1527
                ' IsInitialized is True only while the keyword is handled. It is set back to False
                ' after the Select, whichever case matched.
                CadCommandHelper.IsInitialized = True
                Select Case w
                    Case StringTable.GetString795
                        ' Shows the current TextCommandMode. The next two keywords replace it and
                        ' show a fixed prompt.
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString796 & TextCommandMode & StringTable.CachedString427)
                        RibbonSetup.EmptySetting = StringTable.CachedString139
                        CadCommandHelper.HighlightCommands(StringTable.GetString797)
                    Case StringTable.GetString798
                        TextCommandMode = StringTable.CachedString270
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString799)
                        RibbonSetup.EmptySetting = StringTable.CachedString139
                        CadCommandHelper.HighlightCommands(StringTable.GetString800)

                    Case StringTable.CachedString152
                        TextCommandMode = StringTable.GetString801
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, StringTable.GetString799)
                        RibbonSetup.EmptySetting = StringTable.CachedString139
                        CadCommandHelper.HighlightCommands(StringTable.GetString800)
                End Select
                CadCommandHelper.IsInitialized = False
            Case 2091
                Select Case w
                    ' One keyword pair sets EmptySetting to CachedString529. The other removes the
                    ' last point, keeping slot 0, and reruns HandleCommand, matching two of the
                    ' polyline undo keywords.
                    Case StringTable.GetString772, StringTable.GetString757
                        CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.CachedString530) & StringTable.CachedString145)

                        RibbonSetup.EmptySetting = StringTable.CachedString529
                        CadCommandHelper.HighlightCommands(My.Forms.MainWindow.CommandLine.Text)


                    Case StringTable.CachedString655, StringTable.GetString752
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                        If pinp_index > 0 Then ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index - 1)
                        CadCommandHelper.HandleCommand(StringTable.CachedString122)

                End Select
            Case 9

                ' Mode 9: in the point states the parsed point is appended. In the distance
                ' states, a positive value places newMousePt that far along +X from point 1.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString166, StringTable.CachedString622
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Case StringTable.CachedString626, StringTable.CachedString628

                        Dim pinp_duzmesafeli As Double = 0

                        If w <> StringTable.CachedString122 Then
                            pinp_duzmesafeli = Double.Parse(w)
                        End If


                        ' Zero, negative or empty input does nothing. IsDrawingActive is True only
                        ' during this HandleCommand call. It is the same flag that stops the
                        ' polyline branch from appending a point.
                        If pinp_duzmesafeli > 0 Then
                            RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(pinp_duzmesafeli, 0, 0)
                            CadCommandHelper.IsDrawingActive = True
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                            CadCommandHelper.IsDrawingActive = False
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000

                        End If
                End Select
            Case 5, 11
                ' Modes 5 and 11 pass the computed point as the mouse position to HandleCommand.
                RibbonSetup.MainForm.newMousePt = cadpt
                CadCommandHelper.HandleCommand(StringTable.CachedString122)

                RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
            Case 133


                ' Mode 133 appends points the same way as mode 9. Under CachedString624, the value
                ' is measured from the ellipse preview's centre.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString166, StringTable.CachedString622
                        Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                        RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                        CadCommandHelper.HandleCommand(StringTable.CachedString122)
                        RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Case StringTable.CachedString624

                        Dim pinp_duzmesafeli As Double = 0
                        If w <> StringTable.CachedString122 Then
                            pinp_duzmesafeli = Double.Parse(w)
                        End If


                        ' The point lies half the value from m_center along ortonorm, which comes
                        ' from crossProduct of the Z axis and the major-axis unit vector. A value
                        ' of 6 puts it 3 units from the centre.
                        If pinp_duzmesafeli > 0 Then
                            Dim YON As Vector = RubberBandPreview.EllipsePreview.m_MajorAxisPt.norm
                            Dim ortonorm As Vector = YON.crossProduct(New Vector(0, 0, 1), YON)
                            cadpt = RubberBandPreview.EllipsePreview.m_center + pinp_duzmesafeli * ortonorm / 2
                            Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                        End If
                End Select
            Case 1600
                ' Ends the command: MyKomutIsle receives CachedString210, HatchSecimID is cleared
                ' to IntPtr.Zero and DrawingMode returns to 0. Tab pages named CachedString209 are
                ' removed from the main tab control.
                RibbonSetup.MainForm.MyKomutIsle(StringTable.CachedString210)
                GeometryHelpers.HatchSecimID = IntPtr.Zero
                RibbonSetup.MainForm.DrawingMode = 0
                For Each PNL As TabPage In CType(My.Forms.MainWindow.Vs2010TabControl1, TabControl).TabPages

                    If PNL.Name = StringTable.CachedString209 Then
                        CType(My.Forms.MainWindow.Vs2010TabControl1, TabControl).TabPages.Remove(PNL)
                    End If
                Next
            Case 1507
                ' Under CachedString428, an entry updates DefaultScale, which is kept for later
                ' calls; an entry equal to CachedString122 reuses the stored value. Two points are
                ' appended: cadpt, and cadpt moved along +X by DefaultScale. cadpt (1, 1) with
                ' scale 2 gives (1, 1) and (3, 1).
                If RibbonSetup.EmptySetting = StringTable.CachedString428 Then

                    If w <> StringTable.CachedString122 Then
                        CadCommandHelper.DefaultScale = Double.Parse(w)
                    End If

                    Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                    RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                    pinp_index = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                    RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt + New Vector(CadCommandHelper.DefaultScale, 0, 0)

                    CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000

                    Exit Sub
                End If
            Case 1504 'elipsArc

                ' The parsed point is appended and dispatched directly, without HandleCommand.
                If RibbonSetup.EmptySetting = StringTable.CachedString556 Then
                    Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                    RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                    CadCommandHelper.DispatchDrawingCommand()
                    RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000

                    Exit Sub
                End If
            Case 1505
                If RibbonSetup.EmptySetting = StringTable.CachedString563 Then
                    ' Only the typed factor goes to ApplyScale; no point is stored.
                    ScaleTool.ApplyScale(Double.Parse(w))
                    RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Exit Sub
                End If
            Case 1501
                If RibbonSetup.EmptySetting = StringTable.CachedString558 Then
                    ' GetString765 is stripped. Then either a keyword moves to CachedString559, or
                    ' the entry is an absolute angle in degrees. The new point keeps the cursor's
                    ' current distance from point 1, so a cursor 5 units away and 90 degrees give
                    ' about point 1 + (0, 5).
                    If w.Contains(StringTable.GetString765) Then
                        w = w.Replace(StringTable.GetString765, StringTable.CachedString122).Trim
                    End If
                    Select Case w
                        Case StringTable.GetString770, StringTable.GetString769
                            RibbonSetup.EmptySetting = StringTable.CachedString559
                            CadCommandHelper.SetCommandLineText(StringTable.CachedString143, Keys.None, GeometryHelpers.GetStr(StringTable.GetString802) & StringTable.CachedString145)
                        Case Else

                            Dim angle As Double = Double.Parse(w)
                            angle *= (Math.PI / 180)
                            Dim cirdLength As Double = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght

                            cadpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(cirdLength * Math.Cos(angle), cirdLength * Math.Sin(angle), 0)

                            Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                            RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                            CadCommandHelper.HandleCommand(StringTable.CachedString122)
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000

                    End Select

                    Exit Sub
                End If
            Case 1503
                If RibbonSetup.EmptySetting = StringTable.CachedString556 Then

                    If w.Contains(StringTable.GetString765) Then
                        w = w.Replace(StringTable.GetString765, StringTable.CachedString122).Trim
                    End If

                    ' Same angle rule as mode 1501, without the keyword option.
                    Dim angle As Double = Double.Parse(w)
                    angle *= (Math.PI / 180)
                    Dim cirdLength As Double = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght
                    cadpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New Vector(cirdLength * Math.Cos(angle), cirdLength * Math.Sin(angle), 0)
                    Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                    RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                    CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Exit Sub
                End If
            Case 1500, 1502, 15001
                ' The point is appended and also made the mouse point before HandleCommand runs.
                ' Afterwards the list is rebuilt with two slots and cadpt at index 1, so the
                ' entered point becomes the base for the next input.
                If RibbonSetup.EmptySetting = StringTable.CachedString556 Then

                    Dim pinp_index As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(pinp_index)
                    RibbonSetup.MainForm.CadPolylinePoints(pinp_index).Location = cadpt
                    RibbonSetup.MainForm.newMousePt = cadpt
                    CadCommandHelper.HandleCommand(StringTable.CachedString122)
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(1)
                    RibbonSetup.MainForm.CadPolylinePoints(1).Location = cadpt
                    RibbonSetup.MainForm.TextDegerGirisi.Left = -1000000000
                    Exit Sub
                End If

        End Select
        ' Reached only by modes that do not exit early. GetString803 is added to the history and
        ' the tooltips are refreshed after the step.
        RibbonSetup.MainForm.KomutCollection.Add(StringTable.GetString803)
        CadCommandHelper.ShowCommandTooltips()

    End Sub

End Module
End Namespace
