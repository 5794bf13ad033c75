' Handles one entity pick while an interactive command is running. RouteEntityCommand reads the
' main form's DrawingMode to choose the waiting command, and RibbonSetup.EmptySetting to choose
' which step of that command the pick belongs to. Depending on the mode, the picked entity's layer
' flags are changed, its geometry is copied into the shared CadPolylinePoints array and the
' AngularDimPreview fields, or it is passed to OffsetTool, FilletCommand, LayerDrawing or
' EntityAttributeSync. Most multi-step commands are then advanced by calling
' CadCommandHelper.HandleCommand with the empty command text. Option Compare Text makes every =
' and Select Case string test here case-insensitive, including the EmptySetting step checks and
' the layer-name checks.
Option Compare Text

Imports App.Resources

Namespace App
Partial Module EntityCommands
#Region "Nesne Secim Islemlerinin yapildigi bolum"

#End Region

    ''' <summary>
    ''' Returns 1 when the pick was used by the current mode and 0 otherwise. Several branches leave
    ''' the Select without a Return when their step or entity type does not match, and so reach the
    ''' final Return 0. entityHandle is read only by the 1508 branch.
    ''' </summary>
    Private Function RouteEntityCommand(entity As ObjLib.Entity, entityHandle As IntPtr) As Integer
        ' Declared once for the whole function but filled only by the polyline segment searches.
        ' If no segment beats the starting threshold they keep their initial value.
        Dim firstSegStart, firstSegEnd, secondSegStart, secondSegEnd As ObjLib.Vector
        Select Case RibbonSetup.MainForm.DrawingMode
            ' Hides the picked entity's layer, but only at the FirstStepText step. If that layer
            ' is the active one (matched by name, case-insensitively), the user is asked first.
            ' Any other layer is hidden without a prompt. The branch returns 1 even when the step
            ' does not match, so the pick is consumed either way.
            Case 1524
                If RibbonSetup.EmptySetting = StringTable.FirstStepText() Then
                    If entity._Layer.Name = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name Then
                        ' Only a Yes answer hides the layer. No leaves it visible, and the pick
                        ' still counts as handled.
                        If MessageBox.Show(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2636()), StringTable.GetString813(), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            entity._Layer.IsVisible = False
                        End If
                    Else
                        entity._Layer.IsVisible = False
                    End If
                End If
                Return 1
            ' Locks the picked entity's layer at the first step. The next branch clears the same
            ' flag. Both return 1 whatever the step.
            Case 1525
                If RibbonSetup.EmptySetting = StringTable.FirstStepText() Then
                    entity._Layer.IsLocked = True
                End If
                Return 1
            Case 1526
                If RibbonSetup.EmptySetting = StringTable.FirstStepText() Then
                    entity._Layer.IsLocked = False
                End If
                Return 1
            ' The active layer is never frozen here: picking an entity on it only shows a message,
            ' and any other layer has isFrozen set.
            Case 1528
                If RibbonSetup.EmptySetting = StringTable.FirstStepText() Then
                    If entity._Layer.Name = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name Then
                        MessageBox.Show(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2637()), StringTable.GetString813())
                    Else
                        entity._Layer.isFrozen = True
                    End If
                End If
                Return 1
            ' Makes the picked entity's layer the active one, then ends the command. The step
            ' text, command counter, point buffer and DrawingMode are all reset before the layer
            ' toolbar is refreshed with the new layer.
            Case 1529
                If RibbonSetup.EmptySetting = StringTable.FirstStepText() Then
                    RibbonSetup.MainForm.activePage.ActiveLayerIndex = entity._Layer
                    RibbonSetup.EmptySetting = StringTable.EmptyCommandText()
                    CadCommandHelper.CommandCounter = 0
                    ' New PolylineVertex(0) {} is a one-element array (index 0 only). This is the
                    ' reset form used throughout this function, not an empty array.
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.DrawingMode = 0
                    LayerDrawing.RefreshLayerToolbar(entity._Layer, Nothing)
                End If
                Return 1
            ' Acts only when EmptySetting equals CachedString649. At any other step no Return is
            ' hit and the function ends with 0. The selection is moved to the picked layer, and
            ' both DrawingMode and DrawingMode_alt are cleared. The drawing list is then updated,
            ' the view repainted and the background image saved, in that order.
            Case 1530
                If RibbonSetup.EmptySetting = StringTable.CachedString649() Then
                    LayerDrawing.MoveSelectedToLayer(entity._Layer)
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.EmptyCommandText()
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    Return 1
                End If
            ' Accepts entity types 3, 4, 14 and 44 only; other types fall through to Return 0. The
            ' first accepted pick is stored in HoveredEntity. In mode 44, a later pick of a
            ' different entity becomes SelectedEntity. Picking the same entity again, or any pick
            ' in mode 43 once HoveredEntity is set, returns 0.
            Case 43, 44
                Select Case entity.Type
                    Case 3, 4, 14, 44
                        If CadCommandHelper.HoveredEntity Is Nothing Then
                            CadCommandHelper.HoveredEntity = entity
                            CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                            Return 1
                        End If
                        ' The Handle comparison stops the same entity from being stored as both
                        ' the hovered and the selected object.
                        If RibbonSetup.MainForm.DrawingMode = 44 AndAlso CadCommandHelper.HoveredEntity.Handle <> entity.Handle Then
                            CadCommandHelper.SelectedEntity = entity
                            CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                            Return 1
                        End If
                End Select
            ' Reports the radius and diameter of a picked circle (type 4) or arc (type 44) in
            ' KomutCollection, rounded to four decimals. For example, a radius of 2.123456 adds
            ' 2.1235 and 4.2469. Math.Round with no mode rounds exact midpoints to the even digit.
            ' Any other entity type falls through to Return 0.
            Case 2092
                If entity.Type = 4 Or entity.Type = 44 Then
                    If entity.Type = 4 Then
                        Dim radiusCircle As ObjLib.Circle = CType(entity, ObjLib.Circle)
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.StringAt2638() & Math.Round(radiusCircle._radius, 4))
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.StringAt2639() & Math.Round(radiusCircle._radius * 2, 4))
                    End If
                    If entity.Type = 44 Then
                        Dim radiusArc As ObjLib.Arc = CType(entity, ObjLib.Arc)
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.StringAt2638() & Math.Round(radiusArc._Radius, 4))
                        RibbonSetup.MainForm.KomutCollection.Add(StringTable.StringAt2639() & Math.Round(radiusArc._Radius * 2, 4))
                    End If
                    ' The command is finished here directly, by zeroing DrawingMode and resetting
                    ' the point buffer, without going through HandleCommand.
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    CadCommandHelper.ShowCommandTooltips()
                    Return 1
                End If
            ' For a circle or arc, point 1 is the centre and point 2 is where the ray from the
            ' centre toward the cursor meets the curve. Example: centre (1,1), radius 5, cursor
            ' (7,9). The offset is (6,8), its unit vector is (0.6,0.8), and point 2 is (4,5). Any
            ' other entity type is consumed with 1 and nothing is stored.
            Case 1609, 1610
                Select Case entity.Type
                    Case 4
                        Dim dimCircle As ObjLib.Circle = CType(entity, ObjLib.Circle)
                        ' A size-2 array has indices 0 to 2. Index 0 is left untouched and the
                        ' picked points sit at 1 and 2, the layout later steps extend to indices 3
                        ' and 4.
                        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(2) {}
                        RibbonSetup.MainForm.CadPolylinePoints(1).Location = dimCircle.Center
                        RibbonSetup.MainForm.CadPolylinePoints(2).Location = dimCircle.Center + dimCircle._radius * (RibbonSetup.MainForm.newMousePt - dimCircle.Center).norm()
                        CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                        Return 1
                    Case 44
                        Dim dimArc As ObjLib.Arc = CType(entity, ObjLib.Arc)
                        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(2) {}
                        RibbonSetup.MainForm.CadPolylinePoints(1).Location = dimArc.Center
                        RibbonSetup.MainForm.CadPolylinePoints(2).Location = dimArc.Center + dimArc._Radius * (RibbonSetup.MainForm.newMousePt - dimArc.Center).norm()
                        CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                        Return 1
                    Case Else
                        Return 1
                End Select
            ' Two-line commands take their second pair of points in a second pick. The
            ' FirstStepText step fills points 1–2, and the CachedString533 step fills points 3–4.
            ' Only mode 1611 copies the four points into AngularDimPreview for lines and
            ' polylines. A line or polyline picked at any other step falls through to Return 0.
            Case 1611, 2093
                Select Case entity.Type
                    Case 1
                        Dim pickedLine As ObjLib.Line = CType(entity, ObjLib.Line)
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.FirstStepText()
                                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(2) {}
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = pickedLine.StartPt
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = pickedLine.EndPt
                                CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                Return 1
                            Case StringTable.CachedString533()
                                ' ReDim Preserve keeps points 1 and 2 from the first pick while
                                ' adding slots 3 and 4.
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(4)
                                Dim sameLine As Boolean
                                sameLine = False
                                ' The two tests compare X and Y exactly, in both directions, so
                                ' the same line picked again, forward or reversed, is rejected. Z
                                ' is not compared.
                                If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X = pickedLine.StartPt.X And RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y = pickedLine.StartPt.Y And RibbonSetup.MainForm.CadPolylinePoints(2).Location.X = pickedLine.EndPt.X And RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y = pickedLine.EndPt.Y Then
                                    sameLine = True
                                End If
                                If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X = pickedLine.EndPt.X And RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y = pickedLine.EndPt.Y And RibbonSetup.MainForm.CadPolylinePoints(2).Location.X = pickedLine.StartPt.X And RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y = pickedLine.StartPt.Y Then
                                    sameLine = True
                                End If
                                If Not sameLine Then
                                    RibbonSetup.MainForm.CadPolylinePoints(3).Location = pickedLine.StartPt
                                    RibbonSetup.MainForm.CadPolylinePoints(4).Location = pickedLine.EndPt
                                    If RibbonSetup.MainForm.DrawingMode = 1611 Then
                                        RubberBandPreview.AngularDimPreview.FirstLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                        RubberBandPreview.AngularDimPreview.FirstLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                                        RubberBandPreview.AngularDimPreview.SecondLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(3).Location
                                        RubberBandPreview.AngularDimPreview.SecondLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(4).Location
                                    End If
                                    CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                Else
                                    ' On a repeated line the prompt is shown again and the step
                                    ' stays at CachedString533, so the next pick is again treated
                                    ' as the second one. The array stays at five elements.
                                    CadCommandHelper.SetCommandLineText(StringTable.PromptKeyText(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString532()) & StringTable.PromptSuffixText())
                                    RibbonSetup.EmptySetting = StringTable.CachedString533()
                                End If
                                Return 1
                        End Select
                    ' For a polyline, the segment nearest the cursor is chosen by how far the
                    ' cursor is from lying on it, and its endpoints become the picked line.
                    Case 3
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.FirstStepText()
                                Dim mousePoint As ObjLib.Vector = RibbonSetup.MainForm.newMousePt
                                ' Starting threshold of 1e8: a segment whose deviation is not
                                ' below this is never chosen.
                                Dim minDeviation As Double = 100000000.0
                                Dim nearestIndex As Integer = 0
                                Dim polyline As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                                ' Visits each open segment, from vertex i to vertex i+1. A
                                ' polyline with fewer than two points gives no iterations here.
                                For segmentIndex As Integer = 0 To polyline.Points.Count() - 2
                                    Dim pointA As ObjLib.Vector = polyline.Points(segmentIndex).Location
                                    Dim pointB As ObjLib.Vector = polyline.Points(segmentIndex + 1).Location
                                    ' By the triangle inequality, |PA| + |PB| equals |AB| only
                                    ' when P lies on segment AB, so the deviation is 0 there and
                                    ' grows as P moves away. Example: A=(0,0), B=(10,0), P=(5,1).
                                    ' Then |PA| = |PB| ≈ 5.099, and the deviation is about 10.198
                                    ' − 10 = 0.198.
                                    Dim deviation As Double = Math.Abs((pointA - pointB).Lenght() - ((mousePoint - pointA).Lenght() + (mousePoint - pointB).Lenght()))
                                    ' A strict < keeps the earliest segment when two deviations
                                    ' tie.
                                    If deviation < minDeviation Then
                                        minDeviation = deviation
                                        nearestIndex = segmentIndex
                                        firstSegStart = polyline.Points(segmentIndex).Location
                                        firstSegEnd = polyline.Points(segmentIndex + 1).Location
                                    End If
                                Next
                                ' A closed polyline adds the closing segment from the last vertex
                                ' back to vertex 0. It replaces the earlier choice only if
                                ' strictly better.
                                If polyline._Closed Then
                                    Dim lastPoint As ObjLib.Vector = polyline.Points(polyline.Points.Count() - 1).Location
                                    Dim firstPoint As ObjLib.Vector = polyline.Points(0).Location
                                    Dim closingDeviation As Double = Math.Abs((lastPoint - firstPoint).Lenght() - ((mousePoint - lastPoint).Lenght() + (mousePoint - firstPoint).Lenght()))
                                    If closingDeviation < minDeviation Then
                                        minDeviation = closingDeviation
                                        nearestIndex = polyline.Points.Count() - 1
                                        firstSegStart = polyline.Points(nearestIndex).Location
                                        firstSegEnd = polyline.Points(0).Location
                                    End If
                                End If
                                ' The chosen segment is stored as a fresh buffer at points 1 and
                                ' 2, discarding anything earlier.
                                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(2) {}
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = firstSegStart
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = firstSegEnd
                                CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                Return 1
                            ' The second pick repeats the nearest-segment search on the picked
                            ' polyline, which may differ from the first entity. It then applies
                            ' the same repeat test as for lines.
                            Case StringTable.CachedString533()
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(4)
                                Dim secondMousePoint As ObjLib.Vector = RibbonSetup.MainForm.newMousePt
                                Dim secondMinDeviation As Double = 100000000.0
                                Dim secondNearestIndex As Integer = 0
                                Dim secondPolyline As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                                Dim sameSegment As Boolean
                                For segmentIndex As Integer = 0 To secondPolyline.Points.Count() - 2
                                    Dim pointC As ObjLib.Vector = secondPolyline.Points(segmentIndex).Location
                                    Dim pointD As ObjLib.Vector = secondPolyline.Points(segmentIndex + 1).Location
                                    Dim segmentDeviation As Double = Math.Abs((pointC - pointD).Lenght() - ((secondMousePoint - pointC).Lenght() + (secondMousePoint - pointD).Lenght()))
                                    If segmentDeviation < secondMinDeviation Then
                                        secondMinDeviation = segmentDeviation
                                        secondNearestIndex = segmentIndex
                                        secondSegStart = secondPolyline.Points(segmentIndex).Location
                                        secondSegEnd = secondPolyline.Points(segmentIndex + 1).Location
                                    End If
                                Next
                                If secondPolyline._Closed Then
                                    Dim lastVertex As ObjLib.Vector = secondPolyline.Points(secondPolyline.Points.Count() - 1).Location
                                    Dim firstVertex As ObjLib.Vector = secondPolyline.Points(0).Location
                                    Dim closingSegmentDeviation As Double = Math.Abs((lastVertex - firstVertex).Lenght() - ((secondMousePoint - lastVertex).Lenght() + (secondMousePoint - firstVertex).Lenght()))
                                    If closingSegmentDeviation < secondMinDeviation Then
                                        secondMinDeviation = closingSegmentDeviation
                                        secondNearestIndex = secondPolyline.Points.Count() - 1
                                        secondSegStart = secondPolyline.Points(secondNearestIndex).Location
                                        secondSegEnd = secondPolyline.Points(0).Location
                                    End If
                                End If
                                sameSegment = False
                                ' A segment matching the first picked pair in either direction (X
                                ' and Y only) is treated as the same segment and rejected.
                                If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X = secondSegStart.X And RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y = secondSegStart.Y And RibbonSetup.MainForm.CadPolylinePoints(2).Location.X = secondSegEnd.X And RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y = secondSegEnd.Y Then
                                    sameSegment = True
                                End If
                                If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X = secondSegEnd.X And RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y = secondSegEnd.Y And RibbonSetup.MainForm.CadPolylinePoints(2).Location.X = secondSegStart.X And RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y = secondSegStart.Y Then
                                    sameSegment = True
                                End If
                                If Not sameSegment Then
                                    RibbonSetup.MainForm.CadPolylinePoints(3).Location = secondSegStart
                                    RibbonSetup.MainForm.CadPolylinePoints(4).Location = secondSegEnd
                                    If RibbonSetup.MainForm.DrawingMode = 1611 Then
                                        RubberBandPreview.AngularDimPreview.FirstLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                        RubberBandPreview.AngularDimPreview.FirstLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                                        RubberBandPreview.AngularDimPreview.SecondLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(3).Location
                                        RubberBandPreview.AngularDimPreview.SecondLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(4).Location
                                    End If
                                    CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                Else
                                    CadCommandHelper.SetCommandLineText(StringTable.PromptKeyText(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString532()) & StringTable.PromptSuffixText())
                                    RibbonSetup.EmptySetting = StringTable.CachedString533()
                                End If
                                Return 1
                        End Select
                    ' The circle's first step sets the prompt and the CachedString533 step itself
                    ' and does not call HandleCommand. The second step fills points 3–4 and the
                    ' AngularDimPreview fields in both modes 1611 and 2093, then advances the
                    ' command. In each step the radius point lies toward the cursor, as in the
                    ' 1609 branch.
                    Case 4
                        Dim angleCircle As ObjLib.Circle = CType(entity, ObjLib.Circle)
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.FirstStepText()
                                CadCommandHelper.SetCommandLineText(StringTable.PromptKeyText(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString532()) & StringTable.PromptSuffixText())
                                RibbonSetup.EmptySetting = StringTable.CachedString533()
                                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(2) {}
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = angleCircle.Center
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = angleCircle.Center + angleCircle._radius * (RibbonSetup.MainForm.newMousePt - angleCircle.Center).norm()
                                Return 1
                            Case StringTable.CachedString533()
                                CadCommandHelper.SetCommandLineText(StringTable.PromptKeyText(), Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString532()) & StringTable.PromptSuffixText())
                                RibbonSetup.EmptySetting = StringTable.CachedString533()
                                ' Keeps points 1 and 2 from the first circle (or earlier pick) and
                                ' grows the buffer to hold the second pair.
                                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(4)
                                RibbonSetup.MainForm.CadPolylinePoints(3).Location = angleCircle.Center
                                RibbonSetup.MainForm.CadPolylinePoints(4).Location = angleCircle.Center + angleCircle._radius * (RibbonSetup.MainForm.newMousePt - angleCircle.Center).norm()
                                RubberBandPreview.AngularDimPreview.FirstLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RubberBandPreview.AngularDimPreview.FirstLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                                RubberBandPreview.AngularDimPreview.SecondLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(3).Location
                                RubberBandPreview.AngularDimPreview.SecondLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(4).Location
                                CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                Return 1
                        End Select
                    ' One arc pick supplies both rays at once, whatever the current step. Point 2
                    ' sits on the arc at the end angle and point 4 at the start angle, and both
                    ' rays start at the centre. Math.Cos and Math.Sin take radians. Example:
                    ' centre (0,0), radius 2, end angle π/2, start angle 0 gives points 2 = (0,2)
                    ' and 4 = (2,0).
                    Case 44
                        Dim angleArc As ObjLib.Arc = CType(entity, ObjLib.Arc)
                        Dim endAngle, startAngle As Double
                        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(4)
                        RibbonSetup.EmptySetting = StringTable.CachedString533()
                        RubberBandPreview.AngularDimPreview.firstreferencepoint = angleArc.Center
                        endAngle = angleArc._EndAngle
                        startAngle = angleArc._StartAngle
                        RibbonSetup.MainForm.CadPolylinePoints(1).Location = angleArc.Center
                        RibbonSetup.MainForm.CadPolylinePoints(2).Location = angleArc.Center + angleArc._Radius * New ObjLib.Vector(Math.Cos(endAngle), Math.Sin(endAngle), 0)
                        RibbonSetup.MainForm.CadPolylinePoints(3).Location = angleArc.Center
                        RibbonSetup.MainForm.CadPolylinePoints(4).Location = angleArc.Center + angleArc._Radius * New ObjLib.Vector(Math.Cos(startAngle), Math.Sin(startAngle), 0)
                        RubberBandPreview.AngularDimPreview.FirstLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        RubberBandPreview.AngularDimPreview.FirstLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                        RubberBandPreview.AngularDimPreview.SecondLineStrtPt = RibbonSetup.MainForm.CadPolylinePoints(3).Location
                        RubberBandPreview.AngularDimPreview.SecondLineEndPt = RibbonSetup.MainForm.CadPolylinePoints(4).Location
                        CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                        Return 1
                    ' Entity types other than line, polyline, circle and arc are not used by these
                    ' modes and return 0.
                    Case Else
                        Return 0
                End Select
            ' The flag is raised on entry and cleared only by the two steps recognised below. At
            ' any other step it stays True and the function returns 0.
            Case 1520
                RibbonSetup.MainForm.SecimKaresiCizilebilir = True
                If RibbonSetup.EmptySetting = StringTable.CachedString649() Then
                    ' At the CachedString649 step the picked entity's block attributes are copied,
                    ' then the list, view and background image are refreshed in the same order as
                    ' in the 1530 branch.
                    EntityAttributeSync.CopyBlockAttributes(entity)
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                    Return 1
                End If
                ' The CachedString408 step stores the entity as the attribute reference and
                ' advances the command. It has no Return 1, so it ends with Return 0.
                If RibbonSetup.EmptySetting = StringTable.CachedString408() Then
                    EntityAttributeSync.ReferenceEntity = entity
                    CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                    RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                End If
            ' Any entity type at any step is accepted. It is deselected and handed to OffsetTool,
            ' and BuildOutline runs before the command is advanced.
            Case 1507
                entity.Selected = False
                OffsetTool.CurrentEntity = entity
                OffsetTool.BuildOutline()
                CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                Return 1
            ' Only lines (type 1) and polylines (type 3) at the CachedString408 or CachedString543
            ' steps are used. A FilletSecilenObj is built holding the entity and the point on it
            ' nearest the cursor.
            Case 1509, 1510
                Select Case entity.Type
                    Case 1, 3
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.CachedString408(), StringTable.CachedString543()
                                Dim filletPick As New ObjLib.FilletSecilenObj
                                filletPick.SelectedObject = entity
                                Select Case entity.Type
                                    Case 1
                                        Dim filletLine As ObjLib.Line = CType(entity, ObjLib.Line)
                                        Dim x1 As Double = filletLine.StartPt.X
                                        Dim y1 As Double = filletLine.StartPt.Y
                                        Dim x2 As Double = filletLine.EndPt.X
                                        Dim y2 As Double = filletLine.EndPt.Y
                                        Dim mouseX As Double = RibbonSetup.MainForm.newMousePt.X
                                        Dim mouseY As Double = RibbonSetup.MainForm.newMousePt.Y
                                        ' Projects the cursor onto the line through the two
                                        ' endpoints; factor is the scaled signed offset from that
                                        ' line. Example: line (0,0)–(10,0), cursor (3,4). factor =
                                        ' (0·3 − 10·4)/100 = −0.4, so the projection is (3 − 0, 4
                                        ' − 4) = (3,0).
                                        Dim factor As Double = ((y2 - y1) * (mouseX - x1) - (x2 - x1) * (mouseY - y1)) / ((y2 - y1) ^ 2 + (x2 - x1) ^ 2)
                                        Dim projectedX As Double = mouseX - factor * (y2 - y1)
                                        Dim projectedY As Double = mouseY + factor * (x2 - x1)
                                        Dim projected As New ObjLib.Vector(projectedX, projectedY, 0)
                                        filletPick.PickPoint = projected
                                    Case 3, 47
                                        Dim filletPolyline As ObjLib.PolyLineObj = CType(entity, ObjLib.PolyLineObj)
                                        Dim minDistance As Double = 100000000.0
                                        Dim segmentStart, segmentEnd As ObjLib.Vector
                                        ' Each vertex starts a segment to the next vertex. At the
                                        ' last vertex an open polyline stops, and a closed one
                                        ' adds the segment back to vertex 0.
                                        For vertexIndex As Integer = 0 To filletPolyline.Points.Count() - 1
                                            segmentStart = filletPolyline.Points(vertexIndex).Location
                                            If vertexIndex <> filletPolyline.Points.Count() - 1 Then
                                                segmentEnd = filletPolyline.Points(vertexIndex + 1).Location
                                            Else
                                                If Not filletPolyline.Closed Then
                                                    Exit For
                                                End If
                                                segmentEnd = filletPolyline.Points(0).Location
                                            End If
                                            Dim sx1 As Double = segmentStart.X
                                            Dim sy1 As Double = segmentStart.Y
                                            Dim sx2 As Double = segmentEnd.X
                                            Dim sy2 As Double = segmentEnd.Y
                                            Dim cursorX As Double = RibbonSetup.MainForm.newMousePt.X
                                            Dim cursorY As Double = RibbonSetup.MainForm.newMousePt.Y
                                            ' Same projection as for a single line. A zero-length
                                            ' segment makes the numerator and denominator both 0,
                                            ' giving NaN. NaN fails the < test below, so that
                                            ' segment is never chosen.
                                            Dim segmentFactor As Double = ((sy2 - sy1) * (cursorX - sx1) - (sx2 - sx1) * (cursorY - sy1)) / ((sy2 - sy1) ^ 2 + (sx2 - sx1) ^ 2)
                                            Dim footX As Double = cursorX - segmentFactor * (sy2 - sy1)
                                            Dim footY As Double = cursorY + segmentFactor * (sx2 - sx1)
                                            Dim footPoint As New ObjLib.Vector(footX, footY, 0)
                                            ' The foot lies on the segment's infinite line, so the
                                            ' distance is measured to that line and is not clipped
                                            ' to the segment's ends.
                                            Dim distance As Double = (RibbonSetup.MainForm.newMousePt - footPoint).norm2()
                                            If distance < minDistance Then
                                                minDistance = distance
                                                ' YakinSegment records the start vertex of the
                                                ' nearest segment. For the closing segment this is
                                                ' the last vertex index.
                                                filletPick.YakinSegment = vertexIndex
                                                filletPick.PickPoint = footPoint
                                            End If
                                        Next
                                End Select
                                ' Replaces the object-tracking data with one entry whose angle
                                ' list is a new, empty ArrayList, discarding earlier tracking.
                                RibbonSetup.MainForm.SecimOTracks = New ObjLib.SecimInfoOtrack(0) {}
                                RibbonSetup.MainForm.SecimOTracks(0).Acilar = New ArrayList()
                                ' In fillet mode, FilletMode 0 or 1 accepts a line or polyline,
                                ' and mode 2 accepts only a polyline, showing a message otherwise.
                                ' Any other FilletMode value adds nothing.
                                If RibbonSetup.MainForm.DrawingMode = 1509 Then
                                    Select Case ObjLib.GeometryHelpers.FilletMode
                                        Case 0, 1
                                            If entity.Type = 1 Or entity.Type = 3 Then
                                                If entity.Type = 3 Then
                                                    FilletCommand.SelectedObjects.Add(filletPick)
                                                End If
                                                If entity.Type = 1 Then
                                                    FilletCommand.SelectedObjects.Add(filletPick)
                                                End If
                                            Else
                                                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2640()), MsgBoxStyle.OkOnly)
                                            End If
                                        Case 2
                                            If entity.Type = 3 Then
                                                FilletCommand.SelectedObjects.Add(filletPick)
                                            Else
                                                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2641()), MsgBoxStyle.OkOnly)
                                            End If
                                    End Select
                                End If
                                ' Chamfer mode applies the same rules using ChamferMode, and adds
                                ' to the same FilletCommand.SelectedObjects list.
                                If RibbonSetup.MainForm.DrawingMode = 1510 Then
                                    Select Case ObjLib.GeometryHelpers.ChamferMode
                                        Case 0, 1
                                            If entity.Type = 1 Or entity.Type = 3 Then
                                                If entity.Type = 3 Then
                                                    FilletCommand.SelectedObjects.Add(filletPick)
                                                End If
                                                If entity.Type = 1 Then
                                                    FilletCommand.SelectedObjects.Add(filletPick)
                                                End If
                                            Else
                                                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2640()), MsgBoxStyle.OkOnly)
                                            End If
                                        Case 2
                                            If entity.Type = 3 Then
                                                FilletCommand.SelectedObjects.Add(filletPick)
                                            Else
                                                MsgBox(ObjLib.GeometryHelpers.GetStr(StringTable.StringAt2641()), MsgBoxStyle.OkOnly)
                                            End If
                                    End Select
                                End If
                                ' The command is advanced, the flag cleared and the view repainted
                                ' whether or not the pick was added to the list.
                                CadCommandHelper.HandleCommand(StringTable.EmptyCommandText())
                                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                                RibbonSetup.MainForm.glControlPaint()
                                Return 1
                        End Select
                End Select
            ' Each handle is added once, so CommandCounter counts distinct picked entities. The
            ' function returns 1 only at the CachedString430 step; at any other step it returns 0,
            ' even though the handle was still recorded.
            Case 1508
                If Not RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(entityHandle) Then
                    RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(entityHandle)
                    CadCommandHelper.CommandCounter += 1
                End If
                If RibbonSetup.EmptySetting = StringTable.CachedString430() Then
                    Return 1
                End If
        End Select
        ' Reached by every mode not listed above and by every branch that exits its Select without
        ' returning.
        Return 0
    End Function

End Module
End Namespace
