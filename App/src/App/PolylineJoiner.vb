' Turns the current selection into polylines in two ways: it joins touching lines, polylines and
' arcs end to end into one new polyline, and it explodes polylines, circles, arcs, multilines,
' splines, ellipses, hatches, block inserts and the ENH entity into simpler entities. Entities are
' reached through the IntPtr GCHandles held in MainForm.activePage.SecilenCizgiler, and
' FindNearbyEndpoint searches that same list for another selected entity with an endpoint within
' 0.0001 of a given point. The join picks a chain end, then repeatedly asks FindNearbyEndpoint for
' the next neighbour, clearing Selected on each consumed entity so the search cannot return it
' again. Removals and creations are recorded through MainForm.UndoClass.Ekle with the current
' SiraNo. functionMLine and RotateVectorAroundAxis build the per-element offset polylines for a
' multiline.
Imports ObjLib
Imports System.Runtime.InteropServices

Namespace App
Module PolylineJoiner

    ''' <summary>
    ''' Joins selected lines (type 1), polylines (3) and arcs (44) whose endpoints meet within
    ''' 0.0001 into one new polyline. It chooses a starting entity and writes its free end and
    ''' geometry into spts. It then walks from junction to junction, appending each neighbour's
    ''' vertices, until FindNearbyEndpoint finds nothing at the current junction. Consumed entities
    ''' are deselected, removed from their layer and logged as erased. The result is logged as added
    ''' and takes its layer, colour, line type and weight from the starting entity.
    ''' </summary>
    Public Sub JoinSelectedEntities()

        ' Vertex buffer for the result, grown one slot at a time with ReDim Preserve; sptsI is the
        ' next free index, so after each append sptsI equals spts.Count.
        Dim spts(0) As PolylineVertex
        Dim sptsI As Integer = 0
        ' Stays False while the walk continues; the inner walk sets it to True once a junction has
        ' no neighbour, and that lets the outer loop exit.
        Dim inserted As Boolean
        ' Starting entity of the chain; it is also the source of the new polyline's layer, colour,
        ' line type and weight.
        Dim firstEntity As Entity = Nothing

        ' Far end of the last entity consumed. It is appended as the final vertex after the walk,
        ' because each step only appends a neighbour's near (junction) vertex.
        Dim VER As Vector = New Vector(0, 0, 0)
        'line
        For Each ent In MainForm.activePage.SecilenCizgiler
            ' SecilenCizgiler holds IntPtr values made from GCHandles; FromIntPtr and Target turn
            ' each one back into the Entity it refers to.
            Dim objH As GCHandle
            objH = GCHandle.FromIntPtr(ent)
            Dim obj As Entity

            obj = objH.Target


            ' Only entities still flagged Selected take part; the same flag later marks entities
            ' already consumed by the join.
            If obj.Selected = True Then

                Select Case obj.Type

                    Case 1 'LINE
                        Dim p As Line = obj
                        Dim seciliÇizgiHandle As Entity = Nothing

                        Dim cakisanVertexIndex As Integer = 0
                        ' sayi counts how many of the two endpoints touch another selected entity:
                        ' 0 means isolated, 1 an open chain end, 2 a link inside a chain or loop.
                        Dim sayi As Integer = 0

                        If FindNearbyEndpoint(p, p.StartPt, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If
                        If FindNearbyEndpoint(p, p.EndPt, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If

                        ' An entity with exactly one touching end starts an open chain, so the
                        ' first such entity in selection order is taken and the scan stops.
                        If sayi = 1 Then
                            firstEntity = p
                            Exit For
                        End If

                    Case 3 'POLYLINE
                        Dim p As PolyLineObj = obj
                        Dim seciliÇizgiHandle As Entity = Nothing

                        Dim cakisanVertexIndex As Integer = 0
                        Dim sayi As Integer = 0

                        ' A polyline is tested only at its first and last vertex; interior
                        ' vertices are never joining points.
                        If FindNearbyEndpoint(p, p.Points(0).Location, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If

                        If FindNearbyEndpoint(p, p.Points(p.Points.Count - 1).Location, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If


                        If sayi = 1 Then
                            firstEntity = p
                            Exit For
                        End If

                    Case 44 'ARC
                        Dim p As ArcEntity = obj
                        ' Arc endpoints come from centre, radius and the start and end angles in
                        ' radians, with a Z offset of 0; e.g. centre (0,0), radius 2 and start
                        ' angle 0 give point1 (2,0).
                        Dim point1 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._StartAngle), p._Radius * Math.Sin(p._StartAngle), 0)
                        Dim point2 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._EndAngle), p._Radius * Math.Sin(p._EndAngle), 0)

                        Dim seciliÇizgiHandle As Entity = Nothing
                        Dim cakisanVertexIndex As Integer = 0
                        Dim sayi As Integer = 0

                        If FindNearbyEndpoint(p, point1, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If
                        If FindNearbyEndpoint(p, point2, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                            sayi += 1
                        End If

                        If sayi = 1 Then
                            firstEntity = p
                            Exit For
                        End If

                End Select
            End If
        Next

        'lineİ bulamadıysa

        If firstEntity Is Nothing Then
            ' No open chain end was found, so a second pass looks for an entity with both ends
            ' touching others, as happens when the selection forms a closed loop; the walk can
            ' then start anywhere on it.
            For Each ent In MainForm.activePage.SecilenCizgiler
                Dim objH As GCHandle
                objH = GCHandle.FromIntPtr(ent)
                Dim obj As Entity

                obj = objH.Target


                If obj.Selected = True Then

                    Select Case obj.Type

                        Case 1 'LINE
                            Dim p As Line = obj
                            Dim seciliÇizgiHandle As Entity = Nothing

                            Dim cakisanVertexIndex As Integer = 0
                            Dim sayi As Integer = 0

                            If FindNearbyEndpoint(p, p.StartPt, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If
                            If FindNearbyEndpoint(p, p.EndPt, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If

                            ' Both ends touch, so this entity lies inside a chain; with no open
                            ' end available it becomes the start.
                            If sayi > 1 Then
                                firstEntity = p
                                Exit For
                            End If

                        Case 3 'POLYLINE
                            Dim p As PolyLineObj = obj
                            Dim seciliÇizgiHandle As Entity = Nothing

                            Dim cakisanVertexIndex As Integer = 0
                            Dim sayi As Integer = 0

                            If FindNearbyEndpoint(p, p.Points(0).Location, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If

                            If FindNearbyEndpoint(p, p.Points(p.Points.Count - 1).Location, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If


                            If sayi > 1 Then
                                firstEntity = p
                                Exit For
                            End If

                        Case 44 'ARC
                            Dim p As ArcEntity = obj
                            Dim point1 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._StartAngle), p._Radius * Math.Sin(p._StartAngle), 0)
                            Dim point2 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._EndAngle), p._Radius * Math.Sin(p._EndAngle), 0)

                            Dim seciliÇizgiHandle As Entity = Nothing
                            Dim cakisanVertexIndex As Integer = 0
                            Dim sayi As Integer = 0

                            If FindNearbyEndpoint(p, point1, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If
                            If FindNearbyEndpoint(p, point2, seciliÇizgiHandle, cakisanVertexIndex) = True Then
                                sayi += 1
                            End If

                            If sayi > 1 Then
                                firstEntity = p
                                Exit For
                            End If

                    End Select
                End If
            Next
        End If


        ' Runs only when a start was found; a selection of isolated entities produces nothing.
        If firstEntity Is Nothing = False Then
            While inserted = False
                inserted = True
                ' Deselecting the start first keeps FindNearbyEndpoint from returning it when a
                ' later neighbour is searched, which matters when the chain closes back on itself.
                firstEntity.Selected = False

                Dim cakisiyordu As Entity = Nothing
                Dim cakisanVertexIndex As Integer = 0
                Dim kesisimli As Entity = Nothing

                Dim NokÇizgi As Vector = New Vector(0, 0, 0)

                ' Each case writes the start entity's free end first and sets NokÇizgi to the
                ' junction the walk continues from.
                Select Case firstEntity.Type
                    Case 1 'LINE
                        Dim p As Line = firstEntity
                        p.Selected = False

                        inserted = False
                        firstEntity = p


                        Dim pointStart As Vector
                        Dim pointEnd As Vector
                        ' If the start point touches a neighbour, the end point is free, so the
                        ' line is written from EndPt and the walk continues at StartPt; otherwise
                        ' the reverse applies.
                        If FindNearbyEndpoint(p, p.StartPt, cakisiyordu, cakisanVertexIndex) = True Then
                            pointEnd = p.EndPt
                            pointStart = p.StartPt

                        ElseIf FindNearbyEndpoint(p, p.EndPt, cakisiyordu, cakisanVertexIndex) = True Then
                            pointEnd = p.StartPt
                            pointStart = p.EndPt
                        End If

                        'cakisan lineİ
                        ReDim Preserve spts(sptsI)
                        ' Only the free end goes in now; the junction vertex is appended by the
                        ' neighbour found there, or by VER at the end.
                        spts(sptsI) = Nothing
                        spts(sptsI).Location = New Vector(pointEnd.X, pointEnd.Y, pointEnd.Z)
                        spts(sptsI).Bulge = 0
                        sptsI += 1

                        ' kesisimli is the entity the next search starts from; FindNearbyEndpoint
                        ' skips it by ID.
                        kesisimli = p
                        NokÇizgi = pointStart
                        VER = pointStart


                        ' The start entity is removed from its layer's entity collection and
                        ' logged as erased under the current SiraNo.
                        MainForm.activePage.LayerCollection(p.Layer).CollectionEntities.Remove(p.Handle)
                        MainForm.UndoClass.Ekle(p, Nothing, Nothing, UndoRedoEvent.ErasedObjesi, MainForm.UndoClass.SiraNo)

                    Case 3 'POLYLINE
                        Dim p As PolyLineObj = firstEntity

                        inserted = False
                        firstEntity = p

                        ' When the last vertex is the junction, vertices 0 to Count-2 are copied
                        ' in order with their bulges; the last vertex is left for the next
                        ' neighbour or for VER.
                        If FindNearbyEndpoint(p, p.Points(p.Points.Count - 1).Location, cakisiyordu, cakisanVertexIndex) = True Then

                            NokÇizgi = p.Points(p.Points.Count - 1).Location

                            For i = 0 To p.Points.Count - 2
                                ReDim Preserve spts(sptsI)
                                spts(sptsI) = Nothing
                                spts(sptsI).Location = New Vector(p.Points(i).Location.X, p.Points(i).Location.Y, p.Points(i).Location.Z)
                                spts(sptsI).Bulge = p.Points(i).Bulge
                                sptsI += 1
                            Next

                            VER = p.Points(p.Points.Count - 1).Location


                        ElseIf FindNearbyEndpoint(p, p.Points(0).Location, cakisiyordu, cakisanVertexIndex) = True Then

                            NokÇizgi = p.Points(0).Location

                            ' When the first vertex is the junction, the polyline is read
                            ' backwards from the last vertex down to vertex 1.
                            For i = p.Points.Count - 1 To 1 Step -1
                                ReDim Preserve spts(sptsI)
                                spts(sptsI) = Nothing
                                spts(sptsI).Location = New Vector(p.Points(i).Location.X, p.Points(i).Location.Y, p.Points(i).Location.Z)
                                ' A bulge belongs to the segment that starts at its vertex.
                                ' Walking segment i to i-1 therefore uses the bulge stored on
                                ' vertex i-1, negated because the direction is reversed; e.g.
                                ' bulge 0.5 on vertex 0 becomes -0.5 on the copy of vertex 1.
                                spts(sptsI).Bulge = -p.Points(i - 1).Bulge
                                sptsI += 1
                            Next

                            VER = p.Points(0).Location

                        End If

                        kesisimli = p

                        MainForm.activePage.LayerCollection(p.Layer).CollectionEntities.Remove(p.Handle)
                        MainForm.UndoClass.Ekle(p, Nothing, Nothing, UndoRedoEvent.ErasedObjesi, MainForm.UndoClass.SiraNo)


                    Case 44 'ARC
                        Dim p As ArcEntity = firstEntity
                        inserted = False
                        firstEntity = p


                        ' Makes the end angle larger than the start so that their average lies on
                        ' the arc; e.g. start 5.5 and end 0.5 becomes end ≈ 6.78, average ≈ 6.14.
                        ' This changes the arc object itself.
                        If p._StartAngle > p._EndAngle Then p._EndAngle += Math.PI * 2
                        Dim point1 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._StartAngle), p._Radius * Math.Sin(p._StartAngle), 0)
                        Dim point2 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._EndAngle), p._Radius * Math.Sin(p._EndAngle), 0)
                        Dim point3 As Vector
                        ' point3 is the arc's midpoint at the average angle; its distance from the
                        ' chord midpoint is the sagitta.
                        point3.X = p.Center.X + p._Radius * Math.Cos((p._StartAngle + p._EndAngle) / 2) 'dairevi pick percent
                        point3.Y = p.Center.Y + p._Radius * Math.Sin((p._StartAngle + p._EndAngle) / 2) 'dairevi pick percent

                        ' first, edit arc to polyline
                        Dim center2 As Vector = (point1 + point2) / 2
                        ReDim Preserve spts(sptsI)
                        spts(sptsI) = Nothing
                        Dim chord As Double = (point1 - point2).norm2
                        Dim sagitta As Double = (point3 - center2).norm2
                        ' Bulge is the sagitta divided by half the chord, both measured with
                        ' norm2; e.g. sagitta 1 and chord 2 give bulge 1.
                        Dim bulge As Double = sagitta / (0.5 * chord)

                        'birisi kesişiyor diğeri etrafında dönüyor
                        If FindNearbyEndpoint(p, point1, cakisiyordu, cakisanVertexIndex) Then

                            ' The start point touches, so the arc is written from its free end
                            ' point2 towards point1, and the arc segment starts at point2.
                            ReDim Preserve spts(sptsI)
                            spts(sptsI) = Nothing
                            spts(sptsI).Location = New Vector(point2.X, point2.Y, point2.Z)

                            Dim normal As Vector = point3 - point2
                            Dim v2 As Vector = point1 - point2
                            ' The Z sign of the cross product of (midpoint - free end) and
                            ' (junction - free end) tells which way the arc turns from point2 to
                            ' point1; a positive Z gives a positive bulge.
                            Dim side As Vector = normal.crossProduct(normal.norm, v2.norm)
                            If side.Z > 0 Then
                                spts(sptsI).Bulge = bulge
                            Else
                                spts(sptsI).Bulge = -bulge
                            End If
                            sptsI += 1

                            ' The junction vertex is written too, with bulge 0. The next
                            ' neighbour's duplicate test then finds it already last in spts and
                            ' does not add it again.
                            ReDim Preserve spts(sptsI)
                            spts(sptsI) = Nothing
                            spts(sptsI).Location = New Vector(point1.X, point1.Y, point1.Z)
                            spts(sptsI).Bulge = 0
                            sptsI += 1

                            NokÇizgi = point1
                            ' VER holds the free end here; each neighbour found later overwrites
                            ' it with its own far end.
                            VER = point2

                            'birisi kesişiyor diğeri etrafında dönüyor

                        ElseIf FindNearbyEndpoint(p, point2, cakisiyordu, cakisanVertexIndex) = True Then

                            ' The end point touches: same construction mirrored, written from
                            ' point1 to point2, with the walk continuing at point2.
                            ReDim Preserve spts(sptsI)
                            spts(sptsI) = Nothing
                            spts(sptsI).Location = New Vector(point1.X, point1.Y, point1.Z)


                            Dim normal As Vector = point3 - point1
                            Dim v2 As Vector = point2 - point1
                            Dim side As Vector = normal.crossProduct(normal.norm, v2.norm)
                            If side.Z > 0 Then
                                spts(sptsI).Bulge = bulge
                            Else
                                spts(sptsI).Bulge = -bulge
                            End If
                            sptsI += 1

                            ReDim Preserve spts(sptsI)
                            spts(sptsI) = Nothing
                            spts(sptsI).Location = New Vector(point2.X, point2.Y, point2.Z)
                            spts(sptsI).Bulge = 0
                            sptsI += 1

                            NokÇizgi = point2
                            VER = point2

                        End If


                        ' As with the other start types, the arc is removed from its layer and
                        ' logged as erased.
                        kesisimli = p
                        MainForm.activePage.LayerCollection(p.Layer).CollectionEntities.Remove(p.Handle)
                        MainForm.UndoClass.Ekle(p, Nothing, Nothing, UndoRedoEvent.ErasedObjesi, MainForm.UndoClass.SiraNo)


                End Select

                'kesisenler arasında gezmek için

                Dim kontrolNok As Boolean = False
                ' The walk: from the current junction NokÇizgi, find a selected neighbour, consume
                ' it, and move NokÇizgi to its far end, until none is found.
                If kesisimli Is Nothing = False Then

                    While kontrolNok = False


                        ' The search excludes kesisimli by ID, and every consumed entity has
                        ' Selected False, so each entity is visited at most once.
                        If FindNearbyEndpoint(kesisimli, NokÇizgi, cakisiyordu, cakisanVertexIndex) = True Then
                            kontrolNok = False

                        Else
                            ' No neighbour at the junction ends the chain and, through inserted,
                            ' the outer loop too.
                            kontrolNok = True
                            inserted = True

                        End If

                        If kontrolNok = False Then

                            firstEntity.Selected = False

                            ' The neighbour becomes the current entity; it is deselected, removed
                            ' from its layer and logged as erased before its vertices are copied.
                            kesisimli = cakisiyordu
                            kesisimli.Selected = False

                            MainForm.activePage.LayerCollection(kesisimli.Layer).CollectionEntities.Remove(kesisimli.Handle)
                            MainForm.UndoClass.Ekle(kesisimli, Nothing, Nothing, UndoRedoEvent.ErasedObjesi, MainForm.UndoClass.SiraNo)

                            Select Case kesisimli.Type

                                Case 1 'LINE
                                    Dim p1 As Line = kesisimli

                                    ' Code 1 means its StartPt touched the junction, so EndPt is
                                    ' the new far end and StartPt is the vertex to append; code 2
                                    ' is the mirror case.
                                    If cakisanVertexIndex = 1 Then
                                        NokÇizgi = p1.EndPt
                                        VER = p1.EndPt

                                        ' If the near point is already the last vertex, as after
                                        ' an arc that writes both its ends, GoTo gec skips the
                                        ' append; NokÇizgi and VER have already been advanced.
                                        If Math.Abs(spts(spts.Count - 1).Location.X - p1.StartPt.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - p1.StartPt.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - p1.StartPt.Z) < 0.0001 Then GoTo gec
                                        'cakisan lineİ
                                        ReDim Preserve spts(sptsI)
                                        spts(sptsI) = Nothing
                                        spts(sptsI).Location = New Vector(p1.StartPt.X, p1.StartPt.Y, p1.StartPt.Z)
                                        spts(sptsI).Bulge = 0
                                        sptsI += 1

                                    Else
                                        NokÇizgi = p1.StartPt
                                        VER = p1.StartPt

                                        If Math.Abs(spts(spts.Count - 1).Location.X - p1.EndPt.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - p1.EndPt.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - p1.EndPt.Z) < 0.0001 Then GoTo gec
                                        'cakisan lineİ
                                        ReDim Preserve spts(sptsI)
                                        spts(sptsI) = Nothing
                                        spts(sptsI).Location = New Vector(p1.EndPt.X, p1.EndPt.Y, p1.EndPt.Z)
                                        spts(sptsI).Bulge = 0
                                        sptsI += 1
                                    End If



                                Case 3 'POLYLINE
                                    Dim p1 As PolyLineObj = kesisimli
                                    ' Code 0 means the neighbour's first vertex is at the
                                    ' junction, so it is copied forwards; otherwise its last
                                    ' vertex matched and it is copied backwards.
                                    If cakisanVertexIndex = 0 Then

                                        ' The near vertex is appended only if it is not already
                                        ' last in spts, within 0.0001 on each axis.
                                        If Not (Math.Abs(spts(spts.Count - 1).Location.X - p1.Points(0).Location.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - p1.Points(0).Location.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - p1.Points(0).Location.Z) < 0.0001) Then
                                            ReDim Preserve spts(sptsI)
                                            spts(sptsI) = Nothing
                                            spts(sptsI).Location = New Vector(p1.Points(0).Location.X, p1.Points(0).Location.Y, p1.Points(0).Location.Z)
                                            sptsI += 1

                                        End If
                                        ' Whether newly appended or already present, the last
                                        ' vertex takes the bulge of the neighbour's first segment,
                                        ' so a curved first segment is kept.
                                        spts(sptsI - 1).Bulge = p1.Points(0).Bulge

                                        ' Interior vertices 1 to Count-2 follow with their own
                                        ' bulges; the far vertex is left for the next step or for
                                        ' VER.
                                        For i = 1 To p1.Points.Count - 2
                                            ReDim Preserve spts(sptsI)
                                            spts(sptsI) = Nothing
                                            spts(sptsI).Location = New Vector(p1.Points(i).Location.X, p1.Points(i).Location.Y, p1.Points(i).Location.Z)
                                            spts(sptsI).Bulge = p1.Points(i).Bulge
                                            sptsI += 1
                                        Next

                                        NokÇizgi = p1.Points(p1.Points.Count - 1).Location
                                        VER = p1.Points(p1.Points.Count - 1).Location

                                    Else

                                        'cakisan lineİ
                                        If Not (Math.Abs(spts(spts.Count - 1).Location.X - p1.Points(p1.Points.Count - 1).Location.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - p1.Points(p1.Points.Count - 1).Location.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - p1.Points(p1.Points.Count - 1).Location.Z) < 0.0001) Then
                                            ReDim Preserve spts(sptsI)
                                            spts(sptsI) = Nothing
                                            spts(sptsI).Location = New Vector(p1.Points(p1.Points.Count - 1).Location.X, p1.Points(p1.Points.Count - 1).Location.Y, p1.Points(p1.Points.Count - 1).Location.Z)
                                            sptsI += 1

                                        End If
                                        ' Backwards copy: the segment from the last vertex to
                                        ' vertex Count-2 carries vertex Count-2's bulge, negated.
                                        spts(sptsI - 1).Bulge = -p1.Points(p1.Points.Count - 2).Bulge

                                        ' Same reversal rule as for a reversed start polyline:
                                        ' each copy of vertex i gets the negated bulge of vertex
                                        ' i-1.
                                        For i = p1.Points.Count - 2 To 1 Step -1
                                            ReDim Preserve spts(sptsI)
                                            spts(sptsI) = Nothing
                                            spts(sptsI).Location = New Vector(p1.Points(i).Location.X, p1.Points(i).Location.Y, p1.Points(i).Location.Z)
                                            spts(sptsI).Bulge = -p1.Points(i - 1).Bulge
                                            sptsI += 1
                                        Next

                                        NokÇizgi = p1.Points(0).Location
                                        VER = p1.Points(0).Location

                                    End If


                                Case 44 'ARC
                                    Dim p1 As ArcEntity = kesisimli

                                    ' Endpoints come from the stored angles without normalising
                                    ' them first, so the case of an arc crossing angle 0 is
                                    ' handled when finding the midpoint.
                                    Dim point1 As Vector = p1.Center + New Vector(p1._Radius * Math.Cos(p1._StartAngle), p1._Radius * Math.Sin(p1._StartAngle), 0)
                                    Dim point2 As Vector = p1.Center + New Vector(p1._Radius * Math.Cos(p1._EndAngle), p1._Radius * Math.Sin(p1._EndAngle), 0)

                                    Dim point3 As Vector
                                    ' The midpoint angle is the plain average when start < end.
                                    If p1._StartAngle < p1._EndAngle Then
                                        point3.X = p1.Center.X + p1._Radius * Math.Cos((p1._StartAngle + p1._EndAngle) / 2) 'dairevi pick percent
                                        point3.Y = p1.Center.Y + p1._Radius * Math.Sin((p1._StartAngle + p1._EndAngle) / 2) 'dairevi pick percent

                                    Else
                                        Dim angle As Double
                                        angle = ((2 * Math.PI) - p1._StartAngle) / 2
                                        ' When the arc crosses angle 0, the midpoint angle works
                                        ' out to (start + end)/2 + π; e.g. start 3π/2 and end π/2
                                        ' give 2π, the point at angle 0 that the arc from 3π/2 up
                                        ' through 2π to π/2 passes.
                                        angle = p1._StartAngle + angle + p1._EndAngle / 2
                                        point3.X = p1.Center.X + p1._Radius * Math.Cos(angle) 'dairevi pick percent
                                        point3.Y = p1.Center.Y + p1._Radius * Math.Sin(angle) 'dairevi pick percent
                                    End If

                                    Dim centerline As Vector = (point1 + point2) / 2
                                    Dim chord1 As Double = (point1 - point2).norm2
                                    Dim sagitta1 As Double = (point3 - centerline).norm2
                                    ' The bulge magnitude is found as for a starting arc: sagitta
                                    ' over half the chord.
                                    Dim bulge1 As Double = sagitta1 / (0.5 * chord1)
                                    Dim normal1 As Vector
                                    Dim v21 As Vector


                                    'birisi kesişiyor diğeri etrafında dönüyor

                                    If cakisanVertexIndex = 1 Then

                                        ' Start point (code 1) at the junction: point2 is the far
                                        ' end where the walk continues, and the side test looks
                                        ' from point1.
                                        NokÇizgi = point2
                                        VER = point2

                                        normal1 = point3 - point1
                                        v21 = point2 - point1

                                    Else

                                        ' End point (code 2) at the junction: point1 is the far
                                        ' end, so the arc is traversed backwards from point2.
                                        NokÇizgi = point1
                                        VER = point1

                                        normal1 = point3 - point2
                                        v21 = point1 - point2

                                    End If

                                    ' The sign of side1.Z picks the bulge sign for travelling from
                                    ' the near point to the far point through point3.
                                    Dim side1 As Vector = normal1.crossProduct(normal1.norm, v21.norm)
                                    Dim point As Vector
                                    ' point is the arc's near (junction) end, the vertex that
                                    ' carries the arc's bulge.
                                    If cakisanVertexIndex = 1 Then
                                        point = point1
                                    Else
                                        point = point2
                                    End If

                                    ' nokEkle becomes True when that near end is already the last
                                    ' vertex in spts.
                                    Dim nokEkle As Boolean = False
                                    If Math.Abs(spts(spts.Count - 1).Location.X - point.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - point.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - point.Z) < 0.0001 Then
                                        nokEkle = True
                                    End If

                                    ' Appends the near end with the signed bulge or, if it is
                                    ' already there, overwrites that vertex's bulge so the segment
                                    ' leaving it becomes this arc.
                                    If nokEkle = False Then
                                        ReDim Preserve spts(sptsI)
                                        spts(sptsI) = Nothing
                                        spts(sptsI).Location = New Vector(point.X, point.Y, point.Z)
                                        If side1.Z > 0 Then
                                            spts(sptsI).Bulge = bulge1
                                        Else
                                            spts(sptsI).Bulge = -bulge1
                                        End If
                                        sptsI += 1

                                    Else
                                        'geometriği değiştirmek için
                                        If side1.Z > 0 Then
                                            spts(sptsI - 1).Bulge = bulge1
                                        Else
                                            spts(sptsI - 1).Bulge = -bulge1
                                        End If
                                    End If
                            End Select


' Jump target for the line case when its near point is already in spts.
gec:

                        End If
                    End While

                End If

                ' Set by the inner walk once it runs out of neighbours.
                If inserted = True Then Exit While

            End While

            If firstEntity Is Nothing = False Then


                ' The last far end, VER, is appended with bulge 0 to finish the vertex list.
                ReDim Preserve spts(sptsI)
                spts(sptsI) = Nothing
                spts(sptsI).Location = VER
                spts(sptsI).Bulge = 0

                'Gid
                Dim GID As Integer = GeometryHelpers.GetGlID()

                Dim closed As Boolean = False

                ' If the final vertex equals the first within 0.0001 on each axis, the chain is a
                ' loop: the duplicate is dropped and the polyline is marked closed. For example, a
                ' square of four lines yields four vertices, not five.
                If Math.Abs(spts(spts.Count - 1).Location.X - spts(0).Location.X) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Y - spts(0).Location.Y) < 0.0001 And Math.Abs(spts(spts.Count - 1).Location.Z - spts(0).Location.Z) < 0.0001 Then
                    ReDim Preserve spts(spts.Count - 2)
                    closed = True
                End If


                ' The new polyline copies its attributes from the start entity and is regenerated
                ' and bounded before being logged as added.
                If firstEntity.Type = 1 Then
                    Dim CizgiObj As Line = firstEntity
                    Dim PolyObj As New PolyLineObj(3, GID, spts, closed, CizgiObj._Layer, CizgiObj._Color, 0, CizgiObj.MyLineType, CizgiObj._LineWeight)
                    PolyObj.regen()
                    PolyObj.regenVertex()
                    PolyObj.BBoxupdate()
                    MainForm.UndoClass.Ekle(PolyObj, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                End If

                If firstEntity.Type = 3 Then

                    Dim PolyObj1 As PolyLineObj = firstEntity
                    Dim PolyObj As New PolyLineObj(3, GID, spts, closed, PolyObj1._Layer, PolyObj1._Color, 0, PolyObj1.MyLineType, PolyObj1._LineWeight)
                    ' A polyline start also passes on its TypeAlt.
                    PolyObj.TypeAlt = PolyObj1.TypeAlt
                    PolyObj.regen()
                    PolyObj.regenVertex()
                    PolyObj.BBoxupdate()
                    MainForm.UndoClass.Ekle(PolyObj, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                End If

                If firstEntity.Type = 44 Then
                    Dim CizgiObj As ArcEntity = firstEntity
                    Dim PolyObj As New PolyLineObj(3, GID, spts, closed, CizgiObj._Layer, CizgiObj._Color, 0, CizgiObj.MyLineType, CizgiObj._LineWeight)
                    PolyObj.regen()
                    PolyObj.regenVertex()
                    PolyObj.BBoxupdate()
                    MainForm.UndoClass.Ekle(PolyObj, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Scans the selection for the first other selected entity (different ID) with an endpoint
    ''' within 0.0001 of pointxy. On a hit it returns True and reports the entity in cakisiyordu and
    ''' the matched end in cakisanVertexIndex. The codes are 1 or 2 for a line's or arc's start or
    ''' end, and 0 or Count-1 for a polyline's first or last vertex. With no hit it returns False
    ''' and leaves both ByRef arguments unchanged.
    ''' </summary>
    Public Function FindNearbyEndpoint(ByVal sourceEntity As Entity, ByVal pointxy As Vector, ByRef cakisiyordu As Entity, ByRef cakisanVertexIndex As Integer) As Boolean
        Dim mytol As Double = 0.0001
        For Each ent In MainForm.activePage.SecilenCizgiler

            Dim objH As GCHandle

            objH = GCHandle.FromIntPtr(ent)
            Dim obj As Entity


            obj = objH.Target

            ' Skipping unselected entities stops the join from reusing consumed ones; sourceEntity
            ' itself is skipped by ID.
            If obj.Selected = True And obj.ID <> sourceEntity.ID Then

                Select Case obj.Type

                    Case 1 'LINE
                        Dim p As Line = obj
                        ' Start is tested before end, and entities are taken in list order, so the
                        ' first match wins.
                        If (p.StartPt - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = 1
                            cakisiyordu = p
                            Return True
                        End If
                        If (p.EndPt - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = 2
                            cakisiyordu = p
                            Return True
                        End If


                    Case 3 'POLYLINE
                        Dim p As PolyLineObj = obj
                        ' Polyline codes are real vertex indexes, unlike the 1/2 codes for lines
                        ' and arcs; the join relies on 0 meaning the first vertex.
                        If (p.Points(0).Location - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = 0
                            cakisiyordu = p
                            Return True
                        End If
                        If (p.Points(p.Points.Count - 1).Location - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = p.Points.Count - 1
                            cakisiyordu = p
                            Return True
                        End If


                    Case 44 'ARC
                        Dim p As ArcEntity = obj
                        ' Arc endpoints are computed the same way as in JoinSelectedEntities, from
                        ' centre, radius and the stored angles.
                        Dim point1 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._StartAngle), p._Radius * Math.Sin(p._StartAngle), 0)
                        Dim point2 As Vector = p.Center + New Vector(p._Radius * Math.Cos(p._EndAngle), p._Radius * Math.Sin(p._EndAngle), 0)


                        If (point1 - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = 1
                            cakisiyordu = p
                            Return True
                        End If
                        If (point2 - pointxy).Lenght < mytol Then
                            cakisanVertexIndex = 2
                            cakisiyordu = p
                            Return True
                        End If

                End Select
            End If
        Next


        Return False
    End Function

    ''' <summary>
    ''' Replaces each selected entity with simpler ones. Polylines become lines, arcs or two-vertex
    ''' width polylines per segment. Circles, arcs, splines, ellipses and the ENH parabola become
    ''' polylines, multilines become one polyline per style element, and hatches and block inserts
    ''' are broken into their parts. Afterwards the selection list is emptied and the drawing list
    ''' and view are refreshed.
    ''' </summary>
    Public Sub ExplodeSelectedToPolylines()


        ' Bumping SiraNo once gives all undo records of this command the same sequence number.
        MainForm.UndoClass.SiraNo += 1
        For Each ent In MainForm.activePage.SecilenCizgiler
            Dim objH As GCHandle
            objH = GCHandle.FromIntPtr(ent)
            Dim obj As Entity
            obj = objH.Target
            If obj.Selected = True Then
                ' The erase record is written before the type is examined, for every selected
                ' entity.
                MainForm.UndoClass.Ekle(obj, Nothing, Nothing, UndoRedoEvent.ErasedObjesi, MainForm.UndoClass.SiraNo)
                Select Case obj.Type
                    Case 3 'POLYLINE
                        Dim p As PolyLineObj = obj
                        For i = 0 To p.Points.Count - 1
                            Dim point1 As Vector = p.Points(i).Location
                            Dim point2 As Vector
                            ' Segment i runs from vertex i to i+1. A closed polyline adds a last
                            ' segment back to vertex 0; an open one stops at its last vertex.
                            If i <> p.Points.Count - 1 Then
                                point2 = p.Points(i + 1).Location
                            ElseIf p.Closed = True Then
                                point2 = p.Points(0).Location
                            Else
                                Exit For
                            End If

                            If p.Points(i).Bulge <> 0 Then
                                Dim mid As New Vector

                                mid.X = (point1.X + point2.X) / 2
                                mid.Y = (point1.Y + point2.Y) / 2
                                Dim sagitta As Double = (Math.Sqrt((point1.X - point2.X) ^ 2 + (point1.Y - point2.Y) ^ 2)) / 2
                                ' Rebuilds the arc through a third point. sagitta holds half the
                                ' chord length, and multiplying it by the bulge gives the arc's
                                ' height above the chord midpoint; e.g. chord (0,0)-(2,0) with
                                ' bulge 1 gives height 1, a semicircle.
                                Dim sagitta2 As Double = sagitta * p.Points(i).Bulge
                                Dim normalU As New Vector(0, 0, 1)
                                Dim u As New Vector
                                u = (point2 - point1).norm
                                Dim vecnormal As New Vector
                                ' vecnormal is perpendicular to the chord in the XY plane, taken
                                ' from crossProduct of the chord direction and the Z axis; sv1 is
                                ' the chord midpoint moved along it by that height.
                                vecnormal = vecnormal.crossProduct(u, normalU)
                                Dim sv1 As New Vector
                                sv1.X = mid.X + sagitta2 * vecnormal.X
                                sv1.Y = mid.Y + sagitta2 * vecnormal.Y
                                Dim arc1 As New ArcEntity
                                ' The point order handed to FindCircleFrom3p follows the bulge
                                ' sign: point1 first for a positive bulge, point2 first for a
                                ' negative one.
                                If p.Points(i).Bulge > 0 Then
                                    arc1.FindCircleFrom3p(point1, sv1, point2)
                                Else
                                    arc1.FindCircleFrom3p(point2, sv1, point1)
                                End If
                                Dim idarc As Integer = GeometryHelpers.GetGlID()
                                ' A new ArcEntity with a fresh GL id and the polyline's layer,
                                ' colour, line type and weight takes the circle found; arc1 is
                                ' only a scratch object.
                                Dim arc As New ArcEntity(44, idarc, arc1.Center, arc1._Radius, arc1._StartAngle, arc1._EndAngle, p._Layer, p._Color, p.MyLineType, p._LineWeight)
                                MainForm.UndoClass.Ekle(arc, arc, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)
                                arc.BBoxupdate()
                                arc.regen()
                                arc1 = Nothing

                            End If

                            If p.Points(i).Bulge = 0 Then

                                ' Straight segments whose start vertex has zero start and end
                                ' width become Line entities; otherwise a two-vertex open polyline
                                ' keeps both vertices' widths.
                                If p.Points(i).StartWidth = 0 And p.Points(i).EndWidth = 0 Then
                                    Dim idline As Integer = GeometryHelpers.GetGlID()
                                    Dim newLine As New Line(point1, point2, 1, idline, p._Layer, p._Color, p.MyLineType, p._LineWeight)
                                    newLine.BBoxupdate()
                                    newLine.regen()
                                    MainForm.UndoClass.Ekle(newLine, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                                Else
                                    Dim points(1) As PolylineVertex
                                    points(0) = Nothing
                                    points(0).Location = New Vector(p.Points(i).Location.X, p.Points(i).Location.Y, p.Points(i).Location.Z)
                                    points(0).StartWidth = p.Points(i).StartWidth
                                    points(0).EndWidth = p.Points(i).EndWidth
                                    points(0).Bulge = 0

                                    ' i1 is the segment's end vertex: the next vertex, vertex 0
                                    ' for a closed polyline's last segment, or -1 when there is
                                    ' none, in which case nothing is built.
                                    Dim i1 As Integer = 0
                                    If i <> p.Points.Count - 1 Then
                                        i1 = i + 1
                                    Else
                                        If p.Closed = True Then
                                            i1 = 0
                                        Else
                                            i1 = -1
                                        End If
                                    End If
                                    If i1 > -1 Then
                                        points(1) = Nothing
                                        points(1).Location = New Vector(p.Points(i1).Location.X, p.Points(i1).Location.Y, p.Points(i1).Location.Z)
                                        points(1).StartWidth = p.Points(i1).StartWidth
                                        points(1).EndWidth = p.Points(i1).EndWidth
                                        points(1).Bulge = 0

                                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                                        Dim polygon As New PolyLineObj(3, idpoly, points, False, p._Layer, p._Color, 0, p.MyLineType, p._LineWeight)
                                        polygon.BBoxupdate()
                                        polygon.regenVertex()
                                        polygon.regen()
                                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                                    End If


                                End If

                            End If
                        Next

                        ' The exploded polyline is removed through its own _Layer reference.
                        p._Layer.CollectionEntities.Remove(p.Handle)


                    Case 4 'CIRCLE
                        Dim p As Circle = obj
                        Dim seg As Double = (2 * Math.PI) / GeometryHelpers.segmentsayisi
                        Dim points(0) As PolylineVertex
                        Dim i As Integer = 0
                        ' The circle is sampled every 2π/segmentsayisi radians from angle 0 as
                        ' straight vertices, and the polyline is marked closed; with segmentsayisi
                        ' 36 a vertex falls every 10 degrees.
                        For ang = 0 To 2 * Math.PI Step seg
                            Dim pt As Vector = p.Center + New Vector(p._radius * Math.Cos(ang), p._radius * Math.Sin(ang), 0)
                            ReDim Preserve points(i)
                            points(i) = Nothing
                            points(i).Location = New Vector(pt.X, pt.Y, pt.Z)
                            points(i).Bulge = 0
                            i += 1
                        Next
                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                        Dim polygon As New PolyLineObj(3, idpoly, points, True, p._Layer, p._Color, False, p.MyLineType, p._LineWeight)
                        polygon.BBoxupdate()
                        polygon.regenVertex()
                        polygon.regen()
                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 44 'ARC
                        Dim p As ArcEntity = obj
                        Dim span As Double = p._EndAngle - p._StartAngle
                        ' span is the sweep from start to end, moved into a positive range when
                        ' the end angle is numerically smaller; e.g. start 5.5 and end 0.5 give a
                        ' span of about 1.283.
                        If span < 0 Then span += 2 * Math.PI
                        Dim seg As Double = span / GeometryHelpers.segmentsayisi
                        Dim points(0) As PolylineVertex
                        Dim i As Integer = 0
                        Dim pt As Vector
                        ' Samples from the start angle in steps of span/segmentsayisi; with
                        ' floating-point steps the last sample can fall just short of the end
                        ' angle.
                        For ang = p._StartAngle To p._StartAngle + span Step seg
                            pt = p.Center + New Vector(p._Radius * Math.Cos(ang), p._Radius * Math.Sin(ang), 0)
                            ReDim Preserve points(i)
                            points(i) = Nothing
                            points(i).Location = New Vector(pt.X, pt.Y, pt.Z)
                            points(i).Bulge = 0
                            i += 1

                        Next
                        pt = p.Center + New Vector(p._Radius * Math.Cos(p._EndAngle), p._Radius * Math.Sin(p._EndAngle), 0)
                        Dim gap As Vector = points(i - 1).Location - pt

                        ' The exact end point is computed separately and appended unless the last
                        ' sample already equals it, so the polyline ends on the arc's end point.
                        If gap.Lenght <> 0 Then
                            ReDim Preserve points(i)
                            points(i) = Nothing
                            points(i).Location = New Vector(pt.X, pt.Y, pt.Z)
                            points(i).Bulge = 0
                            i += 1
                        End If

                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                        Dim polygon As New PolyLineObj(3, idpoly, points, 0, p._Layer, p._Color, 0, p.MyLineType, p._LineWeight)
                        polygon.BBoxupdate()
                        polygon.regenVertex()
                        polygon.regen()
                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                        p._Layer.CollectionEntities.Remove(p.Handle)
                    Case 13 'MULTILINE
                        Dim p As MultiLine = obj
                        ' functionMLine builds and logs one polyline per style element before the
                        ' multiline is removed.
                        functionMLine(p)

                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 14 'SPLINE
                        Dim p As Spline = obj

                        Dim points(0) As PolylineVertex
                        Dim i As Integer = 0

                        ' Splines and ellipses are copied from their vertexler point list as
                        ' straight segments, keeping their _Closed flag.
                        For i1 = 0 To p.vertexler.Count - 1
                            ReDim Preserve points(i)
                            points(i) = Nothing
                            points(i).Location = New Vector(p.vertexler(i1).X, p.vertexler(i1).Y, p.vertexler(i1).Z)
                            points(i).Bulge = 0
                            i += 1
                        Next

                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                        Dim polygon As New PolyLineObj(3, idpoly, points, p._Closed, p._Layer, p._Color, False, p.MyLineType, p._LineWeight)
                        polygon.BBoxupdate()
                        polygon.regenVertex()
                        polygon.regen()
                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)
                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 45 'ELLIPSE
                        Dim p As Ellipse = obj

                        Dim points(0) As PolylineVertex
                        Dim i As Integer = 0

                        For i1 = 0 To p.vertexler.Count - 1
                            ReDim Preserve points(i)
                            points(i) = Nothing
                            points(i).Location = New Vector(p.vertexler(i1).X, p.vertexler(i1).Y, p.vertexler(i1).Z)
                            points(i).Bulge = 0
                            i += 1
                        Next

                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                        Dim polygon As New PolyLineObj(3, idpoly, points, p._Closed, p._Layer, p._Color, False, p.MyLineType, p._LineWeight)
                        polygon.BBoxupdate()
                        polygon.regenVertex()
                        polygon.regen()
                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)
                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 10 'HATCH
                        Dim p As Hatch = obj
                        ' The hatch and its pieces use the command's SiraNo.
                        p.explodeMode = True
                        ' explodeMode is switched on only for the duration of explodeHatch and off
                        ' again before the hatch is removed.
                        p.explodeHatch()
                        p.explodeMode = False
                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 9 'BLOCKINSERT
                        Dim p As BlockInsert = obj
                        ' Each object of the block definition is cloned into the drawing as a new
                        ' entity and then placed by the insert's transform.
                        For Each ent1 In p.blok1.Objects
                            Dim objH1 As GCHandle
                            objH1 = GCHandle.FromIntPtr(ent1)
                            Dim obj1 As Entity
                            obj1 = objH1.Target
                            Dim ent2 As Entity = Nothing

                            obj1.Clone(ent2)


                            Dim yenidenGid As Integer = GeometryHelpers.GetGlID
                            ent2.ID = yenidenGid

                            Dim handleAlloc As New GCHandle
                            ' The clone gets a new GL id and a new GCHandle, whose IntPtr becomes
                            ' its Handle and is added to its layer collection, the same handle
                            ' form the selection and layer lists hold. The handle stays allocated
                            ' after the local copy is cleared.
                            handleAlloc = GCHandle.Alloc(ent2)

                            ent2.Handle = GCHandle.ToIntPtr(handleAlloc)
                            ent2._Layer.CollectionEntities.Add(ent2.Handle)
                            handleAlloc = Nothing

                            ' The order matters: first move from the block's origin to the insert
                            ' origin, then scale and rotate about the insert origin, with Angle.Z
                            ' converted from degrees to radians.
                            ent2.MoveEnd(p.Origin.X - p.blok1.Origin.X, p.Origin.Y - p.blok1.Origin.Y, 0)
                            ent2.ScaleEnd(p.Origin, p.Scale)
                            ent2.RotateEnd(p.Origin, New Vector(0, 0, 1), p.Angle.Z * Math.PI / 180)
                            ent2.BBoxupdate()
                            ent2.regen()
                            MainForm.UndoClass.Ekle(ent2, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                        Next

                        p._Layer.CollectionEntities.Remove(p.Handle)

                    Case 49 'ENH
                        Dim p As Enhsablon = obj
                        ' The values from enhKatSayisiGettir and enhKatUzaklikGettir scale the
                        ' sampled parabola's Y and X.
                        Dim EnhKatSayisi = MainWindow.ENHObj.enhKatSayisiGettir
                        Dim EnhKatUzaklik = MainWindow.ENHObj.enhKatUzaklikGettir

                        Dim ListeParabol As New List(Of PolylineVertex)
                        Dim katYukseklik As Double = p.MaxParabol * 1000000 - p.MinParabol * 1000000

                        For i1 = -500 To 500

                            ' 1001 samples for i1 from -500 to 500 give Y = (MaxParabol*1000*i1² +
                            ' katYukseklik) * EnhKatSayisi, with katYukseklik = (MaxParabol -
                            ' MinParabol)*1e6. i1 = 0 gives Y = katYukseklik * EnhKatSayisi at X
                            ' 0.
                            Dim yukseklik = p.MaxParabol * 1000 * i1 ^ 2 + katYukseklik
                            ' X is i1 * EnhKatUzaklik; both coordinates are narrowed to Single
                            ' before being stored.
                            Dim enhEksen = CType((i1 * EnhKatUzaklik), Single), enhYukseklik = CType((yukseklik * EnhKatSayisi), Single)

                            Dim pt As PolylineVertex
                            pt = Nothing
                            pt.Location = New Vector(enhEksen, enhYukseklik, 0)
                            ListeParabol.Add(pt)

                        Next
                        Dim idpoly As Integer = GeometryHelpers.GetGlID()
                        ' The sample list becomes an open polyline; no bulge is set on its
                        ' vertices.
                        Dim polygon As New PolyLineObj(3, idpoly, ListeParabol.ToArray, False, p._Layer, p._Color, 0, p.MyLineType, p._LineWeight)
                        polygon.BBoxupdate()
                        polygon.regenVertex()
                        polygon.regen()
                        MainForm.UndoClass.Ekle(polygon, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

                        p._Layer.CollectionEntities.Remove(p.Handle)
                End Select

            End If
        Next

        ' The selection list is emptied, then the drawing list, the GL view and the saved
        ' background image are refreshed in that order.
        MainForm.activePage.SecilenCizgiler.Clear()
        MainForm.CizimListUpdate(0)
        MainForm.glControlPaint()
        MainForm.savebackgroundimage()

    End Sub

    ''' <summary>
    ''' Builds one offset polyline per multiline style element. Each vertex sits at the element's
    ''' offset along the segment direction rotated +90° about Z, which is the left side for a
    ''' positive offset. Open ends get a single offset point, and each corner gets the intersection
    ''' of the two adjacent offset segments. A closed multiline gives a closed polyline whose
    ''' corners include those at its first and last points.
    ''' </summary>
    Private Sub functionMLine(ByVal tempORGobject As MultiLine)

        Dim points1(0) As PolylineVertex
        Dim sayi1 As Integer = 0

        For index2 = 0 To tempORGobject.mlStyle.Elements.Count - 1

            Dim element As MultiLineElement = tempORGobject.mlStyle.Elements(index2)
            ' Vertices is rebuilt for each element; slot 0 is a placeholder, and the output is
            ' read from slots 1 to i.
            Vertices = New Vector(0) {}
            Dim i As Integer
            Dim offset As Double
            offset = element.offset


            ' Open start: the first point is shifted by offset along the first segment's normal;
            ' e.g. path (0,0)→(10,0) with offset 1 gives (0,1).
            If tempORGobject._closed = False Then
                i = Vertices.Count
                ReDim Preserve Vertices(i)
                Vertices(i) = Nothing

                Dim ilk As Vector = tempORGobject.Points(0).Location
                Dim ikinci As Vector = tempORGobject.Points(1).Location

                Dim vektor1 As New Vector
                vektor1 = ikinci - ilk
                Dim ok1 As Vector = vektor1.norm

                'dikleri bulun
                ok1 = RotateVectorAroundAxis(ok1, New Vector(0, 0, 1), Math.PI / 2)

                ok1 = ok1 * offset + ilk
                'dikleri offset mesafesinde kaydir
                'i. noktadan gececek yeni bir hat olusturun

                Vertices(1) = New Vector(ok1.X, ok1.Y, ok1.Z)



            Else
                i = Vertices.Count
                ReDim Preserve Vertices(i)
                Vertices(i) = Nothing
                Dim son As Vector = tempORGobject.Points(tempORGobject.Points.Count - 1).Location
                Dim ilk As Vector = tempORGobject.Points(0).Location
                Dim ikinci As Vector = tempORGobject.Points(1).Location

                Dim vektor1 As New Vector
                vektor1 = ilk - son
                Dim ok1 As Vector = vektor1.norm

                ok1 = RotateVectorAroundAxis(ok1, New Vector(0, 0, 1), Math.PI / 2)

                Dim point3 As Vector = ok1 * offset + son
                Dim point4 As Vector = ok1 * offset + ilk

                vektor1 = ikinci - ilk
                Dim ok2 As Vector = vektor1.norm
                ok2 = RotateVectorAroundAxis(ok2, New Vector(0, 0, 1), Math.PI / 2)
                Dim point5 As Vector = ok2 * offset + ilk
                Dim point6 As Vector = ok2 * offset + ikinci

                Dim cretpoint As New Vector

                ' Closed start: the corner at point 0 is where the offset of the closing segment
                ' (last→first) meets the offset of the first segment. If
                ' intersection_line_line_no_bbox returns False, the slot keeps the value it was
                ' reset to.
                If GeometryHelpers.intersection_line_line_no_bbox(point3, point4, point5, point6, cretpoint, False) = True Then
                    Vertices(i) = cretpoint
                End If


            End If

            ' Interior corners: for each point with a previous and a next point, the offset copies
            ' of the incoming and outgoing segments are intersected. For example, path
            ' (0,0)→(10,0)→(10,10) with offset 1 gives the corner (9,1).
            For index3 = 1 To tempORGobject.Points.Count - 2
                'orjinal obje noktalarindan gidilir ve ara noktalar olusturulur.
                'her bir noktadan herhangi bir aci ve verilen offset uzaklikta yeni noktalar olusturulur.

                i = Vertices.Count
                ReDim Preserve Vertices(i)
                Vertices(i) = Nothing
                Dim ilk As Vector = tempORGobject.Points(index3 - 1).Location
                Dim orta As Vector = tempORGobject.Points(index3).Location
                Dim son As Vector = tempORGobject.Points(index3 + 1).Location

                Dim vektor1 As New Vector
                vektor1 = orta - ilk
                Dim ok1 As Vector = vektor1.norm

                'dikleri bulun
                ok1 = RotateVectorAroundAxis(ok1, New Vector(0, 0, 1), Math.PI / 2)

                Dim point1 As Vector = ok1 * offset + ilk
                Dim point2 As Vector = ok1 * offset + orta

                'Bisector verilen bir aci icerisinde verilen bir noktadan gecen yeni bir hat olusturur.

                vektor1 = son - orta
                Dim ok2 As Vector = vektor1.norm
                ok2 = RotateVectorAroundAxis(ok2, New Vector(0, 0, 1), Math.PI / 2)


                Dim point3 As Vector = ok2 * offset + orta
                Dim point4 As Vector = ok2 * offset + son

                Dim cretpoint As New Vector
                Dim par As Boolean = False
                If GeometryHelpers.intersection_line_line_no_bbox(point1, point2, point3, point4, cretpoint, par) = True Then
                    Vertices(i) = cretpoint
                End If
            Next

            If tempORGobject._closed = False Then

                Dim cretpoint As New Vector
                Dim ilk As Vector = tempORGobject.Points(tempORGobject.Points.Count - 2).Location
                Dim son As Vector = tempORGobject.Points(tempORGobject.Points.Count - 1).Location
                Dim vektor1 As New Vector
                vektor1 = son - ilk
                cretpoint = vektor1.norm

                cretpoint = RotateVectorAroundAxis(cretpoint, New Vector(0, 0, 1), Math.PI / 2)
                ' Open end: the last point shifted along the last segment's normal.
                Dim point5 As Vector = cretpoint * offset + son
                i = Vertices.Count
                ReDim Preserve Vertices(i)
                Vertices(i) = point5

            Else
                ' Closed end: the corner at the last point, between segment Count-2→Count-1 and
                ' the closing segment back to point 0.
                i = Vertices.Count
                ReDim Preserve Vertices(i)
                Vertices(i) = Nothing
                Dim ilk As Vector = tempORGobject.Points(tempORGobject.Points.Count - 2).Location
                Dim orta As Vector = tempORGobject.Points(tempORGobject.Points.Count - 1).Location
                Dim son As Vector = tempORGobject.Points(0).Location


                Dim vektor1 As New Vector
                vektor1 = orta - ilk
                Dim ok1 As Vector = vektor1.norm

                'dikleri bulun
                ok1 = RotateVectorAroundAxis(ok1, New Vector(0, 0, 1), Math.PI / 2)

                Dim point1 As Vector = ok1 * offset + ilk
                Dim point2 As Vector = ok1 * offset + orta

                'Bisector verilen bir aci icerisinde verilen bir noktadan gecen yeni bir hat olusturur.

                vektor1 = son - orta
                Dim ok2 As Vector = vektor1.norm
                ok2 = RotateVectorAroundAxis(ok2, New Vector(0, 0, 1), Math.PI / 2)


                Dim point3 As Vector = ok2 * offset + orta
                Dim point4 As Vector = ok2 * offset + son

                Dim cretpoint As New Vector
                Dim par As Boolean = False
                If GeometryHelpers.intersection_line_line_no_bbox(point1, point2, point3, point4, cretpoint, par) = True Then
                    Vertices(i) = cretpoint
                End If
            End If

            points1 = New PolylineVertex(0) {}
            sayi1 = 0

            ' Slots 1..i are copied into points1 as straight vertices; i is the last filled index,
            ' giving one vertex per multiline point.
            For ind = 1 To i

                ReDim Preserve points1(sayi1)
                points1(sayi1) = Nothing
                points1(sayi1).Location = New Vector(Vertices(ind).X, Vertices(ind).Y, Vertices(ind).Z)
                points1(sayi1).Bulge = 0
                sayi1 = sayi1 + 1

            Next

            Dim idpoly As Integer = GeometryHelpers.GetGlID()
            Dim _closed As Boolean = False
            If tempORGobject._closed = True Then
                _closed = True
            End If
            ' Each element's polyline uses the multiline's layer, colour, line type and weight and
            ' is logged as added under the current SiraNo.
            Dim polyline As New PolyLineObj(3, idpoly, points1, _closed, tempORGobject._Layer, tempORGobject._Color, False, tempORGobject.MyLineType, tempORGobject._LineWeight)
            polyline.BBoxupdate()
            polyline.regenVertex()
            polyline.regen()
            MainForm.UndoClass.Ekle(polyline, Nothing, Nothing, UndoRedoEvent.EklenmisObje, MainForm.UndoClass.SiraNo)

        Next

    End Sub

    ''' <summary>
    ''' Rotates v1 by teta radians about an axis through the origin, using the expanded axis-angle
    ''' rotation formula. There is no division by the axis length, so axis must be a unit vector.
    ''' The callers here pass (0,0,1) and π/2, which turns (x,y,z) into about (-y,x,z).
    ''' </summary>
    Public Function RotateVectorAroundAxis(ByVal v1 As Vector, ByVal axis As Vector, ByVal teta As Double) As Vector

        Dim rotated As Vector = New Vector
        Dim p As Double = v1.X, q As Double = v1.Y, r As Double = v1.Z
        Dim uu As Double = axis.X, v As Double = axis.Y, w As Double = axis.Z

        ' These products supply the dot-product terms (ux+vy+wz is axis·v1) and, paired as wy and
        ' vz, the cross-product terms.
        Dim ux As Double = uu * p, uy As Double = uu * q, uz As Double = uu * r
        Dim vx As Double = v * p, vy As Double = v * q, vz As Double = v * r
        Dim wx As Double = w * p, wy As Double = w * q, wz As Double = w * r
        Dim sinT As Double = Math.Sin(teta), cosT As Double = Math.Cos(teta)


        ' Each component is the axis component times (axis·v1), plus the part of v1 perpendicular
        ' to the axis times cos teta, plus the matching component of axis×v1 times sin teta.
        rotated.X = uu * (ux + vy + wz) + (p * (v * v + w * w) - uu * (vy + wz)) * cosT + (-wy + vz) * sinT
        rotated.Y = v * (ux + vy + wz) + (q * (uu * uu + w * w) - v * (ux + wz)) * cosT + (wx - uz) * sinT

        rotated.Z = w * (ux + vy + wz) + (r * (uu * uu + v * v) - w * (ux + vy)) * cosT + (-vx + uy) * sinT

        Return rotated
    End Function

End Module
End Namespace
