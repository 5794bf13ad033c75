' Recomputes the position of every selected grip from the current geometry of the entity that owns
' it. Each entry in the main form's SecimGrips list holds an IntPtr to a GCHandle for its entity,
' a grip number and, for polylines, a Type flag and a second index. The entity is recovered from
' that handle and read late-bound. Its Layer value picks the geometry branch, and the grip number
' picks the point within that branch. The updated record is then stored back at the same index,
' and the entity is redrawn as selected. The handles must still be allocated and point at live
' entities when this runs.
Option Compare Text
Imports ObjLib
Imports System.Runtime.InteropServices
Imports App.Resources

Namespace App
Partial Module GripMover



    ''' <summary>
    ''' Runs once over the whole grip list. An entity with several selected grips is visited, and
    ''' redrawn, once per grip.
    ''' </summary>
    Public Sub UpdateGripPoints()
        For i = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
            Dim uyg As ObjLib.SecimInfo = RibbonSetup.MainForm.SecimGrips(i)
            Dim h As GCHandle
            Dim varObje As Object
            Dim grip As Integer
            ' FromIntPtr rebuilds the handle from the stored pointer, and Target returns the
            ' entity object. Members such as Layer and GetFirstPoint are then resolved at run
            ' time, because varObje is typed Object.
            h = GCHandle.FromIntPtr(uyg.ObjeNo)
            varObje = h.Target
            grip = uyg.GripNo
            ' Entries whose entity has a Layer of 0 or less are skipped entirely: their Pt is not
            ' recomputed, nothing is written back and nothing is redrawn.
            If varObje.Layer > 0 Then
                ' The Layer value is used as the entity type code. It is compared below both with
                ' EntityType members and with plain numbers.
                Dim t = varObje.Layer
                If t = 1 Then
                    If grip = 1 Then
                        uyg.Pt = varObje.GetFirstPoint()
                    ElseIf grip = 2 Then
                        uyg.Pt = varObje.GetLastPoint()
                    ElseIf grip = 3 Then        'orta
                        ' This is the average of the two end points. For example, a first point of
                        ' (0,0,0) and a last point of (4,2,0) give a grip at (2,1,0).
                        uyg.Pt.X = (varObje.GetFirstPoint.X + varObje.GetLastPoint.X) / 2
                        uyg.Pt.Y = (varObje.GetFirstPoint.Y + varObje.GetLastPoint.Y) / 2
                        uyg.Pt.Z = (varObje.GetFirstPoint.Z + varObje.GetLastPoint.Z) / 2
                    End If
                ElseIf t = EntityType.RayLine OrElse t = EntityType.ConstLine Then
                    If grip = 0 Then
                        uyg.Pt = varObje.GetFirstPoint()
                    ElseIf grip = 1 Then
                        uyg.Pt = varObje.GetLastPoint()
                    End If
                ElseIf t = EntityType.PolyLine OrElse t = EntityType.EnhHat OrElse t = CType(760, EntityType) Then
                    Dim plyA As PolyLineObj = CType(varObje, ObjLib.PolyLineObj)
                    ' When Type is 0, the grip is a vertex, and grip n reads Points(n-1), so grip
                    ' 1 is the first vertex. Any other Type asks the polyline for the bulge
                    ' midpoint identified by GripNo and Gripno2.
                    If uyg.Type = 0 Then
                        uyg.Pt = plyA.Points(uyg.GripNo - 1).Location
                    Else
                        uyg.Pt = plyA.getBulgeMidPoint(uyg.GripNo, uyg.Gripno2)
                    End If
                ElseIf t = EntityType.ellipse Then
                    Dim E As Ellipse = CType(varObje, Ellipse)
                    Dim dirVec As Vector = E.m_MajorAxisPt.norm
                    Dim ortVec As Vector = dirVec.crossProduct(New Vector(0, 0, 1), dirVec)
                    ' a is half of the norm2 of the major-axis vector, and b is a × Ratio × 2. For
                    ' example, a norm2 of 10 with a Ratio of 0.5 gives a = 5 and b = 5.
                    Dim a As Double = E.m_MajorAxisPt.norm2 / 2
                    Dim b As Double = a * E.Ratio * 2
                    ' Grips 1 and 2 lie at ±a along dirVec from the centre, grips 3 and 4 lie at
                    ' ±b along ortVec, and grip 0 is the centre itself.
                    Dim gripPts(3) As Vector
                    gripPts(0) = E.m_center + a * dirVec
                    gripPts(1) = E.m_center - a * dirVec
                    gripPts(2) = E.m_center + b * ortVec
                    gripPts(3) = E.m_center - b * ortVec
                    Select Case uyg.GripNo
                        Case 0 : uyg.Pt = E.m_center
                        Case 1 : uyg.Pt = gripPts(0)
                        Case 2 : uyg.Pt = gripPts(1)
                        Case 3 : uyg.Pt = gripPts(2)
                        Case 4 : uyg.Pt = gripPts(3)
                    End Select
                ElseIf t = 13 Then
                    Dim polyLine As MultiLine = varObje
                    ' Grip n (with n ≠ 0) is vertex n-1. Grip 0 is the plain average of all
                    ' vertices. For example, (0,0), (2,0), (2,2) and (0,2) average to (1,1).
                    If uyg.GripNo <> 0 Then
                        uyg.Pt = polyLine.Points(uyg.GripNo - 1).Location
                    Else
                        Dim centerP As New Vector(0, 0, 0)
                        For j = 0 To polyLine.Points.Count - 1
                            centerP += polyLine.Points(j).Location
                        Next
                        uyg.Pt.X = centerP.X / polyLine.Points.Count
                        uyg.Pt.Y = centerP.Y / polyLine.Points.Count
                        uyg.Pt.Z = centerP.Z / polyLine.Points.Count
                    End If
                ElseIf t = 14 Then
                    ' The Spline branch uses the same grip numbering and the same averaging as the
                    ' MultiLine branch above.
                    Dim polyLine As Spline = varObje
                    If uyg.GripNo <> 0 Then
                        uyg.Pt = polyLine.Points(uyg.GripNo - 1).Location
                    Else
                        Dim centerP As New Vector(0, 0, 0)
                        For j = 0 To polyLine.Points.Count - 1
                            centerP += polyLine.Points(j).Location
                        Next
                        uyg.Pt.X = centerP.X / polyLine.Points.Count
                        uyg.Pt.Y = centerP.Y / polyLine.Points.Count
                        uyg.Pt.Z = centerP.Z / polyLine.Points.Count
                    End If
                ElseIf t = 4 Then
                    ' Grip 0 is the point returned by DikdortgenOBJBelirecAlan. Grips 1 to 4 are
                    ' offset from it by DikdortgenOBJEnAlan: +X, -X, +Y and -Y in that order. For
                    ' example, a base of (10,5) with an offset of 3 gives (13,5), (7,5), (10,8)
                    ' and (10,2). These four grips leave Pt.Z unchanged.
                    If grip = 0 Then
                        uyg.Pt = varObje.DikdortgenOBJBelirecAlan()
                    ElseIf grip = 1 Then
                        uyg.Pt.X = varObje.DikdortgenOBJBelirecAlan().X + varObje.DikdortgenOBJEnAlan()
                        uyg.Pt.Y = varObje.DikdortgenOBJBelirecAlan().y
                    ElseIf grip = 2 Then
                        uyg.Pt.X = varObje.DikdortgenOBJBelirecAlan().X - varObje.DikdortgenOBJEnAlan()
                        uyg.Pt.Y = varObje.DikdortgenOBJBelirecAlan().y
                    ElseIf grip = 3 Then
                        uyg.Pt.Y = varObje.DikdortgenOBJBelirecAlan().y + varObje.DikdortgenOBJEnAlan()
                        uyg.Pt.X = varObje.DikdortgenOBJBelirecAlan().X
                    ElseIf grip = 4 Then
                        uyg.Pt.Y = varObje.DikdortgenOBJBelirecAlan().y - varObje.DikdortgenOBJEnAlan()
                        uyg.Pt.X = varObje.DikdortgenOBJBelirecAlan().X
                    End If

                ElseIf t = 44 Then
                    Dim arcObje As New ArcEntity
                    arcObje = varObje
                    Dim ucNokta As New Vector(0, 0, 0)
                    Dim ucNoktaOrta As New Vector(0, 0, 0)
                    Dim ucNokta2 As New Vector(0, 0, 0)
                    ' Angles are in radians because they go straight into Math.Cos and Math.Sin.
                    ' Only X and Y are computed, so Z stays 0 from the New Vector.
                    ucNokta.X = arcObje.Center.X + arcObje._Radius * Math.Cos(arcObje._StartAngle)
                    ucNokta.Y = arcObje.Center.Y + arcObje._Radius * Math.Sin(arcObje._StartAngle)
                    ' If the start angle is below the end angle, the middle grip sits at their
                    ' average.
                    If arcObje._StartAngle < arcObje._EndAngle Then
                        ucNoktaOrta.X = arcObje.Center.X + arcObje._Radius * Math.Cos((arcObje._StartAngle + arcObje._EndAngle) / 2)
                        ucNoktaOrta.Y = arcObje.Center.Y + arcObje._Radius * Math.Sin((arcObje._StartAngle + arcObje._EndAngle) / 2)
                    Else
                        ' Otherwise the arc crosses angle 0, and these two steps reduce to (start
                        ' + end + 2π) / 2. For example, a start of 3π/2 and an end of π/2 give 2π,
                        ' which is the point at angle 0, halfway round the arc.
                        Dim normAngle = (2 * Math.PI - arcObje._StartAngle) / 2
                        normAngle = arcObje._StartAngle + normAngle + arcObje._EndAngle / 2
                        ucNoktaOrta.X = arcObje.Center.X + arcObje._Radius * Math.Cos(normAngle)
                        ucNoktaOrta.Y = arcObje.Center.Y + arcObje._Radius * Math.Sin(normAngle)
                    End If
                    ucNokta2.X = arcObje.Center.X + arcObje._Radius * Math.Cos(arcObje._EndAngle)
                    ucNokta2.Y = arcObje.Center.Y + arcObje._Radius * Math.Sin(arcObje._EndAngle)
                    Select Case grip
                        Case 0 : uyg.Pt = arcObje.Center
                        Case 1 : uyg.Pt = ucNokta
                        Case 2 : uyg.Pt = ucNoktaOrta
                        Case 3 : uyg.Pt = ucNokta2
                    End Select
                    arcObje = Nothing
                ElseIf t = EntityType.point Then
                    Dim pointObje As PointEnt = varObje
                    uyg.Pt = New Vector(pointObje.X, pointObje.Y, pointObje.Z)
                ElseIf t = EntityType.Hatch Then
                    Dim hathcObje As Hatch = CType(varObje, ObjLib.Hatch)
                    uyg.Pt = hathcObje.Origin
                ElseIf t = EntityType.text Then
                    Dim textObje As TextObj = CType(varObje, ObjLib.TextObj)
                    Dim _bokspt(3) As Vector
                    ' GetRealBoundingBox fills the four corners through its arguments. Grips 1 to
                    ' 4 are those corners, and grips 5 to 8 are the midpoints of consecutive
                    ' corners, with the last pair wrapping from corner 3 back to corner 0. Grip 0
                    ' is the origin.
                    textObje.GetRealBoundingBox(_bokspt(0), _bokspt(1), _bokspt(2), _bokspt(3))
                    Select Case uyg.GripNo
                        Case 0 : uyg.Pt = textObje.Origin
                        Case 1 : uyg.Pt = _bokspt(0)
                        Case 2 : uyg.Pt = _bokspt(1)
                        Case 3 : uyg.Pt = _bokspt(2)
                        Case 4 : uyg.Pt = _bokspt(3)
                        Case 5 : uyg.Pt = (_bokspt(0) + _bokspt(1)) / 2
                        Case 6 : uyg.Pt = (_bokspt(1) + _bokspt(2)) / 2
                        Case 7 : uyg.Pt = (_bokspt(2) + _bokspt(3)) / 2
                        Case 8 : uyg.Pt = (_bokspt(3) + _bokspt(0)) / 2
                    End Select
                ElseIf t = EntityType.Image Then
                    Dim textObje As Images = CType(varObje, ObjLib.Images)
                    Dim _bokspt(3) As Vector
                    ' Same corner and edge-midpoint scheme as for text, but grip 0 reads the
                    ' _origin member.
                    textObje.GetRealBoundingBox(_bokspt(0), _bokspt(1), _bokspt(2), _bokspt(3))
                    Select Case uyg.GripNo
                        Case 0 : uyg.Pt = textObje._origin
                        Case 1 : uyg.Pt = _bokspt(0)
                        Case 2 : uyg.Pt = _bokspt(1)
                        Case 3 : uyg.Pt = _bokspt(2)
                        Case 4 : uyg.Pt = _bokspt(3)
                        Case 5 : uyg.Pt = (_bokspt(0) + _bokspt(1)) / 2
                        Case 6 : uyg.Pt = (_bokspt(1) + _bokspt(2)) / 2
                        Case 7 : uyg.Pt = (_bokspt(2) + _bokspt(3)) / 2
                        Case 8 : uyg.Pt = (_bokspt(3) + _bokspt(0)) / 2
                    End Select
                ElseIf t = 9 Then
                    ' Only grip 0 is updated for this code. Every other grip keeps its previous Pt
                    ' but is still written back and redrawn.
                    If uyg.GripNo = 0 Then uyg.Pt = varObje.GetFirstPoint()
                ElseIf t = EntityType.DimentionLinear OrElse t = EntityType.DimentionAligned Then
                    Dim solidObje As Object = varObje
                    Select Case uyg.GripNo
                        ' The property read for each grip is named by a string from StringTable
                        ' and fetched with CallByName. Grip numbers outside 1 to 3 leave Pt as it
                        ' was.
                        Case 1 : uyg.Pt = CallByName(solidObje, StringTable.GetString1211(), CallType.Get)
                        Case 2 : uyg.Pt = CallByName(solidObje, StringTable.GetString1212(), CallType.Get)
                        Case 3 : uyg.Pt = CallByName(solidObje, StringTable.GetString1213(), CallType.Get)
                    End Select
                ElseIf t = EntityType.DimentionRadius OrElse t = EntityType.DimentionDiameter OrElse t = EntityType.DimentionAngular Then
                    Dim faceObje As Object = varObje
                    Select Case uyg.GripNo
                        ' Only grip 3 is recomputed for radius, diameter and angular dimensions.
                        Case 3 : uyg.Pt = CallByName(faceObje, StringTable.GetString1213(), CallType.Get)
                    End Select
                ElseIf t = 18 Then
                    Dim varObje2 As Leader = CType(varObje, ObjLib.Leader)
                    ' As with vertex grips, grip n reads leader point n-1.
                    uyg.Pt = varObje2.points(uyg.GripNo - 1).Location
                ElseIf t = EntityType.Direk Then
                    Dim varObje2 As Direk = CType(varObje, ObjLib.Direk)
                    ' The Direk is read through its Line start point, so this branch yields one
                    ' position whatever the grip number.
                    uyg.Pt = CType(varObje2, Line).StartPt
                End If
                ' Storing the record back at index i makes the recomputed Pt visible to later
                ' readers of SecimGrips, however SecimInfo is defined.
                RibbonSetup.MainForm.SecimGrips(i) = uyg
                ' The entity is redrawn in its selected style after each grip update, once per
                ' matching entry.
                varObje.Drawline3Dselected()
            End If
        Next
    End Sub


End Module
End Namespace
