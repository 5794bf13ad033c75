' Draws the live preview while a block is being placed. It adjusts the cursor point against the
' main window's planlamaobj, optionally snapping it to a radius ring and drawing dashed guides
' with a distance label, then applies the current insert mode's origin, scale or angle to
' BlockInsertTool and draws the block under a pushed matrix. Adjusted points are written back to
' ActiveDrawing.newMousePt and RawCoord so later mouse handling sees the same point. The file also
' holds a two-circle tangent helper, a wheel zoom that keeps the world point under the cursor
' fixed, rubber-band selection, and two text drawing routines. Option Compare Text makes the
' string comparisons here, including the Select Case on EmptySetting, case-insensitive.
Option Compare Text

Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources
Imports App.RibbonSetup

Namespace App
    Partial Module CanvasDrawing

        ''' <summary>
        ''' Does nothing unless a permanent or temporary object snap is on and BlockInsertTool.blok1
        ''' is loaded. outpt is ByVal, so each adjustment below changes only the local copy unless
        ''' it is also stored into ActiveDrawing.
        ''' </summary>
        Sub DrawSnapPreview(xhair As Point, ByVal outpt As Vector)

            If (ActiveDrawing.OSNAP Or ActiveDrawing.OSNAP_GECICI) AndAlso BlockInsertTool.blok1 IsNot Nothing Then

                Dim allsnapmodes As Integer

                ' A temporary snap takes precedence, so its own mode set is chosen over the
                ' permanent OSNAP_MODES.
                If (ActiveDrawing.OSNAP_GECICI) Then
                    allsnapmodes = ActiveDrawing.OSNAP_MODES_GECICI
                Else
                    allsnapmodes = ActiveDrawing.OSNAP_MODES
                End If


                If Not (My.Forms.MainWindow.planlamaobj Is Nothing) Then
                    If (My.Forms.MainWindow.planlamaobj.isActive) Then
                        Dim drm As Integer = ActiveDrawing.DrawingMode_alt
                        ' The radius guides are drawn only in alternate drawing mode 761, and only
                        ' when Planlama_tipi differs from StringTable.CommonText().
                        If (drm = 761) Then
                            If (My.Forms.MainWindow.planlamaobj.Planlama_tipi <> StringTable.CommonText()) Then

                                Dim plnctr
                                ' plnctr is read late-bound by property name and later cast to
                                ' Vector, so the property must hold a Vector or a run-time error
                                ' is raised.
                                plnctr = CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1052(), CallType.Get)
                                Dim minR As Double = 0
                                Dim maxR As Double = 0

                                Dim objtiupd = My.Forms.MainWindow.planlamaobj.PlnTyp


                                ' minR and maxR depend on PlnTyp. In the last two branches both
                                ' read the same property, so they are equal. Any other type leaves
                                ' both at 0, which skips the clamp and the tick marks but still
                                ' draws the guide line and label.
                                If (objtiupd = StringTable.GetString1012() OrElse objtiupd = StringTable.GetString1013()) Then
                                    minR = My.Forms.MainWindow.planlamaobj.MinRadious
                                    maxR = My.Forms.MainWindow.planlamaobj.MaxRadious
                                ElseIf (objtiupd = StringTable.GetString1014()) Then
                                    minR = CallByName(My.Forms.MainWindow.planlamaobj, StringTable.StringAt2612(), CallType.Get)
                                    maxR = CallByName(My.Forms.MainWindow.planlamaobj, StringTable.StringAt2612(), CallType.Get)
                                ElseIf (objtiupd = StringTable.GetString967() OrElse objtiupd = StringTable.CachedString578()) Then
                                    minR = CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString974(), CallType.Get)
                                    maxR = CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString974(), CallType.Get)
                                End If
                                ' mesafe is the distance from the centre, rounded to whole units:
                                ' a length of 123.6 gives 124. It keeps this pre-snap value until
                                ' it is recomputed after the guides.
                                Dim dirvec As Vector = outpt - CType(plnctr, Vector)
                                Dim mesafe As Double = Math.Round(dirvec.Lenght, 0)
                                ' When the flag property is true and maxR is set, the cursor is
                                ' pulled onto the minR circle along its own direction. With centre
                                ' (0,0), cursor (30,40) and minR 10, it becomes (6,8).
                                If (CBool(CallByName(My.Forms.MainWindow.planlamaobj, StringTable.StringAt2613(), CallType.Get)) AndAlso maxR <> 0) Then
                                    Dim yonvec As Vector = dirvec.norm
                                    outpt = CType(plnctr, Vector) + yonvec * minR
                                    ActiveDrawing.newMousePt = outpt
                                    ActiveDrawing.RawCoord = outpt
                                End If
                                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                                ' Factor 4 with the alternating-bit pattern &HAAAA dashes every
                                ' guide line until stippling is disabled after the white ray.
                                Gl.glLineStipple(4, &HAAAA)

                                If (maxR <> 0) Then
                                    ' Crossing the radial unit vector with the Z axis gives an
                                    ' in-plane perpendicular, used to draw short ticks across the
                                    ' radial line.
                                    Dim per1 As Vector = dirvec.crossProduct(dirvec.norm, New Vector(0, 0, 1))
                                    Dim yariC As Vector = dirvec.norm
                                    Dim per2 As Vector
                                    Dim per21 As Vector


                                    ' With direction tolerance on, a cursor within 2 degrees of
                                    ' the line from Last_basla_rota is snapped onto the direction
                                    ' from that point through the centre, keeping distance mesafe
                                    ' from the centre.
                                    If (My.Forms.MainWindow.planlamaobj.Yon_toleransi) Then
                                        If (CallByName(My.Forms.MainWindow.planlamaobj, StringTable.GetString1149(), CallType.Get) <> StringTable.CommonText()) Then
                                            Dim tanPoint As Vector = My.Forms.MainWindow.planlamaobj.Last_basla_rota
                                            Dim v1 As Vector = outpt - tanPoint
                                            Dim vn As Vector = v1.norm
                                            ' Both vectors are unit length, so the dot product is
                                            ' the cosine of the angle between them, and Acos
                                            ' returns that angle in radians.
                                            Dim ang1 As Double = Math.Acos(dirvec.dot_product(dirvec.norm, vn))
                                            If ((ang1 * 180 / Math.PI) < 2) Then
                                                Dim v2 As Vector = CType(plnctr, Vector) - tanPoint
                                                Dim vn2 As Vector = v2.norm

                                                yariC = vn2
                                                outpt = CType(plnctr, Vector) + mesafe * vn2
                                                ActiveDrawing.newMousePt = outpt
                                                ActiveDrawing.RawCoord = outpt

                                            End If

                                        End If

                                        ' A cursor within 5 units of minR snaps exactly onto it
                                        ' along yariC, which is the aligned direction if the 2
                                        ' degree snap fired. For example, mesafe 103 with minR 100
                                        ' snaps to 100.
                                        If (Math.Abs(mesafe - minR) < 5) Then
                                            outpt = CType(plnctr, Vector) + yariC * minR
                                            ActiveDrawing.newMousePt = outpt
                                            ActiveDrawing.RawCoord = outpt
                                        End If
                                    End If


                                    ' The minR tick is 10 units long (5 each side of the radial
                                    ' line) and 3 pixels wide; line width is restored to 1
                                    ' afterwards.
                                    If (minR <> 0) Then
                                        Dim qp As Vector = CType(plnctr, Vector) + dirvec.norm * minR
                                        per2 = qp + per1 * 5


                                        per21 = qp - per1 * 5


                                        Gl.glColor4f(0, 1, 0, 1)
                                        Gl.glLineWidth(3.0)
                                        Gl.glBegin(Gl.GL_LINES)
                                        Gl.glVertex2f(per2.X, per2.Y)
                                        Gl.glVertex2f(per21.X, per21.Y)
                                        Gl.glEnd()
                                        Gl.glLineWidth(1.0)
                                    End If
                                    Gl.glColor4f(1, 0, 0, 0.7)
                                    ' The maxR tick is 20 units long and semi-transparent, drawn
                                    ' at width 1.
                                    Dim qp1 As Vector = CType(plnctr, Vector) + dirvec.norm * maxR
                                    per2 = qp1 + per1 * 10
                                    per21 = qp1 - per1 * 10
                                    Gl.glBegin(Gl.GL_LINES)
                                    Gl.glVertex2f(per2.X, per2.Y)
                                    Gl.glVertex2f(per21.X, per21.Y)
                                    Gl.glEnd()
                                End If

                                ' Distance and direction are recomputed from the possibly snapped
                                ' point, so the label and ray reflect the final position.
                                dirvec = outpt - CType(plnctr, Vector)
                                mesafe = Math.Round(dirvec.Lenght, 0)
                                Gl.glColor4f(1, 1, 0, 0.5)
                                Gl.glBegin(Gl.GL_LINES)
                                Gl.glVertex2f(outpt.X, outpt.Y)
                                Gl.glVertex2f(CSng(CallByName(plnctr, StringTable.GetString847(), CallType.Get)), CSng(CallByName(plnctr, StringTable.GetString756(), CallType.Get)))
                                Gl.glEnd()
                                dirvec = dirvec.norm
                                Gl.glColor4f(1, 1, 1, 1)
                                Gl.glBegin(Gl.GL_LINES)
                                Gl.glVertex2f(outpt.X, outpt.Y)
                                ' The ray runs 1000 units from the cursor, pointing away from the
                                ' centre.
                                Gl.glVertex2f(outpt.X + 1000 * dirvec.X, outpt.Y + 1000 * dirvec.Y)
                                Gl.glEnd()
                                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                                Gl.glColor3f(1, 1, 1)
                                ' TextObj is shared, so its filled and bordered flags are switched
                                ' on only for this label and switched off again after drawing.
                                GeometryHelpers.TextObj.dolgulutext = True
                                GeometryHelpers.TextObj.Outline = True
                                GeometryHelpers.TextObj._Filled = True
                                GeometryHelpers.TextObj._Border = True
                                GeometryHelpers.TextObj.Origin = (outpt + CType(plnctr, Vector)) / 2
                                GeometryHelpers.TextObj.FontSize = 2.5
                                ' The label sits at the midpoint between cursor and centre and
                                ' shows the rounded distance followed by a suffix string.
                                GeometryHelpers.TextObj.textStr = CStr(mesafe) & StringTable.StringAt2616()
                                Gl.glEnable(Gl.GL_LINE_SMOOTH)
                                Gl.glHint(Gl.GL_LINE_SMOOTH_HINT, Gl.GL_NICEST)
                                Gl.glEnable(Gl.GL_BLEND)
                                GeometryHelpers.TextObj.dolgulu_Drawalt(New Vector(1, 1, 1), New Vector(0, 0, 0))
                                GeometryHelpers.TextObj.dolgulutext = False
                                GeometryHelpers.TextObj._Border = False
                                GeometryHelpers.TextObj._Filled = False
                                GeometryHelpers.TextObj.Outline = False
                                Gl.glDisable(Gl.GL_LINE_SMOOTH)
                            End If
                        End If
                    End If
                End If

                ' In the insert and common modes the block follows the cursor and takes angle and
                ' scale from InsertForm. In the other two modes Origin is left where it was, and
                ' the cursor drives scale or angle instead.
                Select Case EmptySetting
                    Case StringTable.InsertModeText(), StringTable.CommonText()
                        BlockInsertTool.Origin = outpt
                        BlockInsertTool.Angle.Z = GeometryHelpers.InsertForm.BlkAngle
                        BlockInsertTool.Scale.X = GeometryHelpers.InsertForm.BlkScaleX
                        BlockInsertTool.Scale.Y = GeometryHelpers.InsertForm.BlkScaleY
                        BlockInsertTool.Scale.Z = GeometryHelpers.InsertForm.BlkScaleZ
                    Case StringTable.CachedString626()
                        ' The uniform scale is the cursor's distance from CadPolylinePoints(1)
                        ' divided by 0.7 of the block's BBoxGen.X. A distance of 14 with width 10
                        ' gives 14 / 7 = 2. A zero width falls back to 1 to avoid dividing by
                        ' zero.
                        Dim wb As Double = BlockInsertTool.blok1.BBoxGen.X * 0.7
                        If wb = 0.0 Then wb = 1
                        BlockInsertTool.Scale.X = (ActiveDrawing.newMousePt - ActiveDrawing.CadPolylinePoints(1).Location).norm2 / (wb)
                        BlockInsertTool.Scale.Y = BlockInsertTool.Scale.X
                        BlockInsertTool.Scale.Z = BlockInsertTool.Scale.X

                    Case StringTable.CachedString628()
                        ' The angle is measured from +X to the cursor direction and copied back to
                        ' InsertForm.BlkAngle, so later insert-mode frames keep it.
                        Dim angv = (ActiveDrawing.newMousePt - ActiveDrawing.CadPolylinePoints(1).Location).norm
                        Dim angle As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), angv)
                        BlockInsertTool.Angle.Z = angle
                        GeometryHelpers.InsertForm.BlkAngle = angle


                End Select

                ' In Tesisat drawing, TesisatAngle overrides whatever angle the insert mode set
                ' above.
                If (ActiveDrawing.TesisatDrawing) Then
                    If (My.Forms.MainWindow.TesisatObj IsNot Nothing) Then
                        Dim cap = My.Forms.MainWindow.TesisatObj.TesisatAngle

                        BlockInsertTool.Angle.Z = cap
                    End If
                End If

                ' Transforms apply in reverse order of the calls: the block is scaled in its own
                ' frame, rotated about Z in degrees, then moved to Origin. The matrix is restored
                ' afterwards, so the guide line below is in world coordinates.
                Gl.glPushMatrix()
                Gl.glTranslated(BlockInsertTool.Origin.X, BlockInsertTool.Origin.Y, BlockInsertTool.Origin.Z)
                If BlockInsertTool.Angle.Z <> 0 Then
                    Gl.glRotated(BlockInsertTool.Angle.Z, 0, 0, 1)
                End If
                ' A fixed-scale block is divided by the viewport's ScaleFactor.X so it keeps the
                ' same on-screen size at any zoom. Otherwise Scale.Z is ignored and Z stays 1.
                If (BlockInsertTool.blok1.Fixscale) Then
                    Gl.glScalef(BlockInsertTool.blok1.FixsHeight / ActiveDrawing.activePage.activeViewPort.ScaleFactor.X, BlockInsertTool.blok1.FixsHeight / ActiveDrawing.activePage.activeViewPort.ScaleFactor.X, BlockInsertTool.blok1.FixsHeight / ActiveDrawing.activePage.activeViewPort.ScaleFactor.X)
                Else
                    Gl.glScalef(BlockInsertTool.Scale.X, BlockInsertTool.Scale.Y, 1)
                End If
                BlockInsertTool.drawalt()
                Gl.glPopMatrix()
                ' This line joins the cursor to the block origin. It has zero length in modes
                ' where the origin follows the cursor.
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(outpt.X, outpt.Y, outpt.Z)
                Gl.glVertex3f(BlockInsertTool.Origin.X, BlockInsertTool.Origin.Y, BlockInsertTool.Origin.Z)
                Gl.glEnd()

            End If



        End Sub

        ''' <summary>
        ''' Computes the touch points of the two external common tangents. P1–P2 lie on one tangent
        ''' and P3–P4 on the other, and only X and Y are written. It returns False and leaves the
        ''' outputs untouched when one circle contains the other. That check also catches coincident
        ''' centres, avoiding a division by zero. Example: centres (0,0) and (10,0), both radius 1,
        ''' give A=0 and B=π/2, so P1 (0,1), P2 (10,1), P3 (0,-1), P4 (10,-1).
        ''' </summary>
        Function TryIntersectCircles(ByVal C1 As Vector, ByVal r1 As Double, ByVal C2 As Vector, ByVal C2Radius As Double, ByRef P1 As Vector, ByRef P2 As Vector, ByRef P3 As Vector, ByRef P4 As Vector) As Boolean

            Dim dX As Double = C2.X - C1.X
            Dim dY As Double = C2.Y - C1.Y
            Dim D As Double = Math.Sqrt(dX * dX + dY * dY)

            If D <= Math.Abs(C2Radius - r1) Then
                'Circles overlap, no tangent.
                Return False
            End If

            Dim A As Double = Math.Atan2(dY, dX)
            Dim B As Double = Math.Acos((r1 - C2Radius) / D)


            P1.X = C1.X + r1 * Math.Cos(A + B)
            P1.Y = C1.Y + r1 * Math.Sin(A + B)

            P2.X = C2.X + C2Radius * Math.Cos(A + B)
            P2.Y = C2.Y + C2Radius * Math.Sin(A + B)


            P3.X = C1.X + r1 * Math.Cos(A - B)
            P3.Y = C1.Y + r1 * Math.Sin(A - B)

            P4.X = C2.X + C2Radius * Math.Cos(A - B)
            P4.Y = C2.Y + C2Radius * Math.Sin(A - B)
            Return True

        End Function

        ''' <summary>
        ''' Zooms by a step that depends on the visible world width, then pans so the world point
        ''' under the cursor stays under it.
        ''' </summary>
        Sub HandleMouseWheelZoom(ByVal e As System.Windows.Forms.MouseEventArgs)

            Dim MinDeltaCoord As Vector = PickWorldPoint(e.X, e.Y, ActiveDrawing.activePage.activeViewPort)
            ' World points at pixel (0,0) and at the control's far corner bound the view; their X
            ' difference is the visible world width.
            Dim ktemp = PickWorldPoint(0, 0, ActiveDrawing.activePage.activeViewPort)
            Dim MaxDeltaCoord = PickWorldPoint(ActiveDrawing.ActiveGlControl.Width, ActiveDrawing.ActiveGlControl.Height, ActiveDrawing.activePage.activeViewPort)
            ' ff is always negative, so a positive wheel delta lowers ScaleFactor.X. A visible
            ' width of 1000 gives a step of 0.5, and the scale is clamped to at least 1.
            Dim ff As Double = -500.0 / (Math.Abs(MaxDeltaCoord.X - ktemp.X))
            If e.Delta > 0 Then
                ActiveDrawing.activePage.activeViewPort.ScaleFactor.X += ff
            Else
                ActiveDrawing.activePage.activeViewPort.ScaleFactor.X -= ff
            End If
            If (ActiveDrawing.activePage.activeViewPort.ScaleFactor.X < 1) Then ActiveDrawing.activePage.activeViewPort.ScaleFactor.X = 1

            ' The viewport must be applied before re-picking, so the second pick uses the new
            ' scale. The pan shift is then the gap between the old and new world points under the
            ' cursor.
            SceneRenderer.ApplyViewport(ActiveDrawing.activePage.activeViewPort)
            ''ayni cursor pozisyonu konumlandir
            Dim Comp1 As Vector = PickWorldPoint(e.X, e.Y, ActiveDrawing.activePage.activeViewPort)
            ' aynı ekran pozisyonuna kadar paning yapma
            ActiveDrawing.activePage.activeViewPort.PanPt.X = ActiveDrawing.activePage.activeViewPort.PanPt.X - (MinDeltaCoord.X - Comp1.X)
            ActiveDrawing.activePage.activeViewPort.PanPt.Y = ActiveDrawing.activePage.activeViewPort.PanPt.Y - (MinDeltaCoord.Y - Comp1.Y)
        End Sub




        ''' <summary>
        ''' Selects entities inside the box dragged from MouseWinPt to the current point.
        ''' _clipBounds is set only for the duration of the selection call and cleared afterwards.
        ''' </summary>
        Sub DrawSelectionRectangle(ByVal e As Point)

            If (ActiveDrawing.DrawingMode = 1504) Then

                ' The ±1e9 start values are replaced by the two corners as long as both lie within
                ' that range.
                Dim xmin As Double = 1000000000
                Dim ymin As Double = 1000000000
                Dim xmax As Double = -1000000000
                Dim ymax As Double = -1000000000
                Dim ptCad As Vector = PickWorldPoint(ActiveDrawing.MouseWinPt.X, ActiveDrawing.MouseWinPt.Y, ActiveDrawing.activePage.activeViewPort)
                If (ptCad.X < xmin) Then xmin = ptCad.X
                If (ptCad.Y < ymin) Then ymin = ptCad.Y
                If (ActiveDrawing.newMousePt.X < xmin) Then xmin = ActiveDrawing.newMousePt.X
                If (ActiveDrawing.newMousePt.Y < ymin) Then ymin = ActiveDrawing.newMousePt.Y
                If (xmax < ptCad.X) Then xmax = ptCad.X
                If (ymax < ptCad.Y) Then ymax = ptCad.Y
                If (xmax < ActiveDrawing.newMousePt.X) Then xmax = ActiveDrawing.newMousePt.X
                If (ymax < ActiveDrawing.newMousePt.Y) Then ymax = ActiveDrawing.newMousePt.Y
                _clipBounds = New RectangleF(xmin, ymin, Math.Abs(xmax - xmin), Math.Abs(ymax - ymin))
                EntityCommands.SelectInRectangle(_clipBounds)
                _clipBounds = Nothing

            Else
                ' Outside mode 1504, selection runs in screen pixels. _clipBounds is built from
                ' MousePt and newMousePt in world units.
                Dim minXY As New Vector
                PickWorldPoint(ActiveDrawing.MouseWinPt.X, ActiveDrawing.MouseWinPt.Y, ActiveDrawing.activePage.activeViewPort)
                Dim maxXY As Vector = ActiveDrawing.newMousePt, minmaxRev As Boolean = False
                ' minmaxRev is true when the drag goes left or up from the press point, and it is
                ' passed to SelectInRegion.
                If (e.X < ActiveDrawing.MouseWinPt.X Or e.Y < ActiveDrawing.MouseWinPt.Y) Then
                    minmaxRev = True
                End If

                ' _hoverIndex is 0 when MousePt lies left of newMousePt, otherwise 1.
                If (ActiveDrawing.MousePt.X < maxXY.X) Then
                    minXY.X = ActiveDrawing.MousePt.X : _hoverIndex = 0
                Else : minXY.X = maxXY.X : _hoverIndex = 1
                End If


                If (ActiveDrawing.MousePt.Y < maxXY.Y) Then
                    minXY.Y = ActiveDrawing.MousePt.Y
                Else : minXY.Y = maxXY.Y

                End If
                _clipBounds = New RectangleF(minXY.X, minXY.Y, Math.Abs(ActiveDrawing.MousePt.X - maxXY.X), Math.Abs(ActiveDrawing.MousePt.Y - maxXY.Y))
                ActiveDrawing.CurMouseWinPt = New Point(e.X, e.Y)
                Dim dx As Double = Math.Abs(e.X - ActiveDrawing.MouseWinPt.X)
                Dim dy As Double = Math.Abs(e.Y - ActiveDrawing.MouseWinPt.Y)

                Dim xmin As Integer
                Dim ymax As Integer

                ' Windows Forms Y grows downward, so the larger pixel Y is the lower edge. Press
                ' (100,200) to current (40,250) gives xmin 40, ymax 250, dx 60, dy 50 and
                ' minmaxRev True.
                If (e.X < ActiveDrawing.MouseWinPt.X) Then
                    xmin = e.X
                Else
                    xmin = ActiveDrawing.MouseWinPt.X
                End If

                If (e.Y > ActiveDrawing.MouseWinPt.Y) Then
                    ymax = e.Y
                Else
                    ymax = ActiveDrawing.MouseWinPt.Y
                End If

                EntityCommands.SelectInRegion(xmin, ymax, dx, dy, True, minmaxRev)
                _clipBounds = Nothing

            End If
        End Sub



        ''' <summary>
        ''' Draws a string through display lists based at _lastState, one list per character code,
        ''' centred horizontally on origin. Each character must map to a single-byte code, because
        ''' it is packed into a Byte list offset.
        ''' </summary>
        Sub DrawStrokeText(ByVal str As String, ByVal origin As Vector, ByVal hght_x As Double, ByVal hght_y As Double)

            Gl.glColor3f(1.0, 1.0, 1.0)
            ' set listbase and count number
            ' draws object with the listname=1 --- listname nesnen ismi kadar basamaklı de bir sayıdır 01,0-1-2-3' all categorized into name==1 category
            Dim tw As Single = 0.0
            Dim cstrarr = str.ToCharArray() ' buna gerek yok
            For i = 0 To str.Length - 1
                ' Widths are taken by character code, matching the display-list offsets below.
                tw += CallByName(_charWidths(Asc(str(i))), StringTable.StringAt2618(), CallType.Get)
            Next
            Gl.glPushMatrix()
            ' The half-width shift centres the text. For example, character widths summing to 30
            ' shift it 15 units left.
            Gl.glTranslatef(-tw / 2.0, 0, 0)


            ' Pushing GL_LIST_BIT lets glPopAttrib restore the caller's list base after glListBase
            ' changes it.
            Gl.glPushAttrib(Gl.GL_LIST_BIT)
            Gl.glListBase(_lastState)
            Dim chars() As Byte = New Byte(str.Length - 1) {}


            For i = 0 To str.Length - 1
                chars(i) = CByte(Asc(str(i)))
            Next

            Gl.glTranslatef(origin.X, origin.Y, 0)
            Gl.glCallLists(str.Length, Gl.GL_UNSIGNED_BYTE, chars)
            Gl.glPopMatrix()
            Gl.glPopAttrib()

        End Sub


        ''' <summary>
        ''' Draws str in a filled, outlined box whose lower-left corner is at origin. Font size is
        ''' hght_x divided by the viewport scale, so the label keeps a constant screen size.
        ''' </summary>
        Sub DrawTextBox(ByVal str As String, ByVal origin As Vector, ByVal hght_x As Double, ByVal hght_y As Double)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)

            Gl.glEnable(Gl.GL_BLEND)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            Gl.glEnable(Gl.GL_POLYGON_SMOOTH)
            Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
            Gl.glPushMatrix()
            ' A text object without a style gets the drawing's default style before its bounding
            ' box is measured.
            If CurrentText.TextStyle Is Nothing Then
                CurrentText.TextStyle = ActiveDrawing.TextStyles(StringTable.DefaultStyleName()) ' defaults
            End If
            CurrentText.Outline = False
            CurrentText.FontSize = hght_x / ActiveDrawing.activePage.activeViewPort.ScaleFactor.X
            CurrentText.textStr = "?" & str
            CurrentText.Origin = origin
            CurrentText.Scale = New Vector(1, 1, 1)
            CurrentText.Points = New Vector(3) {} ' kullanilmadigindan 
            ' The bounding box must be refreshed after the text and size are set, or the box is
            ' sized from stale values.
            CurrentText.BBoxupdate()
            Dim w As Single = CurrentText.BOundingBox.Width
            ' h is 1.6 times the text height, and the box spans from 0.4h below origin to h above
            ' it. A text height of 10 gives a box from y−6.4 to y+16.
            Dim h As Double = (CurrentText.BOundingBox.Height) * 1.6

            Gl.glColor3f(0.043137256, 0.043137256, 0.21960784)
            Gl.glBegin(Gl.GL_POLYGON)


            Gl.glVertex2d(origin.X, origin.Y - h * 0.4)

            Gl.glVertex2d(origin.X + w, origin.Y - h * 0.4)
            Gl.glVertex2d(origin.X + w, origin.Y + h)
            Gl.glVertex2d(origin.X, origin.Y + h)
            Gl.glEnd()
            Gl.glColor3f(0.8, 0.8, 0.8)
            Gl.glBegin(Gl.GL_LINE_LOOP)

            Gl.glVertex2d(origin.X, origin.Y - h * 0.4)
            Gl.glVertex2d(origin.X + w, origin.Y - h * 0.4)
            Gl.glVertex2d(origin.X + w, origin.Y + h)
            Gl.glVertex2d(origin.X, origin.Y + h)

            Gl.glEnd()


            Gl.glColor3f(0.8, 0.8, 0.5)

            CurrentText.drawalt()
            Gl.glPopMatrix()

            ' Only smoothing and colour are reset here: blending stays enabled and stipple stays
            ' disabled when this returns.
            Gl.glColor3f(0.5, 0.5, 0.5)
            Gl.glDisable(Gl.GL_LINE_SMOOTH)
            Gl.glDisable(Gl.GL_POLYGON_SMOOTH)

        End Sub

    End Module
End Namespace
