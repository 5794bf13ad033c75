' Turns DXF entity records for 3D faces, lightweight and classic polylines, splines, circles,
' ellipses, arcs and dimensions into ObjLib geometry objects. Each reader begins with readRecord,
' so the record current on entry is passed over unread. It then loops over the group code/value
' pairs held in the shared _groupCode and _currentValue fields until group code 0 marks the next
' entity. Layer, color, line type, line weight and line type scale are always copied from the Ent1
' argument rather than read here. With BlockAktif set, the finished object is added to
' _currentBlock.Objects, keyed by its handle's hash code; otherwise it gets an id from
' DocumentContext.GetGlID.
Imports ObjLib

Partial Public Class DxfMain

    ''' <summary>
    ''' Reads a 3DFACE as one straight Line. Only the first corner (10/20/30) and second corner
    ''' (11/21/31) are kept, and the remaining corner codes fall into Case Else. A face with corners
    ''' (0,0,0), (5,0,0), (5,5,0) therefore becomes a segment from (0,0,0) to (5,0,0).
    ''' </summary>
    Public Sub ReadEntity_3DFACE(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
#Disable Warning BC42016 ' Conversion from 'Double' to 'Integer' may lose data.
        ' Any exception in parsing or construction is shown with MsgBox and the entity is dropped.
        ' The reader stays at whatever record was current when the failure happened.
        Try
            Dim pt1, pt2 As Vector
            Dim XData As Collection = Nothing
            Dim grCode As Integer

            readRecord()
            While _groupCode <> 0
                grCode = _groupCode
                Select Case grCode
                    Case 10
                        pt1.X = ParseDouble(_currentValue)
                        readRecord()
                    Case 20
                        pt1.Y = ParseDouble(_currentValue)
                        readRecord()
                    Case 30
                        pt1.Z = ParseDouble(_currentValue)
                        readRecord()

                    Case 11
                        pt2.X = ParseDouble(_currentValue)
                        readRecord()
                    Case 21
                        pt2.Y = ParseDouble(_currentValue)
                        readRecord()
                    Case 31
                        pt2.Z = ParseDouble(_currentValue)
                        readRecord()
                    ' Group 39 is thickness. It is parsed to keep the record consumed, but the
                    ' value is thrown away, so faces always come out flat.
                    Case 39
                        Dim x As Double = ParseDouble(_currentValue)
                        readRecord()
                    ' Group 1001 names an extended-data application and starts a fresh collection.
                    ' Each later 1000 string or 1040 real is appended to it as text. The
                    ' collection is released at the end of the method without being read.
                    Case 1001
                        XData = New Collection
                        readRecord()
                    Case 1000, 1040
                        XData.Add(_currentValue)
                        readRecord()

                    Case Else
                        'this is a group code that we are going to skip
                        readRecord()
                End Select
            End While
            'add the line to tha Vport object
            Dim tmp As Integer
            ' The id is requested on both paths, but only the model-space constructor uses it.
            tmp = DocumentContext.GetGlID

            Dim tmpColor As ObjLib.AciColor
            tmpColor = Ent1._Color

            ' Outside a block, the line is built only when its owner matches CurrentOwner, or when
            ' CurrentOwner is model space. The 1 passed to the constructor is the same value the
            ' block path assigns to Type.
            If BlockAktif = False Then
                If Ent1.owner = CurrentOwner Or CurrentOwner = strModelSpace Then
                    Dim tmplayer As New Line(pt1, pt2, 1, tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
                    tmplayer._LineTypeScale = Ent1._LineTypeScale
                End If
            Else
                ' Inside a block, the line is assembled property by property and gets no id from
                ' GetGlID.
                Dim tmpLineBloack As New Line
                tmpLineBloack.StartPt = pt1
                tmpLineBloack.EndPt = pt2

                tmpLineBloack._Layer = Ent1._Layer
                tmpLineBloack.MyLineType = Ent1.MyLineType
                tmpLineBloack._LineTypeScale = Ent1._LineTypeScale
                tmpLineBloack._LineWeight = Ent1._LineWeight
                tmpLineBloack._Color = tmpColor

                ' GCHandle.Alloc creates a normal handle that keeps the Line reachable. ToIntPtr
                ' turns it into the IntPtr stored in Handle, which later serves as the block key.
                ' The local is then overwritten without calling Free, so the allocation stays
                ' alive after this method returns.
                Dim CircleHandle As System.Runtime.InteropServices.GCHandle
                CircleHandle = New System.Runtime.InteropServices.GCHandle
                CircleHandle = Runtime.InteropServices.GCHandle.Alloc(tmpLineBloack)
                tmpLineBloack.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(CircleHandle)
                CircleHandle = New System.Runtime.InteropServices.GCHandle

                tmpLineBloack.Type = 1
                tmpLineBloack.BBoxupdate()


                ' The collection key is the IntPtr's hash code turned into a string, and the
                ' stored value is the IntPtr itself.
                _currentBlock.Objects.Add(tmpLineBloack.Handle, tmpLineBloack.Handle.GetHashCode.ToString)

                tmpLineBloack = Nothing
            End If

            XData = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads an LWPOLYLINE into a PolyLineObj. A vertex is created only when its Y (group 20)
    ''' arrives. Groups 40, 41 and 42 then attach width and bulge to the most recent vertex, so the
    ''' per-vertex values must follow that vertex's coordinates.
    ''' </summary>
    Public Sub ReadEntity_lwPolyLine(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        readRecord()
        ' Despite its name, dBulge holds the constant width from group 43. It is applied as start
        ' and end width to every vertex created after that record; a value of 0 leaves widths
        ' untouched.
        Dim dBulge As Double
        Dim intIndex As Integer = 0
        Dim Polyline As New ObjLib.PolylineVertex
        Dim blClose As Boolean = False

        ' pline starts with one slot and grows on demand through EnsureVertexCapacity. intIndex
        ' counts the vertices actually filled, so it is the next free slot.
        Dim pline(0) As PolylineVertex

        Dim pt As New Vector

        Dim grCode As Integer


        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode


                Case 38 ' distance from ECS xy plane to shape's elevation = 0
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()
                Case 39 'this is a group code that we are going to skip which is thickness 
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()

                Case 43 ' Constant width
                    dBulge = ParseDouble(_currentValue)
                    readRecord()
                ' Start and end widths go to the last vertex created. If they appear before any
                ' vertex, they are read past and ignored.
                Case 40 ' The value of the starting width
                    If intIndex > 0 Then pline(intIndex - 1).StartWidth = ParseDouble(_currentValue)
                    readRecord()
                Case 41 ' The value of the Ending width
                    If intIndex > 0 Then pline(intIndex - 1).EndWidth = ParseDouble(_currentValue)
                    readRecord()


                ' The flag is matched as a whole number, not bit by bit. Exactly 1 closes the
                ' shape. 0 and the single-bit values 2 through 128 leave it open. Any other value
                ' (for example 129 = 128 + 1, or 3) falls into Case Else and also closes it.
                Case 70
                    Dim flagval As Double
                    flagval = Val(_currentValue)
                    Select Case flagval
                        Case 0
                            'Nothing
                        Case 1
                            blClose = True
                        Case 2
                        Case 4
                        Case 8
                        Case 16
                        Case 32
                        Case 64
                        Case 128
                        Case Else
                            blClose = True
                    End Select
                    readRecord()
                ' The declared vertex count is not used; the array grows as vertices arrive and is
                ' trimmed at the end.
                Case 90 ' Number of Vertices 
                    readRecord()
                ' X is only buffered in pt until the matching Y arrives. If two X values come in a
                ' row, the second one overwrites the first.
                Case 10

                    pt.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    pt.Y = ParseDouble(_currentValue)


                    ' A new vertex is created for each Y, with Z fixed at 0, since lightweight
                    ' polylines are planar here.
                    Polyline = New ObjLib.PolylineVertex
                    Polyline.Location = New Vector(pt.X, pt.Y, 0)
                    If dBulge <> 0 Then
                        Polyline.StartWidth = dBulge
                        Polyline.EndWidth = dBulge
                    End If
                    ' Grows the array when needed. Starting from length 1: index 1 gives length 2,
                    ' index 2 gives length 4, and index 4 gives length 8.
                    EnsureVertexCapacity(pline, intIndex)
                    pline(intIndex) = Polyline
                    intIndex += 1

                    readRecord()


                ' Group 42 is the bulge of the segment that starts at the last vertex. It is
                ' ignored if it appears before the first vertex.
                Case 42
                    If intIndex > 0 Then pline(intIndex - 1).Bulge = ParseDouble(_currentValue)
                    readRecord()

                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While
        ' Trims the spare capacity. For example, 5 vertices in an array of length 8 becomes
        ' pline(4). With no vertices, the single default element from the initial Dim stays in
        ' place.
        If intIndex > 0 AndAlso pline.Length <> intIndex Then ReDim Preserve pline(intIndex - 1)
        'add the linearObject to tha Vport object


        Dim tmp As Integer

        tmp = DocumentContext.GetGlID()

        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        ' Assigning Nothing to an Integer sets it to 0, so block members are constructed with id
        ' 0.
        If BlockAktif = True Then tmp = Nothing
        ' The polyline is constructed and regenerated in the same way whether or not a block is
        ' active; only the id and the final Add differ.
        Dim linearObj As New PolyLineObj(ObjectType.Nesne_PolyLine, tmp, pline, blClose, Ent1._Layer, tmpColor, False, Ent1.MyLineType, Ent1._LineWeight)
        linearObj._LineTypeScale = Ent1._LineTypeScale
        linearObj.regen()
        If BlockAktif = True Then
            ' Block members are stored under the string form of their handle's hash code, as in
            ' the other readers.
            _currentBlock.Objects.Add(linearObj.Handle, linearObj.Handle.GetHashCode.ToString)
        End If
        linearObj = Nothing

    End Sub

    ''' <summary>
    ''' Reads a classic POLYLINE in three stages: header fields up to the first group 0, then VERTEX
    ''' subentities until the SEQEND name, then SEQEND's own fields up to the next entity. Only X
    ''' and Y of each vertex survive; width, bulge and Z are read past.
    ''' </summary>
    Public Sub ReadEntity_PolyLine(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        readRecord()
        Dim blClose As Boolean = False


        Dim pline(0) As PolylineVertex

        Dim polylines As List(Of PolylineVertex)
        While _groupCode <> 0
            Select Case _groupCode


                Case 38 ' distance from ECS xy plane to shape's elevation = 0
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()


                Case 30
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()

                Case 39 'this is a group code that we are going to skip which is thickness

                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()

                ' Here the flag is tested bit by bit, unlike the lightweight reader. Any odd value
                ' closes the polyline, for example 129 = 128 + 1.
                Case 70
                    Dim flagval As Double
                    flagval = CInt(_currentValue)
                    If (CLng(flagval) And 1) = 1 Then blClose = True


                    readRecord()
                Case 75
                    ' The surface type is converted implicitly from the text value and then
                    ' discarded.
                    Dim surfacetype As Integer = _currentValue

                    readRecord()
                Case 71

                    readRecord()
                Case 72

                    readRecord()

                ' The extrusion direction is skipped, so the vertices are always taken as lying in
                ' the XY plane.
                Case 210, 220, 230

                    readRecord()

                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While

        'read the vertex
        polylines = New List(Of PolylineVertex)
        ' Loops until the current value equals str_Seqend. Each VERTEX's fields are read up to the
        ' next group 0, which is the name record of the following VERTEX or of SEQEND, and that
        ' name is then tested again here.
        While _currentValue <> str_Seqend
            If _currentValue = strVertex Then
                readRecord()
                ' A fresh vertex is made for each VERTEX record, so coordinates never carry over
                ' from the previous one.
                Dim Vertex As New PolylineVertex
                While _groupCode <> 0
                    Select Case _groupCode

                        Case Is = 5 ' handle
                            ' The handle is parsed, but the result is not kept.
                            ParseHandle(_currentValue)
                            readRecord()
                        Case Is = 8

                            readRecord()
                        Case Is = 62, 420

                            readRecord()
                        Case Is = 6

                            readRecord()
                        Case 10
                            Vertex.Location.X = ParseDouble(_currentValue)
                            readRecord()

                        Case 20
                            Vertex.Location.Y = ParseDouble(_currentValue)
                            readRecord()

                        ' Z is forced to 0 whatever the file says, keeping classic polylines
                        ' planar like the lightweight ones.
                        Case 30
                            Vertex.Location.Z = 0
                            readRecord()

                        ' Widths (40, 41) and bulge (42) are consumed but not stored, so classic
                        ' polylines come out with straight, zero-width segments.
                        Case 40
                            readRecord()
                        Case 41
                            readRecord()
                        Case 42
                            readRecord()
                        Case 70
                            'flags (bit-coded; default 0: These are the bit-coded values: 
                            '1 = Extra vertex that is created by the curve-fitting 
                            '2 = Curve-fit tangent defined for this vertex. A curve-fit tangent 
                            'direction of 0 may be omitted from the DXF output but is 
                            'significant if this bit is set. 
                            '4 = Spline vertex created by spline-fitting 
                            '8 = Spline frame control point 
                            '16 = 3D Polyline vertex 
                            '32 = 3D polygon mesh 
                            '64 = Polyface mesh vertex

                            'Polyline Flag (bit-coded); default is 0: 1 = Closed; 128 = Plinegen

                            readRecord()
                        Case 71
                            'Polygon mesh M vertex index (used for POLYFACE; optional) 
                            readRecord()
                        Case 72
                            'Polygon mesh N vertex index (used for POLYFACE; optional)
                            readRecord()
                        Case 73
                            'Face number (only set for the vertices that define a face and which follow the face record)
                            readRecord()
                        Case 74
                            'Visibility of edge that begins with this vertex: 0 = Invisible; 1 = Visible
                            readRecord()
                        Case Else
                            readRecord()
                    End Select
                End While


                ' The vertex is appended once its fields end at the next group 0.
                polylines.Add(Vertex)
            End If
        End While
        ' Steps off the SEQEND name record; the loop below then skips SEQEND's handle and layer
        ' until the next entity starts.
        readRecord()


        While _groupCode <> 0
            Select Case _groupCode

                Case Is = 5 ' handle
                    ParseHandle(_currentValue)
                    readRecord()
                Case 8
                    readRecord()
                Case Else
                    readRecord()
            End Select
        End While


        ' With no vertices, ToArray returns an empty array, unlike the lightweight path, which
        ' keeps one default element.
        pline = polylines.ToArray
        polylines = Nothing

        Dim tmp As Integer
        tmp = DocumentContext.GetGlID()
        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        ' Inside a block the id is 0, and the object is added to _currentBlock below.
        If BlockAktif = True Then tmp = Nothing
        Dim splineObj As New PolyLineObj(ObjectType.Nesne_PolyLine, tmp, pline, blClose, Ent1._Layer, tmpColor,
        False, Ent1.MyLineType, Ent1._LineWeight)
        splineObj._LineTypeScale = Ent1._LineTypeScale
        splineObj.regen()
        If BlockAktif = True Then
            _currentBlock.Objects.Add(splineObj.Handle, splineObj.Handle.GetHashCode.ToString)
        End If
        splineObj = Nothing


    End Sub

    ''' <summary>
    ''' Reads a SPLINE. Control points (groups 10/20/30) and fit points (groups 11/21/31) are
    ''' gathered into separate arrays. The group 70 flag picks which array is passed to the Spline
    ''' object.
    ''' </summary>
    Public Sub ReadEntity_spline(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)

        'see doc for AutoCAD 2002 DXF Reference Pag [161-162]
        'I've read 20 and 30 groups without true result until I have compared 
        'the Original DXF(Code via VB.NET) and DXF(Original Via CAD) 
        readRecord()
        ' splineType stays 0, meaning fit points, only if no group 70 record appears or the flag
        ' is exactly 1064. Every other flag value selects control points (1).
        Dim splineType As Integer = 0
        Dim intKnot As Integer = 0
        Dim Polyline As New PolylineVertex

        Dim blClose As Boolean = False
        ' ptConctrolPt collects control points, counted by intKnot; pline collects fit points,
        ' counted by ptCount. Both start with one slot and grow through EnsureVertexCapacity.
        Dim ptConctrolPt(0) As PolylineVertex
        Dim pline(0) As PolylineVertex

        Dim ptCount As Integer
        Dim grCode As Integer

        Dim splineObj As Spline

        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                ' Bit 1 sets closed, tested bit by bit. The type is then chosen by exact value. A
                ' flag of 9 gives closed with control points. A flag of 1064 gives open (it is
                ' even) with fit points.
                Case 70

                    Dim flagval As Double
                    flagval = Val(_currentValue)
                    If (CLng(flagval) And 1) = 1 Then blClose = True
                    Select Case flagval
                        Case 8
                            splineType = 1
                        Case 1064
                            splineType = 0

                        Case Else
                            splineType = 1
                    End Select
                    readRecord()


                ' The declared knot and fit-point counts are ignored; the arrays grow as points
                ' arrive.
                Case 73 'Spline Vertex Number
                    readRecord()


                Case 74 'Fit point number
                    readRecord()



                ' Each group 10 starts a new control point. Groups 20 and 30 then fill Y and Z of
                ' that latest point, so X must come first. A Y or Z that arrives before any X is
                ' dropped.
                Case 10 ' Coordinate X
                    intKnot = intKnot + 1
                    Polyline = New PolylineVertex
                    Polyline.Location = New Vector
                    Polyline.Location.X = ParseDouble(_currentValue)

                    EnsureVertexCapacity(ptConctrolPt, intKnot - 1)
                    ptConctrolPt(intKnot - 1) = Polyline
                    readRecord()

                Case 20 'Coordinate Y
                    If intKnot > 0 Then ptConctrolPt(intKnot - 1).Location.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30 'Coordinate Z
                    If intKnot > 0 Then ptConctrolPt(intKnot - 1).Location.Z = ParseDouble(_currentValue)
                    readRecord()
                ' Fit points follow the same pattern as control points: 11 starts a point, and 21
                ' and 31 fill the latest one.
                Case 11 ' Coordinate X
                    ptCount = ptCount + 1
                    Polyline = New PolylineVertex
                    Polyline.Location = New Vector
                    Polyline.Location.X = ParseDouble(_currentValue)

                    EnsureVertexCapacity(pline, ptCount - 1)
                    pline(ptCount - 1) = Polyline
                    readRecord()

                Case 21 'Coordinate Y
                    If ptCount > 0 Then pline(ptCount - 1).Location.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 31 'Coordinate Z
                    If ptCount > 0 Then pline(ptCount - 1).Location.Z = ParseDouble(_currentValue)
                    readRecord()


                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While

        ' Both arrays are trimmed to their counts. An array that never received a point keeps its
        ' single default element.
        If intKnot > 0 AndAlso ptConctrolPt.Length <> intKnot Then ReDim Preserve ptConctrolPt(intKnot - 1)
        If ptCount > 0 AndAlso pline.Length <> ptCount Then ReDim Preserve pline(ptCount - 1)

        'add the Spline to tha Vport object
        Dim tmp As Integer
        tmp = DocumentContext.GetGlID()

        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color

        If BlockAktif = True Then tmp = Nothing
        Dim FinalPoint(0) As PolylineVertex

        ' Only the chosen array reaches the Spline, and TypeAlt records which kind it holds.
        If splineType = 0 Then
            FinalPoint = pline
        Else
            FinalPoint = ptConctrolPt
        End If
        splineObj = New Spline(ObjectType.Nesne_Spline, tmp, FinalPoint, blClose,
        Ent1._Layer, tmpColor, False, Ent1.MyLineType, Ent1._LineWeight)
        splineObj._LineTypeScale = Ent1._LineTypeScale
        splineObj.TypeAlt = splineType

        ' regenVertex runs before regen, as in the ellipse reader.
        splineObj.regenVertex()
        splineObj.regen()

        If BlockAktif = True Then
            _currentBlock.Objects.Add(splineObj.Handle, splineObj.Handle.GetHashCode.ToString)
        End If
        splineObj = Nothing




    End Sub

    ''' <summary>
    ''' Grows vertices in place (ByRef) so that index becomes valid, keeping existing elements. The
    ''' new upper bound is the larger of index and twice the old length minus 1, so repeated appends
    ''' double the capacity. An index already in range leaves the array unchanged, and the array
    ''' never shrinks.
    ''' </summary>
    Private Shared Sub EnsureVertexCapacity(ByRef vertices() As PolylineVertex, ByVal index As Integer)
        If index > UBound(vertices) Then
            ReDim Preserve vertices(Math.Max(index, vertices.Length * 2 - 1))
        End If
    End Sub

    ''' <summary>
    ''' Reads a CIRCLE. The centre comes from groups 10/20 with Z forced to 0. Radius comes from
    ''' group 40, with 1 as the default when 40 is missing.
    ''' </summary>
    Public Sub ReadEntity_Circle(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        Dim dblRadius As Double = 1
        Dim pt As New Vector


        readRecord()
        Dim grCode As Integer
        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                Case 10
                    pt.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    pt.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30
                    pt.Z = 0
                    readRecord()
                ' A zero or negative radius becomes 1, so -2.5 yields a unit circle instead of a
                ' degenerate one.
                Case 40
                    dblRadius = ParseDouble(_currentValue)
                    If dblRadius <= 0 Then dblRadius = 1
                    readRecord()
                ' Thickness is parsed and discarded.
                Case 39
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()


                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While
        'add the circle to tha Vport object
        Dim tmp As Integer
        tmp = DocumentContext.GetGlID()
        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        If BlockAktif = True Then tmp = Nothing
        ' The leading 4 is passed straight to the Circle constructor as its first argument.
        Dim CircleObj As New Circle(4, tmp, pt, dblRadius, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
        CircleObj._LineTypeScale = Ent1._LineTypeScale
        CircleObj.regen()
        If BlockAktif = True Then
            _currentBlock.Objects.Add(CircleObj.Handle, CircleObj.Handle.GetHashCode.ToString)

        End If
        CircleObj = Nothing

    End Sub

    ''' <summary>
    ''' Reads an ELLIPSE. The centre comes from 10/20 and the major-axis endpoint, relative to the
    ''' centre, from 11/21; both get Z = 0. The minor-to-major ratio comes from 40, and the start
    ''' and end parameters from 41/42. The extrusion Z sign decides whether the parameter range is
    ''' mirrored.
    ''' </summary>
    Public Sub ReadEntity_Ellipse(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        Dim pt1, pt2 As New Vector
        Dim Radii As Double = 1
        Dim extPt As New Vector
        ' Index 0 holds the start parameter (41) and index 1 the end parameter (42), both in
        ' radians as stored in DXF.
        Dim EndAndStartAngles(1) As Double

        readRecord()
        Dim grCode As Integer
        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                Case 10
                    pt1.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    pt1.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30
                    pt1.Z = 0
                    readRecord()
                Case 11
                    'Major Axis is defined by the position of the end point relative
                    'to the center of ellipse
                    pt2.X = ParseDouble(_currentValue)
                    readRecord()
                Case 21
                    pt2.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 31
                    pt2.Z = 0
                    readRecord()

                ' Group 40 is the ratio of minor to major axis. It defaults to 1 when absent.
                Case 40
                    Radii = ParseDouble(_currentValue)
                    readRecord()
                Case 41
                    EndAndStartAngles(0) = ParseDouble(_currentValue)
                    readRecord()
                Case 42
                    'End angle
                    EndAndStartAngles(1) = ParseDouble(_currentValue)
                    readRecord()

                ' All three extrusion components are read, but only the sign of Z is used below.
                Case 210
                    extPt.X = ParseDouble(_currentValue)
                    readRecord()
                Case 220
                    extPt.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 230
                    extPt.Z = ParseDouble(_currentValue)

                    readRecord()

                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While
        'add the Ellipse to tha Vport object
        Dim tmp As Integer
        tmp = DocumentContext.GetGlID()
        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        If BlockAktif = True Then tmp = Nothing

        Dim tmpEndAngle, tmpStartAngle As Double
        tmpStartAngle = EndAndStartAngles(0)
        tmpEndAngle = EndAndStartAngles(1)

        ' A negative extrusion Z mirrors the ellipse, so the parameters are reflected and swapped
        ' to keep the arc counter-clockwise. Start 0.5 and end 1.0 become start 2π-1.0 ≈ 5.283 and
        ' end 2π-0.5 ≈ 5.783.
        If extPt.Z < 0 Then
            tmpStartAngle = 2 * Math.PI - EndAndStartAngles(1)
            tmpEndAngle = 2 * Math.PI - EndAndStartAngles(0)
        End If

        ' The relative major-axis vector is passed doubled and the axis ratio halved. The literal
        ' 45 is passed as given.
        Dim EllipseObj As New Ellipse(pt1, tmpStartAngle, tmpEndAngle, pt2 * 2, Radii / 2, 45,
        tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
        EllipseObj._LineTypeScale = Ent1._LineTypeScale

        EllipseObj.regenVertex()
        EllipseObj.regen()
        If BlockAktif = True Then
            _currentBlock.Objects.Add(EllipseObj.Handle, EllipseObj.Handle.GetHashCode.ToString)

        End If
        EllipseObj = Nothing

    End Sub

    ''' <summary>
    ''' Reads an ARC. The centre comes from 10/20 with Z = 0. The radius comes from 40, replacing
    ''' non-positive values with 1. Start and end angles come from 50 and 51.
    ''' </summary>
    Public Sub ReadEntity_Arc(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        Dim dblStartAngle, dblEndAngle As Double
        Dim dblRadius As Double = 1
        Dim pt As New Vector
        readRecord()
        Dim grCode As Integer
        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                Case 10
                    pt.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    pt.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30
                    pt.Z = 0
                    readRecord()
                Case 40
                    dblRadius = ParseDouble(_currentValue)
                    If dblRadius <= 0 Then dblRadius = 1
                    readRecord()
                Case 39
                    Dim x As Double = ParseDouble(_currentValue)
                    readRecord()
                ' DXF stores arc angles in degrees, and they are converted to radians here. For
                ' example, 90 becomes π/2 ≈ 1.5708 and 270 becomes ≈ 4.7124.
                Case 50
                    dblStartAngle = ParseDouble(_currentValue) * Math.PI / 180
                    readRecord()
                Case 51
                    dblEndAngle = ParseDouble(_currentValue) * Math.PI / 180
                    readRecord()

                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While

        'add the Arc to tha Vport object
        Dim tmp As Integer
        tmp = DocumentContext.GetGlID
        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        If BlockAktif = True Then tmp = Nothing
        ' Angles are passed in radians; an arc with no 50/51 records gets 0 for both.
        Dim ArcObj As New Arc(ObjectType.Nesne_Arc, tmp, pt, dblRadius, dblStartAngle, dblEndAngle,
        Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
        ArcObj._LineTypeScale = Ent1._LineTypeScale

        If BlockAktif = True Then
            _currentBlock.Objects.Add(ArcObj.Handle, ArcObj.Handle.GetHashCode.ToString)
        End If
        ArcObj = Nothing

    End Sub

    Public Sub ReadEntity_Dimension(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        'This part of "Dimension Entity" is not fully working
        'see DXF reference Appendix C (pag:354) for what kind of 
        'info group codes provide us, For may info I hope read the link:
        'http://forums.autodesk.com/t5/AutoCAD-2002-and-earlier/DXF-for-Dimension-question/td-p/15499
        Dim UserText As String = strNormal
        ' DimensionText starts as strTextDimension and is replaced by group 3.
        Dim DimensionText As String = strTextDimension
        Dim Done As Boolean = False
        Dim TmpDimension As New DimentionLinear
        ' dimAttachmentPoint holds the raw group 70 value, not just the type bits; the ordinate
        ' branch below tests it. Nothing here sets it to 0.
        Dim dimAttachmentPoint As Integer = Nothing
        ' pt1 holds the definition point (10/20/30) and pt2 the text middle point (11/21/31). The
        ' point-specific fields that follow the subclass marker go into TmpDimension.
        Dim pt1, pt2 As Vector
        Dim dimType As ObjLib.DimensionType
        Dim mtxt As New Mtext

        readRecord()
        ' The loop ends at a subclass marker (group 100) naming a specific dimension kind, not at
        ' group 0. That marker record is left current, and the dispatched sub-reader's first
        ' readRecord steps past it.
        While Done = False
            Dim grCode As Integer
            grCode = _groupCode
            Select Case grCode
                ' A leading "\X" is stripped, turning "\XAbc" into "Abc". UnformatMtext then
                ' returns the plain text through its ByRef argument, and that plain text replaces
                ' UserText.
                Case 1
                    UserText = _currentValue
                    If Left(UserText, 2) = "\X" Then
                        UserText = Right(UserText, Len(UserText) - 2)
                    End If
                    Dim formatText As String = strNull
                    Dim plainText As String = strNull
                    mtxt.UnformatMtext(UserText, formatText, plainText)
                    UserText = plainText

                    readRecord()
                ' The name of the dimension's block is read and not kept.
                Case 2
                    Dim smytext As String = _currentValue
                    readRecord()
                Case 3
                    DimensionText = _currentValue
                    readRecord()

                Case 10
                    pt1.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    pt1.Y = ParseDouble(_currentValue)
                    readRecord()
                ' Z is forced to 0 for the definition point, while the text point keeps its Z from
                ' group 31.
                Case 30
                    pt1.Z = 0
                    readRecord()

                Case 11
                    pt2.X = ParseDouble(_currentValue)
                    readRecord()
                Case 21
                    pt2.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 31
                    pt2.Z = ParseDouble(_currentValue)
                    readRecord()

                ' The top flag bits 128, 64 and 32 are subtracted in turn, leaving the dimension
                ' type in the low bits. For 230 = 128+64+32+6: 230-128 = 102, minus 64 = 38, minus
                ' 32 = 6, so dimType = 6. For 160: 160-128 = 32, then the second check removes 32,
                ' giving 0.
                Case 70
                    Dim FlagsInt As Double
                    FlagsInt = Val(_currentValue)
                    dimAttachmentPoint = CInt(FlagsInt)
                    Select Case FlagsInt
                        Case Is >= 128
                            FlagsInt = FlagsInt - 128
                            If FlagsInt >= 64 Then
                                FlagsInt = FlagsInt - 64
                                If FlagsInt >= 32 Then
                                    FlagsInt = FlagsInt - 32
                                    dimType = CInt(FlagsInt)
                                End If
                            End If

                            If FlagsInt >= 32 Then
                                FlagsInt = FlagsInt - 32
                                dimType = CInt(FlagsInt)
                            End If
                            dimType = CInt(FlagsInt)

                        Case Is >= 64
                            FlagsInt = FlagsInt - 64
                            If FlagsInt >= 32 Then
                                FlagsInt = FlagsInt - 32
                                dimType = CInt(FlagsInt)
                            End If
                            dimType = CInt(FlagsInt)

                        Case Is >= 32
                            FlagsInt = FlagsInt - 32
                            dimType = CInt(FlagsInt)

                        Case Else
                            dimType = CInt(FlagsInt)

                    End Select
                    readRecord()

                Case 51
                    Dim ExtHorLRotationAngle As Double = ParseDouble(_currentValue)
                    readRecord()

                ' Only the dimension-specific subclass names end the header loop. The generic
                ' markers before them are not consumed by this branch.
                Case 100
                    Select Case _currentValue
                        Case strDimAligned, strDimLinear, strDimRadius, strDimDiameter, strDimAngular3Point, StrDimAngular, strDimOrdinate
                            Done = True
                    End Select

                Case Else
                    readRecord()

            End Select

        End While

        mtxt = Nothing
        ' Hands the rest of the entity to the reader for dimType, which fills TmpDimension's
        ' reference points and, for linear dimensions, its rotation.
        Select Case dimType
            Case ObjLib.DimensionType.Aligned
                ReadEntity_Dimension_Aligned(TmpDimension)
            Case ObjLib.DimensionType.Linear
                ReadEntity_Dimension_Linear(TmpDimension)
            Case ObjLib.DimensionType.Radius
                ReadEntity_Dimension_Radius(TmpDimension)
            Case ObjLib.DimensionType.Diameter
                ReadEntity_Dimension_Diameter(TmpDimension)
            Case ObjLib.DimensionType.Angular
                ReadEntity_Dimension_Angular3Point(TmpDimension)
            Case ObjLib.DimensionType.Angular2Line
                ReadEntity_Dimension_Angular2Point(TmpDimension)
            Case ObjLib.DimensionType.Ordinate
                ReadEntity_Dimension_Ordinate(TmpDimension)
        End Select

        'add the Dimension to tha Vport object
        Dim tmp As Integer
        tmp = DocumentContext.GetGlID
        Dim tmpColor As ObjLib.AciColor
        tmpColor = Ent1._Color
        ' Dimension objects are built only outside a block and only for a matching owner or model
        ' space; inside a block, the parsed data is discarded.
        If BlockAktif = False Then
            If Ent1.owner = CurrentOwner Or CurrentOwner = strModelSpace Then

                Select Case dimType
                    ' Moves the dimension-line point to the midpoint of the two reference points,
                    ' offset from the nearer one. With refs (0,0) and (10,0) and pt1 (10,5): the
                    ' distance to the second ref is 5 and to the first is ≈11.18. The direction is
                    ' (0,1), so pt1 becomes (5,0)+(0,5) = (5,5).
                    Case ObjLib.DimensionType.Aligned
                        Dim delta As Vector = pt1 - TmpDimension.secondreferencepoint
                        Dim mag1 As Double = delta.Lenght
                        delta = pt1 - TmpDimension.firstreferencepoint
                        Dim mag2 As Double = delta.Lenght
                        If (mag1 <= mag2) Then
                            delta = pt1 - TmpDimension.secondreferencepoint
                            Dim subDirection As Vector = delta.norm
                            pt1 = (TmpDimension.secondreferencepoint + TmpDimension.firstreferencepoint) / 2 + (subDirection * mag1)
                        Else
                            delta = pt1 - TmpDimension.firstreferencepoint
                            Dim subDirection As Vector = delta.norm
                            pt1 = (TmpDimension.secondreferencepoint + TmpDimension.firstreferencepoint) / 2 + (subDirection * mag2)
                        End If
                        Dim [dim] As New DimentionAligned(TmpDimension.firstreferencepoint, TmpDimension.secondreferencepoint, dimType, pt1, TmpDimension.Rotation,
                                                        DimensionText,
                                                        tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
                        [dim].userText = UserText

                        [dim].DimDataUpdate()
                        [dim].BBoxupdate()
                        [dim].regen()
                    ' The reference points are put in order: by Y when the rotation is exactly 90
                    ' degrees, otherwise by X. Refs (8,2) and (3,2) at rotation 0 are swapped to
                    ' (3,2) and (8,2).
                    Case ObjLib.DimensionType.Linear
                        If TmpDimension.Rotation = 90 Then
                            If TmpDimension.firstreferencepoint.Y > TmpDimension.secondreferencepoint.Y Then
                                Dim pt As Vector = TmpDimension.firstreferencepoint
                                TmpDimension.firstreferencepoint = TmpDimension.secondreferencepoint
                                TmpDimension.secondreferencepoint = pt
                            End If

                        Else
                            If TmpDimension.firstreferencepoint.X > TmpDimension.secondreferencepoint.X Then
                                Dim pt As Vector = TmpDimension.firstreferencepoint
                                TmpDimension.firstreferencepoint = TmpDimension.secondreferencepoint
                                TmpDimension.secondreferencepoint = pt
                            End If
                        End If
                        Dim [dim] As New DimentionLinear(TmpDimension.firstreferencepoint, TmpDimension.secondreferencepoint, dimType, pt1, TmpDimension.Rotation,
                                                         DimensionText,
                                                         tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
                        [dim].userText = UserText
                        [dim].DimDataUpdate()
                        [dim].BBoxupdate()
                        [dim].regen()
                    Case ObjLib.DimensionType.Radius
                        ' The radius dimension takes the definition point as first argument, the
                        ' first reference point second, and the text point.
                        Dim [dim] As New DimentionRadius(pt1, TmpDimension.firstreferencepoint, dimType, pt2, TmpDimension.Rotation,
                                                         DimensionText,
                                                         tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
                        [dim].userText = UserText
                        [dim].DimDataUpdate()
                        [dim].BBoxupdate()

                        [dim].regen()

                    Case ObjLib.DimensionType.Diameter

                        ' Moves pt1 halfway toward the first reference point. pt1 (0,0) with ref
                        ' (10,0) gives delta (10,0), length 10, and pt1 = (5,0).
                        Dim delta As Vector = TmpDimension.firstreferencepoint - pt1
                        Dim mag2 As Double = delta.Lenght()
                        Dim vDirection As Vector = delta.norm
                        pt1 = pt1 + (mag2 / 2) * vDirection

                        Dim [dim] As New DimentionDiameter(pt1, TmpDimension.firstreferencepoint, dimType, pt2, TmpDimension.Rotation,
                                                         DimensionText,
                                                         tmp, Ent1._Layer, tmpColor, Ent1.MyLineType, Ent1._LineWeight)
                        [dim].userText = UserText
                        [dim].DimDataUpdate()
                        [dim].BBoxupdate()
                        [dim].regen()

                    ' Ordinate dimensions become a Leader through three vertices, the last two
                    ' equal to the second reference point. TypeAlt comes from the raw flag: above
                    ' 38 gives 1 (for example 102 = 64+32+6), exactly 0 gives 0, and anything else
                    ' gives 2 (for example 38).
                    Case ObjLib.DimensionType.Ordinate
                        Dim vert(2) As PolylineVertex
                        vert(0).Location = TmpDimension.firstreferencepoint
                        vert(1).Location = TmpDimension.secondreferencepoint
                        vert(2).Location = TmpDimension.secondreferencepoint
                        Dim [dim] As New Leader(EntityType.Leader, tmp, vert, strNull, Ent1._Layer,
                                              tmpColor, False, Ent1.MyLineType, Ent1._LineWeight)
                        If dimAttachmentPoint > 38 Then
                            [dim].TypeAlt = 1
                        ElseIf dimAttachmentPoint = 0 Then
                            [dim].TypeAlt = 0
                        Else
                            [dim].TypeAlt = 2
                        End If
                        [dim].DimDataUpdate()
                        [dim].BBoxupdate()


                        [dim].regen()

                End Select

            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the aligned-dimension fields into DimTaslak: the first reference point from 13/23 and
    ''' the second from 14/24, with Z forced to 0 for both. It reads no rotation, so Rotation keeps
    ''' whatever TmpDimension already held.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Aligned(ByVal DimTaslak As DimentionLinear)
        readRecord()

        Dim grCode As Integer
        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                Case 13
                    DimTaslak.firstreferencepoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    DimTaslak.firstreferencepoint.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()
                Case 14
                    DimTaslak.secondreferencepoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    DimTaslak.secondreferencepoint.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 34
                    DimTaslak.secondreferencepoint.Z = 0
                    readRecord()

                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While

    End Sub

    ''' <summary>
    ''' Reads the linear-dimension fields: reference points from 13/23 and 14/24 with Z = 0, and the
    ''' rotation from group 50. The rotation stays in degrees, which is why ReadEntity_Dimension
    ''' compares it with 90.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Linear(ByVal DimTaslak As DimentionLinear)
        readRecord()

        Dim grCode As Integer
        While _groupCode <> 0
            grCode = _groupCode
            Select Case grCode
                Case 13
                    DimTaslak.firstreferencepoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    DimTaslak.firstreferencepoint.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()
                Case 14
                    DimTaslak.secondreferencepoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    DimTaslak.secondreferencepoint.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 34
                    DimTaslak.secondreferencepoint.Z = 0
                    readRecord()
                Case 50
                    DimTaslak.Rotation = ParseDouble(_currentValue)
                    readRecord()


                Case Else
                    'this is a group code that we are going to skip
                    readRecord()
            End Select
        End While

    End Sub


End Class
