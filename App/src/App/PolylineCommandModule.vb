' Handles point and option input for the polyline and circle drawing commands, for both clicked
' points and typed command-line text. The two public entry points route by entity type to a
' handler that takes a step number and a handler that takes typed text, and ReadCursorPoint turns
' the input boxes or the cursor into a point. Points go into
' RibbonSetup.MainForm.CadPolylinePoints from index 1 on; index 0 is the slot left by each reset.
' The prompt, history and input boxes live in CadCommandHelper and RibbonSetup, and
' RibbonSetup.EmptySetting holds the current sub-prompt that later input is read against. Option
' Compare Text makes every "=" string comparison and Select Case match below ignore case, so
' option keywords match in any casing.
Option Compare Text

Imports System.Math
Imports ObjLib
Imports App.Resources

Namespace App
''' <summary>
''' Holds no fields of its own. Every step reads and writes shared form and helper state, so the
''' order of calls from the caller decides the command's progress.
''' </summary>
Module PolylineCommandModule
    ''' <summary>
    ''' Called with a step number, where type is the index of the point being placed. Polylines
    ''' always go to the stepped handler. Circles go there only while no option sub-prompt is
    ''' pending.
    ''' </summary>
    Public Sub RunEntityCommand(ByVal Etype As ObjLib.EntityType, ByVal dynamikdeger As String, ByVal type As Integer)
        Select Case Etype
            Case ObjLib.EntityType.Polyline
                Polyline_DinamikGirisNoktasi(dynamikdeger, type)
            Case ObjLib.EntityType.Circle
                ' Blank, CenterPointMode and CachedString630 are the states this module sets for
                ' the circle's idle, centre and second-point prompts. While the width, elevation
                ' or X/Y sub-prompts are active, a point step is ignored.
                If RibbonSetup.EmptySetting = StringTable.Blank() Or RibbonSetup.EmptySetting = StringTable.CenterPointMode() Or RibbonSetup.EmptySetting = StringTable.CachedString630() Then
                    CIRCLE_DinamikGirisNoktasi(dynamikdeger, type)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Called with the raw text typed at the command line, with no step number. The text handlers
    ''' find the current point count from the array itself.
    ''' </summary>
    Public Sub RunEntityStep(ByVal Etype As ObjLib.EntityType, ByVal dynamikdeger As String)
        Select Case Etype
            Case ObjLib.EntityType.Polyline
                Polyline_DinamikGirisNoktasi(dynamikdeger)
            Case ObjLib.EntityType.Circle
                CIRCLE_DinamikGirisNoktasi(dynamikdeger)
        End Select
    End Sub

    ''' <summary>
    ''' Stepped polyline input. Type 0 starts the command, type 1 follows the first point, and
    ''' higher values follow each later point.
    ''' </summary>
    Private Sub Polyline_DinamikGirisNoktasi(ByVal dynamikdeger As String, ByVal type As Integer)
        ' While drawing is active, the point comes from ReadCursorPoint and is stored at type + 1,
        ' which matches the index-1-based layout of the point array.
        If CadCommandHelper.IsDrawingActive = True Then
            Dim lastpt As ObjLib.Vector = ReadCursorPoint()

            ' ReDim Preserve keeps the earlier points and sets the upper bound to type + 1. For
            ' example, type 2 gives indices 0 to 3, and the new point sits at 3.
            ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(type + 1)
            RibbonSetup.MainForm.CadPolylinePoints(type + 1).Location = lastpt

            CadCommandHelper.DispatchDrawingCommand()
        Else
            Select Case type
                Case 0
                    '------lk giriş----pt1-----
                    RibbonSetup.MainForm.LastCommandEkle(dynamikdeger)

                    ' DrawingMode 1 marks a polyline in progress. DrawingMode_alt picks the
                    ' variant and starts at 1 unless an option keyword below changes it.
                    RibbonSetup.MainForm.DrawingMode = 1
                    RibbonSetup.MainForm.DrawingMode_alt = 1

                    CadCommandHelper.ValueInputMethod = 2

                    ' dynamikdeger is the command word that started the command. The two option
                    ' words switch the sub-mode to 2 or 3, and the comparison ignores case.
                    If dynamikdeger = StringTable.SyringeOption() Then
                        RibbonSetup.MainForm.DrawingMode_alt = 2
                    ElseIf dynamikdeger = StringTable.SplineOption() Then
                        RibbonSetup.MainForm.DrawingMode_alt = 3
                    End If


                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.FirstPointHint()) & StringTable.PromptSuffix())
                    CadCommandHelper.HighlightWord(dynamikdeger, Color.Black, FontStyle.Bold)


                    ' Records the full prompt line in the command history before the input
                    ' captions are changed.
                    RibbonSetup.MainForm.KomutCollection.Add(AlnoRen.MainForm.CommandLine.Text)

                    ' Switching EmptySetting to BasePointMode sets the state later input is read
                    ' against. The captions and cleared boxes prepare for the first point.
                    RibbonSetup.EmptySetting = StringTable.BasePointMode()
                    CadCommandHelper.PrimaryInput.Caption = StringTable.GetString847()
                    CadCommandHelper.SecondaryInput.Caption = StringTable.GetString756()
                    CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                    CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                    ' A plain ReDim drops every earlier point and leaves only slot 0, so the first
                    ' point entered lands at index 1.
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                Case 1
                    ' PendingState is filled only once, from the first point, and a value already
                    ' there is kept.
                    If RibbonSetup.PendingState Is Nothing Then RibbonSetup.PendingState = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString932()) & StringTable.PromptSuffix())
                    CadCommandHelper.HighlightCommands(AlnoRen.MainForm.CommandLine.Text)
                    ' GetString933 is the state the typed-text handler checks in DYN mode. Once
                    ' set, later typed points are built from the distance and angle input boxes.
                    RibbonSetup.EmptySetting = StringTable.GetString933()
                    CadCommandHelper.PrimaryInput.Caption = StringTable.GetString934()
                    CadCommandHelper.SecondaryInput.Caption = StringTable.Blank()
                    CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                    CadCommandHelper.SecondaryInput.Text = StringTable.Blank()
                    CadCommandHelper.PrimaryInput.Lock = False
                    CadCommandHelper.SecondaryInput.Lock = False
                    CadCommandHelper.CurrentCommandName = StringTable.Blank()
                    CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                    CadCommandHelper.ValueInputMethod = 1

                    ' Each coordinate is formatted with the CachedString424 pattern, and every
                    ' CachedString425 in the result is replaced with CachedString426 before it
                    ' goes into the history entry.
                    Dim dx As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dy As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dz As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    RibbonSetup.MainForm.KomutCollection.Add(AlnoRen.MainForm.CommandLine.Text & StringTable.CachedString647() & dx & StringTable.CachedString658() & dy & StringTable.CachedString658() & dz)
                    CadCommandHelper.ShowCommandTooltips()
                ' Each later point is handed to the drawing dispatcher first, then the prompt is
                ' updated. Type 2 (the second point) gets its own prompt text, and every later
                ' point shares another.
                Case Is > 1
                    CadCommandHelper.DispatchDrawingCommand()
                    'ikinci nokta
                    '------Sonraki giriş pt----
                    If type = 2 Then
                        CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString585()) & StringTable.PromptSuffix())
                        CadCommandHelper.HighlightCommands(AlnoRen.MainForm.CommandLine.Text)
                    Else
                        CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString586()) & StringTable.PromptSuffix())
                        CadCommandHelper.HighlightCommands(AlnoRen.MainForm.CommandLine.Text)
                    End If

                    CadCommandHelper.ValueInputMethod = 1

                    ' Count - 1 is the highest index, so the history entry shows the most recently
                    ' added point rather than a fixed slot.
                    Dim dx As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dy As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dz As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    RibbonSetup.MainForm.KomutCollection.Add(AlnoRen.MainForm.CommandLine.Text & StringTable.CachedString647() & dx & StringTable.CachedString658() & dy & StringTable.CachedString658() & dz)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Typed-text polyline input. The text is read as an angle lock, a distance and angle pair,
    ''' absolute coordinates, a bare distance, or the close or undo keyword, and each form is tried
    ''' in turn.
    ''' </summary>
    Private Sub Polyline_DinamikGirisNoktasi(ByVal dynamikdeger As String)
        ' points is the index of the last stored point. After a reset it is 0, which refers to the
        ' empty slot 0.
        Dim points As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
        If dynamikdeger <> StringTable.Blank() Then

            ' The one-element default keeps parseDeger.Count at 1, so the distance and angle
            ' branch further down runs only when a split has produced two or more parts.
            Dim parseDeger() As String = {StringTable.Blank()}


            ' A leading GetString739 is stripped everywhere in the text, and the rest is split on
            ' the distance and angle separator. The checks below then see the stripped text.
            If Left(dynamikdeger, 1) = StringTable.GetString739() Then
                dynamikdeger = Replace(dynamikdeger, StringTable.GetString739(), StringTable.Blank())
                parseDeger = Split(dynamikdeger, StringTable.CachedString635())
            End If

            ' Text that starts with the separator sets only an angle. IsCommandActive locks later
            ' bare distances to that angle, and the routine returns without adding a point.
            If Left(dynamikdeger, 1) = StringTable.CachedString635() Then
                parseDeger = Split(dynamikdeger, StringTable.CachedString635())
                CadCommandHelper.IsCommandActive = True
                ' parseDeger(1) is converted implicitly to ZoomFactor's type. Text with nothing
                ' after the separator gives an empty second part.
                CadCommandHelper.ZoomFactor = parseDeger(1)
                CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString740()) & StringTable.PromptSuffix())
                Exit Sub
            End If

            Dim sonnokta As New ObjLib.Vector
            ' Distance and angle form, measured from the last point, with the angle in degrees
            ' anticlockwise from +X.
            If dynamikdeger.Contains(StringTable.CachedString635()) Then
                parseDeger = Split(dynamikdeger, StringTable.CachedString635())
                Dim sonid As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                ' For example, with the last point at (10, 5) and the parts 10 and 90, the new
                ' point is about (10 + 10·cos 90°, 5 + 10·sin 90°), which is (10, 15, 0).
                sonnokta.X = RibbonSetup.MainForm.CadPolylinePoints(sonid).Location.X + parseDeger(0) * Cos(parseDeger(1) * PI / 180)
                sonnokta.Y = RibbonSetup.MainForm.CadPolylinePoints(sonid).Location.Y + parseDeger(0) * Sin(parseDeger(1) * PI / 180)
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(sonid + 1)
                RibbonSetup.MainForm.CadPolylinePoints(sonid + 1).Location = New ObjLib.Vector(sonnokta.X, sonnokta.Y, 0)
            Else
                ' Without the distance and angle separator, the text is split on CachedString425
                ' and read as either coordinates or a single distance.
                Dim parseDeger2() As String = Split(dynamikdeger, StringTable.CachedString425())
                Dim distance As Double = 0.0
                If parseDeger.Count < 2 Then
                    If Not parseDeger2 Is Nothing Then
                        ' Two or more parts give absolute X and Y, and a third part gives Z. Val
                        ' reads any leading number and yields 0 for text that is not a number.
                        If parseDeger2.Count > 1 Then
                            sonnokta.X = Val(parseDeger2(0))
                            sonnokta.Y = Val(parseDeger2(1))
                            If parseDeger2.Count > 2 Then
                                sonnokta.Z = Val(parseDeger2(2))
                            End If
                        End If
                        ' A single part is a distance, and the direction is chosen in order: the
                        ' locked angle first, then the active object-tracking point, then the line
                        ' from the last point toward the cursor.
                        If parseDeger2.Count = 1 Then
                            distance = Val(parseDeger2(0))
                            If CadCommandHelper.IsCommandActive = True Then
                                sonnokta.X = RibbonSetup.MainForm.CadPolylinePoints(points).Location.X + distance * Cos(CadCommandHelper.ZoomFactor * PI / 180)
                                sonnokta.Y = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Y + distance * Sin(CadCommandHelper.ZoomFactor * PI / 180)
                            ElseIf RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                                Dim UZ As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt).norm
                                sonnokta.X = RibbonSetup.MainForm.currentOTRACTPt.X + distance * UZ.X
                                sonnokta.Y = RibbonSetup.MainForm.currentOTRACTPt.Y + distance * UZ.Y
                                sonnokta.Z = RibbonSetup.MainForm.currentOTRACTPt.Z + distance * UZ.Z
                            ElseIf RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                                Dim UZ As Vector = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(points).Location).norm
                                sonnokta.X = RibbonSetup.MainForm.CadPolylinePoints(points).Location.X + distance * UZ.X
                                sonnokta.Y = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Y + distance * UZ.Y
                                sonnokta.Z = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Z + distance * UZ.Z
                            End If
                        End If
                    End If
                End If
            End If

            'point
            If parseDeger.Count > 1 Then
                Dim distance As Double = Val(parseDeger(0))
                Dim angle As Double = Val(parseDeger(1))
                Dim dx As Double = RibbonSetup.MainForm.CadPolylinePoints(points).Location.X + distance * Cos(angle * PI / 180)
                Dim dy As Double = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Y + distance * Sin(angle * PI / 180)
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(points + 1)
                RibbonSetup.MainForm.CadPolylinePoints(points + 1).Location = New ObjLib.Vector(dx, dy, 0)

                ' The new point is dispatched and the command line is handled with blank text
                ' before the overlay is redrawn at the cursor.
                CadCommandHelper.DispatchDrawingCommand()
                CadCommandHelper.HandleCommand(StringTable.Blank())

                CanvasDrawing.DrawOverlay(RibbonSetup.MainForm.CurMouseWinPt, RibbonSetup.MainForm.newMousePt)

                Exit Sub
            Else
                ' Any of the four close keywords ends the command. The stored points are
                ' dispatched first, then the array is reset to slot 0 and the mode returns to 0.
                If dynamikdeger = StringTable.CloseOption() Or dynamikdeger = StringTable.CachedString653() Or dynamikdeger = StringTable.GetString745() Or dynamikdeger = StringTable.GetString746() Then
                    ' Flag_Polyline is assigned twice, so the value left in place is 30.
                    RibbonSetup.MainForm.Flag_Polyline = 60
                    RibbonSetup.MainForm.Flag_Polyline = 30

                    CadCommandHelper.DispatchDrawingCommand()
                    RibbonSetup.MainForm.DrawingMode = 0
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandHint()) & StringTable.PromptSuffix())
                    Exit Sub
                End If

                ' The undo keywords drop the last point and cut the prompt back to the text before
                ' the first PromptSuffix.
                If dynamikdeger = StringTable.CachedString655() Or dynamikdeger = StringTable.CachedString654() Or dynamikdeger = StringTable.GetString752() Or dynamikdeger = StringTable.GetString753() Then
                    Dim komutparceahile() As String = Split(AlnoRen.MainForm.CommandLine.Text, StringTable.PromptSuffix())
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, komutparceahile(0) & StringTable.PromptSuffix())
                    ' Shrinking happens only while two or more real points remain. For example,
                    ' Count 4 (points 1 to 3) becomes upper bound 2, and a single point falls back
                    ' to slot 0.
                    If RibbonSetup.MainForm.CadPolylinePoints.Count - 1 > 1 Then
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
                    Else
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(0)
                    End If
                    CanvasDrawing.DrawOverlay(RibbonSetup.MainForm.CurMouseWinPt, RibbonSetup.MainForm.newMousePt)
                    Exit Sub
                End If
            End If

            'End parse
            If RibbonSetup.MainForm.DYN = True Then
                If RibbonSetup.EmptySetting = StringTable.GetString933() Then

                    Dim distance As Double = 0.0
                    Dim trueAngle As Double = 0.0

                    If CadCommandHelper.PrimaryInput.Text <> StringTable.Blank() Then
                        distance = Val(CadCommandHelper.PrimaryInput.Text)
                    Else
                        ' An empty distance box falls back to norm2 of the offset between the last
                        ' point and the cursor.
                        distance = (RibbonSetup.MainForm.CadPolylinePoints(points).Location - RibbonSetup.MainForm.newMousePt).norm2
                    End If

                    If CadCommandHelper.SecondaryInput.Text <> StringTable.Blank() Then
                        trueAngle = Val(CadCommandHelper.SecondaryInput.Text)
                    Else
                        ' An empty angle box falls back to the cursor's angle from +X, measured at
                        ' the last point.
                        trueAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(points).Location).norm)
                    End If

                    Dim dx As Double = RibbonSetup.MainForm.CadPolylinePoints(points).Location.X + distance * Cos(trueAngle * PI / 180)
                    Dim dy As Double = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Y + distance * Sin(trueAngle * PI / 180)

                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(points + 1)
                    RibbonSetup.MainForm.CadPolylinePoints(points + 1).Location = New Vector(dx, dy, 0)
                Else
                    ' In any other DYN state, the point parsed from the text is appended.
                    ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(points + 1)
                    RibbonSetup.MainForm.CadPolylinePoints(points + 1).Location = sonnokta
                End If

            Else
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(points + 1)
                RibbonSetup.MainForm.CadPolylinePoints(points + 1).Location = sonnokta

                ' Without DYN, the appended point is also registered as a tracking point for later
                ' object tracking.
                CanvasDrawing.AddTrackingPoint(sonnokta)
            End If
            CanvasDrawing.DrawOverlay(RibbonSetup.MainForm.CurMouseWinPt, RibbonSetup.MainForm.newMousePt)

            ' The raw text is added to history after the point is stored, then the command line is
            ' handled with blank text.
            RibbonSetup.MainForm.KomutCollection.Add(dynamikdeger)
            CadCommandHelper.HandleCommand(StringTable.Blank())
        End If

    End Sub
    ''' <summary>
    ''' Stepped circle input. Type 0 places the centre, type 1 follows the centre, and type 2 draws.
    ''' </summary>
    Private Sub CIRCLE_DinamikGirisNoktasi(ByVal dynamikdeger As String, ByVal type As Integer)
        If CadCommandHelper.IsDrawingActive = True Then
            ' For a step after the centre, the second point is the centre offset by the box
            ' values, or by the cursor offset when the boxes are empty. The function then draws
            ' and returns.
            If type > 0 Then
                Dim distance As Double = 0.0
                Dim trueAngle As Double = 0.0

                If CadCommandHelper.PrimaryInput.Text <> StringTable.Blank() Then
                    distance = Val(CadCommandHelper.PrimaryInput.Text)
                Else
                    ' The fallback is the cursor's X offset from the centre (index 1), so both
                    ' boxes hold offsets and not a true distance and angle.
                    distance = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                End If

                ' The value TryParse reads in the current culture is kept. Text that is not a
                ' number falls back to the cursor, as empty text does.
                If Not Double.TryParse(CadCommandHelper.SecondaryInput.Text, trueAngle) Then
                    trueAngle = RibbonSetup.MainForm.newMousePt.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                End If

                ' For example, with the centre at (2, 3), 4 in the primary box, and the cursor Y
                ' at 10, the point is (2 + 4, 3 + 7), which is (6, 10).
                Dim lastpt As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location + distance * New Vector(1, 0, 0) + trueAngle * New Vector(0, 1, 0)

                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(type + 1)
                RibbonSetup.MainForm.CadPolylinePoints(type + 1).Location = lastpt

                DrawingCommands.DrawPolygon()

                CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                CadCommandHelper.PrimaryInput.Lock = False
                CadCommandHelper.SecondaryInput.Lock = False

                ' Returning here skips the prompt update below. The drawing call has already
                ' finished the shape.
                Exit Sub
            ElseIf type = 0 Then

                ' At the centre step, the boxes hold absolute X and Y, and the cursor position is
                ' used for any box that does not parse.
                Dim distance As Double = 0.0
                Dim trueAngle As Double = 0.0

                ' Text that is not a number falls back to the cursor, as empty text does.
                If Not Double.TryParse(CadCommandHelper.PrimaryInput.Text, distance) Then
                    distance = RibbonSetup.MainForm.newMousePt.X
                End If

                If Not Double.TryParse(CadCommandHelper.SecondaryInput.Text, trueAngle) Then
                    trueAngle = RibbonSetup.MainForm.newMousePt.Y
                End If

                ' The centre is always stored at index 1, extending the array to upper bound 1.
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(type + 1)
                RibbonSetup.MainForm.CadPolylinePoints(type + 1).Location = New Vector(distance, trueAngle, 0)

                CadCommandHelper.DispatchDrawingCommand()

                CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                CadCommandHelper.PrimaryInput.Lock = False
                CadCommandHelper.SecondaryInput.Lock = False
                ' Moving type to 1 lets the Select below show the second-point prompt right after
                ' the centre is placed.
                type = 1

            End If
        End If

        ' Reached when drawing is not active, or after the centre was placed above.
        Select Case type
            Case 0
                ' Starting a circle sets DrawingMode 2 and clears the orbit and width flags that
                ' the option keywords may have left on.
                RibbonSetup.EmptySetting = StringTable.CenterPointMode()
                RibbonSetup.MainForm.LastCommandEkle(dynamikdeger)

                RibbonSetup.MainForm.DrawingMode = 2
                RibbonSetup.MainForm.DrawingMode_alt = 1

                CadCommandHelper.IsOrbiting = False
                CadCommandHelper.IsWidthActive = False

                CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString935()) & StringTable.PromptSuffix())
                CadCommandHelper.HighlightCommands(AlnoRen.MainForm.CommandLine.Text)
                RibbonSetup.EmptySetting = StringTable.CenterPointMode()
                CadCommandHelper.PrimaryInput.Caption = StringTable.GetString847()
                CadCommandHelper.SecondaryInput.Caption = StringTable.GetString756()
                RibbonSetup.MainForm.KomutCollection.Add(AlnoRen.MainForm.CommandLine.Text)
                CadCommandHelper.ShowCommandTooltips()
            Case 1
                ' The prompt advances only from the centre state. The switch to CachedString630
                ' keeps RunEntityCommand accepting the next point step.
                If RibbonSetup.EmptySetting = StringTable.CenterPointMode() Then
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString936()) & StringTable.PromptSuffix())
                    RibbonSetup.EmptySetting = StringTable.CachedString630()
                    CadCommandHelper.PrimaryInput.Caption = StringTable.GetString934()
                    CadCommandHelper.SecondaryInput.Caption = StringTable.GetString937()
                    CadCommandHelper.HighlightCommands(AlnoRen.MainForm.CommandLine.Text)

                    Dim dx As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dy As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    Dim dz As String = Replace(Format(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426())
                    ' The centre's coordinates are formatted as in the polyline history, but
                    ' joined to the prompt with CommandPrompt rather than CachedString647.
                    RibbonSetup.MainForm.KomutCollection.Add(AlnoRen.MainForm.CommandLine.Text & StringTable.CommandPrompt() & dx & StringTable.CachedString658() & dy & StringTable.CachedString658() & dz)

                    CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                    CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                    CadCommandHelper.PrimaryInput.Lock = False
                    CadCommandHelper.SecondaryInput.Lock = False

                    CadCommandHelper.CurrentCommandName = StringTable.Blank()
                End If
            ' Step 2 draws directly from the points already stored and resets the prompt.
            Case 2
                DrawingCommands.DrawPolygon()

                CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandHint()) & StringTable.PromptSuffix())
        End Select
    End Sub
    ''' <summary>
    ''' Typed-text circle input. Keywords open the X/Y, elevation or width sub-prompts, and any
    ''' other text is read as the value for the sub-prompt named by EmptySetting.
    ''' </summary>
    Private Sub CIRCLE_DinamikGirisNoktasi(ByVal dynamikdeger As String)
        ' These keywords start a two-step X then Y entry, and the prompt shows the current CursorX
        ' value.
        If dynamikdeger = StringTable.GetString766() Or dynamikdeger = StringTable.GetString767() Or dynamikdeger = StringTable.GetString938() Or dynamikdeger = StringTable.GetString939() Then
            CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString940()) & CadCommandHelper.CursorX.ToString & StringTable.CachedString427())
            RibbonSetup.EmptySetting = StringTable.GetString941()
            CadCommandHelper.PrimaryInput.Caption = StringTable.GetString934()
            CadCommandHelper.SecondaryInput.Caption = StringTable.GetString937()
            CadCommandHelper.TertiaryInput.Caption = StringTable.Blank()

        ElseIf dynamikdeger = StringTable.CloseOption() Or dynamikdeger = StringTable.CachedString653() Or dynamikdeger = StringTable.GetString745() Or dynamikdeger = StringTable.GetString746() Then
            CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString942()) & CadCommandHelper.CursorZ & StringTable.CachedString427())
            RibbonSetup.EmptySetting = StringTable.GetString943()
            CadCommandHelper.PrimaryInput.Caption = StringTable.GetString944()
            CadCommandHelper.SecondaryInput.Caption = StringTable.Blank()
            CadCommandHelper.TertiaryInput.Caption = StringTable.Blank()

            CadCommandHelper.IsOrbiting = True
            CadCommandHelper.IsWidthActive = False
        ElseIf dynamikdeger = StringTable.GetString945() Or dynamikdeger = StringTable.GetString946() Or dynamikdeger = StringTable.GetString756() Or dynamikdeger = StringTable.GetString756() Then
            CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString947()) & CadCommandHelper.LineWidth & StringTable.CachedString427())
            RibbonSetup.EmptySetting = StringTable.GetString948()
            CadCommandHelper.IsWidthActive = True
            CadCommandHelper.IsOrbiting = False
            CadCommandHelper.PrimaryInput.Caption = StringTable.GetString949()
            CadCommandHelper.SecondaryInput.Caption = StringTable.Blank()
            CadCommandHelper.TertiaryInput.Caption = StringTable.Blank()
        Else
            ' Matched against the sub-prompt set by one of the keyword branches above. Text
            ' arriving in any other state changes nothing.
            Select Case RibbonSetup.EmptySetting
                ' Only the first CachedString425-separated part is read. When it equals Blank, the
                ' previous LineWidth is kept.
                Case StringTable.GetString948()
                    Dim parseDeger() As String = Split(dynamikdeger, StringTable.CachedString425())
                    If parseDeger IsNot Nothing AndAlso parseDeger(0) <> StringTable.Blank() Then
                        CadCommandHelper.LineWidth = Val(parseDeger(0))
                    End If
                    ' A width of 0 turns width mode off, then the prompt returns to the centre
                    ' state.
                    If CadCommandHelper.LineWidth = 0 Then
                        CadCommandHelper.IsWidthActive = False
                    End If
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString935()) & StringTable.PromptSuffix())
                    RibbonSetup.EmptySetting = StringTable.CenterPointMode()
                    CadCommandHelper.PrimaryInput.Caption = StringTable.GetString847()
                    CadCommandHelper.SecondaryInput.Caption = StringTable.GetString756()
                ' Same pattern as width, for elevation. A CursorZ of 0 clears IsOrbiting.
                Case StringTable.GetString943()
                    Dim parseDeger() As String = Split(dynamikdeger, StringTable.CachedString425())
                    If parseDeger IsNot Nothing AndAlso parseDeger(0) <> StringTable.Blank() Then
                        CadCommandHelper.CursorZ = Val(parseDeger(0))
                    End If
                    If CadCommandHelper.CursorZ = 0 Then
                        CadCommandHelper.IsOrbiting = False
                    End If
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString935()) & StringTable.PromptSuffix())
                    RibbonSetup.EmptySetting = StringTable.CenterPointMode()
                    CadCommandHelper.PrimaryInput.Caption = StringTable.GetString847()
                    CadCommandHelper.SecondaryInput.Caption = StringTable.GetString756()
                ' After X is stored, the prompt asks for Y and shows the current CursorY value.
                Case StringTable.GetString941()
                    Dim parseDeger() As String = Split(dynamikdeger, StringTable.CachedString425())
                    If parseDeger IsNot Nothing AndAlso parseDeger(0) <> StringTable.Blank() Then
                        CadCommandHelper.CursorX = Val(parseDeger(0))
                    End If
                    CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.GetString950()) & CadCommandHelper.CursorY & StringTable.CachedString427())
                    RibbonSetup.EmptySetting = StringTable.GetString951()
                ' After Y is stored, the second point is built from the centre and drawn at once,
                ' and the command ends.
                Case StringTable.GetString951()
                    Dim parseDeger() As String = Split(dynamikdeger, StringTable.CachedString425())
                    If parseDeger IsNot Nothing Then
                        If parseDeger(0) <> StringTable.Blank() Then
                            CadCommandHelper.CursorY = Val(parseDeger(0))
                        End If
                        RibbonSetup.MainForm.DrawingMode_alt = 1
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(2)
                        ' X is added and Y is subtracted from the centre. For example, a centre of
                        ' (10, 20, 0) with CursorX 5 and CursorY 3 gives (15, 17, 0).
                        Dim kosenokta As New Vector(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + CadCommandHelper.CursorX, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - CadCommandHelper.CursorY, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                        RibbonSetup.MainForm.CadPolylinePoints(2).Location = kosenokta
                        DrawingCommands.DrawPolygon()
                        ' Clearing EmptySetting and setting DrawingMode 0 ends the command, while
                        ' RunEntityCommand still accepts circle steps in the blank state.
                        RibbonSetup.EmptySetting = StringTable.Blank()
                        CadCommandHelper.SetCommandLineText(StringTable.CommandPrompt(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandHint()) & StringTable.PromptSuffix())
                        RibbonSetup.MainForm.DrawingMode = 0
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Turns the input boxes or the cursor into the next point. After the first point this is a
    ''' polar offset from the last point, and before it the point is absolute. It turns snapping off
    ''' on each call.
    ''' </summary>
    Public Function ReadCursorPoint() As ObjLib.Vector
        CanvasDrawing.IsSnapEnabled = False
        Dim sonuc As ObjLib.Vector = Nothing
        Dim points As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
        Dim sonnokta As New ObjLib.Vector
        If CadCommandHelper.IsDrawingActive = True Then
            ' Past slot 0, the point is the last point moved by the typed or cursor distance along
            ' the typed or cursor angle. Z stays at the vector's initial value.
            If points > 0 Then
                Dim distance As Double = 0.0
                Dim trueAngle As Double = 0.0

                If CadCommandHelper.PrimaryInput.Text <> StringTable.Blank() Then
                    distance = Val(CadCommandHelper.PrimaryInput.Text)
                Else
                    distance = (RibbonSetup.MainForm.CadPolylinePoints(points).Location - RibbonSetup.MainForm.newMousePt).norm2
                End If

                If Not Double.TryParse(CadCommandHelper.SecondaryInput.Text, trueAngle) Then
                    trueAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(points).Location).norm)
                End If

                sonnokta.X = RibbonSetup.MainForm.CadPolylinePoints(points).Location.X + distance * Cos(trueAngle * PI / 180)
                sonnokta.Y = RibbonSetup.MainForm.CadPolylinePoints(points).Location.Y + distance * Sin(trueAngle * PI / 180)

                ' The boxes are cleared and unlocked after they are read, so stale values do not
                ' carry into the next point.
                CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                CadCommandHelper.PrimaryInput.Lock = False
                CadCommandHelper.SecondaryInput.Lock = False

                sonuc = sonnokta
            ElseIf points = 0 Then
                Dim dx As Double = 0.0
                Dim dy As Double = 0.0

                ' Text that is not a number falls back to the cursor, as empty text does.
                If Double.TryParse(CadCommandHelper.PrimaryInput.Text, dx) Then
                    dx = dx - RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.X
                Else
                    dx = RibbonSetup.MainForm.newMousePt.X
                End If

                If Double.TryParse(CadCommandHelper.SecondaryInput.Text, dy) Then
                    dy = dy - RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.Y
                Else
                    dy = RibbonSetup.MainForm.newMousePt.Y
                End If

                CadCommandHelper.PrimaryInput.Text = StringTable.Blank()
                CadCommandHelper.SecondaryInput.Text = StringTable.Blank()

                CadCommandHelper.PrimaryInput.Lock = False
                CadCommandHelper.SecondaryInput.Lock = False
                points = 1

                sonuc = New ObjLib.Vector(dx, dy, 0)
            End If
        End If
        ' Stays Nothing when drawing is not active or the array has no elements.
        Return sonuc
    End Function
End Module
End Namespace
