' Implements chamfer editing for drawing entities: it cuts the corner where two picked segments
' meet with a short straight line, or cuts every eligible corner of one polyline.
' ChamferSelectedLines reads the two picks from FilletCommand.SelectedObjects. It turns each pick
' into a line, either the picked Line entity itself or a temporary Line copied from the picked
' polyline segment. It then finds their corner, adds the chamfer line and, in mode 0, trims,
' extends or splits the originals. When both picks are adjacent segments of one polyline it hands
' off to ChamferSegmentPair, which rewrites that polyline's vertex list in place, as
' ChamferAllCorners does for all corners. Distances come from GeometryHelpers.ChamferLenght1 and
' ChamferLenght2, and each command increments UndoClass.SiraNo before recording its changes
' through UndoClass.Ekle.
Imports ObjLib
Imports App.Resources
Namespace App
Module ChamferCommands

    ''' <summary>
    ''' Passes the given object straight to GeometryHelpers.ChamferTabPageAdd; nothing else is done
    ''' here.
    ''' </summary>
    Public Sub AddChamferTab(w As Object)
        GeometryHelpers.ChamferTabPageAdd(w)
    End Sub
    ''' <summary>
    ''' Chamfers the corner between the two entities held in FilletCommand.SelectedObjects. The
    ''' first pick's distance is ChamferLenght1 and the second pick's distance is ChamferLenght2,
    ''' each measured from the corner toward the point where that entity was picked.
    ''' </summary>
    Sub ChamferSelectedLines()
        ' Every Ekle call made below passes this same SiraNo value. The delegated
        ' ChamferSegmentPair path increments it once more.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        ' SelectedObjects is read at indexes 1 and 2, so the first and second picks must already
        ' be stored there.
        Dim secilObje As FilletSecilenObj = FilletCommand.SelectedObjects(1)
        Dim secilObje2 As FilletSecilenObj = FilletCommand.SelectedObjects(2)
        Dim Obje1 As ObjLib.Entity = secilObje.SelectedObject
        Dim Obje2 As ObjLib.Entity = secilObje2.SelectedObject
        Dim VPoint1 As Vector = secilObje.PickPoint
        Dim VPoint2 As Vector = secilObje2.PickPoint
        ' Starts as a blank Line. For a polyline pick it gets the end points of the picked
        ' segment, and for a Line pick it is replaced by the entity itself.
        Dim LineObject1 As Line = New Line
        Dim LineObject2 As Line = New Line
        Select Case Obje1.Type
            Case obToolsLIB.obTypes.Line
                LineObject1 = FilletCommand.SelectedObjects(1).SelectedObject
            ' Segment YakinSegment runs from that vertex to the next one. For the last vertex it
            ' wraps to vertex 0, which is the closing segment, e.g. segment 3 of a 4-vertex
            ' polyline runs from vertex 3 to vertex 0.
            Case obToolsLIB.obTypes.PolyLine
                Dim plObj As PolyLineObj = secilObje.SelectedObject
                LineObject1.StartPt = plObj.Points(secilObje.YakinSegment).Location
                If Not secilObje.YakinSegment = plObj.Points.Count - 1 Then
                    LineObject1.EndPt = plObj.Points(secilObje.YakinSegment + 1).Location
                Else
                    LineObject1.EndPt = plObj.Points(0).Location
                End If
        End Select


        Select Case Obje2.Type
            Case obToolsLIB.obTypes.Line
                LineObject2 = secilObje2.SelectedObject
            Case obToolsLIB.obTypes.PolyLine
                Dim plObj As PolyLineObj = secilObje2.SelectedObject
                LineObject2.StartPt = plObj.Points(secilObje2.YakinSegment).Location
                If Not secilObje2.YakinSegment = plObj.Points.Count - 1 Then
                    LineObject2.EndPt = plObj.Points(secilObje2.YakinSegment + 1).Location
                Else
                    LineObject2.EndPt = plObj.Points(0).Location
                End If
        End Select
        ' Both lines get fresh bounding boxes here, because the mode 0 branch below reads
        ' BOundingBox to decide between splitting and trimming.
        LineObject1.BBoxupdate()
        LineObject2.BBoxupdate()
        LineObject1.regen()
        LineObject2.regen()
        Dim iVertex1 As Integer = secilObje.YakinSegment
        Dim iVertex2 As Integer = secilObje2.YakinSegment
        ' Two picks on one polyline whose segment indexes differ by 1 (or by Count-1, as with
        ' segments 0 and 3 of a 4-vertex polyline) share a vertex. ChamferSegmentPair then edits
        ' that single polyline instead of running the general path.
        If secilObje.SelectedObject.Type = obTypes.PolyLine And secilObje2.SelectedObject.Type = obTypes.PolyLine Then
            If secilObje.SelectedObject.ID = secilObje2.SelectedObject.ID Then
                Dim obj1 As PolyLineObj = secilObje.SelectedObject

                If Math.Abs(iVertex1 - iVertex2) = 1 Or Math.Abs(iVertex1 - iVertex2) = obj1.Points.Count - 1 Then
                    ChamferSegmentPair(CType(secilObje.SelectedObject, PolyLineObj), iVertex1, iVertex2)
                    Exit Sub
                End If
            End If
        End If
        Dim vpoint As Vector = New Vector
        ' The chamfer distances are checked against the lengths of the picked segments. A distance
        ' equal to the length still passes, because the test uses a strict greater-than.
        Dim deneme As Vector = LineObject1.StartPt - LineObject1.EndPt
        Dim Lenght As Double = deneme.norm2
        deneme = LineObject2.StartPt - LineObject2.EndPt
        Dim Lenght2 As Double = deneme.norm2
        If GeometryHelpers.ChamferLenght1 > Lenght Or GeometryHelpers.ChamferLenght2 > Lenght2 Then
            ' Returns before the selection option at the end of this method is read.
            MsgBox(GeometryHelpers.GetStr("14"))
            Return
        End If

        Dim bIntersect1 As Boolean
        ' Finds the corner vpoint where the two infinite lines meet. If they do not meet, nothing
        ' is drawn or trimmed.
        If GeometryHelpers.intersection_line_line_no_bbox(LineObject1.StartPt, LineObject1.EndPt, LineObject2.StartPt, LineObject2.EndPt, vpoint, bIntersect1) Then
            ' Each cut point lies on the side of the corner where the user picked. For example,
            ' with the corner at (0,0), a pick at (5,0) and ChamferLenght1 = 2, uu is (1,0) and
            ' Cuu is (2,0).
            Dim u As Vector = VPoint1 - vpoint
            Dim uu As Vector = u.norm
            Dim Cuu As Vector = vpoint + GeometryHelpers.ChamferLenght1 * uu
            ' Cdik and Cdik2 are the unit directions turned 90 degrees about the Z axis, so each
            ' is perpendicular to its line.
            Dim Cdik As Vector = PolylineJoiner.RotateVectorAroundAxis(uu, New Vector(0, 0, 1), Math.PI / 2)

            u = VPoint2 - vpoint
            Dim uu2 As Vector = u.norm
            Dim Cuu2 As Vector = vpoint + GeometryHelpers.ChamferLenght2 * uu2
            Dim Cdik2 As Vector = PolylineJoiner.RotateVectorAroundAxis(uu2, New Vector(0, 0, 1), Math.PI / 2)
            Dim ikinciNokta As New Vector()
            ' The two perpendiculars through Cuu and Cuu2 meet only when the two line directions
            ' are not parallel, and that condition gates all the drawing below.
            If GeometryHelpers.intersection_line_line_no_bbox(Cuu, Cuu + Cdik * 10, Cuu2, Cuu2 + Cdik2 * 10, ikinciNokta, bIntersect1) Then
                Dim glid As Integer = GeometryHelpers.GetGlID()
                If secilObje.SelectedObject.Type = obToolsLIB.obTypes.Line Then
                    Dim lnObj As Line = secilObje.SelectedObject
                    ' The chamfer runs from Cuu to Cuu2 and copies layer, colour, line type and
                    ' weight from the first pick, whether that pick is a Line or a polyline.
                    Dim cizgi As New Line(Cuu, Cuu2, obTypes.Line, glid, lnObj._Layer, lnObj._Color, lnObj.MyLineType, lnObj._LineWeight)
                    RibbonSetup.MainForm.UndoClass.Ekle(cizgi, cizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                Else
                    Dim lnObj As PolyLineObj = secilObje.SelectedObject
                    Dim cizgi As New Line(Cuu, Cuu2, obTypes.Line, glid, lnObj._Layer, lnObj._Color, lnObj.MyLineType, lnObj._LineWeight)
                    RibbonSetup.MainForm.UndoClass.Ekle(cizgi, cizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                End If

                ' Mode 0 also cuts the original geometry back to the chamfer. In any other mode
                ' only the chamfer line is added.
                If GeometryHelpers.ChamferMode = 0 Then
                    ' The box is padded by 0.1 on every side. RectangleF.Contains never reports a
                    ' point inside a box of zero width or height, which is what a horizontal or
                    ' vertical segment has. The padding is tested against the corner to see
                    ' whether it lies on the segment.
                    Dim b1 As RectangleF = New RectangleF(LineObject1.BOundingBox.X - 0.1, LineObject1.BOundingBox.Y - 0.1, LineObject1.BOundingBox.Width + 0.2, LineObject1.BOundingBox.Height + 0.2)
                    Dim ikinciParca As PolyLineObj = Nothing
                    ' The corner lies on the first segment, so the segment crosses the second line
                    ' and is split there. If the corner lies outside the segment, the else branch
                    ' moves the nearer end instead.
                    If b1.Contains(New PointF(vpoint.X, vpoint.Y)) Then
                        ' A zero ID is treated as a segment copied from a polyline: the selection
                        ' is cast back to PolyLineObj and the polyline itself is split.
                        If LineObject1.ID = 0 Then
                            Dim polObj As PolyLineObj = secilObje.SelectedObject
                            Dim tsft As New PolyLineObj
                            ' tsft keeps the pre-edit vertices for the Modify record written after
                            ' the split.
                            polObj.Clone(tsft)
                            Dim WillDrawEdges As Integer = iVertex1
                            Dim yeniVertexler(0) As PolylineVertex
                            Dim vertexIndex As Integer = 0
                            ' Compares the segment's start vertex with Cuu and with the corner to
                            ' find which side of the corner was picked.
                            Dim d1 As Vector = polObj.Points(WillDrawEdges).Location - Cuu
                            Dim uz1 As Double = d1.norm2()
                            d1 = polObj.Points(WillDrawEdges).Location - vpoint
                            Dim uz2 As Double = d1.norm2()
                            ' The first piece keeps vertices 0 through the segment's start vertex
                            ' at their original indexes, so later index arithmetic on the first
                            ' piece is unchanged.
                            For i As Integer = 0 To WillDrawEdges
                                ReDim Preserve yeniVertexler(vertexIndex)
                                yeniVertexler(vertexIndex).Location = New Vector()
                                yeniVertexler(vertexIndex).Location = polObj.Points(i).Location
                                yeniVertexler(vertexIndex).Bulge = polObj.Points(i).Bulge
                                vertexIndex += 1
                            Next
                            ReDim Preserve yeniVertexler(vertexIndex)
                            yeniVertexler(vertexIndex).Location = New Vector()
                            ' If the start vertex is nearer Cuu, the first piece ends at Cuu and
                            ' the second begins at the corner. Otherwise the first ends at the
                            ' corner and the second begins at Cuu. In both cases the stretch
                            ' between Cuu and the corner is left out of both pieces.
                            If uz1 < uz2 Then
                                yeniVertexler(vertexIndex).Location = Cuu
                            Else
                                yeniVertexler(vertexIndex).Location = vpoint
                            End If
                            yeniVertexler(vertexIndex).Bulge = 0
                            vertexIndex = 0
                            Dim yayVertexler(vertexIndex) As PolylineVertex
                            yayVertexler(vertexIndex).Location = New Vector()
                            If uz1 < uz2 Then
                                yayVertexler(vertexIndex).Location = vpoint
                            Else
                                yayVertexler(vertexIndex).Location = Cuu
                            End If
                            yayVertexler(vertexIndex).Bulge = 0
                            vertexIndex += 1
                            ' The second piece continues with the vertices after the picked
                            ' segment. Its index 0 is the cut point, so original vertex k lands at
                            ' index k - iVertex1.
                            For i As Integer = WillDrawEdges + 1 To polObj.Points.Count - 1
                                ReDim Preserve yayVertexler(vertexIndex)
                                yayVertexler(vertexIndex).Location = New Vector()
                                yayVertexler(vertexIndex).Location = polObj.Points(i).Location
                                yayVertexler(vertexIndex).Bulge = polObj.Points(i).Bulge
                                vertexIndex += 1
                            Next
                            ' For a closed polyline the second piece also ends at vertex 0, so the
                            ' closing segment survives after Closed is cleared.
                            If polObj.Closed Then
                                ReDim Preserve yayVertexler(vertexIndex)
                                yayVertexler(vertexIndex).Location = New Vector()
                                yayVertexler(vertexIndex).Location = polObj.Points(0).Location
                                yayVertexler(vertexIndex).Bulge = polObj.Points(0).Bulge
                            End If
                            ' The original polyline becomes the first, open piece. The second
                            ' piece is created as a new entity with its own GL ID.
                            polObj.Points = yeniVertexler
                            polObj.Closed = False
                            polObj.BBoxupdate()
                            polObj.regenVertex()
                            polObj.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(tsft, polObj, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
                            glid = GeometryHelpers.GetGlID()
                            Dim drw As PolyLineObj = New PolyLineObj(obTypes.PolyLine, glid, yayVertexler, False, polObj._Layer, polObj._Color, False, polObj.MyLineType, polObj._LineWeight)
                            RibbonSetup.MainForm.UndoClass.Ekle(drw, drw, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                            ' Remembered so that, when the second pick is a later segment of this
                            ' same polyline, it is edited in this new piece.
                            ikinciParca = drw
                        End If
                        If LineObject1.ID <> 0 Then
                            ' For a real Line, whichever end lies nearer Cuu than the corner is on
                            ' the picked side.
                            Dim uz As Vector = LineObject1.StartPt - Cuu
                            Dim uzlk1 As Double = uz.norm2()
                            uz = LineObject1.StartPt - vpoint
                            Dim uzlk2 As Double = uz.norm2
                            If uzlk1 < uzlk2 Then
                                glid = GeometryHelpers.GetGlID()
                                Dim yeniCizgi As Line = New Line(vpoint, LineObject1.EndPt, obToolsLIB.obTypes.Line, glid, LineObject1._Layer, LineObject1._Color, LineObject1.MyLineType, LineObject1._LineWeight)
                                ' The part beyond the corner becomes a new line from the corner to
                                ' the far end. The original line is then cut back to Cuu.
                                RibbonSetup.MainForm.UndoClass.Ekle(yeniCizgi, yeniCizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                                ' The undo entry stores the offset Cuu minus the current end
                                ' point, so it must be written before EndPt is changed.
                                RibbonSetup.MainForm.UndoClass.Ekle(LineObject1, Cuu - LineObject1.EndPt, Nothing, UndoRedoEvent.EndPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                                LineObject1.EndPt = Cuu
                            Else
                                glid = GeometryHelpers.GetGlID()
                                Dim yeniCizgi As Line = New Line(LineObject1.StartPt, vpoint, obToolsLIB.obTypes.Line, glid, LineObject1._Layer, LineObject1._Color, LineObject1.MyLineType, LineObject1._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(yeniCizgi, yeniCizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(LineObject1, Cuu - LineObject1.StartPt, Nothing, UndoRedoEvent.StartPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                                LineObject1.StartPt = Cuu
                            End If
                            LineObject1.BBoxupdate()
                            LineObject1.regen()
                        End If
                    Else
                        ' The corner lies off the segment, so the end nearer the corner is moved
                        ' to Cuu. This trims the segment if it overshoots the corner and extends
                        ' it if it stops short.
                        Dim uz As Vector = LineObject1.StartPt - vpoint
                        Dim uzlk1 As Double = uz.norm2()
                        uz = LineObject1.EndPt - vpoint
                        Dim uzlk2 As Double = uz.norm2
                        If uzlk1 < uzlk2 Then
                            ' Only real lines get an end-point undo record here. A polyline
                            ' segment is recorded below as a Modify of the whole polyline.
                            If LineObject1.ID <> 0 Then RibbonSetup.MainForm.UndoClass.Ekle(LineObject1, Cuu - LineObject1.StartPt, Nothing, UndoRedoEvent.StartPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                            LineObject1.StartPt = Cuu
                        Else
                            If LineObject1.ID <> 0 Then RibbonSetup.MainForm.UndoClass.Ekle(LineObject1, Cuu - LineObject1.EndPt, Nothing, UndoRedoEvent.EndPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                            LineObject1.EndPt = Cuu
                        End If
                        LineObject1.BBoxupdate()
                        LineObject1.regen()
                        If LineObject1.ID = 0 Then
                            Dim polObj As PolyLineObj = secilObje.SelectedObject
                            Dim tsft As New PolyLineObj
                            polObj.Clone(tsft)
                            ' The polyline vertex to move is the segment's start vertex, or its
                            ' end vertex when the end was nearer the corner. The Mod wraps the
                            ' closing segment, e.g. segment 3 of 4 vertices ends at vertex (3+1)
                            ' Mod 4 = 0.
                            Dim iUc As Integer = iVertex1
                            If uzlk1 >= uzlk2 Then iUc = (iVertex1 + 1) Mod polObj.Points.Count
                            ' Edits a copy of the vertex array and assigns it back. The moved
                            ' vertex keeps its original bulge.
                            Dim noktalar() As PolylineVertex = CType(polObj.Points.Clone(), PolylineVertex())
                            Dim vtx As PolylineVertex = New PolylineVertex
                            vtx.Location = Cuu
                            vtx.Bulge = noktalar(iUc).Bulge
                            noktalar(iUc) = vtx
                            polObj.Points = noktalar
                            polObj.BBoxupdate()
                            polObj.regenVertex()
                            polObj.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(tsft, polObj, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                    End If

                    ' The second pick is handled the same way as the first, using Cuu2, iVertex2
                    ' and ChamferLenght2.
                    Dim b2 As RectangleF = New RectangleF(LineObject2.BOundingBox.X - 0.1, LineObject2.BOundingBox.Y - 0.1, LineObject2.BOundingBox.Width + 0.2, LineObject2.BOundingBox.Height + 0.2)
                    If b2.Contains(New PointF(vpoint.X, vpoint.Y)) Then
                        If LineObject2.ID = 0 Then
                            Dim polObj As PolyLineObj = secilObje2.SelectedObject
                            Dim WillDrawEdges As Integer = iVertex2
                            ' If the first pick already split this polyline and the second segment
                            ' lies after the first, the second segment now lives in ikinciParca at
                            ' index iVertex2 - iVertex1. For example, picks on segments 1 and 3
                            ' move segment 3 to index 2. An earlier segment keeps its index in the
                            ' first piece.
                            If ikinciParca IsNot Nothing AndAlso secilObje.SelectedObject.ID = polObj.ID AndAlso iVertex2 > iVertex1 Then
                                polObj = ikinciParca
                                WillDrawEdges = iVertex2 - iVertex1
                            End If
                            Dim tsft As New PolyLineObj
                            polObj.Clone(tsft)
                            Dim yeniVertexler(0) As PolylineVertex
                            Dim vertexIndex As Integer = 0
                            Dim d1 As Vector = polObj.Points(WillDrawEdges).Location - Cuu2
                            Dim uz1 As Double = d1.norm2()
                            d1 = polObj.Points(WillDrawEdges).Location - vpoint
                            Dim uz2 As Double = d1.norm2()
                            For i As Integer = 0 To WillDrawEdges
                                ReDim Preserve yeniVertexler(vertexIndex)
                                yeniVertexler(vertexIndex).Location = New Vector()
                                yeniVertexler(vertexIndex).Location = polObj.Points(i).Location
                                yeniVertexler(vertexIndex).Bulge = polObj.Points(i).Bulge
                                vertexIndex += 1
                            Next
                            ReDim Preserve yeniVertexler(vertexIndex)
                            yeniVertexler(vertexIndex).Location = New Vector()
                            If uz1 < uz2 Then
                                yeniVertexler(vertexIndex).Location = Cuu2
                            Else
                                yeniVertexler(vertexIndex).Location = vpoint
                            End If
                            yeniVertexler(vertexIndex).Bulge = 0
                            vertexIndex = 0
                            Dim yayVertexler(vertexIndex) As PolylineVertex
                            yayVertexler(vertexIndex).Location = New Vector()
                            If uz1 < uz2 Then
                                yayVertexler(vertexIndex).Location = vpoint
                            Else
                                yayVertexler(vertexIndex).Location = Cuu2
                            End If
                            yayVertexler(vertexIndex).Bulge = 0
                            vertexIndex += 1
                            For i As Integer = WillDrawEdges + 1 To polObj.Points.Count - 1
                                ReDim Preserve yayVertexler(vertexIndex)
                                yayVertexler(vertexIndex).Location = New Vector()
                                yayVertexler(vertexIndex).Location = polObj.Points(i).Location
                                yayVertexler(vertexIndex).Bulge = polObj.Points(i).Bulge
                                vertexIndex += 1
                            Next
                            If polObj.Closed Then
                                ReDim Preserve yayVertexler(vertexIndex)
                                yayVertexler(vertexIndex).Location = New Vector()
                                yayVertexler(vertexIndex).Location = polObj.Points(0).Location
                                yayVertexler(vertexIndex).Bulge = polObj.Points(0).Bulge
                            End If
                            polObj.Points = yeniVertexler
                            polObj.Closed = False
                            polObj.regenVertex()
                            polObj.BBoxupdate()
                            polObj.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(tsft, polObj, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
                            glid = GeometryHelpers.GetGlID()
                            ' Builds the second piece of the second pick's polyline as a new open
                            ' entity.
                            Dim drw As PolyLineObj = New PolyLineObj(obTypes.PolyLine, glid, yayVertexler, False, polObj._Layer, polObj._Color, False, polObj.MyLineType, polObj._LineWeight)
                            RibbonSetup.MainForm.UndoClass.Ekle(drw, drw, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                        If LineObject2.ID <> 0 Then
                            Dim uz As Vector = LineObject2.StartPt - Cuu2
                            Dim uzlk1 As Double = uz.norm2()
                            uz = LineObject2.StartPt - vpoint
                            Dim uzlk2 As Double = uz.norm2
                            If uzlk1 < uzlk2 Then
                                glid = GeometryHelpers.GetGlID()
                                ' This mirrors the first line: the part past the corner becomes a
                                ' new Line and the original is cut back to Cuu2.
                                Dim yeniCizgi As Line = New Line(vpoint, LineObject2.EndPt, obToolsLIB.obTypes.Line, glid, LineObject2._Layer, LineObject2._Color, LineObject2.MyLineType, LineObject2._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(yeniCizgi, yeniCizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(LineObject2, Cuu2 - LineObject2.EndPt, Nothing, UndoRedoEvent.EndPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                                LineObject2.EndPt = Cuu2
                            Else
                                glid = GeometryHelpers.GetGlID()
                                Dim yeniCizgi As Line = New Line(LineObject2.StartPt, vpoint, obToolsLIB.obTypes.Line, glid, LineObject2._Layer, LineObject2._Color, LineObject2.MyLineType, LineObject2._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(yeniCizgi, yeniCizgi, Nothing, UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(LineObject2, Cuu2 - LineObject2.StartPt, Nothing, UndoRedoEvent.StartPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                                LineObject2.StartPt = Cuu2
                            End If
                            LineObject2.BBoxupdate()
                            LineObject2.regen()
                        End If
                    Else
                        ' The corner lies off the second segment, so its nearer end is moved to
                        ' Cuu2.
                        Dim uz As Vector = LineObject2.StartPt - vpoint
                        Dim uzlk1 As Double = uz.norm2()
                        uz = LineObject2.EndPt - vpoint
                        Dim uzlk2 As Double = uz.norm2
                        If uzlk1 < uzlk2 Then
                            If LineObject2.ID <> 0 Then RibbonSetup.MainForm.UndoClass.Ekle(LineObject2, Cuu2 - LineObject2.StartPt, Nothing, UndoRedoEvent.StartPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                            LineObject2.StartPt = Cuu2
                        Else
                            If LineObject2.ID <> 0 Then RibbonSetup.MainForm.UndoClass.Ekle(LineObject2, Cuu2 - LineObject2.EndPt, Nothing, UndoRedoEvent.EndPt, RibbonSetup.MainForm.UndoClass.SiraNo)
                            LineObject2.EndPt = Cuu2
                        End If
                        LineObject2.BBoxupdate()
                        LineObject2.regen()
                        If LineObject2.ID = 0 Then
                            Dim polObj As PolyLineObj = secilObje2.SelectedObject
                            Dim iUc As Integer = iVertex2
                            ' The end-vertex index wraps with Mod in the same way as for the first
                            ' pick.
                            If uzlk1 >= uzlk2 Then iUc = (iVertex2 + 1) Mod polObj.Points.Count
                            ' Uses the same index shift into ikinciParca as the split case above,
                            ' adding 1 when the end vertex is the one moved.
                            If ikinciParca IsNot Nothing AndAlso secilObje.SelectedObject.ID = polObj.ID AndAlso iVertex2 > iVertex1 Then
                                polObj = ikinciParca
                                iUc = iVertex2 - iVertex1 + If(uzlk1 >= uzlk2, 1, 0)
                            End If
                            Dim tsft As New PolyLineObj
                            polObj.Clone(tsft)
                            Dim noktalar() As PolylineVertex = CType(polObj.Points.Clone(), PolylineVertex())
                            Dim vtx As PolylineVertex = New PolylineVertex
                            vtx.Location = Cuu2
                            vtx.Bulge = noktalar(iUc).Bulge
                            noktalar(iUc) = vtx
                            polObj.Points = noktalar
                            polObj.BBoxupdate()
                            polObj.regenVertex()
                            polObj.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(tsft, polObj, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                    End If
                End If
            End If



        End If
        ' Reads a stored boolean option (default False) with GetSetting. When it is true, the
        ' selection is cancelled after the chamfer. The early return and the ChamferSegmentPair
        ' path skip this.
        If CBool(GetSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString955(), CStr(False))) = True Then
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.secimiptal()
        End If
    End Sub
    ''' <summary>
    ''' Chamfers every corner of the polyline that passes the length and bulge tests by replacing
    ''' the vertex with two points. For example, the square (0,0),(10,0),(10,10),(0,10) with both
    ''' distances 2 becomes an octagon starting (2,0),(8,0),(10,2),(10,8).
    ''' </summary>
    Sub ChamferAllCorners(objPl As PolyLineObj)
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim VPoint1 As Vector
        Dim VPoint2 As Vector
        Dim VPoint3 As Vector
        Dim colPoints As Collection = New Collection
        Dim bbulge As Boolean = False
        ' Neighbours wrap at both ends: vertex 0's previous vertex is the last one, and the last
        ' vertex's next vertex is vertex 0.
        For i As Integer = 0 To objPl.Points.Count - 1
            bbulge = False
            If objPl.Points(i).Bulge <> 0.0 Then
                bbulge = True
            End If
            VPoint1 = objPl.Points(i).Location
            If Not i = objPl.Points.Count - 1 Then
                VPoint2 = objPl.Points(i + 1).Location
            Else
                VPoint2 = objPl.Points(0).Location
            End If
            If Not i = 0 Then
                VPoint3 = objPl.Points(i - 1).Location
            Else
                VPoint3 = objPl.Points(objPl.Points.Count - 1).Location
            End If
            Dim u As Vector = VPoint1 - VPoint2
            Dim Lenght As Double = u.norm2
            u = VPoint1 - VPoint3
            Dim Lenght2 As Double = u.norm2
            ' A vertex is replaced only if ChamferLenght1 is shorter than its outgoing segment,
            ' ChamferLenght2 is shorter than its incoming segment, and the vertex has no bulge.
            ' Any other vertex is copied unchanged.
            If GeometryHelpers.ChamferLenght1 < Lenght And GeometryHelpers.ChamferLenght2 < Lenght2 And bbulge = False Then
                u = VPoint2 - VPoint1
                Dim uu As Vector = u.norm
                ' The first point lies ChamferLenght2 along the outgoing segment. The second lies
                ' ChamferLenght1 before the next vertex, which cuts the next corner from this
                ' side.
                Dim Cuu As Vector = VPoint1 + GeometryHelpers.ChamferLenght2 * uu
                Dim vtx1 As PolylineVertex = New PolylineVertex
                vtx1.Location = New Vector
                vtx1.Location = Cuu
                vtx1.Bulge = 0.0
                colPoints.Add(vtx1)
                Cuu = VPoint2 - GeometryHelpers.ChamferLenght1 * uu
                Dim vtx2 As PolylineVertex = New PolylineVertex
                vtx2.Location = New Vector
                vtx2.Location = Cuu
                vtx2.Bulge = 0.0
                colPoints.Add(vtx2)
            Else
                colPoints.Add(objPl.Points(i))
            End If
        Next
        Dim Obje As PolyLineObj = New PolyLineObj
        ' Cloned before the vertex list is replaced, so Obje holds the pre-edit shape for the undo
        ' record.
        objPl.Clone(Obje)
        ' The Collection is copied into a new array in insertion order. Its vertex count can
        ' exceed the original count by one per chamfered corner.
        objPl.Points = New PolylineVertex(colPoints.Count - 1) {}
        Dim index As Integer = 0
        For Each pl As PolylineVertex In colPoints
            objPl.Points(index) = pl
            index += 1
        Next
        objPl.regenVertex()
        objPl.BBoxupdate()
        objPl.regen()
        colPoints = Nothing
        RibbonSetup.MainForm.UndoClass.Ekle(objPl, Obje, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
    End Sub
    ''' <summary>
    ''' Chamfers the single vertex shared by adjacent segments v1 and v2 of one polyline. The cut on
    ''' segment v1 uses ChamferLenght1 and the cut on segment v2 uses ChamferLenght2.
    ''' </summary>
    Sub ChamferSegmentPair(objPl As PolyLineObj, v1 As Integer, v2 As Integer)
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim secilen As Integer = 0
        Dim VPoint1 As Vector
        Dim VPoint2 As Vector
        Dim VPoint3 As Vector
        ' Segment k runs from vertex k to k+1, so the shared vertex is the larger index. For
        ' example, segments 0 and 1 share vertex 1.
        If v1 < v2 Then
            secilen = v2
        Else
            secilen = v1
        End If
        ' The closing segment Count-1 ends at vertex 0, so segments Count-1 and 0 share vertex 0.
        If secilen = objPl.Points.Count - 1 AndAlso (v1 = 0 Or v2 = 0) Then
            secilen = 0
        End If
        Dim colPoints As Collection = New Collection
        Dim bbulge As Boolean = False

        For i As Integer = 0 To objPl.Points.Count - 1
            bbulge = False
            If objPl.Points(i).Bulge <> 0.0 Then
                bbulge = True
            End If
            VPoint1 = objPl.Points(i).Location
            If Not i = objPl.Points.Count - 1 Then
                VPoint2 = objPl.Points(i + 1).Location
            Else
                VPoint2 = objPl.Points(0).Location
            End If
            If Not i = 0 Then
                VPoint3 = objPl.Points(i - 1).Location
            Else
                VPoint3 = objPl.Points(objPl.Points.Count - 1).Location
            End If
            Dim Hesap As Boolean = False
            ' Only the two picked segments are considered for cutting. Every other vertex is
            ' copied unchanged in the else branch below.
            If i = v1 Or i = v2 Then
                Hesap = True
            Else
                Hesap = False
            End If
            Dim u As Vector = VPoint1 - VPoint2
            Dim Lenght As Double = u.norm2
            u = VPoint1 - VPoint3
            Dim Lenght2 As Double = u.norm2
            ' The same length and bulge test as in ChamferAllCorners is applied to each picked
            ' segment's start vertex. If it fails, that vertex is copied unchanged.
            If GeometryHelpers.ChamferLenght1 < Lenght And GeometryHelpers.ChamferLenght2 < Lenght2 And bbulge = False And Hesap = True Then
                ' This segment starts at the shared vertex, so that vertex is dropped and replaced
                ' by the point chamLenght along this segment.
                If i = secilen Then
                    Dim chamLenght As Double = 0.0
                    If i = v1 Then
                        chamLenght = GeometryHelpers.ChamferLenght1
                    Else
                        chamLenght = GeometryHelpers.ChamferLenght2
                    End If
                    u = VPoint2 - VPoint1
                    Dim uu As Vector = u.norm
                    Dim Cuu As Vector = VPoint1 + chamLenght * uu
                    Dim vtx1 As PolylineVertex = New PolylineVertex
                    vtx1.Location = New Vector
                    vtx1.Location = Cuu
                    vtx1.Bulge = 0.0
                    colPoints.Add(vtx1)
                End If
                ' This segment ends at the shared vertex, so its own start vertex is kept and a
                ' point chamLenght before the shared vertex is added. Example: with vertices
                ' (0,0),(10,0),(10,10), v1 = 0, v2 = 1 and lengths 2 and 3, the result is
                ' (0,0),(8,0),(10,3),(10,10).
                Dim sonraki As Integer = 0
                If Not i = objPl.Points.Count - 1 Then
                    sonraki = i + 1
                Else
                    sonraki = 0
                End If
                If sonraki = secilen Then
                    Dim chamLenght As Double = 0.0
                    If i = v1 Then
                        chamLenght = GeometryHelpers.ChamferLenght1
                    Else
                        chamLenght = GeometryHelpers.ChamferLenght2
                    End If
                    u = VPoint2 - VPoint1
                    Dim uu As Vector = u.norm
                    Dim Cuu As Vector = VPoint2 - chamLenght * uu
                    Dim vtx1 As PolylineVertex = New PolylineVertex
                    vtx1.Location = New Vector
                    vtx1.Location = VPoint1
                    vtx1.Bulge = 0.0
                    colPoints.Add(vtx1)
                    vtx1 = New PolylineVertex
                    vtx1.Location = New Vector
                    vtx1.Location = Cuu
                    vtx1.Bulge = 0.0
                    colPoints.Add(vtx1)
                End If
            Else
                colPoints.Add(objPl.Points(i))
            End If
        Next
        Dim Obje As PolyLineObj = New PolyLineObj
        ' Cloned before the vertex list is replaced, so the undo record gets the pre-edit
        ' vertices.
        objPl.Clone(Obje)
        objPl.Points = New PolylineVertex(colPoints.Count - 1) {}
        Dim index As Integer = 0
        For Each pl As PolylineVertex In colPoints
            objPl.Points(index) = pl
            index += 1
        Next
        objPl.regenVertex()
        objPl.BBoxupdate()
        objPl.regen()
        colPoints = Nothing
        RibbonSetup.MainForm.UndoClass.Ekle(objPl, Obje, Nothing, UndoRedoEvent.Modify, RibbonSetup.MainForm.UndoClass.SiraNo)
    End Sub
End Module
End Namespace
