' Models a circular arc entity drawn with OpenGL and printed through GDI+. Geometry lives in
' Center, _Radius and the radian angles _StartAngle and _EndAngle. Setters for the property grid
' and the edit commands change those fields and then call regen and often BBoxupdate. regen
' normalizes the angles, works out the fill colour into c0 and recompiles the display list that
' Draw replays. Preview methods (Move, MoveGrip, Rotate, Mirror) draw straight to OpenGL and leave
' the geometry alone, while the matching *End methods write the result back and call regen.
' Several edits turn the arc into start, middle and end points and fit a new circle through three
' points.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl

Public Class Arc
    Inherits Entity
    ''' <summary>
    ''' Centre of the circle; every drawn, printed or gripped point is Center plus _Radius times
    ''' (cos, sin) of an angle, so only X and Y of the offset vary.
    ''' </summary>
    Public Center As Vector
    Public OzelRenk As Integer
    ''' <summary>
    ''' End angle in radians; after regen it is always greater than _StartAngle, possibly by more
    ''' than 2π of raw value, since regen adds 2π when the stored end is smaller.
    ''' </summary>
    Public _EndAngle As Double
    ''' <summary>
    ''' Start angle in radians; regen pulls it back by 2π when it exceeds 2π, shifting _EndAngle by
    ''' the same amount so the sweep is kept.
    ''' </summary>
    Public _StartAngle As Double
    Public _Radius As Double
    ''' <summary>
    ''' Outline flag used only when _Filled is set; drawalt and Print read it to stroke the boundary
    ''' around the filled shape.
    ''' </summary>
    Public _Border As Boolean
    ''' <summary>
    ''' When set, drawalt and Print draw a closed shape bounded by the arc and the chord from end
    ''' back to start instead of an open curve.
    ''' </summary>
    Public _Filled As Boolean
    ''' <summary>
    ''' Fill colour; the constructor starts it at index 256, which regen, the FillColor setter and
    ''' ResolvedFillColor treat like index 0 and resolve to the entity or layer colour.
    ''' </summary>
    Public _Fillcolor As AciColor
#Region "PropGrid"
    <DisplayName("Radius"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property cRadius As Double
        Get
            ' Rounded to 4 decimals for display only; _Radius keeps full precision.
            Return Math.Round(_Radius, 4)
        End Get
        Set(value As Double)
            ' No range check: zero or negative values are stored as given, and BBoxupdate then
            ' builds a box from them.
            _Radius = value
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' Start-point coordinates are not stored; the getter works them out from Center, _Radius and
    ''' _StartAngle each time.
    ''' </summary>
    <DisplayName("Start X"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_X As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Return Math.Round(newP.X, 4)
        End Get
        Set(value As Double)
            ' Any exception raised while refitting the circle is caught and dropped, so the arc
            ' keeps whatever fields were set before the failure.
            Try
                Dim p1 = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
                ' The middle point uses the plain mean of the two angles, which lies on the arc
                ' because regen keeps _EndAngle above _StartAngle; e.g. start 0 and end π give
                ' π/2.
                Dim p2 = Center + New Vector(_Radius * Math.Cos((_StartAngle + _EndAngle) / 2), _Radius * Math.Sin((_StartAngle + _EndAngle) / 2), 0)
                Dim p3 = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
                ' Only the X of the start point changes; the middle and end points stay fixed, so
                ' the refit circle still passes through the old middle and end.
                p1.X = value
                ' Recomputes Center, _Radius and both angles from the three points and calls regen
                ' and BBoxupdate itself; the calls below repeat them.
                FindCircleFrom3p(p1, p2, p3)
                regen()
                BBoxupdate()
            Catch ex As Exception

            End Try
        End Set
    End Property
    <DisplayName("Start Y"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_Y As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Return Math.Round(newP.Y, 4)
        End Get
        Set(value As Double)
            ' Same three-point refit as Start_X, but without the Try block, so a failure here is
            ' raised to the caller.
            Dim p1 = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Dim p2 = Center + New Vector(_Radius * Math.Cos((_StartAngle + _EndAngle) / 2), _Radius * Math.Sin((_StartAngle + _EndAngle) / 2), 0)
            Dim p3 = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            p1.Y = value
            FindCircleFrom3p(p1, p2, p3)
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' The offset vector has zero Z, so start Z is always Center.Z.
    ''' </summary>
    <DisplayName("Start Z"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_Z As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Return Math.Round(newP.Z, 4)
        End Get
        Set(value As Double)
        End Set
    End Property
    <DisplayName("Center X"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_X As Double
        Get
            Return Math.Round(Center.X, 4)
        End Get
        Set(value As Double)
            ' Only Center moves; radius and angles stay, so the whole arc shifts along X.
            Center.X = value
            regen()
            BBoxupdate()
        End Set
    End Property
    <DisplayName("Center Y"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_Y As Double
        Get
            Return Math.Round(Center.Y, 4)
        End Get
        Set(value As Double)
            Center.Y = value
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' The bounding box holds only X, Y, width and height, so a Z change needs only the display
    ''' list rebuilt.
    ''' </summary>
    <DisplayName("Center Z"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_Z As Double
        Get
            Return Math.Round(Center.Z, 4)
        End Get
        Set(value As Double)
            Center.Z = value
            regen()
        End Set
    End Property
    <DisplayName("End X"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_X As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            Return Math.Round(newP.X, 4)
        End Get
        Set(value As Double)
            ' Same refit as Start_X and Start_Y, but here the end point p3 takes the new
            ' coordinate, keeping the start and middle points fixed.
            Dim p1 = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Dim p2 = Center + New Vector(_Radius * Math.Cos((_StartAngle + _EndAngle) / 2), _Radius * Math.Sin((_StartAngle + _EndAngle) / 2), 0)
            Dim p3 = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            p3.X = value
            FindCircleFrom3p(p1, p2, p3)
            regen()
            BBoxupdate()
        End Set
    End Property
    <DisplayName("End Y"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_Y As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            Return Math.Round(newP.Y, 4)
        End Get
        Set(value As Double)
            Dim p1 = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Dim p2 = Center + New Vector(_Radius * Math.Cos((_StartAngle + _EndAngle) / 2), _Radius * Math.Sin((_StartAngle + _EndAngle) / 2), 0)
            Dim p3 = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            p3.Y = value
            FindCircleFrom3p(p1, p2, p3)
            regen()
            BBoxupdate()
        End Set
    End Property
    <DisplayName("End Z"), Category("Geometry Endpoints"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_Z As Double
        Get
            Dim newP = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            Return Math.Round(newP.Z, 4)
        End Get
        Set(value As Double)
        End Set
    End Property
    ''' <summary>
    ''' Angles are shown in degrees and stored in radians; the property converts in both directions.
    ''' </summary>
    <DisplayName("Start Angle"), Category("Geometry Angle"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property StartAngleProp As Double
        Get
            Dim anga1 = _StartAngle
            ' Takes off one full turn when above 2π, so a stored 7.0 rad shows as 0.7168 rad, that
            ' is 41.0705 degrees.
            If anga1 > 2 * Math.PI Then
                anga1 -= 2 * Math.PI
            End If
            Return Math.Round(anga1 * 180 / Math.PI, 4)
        End Get
        Set(value As Double)
            ' A value equal to the current end angle, compared exactly in radians, is ignored, so
            ' the start never lands on the end through this setter.
            If value * Math.PI / 180 <> _EndAngle Then
                ' The new start may exceed _EndAngle; regen then adds 2π to the end, e.g. start
                ' 350° against end 30° leaves the end at 390° (6.8068 rad).
                _StartAngle = value * Math.PI / 180
                regen()
                BBoxupdate()
            End If
        End Set
    End Property
    <DisplayName("End Angle"), Category("Geometry Angle"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property EndAngleProp As Double
        Get
            Dim anga1 = _EndAngle
            If anga1 > 2 * Math.PI Then
                anga1 -= 2 * Math.PI
            End If
            Return Math.Round(anga1 * 180 / Math.PI, 4)
        End Get
        Set(value As Double)

            ' Mirrors StartAngleProp: a value equal to the start angle is ignored, and regen adds
            ' 2π when the new end falls below the start.
            If value * Math.PI / 180 <> _StartAngle Then
                _EndAngle = value * Math.PI / 180
                regen()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The value is the swept angle in radians times the radius, that is the length measured along
    ''' the curve.
    ''' </summary>
    <DisplayName("Chord Lenght"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property ChordLenght As Double
        Get
            ' Example: radius 2 and angles 0 to π/2 give 3.1416.
            Return Math.Round((_EndAngle - _StartAngle) * _Radius, 4)
        End Get
        Set(value As Double)
            Dim newChord = value

            ' Clamps to the full circumference so the sweep never passes one full turn; with
            ' radius 2 any value above 12.5664 becomes 12.5664.
            If newChord > 2 * Math.PI * _Radius Then newChord = 2 * Math.PI * _Radius
            ' Keeps the start angle and moves the end; _Radius must be nonzero or the division
            ' gives an infinite angle.
            _EndAngle = (newChord / _Radius) + _StartAngle
            regen()
        End Set
    End Property
    ''' <summary>
    ''' Turning Border on or off changes only what drawalt emits, so regen alone is enough and the
    ''' bounding box is left alone.
    ''' </summary>
    <DisplayName("Border"), Category("General Polygon"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Border As Boolean
        Get
            Return _Border
        End Get
        Set(value As Boolean)
            _Border = value
            regen()
        End Set
    End Property
    <DisplayName("Filled"), Category("General Polygon"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Filled As Boolean
        Get
            Return _Filled
        End Get
        Set(value As Boolean)
            _Filled = value
            regen()
        End Set
    End Property
    ''' <summary>
    ''' The getter always returns the stored _Fillcolor; the colour it picks is written into the
    ''' shared SecilenLayerColor as a side effect for the colour editor.
    ''' </summary>
    <DisplayName("Fill color"), Category("General Polygon"), Description("Fill color"), Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property FillColor As AciColor
        Get
            ' Entity colour set to an index other than 0 or 256: an explicit fill colour wins,
            ' otherwise the entity colour is used.
            If _Color.Index <> 0 And _Color.Index <> 256 Then
                If _Fillcolor.Index = 0 Or _Fillcolor.Index = 256 Then

                    SecilenLayerColor = _Color
                Else
                    SecilenLayerColor = _Fillcolor
                End If
            Else

                ' Entity colour at index 0 or 256 with no explicit fill: the layer colour is used
                ' unless the entity holds a true colour.
                If _Fillcolor.Index = 0 Or _Fillcolor.Index = 256 Then
                    If _Color.UseTrueColor = False Then
                        SecilenLayerColor = _Layer.color
                    Else
                        SecilenLayerColor = _Color
                    End If

                Else
                    SecilenLayerColor = _Fillcolor
                End If
            End If
            Return _Fillcolor
        End Get
        Set(value As AciColor)
            _Fillcolor = value
            ' Fills c0 right away for the new colour; for indexes Byblock and Bylayer it takes the
            ' layer colour, then regen may overwrite c0 again when _Filled is set.
            Select Case _Fillcolor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    c0.X = _Layer.color.gl_r
                    c0.Y = _Layer.color.gl_g
                    c0.Z = _Layer.color.gl_b
                Case Else
                    c0.X = _Fillcolor.gl_r
                    c0.Y = _Fillcolor.gl_g
                    c0.Z = _Fillcolor.gl_b
            End Select
            regen()
        End Set
    End Property
#End Region
    ''' <summary>
    ''' RGB fill colour for glColor3f, with red, green and blue kept in X, Y and Z; regen and the
    ''' FillColor setter fill it in.
    ''' </summary>
    Private c0 As Vector
    Public Function getCenter() As Vector
        Return Center
    End Function
    ''' <summary>
    ''' Returns the stored radius with no rounding, unlike cRadius.
    ''' </summary>
    Public Function getOneratio() As Double
        Return _Radius
    End Function
    ''' <summary>
    ''' Leaves MyLineType and the layer unset and calls no regen; MoveGrip uses such blank arcs only
    ''' for their drawing helpers, and regen fills the line type and layer if they are still
    ''' Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The Type argument goes to TypeAlt, while Me.Type is always set to ObjectType.ARC; Mirror and
    ''' MirrorEnd recompute angles only when TypeAlt is 2.
    ''' </summary>
    Public Sub New(Type As Integer, ID As Integer, Center As Vector, _radius1 As Double, _StartAngle1 As Double, _EndAngle1 As Double, LayerName As Layers, colors As AciColor, CizgiTip As CizgiTipi, lineweight1 As LineWeight)
        Me.Type = ObjectType.ARC
        TypeAlt = Type
        Me.ID = ID
        Me.Center = Center
        Me._Radius = _radius1
        Me._StartAngle = _StartAngle1
        Me._EndAngle = _EndAngle1
        Me._Layer = LayerName

        Me._Color = colors
        Me.MyLineType = CizgiTip
        ' The line-type scale comes from the active document, not from an argument.
        Me._LineTypeScale = ActiveDoc1.CizgiOlcegi
        Me._LineWeight = lineweight1

        ' New arcs start unfilled and without border, with fill colour index 256, so they are
        ' drawn as plain curves until those settings change.
        _Filled = False
        _Fillcolor = New AciColor(256)
        _Border = False
        ' Runs after every field is set because it normalizes the angles and compiles the display
        ' list from them.
        regen()
        ' Called last so the arc is fully built and its display list compiled before it is handed
        ' to H.
        H.çizgiClasstanobjeolusturmazamanı(Me)
    End Sub

    ''' <summary>
    ''' Must run after any change to geometry, colour, fill or line type, because Draw replays the
    ''' compiled list and would show the old shape.
    ''' </summary>
    Public Overrides Sub regen()
        ' Arcs made with the empty constructor have no line type; the active document's line type
        ' 1 and the layer from Getayolayer are put in so drawalt can read MyLineType.segments.
        If MyLineType Is Nothing Then
            Me.MyLineType = ActiveDoc1.LineType(1)
            Me._Layer = ActiveDoc1.Layers.Getayolayer
        End If
        ' Puts the angles in order so that the end is above the start, e.g. start 5.5 and end 0.5
        ' become 5.5 and 6.7832.
        If _StartAngle > _EndAngle Then
            _EndAngle += 2 * Math.PI
        End If
        ' Only one turn is taken off, and the end moves with it so the sweep is unchanged.
        If _StartAngle > 2 * Math.PI Then
            _StartAngle -= 2 * Math.PI
            _EndAngle -= 2 * Math.PI
        End If
        ' Equal angles would give a zero step in drawalt; a 0.1 rad sweep is forced so there is
        ' always something to draw.
        If _StartAngle = _EndAngle Then
            _EndAngle = _StartAngle + 0.1
        End If

        ' With ID 0 the angles are still normalized but no display list is built; Draw then draws
        ' straight through drawalt.
        If Me.ID = Nothing Then Exit Sub

        ' c0 is worked out only for filled arcs, since drawalt reads it only on the filled path.
        If _Filled Then
            ' Explicit entity colour: a fill at index Byblock or Bylayer takes the entity colour
            ' itself, otherwise the fill's own RGB is used.
            If _Color.Index <> 0 And _Color.Index <> 256 Then
                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        c0.X = _Color.gl_r
                        c0.Y = _Color.gl_g
                        c0.Z = _Color.gl_b
                    Case Else
                        c0.X = _Fillcolor.gl_r
                        c0.Y = _Fillcolor.gl_g
                        c0.Z = _Fillcolor.gl_b
                End Select
            Else
                ' Entity colour at index 0 or 256: a Byblock or Bylayer fill takes the layer
                ' colour, or the entity colour when it holds a true colour.
                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        If _Color.UseTrueColor = False Then
                            c0.X = _Layer.color.gl_r
                            c0.Y = _Layer.color.gl_g
                            c0.Z = _Layer.color.gl_b
                        Else
                            c0.X = _Color.gl_r
                            c0.Y = _Color.gl_g
                            c0.Z = _Color.gl_b
                        End If

                    Case Else
                        c0.X = _Fillcolor.gl_r
                        c0.Y = _Fillcolor.gl_g
                        c0.Z = _Fillcolor.gl_b
                End Select

            End If

        End If
        ' The old list under this ID is deleted before it is compiled again, so ID names one
        ' current list per arc.
        Gl.glDeleteLists(ID, 1)
        ' GL_COMPILE only records the drawalt calls; nothing reaches the screen until Draw calls
        ' glCallList.
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    ''' <summary>
    ''' The box is the full circle's square, whatever the angles, so it can be larger than the arc;
    ''' e.g. Center (5,5) and radius 2 give X 3, Y 3, width 4, height 4.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim tmpsize As New Vector
        Dim tmppoint As New Vector
        tmppoint.X = Center.X - _Radius
        tmppoint.Y = Center.Y - _Radius
        tmpsize.X = 2 * _Radius
        tmpsize.Y = 2 * _Radius

        BOundingBox.X = tmppoint.X
        BOundingBox.Y = tmppoint.Y
        BOundingBox.Width = 2 * _Radius
        BOundingBox.Height = 2 * _Radius
    End Sub
    Public Overrides Sub Draw()
        ' Arcs with no display-list ID are drawn directly each time, matching the early exit in
        ' regen.
        If ID = 0 Then
            drawalt()
            Exit Sub
        End If
        Gl.glCallList(ID)
    End Sub
    ''' <summary>
    ''' Does the actual OpenGL drawing and is recorded into the display list by regen, so it must
    ''' not depend on state that changes between regen and Draw.
    ''' </summary>
    Public Overrides Sub drawalt()
        Dim Pt As New Vector
        Dim segangle As Double


        ' The sweep is split into segmentsayisi equal steps; e.g. a π/2 sweep with 36 steps gives
        ' 0.0436 rad per vertex.
        segangle = Math.Abs(_StartAngle - _EndAngle) / (segmentsayisi)
        ' Near-zero sweeps are dropped, which also avoids a For loop whose step is zero.
        If segangle < 0.0000000001 Then Exit Sub

        If _Filled = False Then
            ' A line type with no segments means a solid line, drawn here as one strip; dashed
            ' types go through KesikliDraw.
            If MyLineType.segments.Count = 0 Then
                Gl.glBegin(Gl.GL_LINE_STRIP)
                For ang As Double = _StartAngle To _EndAngle Step segangle

                    Pt.X = Center.X + _Radius * Math.Cos(ang)
                    Pt.Y = Center.Y + _Radius * Math.Sin(ang)
                    Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)

                Next

                ' The floating-point For loop can stop short of _EndAngle, so the exact end point
                ' is added last to close the curve.
                Pt.X = Center.X + _Radius * Math.Cos(_EndAngle)
                Pt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)

                Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)
                Gl.glEnd()
            Else
                KesikliDraw(MyLineType)
            End If

            ' Unfilled arcs end here; the fill, border and end-point code below runs only for
            ' filled arcs.
            Exit Sub
        End If


        ' When ColorDrawing is true no colour is set here and the current OpenGL colour is used.
        If ColorDrawing = True Then
        Else
            Gl.glColor3f(c0.X, c0.Y, c0.Z)
        End If
        ' Only front faces are filled; the mode is set back to line after the polygon.
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
        ' GL_POLYGON joins the last vertex back to the first, so the filled area is the sector cut
        ' off by the chord between the two ends.
        Gl.glBegin(Gl.GL_POLYGON)
        For ang As Double = _StartAngle To _EndAngle Step segangle

            Pt.X = Center.X + _Radius * Math.Cos(ang)
            Pt.Y = Center.Y + _Radius * Math.Sin(ang)
            Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)

        Next

        Pt.X = Center.X + _Radius * Math.Cos(_EndAngle)
        Pt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)

        Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)

        Gl.glEnd()
        ' Puts polygon mode back to lines so later polygons are not filled by this arc's setting.
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_LINE)
        If ColorDrawing = True Then
        Else
            ' Border colour follows the layer at index 256; any other index uses the entity colour
            ' directly.
            If _Color.Index = 256 Then
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)

            Else
                Gl.glColor3f(_Color.gl_r, _Color.gl_g, _Color.gl_b)
            End If
        End If
        If _Border Then
            If MyLineType.segments.Count = 0 Then
                ' GL_LINE_LOOP closes the outline itself; the extra start vertex below repeats the
                ' first point of the loop.
                Gl.glBegin(Gl.GL_LINE_LOOP)
                For ang As Double = _StartAngle To _EndAngle Step segangle

                    Pt.X = Center.X + _Radius * Math.Cos(ang)
                    Pt.Y = Center.Y + _Radius * Math.Sin(ang)
                    Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)

                Next

                Pt.X = Center.X + _Radius * Math.Cos(_EndAngle)
                Pt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)

                Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)
                If _Filled Then
                    Pt.X = Center.X + _Radius * Math.Cos(_StartAngle)
                    Pt.Y = Center.Y + _Radius * Math.Sin(_StartAngle)
                    Gl.glVertex3f(Pt.X, Pt.Y, Pt.Z)

                End If
                Gl.glEnd()
            Else
                KesikliDraw(MyLineType)
            End If
            ' Both ends of the arc get a point, worked out again from the start and end angles.
            Gl.glBegin(Gl.GL_POINTS)
            Dim ccent As Vector = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
            Dim cend As Vector = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
            Gl.glVertex3f(ccent.X, ccent.Y, ccent.Z)
            Gl.glVertex3f(cend.X, cend.Y, cend.Z)
            Gl.glEnd()

        End If

    End Sub

    ''' <summary>
    ''' Draws a preview arc of this arc's radius around a given centre and angle pair without
    ''' touching stored fields; Rotate and Mirror use it for live feedback.
    ''' </summary>
    Public Sub DrawEkranda(ByVal CenterPt As Vector, ByVal startAng1 As Double, ByVal endAng1 As Double)
        Dim Pt1, Pt2 As Vector
        Dim startpoint As Double
        ' Equal angles mean nothing to draw; Mirror relies on this when TypeAlt is not 2 and both
        ' angles stay 0.
        If startAng1 - endAng1 = 0 Then Exit Sub

        ' Wraps a smaller end by one turn so the sweep runs counter-clockwise in angle from
        ' startAng1.
        If endAng1 < startAng1 Then endAng1 += 2 * Math.PI
        Dim segangle As Double = Math.Abs((startAng1) - endAng1) / segmentsayisi

        ' GL_LINES takes vertex pairs, so each step sends both ends of its own short segment.
        Gl.glBegin(Gl.GL_LINES)
        ' Stops one step early; the last segment is drawn after the loop from the exact end angle
        ' so rounding cannot leave a gap.
        For ang As Double = startAng1 To endAng1 - segangle Step segangle
            startpoint = ang + segangle
            Pt1.X = CenterPt.X + _Radius * Math.Cos(ang)
            Pt1.Y = CenterPt.Y + _Radius * Math.Sin(ang)
            Pt2.X = CenterPt.X + _Radius * Math.Cos(ang + segangle)
            Pt2.Y = CenterPt.Y + _Radius * Math.Sin(ang + segangle)
            Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
            Gl.glVertex3f(Pt2.X, Pt2.Y, Pt2.Z)
        Next
        ' startpoint holds the far end of the last loop segment; the closing segment joins it to
        ' endAng1.
        Pt2.X = CenterPt.X + _Radius * Math.Cos(startpoint)
        Pt2.Y = CenterPt.Y + _Radius * Math.Sin(startpoint)

        Pt1.X = CenterPt.X + _Radius * Math.Cos(endAng1)
        Pt1.Y = CenterPt.Y + _Radius * Math.Sin(endAng1)

        Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
        Gl.glVertex3f(Pt2.X, Pt2.Y, Pt2.Z)

        Gl.glEnd()
    End Sub
    ''' <summary>
    ''' Draws the arc as a dashed line through lineCok1, one short chord per step, and is used by
    ''' drawalt for lines with pattern segments.
    ''' </summary>
    Public Sub KesikliDraw(ByVal CizgiTip1 As CizgiTipi)
        Dim Pt1 As Vector
        Dim Pt2 As Vector
        Dim baslangic As Boolean

        Dim startpoint As Double
        ' Changes the stored _EndAngle, not a local copy, so a call can shift the arc's end by 2π.
        If _StartAngle > _EndAngle Then
            _EndAngle += 2 * Math.PI
        End If
        Dim segangle As Double = Math.Abs(_StartAngle - _EndAngle) / (segmentsayisi)
        ' Same guard as drawalt, but with a larger threshold of 1e-7 rad.
        If segangle < 0.0000001 Then Exit Sub
        ' The entity scale times the line type's own scale; zero is replaced by 1 so the pattern
        ' is never squeezed to nothing.
        Dim ltscale As Double = LinetypeScale * MyLineType.LineTypeScale
        If ltscale = 0 Then
            ltscale = 1
        End If
        ' bwk and bwl are set to 1 and 0 before the chords go to lineCok1; Print sets them the
        ' same way before its dashed loop.
        bwk = 1
        bwl = 0
        baslangic = False
        ' A local copy of the step count, so shrinking it here never changes segmentsayisi.
        Dim segmentsayisi1 = segmentsayisi

        Dim tmpentvector As New Vector

        ' Lowers the step count until one step's chord, measured at angle 0, is at least a quarter
        ' of MyLineType.Lenght, so each chord can hold part of the dash pattern.
        While baslangic = False

            Pt1.X = Center.X + _Radius * Math.Cos(0)
            Pt1.Y = Center.Y + _Radius * Math.Sin(0)
            Pt2.X = Center.X + _Radius * Math.Cos(segangle)
            Pt2.Y = Center.Y + _Radius * Math.Sin(segangle)
            tmpentvector = Pt1 - Pt2

            ' After the first cut the step is 2π over the count, a fraction of a full turn, not of
            ' the sweep; a full-turn arc at 36 steps tries 2π/35, 2π/34 and so on.
            If tmpentvector.norm2 < MyLineType.Lenght / 4 Then
                segmentsayisi1 -= 1
                ' Below 9 steps the search gives up and keeps the last step, so very short
                ' patterns cannot reduce the arc to a few chords.
                If segmentsayisi1 < 9 Then Exit While
                segangle = 2 * Math.PI / segmentsayisi1
            Else
                baslangic = True
                Exit While
            End If
        End While

        startpoint = _StartAngle
        ' Same end-one-step-early loop as DrawEkranda; each chord is handed to lineCok1 with the
        ' scaled pattern.
        For ang As Double = _StartAngle To _EndAngle - segangle Step segangle
            startpoint = ang + segangle

            Pt1.X = Center.X + _Radius * Math.Cos(ang)
            Pt1.Y = Center.Y + _Radius * Math.Sin(ang)
            Pt2.X = Center.X + _Radius * Math.Cos(ang + segangle)
            Pt2.Y = Center.Y + _Radius * Math.Sin(ang + segangle)

            lineCok1(Me, Pt1, Pt2, MyLineType, ltscale)
        Next
        ' The closing chord runs from the exact end angle back to where the loop stopped.
        Pt2.X = Center.X + _Radius * Math.Cos(startpoint)
        Pt2.Y = Center.Y + _Radius * Math.Sin(startpoint)

        Pt1.X = Center.X + _Radius * Math.Cos(_EndAngle)
        Pt1.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
        lineCok1(Me, Pt1, Pt2, MyLineType, ltscale)

        ' Filled arcs also get the chord from end to start dashed, matching the closed outline
        ' that drawalt draws.
        If _Filled = True Then
            Pt2.X = Center.X + _Radius * Math.Cos(_EndAngle)
            Pt2.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
            Pt1.X = Center.X + _Radius * Math.Cos(_StartAngle)
            Pt1.Y = Center.Y + _Radius * Math.Sin(_StartAngle)
            lineCok1(Me, Pt1, Pt2, MyLineType, ltscale)
        End If
    End Sub


    ''' <summary>
    ''' Opens a GL_LINES batch; it must be paired with glBitir before any other glBegin.
    ''' </summary>
    Public Sub glBasla()
        Gl.glBegin(Gl.GL_LINES)
    End Sub
    Public Sub glBitir()
        Gl.glEnd()
    End Sub

    ''' <summary>
    ''' Shows, without storing anything, the arc through three points in order; MoveGrip uses it
    ''' while a grip is dragged.
    ''' </summary>
    Public Sub draw3pArc(ByVal P1 As Vector, ByVal p2 As Vector, ByVal p3 As Vector)
        Dim cen As New Vector(0, 0, 0)
        Dim rad As Double

        ' When no circle is found, for example with collinear points, nothing is drawn.
        Dim FindCircleSuccessful = FindCircle_3Point(P1, p2, p3, cen, rad)

        Dim vektor1 As Vector
        Dim vektor2 As Vector

        If FindCircleSuccessful Then
            vektor1 = (p2 - P1).norm
            vektor2 = (p3 - P1).norm
            Dim saatyonu = False
            Dim cros = vektor1.crossProduct(vektor1, vektor2)

            ' The sign of the cross product's Z decides whether the points run the other way
            ' round; then the first and third angles are swapped below.
            If cros.Z < 0 Then
                saatyonu = True
            End If

            ' acilaracı results are used as degrees here, since 360 is added and then multiplied
            ' by π/180.
            Dim anga1 = acilaracı(New Vector(1, 0, 0), (P1 - cen).norm)
            Dim anga2 = acilaracı(New Vector(1, 0, 0), (p2 - cen).norm)
            Dim anga3 = acilaracı(New Vector(1, 0, 0), (p3 - cen).norm)

            Dim stangle As Double
            Dim endangle As Double
            ' e.g. anga1 300 and anga3 60 become 300 and 420 degrees, that is 5.2360 and 7.3304
            ' rad.
            If saatyonu = False Then
                If anga1 > anga3 Then
                    anga3 += 360
                End If
                stangle = anga1 * Math.PI / 180
                endangle = anga3 * Math.PI / 180
            Else
                If anga1 > anga3 Then anga3 += 360
                stangle = anga3 * Math.PI / 180
                endangle = anga1 * Math.PI / 180
            End If
            ' Puts the pair in order so DrawArc gets a rising sweep.
            If stangle > endangle Then endangle += 2 * Math.PI

            DrawArc(cen, rad, stangle, endangle)

        End If
    End Sub
    ''' <summary>
    ''' Draws an arc from explicit centre, radius and angles with no use of stored fields; the
    ''' glBegin/glEnd pair is always balanced, even when the sweep is too small to draw.
    ''' </summary>
    Public Sub DrawArc(ByVal center As Vector, ByVal _radius As Double, ByVal _StartAngle1 As Double, ByVal _EndAngle1 As Double)
        Gl.glBegin(Gl.GL_LINE_STRIP)
        If _StartAngle1 > _EndAngle1 Then _EndAngle1 += 2 * Math.PI
        Dim startpoint As Double
        Dim Pt1, Pt2 As Vector
        Dim segangle As Double = Math.Abs(_StartAngle1 - _EndAngle1) / segmentsayisi
        If segangle > 0.00001 Then


            ' Each step sends both ends of its segment into a line strip, so inner vertices repeat
            ' but the strip stays continuous.
            For ang As Double = _StartAngle1 To _EndAngle1 - segangle Step segangle
                startpoint = ang + segangle

                Pt1.X = center.X + _radius * Math.Cos(ang)
                Pt1.Y = center.Y + _radius * Math.Sin(ang)

                Pt2.X = center.X + _radius * Math.Cos(ang + segangle)
                Pt2.Y = center.Y + _radius * Math.Sin(ang + segangle)

                Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
                Gl.glVertex3f(Pt2.X, Pt2.Y, Pt2.Z)
            Next
            ' Closes any gap left by the loop between the last step and the exact end angle.
            Pt2.X = center.X + _radius * Math.Cos(startpoint)
            Pt2.Y = center.Y + _radius * Math.Sin(startpoint)

            Pt1.X = center.X + _radius * Math.Cos(_EndAngle1)
            Pt1.Y = center.Y + _radius * Math.Sin(_EndAngle1)

            Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
            Gl.glVertex3f(Pt2.X, Pt2.Y, Pt2.Z)

        End If
        Gl.glEnd()
    End Sub

    ''' <summary>
    ''' Wrapper that runs KesikliDraw with the arc's own line type, inheriting its change of
    ''' _EndAngle.
    ''' </summary>
    Public Sub kesiklicizgigenerate()

        KesikliDraw(MyLineType)
    End Sub

#Region "Fonksiyonlar"
    ''' <summary>
    ''' Live preview of a move: the arc is drawn once with Center shifted by dx, dy and dz, and
    ''' Center then goes back to the saved value.
    ''' </summary>
    Public Overrides Sub Move(dx As Double, dy As Double, dz As Double)

        ' The value saved here is written back after drawing so the stored geometry and display
        ' list do not change during the drag.
        Dim Tmpent As Vector = Center
        Center.X += dx
        Center.Y += dy
        Center.Z += dz
        drawalt()

        Center = Tmpent
    End Sub


    ''' <summary>
    ''' Commits the move to Center only; it calls neither regen nor BBoxupdate, so the caller must
    ''' refresh the list and box.
    ''' </summary>
    Public Overrides Sub MoveEnd(dx As Double, dy As Double, dz As Double)

        Center.X += dx
        Center.Y += dy
        Center.Z += dz

    End Sub

    ''' <summary>
    ''' Preview while a grip is dragged: grip 0 moves the centre, and grips 1, 2 and 3 replace the
    ''' start, middle or end point with rawcoord before refitting the arc through three points.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)


        ' A blank Arc holds a copy of the geometry so the draw helpers can run without changing
        ' this arc.
        Dim tmpArc As New Arc
        tmpArc.Center = Center
        tmpArc._Radius = _Radius
        tmpArc._StartAngle = _StartAngle
        tmpArc._EndAngle = _EndAngle
        Dim p1 = New Vector, p2 As New Vector, p3 As New Vector, cen = New Vector
        ' For grip 0 the three points are built around the cursor position; they are not used in
        ' that case, since grip 0 draws with DrawArc.
        If GripNo = 0 Then
            cen = rawcoord
        Else
            cen = tmpArc.Center
        End If
        p1.X = cen.X + tmpArc._Radius * Math.Cos(tmpArc._StartAngle)
        p1.Y = cen.Y + tmpArc._Radius * Math.Sin(tmpArc._StartAngle)

        ' With normalized angles the middle is the plain mean; the other branch covers a start
        ' above the end.
        If tmpArc._StartAngle < tmpArc._EndAngle Then
            p2.X = cen.X + tmpArc._Radius * Math.Cos((tmpArc._StartAngle + tmpArc._EndAngle) / 2)
            p2.Y = cen.Y + tmpArc._Radius * Math.Sin((tmpArc._StartAngle + tmpArc._EndAngle) / 2)
        Else
            ' Works out to (start + end)/2 + π; e.g. start 5 and end 1 give 6.1416, the middle of
            ' the sweep that wraps past 2π.
            Dim temp1 = (2 * Math.PI - tmpArc._StartAngle) / 2
            temp1 = tmpArc._StartAngle + temp1 + tmpArc._EndAngle / 2
            p2.X = cen.X + tmpArc._Radius * Math.Cos(temp1)
            p2.Y = cen.Y + tmpArc._Radius * Math.Sin(temp1)
        End If

        p3.X = cen.X + tmpArc._Radius * Math.Cos(tmpArc._EndAngle)
        p3.Y = cen.Y + tmpArc._Radius * Math.Sin(tmpArc._EndAngle)
        Select Case GripNo
            Case 0
                Dim gce = tmpArc.Center
                ' The centre grip keeps radius and angles and draws the same arc around the
                ' cursor.
                tmpArc.DrawArc(rawcoord, tmpArc._Radius, tmpArc._StartAngle, tmpArc._EndAngle)
            Case 1
                ' The cursor replaces the start point and the circle is refit through it, the old
                ' middle and the old end.
                tmpArc.draw3pArc(rawcoord, p2, p3)
            Case 2
                tmpArc.draw3pArc(p1, rawcoord, p3)
            Case 3
                tmpArc.draw3pArc(p1, p2, rawcoord)
        End Select
        tmpArc = Nothing
    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub
    ''' <summary>
    ''' Builds a tab-separated text line with layer name, centre, radius and both angles in degrees,
    ''' each after its own label string.
    ''' </summary>
    Public Overrides Function GetList() As String
        Return nesneBilgisi & printLayer & _Layer.Name & Chr(9) & printcenter & Center.ToString & Chr(9) & printradius & _Radius & Chr(9) _
            & printStartAngle & _StartAngle * 180 / Math.PI & Chr(9) & printEndAngle & _EndAngle * 180 / Math.PI & Chr(9)
    End Function

    ''' <summary>
    ''' Rotation preview: centre, start, middle and end are each offset from the pivot p1, passed to
    ''' H.Rotate_vector3D with EksenPt2 and Aci, then shifted back by p1, and the result is drawn
    ''' with DrawEkranda.
    ''' </summary>
    Public Overrides Sub Rotate(p1 As Vector, EksenPt2 As Vector, Aci As Double)
        Dim DonmusPt As Vector
        DonmusPt = Center - p1

        DonmusPt = H.Rotate_vector3D(DonmusPt, EksenPt2, Aci) + p1

        Dim Apt As New Vector

        Apt.X = Center.X + _Radius * Math.Cos(_StartAngle)
        Apt.Y = Center.Y + _Radius * Math.Sin(_StartAngle)

        Dim Mpt As New Vector
        Dim Bpt As New Vector

        If _StartAngle < _EndAngle Then
            Mpt.X = Center.X + _Radius * Math.Cos((_StartAngle + _EndAngle) / 2)
            Mpt.Y = Center.Y + _Radius * Math.Sin((_StartAngle + _EndAngle) / 2)
        Else
            Dim temp1 = (2 * Math.PI - _StartAngle) / 2
            temp1 = _StartAngle + temp1 + _EndAngle / 2
            Mpt.X = Center.X + _Radius * Math.Cos(temp1)
            Mpt.Y = Center.Y + _Radius * Math.Sin(temp1)
        End If

        Bpt.X = Center.X + _Radius * Math.Cos(_EndAngle)
        Bpt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)

        ' Rotating the three arc points as well as the centre keeps their direction of travel,
        ' which the cross-product test below reads.
        Apt = H.Rotate_vector3D(Apt - p1, EksenPt2, Aci) + p1
        Mpt = H.Rotate_vector3D(Mpt - p1, EksenPt2, Aci) + p1
        Bpt = H.Rotate_vector3D(Bpt - p1, EksenPt2, Aci) + p1


        Dim v1 As Vector = DonmusPt
        ' Vectors from the middle to the end and to the start; the Z sign of their cross product
        ' tells which way round the points now run.
        Dim v2 As Vector = (Bpt - Mpt).norm
        Dim v3 As Vector = (Apt - Mpt).norm
        Dim saatyonu = False
        Dim cros = v2.crossProduct(v2, v3)
        If cros.Z < 0 Then
            saatyonu = True
        End If
        Dim x As New Vector(1, 0, 0)

        Dim bas, son As Double
        ' Angle of the rotated start seen from the rotated centre: the arccosine of its dot
        ' product with the unit X axis gives 0 to π.
        Dim bas1 = (Apt - v1).norm
        bas = Math.Acos(x.dot_product(x, bas1))
        ' Reflects the angle for points below the centre so the result covers 0 to 2π; direction
        ' (0,-1) gives π/2, then 3π/2.
        If bas1.Y < 0 Then bas = 2 * Math.PI - bas
        Dim son1 = (Bpt - v1).norm
        son = Math.Acos(x.dot_product(x, son1))
        If son1.Y < 0 Then son = 2 * Math.PI - son
        ' A negative Z swaps the two angles so the drawn sweep still runs from the smaller-index
        ' side counter-clockwise.
        If saatyonu Then
            Dim ter = bas
            bas = son
            son = ter
        End If

        DrawEkranda(DonmusPt, bas, son)

    End Sub
    ''' <summary>
    ''' Same calculation as Rotate, but the new centre and angles are stored and the box and display
    ''' list are rebuilt.
    ''' </summary>
    Public Overrides Sub RotateEnd(p1 As Vector, EksenPt2 As Vector, Aci As Double)

        Dim x As New Vector(1, 0, 0)
        Dim DonmusPt As Vector
        DonmusPt = Center - p1

        DonmusPt = H.Rotate_vector3D(DonmusPt, EksenPt2, Aci) + p1

        Dim Apt As New Vector

        Apt.X = Center.X + _Radius * Math.Cos(_StartAngle)
        Apt.Y = Center.Y + _Radius * Math.Sin(_StartAngle)

        Dim Mpt, Bpt As New Vector

        If _StartAngle < _EndAngle Then
            Mpt.X = Center.X + _Radius * Math.Cos((_StartAngle + _EndAngle) / 2)
            Mpt.Y = Center.Y + _Radius * Math.Sin((_StartAngle + _EndAngle) / 2)
        Else
            Dim temp1 = (2 * Math.PI - _StartAngle) / 2
            temp1 = _StartAngle + temp1 + _EndAngle / 2
            Mpt.X = Center.X + _Radius * Math.Cos(temp1)
            Mpt.Y = Center.Y + _Radius * Math.Sin(temp1)
        End If

        Bpt.X = Center.X + _Radius * Math.Cos(_EndAngle)
        Bpt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
        Apt = H.Rotate_vector3D(Apt - p1, EksenPt2, Aci) + p1
        Mpt = H.Rotate_vector3D(Mpt - p1, EksenPt2, Aci) + p1
        Bpt = H.Rotate_vector3D(Bpt - p1, EksenPt2, Aci) + p1
        ' Center must be set before the angles below, since they are measured from it.
        Center = DonmusPt

        Dim v2 As Vector = (Bpt - Mpt).norm
        Dim v3 As Vector = (Apt - Mpt).norm
        Dim saatyonu = False
        Dim cros = v2.crossProduct(v2, v3)
        If cros.Z < 0 Then
            saatyonu = True
        End If
        Dim x1 As New Vector(1, 0, 0)

        Dim bas, son As Double
        Dim bas1 = (Apt - Center).norm
        bas = Math.Acos(x1.dot_product(x1, bas1))
        If bas1.Y < 0 Then bas = 2 * Math.PI - bas
        Dim son1 = (Bpt - Center).norm
        son = Math.Acos(x1.dot_product(x1, son1))
        If son1.Y < 0 Then son = 2 * Math.PI - son
        If saatyonu Then
            Dim ter = bas
            bas = son
            son = ter
        End If
        ' The angles lie in 0 to 2π here; regen then adds 2π to the end if it came out smaller
        ' than the start.
        _StartAngle = bas
        _EndAngle = son

        Center = DonmusPt
        BBoxupdate()
        regen()

    End Sub

    ''' <summary>
    ''' Mirror preview: the centre and, when TypeAlt is 2, the start, middle and end points are
    ''' reflected across the line through p1 and p2, and the result is drawn with DrawEkranda.
    ''' </summary>
    Public Overrides Sub Mirror(p1 As Vector, p2 As Vector)

        Dim Nokta As Vector
        Nokta = Center
        ' u is the projection factor of the point onto the line, its dot product with (p2 - p1)
        ' over |p2 - p1|²; p1 and p2 must differ or the divisor is zero.
        Dim u As Double = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        ' Foot of the perpendicular from the point onto the line, at p1 + u(p2 - p1).
        Dim PtOnLine As New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
        Dim dist = (Nokta - PtOnLine).norm2
        Dim yon As Vector = (PtOnLine - Nokta).norm
        Dim MirroredPoint As New Vector
        ' Steps the same distance past the foot to reflect the point; with line p1 (0,0) to p2
        ' (1,0) and centre (2,3), the foot is (2,0) and the mirror image is (2,-3).
        MirroredPoint = PtOnLine + yon * (dist)

        Dim Apt As New Vector
        Dim Mpt, Bpt As New Vector
        Dim bas, son As Double
        ' Only when TypeAlt is 2 are the arc points mirrored and new angles found; otherwise bas
        ' and son stay 0 and DrawEkranda draws nothing.
        If TypeAlt = 2 Then
            Apt.X = Center.X + _Radius * Math.Cos(_StartAngle)
            Apt.Y = Center.Y + _Radius * Math.Sin(_StartAngle)


            If _StartAngle < _EndAngle Then
                Mpt.X = Center.X + _Radius * Math.Cos((_StartAngle + _EndAngle) / 2)
                Mpt.Y = Center.Y + _Radius * Math.Sin((_StartAngle + _EndAngle) / 2)
            Else
                Dim temp1 = (2 * Math.PI - _StartAngle) / 2
                temp1 = _StartAngle + temp1 + _EndAngle / 2
                Mpt.X = Center.X + _Radius * Math.Cos(temp1)
                Mpt.Y = Center.Y + _Radius * Math.Sin(temp1)
            End If

            Bpt.X = Center.X + _Radius * Math.Cos(_EndAngle)
            Bpt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
            '**************************************
            Nokta = Apt
            ' Same reflection as for the centre, applied in turn to start, middle and end.
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Apt = PtOnLine + yon * (dist)
            '**************************************
            Nokta = Mpt
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Mpt = PtOnLine + yon * (dist)
            '**************************************
            Nokta = Bpt
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Bpt = PtOnLine + yon * (dist)
            '**************************************
            Dim v2 As Vector = (Bpt - Mpt).norm
            ' Reflection reverses the turning direction, and the cross-product test below catches
            ' that and swaps start and end.
            Dim v3 As Vector = (Apt - Mpt).norm
            Dim saatyonu = False
            Dim cros = v2.crossProduct(v2, v3)
            If cros.Z < 0 Then
                saatyonu = True
            End If
            Dim x As New Vector(1, 0, 0)
            ' Angles are measured from the mirrored centre, with the same arccosine and lower-half
            ' correction as in Rotate.
            Dim bas1 = (Apt - MirroredPoint).norm
            bas = Math.Acos(x.dot_product(x, bas1))
            If bas1.Y < 0 Then bas = 2 * Math.PI - bas
            Dim son1 = (Bpt - MirroredPoint).norm
            son = Math.Acos(x.dot_product(x, son1))
            If son1.Y < 0 Then son = 2 * Math.PI - son
            If saatyonu Then
                Dim ter = bas
                bas = son
                son = ter
            End If
        End If

        DrawEkranda(MirroredPoint, bas, son)

    End Sub

    ''' <summary>
    ''' Commits the mirror: with TypeAlt 2 new angles are stored, and in every case Center moves to
    ''' its reflection before the box and display list are rebuilt.
    ''' </summary>
    Public Overrides Sub MirrorEnd(p1 As Vector, p2 As Vector)

        Dim Nokta As Vector
        Nokta = Center
        Dim u As Double = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim PtOnLine As New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
        Dim dist = (Nokta - PtOnLine).norm2
        Dim yon As Vector = (PtOnLine - Nokta).norm
        Dim MirroredPoint As New Vector
        MirroredPoint = PtOnLine + yon * (dist)

        Dim Apt As New Vector
        Dim Mpt, Bpt As New Vector
        Dim bas, son As Double
        ' For other TypeAlt values only the centre is reflected and the angles stay, so the arc
        ' keeps its facing.
        If TypeAlt = 2 Then
            Apt.X = Center.X + _Radius * Math.Cos(_StartAngle)
            Apt.Y = Center.Y + _Radius * Math.Sin(_StartAngle)


            If _StartAngle < _EndAngle Then
                Mpt.X = Center.X + _Radius * Math.Cos((_StartAngle + _EndAngle) / 2)
                Mpt.Y = Center.Y + _Radius * Math.Sin((_StartAngle + _EndAngle) / 2)
            Else
                Dim temp1 = (2 * Math.PI - _StartAngle) / 2
                temp1 = _StartAngle + temp1 + _EndAngle / 2
                Mpt.X = Center.X + _Radius * Math.Cos(temp1)
                Mpt.Y = Center.Y + _Radius * Math.Sin(temp1)
            End If

            Bpt.X = Center.X + _Radius * Math.Cos(_EndAngle)
            Bpt.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
            '******************************
            Nokta = Apt
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Apt = PtOnLine + yon * (dist)
            '**************************************
            Nokta = Mpt
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Mpt = PtOnLine + yon * (dist)
            '**************************************
            Nokta = Bpt
            u = ((Nokta.X - p1.X) * (p2.X - p1.X) + (Nokta.Y - p1.Y) * (p2.Y - p1.Y) + (Nokta.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            PtOnLine = New Vector(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y), p1.Z + u * (p2.Z - p1.Z))
            dist = (Nokta - PtOnLine).norm2
            yon = (PtOnLine - Nokta).norm
            Bpt = PtOnLine + yon * (dist)
            '**************************************

            Dim v2 As Vector = (Bpt - Mpt).norm
            Dim v3 As Vector = (Apt - Mpt).norm
            Dim saatyonu = False
            Dim cros = v2.crossProduct(v2, v3)
            If cros.Z < 0 Then
                saatyonu = True
            End If
            Dim x As New Vector(1, 0, 0)
            Dim bas1 = (Apt - MirroredPoint).norm
            bas = Math.Acos(x.dot_product(x, bas1))
            If bas1.Y < 0 Then bas = 2 * Math.PI - bas
            Dim son1 = (Bpt - MirroredPoint).norm
            son = Math.Acos(x.dot_product(x, son1))
            If son1.Y < 0 Then son = 2 * Math.PI - son
            If saatyonu Then
                Dim ter = bas
                bas = son
                son = ter
            End If
            ' Stored in 0 to 2π; regen restores end above start.
            _StartAngle = bas
            _EndAngle = son

        End If
        Center = MirroredPoint
        BBoxupdate()
        regen()

    End Sub

    ''' <summary>
    ''' Scales about p1: each axis of the centre's offset from p1 is multiplied by that axis of
    ''' sFactor, and the radius uses sFactor.X only.
    ''' </summary>
    Public Overrides Sub ScaleEnd(p1 As Vector, sFactor As Vector)
        Dim yon1 As Vector = Center - p1
        yon1 = yon1.norm
        ' Unit direction times its length rebuilds the offset with each axis scaled; p1 at the
        ' origin, centre (2,0) and factor (3,3,3) give a new centre (6,0).
        Dim newCenterpt As Vector = p1 + (Center - p1).Lenght * New Vector(yon1.X * sFactor.X, yon1.Y * sFactor.Y, yon1.Z * sFactor.Z)
        Dim ent = Center
        Dim _radius1 = _Radius
        Center = newCenterpt
        ' Uneven factors still give a circle, sized by the X factor alone; e.g. factor (3,1,1) on
        ' radius 2 gives radius 6.
        _radius1 *= sFactor.X
        _Radius = _radius1
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Draws one grip as a 5-pixel red point: 1 is the centre, 2 the start point and 3 the end
    ''' point; other numbers draw nothing.
    ''' </summary>
    Public Sub gripDraw(ByVal gripno As Integer)
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Select Case gripno
            Case 1
                Gl.glVertex3f(Center.X, Center.Y, Center.Z)
            Case 2
                Dim newP = Center + New Vector(_Radius * Math.Cos(_StartAngle), _Radius * Math.Sin(_StartAngle), 0)
                Gl.glVertex3f(newP.X, newP.Y, newP.Z)
            Case 3
                Dim newP = Center + New Vector(_Radius * Math.Cos(_EndAngle), _Radius * Math.Sin(_EndAngle), 0)
                Gl.glVertex3f(newP.X, newP.Y, newP.Z)
        End Select

        Gl.glEnd()
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies fields one by one, so reference-type members such as the layer and
    ''' line type objects are shared, and the ID value is copied too.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = DirectCast(Me.MemberwiseClone, Arc)
    End Sub
    Public Overrides Sub EkrandaCizim(PolyPoints() As PolylineVertex, newMousePt As Vector)
    End Sub

    ''' <summary>
    ''' Passes the arc with its layer and line weight to H.updateLinewieghtALL, then recompiles the
    ''' display list so the drawing picks up the result.
    ''' </summary>
    Public Overrides Sub LineWeightUpdate()
        H.updateLinewieghtALL(Me, Me._Layer, Me._LineWeight)
        regen()
    End Sub
    ''' <summary>
    ''' Draws the arc with GDI+ for printing: world points are scaled by scale1, shifted by Panpt
    ''' and have Y negated because screen Y grows downward.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, pen1 As Pen, Panpt As Vector, scale1 As Vector)
        Dim Gx, Gy As Single

        Dim Pt2 As Vector
        Dim cizimNoktalari As New System.Collections.Generic.List(Of PointF)


        Dim angle As Double
        Dim _StartAngle1 As Double = _StartAngle
        Dim _EndAngle1 As Double = _EndAngle

        ' Works on local copies so printing never changes the stored angles, unlike KesikliDraw.
        If _StartAngle1 > _EndAngle1 Then
            _EndAngle1 += 2 * Math.PI
        End If
        angle = (_EndAngle1 - _StartAngle1) / (segmentsayisi)
        Dim startpoint As Double
        ' Arcs of near-zero sweep are skipped entirely when printing.
        If angle > 0.00001 Then
            ' Solid line type: every point goes into one list that is stroked or filled in a
            ' single call.
            If MyLineType.segments.Count = 0 Then

                For ang As Double = _StartAngle1 To _EndAngle1 Step angle

                    Pt2.X = Center.X + _Radius * Math.Cos(ang)
                    Pt2.Y = Center.Y + _Radius * Math.Sin(ang)
                    Gx = Pt2.X * scale1.X - Panpt.X
                    Gy = Pt2.Y * scale1.Y - Panpt.Y
                    ' Example: point (10,5) with scale (2,2) and pan (4,3) becomes screen (16,-7).
                    cizimNoktalari.Add(New PointF(Gx, -Gy))
                Next

                Pt2.X = Center.X + _Radius * Math.Cos(_EndAngle1)
                Pt2.Y = Center.Y + _Radius * Math.Sin(_EndAngle1)
                Gx = Pt2.X * scale1.X - Panpt.X
                Gy = Pt2.Y * scale1.Y - Panpt.Y
                cizimNoktalari.Add(New PointF(Gx, -Gy))

                ' The start point added again closes the outline along the chord for the border
                ' drawn with DrawLines.
                If _Filled Then
                    Pt2.X = Center.X + _Radius * Math.Cos(_StartAngle1)
                    Pt2.Y = Center.Y + _Radius * Math.Sin(_StartAngle1)
                    Gx = Pt2.X * scale1.X - Panpt.X
                    Gy = Pt2.Y * scale1.Y - Panpt.Y
                    cizimNoktalari.Add(New PointF(Gx, -Gy))
                End If
                Dim dizicizimNoktalari As System.Drawing.PointF()
                dizicizimNoktalari = cizimNoktalari.ToArray()

                If _Filled = False Then
                    Gr.DrawLines(pen1, dizicizimNoktalari)
                Else
                    ' The fill colour follows ResolvedFillColor, not c0, so printing does not
                    ' depend on regen having run.
                    Dim usedFill = ResolvedFillColor()
                    Dim FillColor1 = System.Drawing.Color.FromArgb(usedFill.R, usedFill.G, usedFill.B)
                    Dim polyBrush As New SolidBrush(FillColor1)


                    Gr.FillPolygon(polyBrush, dizicizimNoktalari)
                    ' The brush is disposed right after use so no GDI handle stays open per
                    ' printed arc.
                    polyBrush.Dispose()
                    If _Border = True Then

                        Gr.DrawLines(pen1, dizicizimNoktalari)
                    End If

                End If
            Else
                ' Dashed line type: the fill, if any, is drawn first and the dashed outline over
                ' it, chord by chord.
                Dim ltscale As Double = LinetypeScale * MyLineType.LineTypeScale
                If ltscale = 0 Then
                    ltscale = 1
                End If
                If _Filled Then

                    For ang As Double = _StartAngle1 To _EndAngle1 - angle Step angle

                        Pt2.X = Center.X + _Radius * Math.Cos(ang)
                        Pt2.Y = Center.Y + _Radius * Math.Sin(ang)
                        Gx = Pt2.X * scale1.X - Panpt.X
                        Gy = Pt2.Y * scale1.Y - Panpt.Y
                        cizimNoktalari.Add(New PointF(Gx, -Gy))
                    Next

                    Pt2.X = Center.X + _Radius * Math.Cos(_EndAngle1)
                    Pt2.Y = Center.Y + _Radius * Math.Sin(_EndAngle1)
                    Gx = Pt2.X * scale1.X - Panpt.X
                    Gy = Pt2.Y * scale1.Y - Panpt.Y
                    cizimNoktalari.Add(New PointF(Gx, -Gy))


                    Dim dizicizimNoktalari As System.Drawing.PointF()
                    dizicizimNoktalari = cizimNoktalari.ToArray()


                    Dim usedFill = ResolvedFillColor()
                    Dim FillColor1 = System.Drawing.Color.FromArgb(usedFill.R, usedFill.G, usedFill.B)
                    Dim polyBrush As New SolidBrush(FillColor1)
                    Gr.FillPolygon(polyBrush, dizicizimNoktalari)
                    polyBrush.Dispose()


                End If
                ' Pattern counters are reset before the dashed loop, as in KesikliDraw.
                bwk = 1
                bwl = 0
                Dim Pt1 As Vector
                bwk = 1
                bwl = 0
                ' Same end-one-step-early loop as KesikliDraw, drawing each chord with
                ' drawEntityKesikliLinet1t1 under the same scale and pan.
                For ang As Double = _StartAngle1 To _EndAngle1 - angle Step angle
                    startpoint = ang + angle
                    Pt1.X = Center.X + _Radius * Math.Cos(ang)
                    Pt1.Y = Center.Y + _Radius * Math.Sin(ang)
                    Pt2.X = Center.X + _Radius * Math.Cos(ang + angle)
                    Pt2.Y = Center.Y + _Radius * Math.Sin(ang + angle)
                    drawEntityKesikliLinet1t1(Pt1, Pt2, MyLineType, ltscale, Gr, pen1, Panpt, scale1)
                Next
                Pt2.X = Center.X + _Radius * Math.Cos(startpoint)
                Pt2.Y = Center.Y + _Radius * Math.Sin(startpoint)

                Pt1.X = Center.X + _Radius * Math.Cos(_EndAngle)
                Pt1.Y = Center.Y + _Radius * Math.Sin(_EndAngle)
                drawEntityKesikliLinet1t1(Pt1, Pt2, MyLineType, ltscale, Gr, pen1, Panpt, scale1)

                ' Filled arcs also get a dashed chord from start to end so the printed outline is
                ' closed.
                If _Filled = True Then
                    Pt2.X = Center.X + _Radius * Math.Cos(_EndAngle1)
                    Pt2.Y = Center.Y + _Radius * Math.Sin(_EndAngle1)
                    Pt1.X = Center.X + _Radius * Math.Cos(_StartAngle1)
                    Pt1.Y = Center.Y + _Radius * Math.Sin(_StartAngle1)
                    drawEntityKesikliLinet1t1(Pt1, Pt2, MyLineType, ltscale, Gr, pen1, Panpt, scale1)
                End If
            End If
        End If
        cizimNoktalari = Nothing
    End Sub


    ''' <summary>
    ''' Colour order for print fills: a fill at an index other than 0 or 256 first, then an entity
    ''' colour at such an index or with true colour, and last the layer colour.
    ''' </summary>
    Private Function ResolvedFillColor() As AciColor
        If _Fillcolor.Index <> 0 And _Fillcolor.Index <> 256 Then Return _Fillcolor
        If (_Color.Index <> 0 And _Color.Index <> 256) Or _Color.UseTrueColor Then Return _Color
        Return _Layer.color
    End Function

    ''' <summary>
    ''' Gives the shared properties in a fixed order: colour index, layer, line type, line-type
    ''' scale and line weight; SetProperties reads the same positions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim sablon = New ArrayList

        sablon.Add(_Color.Index)
        sablon.Add(Layer)
        sablon.Add(MyLineType)
        sablon.Add(LinetypeScale)
        sablon.Add(_LineWeight)
        Prop = sablon
    End Sub
    ''' <summary>
    ''' Each slot is written only when its text differs from EntityOrhanVar.EF, so a caller can
    ''' leave a property unchanged by passing that value at its position.
    ''' </summary>
    Public Overrides Sub SetProperties(Prop As ArrayList)
        If Prop(0).ToString <> EntityOrhanVar.EF Then _Color.Index = CShort(Prop(0))
        If Prop(1).ToString <> EntityOrhanVar.EF Then Layer = Prop(1)
        If Prop(2).ToString <> EntityOrhanVar.EF Then MyLineType = Prop(2)
        If Prop(3).ToString <> EntityOrhanVar.EF Then LinetypeScale = Prop(3)
        If Prop(4).ToString <> EntityOrhanVar.EF Then _LineWeight = Prop(4)
    End Sub
    ''' <summary>
    ''' Fills p1, p2 and p3 with the start, middle and end points of circ1 in X and Y only; their Z
    ''' values are left as they were.
    ''' </summary>
    Public Sub Find3pFromCircle(circ1 As Arc, ByRef p1 As Vector, ByRef p2 As Vector, ByRef p3 As Vector)
        p1.X = circ1.Center.X + circ1._Radius * Math.Cos(circ1._StartAngle)
        p1.Y = circ1.Center.Y + circ1._Radius * Math.Sin(circ1._StartAngle)
        ' The middle point uses the plain mean for a rising sweep and the wrap-around form, (start
        ' + end)/2 + π, otherwise.
        If circ1._StartAngle < circ1._EndAngle Then
            p2.X = circ1.Center.X + circ1._Radius * Math.Cos((circ1._StartAngle + circ1._EndAngle) / 2)
            p2.Y = circ1.Center.Y + circ1._Radius * Math.Sin((circ1._StartAngle + circ1._EndAngle) / 2)
        Else
            Dim temp1 = (2 * Math.PI - circ1._StartAngle) / 2
            temp1 = circ1._StartAngle + temp1 + circ1._EndAngle / 2
            p2.X = circ1.Center.X + circ1._Radius * Math.Cos(temp1)
            p2.Y = circ1.Center.Y + circ1._Radius * Math.Sin(temp1)
        End If
        p3.X = circ1.Center.X + circ1._Radius * Math.Cos(circ1._EndAngle)
        p3.Y = circ1.Center.Y + circ1._Radius * Math.Sin(circ1._EndAngle)
    End Sub
    ''' <summary>
    ''' Fits this arc through three points in order and stores the resulting centre, radius and
    ''' angles; Start_X, Start_Y, End_X and End_Y depend on it.
    ''' </summary>
    Public Sub FindCircleFrom3p(p1 As Vector, p2 As Vector, p3 As Vector)
        Dim cen As New Vector(0, 0, 0)
        Dim rad As Double

        ' FindCircle_3Point reports success and fills cen and rad by reference; when it fails the
        ' arc is left exactly as it was.
        Dim FindCircleSuccessful = FindCircle_3Point(p1, p2, p3, cen, rad)


        Dim vektor1 As Vector
        Dim vektor2 As Vector

        If FindCircleSuccessful Then
            vektor1 = (p2 - p1).norm
            vektor2 = (p3 - p1).norm
            Dim saatyonu = False
            Dim cros = vektor1.crossProduct(vektor1, vektor2)

            ' A negative Z of the cross product of p1→p2 and p1→p3 marks the reverse order, and
            ' start and end are swapped below.
            If cros.Z < 0 Then
                saatyonu = True
            End If

            Dim anga1 = acilaracı(New Vector(1, 0, 0), (p1 - cen).norm)
            Dim anga2 = acilaracı(New Vector(1, 0, 0), (p2 - cen).norm)
            Dim anga3 = acilaracı(New Vector(1, 0, 0), (p3 - cen).norm)

            Dim stangle As Double
            Dim endangle As Double
            ' Forward order: anga1 300 and anga3 60 become start 300° and end 420°, that is 5.2360
            ' and 7.3304 rad.
            If saatyonu = False Then
                If anga1 > anga3 Then
                    anga3 += 360
                End If
                stangle = anga1 * Math.PI / 180
                endangle = anga3 * Math.PI / 180
            Else
                If anga1 > anga3 Then anga3 += 360
                stangle = anga3 * Math.PI / 180
                endangle = anga1 * Math.PI / 180
            End If
            If stangle > endangle Then endangle += 2 * Math.PI
            ' All four fields are set before regen so the display list and box are built from one
            ' consistent geometry.
            _Radius = rad
            Me.Center = cen
            _StartAngle = stangle
            _EndAngle = endangle
            regen()
            BBoxupdate()


        End If

    End Sub
#End Region

End Class
