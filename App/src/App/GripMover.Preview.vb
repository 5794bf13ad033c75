' Grip editing for drawn entities: DrawGripPreview draws an OpenGL preview of the selected
' entities as they would look with their grabbed grips dragged from a base point to the current
' mouse point. MoveSelectedGrips applies the same kind of offset to the entities themselves and
' records each change for undo. Both methods first reduce MainForm.SecimGrips to one SecimInfo per
' entity and resolve the entity from its GCHandle pointer. They then branch on the entity's
' numeric Type, so the two Select Case blocks must be kept in step. The move clears both grip
' lists at the end, so a preview drawn after it shows only the rubber-band line.
Option Compare Text

Imports Tao.OpenGl
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports ObjLib

Namespace App
Partial Module GripMover
    ''' <summary>
    ''' Uses glBegin/glEnd immediate mode, so it must run while an OpenGL context is current and
    ''' outside any other glBegin block. The offset is taken from MainForm.newMousePt minus
    ''' GpBasePt, so the caller must update newMousePt before each redraw.
    ''' </summary>
    Public Sub DrawGripPreview(ebasinokta As System.Drawing.Point, GpBasePt As Vector, GpEndPt As Vector)
        ' Maps the entity pointer's hash code to the first SecimInfo seen for that entity, so each
        ' entity is previewed once however many of its grips are selected.
        Dim SecilmisObjelerKullanilanlar As New Collection
        Dim k As Integer
        For k = 1 To RibbonSetup.MainForm.SecimGrips.Count() - 1
            Dim GpointedObje As IntPtr = RibbonSetup.MainForm.SecimGrips(k).Objeno
            ' Collection.Add throws on a duplicate key, so the Contains check keeps only the first
            ' grip per entity. Lines still preview both ends because that branch reads the
            ' entity's Select1/select2 flags instead of this grip's GripNo.
            If Not SecilmisObjelerKullanilanlar.Contains(GpointedObje.GetHashCode().ToString()) Then SecilmisObjelerKullanilanlar.Add(RibbonSetup.MainForm.SecimGrips(k), GpointedObje.GetHashCode().ToString())
        Next
        For Each secdata As SecimInfo In SecilmisObjelerKullanilanlar
            Dim pointlerilekayit As Integer
            ' The pointer is a GCHandle to the managed entity. Because AktifNesne is typed Object,
            ' the .Type read and the other member accesses below are resolved at run time.
            Dim AktifNesne As Object = GCHandle.FromIntPtr(secdata.ObjeNo).Target
            ' Example: with base (10,5,0) and mouse (12,9,0), the offset is (2,4,0) and is added
            ' to every selected point.
            Dim delx As Double = (RibbonSetup.MainForm.newMousePt.X - GpBasePt.X) ' ilk sürüklemeye göre farktalk.
            Dim delY As Double = (RibbonSetup.MainForm.newMousePt.Y - GpBasePt.Y) ' ilk sürüklemeye göre farktalk.
            Dim delz As Double = (RibbonSetup.MainForm.newMousePt.Z - GpBasePt.Z) ' ilk sürüklemeye göre farktalk.

            ' Type codes mix literals (1 line, 4 circle, 44 arc, 13 multiline, 14 spline) with
            ' EntityType members. A type that matches no case is skipped silently.
            Select Case AktifNesne.Type
                Case 1
                    Dim lineObj As ObjLib.Line = CType(AktifNesne, ObjLib.Line)
                    Dim linepstpt As Vector = lineObj.StartPt
                    Dim lineeptpt As Vector = lineObj.EndPt

                    Gl.glBegin(Gl.GL_LINES)
                    ' Only endpoints flagged as selected follow the mouse; the other end stays
                    ' fixed, so the preview pivots around it.
                    If Not lineObj.Select1 Then
                        Gl.glVertex3f(CSng(linepstpt.X), CSng(linepstpt.Y), CSng(linepstpt.Z))
                    Else
                        Gl.glVertex3f(CSng(linepstpt.X + delx), CSng(linepstpt.Y + delY), CSng(linepstpt.Z + delz))
                    End If
                    If Not lineObj.select2 Then
                        Gl.glVertex3f(CSng(lineeptpt.X), CSng(lineeptpt.Y), CSng(lineeptpt.Z))
                    Else
                        Gl.glVertex3f(CSng(lineeptpt.X + delx), CSng(lineeptpt.Y + delY), CSng(lineeptpt.Z + delz))
                    End If

                    Gl.glEnd()
                Case 4
                    ' The stipple factor is switched to 1 while the circle draws itself through
                    ' Move, then set back to 4. The pattern only shows while GL_LINE_STIPPLE is
                    ' enabled.
                    Gl.glLineStipple(1, &HAAAA)
                    CType(AktifNesne, ObjLib.Circle).Move(delx, delY, delz)
                    Gl.glLineStipple(4, &HAAAA)
                Case 44
                    Gl.glLineStipple(1, &HAAAA)
                    Dim AktifNesneArc As ObjLib.Arc = CType(AktifNesne, ObjLib.Arc)
                    Dim stpt As New Vector
                    Dim jrpt As New Vector
                    Dim eptpt As New Vector
                    ' Arc points are rebuilt from center, radius and angles in the XY plane only.
                    ' Z is left at the new Vector's default.
                    stpt.X = AktifNesneArc.Center.X + AktifNesneArc._Radius * Math.Cos(AktifNesneArc._StartAngle)
                    stpt.Y = AktifNesneArc.Center.Y + AktifNesneArc._Radius * Math.Sin(AktifNesneArc._StartAngle)
                    ' The third point for the three-point rebuild is the arc's angular midpoint.
                    ' When the start is below the end, the plain average of the two angles lies on
                    ' the arc.
                    If AktifNesneArc._StartAngle < AktifNesneArc._EndAngle Then
                        jrpt.X = AktifNesneArc.Center.X + AktifNesneArc._Radius * Math.Cos(((AktifNesneArc._StartAngle + AktifNesneArc._EndAngle) / 2))
                        jrpt.Y = AktifNesneArc.Center.Y + AktifNesneArc._Radius * Math.Sin(((AktifNesneArc._StartAngle + AktifNesneArc._EndAngle) / 2))
                    Else
                        ' When the arc wraps past angle 0, the midpoint is (start+end)/2 + π.
                        ' Example: start 3π/2 and end π/2 give (2π−3π/2)/2 = π/4, then 3π/2 + π/4
                        ' + π/4 = 2π, which is angle 0, halfway from 270° through 0° to 90°.
                        Dim gepmesafe As Double = ((2 * Math.PI - AktifNesneArc._StartAngle) / 2)
                        Dim draworta As Double = AktifNesneArc._StartAngle + gepmesafe + AktifNesneArc._EndAngle / 2
                        jrpt.X = AktifNesneArc.Center.X + AktifNesneArc._Radius * Math.Cos(draworta)
                        jrpt.Y = AktifNesneArc.Center.Y + AktifNesneArc._Radius * Math.Sin(draworta)
                    End If
                    eptpt.X = AktifNesneArc.Center.X + AktifNesneArc._Radius * Math.Cos(AktifNesneArc._EndAngle)
                    eptpt.Y = AktifNesneArc.Center.Y + AktifNesneArc._Radius * Math.Sin(AktifNesneArc._EndAngle)
                    ' Grip 1 is treated as the center and moves the whole arc. Grips 2 and 3 shift
                    ' the start or end point and redraw through the unchanged midpoint.
                    Select Case secdata.GripNo
                        Case 1
                            AktifNesneArc.Move(delx, delY, delz)
                        Case 2
                            AktifNesneArc.draw3pArc((stpt + New ObjLib.Vector(delx, delY, delz)), jrpt, eptpt)
                        Case 3
                            AktifNesneArc.draw3pArc(stpt, jrpt, (eptpt + New ObjLib.Vector(delx, delY, delz)))
                    End Select
                    Gl.glLineStipple(4, &HAAAA)
                Case ObjLib.EntityType.Polyline, ObjLib.EntityType.ClosedPolyline, ObjLib.EntityType.PolygonMesh3d, ObjLib.EntityType.PolyfaceMesh
                    Dim po3Dtemp As PolyLineObj = CType(AktifNesne, PolyLineObj)
                    ' Stipple is enabled here and stays on for every entity drawn after it until
                    ' it is disabled after the rubber-band line.
                    Gl.glEnable(Gl.GL_LINE_STIPPLE)
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    ' Selected vertices are offset and the rest are drawn in place, so a dragged
                    ' vertex stretches its two neighbouring segments.
                    For pointlerilekayit = 0 To po3Dtemp.Points.Count - 1
                        Dim pt As Vector = po3Dtemp.Points(pointlerilekayit).Location
                        If Not po3Dtemp.Points(pointlerilekayit).Selected Then
                            Gl.glVertex3f(CSng(pt.X), CSng(pt.Y), CSng(pt.Z))
                        Else
                            Gl.glVertex3f(CSng(pt.X + delx), CSng(pt.Y + delY), CSng(pt.Z + delz))
                        End If
                    Next
                    ' A closed polyline repeats vertex 0 at the end of the strip, with the same
                    ' selected-or-not offset, so the closing segment follows the drag too.
                    If po3Dtemp.Closed = True Then
                        Dim pt As Vector = po3Dtemp.Points(0).Location
                        If Not po3Dtemp.Points(0).Selected Then
                            Gl.glVertex3f(CSng(pt.X), CSng(pt.Y), CSng(pt.Z))
                        Else
                            Gl.glVertex3f(CSng(pt.X + delx), CSng(pt.Y + delY), CSng(pt.Z + delz))
                        End If
                    End If

                    Gl.glEnd()
                Case 13
                    Dim po3Dtemp As ObjLib.MultiLine = CType(AktifNesne, ObjLib.MultiLine)
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    ' Same vertex walk as the polyline case, but the closed flag is read from
                    ' _closed.
                    For pointlerilekayit = 0 To po3Dtemp.Points.Count - 1
                        Dim lneptdata As PolylineVertex = po3Dtemp.Points(pointlerilekayit)
                        If Not lneptdata.Selected Then
                            Gl.glVertex3f(CSng(lneptdata.Location.X), CSng(lneptdata.Location.Y), CSng(lneptdata.Location.Z))
                        Else
                            Gl.glVertex3f(CSng(lneptdata.Location.X + delx), CSng(lneptdata.Location.Y + delY), CSng(lneptdata.Location.Z + delz))
                        End If
                    Next
                    If po3Dtemp._closed = True Then
                        Dim lneptdata As PolylineVertex = po3Dtemp.Points(0)
                        If Not lneptdata.Selected Then
                            Gl.glVertex3f(CSng(lneptdata.Location.X), CSng(lneptdata.Location.Y), CSng(lneptdata.Location.Z))
                        Else
                            Gl.glVertex3f(CSng(lneptdata.Location.X + delx), CSng(lneptdata.Location.Y + delY), CSng(lneptdata.Location.Z + delz))
                        End If
                    End If
                    Gl.glEnd()
                Case ObjLib.EntityType.Ellipse
                    Gl.glLineStipple(1, &HAAAA)
                    Dim eli As ObjLib.Ellipse = CType(AktifNesne, ObjLib.Ellipse)
                    ' Only grip 1 produces an ellipse preview; other grips draw nothing for it.
                    Select Case secdata.GripNo

                        Case 1
                            eli.Move(delx, delY, delz)
                    End Select
                    Gl.glLineStipple(4, &HAAAA)
                Case 14
                    Dim spl As ObjLib.Spline = CType(AktifNesne, ObjLib.Spline)
                    ' The spline is previewed as straight segments through its Points list, not as
                    ' the fitted curve.
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For pointlerilekayit = 0 To spl.Points.Count - 1
                        Dim lneptdata As PolylineVertex = spl.Points(pointlerilekayit)
                        If Not lneptdata.Selected Then
                            Gl.glVertex3f(CSng(lneptdata.Location.X), CSng(lneptdata.Location.Y), CSng(lneptdata.Location.Z))
                        Else
                            Gl.glVertex3f(CSng(lneptdata.Location.X + delx), CSng(lneptdata.Location.Y + delY), CSng(lneptdata.Location.Z + delz))
                        End If
                    Next
                    If spl._Closed = True Then
                        Dim lneptdata As PolylineVertex = spl.Points(0)
                        If Not lneptdata.Selected Then
                            Gl.glVertex3f(CSng(lneptdata.Location.X), CSng(lneptdata.Location.Y), CSng(lneptdata.Location.Z))
                        Else
                            Gl.glVertex3f(CSng(lneptdata.Location.X + delx), CSng(lneptdata.Location.Y + delY), CSng(lneptdata.Location.Z + delz))
                        End If
                    End If
                    Gl.glEnd()
                Case ObjLib.EntityType.BlockInsert
                    Gl.glLineStipple(1, &HAAAA)
                    Dim Blk As ObjLib.BlockInsert = CType(AktifNesne, ObjLib.BlockInsert)
                    ' Only grip 1 previews a block insert, drawn moved by the full offset.
                    Select Case secdata.GripNo
                        Case 1
                            Blk.Move(delx, delY, delz)
                    End Select
                    Gl.glLineStipple(4, &HAAAA)
            End Select
        Next
        SecilmisObjelerKullanilanlar = Nothing
        ' A stippled yellow rubber-band line from the base point to the mouse shows the drag
        ' vector. A factor of 10 stretches each dash to ten pixels.
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(10, &HAAAA)
        Gl.glColor3f(1.0F, 1.0F, 0)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3d(GpBasePt.X, GpBasePt.Y, GpBasePt.Z)
        Gl.glVertex3d(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
        Gl.glEnd()
        ' Disabled last, so drawing after this call is solid even if a polyline branch above
        ' turned stipple on.
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub


    ''' <summary>
    ''' The offset is eSonrakinokta minus ebasinokta, independent of newMousePt. Every edit below is
    ''' logged with UndoClass.Ekle so one undo step can reverse the whole drag.
    ''' </summary>
    Public Sub MoveSelectedGrips(ebasinokta As Vector, eSonrakinokta As Vector)
        ' Incremented once per call. Every Ekle below passes this same SiraNo, which ties all
        ' entities and vertices moved in one drag to one sequence number.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim SecilmisObjelerKullanilanlar As New Collection
        Dim k As Integer
        ' Same one-SecimInfo-per-entity reduction as in the preview, keyed by the pointer's hash
        ' code.
        For k = 1 To RibbonSetup.MainForm.SecimGrips.Count() - 1
            Dim GpointedObje As IntPtr = RibbonSetup.MainForm.SecimGrips(k).Objeno
            If Not SecilmisObjelerKullanilanlar.Contains(GpointedObje.GetHashCode().ToString()) Then SecilmisObjelerKullanilanlar.Add(RibbonSetup.MainForm.SecimGrips(k), GpointedObje.GetHashCode().ToString())
        Next
        For Each secdata As SecimInfo In SecilmisObjelerKullanilanlar
            Dim pointlerilekayit As Integer
            Dim AktifNesne As Object = GCHandle.FromIntPtr(secdata.ObjeNo).Target

            ' Example: from (0,0,0) to (3,-1,0), every moved point gets X+3 and Y−1.
            Dim deltax As Double = eSonrakinokta.X - ebasinokta.X ' ilk sürüklemeye göre farktalk.
            Dim deltaY As Double = eSonrakinokta.Y - ebasinokta.Y ' ilk sürüklemeye göre farktalk.
            Dim deltaz As Double = eSonrakinokta.Z - ebasinokta.Z ' ilk sürüklemeye göre farktalk.

            Select Case AktifNesne.Type
                Case 1

                    Dim lineObj As ObjLib.Line = CType(AktifNesne, ObjLib.Line)
                    Dim stpt As Vector = lineObj.StartPt
                    Dim eptpt As Vector = lineObj.EndPt
                    ' Lines record the start point as index 1 and the end point as index 2, so
                    ' undo can tell which endpoint to shift back.
                    If lineObj.Select1 Then
                        lineObj.StartPt.X += deltax
                        lineObj.StartPt.Y += deltaY
                        lineObj.StartPt.Z += deltaz
                        RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 1, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                    End If
                    If lineObj.select2 Then
                        lineObj.EndPt.X += deltax
                        lineObj.EndPt.Y += deltaY
                        lineObj.EndPt.Z += deltaz
                        RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 2, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)

                    End If

                    ' The bounding box is refreshed after the endpoints change, so any selection
                    ' or hit test that reads it sees the new extent.
                    lineObj.BBoxupdate()
                    lineObj.regen()
                Case 4
                    Dim cirrr As Circle = CType(AktifNesne, Circle)

                    ' A circle moves as a whole whichever of its grips was grabbed, and it is
                    ' logged with index 0 for a whole-entity move.
                    cirrr.Center = cirrr.Center + New Vector(deltax, deltaY, deltaz)

                    Dim layr As Layers = RibbonSetup.MainForm.ActivePages.Item(RibbonSetup.MainForm.ActiveTab.ToString).LayerCollection.Item(CType(cirrr, Entity).Layer)
                    cirrr.regen()

                    cirrr.BBoxupdate()

                    RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 0, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)

                Case 44

                    Dim aarc As ArcEntity = CType(AktifNesne, ArcEntity)
                    Dim stpt As New Vector
                    Dim jrpt As New Vector
                    Dim eptpt As New Vector
                    ' Start, mid and end points are rebuilt exactly as in the preview, so the
                    ' committed arc matches what was shown while dragging.
                    stpt.X = aarc.Center.X + aarc._Radius * Math.Cos(aarc._StartAngle)
                    stpt.Y = aarc.Center.Y + aarc._Radius * Math.Sin(aarc._StartAngle)
                    If aarc._StartAngle < aarc._EndAngle Then
                        jrpt.X = aarc.Center.X + aarc._Radius * Math.Cos(((aarc._StartAngle + aarc._EndAngle) / 2))
                        jrpt.Y = aarc.Center.Y + aarc._Radius * Math.Sin(((aarc._StartAngle + aarc._EndAngle) / 2))
                    Else
                        Dim gepmesafe As Double = ((2 * Math.PI - aarc._StartAngle) / 2)
                        Dim draworta As Double = aarc._StartAngle + gepmesafe + aarc._EndAngle / 2
                        jrpt.X = aarc.Center.X + aarc._Radius * Math.Cos(draworta)
                        jrpt.Y = aarc.Center.Y + aarc._Radius * Math.Sin(draworta)
                    End If
                    eptpt.X = aarc.Center.X + aarc._Radius * Math.Cos(aarc._EndAngle)
                    eptpt.Y = aarc.Center.Y + aarc._Radius * Math.Sin(aarc._EndAngle)


                    ' Grip 1 shifts the center and keeps radius and angles. Grips 2 and 3 only
                    ' shift the local point copies, and the arc is rebuilt from them below.
                    Select Case secdata.GripNo
                        Case 1
                            aarc.Center += New Vector(deltax, deltaY, deltaz)
                            RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 0, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                        Case 2
                            stpt = stpt + New Vector(deltax, deltaY, deltaz)

                            RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 1, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                        Case 3
                            eptpt = eptpt + New Vector(deltax, deltaY, deltaz)

                            RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 2, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                    End Select

                    Dim arp As New Vector(0, 0, 0)
                    Dim aRadius As Double
                    ' And does not short-circuit, so FindCircle_3Point also runs for grip 1, but
                    ' its result is used only when GripNo > 1. If the three points give no circle,
                    ' the arc geometry is left unchanged.
                    If secdata.GripNo > 1 And ObjLib.GeometryHelpers.FindCircle_3Point(stpt, jrpt, eptpt, arp, aRadius) Then

                        ' The sign of the cross product of the two chords from the midpoint tells
                        ' which way the arc turns.
                        Dim u1 As Vector = (eptpt - jrpt).norm()
                        Dim u2 As Vector = (stpt - jrpt).norm()
                        Dim RotFlag As Boolean = False
                        ' Example: start (1,0), mid (0,1), end (−1,0) give u1 ∝ (−1,−1) and u2 ∝
                        ' (1,−1). Z = (−1)(−1) − (−1)(1) = 2 > 0, so there is no swap. The reverse
                        ' order gives −2 and sets RotFlag.
                        If (u1.crossProduct(u1, u2).Z < 0.0) Then
                            RotFlag = True
                        End If
                        Dim GcalculatedstartAngle As Double
                        Dim m1 As Vector = New Vector(1, 0.0, 0.0)
                        Dim PNormSTP As Vector = (stpt - arp).norm()
                        ' Acos of the dot product with the X axis gives only 0 to π, which cannot
                        ' separate points above and below the center.
                        GcalculatedstartAngle = Math.Acos(m1.dot_product(m1, PNormSTP))

                        ' Below the center the angle is reflected into π to 2π. Example: direction
                        ' (0,−1) gives acos 0 = π/2, which becomes 2π − π/2 = 3π/2.
                        If PNormSTP.Y < 0 Then GcalculatedstartAngle = (2 * Math.PI) - GcalculatedstartAngle


                        Dim GcalculatedendAngle As Double

                        Dim PNormEPT As Vector = (eptpt - arp).norm()

                        GcalculatedendAngle = Math.Acos(m1.dot_product(m1, PNormEPT))

                        If PNormEPT.Y < 0 Then GcalculatedendAngle = (2 * Math.PI) - GcalculatedendAngle
                        ' For a clockwise point order, start and end are swapped so the stored arc
                        ' still runs from StartAngle to EndAngle in the counter-clockwise sense.
                        If RotFlag = True Then
                            Dim Tmpstartangle As Double = GcalculatedstartAngle
                            GcalculatedstartAngle = GcalculatedendAngle
                            GcalculatedendAngle = Tmpstartangle
                        End If

                        ' These writes go through late binding on the arc object. SetPoints is
                        ' called after all four values are set.
                        AktifNesne.Radius = aRadius
                        AktifNesne.Center = arp
                        AktifNesne.StartAngle = GcalculatedstartAngle
                        AktifNesne.EndAngle = GcalculatedendAngle
                        AktifNesne.SetPoints(0, 0, 0)
                    End If

                    ' GeoChanged and regen run for every arc grip, including the center move,
                    ' which did not go through the rebuild above.
                    AktifNesne.GeoChanged()
                    AktifNesne.regen()

                ' Only open and closed polylines are moved here. Mesh types drawn in the preview
                ' match no case and are left unchanged.
                Case ObjLib.EntityType.Polyline, ObjLib.EntityType.ClosedPolyline
                    Dim po3Dtemp As PolyLineObj = CType(AktifNesne, PolyLineObj)
                    For pointlerilekayit = 0 To po3Dtemp.Points.Count - 1
                        Dim ncoord As PolylineVertex = po3Dtemp.Points(pointlerilekayit)
                        If ncoord.Selected Then
                            ncoord.Location.X = ncoord.Location.X + deltax
                            ncoord.Location.Y = ncoord.Location.Y + deltaY
                            ncoord.Location.Z = ncoord.Location.Z + deltaz
                            ' The edited vertex is stored back into Points, so the list holds the
                            ' moved location however PolylineVertex is passed.
                            po3Dtemp.Points(pointlerilekayit) = ncoord

                            ' Each moved vertex gets its own undo entry, with its index as the
                            ' point number and the shared SiraNo.
                            RibbonSetup.MainForm.UndoClass.Ekle(po3Dtemp, pointlerilekayit, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                    Next pointlerilekayit
                    po3Dtemp.regen()
                    po3Dtemp.BBoxupdate()
                Case 13
                    Dim po3Dtemp As ObjLib.MultiLine = CType(AktifNesne, ObjLib.MultiLine)
                    For pointlerilekayit = 0 To po3Dtemp.Points.Count - 1
                        Dim ncoord As PolylineVertex = po3Dtemp.Points(pointlerilekayit)
                        If ncoord.Selected Then
                            ncoord.Location.X = ncoord.Location.X + deltax
                            ncoord.Location.Y = ncoord.Location.Y + deltaY
                            ncoord.Location.Z = ncoord.Location.Z + deltaz
                            ' Same per-vertex move and undo logging as for polylines, applied to
                            ' the multiline's Points.
                            po3Dtemp.Points(pointlerilekayit) = ncoord
                            RibbonSetup.MainForm.UndoClass.Ekle(po3Dtemp, pointlerilekayit, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                    Next pointlerilekayit
                    po3Dtemp.BBoxupdate()
                    po3Dtemp.regen()
                Case ObjLib.EntityType.Ellipse
                    Dim eli As ObjLib.Ellipse = CType(AktifNesne, ObjLib.Ellipse)

                    ' An ellipse moves as a whole through its center for any grip, and it is
                    ' logged with index 0.
                    eli.m_center = eli.m_center + New Vector(deltax, deltaY, deltaz)

                    Dim layr As Layers = RibbonSetup.MainForm.ActivePages.Item(RibbonSetup.MainForm.ActiveTab.ToString).LayerCollection.Item(CType(eli, Entity).Layer)

                    eli.BBoxupdate()
                    eli.regen()

                    RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 0, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)

                Case 14
                    Dim spl As ObjLib.Spline = CType(AktifNesne, ObjLib.Spline)
                    For pointlerilekayit = 0 To spl.Points.Count - 1
                        Dim ncoord As PolylineVertex = spl.Points(pointlerilekayit)
                        If ncoord.Selected Then
                            ncoord.Location.X = ncoord.Location.X + deltax
                            ncoord.Location.Y = ncoord.Location.Y + deltaY
                            ncoord.Location.Z = ncoord.Location.Z + deltaz
                            ' Spline points are moved one by one like polyline vertices, then the
                            ' bounding box and display are rebuilt.
                            spl.Points(pointlerilekayit) = ncoord
                            RibbonSetup.MainForm.UndoClass.Ekle(spl, pointlerilekayit, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)
                        End If
                    Next pointlerilekayit

                    spl.BBoxupdate()
                    spl.regen()
                Case ObjLib.EntityType.BlockInsert
                    Dim Blk As ObjLib.BlockInsert = CType(AktifNesne, ObjLib.BlockInsert)
                    ' A block insert moves by its origin for any grip, and it is logged with index
                    ' 0.
                    Blk.Origin += New Vector(deltax, deltaY, deltaz)
                    Blk.BBoxupdate()
                    Blk.regen()

                    RibbonSetup.MainForm.UndoClass.Ekle(AktifNesne, 0, New Vector(deltax, deltaY, deltaz), UndoRedoEvent.GripMove, RibbonSetup.MainForm.UndoClass.SiraNo)

            End Select


        Next
        SecilmisObjelerKullanilanlar = Nothing

        Try
            ' Depending on the setting, the selection is either cancelled or redrawn. Exceptions
            ' here are swallowed so the grip lists below are still cleared.
            If RibbonSetup.GlobalSettings.Selection_Modes_UnselectEntityAfterEdit Then ' ayarlara göre seçilmiş objeleri boşalt
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                RibbonSetup.MainForm.secimiptal()
            Else
                SceneRenderer.DrawSelection()
                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                ' Resets the pending point buffer to a one-element array.
                RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
            End If
        Catch ex As Exception

        End Try
        ' Runs after the Try, so both grip lists are emptied even when the selection handling
        ' fails.
        RibbonSetup.MainForm.SecimGrips.Clear()
        RibbonSetup.MainForm.SelectedGrips.Clear()

    End Sub

End Module

End Namespace
