' Turns a selection of three entities (circles, arcs, lines or points) into one drawn circle.
' ExecuteFillet sorts the Arcs selection into up to three circles, lines and points, chooses a
' case from that mix, and calls the matching Circle solver method once per sign combination.
' PickNearestCircleThreeEnds then picks, from CircleCandidates, the circle whose outline lies
' closest to the three entries of PickPoints and draws it through DrawCircleByCenterRadius.
' Concentric circle pairs skip the solver and pass a radius of half the radius difference to
' RunTangentCommand instead. Both pickers end by resetting CadPolylinePoints, DrawingMode and the
' status text on the main form.
Imports System.Math
Imports ObjLib
Imports OpenTK
Imports App.Resources

Namespace App
Partial Module EntityCommands

    ''' <summary>
    ''' Reads the current selection from Arcs, so Arcs must hold the picked entities and PickPoints
    ''' the matching pick positions before this runs.
    ''' </summary>
    Public Sub ExecuteFillet()

        ' Only assigned and used in the case of two concentric circles and one point.
        Dim perpendicular As Vector
        Dim circleCount As Integer = 0
        Dim lineCount As Integer = 0
        Dim pointCount As Integer = 0
        Dim circle1 As Circle = Nothing
        Dim circle2 As Circle = Nothing
        Dim circle3 As Circle = Nothing
        Dim line1 As Line = Nothing
        Dim line2 As Line = Nothing
        Dim line3 As Line = Nothing

        Dim point1 As PointEnt = Nothing
        Dim point2 As PointEnt = Nothing
        Dim point3 As PointEnt = Nothing

        ' Only the first three entities of each kind are kept in the numbered slots, but the
        ' counters keep rising. Four circles give circleCount = 4, which matches no case below, so
        ' nothing is drawn.
        For Each item As Entity In Arcs
            If item.Type = enumObjectType.iCircle Then
                circleCount += 1
                Select Case circleCount
                    Case 1
                        circle1 = item
                    Case 2
                        circle2 = item
                    Case 3
                        circle3 = item
                End Select
            End If
            If item.Type = enumObjectType.iArc Then
                Dim arc As ArcEntity = item

                ' An arc is replaced by a full circle with the same center and radius, so every
                ' solver sees arcs and circles alike.
                Dim arcCircle As New Circle
                arcCircle.Center = arc.Center
                arcCircle._radius = arc._Radius

                circleCount += 1
                Select Case circleCount
                    Case 1
                        circle1 = arcCircle
                    Case 2
                        circle2 = arcCircle
                    Case 3
                        circle3 = arcCircle
                End Select
            End If
            If item.Type = enumObjectType.iLine Then
                lineCount += 1
                Select Case lineCount
                    Case 1
                        line1 = item
                    Case 2
                        line2 = item
                    Case 3
                        line3 = item
                End Select
            End If
            If item.Type = enumObjectType.iPoint Then
                pointCount += 1
                Select Case pointCount
                    Case 1
                        point1 = item
                    Case 2
                        point2 = item
                    Case 3
                        point3 = item
                End Select
            End If
        Next

        ' Defaults of 1 mean the zero-distance tests below only fire when two circle centers were
        ' actually compared. With a single circle, the distances stay 1 and never count as
        ' concentric.
        Dim dist12 As Double = 1
        Dim dist13 As Double = 1
        Dim dist23 As Double = 1
        If circleCount > 0 AndAlso circleCount > 1 Then
            dist12 = (circle1.Center - circle2.Center).Lenght
            If circleCount > 2 Then
                dist13 = (circle1.Center - circle3.Center).Lenght
                dist23 = (circle2.Center - circle3.Center).Lenght
            End If
        End If

        ' Cases are tested in this order and the first match wins. For example, 2 circles + 1 line
        ' + 1 point takes the circle-circle-line case and ignores the point.
        If circleCount = 3 Then

            If dist12 <> 0 And dist13 <> 0 And dist23 <> 0 Then
                Dim solver As New Circle
                ' The eight calls cover every combination of +1 and -1 for the last three
                ' arguments, one call per combination.
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, 1, 1, 1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, 1, 1, -1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, 1, -1, 1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, 1, -1, -1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, -1, 1, 1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, -1, 1, -1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, -1, -1, 1)
                solver.circle_ttt_ciz_ttt(circle1, circle2, circle3, -1, -1, -1)

                ' The selection is cleared and the selection box disabled before the best
                ' candidate is picked and drawn.
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                PickNearestCircleThreeEnds()
            Else
                ' At least two centers coincide. A circle fitting in the ring between concentric
                ' radii r and R has radius (R - r) / 2. For example, radii 3 and 7 give halfDiff =
                ' 2. Arcs is rebuilt with the smaller concentric circle and the remaining circle,
                ' and that new content is what RunTangentCommand receives.
                Arcs.Clear()
                Dim halfDiff As Double = 0
                If dist12 = 0 Then
                    halfDiff = Abs(circle1._radius - circle2._radius) / 2
                    If circle1._radius < circle2._radius Then
                        Arcs.Add(circle1)
                    Else
                        Arcs.Add(circle2)
                    End If
                    Arcs.Add(circle3)
                ElseIf dist13 = 0 Then
                    halfDiff = Abs(circle1._radius - circle3._radius) / 2
                    If circle1._radius < circle3._radius Then
                        Arcs.Add(circle1)
                    Else
                        Arcs.Add(circle3)
                    End If
                    Arcs.Add(circle2)
                ElseIf dist23 = 0 Then
                    halfDiff = Abs(circle2._radius - circle3._radius) / 2
                    If circle2._radius < circle3._radius Then
                        Arcs.Add(circle2)
                    Else
                        Arcs.Add(circle3)
                    End If
                    Arcs.Add(circle1)
                End If
                ' Vertices 1 and 2 are set halfDiff apart, in the same center-then-radius-point
                ' layout that PickNearestCircleThreeEnds uses before DrawCircleByCenterRadius.
                ' Index 0 of the new array is left unused.
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(2) {}
                RibbonSetup.MainForm.CadPolylinePoints(1).Location = New Vector(0, 0, 0)
                RibbonSetup.MainForm.CadPolylinePoints(2).Location = New Vector(halfDiff, 0, 0)
                RibbonSetup.EmptySetting = StringTable.CachedString588()
                ' Exit Sub skips the shared cleanup, so the state set just above stays in place
                ' for RunTangentCommand.
                RunTangentCommand()
                Exit Sub
            End If

        ElseIf circleCount = 2 And lineCount = 1 Then

            'daire-daire-cizgi bir daire teget geçecek
            If dist12 <> 0 Then
                Dim solver As New Circle
                ' Four calls: the first two arguments take every combination of +1 and -1, and the
                ' third is fixed at 1.
                solver.circle_ttt_ciz_ccl(circle1, circle2, line1, 1, 1, 1)
                solver.circle_ttt_ciz_ccl(circle1, circle2, line1, 1, -1, 1)
                solver.circle_ttt_ciz_ccl(circle1, circle2, line1, -1, 1, 1)
                solver.circle_ttt_ciz_ccl(circle1, circle2, line1, -1, -1, 1)

                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

                PickNearestCircleThreeEnds()
            Else
                ' Concentric pair plus a line: Arcs becomes the smaller circle followed by the
                ' line, and the ring radius |r1 - r2| / 2 is passed through vertices 1 and 2 to
                ' RunTangentCommand.
                Arcs.Clear()

                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(2) {}
                RibbonSetup.MainForm.CadPolylinePoints(1).Location = New Vector(0, 0, 0)
                RibbonSetup.MainForm.CadPolylinePoints(2).Location = New Vector(Abs(circle1._radius - circle2._radius) / 2, 0, 0)

                If circle1._radius > circle2._radius Then
                    Arcs.Add(circle2)
                Else
                    Arcs.Add(circle1)
                End If
                Arcs.Add(line1)
                RibbonSetup.EmptySetting = StringTable.CachedString588()
                RunTangentCommand()
                Exit Sub
            End If
            Exit Sub
        ElseIf circleCount = 2 And pointCount = 1 Then
            '2 daire 1 nokta
            If dist12 <> 0 Then
                Dim solver As New Circle
                ' Two calls, flipping only the first argument. The trailing 0 is the value passed
                ' for the point.
                solver.circle_ttt_ciz_ccp(circle1, circle2, point1, 1, 1, 0)
                solver.circle_ttt_ciz_ccp(circle1, circle2, point1, -1, 1, 0)
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False

                PickNearestCircleThreeEnds()

            Else

                ' Concentric pair plus a point, solved directly. The circle has radius halfDiff,
                ' its center lies on the middle of the ring at distance minRadius + halfDiff from
                ' the common center, and it passes through the point.
                Dim halfDiff As Double = Abs(circle1._radius - circle2._radius) / 2

                Dim pointPos As New Vector(point1.X, point1.Y, 0)
                Dim direction As Vector = (pointPos - circle1.Center).norm
                ' direction is a unit vector in the XY plane, so its cross product with +Z is the
                ' in-plane perpendicular used to place the two centers on either side of the
                ' center-to-point line.
                perpendicular = perpendicular.crossProduct(direction, New Vector(0, 0, 1))
                Dim minRadius As Double = 0
                If circle1._radius < circle2._radius Then
                    minRadius = circle1._radius
                Else
                    minRadius = circle2._radius
                End If
                Dim distToPoint As Double = (pointPos - circle1.Center).Lenght
                ' Law of cosines: this is the projection onto direction of a center that is
                ' halfDiff + minRadius from circle1.Center and halfDiff from the point. For
                ' example, radii 3 and 7 give halfDiff 2 and minRadius 3; with a point 5 away,
                ' along = (25 + 25 - 4) / 10 = 4.6.
                Dim along As Double = -1 * ((halfDiff ^ 2 - (halfDiff + minRadius) ^ 2 - distToPoint ^ 2) / (2 * distToPoint))
                ' Continuing the example: offset = Sqrt(4 - 0.16) ≈ 1.96, giving a center 5 from
                ' the common center and 2 from the point. If the point is more than halfDiff from
                ' the middle ring, the argument is negative and Sqrt returns NaN.
                Dim offset As Double = Sqrt(halfDiff ^ 2 - (distToPoint - along) ^ 2)
                Dim basePt As Vector = circle1.Center + along * direction

                ' Both mirror-image solutions are drawn directly, each with radius halfDiff.
                RibbonSetup.MainForm.CircleKomut(basePt + offset * perpendicular, halfDiff)
                RibbonSetup.MainForm.CircleKomut(basePt - offset * perpendicular, halfDiff)
                ' The mouse point is appended to PickPoints before the picker runs, which reads
                ' PickPoints(1) to (3).
                PickPoints.Add(RibbonSetup.MainForm.newMousePt)

                PickNearestCircleThreeEnds()

                RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                RibbonSetup.MainForm.DrawingMode = 0

                RibbonSetup.EmptySetting = StringTable.GetIdleText()
            End If

        ElseIf circleCount = 1 And lineCount = 2 Then
            'cizgi-cizgi-daire

            Dim solver As New Circle
            ' Copies are used so that swapping endpoints for retries never changes the selected
            ' line1 and line2.
            Dim lineA As New Line
            Dim lineB As New Line
            lineA.StartPt = line1.StartPt
            lineA.EndPt = line1.EndPt
            lineB.StartPt = line2.StartPt
            lineB.EndPt = line2.EndPt

            '1
            If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, 1, 1, 1) = False Then
                ' When a solver call returns False, it is retried with a different endpoint order:
                ' first lineA reversed, then lineB also reversed.
                If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, 1, 1, 1) = False Then

                    '2
                    lineA.StartPt = line1.EndPt
                    lineA.EndPt = line1.StartPt
                    If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, 1, 1, 1) = False Then

                        '3
                        lineB.StartPt = line2.EndPt
                        lineB.EndPt = line2.StartPt
                        If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, 1, 1, 1) = False Then

                            '4
                            lineA.StartPt = line1.EndPt
                            lineA.EndPt = line1.StartPt
                            lineB.StartPt = line2.EndPt
                            lineB.EndPt = line2.StartPt
                            ' This last fallback passes line2 and line1 themselves, in swapped
                            ' order, rather than the copies.
                            solver.circle_ttt_ciz_cll(circle1, line2, line1, 1, 1, 1)
                        End If
                    End If
                End If
            End If

            '1
            If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, -1, 1, 1) = False Then
                ' The -1 pass starts with whatever endpoint order the +1 pass left in lineA and
                ' lineB, so the two passes depend on their order.
                If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, -1, 1, 1) = False Then

                    '2
                    lineA.StartPt = line1.EndPt
                    lineA.EndPt = line1.StartPt
                    If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, -1, 1, 1) = False Then

                        '3
                        lineB.StartPt = line2.EndPt
                        lineB.EndPt = line2.StartPt
                        If solver.circle_ttt_ciz_cll(circle1, lineA, lineB, -1, 1, 1) = False Then

                            '4
                            lineA.StartPt = line1.EndPt
                            lineA.EndPt = line1.StartPt
                            lineB.StartPt = line2.EndPt
                            lineB.EndPt = line2.StartPt
                            solver.circle_ttt_ciz_cll(circle1, line2, line1, -1, 1, 1)
                        End If
                    End If
                End If
            End If
            lineA = Nothing
            lineB = Nothing
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            solver = Nothing

            PickNearestCircleThreeEnds()

        ElseIf circleCount = 1 And lineCount = 1 And pointCount = 1 Then


            Dim solver As New Circle
            ' As in the circle-circle-point case, only the first sign is flipped. The selection
            ' list is not cleared here.
            solver.circle_ttt_ciz_clp(circle1, line1, point1, 1, 1, 0)
            solver.circle_ttt_ciz_clp(circle1, line1, point1, -1, 1, 0)
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        ElseIf lineCount = 3 Then

            Dim solver As New Circle
            ' Only four of the eight sign combinations are tried for three lines.
            solver.circle_ttt_ciz_lll(line1, line2, line3, 1, 1, -1)
            solver.circle_ttt_ciz_lll(line1, line2, line3, 1, -1, 1)
            solver.circle_ttt_ciz_lll(line1, line2, line3, 1, -1, -1)
            solver.circle_ttt_ciz_lll(line1, line2, line3, -1, -1, -1)

            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        ElseIf circleCount = 1 And pointCount = 2 Then

            Dim solver As New Circle
            ' Only the sign for the circle varies. The two points get 0.
            solver.circle_ttt_ciz_cpp(circle1, point1, point2, 1, 0, 0)
            solver.circle_ttt_ciz_cpp(circle1, point1, point2, -1, 0, 0)

            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        ElseIf lineCount = 2 And pointCount = 1 Then

            Dim solver As New Circle
            ' A single solver call. Line-line-point, line-point-point and the three-point case
            ' below each use only the +1, +1, +1 combination.
            solver.circle_ttt_ciz_llp(line1, line2, point1, 1, 1, 1)

            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        ElseIf lineCount = 1 And pointCount = 2 Then

            Dim solver As New Circle
            solver.circle_ttt_ciz_lpp(line1, point1, point2, 1, 1, 1)

            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        ElseIf pointCount = 3 Then

            Dim solver As New Circle
            solver.circle_ttt_ciz_ppp(point1, point2, point3, 1, 1, 1)

            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False

            PickNearestCircleThreeEnds()

        End If

    End Sub

    ''' <summary>
    ''' Scores every circle in CircleCandidates against the first three pick positions and draws the
    ''' one with the smallest total distance. PickPoints must hold indices 1 to 3.
    ''' </summary>
    Public Sub PickNearestCircleThreeEnds()
        '##### en yakın daire
        Dim firstPick As Object = PickPoints(1)
        Dim secondPick As Object = PickPoints(2)
        Dim thirdPick As Object = PickPoints(3)

        ' Each missed intersection costs 10^9, so even a candidate with three misses (3 * 10^9)
        ' beats this starting value. Any non-empty candidate list therefore draws a circle.
        Dim bestTotal As Double = 10 ^ 12
        Dim bestCircle As Circle = Nothing

        For Each candidate As Circle In CircleCandidates
            Dim dist1 As Double = 10 ^ 9
            Dim dist2 As Double = 10 ^ 9
            Dim dist3 As Double = 10 ^ 9
            Dim hit1 As Vector, hit2 As Vector
            ' The line from the pick point through the candidate's center crosses the circle at
            ' two opposite points. The nearer of the two gives the pick's distance to the circle
            ' outline.
            If GeometryHelpers.intersection_line_circle(CType(firstPick, Vector), candidate.Center, candidate, hit1, hit2) Then
                If (CType(firstPick, Vector) - hit1).Lenght < (CType(firstPick, Vector) - hit2).Lenght Then dist1 = (CType(firstPick, Vector) - hit1).Lenght Else dist1 = (CType(firstPick, Vector) - hit2).Lenght
            End If
            If GeometryHelpers.intersection_line_circle(CType(secondPick, Vector), candidate.Center, candidate, hit1, hit2) Then
                If (CType(secondPick, Vector) - hit1).Lenght < (CType(secondPick, Vector) - hit2).Lenght Then dist2 = (CType(secondPick, Vector) - hit1).Lenght Else dist2 = (CType(secondPick, Vector) - hit2).Lenght
            End If
            If GeometryHelpers.intersection_line_circle(CType(thirdPick, Vector), candidate.Center, candidate, hit1, hit2) Then
                If (CType(thirdPick, Vector) - hit1).Lenght < (CType(thirdPick, Vector) - hit2).Lenght Then dist3 = (CType(thirdPick, Vector) - hit1).Lenght Else dist3 = (CType(thirdPick, Vector) - hit2).Lenght
            End If

            ' The strict comparison keeps the earliest candidate when totals tie.
            If dist1 + dist2 + dist3 < bestTotal Then
                bestTotal = dist1 + dist2 + dist3
                bestCircle = candidate
            End If
        Next
        If Not bestCircle Is Nothing Then
            ' Vertex 1 is the center and vertex 2 is a point one radius along +X.
            ' DrawCircleByCenterRadius reads the circle from these two vertices.
            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(2) {}
            RibbonSetup.MainForm.CadPolylinePoints(1).Location = bestCircle.Center
            RibbonSetup.MainForm.CadPolylinePoints(2).Location = bestCircle.Center + New Vector(bestCircle._radius, 0.0, 0.0)
            DrawingCommands.DrawCircleByCenterRadius()
        End If

        ' Resetting to a single-element array, setting DrawingMode to 0 and showing the idle text
        ' ends the command whether or not a circle was drawn.
        RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.EmptySetting = StringTable.GetIdleText()

    End Sub

    ''' <summary>
    ''' Same scoring as PickNearestCircleThreeEnds, but uses only PickPoints(1) and (2). Nothing in
    ''' ExecuteFillet calls it.
    ''' </summary>
    Public Sub PickNearestCircleTwoEnds()

        '##### en yakın daire
        Dim firstPick As Object = PickPoints(1)
        Dim secondPick As Object = PickPoints(2)

        ' As above, two misses total 2 * 10^9, below this starting value, so any candidate can
        ' win.
        Dim bestTotal As Double = 10 ^ 12
        Dim bestCircle As Circle = Nothing

        For Each candidate As Circle In CircleCandidates
            Dim dist1 As Double = 10 ^ 9
            Dim dist2 As Double = 10 ^ 9
            Dim hit1 As Vector, hit2 As Vector
            If GeometryHelpers.intersection_line_circle(CType(firstPick, Vector), candidate.Center, candidate, hit1, hit2) Then
                If (CType(firstPick, Vector) - hit1).Lenght < (CType(firstPick, Vector) - hit2).Lenght Then dist1 = (CType(firstPick, Vector) - hit1).Lenght Else dist1 = (CType(firstPick, Vector) - hit2).Lenght
            End If
            If GeometryHelpers.intersection_line_circle(CType(secondPick, Vector), candidate.Center, candidate, hit1, hit2) Then
                If (CType(secondPick, Vector) - hit1).Lenght < (CType(secondPick, Vector) - hit2).Lenght Then dist2 = (CType(secondPick, Vector) - hit1).Lenght Else dist2 = (CType(secondPick, Vector) - hit2).Lenght
            End If

            If dist1 + dist2 < bestTotal Then
                bestTotal = dist1 + dist2
                bestCircle = candidate
            End If
        Next
        If Not bestCircle Is Nothing Then
            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(2) {}
            RibbonSetup.MainForm.CadPolylinePoints(1).Location = bestCircle.Center
            RibbonSetup.MainForm.CadPolylinePoints(2).Location = bestCircle.Center + New Vector(bestCircle._radius, 0.0, 0.0)
            DrawingCommands.DrawCircleByCenterRadius()
        End If

        RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.EmptySetting = StringTable.GetIdleText()
    End Sub

End Module
End Namespace
