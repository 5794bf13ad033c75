' These routines find where a line crosses another drawing entity: an arc, a polyline, a spline,
' an ellipse or another line. Each accepted crossing is appended to the shared
' SelectionOps.ScratchCollection as an EntityPoint holding the point, the passed obje and, for all
' but the line case, a number. Candidates come from GeometryHelpers or, for the ellipse, from a
' quadratic solved here. They are kept only if they lie between the line's ends and, where it
' applies, within the arc's angle span or the polyline or spline segment. Every routine except the
' ellipse one skips points already listed for the same object ID, and every routine except the
' ellipse one reports exceptions with MsgBox instead of rethrowing.
Option Compare Text
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ObjLib
Imports System.Math
Namespace App
Partial Module EntityCommands

    ''' <summary>
    ''' Adds up to two crossings between line l and the circle of ar, each kept only if it falls
    ''' inside the arc's angle span and between the line's ends; obje is recorded as the owner and
    ''' no is stored unless it is -1.
    ''' </summary>
    Public Sub AddArcIntersections(ByVal l As Line, ByVal ar As ArcEntity, ByVal obje As Object, ByVal no As Integer)
        Try

            Dim point1 As Vector
            Dim point2 As Vector

            Dim angle1 As Double
            Dim angle2 As Double

            Dim baslangicaci As Double
            Dim bitisaci As Double

            Dim fark As Double
            Dim sonuc As Boolean
            Dim deger As Vector
            point1 = New Vector
            point2 = New Vector
            Dim trmpt As EntityPoint
            Dim trmpt2 As EntityPoint

            ' When the helper returns False, nothing is added and both candidate points are
            ' discarded.
            If (GeometryHelpers.intersection_line_circle(l.StartPt, l.EndPt, ar, point1, point2)) Then

                baslangicaci = ar._StartAngle
                bitisaci = ar._EndAngle

                Dim v1 As New Vector(1, 0, 0)


                deger = point1 - ar.Center
                ' The angle is measured from the +X axis to the center-to-point direction; the
                ' helper's result is multiplied by PI/180, so it is compared in radians against
                ' _StartAngle and _EndAngle.
                angle1 = GeometryHelpers.GetAngle(v1, deger.norm) * PI / 180
                sonuc = False

                ' A slack of 0.001 radians on each side keeps points that sit exactly on the arc's
                ' end angles.
                If angle1 >= baslangicaci - 0.001 And angle1 <= bitisaci + 0.001 Then
                    sonuc = True
                End If

                ' Handles arcs whose end angle has been pushed past 2π to cross zero. For example,
                ' with a start of 5.5 and an end of 7.0, a point at 0.5 rad fails the first test,
                ' but 7.0 − 2π ≈ 0.717, so 0.5 is accepted here.
                If bitisaci >= 2 * PI Then
                    If angle1 >= -0.001 And angle1 <= bitisaci - (2 * PI) + 0.001 Then

                        sonuc = True
                    End If
                End If

                If sonuc = True Then

                    ' Treating norm2 as a length, the point lies on the segment when its distances
                    ' to both ends add up to the segment length. The slack used here is 0.1,
                    ' looser than the 0.0001 the other routines use.
                    deger = l.StartPt - l.EndPt
                    fark = deger.norm2
                    deger = l.StartPt - point1
                    Dim fark1 As Double = deger.norm2
                    deger = l.EndPt - point1
                    Dim fark2 As Double = deger.norm2
                    If Math.Abs(fark - (fark1 + fark2)) < 0.1 Then
                        Dim trm As Boolean = False
                        ' A crossing counts as already listed when it has the same ID and
                        ' lies within 0.0001 of an existing point. This keeps each crossing once
                        ' per object.
                        For Each trmdeger In SelectionOps.ScratchCollection
                            If trmdeger.Obje.ID = obje.ID And (CType(trmdeger.Pt, Vector) - point1).norm2 < 0.0001 Then
                                trm = True
                                Exit For
                            End If
                        Next
                        If trm = False Then

                            trmpt = New EntityPoint
                            trmpt.Pt = point1
                            trmpt.Obje = obje

                            ' When no is -1, No keeps whatever default EntityPoint gives it.
                            If no <> -1 Then trmpt.No = no

                            SelectionOps.ScratchCollection.Add(trmpt)
                        End If
                    End If

                End If


                ' The flag must be reset, or a first point that passed would let the second point
                ' through without its own angle check.
                sonuc = False

                Dim v2 As New Vector(1, 0, 0)


                ' The second candidate goes through the same angle, segment and duplicate checks.
                ' If it coincides with point1 within 0.0001, the duplicate check drops it.
                deger = point2 - ar.Center
                angle2 = GeometryHelpers.GetAngle(v2, deger.norm) * PI / 180

                If angle2 >= baslangicaci - 0.001 And angle2 <= bitisaci + 0.001 Then
                    sonuc = True
                End If

                If bitisaci >= 2 * PI Then
                    If angle2 >= -0.001 And angle2 <= bitisaci - (2 * PI) + 0.001 Then

                        sonuc = True
                    End If
                End If

                If sonuc = True Then
                    deger = l.StartPt - l.EndPt
                    fark = deger.norm2
                    deger = l.StartPt - point2
                    Dim fark1 As Double = deger.norm2
                    deger = l.EndPt - point2
                    Dim fark2 As Double = deger.norm2
                    If Math.Abs(fark - (fark1 + fark2)) < 0.1 Then
                        Dim trm As Boolean = False
                        For Each trmdeger In SelectionOps.ScratchCollection
                            If trmdeger.Obje.ID = obje.ID And (CType(trmdeger.Pt, Vector) - point2).norm2 < 0.0001 Then
                                trm = True
                                Exit For
                            End If
                        Next
                        If trm = False Then

                            trmpt2 = New EntityPoint
                            trmpt2.Pt = point2
                            trmpt2.Obje = obje
                            If no <> -1 Then trmpt2.No = no
                            SelectionOps.ScratchCollection.Add(trmpt2)

                        End If
                    End If

                End If


            End If

            point1 = Nothing
            point2 = Nothing
        Catch Ex As Exception
            ' Any failure is shown to the user and swallowed, so points added before the failure
            ' stay in the collection.
            MsgBox(Ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Tests line l against each straight segment between consecutive polyline vertices, adding
    ''' crossings that lie on both segments.
    ''' </summary>
    Public Sub AddPolyLineIntersections(ByVal l As Line, ByVal ar As PolyLineObj, ByVal obje As Object, ByVal no As Integer)
        Try

            Dim dmy_Line As New Line

            Dim kesistiMI As Boolean
            Dim kesismeNoktalari As Vector

            kesismeNoktalari = New Vector

            Dim polidizi(0) As Vector

            ' Vertices are copied from index 1 onward, so the array holds Count − 1 points and
            ' yields Count − 2 segments. With a vertex count of 2 or less, the segment loop below
            ' does not run.
            ReDim polidizi(ar.vertexler.Count - 2)

            For i = 1 To ar.vertexler.Count - 1
                polidizi(i - 1) = New Vector(ar.vertexler(i).Location.X, ar.vertexler(i).Location.Y, ar.vertexler(i).Location.Z)
            Next
            Dim deger As Vector
            ' dmy_Line is reused for every segment and only its two ends are overwritten each
            ' pass.
            For i = 0 To polidizi.Count - 2

                dmy_Line.StartPt = polidizi(i)
                dmy_Line.EndPt = polidizi(i + 1)

                ' The crossing returned here is confirmed against both segments' extents by the
                ' distance test below, not by this call.
                If (GeometryHelpers.intersection_line_line_no_bbox(l.StartPt, l.EndPt, dmy_Line.StartPt, dmy_Line.EndPt, kesismeNoktalari, kesistiMI)) Then


                    deger = l.StartPt - l.EndPt
                    Dim fark As Double = deger.norm2
                    deger = l.StartPt - kesismeNoktalari
                    Dim fark1 As Double = deger.norm2
                    deger = kesismeNoktalari - l.EndPt
                    Dim fark2 As Double = deger.norm2

                    deger = dmy_Line.StartPt - dmy_Line.EndPt
                    Dim fark3 As Double = deger.norm2
                    deger = dmy_Line.StartPt - kesismeNoktalari
                    Dim fark4 As Double = deger.norm2
                    deger = kesismeNoktalari - dmy_Line.EndPt
                    Dim fark5 As Double = deger.norm2

                    ' The point must satisfy the end-distance sum within 0.0001 for both the
                    ' picked line and the current segment, so a crossing on either one's extension
                    ' is rejected.
                    If Math.Abs(fark1 + fark2 - fark) < 0.0001 And Math.Abs(fark4 + fark5 - fark3) < 0.0001 Then

                        Dim trm As Boolean = False
                        For Each trmdeger In SelectionOps.ScratchCollection
                            If trmdeger.Obje.ID = obje.ID And (CType(trmdeger.Pt, Vector) - kesismeNoktalari).norm2 < 0.0001 Then
                                trm = True
                                Exit For
                            End If
                        Next
                        If trm = False Then

                            Dim trmpt2 As New EntityPoint
                            trmpt2.Pt = kesismeNoktalari
                            trmpt2.Obje = obje
                            trmpt2.No = no
                            ' When no is -1, the segment index is stored instead. A crossing
                            ' exactly at a shared vertex is found by segments i and i + 1, but the
                            ' duplicate check keeps only the first, so it carries index i.
                            If no = -1 Then
                                trmpt2.No = i
                            End If
                            SelectionOps.ScratchCollection.Add(trmpt2)
                        End If
                    End If


                End If

            Next

            kesismeNoktalari = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Works the same way as the polyline routine, but the spline's vertexler entries are read
    ''' directly as coordinates. The result is straight segments between those stored points, not
    ''' the curve itself.
    ''' </summary>
    Public Sub AddSplineIntersections(ByVal l As Line, ByVal ar As Spline, ByVal obje As Object, ByVal no As Integer)
        Try

            Dim dmy_Line As New Line

            Dim kesistiMI As Boolean
            Dim kesismeNoktalari As Vector

            kesismeNoktalari = New Vector

            Dim polidizi(0) As Vector

            ReDim polidizi(ar.vertexler.Count - 2)

            ' As in the polyline case, the entry at index 0 is not copied.
            For i = 1 To ar.vertexler.Count - 1
                polidizi(i - 1) = New Vector(ar.vertexler(i).X, ar.vertexler(i).Y, ar.vertexler(i).Z)
            Next

            For i = 0 To polidizi.Count - 2

                dmy_Line.StartPt = polidizi(i)
                dmy_Line.EndPt = polidizi(i + 1)

                If (GeometryHelpers.intersection_line_line_no_bbox(l.StartPt, l.EndPt, dmy_Line.StartPt, dmy_Line.EndPt, kesismeNoktalari, kesistiMI)) Then

                    Dim deger As Vector
                    deger = l.StartPt - l.EndPt
                    Dim fark As Double = deger.norm2
                    deger = l.StartPt - kesismeNoktalari
                    Dim fark1 As Double = deger.norm2
                    deger = kesismeNoktalari - l.EndPt
                    Dim fark2 As Double = deger.norm2

                    deger = dmy_Line.StartPt - dmy_Line.EndPt
                    Dim fark3 As Double = deger.norm2
                    deger = dmy_Line.StartPt - kesismeNoktalari
                    Dim fark4 As Double = deger.norm2
                    deger = kesismeNoktalari - dmy_Line.EndPt
                    Dim fark5 As Double = deger.norm2

                    If Math.Abs(fark1 + fark2 - fark) < 0.0001 And Math.Abs(fark4 + fark5 - fark3) < 0.0001 Then

                        Dim trm As Boolean = False
                        For Each trmdeger In SelectionOps.ScratchCollection
                            If trmdeger.Obje.ID = obje.ID And (CType(trmdeger.Pt, Vector) - kesismeNoktalari).norm2 < 0.0001 Then
                                trm = True
                                Exit For
                            End If
                        Next
                        If trm = False Then

                            Dim trmpt2 As New EntityPoint
                            trmpt2.Pt = kesismeNoktalari
                            trmpt2.Obje = obje
                            trmpt2.No = no
                            If no = -1 Then
                                trmpt2.No = i
                            End If
                            SelectionOps.ScratchCollection.Add(trmpt2)
                        End If
                    End If


                End If

            Next

            kesismeNoktalari = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Solves for the crossings of line l with the rotated ellipse and adds those lying between the
    ''' line's ends. There is no Try here, so exceptions reach the caller, and no duplicate check is
    ''' made.
    ''' </summary>
    Public Sub AddEllipseIntersections(ByVal l As Line, ByVal arc As Ellipse, ByVal obje As Object, ByVal no As Integer)


        Dim center As Vector = arc.m_center

        Dim deger As Vector

        deger = l.StartPt - arc.m_center
        Dim vS1 As Vector = deger

        deger = l.EndPt - arc.m_center
        Dim vS2 As Vector = deger

        ' The line and the ellipse center are shifted so the ellipse sits at the origin. These
        ' passed-in objects are changed in place until they are shifted back below.
        l.StartPt -= center
        l.EndPt -= center

        arc.m_center -= center

        Dim vE As New Vector(1, 0, 0)
        deger = arc.m_MajorAxisPt - arc.m_center
        ' The major axis direction is measured from +X and converted to radians.
        Dim angle As Double = GeometryHelpers.GetAngle(vE, deger.norm) * PI / 180

        deger = arc.m_MajorAxisPt - arc.m_center
        ' r1 is half of that norm2 and r2 is Ratio times the full norm2. For example, a norm2 of
        ' 10 and a Ratio of 0.4 give r1 = 5 and r2 = 4.
        Dim r1 As Double = deger.norm2 / 2

        Dim r2 As Double = r1 * arc.Ratio * 2

        Dim a As Double, b As Double, c As Double
        Dim m As Double, n As Double
        ' All three branches substitute the line into r2²·u² + r1²·v² = r1²·r2², where u = x·cos +
        ' y·sin and v = −x·sin + y·cos. For a vertical line, x is fixed at x0, and the quadratic's
        ' roots are y values relative to the center.
        If vS2.X - vS1.X = 0 Then
            Dim x0 As Double = l.StartPt.X

            a = r2 ^ 2 * Sin(angle) ^ 2 + r1 ^ 2 * Cos(angle) ^ 2
            b = 2 * x0 * Cos(angle) * Sin(angle) * (r2 ^ 2 - r1 ^ 2)
            c = x0 ^ 2 * (r2 ^ 2 * Cos(angle) ^ 2 + r1 ^ 2 * Sin(angle) ^ 2) - (r1 ^ 2 * r2 ^ 2)
        ElseIf vS2.Y - vS1.Y = 0 Then
            Dim y0 As Double = l.StartPt.Y

            a = r2 ^ 2 * Cos(angle) ^ 2 + r1 ^ 2 * Sin(angle) ^ 2
            b = 2 * y0 * Cos(angle) * Sin(angle) * (r2 ^ 2 - r1 ^ 2)
            c = y0 ^ 2 * (r2 ^ 2 * Sin(angle) ^ 2 + r1 ^ 2 * Cos(angle) ^ 2) - (r1 ^ 2 * r2 ^ 2)
        Else
            ' Otherwise the line is written as y = m·x + n using the center-relative ends, and the
            ' roots are x values relative to the center.
            m = (vS2.Y - vS1.Y) / (vS2.X - vS1.X)
            n = vS1.Y - m * vS1.X

            a = r2 ^ 2 * (Cos(angle) ^ 2 + 2 * m * Cos(angle) * Sin(angle) + m ^ 2 * Sin(angle) ^ 2) + r1 ^ 2 * (m ^ 2 * Cos(angle) ^ 2 - 2 * m * Cos(angle) * Sin(angle) + Sin(angle) ^ 2)
            b = 2 * r2 ^ 2 * n * (Cos(angle) * Sin(angle) + m * Sin(angle) ^ 2) + 2 * r1 ^ 2 * n * (m * Cos(angle) ^ 2 - Cos(angle) * Sin(angle))
            c = n ^ 2 * (r2 ^ 2 * Sin(angle) ^ 2 + r1 ^ 2 * Cos(angle) ^ 2) - (r1 ^ 2 * r2 ^ 2)
        End If

        ' The shift is undone before the points are placed and tested, so the later tests use the
        ' original coordinates.
        l.StartPt += center
        l.EndPt += center
        arc.m_center += center

        Dim delta As Double = b ^ 2 - 4 * a * c
        ' Only a positive discriminant yields points. A line that just touches the ellipse (delta
        ' = 0) or misses it adds nothing.
        If delta > 0 Then
            Dim x1 As Double = (-b + Sqrt(delta)) / (2 * a)
            Dim x2 As Double = (-b - Sqrt(delta)) / (2 * a)
            Dim y1 As Double
            Dim y2 As Double
            Dim intpt1 As Vector
            Dim intpt2 As Vector
            ' In the two axis-parallel branches m and n stay 0, so these y values are overwritten
            ' below.
            y1 = m * x1 + n
            y2 = m * x2 + n
            ' Here the roots are y values, so they are shifted by center.Y, and x is the restored
            ' line's X.
            If vS2.X - vS1.X = 0 Then
                y1 = x1 + center.Y
                y2 = x2 + center.Y
                x1 = l.StartPt.X
                x2 = l.StartPt.X
                intpt1 = New Vector(x1, y1, 0)
                intpt2 = New Vector(x2, y2, 0)
            ElseIf vS2.Y - vS1.Y = 0 Then

                x1 = x1 + center.X
                x2 = x2 + center.X
                y1 = l.StartPt.Y
                y2 = l.StartPt.Y
                intpt1 = New Vector(x1, y1, 0)
                intpt2 = New Vector(x2, y2, 0)
            Else
                intpt1 = New Vector(x1, y1, 0) + center
                intpt2 = New Vector(x2, y2, 0) + center
            End If

            deger = l.StartPt - l.EndPt
            Dim fark As Double = deger.norm2
            deger = l.StartPt - intpt1
            Dim fark1 As Double = deger.norm2
            deger = intpt1 - l.EndPt
            Dim fark2 As Double = deger.norm2
            ' A point is added when its end-distance sum matches the line length within 0.0001. No
            ' is set to no as given, even when no is -1.
            If (Math.Abs(fark1 + fark2 - fark) < 0.0001) Then
                Dim trmpt As New EntityPoint
                trmpt.Pt = intpt1
                trmpt.Obje = obje
                trmpt.No = no
                SelectionOps.ScratchCollection.Add(trmpt)

            End If

            deger = l.StartPt - l.EndPt
            fark = deger.norm2
            deger = l.StartPt - intpt2
            fark1 = deger.norm2
            deger = intpt2 - l.EndPt
            fark2 = deger.norm2
            If (Math.Abs(fark1 + fark2 - fark) < 0.0001) Then
                Dim trmpt As New EntityPoint
                trmpt.Pt = intpt2
                trmpt.Obje = obje
                trmpt.No = no
                SelectionOps.ScratchCollection.Add(trmpt)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Adds the crossing of line l with line l1, tagged with obje and with No left unset.
    ''' </summary>
    Public Sub AddLineIntersections(ByVal l As Line, ByVal l1 As Line, ByVal obje As Object)
        Try

            Dim kesisimNoktasi As Vector
            Dim kesistiMI As Boolean

            kesisimNoktasi = New Vector


            If (GeometryHelpers.intersection_line_line_no_bbox(l.StartPt, l.EndPt, l1.StartPt, l1.EndPt, kesisimNoktasi, kesistiMI)) Then

                ' The crossing from the previous call is kept only if
                ' GeometryHelpers.IntersectionBoundControl also accepts it for both segments.
                If (GeometryHelpers.IntersectionBoundControl(l.StartPt, l.EndPt, l1.StartPt, l1.EndPt, kesisimNoktasi) = True) Then

                    Dim uyar As Boolean = False

                    For Each trmdeger In SelectionOps.ScratchCollection

                        If trmdeger.Obje.ID = obje.ID And (CType(trmdeger.Pt, Vector) - kesisimNoktasi).norm2 < 0.0001 Then
                            uyar = True
                            Exit For
                        End If

                    Next


                    ' Crossings within 0.001 in X and in Y of either end of l are not added. For
                    ' example, with l starting at (0,0), a crossing at (0.0005, 0.0002) is
                    ' skipped.
                    If Math.Abs(l.StartPt.X - kesisimNoktasi.X) < 0.001 And Math.Abs(l.StartPt.Y - kesisimNoktasi.Y) < 0.001 Then
                        uyar = True

                    End If
                    If Math.Abs(l.EndPt.X - kesisimNoktasi.X) < 0.001 And Math.Abs(l.EndPt.Y - kesisimNoktasi.Y) < 0.001 Then
                        uyar = True

                    End If
                    If uyar = False Then

                        Dim trmpt As New EntityPoint
                        trmpt.Pt = kesisimNoktasi
                        trmpt.Obje = obje
                        SelectionOps.ScratchCollection.Add(trmpt)
                    End If

                End If

            End If

            kesisimNoktasi = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Module
End Namespace
