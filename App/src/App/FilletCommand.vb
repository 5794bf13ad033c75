' Builds fillets between two picked edges: a tangent arc whose tangent points lie
' GeometryHelpers.FilletRadius from the corner, with the edges trimmed or extended to meet it.
' ApplyFillet reads the two picks stored in SelectedObjects and reduces each to a straight
' segment, either a Line or one segment of a PolyLineObj chosen by YakinSegment. When both picks
' are adjacent segments of the same polyline, it hands off to FilletPolylineSegment, which
' rewrites only that shared vertex as a bulged arc. FilletPolylineCorners applies the same vertex
' rewrite to every qualifying corner of a polyline. Each entry point first increments
' UndoClass.SiraNo and tags every undo entry it records with that value, and every geometry edit
' is followed by BBoxupdate and regen on the changed entity.
Imports App.Resources
Imports OpenTK
Imports ObjLib
Imports O = ObjLib

Namespace App
Module FilletCommand
#Region "DeclaresRegion"
    ''' <summary>
    ''' Filled elsewhere with the two picks. ApplyFillet reads items 1 and 2 (Collection indices
    ''' start at 1) as FilletSecilenObj values that carry the picked entity, PickPoint and
    ''' YakinSegment, so the collection must hold at least two such items before ApplyFillet runs.
    ''' </summary>
    Public SelectedObjects As New Collection 'fillet chamfer dialogdan gelen secilen 2 obje
    Public Sub AddFilletTabPage(ByVal w As Object)
        GeometryHelpers.FilletTabPageAdd(w)
    End Sub
    ''' <summary>
    ''' Fillets the two picked edges. It finds their corner, builds an arc tangent to both at points
    ''' FilletRadius from the corner toward each pick, and in FilletMode 0 trims or extends each
    ''' edge to its tangent point, splitting an edge where the corner falls on it.
    ''' </summary>
    Public Sub ApplyFillet()
        ' Incremented once per call, so every undo entry recorded below, including those for split
        ' or trimmed pieces, carries the same SiraNo value.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1

        Dim A As O.FilletSecilenObj = SelectedObjects.Item(1)
        Dim B As O.FilletSecilenObj = SelectedObjects.Item(2)
        Dim A1 As O.Entity = A.SelectedObject
        Dim B1 As O.Entity = B.SelectedObject
        Dim PickPoint1 As O.Vector = A.PickPoint 'fillet geometrisi olusturacak yönü belirlemek için
        Dim PickPoint2 As O.Vector = B.PickPoint 'fillet geometrisi olusturacak yönü belirlemek için
        Dim Line1 As New O.Line
        Dim Line2 As New O.Line
        'seçilen obje line ise seçilen line parçasıdır direk.
        'seçilen obje polyline ise Yakınsegment değişkeni kullanılarak line parçası bulunur.
        'yakınsegment ===> polyline nın kaçıncı parçası
        Select Case A1.Type
            ' Line1 is taken from the selection itself and keeps that entity's ID, while a segment
            ' built from a polyline stays a fresh O.Line; the trimming code below treats ID 0 as
            ' the polyline case.
            Case ObjType.LINE
                Line1 = SelectedObjects.Item(1).SelectedObject
            Case ObjType.POLYLINE
                Dim PL As O.PolyLineObj = A.SelectedObject
                ' The segment runs from vertex YakinSegment to the next vertex. For example,
                ' YakinSegment 2 on a 5-point polyline gives points 2 to 3, while YakinSegment 4
                ' (the last index) takes the closing segment from 4 back to 0.
                Line1.StartPt = PL.Points(A.YakinSegment).Location
                If A.YakinSegment <> PL.Points.Count - 1 Then
                    Line1.EndPt = PL.Points(A.YakinSegment + 1).Location
                Else
                    Line1.EndPt = PL.Points(0).Location 'closed ise
                End If
        End Select
        ' Same reduction for the second pick. For either pick, a type other than LINE or POLYLINE
        ' leaves its segment as the freshly created O.Line.
        Select Case B1.Type
            Case ObjType.LINE
                Line2 = B.SelectedObject
            Case ObjType.POLYLINE
                Dim PL As O.PolyLineObj = B.SelectedObject
                Line2.StartPt = PL.Points(B.YakinSegment).Location
                If B.YakinSegment <> PL.Points.Count - 1 Then
                    Line2.EndPt = PL.Points(B.YakinSegment + 1).Location
                Else
                    Line2.EndPt = PL.Points(0).Location 'closed ise
                End If
        End Select
        ' The bounding boxes must be current because the trimming step builds its containment
        ' rectangles from Line1.BOundingBox and Line2.BOundingBox.
        Line1.BBoxupdate()
        Line2.BBoxupdate()
        Line1.regen()
        Line2.regen()

        ' These segment indices are only read on the polyline paths below; for a plain line they
        ' are not used.
        Dim sgm1 As Integer = A.YakinSegment
        Dim sgm2 As Integer = B.YakinSegment

        ''control & joint
        If A.SelectedObject.Type = ObjType.POLYLINE And B.SelectedObject.Type = ObjType.POLYLINE Then
            Dim pln1 As PolyLineObj = A.SelectedObject
            ' Adjacent means an index difference of 1, or a difference of Count - 1, which pairs
            ' the last segment with segment 0. On 5 points, both 2 and 3 and 0 and 4 qualify. Only
            ' when both picks are the same polyline (same ID) is the corner rounded inside it, and
            ' the general path is skipped.
            If Math.Abs(sgm1 - sgm2) = 1 Or Math.Abs(sgm1 - sgm2) = (pln1.Points.Count - 1) Then
                If A.SelectedObject.ID = B.SelectedObject.ID Then
                    FilletPolylineSegment(A.SelectedObject, sgm1, sgm2)
                    Exit Sub
                End If
            End If
        End If

        Dim intsctn As New O.Vector
        Dim L1_vec As O.Vector
        Dim L2_vec As O.Vector
        ' Lengths of both straight segments; L1_vec is reused as scratch for the second one.
        L1_vec = Line1.StartPt - Line1.EndPt
        Dim Line1_Lenght As Double = L1_vec.norm2
        L1_vec = Line2.StartPt - Line2.EndPt
        Dim Line2_Lenght As Double = L1_vec.norm2
        ' A radius larger than either segment length stops the command with a message before any
        ' geometry or undo entry is created.
        If GeometryHelpers.FilletRadius > Line1_Lenght Or GeometryHelpers.FilletRadius > Line2_Lenght Then
            MsgBox(GeometryHelpers.GetStr(StringTable.GetString984()), MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim intersection_var As Boolean = False
        ' The corner is the intersection of the infinite lines through both segments, not limited
        ' to their extents, so segments that stop short of each other still get a corner. If the
        ' call returns False, nothing further happens.
        If GeometryHelpers.intersection_line_line_no_bbox(Line1.StartPt, Line1.EndPt, Line2.StartPt, Line2.EndPt, intsctn, intersection_var) Then
            L1_vec = PickPoint1 - intsctn
            Dim L1_norm As O.Vector = L1_vec.norm
            Dim f1 As O.Vector = intsctn + (GeometryHelpers.FilletRadius * L1_norm)
            Dim f1a As O.Vector = PolylineJoiner.RotateVectorAroundAxis(L1_norm, New O.Vector(0, 0, 1), Math.PI / 2)

            L2_vec = PickPoint2 - intsctn 'kenar seçim noktsı ile köşe kesişim noktası
            Dim L2_norm As O.Vector = L2_vec.norm 'birim vektor
            Dim f2 As O.Vector = intsctn + (GeometryHelpers.FilletRadius * L2_norm) 'fillet noktası
            Dim f2a As O.Vector = PolylineJoiner.RotateVectorAroundAxis(L2_norm, New O.Vector(0, 0, 1), Math.PI / 2)
            Dim intsctn1 As New O.Vector
            ' The perpendiculars through f1 and f2 meet at the arc centre, because a circle
            ' tangent to a line at a point has its centre on the normal there. The factor 10 only
            ' supplies a second point on each perpendicular. In the example, x = 2 and y = 2 meet
            ' at (2,2).
            If GeometryHelpers.intersection_line_line_no_bbox(f1, f1 + (f1a * 10), f2, f2 + (f2a * 10), intsctn1, intersection_var) Then
                Dim CircleCenter As O.Vector = intsctn1
                Dim aalpha As Double
                Dim tmp As O.Vector = intsctn - CircleCenter
                Dim kose_B As O.Vector = tmp.norm
                tmp = f1 - CircleCenter
                ' aalpha is the arc radius, the distance from the centre to f1. It equals
                ' FilletRadius only for a right-angle corner, because FilletRadius is the distance
                ' from the corner to the tangent point.
                aalpha = tmp.norm2
                ' FilletCircleCenter holds the arc's mid point, one radius from the centre toward
                ' the corner. In the example it is (2,2) + 2 * (-0.707,-0.707) = (0.586,0.586).
                Dim FilletCircleCenter As O.Vector = intsctn1 + (aalpha * kose_B)
                Dim FilletCircleID As Integer = GeometryHelpers.GetGlID
                ' The arc takes its layer, colour, line type and weight from the first pick,
                ' whether that is a line or a polyline.
                Dim yay As O.Arc = Nothing
                If A.SelectedObject.Type = ObjType.LINE Then
                    Dim l As O.Line = A.SelectedObject
                    yay = New O.Arc(ObjType.ARC, FilletCircleID, CircleCenter, aalpha, 0, 0, l._Layer, l._Color, l.MyLineType, l._LineWeight)
                Else
                    Dim PL As O.PolyLineObj = A.SelectedObject
                    yay = New O.Arc(ObjType.ARC, FilletCircleID, CircleCenter, aalpha, 0, 0, PL._Layer, PL._Color, PL.MyLineType, PL._LineWeight)
                End If
                ' Recorded as an added object before its three-point geometry is set below.
                RibbonSetup.MainForm.UndoClass.Ekle(yay, yay, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                Dim ett As O.Vector = f2 - f1
                Dim eit As O.Vector = FilletCircleCenter - f1
                ' The Z sign of the cross product of the unit chord f1 to f2 and the unit vector
                ' from f1 to the mid point shows which side of the chord the mid point lies on,
                ' and the end points are passed in swapped order accordingly. In the example, ett
                ' = (-2,2) and eit = (-1.414,0.586) give a positive Z, so f2 is passed first.
                Dim crs As O.Vector = ett.crossProduct(ett.norm, eit.norm)
                If crs.Z < 0 Then
                    yay.FindCircleFrom3p(f1, FilletCircleCenter, f2)
                Else
                    yay.FindCircleFrom3p(f2, FilletCircleCenter, f1)
                End If
                yay.BBoxupdate()
                yay.regen()

                'seçilen kenar dolgudan kısa değilse;
                If GeometryHelpers.FilletMode = 0 Then

                    ' With FilletMode 0 each edge is trimmed or extended to its tangent point; any
                    ' other mode keeps both edges as they are and adds only the arc. r1 is Line1's
                    ' bounding box grown by 0.1 on every side. If it holds the corner, the corner
                    ' is taken to lie on the segment, so the segment is split there. If not, the
                    ' segment stops short and its nearer end is moved out to f1.
                    Dim r1 As New RectangleF(Line1.BOundingBox.X - 0.1, Line1.BOundingBox.Y - 0.1, Line1.BOundingBox.Width + 0.2, Line1.BOundingBox.Height + 0.2)
                    If r1.Contains(New PointF(intsctn.X, intsctn.Y)) Then
                        ' ID 0 marks a segment built from a polyline, so the whole polyline is cut
                        ' at segment sgm1 into two pieces.
                        If Line1.ID = 0 Then
                            Dim PL As O.PolyLineObj = A.SelectedObject
                            Dim PL_eski As New O.PolyLineObj
                            ' The clone keeps the pre-edit vertices for the undo entry recorded
                            ' after PL.Points is replaced.
                            PL.Clone(PL_eski)

                            Dim sgm As Integer = sgm1
                            'origin den sgm e kadar olan çizgi alınmalı. yakınsa istenilen kısma kadar
                            Dim temp() As O.PolylineVertex = New O.PolylineVertex(0) {}
                            Dim i2 As Integer = 0
                            ' Whichever of f1 and the corner lies nearer vertex sgm ends the first
                            ' piece, the other starts the second piece, and the stretch between
                            ' them is dropped for the arc. Example: vertex sgm at (0,0), corner at
                            ' (10,0) and f1 at (8,0) give 8 < 10, so the first piece ends at (8,0)
                            ' and the second starts at (10,0).
                            Dim intsctn2d1 As Double = (PL.Points(sgm).Location - f1).norm2 ' intersectiona kadar olan mesefae
                            'intsctn üzerindeki nokta PL üzerindeki bir noktaysa bu noktadan intersectio noktasına kadarki uzaklık sıfır.
                            Dim intsctn2d2 As Double = (PL.Points(sgm).Location - intsctn).norm2 ' intersectiona kadar olan mesefae

                            ' Vertices 0 through sgm, with their bulges, form the first piece. The
                            ' cut point added after them gets bulge 0, so the last span is
                            ' straight.
                            For ii = 0 To sgm
                                ReDim Preserve temp(i2)
                                temp(i2).Location = New O.Vector
                                temp(i2).Location = PL.Points(ii).Location
                                temp(i2).Bulge = PL.Points(ii).Bulge
                                i2 += 1
                            Next
                            ReDim Preserve temp(i2)
                            temp(i2).Location = New O.Vector
                            If intsctn2d1 < intsctn2d2 Then
                                temp(i2).Location = f1
                            Else
                                temp(i2).Location = intsctn
                            End If

                            temp(i2).Bulge = 0

                            Dim temp2() As O.PolylineVertex

                            ' The second piece starts at the other cut point and continues with
                            ' vertices sgm + 1 to the end.
                            i2 = 0
                            ReDim Preserve temp2(i2)
                            temp2(i2).Location = New O.Vector
                            If intsctn2d1 < intsctn2d2 Then
                                temp2(i2).Location = intsctn
                            Else
                                temp2(i2).Location = f1
                            End If

                            temp2(i2).Bulge = 0
                            i2 += 1

                            For ii = sgm + 1 To PL.Points.Count - 1
                                ReDim Preserve temp2(i2)
                                temp2(i2).Location = New O.Vector
                                temp2(i2).Location = PL.Points(ii).Location
                                temp2(i2).Bulge = PL.Points(ii).Bulge
                                i2 += 1
                            Next

                            ' A closed outline is opened here: vertex 0 is appended to the second
                            ' piece so the closing span survives, and both pieces are stored as
                            ' open polylines.
                            If PL.Closed Then
                                ReDim Preserve temp2(i2)
                                temp2(i2).Location = New O.Vector
                                temp2(i2).Location = PL.Points(0).Location
                                temp2(i2).Bulge = PL.Points(0).Bulge
                            End If

                            ' PL keeps its ID and becomes the first piece. The second piece
                            ' becomes a new PolyLineObj with a fresh ID from GetGlID and the same
                            ' layer, colour, line type and weight.
                            PL.Points = temp
                            PL.Closed = False
                            PL.BBoxupdate()
                            PL.regenVertex()
                            PL.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(PL_eski, PL, Nothing, UndoRedoEvent._nesne_güncelle, RibbonSetup.MainForm.UndoClass.SiraNo)

                            FilletCircleID = GeometryHelpers.GetGlID
                            Dim polyTemp As New PolyLineObj(ObjType.POLYLINE, FilletCircleID, temp2, False, PL._Layer, PL._Color, False, PL.MyLineType, PL._LineWeight)
                            RibbonSetup.MainForm.UndoClass.Ekle(polyTemp, polyTemp, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If

                        ' For a plain line, uzak and yakin measure from StartPt to f1 and from
                        ' StartPt to the corner. If f1 is nearer StartPt, a new line runs from the
                        ' corner to EndPt and EndPt moves to f1. Otherwise a new line runs from
                        ' StartPt to the corner and StartPt moves to f1.
                        If Line1.ID <> 0 Then

                            'seçilen kısa kenarın origin den uzak olan ucu döndürülür.
                            Dim uzak As Double = (Line1.StartPt - f1).norm2
                            Dim yakin As Double = (Line1.StartPt - intsctn).norm2
                            If uzak < yakin Then
                                FilletCircleID = GeometryHelpers.GetGlID
                                Dim L1 As New O.Line(intsctn, Line1.EndPt, ObjType.LINE, FilletCircleID, Line1._Layer, Line1._Color, Line1.MyLineType, Line1._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(L1, L1, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                                ' The undo entry stores the offset from the old end point to f1,
                                ' so it has to be recorded before the end point is overwritten.
                                RibbonSetup.MainForm.UndoClass.Ekle(Line1, f1 - Line1.EndPt, Nothing, UndoRedoEvent._endPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                                Line1.EndPt = f1
                            Else
                                FilletCircleID = GeometryHelpers.GetGlID
                                Dim L1 As New O.Line(Line1.StartPt, intsctn, ObjType.LINE, FilletCircleID, Line1._Layer, Line1._Color, Line1.MyLineType, Line1._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(L1, L1, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(Line1, f1 - Line1.StartPt, Nothing, UndoRedoEvent._startPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                                Line1.StartPt = f1
                            End If

                            Line1.BBoxupdate()
                            Line1.regen()
                        End If
                    Else 'r1 fillet cizgisini içermiyorsa ====>
                        ' Here uzak and yakin are the distances from StartPt and from EndPt to the
                        ' corner. The end nearer the corner is moved onto f1, which extends the
                        ' segment out to the arc. An undo entry is written only when the first
                        ' pick is a plain line.
                        Dim uzak As Double = (Line1.StartPt - intsctn).norm2
                        Dim yakin As Double = (Line1.EndPt - intsctn).norm2
                        If uzak < yakin Then
                            If A1.Type = ObjType.LINE Then RibbonSetup.MainForm.UndoClass.Ekle(Line1, f1 - Line1.StartPt, Nothing, UndoRedoEvent._startPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Line1.StartPt = f1
                        Else
                            If A1.Type = ObjType.LINE Then RibbonSetup.MainForm.UndoClass.Ekle(Line1, f1 - Line1.EndPt, Nothing, UndoRedoEvent._endPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Line1.EndPt = f1
                        End If
                        Line1.BBoxupdate()
                        Line1.regen()
                    End If


                    ' The second edge gets the same split or extension, using r2, sgm2 and f2 in
                    ' place of r1, sgm1 and f1.
                    Dim r2 As New RectangleF(Line2.BOundingBox.X - 0.1, Line2.BOundingBox.Y - 0.1, Line2.BOundingBox.Width + 0.2, Line2.BOundingBox.Height + 0.2)
                    If r2.Contains(New PointF(intsctn.X, intsctn.Y)) Then

                        If Line2.ID = 0 Then
                            Dim PL As O.PolyLineObj = B.SelectedObject
                            Dim PL_eski As New O.PolyLineObj
                            PL.Clone(PL_eski)

                            Dim sgm As Integer = sgm2
                            'origin den sgm e kadar olan çizgi alınmalı. yakınsa istenilen kısma kadar
                            Dim temp() As O.PolylineVertex = New O.PolylineVertex(0) {}
                            Dim i2 As Integer = 0
                            Dim intsctn2d1 As Double = (PL.Points(sgm).Location - f2).norm2 ' intersectiona kadar olan mesefae
                            'intsctn üzerindeki nokta PL üzerindeki bir noktaysa bu noktadan intersectio noktasına kadarki uzaklık sıfır.
                            Dim intsctn2d2 As Double = (PL.Points(sgm).Location - intsctn).norm2 ' intersectiona kadar olan mesefae

                            For ii = 0 To sgm
                                ReDim Preserve temp(i2)
                                temp(i2).Location = New O.Vector
                                temp(i2).Location = PL.Points(ii).Location
                                temp(i2).Bulge = PL.Points(ii).Bulge
                                i2 += 1
                            Next
                            ReDim Preserve temp(i2)
                            temp(i2).Location = New O.Vector
                            If intsctn2d1 < intsctn2d2 Then
                                temp(i2).Location = f2
                            Else
                                temp(i2).Location = intsctn
                            End If

                            temp(i2).Bulge = 0

                            Dim temp2() As O.PolylineVertex

                            i2 = 0
                            ReDim Preserve temp2(i2)
                            temp2(i2).Location = New O.Vector
                            If intsctn2d1 < intsctn2d2 Then
                                temp2(i2).Location = intsctn
                            Else
                                temp2(i2).Location = f2
                            End If

                            temp2(i2).Bulge = 0
                            i2 += 1

                            For ii = sgm + 1 To PL.Points.Count - 1
                                ReDim Preserve temp2(i2)
                                temp2(i2).Location = New O.Vector
                                temp2(i2).Location = PL.Points(ii).Location
                                temp2(i2).Bulge = PL.Points(ii).Bulge
                                i2 += 1
                            Next

                            If PL.Closed Then
                                ReDim Preserve temp2(i2)
                                temp2(i2).Location = New O.Vector
                                temp2(i2).Location = PL.Points(0).Location
                                temp2(i2).Bulge = PL.Points(0).Bulge
                            End If

                            PL.Points = temp
                            PL.Closed = False
                            PL.regenVertex()
                            PL.BBoxupdate()
                            PL.regen()
                            RibbonSetup.MainForm.UndoClass.Ekle(PL_eski, PL, Nothing, UndoRedoEvent._nesne_güncelle, RibbonSetup.MainForm.UndoClass.SiraNo)

                            FilletCircleID = GeometryHelpers.GetGlID
                            Dim polyTemp As New PolyLineObj(ObjType.POLYLINE, FilletCircleID, temp2, False, PL._Layer, PL._Color, False, PL.MyLineType, PL._LineWeight)
                            RibbonSetup.MainForm.UndoClass.Ekle(polyTemp, polyTemp, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If

                        If Line2.ID <> 0 Then

                            'seçilen kısa kenarın origin den uzak olan ucu döndürülür.
                            Dim uzak As Double = (Line2.StartPt - f2).norm2
                            Dim yakin As Double = (Line2.StartPt - intsctn).norm2
                            If uzak < yakin Then
                                FilletCircleID = GeometryHelpers.GetGlID
                                Dim L1 As New O.Line(intsctn, Line2.EndPt, ObjType.LINE, FilletCircleID, Line2._Layer, Line2._Color, Line2.MyLineType, Line2._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(L1, L1, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(Line2, f2 - Line2.EndPt, Nothing, UndoRedoEvent._endPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                                Line2.EndPt = f2
                            Else
                                FilletCircleID = GeometryHelpers.GetGlID
                                Dim L1 As New O.Line(Line2.StartPt, intsctn, ObjType.LINE, FilletCircleID, Line2._Layer, Line2._Color, Line2.MyLineType, Line2._LineWeight)
                                RibbonSetup.MainForm.UndoClass.Ekle(L1, L1, Nothing, UndoRedoEvent._nesne_ekle, RibbonSetup.MainForm.UndoClass.SiraNo)
                                RibbonSetup.MainForm.UndoClass.Ekle(Line2, f2 - Line2.StartPt, Nothing, UndoRedoEvent._startPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                                Line2.StartPt = f2
                            End If

                            Line2.BBoxupdate()
                            Line2.regen()

                        End If
                    Else
                        ' Unlike the first edge, this extension step writes its undo entry for
                        ' either entity type.
                        Dim uzak As Double = (Line2.StartPt - intsctn).norm2
                        Dim yakin As Double = (Line2.EndPt - intsctn).norm2
                        If uzak < yakin Then

                            RibbonSetup.MainForm.UndoClass.Ekle(Line2, f2 - Line2.StartPt, Nothing, UndoRedoEvent._startPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Line2.StartPt = f2
                        Else
                            RibbonSetup.MainForm.UndoClass.Ekle(Line2, f2 - Line2.EndPt, Nothing, UndoRedoEvent._endPoint_degistir, RibbonSetup.MainForm.UndoClass.SiraNo)
                            Line2.EndPt = f2
                        End If
                        Line2.BBoxupdate()
                        Line2.regen()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rounds every qualifying corner of PL1 by replacing the vertex with two vertices, one
    ''' FilletRadius along each adjacent edge; the first carries a bulge for the arc. New vertices
    ''' are gathered in PVL_list1 while PL1.Points is only read, so each corner is computed from its
    ''' original neighbours.
    ''' </summary>
    Public Sub FilletPolylineCorners(ByVal PL1 As PolyLineObj)
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim cntr1 As New O.Vector

        Dim p1 As O.Vector
        Dim p2 As O.Vector
        Dim p3 As O.Vector
        Dim PVL_list1 As New Collection
        Dim bulge As Boolean = False
        ' On an open polyline the end vertices are copied unchanged. At si = 0, vertex 0 is added
        ' and si is set to 1 so vertex 1 is handled in the same pass; at the last index the vertex
        ' is added and the loop ends. On a closed polyline, vertex 0 pairs with the last vertex
        ' and the last vertex pairs with vertex 0.
        For si = 0 To PL1.Points.Count - 1
            bulge = False
            'eğer nesnenin başka bir bulge i varsa işlem yapma
            If PL1.Points(si).Bulge <> 0 Then bulge = True
            'eğer ilk köşe seçildiyse ve kapalı değilse, sadece objeyi kendisi ekle.
            If si = 0 And PL1.Closed = False Then
                PVL_list1.Add(PL1.Points(si))
                si = 1
            End If
            'eğer son köşe seçildiyse ve kapalı değilse, ebjeyi tam ekle
            If si = PL1.Points.Count - 1 And PL1.Closed = False Then
                PVL_list1.Add(PL1.Points(si))
                Exit For
                'eğer seçimden önceki köşe nokta varsa
            End If

            ' A corner is left as it is when its own vertex, the previous vertex or the next
            ' vertex has a nonzero bulge, so arcs already in the outline are not touched.
            If si = 0 Then
                p1 = PL1.Points(PL1.Points.Count - 1).Location
                If PL1.Points(PL1.Points.Count - 1).Bulge <> 0 Then bulge = True


            Else
                p1 = PL1.Points(si - 1).Location
                'eğer  secilen noktadan önce bir bulge varsa iptal
                If PL1.Points(si - 1).Bulge <> 0 Then bulge = True
            End If
            p2 = PL1.Points(si).Location
            'eğer seçilen noktada bulge varsa iptal
            If si = PL1.Points.Count - 1 Then
                p3 = PL1.Points(0).Location
                If PL1.Points(0).Bulge <> 0 Then bulge = True
            Else
                p3 = PL1.Points(si + 1).Location
                'eğer  secilen noktadan sonra bir bulge varsa iptal
                If PL1.Points(si + 1).Bulge <> 0 Then bulge = True
            End If

            ' The corner is rounded only when both adjacent edges are longer than FilletRadius;
            ' otherwise the vertex is copied unchanged.
            Dim d1 As Double = (p1 - p2).norm2
            Dim d2 As Double = (p2 - p3).norm2
            'si segmentinin bir önceki ve sonraki köşe mesafesi filletten yüksek ise
            If GeometryHelpers.FilletRadius < d1 And GeometryHelpers.FilletRadius < d2 And bulge = False Then
                cntr1 = p2 'cntr1=köşe

                'köşe ile önceki köşe arasındaki yön ve direk yönün 90 derece matris döndürme
                Dim l1a As O.Vector = (p1 - cntr1).norm
                ' l1b and l2b are the tangent points FilletRadius along each edge, and the
                ' perpendiculars through them meet at the arc centre intsctn, as in ApplyFillet.
                Dim l1b As O.Vector = cntr1 + (GeometryHelpers.FilletRadius * l1a)
                Dim l1ar As O.Vector = PolylineJoiner.RotateVectorAroundAxis(l1a, New O.Vector(0, 0, 1), Math.PI / 2)

                'köşe ile sonraki köşe arasındaki yön ve direk yönün 90 derece matris döndürme
                Dim l2a As O.Vector = (p3 - cntr1).norm
                Dim l2b As O.Vector = cntr1 + (GeometryHelpers.FilletRadius * l2a)
                Dim l2ar As O.Vector = PolylineJoiner.RotateVectorAroundAxis(l2a, New O.Vector(0, 0, 1), Math.PI / 2)
                'iki doğrultu vektör kesişim noktası fillet merkezi
                Dim intsctn As New O.Vector
                Dim intersection_var As Boolean = False
                If GeometryHelpers.intersection_line_line_no_bbox(l1b, l1b + (l1ar * 10), l2b, l2b + (l2ar * 10), intsctn, intersection_var) Then
                    Dim intsctn_temp As O.Vector = intsctn
                    'polilyne oluştur.
                    Dim r As Double
                    Dim tmp As O.Vector = cntr1 - intsctn_temp
                    Dim kose_B As O.Vector = tmp.norm
                    tmp = l1b - intsctn_temp
                    r = tmp.norm2
                    ' r is the arc radius. CircleCenter holds the arc's mid point toward the
                    ' corner and is used only for the side test below.
                    Dim CircleCenter As O.Vector = intsctn + (r * kose_B)
                    GeometryHelpers.GetGlID()
                    Dim ett As O.Vector = l2b - l1b
                    Dim eit As O.Vector = CircleCenter - l1b
                    Dim crs As O.Vector = ett.crossProduct(ett.norm, eit.norm)
                    Dim isr As O.Vector = l1b - l2b
                    ' The bulge is computed as chord / (4 * r): a right-angle corner with radius 2
                    ' has a chord of 2.828, so bulg = 1.414 / 4 = 0.354. The cross product sets
                    ' its sign. It is stored on l1b because it describes the span from l1b to l2b,
                    ' while l2b gets 0 for the straight span that follows.
                    Dim bulg As Double = (isr.norm2 * 0.5) / (r * 2)
                    Dim PVL As New O.PolylineVertex
                    PVL.Location = New O.Vector
                    PVL.Location = l1b
                    If crs.Z < 0 Then
                        PVL.Bulge = bulg
                    Else
                        PVL.Bulge = -bulg
                    End If

                    PVL_list1.Add(PVL)

                    PVL = New O.PolylineVertex
                    PVL.Location = New O.Vector
                    PVL.Location = l2b
                    PVL.Bulge = 0
                    PVL_list1.Add(PVL)
                End If
            Else
                PVL_list1.Add(PL1.Points(si))
            End If
        Next
        Dim PLeski As New O.PolyLineObj
        ' The clone is taken after the loop, which only reads PL1, and before the ReDim, so it
        ' still holds the original vertices for the undo entry.
        PL1.Clone(PLeski) 'Eski poly yi yeni köşelerle yenibir polyline olusturmak için alındı ve undoluya eklendi.

        ' The point array is resized to the collected count, which is one more vertex per rounded
        ' corner (a closed square with all four corners rounded gets 8 vertices), and refilled in
        ' collection order.
        ReDim PL1.Points(PVL_list1.Count - 1)
        Dim index_ As Integer = 0
        For Each PVL_item As O.PolylineVertex In PVL_list1
            PL1.Points(index_) = PVL_item
            index_ += 1
        Next

        PL1.regenVertex()
        PL1.BBoxupdate()
        PL1.regen()
        PVL_list1 = Nothing
        RibbonSetup.MainForm.UndoClass.Ekle(PL1, PLeski, Nothing, UndoRedoEvent._nesne_güncelle, RibbonSetup.MainForm.UndoClass.SiraNo)
    End Sub
    ''' <summary>
    ''' Rounds the single vertex of PL1 shared by segments sgm1 and sgm2, using the same vertex
    ''' rewrite as FilletPolylineCorners; all other vertices are copied unchanged.
    ''' </summary>
    Public Sub FilletPolylineSegment(ByVal PL1 As PolyLineObj, ByVal sgm1 As Integer, ByVal sgm2 As Integer)
        RibbonSetup.MainForm.UndoClass.SiraNo += 1

        Dim sgm As Integer = 0 'intersection ın oldugu kısım (skgkent)
        'birbirine yakınsa ortak yakın olan sgm olacak örnek 0- 1. 1 sgm olacak

        Dim absstark As Integer = Math.Abs(sgm1 - sgm2) 'seçimden önce a -B ayrıı körşeler
        Dim pnktsayisi As Integer = PL1.Points.Count - 1
        ' The shared vertex is the higher index: segments 2 (points 2 to 3) and 3 (points 3 to 4)
        ' share vertex 3. When one index is 0 and the other is the last index, the pair meets at
        ' vertex 0 across the closing segment, so 0 and 4 on five points give sgm 0.
        If sgm1 < sgm2 Then
            sgm = sgm2
        Else
            sgm = sgm1
        End If
        If sgm = PL1.Points.Count - 1 And (sgm1 = 0 Or sgm2 = 0) Then
            sgm = 0
        End If

        Dim cntr1 As New O.Vector

        Dim p1 As O.Vector
        Dim p2 As O.Vector
        Dim p3 As O.Vector
        Dim PVL_list1 As New Collection
        Dim bulge As Boolean = False
        ' Unlike FilletPolylineCorners, only the vertex's own bulge is checked here, not its
        ' neighbours', and a corner is rounded only when si equals sgm.
        For si = 0 To PL1.Points.Count - 1
            bulge = False
            'eğer nesnenin başka bir bulge i varsa işlem yapma
            If PL1.Points(si).Bulge <> 0 Then bulge = True
            'eğer ilk köşe seçildiyse ve kapalı değilse, sadece objeyi kendisi ekle.
            If si = 0 And PL1.Closed = False Then
                PVL_list1.Add(PL1.Points(si))
                si = 1
            End If
            'eğer son köşe seçildiyse ve kapalı değilse, ebjeyi tam ekle
            If si = PL1.Points.Count - 1 And PL1.Closed = False Then
                PVL_list1.Add(PL1.Points(si))
                Exit For
            End If
            'eğer seçimden önceki köşe nokta varsa
            If si = 0 Then
                p1 = PL1.Points(PL1.Points.Count - 1).Location
            Else
                p1 = PL1.Points(si - 1).Location
            End If
            p2 = PL1.Points(si).Location
            If si = PL1.Points.Count - 1 Then
                p3 = PL1.Points(0).Location
            Else
                p3 = PL1.Points(si + 1).Location
            End If

            Dim d1 As Double = (p1 - p2).norm2
            Dim d2 As Double = (p2 - p3).norm2
            'si segmentinin bir önceki ve sonraki köşe mesafesi filletten yüksek ise
            If GeometryHelpers.FilletRadius < d1 And GeometryHelpers.FilletRadius < d2 And bulge = False And si = sgm Then
                cntr1 = p2 'cntr1=köşe

                'köşe ile önceki köşe arasındaki yön ve direk yönün 90 derece matris döndürme
                Dim l1a As O.Vector = (p1 - cntr1).norm
                Dim l1b As O.Vector = cntr1 + (GeometryHelpers.FilletRadius * l1a)
                Dim l1ar As O.Vector = PolylineJoiner.RotateVectorAroundAxis(l1a, New O.Vector(0, 0, 1), Math.PI / 2)

                'köşe ile sonraki köşe arasındaki yön ve direk yönün 90 derece matris döndürme
                Dim l2a As O.Vector = (p3 - cntr1).norm
                Dim l2b As O.Vector = cntr1 + (GeometryHelpers.FilletRadius * l2a)
                Dim l2ar As O.Vector = PolylineJoiner.RotateVectorAroundAxis(l2a, New O.Vector(0, 0, 1), Math.PI / 2)
                'iki doğrultu vektör kesişim noktası fillet merkezi
                Dim intsctn As New O.Vector
                Dim intersection_var As Boolean = False
                If GeometryHelpers.intersection_line_line_no_bbox(l1b, l1b + (l1ar * 10), l2b, l2b + (l2ar * 10), intsctn, intersection_var) Then
                    Dim intsctn_temp As O.Vector = intsctn
                    'polilyne oluştur.
                    Dim r As Double
                    Dim tmp As O.Vector = cntr1 - intsctn_temp
                    Dim kose_B As O.Vector = tmp.norm
                    tmp = l1b - intsctn_temp
                    r = tmp.norm2
                    Dim CircleCenter As O.Vector = intsctn + (r * kose_B)
                    GeometryHelpers.GetGlID()
                    Dim ett As O.Vector = l2b - l1b
                    Dim eit As O.Vector = CircleCenter - l1b
                    Dim crs As O.Vector = ett.crossProduct(ett.norm, eit.norm)
                    Dim isr As O.Vector = l1b - l2b
                    ' Same chord / (4 * r) bulge and cross-product side test as in
                    ' FilletPolylineCorners.
                    Dim bulg As Double = (isr.norm2 * 0.5) / (r * 2)
                    Dim PVL As New O.PolylineVertex
                    PVL.Location = New O.Vector
                    PVL.Location = l1b
                    If crs.Z < 0 Then
                        PVL.Bulge = bulg
                    Else
                        PVL.Bulge = -bulg
                    End If

                    PVL_list1.Add(PVL)

                    PVL = New O.PolylineVertex
                    PVL.Location = New O.Vector
                    PVL.Location = l2b
                    PVL.Bulge = 0
                    PVL_list1.Add(PVL)
                End If
            Else
                PVL_list1.Add(PL1.Points(si))
            End If
        Next
        Dim PLeski As New O.PolyLineObj
        PL1.Clone(PLeski) 'Eski poly yi yeni köşelerle yenibir polyline olusturmak için alındı ve undoluya eklendi.

        ReDim PL1.Points(PVL_list1.Count - 1)
        Dim index_ As Integer = 0
        For Each PVL_item As O.PolylineVertex In PVL_list1
            PL1.Points(index_) = PVL_item
            index_ += 1
        Next

        PL1.regenVertex()
        PL1.BBoxupdate()
        PL1.regen()
        PVL_list1 = Nothing
        ' The undo entry, tagged with this call's SiraNo, pairs the updated PL1 with its pre-edit
        ' clone.
        RibbonSetup.MainForm.UndoClass.Ekle(PL1, PLeski, Nothing, UndoRedoEvent._nesne_güncelle, RibbonSetup.MainForm.UndoClass.SiraNo)
    End Sub
#End Region
End Module
End Namespace
