' Builds circles tangent to the selected geometry. It scans Arcs for up to two circles, counting
' arcs as full circles, and for up to two lines, then picks a case from those counts and from
' RibbonSetup.EmptySetting. For one line and one circle it works out each candidate center itself
' and draws it through MainForm.CircleKomut. Two concentric circles get four circles that fill the
' ring between them, and two circles or two parallel lines are passed to Circle.circle_ttr. Each
' case that draws pushes the mouse point onto PickPoints and then calls a PickNearestCircle
' routine, while rejected cases set EmptySetting and run BJ through CadCommandHelper.
Option Compare Text

Imports OpenTK
Imports OpenTK.Graphics.OpenGL
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Collections.ObjectModel

Namespace App
Partial Module EntityCommands

    ''' <summary>
    ''' Takes no arguments: input comes from Arcs, RibbonSetup and the main form, and results appear
    ''' only through CircleKomut, circle_ttr and the shared pick state.
    ''' </summary>
    Public Sub RunTangentCommand()
        Dim krgCount = 0
        Dim len1 As Double
        Dim len2 As Double
        Dim lineCount = 0
        Dim circle1 As ObjLib.Circle = Nothing
        Dim circle2 As ObjLib.Circle = Nothing
        Dim Line1 As ObjLib.Line = Nothing
        Dim Line2 As ObjLib.Line = Nothing
        ' Circles and arcs share one counter, so the first two of either kind in Arcs order become
        ' circle1 and circle2, and later ones are not kept. Lines are counted the same way on
        ' their own counter.
        For Each Entity As ObjLib.Entity In Arcs
            If Entity.Type = ObjLib.EntityType.CIRCLE Then
                krgCount += 1
                Select Case krgCount
                    Case 1
                        circle1 = DirectCast(Entity, ObjLib.Circle)
                    Case 2
                        circle2 = DirectCast(Entity, ObjLib.Circle)
                    Case 3
                        Dim circle3 = DirectCast(Entity, ObjLib.Circle)
                    Case Else
                End Select
            End If
            If Entity.Type = ObjLib.EntityType.ARC Then
                Dim arc = DirectCast(Entity, ObjLib.Arc)
                ' The arc is replaced by a new circle with the same center and radius, so tangency
                ' is solved against the whole circle and not just the arc's span.
                Dim circle = New ObjLib.Circle
                circle.Center = arc.Center
                circle._radius = arc._Radius
                krgCount += 1
                Select Case krgCount
                    Case 3
                    Case 1
                        circle1 = circle
                    Case 2
                        circle2 = circle
                    Case Else
                End Select
            End If

            If Entity.Type = ObjLib.EntityType.LINE Then
                lineCount += 1
                Select Case lineCount
                    Case 1
                        Line1 = DirectCast(Entity, ObjLib.Line)
                    Case 2
                        Line2 = DirectCast(Entity, ObjLib.Line)
                    Case 3
                        Dim Line3 = DirectCast(Entity, ObjLib.Line)
                    Case Else
                End Select
            End If
        Next
        ' Under Option Compare Text these EmptySetting comparisons ignore case. A line plus a
        ' circle in any mode other than CachedString588 is rejected here: the mode becomes
        ' CachedString596 and BJ is run before leaving.
        If lineCount = 1 And krgCount = 1 And RibbonSetup.EmptySetting <> App.Resources.StringTable.CachedString588() Then
            RibbonSetup.EmptySetting = App.Resources.StringTable.CachedString596()
            CadCommandHelper.HandleCommand(App.Resources.StringTable.BJ())
            Exit Sub
        End If
        ' VB's And does not short-circuit, so Count() is evaluated even when the entity counts
        ' differ. Count > 2 ensures that index 2 below exists.
        If lineCount = 1 And krgCount = 1 And RibbonSetup.MainForm.CadPolylinePoints.Count() > 2 Then
            Dim StartPX = Line1.StartPt.X     '1 olan line
            Dim StartPY = Line1.StartPt.Y
            Dim EndPX = Line1.EndPt.X
            Dim EndPY = Line1.EndPt.Y
            Dim CenterX = circle1.Center.X
            Dim CenterY = circle1.Center.Y
            ' Result is t = (dy·(cx−sx) − dx·(cy−sy)) / (dx²+dy²), and (X4, Y4) is the foot of the
            ' perpendicular from the circle center to the infinite line. Example: line
            ' (0,0)-(10,0) and center (3,4) give t = −40/100 = −0.4, so X4 = 3 and Y4 = 4 − 4 = 0.
            Dim Result = ((Line1.EndPt.Y - Line1.StartPt.Y) * (circle1.Center.X - Line1.StartPt.X) - (Line1.EndPt.X - Line1.StartPt.X) * (circle1.Center.Y - Line1.StartPt.Y)) / (Math.Pow((Line1.EndPt.Y - Line1.StartPt.Y), 2) + Math.Pow((Line1.EndPt.X - Line1.StartPt.X), 2))
            Dim X4 = circle1.Center.X - Result * (Line1.EndPt.Y - Line1.StartPt.Y)
            Dim Y4 = circle1.Center.Y + Result * (Line1.EndPt.X - Line1.StartPt.X)
            Dim P1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            ' The new circle's radius is the distance between the second and third points in
            ' CadPolylinePoints.
            Dim r = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - P1).Lenght
            Dim cverVs = New ObjLib.Vector(X4, Y4, 0)
            ' A zero distance means the center lies on the line, so no center-to-foot direction
            ' exists. The line's own unit direction and its cross product with Z are used instead.
            If (cverVs - circle1.Center).Lenght = 0 Then
                Dim norm = (Line1.EndPt - Line1.StartPt).norm
                Dim cross = norm.crossProduct(norm, New ObjLib.Vector(0, 0, 1))
                ' b = 1 seeks circles that touch the given circle from outside, with center
                ' distance r + R, and b = −1 from inside, with distance |r − R|.
                For a As Integer = 1 To 2
                    Dim b As Integer
                    If a = 1 Then
                        b = 1
                    Else
                        b = -1
                    End If
                    For i = 1 To 4
                        Dim m As Integer
                        Dim n As Integer
                        Select Case i
                            Case 1
                                m = 1
                                n = 1
                            Case 2
                                m = -1
                                n = 1
                            Case 3
                                m = 1
                                n = -1
                            Case 4
                                m = -1
                                n = -1
                        End Select
                        ' Each candidate lies r from the line along cross and h along it, so its
                        ' distance from the center is sqrt(h² + r²) = |r + bR|. Example R=2, r=1:
                        ' b=1 gives h ≈ 2.83 and b=−1 gives h = 0. A negative radicand yields NaN,
                        ' and that combination is skipped.
                        Dim h = Sqrt(Pow(r + b * circle1._radius, 2) - Pow(r, 2))
                        If Double.IsNaN(h) Then Continue For
                        ' m picks the direction along the line and n picks the side of the line.
                        Dim pt = circle1.Center + m * h * norm + n * r * cross
                        RibbonSetup.MainForm.CircleKomut(pt, r)
                    Next
                Next
            Else
                ' norm1 points from the center toward the line, and offset1 is the center's
                ' distance from the line.
                Dim norm1 = (cverVs - circle1.Center).norm
                Dim offset1 = (New ObjLib.Vector(X4, Y4, 0) - circle1.Center).Lenght
                Dim m As Integer
                Dim n As Integer
                For i = 1 To 4
                    Select Case i
                        Case 1
                            m = 1
                            n = 1
                        Case 2
                            m = -1
                            n = 1
                        Case 3
                            m = 1
                            n = -1
                        Case 4
                            m = -1
                            n = -1
                    End Select


                    ' m chooses outer (+R) or inner (−R) tangency and n the side of the line. The
                    ' candidate lies offset1 − n·r along norm1, which is exactly r from the line.
                    ' Example R=2, offset1=5, r=2: m=1, n=1 gives h = sqrt(16−9) ≈ 2.65, and the
                    ' other three pairs go negative and are skipped.
                    Dim h = Sqrt(Pow(r + m * circle1._radius, 2) - Pow(offset1 - n * r, 2))
                    If Double.IsNaN(h) Then Continue For
                    Dim cross1 = norm1.crossProduct(norm1, New ObjLib.Vector(0, 0, 1)) * -1
                    Dim v = circle1.Center + (offset1 - n * r) * norm1 + cross1 * h
                    RibbonSetup.MainForm.CircleKomut(v, r)
                    ' Each surviving pair yields two mirrored centers, ±h across the
                    ' center-to-foot axis, so up to eight circles are drawn.
                    v = circle1.Center + (offset1 - n * r) * norm1 - cross1 * h
                    RibbonSetup.MainForm.CircleKomut(v, r)
                Next
            End If
            ' The mouse point is queued before PickNearestCircleThreeEnds runs. Afterwards the
            ' selection, selection rectangle, drawing mode and EmptySetting are reset.
            PickPoints.Add(RibbonSetup.MainForm.newMousePt)
            PickNearestCircleThreeEnds()
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.DrawingMode = cizgiModu.hicbiri
            RibbonSetup.EmptySetting = App.Resources.StringTable.BJ()
        ElseIf krgCount = 2 And RibbonSetup.EmptySetting = App.Resources.StringTable.Br() Then
            ' In the Br mode, two circles are accepted only when concentric. Otherwise the mode
            ' becomes CachedString596 and BJ is run.
            If (circle1.Center - circle2.Center).Lenght = 0 Then
                ' Arcs is emptied and refilled with only the smaller circle, which is circle1 when
                ' the radii are equal.
                Arcs.Clear()
                Dim kck = 0.0
                If circle1._radius > circle2._radius Then
                    Arcs.Add(circle2)
                    kck = circle2._radius
                Else
                    Arcs.Add(circle1)
                    kck = circle1._radius
                End If
                ' The radius is half the gap, and each center lies kck + radius from the shared
                ' center on ±Y and ±X. Example radii 2 and 6: radius 2 and centers 4 away,
                ' touching the inner circle at 2 and the outer at 6.
                Dim radius = Math.Abs(circle2._radius - circle1._radius) / 2
                Dim merkez = circle1.Center + New ObjLib.Vector(0, (kck + radius), 0)
                RibbonSetup.MainForm.CircleKomut(merkez, radius)
                merkez = circle1.Center + New ObjLib.Vector(0, -(kck + radius), 0)
                RibbonSetup.MainForm.CircleKomut(merkez, radius)
                merkez = circle1.Center + New ObjLib.Vector((kck + radius), 0, 0)
                RibbonSetup.MainForm.CircleKomut(merkez, radius)
                merkez = circle1.Center + New ObjLib.Vector(-(kck + radius), 0, 0)
                RibbonSetup.MainForm.CircleKomut(merkez, radius)
                PickPoints.Add(RibbonSetup.MainForm.newMousePt)
                PickNearestCircleTwoEnds()
            Else
                RibbonSetup.EmptySetting = App.Resources.StringTable.CachedString596()
                CadCommandHelper.HandleCommand(App.Resources.StringTable.BJ())
            End If
        ElseIf krgCount = 2 And RibbonSetup.EmptySetting = App.Resources.StringTable.CachedString588() And RibbonSetup.MainForm.CadPolylinePoints.Count() > 2 Then
            Dim P1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            Dim r = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - P1).Lenght
            Dim cvsTeget = New ObjLib.Circle
            ' This case draws nothing itself and leaves the construction to circle_ttr with both
            ' circles and r.
            cvsTeget.circle_ttr(circle1, circle2, r)
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.DrawingMode = cizgiModu.hicbiri
            RibbonSetup.EmptySetting = App.Resources.StringTable.BJ()
            PickPoints.Add(RibbonSetup.MainForm.newMousePt)
            PickNearestCircleTwoEnds()
        ElseIf lineCount = 2 And RibbonSetup.EmptySetting = App.Resources.StringTable.Br() Then
            ' A vertical line gets an infinite slope. len2 starts at 0, so adding infinity also
            ' leaves it infinite.
            If Line1.EndPt.X <> Line1.StartPt.X Then
                len1 = (Line1.EndPt.Y - Line1.StartPt.Y) / (Line1.EndPt.X - Line1.StartPt.X)
            Else
                len1 = Double.PositiveInfinity
            End If
            If Line2.EndPt.X <> Line2.StartPt.X Then
                len2 = (Line2.EndPt.Y - Line2.StartPt.Y) / (Line2.EndPt.X - Line2.StartPt.X)
            Else
                len2 += Double.PositiveInfinity
            End If
            ' Only equal slopes continue, and they are compared exactly, so lines that are not
            ' exactly parallel set CachedString596, run BJ and leave.
            If len1 <> len2 Then
                RibbonSetup.EmptySetting = App.Resources.StringTable.CachedString596()
                CadCommandHelper.HandleCommand(App.Resources.StringTable.BJ())
                Exit Sub
            End If
            Dim cvsTeget = New ObjLib.Circle
            ' Parallel lines are passed to circle_ttr with 0 as the radius argument.
            cvsTeget.circle_ttr(Line1, Line2, 0)
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.DrawingMode = cizgiModu.hicbiri
            RibbonSetup.EmptySetting = App.Resources.StringTable.BJ()
            PickPoints.Add(RibbonSetup.MainForm.newMousePt)
            PickNearestCircleTwoEnds()
        ElseIf lineCount = 2 And RibbonSetup.EmptySetting = App.Resources.StringTable.CachedString588() And RibbonSetup.MainForm.CadPolylinePoints.Count() > 2 Then
            Dim cvsTeget = New ObjLib.Circle
            Dim P1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            Dim r = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - P1).Lenght
            ' In the CachedString588 mode two lines use the picked radius, and no parallel test is
            ' made here.
            cvsTeget.circle_ttr(Line1, Line2, r)
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.DrawingMode = cizgiModu.hicbiri
            RibbonSetup.EmptySetting = App.Resources.StringTable.BJ()
            PickPoints.Add(RibbonSetup.MainForm.newMousePt)
            PickNearestCircleTwoEnds()
        End If
    End Sub

End Module
End Namespace
