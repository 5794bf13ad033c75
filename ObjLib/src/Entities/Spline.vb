Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl

''' <summary>
''' A spline, Type 14, defined by Points. With TypeAlt 1 the points are control points of a cubic
''' B-spline (clamped at the ends, or periodic when closed); otherwise they are fit points the curve
''' passes through (centripetal Catmull-Rom). vertexler holds the evaluated curve from index 1;
''' index 0 repeats the first point. Grip i + 1 is Points(i).
''' </summary>
Public Class Spline
    Inherits Entity
    ''' <summary>
    ''' Entries are edited in place by MoveEnd, Donustur and MoveGripEnd, and each of these then
    ''' calls regenVertex so that the curve follows.
    ''' </summary>
    Public Points() As PolylineVertex
    ''' <summary>
    ''' This array is Nothing until regenVertex first runs, and Lenght, Egri and BBoxupdate build it
    ''' on demand. Its length is always one more than the evaluated point count, so every reader
    ''' loops from index 1.
    ''' </summary>
    Public vertexler() As Vector
    Public _Closed As Boolean
    Public _Border As Boolean
    Public _Filled As Boolean
    Public _Fillcolor As AciColor = New AciColor(256)

#Region "PropGrid"
    <Category("Misc"), DisplayName("Closed")>
    Public Property Closed As Boolean
        Get
            Return _Closed
        End Get
        Set(value As Boolean)
            _Closed = value
            ' The order matters: BBoxupdate reads vertexler, so the curve must be re-evaluated
            ' with the new closure first. regen then compiles the display list from the updated
            ' points.
            regenVertex()
            BBoxupdate()
            regen()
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
            SecilenLayerColor = DolguRengi(_Fillcolor)
            Return _Fillcolor
        End Get
        Set(value As AciColor)
            _Fillcolor = value
            regen()
        End Set
    End Property
    <Category("Geometry Size"), DisplayName("Lenght"), DefaultValue("1.0"), [ReadOnly](True)>
    Public ReadOnly Property Lenght As Double
        Get
            If vertexler Is Nothing Then regenVertex()
            Dim l As Double = 0
            ' Sums the straight chords between consecutive evaluated points, so the length depends
            ' on segmentsayisi. For example, points (0,0), (3,4) and (6,8) give 5 + 5 = 10,
            ' rounded to 4 decimals.
            For i As Integer = 1 To vertexler.Count - 2
                l += (vertexler(i + 1) - vertexler(i)).norm2
            Next
            Return Math.Round(l, 4)
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Same shape as the polyline constructor: the first argument is not used (the Type is always
    ''' 14), PolygonMode fills the spline.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal Points() As PolylineVertex, ByVal Closed As Boolean, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, ByVal LineWeight1 As LineWeight)
        Me.Type = EntityType.Spline
        Me.ID = ID
        Me.Points = Points
        _Closed = Closed
        _Filled = PolygonMode
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = LineWeight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regenVertex()
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    ''' <summary>
    ''' Evaluates the curve into vertexler, segmentsayisi / 2 points per span.
    ''' </summary>
    Public Sub regenVertex()
        Dim pts As New List(Of Vector)
        If Points IsNot Nothing Then
            For Each p As PolylineVertex In Points
                pts.Add(p.Location)
            Next
        End If
        Dim egri As List(Of Vector)
        ' Points per span, never below 4. A segmentsayisi of 20 gives 10; a segmentsayisi of 6
        ' gives 3, which is raised to 4.
        Dim adim As Integer = Math.Max(4, segmentsayisi \ 2)
        ' One or two points are used as they are, giving a dot or a straight segment. With no
        ' points at all, vertexler keeps a single slot and index 0 is left unset.
        If pts.Count < 3 Then
            egri = pts
        ElseIf TypeAlt = 1 Then
            egri = BSpline(pts, _Closed, adim)
        Else
            egri = CatmullRom(pts, _Closed, adim)
        End If
        ' ReDim to egri.Count gives Count + 1 slots, numbered 0 to Count, so the curve fits from
        ' index 1.
        ReDim vertexler(egri.Count)
        For i As Integer = 0 To egri.Count - 1
            vertexler(i + 1) = egri(i)
        Next
        If egri.Count > 0 Then vertexler(0) = egri(0)
    End Sub

    ''' <summary>
    ''' Centripetal Catmull-Rom through pts. Open ends get a mirrored neighbour; a closed curve
    ''' returns to its first point.
    ''' </summary>
    Public Shared Function CatmullRom(ByVal pts As List(Of Vector), ByVal kapali As Boolean, ByVal adim As Integer) As List(Of Vector)
        Dim n As Integer = pts.Count
        Dim sonuc As New List(Of Vector)
        ' An open curve has n − 1 spans. A closed curve has n spans, and the last one joins pts(n
        ' − 1) back to pts(0) through the Mod n indexing.
        Dim parcaSayisi As Integer = If(kapali, n, n - 1)
        For i As Integer = 0 To parcaSayisi - 1
            Dim p1 As Vector = pts(i), p2 As Vector = pts((i + 1) Mod n)
            Dim p0 As Vector, p3 As Vector
            ' At an open end the missing neighbour is p1 reflected through p2's opposite side,
            ' 2·p1 − p2. For example, p1 = (0,0) and p2 = (1,0) give p0 = (−1,0).
            If i > 0 OrElse kapali Then p0 = pts((i - 1 + n) Mod n) Else p0 = p1 * 2 - p2
            If i + 2 < n OrElse kapali Then p3 = pts((i + 2) Mod n) Else p3 = p2 * 2 - p1
            Dim t0 As Double = 0
            Dim t1 As Double = t0 + Aralik(p0, p1)
            Dim t2 As Double = t1 + Aralik(p1, p2)
            Dim t3 As Double = t2 + Aralik(p2, p3)
            For k As Integer = 0 To adim - 1
                ' t covers t1 up to just below t2, so each span's end point is emitted as the next
                ' span's start. The final point is added after the loop, giving spans · adim + 1
                ' points: 4 open points with adim 4 yield 3 · 4 + 1 = 13.
                Dim t As Double = t1 + (t2 - t1) * k / adim
                ' These are the three interpolation levels of the Barry–Goldman form. Aralik never
                ' returns zero, so every divisor here is positive.
                Dim a1 As Vector = p0 * ((t1 - t) / (t1 - t0)) + p1 * ((t - t0) / (t1 - t0))
                Dim a2 As Vector = p1 * ((t2 - t) / (t2 - t1)) + p2 * ((t - t1) / (t2 - t1))
                Dim a3 As Vector = p2 * ((t3 - t) / (t3 - t2)) + p3 * ((t - t2) / (t3 - t2))
                Dim b1 As Vector = a1 * ((t2 - t) / (t2 - t0)) + a2 * ((t - t0) / (t2 - t0))
                Dim b2 As Vector = a2 * ((t3 - t) / (t3 - t1)) + a3 * ((t - t1) / (t3 - t1))
                sonuc.Add(b1 * ((t2 - t) / (t2 - t1)) + b2 * ((t - t1) / (t2 - t1)))
            Next
        Next
        ' A closed curve ends exactly on pts(0), and an open one on its last fit point.
        sonuc.Add(If(kapali, pts(0), pts(n - 1)))
        Return sonuc
    End Function
    ''' <summary>
    ''' Square root of the distance, the centripetal knot step; coincident points count as 1.
    ''' </summary>
    Private Shared Function Aralik(ByVal a As Vector, ByVal b As Vector) As Double
        Dim d As Double = Math.Sqrt((b - a).norm2)
        ' Setting coincident points to 1 keeps the knot steps distinct, so CatmullRom never
        ' divides by zero on duplicate points.
        If d < 0.000000001 Then d = 1
        Return d
    End Function
    ''' <summary>
    ''' Uniform B-spline of degree min(3, count − 1) on the control points: clamped so that it starts
    ''' and ends on the first and last point, or periodic when closed.
    ''' </summary>
    Public Shared Function BSpline(ByVal kontrol As List(Of Vector), ByVal kapali As Boolean, ByVal adim As Integer) As List(Of Vector)
        ' Three control points give degree 2 and four or more give degree 3. regenVertex only
        ' calls this with three or more points, so p is at least 2.
        Dim p As Integer = Math.Min(3, kontrol.Count - 1)
        Dim c As New List(Of Vector)(kontrol)
        Dim dugum As New List(Of Double)
        Dim u0, u1 As Double
        If kapali Then
            ' Closing the curve appends the first p control points and uses uniform knots 0 to
            ' c.Count + p. For example, 4 points closed with p = 3 give 7 points, knots 0 to 10,
            ' and a domain from 3 to 7, which is 4 spans.
            For i As Integer = 0 To p - 1
                c.Add(kontrol(i))
            Next
            For i As Integer = 0 To c.Count + p
                dugum.Add(i)
            Next
            u0 = p : u1 = c.Count
        Else
            For i As Integer = 0 To c.Count + p
                ' The knots are i − p clamped to the range 0 to c.Count − p, which repeats the end
                ' knots p + 1 times. For example, 5 points with p = 3 give 0,0,0,0,1,2,2,2,2 and a
                ' domain from 0 to 2.
                dugum.Add(Math.Min(Math.Max(i - p, 0), c.Count - p))
            Next
            u0 = 0 : u1 = c.Count - p
        End If
        Dim sonuc As New List(Of Vector)
        ' Samples spans · adim + 1 parameters, both ends included. For example, 2 spans with adim
        ' 4 give 9 points.
        Dim toplam As Integer = CInt(u1 - u0) * adim
        For k As Integer = 0 To toplam
            Dim u As Double = u0 + (u1 - u0) * k / toplam
            Dim s As Integer = p
            ' Finds the span s whose knot interval holds u, starting at p. The cap at c.Count − 1
            ' makes u = u1 use the last span instead of running past the knots.
            While s < c.Count - 1 AndAlso u >= dugum(s + 1)
                s += 1
            End While
            Dim d(p) As Vector
            For j As Integer = 0 To p
                d(j) = c(s - p + j)
            Next
            ' These are the de Boor steps. A zero knot difference from repeated knots sets alfa to
            ' 0 instead of dividing.
            For r As Integer = 1 To p
                For j As Integer = p To r Step -1
                    Dim i As Integer = s - p + j
                    Dim payda As Double = dugum(i + p - r + 1) - dugum(i)
                    Dim alfa As Double = If(payda = 0, 0, (u - dugum(i)) / payda)
                    d(j) = d(j - 1) * (1 - alfa) + d(j) * alfa
                Next
            Next
            sonuc.Add(d(p))
        Next
        Return sonuc
    End Function

    ''' <summary>
    ''' Copies the evaluated points from index 1, shifted by kaydir, leaving out the repeated index
    ''' 0. Drawing, printing and the move preview all draw from this list.
    ''' </summary>
    Private Function Egri(ByVal kaydir As Vector) As List(Of Vector)
        If vertexler Is Nothing Then regenVertex()
        Dim pts As New List(Of Vector)
        For i As Integer = 1 To vertexler.Count - 1
            pts.Add(vertexler(i) + kaydir)
        Next
        Return pts
    End Function

    Public Overrides Sub BBoxupdate()
        If vertexler Is Nothing Then regenVertex()
        ' With no evaluated point, the previous box is kept.
        If vertexler.Count < 2 Then Exit Sub
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        For i As Integer = 1 To vertexler.Count - 1
            minX = Math.Min(minX, vertexler(i).X) : maxX = Math.Max(maxX, vertexler(i).X)
            minY = Math.Min(minY, vertexler(i).Y) : maxY = Math.Max(maxY, vertexler(i).Y)
        Next
        BOundingBox.X = minX
        BOundingBox.Y = minY
        ' A minimum of 0.01 keeps a straight horizontal or vertical spline from getting a
        ' zero-sized box.
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
    End Sub
    Public Overrides Sub regen()
        regenVertex()
        ' ID 0 means the spline has no display list. regen then only re-evaluates the curve, and
        ' Draw draws directly instead.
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
        DolguluCiz(Egri(New Vector), _Filled, _Border, _Fillcolor, False)
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ' This is only a rubber-band preview: it draws the shifted curve as a plain line strip and
        ' leaves Points unchanged. MoveEnd applies the shift.
        Dim pts As List(Of Vector) = Egri(New Vector(dx, dy, dz))
        Gl.glBegin(Gl.GL_LINE_STRIP)
        For Each v As Vector In pts
            Gl.glVertex3d(v.X, v.Y, v.Z)
        Next
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For i As Integer = 0 To Points.Count - 1
            Points(i).Location += New Vector(dx, dy, dz)
        Next
        regenVertex()
    End Sub
    ''' <summary>
    ''' Applies f to every defining point, then rebuilds the curve, box and list.
    ''' </summary>
    Private Sub Donustur(ByVal f As Func(Of Vector, Vector))
        For i As Integer = 0 To Points.Count - 1
            Points(i).Location = f(Points(i).Location)
        Next
        regenVertex()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Draws the transformed curve of a copy, leaving this spline unchanged.
    ''' </summary>
    Private Sub Onizle(ByVal f As Func(Of Vector, Vector))
        ' Zeroing the copy's ID keeps its regen and Draw calls away from this spline's display
        ' list. The copy also gets its own Points array.
        Dim tmp As Spline = DirectCast(Me.MemberwiseClone, Spline)
        tmp.ID = 0
        tmp.Points = DirectCast(Points.Clone, PolylineVertex())
        For i As Integer = 0 To tmp.Points.Count - 1
            tmp.Points(i).Location = f(tmp.Points(i).Location)
        Next
        tmp.regenVertex()
        ' Move(0, 0, 0) draws the copy's curve as an outline, without fill.
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        ' Only grips 1 to Points.Count map to a point, as Points(GripNo − 1); any other number is
        ' ignored. The point is set to rawcoord, and Pt is not used.
        If GripNo < 1 OrElse GripNo > Points.Count Then Exit Sub
        Dim tmp As Spline = DirectCast(Me.MemberwiseClone, Spline)
        tmp.ID = 0
        tmp.Points = DirectCast(Points.Clone, PolylineVertex())
        tmp.Points(GripNo - 1).Location = rawcoord
        tmp.regenVertex()
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        If GripNo < 1 OrElse GripNo > Points.Count Then Exit Sub
        Points(GripNo - 1).Location = rawcoord
        regenVertex()
        BBoxupdate()
        regen()
    End Sub
    Public Sub gripDraw(ByVal gripno As Integer)
        If gripno < 1 OrElse gripno > Points.Count Then Exit Sub
        Dim p As Vector = Points(gripno - 1).Location
        ' The selected grip is shown as a red point 5 pixels wide.
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(p.X, p.Y, p.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        ' Rotates about the axis through p1: it shifts to the origin, rotates, then shifts back.
        Onizle(Function(v) A.H.Rotate_vector3D(v - p1, EksenPt2, Aci) + p1)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Donustur(Function(v) A.H.Rotate_vector3D(v - p1, EksenPt2, Aci) + p1)
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Onizle(Function(v) AynaNokta(v, p1, p2))
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Donustur(Function(v) AynaNokta(v, p1, p2))
    End Sub
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Donustur(Function(v) OlcekNokta(v, p1, sFactor))
    End Sub

    ''' <summary>
    ''' The copy gets its own Points and vertexler arrays.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        ' Apart from the two arrays and the fill colour, MemberwiseClone shares every reference
        ' field with this spline.
        Dim s As Spline = DirectCast(Me.MemberwiseClone, Spline)
        If Points IsNot Nothing Then s.Points = DirectCast(Points.Clone, PolylineVertex())
        If vertexler IsNot Nothing Then s.vertexler = DirectCast(vertexler.Clone, Vector())
        If _Fillcolor IsNot Nothing Then s._Fillcolor = _Fillcolor.Clone
        Obj = s
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        DolguluYaz(Egri(New Vector), _Filled, _Border, _Fillcolor, False, Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Function GetList() As String
        ' Fields are separated by tabs. Points are numbered from 1, matching the grip numbers.
        Dim st As String = ListeBasligi() & If(TypeAlt = 1, "Control points: ", "Fit points: ") & Points.Count & Chr(9)
        For i As Integer = 0 To Points.Count - 1
            st &= (i + 1) & ": " & Points(i).Location.ToString & Chr(9)
        Next
        Return st & "Lenght: " & Lenght & Chr(9)
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
End Class
