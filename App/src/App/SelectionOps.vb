' Trims drawing entities by removing the pieces of them that a rectangle covers, and draws those
' pieces with OpenGL. SelectWithinRectangle builds the rectangle from two picked points and
' selects every editable entity it touches. It then walks the pieces in EntityCommands.Dimensions
' and queues into PendingSelectionIds each piece whose midpoint falls inside. TrimSelectedEntities
' reshapes, splits or deletes each owning circle, ellipse, arc, line, ray, construction line or
' polyline so the queued piece disappears, and logs every change under one UndoClass.SiraNo value.
' BuildDisplayList compiles all pieces into a display list, each in a colour derived from its id,
' and DrawHighlight draws one piece thick and grey. Both use Dabase_elipsCiz for elliptical
' pieces.
Option Compare Text

Imports ObjLib
Imports Tao.OpenGl

Namespace App
    Module SelectionOps

        Public ScratchCollection As New Collection
        ''' <summary>
        ''' Holds SecimID values of pieces waiting to be trimmed. SelectWithinRectangle appends to
        ''' it, and TrimSelectedEntities reads the entries and clears the list at its end. Entries
        ''' are looked up in EntityCommands.Dimensions by their ToString, so an id whose piece is no
        ''' longer there is passed over.
        ''' </summary>
        Public PendingSelectionIds As New List(Of Integer)


        ''' <summary>
        ''' Walks PendingSelectionIds in order. For each id still keyed in
        ''' EntityCommands.Dimensions, it changes the owning entity so that piece disappears, then
        ''' refreshes the view and empties the list. Any exception is swallowed. Because the Clear
        ''' call sits inside the Try, the list then keeps its ids, and entities already changed stay
        ''' changed.
        ''' </summary>
        Public Sub TrimSelectedEntities()
            Try

                ' With nothing queued the method leaves before SiraNo is raised, so no undo number
                ' is used up and nothing is redrawn.
                If PendingSelectionIds.Count = 0 Then Exit Sub
                ' SiraNo is raised once per call and passed with every UndoClass.Ekle entry below,
                ' so all adds, deletes and edits made by one trim share one number.
                RibbonSetup.MainForm.UndoClass.SiraNo += 1
                For Each selectionId In PendingSelectionIds

                    ' After an entity is handled, every piece of it leaves Dimensions (below). A
                    ' second queued id on the same entity then fails this test and is skipped, so
                    ' at most one piece per entity is trimmed per call.
                    If EntityCommands.Dimensions.Contains(selectionId.ToString) Then
                        Dim segment = CType(EntityCommands.Dimensions(selectionId.ToString), SegmentlerStr)
                        Dim segments As New Collection
                        Dim sıra As Integer = 0
                        ' Segments are grouped by the same Obje, in Dimensions order, and sıra
                        ' becomes the picked segment's 1-based position in that group. Below,
                        ' position 1 and position segments.Count are treated as the object's two
                        ' ends, and anything between them as an inner piece.
                        For Each v As SegmentlerStr In EntityCommands.Dimensions
                            If segment.Obje Is v.Obje Then
                                ' The key is the piece's SecimID, but sıra is an Integer, so
                                ' segments.Item(sıra) below fetches by 1-based position rather
                                ' than by key.
                                segments.Add(v, v.SecimID)
                                If v.SecimID = segment.SecimID Then sıra = segments.Count
                            End If
                        Next
                        ' Each branch reads the picked piece's ends as points(1) and points(2) of
                        ' a 1-based Collection. The inner Select Case on sıra tries Case 1 before
                        ' Case segments.Count, so an entity with a single piece always takes the
                        ' first-piece path.
                        Select Case segment.Obje.Type

                            Case EntityType.Circle
                                ' A circle has no ends, so it is replaced. GetAngle's result is
                                ' scaled by π/180, so it is taken as degrees from +X, and both
                                ' ends of the picked piece get an angle in radians. The new
                                ' ArcEntity starts at the angle of points(2) and ends at that of
                                ' points(1). For example, a piece from 0.5 to 1.5 rad gives an arc
                                ' starting at 1.5 and ending at 0.5.
                                Dim t = CType(segment.Obje, Circle)
                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Dim alayer = RibbonSetup.MainForm.activePage.LayerCollection(t.Layer)
                                Dim v As Vector = New Vector(1, 0, 0)
                                Dim tmpp As New Vector
                                tmpp = (arc.points(1) - t.Center)
                                Dim angle1 = GeometryHelpers.GetAngle(v, tmpp.norm) * Math.PI / 180

                                Dim v1 As Vector = New Vector(1, 0, 0)
                                Dim tmp As New Vector
                                tmp = (arc.points(2) - t.Center)
                                Dim angle2 = GeometryHelpers.GetAngle(v1, tmp.norm) * Math.PI / 180

                                Dim new_id = GeometryHelpers.GetGlID()
                                ' The new arc takes the circle's centre, radius, layer, colour and
                                ' line type in its constructor. Line type scale and weight are
                                ' copied after, and BBoxupdate and regen run last so bounds and
                                ' geometry follow the final values.
                                Dim newarc As New ArcEntity(2, new_id, t.Center, t._radius, angle2, angle1, t._Layer, t._Color, t.MyLineType, 1)
                                newarc.Selected = True
                                newarc.LinetypeScale = t.LinetypeScale
                                newarc._LineWeight = t._LineWeight
                                newarc._Layer = t._Layer
                                newarc.BBoxupdate()
                                newarc.regen()

                                ' The new arc is logged as Added and selected first. The circle is
                                ' then taken off its layer and out of the selection and logged as
                                ' Deleted, both entries under the same SiraNo.
                                RibbonSetup.MainForm.UndoClass.Ekle(newarc, newarc, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(newarc.Handle)
                                alayer.CollectionEntities.Remove(t.Handle)
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle)
                                RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)

                            ' The picked piece's two ends are turned into parameter angles, and a
                            ' new Ellipse with the same centre, axis and ratio is built from the
                            ' angle of points(2) around to that of points(1), as for the circle,
                            ' so the picked piece goes. The full ellipse then leaves its layer.
                            Case EntityType.Elips
                                Dim t = CType(segment.Obje, Ellipse)
                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Dim alayer = RibbonSetup.MainForm.activePage.LayerCollection(t.Layer)
                                ' cosaxis, the major-axis point's norm, is used only to get the
                                ' axis angle from +X in radians. sin1 and sin2 then hold that
                                ' angle's sine and cosine, which both the Asin formula and the
                                ' side test below use.
                                Dim cosaxis = t.m_MajorAxisPt.norm

                                ' aa is half of the major-axis point's norm2 and b is aa·Ratio·2.
                                ' Only b enters the Asin formulas in this branch.
                                Dim aa = t.m_MajorAxisPt.norm2 / 2
                                Dim b = aa * t.Ratio * 2

                                Dim axis As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), cosaxis) * Math.PI / 180
                                Dim cosaxis1 = axis

                                Dim sin1 As Double = Math.Sin(cosaxis1)
                                Dim sin2 As Double = Math.Cos(cosaxis1)

                                Dim tmp As Vector = arc.points(1) - t.m_center
                                Dim tmp1 As Vector = arc.points(2) - t.m_center

                                ' The denominator −b·(sin² + cos²) reduces to −b. Asin only yields
                                ' [−π/2, π/2], so the branches below use the point's side of the
                                ' centre, in the ellipse's own frame, to put angle3 in [0, 2π).
                                Dim angle3 As Double = Math.Asin((tmp.X * sin1 - tmp.Y * sin2) / (-b * sin1 * sin1 - b * sin2 * sin2))

                                ' Rotating the offset by −axis about Z puts it in the ellipse's
                                ' own frame, so comparing its X with the centre's X tells which
                                ' half the point is on. For example, an Asin result of −0.4
                                ' becomes π + 0.4 ≈ 3.54 on the left half and 2π − 0.4 ≈ 5.88 on
                                ' the right, while +0.4 becomes π − 0.4 ≈ 2.74 on the left and
                                ' stays 0.4 on the right.
                                If (PolylineJoiner.RotateVectorAroundAxis(tmp, New Vector(0, 0, 1), -axis) + t.m_center).X < t.m_center.X Then
                                    If angle3 < 0 Then
                                        angle3 = angle3 * -1
                                        angle3 = Math.PI + angle3
                                    Else

                                        angle3 = Math.PI - angle3
                                    End If
                                Else

                                    If angle3 < 0 Then
                                        angle3 = angle3 * -1
                                        angle3 = Math.PI * 2 - angle3
                                    Else

                                        angle3 = angle3
                                    End If
                                End If

                                Dim angle4 As Double = Math.Asin((tmp1.X * sin1 - tmp1.Y * sin2) / (-b * sin1 * sin1 - b * sin2 * sin2))

                                If (PolylineJoiner.RotateVectorAroundAxis(tmp1, New Vector(0, 0, 1), -axis) + t.m_center).X < t.m_center.X Then
                                    If angle4 < 0 Then
                                        angle4 = angle4 * -1
                                        angle4 = Math.PI + angle4
                                    Else

                                        angle4 = Math.PI - angle4
                                    End If
                                Else

                                    If angle4 < 0 Then
                                        angle4 = angle4 * -1
                                        angle4 = Math.PI * 2 - angle4
                                    Else

                                        angle4 = angle4
                                    End If
                                End If

                                ' angle4 is put in [0, 2π) the same way. The kept arc starts at
                                ' angle4; adding 2π when angle3 falls below it keeps the end at or
                                ' above the start, e.g. 5.78 and 0.3 become 5.78 and 6.58.
                                If angle3 < angle4 Then angle3 += Math.PI * 2

                                Dim ArcStartAngle As Double = angle4
                                Dim ArcEndAngle As Double = angle3

                                Dim newmyid = GeometryHelpers.GetGlID()

                                ' The Ellipse is built as a full 0 to 2π shape and then given the
                                ' computed start and end. regenVertex runs after the angles are
                                ' set so its vertices follow the trimmed range, and bounds and
                                ' drawing are refreshed after that.
                                Dim eka As Ellipse = New Ellipse(New Vector(t.m_center.X, t.m_center.Y, t.m_center.Z), 0, Math.PI * 2, New Vector(t.m_MajorAxisPt.X, t.m_MajorAxisPt.Y, t.m_MajorAxisPt.Z), t.Ratio, t.Type, newmyid, t._Layer, t._Color, t.MyLineType, 1)
                                eka.m_startAngle = ArcStartAngle
                                eka.m_endAngle = ArcEndAngle
                                eka.regenVertex()
                                eka.BBoxupdate()
                                eka.regen()
                                eka.Selected = True
                                eka.MyLineType = t.MyLineType
                                eka.LinetypeScale = t.LinetypeScale
                                eka._LineWeight = t._LineWeight
                                eka._Layer = t._Layer
                                ' The trimmed ellipse is logged as Added and selected before the
                                ' full ellipse leaves its layer and is logged as Deleted, all
                                ' under the same SiraNo.
                                RibbonSetup.MainForm.UndoClass.Ekle(eka, eka, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(eka.Handle)

                                alayer.CollectionEntities.Remove(t.Handle)
                                RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                t = Nothing


                            Case EntityType.Arc
                                Dim t = CType(segment.Obje, ArcEntity)
                                ' When the start is past 2π both angles drop by 2π, keeping the
                                ' span; for example, 6.5 to 7.5 becomes about 0.217 to 1.217. The
                                ' cases below compare _EndAngle with 2π to spot arcs that wrap
                                ' through zero, so this step must come first.
                                If t._StartAngle > 2 * Math.PI Then
                                    t._StartAngle -= 2 * Math.PI
                                    t._EndAngle -= 2 * Math.PI
                                End If
                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Dim alayer = RibbonSetup.MainForm.activePage.LayerCollection(t.Layer)
                                ' sıra picks how the arc changes: the first piece moves the start,
                                ' the last piece moves the end, and an inner piece splits the arc
                                ' in two.
                                Select Case sıra

                                    Case 1

                                        ' First piece picked: the new start is the angle of the
                                        ' piece's far end, points(2). renge is the amount added to
                                        ' _StartAngle, and it is also the value logged for undo.
                                        Dim v As Vector = New Vector(1, 0, 0)
                                        Dim tmp As New Vector
                                        tmp = (arc.points(2) - t.Center)
                                        Dim angle = GeometryHelpers.GetAngle(v, tmp.norm) * Math.PI / 180

                                        Dim renge As Double = 0
                                        ' An end past 2π means the arc wraps through zero, so the
                                        ' new start is kept in that wrapped frame. For example,
                                        ' start 5.5, end 7.0 and angle 0.3 give renge = (6.283 −
                                        ' 5.5) + 0.3 ≈ 1.083, moving the start to about 6.583,
                                        ' that is 0.3 + 2π. Without a wrap, start 0.5 and angle
                                        ' 1.2 give renge 0.7.
                                        If t._EndAngle > 2 * Math.PI Then

                                            If angle >= 0 Then
                                                renge = (2 * Math.PI - t._StartAngle) + angle
                                            Else
                                                renge = t._StartAngle - angle
                                            End If

                                        Else
                                            renge = angle - t._StartAngle
                                        End If
                                        t._StartAngle += renge
                                        ' If less than 0.1 rad separates start and end, the whole
                                        ' arc leaves its layer and the selection and is logged as
                                        ' Deleted. Otherwise it is rebuilt and logged as
                                        ' ArcChanged with 1 and renge in a vector's X.
                                        If Math.Abs(t._StartAngle - t._EndAngle) < 0.1 Then
                                            alayer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            t.regen()
                                            t.BBoxupdate()
                                            t.regen()
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, 1, New Vector(renge, 0, 0), UndoRedoEvent.ArcChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        End If


                                    Case segments.Count
                                        ' Last piece picked: the end moves back to the angle of
                                        ' the piece's near end, points(1), and sonaciclm is new
                                        ' end minus old end. For example, an end of 2.0 and a
                                        ' point at 1.4 rad give −0.6. Since Case 1 is tested
                                        ' first, a single-piece arc never gets here.
                                        Dim v As Vector = New Vector(1, 0, 0)
                                        Dim tmp As New Vector
                                        tmp = (arc.points(1) - t.Center)
                                        ' Unlike the other branches, the angle stays in degrees
                                        ' here and is converted where it is used on the next two
                                        ' lines.
                                        Dim angle = GeometryHelpers.GetAngle(v, tmp.norm)
                                        Dim sonaciclm = (angle * (Math.PI / 180)) - t._EndAngle
                                        t._EndAngle = angle * Math.PI / 180
                                        t.regen()
                                        t.BBoxupdate()
                                        t.regen()
                                        ' The same 0.1 rad test as the first case decides between
                                        ' deleting the arc and logging an ArcChanged entry, here
                                        ' tagged 2 with sonaciclm.
                                        If Math.Abs(t._StartAngle - t._EndAngle) < 0.1 Then
                                            alayer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else

                                            RibbonSetup.MainForm.UndoClass.Ekle(t, 2, New Vector(sonaciclm, 0, 0), UndoRedoEvent.ArcChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        End If


                                    Case Else
                                        ' Inner piece: the arc is split. A new arc runs from the
                                        ' angle of points(2) to the original end, and the original
                                        ' keeps its start but ends at the angle of points(1), so
                                        ' the gap between them is the picked piece. For example,
                                        ' an arc from 0 to 3 rad with a piece from 1 to 1.5 leaves
                                        ' 0 to 1 and 1.5 to 3.
                                        Dim v As Vector = New Vector(1, 0, 0)
                                        Dim tmp As New Vector
                                        tmp = (arc.points(1) - t.Center)
                                        Dim angle1 = GeometryHelpers.GetAngle(v, tmp.norm) * Math.PI / 180
                                        Dim v1 As Vector = New Vector(1, 0, 0)
                                        Dim tmp1 As New Vector
                                        tmp1 = (arc.points(2) - t.Center)
                                        Dim angle2 = GeometryHelpers.GetAngle(v1, tmp1.norm) * Math.PI / 180

                                        Dim arc1 As ArcEntity
                                        arc1 = Nothing
                                        t.Clone(arc1)

                                        Dim nwid = GeometryHelpers.GetGlID()
                                        ' An end at or past 2π is brought below 2π before the new
                                        ' arc takes it as its end angle. The original's end is
                                        ' replaced on the lines after, so it is not affected.
                                        If t._EndAngle >= 2 * Math.PI Then t._EndAngle -= 2 * Math.PI
                                        Dim newarc As New ArcEntity(2, nwid, t.Center, t._Radius, angle2, t._EndAngle, t._Layer, t._Color, t.MyLineType, 1)
                                        newarc.Selected = True
                                        newarc.LinetypeScale = t.LinetypeScale
                                        newarc._LineWeight = t._LineWeight
                                        newarc._Layer = t._Layer
                                        newarc.BBoxupdate()
                                        newarc.regen()
                                        RibbonSetup.MainForm.UndoClass.Ekle(newarc, newarc, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(newarc.Handle)


                                        ' dd, new end minus old, is logged with 2 as ArcChanged,
                                        ' the same form the last-piece case uses for a moved end.
                                        ' The arc is regenerated after logging.
                                        Dim dd = (angle1 - t._EndAngle)
                                        t._EndAngle = angle1
                                        RibbonSetup.MainForm.UndoClass.Ekle(t, 2, New Vector(dd, 0, 0), UndoRedoEvent.ArcChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        t.regen()
                                        t.BBoxupdate()
                                        t.regen()
                                End Select

                            ' Lines are edited in place. Each case compares the picked piece's
                            ' 1-based end points with the line's own ends using a 0.1 length
                            ' tolerance.
                            Case EntityType.Line
                                Dim t = CType(segment.Obje, Line)
                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Select Case sıra
                                    ' First piece: if the piece reaches the line's EndPt it covers
                                    ' the whole line, which is removed and logged as Deleted.
                                    ' Otherwise StartPt moves forward to the piece's far end. The
                                    ' undo entry is logged before the move, so its vector is new
                                    ' start minus the old StartPt.
                                    Case 1
                                        If Math.Abs((arc.points(2) - t.EndPt).Lenght) < 0.1 Then
                                            t._Layer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, 1, arc.points(2) - t.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t.StartPt = arc.points(2)
                                        End If
                                        t.BBoxupdate()
                                        t.regen()
                                    ' Last piece: the mirror of the first case. It matches the
                                    ' piece's start against StartPt and moves EndPt back to
                                    ' points(1), and its undo entry uses 2 where the first case
                                    ' uses 1.
                                    Case segments.Count
                                        If Math.Abs((arc.points(1) - t.StartPt).Lenght) < 0.1 Then
                                            t._Layer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, 2, arc.points(1) - t.EndPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t.EndPt = arc.points(1)
                                        End If
                                        t.BBoxupdate()
                                        t.regen()
                                    Case Else
                                        ' Inner piece: when the piece's two ends give an EK below
                                        ' 0.1, the line is deleted. Otherwise the line is split in
                                        ' two around the piece.
                                        If Math.Abs((arc.points(1) - arc.points(2)).EK) < 0.1 Then
                                            t._Layer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            ' The copy gets a new id and a GCHandle. The handle's
                                            ' IntPtr becomes its Handle and its entry in the
                                            ' layer's CollectionEntities, so layers hold handles
                                            ' rather than the objects.
                                            Dim clone As Line = Nothing
                                            t.Clone(clone)
                                            clone.Selected = False
                                            Dim idd = GeometryHelpers.GetGlID()
                                            clone.ID = idd
                                            Dim clcayi = RibbonSetup.MainForm.activePage.LayerCollection(clone.Layer)
                                            Dim hand1 As New Runtime.InteropServices.GCHandle
                                            hand1 = Runtime.InteropServices.GCHandle.Alloc(clone)
                                            clone.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand1)
                                            clcayi.CollectionEntities.Add(Runtime.InteropServices.GCHandle.ToIntPtr(hand1))
                                            hand1 = Nothing
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(clone.Handle)
                                            RibbonSetup.MainForm.UndoClass.Ekle(clone, clone, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            ' The copy keeps the original start and ends at
                                            ' points(1), and the original now starts at points(2),
                                            ' so only the picked piece is gone. The original's
                                            ' entry is logged before StartPt changes, so its
                                            ' vector is new start minus old.
                                            RibbonSetup.MainForm.UndoClass.Ekle(segment.Obje, 1, arc.points(2) - t.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            clone.EndPt = arc.points(1)
                                            clone.BBoxupdate()
                                            clone.regen()
                                            t.StartPt = arc.points(2)
                                            t.BBoxupdate()
                                            t.regen()

                                        End If

                                End Select

                            Case EntityType.Ray_Line
                                Dim t = CType(segment.Obje, RayLine)

                                ' The ray leaves its layer, and a Line t_with_c from its StartPt
                                ' to StartPt + 10000·b is built with the ray's layer, colour, line
                                ' type and weight. The three trim cases below then run on t_with_c
                                ' exactly as they do for a Line.
                                t._Layer.CollectionEntities.Remove(t.Handle)

                                Dim b = (t.EndPt - t.StartPt).norm
                                Dim c = t.StartPt + 10000 * b
                                Dim itemid = GeometryHelpers.GetGlID()
                                Dim t_with_c As Line = New Line(t.StartPt, c, 0, itemid, t._Layer, t._Color, t.MyLineType, t._LineWeight)

                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Select Case sıra
                                    Case 1
                                        If Math.Abs((arc.points(2) - t_with_c.EndPt).Lenght) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, 1, arc.points(2) - t_with_c.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t_with_c.StartPt = arc.points(2)
                                        End If
                                        t_with_c.BBoxupdate()
                                        t_with_c.regen()
                                    Case segments.Count
                                        If Math.Abs((arc.points(1) - t_with_c.StartPt).Lenght) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, 2, arc.points(1) - t_with_c.EndPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t_with_c.EndPt = arc.points(1)
                                        End If
                                        t_with_c.BBoxupdate()
                                        t_with_c.regen()
                                    Case Else
                                        If Math.Abs((arc.points(1) - arc.points(2)).EK) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            Dim clone As Line = Nothing
                                            t_with_c.Clone(clone)
                                            clone.Selected = False
                                            Dim idd = GeometryHelpers.GetGlID()
                                            clone.ID = idd
                                            Dim clcayi = RibbonSetup.MainForm.activePage.LayerCollection(clone.Layer)
                                            Dim hand1 As New Runtime.InteropServices.GCHandle
                                            hand1 = Runtime.InteropServices.GCHandle.Alloc(clone)
                                            clone.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand1)
                                            clcayi.CollectionEntities.Add(Runtime.InteropServices.GCHandle.ToIntPtr(hand1))
                                            hand1 = Nothing
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(clone.Handle)
                                            RibbonSetup.MainForm.UndoClass.Ekle(clone, clone, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            RibbonSetup.MainForm.UndoClass.Ekle(segment.Obje, 1, arc.points(2) - t_with_c.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            clone.EndPt = arc.points(1)
                                            clone.BBoxupdate()
                                            clone.regen()
                                            t_with_c.StartPt = arc.points(2)
                                            t_with_c.BBoxupdate()
                                            t_with_c.regen()

                                        End If

                                End Select

                            Case EntityType.Const_line
                                Dim t = CType(segment.Obje, ConstLine)

                                ' The construction line leaves its layer, and a Line from StartPt
                                ' − 10000·b to StartPt + 10000·b, reaching the same distance to
                                ' each side, is built for the trim cases below, which match the
                                ' ray's.
                                t._Layer.CollectionEntities.Remove(t.Handle)

                                Dim b = (t.EndPt - t.StartPt).norm
                                Dim a = t.StartPt - 10000 * b
                                Dim c = t.StartPt + 10000 * b
                                Dim itemid = GeometryHelpers.GetGlID()
                                Dim t_with_c As Line = New Line(a, c, 0, itemid, t._Layer, t._Color, t.MyLineType, t._LineWeight)

                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)
                                Select Case sıra
                                    Case 1
                                        If Math.Abs((arc.points(2) - t_with_c.EndPt).Lenght) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, 1, arc.points(2) - t_with_c.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t_with_c.StartPt = arc.points(2)
                                        End If
                                        t_with_c.BBoxupdate()
                                        t_with_c.regen()
                                    Case segments.Count
                                        If Math.Abs((arc.points(1) - t_with_c.StartPt).Lenght) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, 2, arc.points(1) - t_with_c.EndPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            t_with_c.EndPt = arc.points(1)
                                        End If
                                        t_with_c.BBoxupdate()
                                        t_with_c.regen()
                                    Case Else
                                        If Math.Abs((arc.points(1) - arc.points(2)).EK) < 0.1 Then
                                            t_with_c._Layer.CollectionEntities.Remove(t_with_c.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t_with_c.Handle.GetHashCode.ToString)
                                            RibbonSetup.MainForm.UndoClass.Ekle(t_with_c, Nothing, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        Else
                                            Dim clone As Line = Nothing
                                            t_with_c.Clone(clone)
                                            clone.Selected = False
                                            Dim idd = GeometryHelpers.GetGlID()
                                            clone.ID = idd
                                            Dim clcayi = RibbonSetup.MainForm.activePage.LayerCollection(clone.Layer)
                                            Dim hand1 As New Runtime.InteropServices.GCHandle
                                            hand1 = Runtime.InteropServices.GCHandle.Alloc(clone)
                                            clone.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand1)
                                            clcayi.CollectionEntities.Add(Runtime.InteropServices.GCHandle.ToIntPtr(hand1))
                                            hand1 = Nothing
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(clone.Handle)
                                            RibbonSetup.MainForm.UndoClass.Ekle(clone, clone, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            RibbonSetup.MainForm.UndoClass.Ekle(segment.Obje, 1, arc.points(2) - t_with_c.StartPt, UndoRedoEvent.LineVertexChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                                            clone.EndPt = arc.points(1)
                                            clone.BBoxupdate()
                                            clone.regen()
                                            t_with_c.StartPt = arc.points(2)
                                            t_with_c.BBoxupdate()
                                            t_with_c.regen()

                                        End If

                                End Select


                            Case EntityType.Polyline
                                ' The polyline is split around the picked piece. yenipoly takes
                                ' the vertices before the piece and ends at its start, and the
                                ' original t is rewritten to begin at its end. t_clone keeps the
                                ' pre-trim state for the PolylineConverted undo entry.
                                Dim t = CType(segment.Obje, PolyLineObj)
                                Dim t_clone As PolyLineObj = Nothing
                                t.Clone(t_clone)
                                Dim alayer = RibbonSetup.MainForm.activePage.LayerCollection(t.Layer)
                                Dim arc = CType(segments.Item(sıra), SegmentlerStr)

                                Dim yenipoly As PolyLineObj = Nothing
                                t.Clone(yenipoly)

                                yenipoly.Closed = False
                                yenipoly.Selected = True
                                Dim idtmp = GeometryHelpers.GetGlID()
                                yenipoly.ID = idtmp

                                ' yenipoly is registered like the line copies: a GCHandle's IntPtr
                                ' becomes its Handle and goes into the layer and the selection,
                                ' under a fresh id and opened.
                                Dim hand As New Runtime.InteropServices.GCHandle
                                hand = Runtime.InteropServices.GCHandle.Alloc(yenipoly)
                                yenipoly.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand)
                                alayer.CollectionEntities.Add(yenipoly.Handle)
                                hand = Nothing
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(yenipoly.Handle)
                                ' Vertices 0 to PolyLineSegNo are copied, skipping indices past
                                ' t's vertex count, and then the piece's first point is appended.
                                ' For example, PolyLineSegNo 2 on a five-vertex polyline keeps
                                ' vertices 0, 1 and 2 and adds points(1), giving four.
                                yenipoly.Points = New PolylineVertex(arc.PolyLineSegNo) {}
                                For t1 As Integer = 0 To arc.PolyLineSegNo
                                    If t1 < t.Points.Count Then
                                        ReDim Preserve yenipoly.Points(t1)
                                        yenipoly.Points(t1).Location = New Vector(t.Points(t1).Location.X, t.Points(t1).Location.Y, t.Points(t1).Location.Z)
                                    End If
                                Next
                                Dim sonidx = yenipoly.Points.Count
                                ReDim Preserve yenipoly.Points(sonidx)
                                yenipoly.Points(sonidx).Location = arc.points(1)
                                ' A two-vertex result whose points lie within 0.01 of each other
                                ' leaves the layer and the selection and gets no undo entry. Any
                                ' other result is logged as Added.
                                If yenipoly.Points.Count = 2 Then
                                    If Math.Abs((yenipoly.Points(0).Location - yenipoly.Points(1).Location).Lenght) < 0.01 Then
                                        alayer.CollectionEntities.Remove(yenipoly.Handle)
                                        RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(yenipoly.Handle.GetHashCode.ToString)

                                    Else
                                        RibbonSetup.MainForm.UndoClass.Ekle(yenipoly, yenipoly, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)

                                    End If
                                Else
                                    RibbonSetup.MainForm.UndoClass.Ekle(yenipoly, yenipoly, Nothing, UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)
                                End If

                                yenipoly.regenVertex()
                                yenipoly.BBoxupdate()
                                yenipoly.regen()

                                Dim sonloc As Vector
                                ' When the picked piece is not the last, the original becomes the
                                ' part after it. sonloc, the piece's last point (points is
                                ' 1-based, so Count indexes it), becomes that part's first vertex.
                                If sıra < segments.Count Then
                                    sonloc = arc.points(arc.points.Count)
                                    Dim yenipoly2 As PolyLineObj = Nothing
                                    t.Clone(yenipoly2)
                                    yenipoly2.Closed = False
                                    yenipoly2.Points = New PolylineVertex(0) {}
                                    yenipoly2.Points = New PolylineVertex(t.Points.Count - 1 - arc.PolyLineSegNo) {}
                                    yenipoly2.Points(0).Location = sonloc


                                    ' arc now refers to the next piece. Vertices after that
                                    ' piece's PolyLineSegNo are appended, with idxx counting from
                                    ' 1 because slot 0 already holds sonloc.
                                    arc = CType(segments.Item(sıra + 1), SegmentlerStr)
                                    Dim idxx = 0
                                    For t2 = arc.PolyLineSegNo + 1 To t.Points.Count - 1
                                        idxx += 1
                                        ReDim Preserve yenipoly2.Points(idxx)
                                        yenipoly2.Points(idxx).Location = t.Points(t2).Location
                                    Next
                                    ' For a closed polyline the remainder wraps round through
                                    ' vertex 0, which is appended so the opened result still
                                    ' reaches it. If the next piece lies on the closing edge, its
                                    ' points(1) replaces sonloc as the first vertex.
                                    If t.Closed And arc.PolyLineSegNo = t.Points.Count - 1 Then

                                        yenipoly2.Points(0).Location = arc.points(1)
                                        idxx += 1
                                        ReDim Preserve yenipoly2.Points(idxx)
                                        yenipoly2.Points(idxx).Location = t.Points(0).Location

                                    ElseIf t.Closed Then
                                        idxx += 1
                                        ReDim Preserve yenipoly2.Points(idxx)
                                        yenipoly2.Points(idxx).Location = t.Points(0).Location

                                    End If
                                    ' t's vertex array is replaced element by element with
                                    ' yenipoly2's. t is then opened and logged as
                                    ' PolylineConverted with t_clone, unless it has shrunk to two
                                    ' points within 0.01, in which case it only leaves the layer
                                    ' and the selection.
                                    ReDim t.Points(yenipoly2.Points.Count - 1)

                                    For t3 = 0 To yenipoly2.Points.Count - 1
                                        t.Points(t3) = New PolylineVertex
                                        t.Points(t3) = yenipoly2.Points(t3)
                                    Next
                                    If t.Points.Count = 2 Then
                                        If Math.Abs((t.Points(0).Location - t.Points(1).Location).Lenght) < 0.01 Then
                                            alayer.CollectionEntities.Remove(t.Handle)
                                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle.GetHashCode.ToString)
                                        Else

                                            t.Closed = False
                                            RibbonSetup.MainForm.UndoClass.Ekle(t, t_clone, Nothing, UndoRedoEvent.PolylineConverted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                        End If
                                    Else
                                        t.Closed = False
                                        RibbonSetup.MainForm.UndoClass.Ekle(t, t_clone, Nothing, UndoRedoEvent.PolylineConverted, RibbonSetup.MainForm.UndoClass.SiraNo)

                                    End If
                                    t.regenVertex()
                                    t.BBoxupdate()
                                    t.regen()
                                    yenipoly2 = Nothing
                                    t_clone = Nothing
                                End If

                                ' When the last piece is picked nothing follows it, so yenipoly
                                ' already holds everything that remains. The untouched original is
                                ' then removed and logged as Deleted, and it leaves the selection
                                ' only if present.
                                If sıra = segments.Count Then
                                    alayer.CollectionEntities.Remove(t.Handle)
                                    RibbonSetup.MainForm.UndoClass.Ekle(t, t, Nothing, UndoRedoEvent.Deleted, RibbonSetup.MainForm.UndoClass.SiraNo)
                                    If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(t.Handle.GetHashCode.ToString) Then
                                        RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(t.Handle.GetHashCode.ToString)
                                    End If
                                End If
                        End Select

                        ' Every piece of the handled entity leaves Dimensions, so its old geometry
                        ' cannot be trimmed again in this call.
                        For Each value As SegmentlerStr In segments
                            If EntityCommands.Dimensions.Contains(value.SecimID.ToString) Then
                                EntityCommands.Dimensions.Remove(value.SecimID.ToString)
                            End If
                        Next

                        segments = Nothing
                    End If

                Next
                ' After all ids are processed, the selection is collected again and the coloured
                ' display list is rebuilt. Drawing then targets both buffers, and the list, view
                ' and background image are refreshed before the queue is emptied.
                EntityCommands.CollectSelectedEntities()
                BuildDisplayList()
                Gl.glDrawBuffer(Gl.GL_FRONT_AND_BACK)
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
                PendingSelectionIds.Clear()

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Recompiles the display list numbered RibbonSetup.ErrorCodeEmpty from every segment in
        ''' EntityCommands.Dimensions, each drawn in its id colour. GL_COMPILE_AND_EXECUTE also
        ''' draws the list at once. An exception ends the list and is swallowed.
        ''' </summary>
        Public Sub BuildDisplayList()
            Try

                ' The list number is deleted before glNewList reuses it, so pieces that have left
                ' Dimensions do not stay in the compiled list.
                Gl.glDeleteLists(RibbonSetup.ErrorCodeEmpty, 1)

                Gl.glNewList(RibbonSetup.ErrorCodeEmpty, Gl.GL_COMPILE_AND_EXECUTE)
                For Each kk As SegmentlerStr In EntityCommands.Dimensions
                    ' Pieces with no owning object are skipped and leave no colour in the list.
                    If kk.Obje IsNot Nothing Then
                        Gl.glLineWidth(1)
                        ' The colour encodes the id: red is the low byte of 1000000 + SecimID,
                        ' green the next byte and blue the third. For example, SecimID 5 gives
                        ' 1000005 = 0x0F4245, so red 69, green 66 and blue 15. R + 256·G + 65536·B
                        ' − 1000000 gives the id back while the sum stays below 2^24.
                        Dim rgb = (1000000 + kk.SecimID)
                        Dim red As Byte = CType(rgb And 255, Byte)
                        Dim green As Byte = CType(((rgb And 65280) >> 8), Byte)
                        Dim blue As Byte = CType(((rgb And 16711680) >> 16), Byte)
                        Gl.glColor3f(red / 255, green / 255, blue / 255)

                        ' The shape is chosen by kk.Obje.EK. Line kinds draw points(1) to
                        ' points(2) from their Ih, HO and II components, polylines draw all their
                        ' points as one strip, ellipses go to Dabase_elipsCiz, and circles and
                        ' arcs are sampled below.
                        Dim ntt = kk.Obje.EK
                        If ntt = EntityType.Line OrElse ntt = EntityType.Ray_Line OrElse ntt = EntityType.Const_line Then
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3f(CSng(kk.points(1).Ih), CSng(kk.points(1).HO), CSng(kk.points(1).II))
                            Gl.glVertex3f(CSng(kk.points(2).Ih), CSng(kk.points(2).HO), CSng(kk.points(2).II))
                            Gl.glEnd()


                        ElseIf ntt = EntityType.Polyline Then

                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For Each ty As Object In kk.points
                                Gl.glVertex3f(CSng(ty.Ih), CSng(ty.HO), CSng(ty.II))
                            Next
                            Gl.glEnd()


                        ElseIf ntt = EntityType.Elips Then
                            Dabase_elipsCiz(kk)

                        ElseIf ntt = EntityType.Circle OrElse ntt = EntityType.Arc Then

                            Dim ilk = kk.points(1)
                            Dim son = kk.points(kk.points.Count)


                            ' Equal first and last points mark a closed piece. It is drawn as a
                            ' whole circle from the object's Center and Radius, at z = 0, in steps
                            ' of 2π/segmentsayisi.
                            If ilk.X = son.X And ilk.Y = son.Y And ilk.Z = son.Z Then


                                Dim nena = CType(kk.Obje, Circle)
                                Dim segs As Integer = GeometryHelpers.segmentsayisi
                                Dim delta_angle As Double = 2 * Math.PI / segs

                                Dim cx_f = kk.Obje.Center
                                Dim radx_f = kk.Obje.Radius
                                Dim rady_f = kk.Obje.Radius


                                Gl.glBegin(Gl.GL_LINE_STRIP)
                                Dim d As New Vector
                                d = Nothing

                                For angle As Double = 0 To 2 * Math.PI Step delta_angle
                                    d.X = cx_f.Ih + radx_f * Math.Cos(angle)
                                    d.Y = cx_f.HO + rady_f * Math.Sin(angle)
                                    Gl.glVertex3f(d.X, d.Y, 0)

                                Next
                                Gl.glEnd()

                            Else

                                Dim delta_angle As Double
                                Dim nena = TryCast(kk.Obje, ArcEntity)
                                Dim segs As Integer = GeometryHelpers.segmentsayisi
                                Dim cx_f = kk.Obje.Center
                                Dim radx_f = kk.Obje.Radius
                                Dim rady_f = kk.Obje.Radius

                                Dim v As Vector = New Vector(1, 0, 0)
                                Dim tmp As New Vector
                                tmp = (kk.points(1) - kk.Obje.Center)
                                ' Start and end angles come from the piece's first and last
                                ' points, measured from +X about the object's Center, with
                                ' GetAngle's degrees turned into radians.
                                Dim StartAngle = GeometryHelpers.GetAngle(v, tmp.norm) * Math.PI / 180

                                Dim v1 As Vector = New Vector(1, 0, 0)
                                Dim tmp1 As New Vector
                                tmp1 = (kk.points(kk.points.Count) - kk.Obje.Center)
                                Dim EndAngle = GeometryHelpers.GetAngle(v1, tmp1.norm) * Math.PI / 180

                                ' The end is raised by 2π when it is below the start, so the sweep
                                ' runs forward through zero; for example, 5.8 and 0.4 become 5.8
                                ' and about 6.68.
                                If StartAngle > EndAngle Then EndAngle += (2 * Math.PI)

                                ' The step is the span divided by segmentsayisi and again by 2π,
                                ' so there are about segmentsayisi·2π steps whatever the span.
                                ' With 64 and a quarter circle the step is about 0.0039 and there
                                ' are about 402 vertices. The loop can stop short of EndAngle, so
                                ' one more vertex is emitted at EndAngle exactly.
                                delta_angle = (Math.Abs(StartAngle - EndAngle)) / segs / (2 * Math.PI)

                                Gl.glBegin(Gl.GL_LINE_STRIP)


                                Dim t1 As New Vector
                                t1 = Nothing
                                For t As Double = StartAngle To EndAngle Step delta_angle
                                    t1.X = cx_f.Ih + radx_f * Math.Cos(t)
                                    t1.Y = cx_f.HO + rady_f * Math.Sin(t)
                                    Gl.glVertex3f(t1.X, t1.Y, t1.Z)

                                Next
                                t1.X = cx_f.Ih + radx_f * Math.Cos(EndAngle)
                                t1.Y = cx_f.HO + rady_f * Math.Sin(EndAngle)
                                Gl.glVertex3f(t1.X, t1.Y, t1.Z)

                                Gl.glEnd()


                            End If

                        End If

                    End If
                Next
                Gl.glEndList()

            Catch ex As Exception
                Gl.glEndList()
            End Try

        End Sub
        ''' <summary>
        ''' Draws one elliptical piece as a line strip from its points(1) to its points(2). It finds
        ''' their parameter angles with the same Asin formula and half-plane test as the ellipse
        ''' trim, and does nothing when the two offsets differ by less than 0.001 in norm2. It is
        ''' used both inside the display list and by DrawHighlight, so it draws with whatever colour
        ''' and width are current.
        ''' </summary>
        Private Sub Dabase_elipsCiz(ByVal t As SegmentlerStr)
            Dim nena = CType(t.Obje, Ellipse)
            Dim segs As Integer = GeometryHelpers.segmentsayisi
            Dim MajorAxisAsDir As Vector = nena.m_MajorAxisPt.norm
            ' As in the trim, a is half of the major-axis point's norm2 and b is a·Ratio·2. Here
            ' both enter the vertex formula below.
            Dim a As Double = nena.m_MajorAxisPt.norm2 / 2
            Dim b As Double = a * nena.Ratio * 2


            Dim axis As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), MajorAxisAsDir) * Math.PI / 180


            Dim sin1 As Double = Math.Sin(axis)
            Dim sin2 As Double = Math.Cos(axis)
            Dim tmp As Vector = t.points(1) - nena.m_center
            Dim tmp1 As Vector = t.points(2) - nena.m_center
            If (tmp - tmp1).norm2 >= 0.001 Then

                Dim angle3 As Double = Math.Asin((tmp.X * sin1 - tmp.Y * sin2) / (-b * sin1 * sin1 - b * sin2 * sin2))

                If (PolylineJoiner.RotateVectorAroundAxis(tmp, New Vector(0, 0, 1), -axis) + nena.m_center).X < nena.m_center.X Then
                    If angle3 < 0 Then
                        angle3 = angle3 * -1
                        angle3 = Math.PI + angle3
                    Else

                        angle3 = Math.PI - angle3
                    End If
                Else


                    If angle3 < 0 Then
                        angle3 = angle3 * -1
                        angle3 = Math.PI * 2 - angle3
                    Else

                        angle3 = angle3
                    End If
                End If

                Dim angle4 As Double = Math.Asin((tmp1.X * sin1 - tmp1.Y * sin2) / (-b * sin1 * sin1 - b * sin2 * sin2))

                If (PolylineJoiner.RotateVectorAroundAxis(tmp1, New Vector(0, 0, 1), -axis) + nena.m_center).X < nena.m_center.X Then
                    If angle4 < 0 Then
                        angle4 = angle4 * -1
                        angle4 = Math.PI + angle4
                    Else

                        angle4 = Math.PI - angle4
                    End If
                Else


                    If angle4 < 0 Then
                        angle4 = angle4 * -1
                        angle4 = Math.PI * 2 - angle4
                    Else

                        angle4 = angle4
                    End If
                End If

                ' Here angle4 is lifted above angle3, the reverse of the ellipse trim, because the
                ' piece itself is drawn from points(1) to points(2). For example, 5.8 and 0.4 give
                ' a sweep from 5.8 to about 6.68.
                If angle4 < angle3 Then angle4 = angle4 + Math.PI * 2
                Dim ArcStartAngle As Double = angle3
                Dim ArcEndAngle As Double = angle4


                ' As for arcs, the step is the span over segs and 2π, giving about segs·2π
                ' vertices; no extra vertex is emitted at ArcEndAngle after the loop.
                Dim delta_angle As Double = Math.Abs(ArcEndAngle - ArcStartAngle) / segs / (2 * Math.PI)


                Gl.glBegin(Gl.GL_LINE_STRIP)


                ' Each vertex is the centre plus (a·cos T, b·sin T) turned by the axis angle θ: x
                ' = a·cos T·cos θ − b·sin T·sin θ and y = a·cos T·sin θ + b·sin T·cos θ. Cost_1
                ' holds sin T, sint_1 holds cos T, and sin2 holds cos θ.
                For Tminor As Double = ArcStartAngle To ArcEndAngle Step delta_angle
                    Dim Cost_1 As Double = Math.Sin(Tminor)
                    Dim sint_1 As Double = Math.Cos(Tminor)
                    Dim x1 As Double = a * sint_1 * sin2 - b * Cost_1 * sin1
                    Dim y1 As Double = a * sint_1 * sin1 + b * Cost_1 * sin2
                    Dim pt As Vector = nena.m_center + New Vector(x1, y1, 0)
                    Gl.glVertex3f(pt.X, pt.Y, pt.Z)


                Next
                Gl.glEnd()

            End If
        End Sub
        ''' <summary>
        ''' Draws the piece whose SecimID is t in immediate mode, grey at line width 3, without
        ''' touching the compiled display list. An unknown id returns at once, and any exception is
        ''' swallowed. Shapes are chosen by Obje.EK just as in BuildDisplayList.
        ''' </summary>
        Public Sub DrawHighlight(ByVal t As Integer)

            Try

                If Not EntityCommands.Dimensions.Contains(t.ToString) Then Exit Sub

                Gl.glColor3f(0.3, 0.3, 0.3)
                Gl.glLineWidth(3)

                Dim cizgi = CType(EntityCommands.Dimensions.Item(t.ToString), SegmentlerStr)


                Dim notu1 = cizgi.Obje.EK
                If notu1 = EntityType.Line OrElse notu1 = EntityType.Ray_Line OrElse notu1 = EntityType.Const_line OrElse notu1 = EntityType.Const_line Then
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(CSng(cizgi.points(1).Ih), CSng(cizgi.points(1).HO), CSng(cizgi.points(1).II))
                    Gl.glVertex3f(CSng(cizgi.points(2).Ih), CSng(cizgi.points(2).HO), CSng(cizgi.points(2).II))
                    Gl.glEnd()


                ElseIf notu1 = EntityType.Polyline Then
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For Each k As Object In cizgi.points

                        Gl.glVertex3f(CSng(k.Ih), CSng(k.HO), CSng(k.II))
                    Next
                    Gl.glEnd()


                ElseIf notu1 = EntityType.Elips Then
                    Dabase_elipsCiz(cizgi)

                ElseIf notu1 = EntityType.Circle OrElse notu1 = EntityType.Arc Then

                    ' As in BuildDisplayList, equal first and last points mean a whole circle at z
                    ' = 0. Otherwise an arc is swept forward from the first point's angle to the
                    ' last point's angle, with a final vertex at the end angle.
                    Dim ilk = cizgi.points(1)
                    Dim son = cizgi.points(cizgi.points.Count)


                    If ilk.X = son.X And ilk.Y = son.Y And ilk.Z = son.Z Then


                        Dim circleObj = CType(cizgi.Obje, Circle)
                        Dim segs As Integer = GeometryHelpers.segmentsayisi
                        Dim delta_angle As Double = 2 * Math.PI / segs

                        Dim cx_f = cizgi.Obje.Center
                        Dim radx_f = cizgi.Obje.Radius
                        Dim rady_f = cizgi.Obje.Radius


                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        Dim d As New Vector
                        d = Nothing

                        For angle As Double = 0 To 2 * Math.PI Step delta_angle
                            d.X = cx_f.Ih + radx_f * Math.Cos(angle)
                            d.Y = cx_f.HO + rady_f * Math.Sin(angle)
                            Gl.glVertex3f(d.X, d.Y, 0)

                        Next
                        Gl.glEnd()

                    Else

                        Dim delta_angle As Double
                        Dim arcObj = TryCast(cizgi.Obje, ArcEntity)
                        Dim segs As Integer = GeometryHelpers.segmentsayisi
                        Dim cx_f = cizgi.Obje.Center
                        Dim radx_f = cizgi.Obje.Radius
                        Dim rady_f = cizgi.Obje.Radius

                        Dim v As Vector = New Vector(1, 0, 0)
                        Dim tmp As New Vector
                        tmp = (cizgi.points(1) - cizgi.Obje.Center)
                        Dim StartAngle = GeometryHelpers.GetAngle(v, tmp.norm) * Math.PI / 180

                        Dim v1 As Vector = New Vector(1, 0, 0)
                        Dim tmp1 As New Vector
                        tmp1 = (cizgi.points(cizgi.points.Count) - cizgi.Obje.Center)
                        Dim EndAngle = GeometryHelpers.GetAngle(v1, tmp1.norm) * Math.PI / 180

                        If StartAngle > EndAngle Then EndAngle += (2 * Math.PI)

                        delta_angle = (Math.Abs(StartAngle - EndAngle)) / segs / (2 * Math.PI)

                        Gl.glBegin(Gl.GL_LINE_STRIP)


                        Dim t1 As New Vector
                        t1 = Nothing
                        For t2 As Double = StartAngle To EndAngle Step delta_angle
                            t1.X = cx_f.Ih + radx_f * Math.Cos(t2)
                            t1.Y = cx_f.HO + rady_f * Math.Sin(t2)
                            Gl.glVertex3f(t1.X, t1.Y, t1.Z)

                        Next
                        t1.X = cx_f.Ih + radx_f * Math.Cos(EndAngle)
                        t1.Y = cx_f.HO + rady_f * Math.Sin(EndAngle)
                        Gl.glVertex3f(t1.X, t1.Y, t1.Z)

                        Gl.glEnd()


                    End If


                End If

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Trims everything the rectangle between CadPolylinePoints(1) and (2) covers. It selects
        ''' the entities the rectangle touches, collects the selection into pieces, and queues each
        ''' piece whose first two points have their midpoint inside, then calls
        ''' TrimSelectedEntities. The helper lines s0 and s1 sit in the selection throughout and are
        ''' freed at the end.
        ''' </summary>
        Public Sub SelectWithinRectangle()
            Dim p1 As Vector = New Vector
            Dim p2 As Vector = New Vector

            ' p1 gets the smaller and p2 the larger X and Y, whichever order the points were
            ' picked in. For example, (5, 8) and (2, 3) give p1 (2, 3), p2 (5, 8) and a RectangleF
            ' at (2, 3) that is 3 wide and 5 high.
            If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X < RibbonSetup.MainForm.CadPolylinePoints(2).Location.X Then
                p1.X = RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
                p2.X = RibbonSetup.MainForm.CadPolylinePoints(2).Location.X
            Else
                p1.X = RibbonSetup.MainForm.CadPolylinePoints(2).Location.X
                p2.X = RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
            End If
            If RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y < RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y Then
                p1.Y = RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
                p2.Y = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y
            Else
                p1.Y = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y
                p2.Y = RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
            End If
            Dim sr As RectangleF = New RectangleF(p1.X, p1.Y, Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y))

            Dim win As Boolean = True
            ' DrawingMode_alt = 2 turns win off, which changes only which pair of rectangle edges
            ' s0 and s1 lie on.
            If RibbonSetup.MainForm.DrawingMode_alt = 2 Then win = False

            ' The selection is emptied first, so only s0, s1 and the entities found below are in
            ' it when pieces are collected.
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
            Dim s0 As Line = New Line
            s0.Type = EntityType.Line
            ' The ids -1000 and -1001 mark s0 and s1. Each is pinned with a GCHandle so its Handle
            ' can go into SecilenCizgiler the way real entities do.
            s0.ID = -1000

            s0._Layer = RibbonSetup.MainForm.activePage.LayerCollection(LayerColor1())
            ' In win mode s0 is the left edge (x = p1.X) and s1 the right edge (x = p2.X).
            ' Otherwise s0 is the edge at y = p1.Y and s1 the edge at y = p2.Y.
            If win Then
                s0.StartPt = New Vector(p1.X, p2.Y, 0)
                s0.EndPt = New Vector(p1.X, p1.Y, 0)
            Else
                s0.StartPt = New Vector(p1.X, p1.Y, 0)
                s0.EndPt = New Vector(p2.X, p1.Y, 0)
            End If

            s0.BBoxupdate()
            Dim hand5 As New Runtime.InteropServices.GCHandle
            hand5 = Runtime.InteropServices.GCHandle.Alloc(s0)
            s0.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand5)
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(s0.Handle)

            Dim s1 As Line = New Line
            s1.Type = EntityType.Line
            s1.ID = -1001
            s1._Layer = RibbonSetup.MainForm.activePage.LayerCollection(LayerColor1())
            If win Then

                s1.StartPt = New Vector(p2.X, p2.Y, 0)
                s1.EndPt = New Vector(p2.X, p1.Y, 0)
            Else

                s1.StartPt = New Vector(p1.X, p2.Y, 0)
                s1.EndPt = New Vector(p2.X, p2.Y, 0)
            End If
            s1.BBoxupdate()
            hand5 = New Runtime.InteropServices.GCHandle
            hand5 = Runtime.InteropServices.GCHandle.Alloc(s1)
            s1.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(hand5)
            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(s1.Handle)

            Dim item As Entity
            ' Only layers that are visible, not frozen and not locked are searched, and each
            ' stored IntPtr is turned back into its Entity through GCHandle.FromIntPtr. Viewports
            ' are skipped. An entity is taken when its bounding box lies in or crosses the active
            ' viewport's ScreenRect and also crosses sr.
            For Each layer In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If layer.IsVisible And Not layer.isFrozen And Not layer.IsLocked Then

                    For Each t In layer.CollectionEntities
                        Dim nol = Runtime.InteropServices.GCHandle.FromIntPtr(t)
                        item = CType(nol.Target, Entity)
                        If Not item.Type = EntityType.Viewport Then
                            If (RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Contains(item.BOundingBox) Or RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.IntersectsWith(item.BOundingBox)) AndAlso sr.IntersectsWith(item.BOundingBox) Then
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(item.Handle)

                            End If
                        End If
                    Next

                End If
            Next


            EntityCommands.CollectSelectedEntities()
            BuildDisplayList()
            ' Only pieces of selected objects with at least two points are tested, using the
            ' midpoint of points(1) and points(2). RectangleF.Contains counts the left and top
            ' edges but not the right and bottom ones, so with sr at (2, 3), 3 by 5, a midpoint
            ' (2, 4) is queued and (5, 4) is not.
            For Each h As SegmentlerStr In EntityCommands.Dimensions
                If h.Obje IsNot Nothing AndAlso (h.Obje.Selected > 0 And h.points.Count > 1) Then
                    Dim p = (h.points(1) + h.points(2)) / 2
                    Dim a As PointF = New PointF(p.X, p.Y)
                    If sr.Contains(a) Then
                        PendingSelectionIds.Add((h.SecimID))
                    End If
                End If
            Next
            ' Trimming runs while s0 and s1 are still in the selection and still pinned; they are
            ' released only after it returns.
            TrimSelectedEntities()
            sr = New RectangleF
            ' s0 and s1 were never added to a layer; they leave SecilenCizgiler and their two
            ' GCHandles are freed here.
            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(s0.Handle.GetHashCode.ToString) Then
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(s0.Handle.GetHashCode.ToString)
            End If
            If RibbonSetup.MainForm.activePage.SecilenCizgiler.Contains(s1.Handle.GetHashCode.ToString) Then
                RibbonSetup.MainForm.activePage.SecilenCizgiler.Remove(s1.Handle.GetHashCode.ToString)
            End If
            Dim nena As Runtime.InteropServices.GCHandle
            nena = Runtime.InteropServices.GCHandle.FromIntPtr(s0.Handle)
            nena.Free()
            nena = Runtime.InteropServices.GCHandle.FromIntPtr(s1.Handle)
            nena.Free()
            s0 = Nothing
            s1 = Nothing

        End Sub
    End Module
End Namespace
