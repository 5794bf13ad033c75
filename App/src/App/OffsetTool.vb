' Creates offset copies of a selected line, polyline, circle or arc in the drawing. BuildOutline
' runs first on CurrentEntity and stores a polygon in OutlinePoints. Each Offset routine then
' tests the mouse point against that polygon to choose the side, and offsets by DefaultScale. With
' preview set, a routine only draws a dashed ghost over a highlighted source using OpenGL.
' Otherwise it clones the source, sets the new geometry and registers the clone in its layer
' through a GCHandle pointer.
Imports Microsoft.VisualBasic
Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports System.Math
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

Namespace App
Module OffsetTool
    ''' <summary>
    ''' BuildOutline reads the Type of this entity to choose its case, and the previews redraw it
    ''' highlighted, so it must be set before either runs.
    ''' </summary>
    Public CurrentEntity As Entity
    ''' <summary>
    ''' Outline polygon from the last BuildOutline call, shared by every Offset routine for its side
    ''' test. Type 2 leaves it unchanged, so it can still hold the previous entity's outline.
    ''' </summary>
    Dim OutlinePoints() As [Vector]

    ''' <summary>
    ''' Builds a side-test polygon for CurrentEntity. For a line or polyline it is a band on one
    ''' side, and for a circle or arc it is the circle itself. Type codes follow the casts: 1 line,
    ''' 3 polyline, 4 circle, 44 arc.
    ''' </summary>
    Public Sub BuildOutline()
        Dim CX1, CY1, CZ1 As [Vector]
        Dim f As New List(Of [Vector])
        Dim type As Integer = CurrentEntity.Type
        Select Case type
            Case 1
                Dim lineObj As Line = DirectCast(CurrentEntity, Line)
                CZ1 = lineObj.EndPt - lineObj.StartPt
                ' Crossing the unit direction with the Z axis gives the in-plane perpendicular,
                ' and CX1 takes its negation as the side the band grows toward.
                CZ1 = CX1.crossProduct(CZ1.norm, New [Vector](0.0, 0.0, 1.0))
                CX1 = CZ1.norm * (-1.0)
                CZ1 = lineObj.EndPt - lineObj.StartPt
                CY1 = CZ1.norm
                ' Corners lie 5×DefaultScale past each end and 5×DefaultScale off the line. With
                ' DefaultScale 2, a 10-long line gets a 30×10 rectangle.
                Dim CPT1 As [Vector] = lineObj.StartPt - CY1 * CadCommandHelper.DefaultScale * 5.0
                f.Add(CPT1)
                'sol alt üst köşe
                Dim CPT1LeftUp As [Vector] = lineObj.EndPt + CY1 * CadCommandHelper.DefaultScale * 5.0
                f.Add(CPT1LeftUp)
                'sag üst köşe
                Dim CPT1LeftUpZ45 As [Vector] = CPT1LeftUp + CX1 * CadCommandHelper.DefaultScale * 5.0
                f.Add(CPT1LeftUpZ45)
                'sag alt köşe
                Dim CPT1RigthDownZ45 As [Vector] = CPT1 + CX1 * CadCommandHelper.DefaultScale * 5.0
                f.Add(CPT1RigthDownZ45)
                OutlinePoints = f.ToArray()
            Case 3
                Dim polyObj As PolyLineObj = DirectCast(CurrentEntity, PolyLineObj)
                Dim SegSay = ObjLib.GeometryHelpers.segmentsayisi
                ObjLib.GeometryHelpers.segmentsayisi = 8
                polyObj.regenVertex()
                ObjLib.GeometryHelpers.segmentsayisi = SegSay
                ' The inner chain runs from the second to the next-to-last vertexler entry.
                For i = 1 To polyObj.vertexler.Count - 2
                    Dim AA = polyObj.vertexler(i).Location
                    f.Add(AA)
                Next
                Dim arr As New ArrayList
                ' For each inner vertex, this computes the corner of the band's outer edge, offset
                ' 5×DefaultScale along the rotated direction of the next segment.
                For i = 2 To polyObj.vertexler.Count - 2
                    Dim pt0 = polyObj.vertexler(i - 1).Location
                    Dim pt1 = polyObj.vertexler(i).Location
                    Dim pt2 = polyObj.vertexler(i + 1).Location
                    CZ1 = pt2 - pt1
                    Dim v2 = CZ1.norm
                    If i = 0 And Not polyObj.Closed Then
                        Dim normX = PolylineJoiner.RotateVectorAroundAxis(v2, New ObjLib.[Vector](0, 0, 1), PI / 2)
                        Dim location = pt1 + (normX * CadCommandHelper.DefaultScale * 5.0)
                        Dim newVrtx As New PolylineVertex
                        newVrtx.Location = location
                        newVrtx.Bulge = polyObj.Points(i).Bulge
                        arr.Add(newVrtx)
                    Else
                        CZ1 = pt0 - pt1
                        Dim v1 = CZ1.norm
                        CZ1 = pt2 - pt1
                        v2 = CZ1.norm
                        CZ1 = pt2 - pt1
                        CZ1.norm2()
                        CZ1 = v2 + v1
                        ' v3 is the unit bisector of the directions toward the previous and the
                        ' next vertex.
                        Dim v3 = CZ1.norm
                        Dim a2 = Math.Acos(v2.dot_product(v3, v1))
                        CX1 = CX1.CalcNormal(v1, New [Vector](0.0, 0.0, 0.0), v2)
                        ' The sign of the normal's Z separates left turns from right turns, so the
                        ' angle is taken the long way round for one of them.
                        If CX1.Z < 0 Then
                            a2 = PI * 2 - a2
                        End If
                        Dim normX = PolylineJoiner.RotateVectorAroundAxis(v2, New ObjLib.[Vector](0, 0, 1), PI / 2)
                        ' The mitre corner is the normal offset plus a slide of d/tan(a2) along
                        ' v2. At a 90° corner a2 is 45°, tan is 1, and the point is pt1 + normal·d
                        ' + v2·d, where both offset edges meet.
                        Dim SpLocation = pt1 + (normX * CadCommandHelper.DefaultScale * 5.0) + (v2 * (CadCommandHelper.DefaultScale * 5.0 / Tan(a2)))
                        arr.Add(SpLocation)
                    End If
                Next
                ' The offset corners are reversed and appended after the inner chain, so the
                ' polygon goes out along the polyline and returns along its offset side.
                arr.Reverse()
                For Each Pt In arr
                    Dim ptLocation As [Vector] = DirectCast(Pt, [Vector])
                    f.Add(ptLocation)
                Next
                OutlinePoints = f.ToArray()
                polyObj.regenVertex()
            Case 4
                Dim circleObj As Circle = DirectCast(CurrentEntity, Circle)
                Dim a2 As Double = 0.0
                ' Samples the full circle in steps of 6.28/24 radians until the angle passes 6.28,
                ' giving a closed-enough polygon for the inside test.
                Do
                    Dim x As Double = circleObj.Center.X + circleObj._radius * Cos(a2)
                    Dim y As Double = circleObj.Center.Y + circleObj._radius * Sin(a2)
                    f.Add(New ObjLib.[Vector](x, y, 0.0))
                    a2 += 6.28 / 24.0
                Loop While a2 <= 6.28
                OutlinePoints = f.ToArray()
            Case 44
                ' An arc is tested against its whole circle; its start and end angles play no part
                ' here.
                Dim arcObj As ArcEntity = DirectCast(CurrentEntity, ArcEntity)
                Dim a2 As Double = 0.0
                Do
                    Dim x As Double = arcObj.Center.X + arcObj._Radius * Cos(a2)
                    Dim y As Double = arcObj.Center.Y + arcObj._Radius * Sin(a2)
                    f.Add(New ObjLib.[Vector](x, y, 0.0))
                    a2 += 6.28 / 24.0
                Loop While a2 <= 6.28
                OutlinePoints = f.ToArray()
            Case 2
        End Select
    End Sub

    ''' <summary>
    ''' Offsets every polyline vertex by DefaultScale. Open ends move straight along the segment
    ''' normal and inner or closed corners are mitred, then the result is previewed or added to the
    ''' drawing.
    ''' </summary>
    Public Sub OffsetPolyline(entityObj As Object, preview As Boolean)
        Dim polyObj As PolyLineObj = DirectCast(entityObj, PolyLineObj)
        Dim CX4, CPT1, CPT2, CPT3, CY1, CPT1C, CPT2C, CZ1 As [Vector]
        Dim fPLine As New List(Of PolylineVertex)
        Dim val2 As Double = CadCommandHelper.DefaultScale
        Dim CSE As Boolean = ObjLib.GeometryHelpers.TestPtinPolygon(OutlinePoints, RibbonSetup.MainForm.newMousePt)
        ' A mouse point outside the outline band flips the distance, so the copy goes to the side
        ' opposite the band.
        If Not CSE Then val2 = -val2
        Dim V1, V2, V3 As [Vector]
        For i = 0 To (polyObj.Points.Count - 1)
            If Not i = 0 Then
                V1 = polyObj.Points(i - 1).Location
            End If
            ' A closed polyline wraps around: vertex 0 uses the last vertex as its predecessor,
            ' and the last vertex uses vertex 0 as its successor.
            If i = 0 And polyObj.Closed Then
                V1 = polyObj.Points(polyObj.Points.Count - 1).Location
            End If

            V2 = polyObj.Points(i).Location

            If Not i = polyObj.Points.Count - 1 Then
                V3 = polyObj.Points(i + 1).Location
            Else
                If polyObj.Closed Then
                    V3 = polyObj.Points(0).Location
                Else
                    ' For the open end vertex, CY1 still holds the last segment's direction from
                    ' the previous pass, so the end moves perpendicular to that segment and the
                    ' loop stops.
                    Dim normX = PolylineJoiner.RotateVectorAroundAxis(CY1, New ObjLib.[Vector](0, 0, 1), PI / 2)
                    Dim location = V2 + (normX * val2)
                    Dim newVrtx As New PolylineVertex
                    newVrtx.Location = location
                    newVrtx.Bulge = polyObj.Points(i).Bulge
                    fPLine.Add(newVrtx)
                    Exit For
                End If
            End If

            CZ1 = V3 - V2
            CY1 = CZ1.norm
            ' The open start vertex has no predecessor, so it moves perpendicular to the first
            ' segment only.
            If i = 0 And Not polyObj.Closed Then
                'bulge kontrolü yapılacak
                Dim normX = PolylineJoiner.RotateVectorAroundAxis(CY1, New ObjLib.[Vector](0, 0, 1), PI / 2)
                Dim location = V2 + (normX * val2)
                Dim newVrtx As New PolylineVertex
                newVrtx.Location = location
                newVrtx.Bulge = polyObj.Points(i).Bulge
                fPLine.Add(newVrtx)
            Else
                CZ1 = V1 - V2
                Dim V1N As [Vector] = CZ1.norm
                CZ1 = V3 - V2
                CY1 = CZ1.norm
                CZ1 = V3 - V2
                CZ1.norm2()
                CZ1 = CY1 + V1N
                Dim N = CZ1.norm
                Dim A2 As Double = Math.Acos(CY1.dot_product(N, V1N))
                CX4 = CX4.CalcNormal(V1N, New [Vector](0.0, 0.0, 0.0), CY1)
                If CX4.Z < 0 Then
                    A2 = PI * 2 - A2
                End If
                Dim normX = PolylineJoiner.RotateVectorAroundAxis(CY1, New ObjLib.[Vector](0, 0, 1), PI / 2)
                ' This is the same mitre as in BuildOutline, with val2 in place of 5×DefaultScale.
                ' A negative val2 mirrors both the normal shift and the slide.
                Dim location = V2 + (normX * val2) + (CY1 * ((val2) / Tan(A2)))
                Dim newVrtx As New PolylineVertex
                newVrtx.Location = location
                ' Bulges are copied unchanged from the source vertices.
                newVrtx.Bulge = polyObj.Points(i).Bulge
                fPLine.Add(newVrtx)
            End If
        Next

        ' Preview only: the source is redrawn through a zero-offset Move with a wide, 0.3-alpha
        ' grip colour, and the offset is shown as a temporary dashed polyline.
        If preview Then
            If Not CurrentEntity Is Nothing Then
                Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z, 0.3)
                Gl.glLineWidth(5.0!)
                CurrentEntity.Move(0.0, 0.0, 0.0)
                Gl.glLineWidth(1.0)

            End If
            Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            ' A repeat factor of 4 stretches each bit of the alternating &HAAAA pattern, giving
            ' short dashes.
            Gl.glLineStipple(4, &HAAAA)
            ' This polyline is only used for drawing and is never added to a layer.
            Dim NewPLine As New ObjLib.PolyLineObj
            NewPLine.Points = fPLine.ToArray
            NewPLine._Closed = polyObj._Closed
            NewPLine.regenVertex()
            NewPLine.Move(0.0, 0.0, 0.0)
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Else
            Dim NewPLine As New ObjLib.PolyLineObj
            ' The clone takes the source's properties, including the Layer used next to find the
            ' target collection.
            entityObj.Clone(NewPLine)

            Dim veri = GetGlID()
            NewPLine.ID = veri

            Dim layer As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(NewPLine.Layer)
            ' The layer stores the GCHandle pointer rather than the object. The handle keeps the
            ' clone alive, and the same pointer is kept in its Handle property.
            Dim entityHandle As GCHandle = GCHandle.Alloc(NewPLine)
            layer.CollectionEntities.Add(GCHandle.ToIntPtr(entityHandle))
            NewPLine.Handle = GCHandle.ToIntPtr(entityHandle)

            With NewPLine
                ' The cloned points are replaced by the offset ones only after registration.
                ' Vertices, bounding box and display data are then rebuilt from them.
                .Points = fPLine.ToArray()
                fPLine = Nothing
                .regenVertex()
                .BBoxupdate()
                .regen()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Offsets a line by DefaultScale along its unit perpendicular, either drawing a dashed preview
    ''' segment or adding a selected copy to the source's layer.
    ''' </summary>
    Public Sub OffsetLine(entityObj As Object, preview As Boolean)
        Dim lineObj As Line = DirectCast(entityObj, Line)
        Dim CX4, CPT1, CPT2, CPT3, CY1, CPT1C, CPT2C, CZ1 As [Vector]
        CZ1 = lineObj.EndPt - lineObj.StartPt
        ' CPT1 becomes the negated unit normal, the same side that BuildOutline's band extends
        ' toward, so a mouse inside the band gives a positive offset there.
        CZ1 = CPT1.crossProduct(CZ1.norm, New [Vector](0.0, 0.0, 1.0))
        CPT1 = CZ1.norm * (-1.0)
        Dim val2 As Double = CadCommandHelper.DefaultScale
        Dim CSE As Boolean = ObjLib.GeometryHelpers.TestPtinPolygon(OutlinePoints, RibbonSetup.MainForm.newMousePt)
        If Not CSE Then val2 = -val2
        If preview Then
            If Not CurrentEntity Is Nothing Then
                Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z, 0.3)
                Gl.glLineWidth(5.0!)
                CurrentEntity.Move(0.0, 0.0, 0.0)
                Gl.glLineWidth(1.0)

            End If
            Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            ' The preview shifts both endpoints by CPT1·val2 and draws them at Z 0 as one dashed
            ' segment.
            CPT1C = lineObj.StartPt + CPT1 * val2
            CPT2C = lineObj.EndPt + CPT1 * val2
            Gl.glBegin(Gl.GL_LINE_STRIP)
            Gl.glVertex3f(CPT1C.X, CPT1C.Y, 0.0)
            Gl.glVertex3f(CPT2C.X, CPT2C.Y, 0.0)
            Gl.glEnd()
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Else
            Dim newLine As New ObjLib.Line
            entityObj.Clone(newLine)
            ' Selection moves from the source to the new copy.
            entityObj.Selected = False
            newLine.Selected = True

            Dim veri = GetGlID()
            newLine.ID = veri

            Dim layer As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(newLine.Layer)
            Dim entityHandle As GCHandle = GCHandle.Alloc(newLine)
            layer.CollectionEntities.Add(GCHandle.ToIntPtr(entityHandle))
            newLine.Handle = GCHandle.ToIntPtr(entityHandle)

            ' The offset endpoints are swapped, so the copy runs in the opposite direction to the
            ' source.
            newLine.EndPt = lineObj.StartPt + CPT1 * val2
            newLine.StartPt = lineObj.EndPt + CPT1 * val2
            newLine.BBoxupdate()


            newLine.regen()
        End If

    End Sub

    ''' <summary>
    ''' Offsets a circle by changing its radius by DefaultScale, growing it when the mouse is
    ''' outside the circle and shrinking it when inside.
    ''' </summary>
    Public Sub OffsetCircle(entityObj As Object, preview As Boolean)

        Dim circleObj As Circle = DirectCast(entityObj, Circle)

        Dim val2 As Double = CadCommandHelper.DefaultScale
        Dim CSE As Boolean = ObjLib.GeometryHelpers.TestPtinPolygon(OutlinePoints, RibbonSetup.MainForm.newMousePt)
        ' The outline here is the circle itself, so being inside makes the offset negative, the
        ' reverse of the line and polyline sign.
        If CSE Then val2 = -val2
        If preview Then
            If Not CurrentEntity Is Nothing Then
                Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z, 0.3)
                Gl.glLineWidth(5.0!)
                CurrentEntity.Move(0.0, 0.0, 0.0)
                Gl.glLineWidth(1.0)

            End If
            Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Dim rad As Double = circleObj._radius
            ' The source's radius is changed just for this redraw and restored right after.
            circleObj._radius += val2
            circleObj.Move(0.0, 0.0, 0.0)
            circleObj._radius = rad
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Else
            Dim results As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(entityObj.Layer)
            Dim newCIR As New ObjLib.Circle
            entityObj.Clone(newCIR)
            entityObj.Selected = False
            newCIR.Selected = True
            Dim veri = GetGlID()
            newCIR.ID = veri
            ' A copy is registered only when its radius stays positive. For example, radius 3 with
            ' DefaultScale 5 clicked inside gives −2, so nothing is added, although the source has
            ' already been deselected.
            If newCIR._radius + val2 > 0 Then
                Dim entityHandle As GCHandle = GCHandle.Alloc(newCIR)
                results.CollectionEntities.Add(GCHandle.ToIntPtr(entityHandle))
                newCIR.Handle = GCHandle.ToIntPtr(entityHandle)
                newCIR._radius = newCIR._radius + val2
                newCIR.BBoxupdate()
                newCIR.regen()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Offsets an arc like a circle, changing the radius by DefaultScale with the same
    ''' inside-shrinks rule.
    ''' </summary>
    Public Sub OffsetArc(entityObj As Object, preview As Boolean)

        Dim arcObj As ArcEntity = DirectCast(entityObj, ArcEntity)
        Dim val2 As Double = CadCommandHelper.DefaultScale
        Dim CSE As Boolean = ObjLib.GeometryHelpers.TestPtinPolygon(OutlinePoints, RibbonSetup.MainForm.newMousePt)
        If CSE Then val2 = -val2
        If preview Then
            If Not CurrentEntity Is Nothing Then
                Gl.glColor4f(RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.X,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Y,
                                            RibbonSetup.GlobalSettings.Selection_GripUnselectedColor.Z, 0.3)
                Gl.glLineWidth(5.0!)
                CurrentEntity.Move(0.0, 0.0, 0.0)
                Gl.glLineWidth(1.0)

            End If

            Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)

            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Dim rad As Double = arcObj._Radius
            arcObj._Radius += val2
            arcObj.Move(0.0, 0.0, 0.0)
            arcObj._Radius = rad
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Else
            Dim results As ObjLib.Layers = RibbonSetup.MainForm.activePage.LayerCollection(entityObj.Layer)
            ' The copy is an ObjLib.Arc, filled from the source by Clone.
            Dim newCIR As New ObjLib.Arc
            entityObj.Clone(newCIR)
            entityObj.Selected = False
            newCIR.Selected = True
            Dim veri = GetGlID()
            newCIR.ID = veri
            ' As with circles, a copy whose radius would not stay positive is never registered in
            ' the layer.
            If newCIR._Radius + val2 > 0 Then
                Dim entityHandle As GCHandle = GCHandle.Alloc(newCIR)
                results.CollectionEntities.Add(GCHandle.ToIntPtr(entityHandle))
                newCIR.Handle = GCHandle.ToIntPtr(entityHandle)
                newCIR._Radius = newCIR._Radius + val2
                newCIR.BBoxupdate()
                newCIR.regen()
            End If

        End If
    End Sub
End Module
End Namespace
