Imports Tao.OpenGl

''' <summary>
''' A leader, Type 18: a line from points(0) through the other points with DimText beside its last
''' point, drawn in the dimension style. TypeAlt StrightLeader and splineLeader mark the first
''' point with a dot, splineLeader runs a spline through the points; any other TypeAlt puts the
''' style's arrow block on points(0). vertexler holds the drawn path, index 0 repeating the first.
''' </summary>
Public Class Leader
    Inherits Entity
    Public Enum LeaderType
        None = 0
        StrightLeader = 1
        splineLeader = 2
    End Enum
    ''' <summary>
    ''' DimDataUpdate needs at least two entries to set DimAngle and place the text; with fewer it
    ''' only rebuilds the path. points(0) is the end that gets the arrow or dot.
    ''' </summary>
    Public points() As PolylineVertex
    ''' <summary>
    ''' Drawing, printing and the bounding box read from index 1, so a path with one distinct point
    ''' gives an array of length 2, and drawalt and Print skip it.
    ''' </summary>
    Public vertexler() As Vector
    Public DimText As String
    ''' <summary>
    ''' Owned by the leader: Kopya gives each copy its own text object, so changing a preview's text
    ''' leaves this one alone.
    ''' </summary>
    Public TextObj As New TextObj
    ''' <summary>
    ''' Read in DimDataUpdate and drawalt for the overall scale, text height, offset, colours and
    ''' arrow block.
    ''' </summary>
    Public MyDimStyle As DimensionStyle
    ''' <summary>
    ''' Direction from points(1) to points(0) in degrees; the arrow block is turned by DimAngle + 180.
    ''' </summary>
    Public DimAngle As Double

    ''' <summary>
    ''' Creates an empty leader that is neither compiled nor added to a layer.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The first argument and PolygonMode are not used; the Type is always 18. The dimension style
    ''' is the document's current one.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal points() As PolylineVertex, ByVal Text As String, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, ByVal LineWeight1 As LineWeight)
        Me.Type = EntityType.Leader
        Me.ID = ID
        Me.points = points
        DimText = Text
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = LineWeight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        ' When the current style can't be read, the exception is dropped and MyDimStyle keeps its
        ' previous value.
        Try
            MyDimStyle = ActiveDoc1.CurrentDimStyle
        Catch ex As Exception
        End Try
        ' Geometry comes first because BBoxupdate reads vertexler and the text box. The display
        ' list is next, and the leader joins the collection last.
        DimDataUpdate()
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the path, DimAngle and the text: DimText at the style's height, one text offset
    ''' above the last point, to the left of it when the last segment runs leftwards.
    ''' </summary>
    Public Sub DimDataUpdate()
        ' Consecutive points at the same location are kept once, so (0,0), (0,0), (5,0) gives a
        ' two-point path.
        Dim yol As New List(Of Vector)
        If points IsNot Nothing Then
            For Each p As PolylineVertex In points
                If yol.Count = 0 OrElse (p.Location - yol(yol.Count - 1)).norm2 > 0 Then yol.Add(p.Location)
            Next
        End If
        ' The spline is used only with three or more distinct points. It gets half of
        ' segmentsayisi, but never less than 4.
        If TypeAlt = LeaderType.splineLeader AndAlso yol.Count > 2 Then yol = Spline.CatmullRom(yol, False, Math.Max(4, segmentsayisi \ 2))
        ' VB's ReDim takes an upper bound, so three path points give indices 0 to 3.
        ReDim vertexler(yol.Count)
        For i As Integer = 0 To yol.Count - 1
            vertexler(i + 1) = yol(i)
        Next
        ' With an empty path, vertexler(0) keeps its default value.
        If yol.Count > 0 Then vertexler(0) = yol(0)
        If points Is Nothing OrElse points.Count < 2 Then Exit Sub
        ' Uses the raw points rather than the deduplicated path. For points(0)=(0,0) and
        ' points(1)=(10,0), d=(-10,0) and DimAngle=180, so the arrow block turns by 360.
        Dim d As Vector = points(0).Location - points(1).Location
        DimAngle = Math.Atan2(d.Y, d.X) * 180 / Math.PI
        ' An overall scale of 0 counts as 1 here and in the arrow size.
        Dim olcek As Double = If(MyDimStyle.DimScaleOverall = 0, 1, MyDimStyle.DimScaleOverall)
        ' For example, TextHeight 0.18 at scale 10 gives 1.8, and a style FontSize of 2 makes it
        ' 3.6. A product of zero falls back to 2.5.
        Dim yukseklik As Double = MyDimStyle.TextHeight * olcek
        If MyDimStyle.TextStyle IsNot Nothing AndAlso MyDimStyle.TextStyle.FontSize <> 0 Then yukseklik *= MyDimStyle.TextStyle.FontSize
        If yukseklik = 0 Then yukseklik = 2.5
        TextObj.TextStyle = MyDimStyle.TextStyle
        TextObj.textStr = If(DimText, "")
        TextObj.FontSize = CSng(yukseklik)
        TextObj._Layer = _Layer
        ' Without a style text colour the text is ByLayer (index 256).
        TextObj._Color = If(MyDimStyle.TextColor, New AciColor(256))
        ' The text stays horizontal whatever the leader's direction.
        TextObj.Angle.Z = 0
        ' Text placement uses only the last two raw points.
        Dim son As Vector = points(points.Count - 1).Location
        Dim onceki As Vector = points(points.Count - 2).Location
        Dim aralik As Double = MyDimStyle.TextOffset * olcek
        ' For example, TextOffset 0.09 at scale 10 gives aralik 0.9, so with the last point at
        ' (10,5) the origin is (10.9,5.9).
        TextObj.Origin = son + New Vector(aralik, aralik, 0)
        If TextObj.TextStyle IsNot Nothing Then
            ' Points(1) is reset before measuring so that BBoxupdate gives the width at the new
            ' origin.
            TextObj.Points(1) = New Vector
            TextObj.BBoxupdate()
            ' On a leftward last segment the text's right edge sits aralik left of the point. With
            ' width 4 the origin becomes (5.1,5.9). The second BBoxupdate refreshes the box at the
            ' final spot.
            If son.X < onceki.X Then TextObj.Origin = son + New Vector(-aralik - TextObj.BOundingBox.Width, aralik, 0)
            TextObj.BBoxupdate()
        End If
    End Sub

    Public Overrides Sub BBoxupdate()
        ' The path is built lazily when it has never been computed.
        If vertexler Is Nothing Then DimDataUpdate()
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        ' Index 0 is skipped because it repeats index 1.
        For i As Integer = 1 To vertexler.Count - 1
            minX = Math.Min(minX, vertexler(i).X) : maxX = Math.Max(maxX, vertexler(i).X)
            minY = Math.Min(minY, vertexler(i).Y) : maxY = Math.Max(maxY, vertexler(i).Y)
        Next
        If TextObj.TextStyle IsNot Nothing AndAlso Not String.IsNullOrEmpty(TextObj.textStr) Then
            Dim t As RectangleF = TextObj.BOundingBox
            minX = Math.Min(minX, t.X) : maxX = Math.Max(maxX, t.Right)
            minY = Math.Min(minY, t.Y) : maxY = Math.Max(maxY, t.Bottom)
        End If
        ' With no path and no text, min stays above max and the previous box is kept.
        If minX > maxX Then Exit Sub
        BOundingBox.X = minX
        BOundingBox.Y = minY
        ' A degenerate box is widened to 0.01 so that it can still be picked.
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
    End Sub
    Public Overrides Sub regen()
        ' The path and text are rebuilt even when ID is 0, but then no list is compiled.
        DimDataUpdate()
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    Public Overrides Sub Draw()
        ' The compiled list holds what drawalt emitted during regen. While ColorDrawing is set,
        ' drawalt runs live so that its outline branch applies.
        If ID <> 0 AndAlso Not ColorDrawing Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub
    ''' <summary>
    ''' Path in the style's extension line colour (index 0 or 256: the layer's), the arrow or dot on
    ''' points(0), then the text in the style's text colour.
    ''' </summary>
    Public Overrides Sub drawalt()
        If vertexler Is Nothing Then DimDataUpdate()
        ' Fewer than three entries means fewer than two distinct path points, so nothing is drawn.
        If vertexler.Count < 3 Then Exit Sub
        ' When ColorDrawing or Selected is set, the colour the caller set stays in place.
        If Not ColorDrawing AndAlso Not Selected Then
            Dim c As AciColor = MyDimStyle.ExtLineColor
            If c Is Nothing OrElse c.Index = 0 OrElse c.Index = 256 Then c = _Layer.color
            Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
        End If
        Dim yol As New List(Of Vector)
        For i As Integer = 1 To vertexler.Count - 1
            yol.Add(vertexler(i))
        Next
        CizgiDiziCiz(yol, False)
        ' The dot or arrow goes on the raw first point, not on the spline path.
        Dim uc As Vector = points(0).Location
        If TypeAlt = LeaderType.StrightLeader OrElse TypeAlt = LeaderType.splineLeader Then
            Gl.glPointSize(4)
            Gl.glBegin(Gl.GL_POINTS)
            Gl.glVertex3d(uc.X, uc.Y, uc.Z)
            Gl.glEnd()
        ElseIf MyDimStyle.DimArrow1 IsNot Nothing AndAlso MyDimStyle.DimArrow1.ID <> 0 Then
            ' The arrow block is scaled by ArrowSize times the overall scale and rotated to point
            ' from points(1) towards points(0).
            Dim oran As Double = MyDimStyle.ArrowSize * If(MyDimStyle.DimScaleOverall = 0, 1, MyDimStyle.DimScaleOverall)
            Gl.glPushMatrix()
            Gl.glTranslated(uc.X, uc.Y, uc.Z)
            Gl.glRotated(DimAngle + 180, 0, 0, 1)
            Gl.glScaled(oran, oran, oran)
            Gl.glCallList(MyDimStyle.DimArrow1.ID)
            Gl.glPopMatrix()
        End If
        If TextObj.TextStyle Is Nothing OrElse String.IsNullOrEmpty(TextObj.textStr) Then Exit Sub
        If Not ColorDrawing AndAlso Not Selected Then
            Dim c As AciColor = MyDimStyle.TextColor
            If c Is Nothing OrElse c.Index = 0 OrElse c.Index = 256 Then c = _Layer.color
            Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
        End If
        ' The text is outlined only for this call and is reset right after it.
        If ColorDrawing Then TextObj.Outline = True
        TextObj.drawalt()
        TextObj.Outline = False
    End Sub
    ''' <summary>
    ''' Preview only: push and pop restore the matrix, and the stored geometry is unchanged.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)
        drawalt()
        Gl.glPopMatrix()
    End Sub
    ''' <summary>
    ''' Shifts every stored point and rebuilds the path and text from them.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For i As Integer = 0 To points.Count - 1
            points(i).Location += New Vector(dx, dy, dz)
        Next
        DimDataUpdate()
    End Sub
    ''' <summary>
    ''' Applies f to each stored point, then rebuilds path, box and list in that order, because each
    ''' step reads the previous one's result.
    ''' </summary>
    Private Sub Donustur(ByVal f As Func(Of Vector, Vector))
        For i As Integer = 0 To points.Count - 1
            points(i).Location = f(points(i).Location)
        Next
        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' The copy has ID 0, so its drawalt draws immediately and never recompiles this leader's
    ''' display list. Its own points array keeps the stored points untouched.
    ''' </summary>
    Private Sub Onizle(ByVal f As Func(Of Vector, Vector))
        Dim tmp As Leader = Kopya()
        tmp.ID = 0
        For i As Integer = 0 To tmp.points.Count - 1
            tmp.points(i).Location = f(tmp.points(i).Location)
        Next
        tmp.DimDataUpdate()
        tmp.drawalt()
    End Sub
    ''' <summary>
    ''' Grip i + 1 is points(i): the preview draws the leader with that point at rawcoord.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        ' Grip numbers run from 1 to points.Count; others are ignored.
        If GripNo < 1 OrElse GripNo > points.Count Then Exit Sub
        Dim no As Integer = GripNo - 1
        ' The preview moves every point at the same location as the grip. MoveGripEnd moves only
        ' points(GripNo - 1).
        Onizle(Function(v) If(v = points(no).Location, rawcoord, v))
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        If GripNo < 1 OrElse GripNo > points.Count Then Exit Sub
        points(GripNo - 1).Location = rawcoord
        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        ' Rotates about an axis through p1: shift to the origin, rotate, then shift back.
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
    ''' A copy with its own points and its own text object.
    ''' </summary>
    Private Function Kopya() As Leader
        ' MemberwiseClone shares vertexler and MyDimStyle. vertexler stays shared until the copy's
        ' DimDataUpdate gives it a new array.
        Dim l As Leader = DirectCast(Me.MemberwiseClone, Leader)
        If points IsNot Nothing Then l.points = DirectCast(points.Clone, PolylineVertex())
        Dim t As Entity = Nothing
        TextObj.Clone(t)
        l.TextObj = DirectCast(t, TextObj)
        Return l
    End Function
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = Kopya()
    End Sub
    ''' <summary>
    ''' Leaders draw nothing here while points are being picked.
    ''' </summary>
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        ' The same two-distinct-point check as drawalt.
        If vertexler Is Nothing OrElse vertexler.Count < 3 Then Exit Sub
        Dim yol As New List(Of Vector)
        For i As Integer = 1 To vertexler.Count - 1
            yol.Add(vertexler(i))
        Next
        CizgiDiziYaz(yol, False, Gr, pen1, Panpt, scale1)
        If TextObj.TextStyle IsNot Nothing AndAlso Not String.IsNullOrEmpty(TextObj.textStr) Then TextObj.Print(Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Function GetList() As String
        ' Points are numbered from 1, matching the grip numbers.
        Dim st As String = ListeBasligi() & "Text: " & DimText & Chr(9)
        For i As Integer = 0 To points.Count - 1
            st &= (i + 1) & ": " & points(i).Location.ToString & Chr(9)
        Next
        Return st
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        ' Only the general properties from Entity are exposed: colour, layer, line type, scale and
        ' weight.
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
End Class
