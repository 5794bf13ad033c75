' Handles one confirmation step of whatever CAD command is active. DispatchDrawingCommand reads
' the shared MainForm.DrawingMode, and often DrawingMode_alt and the EmptySetting state string,
' then runs that command's next step and returns 1, or returns 0 when the mode is not handled
' here. Multi-step commands advance by rewriting EmptySetting and the command-line prompt, so each
' call moves one state forward and the next call resumes from there. Picked points are read from
' MainForm.CadPolylinePoints from index 1 upward, and ReDim to upper bound 0 clears the picks.
' Many steps reach other objects through CallByName with member names taken from StringTable.
' Option Compare Text makes the string equality tests and the Select Case matches on state strings
' and tab names case-insensitive.
Option Compare Text
Imports ObjLib
Imports System.Math
Imports OpenTK.Graphics.OpenGL4
Imports ObjLib.GeometryHelpers
Imports App.Resources

Namespace App
Partial Module CadCommandHelper


    ''' <summary>
    ''' The result is 1 when the active mode was handled and 0 when it was not. w is a step number
    ''' read only by modes 12 and 2091, and x is compared only in the offset mode's distance step.
    ''' Every branch of the first Select returns, so control reaches the second Select only for
    ''' modes the first one does not list. A mode absent from both gives 0 through Case Else.
    ''' </summary>
    Function DispatchDrawingCommand(ByVal w As Integer, ByVal x As String) As Integer
        Select Case MainForm.DrawingMode

            ' Mode 12 is handled only for sub-modes 1, 2, 6 and 8. For any other sub-mode the call
            ' reports not handled before w is looked at.
            Case 12

                Select Case MainForm.DrawingMode_alt
                    Case 1, 2, 6, 8
                    Case Else
                        Return 0
                End Select
                ' w selects the step: 1 shows the first prompt, 2 either prompts again or, for
                ' sub-mode 2, ends the command, and 3 hands over to the parameterless
                ' DispatchDrawingCommand overload. Any other w does nothing yet still returns 1.
                Select Case w

                    Case 1
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString503()) & StringTable.PromptTerminator())
                        ' EmptySetting records which prompt is showing, and later calls match on
                        ' it. HighlightCommands receives the command-line text that was just set.
                        EmptySetting = StringTable.CachedString504()
                        HighlightCommands(GetCommandLineText())
                    Case 2

                        Select Case MainForm.DrawingMode_alt
                            Case 1, 6, 8
                                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString505()) & StringTable.PromptTerminator())
                                EmptySetting = StringTable.CachedString506()
                                HighlightCommands(GetCommandLineText())
                            Case 2
                                ' Sub-mode 2 finishes at the second step. The picks are cleared,
                                ' the mode returns to idle with sub-mode 1, and the view is
                                ' repainted without the picks.
                                ReDim MainForm.CadPolylinePoints(0)
                                ReDim MainForm.CadPolylinePoints(0)
                                MainForm.DrawingMode = 0
                                MainForm.DrawingMode_alt = 1
                                MainForm.glControlPaint()
                        End Select

                    Case 3
                        DispatchDrawingCommand()
                End Select
                Return 1
            Case 98430
                ' The mouse point is passed to an object reached through a property of ENHObj,
                ' using two late-bound calls whose member names come from StringTable. CallByName
                ' raises MissingMemberException at run time if a name matches no member.
                CallByName(CallByName(AlnoRen.MainForm.ENHObj, StringTable.CachedString538(), CallType.Get), StringTable.CachedString539(), CallType.Method, MainForm.newMousePt)
                Return 1
            Case 98432
                ' Two picked corners are needed, at indices 1 and 2, so Count must exceed 2. With
                ' fewer picks the step does nothing and still returns 1.
                If MainForm.CadPolylinePoints.Count > 2 Then
                    Dim firstCorner As Vector = MainForm.CadPolylinePoints(1).Location
                    Dim secondCorner As Vector = MainForm.CadPolylinePoints(2).Location
                    ' Any corner coordinate inside the ±1e10 starting values replaces them, so
                    ' after the eight tests min and max hold the smaller and larger value on each
                    ' axis. CLng rounds to the nearest whole number, with halves going to even.
                    ' Example: corners (30.4, 5) and (10, 40.6) give minX 10, maxX 30, minY 5 and
                    ' maxY 41.
                    Dim minX As Long = 10000000000
                    Dim minY As Long = 10000000000
                    Dim maxX As Long = -10000000000
                    Dim maxY As Long = -10000000000
                    If firstCorner.X < minX Then minX = CLng(firstCorner.X)
                    If secondCorner.X < minX Then minX = CLng(secondCorner.X)
                    If firstCorner.Y < minY Then minY = CLng(firstCorner.Y)
                    If secondCorner.Y < minY Then minY = CLng(secondCorner.Y)
                    If firstCorner.X > maxX Then maxX = CLng(firstCorner.X)
                    If secondCorner.X > maxX Then maxX = CLng(secondCorner.X)
                    If firstCorner.Y > maxY Then maxY = CLng(firstCorner.Y)
                    If secondCorner.Y > maxY Then maxY = CLng(secondCorner.Y)
                    ' The rectangle starts at (minX, minY), and its width and height are the
                    ' max-minus-min differences, so neither is negative. The example above gives
                    ' (10, 5, 20, 36). CInt throws OverflowException if any of these values is
                    ' outside the Integer range.
                    Dim selectionRect As System.Drawing.RectangleF = New System.Drawing.Rectangle(CInt(minX), CInt(minY), CInt(maxX - minX), CInt(maxY - minY))
                    CallByName(AlnoRen.MainForm.planlamaobj, StringTable.CachedString511(), CallType.Method, selectionRect)
                    ' After the rectangle is passed on, the picks are cleared and the usual
                    ' refresh runs in a fixed order: rebuild the drawing list, repaint, then save
                    ' the background image. The same order follows every edit in this function.
                    ReDim MainForm.CadPolylinePoints(0)
                    MainForm.CizimListUpdate(0)
                    MainForm.glControlPaint()
                    MainForm.savebackgroundimage()
                End If
                Return 1
            Case 50004
                ' When Edsobj does not exist the mode is reported as not handled. The three Edsobj
                ' modes differ only in the member name invoked with the mouse point. Each then
                ' refreshes and sets both mode fields to 0, so the command ends after one
                ' confirmation.
                If AlnoRen.MainForm.Edsobj Is Nothing Then Return 0
                CallByName(AlnoRen.MainForm.Edsobj, StringTable.CachedString507(), CallType.Method, MainForm.newMousePt)
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                MainForm.DrawingMode = 0
                MainForm.DrawingMode_alt = 0
                Return 1
            Case 50003
                If AlnoRen.MainForm.Edsobj Is Nothing Then Return 0
                CallByName(AlnoRen.MainForm.Edsobj, StringTable.CachedString508(), CallType.Method, MainForm.newMousePt)
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                MainForm.DrawingMode = 0
                MainForm.DrawingMode_alt = 0
                Return 1
            Case 50000
                If AlnoRen.MainForm.Edsobj Is Nothing Then Return 0
                CallByName(AlnoRen.MainForm.Edsobj, StringTable.CachedString509(), CallType.Method, MainForm.newMousePt)
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                MainForm.DrawingMode = 0
                MainForm.DrawingMode_alt = 0
                Return 1
            Case 40003
                If MainForm.CadPolylinePoints.Count > 2 Then
                    ' The distance between the first two picks is stored in PolylinePreview._alpha
                    ' before the picks are cleared and before the late-bound call on ActiveDoc1 is
                    ' made. Example: picks (0,0) and (3,4) store 5.
                    Dim a3 As Vector = MainForm.CadPolylinePoints(1).Location - MainForm.CadPolylinePoints(2).Location
                    Dim _mesafe As Double = a3.Lenght
                    RubberBandPreview.PolylinePreview._alpha = _mesafe
                    ReDim MainForm.CadPolylinePoints(0)
                    CallByName(ActiveDoc1, StringTable.CachedString510(), CallType.Method, StringTable.DimensionCommandKey())
                End If
                Return 1
            Case 20003
                ' Route point modes 20003, 20004 and 20001 return 1 without doing anything when
                ' RotaObj is missing. The Edsobj modes return 0 in the same situation.
                If AlnoRen.MainForm.RotaObj Is Nothing Then Return 1
                ' The label is built from the viewport's coordlatlon X and Y. Each is converted to
                ' text with CachedString425 replaced by CachedString426, and the two are then
                ' joined with CachedString425 between them.
                Dim _label As String = MainForm.activePage.activeViewPort.coordlatlon.X.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426()) & StringTable.CachedString425() & MainForm.activePage.activeViewPort.coordlatlon.Y.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426())
                ' The label text is assigned to a property three levels down inside RotaObj. Mode
                ' 20004 reaches that property through a different middle member, CachedString515
                ' instead of CachedString513.
                CallByName(CallByName(CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString512(), CallType.Get), StringTable.CachedString513(), CallType.Get), StringTable.LabelPropertyName(), CallType.Let, _label)
                Dim RotaLayer = MainForm.activePage.ActiveLineType
                Dim rotaLyr As Layers = MainForm.activePage.LayerCollection(StringTable.RouteLayerName())
                Dim GlId = GetGlID()
                ' A point entity is created at the mouse position on the layer named by
                ' RouteLayerName. Its colour components are 0, 0 and 1, its id comes from GetGlID,
                ' and its last argument is -1.
                Dim pntent As New PointEnt(MainForm.newMousePt, 0, GlId, rotaLyr, New AciColor(0.0F, 0.0F, 1.0F), -1)
                Dim rotaObject As Object = AlnoRen.MainForm.RotaObj
                ' The counter property on RotaObj is incremented and read back, so each placed
                ' point is labelled with the next number. Example: a counter of 4 becomes 5 and
                ' the point shows 5. BBoxupdate and regen run after the label is set.
                CallByName(rotaObject, StringTable.CachedString514(), CallType.Let, CallByName(rotaObject, StringTable.CachedString514(), CallType.Get) + 1)
                pntent.label = CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString514(), CallType.Get)
                pntent.BBoxupdate()
                pntent.regen()
                pntent = Nothing
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                Return 1
            Case 20004
                If AlnoRen.MainForm.RotaObj Is Nothing Then Return 1
                Dim _label As String = MainForm.activePage.activeViewPort.coordlatlon.X.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426()) & StringTable.CachedString425() & MainForm.activePage.activeViewPort.coordlatlon.Y.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426())
                CallByName(CallByName(CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString512(), CallType.Get), StringTable.CachedString515(), CallType.Get), StringTable.LabelPropertyName(), CallType.Let, _label)
                Dim RotaLayer = MainForm.activePage.ActiveLineType
                Dim rotaLyr As Layers = MainForm.activePage.LayerCollection(StringTable.RouteLayerName())
                Dim GlId = GetGlID()
                Dim pntent As New PointEnt(MainForm.newMousePt, 0, GlId, rotaLyr, New AciColor(0.0F, 0.0F, 1.0F), -1)
                Dim rotaObject As Object = AlnoRen.MainForm.RotaObj
                CallByName(rotaObject, StringTable.CachedString514(), CallType.Let, CallByName(rotaObject, StringTable.CachedString514(), CallType.Get) + 1)
                pntent.label = CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString514(), CallType.Get)
                pntent.BBoxupdate()
                pntent.regen()
                pntent = Nothing
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                Return 1
            Case 20001
                If AlnoRen.MainForm.RotaObj Is Nothing Then Return 1
                Dim _label As String = MainForm.activePage.activeViewPort.coordlatlon.X.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426()) & StringTable.CachedString425() & MainForm.activePage.activeViewPort.coordlatlon.Y.ToString.Replace(StringTable.CachedString425(), StringTable.CachedString426()) & Environment.NewLine
                ' Mode 20001 differs from 20003 and 20004 only here. The text gets a trailing
                ' Environment.NewLine and is passed to a late-bound method instead of being
                ' assigned to a property.
                CallByName(CallByName(CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString512(), CallType.Get), StringTable.CachedString516(), CallType.Get), StringTable.CachedString517(), CallType.Method, _label)
                Dim RotaLayer = MainForm.activePage.ActiveLineType
                Dim rotaLyr As Layers = MainForm.activePage.LayerCollection(StringTable.RouteLayerName())
                Dim GlId = GetGlID()
                Dim pntent As New PointEnt(MainForm.newMousePt, 0, GlId, rotaLyr, New AciColor(0.0F, 0.0F, 1.0F), -1)
                Dim rotaObject As Object = AlnoRen.MainForm.RotaObj
                CallByName(rotaObject, StringTable.CachedString514(), CallType.Let, CallByName(rotaObject, StringTable.CachedString514(), CallType.Get) + 1)
                pntent.label = CallByName(AlnoRen.MainForm.RotaObj, StringTable.CachedString514(), CallType.Get)
                pntent.BBoxupdate()
                pntent.regen()
                pntent = Nothing
                MainForm.CizimListUpdate(0)
                MainForm.glControlPaint()
                MainForm.savebackgroundimage()
                Return 1
            Case 20002
                ' ReDim without Preserve replaces the picks with a fresh two-slot array. Index 1
                ' then holds the mouse point as the insert location.
                ReDim MainForm.CadPolylinePoints(1)
                MainForm.CadPolylinePoints(1).Location = New Vector(MainForm.newMousePt.X, MainForm.newMousePt.Y)
                ' Block scale is reset to 1 on each axis and the angle to 0, so every insert from
                ' this mode starts unscaled and unrotated whatever an earlier block insert left in
                ' these fields.
                ObjLib.GeometryHelpers.InsertForm.BlkScaleX = 1.0
                ObjLib.GeometryHelpers.InsertForm.BlkScaleY = 1.0
                ObjLib.GeometryHelpers.InsertForm.BlkScaleZ = 1.0
                ObjLib.GeometryHelpers.InsertForm.BlkAngle = 0.0
                ObjLib.BlockInsertForm.BlockName = StringTable.CachedString518()
                DrawingCommands.InsertBlock()
                ' DrawingMode is set back to 20002 after InsertBlock, so the next confirmation
                ' lands in this branch again whatever value InsertBlock left in the field.
                MainForm.DrawingMode = 20002

                Return 1
        End Select
        ' This is the second dispatch table. It is reached only for modes the first table does not
        ' list, because every branch above returns.
        Select Case MainForm.DrawingMode
            Case 48
                ' Modes 48, 50 and 52 each hand the whole step to one DrawingCommands routine and
                ' report the mode as handled.
                DrawingCommands.PlaceDirekOnProfile()
                Return 1
            Case 51
                Select Case MainForm.DrawingMode_alt
                    Case 305
                        ' ReDim Preserve keeps the pick at index 1 and grows the array to four
                        ' points. pt1 is read before index 1 is overwritten, and the four corners
                        ' form a 2-by-2 square centred on it. Example: a pick at (5,5) gives
                        ' (4,4), (6,4), (6,6) and (4,6).
                        ReDim Preserve MainForm.CadPolylinePoints(4)
                        Dim pt1 = MainForm.CadPolylinePoints(1).Location
                        MainForm.CadPolylinePoints(1).Location = pt1 + New Vector(-1.0, -1.0)
                        MainForm.CadPolylinePoints(2).Location = pt1 + New Vector(1.0, -1.0)
                        MainForm.CadPolylinePoints(3).Location = pt1 + New Vector(1.0, 1.0)
                        MainForm.CadPolylinePoints(4).Location = pt1 + New Vector(-1.0, 1.0)
                        DrawingCommands.PlaceDirekOnProfile()
                        Return 1
                    ' These sub-modes need at least two picks. With fewer they do not return here
                    ' but fall through to the Flag_Polyline test below.
                    Case 308, 309, 311, 312, 323 To 326
                        If MainForm.CadPolylinePoints.Count > 2 Then
                            DrawingCommands.PlaceDirekOnProfile()
                            Return 1
                        End If
                End Select
                ' Any other sub-mode, or a short pick list from above, is placed only when
                ' Flag_Polyline is 60. Otherwise the call reports not handled.
                If MainForm.Flag_Polyline <> 60 Then Return 0

                DrawingCommands.PlaceDirekOnProfile()

                Return 1
            Case 50
                DrawingCommands.PlaceEntityAtPolyline()

                Return 1
            Case 52
                DrawingCommands.PlaceEntityAtMouse()
                Return 1
            Case 9001
                ' Modes 9001, 9002, 18 and 19 pass the step entirely to the parameterless
                ' DispatchDrawingCommand overload.
                DispatchDrawingCommand()
                Return 1
            Case 9002
                DispatchDrawingCommand()
                Return 1
            Case 2090
                If IsDrawingActive = True Then
                    ' While a drawing is in progress, the last slot of the pick list is dropped
                    ' before the area is added. kaldir is the last index, so ReDim Preserve to
                    ' kaldir - 1 removes exactly one element. Example: with Count 5 (indices 0 to
                    ' 4) the array keeps indices 0 to 3. With no active drawing,
                    ' AddPolylineAreaIfValid is called instead.
                    Dim kaldir = MainForm.CadPolylinePoints.Count - 1
                    ReDim Preserve MainForm.CadPolylinePoints(kaldir - 1)
                    DrawingCommands.AddPolylineArea()
                Else
                    DrawingCommands.AddPolylineAreaIfValid()
                End If
                Return 1
            Case 2091
                ' w is 1 on the first call of this measure command and larger on later calls. The
                ' later branch is chosen by EmptySetting, and the w = 1 step sets it to
                ' CachedString520.
                Select Case w
                    Case 1
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString519()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString520()
                        HighlightCommands(AlnoRen.MainForm.CommandLine.Text)
                    Case Is > 1
                        Select Case EmptySetting
                            Case StringTable.CachedString520()
                                ' The segment from pick 1 to pick 2 is measured. Two result lines
                                ' go into KomutCollection: first length and angle, then the
                                ' absolute X, Y and Z extents, each rounded to 4 decimals.
                                ' Example: picks (0,0,0) and (3,-4,0) give length 5 and extents 3,
                                ' 4 and 0. The angle comes from GetAngle against the X axis.
                                Dim cizgivec As Vector = MainForm.CadPolylinePoints(2).Location - MainForm.CadPolylinePoints(1).Location
                                Dim cizgiangle As Double = GetAngle(New Vector(1, 0), cizgivec.norm)
                                Dim cizgilenght As Double = 0
                                cizgilenght = cizgivec.Lenght
                                MainForm.KomutCollection.Add((StringTable.CachedString521()) & Math.Round(cizgilenght, 4) & StringTable.CachedString522() & Math.Round(cizgiangle, 4))
                                MainForm.KomutCollection.Add((StringTable.CachedString523()) & Math.Round(Math.Abs(cizgivec.X), 4) & StringTable.CachedString524() & Math.Round(Math.Abs(cizgivec.Y), 4) & StringTable.CachedString525() & Math.Round(Math.Abs(cizgivec.Z), 4))

                                ' PendingCommandCount becomes the index of the last entry just
                                ' added, before the tooltips are shown. The mode then ends and the
                                ' picks are cleared. cizgilenght stays in scope for the scaling
                                ' step below.
                                PendingCommandCount = MainForm.KomutCollection.Count - 1
                                ShowCommandTooltips()
                                MainForm.DrawingMode = 0
                                ReDim MainForm.CadPolylinePoints(0)

                                ' With sub-mode 1 and a non-empty selection, the measured length
                                ' serves as the reference for scaling a selected entity of type
                                ' 40. Each selected handle is turned back into its object through
                                ' GCHandle.FromIntPtr.
                                If (MainForm.activePage.SecilenCizgiler.Count > 0 And MainForm.DrawingMode_alt = 1) Then
                                    For Each objectHandle In MainForm.activePage.SecilenCizgiler
                                        Dim target As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(objectHandle)
                                        Dim entity As Entity = CType(target.Target, Entity)
                                        Dim ent As Images
                                        If entity.Type = 40 Then
                                            ent = entity
                                            ' InputBox returns a string. An empty reply, including
                                            ' Cancel, or non-numeric text leaves the value at 0.
                                            Dim _CurrentNumber As Double = 0
                                            Double.TryParse(InputBox(StringTable.CachedString526(), StringTable.CachedString527(), 0), _CurrentNumber)
                                            ' Only a positive reply causes scaling. Zero, a
                                            ' negative number or an unparsable reply moves on to
                                            ' the next selected type-40 entity and asks again.
                                            If _CurrentNumber > 0 Then
                                                ' The factor is the typed size divided by the
                                                ' measured length. Each of the four corner points is
                                                ' multiplied by it, which scales them about the
                                                ' coordinate origin, and _origin becomes their
                                                ' average. Example: measured 5 and typed 10 give
                                                ' factor 2, so corners (1,1), (3,1), (3,2), (1,2)
                                                ' become (2,2), (6,2), (6,4), (2,4) with origin
                                                ' (4,3).
                                                Dim _scaleSayi As Double = _CurrentNumber / cizgilenght
                                                Dim _acikMerkez As Vector = New Vector
                                                For i As Integer = 0 To 3
                                                    ent.Points(i) *= _scaleSayi
                                                    _acikMerkez += ent.Points(i)
                                                Next
                                                ent._origin = _acikMerkez / 4
                                                ent.BBoxupdate()
                                                ent.regen()
                                                MsgBox(_scaleSayi & StringTable.CachedString528())
                                                ' Exit For stops after the first entity that was
                                                ' actually scaled, so at most one image changes per
                                                ' measurement.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                            Case StringTable.CachedString529()
                                ' The lengths of consecutive segments from pick 1 to pick Count -
                                ' 1 are summed. Example: picks (0,0), (3,4) and (3,10) with Count
                                ' 4 run _ct from 1 to 2, for a total of 5 + 6 = 11. With fewer
                                ' than two picks the loop does not run and 0 is reported.
                                Dim _ings As Double = 0
                                For _ct = 1 To MainForm.CadPolylinePoints.Count - 2
                                    Dim firstPt = MainForm.CadPolylinePoints(_ct).Location
                                    Dim secondPt = MainForm.CadPolylinePoints(_ct + 1).Location
                                    _ings += (secondPt - firstPt).Lenght
                                Next
                                ' The total is added as a result line after a heading line. Unlike
                                ' the single-segment branch, the mode and picks are left
                                ' unchanged, so a further confirmation measures the same list
                                ' again.
                                MainForm.KomutCollection.Add((GetStr(StringTable.CachedString530()) & StringTable.PromptTerminator()))
                                MainForm.KomutCollection.Add((StringTable.CachedString531()) & Math.Round(_ings, 4))
                                ShowCommandTooltips()
                        End Select
                End Select

                Return 1
            Case 2093
                ' Two confirmations are needed. The first only changes the prompt and moves
                ' EmptySetting to CachedString533. The second reads picks 1 to 4 as two lines, so
                ' those four picks must exist.
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString532()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString533()
                    Case StringTable.CachedString533()
                        Dim vec1 As Vector = MainForm.CadPolylinePoints(1).Location
                        Dim vec2 As Vector = MainForm.CadPolylinePoints(2).Location
                        Dim vec3 As Vector = MainForm.CadPolylinePoints(3).Location
                        Dim vec4 As Vector = MainForm.CadPolylinePoints(4).Location
                        ' Both directions are normalised, and dot_product of the two unit vectors
                        ' is taken as the cosine of the angle between them. Acos gives 0 to 180
                        ' degrees, and results over 90 are folded to 180 minus the value, so the
                        ' report does not depend on which way each line was drawn. Example:
                        ' directions (1,0) and (-1,1)/√2 give 135, which is reported as 45.
                        Dim vcr1 = (vec2 - vec1).norm
                        Dim vcr2 = (vec4 - vec3).norm
                        Dim acsival = Math.Acos(vcr1.dot_product(vcr1, vcr2)) * 180 / Math.PI
                        If acsival > 90 Then
                            acsival = 180 - acsival
                        End If
                        MainForm.KomutCollection.Add((StringTable.CachedString534()) & Math.Round(acsival, 4))
                        ShowCommandTooltips()
                        MainForm.DrawingMode = 0
                        ReDim MainForm.CadPolylinePoints(0)
                End Select
                Return 1
            Case 18, 19

                DispatchDrawingCommand()
                Return 1

            Case 1609
                ' The radius dimension here and the diameter dimension below both switch to mode
                ' 19. They differ only in sub-mode (3 or 4), in the preview object they configure,
                ' and in its dimension type. Both use the style named CachedString537 from
                ' DimentionStyles.
                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString535()) & StringTable.PromptTerminator())
                EmptySetting = StringTable.CachedString536()
                MainForm.DrawingMode = 19
                MainForm.DrawingMode_alt = 3
                RubberBandPreview.RadiusDimPreview.dimensionType = DimensionType.Radius
                RubberBandPreview.RadiusDimPreview.MyDimStyle = MainForm.DimentionStyles(StringTable.CachedString537())
                Return 1
            Case 1610
                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString535()) & StringTable.PromptTerminator())
                EmptySetting = StringTable.CachedString536()
                MainForm.DrawingMode = 19
                MainForm.DrawingMode_alt = 4
                RubberBandPreview.DiameterDimPreview.dimensionType = DimensionType.Diameter
                RubberBandPreview.DiameterDimPreview.MyDimStyle = MainForm.DimentionStyles(StringTable.CachedString537())
                Return 1
            Case 1611
                ' For the angular dimension, the first confirmation only re-prompts. The second
                ' switches to mode 19 sub-mode 5 and may move an endpoint of each picked line onto
                ' their common point.
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString532()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString533()
                    Case StringTable.CachedString533()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString535()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString536()
                        MainForm.DrawingMode = 19
                        MainForm.DrawingMode_alt = 5
                        RubberBandPreview.AngularDimPreview.dimensionType = DimensionType.Angular
                        RubberBandPreview.AngularDimPreview.MyDimStyle = MainForm.DimentionStyles(StringTable.CachedString537())
                        Dim changeFlag As Boolean = False
                        Dim firstline As Vector = RubberBandPreview.AngularDimPreview.FirstLineStrtPt
                        Dim firstpt2 As Vector = RubberBandPreview.AngularDimPreview.FirstLineEndPt
                        Dim secondpt1 As Vector = RubberBandPreview.AngularDimPreview.SecondLineStrtPt
                        Dim secondpt2 As Vector = RubberBandPreview.AngularDimPreview.SecondLineEndPt
                        Dim intersect As Vector
                        Dim parallel As Boolean
                        ' The preview's reference point is set to the intersection of the two
                        ' lines extended without bounds. changeFlag True means the picked
                        ' endpoints are kept, and it is set here when IntersectionBoundControl
                        ' returns True for this intersection.
                        If intersection_line_line_no_bbox(firstline, firstpt2, secondpt1, secondpt2, intersect, parallel) Then
                            RubberBandPreview.AngularDimPreview.firstreferencepoint = intersect
                            Dim bnds As Boolean = IntersectionBoundControl(firstline, firstpt2, secondpt1, secondpt2, intersect)
                            If bnds Then
                                changeFlag = True
                            End If
                        Else
                            ' Parallel lines have no intersection, so the endpoints stay as picked.
                            changeFlag = True
                        End If
                        ' Otherwise, on each line the endpoint nearer the intersection is moved
                        ' onto it. Example: first line (0,0)-(10,0), second line (12,-5)-(12,5),
                        ' intersection (12,0). The first line's end (10,0) becomes (12,0). The
                        ' second line's ends are equally far, and the strict less-than test sends
                        ' the tie to the end point, giving (12,-5)-(12,0).
                        If changeFlag = False Then
                            Dim distSng As Double = (intersect - RubberBandPreview.AngularDimPreview.FirstLineStrtPt).norm2
                            Dim distEng As Double = (intersect - RubberBandPreview.AngularDimPreview.FirstLineEndPt).norm2
                            If distSng < distEng Then
                                RubberBandPreview.AngularDimPreview.FirstLineStrtPt = intersect
                            Else
                                RubberBandPreview.AngularDimPreview.FirstLineEndPt = intersect
                            End If
                            Dim distSnd As Double = (intersect - RubberBandPreview.AngularDimPreview.SecondLineStrtPt).norm2
                            Dim distEnd As Double = (intersect - RubberBandPreview.AngularDimPreview.SecondLineEndPt).norm2
                            If distSnd < distEnd Then
                                RubberBandPreview.AngularDimPreview.SecondLineStrtPt = intersect
                            Else
                                RubberBandPreview.AngularDimPreview.SecondLineEndPt = intersect
                            End If
                        End If
                End Select
                Return 1
            Case 1509
                Select Case EmptySetting
                    Case StringTable.CachedString408()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString540()) & StringTable.PromptTerminator())
                        ' With FilletMode 2, the object behind the CachedString541 property of
                        ' SelectedObjects(1) is passed to FilletPolylineCorners, but only when its
                        ' CachedString542 value is 3. Otherwise the two-object fillet runs once
                        ' exactly two objects are selected.
                        If FilletMode = 2 Then
                            For Each aItem As Object In FilletCommand.SelectedObjects

                                Dim Updateobj As Object = CallByName(FilletCommand.SelectedObjects(1), StringTable.CachedString541(), CallType.Get)

                                If CallByName(Updateobj, StringTable.CachedString542(), CallType.Get) = 3 Then
                                    FilletCommand.FilletPolylineCorners(Updateobj)
                                    MainForm.CizimListUpdate(0)
                                    MainForm.glControlPaint()
                                    MainForm.savebackgroundimage()
                                    FilletCommand.SelectedObjects.Clear()
                                    ' With FilletMultiple True the loop is left straight after the
                                    ' edit. Mode and EmptySetting stay unchanged, so the command
                                    ' remains active. Otherwise the command is closed and its tab
                                    ' removed.
                                    If FilletMultiple = True Then Exit For
                                    EmptySetting = StringTable.StateIdle()
                                    SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                                    MainForm.DrawingMode = 0
                                    ReDim MainForm.CadPolylinePoints(0)
                                    ReDim MainForm.CadPolylinePoints(0)
                                    ' The loop exits straight after Remove, so enumeration does
                                    ' not continue over the changed collection. Selecting
                                    ' TabPages(1) afterwards requires at least two pages to
                                    ' remain, or ArgumentOutOfRangeException is thrown.
                                    For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                                        If TPage.Name = StringTable.CachedString438() Then
                                            AlnoRen.MainForm.Vs2010TabControl1.TabPages.Remove(TPage)
                                            AlnoRen.MainForm.Vs2010TabControl1.SelectedTab = AlnoRen.MainForm.Vs2010TabControl1.TabPages(1)
                                            TPage = Nothing
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next

                        ElseIf FilletCommand.SelectedObjects.Count = 2 Then
                            ' The two selected objects are filleted together, and the selection is
                            ' cleared after the refresh. With FilletMultiple False the command
                            ' finishes exactly as in the polyline branch.
                            FilletCommand.ApplyFillet()

                            MainForm.CizimListUpdate(0)
                            MainForm.glControlPaint()
                            FilletCommand.SelectedObjects.Clear()
                            MainForm.savebackgroundimage()
                            If FilletMultiple = False Then
                                EmptySetting = StringTable.StateIdle()

                                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())

                                MainForm.DrawingMode = 0
                                ReDim MainForm.CadPolylinePoints(0)
                                ReDim MainForm.CadPolylinePoints(0)
                                For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                                    If TPage.Name = StringTable.CachedString438() Then
                                        AlnoRen.MainForm.Vs2010TabControl1.TabPages.Remove(TPage)
                                        AlnoRen.MainForm.Vs2010TabControl1.SelectedTab = AlnoRen.MainForm.Vs2010TabControl1.TabPages(1)
                                        TPage = Nothing
                                        Exit For
                                    End If
                                Next
                            End If

                        End If
                    Case StringTable.CachedString543()

                        ' At least two selected handles and two scratch entries are required.
                        ' Handles 0 and 1 are used alongside scratch entries 1 and 2, and each
                        ' handle is turned back into its object through GCHandle.FromIntPtr.
                        If MainForm.activePage.SecilenCizgiler.Count > 1 And SelectionOps.ScratchCollection.Count > 1 Then
                            Dim target1 As System.Runtime.InteropServices.GCHandle
                            target1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(MainForm.activePage.SecilenCizgiler(0))
                            Dim first As Object = target1.Target

                            Dim target2 As System.Runtime.InteropServices.GCHandle
                            target2 = System.Runtime.InteropServices.GCHandle.FromIntPtr(MainForm.activePage.SecilenCizgiler(1))
                            Dim second As Object = target2.Target

                            Select Case CallByName(first, StringTable.CachedString488(), CallType.Get)

                                Case 1
                                    If CallByName(CallByName(first, StringTable.CachedString544(), CallType.Get) - CallByName(SelectionOps.ScratchCollection(1), StringTable.CachedString545(), CallType.Get), StringTable.CachedString546(), CallType.Get) < CallByName(CallByName(first, StringTable.CachedString547(), CallType.Get) - CallByName(SelectionOps.ScratchCollection(1), StringTable.CachedString545(), CallType.Get), StringTable.CachedString546(), CallType.Get) Then
                                        Exit Select
                                    End If

                                Case EntityType.PolyLine
                                    Dim _secilenpolyline As Integer = CallByName(SelectionOps.ScratchCollection(1), StringTable.CachedString548(), CallType.Get)
                            End Select
                            Select Case CallByName(second, StringTable.CachedString488(), CallType.Get)
                                Case 1
                                    If CallByName(CallByName(second, StringTable.CachedString544(), CallType.Get) - CallByName(SelectionOps.ScratchCollection(2), StringTable.CachedString545(), CallType.Get), StringTable.CachedString546(), CallType.Get) < CallByName(CallByName(second, StringTable.CachedString547(), CallType.Get) - CallByName(SelectionOps.ScratchCollection(2), StringTable.CachedString545(), CallType.Get), StringTable.CachedString546(), CallType.Get) Then
                                        Exit Select
                                    End If
                                Case EntityType.PolyLine
                                    Dim _secilenobj2 As Integer = CallByName(SelectionOps.ScratchCollection(2), StringTable.CachedString548(), CallType.Get)
                            End Select

                            If (CallByName(first, StringTable.CachedString488(), CallType.Get) = 1 And CallByName(second, StringTable.CachedString488(), CallType.Get) = 1) And CallByName(first, StringTable.CachedString549(), CallType.Get) <> CallByName(second, StringTable.CachedString549(), CallType.Get) Then
                            End If

                            ' When both objects have CachedString488 value 3 and share the same
                            ' CachedString549 value, one corner vertex of the first object is
                            ' replaced by two vertices. existPolyline, the corner index, is the
                            ' larger CachedString548 value of the two scratch entries and defaults
                            ' to 2.
                            If (CallByName(first, StringTable.CachedString488(), CallType.Get) = 3 And CallByName(second, StringTable.CachedString488(), CallType.Get) = 3) And CallByName(first, StringTable.CachedString549(), CallType.Get) = CallByName(second, StringTable.CachedString549(), CallType.Get) Then
                                Dim existPolyline As Integer = 2
                                If SelectionOps.ScratchCollection.Count > 1 Then

                                    Dim fObj = SelectionOps.ScratchCollection(1)
                                    Dim sObj = SelectionOps.ScratchCollection(2)
                                    If CallByName(fObj, StringTable.CachedString548(), CallType.Get) < CallByName(sObj, StringTable.CachedString548(), CallType.Get) Then
                                        existPolyline = CallByName(sObj, StringTable.CachedString548(), CallType.Get)
                                    Else
                                        existPolyline = CallByName(fObj, StringTable.CachedString548(), CallType.Get)
                                    End If
                                End If

                                Dim firstClone As PolyLineObj = first
                                ' Dim with upper bound Count gives Count + 1 slots, one more than
                                ' the original, because the corner becomes two vertices. Vertices
                                ' before the corner are copied as new Vector values. existPolyline
                                ' must be between 1 and Count - 2, or the neighbour reads below go
                                ' out of range.
                                Dim newPolyline(firstClone.Points.Count) As PolylineVertex

                                For i As Integer = 0 To existPolyline - 1
                                    newPolyline(i).Location = New Vector(firstClone.Points(i).Location.X, firstClone.Points(i).Location.Y, firstClone.Points(i).Location.Z)
                                Next


                                ' bPt1 lies on the incoming segment, LineWidth short of the corner
                                ' when norm2 is read as the segment length. bPt2 lies on the
                                ' outgoing segment, LineWidth past the corner. Example: LineWidth
                                ' 2 and vertices (0,0), (10,0), (10,10) with the corner at index 1
                                ' give bPt1 (8,0) and bPt2 (10,2). The -0.3 bulge on bPt1 makes
                                ' the segment from bPt1 to bPt2 an arc.
                                Dim firstVec As Vector = firstClone.Points(existPolyline).Location - firstClone.Points(existPolyline - 1).Location
                                Dim alpha = firstVec.norm2
                                firstVec = firstVec.norm
                                Dim bPt1 As Vector = firstClone.Points(existPolyline - 1).Location + (firstVec * (alpha - LineWidth))


                                Dim secondvec = firstClone.Points(existPolyline + 1).Location - firstClone.Points(existPolyline).Location
                                alpha = secondvec.norm2
                                secondvec = secondvec.norm
                                Dim bPt2 As Vector = firstClone.Points(existPolyline).Location + (secondvec * LineWidth)

                                newPolyline(existPolyline).Location = bPt1
                                newPolyline(existPolyline).Bulge = -0.3
                                newPolyline(existPolyline + 1).Location = bPt2


                                ' The remaining original vertices shift up one slot: new index i
                                ' takes old index i - 1, up to the old last vertex at Count - 1.
                                For i As Integer = existPolyline + 2 To firstClone.Points.Count
                                    newPolyline(i).Location = New Vector(firstClone.Points(i - 1).Location.X, firstClone.Points(i - 1).Location.Y, firstClone.Points(i - 1).Location.Z)
                                Next

                                firstClone.Points = newPolyline

                            End If

                            ' Whether or not a corner was added, the command line reports
                            ' completion, EmptySetting returns to idle and the parameterless
                            ' overload is called.
                            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())

                            EmptySetting = StringTable.StateIdle()

                            DispatchDrawingCommand()
                        End If
                End Select
                Return 1
            Case 1510
                ' Chamfer follows the fillet flow step for step, using ChamferMode,
                ' ChamferMultiple and the tab named CachedString440. It also reads and clears
                ' FilletCommand.SelectedObjects as its selection list, so both commands share that
                ' collection.
                If EmptySetting = StringTable.CachedString408() Then
                    SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString540()) & StringTable.PromptTerminator())
                    If ChamferMode = 2 Then
                        For Each aItem As Object In FilletCommand.SelectedObjects

                            Dim Updateobj As Object = CallByName(FilletCommand.SelectedObjects(1), StringTable.CachedString541(), CallType.Get)

                            If CallByName(Updateobj, StringTable.CachedString542(), CallType.Get) = 3 Then
                                ChamferCommands.ChamferAllCorners(Updateobj)
                                MainForm.CizimListUpdate(0)
                                MainForm.glControlPaint()
                                MainForm.savebackgroundimage()
                                FilletCommand.SelectedObjects.Clear()
                                If ChamferMultiple = True Then Exit For
                                EmptySetting = StringTable.StateIdle()
                                SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                                MainForm.DrawingMode = 0
                                ReDim MainForm.CadPolylinePoints(0)
                                ReDim MainForm.CadPolylinePoints(0)
                                For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                                    If TPage.Name = StringTable.CachedString440() Then
                                        AlnoRen.MainForm.Vs2010TabControl1.TabPages.Remove(TPage)
                                        AlnoRen.MainForm.Vs2010TabControl1.SelectedTab = AlnoRen.MainForm.Vs2010TabControl1.TabPages(1)
                                        TPage = Nothing
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                        Next

                    ElseIf FilletCommand.SelectedObjects.Count = 2 Then
                        ChamferCommands.ChamferSelectedLines()
                        MainForm.CizimListUpdate(0)
                        MainForm.glControlPaint()
                        MainForm.savebackgroundimage()
                        FilletCommand.SelectedObjects.Clear()
                        If ChamferMultiple = False Then
                            EmptySetting = StringTable.StateIdle()

                            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())

                            MainForm.DrawingMode = 0
                            ReDim MainForm.CadPolylinePoints(0)
                            ReDim MainForm.CadPolylinePoints(0)
                            For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                                If TPage.Name = StringTable.CachedString440() Then
                                    AlnoRen.MainForm.Vs2010TabControl1.TabPages.Remove(TPage)
                                    AlnoRen.MainForm.Vs2010TabControl1.SelectedTab = AlnoRen.MainForm.Vs2010TabControl1.TabPages(1)
                                    TPage = Nothing
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                End If
                Return 1
            Case 1512
                Select Case EmptySetting
                    Case StringTable.StateAwaitSelection()
                        ' Both states end in CachedString433 with the same prompt and hint. Only
                        ' the first entry, from StateAwaitSelection, builds the selection pick
                        ' list, so repeated confirmations do not rebuild it.
                        EmptySetting = StringTable.CachedString433()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString550()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add(StringTable.CachedString551())
                        ShowCommandTooltips()
                        SelectionPicker.BuildSelectionPickList()

                    Case StringTable.CachedString433()
                        EmptySetting = StringTable.CachedString433()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString550()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add(StringTable.CachedString551())
                        ShowCommandTooltips()

                End Select
                Return 1
            Case 1513
                ' In this mode a confirmation only re-shows the value prompt with CommandCounter
                ' and a hint. Every other state does nothing but still returns 1.
                If EmptySetting = StringTable.StateAwaitValue() Then
                    SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                    MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                    ShowCommandTooltips()
                End If
                Return 1
            Case 1500
                ' Modes 1500 to 1505 share one state pattern. StateAwaitValue re-prompts with
                ' CommandCounter, and StateAwaitSelection clears the picks and moves to
                ' CachedString554. That state shows the next prompt and sets the sub-mode to 0,
                ' and a final state calls the parameterless overload.
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.StateAwaitSelection()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString553()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString554()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString554()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString555()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString556()
                        ' 1500 and 1502 rebuild the grip selection list relative to the origin
                        ' rather than the mouse point.
                        GripMover.RebuildSelectionList(New Vector(0.0, 0.0, 0.0))
                        MainForm.DrawingMode_alt = 0
                    Case StringTable.CachedString556()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateIdle()
                        DispatchDrawingCommand()
                End Select
                Return 1
            Case 15001
                ' The grip edit is applied at the current mouse point with both leading arguments
                ' 0.
                GripMover.ApplyGripEdit(0, 0, MainForm.newMousePt)
                Return 1
            Case 1501
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.StateAwaitSelection()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString553()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString554()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString554()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString557()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString558()
                        ' 1501 rebuilds around the current mouse point and has two extra states:
                        ' CachedString559 leads to CachedString561, which returns to
                        ' CachedString558. Confirming in CachedString558 or CachedString556
                        ' finishes the command.
                        GripMover.RebuildSelectionList(MainForm.newMousePt)
                        MainForm.DrawingMode_alt = 0
                        HighlightCommands(GetCommandLineText())
                    Case StringTable.CachedString559()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString560()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString561()
                    Case StringTable.CachedString561()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString557()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString558()
                    Case StringTable.CachedString558(), StringTable.CachedString556()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateIdle()
                        DispatchDrawingCommand()
                End Select
                Return 1
            Case 1502
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.StateAwaitSelection()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString553()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString554()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString554()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString555()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString556()
                        GripMover.RebuildSelectionList(New Vector(0.0, 0.0, 0.0))
                        MainForm.DrawingMode_alt = 0
                    ' In 1502 the final state runs the parameterless overload and then stays in
                    ' CachedString556 with the same prompt. Each further confirmation therefore
                    ' repeats the action instead of ending the command.
                    Case StringTable.CachedString556()
                        DispatchDrawingCommand()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString555()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString556()
                End Select
                Return 1
            Case 1506
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.CachedString564()
                        ' The polar array centre is taken from pick 1, so at least one pick must
                        ' exist. The picks are then cleared and the preview refreshed before
                        ' EmptySetting returns to idle.
                        ObjLib.GeometryHelpers.Arrayform.PolarCenterPoint = MainForm.CadPolylinePoints(1).Location
                        ReDim MainForm.CadPolylinePoints(0)
                        ObjLib.GeometryHelpers.Arrayform.ArrayPreview()
                        EmptySetting = StringTable.StateIdle()
                    Case StringTable.StateAwaitSelection()
                        ' The array tab is added only when no tab named CachedString565 exists, so
                        ' repeated confirmations do not add it twice. The form object is created
                        ' only when Arrayform is Nothing and is reused otherwise. In both cases
                        ' the tab is selected afterwards.
                        Dim DizVar As Boolean = False
                        For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                            If TPage.Name = StringTable.CachedString565() Then
                                DizVar = True
                                Exit For
                            End If
                        Next
                        If DizVar = False Then
                            If ObjLib.GeometryHelpers.Arrayform Is Nothing Then
                                ObjLib.GeometryHelpers.Arrayform = New ArrayTabForm
                            End If
                            ObjLib.GeometryHelpers.Arrayform.ArrayPreview_glno = ErrorCodeTimeout
                            ObjLib.GeometryHelpers.Arrayform.SecimList_glno = ErrorCodeCancelled
                            ObjLib.GeometryHelpers.Arrayform.ArrayTabEkle(AlnoRen.MainForm.Vs2010TabControl1)
                            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                            ObjLib.GeometryHelpers.Arrayform.secimListYap()
                            ObjLib.GeometryHelpers.Arrayform.ArrayPreview()
                        End If

                        For Each TPage As Windows.Forms.TabPage In AlnoRen.MainForm.Vs2010TabControl1.TabPages
                            If TPage.Name = StringTable.CachedString565() Then
                                AlnoRen.MainForm.Vs2010TabControl1.SelectedTab = TPage
                                Exit For
                            End If
                        Next

                End Select
                Return 1
            Case 1507
                ' The offset command runs as a cycle. StateAwaitSelection asks for a distance,
                ' showing the current DefaultScale. CachedString428 takes either that default or a
                ' two-pick distance. StateAwaitValue asks for an entity and moves to
                ' CachedString567, which offsets the entity and returns to StateAwaitValue, so the
                ' pick-and-offset pair repeats.
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString566()) & StringTable.PromptTerminator())
                        ShowCommandTooltips()
                        EmptySetting = StringTable.CachedString567()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.StateAwaitSelection()
                        ' Before it is shown in the prompt, DefaultScale is formatted with
                        ' CachedString424 and any CachedString425 text in it is replaced with
                        ' CachedString426.
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString423()) & Replace(Format(DefaultScale, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426()) & StringTable.CachedString427())
                        EmptySetting = StringTable.CachedString428()
                        CommandCounter = 0
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString428()
                        ' With no picks and x equal to StateIdle, DefaultScale is kept and the
                        ' command moves straight to entity picking. ReDim to upper bound 0 leaves
                        ' Count at 1, so the two-pick test below cannot also fire in the same
                        ' call.
                        If MainForm.CadPolylinePoints.Count = 1 And x = StringTable.StateIdle() Then
                            EmptySetting = StringTable.CachedString567()
                            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString566()) & StringTable.PromptTerminator())
                            CommandCounter = 0
                            ReDim MainForm.CadPolylinePoints(0)
                        End If
                        ' With two picks, the norm2 of the vector between them becomes
                        ' DefaultScale. TextDegerGirisi is moved to Left -1000000000, far outside
                        ' its container, before the value prompt. The early return skips the rest
                        ' of this case.
                        If MainForm.CadPolylinePoints.Count = 3 Then
                            Dim vec = MainForm.CadPolylinePoints(2).Location - MainForm.CadPolylinePoints(1).Location
                            DefaultScale = vec.norm2
                            MainForm.TextDegerGirisi.Left = -1000000000
                            SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                            EmptySetting = StringTable.StateAwaitValue()
                            MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                            ShowCommandTooltips()
                            Return 1
                        End If
                    Case StringTable.CachedString567()
                        ' The offset routine is chosen by the entity's Type, which has one routine
                        ' each for 1, 3, 4 and 44. Type 2 and any other type pass through without
                        ' an offset. CurrentEntity is cleared afterwards in every case, so the
                        ' next offset needs a new pick.
                        If OffsetTool.CurrentEntity IsNot Nothing Then
                            Select Case OffsetTool.CurrentEntity.Type
                                Case 1
                                    OffsetTool.OffsetLine(OffsetTool.CurrentEntity, False)
                                Case 2
                                Case 3
                                    OffsetTool.OffsetPolyline(OffsetTool.CurrentEntity, False)
                                Case 4
                                    OffsetTool.OffsetCircle(OffsetTool.CurrentEntity, False)
                                Case 44
                                    OffsetTool.OffsetArc(OffsetTool.CurrentEntity, False)
                            End Select
                        End If
                        OffsetTool.CurrentEntity = Nothing
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateAwaitValue()
                        MainForm.CizimListUpdate(0)
                        ReDim MainForm.CadPolylinePoints(0)
                        MainForm.glControlPaint()
                        MainForm.savebackgroundimage()
                End Select
                Return 1

            Case 1505
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.StateAwaitSelection()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString553()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString554()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString554()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString562()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString563()
                        If MainForm.DrawingMode = 1505 Then
                            GripMover.RebuildSelectionList(MainForm.newMousePt)
                        End If
                        MainForm.DrawingMode_alt = 0
                    Case StringTable.CachedString563()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateIdle()
                        DispatchDrawingCommand()
                    Case StringTable.CachedString556()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateIdle()
                        DispatchDrawingCommand()
                End Select
                Return 1
            Case 1503, 1504
                Select Case EmptySetting
                    Case StringTable.StateAwaitValue()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                        MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                        ShowCommandTooltips()
                    Case StringTable.StateAwaitSelection()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString553()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString554()
                        ReDim MainForm.CadPolylinePoints(0)
                    Case StringTable.CachedString554()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString555()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.CachedString556()
                        If MainForm.DrawingMode = 1505 Then
                            GripMover.RebuildSelectionList(MainForm.newMousePt)
                        End If
                        MainForm.DrawingMode_alt = 0
                    Case StringTable.CachedString556()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CommandDonePrompt()) & StringTable.PromptTerminator())
                        EmptySetting = StringTable.StateIdle()
                        DispatchDrawingCommand()
                End Select
                Return 1
            Case 1508
                ' This mode acts only in StateAwaitSelection. The value prompt is shown first.
                ' When CommandCounter is above 0 it is replaced by the CachedString568 prompt and
                ' EmptySetting moves to CachedString430. The selected entities are then collected
                ' and the display list rebuilt.
                If EmptySetting = StringTable.StateAwaitSelection() Then
                    SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.ValuePrompt()) & StringTable.PromptTerminator())
                    MainForm.KomutCollection.Add((CStr(CommandCounter) & StringTable.CachedString552()))
                    If CommandCounter > 0 Then
                        EmptySetting = StringTable.CachedString430()
                        SetCommandLineText(StringTable.CommandLineTag(), Nothing, GetStr(StringTable.CachedString568()) & StringTable.PromptTerminator())
                    End If
                    ShowCommandTooltips()
                    EntityCommands.CollectSelectedEntities()
                    SelectionOps.BuildDisplayList()
                End If
                Return 1
            Case 1515
                Select Case EmptySetting
                    Case StringTable.StateAwaitSelection()
                        ' The selection is exploded in one step, and all command state, including
                        ' LastAngle, is reset to idle values. Any other state does nothing but
                        ' still returns 1.
                        PolylineJoiner.ExplodeSelectedToPolylines()
                        CommandCounter = 0
                        ReDim MainForm.CadPolylinePoints(0)
                        LastAngle = 0.0
                        MainForm.DrawingMode = 0
                        EmptySetting = StringTable.StateIdle()
                        Return 1
                End Select
                Return 1
            ' Modes listed in neither table are reported as not handled.
            Case Else
                Return 0
        End Select
    End Function


End Module
End Namespace
