' Handles one point pick while a drawing command is running. w is the index of the last point
' already stored in MainForm.CadPolylinePoints, and MainForm.DrawingMode picks the branch. A
' branch either appends the next point, advances a per-command step kept in
' RibbonSetup.EmptySetting, or hands control to DispatchDrawingCommand and other command routines.
' When IsDrawingActive is True, modes 3, 4, 40, 41, 42, 15083, 47, 300 and 301 build the point
' from the PrimaryInput and SecondaryInput boxes: an absolute X/Y for the first point, then a
' distance and angle from the last point. Multi-click commands are step chains: each call matches
' EmptySetting against string table entries, writes the next prompt and stores the next step, so
' picks must arrive in order with EmptySetting left alone between them. Option Compare Text makes
' every =, <> and string Select Case in this file case-insensitive.
Option Compare Text
Imports ObjLib
Imports App.Resources

Namespace App
Partial Module CadCommandHelper
    ''' <summary>
    ''' w is passed ByVal, so the w = 1 assignments below only steer the rest of this call, and x is
    ''' only forwarded to RunEntityCommand in modes 1 and 2. A typed first point is stored in slot
    ''' 1, not slot 0, so w counts the points picked so far. The result is 1 for every handled mode.
    ''' It is 0 for modes 140 and 18, for unlisted modes, and when Exit Function leaves early,
    ''' because that returns the Integer default.
    ''' </summary>
    Private Function ProcessDrawingInput(ByVal w As Integer, ByVal x As String) As Integer ' Polyline, Spline
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 5, 11 ' on the fly editing
                ' The point starts as the mouse position and is replaced by the cursor point from
                ' PolylineCommandModule when IsDrawingActive is True.
                Dim sPt As Vector = RibbonSetup.MainForm.newMousePt
                If IsDrawingActive = True Then
                    sPt = PolylineCommandModule.ReadCursorPoint()
                End If
                ' ReDim without Preserve throws away every earlier point and leaves slots 0 and 1,
                ' so this mode always dispatches a one-point list with the new point in slot 1.
                ReDim RibbonSetup.MainForm.CadPolylinePoints(1)
                RibbonSetup.MainForm.CadPolylinePoints(1).Location = sPt
                DispatchDrawingCommand()
                Return 1
            Case 1
                PolylineCommandModule.RunEntityCommand(EntityType.COLORSHADEDPOLYLINE, x, w)
                Return 1
            Case 2
                ' The first point finishes a polygon whose radius and angle are typed in its settings.
                If w = 1 Then DispatchDrawingCommand()
                ' DrawingMode is read again because DispatchDrawingCommand may have run in
                ' between. The circle command runs only if the mode is still 2 at this point.
                If RibbonSetup.MainForm.DrawingMode = 2 Then PolylineCommandModule.RunEntityCommand(EntityType.Circle, x, w)
                Return 1
            Case 3

                ' With IsDrawingActive True, this block stores the point itself from the two input
                ' boxes. With it False, nothing is appended here and only the steps further down
                ' run.
                If IsDrawingActive = True Then
                    If w > 0 Then
                        Dim dist1 As Double = 0
                        Dim ang1 As Double = 0
                        ' A typed distance goes through Val, which reads the leading number with
                        ' '.' as the decimal sign and gives 0 when there is none, so '12abc'
                        ' becomes 12. A box still at its reset text CachedString122 uses the norm2
                        ' of the offset between the last point and the mouse instead.
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            dist1 = Val(PrimaryInput.Text)
                        Else
                            dist1 = (RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.newMousePt).norm2
                        End If

                        ' If the angle text parses in the current culture, that value is kept. If
                        ' it does not, the angle is the direction from the last point to the
                        ' mouse. Angles are in degrees.
                        If Not Double.TryParse(SecondaryInput.Text, ang1) Then
                            ang1 = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(w).Location).norm)
                        End If
                        ' This is a polar step from the last point. With the last point at (5,5),
                        ' distance 10 and angle 90, X = 5 + 10·cos 90° ≈ 5 and Y = 5 + 10·sin 90°
                        ' = 15.
                        Dim lastPt As Vector
                        lastPt.X = RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + dist1 * Math.Cos(ang1 * Math.PI / 180)
                        lastPt.Y = RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + dist1 * Math.Sin(ang1 * Math.PI / 180)

                        ' ReDim Preserve grows the array to w + 2 slots and keeps the earlier
                        ' points, so the new point lands right after the last one. With w = 2 it
                        ' goes into slot 3.
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = lastPt
                        DispatchDrawingCommand()
                        ' Both boxes are reset and unlocked after every stored point, so the next
                        ' point falls back to mouse values unless new text is typed.
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        Return 1
                    ElseIf w = 0 Then
                        ' Each box holds an absolute coordinate for the first point. A box left at
                        ' its reset text takes that coordinate from the mouse, so a typed X can be
                        ' combined with the mouse Y.
                        Dim distx As Double = 0
                        Dim disty As Double = 0
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            ' Unlike Val above, typed text that is not a number is not accepted
                            ' here and no point is stored, so the first point needs clean numeric
                            ' input or the default text.
                            If Not Double.TryParse(PrimaryInput.Text, distx) Then Return 1
                        Else
                            distx = RibbonSetup.MainForm.newMousePt.X
                        End If
                        If SecondaryInput.Text <> StringTable.CachedString122() Then
                            If Not Double.TryParse(SecondaryInput.Text, disty) Then Return 1
                        Else
                            disty = RibbonSetup.MainForm.newMousePt.Y
                        End If
                        ' With w = 0 this grows the array to two slots and puts the first point in
                        ' slot 1.
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = New Vector(distx, disty, 0)
                        DispatchDrawingCommand()
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        ' Only the local copy of w changes. It makes the prompt block below treat
                        ' this call as having one stored point.
                        w = 1
                    End If
                End If

                ' This runs in mode 756 when a value read by three late-bound property gets is
                ' above 0. The property names come from the string table, and CallByName resolves
                ' them at run time.
                If RibbonSetup.MainForm.DrawingMode_alt = 756 Then
                    If CallByName(CallByName(CallByName(GeometryHelpers.ActiveMainform1, StringTable.CachedString569(), CallType.Get), StringTable.CachedString570(), CallType.Get), StringTable.CachedString571(), CallType.Get) > 0 Then
                        Dim str_koordinat As String
                        ' Each entry is read as a String. Contains is the String method, so this
                        ' test stays case-sensitive, unlike the = comparisons under Option Compare
                        ' Text.
                        For Each str_koordinat In CallByName(CallByName(GeometryHelpers.ActiveMainform1, StringTable.CachedString569(), CallType.Get), StringTable.CachedString570(), CallType.Get)
                            If Not str_koordinat Is Nothing Then
                                If str_koordinat.Contains(StringTable.CachedString572()) Then

                                    ' An entry such as 'a|16-b' splits on '|' into 'a' and '16-b'.
                                    ' The part before the first '-' of the second piece, '16', is
                                    ' the layer code tested next.
                                    Dim sp() As String = str_koordinat.Split((New Char() {"|"c}))
                                    Dim layerİndex As String = sp(1).Split((New Char() {"-"c}))(0)
                                    ' All three code groups do the same thing: add a point 10
                                    ' units right of slot 0, dispatch, create the polyline and
                                    ' return. The first entry with a listed code ends the scan,
                                    ' and entries with other codes are passed over.
                                    If layerİndex = "11" OrElse layerİndex = "12" OrElse layerİndex = "16" OrElse layerİndex = "22" OrElse layerİndex = "23" OrElse layerİndex = "24" Then
                                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = RibbonSetup.MainForm.CadPolylinePoints(0).Location + New Vector(10, 0, 0)
                                        DispatchDrawingCommand()
                                        DrawingCommands.CreatePolyline()
                                        Return 1
                                    ElseIf layerİndex = "18" OrElse layerİndex = "20" OrElse layerİndex = "21" Then
                                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = RibbonSetup.MainForm.CadPolylinePoints(0).Location + New Vector(10, 0, 0)
                                        DispatchDrawingCommand()
                                        DrawingCommands.CreatePolyline()
                                        Return 1

                                    ElseIf layerİndex = "13" OrElse layerİndex = "14" OrElse layerİndex = "15" Then

                                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = RibbonSetup.MainForm.CadPolylinePoints(0).Location + New Vector(10, 0, 0)
                                        DispatchDrawingCommand()
                                        DrawingCommands.CreatePolyline()
                                        Return 1

                                    End If
                                End If
                            End If
                        Next


                    End If
                End If


                ' This block runs for a mouse pick as well as after a typed point, because w may
                ' have been set to 1 just above.
                If w > 0 Then

                    ' Mode 780 finishes on any point: the polyline is created and two document
                    ' properties named in the string table are set to 0 through late binding.
                    If RibbonSetup.MainForm.DrawingMode_alt = 780 Then

                        DrawingCommands.CreatePolyline()
                        CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString573(), CallType.Let, 0)
                        CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString574(), CallType.Let, 0)
                        Return 1


                    End If

                    ' The outer AndAlso keeps HitHandles(0) from being read unless mode 756, at
                    ' least two points and at least one hit are all present.
                    If RibbonSetup.MainForm.DrawingMode_alt = 756 AndAlso (w > 1 And EntityCommands.HitHandles.Count > 0) Then
                        ' GCHandle.FromIntPtr turns the stored IntPtr back into a handle, and its
                        ' Target is the object cast to Entity.
                        Dim fsfd2 As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(EntityCommands.HitHandles(0))
                        Dim text_vc As Entity = CType(fsfd2.Target, ObjLib.Entity)
                        If text_vc.Type = ObjLib.EntityType.BLOCK_INSERT Then
                            Dim bloki As ObjLib.BlockInsert = CType(text_vc, ObjLib.BlockInsert)
                            If bloki.TypeAlt = 761 Then


                                Dim katmannss As Object = bloki.Attributes(StringTable.CachedString575()).DefaultValue
                                ' Or does not short-circuit, so both the late-bound property read
                                ' and the attribute comparison are evaluated every time. When
                                ' either holds, the polyline is created and four late-bound calls
                                ' switch the document to the CREATEBOUND_TOOL type.
                                If CType(CallByName(My.Forms.MainWindow.planlamaobj, StringTable.CachedString576(), CallType.Get), ObjLib.iletken_history_type).DosemeSekli <> StringTable.CachedString577() Or katmannss = StringTable.CachedString578() Then
                                    DrawingCommands.CreatePolyline()
                                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString510(), CallType.Method, StringTable.CachedString167())
                                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString574(), CallType.Let, ObjLib.EntityType.CREATEBOUND_TOOL)
                                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString579(), CallType.Let, True)
                                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString580(), CallType.Let, ObjLib.EntityType.CREATEBOUND_TOOL)
                                    Return 1
                                End If


                            End If
                        End If
                    End If

                    ' EmptySetting is set before the Flag_Polyline checks, so the early returns
                    ' for flags 90, 91, 92 and 931 still leave it at this value. Those returns
                    ' skip the prompt and the command history.
                    RibbonSetup.EmptySetting = StringTable.CachedString581()
                    If RibbonSetup.MainForm.Flag_Polyline = 90 Or RibbonSetup.MainForm.Flag_Polyline = 91 Then
                        Return 1
                    End If
                    If RibbonSetup.MainForm.Flag_Polyline = 92 Or RibbonSetup.MainForm.Flag_Polyline = 931 Then
                        Return 1
                    End If

                    ' With one or two points the first prompt is used, with three or more the
                    ' second. The prompt text is then added to KomutCollection.
                    If w < 3 Then
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString582()) & StringTable.CachedString145())
                        HighlightCommands(GetCommandLineText())
                    Else
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString583()) & StringTable.CachedString145())
                        HighlightCommands(GetCommandLineText())
                    End If
                    RibbonSetup.MainForm.KomutCollection.Add(GetCommandLineText())
                    ' After the first point, a second history line records WorldMinY rounded to
                    ' two places, so 3.14159 is written as 3.14.
                    If w = 1 Then
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.CachedString584() & Math.Round(WorldMinY, 2))
                    End If

                    ShowCommandTooltips()
                End If
                Return 1
            Case 47, 300, 301
                ' This is the same typed-input handling as mode 3, except for how the first
                ' point's text is parsed.
                Dim dist, ang, distx, disty As Double
                If IsDrawingActive = True Then
                    If w > 0 Then

                        dist = 0
                        ang = 0
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            dist = Val(PrimaryInput.Text)
                        Else
                            dist = (RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.newMousePt).norm2
                        End If

                        If Not Double.TryParse(SecondaryInput.Text, ang) Then
                            ang = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(w).Location).norm)
                        End If
                        Dim spt As Vector
                        spt.X = RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + dist * Math.Cos(ang * Math.PI / 180)
                        spt.Y = RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + dist * Math.Sin(ang * Math.PI / 180)
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = spt
                        DispatchDrawingCommand()
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        Return 1
                    ElseIf w = 0 Then
                        distx = 0
                        disty = 0
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            ' Double.Parse uses the current culture and throws FormatException for
                            ' text that is not a number, where mode 3 returns 1 instead.
                            distx = Double.Parse(PrimaryInput.Text)
                        Else
                            distx = RibbonSetup.MainForm.newMousePt.X
                        End If
                        If SecondaryInput.Text <> StringTable.CachedString122() Then
                            disty = Double.Parse(SecondaryInput.Text)
                        Else
                            disty = RibbonSetup.MainForm.newMousePt.Y
                        End If
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = New Vector(distx, disty, 0)
                        DispatchDrawingCommand()
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        w = 1

                    End If
                End If

                If w > 0 Then
                    ' On the second point of object types 7, 8 and 9, the picked point is replaced
                    ' by one at a fixed screen-scaled distance from the first point. It lies along
                    ' the axis where the pick moved most.
                    If (RibbonSetup.MainForm.TransmissionObjDraw = 7 Or RibbonSetup.MainForm.TransmissionObjDraw = 9 Or RibbonSetup.MainForm.TransmissionObjDraw = 8) AndAlso w = 2 Then
                        ' The offset is 100 divided by the viewport's X scale factor, so
                        ' ScaleFactor.X = 2 gives an offset of 50 drawing units.
                        Dim offset As Double = 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                        Dim p1 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim p2 As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                        ' With p1 = (0,0), p2 = (30,10) and offset 50, |dx| = 30 beats |dy| = 10
                        ' and p1.X < p2.X, so point 2 becomes (50,0). Equal |dx| and |dy| go to
                        ' the Y branch.
                        If Math.Abs(p1.X - p2.X) > Math.Abs(p1.Y - p2.Y) Then
                            If p1.X > p2.X Then
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = p1 + New Vector(-offset, 0, 0)
                            Else
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = p1 + New Vector(offset, 0, 0)
                            End If
                        ElseIf p1.Y > p2.Y Then
                            RibbonSetup.MainForm.CadPolylinePoints(2).Location = p1 + New Vector(0, -offset, 0)
                        Else
                            RibbonSetup.MainForm.CadPolylinePoints(2).Location = p1 + New Vector(0, offset, 0)
                        End If
                        ' Flag_Polyline holds 60 only for the length of this dispatch and is put
                        ' back to 0 after it.
                        RibbonSetup.MainForm.Flag_Polyline = 60
                        DispatchDrawingCommand()
                        RibbonSetup.MainForm.Flag_Polyline = 0
                        RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                        Return 1
                    End If

                    ' Types 6 and 10 also finish on the second point, but keep the picked point
                    ' unchanged.
                    If (RibbonSetup.MainForm.TransmissionObjDraw = 6 Or RibbonSetup.MainForm.TransmissionObjDraw = 10) AndAlso w = 2 Then
                        RibbonSetup.MainForm.Flag_Polyline = 60
                        DispatchDrawingCommand()
                        RibbonSetup.MainForm.Flag_Polyline = 0
                        RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                        Return 1
                    End If

                    ' As in mode 3, the same flag returns and point-count prompts follow, using
                    ' this mode's own prompt strings.
                    RibbonSetup.EmptySetting = StringTable.CachedString581()
                    If RibbonSetup.MainForm.Flag_Polyline = 90 Or RibbonSetup.MainForm.Flag_Polyline = 91 Then
                        Return 1
                    End If
                    If RibbonSetup.MainForm.Flag_Polyline = 92 Or RibbonSetup.MainForm.Flag_Polyline = 931 Then
                        Return 1
                    End If

                    If w < 3 Then
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString585()) & StringTable.CachedString145())
                        HighlightCommands(GetCommandLineText())
                    Else
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString586()) & StringTable.CachedString145())
                        HighlightCommands(GetCommandLineText())
                    End If
                    RibbonSetup.MainForm.KomutCollection.Add(GetCommandLineText())
                    If w = 1 Then
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.CachedString584() & Math.Round(WorldMinY, 2))
                    End If

                    ShowCommandTooltips()
                End If
                Return 1
            Case 4, 40, 41, 42, 15083 'geometryedit
                ' Typed-input handling matches modes 47, 300 and 301, including Double.Parse for
                ' the first point.
                Dim dist, ang, distx, disty As Double
                If IsDrawingActive = True Then
                    If w > 0 Then


                        dist = 0
                        ang = 0
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            dist = Val(PrimaryInput.Text)
                        Else
                            dist = (RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.newMousePt).norm2
                        End If

                        If Not Double.TryParse(SecondaryInput.Text, ang) Then
                            ang = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(w).Location).norm)
                        End If
                        Dim spt As Vector
                        spt.X = RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + dist * Math.Cos(ang * Math.PI / 180)
                        spt.Y = RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + dist * Math.Sin(ang * Math.PI / 180)
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = spt
                        DispatchDrawingCommand()
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        Return 1
                    ElseIf w = 0 Then
                        distx = 0
                        disty = 0
                        If PrimaryInput.Text <> StringTable.CachedString122() Then
                            distx = Double.Parse(PrimaryInput.Text)
                        Else
                            distx = RibbonSetup.MainForm.newMousePt.X
                        End If
                        If SecondaryInput.Text <> StringTable.CachedString122() Then
                            disty = Double.Parse(SecondaryInput.Text)
                        Else
                            disty = RibbonSetup.MainForm.newMousePt.Y
                        End If
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(w + 1)
                        RibbonSetup.MainForm.CadPolylinePoints(w + 1).Location = New Vector(distx, disty, 0)
                        DispatchDrawingCommand()
                        PrimaryInput.Text = StringTable.CachedString122()
                        SecondaryInput.Text = StringTable.CachedString122()
                        PrimaryInput.Lock = False
                        SecondaryInput.Lock = False
                        w = 1

                    End If
                End If

                ' After the point is stored, each mode runs its own step chain keyed by
                ' EmptySetting. In each inner Select Case the first matching table string wins,
                ' and a value that matches none leaves the step unchanged.
                Select Case RibbonSetup.MainForm.DrawingMode
                    Case 4 'Line

                        ' For a line, the first point shows the next prompt and relabels and
                        ' clears the primary box, and the second point dispatches the line.
                        Select Case w
                            Case 1
                                ' After this branch the step moves to CachedString588, so it does
                                ' not run again until EmptySetting is reset.
                                If RibbonSetup.EmptySetting = StringTable.CachedString243() Then
                                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString587()) & StringTable.CachedString145())
                                    HighlightCommands(GetCommandLineText())
                                    RibbonSetup.EmptySetting = StringTable.CachedString588()
                                    PrimaryInput.Caption = StringTable.CachedString589()
                                    PrimaryInput.Text = StringTable.CachedString122()
                                End If

                            Case 2
                                DispatchDrawingCommand()


                        End Select
                    Case 40 ' parsel


                        ' Three clicks: the first two each show a prompt and move EmptySetting on,
                        ' and the third dispatches.
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString246()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString590()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString591()
                            Case StringTable.CachedString591()

                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString592()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString593()
                            Case StringTable.CachedString593()
                                DispatchDrawingCommand()

                        End Select
                    Case 42
                        ' Two clicks: one prompt, then dispatch on the next pick.
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString246()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString590()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString591()
                            Case StringTable.CachedString591()
                                DispatchDrawingCommand()
                        End Select
                    Case 41
                        ' Two clicks, but the second ends in DrawCircleByCenterRadius rather than
                        ' DispatchDrawingCommand.
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString243()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString594()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString595()
                            Case StringTable.CachedString595()
                                DrawingCommands.DrawCircleByCenterRadius()
                        End Select
                    Case 15083 ' rectangle
                        ' A CachedString139 step runs the tangent command at once. A
                        ' CachedString596 step first shows a prompt and moves to CachedString588,
                        ' whose next click runs it.
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString139()
                                EntityCommands.RunTangentCommand()
                            Case StringTable.CachedString596()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString597()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString588()
                            Case StringTable.CachedString588()
                                EntityCommands.RunTangentCommand()
                        End Select
                    Case 15082 ' point
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString139()
                                EntityCommands.ExecuteFillet()
                        End Select


                End Select
                Return 1

            ' Mode 6 follows a longer chain whose path depends on DrawingMode_alt. With alt 2 the
            ' steps go CachedString605 → CachedString254 → CachedString613, whose next click
            ' dispatches. With alt 9 they go CachedString254 → CachedString612 → CachedString602 →
            ' dispatch.
            Case 6
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString598() 'from
                        ' At this step, alt 6 asks for another point. Alts 5 and 7 dispatch and
                        ' then ask for more, while 1, 2, 9 and 10 only dispatch and leave
                        ' EmptySetting unchanged. Other alt values do nothing.
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case 6
                                ' Unlike most prompts here, these pass the table string directly,
                                ' without GetStr and without the CachedString145 suffix.
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString599())
                                RibbonSetup.EmptySetting = StringTable.CachedString600()
                            Case 1
                                DispatchDrawingCommand()
                            Case 5
                                DispatchDrawingCommand()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString601())
                                RibbonSetup.EmptySetting = StringTable.CachedString602()
                            Case 7
                                DispatchDrawingCommand()
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString603())
                                RibbonSetup.EmptySetting = StringTable.CachedString604()
                            Case 9
                                DispatchDrawingCommand()
                            Case 10
                                DispatchDrawingCommand()
                            Case 2
                                DispatchDrawingCommand()
                        End Select
                    Case StringTable.CachedString605() 'from
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case 1
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString606()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString607()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 2, 3, 4
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString253()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString254()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 5, 6, 7
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString608()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString598()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                        End Select
                    Case StringTable.CachedString607()
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString608()) & StringTable.CachedString145())
                        RibbonSetup.EmptySetting = StringTable.CachedString598()
                        HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                    Case StringTable.CachedString609()
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString610()) & StringTable.CachedString145())
                        RibbonSetup.EmptySetting = StringTable.CachedString598()
                        HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                    ' Each alt value sends this step to a different next step: 1 and 8–10 to
                    ' CachedString612, 2 to CachedString613, 3 to CachedString602 and 4 to
                    ' CachedString616.
                    Case StringTable.CachedString254()

                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case 1
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString611()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString612()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                            Case 2
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString610()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString613()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 3
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString614()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString602()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 4
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString615()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString616()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 8, 9, 10
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString611()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString612()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                        End Select

                    Case StringTable.CachedString612()
                        ' Alts 8, 9 and 10 move on to a final step. Any other alt returns to
                        ' CachedString598, the step that takes the point again.
                        Select Case RibbonSetup.MainForm.DrawingMode_alt

                            Case 8
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString610()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString613()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 9
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString614()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString602()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case 10
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString615()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString616()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)
                            Case Else
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString610()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString598()
                                HighlightCommands(My.Forms.MainWindow.CommandLine.Text)


                        End Select

                    Case StringTable.CachedString617()
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString618()) & StringTable.CachedString145())
                        RibbonSetup.EmptySetting = StringTable.CachedString619()
                        HighlightCommands(My.Forms.MainWindow.CommandLine.Text)

                    ' This step has no action: the click is taken and the step stays where it is.
                    Case StringTable.CachedString620()

                    ' The final steps, and any step not listed above, all dispatch.
                    Case StringTable.CachedString602()
                        DispatchDrawingCommand()
                    Case StringTable.CachedString616()
                        DispatchDrawingCommand()
                    Case StringTable.CachedString613()
                        DispatchDrawingCommand()
                    Case Else
                        DispatchDrawingCommand()
                End Select
                Return 1

            ' Three clicks: two prompts, then dispatch on the third.
            Case 133
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString166()
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString621()) & StringTable.CachedString145())
                        RibbonSetup.EmptySetting = StringTable.CachedString622()
                    Case StringTable.CachedString622()
                        SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString623()) & StringTable.CachedString145())
                        RibbonSetup.EmptySetting = StringTable.CachedString624()
                    Case StringTable.CachedString624()
                        DispatchDrawingCommand()
                End Select
                Return 1
            ' For block insert, the first step places the block. Optional on-screen scale and
            ' rotation steps follow, in that order, before CommitBlockInsert.
            Case 9

                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CachedString193()

                        ' Point 1 must exist. With fewer entries nothing happens and the call
                        ' still returns 1.
                        If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then


                            CanvasDrawing.BlockInsertTool.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            ' When the insert form does not take the point from the screen, the
                            ' list is cut to two slots and the form's BasePt replaces the pick as
                            ' the origin.
                            If BlockInsertForm.InsertScreen = False Then
                                ReDim RibbonSetup.MainForm.CadPolylinePoints(1)
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = BlockInsertForm.BasePt
                                CanvasDrawing.BlockInsertTool.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            End If
                            ' Scale comes before rotation. When both are asked for, the scale step
                            ' is entered first, and its branch below moves on to rotation.
                            If GeometryHelpers.InsertForm.RotationScreen = False And GeometryHelpers.InsertForm.ScaleScreen = False Then
                                DrawingCommands.CommitBlockInsert()
                                Return 1
                            ElseIf GeometryHelpers.InsertForm.ScaleScreen = True Then
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString625()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString626()
                                Return 1
                            ElseIf GeometryHelpers.InsertForm.RotationScreen = True Then
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString627()) & StringTable.CachedString145())
                                RibbonSetup.EmptySetting = StringTable.CachedString628()
                                Return 1
                            End If

                        End If
                    Case StringTable.CachedString626()
                        If IsDrawingActive = False Then
                            ' The scale is the norm2 of the mouse offset from the insert point
                            ' divided by 70% of the block's BBoxGen.X. With BBoxGen.X = 10 (factor
                            ' 7) and a norm2 of 14, the scale is 2. A zero width uses factor 1 so
                            ' the division still has a divisor.
                            Dim factor As Double = 0.7 * CanvasDrawing.BlockInsertTool.blok1.BBoxGen.X
                            If factor = 0 Then factor = 1
                            CanvasDrawing.BlockInsertTool.Scale.X = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm2 / factor
                            CanvasDrawing.BlockInsertTool.Scale.Y = CanvasDrawing.BlockInsertTool.Scale.X
                            CanvasDrawing.BlockInsertTool.Scale.Z = CanvasDrawing.BlockInsertTool.Scale.X

                        Else
                            ' With IsDrawingActive True, the scale is the X difference between the
                            ' mouse and the insert point, so a mouse left of that point gives a
                            ' negative scale. All three axes get the same value.
                            CanvasDrawing.BlockInsertTool.Scale.X = (RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X)
                            CanvasDrawing.BlockInsertTool.Scale.Y = CanvasDrawing.BlockInsertTool.Scale.X
                            CanvasDrawing.BlockInsertTool.Scale.Z = CanvasDrawing.BlockInsertTool.Scale.X
                        End If


                        ' The chosen scale is written back to the insert form's three scale fields
                        ' before the commit or the rotation step.
                        GeometryHelpers.InsertForm.BlkScaleX = CanvasDrawing.BlockInsertTool.Scale.X
                        GeometryHelpers.InsertForm.BlkScaleY = CanvasDrawing.BlockInsertTool.Scale.Y
                        GeometryHelpers.InsertForm.BlkScaleZ = CanvasDrawing.BlockInsertTool.Scale.Z
                        If GeometryHelpers.InsertForm.RotationScreen = False Then
                            DrawingCommands.CommitBlockInsert()
                            Return 1
                        ElseIf GeometryHelpers.InsertForm.RotationScreen = True Then
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString627()) & StringTable.CachedString145())
                            RibbonSetup.EmptySetting = StringTable.CachedString628()
                            Return 1
                        End If
                    Case StringTable.CachedString628()
                        ' Only when IsDrawingActive is True is the angle set here, from the
                        ' mouse's X offset. Otherwise the angle already on BlockInsertTool is kept
                        ' and committed.
                        If IsDrawingActive = True Then
                            CanvasDrawing.BlockInsertTool.Angle.Z = RibbonSetup.MainForm.newMousePt.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                            GeometryHelpers.InsertForm.BlkAngle = CanvasDrawing.BlockInsertTool.Angle.Z
                        End If

                        DrawingCommands.CommitBlockInsert()
                        Return 1
                    Case Else

                End Select
                Return 1
            Case 2021
                DrawingCommands.CreateAttributeText()
                Return 1

            Case 2022 ' mtext
                ' Every multiline text step needs point 1, so a list with only slot 0 does nothing
                ' and returns 1.
                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                    Select Case RibbonSetup.EmptySetting
                        Case StringTable.CachedString629()
                            Dim Str As Double = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght
                            RibbonSetup.EmptySetting = StringTable.CachedString630()
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString631()) & StringTable.CachedString145())
                            HighlightCommands(GeometryHelpers.GetStr(StringTable.CachedString631()))
                        Case StringTable.CachedString202()
                            RibbonSetup.EmptySetting = StringTable.CachedString630()
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString631()) & StringTable.CachedString145())
                            HighlightCommands(GeometryHelpers.GetStr(StringTable.CachedString631()))
                            ' This step also sets the preview origin from point 1 before asking
                            ' for the next input.
                            RubberBandPreview.MtextPreview.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Case StringTable.CachedString630()
                            ' Rotation comes from the direction origin → point 3 only when
                            ' IsDrawingActive is False and at least four entries exist. Otherwise
                            ' the current Angle.Z stays.
                            If IsDrawingActive = False And RibbonSetup.MainForm.CadPolylinePoints.Count > 3 Then
                                RubberBandPreview.MtextPreview.Angle.Z = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RubberBandPreview.MtextPreview.Origin).norm)

                            End If
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString632())
                            RibbonSetup.EmptySetting = StringTable.CachedString633()
                            RibbonSetup.MainForm.ActiveGlControl.Cursor = Cursors.Default
                            RubberBandPreview.MtextPreview.textStr = StringTable.CachedString122()
                            ' The box width is the horizontal distance from the origin to point 2,
                            ' so origin X 2 and point 2 X 12 give 10.
                            RubberBandPreview.MtextPreview.MLineWidth = Math.Abs(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X - RubberBandPreview.MtextPreview.Origin.X)
                            RubberBandPreview.MtextPreview._Layer = RibbonSetup.MainForm.activePage.ActiveLayerIndex
                            RubberBandPreview.MtextPreview._Color = RibbonSetup.MainForm.activePage.ActiveColorIndex
                            RubberBandPreview.MtextPreview.MlineSpacing = 1
                            RubberBandPreview.MtextPreview.AttachmentPoint = AttachmentPointStyle.TopLeft
                            ' A new Timer is created each time with a 500 ms interval, and OnShown
                            ' is attached to that new instance before it is enabled.
                            CursorTimer = New System.Windows.Forms.Timer
                            CursorTimer.Interval = 500
                            ' These CubeNo values decide which box the click test in modes
                            ' 2023/2024 checks. Only MtextPreview, set to −1 here, is non-zero, so
                            ' only its box is tested.
                            RibbonSetup.MainForm.TaslakText.CubeNo = 0
                            ' Switching DrawingMode to 2024 sends the next click to the edit-text
                            ' branch further down.
                            RibbonSetup.MainForm.DrawingMode = 2024
                            RubberBandPreview.MtextPreview.CubeNo = -1
                            RubberBandPreview.MtextPreview.BeamPos = 0
                            RubberBandPreview.MtextPreview.BeamPos2 = 0
                            RubberBandPreview.MtextPreview.TextStyle = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                            RubberBandPreview.MtextPreview.FontSize = RubberBandPreview.MtextPreview.TextStyle.FontSize

                            ' A style with font size 0 falls back to 12.
                            If RubberBandPreview.MtextPreview.FontSize = 0 Then
                                RubberBandPreview.MtextPreview.FontSize = 12
                            End If

                            ' ReDim without Preserve gives Points four fresh slots, indices 0 to
                            ' 3.
                            ReDim RubberBandPreview.MtextPreview.Points(3)
                            RubberBandPreview.MtextPreview.textStr = StringTable.CachedString143()
                            RubberBandPreview.MtextPreview.RegenTextData()
                            RubberBandPreview.MtextPreview.BBoxupdate()
                            ' The editor form is created once and then reused, and its position is
                            ' set only on creation. Left is the main window's left plus the
                            ' mouse's projected window X. Top is the main window's top plus 220,
                            ' or plus 190 when the window is maximized.
                            If GeometryHelpers.MTextForm Is Nothing Then


                                GeometryHelpers.MTextForm = New MTextEdit()
                                Dim winPt As Vector = CanvasDrawing.ProjectToWindow(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, 0)
                                Dim heigth As Integer = 220
                                If My.Forms.MainWindow.WindowState = FormWindowState.Maximized Then heigth = 190
                                GeometryHelpers.MTextForm.Location = New Point(CInt(My.Forms.MainWindow.Left + winPt.X), My.Forms.MainWindow.Top + heigth)

                            End If
                            GeometryHelpers.MTextForm.Visible = False
                            ' Show with the main window as owner keeps the editor form above that
                            ' window.
                            GeometryHelpers.MTextForm.Show(My.Forms.MainWindow)
                            AddHandler CursorTimer.Tick, AddressOf EventHooks.Instance.OnShown
                            CursorTimer.Enabled = True
                        Case StringTable.CachedString166()
                            Dim ts As TextStylesInfo = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                            RubberBandPreview.MtextPreview.TextStyle = ts
                            ' A style with size 0 has no fixed height, so the height step
                            ' CachedString636 comes next, with the current preview size shown as
                            ' default. A fixed size skips straight to the rotation step
                            ' CachedString638 and shows the current Rotation.
                            If ts.FontSize = 0.0! Then
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString634()) & StringTable.CachedString635() & RubberBandPreview.MtextPreview.FontSize & StringTable.CachedString427())
                                RibbonSetup.EmptySetting = StringTable.CachedString636()
                            Else
                                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString637()) & StringTable.CachedString635() & RubberBandPreview.MtextPreview.Rotation & StringTable.CachedString427())
                                RibbonSetup.EmptySetting = StringTable.CachedString638()
                            End If
                            RubberBandPreview.MtextPreview.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            RibbonSetup.MainForm.currentOTRACTPt = RubberBandPreview.MtextPreview.Origin

                        Case StringTable.CachedString636()
                            ' The height is the length from point 1 to point 2, so (0,0) and (3,4)
                            ' give 5.
                            RubberBandPreview.MtextPreview.FontSize = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght
                            RibbonSetup.MainForm.currentOTRACTPt = RubberBandPreview.MtextPreview.Origin
                            RibbonSetup.EmptySetting = StringTable.CachedString630()
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString631()) & StringTable.CachedString145())
                            HighlightCommands(GeometryHelpers.GetStr(StringTable.CachedString631()))
                        Case StringTable.CachedString638()
                            If IsDrawingActive = False And RibbonSetup.MainForm.CadPolylinePoints.Count > 3 Then
                                RubberBandPreview.MtextPreview.Angle.Z = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RubberBandPreview.MtextPreview.Origin).norm)
                            End If

                            RibbonSetup.EmptySetting = StringTable.CachedString630()
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString631()) & StringTable.CachedString145())
                            HighlightCommands(GeometryHelpers.GetStr(StringTable.CachedString631()))
                        Case StringTable.CachedString633()

                    End Select
                End If
                Return 1

            ' This is single-line text. The last height and angle are kept in EntityActions and
            ' WorldMaxY and shown as defaults for the next text.
            Case 2020
                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                    Select Case RibbonSetup.EmptySetting
                        Case StringTable.CachedString166()
                            Dim ts As TextStylesInfo = RibbonSetup.MainForm.TextStyles(RibbonSetup.MainForm.CurrentTextStyle)
                            RibbonSetup.MainForm.TaslakText.TextStyle = ts
                            ' A stored height of 0 is replaced by 10 before it is shown as the
                            ' default.
                            If EntityActions = 0 Then EntityActions = 10
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString634()) & StringTable.CachedString635() & EntityActions & StringTable.CachedString427())
                            RibbonSetup.EmptySetting = StringTable.CachedString636()
                            RibbonSetup.MainForm.TaslakText.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            RibbonSetup.MainForm.currentOTRACTPt = RibbonSetup.MainForm.TaslakText.Origin
                        Case StringTable.CachedString636()
                            ' The height is the length from point 1 to point 2 and is saved in
                            ' EntityActions for the next text. A zero length, when point 2 equals
                            ' point 1, falls back to 10.
                            RibbonSetup.MainForm.TaslakText.FontSize = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght
                            EntityActions = RibbonSetup.MainForm.TaslakText.FontSize
                            If EntityActions = 0 Then
                                EntityActions = 10
                                RibbonSetup.MainForm.TaslakText.FontSize = 10
                            End If
                            ' WorldMaxY, the last angle used, is shown as the default for the
                            ' rotation step.
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString637()) & StringTable.CachedString635() & WorldMaxY & StringTable.CachedString427())
                            RibbonSetup.EmptySetting = StringTable.CachedString638()
                            RibbonSetup.MainForm.currentOTRACTPt = RibbonSetup.MainForm.TaslakText.Origin
                            RibbonSetup.MainForm.TaslakText.Text = StringTable.CachedString122()
                        Case StringTable.CachedString638()
                            ' If IsDrawingActive is False or the angle box is at its reset text,
                            ' and point 3 exists, the angle is the direction origin → point 3.
                            ' Otherwise typed text is parsed with Double.Parse, which throws on
                            ' non-numeric text; failing both, the last angle is kept. The result
                            ' is saved in WorldMaxY.
                            If (IsDrawingActive = False Or SecondaryInput.Text = StringTable.CachedString122()) And RibbonSetup.MainForm.CadPolylinePoints.Count > 3 Then
                                RibbonSetup.MainForm.TaslakText.Angle.Z = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.TaslakText.Origin).norm)
                            ElseIf SecondaryInput.Text <> StringTable.CachedString122() Then
                                RibbonSetup.MainForm.TaslakText.Angle.Z = Double.Parse(SecondaryInput.Text)
                            Else
                                RibbonSetup.MainForm.TaslakText.Angle.Z = WorldMaxY
                            End If
                            WorldMaxY = RibbonSetup.MainForm.TaslakText.Angle.Z
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, StringTable.CachedString632())
                            RibbonSetup.EmptySetting = StringTable.CachedString633()

                            RibbonSetup.MainForm.ActiveGlControl.Cursor = Cursors.Default
                            RibbonSetup.MainForm.TaslakText.textStr = StringTable.CachedString122()

                            RibbonSetup.MainForm.TaslakText.BBoxupdate()
                            RibbonSetup.MainForm.TaslakText.GetBeamPosition(RibbonSetup.MainForm.TaslakText.Origin)
                            CursorTimer = New System.Windows.Forms.Timer
                            CursorTimer.Interval = 500
                            RubberBandPreview.MtextPreview.CubeNo = 0
                            RubberBandPreview.MtextPreview.EditMode = False
                            ' The input control is moved to X = −10000000, out of view, and its
                            ' Tag and Text are reset.
                            RibbonSetup.MainForm.TextDegerGirisi.Left = -10000000
                            RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.CachedString125()
                            RibbonSetup.MainForm.TextDegerGirisi.Text = StringTable.CachedString122()
                            ' Snapping is turned off while the text is being typed.
                            CanvasDrawing.IsSnapEnabled = False



                            ' As in mode 2022 a new 500 ms timer is created, but here its Tick
                            ' runs OnClosing.
                            AddHandler CursorTimer.Tick, AddressOf EventHooks.Instance.OnClosing
                            CursorTimer.Enabled = True
                        Case StringTable.CachedString633()
                            ' While the timer runs, a click inside the text's real bounding box
                            ' only moves the beam position to the click and leaves through Exit
                            ' Function, returning 0. A click outside commits the text.
                            If Not CursorTimer Is Nothing AndAlso CursorTimer.Enabled Then
                                Dim kareler(3) As ObjLib.Vector
                                RibbonSetup.MainForm.TaslakText.GetRealBoundingBox(kareler(0), kareler(1), kareler(2), kareler(3))
                                ' The four corners form a GraphicsPath polygon and a Region.
                                ' IsVisible tests RawCoord against it as Single values, and both
                                ' objects are disposed right after the test.
                                Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
                                Dim sPts(3) As System.Drawing.PointF
                                sPts(0) = New PointF(kareler(0).X, kareler(0).Y)

                                sPts(1) = New PointF(kareler(1).X, kareler(1).Y)
                                sPts(2) = New PointF(kareler(2).X, kareler(2).Y)
                                sPts(3) = New PointF(kareler(3).X, kareler(3).Y)
                                gp.AddPolygon(sPts)

                                Dim rgn As System.Drawing.Region = New System.Drawing.Region(gp)
                                Dim gırdı As Boolean = rgn.IsVisible(CSng(RibbonSetup.MainForm.RawCoord.X), CSng(RibbonSetup.MainForm.RawCoord.Y))
                                rgn.Dispose()
                                gp.Dispose()
                                If gırdı Then
                                    RibbonSetup.MainForm.TaslakText.GetBeamPosition(RibbonSetup.MainForm.RawCoord)
                                    Exit Function
                                End If
                            End If
                            ' After committing, the tool is reset for the next text at the mouse:
                            ' the mode returns to 2020 and the step stays at CachedString633.
                            DrawingCommands.CreateTextFromTaslak()
                            RibbonSetup.MainForm.DrawingMode_alt = 0
                            RibbonSetup.MainForm.TaslakText.Origin = RibbonSetup.MainForm.newMousePt
                            RibbonSetup.MainForm.TaslakText.textStr = StringTable.CachedString122()
                            RibbonSetup.MainForm.DrawingMode = 2020
                            RibbonSetup.EmptySetting = StringTable.CachedString633()
                            SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString160()) & StringTable.CachedString145())
                        Case StringTable.CachedString200()
                            ' This step places the text at the mouse and creates it in a single
                            ' click.
                            RibbonSetup.MainForm.TaslakText.Origin = RibbonSetup.MainForm.newMousePt
                            DrawingCommands.CreateTextFromTaslak()
                    End Select
                End If
                Return 1


            Case 2023, 2024 ' edit mtext
                ' Editing a text: a click either stays in editing or commits the text.
                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then
                    Select Case RibbonSetup.EmptySetting

                        Case StringTable.CachedString633()
                            If Not CursorTimer Is Nothing AndAlso CursorTimer.Enabled Then


                                ' Each box is tested only when its CubeNo is non-zero. A click
                                ' inside either box leaves through Exit Function with 0 and keeps
                                ' editing.
                                If RibbonSetup.MainForm.TaslakText.CubeNo <> 0 Then
                                    Dim kareler(3) As ObjLib.Vector
                                    RibbonSetup.MainForm.TaslakText.GetRealBoundingBox(kareler(0), kareler(1), kareler(2), kareler(3))
                                    Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
                                    Dim sPts(3) As System.Drawing.PointF
                                    sPts(0) = New PointF(kareler(0).X, kareler(0).Y)

                                    sPts(1) = New PointF(kareler(1).X, kareler(1).Y)
                                    sPts(2) = New PointF(kareler(2).X, kareler(2).Y)
                                    sPts(3) = New PointF(kareler(3).X, kareler(3).Y)
                                    gp.AddPolygon(sPts)

                                    Dim rgn As System.Drawing.Region = New System.Drawing.Region(gp)
                                    Dim gırdı As Boolean = rgn.IsVisible(CSng(RibbonSetup.MainForm.RawCoord.X), CSng(RibbonSetup.MainForm.RawCoord.Y))
                                    rgn.Dispose()
                                    gp.Dispose()
                                    If gırdı Then
                                        Exit Function
                                    End If
                                End If

                                If RubberBandPreview.MtextPreview.CubeNo <> 0 Then

                                    Dim kareler(3) As ObjLib.Vector
                                    RubberBandPreview.MtextPreview.GetRealBoundingBox(kareler(0), kareler(1), kareler(2), kareler(3))
                                    Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
                                    Dim sPts(3) As System.Drawing.PointF
                                    sPts(0) = New PointF(kareler(0).X, kareler(0).Y)

                                    sPts(1) = New PointF(kareler(1).X, kareler(1).Y)
                                    sPts(2) = New PointF(kareler(2).X, kareler(2).Y)
                                    sPts(3) = New PointF(kareler(3).X, kareler(3).Y)
                                    gp.AddPolygon(sPts)

                                    Dim rgn As System.Drawing.Region = New System.Drawing.Region(gp)
                                    Dim gırdı As Boolean = rgn.IsVisible(CSng(RibbonSetup.MainForm.RawCoord.X), CSng(RibbonSetup.MainForm.RawCoord.Y))
                                    rgn.Dispose()
                                    gp.Dispose()
                                    If gırdı Then
                                        Exit Function
                                    End If
                                End If
                            End If


                            ' The text is committed, then the timer is disposed and cleared so the
                            ' next text sequence creates its own.
                            DrawingCommands.CommitTextEdit()
                            CursorTimer.Dispose()
                            CursorTimer = Nothing

                    End Select
                End If
                Return 1

            ' For a hatch pick, the click becomes the hatch origin and the selection collections
            ' are emptied. The old preview is then removed and the region under the mouse's window
            ' point is chosen and previewed. Finally the view is repainted and its background
            ' image saved.
            Case 1600 'hatch
                RibbonSetup.MainForm.Default_HatchOrigin = RibbonSetup.MainForm.newMousePt
                EntityCommands.Blocks.Clear()
                EntityCommands.Groups.Clear()
                EntityCommands.SelectedHandles.Clear()
                SelectionOps.ScratchCollection.Clear()
                EntityCommands.Cameras.Clear()
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.TaslakHatcSil()
                ' Region picking uses the window coordinates in MouseWinPt, not the world point
                ' newMousePt.
                RegionHatcher.SelectRegionAt(RibbonSetup.MainForm.MouseWinPt.X, RibbonSetup.MainForm.MouseWinPt.Y)
                RibbonSetup.MainForm.HatchTaslakPreview()
                ' SecilenCizgiler is cleared after the preview is built as well as before it.
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                RibbonSetup.MainForm.Cursor = System.Windows.Forms.Cursors.Default
                Return 1
            Case 1601 'hatch mouse down

                ' This ends the hatch pick: the origin is stored, the point list is cut to one
                ' slot and DrawingMode is set to 0.
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.Default_HatchOrigin = RibbonSetup.MainForm.newMousePt
                ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                RibbonSetup.MainForm.DrawingMode = 0

                Return 1

            Case 1602 'hatch
                ' CommandCounter and the point list are reset before the prompt is shown and the
                ' hatch preview is rebuilt.
                CommandCounter = 0

                ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString639()) & StringTable.CachedString145())
                RegionHatcher.RebuildHatchPreview()
                Return 1
            Case 15081
                ' Rectangle selection needs both corners, in slots 1 and 2, so more than two
                ' entries. Afterwards both modes go back to 0 and the list to one slot; with fewer
                ' entries the call just returns 1.
                If RibbonSetup.MainForm.CadPolylinePoints.Count > 2 Then
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString208()) & StringTable.CachedString145())
                    SelectionOps.SelectWithinRectangle()
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
                End If
                Return 1
            Case 140
                ' Mode 140 dispatches but then drops out of the Select, so it returns 0 like mode
                ' 18.
                DispatchDrawingCommand()
            Case 18


        End Select


        ' Reached only for modes 140 and 18 and for DrawingMode values with no Case.
        Return 0
    End Function
End Module
End Namespace
