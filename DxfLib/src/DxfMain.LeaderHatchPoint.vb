' Reads the LEADER, HATCH and POINT entities of a DXF stream into ObjLib objects. Records are
' taken one group code/value pair at a time through readRecord, and each reader stops at the next
' group code 0. ReadEntity_Hatch drives the hatch work: ReadHatchBoundaryPaths hands each boundary
' path to ReadEdgePolylineBoundaryPath or ReadEdgeBoundaryPath, which turn edges into line, arc
' and polyline segments with sampled points. readHatchPattern and BuildPatternItems fill a pattern
' definition that is kept in DocumentContext.HatchPatternsCollection. All readers share the parser
' position in _groupCode and _currentValue, so each expects a particular record to be current on
' entry and leaves the next unread record current for its caller. Entities inside a block get GID
' 0 and are added to _currentBlock by handle.
Imports System.Text
Imports System.Collections.Generic
Imports ObjLib

Partial Public Class DxfMain

#Region "Entity Read"

    ''' <summary>
    ''' Reads a LEADER entity's records up to the next group code 0, collecting its vertices, and
    ''' builds a Leader that takes layer, color, line type, weight and line type scale from Ent1.
    ''' </summary>
    Sub ReadEntity_Leader(Ent1 As Line, BlockAktif As Boolean)

        Dim xdatabol As Collection = Nothing
        Dim Stylename As String = txtStyle.TextStyle

        Dim np As Integer
        Dim Points2() As PolylineVertex = Nothing


        readRecord()

        ' Each Case must consume at least one record; otherwise the loop would never reach the
        ' group code 0 that ends the entity.
        Do While _groupCode <> 0

            Select Case _groupCode
                ' A group 10 starts a new vertex and the array grows by one each time. After two
                ' vertices Count is 2, so ReDim Preserve Points2(2) makes room for the third
                ' vertex at index 2.
                Case 10
                    If Points2 Is Nothing Then
                        ReDim Points2(0)
                        np = 0
                    Else
                        np = Points2.Count
                        ReDim Preserve Points2(np)
                    End If
                    Points2(np).Location = New Vector
                    Points2(np).Location.X = ParseDouble(_currentValue)
                    readRecord()
                    ' The record after X is taken as Y without checking its code. Z is assigned
                    ' only when a group 30 follows.
                    Points2(np).Location.Y = ParseDouble(_currentValue)
                    readRecord()
                    If _groupCode = 30 Then
                        Points2(np).Location.Z = ParseDouble(_currentValue)
                        readRecord()
                    End If
                ' These codes are read past without being stored.
                Case 3
                    readRecord()
                Case 71
                    readRecord()
                Case 72
                    readRecord()
                Case 73
                    readRecord()
                Case 74
                    readRecord()
                Case 75
                    readRecord()
                Case 76
                    readRecord()
                Case 77
                    readRecord()
                Case 340
                    Stylename = _currentValue
                    readRecord()
                ' Vector components in these groups are skipped, so the vertices are used exactly
                ' as read.
                Case 210, 220, 230, 213, 223, 233
                    readRecord()

                ' Group 1001 opens an extended-data collection, and the 1000 string and 1040 real
                ' values that follow are appended to it.
                Case 1001
                    xdatabol = New Collection
                    readRecord()
                Case 1000
                    xdatabol.Add(_currentValue)
                    readRecord()
                Case 1040
                    xdatabol.Add(_currentValue)
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop

        ' Top-level entities take a fresh id from DocumentContext, while an entity inside a block
        ' gets id 0.
        Dim GID As Integer = DocumentContext.GetGlID()
        Dim BoyaR As AciColor = Ent1._Color
        If BlockAktif = True Then
            GID = 0
        End If
        Stylename = txtStyle.TextStyle
        ' If no group 10 was met, Points2 is still Nothing when it is passed here.
        Dim leader1 As New Leader(EntityType.Leader, GID, Points2, Stylename, Ent1._Layer, BoyaR, False, Ent1.MyLineType, Ent1._LineWeight)
        leader1._LineTypeScale = Ent1._LineTypeScale

        leader1.regen()


        ' Only block members are registered here, keyed by the hash code of the handle as text.
        If BlockAktif = True Then
            _currentBlock.Objects.Add(leader1.Handle, leader1.Handle.GetHashCode.ToString)
        End If
        leader1 = Nothing
        xdatabol = Nothing
    End Sub


    ''' <summary>
    ''' Reads a HATCH entity's pattern name, boundary paths and pattern data into CurrentHatch. The
    ''' boundary is then moved so that the average of its sample points becomes the origin, and a
    ''' new Hatch carrying Ent1's layer, color, line type and weight is built from it.
    ''' </summary>
    Sub ReadEntity_Hatch(Ent1 As Line, BlockAktif As Boolean)

        ' Advances past the record that was current on entry before the loop examines codes.
        readRecord()
        CurrentHatch = New Hatch


        ' hpat is filled by readHatchPattern through ByRef and ends up in
        ' DocumentContext.HatchPatternsCollection. Its PatternItems collection must exist before
        ' BuildPatternItems adds lines to it.
        Dim hpat As HatcDefinitionStructure = Nothing
        hpat.PatternItems = New Collection

        Dim k As Integer
        Try
            Do While _groupCode <> 0
                Select Case _groupCode
                    Case 2
                        CurrentHatch._PatternName = DecodeUnicodeEscapes(_currentValue)
                        readRecord()
                    Case 210, 220, 230
                        readRecord()

                    ' There is no readRecord here because ReadHatchBoundaryPaths steps past the 91
                    ' itself and returns on the record after the last path.
                    Case 91
                        k = Val(_currentValue)
                        CurrentHatch.Segments = ReadHatchBoundaryPaths(k)
                    Case 70
                        readRecord()
                    Case 71
                        k = Val(_currentValue)
                        readRecord()
                    ' readHatchPattern takes over from the 75 record and keeps reading until group
                    ' code 0, so any hatch records after it are handled there and not by this
                    ' loop.
                    Case 75
                        hpat.PatternName = CurrentHatch._PatternName
                        readHatchPattern(hpat, CurrentHatch)
                    Case Else
                        readRecord()
                End Select
            Loop
        Catch ex As Exception
            ' A parse error is reported with the DIL1.DIL_Msg(2) text, and the hatch is still
            ' built from whatever segments were read before the error.
            MsgBox(DIL1.DIL_Msg(2) & ex.Message)
        End Try

        Dim GID As Integer = DocumentContext.GetGlID()
        Dim BoyaR As AciColor = Ent1._Color
        If BlockAktif = True Then
            GID = 0
        End If

        ' A hatch with no boundary segments produces no entity.
        If CurrentHatch.Segments.Count > 0 Then
            If BlockAktif = True Then
                GID = 0
            End If
            ' Origin is the mean of the sample points: both ends of each line, every polyline
            ' vertex, and the centers of circles and arcs. For a single line from (0,0) to (10,4),
            ' sayp is 2 and Origin becomes (5,2).
            CurrentHatch.Origin = New Vector(0, 0, 0)
            Dim sayp As Integer = 0
            ' The boundary readers produce lines, arcs and polylines, with ellipse and spline
            ' edges arriving as polylines.
            For m As Integer = 1 To CurrentHatch.Segments.Count
                Dim cizgi2 As Entity = CType(CurrentHatch.Segments(m), SegmentlerStr).Obje
                Select Case cizgi2.Type
                    Case ObjectType.Nesne_Line
                        Dim Lin1 As Line = cizgi2
                        CurrentHatch.Origin += Lin1.StartPt
                        sayp += 1
                        CurrentHatch.Origin += Lin1.EndPt
                        sayp += 1
                    Case ObjectType.Nesne_PolyLine
                        Dim Plin1 As PolyLineObj = cizgi2
                        Dim n As Integer = Plin1.Points.Count - 1
                        For i = 0 To n
                            CurrentHatch.Origin += Plin1.Points(i).Location
                            sayp += 1
                        Next

                    Case ObjectType.Nesne_Circle
                        Dim Cir1 As Circle = cizgi2

                        CurrentHatch.Origin += Cir1.Center
                        sayp += 1
                    Case ObjectType.Nesne_Arc
                        Dim Arc1 As Arc = cizgi2
                        CurrentHatch.Origin += Arc1.Center
                        sayp += 1
                End Select

            Next
            ' sayp stays 0 only when no segment is of a handled type, and then Origin remains
            ' zero.
            If sayp <> 0 Then
                CurrentHatch.Origin /= sayp
            End If

            ' Inside a block the origin is reset to zero, so the segments keep the block's own
            ' coordinates.
            If BlockAktif = True Then
                CurrentHatch.Origin = New Vector(0, 0, 0)
            End If

            ' For each segment, the entity goes through MoveEnd with the negated origin X and Y
            ' and is regenerated. Its points collection is rebuilt with the origin subtracted, so
            ' with Origin (5,2) a point at (10,4) is stored as (5,2).
            For m As Integer = 1 To CurrentHatch.Segments.Count

                Dim hseg1 As SegmentlerStr = CurrentHatch.Segments(m)
                Dim Entseg1 As Entity = hseg1.Obje
                Entseg1.MoveEnd(-CurrentHatch.Origin.X, -CurrentHatch.Origin.Y, 0)
                Entseg1.regen()
                If Entseg1.Type = ObjectType.Nesne_PolyLine Then
                    Dim PL1 As PolyLineObj = Entseg1
                    PL1.regenVertex()
                    Entseg1 = PL1
                End If
                CurrentHatch.Segments(m).Obje = Entseg1

                Dim Pts1 As New Microsoft.VisualBasic.Collection
                For j As Integer = 1 To hseg1.points.Count
                    Pts1.Add(CType(hseg1.points(j), Vector) - CurrentHatch.Origin)
                Next
                CurrentHatch.Segments(m).points = Pts1
                Pts1 = Nothing
            Next
            ' The constructor gets a one-element vertex array and a zero origin. The real origin
            ' and segments are assigned right after, before the region, bounding box and regen
            ' calls that follow.
            Dim ssd1 As PolylineVertex() = New PolylineVertex(0) {}
            Dim Hatc2 As Hatch = New Hatch(ObjectType.Hatch, GID, New Vector(0, 0, 0), ssd1, Ent1._Layer, BoyaR _
                                            , Ent1.MyLineType, CurrentHatch._PatternName, _
                                            CurrentHatch.HatchAngle, CurrentHatch.HatchScale, Ent1._LineWeight)
            Hatc2.Origin = CurrentHatch.Origin
            Hatc2.Segments = CurrentHatch.Segments

            ' A zero scale is replaced with 5. A group 41 never leaves the scale at 0, because
            ' readHatchPattern turns non-positive values into 1.
            If Hatc2.HatchScale = 0 Then
                Hatc2.HatchScale = 5
            End If
            Hatc2.HatchRegionBul(False)
            Hatc2.HatchRegionSirala()
            Hatc2.BBoxupdate()
            Hatc2.regen()

            If BlockAktif = True Then
                _currentBlock.Objects.Add(Hatc2.Handle, Hatc2.Handle.GetHashCode.ToString)
            End If

            Hatc2 = Nothing
        End If

        ' Clearing CurrentHatch means it holds a hatch only while this method runs.
        CurrentHatch = Nothing

    End Sub
    ''' <summary>
    ''' Reads pattern data from the current 75 record until group code 0, storing angle and scale on
    ''' hatch1 and the line definitions in Pattern1. Pattern1 is then registered by its name.
    ''' </summary>
    Sub readHatchPattern(ByRef Pattern1 As HatcDefinitionStructure, ByRef hatch1 As Hatch)
        Dim patternAngle As Double = 0
        Dim patternScale As Double = 1
        Do While _groupCode <> 0
            Select Case _groupCode
                Case 52
                    'pattern angle
                    hatch1.HatchAngle = ParseDouble(_currentValue)
                    patternAngle = hatch1.HatchAngle

                    readRecord()
                Case 41
                    'pattern scale or spacing
                    patternScale = ParseDouble(_currentValue)
                    ' A group 41 of 0 or -2, for example, gives a scale of 1.
                    If patternScale <= 0.0 Then patternScale = 1
                    hatch1.HatchScale = patternScale

                    readRecord()
                Case 47
                    readRecord()
                ' The seed point count and the seed coordinates are read past.
                Case 98
                    readRecord()
                Case 10
                    readRecord()
                Case 20

                    readRecord()
                Case 75

                    Dim todo As String = _currentValue
                    readRecord()
                Case 76
                    Dim todo As String = _currentValue
                    readRecord()
                Case 77

                    readRecord()
                Case 78
                    ' the number of pattern definition lines

                    Dim nlines As Short = CShort(_currentValue)
                    ' BuildPatternItems receives the angle and scale known at this point, so it
                    ' relies on 52 and 41 coming before 78. It returns on the record after the
                    ' last pattern line, so no readRecord is needed here.
                    Call BuildPatternItems(Pattern1, patternScale, patternAngle, nlines)
                Case 450
                    'gradient fill
                    If CDbl(_currentValue) = 1 Then
                        ' When the gradient flag is 1, these thirteen calls move past this record
                        ' and the twelve that follow it; otherwise only this record is skipped.
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                        readRecord()
                    Else
                        readRecord()
                    End If

                Case Else
                    readRecord()
            End Select

        Loop
        ' The first definition read for a pattern name is kept, and later hatches with the same
        ' name do not replace it.
        If DocumentContext.HatchPatternsCollection.Contains(Pattern1.PatternName) = False Then
            DocumentContext.HatchPatternsCollection.Add(Pattern1, Pattern1.PatternName)
        End If

    End Sub
    ''' <summary>
    ''' Reads lineCount pattern lines in the fixed order angle, base X, base Y, offset X, offset Y,
    ''' dash count and dashes, without checking group codes. On entry the 78 record is current; on
    ''' exit the record after the last dash is current.
    ''' </summary>
    Private Sub BuildPatternItems(ByRef pattern As ObjLib.HatcDefinitionStructure, scale As Double, angle As Double, lineCount As Short)
        ' This readRecord runs even when lineCount is 0, so the 78 is always consumed.
        readRecord()

        Dim ang As Double, cosA As Double, sinA As Double
        Dim st1 As ObjLib.Vector, del1 As ObjLib.Vector
        For j = 0 To lineCount - 1 Step 1
            Dim item1 As New HatcDefinitionDetailStructure
            ang = ParseDouble(_currentValue)

            readRecord()
            st1.X = ParseDouble(_currentValue)

            readRecord()
            st1.Y = ParseDouble(_currentValue)

            readRecord()
            del1.X = ParseDouble(_currentValue)

            readRecord()
            del1.Y = ParseDouble(_currentValue)

            readRecord()
            Dim ndash As Short = CShort(_currentValue)
            readRecord()
            ' Setting scale to 1 makes the divisions below leave the values unchanged.
            scale = 1

            ' The base point is rotated by minus the hatch angle, so with an angle of 90 a base
            ' point of (1,0) becomes (0,-1).
            sinA = Math.Sin(angle * Math.PI / 180)
            cosA = Math.Cos(angle * Math.PI / 180)
            st1 = New Vector(cosA * st1.X / scale + sinA * st1.Y / scale, -sinA * st1.X / scale + cosA * st1.Y / scale, 0)
            ' The offset is rotated by minus this line's own angle, which expresses it along and
            ' across the line direction. A line at 45 with offset (1,1) gives about (1.414,0).
            sinA = Math.Sin(ang * Math.PI / 180)
            cosA = Math.Cos(ang * Math.PI / 180)
            del1 = New Vector(cosA * del1.X / scale + sinA * del1.Y / scale, -sinA * del1.X / scale + cosA * del1.Y / scale, 0)

            ' The stored angle is relative to the hatch angle, so a 45 line in a hatch drawn at 45
            ' gets 0.
            item1.angle = ang - angle
            item1.x = st1.X
            item1.y = st1.Y
            item1.dx = del1.X
            item1.dy = del1.Y


            ' A line without dashes still gets a one-element dash array holding 0, while a
            ' positive ndash gives exactly ndash entries.
            ReDim item1.dashes(0)
            If ndash > 0 Then
                ReDim item1.dashes(ndash - 1)
                For i = 0 To ndash - 1
                    item1.dashes(i) = ParseDouble(_currentValue) / scale

                    readRecord()
                Next
            End If

            pattern.PatternItems.Add(item1)

        Next
    End Sub
    ''' <summary>
    ''' Replaces each backslash, U or u, plus sign and four hex digits with the character they
    ''' encode, and copies all other text as it is.
    ''' </summary>
    Private Function DecodeUnicodeEscapes(text As String) As String
        ' parse unicode escape sequences such as \U+0041 in dxf text

        If String.IsNullOrEmpty(text) Then Return text ' fast exit
        Dim slen As Integer = text.Length
        Dim sb As New StringBuilder
        Dim i As Integer
        Dim c As Char
        Dim u As Integer
        For i = 0 To slen - 1
            c = text.Chars(i)
            ' The check i + 6 < slen ensures all seven characters of an escape lie inside the
            ' string before Substring reads the four digits.
            If c = "\"c AndAlso i + 6 < slen Then
                If text.Chars(i + 1) = "U"c OrElse text.Chars(i + 1) = "u"c Then
                    ' Four hex digits keep u at most 65535, which is within ChrW's range. If
                    ' parsing fails, the backslash is copied and scanning goes on with the next
                    ' character.
                    If text.Chars(i + 2) = "+"c AndAlso Int32.TryParse(text.Substring(i + 3, 4), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, u) Then
                        c = ChrW(u)
                        ' Together with the loop step, this moves past all seven characters of the
                        ' escape.
                        i += 6
                    End If
                End If
            End If
            sb.Append(c)
        Next
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Reads numPaths boundary paths starting on the 91 record and returns one collection holding
    ''' the segments of all of them. The collection is keyed by SecimID as "1", "2" and so on, and
    ''' GroupNo tells which path each segment belongs to.
    ''' </summary>
    Function ReadHatchBoundaryPaths(numPaths As Integer) As Microsoft.VisualBasic.Collection
        ' a boundary definition may consist of several external or internal disconnected areas
        ' each path may be a polyline or have as many sub-elements as there are boundary edges
        ' a polyline boundary path has a bulge flag in the edge data
        ' the definition is repeated for each boundary path
        readRecord()
        Dim segmentler As New Microsoft.VisualBasic.Collection
        Dim boundaryPathCount As Integer = 0
        ' The loop stops at group code 0 or once numPaths paths have been counted, leaving the
        ' records after the last path for the caller. With numPaths 0 the body never runs.
        Do While _groupCode <> 0 And boundaryPathCount < numPaths
            Select Case _groupCode
                Case 92
                    'Boundary path type flag
                    Dim pathType As HatchBoundaryPathTypeFlag = 5
                    pathType = Val(_currentValue)

                    ' A polyline path is read in one call. Other paths only skip the 92 here and
                    ' are picked up when their 93 edge count arrives.
                    If pathType.HasFlag(HatchBoundaryPathTypeFlag.Polyline) Then

                        Dim Plin1 As New PolyLineObj
                        Plin1.Type = ObjectType.Nesne_PolyLine

                        Plin1.Points = ReadEdgePolylineBoundaryPath()
                        boundaryPathCount += 1


                        Plin1.regenVertex()

                        Dim ssdf As New SegmentlerStr
                        ssdf.Obje = Plin1
                        ssdf.GroupNo = boundaryPathCount
                        ' SecimID continues the numbering across all paths, so it stays unique as
                        ' a collection key.
                        ssdf.SecimID = segmentler.Count + 1
                        ssdf.points = New Microsoft.VisualBasic.Collection
                        For i2 As Integer = 1 To Plin1.vertexler.Count - 1
                            ssdf.points.Add(Plin1.vertexler(i2).Location)
                        Next
                        segmentler.Add(ssdf, ssdf.SecimID.ToString)

                        Plin1 = Nothing

                    Else
                        readRecord()
                    End If
                Case 93
                    Dim nedge As Double = Val(_currentValue)
                    ' The path counter is raised before the edges are read, so every edge of this
                    ' path gets the new GroupNo.
                    boundaryPathCount += 1
                    ReadEdgeBoundaryPath(nedge, segmentler, boundaryPathCount)
                Case Else
                    readRecord()
            End Select
        Loop
        Return segmentler
    End Function
    ''' <summary>
    ''' Reads up to numedges edges, each of which must start with group 72 (1 line, 2 circular arc,
    ''' 3 elliptic arc, 4 spline); any other code ends the loop early. Each recognized edge becomes
    ''' one SegmentlerStr appended to segmentler, with points that trace it.
    ''' </summary>
    Sub ReadEdgeBoundaryPath(numedges As Integer, segmentler As Microsoft.VisualBasic.Collection, GroupNo As Integer)
        ' Moves past the 93 record to the first 72.
        readRecord()
        Dim Points2() As PolylineVertex = New PolylineVertex(0) {}

        For i As Integer = 1 To numedges
            If _groupCode <> 72 Then Exit For
            Dim edgetype As Double = Val(_currentValue)
            If edgetype = 1 Then
                ' For a line edge, the start X and Y and the end X and Y follow in four records.
                readRecord()
                Dim st1x As Double = ParseDouble(_currentValue)
                readRecord()
                Dim st1y As Double = ParseDouble(_currentValue)
                readRecord()
                Dim et1x As Double = ParseDouble(_currentValue)
                readRecord()
                Dim et1y As Double = ParseDouble(_currentValue)
                readRecord()

                Dim Lin1 As New Line
                Lin1.Type = ObjectType.Nesne_Line
                Lin1.StartPt = New Vector(st1x, st1y, 0)
                Lin1.EndPt = New Vector(et1x, et1y, 0)
                Dim ss1 As New SegmentlerStr
                With ss1
                    .Obje = Lin1
                    .GroupNo = GroupNo
                    .SecimID = segmentler.Count + 1
                    .points = New Microsoft.VisualBasic.Collection
                    .points.Add(Lin1.StartPt)
                    .points.Add(Lin1.EndPt)
                End With
                segmentler.Add(ss1, ss1.SecimID.ToString)

                Lin1 = Nothing

            ElseIf edgetype = 2 Then

                ' For an arc edge, the records are center X and Y, radius, start and end angles in
                ' degrees, and the counter-clockwise flag.
                readRecord()

                Dim cx As Double = ParseDouble(_currentValue)
                readRecord()
                Dim cy As Double = ParseDouble(_currentValue)
                readRecord()
                Dim r1 As Double = ParseDouble(_currentValue)
                readRecord()
                Dim sa As Double = ParseDouble(_currentValue)
                readRecord()
                Dim ea As Double = ParseDouble(_currentValue)
                readRecord()
                Dim isccw As Integer = Val(_currentValue)
                readRecord()

                Dim arc1 As New Arc
                arc1.Type = ObjectType.Nesne_Arc
                arc1.Center = New Vector(cx, cy, 0)
                If isccw <> 0 Then
                    arc1._StartAngle = sa * Math.PI / 180
                    arc1._EndAngle = ea * Math.PI / 180
                Else
                    ' A clockwise edge is mirrored, as for the ellipse edge.
                    arc1._StartAngle = 2 * Math.PI - (ea * Math.PI / 180)
                    arc1._EndAngle = 2 * Math.PI - (sa * Math.PI / 180)
                End If
                arc1._Radius = r1
                ' This keeps the end above the start, so a counter-clockwise edge from 300 to 60
                ' becomes 300 to 420 degrees. A clockwise edge from 30 to 90 is first mirrored to
                ' 270 to 330.
                If arc1._StartAngle > arc1._EndAngle Then arc1._EndAngle += 2 * Math.PI

                Dim ss1 As New SegmentlerStr
                With ss1
                    .Obje = arc1
                    .GroupNo = GroupNo
                    .SecimID = segmentler.Count + 1
                    .points = New Microsoft.VisualBasic.Collection

                    ' The shared segment setting is 32 only while the step is computed and is
                    ' restored afterwards. A 90 degree arc gives steps of 2.8125 degrees.
                    Dim oldSegments As Integer = DocumentContext.segmentsayisi
                    DocumentContext.segmentsayisi = 32
                    Dim aci As Double = Math.Abs(arc1._StartAngle - arc1._EndAngle) / DocumentContext.segmentsayisi
                    ' The loop stops one step short of the end, and the exact end point is added
                    ' after it, so rounding in the step cannot leave the arc short of its end.
                    For i2 As Double = arc1._StartAngle To arc1._EndAngle - aci Step aci
                        Dim vx As Double = arc1.Center.X + arc1._Radius * Math.Cos(i2)
                        Dim vy As Double = arc1.Center.Y + arc1._Radius * Math.Sin(i2)
                        .points.Add(New Vector(vx, vy, 0))
                    Next
                    Dim endX As Double = arc1.Center.X + arc1._Radius * Math.Cos(arc1._EndAngle)
                    Dim endY As Double = arc1.Center.Y + arc1._Radius * Math.Sin(arc1._EndAngle)
                    .points.Add(New Vector(endX, endY, 0))
                    DocumentContext.segmentsayisi = oldSegments
                End With

                segmentler.Add(ss1, ss1.SecimID.ToString)

                arc1 = Nothing

            ElseIf edgetype = 3 Then

                ' For an ellipse edge, the records are center, major axis end point relative to
                ' the center, minor-to-major ratio, start and end parameters, and the
                ' counter-clockwise flag.
                readRecord()
                Dim cx As Double = ParseDouble(_currentValue)
                readRecord()
                Dim cy As Double = ParseDouble(_currentValue)
                readRecord()
                Dim mx As Double = ParseDouble(_currentValue)
                readRecord()
                Dim my As Double = ParseDouble(_currentValue)
                readRecord()
                Dim ratio As Double = ParseDouble(_currentValue)
                readRecord()
                Dim sa As Double = ParseDouble(_currentValue)
                readRecord()
                Dim ea As Double = ParseDouble(_currentValue)
                readRecord()
                Dim isccw As Boolean = Not (Val(_currentValue) = 0)
                readRecord()

                Dim Ell As New Ellipse
                Ell.Type = ObjectType.Nesne_Ellipse
                Ell.m_center = New Vector(cx, cy, 0)
                ' The major axis is stored doubled and the ratio halved. The radii below undo
                ' this, so mRA1 is the read axis length and mRB1 is that length times the read
                ' ratio.
                Ell.m_MajorAxisPt = New Vector(mx, my, 0) * 2
                Ell.Ratio = ratio / 2
                If isccw = True Then
                    Ell.m_startAngle = sa * Math.PI / 180
                    Ell.m_endAngle = ea * Math.PI / 180
                Else
                    Ell.m_startAngle = 2 * Math.PI - (ea * Math.PI / 180)
                    Ell.m_endAngle = 2 * Math.PI - (sa * Math.PI / 180)
                End If

                Dim mAxVect1 As Vector = Ell.m_MajorAxisPt
                Dim mRA1 As Double = Ell.m_MajorAxisPt.Lenght / 2
                Dim mRB1 As Double = mRA1 * Ell.Ratio * 2
                Dim sina As Double
                Dim cosa As Double

                Dim cang As Double
                Dim sang As Double

                ' With a zero rotation the sina terms vanish, giving dx = mRB1 cos t and dy = mRA1
                ' sin t, and GetAngle's result is treated as degrees. For axis (10,0), ratio 0.5
                ' and a start of 45 degrees, dx is about 3.54 and dy about 7.07, which gives about
                ' 63.4 degrees.
                sina = Math.Sin(0)
                cosa = Math.Cos(0)
                sang = Math.Sin(Ell.m_startAngle)
                cang = Math.Cos(Ell.m_startAngle)
                Dim dx As Double = mRB1 * cang * cosa - mRA1 * sang * sina
                Dim dy As Double = mRB1 * cang * sina + mRA1 * sang * cosa
                Dim ang1 As Double = DocumentContext.GetAngle(New Vector(1, 0, 0), New Vector(dx, dy, 0))
                Ell.m_startAngle = ang1 * Math.PI / 180

                sang = Math.Sin(Ell.m_endAngle)
                cang = Math.Cos(Ell.m_endAngle)
                dx = mRB1 * cang * cosa - mRA1 * sang * sina
                dy = mRB1 * cang * sina + mRA1 * sang * cosa
                ang1 = DocumentContext.GetAngle(New Vector(1, 0, 0), New Vector(dx, dy, 0))
                Ell.m_endAngle = ang1 * Math.PI / 180

                ' Adding a full turn keeps the end angle above the start angle.
                If Ell.m_endAngle < Ell.m_startAngle Then Ell.m_endAngle += 2 * Math.PI
                ' The ellipse vertices are generated with the shared segment setting at 64, and
                ' the setting is restored right after.
                Dim resl As Integer = DocumentContext.segmentsayisi
                DocumentContext.segmentsayisi = 64
                Ell.regenVertex()
                DocumentContext.segmentsayisi = resl

                Dim Plin1 As New PolyLineObj
                Plin1.Type = ObjectType.Nesne_PolyLine
                ReDim Plin1.Points(Ell.vertexler.Count - 1)
                For j = 0 To Ell.vertexler.Count - 1

                    Plin1.Points(j) = New PolylineVertex
                    Plin1.Points(j).Location = Ell.vertexler(j)
                Next
                Plin1.regenVertex()
                Dim ss1 As New SegmentlerStr
                With ss1
                    .Obje = Plin1
                    .GroupNo = GroupNo
                    .SecimID = segmentler.Count + 1
                    .points = New Microsoft.VisualBasic.Collection

                    For i2 As Integer = 0 To Ell.vertexler.Count - 1

                        .points.Add(Ell.vertexler(i2))

                    Next
                End With

                segmentler.Add(ss1, ss1.SecimID.ToString)

                Plin1 = Nothing

            ElseIf edgetype = 4 Then

                ' For a spline edge, the header records for degree, the rational and periodic
                ' flags, and the knot and control point counts are read in this order.
                readRecord() ' 94 degree
                Dim sd As Double = Val(_currentValue)

                readRecord() ' 73 rational
                Dim rational As Boolean = Not (Val(_currentValue) = 0)

                readRecord() ' 74 periodic
                Dim periodic As Boolean = Not (Val(_currentValue) = 0)

                readRecord() ' 95 number of knots
                Dim nkt As Double = Val(_currentValue)

                readRecord() ' 96 number of control points
                Dim np As Double = Val(_currentValue)
                readRecord()


                ' Knot values and any group 42 weights are read past, and only control point X and
                ' Y are kept. Each loop ends early if the expected group code is absent.
                For j As Double = 1 To nkt
                    If _groupCode <> 40 Then Exit For
                    Dim knotj As Double = ParseDouble(_currentValue)

                    readRecord() ' 40
                Next


                Dim pts1 As New ArrayList
                For ip As Double = 1 To np
                    If _groupCode <> 10 Then Exit For

                    Dim dx As Double = ParseDouble(_currentValue)

                    readRecord() ' 10
                    Dim dy As Double = ParseDouble(_currentValue)

                    readRecord() ' 20

                    If _groupCode = 42 Then
                        Dim w As Double = ParseDouble(_currentValue)
                        readRecord()
                    End If

                    pts1.Add(New Vector(dx, dy, 0))
                Next

                ' The spline is regenerated from its control points, and its vertices are copied
                ' into a polyline, which is what the segment stores.
                Dim Splin As New Spline
                Splin.Type = ObjectType.Nesne_Spline
                Splin.TypeAlt = ObjectType.Nesne_Line

                ReDim Splin.Points(pts1.Count - 1)
                For j1 As Integer = 0 To pts1.Count - 1
                    Splin.Points(j1) = New PolylineVertex
                    Splin.Points(j1).Location = pts1(j1)
                Next
                Splin.regenVertex()
                Dim Plin1 As New PolyLineObj
                Plin1.Type = ObjectType.Nesne_PolyLine
                ReDim Plin1.Points(Splin.vertexler.Count - 1)
                For j2 As Integer = 0 To Splin.vertexler.Count - 1
                    Plin1.Points(j2) = New PolylineVertex
                    Plin1.Points(j2).Location = Splin.vertexler(j2)
                Next

                Dim ss1 As New SegmentlerStr
                With ss1
                    .Obje = Plin1
                    .GroupNo = GroupNo
                    .points = New Microsoft.VisualBasic.Collection

                    For j3 As Integer = 0 To Splin.vertexler.Count - 1

                        .points.Add(Splin.vertexler(j3))

                    Next
                    .SecimID = segmentler.Count + 1
                End With


                segmentler.Add(ss1, ss1.SecimID.ToString)


                Plin1 = Nothing

            Else
                ' An unknown edge type only moves past its 72 record.
                readRecord()

            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads one polyline boundary path with the 92 record current on entry. It reads the bulge
    ''' flag (72), closed flag (73) and vertex count (93), then X, Y and, when the flag is set, a
    ''' bulge for each vertex.
    ''' </summary>
    Function ReadEdgePolylineBoundaryPath() As ObjLib.PolylineVertex()

        readRecord()
        Dim hasBulge As Boolean = Val(_currentValue) <> 0

        Dim bulge As Double = 0
        readRecord()
        Dim isClosed As Double = Val(_currentValue)

        readRecord()
        Dim numVertices As Double = Val(_currentValue)
        readRecord()

        Dim Points2 As New List(Of ObjLib.PolylineVertex)

        ' Reading stops at the first record that is not a group 10, so the array may hold fewer
        ' than numVertices vertices.
        For i As Double = 0 To numVertices - 1
            If _groupCode <> 10 Then Exit For
            Dim px As Double = ParseDouble(_currentValue)

            readRecord()
            Dim py As Double = ParseDouble(_currentValue)

            readRecord()

            bulge = 0
            If hasBulge = True Then
                bulge = ParseDouble(_currentValue)

                readRecord()
            End If
            Dim vertex1 As New PolylineVertex
            vertex1.Location = New Vector(px, py, 0)
            vertex1.Bulge = bulge
            Points2.Add(vertex1)
        Next
        Return Points2.ToArray()

    End Function
    ''' <summary>
    ''' Reads a POINT entity's coordinates and thickness up to group code 0 and builds a PointEnt
    ''' with Ent1's layer and color.
    ''' </summary>
    Sub ReadEntity_Point(Ent1 As Line, BlockAktif As Boolean)

        ' Pnt1's fields are set directly as records arrive, so coordinates missing from the
        ' records keep their default value.
        Dim Pnt1 As Vector
        ' Thickness is 1 unless a group 39 supplies another value.
        Dim thickness As Double = 1
        Dim xdatabol As Collection = Nothing


        readRecord()

        Do While _groupCode <> 0
            Select Case _groupCode
                Case 10
                    Pnt1.X = ParseDouble(_currentValue)

                    readRecord()
                Case 20
                    Pnt1.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30
                    Pnt1.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 39
                    thickness = ParseDouble(_currentValue)
                    readRecord()

                Case 1001
                    xdatabol = New Collection
                    readRecord()
                Case 1000
                    xdatabol.Add(_currentValue)
                    readRecord()
                Case 1040
                    xdatabol.Add(_currentValue)
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop

        ' Outside a block a fresh id is taken, while block members use 0 and are then added to
        ' _currentBlock by handle.
        Dim GID As Integer = DocumentContext.GetGlID()
        Dim BoyaR As AciColor = Ent1._Color
        If BlockAktif = True Then
            GID = 0
        End If

        Dim point1 As New PointEnt(Pnt1, 1, GID, Ent1._Layer, BoyaR, thickness)
        point1.regen()

        If BlockAktif = True Then
            _currentBlock.Objects.Add(point1.Handle, point1.Handle.GetHashCode.ToString)
        End If
        point1 = Nothing
        xdatabol = Nothing

    End Sub

#End Region

End Class
