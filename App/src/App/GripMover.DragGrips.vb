' During a grip drag, this code walks the grips selected on the main form and reads each grip's
' owning entity and grip data through late-bound property reads. The entity's numeric Type picks
' how the grip moves: the shared _polyLineObj, a dimension preview held in RubberBandPreview, a
' type-48 branch that snaps and draws span labels, or the entity's own MoveGrip. After the loop, a
' dashed yellow rubber-band line runs from the last stored past point to the target. Every branch
' that sets an OpenGL colour or stipple restores white and disables stipple. Any exception ends
' the pass silently. Option Compare Text makes string comparisons in this file case-insensitive.
Option Compare Text

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Math
Imports Tao.OpenGl
Imports App.Resources

Namespace App
Partial Module GripMover
    ''' <summary>
    ''' Called while the cursor moves; only cursorPt feeds the geometry here, through targetPt.
    ''' </summary>
    Public Sub MoveSelectedGrips(ByVal screenPt As System.Drawing.Point, ByVal cursorPt As ObjLib.Vector)
        ' Set only for grips whose entity Type is positive, so after the loop it holds the past
        ' point of the last such grip, and the closing rubber-band line starts there.
        Dim pastPoint As ObjLib.Vector
        Try
            Dim targetPt As ObjLib.Vector = cursorPt
            ' Reset at the start of each pass so every drag update starts counting from zero.
            CurrentIndex = 0
            For gripIndex As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1
                ' Exit For, not Continue For, so an out-of-range index ends the whole pass and
                ' later selections are skipped; e.g. with 4 grips, an index of 5 stops the loop.
                If RibbonSetup.MainForm.SelectedGlListNo(gripIndex) > RibbonSetup.MainForm.SecimGrips.Count - 1 Then Exit For

                ' The grip record stores the entity as an IntPtr from a GCHandle; FromIntPtr
                ' rebuilds the handle and Target gives the entity back. Nothing here frees the
                ' handle.
                Dim entHandle As GCHandle = GCHandle.FromIntPtr(CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.GetString843(), CallType.Get))
                Dim entity As ObjLib.Entity = entHandle.Target
                ' gripNo, gripOwnerType, newg and Gpt are read by name on the same grip record;
                ' the move routines below need all of them.
                Dim gripNo As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.GetString846(), CallType.Get)
                Dim gripOwnerType As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.GetString845(), CallType.Get)
                Dim newg As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.CachedString542(), CallType.Get)
                Dim Gpt As ObjLib.Vector = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.CachedString545(), CallType.Get)

                ' Entities with Type 0 or below are skipped and leave pastPoint unchanged.
                If entity.Type > 0 Then
                    pastPoint = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(gripIndex)), StringTable.GetString1137(), CallType.Get)
                    Select Case entity.Type

                        ' For type 47 only grips 1 and 2 are moved; any other grip number is
                        ' ignored.
                        Case 47
                            If gripNo <> 1 And gripNo <> 2 Then Continue For
                            ' Continue For skips the rest of the Select, and it also skips nothing
                            ' after End Select because the loop body ends there.
                            _polyLineObj.MoveGrip2(entity, gripIndex, Gpt, targetPt, gripNo, gripOwnerType, newg)
                            Continue For

                        Case 760
                            _polyLineObj.MoveGrip2(entity, gripIndex, Gpt, targetPt, gripNo, gripOwnerType, newg)
                            Continue For

                        ' _polyLineObj is shared by several entity types, so TypeAlt is copied
                        ' from the entity first and MoveGrip2 works in that entity's mode;
                        ' CurrentIndex is reset afterward for the next grip.
                        Case 3, 51, 501
                            _polyLineObj.TypeAlt = entity.TypeAlt
                            _polyLineObj.MoveGrip2(entity, gripIndex, Gpt, targetPt, gripNo, gripOwnerType, newg)
                            CurrentIndex = 0

                            Continue For

                        ' Each dimension case copies the entity's style, layer, reference points
                        ' and text point into a shared preview object, then moves the grip on that
                        ' preview instead of calling the entity's own MoveGrip.
                        Case 19

                            Dim tempObje As ObjLib.DimentionLinear
                            ' Assigning an Entity to the derived type is an implicit narrowing
                            ' conversion; a mismatch throws InvalidCastException, which the outer
                            ' Catch absorbs.
                            tempObje = entity
                            RubberBandPreview.LinearDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.LinearDimPreview._Layer = entity._Layer
                            RubberBandPreview.LinearDimPreview.firstreferencepoint = tempObje.firstreferencepoint
                            RubberBandPreview.LinearDimPreview.secondreferencepoint = tempObje.secondreferencepoint
                            RubberBandPreview.LinearDimPreview.midTextPoint = tempObje.midTextPoint
                            RubberBandPreview.LinearDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.LinearDimPreview.MoveGrip(gripNo, pastPoint, targetPt)


                        Case 190

                            Dim tempObje As ObjLib.DimentionAligned
                            tempObje = entity
                            RubberBandPreview.AlignedDimPreview._Layer = entity._Layer
                            RubberBandPreview.AlignedDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.AlignedDimPreview.firstreferencepoint = tempObje.firstreferencepoint
                            RubberBandPreview.AlignedDimPreview.secondreferencepoint = tempObje.secondreferencepoint
                            RubberBandPreview.AlignedDimPreview.midTextPoint = tempObje.midTextPoint
                            ' The aligned preview also needs the entity's offset, which the other
                            ' dimension cases don't copy.
                            RubberBandPreview.AlignedDimPreview.offset = tempObje.offset
                            RubberBandPreview.AlignedDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.AlignedDimPreview.MoveGrip(gripNo, pastPoint, targetPt)

                        Case 191

                            Dim tempObje As ObjLib.DimentionRadius
                            tempObje = entity
                            RubberBandPreview.RadiusDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.RadiusDimPreview._Layer = entity._Layer
                            RubberBandPreview.RadiusDimPreview.firstreferencepoint = tempObje.firstreferencepoint
                            RubberBandPreview.RadiusDimPreview.secondreferencepoint = tempObje.secondreferencepoint
                            RubberBandPreview.RadiusDimPreview.midTextPoint = tempObje.midTextPoint
                            RubberBandPreview.RadiusDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.RadiusDimPreview.MoveGrip(gripNo, pastPoint, targetPt)

                        Case 192

                            Dim tempObje As ObjLib.DimentionDiameter
                            tempObje = entity
                            RubberBandPreview.DiameterDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.DiameterDimPreview._Layer = entity._Layer
                            RubberBandPreview.DiameterDimPreview.firstreferencepoint = tempObje.firstreferencepoint
                            RubberBandPreview.DiameterDimPreview.secondreferencepoint = tempObje.secondreferencepoint
                            RubberBandPreview.DiameterDimPreview.midTextPoint = tempObje.midTextPoint
                            RubberBandPreview.DiameterDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.DiameterDimPreview.MoveGrip(gripNo, pastPoint, targetPt)

                        Case 193

                            Dim tempObje As ObjLib.DimentionAngular
                            tempObje = entity
                            RubberBandPreview.AngularDimPreview.MyDimStyle = tempObje.MyDimStyle
                            RubberBandPreview.AngularDimPreview._Layer = entity._Layer
                            RubberBandPreview.AngularDimPreview.firstreferencepoint = tempObje.firstreferencepoint
                            RubberBandPreview.AngularDimPreview.secondreferencepoint = tempObje.secondreferencepoint
                            RubberBandPreview.AngularDimPreview.midTextPoint = tempObje.midTextPoint
                            ' The angular preview takes the two defining line segments in place of
                            ' an offset.
                            RubberBandPreview.AngularDimPreview.FirstLineStrtPt = tempObje.FirstLineStrtPt
                            RubberBandPreview.AngularDimPreview.FirstLineEndPt = tempObje.FirstLineEndPt
                            RubberBandPreview.AngularDimPreview.SecondLineStrtPt = tempObje.SecondLineStrtPt
                            RubberBandPreview.AngularDimPreview.SecondLineEndPt = tempObje.SecondLineEndPt
                            RubberBandPreview.AngularDimPreview.MoveGrip(gripNo, pastPoint, targetPt)

                        Case 48

                            ' Without ENHObj this branch has nothing to work on, so the grip is
                            ' skipped.
                            If My.Forms.MainForm.ENHObj Is Nothing Then Continue For

                            ' Searches the page's selected lines; only the first selected type-48
                            ' entity is handled because of the Exit For below.
                            For lineIndex As Integer = 0 To RibbonSetup.MainForm.activePage.SecilenCizgiler.Count - 1
                                entHandle = GCHandle.FromIntPtr(RibbonSetup.MainForm.activePage.SecilenCizgiler(lineIndex))
                                Dim entity1 As ObjLib.Entity = entHandle.Target

                                If entity1.Type = 48 And entity1.Selected = True Then
                                    Dim line As ObjLib.Direk = entity1
                                    ' The original start point is saved because the line is only
                                    ' moved temporarily to draw a preview; X is restored before
                                    ' the span math and Y at the end.
                                    Dim lineX As Double = line.StartPt.X
                                    Dim lineY As Double = line.StartPt.Y
                                    line.StartPt.X = targetPt.X
                                    Dim Kotpt() As ObjLib.KotPtStructure
                                    ' KotPt points from the selected profile object serve as snap
                                    ' targets along X.
                                    Kotpt = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1086(), CallType.Get)
                                    For k As Integer = 0 To Kotpt.Count - 1
                                        Dim z1 As Double = Kotpt(k).Gercek_Coord.X
                                        ' Snap tolerance scales with zoom: with ZoomScale 0.5 the
                                        ' window is 1 unit, so a cursor at 100.7 snaps to a point
                                        ' at 100. The first point within tolerance wins.
                                        If Abs(cursorPt.X - z1) < 2 * RibbonSetup.ZoomScale Then
                                            cursorPt.X = z1
                                            ' The snapped X is also written to the form's raw,
                                            ' mouse and osnap coordinates so the rest of the UI
                                            ' sees the snapped position.
                                            RibbonSetup.MainForm.RawCoord.X = z1
                                            RibbonSetup.MainForm.newMousePt.X = z1
                                            RibbonSetup.MainForm.OsnapCoord.X = z1
                                            line.StartPt.X = z1
                                            Exit For
                                        End If
                                    Next
                                    ' KotBul reports success through Z: a Z above -1 means a point
                                    ' was found, and its X and Y replace the start point.
                                    Dim IntersectionPt As ObjLib.Vector = line.KotBul(line.StartPt.X)
                                    If IntersectionPt.Z > -1 Then
                                        line.StartPt.X = IntersectionPt.X
                                        line.StartPt.Y = IntersectionPt.Y
                                    End If
                                    ' Draws the line at its temporary snapped or intersected
                                    ' position.
                                    line.Draw()
                                    ' Items are indexed through late binding, so the loop
                                    ' variables are Object; lastIndex is count minus one.
                                    Dim lastIndex As Object = CallByName(CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemsString(), CallType.Get), StringTable.GetCountString(), CallType.Get) - 1
                                    For i As Object = 0 To lastIndex
                                        Dim profileItem As Object = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemsString(), CallType.Get, i)
                                        ' For the item whose property matches line.ID, a method is
                                        ' called on that item unless it is first, and on the
                                        ' following item unless it is last. With 5 items and a
                                        ' match at 0, only item 1 gets the call; with a match at
                                        ' 4, only item 4 does.
                                        If CallByName(profileItem, StringTable.GetString1162(), CallType.Get) = line.ID Then
                                            If i > 0 Then
                                                CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1163(), CallType.Method, profileItem, Nothing)
                                            End If
                                            If i < lastIndex Then
                                                Dim nextItem As Object = CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetItemsString(), CallType.Get, i + 1)
                                                CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString1163(), CallType.Method, nextItem, Nothing)
                                            End If
                                        End If
                                    Next
                                    ' X is restored so dx measures the drag from the original
                                    ' position: original 40 and target 50 give dx 10.
                                    line.StartPt.X = lineX
                                    Dim dx As Double = targetPt.X - lineX
                                    ' Span labels need a previous pole (DirekNo > 0), an actual
                                    ' move, and ColorDrawing off.
                                    If line.DirekNo > 0 And dx <> 0 And Not ObjLib.GeometryHelpers.ColorDrawing Then
                                        Dim unitScale As Object = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.GetString1166(), CallType.Get), StringTable.GetString1167(), CallType.Get)
                                        Dim poles As List(Of ObjLib.Direk) = CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString996(), CallType.Get), StringTable.GetString1087(), CallType.Get)
                                        Dim prevPole As ObjLib.Direk = poles(line.DirekNo - 1)
                                        ' Left span = new X minus previous pole X, in display
                                        ' units; previous pole at 0, new X 50 and unitScale 10
                                        ' give 5.
                                        Dim spanLength As Object = (line.StartPt.X + dx - prevPole.StartPt.X) / unitScale
                                        Gl.glColor3f(1.0, 1.0, 0.0)
                                        ' The span is passed with 1 to a static Math member named
                                        ' by the string table, and a suffix string is appended to
                                        ' the result.
                                        ObjLib.GeometryHelpers.TextObj.textStr = GetType(Math).InvokeMember(StringTable.GetString1084(), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {spanLength, 1}) & StringTable.GetString773()
                                        ' The label sits at mid-span, 2 units left and 10 below
                                        ' the line start; with the previous pole at 0 and new X
                                        ' 50, x = 0 - 2 + 25 = 23.
                                        ObjLib.GeometryHelpers.TextObj.Origin = New ObjLib.Vector(prevPole.StartPt.X - 2 + (line.StartPt.X + dx - prevPole.StartPt.X) / 2, line.StartPt.Y - 10, 0)
                                        ObjLib.GeometryHelpers.TextObj.FontSize = 2.0F
                                        ObjLib.GeometryHelpers.TextObj.drawalt()
                                        Gl.glEnable(Gl.GL_LINE_STIPPLE)
                                        ' Factor 4 with alternating pattern bits gives a
                                        ' short-dashed dimension line.
                                        Gl.glLineStipple(4, &HAAAAUS)
                                        Gl.glBegin(Gl.GL_LINES)
                                        ' The dimension line is drawn 12 units below the start Y,
                                        ' just under the label.
                                        Gl.glVertex2d(prevPole.StartPt.X, line.StartPt.Y - 12)
                                        Gl.glVertex2d(line.StartPt.X + dx, line.StartPt.Y - 12)
                                        Gl.glEnd()
                                        Gl.glDisable(Gl.GL_LINE_STIPPLE)
                                        Gl.glColor3f(1.0, 1.0, 1.0)
                                        ' White points of size 3 mark both ends of the span line.
                                        Gl.glPointSize(3.0F)
                                        Gl.glBegin(Gl.GL_POINTS)
                                        Gl.glVertex2d(prevPole.StartPt.X, line.StartPt.Y - 12)
                                        Gl.glVertex2d(line.StartPt.X + dx, line.StartPt.Y - 12)
                                        Gl.glEnd()
                                        Dim nextPole As ObjLib.Direk = Nothing
                                        ' A next pole exists only when this pole isn't the last in
                                        ' the list; otherwise the right-hand label is skipped.
                                        If line.DirekNo < poles.Count - 1 Then
                                            nextPole = poles(line.DirekNo + 1)
                                        End If
                                        If nextPole IsNot Nothing Then
                                            ' Right span = next pole X minus new X; a next pole at
                                            ' 80 and new X 50 give 30 before scaling.
                                            spanLength = (nextPole.StartPt.X - (line.StartPt.X + dx)) / unitScale
                                            Gl.glColor3f(0.0, 1.0, 0.0)
                                            ObjLib.GeometryHelpers.TextObj.textStr = GetType(Math).InvokeMember(StringTable.GetString1084(), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {spanLength, 1}) & StringTable.GetString773()
                                            ' Same layout as the left label, centred between the
                                            ' new position and the next pole.
                                            ObjLib.GeometryHelpers.TextObj.Origin = New ObjLib.Vector(line.StartPt.X + dx - 2 + (nextPole.StartPt.X - (line.StartPt.X + dx)) / 2, line.StartPt.Y - 10, 0)
                                            ObjLib.GeometryHelpers.TextObj.FontSize = 2.0F
                                            ObjLib.GeometryHelpers.TextObj.drawalt()
                                            Gl.glEnable(Gl.GL_LINE_STIPPLE)
                                            Gl.glLineStipple(4, &HAAAAUS)
                                            Gl.glBegin(Gl.GL_LINES)
                                            Gl.glVertex2d(line.StartPt.X + dx, line.StartPt.Y - 12)
                                            Gl.glVertex2d(nextPole.StartPt.X, line.StartPt.Y - 12)
                                            Gl.glEnd()
                                            Gl.glDisable(Gl.GL_LINE_STIPPLE)
                                            Gl.glColor3f(1.0, 1.0, 1.0)
                                            Gl.glPointSize(3.0F)
                                            Gl.glBegin(Gl.GL_POINTS)
                                            Gl.glVertex2d(line.StartPt.X + dx, line.StartPt.Y - 12)
                                            Gl.glVertex2d(nextPole.StartPt.X, line.StartPt.Y - 12)
                                            Gl.glEnd()
                                        End If
                                    End If
                                    ' Restoring Y leaves the line exactly where it started; the
                                    ' branch only draws a preview.
                                    line.StartPt.Y = lineY
                                    Exit For
                                End If
                            Next

                        ' Any other positive type moves its own grip from pastPoint to targetPt.
                        Case Else
                            entity.MoveGrip(gripNo, pastPoint, targetPt)

                    End Select
                End If
            Next

            ' Factor 10 gives longer dashes than the span lines, so the rubber band looks
            ' different from them.
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(10, &HAAAAUS)
            Gl.glColor3f(1.0, 1.0, 0.0)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(pastPoint.X, pastPoint.Y, pastPoint.Z)
            Gl.glVertex3d(targetPt.X, targetPt.Y, targetPt.Z)
            Gl.glEnd()
            ' Colour and stipple are reset so drawing that follows isn't tinted or dashed.
            Gl.glColor3f(1.0, 1.0, 1.0)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)

        Catch exp As Exception

        End Try
    End Sub
End Module
End Namespace
