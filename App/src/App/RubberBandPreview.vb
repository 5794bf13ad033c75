' Draws transient OpenGL previews that follow the cursor while a drawing command collects points,
' issuing immediate-mode primitives for guides, circles, arcs, polygons, boxes, polylines,
' dimensions, images and text. Most routines take w, which they branch on, and the cursor point x,
' and read earlier picks from RibbonSetup.MainForm.CadPolylinePoints starting at index 1. Several
' write formatted cursor values into CadCommandHelper's input boxes, or let typed and locked
' values override the mouse. Module-level preview entities are reused on every call, so each
' routine rewrites their geometry first; arc routines fill ArcPreview and then call
' DrawArcSegments.
Option Compare Text
Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources

Namespace App
''' <summary>
''' Module members are implicitly Shared, so each preview object and buffer below exists once and is
''' changed by whichever routine draws next. Every routine issues GL calls directly, so a GL context
''' must be current on the calling thread. Option Compare Text, set above, makes every string
''' comparison here case-insensitive, including Select Case on EmptySetting and the tests against
''' EmptyText.
''' </summary>
Module RubberBandPreview

    ''' <summary>
    ''' Private and created at load time. DrawMultilinePreview overwrites its mlStyle and Points on
    ''' every call, and ResetPreviewEntities swaps in a fresh instance.
    ''' </summary>
    Private MultilinePreview As New ObjLib.MultiLine()
    Public SplinePreview As ObjLib.Spline
    ''' <summary>
    ''' SplinePreview and the five dimension previews are declared without New, so they stay Nothing
    ''' until ResetPreviewEntities creates them. DrawDimensionPreview reads their _Layer and
    ''' geometry members, so that call has to run first.
    ''' </summary>
    Public LinearDimPreview As ObjLib.DimentionLinear
    Public AlignedDimPreview As ObjLib.DimentionAligned
    Public RadiusDimPreview As ObjLib.DimentionRadius
    Public DiameterDimPreview As ObjLib.DimentionDiameter
    Public AngularDimPreview As ObjLib.DimentionAngular
    ''' <summary>
    ''' ResetPreviewEntities never replaces this instance. DrawEllipsePreview rewrites its center
    ''' and axis on each call but only updates Ratio when the cursor is away from the center, so a
    ''' Ratio from an earlier frame can survive.
    ''' </summary>
    Public EllipsePreview As New Ellipse
    Public PreviewColor As New AciColor(1.0F, 1.0F, 1.0F)
    Public _pendingEntities As New ArrayList
    Public _pendingVertices As New ArrayList
    ''' <summary>
    ''' VB declares an array by its upper bound, so this holds seventeen Singles, at indices 0
    ''' through 16.
    ''' </summary>
    Public _vertexBuffer(16) As Single
    Public MtextPreview As New Mtext
    Public PolylinePreview As New ObjLib.PolyLineObj
    ''' <summary>
    ''' Shared by every arc and sector preview. Those routines store Center, _Radius, _StartAngle
    ''' and _EndAngle here and then call DrawArcSegments, which reads the same fields.
    ''' DrawArcFromThreePointsPreview and DrawFilletArcPreview hand it to FindCircleFrom3p instead
    ''' of setting the fields themselves.
    ''' </summary>
    Public ArcPreview As New ArcEntity
    Private _tempPointA As Vector
    Private _tempPointB As Vector
    Private _tempPointC As Vector

    ''' <summary>
    ''' Replaces eight preview objects with new instances: the multiline, the polyline, the spline
    ''' and the five dimension types. No layer, points or flags from an earlier command carry over,
    ''' and each object gets the line type at LineTypesCollection.Item(1). EllipsePreview,
    ''' MtextPreview and ArcPreview are left as they are.
    ''' </summary>
    Public Sub ResetPreviewEntities()
        MultilinePreview = New ObjLib.MultiLine
        MultilinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        PolylinePreview = New ObjLib.PolyLineObj
        PolylinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        SplinePreview = New ObjLib.Spline
        SplinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        LinearDimPreview = New ObjLib.DimentionLinear
        LinearDimPreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        AlignedDimPreview = New ObjLib.DimentionAligned
        AlignedDimPreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        RadiusDimPreview = New ObjLib.DimentionRadius
        RadiusDimPreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        DiameterDimPreview = New ObjLib.DimentionDiameter
        DiameterDimPreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
        AngularDimPreview = New ObjLib.DimentionAngular
        AngularDimPreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
    End Sub

    ''' <summary>
    ''' Rubber-band preview for line-style commands. When w is 0 it only refreshes the dynamic-input
    ''' boxes. When w is above 0 it draws from the picks according to DrawingMode_alt: a segment to
    ''' the cursor or to a typed distance and angle, a ray, or a line running both ways. The segment
    ''' case reads CadPolylinePoints(w) as its anchor, so w must be a valid index there.
    ''' </summary>
    Public Sub DrawRubberBand(ByVal w As Int32, ByVal x As Vector)
        Dim y As Vector
        ' The input boxes are only touched while DYN is on. With DYN off and w equal to 0, nothing
        ' at all happens.
        If RibbonSetup.MainForm.DYN Then
            ' The primary box is cleared on each frame unless it is locked or CurrentCommandName
            ' differs from EmptyText. The same two conditions guard the later writes of cursor
            ' values to the primary and secondary boxes, so the cursor never replaces a locked
            ' value.
            If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                CadCommandHelper.PrimaryInput.Text = StringTable.EmptyText()
            End If

            If w = 0 Then
                ' When SecimOTracks holds tracking points, the primary box shows the norm2 of the
                ' offset from currentOTRACTPt; norm2 serves as the distance throughout this
                ' module. The other two boxes are emptied so that only this one figure shows.
                If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                    y = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt
                    If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                        CadCommandHelper.PrimaryInput.Text = Format(y.norm2, StringTable.CachedString424())
                    End If

                    CadCommandHelper.SecondaryInput.Text = StringTable.EmptyText()
                    CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                Else

                    ' Otherwise, and only when EmptySetting matches LinePointMode, the cursor's X
                    ' and Y go into the first two boxes, formatted with the CachedString424
                    ' pattern, and the third box is cleared.
                    If RibbonSetup.EmptySetting = StringTable.LinePointMode() Then
                        If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.PrimaryInput.Text = Format(x.X, StringTable.CachedString424())
                        End If
                        If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.SecondaryInput.Text = Format(x.Y, StringTable.CachedString424())
                        End If
                        CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                    End If

                End If

            End If
        End If

        If w > 0 Then
            Select Case RibbonSetup.MainForm.DrawingMode_alt
                Case 1
                    ' With dynamic input off, the preview is a plain segment from
                    ' CadPolylinePoints(w) to the cursor, whichever way IsCommandActive goes.
                    If RibbonSetup.MainForm.DYN = False Then
                        If CadCommandHelper.IsCommandActive Then
                            Dim r As Double
                            Dim Radius As New Vector

                            r = 0 'distance radius
                            y = RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.newMousePt
                            r = y.norm2

                            Radius.X = RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + r * Math.Cos(CadCommandHelper.ZoomFactor * Math.PI / 180)
                            Radius.Y = RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + r * Math.Sin(CadCommandHelper.ZoomFactor * Math.PI / 180) 'Angle 
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(w).Location.X, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Z)
                            Gl.glVertex3d(x.X, x.Y, x.Z)
                            Gl.glEnd()
                        Else
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(w).Location.X, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Z)
                            Gl.glVertex3d(x.X, x.Y, x.Z)
                            Gl.glEnd()
                            y = RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.newMousePt
                            Dim ppp As Double = y.norm2

                            Dim zz As New Vector
                            zz.X = 1
                            zz.Y = 0
                            zz.Z = 0

                            y = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(w).Location
                            GeometryHelpers.GetAngle(zz, y.norm)

                        End If

                    Else

                        ' With dynamic input on, the end point is rebuilt from a distance and an
                        ' angle, so a typed value can replace either part of the mouse position.
                        Dim _distance As Double = 0
                        Dim angle As Double = 0

                        ' A typed distance wins only when the primary box is both non-empty and
                        ' locked. Val reads the leading number and ignores the rest, so "12.5mm"
                        ' gives 12.5 and non-numeric text gives 0, which makes a segment of zero
                        ' length. Without a typed distance, the cursor's distance from
                        ' CadPolylinePoints(w) is used.
                        If CadCommandHelper.PrimaryInput.Text <> StringTable.EmptyText() And CadCommandHelper.PrimaryInput.Lock = True Then
                            _distance = Val(CadCommandHelper.PrimaryInput.Text)
                        Else
                            y = RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.newMousePt
                            _distance = y.norm2

                        End If

                        ' Unlike the distance box, the angle box is honoured whenever it holds
                        ' text, locked or not. Double.TryParse uses the current culture, so a
                        ' locally formatted decimal parses; if it fails, Val falls back to reading
                        ' a leading invariant-format number. The value is in degrees.
                        If CadCommandHelper.SecondaryInput.Text <> StringTable.EmptyText() Then
                            If Not Double.TryParse(CadCommandHelper.SecondaryInput.Text, angle) Then angle = Val(CadCommandHelper.SecondaryInput.Text)
                        Else

                            Dim zx As New Vector
                            zx.X = 1
                            zx.Y = 0
                            zx.Z = 0

                            y = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(w).Location
                            ' Without a typed angle, GetAngle between the +X axis and the cursor
                            ' direction supplies the angle. It is treated as degrees, which
                            ' matches the PI/180 conversion below.
                            angle = GeometryHelpers.GetAngle(zx, y.norm)

                        End If

                        Dim ssyy As New Vector
                        ' Polar-to-Cartesian conversion from the anchor. With the anchor at (1,
                        ' 1), distance 5 and angle 90, cos gives about 0 and sin gives 1, so the
                        ' end lands at (1, 6).
                        ssyy.X = RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + _distance * Math.Cos(angle * Math.PI / 180)
                        ssyy.Y = RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + _distance * Math.Sin(angle * Math.PI / 180) 'Angle 

                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(w).Location.X, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Z)
                        Gl.glVertex3d(ssyy.X, ssyy.Y, ssyy.Z)
                        Gl.glEnd()
                    End If

                Case 2
                    ' Draws a ray from the first pick through the cursor, stretched to 10000
                    ' units. With the first pick at (0, 0) and the cursor at (3, 4), the
                    ' normalised direction (0.6, 0.8) puts the far end at (6000, 8000). Z is
                    ' forced to 0.
                    y = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                    Dim pos As New Vector
                    pos = y.norm

                    Gl.glBegin(Gl.GL_LINES)

                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + 10000 * pos.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + 10000 * pos.Y, 0)
                    Gl.glEnd()
                ' Extends the same direction 10000 units to both sides of the first pick, so the
                ' line passes through the pick and the cursor instead of starting at the pick.
                Case 3
                    y = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                    Dim pos As Vector = y.norm
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - 10000 * pos.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - 10000 * pos.Y, 0)
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + 10000 * pos.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + 10000 * pos.Y, 0)
                    Gl.glEnd()

                Case 4
                    ' Draws nothing on this call. It switches the shared DrawingMode_alt to 3, so
                    ' every later call takes the two-way line branch.
                    RibbonSetup.MainForm.DrawingMode_alt = 3
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Ellipse preview in two stages. When w is 1 it draws a stippled guide from the first pick to
    ''' the cursor. When w is 2 the first two picks set the major axis and the cursor's distance
    ''' from their midpoint sets the minor radius; EllipsePreview is regenerated and drawn, with a
    ''' stippled spoke from its center to the cursor. Any other w only resets the colour.
    ''' </summary>
    Public Sub DrawEllipsePreview(ByVal w As Int32, ByVal x As Vector)
        Select Case w

            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glLineStipple(10, &HAAAA)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, x.Z)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Case 2
                ' The center is the midpoint of the two picks, and m_MajorAxisPt holds the whole
                ' vector between them rather than a point.
                EllipsePreview.m_center = ((RibbonSetup.MainForm.CadPolylinePoints(1).Location + RibbonSetup.MainForm.CadPolylinePoints(2).Location) / 2)
                EllipsePreview.m_MajorAxisPt = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim _MinorRadius As Double
                Dim _MajorRadius As Double
                _MajorRadius = EllipsePreview.m_MajorAxisPt.norm2
                _MinorRadius = (RibbonSetup.MainForm.newMousePt - EllipsePreview.m_center).norm2
                ' Ratio is the minor radius over the major. Picks at (0, 0) and (10, 0) give a
                ' major value of 10, and a cursor at (5, 3) is 3 from the center, so Ratio becomes
                ' 0.3. With the cursor exactly on the center the minor value is 0, and Ratio keeps
                ' its previous value.
                If _MinorRadius <> 0 Then EllipsePreview.Ratio = _MinorRadius / _MajorRadius
                Dim u_vector As Vector = EllipsePreview.m_MajorAxisPt.norm
                u_vector.crossProduct(New Vector(0, 0, 1), u_vector)
                Dim ll0 As Vector = (EllipsePreview.m_center - _MajorRadius * u_vector / 2)
                Dim ll1 As Vector = (EllipsePreview.m_center + _MajorRadius * u_vector / 2)
                EllipsePreview.regenVertex()
                EllipsePreview.Draw()
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glLineStipple(10, &HAAAA)

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(EllipsePreview.m_center.X, EllipsePreview.m_center.Y, 0)
                Gl.glVertex3d(x.X, x.Y, x.Z)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
        End Select
        ' The colour is reset to white on every path, including values of w that match neither
        ' case.
        Gl.glColor3f(1.0, 1.0, 1.0)
    End Sub

    ''' <summary>
    ''' Rectangle-style previews. When w is 0 it only fills the dynamic-input boxes. When w is above
    ''' 0 it draws from the first pick to the cursor, chosen by DrawingMode_alt: two parallel sides
    ''' when DrawingMode is 15081, and otherwise a plain rectangle, a UCS-aligned rectangle with
    ''' optional chamfered or rounded corners, or a regular polygon.
    ''' </summary>
    Public Sub DrawBoxPreview(ByVal w As Int32, ByVal x As Vector)
        If w = 0 Then  'Sorulan ilk nokta ise
            Dim y As Vector
            ' When tracking points exist, the primary box shows the distance from currentOTRACTPt
            ' and the other two boxes are cleared, as in DrawRubberBand.
            If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                y = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt
                If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                    CadCommandHelper.PrimaryInput.Text = Format(y.norm2, StringTable.CachedString424())
                End If

                CadCommandHelper.SecondaryInput.Text = StringTable.EmptyText()
                CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
            Else
                ' The setting decides what the boxes show. CornerPointMode writes the cursor's X
                ' and Y. The settings read through GetString943 and GetString948 put
                ' CadCommandHelper.CursorZ or CadCommandHelper.LineWidth into the primary box and
                ' empty the rest. Any other setting leaves the boxes alone.
                Select Case RibbonSetup.EmptySetting
                    Case StringTable.CornerPointMode()
                        If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.PrimaryInput.Text = Format(x.X, StringTable.CachedString424())
                        End If
                        If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.SecondaryInput.Text = Format(x.Y, StringTable.CachedString424())
                        End If
                        CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                    Case StringTable.GetString943()
                        If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.PrimaryInput.Text = Format(CadCommandHelper.CursorZ, StringTable.CachedString424())
                        End If
                        CadCommandHelper.SecondaryInput.Text = StringTable.EmptyText()
                        CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                    Case StringTable.GetString948()
                        If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                            CadCommandHelper.PrimaryInput.Text = Format(CadCommandHelper.LineWidth, StringTable.CachedString424())
                        End If
                        CadCommandHelper.SecondaryInput.Text = StringTable.EmptyText()
                        CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                End Select
            End If
        End If

        If w > 0 Then
            ' With DrawingMode 15081 only two opposite sides are drawn, in red, as separate
            ' GL_LINES pairs.
            If RibbonSetup.MainForm.DrawingMode = 15081 Then
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    ' Alt 1 draws the two sides parallel to Y, one at the first pick's X and one
                    ' at the cursor's X. From (0, 0) to a cursor at (4, 3) that gives (0, 0)-(0,
                    ' 3) and (4, 0)-(4, 3).
                    Case 1
                        Dim p0, p1 As Vector
                        p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        p1 = x
                        Gl.glColor3f(1.0, 0.0, 0.0)
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(p0.X, p0.Y, 0)
                        Gl.glVertex3d(p0.X, p1.Y, 0)
                        Gl.glVertex3d(p1.X, p0.Y, 0)
                        Gl.glVertex3d(p1.X, p1.Y, 0)
                        Gl.glEnd()
                    ' Alt 2 draws the other pair, parallel to X. For the same points that gives
                    ' (0, 0)-(4, 0) and (0, 3)-(4, 3).
                    Case 2
                        Dim _p0, _p1 As Vector
                        _p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        _p1 = x
                        Gl.glColor3f(1.0, 0.0, 0.0)
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(_p0.X, _p0.Y, 0)
                        Gl.glVertex3d(_p1.X, _p0.Y, 0)

                        Gl.glVertex3d(_p0.X, _p1.Y, 0)
                        Gl.glVertex3d(_p1.X, _p1.Y, 0)
                        Gl.glEnd()
                End Select
            Else

                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    ' An axis-aligned red rectangle with the first pick and the cursor as opposite
                    ' corners. It uses world X and Y, not the UCS axes.
                    Case 0
                        Dim p0, p1 As Vector
                        p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        p1 = x
                        Gl.glColor3f(1.0, 0.0, 0.0)
                        Gl.glBegin(Gl.GL_LINE_LOOP)

                        Gl.glVertex3d(p0.X, p0.Y, 0)
                        Gl.glVertex3d(p1.X, p0.Y, 0)
                        Gl.glVertex3d(p1.X, p1.Y, 0)
                        Gl.glVertex3d(p0.X, p1.Y, 0)

                        Gl.glEnd()
                        Exit Sub
                    ' The same UCS-aligned rectangle as case 1 below, drawn with a wide yellow
                    ' line at half alpha; the alpha only shows if blending is enabled. This case
                    ' neither updates the input boxes nor treats the corners.
                    Case 505
                        Gl.glColor4f(1.0, 1.0, 0.0, 0.5)
                        Gl.glLineWidth(4)
                        Dim ys_b As Double
                        Dim ys_w, ys_h As Double

                        Dim ssyy As New ObjLib.Vector

                        ssyy = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim pos As New Vector
                        pos = ssyy.norm
                        ys_b = ssyy.norm2
                        ' The cursor offset is split into a UCS width and height through its angle
                        ' to X_UCS. An offset of (6, 8) with X_UCS along +X has length 10 and an
                        ' angle of about 53.13 degrees, so cos gives a width of 6 and sin a height
                        ' of 8.
                        Dim _angle As Double = GeometryHelpers.GetAngle(RibbonSetup.MainForm.X_UCS, pos) * Math.PI / 180
                        ys_w = Math.Cos(_angle)
                        ys_h = Math.Sin(_angle)

                        ' The width is narrowed to Single and keeps about seven significant
                        ' digits; the height stays Double.
                        Dim wXY As Single = ys_w * ys_b
                        Dim hZY As Double = ys_h * ys_b

                        ' A locked primary box replaces only the width. The height still follows
                        ' the cursor.
                        If CadCommandHelper.PrimaryInput.Lock = True Then
                            wXY = Val(CadCommandHelper.PrimaryInput.Text)
                        End If

                        Dim x_uz As Vector
                        Dim y_uz As Vector

                        x_uz = RibbonSetup.MainForm.X_UCS * wXY
                        y_uz = RibbonSetup.MainForm.Y_UCS * hZY

                        Dim p0 As Vector
                        Dim p1 As Vector
                        Dim p2 As Vector
                        Dim p3 As Vector

                        p0 = New Vector
                        p1 = New Vector
                        p2 = New Vector
                        p3 = New Vector

                        p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        ' The corners run p0, then p0 plus the width along X_UCS, then that point
                        ' plus the height along Y_UCS, then back above p0, so the loop goes round
                        ' the rectangle in one direction.
                        p1 = p0 + x_uz
                        p2 = p1 + y_uz
                        p3 = p0 + y_uz

                        ' The corners are wrapped as PolylineVertex items so the loop below can
                        ' share its straight-or-bulge handling with case 1. No Bulge is assigned
                        ' here, so with the field at its default of zero every corner takes the
                        ' straight branch.
                        Dim muz(3) As ObjLib.PolylineVertex
                        muz(0).Location = p0
                        muz(1).Location = p1
                        muz(2).Location = p2
                        muz(3).Location = p3

                        Gl.glBegin(Gl.GL_LINE_LOOP)

                        For idx = 0 To muz.Count - 1

                            ' A zero Bulge simply adds the vertex to the open GL_LINE_LOOP. A
                            ' non-zero Bulge ends that loop after the vertex, draws an arc to the
                            ' next vertex through a computed middle point, and opens a new
                            ' GL_LINE_LOOP for the remaining vertices.
                            If muz(idx).Bulge = 0 Then
                                Gl.glVertex3d(muz(idx).Location.X, muz(idx).Location.Y, muz(idx).Location.Z)
                            Else
                                Gl.glVertex3d(muz(idx).Location.X, muz(idx).Location.Y, muz(idx).Location.Z)
                                Gl.glEnd()

                                ' A bulged last vertex has no next vertex to arc towards, so the
                                ' loop is reopened and exited, and the closing edge back to the
                                ' first vertex stays straight.
                                If idx + 1 > muz.Count - 1 Then
                                    Gl.glBegin(Gl.GL_LINE_LOOP)
                                    Exit For
                                End If

                                Dim ora As New ObjLib.Vector
                                ora.X = (muz(idx).Location.X + muz(idx + 1).Location.X) / 2
                                ora.Y = (muz(idx).Location.Y + muz(idx + 1).Location.Y) / 2

                                ' _r is half the chord times Bulge, the distance of the arc's
                                ' middle point from the chord's midpoint. A chord of length 10
                                ' with Bulge -0.3 gives -1.5, a point 1.5 units off the chord on
                                ' the side set by the sign.
                                Dim _r As Double = Math.Sqrt((muz(idx).Location.X - muz(idx + 1).Location.X) ^ 2 + (muz(idx).Location.Y - muz(idx + 1).Location.Y) ^ 2) / 2 * muz(idx).Bulge

                                Dim _uz As New ObjLib.Vector(0, 0, 1)

                                Dim _juz As New ObjLib.Vector
                                Dim jy As Vector = (muz(idx + 1).Location - muz(idx).Location)
                                _juz = jy.norm

                                Dim _ks As New ObjLib.Vector
                                ' Crossing the chord direction with +Z gives a direction
                                ' perpendicular to the chord in the XY plane, and _r moves the
                                ' middle point along it.
                                _ks = _ks.crossProduct(_juz, _uz)

                                Dim _orta As New ObjLib.Vector
                                _orta.X = ora.X + _r * _ks.X
                                _orta.Y = ora.Y + _r * _ks.Y

                                Dim P_2 As New ArcEntity
                                ' The arc runs through the vertex, the offset middle point and the
                                ' next vertex, and the loop is reopened afterwards so the
                                ' remaining vertices still go into a GL_LINE_LOOP.
                                P_2.draw3pArc(muz(idx).Location, _orta, muz(idx + 1).Location)
                                Gl.glBegin(Gl.GL_LINE_LOOP)

                            End If
                        Next
                        Gl.glEnd()
                    Case 1
                        Dim ys_b As Double
                        Dim ys_w, ys_h As Double

                        Dim ssyy As New ObjLib.Vector

                        ssyy = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim pos As New Vector
                        pos = ssyy.norm
                        ys_b = ssyy.norm2
                        Dim _angle As Double = GeometryHelpers.GetAngle(RibbonSetup.MainForm.X_UCS, pos) * Math.PI / 180
                        ys_w = Math.Cos(_angle)
                        ys_h = Math.Sin(_angle)

                        Dim wXY As Single = ys_w * ys_b
                        Dim hZY As Double = ys_h * ys_b

                        If CadCommandHelper.PrimaryInput.Lock = True Then
                            wXY = Val(CadCommandHelper.PrimaryInput.Text)
                        End If

                        ' Only the setting read through CachedString630 copies the computed width
                        ' and height into the boxes. The GetString956 case has an empty body, so
                        ' that setting writes nothing.
                        Select Case RibbonSetup.EmptySetting
                            Case StringTable.GetString956()
                            Case StringTable.CachedString630()

                                If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                                    CadCommandHelper.PrimaryInput.Text = Format(wXY, StringTable.CachedString424())
                                End If
                                If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                                    CadCommandHelper.SecondaryInput.Text = Format(hZY, StringTable.CachedString424())
                                End If
                                ' Assigning the integer 0 to Text relies on implicit conversion
                                ' and shows "0".
                                CadCommandHelper.TertiaryInput.Text = 0
                        End Select

                        If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                            Dim pyy As Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt
                        End If

                        Dim x_uz As Vector
                        Dim y_uz As Vector

                        x_uz = RibbonSetup.MainForm.X_UCS * wXY
                        y_uz = RibbonSetup.MainForm.Y_UCS * hZY

                        Dim p0 As Vector
                        Dim p1 As Vector
                        Dim p2 As Vector
                        Dim p3 As Vector

                        p0 = New Vector
                        p1 = New Vector
                        p2 = New Vector
                        p3 = New Vector

                        p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        p1 = p0 + x_uz
                        p2 = p1 + y_uz
                        p3 = p0 + y_uz

                        Dim muz(3) As ObjLib.PolylineVertex
                        muz(0).Location = p0
                        muz(1).Location = p1
                        muz(2).Location = p2
                        muz(3).Location = p3

                        ' A non-zero IsOrbiting replaces the four corners with eight points,
                        ' cutting each corner by CursorZ along world X and Y to give a chamfered
                        ' outline. For p0 (0, 0), p1 (10, 0), p2 (10, -5), p3 (0, -5) and CursorZ
                        ' 1, the points are (1, 0), (9, 0), (10, -1), (10, -4), (9, -5), (1, -5),
                        ' (0, -4) and (0, -1).
                        If CadCommandHelper.IsOrbiting <> 0 Then
                            ' ReDim without Preserve discards the four corners. The loop then
                            ' gives every slot a new Vector before only X and Y are set, so Z
                            ' keeps the new vector's value.
                            ReDim muz(7)

                            Dim h As Integer = 0
                            Do While (h <= 7)
                                muz(h).Location = New Vector
                                h += 1
                            Loop

                            muz(0).Location.Y = p0.Y
                            muz(0).Location.X = p0.X + CadCommandHelper.CursorZ

                            muz(1).Location.Y = p1.Y
                            muz(1).Location.X = p1.X - CadCommandHelper.CursorZ

                            muz(2).Location.X = p1.X
                            muz(2).Location.Y = p1.Y - CadCommandHelper.CursorZ

                            muz(3).Location.X = p2.X
                            muz(3).Location.Y = p2.Y + CadCommandHelper.CursorZ

                            muz(4).Location.Y = p2.Y
                            muz(4).Location.X = p2.X - CadCommandHelper.CursorZ

                            muz(5).Location.Y = p3.Y
                            muz(5).Location.X = p3.X + CadCommandHelper.CursorZ

                            muz(6).Location.X = p3.X
                            muz(6).Location.Y = p3.Y + CadCommandHelper.CursorZ

                            muz(7).Location.X = p0.X
                            muz(7).Location.Y = p0.Y - CadCommandHelper.CursorZ

                        End If

                        ' Rounded corners are built after the chamfer block, so when both flags
                        ' are non-zero this nine-point layout replaces the chamfer. It uses
                        ' LineWidth as the cut distance and gives slots 1, 3, 5 and 7 a Bulge of
                        ' -0.3, so each corner becomes an arc between its two cut points. Slot 8
                        ' repeats the first cut point.
                        If CadCommandHelper.RoundCorners <> 0 Then
                            ReDim muz(8)

                            Dim h As Integer = 0
                            Do While (h <= 8)
                                muz(h).Location = New Vector
                                h += 1
                            Loop

                            muz(0).Location.Y = p0.Y
                            muz(0).Location.X = p0.X + CadCommandHelper.LineWidth

                            muz(1).Location.Y = p1.Y
                            muz(1).Location.X = p1.X - CadCommandHelper.LineWidth
                            ' With LineWidth 1, the corner at p1 (10, 0) becomes an arc from (9,
                            ' 0) to (10, -1). The chord is about 1.414 long, so _r is about
                            ' -0.212, and the arc's middle point sits that far off the chord's
                            ' midpoint at (9.5, -0.5).
                            muz(1).Bulge = -0.3

                            muz(2).Location.X = p1.X
                            muz(2).Location.Y = p1.Y - CadCommandHelper.LineWidth

                            muz(3).Location.X = p2.X
                            muz(3).Location.Y = p2.Y + CadCommandHelper.LineWidth
                            muz(3).Bulge = -0.3

                            muz(4).Location.Y = p2.Y
                            muz(4).Location.X = p2.X - CadCommandHelper.LineWidth

                            muz(5).Location.Y = p3.Y
                            muz(5).Location.X = p3.X + CadCommandHelper.LineWidth
                            muz(5).Bulge = -0.3

                            muz(6).Location.X = p3.X
                            muz(6).Location.Y = p3.Y + CadCommandHelper.LineWidth

                            muz(7).Location.X = p0.X
                            muz(7).Location.Y = p0.Y - CadCommandHelper.LineWidth
                            muz(7).Bulge = -0.3

                            muz(8).Location.Y = p0.Y
                            muz(8).Location.X = p0.X + CadCommandHelper.LineWidth

                        End If

                        ' The same vertex walk as in case 505. Straight vertices feed one
                        ' GL_LINE_LOOP; a bulged vertex ends it, draws a three-point arc to the
                        ' next vertex and opens a new loop.
                        Gl.glBegin(Gl.GL_LINE_LOOP)

                        For idx = 0 To muz.Count - 1

                            If muz(idx).Bulge = 0 Then
                                Gl.glVertex3d(muz(idx).Location.X, muz(idx).Location.Y, muz(idx).Location.Z)
                            Else
                                Gl.glVertex3d(muz(idx).Location.X, muz(idx).Location.Y, muz(idx).Location.Z)
                                Gl.glEnd()

                                If idx + 1 > muz.Count - 1 Then
                                    Gl.glBegin(Gl.GL_LINE_LOOP)
                                    Exit For
                                End If

                                Dim ora As New ObjLib.Vector
                                ora.X = (muz(idx).Location.X + muz(idx + 1).Location.X) / 2
                                ora.Y = (muz(idx).Location.Y + muz(idx + 1).Location.Y) / 2

                                Dim _r As Double = Math.Sqrt((muz(idx).Location.X - muz(idx + 1).Location.X) ^ 2 + (muz(idx).Location.Y - muz(idx + 1).Location.Y) ^ 2) / 2 * muz(idx).Bulge

                                Dim _uz As New ObjLib.Vector(0, 0, 1)

                                Dim _juz As New ObjLib.Vector
                                Dim jy As Vector = (muz(idx + 1).Location - muz(idx).Location)
                                _juz = jy.norm

                                Dim _ks As New ObjLib.Vector
                                _ks = _ks.crossProduct(_juz, _uz)

                                Dim _orta As New ObjLib.Vector
                                _orta.X = ora.X + _r * _ks.X
                                _orta.Y = ora.Y + _r * _ks.Y

                                Dim P_2 As New ArcEntity
                                P_2.draw3pArc(muz(idx).Location, _orta, muz(idx + 1).Location)
                                Gl.glBegin(Gl.GL_LINE_LOOP)

                            End If
                        Next
                        Gl.glEnd()
                    Case 2
                        ' Regular-polygon preview around the first pick. The pick is marked with a
                        ' 3-pixel point and joined to the cursor by a guide segment.
                        Gl.glPointSize(3)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                        Gl.glEnd()
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                        Gl.glVertex3d(x.X, x.Y, x.Z)
                        Gl.glEnd()

                        Dim radius As Double
                        ' When PolygonRadiusScreenON is set, the radius follows the cursor
                        ' distance, computed directly in 3D; otherwise the fixed PolygonRadius is
                        ' used.
                        If GeometryHelpers.PolygonRadiusScreenON Then
                            radius = Math.Sqrt((RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - x.X) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - x.Y) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z - x.Z) ^ 2)
                        Else
                            radius = GeometryHelpers.PolygonRadius
                        End If

                        Dim startAngle As Double
                        ' Acos only returns 0 to PI, so a direction with negative Y is mirrored to
                        ' 2*PI minus that value. A straight-down direction (0, -1) gets PI/2 from
                        ' Acos and becomes 3*PI/2. With the option off, PolygonAngle is read as
                        ' degrees.
                        If GeometryHelpers.PolygonAngleScreenON Then
                            Dim xAxis As New Vector(1, 0, 0)
                            Dim direct As Vector = (x - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
                            startAngle = Math.Acos(xAxis.dot_product(xAxis, direct))
                            If direct.Y < 0 Then
                                startAngle = (2 * Math.PI) - startAngle
                            End If
                        Else
                            startAngle = GeometryHelpers.PolygonAngle * Math.PI / 180
                        End If

                        Dim corner As New Vector
                        Gl.glBegin(Gl.GL_LINE_LOOP)
                        ' One corner is placed per step of 2*PI / PolygonSide, along X_UCS and
                        ' Y_UCS at the radius. With 6 sides and a start of 0, corners fall at 0,
                        ' 60, 120 degrees and so on. If floating-point accumulation reaches start
                        ' + 2*PI, that corner repeats the first and only adds a zero-length edge
                        ' to the loop.
                        For ang As Double = startAngle To startAngle + 2 * Math.PI Step 2 * Math.PI / GeometryHelpers.PolygonSide
                            Dim xPart As Vector = RibbonSetup.MainForm.X_UCS * radius * Math.Cos(ang)
                            Dim yPart As Vector = RibbonSetup.MainForm.Y_UCS * radius * Math.Sin(ang)
                            corner = RibbonSetup.MainForm.CadPolylinePoints(1).Location + xPart + yPart
                            Gl.glVertex3f(corner.X, corner.Y, corner.Z)
                        Next
                        Gl.glEnd()

                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' Outlines a page rectangle with one corner at x, in magenta at width 4, reading the page
    ''' measurements from DocumentWindow.ActivePDFObj by member name at run time. Colour and width
    ''' go back to white and 1 afterwards. The w argument is not read.
    ''' </summary>
    Public Sub DrawPdfPageBox(ByVal w As Int32, ByVal x As Vector)
        Gl.glColor3f(1, 0, 1)
        Gl.glLineWidth(4)

        ' CallByName resolves the member by name at run time from the StringTable names. A missing
        ' member raises MissingMemberException when the call runs.
        Dim size_vertical As Object = CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString957(), CallType.Get)

        ' A divisor that reads 0 is forced to 1, so the divisions below never divide by zero.
        If size_vertical = 0 Then
            size_vertical = 1
        End If

        Dim ys_w, ys_h As Double
        ' The value read through GetString958 sets the orientation. When it is 0, the values of
        ' GetString959 and GetString960 become the width and height; otherwise they swap. With
        ' values 40 and 30 and a divisor of 1, the box is 40 wide and 30 tall in the first case
        ' and 30 wide and 40 tall in the second.
        If CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString958(), CallType.Get) = 0 Then
            ys_w = CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString959(), CallType.Get) / size_vertical
            ys_h = CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString960(), CallType.Get) / size_vertical
        Else
            ys_h = CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString959(), CallType.Get) / size_vertical
            ys_w = CallByName(My.Forms.DocumentWindow.ActivePDFObj, StringTable.GetString960(), CallType.Get) / size_vertical
        End If

        ' x is the lower-left corner, the box extends in +X and +Y, and every vertex is at Z 0.
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3f(x.X, x.Y, 0)
        Gl.glVertex3f(x.X + ys_w, x.Y, 0)
        Gl.glVertex3f(x.X + ys_w, x.Y + ys_h, 0)
        Gl.glVertex3f(x.X, x.Y + ys_h, 0)
        Gl.glEnd()

        Gl.glColor3f(1, 1, 1)
        Gl.glLineWidth(1)
    End Sub

    ''' <summary>
    ''' The broadest routine: the polyline-family preview. Under Flag_Polyline 90 to 94 it redraws
    ''' PolylinePreview with a stippled segment to the cursor and stops. When w is 0 it may draw a
    ''' fixed frame at the cursor. When w is above 0 it loads the picks into PolylinePreview, plus
    ''' points from TesisatObj when TesisatDrawing is on, and draws the shape open, closed, filled,
    ''' as a band or with marks, according to DrawingMode and DrawingMode_alt.
    ''' </summary>
    Public Sub DrawPolylineRubberBand(ByVal w As Int32, ByVal x As Vector)
        ' This branch returns before anything else, so none of the w-based drawing below runs. It
        ' reads the last entry of PolylinePreview.Points, so Points must already hold at least one
        ' vertex.
        If RibbonSetup.MainForm.Flag_Polyline >= 90 And RibbonSetup.MainForm.Flag_Polyline <= 94 Then
            PolylinePreview.regenVertex()
            PolylinePreview.Draw()
            Dim startPoint As Vector = PolylinePreview.Points(PolylinePreview.Points.Count - 1).Location
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(10, &HAAAA)

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(startPoint.X, startPoint.Y, 0)
            Gl.glVertex3d(x.X, x.Y, 0)
            Gl.glEnd()

            Gl.glDisable(Gl.GL_LINE_STIPPLE)
            Exit Sub
        End If

        If w = 0 Then
            Select Case RibbonSetup.MainForm.DrawingMode_alt
                ' A fixed frame, 148 by 20 units, hangs to the right of and below the cursor.
                ' glVertex2f sets Z to 0.
                Case 780
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex2f(x.X, x.Y)
                    Gl.glVertex2f(x.X + 148, x.Y)
                    Gl.glVertex2f(x.X + 148, x.Y - 20)
                    Gl.glVertex2f(x.X, x.Y - 20)
                    Gl.glEnd()

                Case 40004
                    ' If the value read through GetString961 equals EmptyText, it is first set to
                    ' the value from GetString962, so the lookup below has a value to work on.
                    If CallByName(My.Forms.DocumentWindow.Edsobj, StringTable.GetString961(), CallType.Get) = StringTable.EmptyText() Then
                        CallByName(My.Forms.DocumentWindow.Edsobj, StringTable.GetString961(), CallType.Let, StringTable.GetString962())
                    End If
                    ' sc is the reciprocal of one tenth of element 1 of the looked-up result. An
                    ' element of 10 gives sc 1, a 3000 by 1500 frame and a left edge 2500 units
                    ' left of the cursor; an element of 20 halves every size. The sizes are
                    ' rounded to Integer. An element of 0 makes sc infinite, and the Integer
                    ' conversion then throws OverflowException.
                    Dim sc As Double = 1 / (CallByName(CallByName(My.Forms.DocumentWindow.Edsobj, StringTable.GetString961(), CallType.Get), StringTable.GetString963(), CallType.Get, StringTable.CachedString664())(1) * 0.1)
                    Dim width As Integer = 3000 * sc
                    Dim height As Integer = 1500 * sc
                    Dim _dx As Integer = 2500 * sc
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    Gl.glVertex3f(x.X - _dx, x.Y, 0)
                    Gl.glVertex3f(x.X - _dx + width, x.Y, 0)
                    Gl.glVertex3f(x.X - _dx + width, x.Y - height, 0)
                    Gl.glVertex3f(x.X - _dx, x.Y - height, 0)
                    Gl.glVertex3f(x.X - _dx, x.Y, 0)
                    Gl.glEnd()

            End Select
        End If

        If w > 0 Then

            Dim xx As New List(Of ObjLib.PolylineVertex)
            ' The copy skips slot 0 of CadPolylinePoints, as everywhere in this module, where
            ' picks start at index 1.
            For h = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                xx.Add(RibbonSetup.MainForm.CadPolylinePoints(h))
            Next

            ' When TesisatDrawing is on and the value read through CachedString571 on the
            ' GetString964 member is above 0, each item of that member is appended as a new vertex
            ' with the same X, Y and Z.
            If RibbonSetup.MainForm.TesisatDrawing Then
                If CallByName(CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.GetString964(), CallType.Get), StringTable.CachedString571(), CallType.Get) > 0 Then
                    For Each item In CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.GetString964(), CallType.Get)
                        Dim _p As ObjLib.Vector = item
                        Dim y As New ObjLib.PolylineVertex
                        y.Location = New ObjLib.Vector(_p.X, _p.Y, _p.Z)
                        xx.Add(y)
                    Next
                End If
            End If

            ' Points is rebuilt from the picks on every call, so the shared PolylinePreview
            ' reflects the current picks rather than accumulating vertices.
            PolylinePreview.Points = xx.ToArray
            PolylinePreview.regenVertex()
            Select Case RibbonSetup.MainForm.DrawingMode_alt
                Case 758
                    PolylinePreview._Closed = True
                    ' DrawingMode_alt 758 previews a filled area. While there are fewer than three
                    ' generated vertices, only a segment from vertexler(1) to the cursor is drawn,
                    ' because a fill needs at least a triangle.
                    If PolylinePreview.vertexler.Count < 3 Then

                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(PolylinePreview.vertexler(1).Location.X, PolylinePreview.vertexler(1).Location.Y, PolylinePreview.vertexler(1).Location.Z)
                        Gl.glVertex3f(x.X, x.Y, x.Z)
                        Gl.glEnd()
                    End If

                    If PolylinePreview.vertexler.Count > 2 Then
                        PolylinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection.Item(1)
                        ' The array has one slot per CadPolylinePoints entry. Picks 1 to Count-1
                        ' move down to slots 0 to Count-2, and the last slot takes newMousePt, so
                        ' with Count 4, three picks and the mouse make four points. Bulges are
                        ' copied along with the locations.
                        Dim points(RibbonSetup.MainForm.CadPolylinePoints.Count - 1) As ObjLib.PolylineVertex
                        For n = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                            points(n - 1).Location = RibbonSetup.MainForm.CadPolylinePoints(n).Location
                            points(n - 1).Bulge = RibbonSetup.MainForm.CadPolylinePoints(n).Bulge
                        Next
                        points(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location = RibbonSetup.MainForm.newMousePt
                        PolylinePreview._Closed = True
                        PolylinePreview.Points = points
                        PolylinePreview._Filled = True
                        PolylinePreview.regenVertex()
                        PolylinePreview.TriangulateAyarla()

                        Gl.glEnable(Gl.GL_BLEND)
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case 758
                                Gl.glColor4f(0.0, 1.0, 0.0, 0.3)
                        End Select

                        ' The triangles are drawn filled in translucent green, and the polygon
                        ' mode is then set to GL_LINE. The outline is traced over them at width 3
                        ' and ends at the cursor unless pan is set.
                        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
                        PolylinePreview.TriangleDraw()
                        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)

                        Gl.glLineWidth(3)
                        Gl.glBegin(Gl.GL_LINE_LOOP)
                        For k = 1 To PolylinePreview.vertexler.Count - 1
                            Gl.glVertex3d(PolylinePreview.vertexler(k).Location.X, PolylinePreview.vertexler(k).Location.Y, PolylinePreview.vertexler(k).Location.Z)
                        Next
                        If RibbonSetup.MainForm.pan = False Then Gl.glVertex3f(x.X, x.Y, x.Z)
                        Gl.glEnd()
                        Gl.glLineWidth(1)
                        ' The fill flags, points and triangles are cleared before leaving.
                        ' PolylinePreview is shared, and without this the next preview would start
                        ' from a closed, filled object.
                        PolylinePreview._Filled = False
                        PolylinePreview.Points = Nothing
                        PolylinePreview.Triangles = Nothing
                        PolylinePreview._Closed = False

                        ' Returning here skips the Flag_Polyline 20 arc preview and the kanal_ciz
                        ' pass at the end of the routine.
                        Exit Sub
                    End If

                ' Alt values 299 to 400 are previewed closed and all others open. The next Select
                ' reopens 308, 309, 311, 312 and 323 to 326, so alt 310 stays closed while 311
                ' ends up open.
                Case 299 To 400
                    PolylinePreview._Closed = True

                Case Else
                    PolylinePreview._Closed = False

            End Select

            Select Case RibbonSetup.MainForm.DrawingMode_alt
                Case 308, 309, 311, 312, 323 To 326
                    PolylinePreview._Closed = False
            End Select

            Select Case RibbonSetup.MainForm.DrawingMode
                Case 3
                    ' A missing layer or line type is filled in before drawing. The layer comes
                    ' from a run-time member chain on ActiveDoc1, and the line type from
                    ' LineTypesCollection by the GetString855 name.
                    If PolylinePreview._Layer Is Nothing Then PolylinePreview._Layer = CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString965(), CallType.Get)
                    If PolylinePreview.MyLineType Is Nothing Then PolylinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855())
                    PolylinePreview.regenVertex()
                    ' ppxx, the last stored point, is where the rubber segment starts. xxpp begins
                    ' as the cursor and may be snapped below.
                    Dim ppxx As Vector = PolylinePreview.Points(PolylinePreview.Points.Count - 1).Location
                    Dim xxpp As Vector = x
                    ' With a TesisatObj present and DrawingMode_alt 756, the free end is held to
                    ' the direction read through DirectionMemberName. If both of that direction's
                    ' components read -10000, the cursor is used unchanged.
                    If My.Forms.DocumentWindow.TesisatObj IsNot Nothing AndAlso
                        RibbonSetup.MainForm.DrawingMode_alt = 756 AndAlso
                        Not CBool((CallByName(CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.DirectionMemberName(), CallType.Get), StringTable.ComponentMemberName1(), CallType.Get) = -10000) And
                                  (CallByName(CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.DirectionMemberName(), CallType.Get), StringTable.ComponentMemberName2(), CallType.Get) = -10000)) Then
                        Dim vector0 As Vector = (xxpp - ppxx)
                        Dim llS As Double = vector0.Lenght
                        Dim p2 As Vector = ppxx + CType(llS * CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.DirectionMemberName(), CallType.Get), Vector)
                        Dim p3 As Vector = ppxx - CType(llS * CallByName(My.Forms.DocumentWindow.TesisatObj, StringTable.DirectionMemberName(), CallType.Get), Vector)

                        ' The end is placed at the cursor's distance along whichever sense of the
                        ' direction is nearer the cursor. From (0, 0) with the cursor at (3, 4)
                        ' and direction (1, 0), the candidates are (5, 0) and (-5, 0), about 4.47
                        ' and 8.94 away, so the end snaps to (5, 0).
                        If (xxpp - p2).Lenght < (xxpp - p3).Lenght Then
                            xxpp = p2
                        Else
                            xxpp = p3
                        End If
                    End If

                    ' When WorldMinX and WorldMinY are both 0, the line previews below are drawn.
                    ' Any other value draws a filled band of those widths instead.
                    If CadCommandHelper.WorldMinX = 0 And CadCommandHelper.WorldMinY = 0 Then
                        Select Case RibbonSetup.MainForm.DrawingMode_alt
                            Case 756
                                ' For alt 756, a marker block read by member name decides whether
                                ' marks are drawn along the path and how. kind becomes 1 when the
                                ' marker exists and 2 when its attribute matches GetString967.
                                ' squareMarks depends on whether another of its attributes
                                ' contains GetString969.
                                Dim marker As ObjLib.BlockInsert = CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString966(), CallType.Get)
                                Dim kind As Integer = 0
                                If marker IsNot Nothing Then
                                    Dim markerType As String = marker.Attributes(StringTable.CachedString575()).DefaultValue
                                    kind = 1
                                    If markerType = StringTable.GetString967() Then
                                        kind = 2
                                    End If
                                    Dim squareMarks As Boolean = False
                                    If marker.Attributes(StringTable.GetString968()).DefaultValue.Contains(StringTable.GetString969()) Then
                                        squareMarks = True
                                    End If
                                    Dim hasMarks As Boolean = False
                                    ' Marks are drawn only if at least one polyline in the
                                    ' GetString970 collection has its GetString971 attribute equal
                                    ' to GetString972. The search stops at the first match.
                                    If My.Forms.DocumentWindow.planlamaobj IsNot Nothing AndAlso CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString970(), CallType.Get) IsNot Nothing Then
                                        For Each pl As ObjLib.PolyLineObj In CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString970(), CallType.Get)
                                            If pl.Attributes(StringTable.GetString971()).DefaultValue = StringTable.GetString972() Then
                                                hasMarks = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If hasMarks Then
                                        For seg = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                                            ' The spacing is read again for each segment, from the
                                            ' member that matches kind. Each segment runs to the
                                            ' next pick and the last one runs to the cursor, so
                                            ' the last segment's marks move with the mouse.
                                            Dim spacing As Double = CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString973(), CallType.Get)
                                            If kind = 2 Then
                                                spacing = CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString974(), CallType.Get)
                                            End If
                                            Dim segStart As Vector = RibbonSetup.MainForm.CadPolylinePoints(seg).Location
                                            Dim segEnd As Vector
                                            If seg < RibbonSetup.MainForm.CadPolylinePoints.Count - 1 Then
                                                segEnd = RibbonSetup.MainForm.CadPolylinePoints(seg + 1).Location
                                            Else
                                                segEnd = x
                                            End If
                                            Dim segDir As Vector = segEnd - segStart
                                            Dim segLength As Double = segDir.Lenght
                                            ' markCount is the number of pieces: a 10-unit segment
                                            ' with spacing 3 gives Ceiling(3.33) = 4. A segment no
                                            ' longer than the spacing keeps markCount 1 and gets
                                            ' no marks. A spacing of 0 makes the quotient
                                            ' infinite, and CInt then throws OverflowException.
                                            Dim markCount As Integer = 1
                                            If segLength > spacing Then
                                                markCount = CInt(Math.Ceiling(segLength / spacing))
                                            End If
                                            ' When the evenness option that matches kind is set,
                                            ' the spacing is stretched so all pieces are equal.
                                            ' The 10-unit segment above then uses 2.5 instead of
                                            ' 3.
                                            If kind <> 2 Then
                                                If CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString975(), CallType.Get) Then
                                                    spacing = segLength / markCount
                                                End If
                                            ElseIf CallByName(My.Forms.DocumentWindow.planlamaobj, StringTable.GetString976(), CallType.Get) Then
                                                spacing = segLength / markCount
                                            End If
                                            Dim markSize As Integer = 2
                                            Gl.glPointSize(15)
                                            ' Marks sit at 1 to markCount-1 times the spacing from
                                            ' the segment start and never at either end. That is
                                            ' 3, 6 and 9 for the raw spacing and 2.5, 5 and 7.5
                                            ' once evened out. Each mark is a square of side 2 or
                                            ' a circle of radius 2.
                                            For mark = 1 To markCount - 1
                                                Dim markPos As Vector = segStart + segDir.norm * spacing * mark
                                                Dim stepAngle As Double = Math.PI / 8
                                                Gl.glBegin(Gl.GL_LINE_LOOP)
                                                If squareMarks Then
                                                    Gl.glVertex2d(markPos.X - markSize / 2, markPos.Y - markSize / 2)
                                                    Gl.glVertex2d(markPos.X + markSize / 2, markPos.Y - markSize / 2)
                                                    Gl.glVertex2d(markPos.X + markSize / 2, markPos.Y + markSize / 2)
                                                    Gl.glVertex2d(markPos.X - markSize / 2, markPos.Y + markSize / 2)
                                                Else
                                                    ' Each circle is approximated in steps of PI/8,
                                                    ' about sixteen vertices per mark.
                                                    For ang As Double = 0 To 2 * Math.PI Step stepAngle
                                                        Dim rim As Vector = markPos + New Vector(markSize * Math.Cos(ang), markSize * Math.Sin(ang), 0)
                                                        Gl.glVertex2d(rim.X, rim.Y)
                                                    Next
                                                End If
                                                Gl.glEnd()
                                            Next
                                        Next
                                    End If
                                End If

                                ' The polyline is drawn open, and then the last segment is drawn
                                ' on its own from the stored end to xxpp, which may have been
                                ' snapped.
                                PolylinePreview._Closed = False
                                PolylinePreview.Draw()
                                Gl.glBegin(Gl.GL_LINE_STRIP)
                                Gl.glVertex3f(ppxx.X, ppxx.Y, ppxx.Z)
                                Gl.glVertex3f(xxpp.X, xxpp.Y, xxpp.Z)
                                Gl.glEnd()

                            Case 308, 309, 311, 312, 323 To 326
                                PolylinePreview._Closed = False
                                PolylinePreview.Draw()
                                Gl.glBegin(Gl.GL_LINE_STRIP)
                                Gl.glVertex3f(ppxx.X, ppxx.Y, ppxx.Z)
                                Gl.glVertex3f(xxpp.X, xxpp.Y, xxpp.Z)
                                Gl.glEnd()

                            ' Alt 328 appends the end point and previews a closed, unfilled,
                            ' bordered shape. Without a colour it gets colour index 256 and a
                            ' mid-gray fill colour. This case, and the 308 list before it, must
                            ' stay ahead of the 299 To 400 range, because Select Case takes the
                            ' first match.
                            Case 328
                                Dim pp As New ObjLib.PolylineVertex
                                pp.Location = xxpp
                                xx.Add(pp)
                                PolylinePreview.Points = xx.ToArray
                                PolylinePreview.regenVertex()
                                PolylinePreview._Filled = False
                                PolylinePreview._Closed = True
                                PolylinePreview._Border = True

                                If PolylinePreview._Color Is Nothing Then
                                    PolylinePreview._Color = New ObjLib.AciColor(256)
                                    PolylinePreview.FillColorRGB = New ObjLib.Vector(0.5, 0.5, 0.5)
                                End If
                                PolylinePreview.TriangulateAyarla()
                                PolylinePreview.Draw()

                            ' The rest of the 299 to 400 range previews a closed shape filled at
                            ' half alpha, with the same default colours.
                            Case 299 To 400
                                Dim pp As New ObjLib.PolylineVertex
                                pp.Location = xxpp
                                xx.Add(pp)
                                PolylinePreview.Points = xx.ToArray
                                PolylinePreview.regenVertex()
                                PolylinePreview._Filled = True
                                PolylinePreview._Closed = True
                                PolylinePreview._Border = True
                                PolylinePreview._alpha = 0.5

                                If PolylinePreview._Color Is Nothing Then
                                    PolylinePreview._Color = New ObjLib.AciColor(256)
                                    PolylinePreview.FillColorRGB = New ObjLib.Vector(0.5, 0.5, 0.5)

                                End If
                                PolylinePreview.TriangulateAyarla()
                                PolylinePreview.Draw()

                            Case Else
                                PolylinePreview._Closed = False

                                PolylinePreview.Draw()
                                Gl.glBegin(Gl.GL_LINE_STRIP)

                                Gl.glVertex3f(ppxx.X, ppxx.Y, ppxx.Z)
                                Gl.glVertex3f(xxpp.X, xxpp.Y, xxpp.Z)
                                Gl.glEnd()
                        End Select
                    Else
                        ' A non-zero WorldMinX or WorldMinY draws the last segment as a
                        ' translucent quad, WorldMinX wide at the stored end and WorldMinY wide at
                        ' the free end. For a segment along +X with WorldMinX 2 and WorldMinY 4,
                        ' taking the normal as unit length, the band reaches 1 either side at the
                        ' start and 2 either side at the end.
                        PolylinePreview.Draw()
                        Gl.glEnable(Gl.GL_BLEND)
                        Dim direct As Vector = (xxpp - ppxx)
                        Dim normal As New Vector

                        normal = direct.crossProduct(direct.norm, New Vector(0, 0, 1))

                        Dim p(3) As Vector
                        p(0) = ppxx + (normal * CadCommandHelper.WorldMinX / 2)
                        p(1) = ppxx - (normal * CadCommandHelper.WorldMinX / 2)
                        p(2) = xxpp - (normal * CadCommandHelper.WorldMinY / 2)
                        p(3) = xxpp + (normal * CadCommandHelper.WorldMinY / 2)

                        ' The band colour uses the X, Y and Z of RibbonSetup.LastPoint as red,
                        ' green and blue, at 0.3 alpha.
                        Gl.glColor4f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z, 0.3)
                        Gl.glBegin(Gl.GL_POLYGON)
                        Gl.glVertex2f(p(0).X, p(0).Y)
                        Gl.glVertex2f(p(1).X, p(1).Y)
                        Gl.glVertex2f(p(2).X, p(2).Y)
                        Gl.glVertex2f(p(3).X, p(3).Y)
                        Gl.glEnd()
                    End If

                ' Mode 2091 draws the generated vertexler as a strip that ends at the cursor
                ' unless pan is set, but only once vertexler has more than one entry.
                Case 2091
                    If PolylinePreview.vertexler.Count > 1 Then
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        For v = 1 To PolylinePreview.vertexler.Count - 1
                            Gl.glVertex3d(PolylinePreview.vertexler(v).Location.X, PolylinePreview.vertexler(v).Location.Y, PolylinePreview.vertexler(v).Location.Z)
                        Next
                        If RibbonSetup.MainForm.pan = False Then Gl.glVertex3f(x.X, x.Y, x.Z)
                        Gl.glEnd()
                    End If

                ' Every other DrawingMode draws the raw picks from index 1 and then the cursor as
                ' one strip, without using the regenerated preview.
                Case Else
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For h = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                        Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(h).Location
                        Gl.glVertex3f(p0.X, p0.Y, p0.Z)
                    Next
                    Gl.glVertex3f(x.X, x.Y, x.Z)
                    Gl.glEnd()

            End Select

            Dim x0 As Vector = x - PolylinePreview.vertexler(PolylinePreview.vertexler.Count - 1).Location
            Dim lenght0 As Double = x0.Lenght
            Dim lenghtAngle_0 As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - PolylinePreview.vertexler(PolylinePreview.vertexler.Count - 1).Location).norm)

            ' Flag_Polyline 20 adds an arc preview from CadPolylinePoints(w) to the cursor,
            ' through a third point derived from the incoming direction, so the arc carries on
            ' from the previous segment.
            If RibbonSetup.MainForm.Flag_Polyline = 20 Then
                Dim s1 As Vector = Nothing
                Dim ss2 As Vector = Nothing
                Dim ss3 As Vector = Nothing
                Dim ss4 As Vector = Nothing
                ' The incoming direction comes from the previous pick when that vertex has no
                ' bulge, and from PolyLineSonSegment when it has one.
                If RibbonSetup.MainForm.CadPolylinePoints(w - 1).Bulge = 0 Then
                    s1 = (RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.CadPolylinePoints(w - 1).Location).norm
                Else
                    s1 = (RibbonSetup.MainForm.CadPolylinePoints(w).Location - RibbonSetup.MainForm.PolyLineSonSegment).norm
                End If

                x0 = (x - RibbonSetup.MainForm.CadPolylinePoints(w).Location)
                ss2 = x0.norm
                ' ss3 averages the incoming and outgoing directions. Dividing the sum by 4 before
                ' norm scales it but leaves the normalised direction the same.
                ss3.X = (s1.X + ss2.X) / 4
                ss3.Y = (s1.Y + ss2.Y) / 4
                ss3 = ss3.norm
                Dim ss5 As New Vector
                ' ss5 is the chord's midpoint and ss4 is perpendicular to the chord, so ss5 and
                ' ss5 + ss4 lie on the chord's perpendicular bisector.
                ss5.X = (RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + x.X) / 2
                ss5.Y = (RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + x.Y) / 2
                Dim ss0 As New Vector
                ss0.X = 0
                ss0.Y = 0
                ss0.Z = 1
                ss4 = ss4.crossProduct(ss2, ss0)
                Dim int_poit As New Vector
                Dim parallel As Boolean
                ' The line from the current point along ss3 is intersected with that bisector. The
                ' hit, int_poit, is equidistant from both chord ends and becomes the third point
                ' of the circle. When intersection_line_line_no_bbox or FindCircle_3Point returns
                ' False, no arc is drawn.
                If GeometryHelpers.intersection_line_line_no_bbox(RibbonSetup.MainForm.CadPolylinePoints(w).Location, New Vector(RibbonSetup.MainForm.CadPolylinePoints(w).Location.X + ss3.X, RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y + ss3.Y, 0), ss5, New Vector(ss5.X + ss4.X, ss5.Y + ss4.Y, 0), int_poit, parallel) Then
                    Dim cccc As Double = Math.Sqrt((ss5.X - int_poit.X) ^ 2 + (ss5.Y - int_poit.Y) ^ 2)
                    Dim dddd As Double = Math.Sqrt((x.X - RibbonSetup.MainForm.CadPolylinePoints(w).Location.X) ^ 2 + (x.Y - RibbonSetup.MainForm.CadPolylinePoints(w).Location.Y) ^ 2)
                    dddd /= 2
                    Dim cccc0 As New Vector
                    Dim fdsf As Double
                    If GeometryHelpers.FindCircle_3Point(RibbonSetup.MainForm.CadPolylinePoints(w).Location, int_poit, x, cccc0, fdsf) = True Then
                        Dim pp0 As Double
                        Dim pp1 As Double
                        Dim pp2 As Double
                        Dim p0 As New Vector
                        p0.X = 1
                        p0.Y = 0
                        p0.Z = 0
                        Dim p1 As Vector = RibbonSetup.MainForm.CadPolylinePoints(w).Location - cccc0
                        Dim p2 As Vector = p1.norm
                        ' Each angle about the center comes from Acos against +X and is mirrored
                        ' to 2*PI minus that value when Y is negative, which gives a range of 0 to
                        ' 2*PI. A radius along (-0.6, -0.8) gets 2.214 from Acos and ends as
                        ' 4.069.
                        pp0 = Math.Acos(p0.dot_product(p0, p2))
                        If p2.Y < 0 Then
                            pp0 = (2 * Math.PI) - pp0
                        End If

                        Dim p1_ As Vector = x - cccc0
                        Dim p2_ As Vector = p1_.norm
                        pp1 = Math.Acos(p0.dot_product(p0, p2_))
                        If p2_.Y < 0 Then
                            pp1 = (2 * Math.PI) - pp1
                        End If
                        Dim p1__ As Vector = int_poit - cccc0
                        Dim p2__ As Vector = p1__.norm
                        pp2 = Math.Acos(p0.dot_product(p0, p2__))
                        If p2__.Y < 0 Then
                            pp2 = (2 * Math.PI) - pp2
                        End If

                        ' The arc must run counterclockwise from pp0 to pp1 and pass pp2. If pp0 <
                        ' pp1 and pp2 lies outside that range, the ends swap so the wrapped arc is
                        ' used: pp0 1, pp1 3, pp2 4 becomes pp0 3, pp1 1. If pp0 >= pp1, the
                        ' wrapped range already contains pp2 when pp2 is above pp0 or below pp1;
                        ' otherwise the ends swap.
                        If pp0 < pp1 Then
                            If pp2 < pp0 Or pp2 > pp1 Then
                                Dim d0 As Double = pp0
                                pp0 = pp1
                                pp1 = d0
                            End If
                        Else
                            If Not (pp2 > pp0 And pp2 < 2 * Math.PI) Then
                                If Not (pp2 > 0 And pp2 < pp1) Then
                                    Dim d0 As Double = pp0
                                    pp0 = pp1
                                    pp1 = d0
                                End If
                            End If
                        End If

                        ' A wrapped range is drawn as two strips in 0.1-radian steps, one from pp0
                        ' to 2*PI and one from 0 to pp1. With pp0 5.5 and pp1 0.5, they cover 5.5
                        ' to 6.2 and 0 to 0.5. Because the steps are fixed, each strip can stop up
                        ' to 0.1 short of its end angle.
                        If pp0 > pp1 Then
                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            Dim i As Double
                            For i = pp0 To 2 * Math.PI Step 0.1
                                Dim xx__ As Double = cccc0.X + (fdsf * Math.Cos(i))
                                Dim yy As Double = cccc0.Y + (fdsf * Math.Sin(i))

                                Gl.glVertex3f(xx__, yy, 0)
                            Next
                            Gl.glEnd()

                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For i = 0 To pp1 Step 0.1
                                Dim xx__ As Double = cccc0.X + (fdsf * Math.Cos(i))
                                Dim yy As Double = cccc0.Y + (fdsf * Math.Sin(i))

                                Gl.glVertex3f(xx__, yy, 0)
                            Next
                            Gl.glEnd()

                        Else

                            Gl.glBegin(Gl.GL_LINE_STRIP)
                            For i As Double = pp0 To pp1 Step 0.1
                                Dim xx__ As Double = cccc0.X + (fdsf * Math.Cos(i))
                                Dim yy As Double = cccc0.Y + (fdsf * Math.Sin(i))

                                Gl.glVertex3f(xx__, yy, 0)
                            Next
                            Gl.glEnd()
                        End If

                    End If
                End If
            End If
        End If

        ' For alt 767, 768, 770 and 771, the picks plus the cursor go to kanal_ciz as a final
        ' pass, drawn over whatever the branches above produced.
        If (RibbonSetup.MainForm.DrawingMode_alt = 767 Or RibbonSetup.MainForm.DrawingMode_alt = 768 Or RibbonSetup.MainForm.DrawingMode_alt = 770 Or RibbonSetup.MainForm.DrawingMode_alt = 771) AndAlso w > 0 Then
            Dim xx As New List(Of ObjLib.PolylineVertex)
            For h = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                xx.Add(RibbonSetup.MainForm.CadPolylinePoints(h))
            Next
            Dim pp As New ObjLib.PolylineVertex
            pp.Location = x
            xx.Add(pp)
            PolylinePreview.Points = xx.ToArray
            PolylinePreview.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
            PolylinePreview.regen()
            PolylinePreview.kanal_ciz(RibbonSetup.MainForm.DrawingMode_alt)

            ' TypeAlt is set only around regen and kanal_ciz and is put back to 0, so the shared
            ' PolylinePreview does not carry this mode into other previews.
            PolylinePreview.TypeAlt = 0
        End If

    End Sub

    ''' <summary>
    ''' Multiline preview. The picks from index 1 plus the cursor become the Points of the shared
    ''' MultilinePreview, which takes the style named by default_multilineStyle and is then
    ''' regenerated and drawn. Nothing happens while w is 0.
    ''' </summary>
    Public Sub DrawMultilinePreview(ByVal w As Int32, ByVal x As Vector)
        If w > 0 Then
            MultilinePreview.mlStyle = RibbonSetup.MainForm.multilineCollection.Item(RibbonSetup.MainForm.default_multilineStyle)
            If MultilinePreview.MyLineType Is Nothing Then MultilinePreview.MyLineType = RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855())

            ' The array has one slot per CadPolylinePoints entry. The picks shift down by one, and
            ' the last slot is left for the cursor, so with Count 3, two picks and the cursor make
            ' three points.
            Dim points(RibbonSetup.MainForm.CadPolylinePoints.Count - 1) As ObjLib.PolylineVertex
            For k = 0 To RibbonSetup.MainForm.CadPolylinePoints.Count - 2
                points(k).Location = RibbonSetup.MainForm.CadPolylinePoints(k + 1).Location
            Next
            MultilinePreview.Points = points

            MultilinePreview.Points(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location = x
            Dim c As Vector = RibbonSetup.MainForm.CadPolylinePoints(RibbonSetup.MainForm.CadPolylinePoints.Count - 1).Location
            ' When the cursor sits exactly on the last pick, the cursor slot is trimmed so the
            ' multiline does not end in a zero-length segment. With Count 3 the array drops to two
            ' points.
            If x.X = c.X And x.Y = c.Y And x.Z = c.Z Then
                ReDim Preserve MultilinePreview.Points(RibbonSetup.MainForm.CadPolylinePoints.Count - 2)
            End If

            ' A single remaining point is not drawn, since a multiline needs at least one segment.
            If MultilinePreview.Points.Count > 1 Then
                MultilinePreview.regenVertex()
                MultilinePreview.Draw()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Circle-by-radius preview. When w is 0 and DYN is on, it copies the cursor into the input
    ''' boxes under the CirclePointMode setting. Once a center has been picked, it marks the center,
    ''' draws a stippled radius guide, and draws a circle through the cursor or at a typed radius.
    ''' </summary>
    Public Sub DrawCircleRadiusPreview(ByVal w As Int32, ByVal x As Vector)
        If w = 0 And RibbonSetup.MainForm.DYN Then
            If RibbonSetup.EmptySetting = StringTable.CirclePointMode() Then
                If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                    CadCommandHelper.PrimaryInput.Text = Format(x.X, StringTable.CachedString424())
                End If
                If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                    CadCommandHelper.SecondaryInput.Text = Format(x.Y, StringTable.CachedString424())
                End If
                CadCommandHelper.TertiaryInput.Text = 0
            End If
        End If

        If w > 0 Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(10, &HAAAA)
            Gl.glPointSize(3)
            Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            Dim p1 As Vector = x
            Dim range As Single

            range = (p0 - p1).Lenght
            Gl.glBegin(Gl.GL_POINTS)
            Gl.glVertex3f(p0.X, p0.Y, 0)
            Gl.glEnd()

            Dim direct As Vector

            ' Any text in the primary box sets the radius, whether or not the box is locked. Val
            ' reads the leading number, so "7.5" gives 7.5 and non-numeric text gives 0, a circle
            ' of zero radius. The guide is then shortened or stretched to that length along the
            ' cursor direction.
            If CadCommandHelper.PrimaryInput.Text <> StringTable.EmptyText() Then
                range = Val(CadCommandHelper.PrimaryInput.Text)
                direct = (x - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
                p1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location + (direct * range)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(p0.X, p0.Y, 0)
                Gl.glVertex3f(p1.X, p1.Y, 0)
                Gl.glEnd()

            Else
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(p0.X, p0.Y, 0)
                Gl.glVertex3f(p1.X, p1.Y, 0)
                Gl.glEnd()

            End If
            Gl.glDisable(Gl.GL_LINE_STIPPLE)

            Gl.glBegin(Gl.GL_LINE_LOOP)
            Dim i As Double = 0
            ' The circle is a loop with a vertex every 0.1 radians from 0 while the angle stays at
            ' or below 6.28, which gives 63 vertices, at 0 through 6.2. GL_LINE_LOOP closes the
            ' small gap back to the start. All vertices lie at Z 0 whatever the center's Z.
            Do While (i <= 6.28)
                Dim xx_ As Double = p0.X + (range * Math.Cos(i))
                Dim yy As Double = p0.Y + (range * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
                i += 0.1
            Loop
            Gl.glEnd()

        End If

    End Sub

    ''' <summary>
    ''' Three-point circle preview. Every pick from index 1 is marked as a 3-pixel point. From w
    ''' equal to 2 onward, the circle through the first two picks and the cursor is drawn when
    ''' FindCircle_3Point returns True; otherwise only the marks show.
    ''' </summary>
    Public Sub DrawCircleThreePointPreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(4, &HAAAA)

        If w > 0 Then
            Gl.glPointSize(3)
            Gl.glBegin(Gl.GL_POINTS)
            For i = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(i).Location.X, RibbonSetup.MainForm.CadPolylinePoints(i).Location.Y, 0)
            Next
            Gl.glEnd()
        End If
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Dim center As Vector
        Dim radius As Double
        If w > 1 Then
            center = New Vector
            If GeometryHelpers.FindCircle_3Point(RibbonSetup.MainForm.CadPolylinePoints(1).Location, RibbonSetup.MainForm.CadPolylinePoints(2).Location, x, center, radius) = True Then
                Gl.glBegin(Gl.GL_LINE_LOOP)
                Dim i As Double = 0
                Do While (i <= 6.28)
                    Dim xx_ As Double = center.X + (radius * Math.Cos(i))
                    Dim yy As Double = center.Y + (radius * Math.Sin(i))
                    Gl.glVertex3f(xx_, yy, 0)
                    i += 0.1
                Loop
                Gl.glEnd()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Center-circle preview. It marks the first pick, draws a stippled guide to the cursor, and
    ''' draws a circle around the first pick whose radius is half the guide's length. From (0, 0) to
    ''' a cursor at (10, 0), the circle has radius 5 around (0, 0).
    ''' </summary>
    Public Sub DrawCenterCirclePreview(ByVal w As Int32, ByVal x As Vector)

        If w > 0 Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Gl.glPointSize(3)
            Gl.glBegin(Gl.GL_POINTS)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
            Gl.glEnd()

            Dim radius As Single = Math.Sqrt((RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - x.X) ^ 2 + (RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - x.Y) ^ 2) / 2

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
            Gl.glVertex3d(x.X, x.Y, 0)
            Gl.glEnd()

            Gl.glDisable(Gl.GL_LINE_STIPPLE)

            Gl.glBegin(Gl.GL_LINE_LOOP)
            Dim i As Double = 0
            Do While (i <= 6.28)
                Dim xx_ As Double = RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + (radius * Math.Cos(i))
                Dim yy As Double = RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y + (radius * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
                i += 0.1
            Loop
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Two-line guide. When w is 1 it draws a stippled segment from the first pick to the cursor;
    ''' when w is 2 it draws the fixed segment between the first two picks and ignores the cursor.
    ''' Any other w draws nothing.
    ''' </summary>
    Public Sub DrawTwoLinePreview(ByVal w As Int32, ByVal x As Vector)
        If w > 0 Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            If w = 1 Then
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
            End If

            If w = 2 Then
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)
                Gl.glEnd()
            End If
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        End If
    End Sub

    ''' <summary>
    ''' The first pick and the cursor are the two ends of a diameter. With (0, 0) and (10, 0), the
    ''' circle is centered at (5, 0) with radius 5 and passes through both points.
    ''' </summary>
    Public Sub DrawDiameterCirclePreview(ByVal w As Int32, ByVal x As Vector)
        If w > 0 Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Gl.glPointSize(3)
            Gl.glBegin(Gl.GL_POINTS)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
            Gl.glEnd()
            Dim rr As Vector = (RibbonSetup.MainForm.CadPolylinePoints(1).Location - x) / 2
            Dim radius As Single = rr.Lenght
            Dim rrr As Vector = (RibbonSetup.MainForm.CadPolylinePoints(1).Location + x) / 2

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
            Gl.glVertex3d(x.X, x.Y, 0)
            Gl.glEnd()
            Gl.glDisable(Gl.GL_LINE_STIPPLE)

            Gl.glBegin(Gl.GL_LINE_LOOP)
            Dim i As Double = 0
            Do While (i <= 6.28)
                Dim xx_ As Double = rrr.X + (radius * Math.Cos(i))
                Dim yy As Double = rrr.Y + (radius * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
                i += 0.1
            Loop
            Gl.glEnd()
        End If
    End Sub

    ''' <summary>
    ''' Three-point arc preview. When w is 1 it marks the first pick and draws a stippled guide to
    ''' the cursor. When w is 2 it marks both picks and draws the arc through them and the cursor.
    ''' </summary>
    Public Sub DrawArcFromThreePointsPreview(ByVal w As Int32, ByVal x As Vector)

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(4, &HAAAA)
        Select Case w
            Case 1
                Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Gl.glPointSize(3)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3d(p0.X, p0.Y, 0)
                Gl.glEnd()
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(p0.X, p0.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()

            Case 2
                Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim p1 As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                Gl.glPointSize(3)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3d(p0.X, p0.Y, 0)
                Gl.glVertex3d(p1.X, p1.Y, 0)
                Gl.glEnd()
        End Select

        Gl.glDisable(Gl.GL_LINE_STIPPLE)

        If w = 2 Then
            Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            Dim p1 As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
            ' FindCircleFrom3p sets up ArcPreview, whose center, radius and angles are then read.
            ' Unlike DrawArcSegments, no 2*PI wrap is applied: vertices are made from _StartAngle
            ' in 0.1-radian steps only while the angle is at most _EndAngle, so the strip can stop
            ' up to 0.1 short of the end.
            ArcPreview.FindCircleFrom3p(p0, p1, x)
            Gl.glBegin(Gl.GL_LINE_STRIP)
            Dim i As Double = ArcPreview._StartAngle
            Do While (i <= ArcPreview._EndAngle)
                Dim xx_ As Double = ArcPreview.Center.X + (ArcPreview._Radius * Math.Cos(i))
                Dim yy As Double = ArcPreview.Center.Y + (ArcPreview._Radius * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
                i += 0.1
            Loop
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Arc from a start point, a center and an end direction. The first pick is the start, the
    ''' second pick is the center, and the cursor's direction from the center decides where the arc
    ''' ends, at the start's radius.
    ''' </summary>
    Public Sub DrawCenterArcPreview(ByVal w As Int32, ByVal x As Vector)

        ' glLineStipple stores the pattern even while stippling is disabled, so the later Enable
        ' calls in this routine use a factor of 8. On reaching the Select, stippling is off and
        ' the colour is white. The other arc and sector routines below open with the same
        ' sequence.
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - ArcPreview.Center
                Dim ep As Vector = x - ArcPreview.Center
                ArcPreview._Radius = sp.Lenght
                ' Both angles are measured from +X in degrees and converted to radians, and
                ' DrawArcSegments then sweeps counterclockwise, wrapping past 2*PI. With the start
                ' at 90 degrees and the cursor along +X, the end angle of 0 is raised to 2*PI and
                ' a 270-degree arc is drawn.
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                ArcPreview._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), ep.norm) * Math.PI / 180
                DrawArcSegments()

                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(ArcPreview.Center.X, ArcPreview.Center.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' The same as DrawCenterArcPreview, except that the cursor's angle is read as the arc's
    ''' included angle rather than its end direction.
    ''' </summary>
    Public Sub DrawCenterArcAngledPreview(ByVal w As Int32, ByVal x As Vector)

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - ArcPreview.Center
                Dim ep As Vector = x - ArcPreview.Center
                ArcPreview._Radius = sp.Lenght
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                ' The cursor angle is added to the start. A start at 30 degrees with the cursor at
                ' 90 degrees from +X gives an end at 120 degrees.
                ArcPreview._EndAngle = ArcPreview._StartAngle + GeometryHelpers.GetAngle(New Vector(1, 0, 0), ep.norm) * Math.PI / 180
                DrawArcSegments()
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(ArcPreview.Center.X, ArcPreview.Center.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Arc from a start, a center and a chord. The second pick is the center, the first pick fixes
    ''' the radius and start angle, and the cursor's straight-line distance from the start sets the
    ''' chord and so the sweep.
    ''' </summary>
    Public Sub DrawTangentArcPreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - ArcPreview.Center

                ArcPreview._Radius = sp.Lenght
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                ' The ratio is the chord length over the diameter, since a chord c spans 2*asin(c
                ' / 2R). With radius 10 and the cursor 10 from the start, the ratio is 0.5, asin
                ' gives PI/6, and the arc sweeps PI/3, or 60 degrees. A ratio above 1 has no arc,
                ' so only the guide is drawn.
                Dim chord_lenght As Double = (RibbonSetup.MainForm.CadPolylinePoints(1).Location - x).Lenght / (2 * ArcPreview._Radius)
                If chord_lenght <= 1 Then
                    ArcPreview._EndAngle = ArcPreview._StartAngle + Math.Asin(chord_lenght) * 2
                    ' While ctrltBasili is set, the two angles swap and the wrap in
                    ' DrawArcSegments then draws the complementary arc. An arc from 0 to 60
                    ' degrees becomes one from 60 to 360 degrees, a 300-degree arc.
                    If RibbonSetup.MainForm.ctrltBasili Then
                        Dim PK As Double = ArcPreview._EndAngle
                        ArcPreview._EndAngle = ArcPreview._StartAngle
                        ArcPreview._StartAngle = PK
                    End If
                    DrawArcSegments()
                End If

                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Arc from two end points and a start direction. The first two picks are the ends; the
    ''' cursor's direction from the first pick, taken relative to the chord, places the center on
    ''' the chord's perpendicular.
    ''' </summary>
    Public Sub DrawTangentArcEndPreview(ByVal w As Int32, ByVal x As Vector)

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

            Case 2
                Dim mid As Vector = ((RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2)
                Dim direct As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim normalx As Vector = direct.crossProduct(direct.norm, New Vector(0, 0, 1)) * -1
                Dim _angle As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), direct.norm) * Math.PI / 180
                Dim _angle2 As Double = (GeometryHelpers.GetAngle(New Vector(1, 0, 0), (x - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm) * Math.PI / 180) - _angle
                ' The center sits aa from the chord's midpoint along the normal, where aa is half
                ' the chord divided by the tangent of half the angle between the chord and the
                ' cursor direction. A chord of 10 and an angle of 90 degrees give tan(45) = 1 and
                ' aa = 5. When the cursor direction lies along the chord, the angle is 0 and aa
                ' becomes infinite.
                Dim aa As Double = direct.Lenght / 2 / Math.Tan(_angle2 / 2)
                ArcPreview.Center = mid + (normalx * aa)
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), RibbonSetup.MainForm.CadPolylinePoints(1).Location - ArcPreview.Center) * Math.PI / 180
                ArcPreview._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center) * Math.PI / 180

                ' The radius runs from the second pick to the new center, and both angles come
                ' from the end points, so DrawArcSegments sweeps counterclockwise from the first
                ' pick to the second.
                ArcPreview._Radius = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center).Lenght
                DrawArcSegments()

                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Arc through both picks, bulging to the side given by the cursor's direction from the first
    ''' pick. A point is placed off the chord's midpoint, and ArcPreview becomes the circle through
    ''' the first pick, that point and the second pick.
    ''' </summary>
    Public Sub DrawFilletArcPreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

            Case 2
                Dim direct As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim tempdirect As Vector = (x - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
                Dim _angle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), direct.norm) * Math.PI / 180
                Dim _angle2 = (GeometryHelpers.GetAngle(New Vector(1, 0, 0), tempdirect) * Math.PI / 180) - _angle
                Dim mid As Vector = ((RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2)
                ' The offset is half the chord times the tangent of half the angle between the
                ' chord and the cursor direction. A chord of 10 and an angle of 90 degrees give 5,
                ' so all three points lie on a circle of radius 5 around the chord's midpoint and
                ' a half circle is drawn.
                Dim distance As Double = ((direct.Lenght / 2) * Math.Tan(_angle2 / 2))
                Dim norm3 As New Vector(0, 0, -1)
                Dim norm1 As Vector = Nothing
                norm1 = norm1.crossProduct(direct.norm, norm3)
                Dim pForCircle As New Vector
                pForCircle.X = mid.X + (distance * norm1.X)
                pForCircle.Y = mid.Y + (distance * norm1.Y)
                ArcPreview.FindCircleFrom3p(RibbonSetup.MainForm.CadPolylinePoints(1).Location, pForCircle, RibbonSetup.MainForm.CadPolylinePoints(2).Location)
                DrawArcSegments()
                Gl.glEnable(Gl.GL_LINE_STIPPLE)

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Arc through both picks whose radius is the cursor's distance from the second pick. The
    ''' center lies on the chord's perpendicular bisector.
    ''' </summary>
    Public Sub DrawBulgeArcPreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)

        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
            Case 2
                Dim mid As Vector = ((RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2)
                Dim direct As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim dist2 As Double = (x - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght

                ' A circle through both picks needs a radius of at least half the chord, so at
                ' smaller distances only the guide is drawn. Otherwise h = sqrt(r^2 - (c/2)^2): a
                ' chord of 8 and a distance of 5 give h = 3, with the center 3 from the midpoint.
                If dist2 >= direct.Lenght / 2 Then
                    Dim normal As New Vector
                    normal = normal.crossProduct(direct.norm, New Vector(0, 0, -1))

                    Dim ra As Double = (direct.Lenght / 2)
                    Dim h As Double = Math.Sqrt((dist2 * dist2) - (ra * ra))
                    ArcPreview._Radius = dist2
                    ArcPreview.Center = mid + (normal * h)
                    ' ctrltBasili puts the center on the other side of the chord and swaps the
                    ' angles, so DrawArcSegments draws the other arc of the mirrored circle.
                    If RibbonSetup.MainForm.ctrltBasili Then
                        ArcPreview.Center = mid - (normal * h)
                    End If

                    Dim spt As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - ArcPreview.Center
                    Dim ept As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center
                    ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), spt.norm) * Math.PI / 180
                    ArcPreview._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), ept.norm) * Math.PI / 180
                    If RibbonSetup.MainForm.ctrltBasili Then
                        Dim pk As Double = ArcPreview._EndAngle
                        ArcPreview._EndAngle = ArcPreview._StartAngle
                        ArcPreview._StartAngle = pk
                    End If
                    DrawArcSegments()
                End If
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

        End Select

    End Sub

    ''' <summary>
    ''' Sector-style arc centered on the first pick. The second pick gives the radius and start
    ''' angle, and the cursor's direction from the center gives the end. Unlike
    ''' DrawCenterArcPreview, the center is picked first.
    ''' </summary>
    Public Sub DrawCenterSectorPreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center
                Dim ep As Vector = x - ArcPreview.Center
                ArcPreview._Radius = sp.Lenght
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                ArcPreview._EndAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), ep.norm) * Math.PI / 180
                DrawArcSegments()
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(ArcPreview.Center.X, ArcPreview.Center.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' The same as DrawCenterSectorPreview, except that the cursor angle is added to the start
    ''' angle and so acts as the included angle.
    ''' </summary>
    Public Sub DrawCenterSectorAnglePreview(ByVal w As Int32, ByVal x As Vector)
        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center
                Dim ep As Vector = x - ArcPreview.Center
                ArcPreview._Radius = sp.Lenght
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                ArcPreview._EndAngle = ArcPreview._StartAngle + GeometryHelpers.GetAngle(New Vector(1, 0, 0), ep.norm) * Math.PI / 180

                DrawArcSegments()

                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(ArcPreview.Center.X, ArcPreview.Center.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Arc centered on the first pick and starting at the second. Its sweep comes from the chord
    ''' between the second pick and the cursor, computed as in DrawTangentArcPreview, and
    ''' ctrltBasili again switches to the complementary arc.
    ''' </summary>
    Public Sub DrawTwoPointArcPreview(ByVal w As Int32, ByVal x As Vector)

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        Gl.glLineStipple(8, &HAAAA)
        Gl.glColor3f(1, 1, 1)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Select Case w
            Case 1
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub

            Case 2
                ArcPreview.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                Dim sp As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - ArcPreview.Center

                ArcPreview._Radius = sp.Lenght
                ArcPreview._StartAngle = GeometryHelpers.GetAngle(New Vector(1, 0, 0), sp.norm) * Math.PI / 180
                Dim chord_lenght As Double = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - x).Lenght / (2 * ArcPreview._Radius)
                If chord_lenght <= 1 Then
                    ArcPreview._EndAngle = ArcPreview._StartAngle + Math.Asin(chord_lenght) * 2
                    If RibbonSetup.MainForm.ctrltBasili Then
                        Dim PK As Double = ArcPreview._EndAngle
                        ArcPreview._EndAngle = ArcPreview._StartAngle
                        ArcPreview._StartAngle = PK
                    End If
                    DrawArcSegments()
                End If
                Gl.glEnable(Gl.GL_LINE_STIPPLE)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)
                Gl.glVertex3d(x.X, x.Y, 0)
                Gl.glEnd()
                Gl.glDisable(Gl.GL_LINE_STIPPLE)
                Gl.glColor3f(1.0, 1.0, 1.0)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Draws ArcPreview as a line strip counterclockwise from _StartAngle to _EndAngle, split into
    ''' segmentsayisi steps. When it wraps, it writes the raised end angle back into _EndAngle, so
    ''' ArcPreview keeps that value afterwards.
    ''' </summary>
    Public Sub DrawArcSegments()

        ' An end angle below the start is raised by 2*PI so the sweep always runs
        ' counterclockwise. A start of 350 degrees and an end of 10 degrees become 6.109 and 6.458
        ' radians, a 20-degree arc.
        If ArcPreview._StartAngle > ArcPreview._EndAngle Then
            ArcPreview._EndAngle += 2 * Math.PI
        End If

        ' Each step is the sweep divided by segmentsayisi; split into 20, that 20-degree arc gives
        ' about 0.0175 radians per step. A sweep whose step is 0.00001 or less, including a zero
        ' sweep, draws nothing, which also keeps the For loop from stepping by zero.
        Dim dlta_angle As Double = Math.Abs(ArcPreview._StartAngle - ArcPreview._EndAngle) / GeometryHelpers.segmentsayisi
        If dlta_angle > 0.00001 Then
            Dim xx0 As Vector

            Gl.glBegin(Gl.GL_LINE_STRIP)
            For i As Double = ArcPreview._StartAngle To ArcPreview._EndAngle Step dlta_angle
                xx0.X = ArcPreview.Center.X + (ArcPreview._Radius * Math.Cos(i))
                xx0.Y = ArcPreview.Center.Y + (ArcPreview._Radius * Math.Sin(i))
                Gl.glVertex3f(xx0.X, xx0.Y, xx0.Z)
            Next
            ' The end point is added explicitly because the stepped loop usually stops a fraction
            ' of a step short of _EndAngle.
            xx0.X = ArcPreview.Center.X + ArcPreview._Radius * Math.Cos(ArcPreview._EndAngle)
            xx0.Y = ArcPreview.Center.Y + ArcPreview._Radius * Math.Sin(ArcPreview._EndAngle)

            Gl.glVertex3f(xx0.X, xx0.Y, xx0.Z)
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Box preview in two stages. When w is 1 it draws an outline from the first pick toward the
    ''' cursor. When w is 2 it draws a full wireframe box between the first two picks, with its top
    ''' following the mouse's Z.
    ''' </summary>
    Public Sub DrawBoxFacePreview(ByVal w As Int32, ByVal x As Vector)
        If w = 1 Then
            Dim ppxx As Vector = x
            ' Under the GetString977 setting, the X extent is fixed at the first pick's X plus
            ' OffsetZ instead of following the cursor.
            If RibbonSetup.EmptySetting = StringTable.GetString977() Then
                ppxx.X = RibbonSetup.MainForm.CadPolylinePoints(1).Location.X + CadCommandHelper.OffsetZ
            End If

            Gl.glBegin(Gl.GL_LINE_STRIP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(ppxx.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(ppxx.X, ppxx.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, ppxx.Y, ppxx.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, ppxx.Z)
            Gl.glEnd()
        End If

        ' The base loop lies at the first pick's Z and the top loop at newMousePt.Z, and four
        ' vertical edges join them. Picks at (0, 0, 0) and (4, 3, 0) with the mouse at Z 5 give a
        ' 4 by 3 by 5 box.
        If w = 2 Then
            Gl.glBegin(Gl.GL_LINE_LOOP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glEnd()

            Dim newzc As Double = RibbonSetup.MainForm.newMousePt.Z
            Gl.glBegin(Gl.GL_LINE_LOOP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, newzc)
            Gl.glEnd()

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, newzc)

            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, newzc)

            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, newzc)

            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, newzc)
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Wedge preview. When w is 1 it draws the same outline as DrawBoxEdgesPreview. When w is 2 it
    ''' draws a base rectangle, a ridge at newMousePt.Z above the base's p0-p3 edge, and edges from
    ''' all four base corners up to that ridge.
    ''' </summary>
    Public Sub DrawPrismPreview(ByVal w As Int32, ByVal x As Vector)
        If w = 1 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(x.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(x.X, x.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, x.Y, x.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, x.Z)
            Gl.glEnd()
        End If

        If w = 2 Then
            Dim newzc As Double = RibbonSetup.MainForm.newMousePt.Z
            Dim mid As Vector = ((RibbonSetup.MainForm.CadPolylinePoints(1).Location + RibbonSetup.MainForm.CadPolylinePoints(2).Location) / 2)

            ' Taking absolute extents around the midpoint makes p0 the minimum corner and p2 the
            ' maximum, whatever order the picks were made in. Picks (4, 3) and (0, 0) still give
            ' p0 = (0, 0) and p2 = (4, 3).
            Dim newDzt_x As Double = Math.Abs(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - RibbonSetup.MainForm.CadPolylinePoints(2).Location.X)
            Dim newDzt_y As Double = Math.Abs(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y)

            Dim p0 As Vector = mid + New Vector(-newDzt_x / 2, -newDzt_y / 2, 0)
            Dim p1 As Vector = mid + New Vector(newDzt_x / 2, -newDzt_y / 2, 0)
            Dim p2 As Vector = mid + New Vector(newDzt_x / 2, newDzt_y / 2, 0)
            Dim p3 As Vector = mid + New Vector(-newDzt_x / 2, newDzt_y / 2, 0)
            ' The ridge adds newMousePt.Z to the Z of the base corners, which comes from the
            ' midpoint of the picks.
            Dim pp0 As Vector = p0 + New Vector(0, 0, newzc)
            Dim pp3 As Vector = p3 + New Vector(0, 0, newzc)

            Gl.glBegin(Gl.GL_LINE_LOOP)

            Gl.glVertex3d(p0.X, p0.Y, p0.Z)
            Gl.glVertex3d(p1.X, p1.Y, p1.Z)
            Gl.glVertex3d(p2.X, p2.Y, p2.Z)
            Gl.glVertex3d(p3.X, p3.Y, p3.Z)
            Gl.glEnd()

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(pp3.X, pp3.Y, pp3.Z)
            Gl.glVertex3d(pp0.X, pp0.Y, pp0.Z)

            Gl.glVertex3d(p0.X, p0.Y, p0.Z)
            Gl.glVertex3d(pp0.X, pp0.Y, pp0.Z)

            Gl.glVertex3d(p3.X, p3.Y, p3.Z)
            Gl.glVertex3d(pp3.X, pp3.Y, pp3.Z)

            Gl.glVertex3d(p1.X, p1.Y, p1.Z)
            Gl.glVertex3d(pp0.X, pp0.Y, pp0.Z)

            Gl.glVertex3d(p2.X, p2.Y, p2.Z)
            Gl.glVertex3d(pp3.X, pp3.Y, pp3.Z)
            Gl.glEnd()

        End If
    End Sub

    ''' <summary>
    ''' Pyramid preview. When w is 1 it draws an outline toward the cursor. When w is 2 it draws the
    ''' base rectangle at the first pick's Z, plus four edges from its corners to an apex at
    ''' newMousePt.Z above the base's midpoint.
    ''' </summary>
    Public Sub DrawBoxEdgesPreview(ByVal w As Int32, ByVal x As Vector)
        If w = 1 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(x.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(x.X, x.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, x.Y, x.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, x.Z)
            Gl.glEnd()
        End If

        If w = 2 Then
            Dim newzc As Double = RibbonSetup.MainForm.newMousePt.Z
            Dim mid As Vector = ((RibbonSetup.MainForm.CadPolylinePoints(1).Location + RibbonSetup.MainForm.CadPolylinePoints(2).Location) / 2)

            Gl.glBegin(Gl.GL_LINE_LOOP)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glEnd()

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(mid.X, mid.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)

            Gl.glVertex3d(mid.X, mid.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)

            Gl.glVertex3d(mid.X, mid.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)

            Gl.glVertex3d(mid.X, mid.Y, newzc)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Prism or tube preview around the first pick. The base ring has PickAperture steps, and its
    ''' radius reaches the cursor when w is 1 and the second pick after that. Under GetString978 a
    ''' second ring follows the cursor. Otherwise, after the first stage, a top ring at the mouse's
    ''' Z with vertical edges is added, and a positive PrintActions adds an inner ring pair of that
    ''' radius.
    ''' </summary>
    Public Sub DrawRoundPolygonPreview(ByVal w As Int32, ByVal x As Vector)
        Dim center As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim pnt As Vector
        If w = 1 Then
            pnt = x
        Else
            pnt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        End If

        Dim num_th As Integer = CadCommandHelper.PickAperture
        Dim center2 As Vector = center
        Dim radius As Single
        Dim direct As Vector = (center - pnt)
        radius = direct.Lenght
        ' 6.28, just under 2*PI, is split into PickAperture steps: a value of 6 gives about 1.047
        ' radians and six vertices, plus a seventh near the first if rounding lets it in. A
        ' PickAperture of 0 makes the Double division infinite, so only the vertex at angle 0 is
        ' drawn.
        Dim delta_angle As Double = 6.28 / num_th
        Gl.glBegin(Gl.GL_LINE_LOOP)
        For i As Double = 0 To 6.28 Step delta_angle
            Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
            Dim yy As Double = center2.Y + (radius * Math.Sin(i))
            Gl.glVertex3f(xx_, yy, 0)
        Next
        Gl.glEnd()

        ' Under the GetString978 setting, a second ring in the base plane follows the cursor's
        ' distance from the first pick, whatever w is.
        If RibbonSetup.EmptySetting = StringTable.GetString978() Then

            direct = (x - RibbonSetup.MainForm.CadPolylinePoints(1).Location)
            Dim radius2 As Double = direct.Lenght
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For i As Double = 0 To 6.28 Step delta_angle
                Dim xx_ As Double = center2.X + (radius2 * Math.Cos(i))
                Dim yy As Double = center2.Y + (radius2 * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
            Next
            Gl.glEnd()
        Else
            ' After the first stage, the base ring is repeated at newMousePt.Z and each base
            ' vertex is joined to the one above it. The base stays at Z 0, not at the pick's Z.
            If w <> 1 Then
                Dim newzc As Double = RibbonSetup.MainForm.newMousePt.Z
                Gl.glBegin(Gl.GL_LINE_LOOP)
                For i As Double = 0 To 6.28 Step delta_angle
                    Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
                    Dim yy As Double = center2.Y + (radius * Math.Sin(i))
                    Gl.glVertex3f(xx_, yy, newzc)
                Next
                Gl.glEnd()

                Gl.glBegin(Gl.GL_LINES)
                For j As Double = 0 To 6.28 Step delta_angle
                    Dim xx_ As Double = center2.X + (radius * Math.Cos(j))
                    Dim yy As Double = center2.Y + (radius * Math.Sin(j))
                    Gl.glVertex3f(xx_, yy, newzc)
                    Gl.glVertex3f(xx_, yy, 0)
                Next
                Gl.glEnd()

                ' A positive PrintActions is used as a second radius and adds inner bottom and top
                ' rings with their vertical edges, using the same angular step.
                If CadCommandHelper.PrintActions > 0 Then
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    For i As Double = 0 To 6.28 Step delta_angle
                        Dim xx_ As Double = center2.X + (CadCommandHelper.PrintActions * Math.Cos(i))
                        Dim yy As Double = center2.Y + (CadCommandHelper.PrintActions * Math.Sin(i))
                        Gl.glVertex3f(xx_, yy, 0)
                    Next
                    Gl.glEnd()

                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    For j As Double = 0 To 6.28 Step delta_angle
                        Dim xx_ As Double = center2.X + (CadCommandHelper.PrintActions * Math.Cos(j))
                        Dim yy As Double = center2.Y + (CadCommandHelper.PrintActions * Math.Sin(j))
                        Gl.glVertex3f(xx_, yy, newzc)
                    Next
                    Gl.glEnd()

                    Gl.glBegin(Gl.GL_LINES)
                    For k As Double = 0 To 6.28 Step delta_angle
                        Dim xx_ As Double = center2.X + (CadCommandHelper.PrintActions * Math.Cos(k))
                        Dim yy As Double = center2.Y + (CadCommandHelper.PrintActions * Math.Sin(k))
                        Gl.glVertex3f(xx_, yy, newzc)
                        Gl.glVertex3f(xx_, yy, 0)
                    Next
                    Gl.glEnd()

                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws only the base ring of DrawRoundPolygonPreview: PickAperture steps around the first
    ''' pick, with the radius reaching the cursor when w is 1 and the second pick after that.
    ''' </summary>
    Public Sub DrawPolygonSidesPreview(ByVal w As Int32, ByVal x As Vector)
        Dim center As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim pnt As Vector
        If w = 1 Then
            pnt = x
        Else
            pnt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        End If

        Dim num_th As Integer = CadCommandHelper.PickAperture
        Dim center2 As Vector = center
        Dim radius As Single
        Dim direct As Vector = (center - pnt)
        radius = direct.Lenght
        Dim delta_angle As Double = 6.28 / num_th
        Gl.glBegin(Gl.GL_LINE_LOOP)
        For i As Double = 0 To 6.28 Step delta_angle
            Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
            Dim yy As Double = center2.Y + (radius * Math.Sin(i))
            Gl.glVertex3f(xx_, yy, 0)
        Next
        Gl.glEnd()

    End Sub

    ''' <summary>
    ''' Like DrawPolygonSidesPreview, with a second concentric ring that follows the cursor once w
    ''' is past 1.
    ''' </summary>
    Public Sub DrawNgonPreview(ByVal w As Int32, ByVal x As Vector)
        Dim center As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim pnt As Vector
        If w = 1 Then
            pnt = x
        Else
            pnt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        End If

        Dim num_th As Integer = CadCommandHelper.PickAperture
        Dim center2 As Vector = center
        Dim radius As Single
        Dim direct As Vector = (center - pnt)
        radius = direct.Lenght
        Dim delta_angle As Double = 6.28 / num_th
        Gl.glBegin(Gl.GL_LINE_LOOP)
        For i As Double = 0 To 6.28 Step delta_angle
            Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
            Dim yy As Double = center2.Y + (radius * Math.Sin(i))
            Gl.glVertex3f(xx_, yy, 0)
        Next
        Gl.glEnd()

        If w <> 1 Then
            direct = (x - center)
            Dim radius2 As Double = direct.Lenght
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For i As Double = 0 To 6.28 Step delta_angle
                Dim xx_ As Double = center2.X + (radius2 * Math.Cos(i))
                Dim yy As Double = center2.Y + (radius2 * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
            Next
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' The same as DrawNgonPreview with the side count fixed at 12. The steps are about 0.523
    ''' radians, giving twelve vertices and possibly a thirteenth at 6.28 that nearly meets the
    ''' first.
    ''' </summary>
    Public Sub DrawDodecagonPreview(ByVal w As Int32, ByVal x As Vector)
        Dim center As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim pnt As Vector
        If w = 1 Then
            pnt = x
        Else
            pnt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        End If

        Dim num_th As Integer = 12
        Dim center2 As Vector = center
        Dim radius As Single
        Dim direct As Vector = (center - pnt)
        radius = direct.Lenght
        Dim delta_angle As Double = 6.28 / num_th
        Gl.glBegin(Gl.GL_LINE_LOOP)
        For i As Double = 0 To 6.28 Step delta_angle
            Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
            Dim yy As Double = center2.Y + (radius * Math.Sin(i))
            Gl.glVertex3f(xx_, yy, 0)
        Next
        Gl.glEnd()

        If w <> 1 Then
            direct = (x - center)
            Dim radius2 As Double = direct.Lenght
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For i As Double = 0 To 6.28 Step delta_angle
                Dim xx_ As Double = center2.X + (radius2 * Math.Cos(i))
                Dim yy As Double = center2.Y + (radius2 * Math.Sin(i))
                Gl.glVertex3f(xx_, yy, 0)
            Next
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Cone-style outline. It draws a base ring of PickAperture steps around the first pick and,
    ''' once w is past 1, a line from each ring vertex to the point above the center at
    ''' newMousePt.Z.
    ''' </summary>
    Public Sub DrawSpherePreview(ByVal w As Int32, ByVal x As Vector)
        Dim center As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim pnt As Vector
        If w = 1 Then
            pnt = x
        Else
            pnt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        End If

        Dim num_th As Integer = CadCommandHelper.PickAperture
        Dim center2 As Vector = center
        Dim radius As Single
        Dim direct As Vector = (center - pnt)
        radius = direct.Lenght
        Dim delta_angle As Double = 6.28 / num_th
        Gl.glBegin(Gl.GL_LINE_LOOP)
        For i As Double = 0 To 6.28 Step delta_angle
            Dim xx_ As Double = center2.X + (radius * Math.Cos(i))
            Dim yy As Double = center2.Y + (radius * Math.Sin(i))
            Gl.glVertex3f(xx_, yy, 0)
        Next
        Gl.glEnd()

        If w <> 1 Then
            Dim newzc As Double = RibbonSetup.MainForm.newMousePt.Z
            Gl.glBegin(Gl.GL_LINES)
            For j As Double = 0 To 6.28 Step delta_angle
                Dim xx_ As Double = center2.X + (radius * Math.Cos(j))
                Dim yy As Double = center2.Y + (radius * Math.Sin(j))
                Gl.glVertex3f(xx_, yy, 0)

                Gl.glVertex3f(center2.X, center2.Y, newzc)
            Next
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Draws nothing; both arguments are ignored.
    ''' </summary>
    Public Sub NoOpPreviewA(ByVal w As Int32, ByVal x As Vector)

    End Sub

    ''' <summary>
    ''' Tube preview along the picks and the cursor. At each vertex a ring of 12 points of radius
    ''' udsy = 1 is made by rotating a sideways offset about the segment direction. Interior rings
    ''' are mitred by intersecting the generator lines of the neighbouring segments, and consecutive
    ''' rings are joined by quads drawn as line loops.
    ''' </summary>
    Public Sub DrawSurfacePreview(ByVal w As Int32, ByVal x As Vector)
        Dim axp As New PolyLineObj
        If w > 0 Then
            Dim udsy As Double = 1
            Dim segmentsayisi As Integer = 12
            ' RibbonSetup.Vertices is shared state, rebuilt here on every frame. Slot 0 is left at
            ' its default, the picks fill slots 1 onward, and the cursor goes last, so Vertices
            ' holds this preview path after the call. The indexing below reads slots 1 and 2.
            ReDim RibbonSetup.Vertices(0)
            For i = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                Dim ii As Integer = RibbonSetup.Vertices.Count
                ReDim Preserve RibbonSetup.Vertices(ii)
                RibbonSetup.Vertices(ii) = RibbonSetup.MainForm.CadPolylinePoints(i).Location
            Next
            Dim ii_ As Integer = RibbonSetup.Vertices.Count
            ReDim Preserve RibbonSetup.Vertices(ii_)
            RibbonSetup.Vertices(ii_) = x

            ' There is one SurfaceRailPair per vertex, each with slots 0 to 13; ring points are
            ' stored from slot 1 on.
            Dim ar_f(RibbonSetup.Vertices.Count - 1) As SurfaceRailPair
            For vx = 0 To RibbonSetup.Vertices.Count - 1
                ReDim ar_f(vx).OuterPoints(segmentsayisi + 1)
                ReDim ar_f(vx).InnerPoints(segmentsayisi + 1)
            Next
            Dim mnb As Integer = 0
            ' The angle runs from 0 in steps of PI/6, and mnb counts the steps from 1. The twelve
            ' ring positions land in slots 1 to 12, plus a thirteenth if rounding lets the loop
            ' reach 2*PI.
            For i As Double = 0 To 2 * Math.PI Step 2 * Math.PI / segmentsayisi
                mnb += 1

                Dim uz As New Vector(0, 0, 1)
                Dim p1 As Vector
                Dim p2 As Vector

                p1 = RibbonSetup.Vertices(1)
                p2 = RibbonSetup.Vertices(2)

                ' For the first segment, the offset is sideways in the XY plane: side is the cross
                ' of the segment direction with +Z, scaled by udsy, and it is then rotated by
                ' angle i about the segment direction. Outer holds the ring around the first
                ' vertex and Inner the matching ring around the second.
                Dim p1xp As Vector = (p2 - p1).norm
                Dim side As Vector = p2.crossProduct(p1xp, uz)
                Dim point0 = p1 + (side * udsy)
                Dim point2 = p2 + (side * udsy)
                Dim dir As New Vector
                dir = PolylineJoiner.RotateVectorAroundAxis(point0 - p1, (p2 - p1).norm, i)
                ar_f(1).OuterPoints(mnb) = dir + p1
                dir = PolylineJoiner.RotateVectorAroundAxis(point2 - p2, (p2 - p1).norm, i)
                ar_f(1).InnerPoints(mnb) = dir + p2

                Dim p0t As New Vector(0, 0, 0)
                ' Each interior vertex k gets the ring of the segment that leaves it: around pX in
                ' Outer and around the next vertex in Inner. Every segment therefore has two
                ' matching rings to intersect later.
                For k = 2 To RibbonSetup.Vertices.Count - 2
                    Dim p0 As Vector
                    Dim pX As Vector
                    Dim pk As Vector

                    p0 = RibbonSetup.Vertices(k - 1)
                    pX = RibbonSetup.Vertices(k)
                    pk = RibbonSetup.Vertices(k + 1)

                    Dim p0xp As Vector = (pX - p0).norm
                    side = pX.crossProduct(p0xp, uz)
                    Dim p0020 = p0 + (side * udsy)
                    Dim pkkk0 = pX + (side * udsy)
                    Dim p0XP2 As Vector = (pk - pX).norm
                    side = pX.crossProduct(p0XP2, uz)
                    Dim pisdps1 = pX + (side * udsy)
                    Dim pskosp = pk + (side * udsy)

                    dir = PolylineJoiner.RotateVectorAroundAxis(pisdps1 - pX, (pk - pX).norm, i)
                    ar_f(k).OuterPoints(mnb) = dir + pX
                    dir = PolylineJoiner.RotateVectorAroundAxis(pskosp - pk, (pk - pX).norm, i)
                    ar_f(k).InnerPoints(mnb) = dir + pk
                Next
                ' The last vertex gets only an Outer ring, built from the final segment's
                ' direction.
                p1 = RibbonSetup.Vertices(RibbonSetup.Vertices.Count - 2)
                p2 = RibbonSetup.Vertices(RibbonSetup.Vertices.Count - 1)

                Dim p1kCe As Vector = (p2 - p1).norm
                side = p2.crossProduct(p1kCe, uz)
                Dim p1_0 = p1 + (side * udsy)
                dir = PolylineJoiner.RotateVectorAroundAxis(p2 + (side * udsy) - p2, (p2 - p1).norm, i)
                ar_f(RibbonSetup.Vertices.Count - 1).OuterPoints(mnb) = dir + p2
            Next

            'Second Loop
            Dim ar_rad(RibbonSetup.Vertices.Count - 1) As SurfaceRailPair
            For vx = 0 To RibbonSetup.Vertices.Count - 1
                ReDim ar_rad(vx).OuterPoints(segmentsayisi + 1)
                ReDim ar_rad(vx).InnerPoints(segmentsayisi + 1)
            Next
            ' SurfaceRailPair is a Structure, so this assignment copies its two array references,
            ' and ar_rad(1) and ar_f(1) then share the same point arrays.
            ar_rad(1) = ar_f(1)

            ' At each later vertex, the mitred ring point is where the line through the previous
            ' segment's Outer and Inner points meets the line through this vertex's Outer and
            ' Inner points. When the lines do not intersect, that slot is left unchanged.
            For pu = 2 To RibbonSetup.Vertices.Count - 1
                For i = 1 To segmentsayisi
                    Dim p0 As Vector = ar_f(pu - 1).OuterPoints(i)
                    Dim p1 As Vector = ar_f(pu - 1).InnerPoints(i)
                    Dim p2 As Vector = ar_f(pu).OuterPoints(i)
                    Dim p3 As Vector = ar_f(pu).InnerPoints(i)
                    Dim p4 As New Vector(0, 0, 0)
                    Dim C_under_false As Boolean

                    If GeometryHelpers.intersection_line_line_no_bbox(p0, p1, p2, p3, p4, C_under_false) = True Then
                        ar_rad(pu).OuterPoints(i) = p4
                    End If
                Next
            Next
            ' Each pair of consecutive rings is joined by 12 four-sided loops. The colour is set
            ' inside the Begin/End pair, which GL allows for glColor.
            For i = 1 To RibbonSetup.Vertices.Count - 2
                Dim s0, s1 As Vector
                s0 = RibbonSetup.Vertices(i)
                s1 = RibbonSetup.Vertices(i + 1)

                ' The last quad wraps from slot segmentsayisi back to slot 1, closing the tube.
                For k = 1 To segmentsayisi
                    Dim p0 As Vector = ar_rad(i).OuterPoints(k)
                    Dim p1 As Vector = ar_rad(i + 1).OuterPoints(k)
                    Dim p2 As Vector = ar_rad(i + 1).OuterPoints((k Mod segmentsayisi) + 1)
                    Dim p3 As Vector = ar_rad(i).OuterPoints((k Mod segmentsayisi) + 1)

                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glColor3f(1, 1, 1)
                    Gl.glVertex3d(p0.X, p0.Y, p0.Z)
                    Gl.glVertex3d(p1.X, p1.Y, p1.Z)
                    Gl.glVertex3d(p2.X, p2.Y, p2.Z)
                    Gl.glVertex3d(p3.X, p3.Y, p3.Z)
                    Gl.glEnd()

                Next k
                Gl.glColor3f(1, 1, 1)
            Next i

        End If
    End Sub

    ''' <summary>
    ''' Open strip through the picks from index 1 and then the cursor. As a side effect,
    ''' RibbonSetup.Vertices is rebuilt from the picks on every call, without the cursor.
    ''' </summary>
    Public Sub DrawPolylineStrip(ByVal w As Int32, ByVal x As Vector)
        Dim axp As New PolyLineObj
        If w > 0 Then
            ReDim RibbonSetup.Vertices(0)
            For i = 1 To RibbonSetup.MainForm.CadPolylinePoints.Count - 1
                Dim ii As Integer = RibbonSetup.Vertices.Count
                ReDim Preserve RibbonSetup.Vertices(ii)
                RibbonSetup.Vertices(ii) = RibbonSetup.MainForm.CadPolylinePoints(i).Location
            Next
            Gl.glBegin(Gl.GL_LINE_STRIP)
            For i = 1 To RibbonSetup.Vertices.Count - 1
                Gl.glVertex3d(RibbonSetup.Vertices(i).X, RibbonSetup.Vertices(i).Y, RibbonSetup.Vertices(i).Z)
            Next
            Gl.glVertex3f(x.X, x.Y, x.Z)
            Gl.glEnd()

        End If

    End Sub

    ''' <summary>
    ''' Draws nothing; both arguments are ignored.
    ''' </summary>
    Public Sub NoOpPreviewB(ByVal w As Int32, ByVal x As Vector)

    End Sub

    ''' <summary>
    ''' Dimension previews. When w is 1, a guide runs from the marked first pick to the cursor. When
    ''' w is 2, DrawingMode_alt selects a diameter (4), radius (3), linear (1) or aligned (2)
    ''' dimension; when w is 4 and alt is 5, an angular one. Each case gives its shared preview
    ''' object the dimension layer if it has none, sets its reference and text points, and calls
    ''' DimDataUpdate and drawalt.
    ''' </summary>
    Public Sub DrawDimensionPreview(ByVal w As Int32, ByVal x As Vector)
        If w > 0 Then

            If w = 1 Then
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                Gl.glVertex3f(x.X, x.Y, x.Z)
                Gl.glEnd()

                Gl.glPointSize(4)
                Gl.glBegin(Gl.GL_POINTS)
                Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                Gl.glEnd()
                Gl.glColor3f(1, 1, 1)
            End If

            If w = 2 Then

                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 4
                        If DiameterDimPreview._Layer Is Nothing Then DiameterDimPreview._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.DimensionLayerName())
                        DiameterDimPreview.firstreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        DiameterDimPreview.secondreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(2).Location

                        Dim direct2 As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        direct2.norm2()
                        Dim direct_ As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim direct_norm As Vector = direct_.norm

                        ' The definition point is the second pick mirrored through the first: a
                        ' first pick at (0, 0) and a second at (5, 0) give (-5, 0). The first pick
                        ' therefore acts as the center, and the dimension spans both sides of it.
                        DiameterDimPreview.definitionPoint = DiameterDimPreview.firstreferencepoint - (direct_norm * (DiameterDimPreview.firstreferencepoint - DiameterDimPreview.secondreferencepoint).norm2)

                        Dim p3 As Vector = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim pa As Double = p3.norm2
                        ' The text point stays on the line of the two picks, at the cursor's
                        ' distance from the first pick. A cursor at (0, 3) puts it at (3, 0).
                        DiameterDimPreview.midTextPoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location + pa * direct_norm

                        DiameterDimPreview.DimDataUpdate()
                        DiameterDimPreview.drawalt()
                        Gl.glPointSize(4)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(DiameterDimPreview.secondreferencepoint.X, DiameterDimPreview.secondreferencepoint.Y, DiameterDimPreview.secondreferencepoint.Z)
                        Gl.glVertex3f(DiameterDimPreview.midTextPoint.X, DiameterDimPreview.midTextPoint.Y, DiameterDimPreview.midTextPoint.Z)
                        Gl.glEnd()
                        Gl.glColor3f(1, 1, 1)
                        ' The arrow display list is drawn at the second pick, rotated to point
                        ' back along the pick direction by adding 180 degrees (glRotatef takes
                        ' degrees) and scaled by ArrowSize times DimScaleOverall. PushMatrix and
                        ' PopMatrix keep the transform out of later drawing.
                        Dim _angle As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), direct_norm) + 180
                        Dim _s As Double = DiameterDimPreview.MyDimStyle.ArrowSize * DiameterDimPreview.MyDimStyle.DimScaleOverall
                        Gl.glPushMatrix()
                        Gl.glTranslatef(DiameterDimPreview.secondreferencepoint.X, DiameterDimPreview.secondreferencepoint.Y, DiameterDimPreview.secondreferencepoint.Z)
                        Gl.glRotatef(_angle, 0, 0, 1)
                        Gl.glScalef(_s, _s, _s)
                        Gl.glCallList(DiameterDimPreview.MyDimStyle.DimArrow2.ID)
                        Gl.glPopMatrix()

                    Case 3
                        ' The radius case handles the reference and text points as the diameter
                        ' case does, but sets no mirrored definition point.
                        If RadiusDimPreview._Layer Is Nothing Then RadiusDimPreview._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.DimensionLayerName())
                        RadiusDimPreview.firstreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        RadiusDimPreview.secondreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(2).Location

                        Dim direct2 As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        direct2.norm2()
                        Dim direct_ As Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim direct_norm As Vector = direct_.norm

                        Dim p3 As Vector = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        Dim pa As Double = p3.norm2
                        RadiusDimPreview.midTextPoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location + pa * direct_norm

                        RadiusDimPreview.DimDataUpdate()

                        GeometryHelpers.TextObj.Selected = True
                        RadiusDimPreview.drawalt()
                        Gl.glPointSize(4)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(RadiusDimPreview.secondreferencepoint.X, RadiusDimPreview.secondreferencepoint.Y, RadiusDimPreview.secondreferencepoint.Z)
                        Gl.glVertex3f(RadiusDimPreview.midTextPoint.X, RadiusDimPreview.midTextPoint.Y, RadiusDimPreview.midTextPoint.Z)
                        Gl.glEnd()
                        Gl.glColor3f(1, 1, 1)
                        Dim _angle As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), direct_norm) + 180
                        Dim _s As Double = RadiusDimPreview.MyDimStyle.ArrowSize * RadiusDimPreview.MyDimStyle.DimScaleOverall
                        Gl.glPushMatrix()
                        Gl.glTranslatef(RadiusDimPreview.secondreferencepoint.X, RadiusDimPreview.secondreferencepoint.Y, RadiusDimPreview.secondreferencepoint.Z)
                        Gl.glRotatef(_angle, 0, 0, 1)
                        Gl.glScalef(_s, _s, _s)
                        Gl.glCallList(RadiusDimPreview.MyDimStyle.DimArrow2.ID)
                        Gl.glPopMatrix()

                    Case 1
                        If LinearDimPreview._Layer Is Nothing Then LinearDimPreview._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.DimensionLayerName())
                        Gl.glPointSize(4)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z)
                        Gl.glEnd()
                        Gl.glColor3f(1, 1, 1)

                        LinearDimPreview.firstreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        LinearDimPreview.secondreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                        ' The cursor chooses the orientation. Outside both picks in X gives
                        ' Rotation 90, and outside both in Y gives 0. The Y tests run last, so a
                        ' cursor outside in both directions gets 0. Inside both ranges, the
                        ' previous Rotation is kept.
                        If x.X < LinearDimPreview.firstreferencepoint.X And x.X < LinearDimPreview.secondreferencepoint.X Then LinearDimPreview.Rotation = 90
                        If x.X > LinearDimPreview.firstreferencepoint.X And x.X > LinearDimPreview.secondreferencepoint.X Then LinearDimPreview.Rotation = 90

                        If x.Y < LinearDimPreview.firstreferencepoint.Y And x.Y < LinearDimPreview.secondreferencepoint.Y Then LinearDimPreview.Rotation = 0
                        If x.Y > LinearDimPreview.firstreferencepoint.Y And x.Y > LinearDimPreview.secondreferencepoint.Y Then LinearDimPreview.Rotation = 0

                        ' The picks are ordered by increasing Y for Rotation 90, or by increasing
                        ' X for 0, by swapping them inside CadPolylinePoints itself, so the shared
                        ' pick list stays reordered after the preview.
                        If LinearDimPreview.Rotation = 90 Then
                            If RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y > RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y Then
                                Dim pp0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = pp0
                            End If

                        Else
                            If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X > RibbonSetup.MainForm.CadPolylinePoints(2).Location.X Then
                                Dim pp0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                                RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                                RibbonSetup.MainForm.CadPolylinePoints(2).Location = pp0
                            End If

                        End If

                        LinearDimPreview.firstreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        LinearDimPreview.secondreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(2).Location

                        ' For Rotation 0, the text sits at the middle X and the cursor's height,
                        ' and offset is the cursor's Y minus the second pick's Y. Picks (0, 0) and
                        ' (10, 2) with the cursor at (5, 6) give text at (5, 6) and an offset of
                        ' 4.
                        If LinearDimPreview.Rotation = 0 Then
                            LinearDimPreview.midTextPoint = New Vector((LinearDimPreview.firstreferencepoint.X + LinearDimPreview.secondreferencepoint.X) / 2, x.Y, x.Z)
                            LinearDimPreview.offset = x.Y - LinearDimPreview.secondreferencepoint.Y
                        Else
                            LinearDimPreview.midTextPoint = New Vector(x.X, (LinearDimPreview.firstreferencepoint.Y + LinearDimPreview.secondreferencepoint.Y) / 2, x.Z)
                            LinearDimPreview.offset = x.X - LinearDimPreview.secondreferencepoint.X
                        End If

                        LinearDimPreview.DimDataUpdate()
                        GeometryHelpers.TextObj.Selected = True
                        LinearDimPreview.drawalt()
                    Case 2
                        If AlignedDimPreview._Layer Is Nothing Then AlignedDimPreview._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.DimensionLayerName())

                        Gl.glPointSize(4)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Z)
                        Gl.glEnd()
                        Gl.glColor3f(1, 1, 1)

                        ' The picks are swapped inside CadPolylinePoints so that the first has the
                        ' smaller X, which fixes the dimension's direction whatever order they
                        ' were picked in.
                        If RibbonSetup.MainForm.CadPolylinePoints(1).Location.X > RibbonSetup.MainForm.CadPolylinePoints(2).Location.X Then
                            Dim pp0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                            RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            RibbonSetup.MainForm.CadPolylinePoints(2).Location = pp0
                        End If

                        Dim normalx As Vector
                        Dim Dzt As Boolean

                        AlignedDimPreview.firstreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        AlignedDimPreview.secondreferencepoint = RibbonSetup.MainForm.CadPolylinePoints(2).Location

                        'normal 
                        Dim direct As Vector = AlignedDimPreview.secondreferencepoint - AlignedDimPreview.firstreferencepoint
                        Dim direct_norm As Vector = direct.norm

                        normalx = normalx.crossProduct(direct_norm, New Vector(0, 0, 1))
                        direct_norm = normalx.norm

                        Dim new_point As New Vector

                        ' A 200-unit line through the cursor along the normal is intersected with
                        ' the line of the picks to find the cursor's foot point. offset is the
                        ' distance to that foot, and the text point is the picks' midpoint moved
                        ' by the same perpendicular. Picks (0, 0) and (10, 0) with the cursor at
                        ' (3, 4) give a foot of (3, 0), offset 4 and text at (5, 4).
                        GeometryHelpers.intersection_line_line_no_bbox(AlignedDimPreview.firstreferencepoint, AlignedDimPreview.secondreferencepoint, x + direct_norm * 100, x - direct_norm * 100, new_point, Dzt)

                        AlignedDimPreview.offset = (x - new_point).norm2
                        direct = (x - new_point)
                        direct_norm = direct.norm
                        AlignedDimPreview.midTextPoint = ((AlignedDimPreview.secondreferencepoint + AlignedDimPreview.firstreferencepoint) / 2) + (direct_norm * AlignedDimPreview.offset)

                        AlignedDimPreview.DimDataUpdate()

                        GeometryHelpers.TextObj.Selected = True
                        AlignedDimPreview.drawalt()

                End Select

            End If

            ' Angular case when w is 4. firstreferencepoint is not set here and keeps its earlier
            ' value. The mouse becomes both secondreferencepoint and the text point, and offset is
            ' the cursor's distance from firstreferencepoint. After drawalt, both arrows are drawn
            ' at DimP1 and DimP2, turned by the X of Dimp1_text or Dimp2_text plus 180 degrees.
            If w = 4 Then
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 5
                        If AngularDimPreview._Layer Is Nothing Then AngularDimPreview._Layer = RibbonSetup.MainForm.activePage.LayerCollection(StringTable.DimensionLayerName())

                        AngularDimPreview.secondreferencepoint = RibbonSetup.MainForm.newMousePt

                        AngularDimPreview.offset = (x - AngularDimPreview.firstreferencepoint).norm2
                        Gl.glPointSize(4)
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(AngularDimPreview.firstreferencepoint.X, AngularDimPreview.firstreferencepoint.Y, AngularDimPreview.firstreferencepoint.Z)
                        Gl.glEnd()
                        Gl.glColor3f(1, 1, 1)
                        AngularDimPreview.midTextPoint = RibbonSetup.MainForm.newMousePt
                        AngularDimPreview.DimDataUpdate()
                        GeometryHelpers.TextObj.Selected = True

                        AngularDimPreview.drawalt()

                        Gl.glPushMatrix()
                        Gl.glTranslatef(AngularDimPreview.DimP1.X, AngularDimPreview.DimP1.Y, AngularDimPreview.DimP1.Z)
                        Gl.glRotatef(AngularDimPreview.Dimp1_text.X + 180, 0, 0, 1)
                        Dim _s As Double = AngularDimPreview.MyDimStyle.ArrowSize * AngularDimPreview.MyDimStyle.DimScaleOverall
                        Gl.glScalef(_s, _s, _s)
                        Gl.glCallList(AngularDimPreview.MyDimStyle.DimArrow1.ID)
                        Gl.glPopMatrix()

                        Gl.glPushMatrix()
                        Gl.glTranslatef(AngularDimPreview.DimP2.X, AngularDimPreview.DimP2.Y, AngularDimPreview.DimP2.Z)
                        Gl.glRotatef(AngularDimPreview.Dimp2_text.X + 180, 0, 0, 1)
                        Gl.glScalef(_s, _s, _s)
                        Gl.glCallList(AngularDimPreview.MyDimStyle.DimArrow1.ID)
                        Gl.glPopMatrix()

                End Select
            End If

        End If
        ' Line width 1 and white are restored on every path, including the ones that draw nothing.
        Gl.glLineWidth(1.0)
        Gl.glColor3f(1, 1, 1)
    End Sub

    ''' <summary>
    ''' Image placement preview. When w is 0, it copies the cursor or the tracking distance into the
    ''' input boxes. After the first pick, it draws the active installed image as a texture over the
    ''' rectangle from the first pick to the cursor, with the height optionally tied to the image's
    ''' width-to-height ratio.
    ''' </summary>
    Public Sub DrawImagePreview(ByVal w As Int32, ByVal x As Vector)

        If w = 0 Then  'Sorulan ilk nokta ise
            Dim y As Vector
            If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                y = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt
                If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                    CadCommandHelper.PrimaryInput.Text = Format(y.norm2, StringTable.CachedString424())
                End If

                CadCommandHelper.SecondaryInput.Text = StringTable.EmptyText()
                CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
            Else
                If RibbonSetup.EmptySetting = StringTable.CornerPointMode() Then
                    If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                        CadCommandHelper.PrimaryInput.Text = Format(x.X, StringTable.CachedString424())
                    End If
                    If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                        CadCommandHelper.SecondaryInput.Text = Format(x.Y, StringTable.CachedString424())
                    End If
                    CadCommandHelper.TertiaryInput.Text = StringTable.EmptyText()
                End If
            End If
        End If

        If w > 0 Then

            Dim pyy As Vector = x - RibbonSetup.MainForm.CadPolylinePoints(1).Location
            Dim pp As Vector = pyy.norm
            Dim range As Double = pyy.norm2
            ' The width and height along X_UCS come from the cursor angle, with the height
            ' negated. When ImageScaleFix is off, the height is rebuilt from the width and
            ' imageWidt_Height, keeping its sign: a width of 200 with a ratio of 2 gives a height
            ' of 100 or -100.
            Dim angle_ As Double = GeometryHelpers.GetAngle(RibbonSetup.MainForm.X_UCS, pp) * Math.PI / 180
            Dim x_cos As Double = Math.Cos(angle_)
            Dim y_sin As Double = -Math.Sin(angle_)
            Dim wX As Single = x_cos * range
            Dim hY As Double = y_sin * range

            If GeometryHelpers.ImageScaleFix = False Then
                Dim j As Integer = 0
                If hY < 0 Then
                    j = -1
                Else
                    j = 1
                End If
                hY = j * wX / GeometryHelpers.imageWidt_Height
            End If

            ' A locked primary box overrides the width. As in DrawBoxPreview, only the
            ' CachedString630 setting copies the width and height into the boxes.
            If CadCommandHelper.PrimaryInput.Lock = True Then
                wX = Val(CadCommandHelper.PrimaryInput.Text)
            End If

            Select Case RibbonSetup.EmptySetting
                Case StringTable.GetString956()
                Case StringTable.CachedString630()

                    If CadCommandHelper.PrimaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                        CadCommandHelper.PrimaryInput.Text = Format(wX, StringTable.CachedString424())
                    End If
                    If CadCommandHelper.SecondaryInput.Lock = False And CadCommandHelper.CurrentCommandName = StringTable.EmptyText() Then
                        CadCommandHelper.SecondaryInput.Text = Format(hY, StringTable.CachedString424())
                    End If
                    CadCommandHelper.TertiaryInput.Text = 0
            End Select

            If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                Dim pyy_ As Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.currentOTRACTPt
            End If

            Dim p0 As New Vector
            Dim p1 As New Vector
            Dim p2 As New Vector
            Dim p3 As New Vector

            p0 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            p1 = x
            Dim direct As Vector = p1 - p0

            ' The drawn rectangle is rebuilt from the raw cursor offset. With ImageRatio set, the
            ' height is the X offset divided by imageWidt_Height, so a drag of (-10, -5) with a
            ' ratio of 2 gives a height of -5.
            Dim xp0 As Double = direct.Y
            If GeometryHelpers.ImageRatio = True Then xp0 = direct.X / GeometryHelpers.imageWidt_Height
            p1 = p0 + New Vector(direct.X, xp0, 0)

            ' The 1e10 starting values are replaced by the two corners, so p0 ends up lower-left
            ' and p2 upper-right. Dragging from (10, 10) to (0, 5) gives (0, 5) to (10, 10), so
            ' the texture is not mirrored whichever way the drag goes.
            Dim minX As Double = 10000000000.0
            Dim minY As Double = 10000000000.0
            Dim maxX As Double = -10000000000.0
            Dim maxY As Double = -10000000000.0
            If p0.X < minX Then minX = p0.X
            If p1.X < minX Then minX = p1.X
            If p0.Y < minY Then minY = p0.Y
            If p1.Y < minY Then minY = p1.Y
            If p0.X > maxX Then maxX = p0.X
            If p1.X > maxX Then maxX = p1.X
            If p0.Y > maxY Then maxY = p0.Y
            If p1.Y > maxY Then maxY = p1.Y
            p0 = New Vector(minX, minY, 0)
            p1 = New Vector(maxX, minY, 0)
            p2 = New Vector(maxX, maxY, 0)
            p3 = New Vector(minX, maxY, 0)

            ' The texture ID comes from the InstalledImages entry for activeImage. Texturing is
            ' enabled only for this polygon, and the coordinates (0, 0) to (1, 1) map onto the
            ' lower-left to upper-right corners.
            Dim xx As ObjLib.InstalledImageStructure = RibbonSetup.MainForm.InstalledImages.Item(GeometryHelpers.activeImage)
            Gl.glEnable(Gl.GL_TEXTURE_2D)
            Gl.glBindTexture(Gl.GL_TEXTURE_2D, xx.ID)

            Gl.glBegin(Gl.GL_POLYGON)
            Gl.glTexCoord2f(0, 0)
            Gl.glVertex3f(p0.X, p0.Y, 0)
            Gl.glTexCoord2f(1, 0)
            Gl.glVertex3f(p1.X, p1.Y, 0)
            Gl.glTexCoord2f(1, 1)
            Gl.glVertex3f(p2.X, p2.Y, 0)
            Gl.glTexCoord2f(0, 1)
            Gl.glVertex3f(p3.X, p3.Y, 0)
            Gl.glEnd()
            Gl.glDisable(Gl.GL_TEXTURE_2D)
        End If

    End Sub

    ''' <summary>
    ''' Text placement preview. It draws a stippled guide from the first pick to the cursor, which
    ''' needs an entry at index 1 and is skipped under the CachedString633 setting, and then draws
    ''' the shared TaslakText according to EmptySetting.
    ''' </summary>
    Public Sub DrawTextLeaderPreview(ByVal w As Int32, ByVal x As Vector)
        If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 And RibbonSetup.EmptySetting <> StringTable.CachedString633() Then
            Gl.glLineWidth(1)
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(4, &HAAAA)
            Gl.glPushMatrix()
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
            Gl.glVertex3f(x.X, x.Y, x.Z)
            Gl.glEnd()
            Gl.glPopMatrix()
            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        End If

        Select Case RibbonSetup.EmptySetting
            Case StringTable.LinePointMode(), StringTable.CachedString636()
            Case StringTable.CachedString638()
                ' Under CachedString638, the text turns toward the mouse: its Angle.Z becomes
                ' GetAngle of the mouse direction from its Origin, in degrees, and its string is
                ' set to GetString979 before drawing.
                RibbonSetup.MainForm.TaslakText.Angle.Z = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.TaslakText.Origin).norm)
                RibbonSetup.MainForm.TaslakText.textStr = StringTable.GetString979()
                RibbonSetup.MainForm.TaslakText.drawalt()

            Case StringTable.CachedString633()
            ' Under TextMovePointMode, the text's origin follows the mouse.
            Case StringTable.TextMovePointMode()
                RibbonSetup.MainForm.TaslakText.Origin = RibbonSetup.MainForm.newMousePt
                RibbonSetup.MainForm.TaslakText.drawalt()
        End Select
    End Sub

    ''' <summary>
    ''' Leader preview chosen by EmptySetting. GetString793 draws nothing. CachedString630 draws a
    ''' rectangle from the first pick to the cursor with an arrow outline at its center. Every other
    ''' setting draws a stippled guide to the cursor.
    ''' </summary>
    Public Sub DrawLeaderPreview(ByVal w As Int32, ByVal x As Vector)
        Select Case RibbonSetup.EmptySetting
            Case StringTable.GetString793()
            Case StringTable.CachedString630()

                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then

                    Gl.glLineWidth(1)
                    Gl.glDisable(Gl.GL_LINE_STIPPLE)

                    Dim p0 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                    Gl.glPushMatrix()
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex3f(p0.X, p0.Y, p0.Z)
                    Gl.glVertex3f(p0.X, x.Y, p0.Z)
                    Gl.glVertex3f(x.X, x.Y, x.Z)
                    Gl.glVertex3f(x.X, p0.Y, p0.Z)
                    Gl.glEnd()
                    Gl.glPopMatrix()

                    Dim center As Vector = (x + p0) / 2
                    ' rr is 20 divided by the viewport's ScaleFactor.X, so the arrow shrinks in
                    ' drawing units as that factor grows. A factor of 2 gives rr 10: a shaft 10
                    ' wide running from 10 above to 10 below the center, a head 30 wide, and a tip
                    ' 30 below the center.
                    Dim rr As Double = 20 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                    Gl.glBegin(Gl.GL_LINE_LOOP)
                    Gl.glVertex2f(center.X - rr / 2, center.Y + rr)
                    Gl.glVertex2f(center.X - rr / 2, center.Y + rr - (2 * rr))

                    Gl.glVertex2f(center.X - 1.5 * rr, center.Y + rr - (2 * rr))
                    Gl.glVertex2f(center.X, center.Y + rr - (4 * rr))

                    Gl.glVertex2f(center.X + 1.5 * rr, center.Y + rr - (2 * rr))
                    Gl.glVertex2f(center.X + rr / 2, center.Y + rr - (2 * rr))
                    Gl.glVertex2f(center.X + rr / 2, center.Y + rr)
                    Gl.glEnd()

                End If

            Case Else

                ' The guide needs an entry at index 1, and it is skipped under CachedString633, as
                ' in DrawTextLeaderPreview.
                If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 And RibbonSetup.EmptySetting <> StringTable.CachedString633() Then

                    Gl.glLineWidth(1)
                    Gl.glEnable(Gl.GL_LINE_STIPPLE)
                    Gl.glLineStipple(4, &HAAAA)
                    Gl.glPushMatrix()
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
                    Gl.glVertex3f(x.X, x.Y, x.Z)
                    Gl.glEnd()
                    Gl.glPopMatrix()
                    Gl.glDisable(Gl.GL_LINE_STIPPLE)

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Axis-constrained segment under the GetString980 setting. The hovered entity is drawn in
    ''' magenta at width 3; then, after the first pick, a white segment runs from that pick along X
    ''' or Y toward the cursor.
    ''' </summary>
    Public Sub DrawAxisSnapPreview(ByVal w As Int32, ByVal x As Vector)

        If RibbonSetup.EmptySetting = StringTable.GetString980() Then
            Dim ppxx As Vector = x

            Gl.glLineWidth(3)

            If CadCommandHelper.HoveredEntity IsNot Nothing Then
                Gl.glColor3f(1.0, 0, 1.0)
                CadCommandHelper.HoveredEntity.Draw()
            End If

            If w > 0 Then
                Gl.glColor3f(1.0, 1.0, 1.0)
                Gl.glBegin(Gl.GL_LINE_STRIP)

                ' The segment follows the axis with the larger cursor offset. From (0, 0) with the
                ' cursor at (2, 5), it runs vertically to (0, 5). Equal offsets give the
                ' horizontal segment.
                If Math.Abs(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X - ppxx.X) < Math.Abs(RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y - ppxx.Y) Then
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, ppxx.Y, 0)
                Else
                    Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                    Gl.glVertex3d(ppxx.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
                End If

                Gl.glEnd()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Under GetString981, the hovered entity is drawn in magenta at line width 3, and the width is
    ''' not reset here.
    ''' </summary>
    Public Sub DrawBlockPreview(ByVal w As Int32, ByVal x As Vector)
        If RibbonSetup.EmptySetting = StringTable.GetString981() Then
            Gl.glLineWidth(3)

            If CadCommandHelper.HoveredEntity IsNot Nothing Then
                Gl.glColor3f(1.0, 0, 1.0)
                CadCommandHelper.HoveredEntity.Draw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws a line from the first pick to the mouse, plus a horizontal tick from the mouse
    ''' pointing away from the pick, 150 units divided by ScaleFactor.X long. The mouse position
    ''' comes from newMousePt, not from x.
    ''' </summary>
    Public Sub DrawSegmentWithOffset(ByVal w As Int32, ByVal x As Vector)

        If RibbonSetup.MainForm.CadPolylinePoints.Count > 1 Then

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)
            Gl.glVertex3d(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, 0)
            ' With ScaleFactor.X at 1.5, the tick is 100 units long toward +X, and it becomes -100
            ' when the mouse is left of the pick.
            Dim rr As Double = 150 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X

            If RibbonSetup.MainForm.newMousePt.X < RibbonSetup.MainForm.CadPolylinePoints(1).Location.X Then
                rr *= -1
            End If
            Gl.glVertex3d(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, 0)
            Gl.glVertex3d(RibbonSetup.MainForm.newMousePt.X + rr, RibbonSetup.MainForm.newMousePt.Y, 0)
            Gl.glEnd()
        End If

    End Sub

    ''' <summary>
    ''' Per-vertex ring storage for DrawSurfacePreview. OuterPoints holds the ring around the vertex
    ''' and InnerPoints the matching ring around the next vertex, both indexed from 1.
    ''' </summary>
    Structure SurfaceRailPair
        Dim OuterPoints() As Vector
        Dim InnerPoints() As Vector
    End Structure

End Module
End Namespace
