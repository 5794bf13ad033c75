Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl

''' <summary>
''' An ellipse or elliptical arc, Type 45. m_MajorAxisPt is the whole major axis as a vector from
''' one end to the other, so the semi-major axis is half its length; Ratio is the semi-minor axis
''' over that whole length (half the DXF ratio). m_startAngle and m_endAngle are parameter angles in
''' radians, counter-clockwise from the major axis. vertexler holds the drawn points from index 1;
''' index 0 repeats the first. Grip 0 is the centre, 1 and 2 the major axis ends, 3 and 4 the minor.
''' </summary>
Public Class Ellipse
    Inherits Entity
    ''' <summary>
    ''' Each change of the centre, whether by MoveEnd, grip 0, RotateEnd, MirrorEnd or ScaleEnd, is
    ''' followed by regenVertex, because vertexler holds absolute points and does not follow
    ''' m_center by itself.
    ''' </summary>
    Public m_center As Vector
    Public m_MajorAxisPt As Vector
    ''' <summary>
    ''' With a 10-unit major axis and Ratio 0.3, the semi-major axis a is 5 and the semi-minor axis
    ''' b is 0.3 × 10 = 3.
    ''' </summary>
    Public Ratio As Double
    Public m_startAngle As Double
    ''' <summary>
    ''' With m_startAngle at 0, this default gives a sweep of 2π, so a new ellipse is a full turn
    ''' and regenVertex marks it closed.
    ''' </summary>
    Public m_endAngle As Double = 2 * Math.PI
    Public vertexler() As Vector
    ''' <summary>
    ''' Only regenVertex sets this, from the sweep. MirrorEnd reads it to leave the angles of a full
    ''' ellipse untouched.
    ''' </summary>
    Public _Closed As Boolean
    Public _Border As Boolean
    Public _Filled As Boolean
    Public _Fillcolor As AciColor = New AciColor(256)

#Region "PropGrid"
    <DisplayName("Center X"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_X As Double
        Get
            ' Only the displayed value is rounded to 4 places; the setter stores the exact value,
            ' and Yenile then rebuilds the vertices, the box and the display list.
            Return Math.Round(m_center.X, 4)
        End Get
        Set(value As Double)
            m_center.X = value
            Yenile()
        End Set
    End Property
    <DisplayName("Center Y"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_Y As Double
        Get
            Return Math.Round(m_center.Y, 4)
        End Get
        Set(value As Double)
            m_center.Y = value
            Yenile()
        End Set
    End Property
    <DisplayName("Major radius"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property MajorRadius As Double
        Get
            Return Math.Round(m_MajorAxisPt.norm2 / 2, 4)
        End Get
        Set(value As Double)
            If value <= 0 Then Exit Property
            ' The minor axis is read before the major axis changes, so its length survives. For a
            ' = 5 and b = 3 (axis 10, Ratio 0.3), setting 6 gives an axis of 12 and Ratio 3/12 =
            ' 0.25, so b stays 3.
            Dim b As Double = KucukYariEksen()
            m_MajorAxisPt = m_MajorAxisPt.norm * (2 * value)
            Ratio = b / (2 * value)
            Yenile()
        End Set
    End Property
    <DisplayName("Minor radius"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property MinorRadius As Double
        Get
            Return Math.Round(KucukYariEksen(), 4)
        End Get
        Set(value As Double)
            If m_MajorAxisPt.norm2 = 0 Then Exit Property
            ' Ratio is divided by the whole axis length so that b comes out equal to value. With a
            ' 10-unit axis, a value of 4 gives Ratio 0.4. A zero-length axis is ignored because
            ' that division would have no meaning.
            Ratio = value / m_MajorAxisPt.norm2
            Yenile()
        End Set
    End Property
    <DisplayName("Start Angle"), Category("Geometry Angle"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property StartAngleProp As Double
        Get
            Return Math.Round(m_startAngle * 180 / Math.PI, 4)
        End Get
        Set(value As Double)
            ' Stored in radians with no wrapping. Tarama folds any range into one turn when the
            ' vertices are built.
            m_startAngle = value * Math.PI / 180
            Yenile()
        End Set
    End Property
    <DisplayName("End Angle"), Category("Geometry Angle"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property EndAngleProp As Double
        Get
            Return Math.Round(m_endAngle * 180 / Math.PI, 4)
        End Get
        Set(value As Double)
            m_endAngle = value * Math.PI / 180
            Yenile()
        End Set
    End Property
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
    <DisplayName("Fill color"), Category("General Polygon"), Description("Fill color"), Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property FillColor As AciColor
        Get
            ' Reading the fill colour also sets SecilenLayerColor to the colour DolguRengi
            ' resolves for _Fillcolor.
            SecilenLayerColor = DolguRengi(_Fillcolor)
            Return _Fillcolor
        End Get
        Set(value As AciColor)
            _Fillcolor = value
            regen()
        End Set
    End Property
#End Region

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Callers pass the drawing sub-mode as TypeAlt; the Type is always 45.
    ''' </summary>
    Public Sub New(ByVal center As Vector, ByVal startAngle As Double, ByVal endAngle As Double, ByVal MajorAxisPt As Vector, ByVal Ratio As Double, ByVal TypeAlt As Integer, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = EntityType.Ellipse
        Me.TypeAlt = TypeAlt
        Me.ID = ID
        m_center = center
        m_startAngle = startAngle
        m_endAngle = endAngle
        m_MajorAxisPt = MajorAxisPt
        Me.Ratio = Ratio
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        ' regenVertex must run before BBoxupdate, because the box is measured from vertexler.
        ' regen then compiles the display list under ID before the entity is added to the
        ' collection.
        regenVertex()
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    Private Function KucukYariEksen() As Double
        ' This is b, the semi-minor axis: Ratio times the whole major axis length.
        Return Ratio * m_MajorAxisPt.norm2
    End Function
    Private Sub Yenile()
        ' The steps run in this order because the box and the display list are both built from the
        ' fresh vertexler.
        regenVertex()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Point of parameter t on the ellipse centred at merkez.
    ''' </summary>
    Public Function EllipsePoint(ByVal merkez As Vector, ByVal t As Double) As Vector
        ' u is the unit major axis and (−u.Y, u.X) is u turned a quarter counter-clockwise, so the
        ' point is merkez + a·cos t·u + b·sin t·(−u.Y, u.X). Z comes from merkez alone. With u =
        ' (1,0), a = 5, b = 3 and t = π/2, the point is 3 above merkez.
        Dim u As Vector = m_MajorAxisPt.norm
        Dim a As Double = m_MajorAxisPt.norm2 / 2, b As Double = KucukYariEksen()
        Return New Vector(merkez.X + a * Math.Cos(t) * u.X - b * Math.Sin(t) * u.Y, merkez.Y + a * Math.Cos(t) * u.Y + b * Math.Sin(t) * u.X, merkez.Z)
    End Function
    ''' <summary>
    ''' Sweep from m_startAngle counter-clockwise to m_endAngle; equal angles mean a full turn.
    ''' </summary>
    Private Function Tarama() As Double
        ' The loops bring s into (0, 2π] with a 1e-10 tolerance. Start 5.5 and end 0.5 gives −5 +
        ' 2π ≈ 1.283; start 0 and end 7 gives 7 − 2π ≈ 0.717; equal angles give 2π.
        Dim s As Double = m_endAngle - m_startAngle
        While s <= 0.0000000001
            s += 2 * Math.PI
        End While
        While s > 2 * Math.PI + 0.0000000001
            s -= 2 * Math.PI
        End While
        Return s
    End Function
    ''' <summary>
    ''' Rebuilds vertexler: 2 × segmentsayisi points for a full turn, fewer for a shorter arc.
    ''' </summary>
    Public Sub regenVertex()
        Dim s As Double = Tarama()
        ' The segment count scales with the sweep and is never below 8. With segmentsayisi 36, a
        ' half turn gives ceil(72 × 0.5) = 36 and a quarter turn gives 18.
        Dim n As Integer = Math.Max(8, CInt(Math.Ceiling(2 * Math.Max(segmentsayisi, 8) * s / (2 * Math.PI))))
        ' The indices run 0..n+1. The loop fills 1..n+1 with n+1 points, from the start angle to
        ' start plus sweep, so on a full turn the last point lands on the first.
        ReDim vertexler(n + 1)
        For i As Integer = 0 To n
            vertexler(i + 1) = EllipsePoint(m_center, m_startAngle + s * i / n)
        Next
        vertexler(0) = vertexler(1)
        ' The sweep counts as a full turn within 1e-6 of 2π.
        _Closed = s >= 2 * Math.PI - 0.000001
    End Sub
    ''' <summary>
    ''' The list skips the duplicate at index 0 and shifts every point by kaydir. Move uses this to
    ''' preview a displacement without changing the ellipse.
    ''' </summary>
    Private Function Noktalar(ByVal kaydir As Vector) As List(Of Vector)
        If vertexler Is Nothing Then regenVertex()
        Dim pts As New List(Of Vector)
        For i As Integer = 1 To vertexler.Count - 1
            pts.Add(vertexler(i) + kaydir)
        Next
        Return pts
    End Function

    Public Overrides Sub BBoxupdate()
        If vertexler Is Nothing Then regenVertex()
        ' The box comes from the drawn points, not the analytic extremes, so it can fall slightly
        ' inside the curve between vertices. The minimum of 0.01 keeps a degenerate ellipse with a
        ' box.
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        For i As Integer = 1 To vertexler.Count - 1
            minX = Math.Min(minX, vertexler(i).X) : maxX = Math.Max(maxX, vertexler(i).X)
            minY = Math.Min(minY, vertexler(i).Y) : maxY = Math.Max(maxY, vertexler(i).Y)
        Next
        BOundingBox.X = minX
        BOundingBox.Y = minY
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
    End Sub
    Public Overrides Sub regen()
        regenVertex()
        ' Copies made for previews carry ID 0. They get fresh vertices but never a display list,
        ' so they cannot overwrite the original's.
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    Public Overrides Sub Draw()
        If ID <> 0 Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub
    ''' <summary>
    ''' An elliptical arc that is filled is closed by its chord.
    ''' </summary>
    Public Overrides Sub drawalt()
        ' An unfilled ellipse is drawn as an open strip, and a full turn still closes because its
        ' first and last points coincide.
        DolguluCiz(Noktalar(New Vector), _Filled, _Border, _Fillcolor, False)
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ' This is a rubber-band preview only. A plain line strip is drawn at the offset with no
        ' line type or fill, and the ellipse is not changed until MoveEnd.
        Dim pts As List(Of Vector) = Noktalar(New Vector(dx, dy, dz))
        Gl.glBegin(Gl.GL_LINE_STRIP)
        For Each v As Vector In pts
            Gl.glVertex3d(v.X, v.Y, v.Z)
        Next
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        m_center += New Vector(dx, dy, dz)
        regenVertex()
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        ' The preview works on a shallow copy with ID 0. GripUygula's regenVertex ReDims a new
        ' array for the copy, so the original's vertexler is left unchanged. Pt is not used;
        ' rawcoord is.
        Dim tmp As Ellipse = DirectCast(Me.MemberwiseClone, Ellipse)
        tmp.ID = 0
        tmp.GripUygula(GripNo, rawcoord)
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        GripUygula(GripNo, rawcoord)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Grip 0 moves the centre; 1 or 2 puts that major axis end at p, keeping the minor axis;
    ''' 3 or 4 sets the minor axis to p's distance from the centre.
    ''' </summary>
    Private Sub GripUygula(ByVal GripNo As Integer, ByVal p As Vector)
        ' b is captured before any change, so a drag on a major-axis grip keeps the minor axis
        ' length.
        Dim b As Double = KucukYariEksen()
        Select Case GripNo
            Case 0
                m_center = New Vector(p.X, p.Y, m_center.Z)
            Case 1, 2
                Dim d As New Vector(p.X - m_center.X, p.Y - m_center.Y, 0)
                If d.norm2 = 0 Then Exit Select
                ' Grip 1 points the axis from the centre towards p, and grip 2 reverses it so that
                ' p becomes the centre − u·a end that gripDraw shows as grip 2. With the centre at
                ' (0,0) and p at (4,0), grip 1 gives an axis of (8,0) and grip 2 gives (−8,0);
                ' both make a = 4.
                m_MajorAxisPt = d * If(GripNo = 1, 2, -2)
                Ratio = b / m_MajorAxisPt.norm2
            Case 3, 4
                ' Ratio becomes the distance over the whole length, so b equals that distance.
                ' With p 2 from the centre and a 10-unit axis, Ratio is 0.2.
                If m_MajorAxisPt.norm2 > 0 Then Ratio = New Vector(p.X - m_center.X, p.Y - m_center.Y, 0).norm2 / m_MajorAxisPt.norm2
        End Select
        regenVertex()
    End Sub
    Public Sub gripDraw(ByVal gripno As Integer)
        Dim u As Vector = m_MajorAxisPt.norm
        ' v is u turned a quarter counter-clockwise, the direction EllipsePoint uses for the minor
        ' axis. Grip 0 or any other number marks the centre.
        Dim v As New Vector(-u.Y, u.X, 0)
        Dim a As Double = m_MajorAxisPt.norm2 / 2, b As Double = KucukYariEksen()
        Dim p As Vector = m_center
        Select Case gripno
            Case 1 : p = m_center + u * a
            Case 2 : p = m_center - u * a
            Case 3 : p = m_center + v * b
            Case 4 : p = m_center - v * b
        End Select
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(p.X, p.Y, p.Z)
        Gl.glEnd()
    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim tmp As Ellipse = DirectCast(Me.MemberwiseClone, Ellipse)
        tmp.ID = 0
        tmp.RotateEnd(p1, EksenPt2, Aci)
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        ' The centre is rotated as an offset from p1. The axis is a direction, so it is rotated
        ' without that offset.
        m_center = A.H.Rotate_vector3D(m_center - p1, EksenPt2, Aci) + p1
        m_MajorAxisPt = A.H.Rotate_vector3D(m_MajorAxisPt, EksenPt2, Aci)
        Yenile()
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim tmp As Ellipse = DirectCast(Me.MemberwiseClone, Ellipse)
        tmp.ID = 0
        tmp.MirrorEnd(p1, p2)
        tmp.Move(0, 0, 0)
    End Sub
    ''' <summary>
    ''' A reflection reverses the turning sense, so the parameter range becomes −end to −start.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        ' The major axis end is mirrored as a point with the centre, and the axis is rebuilt from
        ' their difference. An arc from π/6 to π/2 becomes 3π/2 to 11π/6 once 2π is added.
        Dim ucA As Vector = AynaNokta(m_center + m_MajorAxisPt / 2, p1, p2)
        m_center = AynaNokta(m_center, p1, p2)
        m_MajorAxisPt = (ucA - m_center) * 2
        If Not _Closed Then
            Dim s As Double = -m_endAngle, e As Double = -m_startAngle
            If s < 0 Then
                s += 2 * Math.PI
                e += 2 * Math.PI
            End If
            m_startAngle = s
            m_endAngle = e
        End If
        Yenile()
    End Sub
    ''' <summary>
    ''' The centre and the major axis scale per axis about p1; the minor axis takes sFactor.X.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        ' b is scaled by |sFactor.X| before the axis changes, and Ratio is then recomputed to keep
        ' it. Axis (10,0) with Ratio 0.3 under factor (2,1,1) gives b = 6, axis (20,0) and Ratio
        ' 0.3.
        Dim b As Double = KucukYariEksen() * Math.Abs(sFactor.X)
        m_center = OlcekNokta(m_center, p1, sFactor)
        m_MajorAxisPt = New Vector(m_MajorAxisPt.X * sFactor.X, m_MajorAxisPt.Y * sFactor.Y, m_MajorAxisPt.Z * sFactor.Z)
        If m_MajorAxisPt.norm2 > 0 Then Ratio = b / m_MajorAxisPt.norm2
        Yenile()
    End Sub

    Public Overrides Sub Clone(ByRef Obj As Entity)
        ' vertexler and _Fillcolor get their own copies. All other fields, ID included, are as
        ' MemberwiseClone leaves them.
        Dim e As Ellipse = DirectCast(Me.MemberwiseClone, Ellipse)
        If vertexler IsNot Nothing Then e.vertexler = DirectCast(vertexler.Clone, Vector())
        If _Fillcolor IsNot Nothing Then e._Fillcolor = _Fillcolor.Clone
        Obj = e
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        ' Printing follows drawalt onto the page: an unfilled arc is drawn open, and a filled one
        ' gets its outline closed.
        DolguluYaz(Noktalar(New Vector), _Filled, _Border, _Fillcolor, False, Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Function GetList() As String
        ' The values are unrounded, with the angles converted to degrees, and each entry ends in a
        ' tab.
        Return ListeBasligi() & "Center: " & m_center.ToString & Chr(9) & "Major radius: " & m_MajorAxisPt.norm2 / 2 & Chr(9) &
            "Minor radius: " & KucukYariEksen() & Chr(9) & "Start angle: " & m_startAngle * 180 / Math.PI & Chr(9) &
            "End angle: " & m_endAngle * 180 / Math.PI & Chr(9)
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        ' Only the general properties travel through this list; the geometry does not.
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
End Class
