' Collects candidate object-snap points for one entity under the cursor and appends each to
' MatrixHistory as a four-value array of X, Y, Z and a snap-kind code. Nothing is collected when
' DrawingMode is 0 or when the current layer name is in a fixed exclusion list. The entity's type
' is read by late binding, and a chain of branches decides which of the active snap modes apply to
' it. Fixed points such as ends, centres and quadrants are computed here. Searches that depend on
' the cursor are passed to SnapEngine, which also writes findedobject and findedtype back through
' the ByRef parameters. The Sub only appends to MatrixHistory and never clears it.
Option Compare Text

Imports OpenTK.Graphics.OpenGL
Imports ObjLib
Imports System.Math
Imports Tao.OpenGl.Gl
Imports App.Resources

Namespace App
Partial Module EntityCommands

    ''' <summary>
    ''' İnceleme yapılan nesne için objesnap olası yerleri hesaplar.
    ''' </summary>
    Public Sub CollectSnapPoints(ByVal inspectedobj As Object, ByVal inspectedentobj As Object, ByVal mousex As Double, ByVal mousey As Double, ByVal tolerance As Double, ByRef finded As Integer, ByRef findedobject As Integer, ByRef objectfindedtype As Boolean, ByRef findedpoint As Vector, ByRef findedtype As Integer)
        '0= vertex, 1= center, 2= midpoint, 4= nearest, 6=perpendicular 7=intersection points of background objects.
        Dim pointarr(1) As Vector
        ' Snap points are gathered only while a drawing mode other than 0 is active; with mode 0
        ' the Sub returns without touching MatrixHistory or any ByRef argument.
        If RibbonSetup.MainForm.DrawingMode <> 0 Then
            'Seçili olan layer ile inceleme yapılacak layer kontrol edilir.
            Dim CurrentLayerName As String = RibbonSetup.EmptySetting
            ' Because of Option Compare Text, this Select Case compares the layer name against
            ' each excluded name without regard to case, so differently cased spellings still
            ' match and skip snapping.
            Select Case CurrentLayerName
                Case StringTable.SkippedLayerName1(), StringTable.GetString1282(), StringTable.CachedString430(), _
                     StringTable.CachedString408(), StringTable.CachedString543(), StringTable.CachedString649(), _
                     StringTable.CachedString433(), StringTable.CachedString533(), StringTable.GetString981(), _
                     StringTable.SkippedLayerName2()
                    'Bu katmanlarda nesne yakalama yapılmaz.
                Case Else
                    ' OSNAPMODES starts as Nothing and is always replaced in the If below, so each
                    ' branch can read its mode flags without a null check.
                    Dim OSNAPMODES As ObjSnaps = Nothing
                    ' When the temporary snap flag is set, the temporary mode set replaces the
                    ' normal one for this whole call; otherwise the normal set is used.
                    If RibbonSetup.MainForm.OSNAP_GECICI Then _
                        OSNAPMODES = RibbonSetup.MainForm.OSNAP_MODES_GECICI _
                        Else OSNAPMODES = RibbonSetup.MainForm.OSNAP_MODES
                    ' The type is fetched by name through CallByName, so it comes back as Object
                    ' and every later comparison with an EntityType value is resolved at run time.
                    Dim inspectedobjtype As Object = CallByName(inspectedobj, StringTable.CachedString542(), CallType.Get)
                    If inspectedobjtype = EntityType.Line _
                        OrElse inspectedobjtype = EntityType.ConstLine _
                        OrElse inspectedobjtype = EntityType.RayLine Then
                        ' Line-like entities (Line, ConstLine, RayLine) are treated as one segment
                        ' between two Vector properties of the object, and each snap mode below
                        ' works on that segment.
                        Dim entobj = inspectedobj
                        If OSNAPMODES.Endpoint = True Then
                            ' Each of the two Vector properties is read one component at a time
                            ' through nested CallByName calls, giving two entries tagged 0
                            ' (vertex).
                            MatrixHistory.Add({CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString847(), CallType.Get),
                                               CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString756(), CallType.Get),
                                               CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString869(), CallType.Get), 0})
                            MatrixHistory.Add({CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString847(), CallType.Get),
                                               CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString756(), CallType.Get),
                                               CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString869(), CallType.Get), 0})
                        End If
                        If OSNAPMODES.Midpoint Then
                            ' The midpoint is the component-wise average of the two Vector
                            ' properties; for example (0,0,0) and (4,2,0) give (2,1,0), which is
                            ' stored with tag 2.
                            MatrixHistory.Add({(CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString847(), CallType.Get) + CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString847(), CallType.Get)) / 2,
                                               (CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString756(), CallType.Get) + CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString756(), CallType.Get)) / 2,
                                               (CallByName(CallByName(entobj, StringTable.CachedString656(), CallType.Get), StringTable.GetString869(), CallType.Get) + CallByName(CallByName(entobj, StringTable.GetString1172(), CallType.Get), StringTable.GetString869(), CallType.Get)) / 2, 2})
                        End If
                        If OSNAPMODES.Nearest Then
                            ' pointarr is refilled here, before the SnapEngine call, with the
                            ' segment's two Vectors, because SnapEngine works on this two-element
                            ' array rather than on the entity.
                            pointarr(0) = CType(CallByName(entobj, StringTable.CachedString656(), CallType.Get), Vector)
                            pointarr(1) = CType(CallByName(entobj, StringTable.GetString1172(), CallType.Get), Vector)
                            Dim NearestPoint As Vector, findede As Boolean = False
                            ' SnapToNearestPoint gets the segment and the cursor position and
                            ' writes back the point, the object index, the found flag and the snap
                            ' type; a tag-4 entry is added only when the flag comes back true.
                            SnapEngine.SnapToNearestPoint(pointarr, mousex, mousey, NearestPoint, findedobject, findede, findedtype)
                            If findede Then MatrixHistory.Add({NearestPoint.X, NearestPoint.Y, NearestPoint.Z, 4})
                        End If
                        If OSNAPMODES.Perpendicular Then
                            Dim Point As Vector
                            Dim findede As Boolean = False
                            'Imleçin noktadan geçen ve noktaya dik inilen çizginin kesişim noktasının bulunması.
                            pointarr(0) = CType(CallByName(entobj, StringTable.CachedString656(), CallType.Get), Vector)
                            pointarr(1) = CType(CallByName(entobj, StringTable.GetString1172(), CallType.Get), Vector)
                            ' Same pattern as the nearest snap, but SnapToPerpendicular returns
                            ' the foot of the perpendicular from the cursor onto the segment, and
                            ' a found point is stored with tag 6.
                            SnapEngine.SnapToPerpendicular(pointarr, mousex, mousey, Point, findedobject, findede, findedtype)
                            If findede Then _
                                MatrixHistory.Add({Point.X, Point.Y, Point.Z, 6})
                        End If
                        If OSNAPMODES.Intersection Then 'Arkaplan nesnelerinin kesişim noktaları.
                            ' Intersection snapping runs only when HitHandles holds at least two
                            ' entries, since an intersection needs a second object besides the
                            ' inspected one.
                            If HitHandles.Count > 1 Then
                                pointarr(0) = CType(CallByName(entobj, StringTable.CachedString656(), CallType.Get), Vector)
                                pointarr(1) = CType(CallByName(entobj, StringTable.GetString1172(), CallType.Get), Vector)
                                ' The RectangleF is built from four values read off one property
                                ' of the inspected object and is passed to
                                ' SnapToEntityIntersections as its last argument; its size
                                ' therefore follows the object, not the tolerance parameter.
                                Dim snaptolerance As New RectangleF(CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName1(), CallType.Get),
                                                                   CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName2(), CallType.Get),
                                                                   CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName3(), CallType.Get),
                                                                   CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName4(), CallType.Get))
                                Dim Point As Vector
                                Dim findede As Boolean = False
                                ' The intersection search receives both the segment and the
                                ' inspected object itself, and a found point is stored with tag 7.
                                SnapEngine.SnapToEntityIntersections(pointarr, inspectedobj, mousex, mousey, Point, findedobject, findede, findedtype, snaptolerance)
                                If findede Then MatrixHistory.Add({Point.X, Point.Y, Point.Z, 7})
                            End If
                        End If
                    ElseIf inspectedobjtype = EntityType.PolyLine OrElse inspectedobjtype = EntityType.Spline OrElse
                           inspectedobjtype = EntityType.MultiLine OrElse inspectedobjtype = EntityType.KabloPolyline Then
                        ' Vertex endpoints are collected for all four polyline-like types. The
                        ' loop bound is the vertex count read by name, so pointIndex is an Object
                        ' and the loop arithmetic is late-bound.
                        If OSNAPMODES.Endpoint Then 'Nesnenin tüm uç noktaları
                            For pointIndex As Object = 0 To CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Step 1
                                ' A vertex is fetched by passing pointIndex as an argument to an
                                ' indexed property, and its point is then read by name; its three
                                ' components become one tag-0 entry.
                                Dim pointTMP As Object = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex), StringTable.VertexPointName(), CallType.Get)
                                MatrixHistory.Add({CallByName(pointTMP, StringTable.GetString847(), CallType.Get),
                                                   CallByName(pointTMP, StringTable.GetString756(), CallType.Get),
                                                   CallByName(pointTMP, StringTable.GetString848(), CallType.Get), 0})
                            Next
                        End If
                        ' Midpoints are produced only for PolyLine; the type is read again here
                        ' because this branch also handles Spline, MultiLine and KabloPolyline,
                        ' which get endpoints but no midpoints.
                        If CallByName(inspectedobj, StringTable.CachedString542(), CallType.Get) = EntityType.PolyLine AndAlso OSNAPMODES.Midpoint Then
                            For pointIndex As Object = 0 To CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Step 1
                                Dim pointTMP As Vector = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex), StringTable.VertexPointName(), CallType.Get), Vector)
                                Dim pointTMP1 As Vector
                                ' Each vertex pairs with the next one. When the Boolean property
                                ' read on the following line is true, the last vertex pairs with
                                ' vertex 0, so four vertices give segments 0-1, 1-2, 2-3 and 3-0.
                                If pointIndex < CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex + 1), StringTable.VertexPointName(), CallType.Get), Vector)
                                If CallByName(inspectedobj, StringTable.StringAt2621(), CallType.Get) And pointIndex = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, 0), StringTable.VertexPointName(), CallType.Get), Vector)
                                ' When that Boolean is false, the loop leaves at the last vertex,
                                ' so four vertices give only the three midpoints of 0-1, 1-2 and
                                ' 2-3.
                                If Not CType(CallByName(inspectedobj, StringTable.StringAt2621(), CallType.Get), Boolean) AndAlso pointIndex = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then Exit For
                                ' The midpoint uses Vector arithmetic; vertices (0,0,0) and
                                ' (6,0,0) give (3,0,0), stored with tag 2.
                                Dim MiddlePoint As Vector = (pointTMP + pointTMP1) / 2
                                MatrixHistory.Add({MiddlePoint.X, MiddlePoint.Y, MiddlePoint.Z, 2})
                            Next
                        End If
                        ' Nearest snapping runs once per segment, so a polyline can add several
                        ' tag-4 candidates in one call, one for each segment where
                        ' SnapToNearestPoint reports a hit.
                        If OSNAPMODES.Nearest Then
                            Dim findede = False
                            Dim nPoint As Vector
                            ' Vertex pairing here follows the same next-or-wrap rule as the
                            ' midpoint loop, but there is no early exit at the last vertex.
                            For pointIndex As Object = 0 To CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Step 1
                                Dim pointTMP As Vector = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex), StringTable.VertexPointName(), CallType.Get), Vector)
                                Dim pointTMP1 As Vector
                                If pointIndex < CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex + 1), StringTable.VertexPointName(), CallType.Get), Vector)
                                If CallByName(inspectedobj, StringTable.StringAt2621(), CallType.Get) And pointIndex = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, 0), StringTable.VertexPointName(), CallType.Get), Vector)
                                pointarr(0) = pointTMP
                                pointarr(1) = pointTMP1
                                ' pointarr is reused for every segment, and findedobject and
                                ' findedtype are overwritten on each call, so after the loop they
                                ' hold what the last call wrote.
                                SnapEngine.SnapToNearestPoint(pointarr, mousex, mousey, nPoint, findedobject, findede, findedtype)
                                If findede Then _
                                    MatrixHistory.Add({nPoint.X, nPoint.Y, nPoint.Z, 4})
                            Next
                        End If
                        ' The perpendicular search runs per segment, like the nearest search, and
                        ' stores each hit with tag 6.
                        If OSNAPMODES.Perpendicular Then
                            Dim findede = False
                            Dim Point As Vector
                            For pointIndex As Object = 0 To CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Step 1
                                Dim pointTMP As Vector = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex), StringTable.VertexPointName(), CallType.Get), Vector)
                                Dim pointTMP1 As Vector
                                If pointIndex < CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex + 1), StringTable.VertexPointName(), CallType.Get), Vector)
                                If CallByName(inspectedobj, StringTable.StringAt2621(), CallType.Get) And pointIndex = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                    pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, 0), StringTable.VertexPointName(), CallType.Get), Vector)
                                pointarr(0) = pointTMP
                                pointarr(1) = pointTMP1
                                ' Each segment is tested separately, so a cursor near several
                                ' segments can give several perpendicular candidates.
                                SnapEngine.SnapToPerpendicular(pointarr, mousex, mousey, Point, findedobject, findede, findedtype)
                                If findede Then _
                                    MatrixHistory.Add({Point.X, Point.Y, Point.Z, 6})
                            Next
                        End If
                        If OSNAPMODES.Intersection Then
                            If HitHandles.Count > 1 Then
                                Dim findede As Boolean = False
                                ' The bounding RectangleF depends only on the whole object, so it
                                ' is built once before the segment loop and shared by every
                                ' intersection search.
                                Dim SnapTolerannce = New RectangleF(CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName1(), CallType.Get),
                                                                    CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName2(), CallType.Get),
                                                                    CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName3(), CallType.Get),
                                                                    CallByName(CallByName(inspectedobj, StringTable.GetString872(), CallType.Get), StringTable.BoundsValueName4(), CallType.Get))
                                Dim Point As Vector
                                For pointIndex As Object = 0 To CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Step 1
                                    Dim pointTMP As Vector = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex), StringTable.VertexPointName(), CallType.Get), Vector)
                                    Dim pointTMP1 As Vector
                                    If pointIndex < CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                        pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, pointIndex + 1), StringTable.VertexPointName(), CallType.Get), Vector)
                                    If CallByName(inspectedobj, StringTable.StringAt2621(), CallType.Get) And pointIndex = CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then _
                                        pointTMP1 = CType(CallByName(CallByName(inspectedobj, StringTable.GetString1138(), CallType.Get, 0), StringTable.VertexPointName(), CallType.Get), Vector)
                                    pointarr(0) = pointTMP
                                    pointarr(1) = pointTMP1
                                    ' Every segment is checked against the other hit objects, and
                                    ' each found intersection is stored with tag 7.
                                    SnapEngine.SnapToEntityIntersections(pointarr, inspectedobj, mousex, mousey, Point, findedobject, findede, findedtype, SnapTolerannce)
                                    If findede Then _
                                        MatrixHistory.Add({Point.X, Point.Y, Point.Z, 7})
                                Next
                            End If
                        End If
                    ElseIf inspectedobjtype = EntityType.Circle Then
                        ' Circles are cast to the Circle type and read through typed members, not
                        ' through CallByName.
                        Dim circleobj As Circle = CType(inspectedobj, Circle)
                        If OSNAPMODES.Center Then
                            ' The centre is stored with tag 1 (centre).
                            MatrixHistory.Add({circleobj.Center.X, circleobj.Center.Y, circleobj.Center.Z, 1})
                        End If
                        If OSNAPMODES.Quadrant Then
                            ' Quadrant points lie one radius away along ±X and ±Y and carry tag 0;
                            ' centre (10,5) with radius 2 gives (12,5), (8,5), (10,7) and (10,3).
                            MatrixHistory.Add({circleobj.Center.X + circleobj._radius, circleobj.Center.Y, circleobj.Center.Z, 0})
                            MatrixHistory.Add({circleobj.Center.X - circleobj._radius, circleobj.Center.Y, circleobj.Center.Z, 0})
                            MatrixHistory.Add({circleobj.Center.X, circleobj.Center.Y + circleobj._radius, circleobj.Center.Z, 0})
                            MatrixHistory.Add({circleobj.Center.X, circleobj.Center.Y - circleobj._radius, circleobj.Center.Z, 0})
                        End If
                        If OSNAPMODES.Nearest Then
                            Dim findede As Boolean = False
                            Dim nPoint As Vector
                            ' SnapToCircleQuadrants gets the circle object and the cursor;
                            ' pointarr is passed in whatever state it already has, because this
                            ' branch never fills it.
                            SnapEngine.SnapToCircleQuadrants(pointarr, circleobj, mousex, mousey, nPoint, findedobject, findede, findedtype)
                            If findede Then MatrixHistory.Add({nPoint.X, nPoint.Y, nPoint.Z, 4})
                        End If
                        If OSNAPMODES.Tangent AndAlso RibbonSetup.MainForm.CadPolylinePoints.Count() > 1 Then
                            Dim tangentcircle As Circle = CType(inspectedobj, Circle)
                            Dim tangent1 As Vector, tangent2 As Vector
                            ' The tangent source is the last point of CadPolylinePoints, so
                            ' tangent points are sought only when a point has been placed there
                            ' (index 0 is a placeholder).
                            Dim lastPoint As Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count() - 1).Location
                            ' GetTangentPoints takes the centre, the radius narrowed to Single and
                            ' the last placed point; only when it returns True are both tangent
                            ' points stored, each with tag 4.
                            If SnapEngine.GetTangentPoints(tangentcircle.Center, CSng(tangentcircle._radius), lastPoint, tangent1, tangent2) Then
                                MatrixHistory.Add({tangent1.X, tangent1.Y, tangent1.Z, 4})
                                MatrixHistory.Add({tangent2.X, tangent2.Y, tangent2.Z, 4})
                            End If
                        End If
                        ' The circle's intersection snap uses inspectedentobj, not the inspected
                        ' circle, and runs only when that object is an Arc or a Circle; Or
                        ' evaluates both late-bound type reads.
                        If OSNAPMODES.Intersection AndAlso HitHandles.Count > 1 AndAlso
                           (CallByName(inspectedentobj, StringTable.CachedString542(), CallType.Get) = EntityType.Arc Or
                            CallByName(inspectedentobj, StringTable.CachedString542(), CallType.Get) = EntityType.Circle) Then
                            Dim findede As Boolean = False
                            Dim Point As Vector
                            ' An empty RectangleF is passed here because no bounding rectangle is
                            ' built for the circle and arc branches.
                            SnapEngine.SnapToEntityIntersections(pointarr, inspectedentobj, mousex, mousey, Point, findedobject, findede, findedtype, New RectangleF())
                            If findede Then MatrixHistory.Add({Point.X, Point.Y, Point.Z, 7})
                        End If
                    ElseIf inspectedobjtype = EntityType.Arc Then
                        ' Arcs are read through typed fields; the angles go into System.Math Cos
                        ' and Sin, so they are in radians.
                        Dim arcobj As ArcEntity = CType(inspectedobj, ArcEntity)
                        If OSNAPMODES.Center Then
                            MatrixHistory.Add({arcobj.Center.X, arcobj.Center.Y, arcobj.Center.Z, 1})
                        End If
                        If OSNAPMODES.Endpoint Then
                            ' Start and end points are the centre plus the radius times the unit
                            ' vector at each angle; centre (0,0), radius 1, start 0 and end π/2
                            ' give (1,0) and (0,1).
                            Dim startPoint As Vector = arcobj.Center + arcobj._Radius * New Vector(Cos(arcobj._StartAngle), Sin(arcobj._StartAngle), 0)
                            Dim endPoint As Vector = arcobj.Center + arcobj._Radius * New Vector(Cos(arcobj._EndAngle), Sin(arcobj._EndAngle), 0)
                            ' The middle point uses the average of the two angles; with the
                            ' numbers above it is at π/4, about (0.707,0.707). All three points
                            ' are stored with tag 0.
                            Dim middlePoint As Vector = arcobj.Center + arcobj._Radius * New Vector(Cos((arcobj._StartAngle + arcobj._EndAngle) / 2), Sin((arcobj._StartAngle + arcobj._EndAngle) / 2), 0)
                            MatrixHistory.Add({startPoint.X, startPoint.Y, startPoint.Z, 0})
                            MatrixHistory.Add({endPoint.X, endPoint.Y, endPoint.Z, 0})
                            MatrixHistory.Add({middlePoint.X, middlePoint.Y, middlePoint.Z, 0})
                        End If
                        If OSNAPMODES.Nearest Then
                            Dim findede As Boolean = False
                            Dim nPoint As Vector
                            ' The arc is passed to the same quadrant-nearest routine as a circle,
                            ' with pointarr unchanged.
                            SnapEngine.SnapToCircleQuadrants(pointarr, arcobj, mousex, mousey, nPoint, findedobject, findede, findedtype)
                            If findede Then MatrixHistory.Add({nPoint.X, nPoint.Y, nPoint.Z, 4})
                        End If
                        ' Intersection conditions match the circle branch: mode on, at least two
                        ' hits, and inspectedentobj being an Arc or a Circle.
                        If OSNAPMODES.Intersection AndAlso HitHandles.Count > 1 AndAlso
                           (CallByName(inspectedentobj, StringTable.CachedString542(), CallType.Get) = EntityType.Arc Or
                            CallByName(inspectedentobj, StringTable.CachedString542(), CallType.Get) = EntityType.Circle) Then
                            Dim findede As Boolean = False
                            Dim Point As Vector
                            SnapEngine.SnapToEntityIntersections(pointarr, inspectedentobj, mousex, mousey, Point, findedobject, findede, findedtype, New RectangleF())
                            If findede Then MatrixHistory.Add({Point.X, Point.Y, Point.Z, 7})
                        End If
                    ElseIf inspectedobjtype = EntityType.Hatch Then
                        Dim hatchobj As Hatch = CType(inspectedobj, Hatch)
                        ' The hatch origin is the only snap point for hatches; Z is stored as 0,
                        ' whatever the origin holds.
                        If OSNAPMODES.Insertion Then
                            MatrixHistory.Add({hatchobj.Origin.X, hatchobj.Origin.Y, 0, 0})
                        End If
                    ElseIf inspectedobjtype = EntityType.Insert Then
                        Dim blockobj As BlockInsert = CType(inspectedobj, BlockInsert)
                        If OSNAPMODES.Insertion Then
                            ' The insertion point is stored first, flattened to Z = 0, before any
                            ' extra points below are added.
                            MatrixHistory.Add({blockobj.Origin.X, blockobj.Origin.Y, 0, 0})
                            If My.Forms.MainWindow.Edsobj IsNot Nothing Then
                                ' When the Edsobj object exists, a method on it is called by name
                                ' with the block and MatrixHistory itself, so that object receives
                                ' the same list this Sub fills.
                                CallByName(My.Forms.MainWindow.Edsobj, StringTable.StringAt2622(), CallType.Method, blockobj, MatrixHistory)
                            End If
                            ' Blocks whose TypeAlt is 502 also get evenly spaced snap points along
                            ' an edge, but only when the TesisatObj object exists, because the
                            ' step length is read from it.
                            If CType(blockobj, Entity).TypeAlt = 502 AndAlso My.Forms.MainWindow.TesisatObj IsNot Nothing Then
                                Dim edges As Vector() = blockobj.GetPanoEdge(blockobj)
                                Dim edgeStart As Vector = edges(0)
                                ' The edge direction is the second edge point minus the first; its
                                ' length bounds the loop, and it is then normalised so that
                                ' stepIndex works as a distance.
                                Dim edgeDirection As Vector = edges(1) - edgeStart
                                Dim edgeLength As Double = edgeDirection.Lenght()
                                edgeDirection = edgeDirection.norm()
                                ' Points are placed from distance 0 up to the edge length in steps
                                ' read from TesisatObj; a 10-unit edge with step 2.5 gives points
                                ' at 0, 2.5, 5, 7.5 and 10, each with tag 0.
                                For stepIndex As Object = 0 To edgeLength Step CallByName(My.Forms.MainWindow.TesisatObj, StringTable.StringAt2623(), CallType.Get)
                                    Dim stepPoint As Vector = edgeStart + edgeDirection * stepIndex
                                    MatrixHistory.Add({stepPoint.X, stepPoint.Y, 0, 0})
                                Next
                            End If
                        End If
                    ElseIf inspectedobjtype = EntityType.Point Then
                        Dim pointobj As PointEnt = CType(inspectedobj, PointEnt)
                        If OSNAPMODES.Endpoint Then
                            ' A point entity adds its own X and Y with tag 0 when endpoint
                            ' snapping is on.
                            MatrixHistory.Add({pointobj._x, pointobj._y, 0, 0})
                        End If
                    ElseIf inspectedobjtype = EntityType.Image Then
                        Dim imageobj As Images = CType(inspectedobj, Images)
                        If OSNAPMODES.Endpoint Then
                            For pointIndex As Integer = 0 To imageobj.Points.Count() - 1
                                ' Image corner points are stored relative to the image origin, so
                                ' the origin is added to each one to get drawing coordinates.
                                MatrixHistory.Add({imageobj.Points(pointIndex).X + imageobj._origin.X, imageobj.Points(pointIndex).Y + imageobj._origin.Y, 0, 0})
                            Next
                        End If
                    ElseIf inspectedobjtype = EntityType.Text Then
                        Dim textobj As TextObj = CType(inspectedobj, TextObj)
                        If OSNAPMODES.Endpoint Then
                            ' Text snaps only to its origin, stored as a tag-0 point.
                            MatrixHistory.Add({textobj.Origin.X, textobj.Origin.Y, 0, 0})
                        End If
                    ElseIf inspectedobjtype = EntityType.DimentionLinear Then
                        Dim linearobj As DimentionLinear = CType(inspectedobj, DimentionLinear)
                        If OSNAPMODES.Endpoint Then
                            ' A linear dimension adds its two reference points as tag-0 entries.
                            MatrixHistory.Add({linearobj.firstreferencepoint.X, linearobj.firstreferencepoint.Y, 0, 0})
                            MatrixHistory.Add({linearobj.secondreferencepoint.X, linearobj.secondreferencepoint.Y, 0, 0})
                        End If
                    ElseIf inspectedobjtype = EntityType.DimentionAligned Then
                        Dim alignedobj As DimentionAligned = CType(inspectedobj, DimentionAligned)
                        If OSNAPMODES.Endpoint Then
                            ' An aligned dimension adds its two reference points the same way as a
                            ' linear one.
                            MatrixHistory.Add({alignedobj.firstreferencepoint.X, alignedobj.firstreferencepoint.Y, 0, 0})
                            MatrixHistory.Add({alignedobj.secondreferencepoint.X, alignedobj.secondreferencepoint.Y, 0, 0})
                        End If
                    ElseIf inspectedobjtype = EntityType.Ellipse Then
                        Dim ellipseobj As Ellipse = CType(inspectedobj, Ellipse)
                        ' The major direction is the normalised major-axis vector. The minor
                        ' direction comes from a cross product with the Z axis, which gives a
                        ' vector at right angles to it in the XY plane.
                        Dim majorAxis As Vector = ellipseobj.m_MajorAxisPt.norm()
                        Dim minorAxis As Vector = majorAxis.crossProduct(New Vector(0, 0, 1), majorAxis)
                        Dim majorRadius As Double = ellipseobj.m_MajorAxisPt.norm2() / 2
                        ' majorRadius is half of norm2 of the major-axis vector, and minorRadius
                        ' is majorRadius × Ratio × 2; for example, a norm2 of 10 and a Ratio of
                        ' 0.5 give 5 and 5.
                        Dim minorRadius As Double = majorRadius * ellipseobj.Ratio * 2
                        Dim quadrantPoints(3) As Vector
                        quadrantPoints(0) = ellipseobj.m_center + majorRadius * majorAxis
                        quadrantPoints(1) = ellipseobj.m_center - majorRadius * majorAxis
                        quadrantPoints(2) = ellipseobj.m_center + minorRadius * minorAxis
                        quadrantPoints(3) = ellipseobj.m_center - minorRadius * minorAxis
                        ' The ellipse branch checks no snap mode, so its four axis-end points (tag
                        ' 0) are added whenever an ellipse is inspected.
                        For pointIndex As Integer = 0 To 3
                            MatrixHistory.Add({quadrantPoints(pointIndex).X, quadrantPoints(pointIndex).Y, 0, 0})
                        Next
                        ' The ellipse centre is added with tag 1, also without any mode check.
                        MatrixHistory.Add({ellipseobj.m_center.X, ellipseobj.m_center.Y, 0, 1})
                    End If
            End Select
        End If
    End Sub

End Module
End Namespace
