Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl

''' <summary>
''' A full circle, Type 4, drawn as Class1.segmentsayisi chords. Grip 0 is the centre, grips 1 to 4
''' the quadrant points −X, +X, −Y, +Y. The circle_ttt_ciz_* and circle_ttr members are the tangent
''' circle constructions: each candidate is handed to the document's CircleKomut.
''' </summary>
Public Class Circle
    Inherits Entity
    Public Center As Vector
    Public _radius As Double
    Public _Border As Boolean
    Public _Filled As Boolean
    Public _Fillcolor As AciColor = New AciColor(256)

#Region "PropGrid"
    <DisplayName("Center X"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_X As Double
        Get
            Return Math.Round(Center.X, 4)
        End Get
        Set(value As Double)
            Center.X = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Center Y"), Category("Geometry Center"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Center_Y As Double
        Get
            Return Math.Round(Center.Y, 4)
        End Get
        Set(value As Double)
            Center.Y = value
            BBoxupdate()
            regen()
        End Set
    End Property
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
    <DisplayName("Radius"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Radius As Double
        Get
            Return Math.Round(_radius, 4)
        End Get
        Set(value As Double)
            _radius = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Diameter"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Diameter As Double
        Get
            Return Math.Round(2 * _radius, 4)
        End Get
        Set(value As Double)
            Radius = value / 2
        End Set
    End Property
    <DisplayName("Circumference"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](True)>
    Public ReadOnly Property Circumference As Double
        Get
            Return Math.Round(2 * Math.PI * _radius, 4)
        End Get
    End Property
    <DisplayName("Area"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](True)>
    Public ReadOnly Property Area As Double
        Get
            Return Math.Round(Math.PI * _radius * _radius, 4)
        End Get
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
    ''' <summary>
    ''' Reading it also puts the colour the fill shows into SecilenLayerColor for the colour editor.
    ''' </summary>
    <DisplayName("Fill color"), Category("General Polygon"), Description("Fill color"), Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property FillColor As AciColor
        Get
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
    ''' <summary>Centre and radius as the intersection code (Class1) asks them late-bound.</summary>
    Public Function getCenter() As Vector
        Return Center
    End Function
    Public Function getOneratio() As Double
        Return _radius
    End Function
    ''' <summary>
    ''' Callers pass the drawing sub-mode as TypeAlt. The circle starts unfilled with fill colour 256
    ''' and is registered with its layer once its display list is compiled.
    ''' </summary>
    Public Sub New(ByVal TypeAlt As Integer, ByVal ID As Integer, ByVal Center As Vector, ByVal radius As Double, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = EntityType.Circle
        Me.TypeAlt = TypeAlt
        Me.ID = ID
        Me.Center = Center
        _radius = radius
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    ''' <summary>
    ''' The segmentsayisi + 1 points of the outline around merkez, the first repeated at the end.
    ''' </summary>
    Public Function CevrePoints(ByVal merkez As Vector) As List(Of Vector)
        Dim n As Integer = Math.Max(segmentsayisi, 8)
        Dim pts As New List(Of Vector)
        For i As Integer = 0 To n
            Dim a As Double = 2 * Math.PI * i / n
            pts.Add(New Vector(merkez.X + _radius * Math.Cos(a), merkez.Y + _radius * Math.Sin(a), merkez.Z))
        Next
        Return pts
    End Function

    Public Overrides Sub BBoxupdate()
        BOundingBox.X = Center.X - _radius
        BOundingBox.Y = Center.Y - _radius
        BOundingBox.Width = 2 * _radius
        BOundingBox.Height = 2 * _radius
    End Sub
    Public Overrides Sub regen()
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
    Public Overrides Sub drawalt()
        If _radius <= 0 Then Exit Sub
        DolguluCiz(CevrePoints(Center), _Filled, _Border, _Fillcolor, False)
    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        If _radius <= 0 Then Exit Sub
        Dim pts As List(Of Vector) = CevrePoints(Center + New Vector(dx, dy, dz))
        Gl.glBegin(Gl.GL_LINE_STRIP)
        For Each v As Vector In pts
            Gl.glVertex3d(v.X, v.Y, v.Z)
        Next
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Center.X += dx
        Center.Y += dy
        Center.Z += dz
    End Sub
    ''' <summary>
    ''' Grip 0 previews the circle moved to rawcoord; grips 1 to 4 preview the radius reaching
    ''' rawcoord.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Dim tmp As New Circle
        tmp.Center = Center
        tmp._radius = _radius
        tmp.MoveGripEnd(GripNo, Pt, rawcoord)
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        If GripNo = 0 Then
            Center = New Vector(rawcoord.X, rawcoord.Y, Center.Z)
        Else
            _radius = New Vector(rawcoord.X - Center.X, rawcoord.Y - Center.Y, 0).norm2
        End If
        BBoxupdate()
        regen()
    End Sub
    Public Sub gripDraw(ByVal gripno As Integer)
        Dim p As Vector = Center
        Select Case gripno
            Case 1 : p.X -= _radius
            Case 2 : p.X += _radius
            Case 3 : p.Y -= _radius
            Case 4 : p.Y += _radius
        End Select
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(p.X, p.Y, p.Z)
        Gl.glEnd()
    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim c As Vector = A.H.Rotate_vector3D(Center - p1, EksenPt2, Aci) + p1
        Move(c.X - Center.X, c.Y - Center.Y, c.Z - Center.Z)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Center = A.H.Rotate_vector3D(Center - p1, EksenPt2, Aci) + p1
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim c As Vector = AynaNokta(Center, p1, p2)
        Move(c.X - Center.X, c.Y - Center.Y, c.Z - Center.Z)
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Center = AynaNokta(Center, p1, p2)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' The centre scales per axis about p1; the radius takes sFactor.X so the shape stays a circle.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Center = OlcekNokta(Center, p1, sFactor)
        _radius *= Math.Abs(sFactor.X)
        BBoxupdate()
        regen()
    End Sub

    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim c As Circle = DirectCast(Me.MemberwiseClone, Circle)
        If _Fillcolor IsNot Nothing Then c._Fillcolor = _Fillcolor.Clone
        Obj = c
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If _radius <= 0 Then Exit Sub
        DolguluYaz(CevrePoints(Center), _Filled, _Border, _Fillcolor, False, Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Function GetList() As String
        Return ListeBasligi() & "Center: " & Center.ToString & Chr(9) & "Radius: " & _radius & Chr(9) &
            "Circumference: " & 2 * Math.PI * _radius & Chr(9) & "Area: " & Math.PI * _radius * _radius & Chr(9)
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub

#Region "Tangent circles"
    ''' <summary>
    ''' Tangent circles to three circles. Each sign picks the tangency: +1 touches that circle from
    ''' outside, −1 from inside. Returns True when at least one circle was found.
    ''' </summary>
    Public Function circle_ttt_ciz_ttt(ByVal c1 As Circle, ByVal c2 As Circle, ByVal c3 As Circle, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), DaireKosul(c2, s2), DaireKosul(c3, s3)})
    End Function
    Public Function circle_ttt_ciz_ccl(ByVal c1 As Circle, ByVal c2 As Circle, ByVal l1 As Line, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), DaireKosul(c2, s2), DogruKosul(l1, s3)})
    End Function
    Public Function circle_ttt_ciz_ccp(ByVal c1 As Circle, ByVal c2 As Circle, ByVal p1 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), DaireKosul(c2, s2), NoktaKosul(p1)})
    End Function
    ''' <summary>
    ''' A line sign picks the side of the centre: +1 left of StartPt→EndPt, −1 right.
    ''' </summary>
    Public Function circle_ttt_ciz_cll(ByVal c1 As Circle, ByVal l1 As Line, ByVal l2 As Line, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), DogruKosul(l1, s2), DogruKosul(l2, s3)})
    End Function
    Public Function circle_ttt_ciz_clp(ByVal c1 As Circle, ByVal l1 As Line, ByVal p1 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), DogruKosul(l1, s2), NoktaKosul(p1)})
    End Function
    Public Function circle_ttt_ciz_lll(ByVal l1 As Line, ByVal l2 As Line, ByVal l3 As Line, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DogruKosul(l1, s1), DogruKosul(l2, s2), DogruKosul(l3, s3)})
    End Function
    Public Function circle_ttt_ciz_cpp(ByVal c1 As Circle, ByVal p1 As PointEnt, ByVal p2 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DaireKosul(c1, s1), NoktaKosul(p1), NoktaKosul(p2)})
    End Function
    Public Function circle_ttt_ciz_llp(ByVal l1 As Line, ByVal l2 As Line, ByVal p1 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DogruKosul(l1, s1), DogruKosul(l2, s2), NoktaKosul(p1)})
    End Function
    Public Function circle_ttt_ciz_lpp(ByVal l1 As Line, ByVal p1 As PointEnt, ByVal p2 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({DogruKosul(l1, s1), NoktaKosul(p1), NoktaKosul(p2)})
    End Function
    ''' <summary>
    ''' The circle through three points.
    ''' </summary>
    Public Function circle_ttt_ciz_ppp(ByVal p1 As PointEnt, ByVal p2 As PointEnt, ByVal p3 As PointEnt, ByVal s1 As Integer, ByVal s2 As Integer, ByVal s3 As Integer) As Boolean
        Return Cozum({NoktaKosul(p1), NoktaKosul(p2), NoktaKosul(p3)})
    End Function

    ''' <summary>
    ''' Circles of radius r tangent to both circles: every centre r + R1 or |r − R1| from the first
    ''' centre and r + R2 or |r − R2| from the second.
    ''' </summary>
    Public Sub circle_ttr(ByVal c1 As Circle, ByVal c2 As Circle, ByVal r As Double)
        If r <= 0 Then Exit Sub
        For Each s1 As Integer In {1, -1}
            For Each s2 As Integer In {1, -1}
                Dim k1 As Double = Math.Abs(r + s1 * c1._radius), k2 As Double = Math.Abs(r + s2 * c2._radius)
                For Each m As Vector In IkiDaireKesisim(c1.Center, k1, c2.Center, k2)
                    ActiveDoc1.CircleKomut(m, r)
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Circles of radius r tangent to both lines: centres where the lines offset by ±r meet. For
    ''' parallel lines (or r 0) the radius is half their distance and the centres lie on the middle
    ''' line, level with the ends and midpoints of both lines.
    ''' </summary>
    Public Sub circle_ttr(ByVal l1 As Line, ByVal l2 As Line, ByVal r As Double)
        Dim d1 As Double() = DogruKosul(l1, 1), d2 As Double() = DogruKosul(l2, 1)
        Dim det As Double = d1(1) * d2(2) - d1(2) * d2(1)
        If Math.Abs(det) > 0.000000001 AndAlso r > 0 Then
            For Each s1 As Integer In {1, -1}
                For Each s2 As Integer In {1, -1}
                    Dim e1 As Double = s1 * r - d1(4), e2 As Double = s2 * r - d2(4)
                    Dim m As New Vector((e1 * d2(2) - e2 * d1(2)) / det, (d1(1) * e2 - d2(1) * e1) / det, 0)
                    ActiveDoc1.CircleKomut(m, r)
                Next
            Next
            Exit Sub
        End If
        Dim yon As Vector = (l1.EndPt - l1.StartPt).norm
        Dim dik As New Vector(-yon.Y, yon.X, 0)
        Dim mesafe As Double = Vector.dot_product(l2.StartPt - l1.StartPt, dik)
        If Math.Abs(mesafe) < 0.000000001 Then Exit Sub
        For Each p As Vector In {l1.StartPt, (l1.StartPt + l1.EndPt) / 2, l1.EndPt, l2.StartPt, (l2.StartPt + l2.EndPt) / 2, l2.EndPt}
            Dim boy As Double = Vector.dot_product(p - l1.StartPt, yon)
            Dim m As Vector = l1.StartPt + yon * boy + dik * (mesafe / 2)
            ActiveDoc1.CircleKomut(New Vector(m.X, m.Y, 0), Math.Abs(mesafe) / 2)
        Next
    End Sub

    ''' <summary>
    ''' A circle condition {0, x, y, k}: the centre lies |r + k| from (x, y), k being the signed
    ''' radius. A point is a circle of radius 0.
    ''' </summary>
    Private Shared Function DaireKosul(ByVal c As Circle, ByVal s As Integer) As Double()
        Return {0, c.Center.X, c.Center.Y, If(s < 0, -1, 1) * c._radius}
    End Function
    Private Shared Function NoktaKosul(ByVal p As PointEnt) As Double()
        Return {0, p.X, p.Y, 0}
    End Function
    ''' <summary>
    ''' A line condition {1, a, b, s, c}: a·x + b·y + c = s·r, (a, b) the unit left normal.
    ''' </summary>
    Private Shared Function DogruKosul(ByVal l As Line, ByVal s As Integer) As Double()
        Dim yon As Vector = (l.EndPt - l.StartPt).norm
        Dim a As Double = -yon.Y, b As Double = yon.X
        Return {1, a, b, If(s < 0, -1, 1), -(a * l.StartPt.X + b * l.StartPt.Y)}
    End Function

    ''' <summary>
    ''' Solves the three conditions for centre (x, y) and radius r > 0 and hands every solution to
    ''' the document. Circle conditions are x² + y² − r² − 2xᵢx − 2yᵢy − 2kᵢr + xᵢ² + yᵢ² − kᵢ² = 0; the
    ''' others minus the first are linear, as the line conditions are, so the solutions lie on the
    ''' line where two linear conditions meet and the first circle condition picks them out.
    ''' </summary>
    Private Function Cozum(ByVal kosullar As Double()()) As Boolean
        Dim dogrusal As New List(Of Double())
        Dim ilk As Double() = Nothing
        For Each k As Double() In kosullar
            If k(0) = 1 Then
                dogrusal.Add({k(1), k(2), -k(3), k(4)})
            ElseIf ilk Is Nothing Then
                ilk = k
            Else
                dogrusal.Add({-2 * (k(1) - ilk(1)), -2 * (k(2) - ilk(2)), -2 * (k(3) - ilk(3)),
                              k(1) ^ 2 + k(2) ^ 2 - k(3) ^ 2 - ilk(1) ^ 2 - ilk(2) ^ 2 + ilk(3) ^ 2})
            End If
        Next
        Dim cozumler As New List(Of Double())
        If ilk Is Nothing Then
            Dim s As Double() = Dogrusal3(dogrusal(0), dogrusal(1), dogrusal(2))
            If s IsNot Nothing Then cozumler.Add(s)
        Else
            Dim n1 As New Vector(dogrusal(0)(0), dogrusal(0)(1), dogrusal(0)(2))
            Dim n2 As New Vector(dogrusal(1)(0), dogrusal(1)(1), dogrusal(1)(2))
            Dim u As Vector = Vector.crossProduct(n1, n2)
            Dim uu As Double = Vector.dot_product(u, u)
            If uu < 0.000000000001 Then Return False
            Dim h1 As Double = -dogrusal(0)(3), h2 As Double = -dogrusal(1)(3)
            Dim n12 As Double = Vector.dot_product(n1, n2)
            Dim p0 As Vector = (n1 * (h1 * Vector.dot_product(n2, n2) - h2 * n12) + n2 * (h2 * Vector.dot_product(n1, n1) - h1 * n12)) / uu
            Dim x0 As Double = ilk(1), y0 As Double = ilk(2), k0 As Double = ilk(3)
            Dim qa As Double = u.X * u.X + u.Y * u.Y - u.Z * u.Z
            Dim qb As Double = 2 * (p0.X * u.X + p0.Y * u.Y - p0.Z * u.Z) - 2 * x0 * u.X - 2 * y0 * u.Y - 2 * k0 * u.Z
            Dim qc As Double = p0.X ^ 2 + p0.Y ^ 2 - p0.Z ^ 2 - 2 * x0 * p0.X - 2 * y0 * p0.Y - 2 * k0 * p0.Z + x0 ^ 2 + y0 ^ 2 - k0 ^ 2
            Dim kokler As New List(Of Double)
            If Math.Abs(qa) < 0.000000000001 Then
                If Math.Abs(qb) > 0.000000000001 Then kokler.Add(-qc / qb)
            Else
                Dim disk As Double = qb * qb - 4 * qa * qc
                If disk >= 0 Then
                    kokler.Add((-qb + Math.Sqrt(disk)) / (2 * qa))
                    kokler.Add((-qb - Math.Sqrt(disk)) / (2 * qa))
                End If
            End If
            For Each t As Double In kokler
                Dim p As Vector = p0 + u * t
                cozumler.Add({p.X, p.Y, p.Z})
            Next
        End If
        Dim bulundu As Boolean = False
        For Each s As Double() In cozumler
            If s(2) > 0.000000001 Then
                ActiveDoc1.CircleKomut(New Vector(s(0), s(1), 0), s(2))
                bulundu = True
            End If
        Next
        Return bulundu
    End Function
    Private Shared Function Dogrusal3(ByVal e1 As Double(), ByVal e2 As Double(), ByVal e3 As Double()) As Double()
        Dim det As Double = Det3(e1(0), e1(1), e1(2), e2(0), e2(1), e2(2), e3(0), e3(1), e3(2))
        If Math.Abs(det) < 0.000000000001 Then Return Nothing
        Return {Det3(-e1(3), e1(1), e1(2), -e2(3), e2(1), e2(2), -e3(3), e3(1), e3(2)) / det,
                Det3(e1(0), -e1(3), e1(2), e2(0), -e2(3), e2(2), e3(0), -e3(3), e3(2)) / det,
                Det3(e1(0), e1(1), -e1(3), e2(0), e2(1), -e2(3), e3(0), e3(1), -e3(3)) / det}
    End Function
    Private Shared Function Det3(ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal d As Double, ByVal e As Double, ByVal f As Double, ByVal g As Double, ByVal h As Double, ByVal i As Double) As Double
        Return a * (e * i - f * h) - b * (d * i - f * g) + c * (d * h - e * g)
    End Function
    ''' <summary>
    ''' Meeting points of the circles (m1, r1) and (m2, r2) in the XY plane: none, one or two.
    ''' </summary>
    Private Shared Function IkiDaireKesisim(ByVal m1 As Vector, ByVal r1 As Double, ByVal m2 As Vector, ByVal r2 As Double) As List(Of Vector)
        Dim sonuc As New List(Of Vector)
        Dim d As Double = New Vector(m2.X - m1.X, m2.Y - m1.Y, 0).norm2
        If d = 0 OrElse d > r1 + r2 OrElse d < Math.Abs(r1 - r2) Then Return sonuc
        Dim a As Double = (r1 * r1 - r2 * r2 + d * d) / (2 * d)
        Dim h As Double = Math.Sqrt(Math.Max(0, r1 * r1 - a * a))
        Dim ex As Double = (m2.X - m1.X) / d, ey As Double = (m2.Y - m1.Y) / d
        Dim px As Double = m1.X + a * ex, py As Double = m1.Y + a * ey
        sonuc.Add(New Vector(px - h * ey, py + h * ex, 0))
        If h > 0 Then sonuc.Add(New Vector(px + h * ey, py - h * ex, 0))
        Return sonuc
    End Function
#End Region
End Class
