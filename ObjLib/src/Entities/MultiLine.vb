Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl

''' <summary>
''' A multiline, Type 13: parallel lines along the path Points, one per element of mlStyle, each at
''' its offset (times the style scale) to the left of the path, placed by the style justification
''' (0 top, 1 zero, 2 bottom). cizgiler holds the points of each element line, vertexler the path
''' from index 1 as a polyline keeps it. Grip i + 1 is Points(i).
''' </summary>
Public Class MultiLine
    Inherits Entity
    ''' <summary>
    ''' Path vertices in drawing order, which every element line is offset from; Points(i) is grip i
    ''' + 1, and MoveGripEnd, MoveEnd and the Donustur transforms change these locations before
    ''' rebuilding the lines.
    ''' </summary>
    Public Points() As PolylineVertex
    ''' <summary>
    ''' Slot 0 is left empty and Points(i) goes into slot i + 1, so an array built from n points has
    ''' n + 1 slots.
    ''' </summary>
    Public vertexler() As PolylineVertex
    ''' <summary>
    ''' One list per element returned by Elemanlar, in the same order, and each list has exactly one
    ''' vertex per path point; drawalt and Print rely on the matching indexes.
    ''' </summary>
    Public cizgiler As List(Of List(Of Vector))
    Public mlStyle As MultilineStructure
    Public _closed As Boolean
    Public _Border As Boolean
    Public _Filled As Boolean
    ''' <summary>
    ''' Index 256 is the ByLayer-style index, and drawalt's DolguRengi call maps it to an actual
    ''' fill colour.
    ''' </summary>
    Public _Fillcolor As AciColor = New AciColor(256)

#Region "PropGrid"
    <Category("Misc"), DisplayName("Closed")>
    Public Property Closed As Boolean
        Get
            Return _closed
        End Get
        Set(value As Boolean)
            _closed = value
            ' Opening or closing changes the mitre at the first and last points, so the lines are
            ' rebuilt before BBoxupdate reads them and before regen recompiles the display list.
            regenVertex()
            BBoxupdate()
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
            ' Reading the property also stores the resolved fill colour in SecilenLayerColor.
            SecilenLayerColor = DolguRengi(_Fillcolor)
            Return _Fillcolor
        End Get
        Set(value As AciColor)
            _Fillcolor = value
            regen()
        End Set
    End Property
    <Category("Misc"), DisplayName("Style"), [ReadOnly](True)>
    Public ReadOnly Property StyleName As String
        Get
            If mlStyle Is Nothing Then Return ""
            Return mlStyle.Name
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Same shape as the polyline constructor: the first argument is not used (the Type is always
    ''' 13), PolygonMode fills between the outer lines. The style is the document's default
    ''' multiline style until the caller sets mlStyle.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal Points() As PolylineVertex, ByVal Closed As Boolean, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, ByVal LineWeight1 As LineWeight)
        ' The Type argument is ignored, so the entity is always a multiline.
        Me.Type = EntityType.MultiLine
        Me.ID = ID
        Me.Points = Points
        _closed = Closed
        _Filled = PolygonMode
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = LineWeight1
        ' Line weight is resolved against the layer before any drawing takes place.
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        ' Any exception from the lookup leaves mlStyle as Nothing, and Elemanlar then falls back
        ' to a single line on the path.
        Try
            mlStyle = ActiveDoc1.multilineCollection.Item(ActiveDoc1.default_multilineStyle)
        Catch ex As Exception
            mlStyle = Nothing
        End Try
        ' Order matters: BBoxupdate reads cizgiler, and regen compiles the display list under ID
        ' before the object is added to the collection.
        regenVertex()
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    ''' <summary>
    ''' The elements drawn: the style's, or one line on the path when there is no style.
    ''' </summary>
    Private Function Elemanlar() As MultiLineElement()
        If mlStyle IsNot Nothing AndAlso mlStyle.Elements IsNot Nothing AndAlso mlStyle.Elements.Count > 0 Then Return mlStyle.Elements
        ' The fallback element has offset 0 and colour 256, so drawalt gives it the entity colour
        ' and line type.
        Return {New MultiLineElement With {.offset = 0, .Color = New AciColor(256)}}
    End Function
    ''' <summary>
    ''' Rebuilds vertexler and the element lines in cizgiler.
    ''' </summary>
    Public Sub regenVertex()
        Dim yol As New List(Of Vector)
        ' With no Points this leaves a one-slot array whose only entry is Nothing.
        ReDim vertexler(0)
        If Points IsNot Nothing Then
            ReDim vertexler(Points.Count)
            For i As Integer = 0 To Points.Count - 1
                vertexler(i + 1) = Points(i)
                yol.Add(Points(i).Location)
            Next
        End If
        Dim el() As MultiLineElement = Elemanlar()
        Dim olcek As Double = 1
        ' A scale of 0 would collapse every line onto the path, so it is treated as 1.
        If mlStyle IsNot Nothing AndAlso mlStyle.Scale <> 0 Then olcek = mlStyle.Scale
        ' These are the extreme offsets, used to make the top or bottom line land on the path.
        Dim enBuyuk As Double = Double.MinValue, enKucuk As Double = Double.MaxValue
        For Each e As MultiLineElement In el
            enBuyuk = Math.Max(enBuyuk, e.offset)
            enKucuk = Math.Min(enKucuk, e.offset)
        Next
        Dim kaydir As Double = 0
        If mlStyle IsNot Nothing Then
            ' Justification 0 moves every line so the largest offset sits on the path, e.g.
            ' offsets 0.5 and -0.5 become 0 and -1. Justification 2 moves the smallest there
            ' instead (1 and 0). Justification 1 leaves them as they are. With scale 20, the first
            ' case gives 0 and -20.
            If mlStyle.Justification = 0 Then kaydir = -enBuyuk
            If mlStyle.Justification = 2 Then kaydir = -enKucuk
        End If
        cizgiler = New List(Of List(Of Vector))
        For Each e As MultiLineElement In el
            ' The offset is applied after justification and then multiplied by the scale; a
            ' positive result lies to the left of the path direction.
            cizgiler.Add(OfsetCizgi(yol, (e.offset + kaydir) * olcek, _closed))
        Next
    End Sub
    ''' <summary>
    ''' The path moved off to its left by d, corners mitred; a closed path is mitred at its first
    ''' point too.
    ''' </summary>
    Public Shared Function OfsetCizgi(ByVal yol As List(Of Vector), ByVal d As Double, ByVal kapali As Boolean) As List(Of Vector)
        Dim sonuc As New List(Of Vector)
        Dim n As Integer = yol.Count
        For i As Integer = 0 To n - 1
            Dim onceki As Vector = Nothing, sonraki As Vector = Nothing
            ' An open path's end points have only one neighbouring segment. A path of one point
            ' has neither neighbour.
            Dim varOnceki As Boolean = (i > 0 OrElse kapali) AndAlso n > 1
            Dim varSonraki As Boolean = (i < n - 1 OrElse kapali) AndAlso n > 1
            If varOnceki Then onceki = SolNormal(yol((i - 1 + n) Mod n), yol(i))
            If varSonraki Then sonraki = SolNormal(yol(i), yol((i + 1) Mod n))
            ' A zero-length segment, from two equal consecutive points, gives no direction, so it
            ' is ignored and the other neighbour decides the offset.
            If varOnceki AndAlso onceki.norm2 = 0 Then varOnceki = False
            If varSonraki AndAlso sonraki.norm2 = 0 Then varSonraki = False
            Dim m As Vector
            If varOnceki AndAlso varSonraki Then
                ' Dividing the sum of the two unit normals by 1 plus their dot product gives a
                ' vector whose projection on each normal is 1. This keeps the offset line exactly
                ' d from both segments. At a right angle the dot product is 0 and m = n1 + n2,
                ' length √2; on a straight run it is 1 and m = n.
                Dim payda As Double = 1 + Vector.dot_product(onceki, sonraki)
                ' As the path doubles back the dot product nears -1 and the mitre would grow
                ' without bound, so below 0.000001 only the incoming normal is used.
                If payda < 0.000001 Then m = onceki Else m = (onceki + sonraki) / payda
            ElseIf varOnceki Then
                m = onceki
            ElseIf varSonraki Then
                m = sonraki
            End If
            ' Each output point corresponds to the input point with the same index, so every
            ' element line has yol.Count points.
            sonuc.Add(yol(i) + m * d)
        Next
        Return sonuc
    End Function
    Private Shared Function SolNormal(ByVal a As Vector, ByVal b As Vector) As Vector
        ' Z is dropped, so offsets are always taken in the XY plane.
        Dim y As Vector = New Vector(b.X - a.X, b.Y - a.Y, 0).norm
        ' This rotates the direction 90 degrees counter-clockwise: direction (1,0) gives normal
        ' (0,1), which is to the left.
        Return New Vector(-y.Y, y.X, 0)
    End Function
    ''' <summary>
    ''' Indexes of the outermost lines: largest and smallest offset.
    ''' </summary>
    Private Sub DisCizgiler(ByRef ust As Integer, ByRef alt As Integer)
        Dim el() As MultiLineElement = Elemanlar()
        ' On ties the first element keeps the index; with a single element, ust and alt are both
        ' 0.
        ust = 0 : alt = 0
        For i As Integer = 1 To el.Count - 1
            If el(i).offset > el(ust).offset Then ust = i
            If el(i).offset < el(alt).offset Then alt = i
        Next
    End Sub

    Public Overrides Sub BBoxupdate()
        ' Built lazily for an object made with the empty constructor.
        If cizgiler Is Nothing Then regenVertex()
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        For Each c As List(Of Vector) In cizgiler
            For Each v As Vector In c
                minX = Math.Min(minX, v.X) : maxX = Math.Max(maxX, v.X)
                minY = Math.Min(minY, v.Y) : maxY = Math.Max(maxY, v.Y)
            Next
        Next
        ' When no line has a point, the previous box is kept.
        If minX > maxX Then Exit Sub
        BOundingBox.X = minX
        BOundingBox.Y = minY
        ' A straight horizontal or vertical multiline would otherwise get a zero height or width,
        ' so each size is at least 0.01.
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
    End Sub
    Public Overrides Sub regen()
        regenVertex()
        ' ID 0 means there is no display list, and Draw then draws immediately through drawalt.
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
    ''' The fill between the outer lines first, then each element line in its own colour (index 0
    ''' or 256: the entity's) and line type, then the caps and joints the style asks for.
    ''' </summary>
    Public Overrides Sub drawalt()
        If cizgiler Is Nothing Then regenVertex()
        ' With fewer than two path points there is no segment to draw.
        If cizgiler.Count = 0 OrElse cizgiler(0).Count < 2 Then Exit Sub
        Dim ust, alt As Integer
        DisCizgiler(ust, alt)
        If _Filled Then
            ' While ColorDrawing is set, the colour already chosen by the caller is kept.
            If Not ColorDrawing Then
                Dim c As AciColor = DolguRengi(_Fillcolor)
                Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
            End If
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Dim n As Integer = cizgiler(ust).Count
            Gl.glBegin(Gl.GL_TRIANGLES)
            ' An open path with n points has n - 1 bands between the outer lines; a closed path
            ' adds a last band from point n - 1 back to 0 through the Mod. For example, with n =
            ' 4, the open case runs i = 0 to 2 and the closed case runs i = 0 to 3, where j wraps
            ' to 0.
            For i As Integer = 0 To If(_closed, n - 1, n - 2)
                Dim j As Integer = (i + 1) Mod n
                ' Each band is the quad top(i), bottom(i), top(j), bottom(j), split into two
                ' triangles.
                Ucgen(cizgiler(ust)(i), cizgiler(alt)(i), cizgiler(ust)(j))
                Ucgen(cizgiler(ust)(j), cizgiler(alt)(i), cizgiler(alt)(j))
            Next
            Gl.glEnd()
        End If
        Dim el() As MultiLineElement = Elemanlar()
        For k As Integer = 0 To cizgiler.Count - 1
            Dim renk As AciColor = el(k).Color
            ' Colour 0, or 256 without a true colour, means the entity colour, which
            ' CizgiRengiAyarla sets.
            If renk Is Nothing OrElse renk.Index = 0 OrElse (renk.Index = 256 AndAlso Not renk.UseTrueColor) Then
                CizgiRengiAyarla()
            ElseIf Not ColorDrawing Then
                Gl.glColor3f(renk.gl_r, renk.gl_g, renk.gl_b)
            End If
            Dim lt As CizgiTipi = el(k).LineType
            ' An element with no dash segments is drawn in the entity's own line type.
            If lt Is Nothing OrElse lt.segments Is Nothing OrElse lt.segments.Count = 0 Then lt = MyLineType
            CizgiCiz(cizgiler(k), lt)
        Next
        ' Caps and joints are drawn in the entity colour, whatever the last element's colour was.
        CizgiRengiAyarla()
        If mlStyle Is Nothing Then Exit Sub
        Gl.glBegin(Gl.GL_LINES)
        Dim son As Integer = cizgiler(ust).Count - 1
        ' Caps exist only on an open path: a segment from the top outer line to the bottom one at
        ' the first or last point.
        If Not _closed AndAlso mlStyle.Caps_Line_Start Then Kapak(ust, alt, 0)
        If Not _closed AndAlso mlStyle.Caps_Line_End Then Kapak(ust, alt, son)
        If mlStyle.DisplayJoints Then
            ' An open path gets joints only at its interior points, while a closed path gets them
            ' at every point.
            For i As Integer = If(_closed, 0, 1) To If(_closed, son, son - 1)
                Kapak(ust, alt, i)
            Next
        End If
        Gl.glEnd()
    End Sub
    Private Shared Sub Ucgen(ByVal a As Vector, ByVal b As Vector, ByVal c As Vector)
        Gl.glVertex3d(a.X, a.Y, a.Z)
        Gl.glVertex3d(b.X, b.Y, b.Z)
        Gl.glVertex3d(c.X, c.Y, c.Z)
    End Sub
    Private Sub Kapak(ByVal ust As Integer, ByVal alt As Integer, ByVal i As Integer)
        Gl.glVertex3d(cizgiler(ust)(i).X, cizgiler(ust)(i).Y, cizgiler(ust)(i).Z)
        Gl.glVertex3d(cizgiler(alt)(i).X, cizgiler(alt)(i).Y, cizgiler(alt)(i).Z)
    End Sub
    ''' <summary>
    ''' One element line, solid or with the dash pattern of lt running on around its corners.
    ''' </summary>
    Private Sub CizgiCiz(ByVal pts As List(Of Vector), ByVal lt As CizgiTipi)
        If lt IsNot Nothing AndAlso lt.segments IsNot Nothing AndAlso lt.segments.Count > 0 Then
            Dim sf As Double = LinetypeScale * lt.LineTypeScale
            ' A zero combined scale would make the dashes zero length, so 1 is used instead.
            If sf = 0 Then sf = 1
            ' These are reset once for each element line, not once per segment, so lineCok1
            ' carries its dash position from one segment into the next.
            bwk = 1
            bwl = 0
            For i As Integer = 0 To pts.Count - 2
                lineCok1(Me, pts(i), pts(i + 1), lt, sf)
            Next
            ' The closing segment runs through the same dash state.
            If _closed Then lineCok1(Me, pts(pts.Count - 1), pts(0), lt, sf)
        Else
            Gl.glBegin(If(_closed, Gl.GL_LINE_LOOP, Gl.GL_LINE_STRIP))
            For Each v As Vector In pts
                Gl.glVertex3d(v.X, v.Y, v.Z)
            Next
            Gl.glEnd()
        End If
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        If cizgiler Is Nothing Then regenVertex()
        ' This is a preview only: each element line is drawn shifted, and nothing stored is
        ' changed.
        For Each c As List(Of Vector) In cizgiler
            Gl.glBegin(If(_closed, Gl.GL_LINE_LOOP, Gl.GL_LINE_STRIP))
            For Each v As Vector In c
                Gl.glVertex3d(v.X + dx, v.Y + dy, v.Z + dz)
            Next
            Gl.glEnd()
        Next
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ' Only the path moves; the element lines are rebuilt from it, since they are never shifted
        ' themselves.
        For i As Integer = 0 To Points.Count - 1
            Points(i).Location += New Vector(dx, dy, dz)
        Next
        regenVertex()
    End Sub
    ''' <summary>
    ''' This applies f to every path point, then rebuilds the lines, the box and the display list,
    ''' in that order.
    ''' </summary>
    Private Sub Donustur(ByVal f As Func(Of Vector, Vector))
        For i As Integer = 0 To Points.Count - 1
            Points(i).Location = f(Points(i).Location)
        Next
        regenVertex()
        BBoxupdate()
        regen()
    End Sub
    Private Sub Onizle(ByVal f As Func(Of Vector, Vector))
        ' The copy gets ID 0, so it draws directly and never recompiles the original's display
        ' list. It also gets its own Points array before the transform is applied.
        Dim tmp As MultiLine = DirectCast(Me.MemberwiseClone, MultiLine)
        tmp.ID = 0
        tmp.Points = DirectCast(Points.Clone, PolylineVertex())
        For i As Integer = 0 To tmp.Points.Count - 1
            tmp.Points(i).Location = f(tmp.Points(i).Location)
        Next
        tmp.regenVertex()
        ' Move with no offset draws the transformed copy's lines as the preview.
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        ' Grips run from 1 to Points.Count, matching Points(GripNo - 1).
        If GripNo < 1 OrElse GripNo > Points.Count Then Exit Sub
        Dim tmp As MultiLine = DirectCast(Me.MemberwiseClone, MultiLine)
        tmp.ID = 0
        tmp.Points = DirectCast(Points.Clone, PolylineVertex())
        ' The raw cursor coordinate is used as the new location, and Pt is not used.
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
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(p.X, p.Y, p.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Onizle(Function(v) A.H.Rotate_vector3D(v - p1, EksenPt2, Aci) + p1)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Donustur(Function(v) A.H.Rotate_vector3D(v - p1, EksenPt2, Aci) + p1)
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Onizle(Function(v) AynaNokta(v, p1, p2))
    End Sub
    ''' <summary>
    ''' The path is mirrored and walked backwards, so each element line stays on the mirrored side.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        ' The array is reversed in place before the transform, and Donustur then rebuilds the
        ' lines from the reversed order.
        Array.Reverse(Points)
        Donustur(Function(v) AynaNokta(v, p1, p2))
    End Sub
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Donustur(Function(v) OlcekNokta(v, p1, sFactor))
    End Sub

    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim m As MultiLine = DirectCast(Me.MemberwiseClone, MultiLine)
        ' MemberwiseClone would share the Points array and fill colour, so both are replaced with
        ' copies.
        If Points IsNot Nothing Then m.Points = DirectCast(Points.Clone, PolylineVertex())
        If _Fillcolor IsNot Nothing Then m._Fillcolor = _Fillcolor.Clone
        ' This gives the copy its own cizgiler lists, built from its own Points.
        m.regenVertex()
        Obj = m
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If cizgiler Is Nothing Then regenVertex()
        If cizgiler.Count = 0 OrElse cizgiler(0).Count < 2 Then Exit Sub
        If _Filled Then
            Dim ust, alt As Integer
            DisCizgiler(ust, alt)
            ' The fill outline is the top line walked forward and then the bottom line walked
            ' backward, which forms one closed ring around the band.
            Dim alan As New List(Of Vector)(cizgiler(ust))
            For i As Integer = cizgiler(alt).Count - 1 To 0 Step -1
                alan.Add(cizgiler(alt)(i))
            Next
            DolguluYaz(alan, True, False, _Fillcolor, True, Gr, pen1, Panpt, scale1)
        End If
        For Each c As List(Of Vector) In cizgiler
            CizgiDiziYaz(c, _closed, Gr, pen1, Panpt, scale1)
        Next
    End Sub
    Public Overrides Function GetList() As String
        ' Fields are separated by tabs.
        Dim st As String = ListeBasligi() & "Style: " & StyleName & Chr(9)
        For i As Integer = 0 To Points.Count - 1
            ' Vertices are numbered from 1, the same as the grip numbers.
            st &= (i + 1) & ": " & Points(i).Location.ToString & Chr(9)
        Next
        Return st
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
End Class
