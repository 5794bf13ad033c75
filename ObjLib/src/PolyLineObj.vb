' Models a polyline entity whose vertices carry a location, a bulge and start and end widths, and
' draws it through OpenGL or prints it onto a Graphics. Points holds the editable vertices.
' regenVertex expands them into vertexler, leaving index 0 empty, replacing arcs by sample points
' and ending a closed outline on its first point again. regen rebuilds vertexler, picks the fill
' colour, triangulates a filled outline and recompiles the display list that Draw replays when ID
' is non-zero. Move, Rotate and Mirror only draw previews, while MoveEnd, RotateEnd, MirrorEnd and
' ScaleEnd change Points.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Math
Imports System.Globalization
Imports Tao.OpenGl

Public Class PolyLineObj
    Inherits Entity
    ''' <summary>
    ''' A holds the length last computed by Lenght or GetList. a_ holds the signed area last
    ''' computed by the Area getter or GetList.
    ''' </summary>
    Private A As Double
    Private a_ As Double
    ''' <summary>
    ''' These flags are public, so writing them directly skips the rebuilding that the Closed,
    ''' Border and Filled setters do. _Filled also decides in the Closed setter whether the polyline
    ''' may be opened.
    ''' </summary>
    Public _Closed As Boolean
    Public _Border As Boolean
    Public _Filled As Boolean
    Public _Fillcolor As New AciColor
    ''' <summary>
    ''' Points is the source geometry, and vertexler is rebuilt from it by regenVertex. Example:
    ''' open straight points A, B, C give vertexler = {empty, A, B, C}, and the same points closed
    ''' give {empty, A, B, C, A}.
    ''' </summary>
    Public Points() As PolylineVertex
    Public vertexler() As PolylineVertex
    Public OzelRenk As Integer
    Private _LayerNew1 As Layers
    ''' <summary>
    ''' Color1 keeps the chosen fill colour as red, green and blue in X, Y and Z. regen sets it and
    ''' records it in the display list before the triangles.
    ''' </summary>
    Private Color1 As Vector
    ''' <summary>
    ''' Each triangle index P1..P3 counts from 0 over vertexler without its placeholder, so readers
    ''' add 1. P1_Obj..P3_Obj name the contour, where 1 means the outline. TriangulateAyarla puts a
    ''' copy of the outline in Contours(0), and addContour appends other contours from index 1 on.
    ''' </summary>
    Public Triangles() As TriangleEski
    Public Contours() As ContourStruc

    ''' <summary>
    ''' While regenVertex runs, B and b_ hold the current vertex's start and end widths, and
    ''' draw3pArc gives every arc point B as both widths. Afterwards B is the largest width found,
    ''' and drawalt, Move and Print treat B = 0 as a polyline with no width.
    ''' </summary>
    Private B As Double
    Private b_ As Double

    ''' <summary>
    ''' VertexList exists only while regenVertex runs. That method creates it, draw3pArc appends arc
    ''' points to it, and it is cleared once copied into vertexler.
    ''' </summary>
    Private VertexList As List(Of PolylineVertex)

    ''' <summary>
    ''' Grows Triangles by one slot and stores the triangle there, so each call reallocates the
    ''' array. Triangles must already exist, because its Count is read first.
    ''' </summary>
    Public Sub addTriangles(ByVal Triangle1 As TriangleEski)
        Dim i As Integer = Triangles.Count
        ReDim Preserve Triangles(i)
        Triangles(i) = Triangle1
    End Sub

    ''' <summary>
    ''' Appends a contour that copies Points1's locations. When Contours is Nothing, slot 0 is
    ''' created first and left blank, so the first contour added lands at index 1. This matches
    ''' CalcArea_trimethod, which reads Contours(P_Obj - 1) only when that index is not 0. Example:
    ''' starting from Nothing, two calls fill Contours(1) and Contours(2).
    ''' </summary>
    Public Sub addContour(Points1() As Vector)
        If Contours Is Nothing Then
            ReDim Contours(0)
        End If
        Dim i As Integer = Contours.Count
        ReDim Preserve Contours(i)
        ReDim Contours(i).Points(Points1.Count - 1)
        Contours(i).Points(Points1.Count - 1).Location = Nothing
        For j = 0 To Points1.Count - 1
            Contours(i).Points(j).Location = Points1(j)
        Next
    End Sub

    ''' <summary>
    ''' Draws the outline dashed with the entity's own linetype through Kesikli_drawPolyline.
    ''' </summary>
    Public Sub kesiklicizgigenerate()
        Kesikli_drawPolyline(Me.MyLineType)
    End Sub
    ''' <summary>
    ''' Recomputes BOundingBox from vertexler, so a bulged segment counts by its arc points and not
    ''' only by its end vertices. Only X and Y are measured.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        If Not Points Is Nothing Then
            ' vertexler is built first if it has never been built, because the extents are read
            ' from it.
            If vertexler Is Nothing Then regenVertex()


            Dim j, i As Integer
            PolylinePointsCount = Points.Count
            Dim lowerLeft1 As New Vector
            Dim upperRight1 As New Vector

            ' The extremes start at plus and minus 1e11, so the first vertex read replaces all
            ' four. The loop starts at 1 because index 0 of vertexler is the empty placeholder.
            lowerLeft1.X = 1.0E+11
            lowerLeft1.Y = 1.0E+11
            upperRight1.X = -1.0E+11
            upperRight1.Y = -1.0E+11
            For i = 1 To vertexler.Count - 1
                If vertexler(i).Location.X < lowerLeft1.X Then
                    lowerLeft1.X = vertexler(i).Location.X

                End If

                If vertexler(i).Location.Y < lowerLeft1.Y Then
                    lowerLeft1.Y = vertexler(i).Location.Y

                End If

                If vertexler(i).Location.X > upperRight1.X Then
                    upperRight1.X = vertexler(i).Location.X

                End If

                If vertexler(i).Location.Y > upperRight1.Y Then
                    upperRight1.Y = vertexler(i).Location.Y
                End If
            Next i
            Dim X_length As Double = Math.Abs(lowerLeft1.X - upperRight1.X)
            Dim Y_length As Double = Math.Abs(lowerLeft1.Y - upperRight1.Y)

            ' A side shorter than 0.001 is widened to 0.01, so a horizontal or vertical polyline
            ' still gets a box with area. Example: (0,0) to (5,0) gives width 5 and height 0.01.
            If X_length < 0.001 Then X_length = 0.01

            If Y_length < 0.001 Then Y_length = 0.01

            ' When TypeAlt is non-zero, the box becomes square on its longer side and stays
            ' anchored at the lower-left corner: 5 by 0.01 becomes 5 by 5.
            If Me.TypeAlt <> 0 Then
                If X_length > Y_length Then
                    Y_length = X_length

                Else
                    X_length = Y_length

                End If
            End If
            Me.BOundingBox.X = lowerLeft1.X
            Me.BOundingBox.Y = lowerLeft1.Y
            Me.BOundingBox.Width = X_length
            Me.BOundingBox.Height = Y_length
        End If
    End Sub

    ''' <summary>
    ''' Runs only when _Filled is set and vertexler has at least three entries, the placeholder
    ''' included. It turns the outline counterclockwise, rebuilds vertexler, stores a copy of it as
    ''' Contours(0) and replaces Triangles with the ear-clipping result for that single region.
    ''' </summary>
    Public Sub TriangulateAyarla()
        If vertexler.Count >= 3 AndAlso _Filled Then
            Dim area_ As New Vector

            ' area_ sums Newell's normal over the outline, wrapping the last point back to index
            ' 1. Its Z part is twice the signed XY area and is positive when the points run
            ' counterclockwise. Example: (0,0), (1,0), (1,1), (0,1) gives Z = 2, and the same
            ' square in the other order gives -2.
            For i = 1 To vertexler.Count - 1
                Dim idx2 As Object
                If i < vertexler.Count - 1 Then
                    idx2 = i + 1
                Else
                    idx2 = 1
                End If

                area_.X += ((vertexler(i).Location.Y - vertexler(idx2).Location.Y) * (vertexler(i).Location.Z + vertexler(idx2).Location.Z))
                area_.Y += ((vertexler(i).Location.Z - vertexler(idx2).Location.Z) * (vertexler(i).Location.X + vertexler(idx2).Location.X))
                area_.Z += ((vertexler(i).Location.X - vertexler(idx2).Location.X) * (vertexler(i).Location.Y + vertexler(idx2).Location.Y))

                Dim bb As Object = i
            Next
            ' A clockwise outline is rebuilt in reverse order so the triangulator gets a
            ' counterclockwise one. Points itself is replaced, so the stored vertex order of a
            ' filled polyline flips.
            If area_.Z < 0 Then
                Dim jj As Integer = 0
                Dim Points_() As PolylineVertex
                ReDim Points_(Points.Count - 1)
                ' Example with four points: Points_ becomes P3, P2, P1, P0. P3's new bulge and
                ' widths come from P2, because k = (3 + 3) Mod 4 = 2 and the segment from P2 is
                ' the one that ended at P3.
                For j = Points.Count - 1 To 0 Step -1
                    Points_(jj) = New PolylineVertex
                    Points_(jj).Location = New Vector(Points(j).Location.X, Points(j).Location.Y, Points(j).Location.Z)
                    ' The segment now leaving Points(j) is the one that came into it, run backwards, so
                    ' its bulge changes sign and its start and end widths swap.
                    Dim k As Integer = (j + Points.Count - 1) Mod Points.Count
                    Points_(jj).Bulge = -Points(k).Bulge
                    Points_(jj).StartWidth = Points(k).EndWidth
                    Points_(jj).EndWidth = Points(k).StartWidth
                    jj += 1
                Next
                Points = Points_
            End If


            ' vertexler is rebuilt from the possibly reversed Points before the triangulation
            ' input is read from it.
            regenVertex()

            ReDim Contours(0)
            ReDim Triangles(0)
            ' Contours(0) and Point2D both hold vertexler without its placeholder, so a triangle
            ' index n refers to vertexler(n + 1), as TriangleDraw and CalcArea_trimethod read it.
            ReDim Contours(0).Points(vertexler.Count - 2)
            Dim Point2D(vertexler.Count - 2) As Vector
            For i = 1 To vertexler.Count - 1
                Contours(0).Points(i - 1) = Nothing
                Contours(0).Points(i - 1).Location = New Vector(vertexler(i).Location.X, vertexler(i).Location.Y, vertexler(i).Location.Z)
                Point2D(i - 1) = vertexler(i).Location
            Next

            ' The triangulator takes a Collection of reginfo regions. This outline is passed as
            ' one region numbered 1, and the returned list replaces Triangles entirely.
            Dim Segments52 As New Collection
            Dim regioninfo As New reginfo
            regioninfo.SegmentPtler = Point2D
            regioninfo.RegionNo = 1
            Segments52.Add(regioninfo)
            Dim trianglesList As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(Segments52)
            Triangles = trianglesList.ToArray
        End If
    End Sub

    ''' <summary>
    ''' Computes the shoelace area over vertexler's X and Y, treating the outline as closed by
    ''' wrapping the last point back to vertexler(1). The sign follows the point order: (0,0),
    ''' (1,0), (1,1), (0,1) gives +1, and the reverse order gives -1. In a closed polyline the
    ''' repeated first point adds a zero term. Arcs count by their sample points.
    ''' </summary>
    Public Function CalcAreaNowell() As Double
        Dim Sum As Double = 0
        For i As Integer = 1 To vertexler.Count - 1
            If i < vertexler.Count - 1 Then
                Sum += (vertexler(i + 1).Location.X + vertexler(i).Location.X) * (vertexler(i + 1).Location.Y - vertexler(i).Location.Y)
            Else
                Sum += (vertexler(1).Location.X + vertexler(i).Location.X) * (vertexler(1).Location.Y - vertexler(i).Location.Y)
            End If
        Next
        Return (Sum / 2)
    End Function

    ''' <summary>
    ''' Sums the triangle areas, each taken as half the length of the cross product of two edge
    ''' vectors, so Z is included and no term is negative. A corner whose P_Obj is 1 is read from
    ''' vertexler with the placeholder offset. Any other corner is read from Contours(P_Obj - 1) at
    ''' the bare index.
    ''' </summary>
    Public Function CalcArea_trimethod() As Double
        Dim Area_ As Double = 0
        Dim p1, p2, p3 As Vector
        For i = 0 To Triangles.Count - 1
            Dim contour_ As Integer = Triangles(i).P1_Obj - 1
            If contour_ = 0 Then
                p1 = vertexler(Triangles(i).P1 + 1).Location
            Else
                p1 = Contours(contour_).Points(Triangles(i).P1).Location
            End If

            contour_ = Triangles(i).P2_Obj - 1
            If contour_ = 0 Then
                p2 = vertexler(Triangles(i).P2 + 1).Location
            Else
                p2 = Contours(contour_).Points(Triangles(i).P2).Location
            End If

            contour_ = Triangles(i).P3_Obj - 1
            If contour_ = 0 Then
                p3 = vertexler(Triangles(i).P3 + 1).Location
            Else
                p3 = Contours(contour_).Points(Triangles(i).P3).Location
            End If

            Dim vec1 As Vector = p2 - p1
            Dim vec2 As Vector = p3 - p1

            Dim vect5 As Vector = vec1.crossProduct(vec1, vec2)
            Area_ += (vect5.norm2 / 2)
        Next
        Return Area_
    End Function

    ''' <summary>
    ''' The setter stores the flag and loads Color1 from the layer for a ByBlock or ByLayer fill, or
    ''' from the fill colour otherwise. It then calls regen, which chooses Color1 again with the
    ''' entity colour taken into account and triangulates when filled.
    ''' </summary>
    <DisplayName("Filled"), Category("General Polygon"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Filled() As Boolean
        Get
            Return (_Filled)
        End Get
        Set(ByVal Val As Boolean)
            _Filled = Val

            Select Case _Fillcolor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Color1.X = _Layer.color.gl_r
                    Color1.Y = _Layer.color.gl_g
                    Color1.Z = _Layer.color.gl_b

                Case Else
                    Color1.X = _Fillcolor.gl_r
                    Color1.Y = _Fillcolor.gl_g
                    Color1.Z = _Fillcolor.gl_b
            End Select
            regen()
        End Set
    End Property

    <Category("General Polygon"), Description("Fill color"), DisplayName("Fill color"), Editor(GetType(UITypeEditor_Layer_color), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property FillColor() As AciColor
        Get
            ' The getter hands SecilenLayerColor the colour the fill is actually drawn in,
            ' following the same choice regen makes for Color1, but it returns the stored fill
            ' colour itself.
            If _Color.Index <> 0 And _Color.Index <> 256 Then
                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        SecilenLayerColor = _Color
                    Case Else
                        SecilenLayerColor = _Fillcolor

                End Select

            Else
                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        If _Color.UseTrueColor = False Then
                            SecilenLayerColor = _Layer.color
                        Else
                            SecilenLayerColor = _Color
                        End If
                    Case Else
                        SecilenLayerColor = _Fillcolor

                End Select
            End If

            Return (_Fillcolor)
        End Get
        Set(ByVal Val As AciColor)
            _Fillcolor = Val
            regen()
        End Set
    End Property

    <Category("General Polygon"), DisplayName("Border"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Border() As Boolean
        Get
            Return (_Border)
        End Get
        Set(ByVal Val As Boolean)

            ' Border affects only how a filled shape is drawn. The bounding box is refreshed
            ' before regen recompiles the display list with or without the outline.
            _Border = Val
            BBoxupdate()

            regen()

        End Set
    End Property

    <Category("Geometry Size"), DisplayName("Area"), DefaultValue("1.0"), [ReadOnly](True)>
    Public Property Area() As Object
        Get
            ' The area is recomputed by CalcAreaNowell on every read and returned as text, so it
            ' keeps its sign. A clockwise unfilled outline shows a negative area, while a filled
            ' outline shows a positive one once regen has triangulated it, because that turns it
            ' counterclockwise.
            a_ = CalcAreaNowell()
            Return a_.ToString(aCR, CultureInfo.CreateSpecificCulture(wZ))
        End Get
        Set(ByVal Val As Object)
            a_ = Val
        End Set
    End Property
    <Category("Geometry Size"), DisplayName("Lenght"), DefaultValue("1.0"), [ReadOnly](True)>
    Public Property Lenght() As Object
        Get
            ' The length is measured along vertexler, so each arc counts by the chords between its
            ' sample points and comes out slightly shorter than the true arc. The result is
            ' rounded to four decimals.
            Dim _A As Double = 0
            For i = 1 To vertexler.Count - 2
                _A += (vertexler(i).Location - vertexler(i + 1).Location).norm2
            Next
            If Me.Closed Then
                _A += (vertexler(vertexler.Count - 1).Location - vertexler(1).Location).norm2
            End If
            A = _A
            Return Math.Round(A, 4)
        End Get
        Set(ByVal Val As Object)

        End Set
    End Property

    <Category("Misc"), DisplayName("Closed")>
    Public Property Closed() As Boolean
        Get
            Return (_Closed)
        End Get
        Set(ByVal Value As Boolean)
            ' A filled polyline cannot be opened: setting False while _Filled is true keeps it
            ' closed. A change rebuilds vertexler, because a closed polyline repeats Points(0) at
            ' its end and also expands a bulge on its last vertex.
            If _Filled = True And Value = False Then
                _Closed = True
            Else
                _Closed = Value
            End If


            regenVertex()
            regen()
        End Set
    End Property


    <Category("Geometry"), DisplayName("Vertex number"), DefaultValue("1.0"), [ReadOnly](False), TypeConverter(GetType(UITypeEditor_PolyLineVertex))>
    Public Property Vertex() As Integer
        Get
            Return (ActiveVertex)
        End Get
        Set(ByVal Value As Integer)
            ' Vertex numbers count from 1, so number 1 selects Points(0). Setting one points the
            ' vertex preview at that location and renders the document so the preview appears.
            ActiveVertex = Value

            PolylineVertexPreviewPoint = Me.Points(Class1.ActiveVertex - 1).Location
            PolylineVertexPreview = True
            ActiveDoc1.render()

        End Set
    End Property


    <Category("Geometry"), DisplayName("Vertex X"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property VertexX() As Double
        Get
            ' Reads from Points, not vertexler, rounded to four decimals for display. The X, Y and
            ' Z setters write straight into Points, then regen rebuilds the expanded points and
            ' the display list, and BBoxupdate refreshes the box.
            Return (Math.Round(Points(ActiveVertex - 1).Location.X, 4))
        End Get
        Set(ByVal Value As Double)
            Points(Class1.ActiveVertex - 1).Location.X = Value
            regen()
            BBoxupdate()

        End Set
    End Property

    <Category("Geometry"), DisplayName("Vertex Y"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property VertexY() As Double
        Get
            Return (Math.Round(Points(ActiveVertex - 1).Location.Y, 4))
        End Get
        Set(ByVal Value As Double)
            Points(Class1.ActiveVertex - 1).Location.Y = Value
            regen()
            BBoxupdate()

        End Set
    End Property

    <Category("Geometry"), DisplayName("Vertex Z"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property VertexZ() As Double
        Get
            Return (Math.Round(Points(ActiveVertex - 1).Location.Z, 4))
        End Get
        Set(ByVal Value As Double)
            Points(Class1.ActiveVertex - 1).Location.Z = Value
            regen()
            BBoxupdate()

        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the given Points array, starts unfilled with no border and takes the linetype scale
    ''' from the active page. It finishes by building vertexler, compiling the display list when ID
    ''' is non-zero and registering the entity in the draw order.
    ''' </summary>
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer,
                   ByVal Points() As PolylineVertex,
                   ByVal Closed As Boolean,
                   ByVal LayerName As Layers, colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, LineWeight1 As LineWeight)

        Me.Type = EntityType.PolyLine
        Me.ID = ID
        _Closed = Closed
        Me.Points = Points
        Me._Layer = LayerName
        Me._Color = colors
        Me._LineTypeScale = ActiveDoc1.activePage.ActiveLineTypeScale
        Me._LineWeight = LineWeight1
        Me.MyLineType = CizgiTip
        _Filled = False
        _Fillcolor = New AciColor(256)
        _Border = False
        Me.regenVertex()
        Me.regen()
        drawOrderArr.newEntityAddUpdate(Me)
    End Sub

    Public Overrides Sub Draw()
        ' A non-zero ID names the display list compiled by regen, so drawing replays it. With ID 0
        ' the geometry is drawn directly on every call.
        If Me.ID <> 0 Then
            gl.glCallList(Me.ID)
            Return
        End If
        drawalt()
    End Sub

    ''' <summary>
    ''' Draws the fill first when filled, then the outline in one of three ways. A plain line strip
    ''' is used when no vertex has width or there is a single point. Quads from plinewidtCiz are
    ''' used when B shows a width. Dash segments through DrawLineSegment are used when the linetype
    ''' has segments.
    ''' </summary>
    Public Overrides Sub drawalt()
        If Me._Filled = True Then
            Drawaltfilled()
            ' The border colour is set only outside ColorDrawing mode. In that mode the colour
            ' current at the call is kept for the outline.
            If Me._Border = True AndAlso ColorDrawing = False Then
                If Me._Color.Index = 256 Then
                    gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                Else
                    gl.glColor3f(Me._Color.gl_r, Me._Color.gl_g, Me._Color.gl_b)
                End If
            End If
        End If

        If Me.MyLineType.segments.Count = 0 Then
            ' After regenVertex, B is the largest width in the polyline. vertexler.Count - 1 = 1
            ' means a single point, from which plinewidtCiz cannot build a quad.
            If B = 0 Or vertexler.Count - 1 = 1 Then
                gl.glBegin(gl.GL_LINE_STRIP)
                For i As Integer = 1 To vertexler.Count - 1
                    gl.glVertex3f(vertexler(i).Location.X, vertexler(i).Location.Y, vertexler(i).Location.Z)
                Next
                If Me._Closed = True Then
                    gl.glVertex3f(vertexler(1).Location.X, vertexler(1).Location.Y, vertexler(1).Location.Z)
                End If
                gl.glEnd()
                Exit Sub
            End If

            Dim dummy As New Vector
            ' plinewidtCiz draws with OpenGL when its mode equals EF(), so the empty scale, pan,
            ' Graphics and pen passed here are not read.
            plinewidtCiz(EF(), dummy, dummy, Nothing, Nothing)
            Exit Sub
        End If

        ' The dash scale is the entity's linetype scale times the linetype's own, and a product of
        ' 0 falls back to 1. Example: 2 × 0.5 gives 1, and 0 × 3 also gives 1. Each segment ends
        ' on i + 1. A closed polyline's closing segment is the last pair, because regenVertex
        ' repeated the first point.
        Dim sf As Double = Me.LinetypeScale * Me.MyLineType.LineTypeScale
        If sf = 0 Then sf = 1
        DrawingCounter = 1
        alreadyStroked = 0
        For i As Integer = 1 To vertexler.Count - 2
            DrawLineSegment(Me, vertexler(i).Location, vertexler(i + 1).Location, Me.MyLineType, sf)
        Next
    End Sub

    ''' <summary>
    ''' glBasla opens a polygon when Filled and separate line pairs otherwise. glBitir closes
    ''' whichever primitive is open, so the two calls must be paired, with vertices sent between
    ''' them.
    ''' </summary>
    Public Sub glBasla()
        If Filled = True Then
            gl.glBegin(gl.GL_POLYGON)
        Else
            gl.glBegin(gl.GL_LINES)
        End If


    End Sub
    Public Sub glBitir()
        gl.glEnd()

    End Sub


    ''' <summary>
    ''' Rebuilds everything derived from Points: vertexler, the fill colour in Color1, the triangles
    ''' of a filled polyline and the display list under a non-zero ID. The geometry setters,
    ''' RotateEnd, MirrorEnd and ScaleEnd call it after changing Points.
    ''' </summary>
    Public Overrides Sub regen()
        ' A polyline with no linetype gets the collection's first linetype and the layer stored
        ' under Bt before anything is drawn.
        If Me.MyLineType Is Nothing Then
            Me.MyLineType = ActiveDoc1.LineTypesCollection(1)
            Me._Layer = ActiveDoc1.activePage.LayerCollection(Bt)

        End If
        regenVertex()

        If Me._Filled = True Then
            ' When the entity colour index is neither 0 nor 256, a ByBlock or ByLayer fill takes
            ' the entity colour. Otherwise, a ByBlock or ByLayer fill takes the layer colour, or
            ' the entity colour when that uses a true colour. Any other fill index is used as it
            ' is.
            If _Color.Index <> 0 And _Color.Index <> 256 Then

                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        Me.Color1.X = _Color.gl_r
                        Me.Color1.Y = _Color.gl_g
                        Me.Color1.Z = _Color.gl_b

                    Case Else
                        Me.Color1.X = _Fillcolor.gl_r
                        Me.Color1.Y = _Fillcolor.gl_g
                        Me.Color1.Z = _Fillcolor.gl_b

                End Select
            Else
                Select Case _Fillcolor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        If _Color.UseTrueColor = False Then
                            Me.Color1.X = _Layer.color.gl_r
                            Me.Color1.Y = _Layer.color.gl_g
                            Me.Color1.Z = _Layer.color.gl_b
                        Else
                            Me.Color1.X = _Color.gl_r
                            Me.Color1.Y = _Color.gl_g
                            Me.Color1.Z = _Color.gl_b

                        End If
                    Case Else
                        Me.Color1.X = _Fillcolor.gl_r
                        Me.Color1.Y = _Fillcolor.gl_g
                        Me.Color1.Z = _Fillcolor.gl_b

                End Select
            End If


            TriangulateAyarla()
        End If


        ' The old list is deleted and recompiled under the same ID, so Draw keeps calling the same
        ' name.
        If Me.ID <> 0 Then
            gl.glDeleteLists(Me.ID, 1)
            gl.glNewList(Me.ID, gl.GL_COMPILE)

            ' For an unfilled polyline, drawalt sets no colour of its own, so the colour current
            ' when the list is replayed applies. A filled one records its fill colour and, with a
            ' border, the border colour.
            If Me._Filled = False Then
                Me.drawalt()
            Else
                gl.glColor3f(Color1.X, Color1.Y, Color1.Z)
                Me.Drawaltfilled()
                If Me._Border = True Then
                    If Me._Color.Index = 256 Then
                        gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    Else
                        gl.glColor3f(Me._Color.gl_r, Me._Color.gl_g, Me._Color.gl_b)
                    End If

                    ' With _Filled cleared drawalt draws only the outline, so the fill above
                    ' keeps its own colour.
                    _Filled = False
                    Me.drawalt()
                    _Filled = True
                End If
            End If

            gl.glEndList()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds vertexler from Points. Index 0 is always an empty placeholder, so every reader of
    ''' vertexler starts at 1. Straight vertices are copied one to one. A vertex with a non-zero
    ''' bulge is replaced by the points of its arc, which draw3pArc appends to VertexList; that list
    ''' exists only while this method runs. A bulge on the last point of an open polyline is
    ''' skipped because no following point ends its arc; a closed one's ends at Points(0). When
    ''' Closed is set, Points(0) is appended again, so the closing edge ends on an ordinary vertexler point.
    ''' </summary>
    Sub regenVertex()

        B = 0
        Dim maxWidth As Double = 0
        VertexList = New List(Of PolylineVertex)
        VertexList.Add(Nothing)
        ReDim vertexler(0)

        Dim V As New Vector
        For i As Integer = 0 To Points.Count - 1
            ' The widths are read before any arc is built, because draw3pArc copies Me.B into
            ' every arc point it adds. The largest width is tracked in maxWidth and stored in B at
            ' the end.
            B = Points(i).StartWidth
            b_ = Points(i).EndWidth

            If B > maxWidth Then maxWidth = B
            If b_ > maxWidth Then maxWidth = b_

            ' A straight vertex is copied as it is. A bulged vertex is not added itself: the arc's
            ' first sample point, at the same angle, stands in for it.
            If Points(i).Bulge = 0 Then
                Dim PV3 As New PolylineVertex
                PV3.Location = Points(i).Location
                PV3.StartWidth = B
                PV3.EndWidth = b_
                VertexList.Add(PV3)
            Else
                If i = Points.Count - 1 And Not Closed Then Exit For
                ' The arc runs to the next point, wrapping to Points(0) for the last vertex of a
                ' closed polyline. Its middle point is the chord midpoint moved sideways by half
                ' the chord times the bulge, to the right of the direction of travel when the
                ' bulge is positive. Example: (0,0) with bulge 1 to (2,0) gives (1,-1), a half
                ' circle of radius 1 below the chord.
                Dim j As Integer = (i + 1) Mod Points.Count
                Dim c As Vector = (Points(i).Location + Points(j).Location) / 2
                Dim r As Double = (Points(i).Location - Points(j).Location).norm2 / 2 * Points(i).Bulge
                Dim k As New Vector(0, 0, 1)
                Dim segDir As New Vector
                segDir = (Points(j).Location - Points(i).Location).norm
                Dim x_ As New Vector
                x_ = x_.crossProduct(segDir, k)
                ' Only X and Y are set, so the midpoint lies at Z 0.
                Dim vert_0 As New Vector
                vert_0.X = c.X + (r * x_.X)
                vert_0.Y = c.Y + (r * x_.Y)
                draw3pArc(Points(i).Location, vert_0, Points(j).Location)
            End If
        Next

        If Me.Closed = True Then

            Dim PV3 As New PolylineVertex
            PV3.Location = Points(0).Location
            PV3.StartWidth = Points(0).StartWidth
            PV3.EndWidth = Points(0).EndWidth
            VertexList.Add(PV3)
        End If
        vertexler = VertexList.ToArray
        VertexList = Nothing
        B = maxWidth


    End Sub
    ''' <summary>
    ''' Draws each segment of a wide polyline as a four-corner polygon. It uses OpenGL when mode1
    ''' equals EF(); otherwise it fills onto gr in pen1's colour after scaling, panning and flipping
    ''' Y. vert(0) and vert(1) are the start corners and vert(2) and vert(3) the end corners, each
    ''' offset by perV from the centre line. At a joint, perV lies on the bisector of the two
    ''' segment normals and is lengthened by 1 / cos of half the turn, so neighbouring quads share
    ''' the mitred corners.
    ''' </summary>
    Sub plinewidtCiz(mode1 As String, scale1 As Vector, panpt As Vector, gr As Graphics, pen1 As Pen)

        Dim vert(3) As Vector
        Dim nextvec, temp, temp1, temp2, perV As Vector
        Dim startW, endW As Double
        Dim FirstmidpointV0, FirstmidpointV1 As Vector

        ' In a closed polyline the loop stops before the segment into the repeated first point.
        ' That closing segment is drawn after the loop, from the last mitre and the first one
        ' saved in FirstmidpointV0 and FirstmidpointV1.
        For i = 1 To vertexler.Count - 2
            If i = vertexler.Count - 2 And Me.Closed = True Then
                Exit For
            End If
            ' The first segment sets its own start corners: square to the segment when open, or
            ' mitred with the closing edge from vertexler(Count - 2) when closed. Both its ends
            ' use vertexler(1)'s widths.
            If i = 1 Then
                startW = vertexler(i).StartWidth
                If Me.Closed = False Then
                    Dim vert0 As New Vector
                    Dim vert1 As New Vector
                    vert0 = vertexler(i).Location
                    vert1 = vertexler(i + 1).Location
                    Dim vn As Vector = (vert1 - vert0).norm
                    nextvec = vn.crossProduct(vn, New Vector(0, 0, 1))
                    perV = nextvec * startW / 2
                    vert(0) = vert0 + perV
                    vert(1) = vert0 - perV
                Else
                    Dim vert0 As New Vector
                    Dim vert1 As New Vector
                    vert0 = vertexler(vertexler.Count - 2).Location
                    vert1 = vertexler(i).Location
                    Dim vn As Vector = (vert1 - vert0).norm
                    temp1 = vn.crossProduct(vn, New Vector(0, 0, 1))
                    vert0 = vertexler(i).Location
                    vert1 = vertexler(i + 1).Location
                    Dim vn2 As Vector = (vert1 - vert0).norm
                    temp2 = vn2.crossProduct(vn2, New Vector(0, 0, 1))
                    ' The dot product of the two unit normals is the cosine of the turn, and half
                    ' that angle sets the mitre length. Example: a right-angle corner with width 1
                    ' gives ang = 45°, so perV has length 0.5 / cos 45°, about 0.71, along the
                    ' bisector.
                    Dim ang As Double = (Math.Acos(vn2.dot_product(temp1, temp2))) / 2
                    perV = (temp1 + temp2).norm * startW / 2 / Math.Cos(ang)
                    vert(0) = vert0 + perV
                    vert(1) = vert0 - perV

                    FirstmidpointV0 = vert(0)
                    FirstmidpointV1 = vert(1)

                    nextvec = temp2

                End If

                endW = vertexler(i).EndWidth

                ' When another segment follows, the end corners are mitred with it and nextvec
                ' moves on to that segment's normal. At the last segment the end is cut square at
                ' vertexler(i + 1).
                If i + 2 < vertexler.Count Then
                    Dim vert0 As New Vector
                    Dim vert1 As New Vector
                    vert0 = vertexler(i + 1).Location
                    vert1 = vertexler(i + 2).Location
                    Dim vn As Vector = (vert1 - vert0).norm
                    temp1 = vn.crossProduct(vn, New Vector(0, 0, 1))
                    Dim ang As Double = (Math.Acos(vn.dot_product(nextvec, temp1))) / 2
                    perV = (nextvec + temp1).norm * endW / 2 / Math.Cos(ang)
                    ' The end corners go minus then plus, the reverse of the start corners, so the
                    ' four corners run round the quad instead of crossing it.
                    vert(2) = vert0 - perV
                    vert(3) = vert0 + perV
                    nextvec = temp1
                Else
                    Dim vert0 As New Vector
                    Dim vert1 As New Vector
                    vert0 = vertexler(i).Location
                    vert1 = vertexler(i + 1).Location
                    Dim vn As Vector = (vert1 - vert0).norm
                    temp1 = vn.crossProduct(vn, New Vector(0, 0, 1))
                    Dim ang As Double = (Math.Acos(vn.dot_product(nextvec, temp1))) / 2
                    perV = (nextvec + temp1).norm * endW / 2 / Math.Cos(ang)
                    vert(2) = vert1 - perV
                    vert(3) = vert1 + perV
                    nextvec = temp1
                End If

            End If
            ' A later segment takes its start corners from perV as the previous joint left it, so
            ' it starts at the width the previous segment ended with. Only after a thin segment,
            ' which leaves perV at zero, does the start use this vertex's StartWidth, cut square.
            If i > 1 Then
                startW = vertexler(i).StartWidth
                endW = vertexler(i).EndWidth
                If startW <> 0 Or endW <> 0 Then

                    Dim vert0 As New Vector
                    Dim vert1 As New Vector
                    vert0 = vertexler(i).Location
                    If perV.X = 0 And perV.Y = 0 Then
                        startW = vertexler(i).StartWidth

                        vert0 = vertexler(i).Location
                        vert1 = vertexler(i + 1).Location
                        Dim vn As Vector = (vert1 - vert0).norm
                        nextvec = vn.crossProduct(vn, New Vector(0, 0, 1))
                        perV = nextvec * startW / 2

                    End If

                    vert(0) = vert0 + perV
                    vert(1) = vert0 - perV
                    If i + 2 < vertexler.Count Then
                        ' When the following vertex has zero start width, this segment ends square
                        ' instead of mitring into a thin segment.
                        If vertexler(i + 1).StartWidth <> 0 Then
                            vert0 = vertexler(i + 1).Location
                            vert1 = vertexler(i + 2).Location
                            Dim vn As Vector = (vert1 - vert0).norm
                            temp = vn.crossProduct(vn, New Vector(0, 0, 1))
                            Dim ang As Double = (Math.Acos(vn.dot_product(nextvec, temp))) / 2
                            perV = (nextvec + temp).norm * endW / 2 / Math.Cos(ang)
                            vert(2) = vert0 - perV
                            vert(3) = vert0 + perV
                            nextvec = temp
                        Else
                            vert0 = vertexler(i).Location
                            vert1 = vertexler(i + 1).Location
                            Dim vn As Vector = (vert1 - vert0).norm
                            temp = vn.crossProduct(vn, New Vector(0, 0, 1))
                            perV = (temp) * endW / 2
                            vert(2) = vert1 - perV
                            vert(3) = vert1 + perV
                            nextvec = temp
                        End If
                    Else
                        vert0 = vertexler(i).Location
                        vert1 = vertexler(i + 1).Location
                        Dim vn As Vector = (vert1 - vert0).norm
                        temp = vn.crossProduct(vn, New Vector(0, 0, 1))
                        perV = (temp) * endW / 2
                        vert(2) = vert1 - perV
                        vert(3) = vert1 + perV
                        nextvec = temp
                    End If
                Else
                    ' A segment with no width is drawn as a plain line, and perV is zeroed so the
                    ' next wide segment starts square.
                    perV.X = 0
                    perV.Y = 0
                End If
            End If
            If endW <> 0 Or startW <> 0 Then
                If mode1 = EF() Then
                    gl.glBegin(gl.GL_POLYGON)
                    gl.glVertex2f(vert(0).X, vert(0).Y)
                    gl.glVertex2f(vert(1).X, vert(1).Y)
                    gl.glVertex2f(vert(2).X, vert(2).Y)
                    gl.glVertex2f(vert(3).X, vert(3).Y)
                    gl.glEnd()
                Else
                    Dim curvePoints2(3) As PointF
                    ' Graphics coordinates are the world coordinates times scale1 minus panpt,
                    ' with Y negated because screen Y grows downward.
                    curvePoints2(0) = New PointF(vert(0).X * scale1.X - panpt.X, (vert(0).Y * scale1.Y - panpt.Y) * -1)
                    curvePoints2(1) = New PointF(vert(1).X * scale1.X - panpt.X, (vert(1).Y * scale1.Y - panpt.Y) * -1)
                    curvePoints2(2) = New PointF(vert(2).X * scale1.X - panpt.X, (vert(2).Y * scale1.Y - panpt.Y) * -1)
                    curvePoints2(3) = New PointF(vert(3).X * scale1.X - panpt.X, (vert(3).Y * scale1.Y - panpt.Y) * -1)
                    gr.FillPolygon(New SolidBrush(pen1.Color), curvePoints2)

                End If
            Else
                Dim vert0 As New Vector
                Dim vert1 As New Vector


                vert0 = vertexler(i).Location
                vert1 = vertexler(i + 1).Location
                If mode1 = EF() Then
                    gl.glBegin(gl.GL_LINES)
                    gl.glVertex2f(vert0.X, vert0.Y)
                    gl.glVertex2f(vert1.X, vert1.Y)
                    gl.glEnd()
                Else
                    Dim curvePoints2(1) As PointF
                    curvePoints2(0) = New PointF(vert0.X * scale1.X - panpt.X, (vert0.Y * scale1.Y - panpt.Y) * -1)
                    curvePoints2(1) = New PointF(vert1.X * scale1.X - panpt.X, (vert1.Y * scale1.Y - panpt.Y) * -1)
                    gr.DrawLines(pen1, curvePoints2)

                End If
            End If
        Next i
        ' The closing quad joins the last mitre, at vertexler(Count - 2), to the first segment's
        ' saved mitre at the start point. Its corners are ordered so the polygon does not cross
        ' itself.
        If Me.Closed = True Then
            Dim vv As Vector

            vv = vertexler(vertexler.Count - 2).Location
            vert(0) = vv - perV
            vert(1) = vv + perV

            Dim vv2 As Vector = vertexler(1).Location

            vert(2) = FirstmidpointV0
            vert(3) = FirstmidpointV1
            If mode1 = EF() Then
                gl.glBegin(gl.GL_POLYGON)
                gl.glVertex2f(vert(0).X, vert(0).Y)
                gl.glVertex2f(vert(1).X, vert(1).Y)
                gl.glVertex2f(vert(2).X, vert(2).Y)
                gl.glVertex2f(vert(3).X, vert(3).Y)
                gl.glEnd()
            Else
                Dim curvePoints2(3) As PointF
                curvePoints2(0) = New PointF(vert(0).X * scale1.X - panpt.X, (vert(0).Y * scale1.Y - panpt.Y) * -1)
                curvePoints2(1) = New PointF(vert(1).X * scale1.X - panpt.X, (vert(1).Y * scale1.Y - panpt.Y) * -1)
                curvePoints2(2) = New PointF(vert(2).X * scale1.X - panpt.X, (vert(2).Y * scale1.Y - panpt.Y) * -1)
                curvePoints2(3) = New PointF(vert(3).X * scale1.X - panpt.X, (vert(3).Y * scale1.Y - panpt.Y) * -1)
                gr.FillPolygon(New SolidBrush(pen1.Color), curvePoints2)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Uses the same dash loop as drawalt, scaled by the entity's linetype scale times its
    ''' linetype's own, with 0 replaced by 1.
    ''' </summary>
    Sub Kesikli_drawPolyline(ByVal CizgiTip1 As CizgiTipi)

        Dim sf As Double


        sf = Me.LinetypeScale * Me.MyLineType.LineTypeScale
        If sf = 0 Then sf = 1

        DrawingCounter = 1
        alreadyStroked = 0
        For i As Integer = 1 To vertexler.Count - 2

            DrawLineSegment(Me, vertexler(i).Location, vertexler(i + 1).Location, Me.MyLineType, sf)

        Next
    End Sub
    ''' <summary>
    ''' Appends to VertexList the points of the circular arc through P1, p2 and p3, running from P1
    ''' to p3 at a fixed angular step, each point carrying the width in Me.B. Nothing is appended
    ''' when FindCircle_3Point returns False. It can run only inside regenVertex, where VertexList
    ''' exists.
    ''' </summary>
    Public Sub draw3pArc(ByVal P1 As Vector, ByVal p2 As Vector, ByVal p3 As Vector)

        Dim rad1 As Double
        Dim Pt1 As New Vector
        Dim angle1, angle2, angle3 As Double
        Dim miktar As Double
        If FindCircle_3Point(P1, p2, p3, Pt1, rad1) = True Then


            ' Acos gives angles from 0 to π, so a point below the centre is mapped to 2π minus
            ' that angle, which puts all three angles in 0 to 2π.
            Dim X_Axis As New Vector(1, 0, 0)
            Dim p0 As New Vector
            p0 = (P1 - Pt1).norm
            angle1 = Math.Acos(X_Axis.dot_product(X_Axis, p0))
            If p0.Y < 0 Then
                angle1 = (2 * PI) - angle1
            End If

            Dim p4 As New Vector
            p4 = (p3 - Pt1).norm
            angle2 = Math.Acos(X_Axis.dot_product(X_Axis, p4))
            If p4.Y < 0 Then
                angle2 = (2 * PI) - angle2
            End If

            Dim p5 As New Vector
            p5 = (p2 - Pt1).norm
            angle3 = Math.Acos(X_Axis.dot_product(X_Axis, p5))
            If p5.Y < 0 Then
                angle3 = (2 * PI) - angle3
            End If


            ' angle1 and angle2 are swapped when the counterclockwise sweep from angle1 to angle2
            ' would miss the middle point's angle3. The Else branch covers a sweep that crosses 0.
            ' Example: angle1 = 350°, angle2 = 10° and angle3 = 5° keep their order, but angle3 =
            ' 180° swaps them.
            If angle1 < angle2 Then
                If (angle3 < angle1 Or angle3 > angle2) Then
                    Dim buangle As Double = angle1
                    angle1 = angle2
                    angle2 = buangle

                End If
            Else


                If Not (angle3 > angle1 And angle3 < 2 * PI) Then
                    If Not (angle3 > 0 And angle3 < angle2) Then
                        Dim buangle As Double = angle1
                        angle1 = angle2
                        angle2 = buangle


                    End If
                End If
            End If

            Dim X1, Y1 As Double

            X1 = Pt1.X + (rad1 * Cos(angle1))
            Y1 = Pt1.Y + (rad1 * Sin(angle1))

            ' len1 is about 0 while angle1 is still P1's angle. After a swap len2 becomes the
            ' small one, which decides below which end the points start from.
            Dim len1 As Double = Math.Sqrt(CDbl(P1.X - X1) ^ 2 + CDbl(P1.Y - Y1) ^ 2)
            X1 = Pt1.X + (rad1 * Cos(angle2))
            Y1 = Pt1.Y + (rad1 * Sin(angle2))
            Dim len2 As Double = Math.Sqrt(CDbl(P1.X - X1) ^ 2 + CDbl(P1.Y - Y1) ^ 2)

            ' Adding 2π makes the sweep from angle1 to angle2 increase even across 0: 350° to 10°
            ' becomes 350° to 370°.
            If angle1 > angle2 Then

                angle2 = angle2 + (2 * PI)
            End If

            ' The step is a full turn divided by segmentsayisiPoly, or 45° when kesikliCizgi is
            ' set. Example: with a 10° step, a half circle from 0° to 180° adds points at 0°, 10°
            ' and so on up to 170°, then the exact end, 19 points in all up to rounding in the
            ' loop.
            miktar = (2 * PI) / segmentsayisiPoly
            If kesikliCizgi = True Then miktar = (PI / 180 * 45)

            ' Without a swap, P1 sits at angle1 and the points climb to angle2. After a swap, P1
            ' sits at angle2 and the loop steps down to angle1. Either way the list runs from P1
            ' to p3 and ends on the exact end point.
            If len1 < len2 Then
                Dim vert_113 As New Vector(0, 0, 0)

                For i As Double = angle1 To angle2 - miktar Step miktar


                    vert_113.X = Pt1.X + (rad1 * Cos(i))
                    vert_113.Y = Pt1.Y + (rad1 * Sin(i))
                    Dim PV3 As New PolylineVertex
                    PV3.Location = vert_113
                    PV3.StartWidth = Me.B
                    PV3.EndWidth = Me.B
                    VertexList.Add(PV3)
                Next i

                vert_113.X = Pt1.X + (rad1 * Cos(angle2))
                vert_113.Y = Pt1.Y + (rad1 * Sin(angle2))
                Dim PV1 As New PolylineVertex
                PV1.Location = vert_113
                PV1.StartWidth = Me.B
                PV1.EndWidth = Me.B
                VertexList.Add(PV1)

                ' ActiveDoc1.Entitydic receives a point on the circle a small fixed angle back
                ' from the arc's end, inside the arc.
                Dim vert_1 As Vector = ActiveDoc1.Entitydic
                vert_1.X = Pt1.X + (rad1 * Cos(angle2 - 0.024543692606170259))
                vert_1.Y = Pt1.Y + (rad1 * Sin(angle2 - 0.024543692606170259))
                ActiveDoc1.Entitydic = vert_1
            Else
                For i As Double = angle2 To angle1 + miktar Step -miktar

                    Dim vert_113 As New Vector

                    vert_113.X = Pt1.X + (rad1 * Cos(i))
                    vert_113.Y = Pt1.Y + (rad1 * Sin(i))

                    Dim PV3 As New PolylineVertex
                    PV3.Location = vert_113
                    PV3.StartWidth = Me.B
                    PV3.EndWidth = Me.B
                    VertexList.Add(PV3)

                Next i
                Dim vert_end As Vector

                vert_end.X = Pt1.X + (rad1 * Cos(angle1))
                vert_end.Y = Pt1.Y + (rad1 * Sin(angle1))

                Dim PV1 As New PolylineVertex
                PV1.Location = vert_end
                PV1.StartWidth = Me.B
                PV1.EndWidth = Me.B
                VertexList.Add(PV1)

                Dim vert_1 As Vector

                vert_1.X = Pt1.X + (rad1 * Cos(angle1 + 0.024543692606170259))
                vert_1.Y = Pt1.Y + (rad1 * Sin(angle1 + 0.024543692606170259))
                ActiveDoc1.Entitydic = vert_1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the polyline shifted by dx, dy and dz in immediate mode without changing Points;
    ''' MoveEnd applies the shift. A filled polyline with triangles previews as its outline only.
    ''' Otherwise a thin polyline previews as a shifted line strip and a wide one is drawn by
    ''' plinewidtCiz. MoveGrip2 calls it with zero offsets to draw an edited shape.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)

        If Not Me.Triangles Is Nothing AndAlso _Filled = True Then

            gl.glBegin(gl.GL_LINE_STRIP)

            For i As Integer = 1 To vertexler.Count - 1
                gl.glVertex3f(vertexler(i).Location.X + dx, vertexler(i).Location.Y + dy, vertexler(i).Location.Z + dz)
            Next
            If Me.Closed = True Then
                gl.glVertex3f(vertexler(1).Location.X + dx, vertexler(1).Location.Y + dy, vertexler(1).Location.Z + dz)
            End If
            gl.glEnd()
            Return
        Else

            If _Filled = False Or Me.Triangles Is Nothing Then
                If B = 0 Then

                    gl.glBegin(gl.GL_LINE_STRIP)

                    For i As Integer = 1 To vertexler.Count - 1
                        gl.glVertex3f(vertexler(i).Location.X + dx, vertexler(i).Location.Y + dy, vertexler(i).Location.Z + dz)
                    Next
                    If Me.Closed = True Then
                        gl.glVertex3f(vertexler(1).Location.X + dx, vertexler(1).Location.Y + dy, vertexler(1).Location.Z + dz)
                    End If
                    gl.glEnd()
                    Exit Sub
                End If


                Dim dummy As New Vector
                plinewidtCiz(EF(), dummy, dummy, Nothing, Nothing)
                Exit Sub
            End If
        End If

        If Points.Count > 2 Then
            If ColorDrawing = False Then gl.glColor3f(Color1.X, Color1.Y, Color1.Z)
            TriangleDraw()

            If Me._Border = True Then
                If ColorDrawing = False Then
                    If Me._Color.Index = 256 Then
                        gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    Else
                        gl.glColor3f(Me._Color.gl_r, Me._Color.gl_g, Me._Color.gl_b)

                    End If
                End If

                If Not Me.MyLineType.segments.Count = 0 Then
                    Dim sf As Double = Me.LinetypeScale * Me.MyLineType.LineTypeScale
                    If sf = 0 Then sf = 1
                    DrawingCounter = 1
                    alreadyStroked = 0
                    For i As Integer = 1 To vertexler.Count - 2
                        Call DrawLineSegment(Me, vertexler(i).Location, vertexler(i + 1).Location, Me.MyLineType, sf)
                    Next


                Else
                    gl.glBegin(gl.GL_LINE_STRIP)

                    For i As Integer = 1 To vertexler.Count - 1
                        gl.glVertex3f(vertexler(i).Location.X, vertexler(i).Location.Y, vertexler(i).Location.Z)
                    Next
                    If Me.Closed = True Then
                        Dim xx As Integer = vertexler.Count - 1
                        gl.glVertex3f(vertexler(1).Location.X, vertexler(1).Location.Y, vertexler(1).Location.Z)
                    End If
                    gl.glEnd()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Brackets the triangle fill between DolguBasla and DolguBitir.
    ''' </summary>
    Public Sub Drawaltfilled()
        DolguBasla()
        TriangleDraw()
        DolguBitir()
    End Sub

    ''' <summary>
    ''' Each triangle index is shifted by 1 for vertexler's placeholder, and only X and Y are sent,
    ''' so the fill lies at Z 0 whatever the vertices' Z. P1_Obj is not consulted here, so every
    ''' corner is read from vertexler. Nothing is drawn while Triangles is Nothing.
    ''' </summary>
    Public Sub TriangleDraw()
        If Not Triangles Is Nothing Then
            gl.glBegin(gl.GL_TRIANGLES)

            For i As Integer = 0 To Triangles.Count - 1
                Dim P1, P2, P3 As PolylineVertex
                P1 = vertexler(Triangles(i).P1 + 1)
                P2 = vertexler(Triangles(i).P2 + 1)
                P3 = vertexler(Triangles(i).P3 + 1)

                gl.glVertex2f(CSng(P1.Location.X), CSng(P1.Location.Y))
                gl.glVertex2f(CSng(P2.Location.X), CSng(P2.Location.Y))
                gl.glVertex2f(CSng(P3.Location.X), CSng(P3.Location.Y))
            Next

            gl.glEnd()
        End If
    End Sub
    ''' <summary>
    ''' Builds the text listing: the layer name, vertex locations numbered by their Points index,
    ''' then the length and signed area. These are computed as Lenght and Area compute them, but
    ''' left unrounded, and are kept in A and a_.
    ''' </summary>
    Public Overrides Function GetList() As String
        Dim st As String = EF()
        st = aCO
        st += Q1 + _Layer.Name + CRLF
        For i As Integer = 1 To Points.Count - 1
            st += (aCo_2 & (i) & aCP & Points(i).Location.ToString & CRLF)
        Next
        Dim pLen As Double = 0
        For i As Integer = 1 To vertexler.Count - 2
            pLen += (vertexler(i).Location - vertexler(i + 1).Location).norm2
        Next
        If Me.Closed Then
            pLen += (vertexler(vertexler.Count - 1).Location - vertexler(1).Location).norm2
        End If

        A = pLen
        a_ = CalcAreaNowell()
        st += (aCp_2 & (A) & CRLF)
        st += aCQ & a_ & CRLF
        Return st
    End Function

    ''' <summary>
    ''' Commits a move by shifting every entry of Points. vertexler, Triangles, the bounding box and
    ''' the display list are not rebuilt in this method.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For i As Integer = 0 To Points.Count - 1
            Points(i).Location.X += dx
            Points(i).Location.Y += dy
            Points(i).Location.Z += dz
        Next


    End Sub

    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    ''' <summary>
    ''' Fills this object's own Points array from Obje's values, with new location vectors, applies
    ''' one grip edit to it and draws the result with Move(0, 0, 0). griptip 0 moves vertex GripNo,
    ''' counted from 1, to rawcoord. griptip 1 edits the segment from Points(GripNo) to
    ''' Points(GripNo2), counted from 0. Obje must be a PolyLineObj.
    ''' </summary>
    Public Sub MoveGrip2(ByVal Obje As Entity, ByVal u As Integer, ByVal GripPt As Vector, ByVal rawcoord As Vector, ByVal GripNo As Integer, GripNo2 As Integer, griptip As Integer)
        Dim pl As PolyLineObj = Obje
        ReDim Points(pl.Points.Count - 1)
        For i = 0 To pl.Points.Count - 1
            Points(i).Bulge = pl.Points(i).Bulge
            Points(i).StartWidth = pl.Points(i).StartWidth
            Points(i).EndWidth = pl.Points(i).EndWidth
            Points(i).Location = New Vector(pl.Points(i).Location.X, pl.Points(i).Location.Y, pl.Points(i).Location.Z)
        Next
        _Closed = pl._Closed

        Select Case griptip
            Case 0
                Points(GripNo - 1).Location = rawcoord
                regenVertex()
                Me.Move(0, 0, 0)
            Case 1
                ' A bulged segment previews the arc through its two end points and the cursor
                ' without changing Points. A straight one is moved whole so its midpoint lands on
                ' rawcoord. Example: (0,0) to (2,0) dragged to (1,3) shifts both ends by (0,3),
                ' giving (0,3) to (2,3).
                If Points(GripNo).Bulge <> 0 Then
                    Dim arc1 As New Arc()
                    arc1.FindCircleFrom3p(Points(GripNo).Location, rawcoord, Points(GripNo2).Location)
                    arc1.DrawArc(arc1.Center, arc1._Radius, arc1._StartAngle, arc1._EndAngle)

                Else
                    Dim vecadd As Vector = rawcoord - ((Points(GripNo).Location + Points(GripNo2).Location) / 2)
                    Points(GripNo).Location += vecadd
                    Points(GripNo2).Location += vecadd
                    regenVertex()
                    Me.Move(0, 0, 0)

                End If
        End Select


        ' The current colour is reset to white once the preview is drawn.
        gl.glColor3f(1.0, 1.0, 1.0)
    End Sub

    ''' <summary>
    ''' Draws a preview only: each vertexler point is turned about p1 by doRotation with the given
    ''' axis and angle and sent as one line strip. Points stays unchanged until RotateEnd.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim r2 As New Vector
        gl.glBegin(gl.GL_LINE_STRIP)

        For i As Integer = 1 To vertexler.Count - 1

            r2 = vertexler(i).Location - p1
            r2 = doRotation(r2, EksenPt2, Aci)
            r2 += p1
            gl.glVertex3f(r2.X, r2.Y, r2.Z)
        Next
        gl.glEnd()
    End Sub

    ''' <summary>
    ''' Commits the rotation to Points about p1 with bulges left unchanged, then rebuilds the
    ''' expanded points, the bounding box and the display list.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        For i As Integer = 0 To Points.Count - 1
            Dim buV As New Vector
            buV = Points(i).Location - p1
            buV = doRotation(buV, EksenPt2, Aci)
            buV += p1
            Points(i).Location = buV
        Next
        regenVertex()
        BBoxupdate()
        regen()
    End Sub


    ''' <summary>
    ''' Previews the reflection across the line through p1 and p2. It is drawn from Points, so
    ''' bulged segments appear as straight chords, and a closed polyline repeats Points(0) to close
    ''' the strip. Line stipple is switched off first.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        gl.glDisable(gl.GL_LINE_STIPPLE)


        Dim invert1 As Double

        Dim v1 As Vector


        gl.glBegin(gl.GL_LINE_STRIP)
        For i As Integer = 0 To Points.Count

            If i <> Points.Count Then
                v1 = Points(i).Location
            Else
                If Me.Closed = True Then
                    v1 = Points(0).Location
                Else
                    Exit For
                End If
            End If

            ' invert1 is the projection parameter (v1 - p1)·(p2 - p1) / |p2 - p1|². buPt1 is the
            ' foot of the perpendicular, and v6 lies the same distance beyond it. Example: p1
            ' (0,0), p2 (1,0) and v1 (2,3) give invert1 = 2, foot (2,0), distance 3 and image
            ' (2,-3).
            invert1 = (((((v1.X - p1.X) * (p2.X - p1.X)) +
                ((v1.Y - p1.Y) * (p2.Y - p1.Y)) +
                ((v1.Z - p1.Z) * (p2.Z - p1.Z))) /
                (((((p2.X - p1.X) * (p2.X - p1.X)) +
                ((p2.Y - p1.Y) * (p2.Y - p1.Y))) +
                ((p2.Z - p1.Z) * (p2.Z - p1.Z))))))

            Dim buPt1 As New Vector(p1.X + (invert1 * (p2.X - p1.X)), p1.Y + (invert1 * (p2.Y - p1.Y)), p1.Z + (invert1 * (p2.Z - p1.Z)))
            Dim r2 As Double
            r2 = (v1 - buPt1).norm2

            Dim v5 As Vector = (buPt1 - v1).norm
            Dim v6 As Vector = buPt1 + (v5 * r2)
            gl.glVertex3f(v6.X, v6.Y, v6.Z)


        Next
        gl.glEnd()


    End Sub

    ''' <summary>
    ''' Commits the reflection to Points with the same construction as Mirror, then rebuilds. Each
    ''' bulge is negated because a reflection reverses the turning direction, so a bulge of 1
    ''' becomes -1 and the arc stays on the mirrored side.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim invert1 As Double


        For i As Integer = 0 To Points.Count - 1

            Dim v1 As Vector = Points(i).Location

            invert1 = (((((v1.X - p1.X) * (p2.X - p1.X)) +
                ((v1.Y - p1.Y) * (p2.Y - p1.Y)) +
                ((v1.Z - p1.Z) * (p2.Z - p1.Z))) /
                (((((p2.X - p1.X) * (p2.X - p1.X)) +
                ((p2.Y - p1.Y) * (p2.Y - p1.Y))) +
                ((p2.Z - p1.Z) * (p2.Z - p1.Z))))))

            Dim buPt1 As New Vector(p1.X + (invert1 * (p2.X - p1.X)), p1.Y + (invert1 * (p2.Y - p1.Y)), p1.Z + (invert1 * (p2.Z - p1.Z)))
            Dim r2 As Double
            r2 = (v1 - buPt1).norm2

            Dim v5 As Vector = (buPt1 - v1).norm
            Dim v6 As Vector = buPt1 + (v5 * r2)


            Points(i).Location.X = v6.X
            Points(i).Location.Y = v6.Y
            Points(i).Location.Z = v6.Z
            Points(i).Bulge *= -1
        Next


        regenVertex()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Scales every point about p1 axis by axis: the unit direction times the distance rebuilds the
    ''' offset from p1, and each component is multiplied by the matching part of sFactor. Example:
    ''' p1 (0,0,0), point (2,4,0) and sFactor (2,0.5,1) give (4,2,0). Bulges are kept, then the
    ''' derived data is rebuilt.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim v5 As Vector
        For i As Integer = 0 To Points.Count - 1
            Dim distNorm As Vector = (Points(i).Location - p1).norm
            v5 = (p1 + (((Points(i).Location - p1).norm2) * (New Vector(distNorm.X * sFactor.X, distNorm.Y * sFactor.Y, distNorm.Z * sFactor.Z))))
            Points(i).Location = New Vector(v5.X, v5.Y, v5.Z)
        Next
        regenVertex()
        BBoxupdate()
        regen()
    End Sub


    ''' <summary>
    ''' Marks Points(gripno), counted from 0, with a red five-pixel point. The current colour stays
    ''' red afterwards.
    ''' </summary>
    Public Sub gripDraw(ByVal gripno As Integer)
        gl.glColor3f(1, 0, 0)
        gl.glPointSize(5)
        gl.glBegin(gl.GL_POINTS)
        gl.glVertex3f(Me.Points(gripno).Location.X, Me.Points(gripno).Location.Y, Me.Points(gripno).Location.Z)
        gl.glEnd()

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field, so arrays such as vertexler, Triangles and Contours
    ''' start out shared with this object until one side rebuilds them. Points is then replaced by a
    ''' new array filled field by field with this object's coordinates, bulges and widths, so the
    ''' clone gets its own Points array.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim Cloned As New PolyLineObj
        Cloned = Me.MemberwiseClone()

        ReDim Cloned.Points(Points.Count - 1)
        For i As Integer = 0 To Points.Count - 1
            Cloned.Points(i).Location = Nothing
            Cloned.Points(i).Location.X = Points(i).Location.X
            Cloned.Points(i).Location.Y = Points(i).Location.Y
            Cloned.Points(i).Location.Z = Points(i).Location.Z
            Cloned.Points(i).Bulge = Points(i).Bulge
            Cloned.Points(i).StartWidth = Points(i).StartWidth
            Cloned.Points(i).EndWidth = Points(i).EndWidth
        Next
        Obj = Cloned
    End Sub

    Public Overrides Sub EkrandaCizim(PolyPoints() As PolylineVertex, newMousePt As Vector)

    End Sub

    ''' <summary>
    ''' Applies the layer's line-weight settings through LayerLineWeightUpdate, then recompiles the
    ''' display list.
    ''' </summary>
    Public Overrides Sub LineWeightUpdate()
        LayerLineWeightUpdate(Me, Me._Layer, Me._LineWeight)
        regen()
    End Sub

    ''' <summary>
    ''' Returns the index i of the segment from Points(i) to the next point that a short diagonal
    ''' test line through testPt crosses nearest to testPt, or -1 when none does. An open polyline
    ''' has no segment after its last point.
    ''' </summary>
    Public Function GetClosestIndex(testPt As Vector) As Integer

        ' A straight segment counts only within this distance: the pick box size times 4, divided
        ' by the viewport's X scale factor. Example: 5 × 4 / 2 = 10.
        Dim Gripboxsize As Object = (Class1.ActiveGlobalSettings.Selection_PickboxSize * 4) / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X
        Dim Dist0 As Double = 1.0E+09
        Dim noRep As Integer = 0
        Dim v9 As Vector
        Dim v10 As Vector
        Dim x1 As Double = testPt.X
        Dim y1 As Double = testPt.Y
        ' The test line runs from (x - 1, y + 1) to (x + 1, y - 1), a fixed length in world
        ' coordinates whatever the zoom.
        Dim bbV1 As New Vector(x1 - 1, y1 + 1, 0)
        Dim bbV2 As New Vector(x1 + 1, y1 - 1, 0)
        Dim bbL As New Line
        bbL.StartPt = bbV1
        bbL.EndPt = bbV2
        Dim isParallel As Boolean
        Dim ipt1, ipt2 As Vector
        For i As Integer = 0 To Points.Count - 1
            v9 = Points(i).Location
            If i < Points.Count - 1 Then
                v10 = Points(i + 1).Location
            Else
                If Not _Closed Then
                    Exit For

                End If
                v10 = Points(0).Location

            End If

            Dim iPt As New Vector


            If Points(i).Bulge = 0 Then  ' Straight line segment
                If intersection_line_line_no_bbox(v9, v10, bbL.StartPt, bbL.EndPt, iPt, isParallel) = True Then
                    Dim dist1 As Double
                    dist1 = Math.Sqrt((iPt.X - x1) ^ 2 + (iPt.Y - y1) ^ 2)
                    If dist1 < Gripboxsize Then
                        If dist1 < Dist0 Then
                            Dist0 = dist1
                            noRep = i
                        End If
                    End If
                Else
                    ' When the first diagonal finds no crossing, the segment is tried against the
                    ' other diagonal, from (x + 1, y + 1) to (x - 1, y - 1).
                    bbV1 = New Vector(x1 + 1, y1 + 1, 0)
                    bbV2 = New Vector(x1 - 1, y1 - 1, 0)
                    bbL.StartPt = bbV1
                    bbL.EndPt = bbV2
                    If IntersectionBoundControl(v9, v10, bbL.StartPt, bbL.EndPt, iPt) = True Then
                        Dim dist1 As Double
                        dist1 = Math.Sqrt((iPt.X - x1) ^ 2 + (iPt.Y - y1) ^ 2)
                        If dist1 < Gripboxsize Then
                            If dist1 < Dist0 Then
                                Dist0 = dist1
                                noRep = i
                            End If
                        End If
                    End If
                End If


            Else ' Arc segment
                ' For an arc segment both crossings of the test line with the arc's circle are
                ' measured and the nearer one counts. No Gripboxsize limit is applied to arcs.
                Dim ArcSeg As Arc = GetArcFromIndex(i)
                If intersection_line_circle(bbL.StartPt, bbL.EndPt, ArcSeg, ipt1, ipt2) Then ' intersection with arc

                    Dim dist1 As Double
                    dist1 = Math.Sqrt((ipt1.X - x1) ^ 2 + (ipt1.Y - y1) ^ 2)
                    If dist1 < Dist0 Then
                        Dist0 = dist1
                        noRep = i
                    End If
                    dist1 = Math.Sqrt((ipt2.X - x1) ^ 2 + (ipt2.Y - y1) ^ 2)
                    If dist1 < Dist0 Then
                        Dist0 = dist1
                        noRep = i
                    End If
                End If
                ArcSeg = Nothing
            End If
        Next

        ' Dist0 still at its starting value of 1e9 means no segment qualified.
        If Dist0 = 1000000000.0 Then
            GetClosestIndex = -1
        Else
            GetClosestIndex = noRep
        End If
    End Function

    ''' <summary>
    ''' Arc of the bulged segment from Points(i) to the next point, which for the last index of a
    ''' closed polyline is Points(0). Its midpoint is found as in regenVertex. The end points are
    ''' passed in the arc's counterclockwise order: start to end for a positive bulge, reversed for
    ''' a negative one.
    ''' </summary>
    Public Function GetArcFromIndex(ByVal i As Integer) As Arc
        Dim p1 As Vector = Points(i).Location
        Dim p2 As Vector = Points((i + 1) Mod Points.Count).Location
        Dim arccenter As New Vector
        arccenter.X = (p1.X + p2.X) / 2
        arccenter.Y = (p1.Y + p2.Y) / 2

        ' The sagitta is half the XY chord times the bulge, offset to the right of the direction
        ' from p1 to p2. Only X and Y are used here.
        Dim r As Double = Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2) / 2 * Points(i).Bulge

        Dim p0 As New Vector(0, 0, 1)

        Dim v0 As New Vector
        v0 = (p2 - p1).norm
        Dim ArcMidP As New Vector
        ArcMidP = ArcMidP.crossProduct(v0, p0)

        Dim ArcMidPoint As New Vector
        ArcMidPoint.X = arccenter.X + (r * ArcMidP.X)
        ArcMidPoint.Y = arccenter.Y + (r * ArcMidP.Y)
        Dim arc_ As New Arc
        If Points(i).Bulge > 0 Then

            arc_.FindCircleFrom3p(p1, ArcMidPoint, p2)
        Else
            arc_.FindCircleFrom3p(p2, ArcMidPoint, p1)

        End If

        GetArcFromIndex = arc_
    End Function


    ''' <summary>
    ''' Prints onto Gr using scale1 and Panpt, with Y negated. A thin continuous polyline becomes
    ''' one point list that is stroked, or filled and then stroked when Border is set. A wide one
    ''' goes to plinewidtCiz with mode aCq_2(), Gr and pen1. A dashed one goes to DrawLineSegment's
    ''' Graphics form, with the closing segment added separately.
    ''' </summary>
    Public Overrides Sub Print(Gr As Graphics, pen1 As Pen, Panpt As Vector, scale1 As Vector)
        Dim pp As New List(Of PointF)
        If Me.MyLineType.segments.Count = 0 Then
            If B = 0 Or vertexler.Count - 1 = 1 Then

                For i As Integer = 1 To vertexler.Count - 1
                    Dim xx As Single = (vertexler(i).Location.X * scale1.X - Panpt.X)
                    Dim yy As Single = (vertexler(i).Location.Y * scale1.Y - Panpt.Y)
                    pp.Add(New PointF(xx, -yy))
                Next
                If Me.Closed = True Then
                    Dim xx As Single = (vertexler(1).Location.X * scale1.X - Panpt.X)
                    Dim yy As Single = (vertexler(1).Location.Y * scale1.Y - Panpt.Y)
                    pp.Add(New PointF(xx, -yy))
                End If
                Dim points1() As PointF = pp.ToArray
                If Me._Filled = False Then
                    Gr.DrawLines(pen1, points1)
                Else

                    ' The fill uses _Fillcolor's RGB directly, not the colour regen chooses for
                    ' Color1.
                    Dim PenColor1 As System.Drawing.Color = System.Drawing.Color.FromArgb(_Fillcolor.R, _Fillcolor.G, _Fillcolor.B)
                    Gr.FillPolygon(New SolidBrush(PenColor1), points1)
                    If Me._Border = True Then
                        Gr.DrawLines(pen1, points1)
                    End If
                End If
            Else
                plinewidtCiz(aCq_2(), scale1, Panpt, Gr, pen1)

            End If
        Else
            Dim sf As Double


            sf = _LineTypeScale * Me.MyLineType.LineTypeScale
            If sf = 0 Then sf = 1

            DrawingCounter = 1
            alreadyStroked = 0
            For i As Integer = 1 To vertexler.Count - 2

                DrawLineSegment(vertexler(i).Location, vertexler(i + 1).Location, Me.MyLineType, sf, Gr, pen1, Panpt, scale1)

            Next

            If Me.Closed = True Then
                DrawLineSegment(vertexler(vertexler.Count - 1).Location, vertexler(1).Location, Me.MyLineType, sf, Gr, pen1, Panpt, scale1)

            End If
        End If
        pp = Nothing
    End Sub

    ''' <summary>
    ''' Writes this polyline's segments into the caller's vertex and colour arrays from index tt, as
    ''' six doubles per segment, two XYZ points, with the same RGB repeated per point. The layer
    ''' colour is used when the colour index is 256. ttyeni returns the next free index. Example:
    ''' four vertexler entries, placeholder included, give two segments, so from tt = 12 it writes
    ''' indices 12 to 23 and returns 24.
    ''' </summary>
    Public Sub vboHazirlik(ByVal verticesArray() As Double, ByVal colorArray() As Double, ByVal tt As Integer, ByRef ttyeni As Integer)
        Dim r, g, bl As Double
        If _Color.Index = 256 Then
            r = _Layer.color.gl_r
            g = _Layer.color.gl_g
            bl = _Layer.color.gl_b
        Else
            r = Me.Color.gl_r
            g = Me.Color.gl_g
            bl = Me.Color.gl_b
        End If

        For i As Integer = 1 To vertexler.Count - 2

            verticesArray(tt) = vertexler(i).Location.X
            verticesArray(tt + 1) = vertexler(i).Location.Y
            verticesArray(tt + 2) = vertexler(i).Location.Z
            verticesArray(tt + 3) = vertexler(i + 1).Location.X
            verticesArray(tt + 4) = vertexler(i + 1).Location.Y
            verticesArray(tt + 5) = vertexler(i + 1).Location.Z

            colorArray(tt) = r
            colorArray(tt + 1) = g
            colorArray(tt + 2) = bl
            colorArray(tt + 3) = r
            colorArray(tt + 4) = g
            colorArray(tt + 5) = bl
            tt += 6

        Next
        ttyeni = tt

    End Sub

    ''' <summary>
    ''' Packs five properties in a fixed order: colour index, layer, linetype, linetype scale and
    ''' line weight. SetProperties reads the same five positions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim obj_properties As New ArrayList
        obj_properties.Add(Me._Color.Index)
        obj_properties.Add(Me.Layer)
        obj_properties.Add(Me.MyLineType)
        obj_properties.Add(Me.LinetypeScale)
        obj_properties.Add(Me._LineWeight)
        Prop = obj_properties
    End Sub
    ''' <summary>
    ''' Each position is applied only when its text differs from KN(). Entries equal to KN() leave
    ''' that property unchanged.
    ''' </summary>
    Public Overrides Sub SetProperties(Prop As ArrayList)
        If Prop(0).ToString <> KN() Then Me._Color.Index = Prop(0)
        If Prop(1).ToString <> KN() Then Me.Layer = Prop(1)
        If Prop(2).ToString <> KN() Then Me.MyLineType = Prop(2)
        If Prop(3).ToString <> KN() Then Me.LinetypeScale = Prop(3)
        If Prop(4).ToString <> KN() Then Me._LineWeight = Prop(4)
    End Sub

    ''' <summary>
    ''' Returns the midpoint of the arc on the segment from Points(i) to Points(j), using the same
    ''' half-chord-times-bulge offset as regenVertex, to the right of the direction from i to j for
    ''' a positive bulge. Unlike regenVertex, the result keeps the chord midpoint's Z. On any
    ''' exception it shows the message and returns Nothing.
    ''' </summary>
    Public Function getBulgeMidPoint(i As Integer, j As Integer) As Vector
        Try


            Dim v7 As New Vector
            Dim p2 As Vector = (Points(i).Location + Points(j).Location) / 2
            Dim rad As Double = ((Points(i).Location - Points(j).Location).norm2) / 2
            v7 = (Points(j).Location - Points(i).Location).norm

            Dim x1 As Double = rad * Points(i).Bulge
            Dim p1 As New Vector(0, 0, 1)
            Dim vect As New Vector


            vect = vect.crossProduct(v7, p1)
            Return p2 + (x1 * vect)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
End Class
