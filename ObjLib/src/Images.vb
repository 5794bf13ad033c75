' Represents a picture placed in the drawing as a four-cornered outline, stored in local
' coordinates around an origin and rotated about Z. It is drawn through OpenGL with a texture
' looked up by name in InstalledImages, or as a plain filled shape when no name is set. Move,
' Rotate, Mirror and MoveGrip only draw a temporary preview, while MoveEnd, RotateEnd, MirrorEnd
' and ScaleEnd change the stored geometry, the last three then calling BBoxupdate and regen.
' Dashed borders come from kesiklicizgigenerate, which carries its pattern position from edge to
' edge through two fields on Common.Helper that the caller resets first. Map images are refreshed
' by building a request from the settings store, downloading the picture, uploading it under the
' same texture ID and replacing the InstalledImages entry, with Web Mercator helpers converting
' between pixels and latitude/longitude.
Imports System.Drawing
Imports Tao.OpenGl
Imports System.Math
Imports System.ComponentModel

Public Class Images
    Inherits Entity
    Public _ImageName As String
    ''' <summary>
    ''' Corner positions relative to _origin, before rotation. GetRealBoundingBox, the textured quad
    ''' path and MoveGrip index entries 0 to 3, so four corners are expected once the constructor's
    ''' property setters run.
    ''' </summary>
    Public Points() As Vector
    ''' <summary>
    ''' Per-vertex texture coordinates, read by the same index as Points in the untriangulated
    ''' textured path and multiplied by the image scales, so there it needs at least as many entries
    ''' as Points.
    ''' </summary>
    Public TextCoordinate() As Vector
    ''' <summary>
    ''' Backing fields for ImageScaleX and ImageScaley. They multiply texture coordinates, so a
    ''' value of 2 feeds coordinates up to 2 to the texture instead of up to 1; the outline keeps
    ''' its size.
    ''' </summary>
    Public _ImageScaleX As Double
    Public _ImageScaley As Double
    ''' <summary>
    ''' Rotation about Z in degrees: passed directly to glRotated and Graphics.RotateTransform, and
    ''' multiplied by PI / 180 wherever RotateAroundAxis needs radians.
    ''' </summary>
    Public _Rotation As Double
    ''' <summary>
    ''' World position that Points are offset from; a move changes only this value, and the points
    ''' follow when drawn.
    ''' </summary>
    Public _origin As Vector
    Public _border As Boolean
    ''' <summary>
    ''' Width divided by height of the box last computed by BBoxupdate; grip 3 in MoveGrip uses it
    ''' to keep proportions while FixSize is set.
    ''' </summary>
    Public Ratio As Double
    Public Material As String
    Public OzelRenk As Integer
    Public FixSize As Boolean

    ''' <summary>
    ''' Both arrays start with one default element at index 0. addTriangles and addContour append
    ''' after it, the Contours loops start at 1, and drawalt treats a Triangles count below 2 as no
    ''' triangulation and draws a single polygon instead.
    ''' </summary>
    Public Triangles() As TriangleEski = New TriangleEski(0) {}
    Public Contours() As ContourStruc = New ContourStruc(0) {}
    ''' <summary>
    ''' Pixel size of one map tile, used by GetTileMatrixSizePixel to turn a tile count into a pixel
    ''' width and height.
    ''' </summary>
    Private ReadOnly tileSize As Vector = New Vector(256, 256, 0)
    ''' <summary>
    ''' Latitude limits of the square Web Mercator map; FromLatLngToPixel clips input to them before
    ''' taking the logarithm, which keeps the projected y inside the map and away from the poles
    ''' where it diverges.
    ''' </summary>
    Private Shared ReadOnly MinLatitude As Double = -85.05112878
    Private Shared ReadOnly MaxLatitude As Double = 85.05112878
    Private Shared ReadOnly MinLongitude As Double = -180
    Private Shared ReadOnly MaxLongitude As Double = 180
    ''' <summary>
    ''' Leaves every field at its default. The field initializers still create the placeholder
    ''' Triangles and Contours arrays, but Points stays Nothing until it is assigned.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Copies the geometry and style, then assigns both scales through their properties. Those
    ''' setters run BBoxupdate, which reads Points(0) to Points(3), and regen, which draws the image
    ''' at once, so the points array must already hold four corners here. Common.Helper.AddInstance
    ''' runs last, after every field is set.
    ''' </summary>
    Sub New(ByVal ID1 As Long, ByVal origin1 As Vector, ByVal points() As Vector, ByVal textureCoord() As Vector, ByVal LayerName As Layers, ByVal factor1 As Double, ByVal ImageName1 As String, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Me.Points = points
        Me.Type = EntityType.Image
        Me.ID = ID1
        _Layer = LayerName
        Ratio = factor1
        _Color = colors
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Me.TextCoordinate = textureCoord
        _ImageName = ImageName1
        _origin = origin1
        Me.ImageScaleX = 1
        Me.ImageScaley = 1
        Common.Helper.AddInstance(Me)
    End Sub
    ''' <summary>
    ''' All rendering lives in drawalt; Draw only forwards to it.
    ''' </summary>
    Public Overrides Sub Draw()
        drawalt()
    End Sub
    ''' <summary>
    ''' Renders inside its own matrix push. Points are local, so translating to _origin and rotating
    ''' by _Rotation degrees places them in the world. A Nothing name draws an untextured polygon or
    ''' triangle mesh and returns early. Otherwise the textured shape is drawn, followed by the
    ''' selection outline or the optional border.
    ''' </summary>
    Public Overrides Sub drawalt()
        ' Zero scales would collapse every texture coordinate to 0, so they are reset to 1 through
        ' the properties. Those setters call BBoxupdate and regen, which re-enter drawalt once; by
        ' then the value is 1, so no further reset happens.
        If ImageScaleX = 0 Then ImageScaleX = 1
        If ImageScaley = 0 Then ImageScaley = 1
        Tao.OpenGl.Gl.glPushMatrix()
        Tao.OpenGl.Gl.glTranslated(_origin.X, _origin.Y, _origin.Z)
        Tao.OpenGl.Gl.glRotated(_Rotation, 0, 0, 1)
        Tao.OpenGl.Gl.glEnable(Gl.GL_ALPHA_TEST)
        Dim c As Integer
        Dim p1, p2, p3 As Vector
        ' Texturing is set up only when ColorDrawing is off and a non-empty name is given, and the
        ' name must be a key in InstalledImages. Map images get white with alpha mapcoloralpha;
        ' under the GL_MODULATE environment that LoadTexture leaves set, texels are multiplied by
        ' this color, so the map shows partly transparent.
        If ColorDrawing = False And _ImageName IsNot Nothing AndAlso _ImageName <> BOŞLUK Then
            Dim imagesStruct As InstalledImageStructure = InstalledImages(_ImageName)
            If imagesStruct.MapImage Then
                Tao.OpenGl.Gl.glColor4f(1, 1, 1, mapcoloralpha)
            End If
            Gl.glEnable(Gl.GL_TEXTURE_2D)
            Gl.glBindTexture(Gl.GL_TEXTURE_2D, imagesStruct.ID)
        End If

        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)

        ' No image name: the shape is drawn untextured in the current color. With only the
        ' placeholder triangle, the points form one polygon. Otherwise each triangle indexes into
        ' Points and is drawn with Z negated.
        If _ImageName Is Nothing Then
            If Triangles.Count < 2 Then
                Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_POLYGON)
                For c = 0 To Points.Count - 1
                    Tao.OpenGl.Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
                Next
                Tao.OpenGl.Gl.glEnd()
                ' These early exits pop the matrix themselves because they skip the shared pop at
                ' the end of the method.
                Tao.OpenGl.Gl.glPopMatrix()
                Exit Sub
            End If
            Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_TRIANGLES)
            For c = 0 To Triangles.Count - 1
                p1 = Points(Triangles(c).P1)
                p2 = Points(Triangles(c).P2)
                p3 = Points(Triangles(c).P3)
                Tao.OpenGl.Gl.glVertex3f(p1.X, p1.Y, -p1.Z * 1.0#)
                Tao.OpenGl.Gl.glVertex3f(p2.X, p2.Y, -p2.Z * 1.0#)
                Tao.OpenGl.Gl.glVertex3f(p3.X, p3.Y, -p3.Z * 1.0#)
            Next
            Tao.OpenGl.Gl.glEnd()
            Tao.OpenGl.Gl.glPopMatrix()
            Exit Sub
        End If
        ' Textured drawing. With no triangulation, each point gets its own texture coordinate
        ' scaled by ImageScaleX and ImageScaley. Otherwise the first four points are treated as
        ' quad 0-1-2-3 and split into triangles 0-1-2 and 2-3-0.
        If Triangles.Count < 2 Then
            Tao.OpenGl.Gl.glBegin(Gl.GL_POLYGON)
            For c = 0 To Points.Count - 1
                Tao.OpenGl.Gl.glTexCoord2f(TextCoordinate(c).X * ImageScaleX, TextCoordinate(c).Y * ImageScaley)
                Tao.OpenGl.Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
            Next c
            Tao.OpenGl.Gl.glEnd()
        Else
            Dim p1t As Vector = Points(0)
            Dim p2t As Vector = Points(1)
            Dim p3t As Vector = Points(2)
            Dim p4t As Vector = Points(3)
            Gl.glBegin(Gl.GL_TRIANGLES)
            ' Corner texture coordinates run (0,0), (sx,0), (sx,sy), (0,sy) around the quad. With
            ' sx = 2, the image spans twice the coordinate range along the edge from corner 0 to
            ' corner 1.
            Gl.glTexCoord2f(0, 0)
            Gl.glVertex2f(p1t.X, p1t.Y)

            Gl.glTexCoord2f(1 * ImageScaleX, 0)
            Gl.glVertex2f(p2t.X, p2t.Y)

            Gl.glTexCoord2f(1 * ImageScaleX, 1 * ImageScaley)
            Gl.glVertex2f(p3t.X, p3t.Y)
            Gl.glEnd()

            Gl.glBegin(Gl.GL_TRIANGLES)
            Gl.glTexCoord2f(1 * ImageScaleX, 1 * ImageScaley)
            Gl.glVertex2f(p3t.X, p3t.Y)

            Gl.glTexCoord2f(0, 1 * ImageScaley)
            Gl.glVertex2f(p4t.X, p4t.Y)
            Gl.glTexCoord2f(0, 0)
            Gl.glVertex2f(p1t.X, p1t.Y)

            Gl.glEnd()
            Gl.glDisable(Gl.GL_TEXTURE_2D)

        End If
        Gl.glDisable(Gl.GL_TEXTURE_2D)

        ' A selected image gets a dotted outline instead of its border: stipple factor 3 stretches
        ' each bit of the alternating &HAAAA pattern to three pixels.
        If Selected Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(3, &HAAAA)
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For c = 0 To Points.Count - 1
                Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
            Next
            Gl.glEnd()

            Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Else
            If _border Then
                If ColorDrawing = False Then
                    ' Color index 256 takes the layer's color, and any other index uses the
                    ' entity's own. In ColorDrawing mode the current color is left as it is.
                    If _Color.Index = 256 Then
                        Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    Else
                        Tao.OpenGl.Gl.glColor3f(_Color.gl_r, _Color.gl_g, _Color.gl_b)
                    End If
                End If
                ' With fillarea on, the outline is closed by repeating point 0, and each vertex is
                ' also drawn as a smoothed point.
                If ActiveDoc1.fillarea Then
                    Gl.glEnable(Gl.GL_POINT_SMOOTH)

                    If kesikliCizgi = False Then
                        Gl.glBegin(Gl.GL_LINE_STRIP)
                        For c = 0 To Points.Count - 1
                            Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
                        Next
                        Gl.glVertex3f(Points(0).X, Points(0).Y, Points(0).Z)
                        Gl.glEnd()
                        Gl.glBegin(Gl.GL_POINTS)
                        For c = 0 To Points.Count - 1
                            Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
                        Next
                        Gl.glEnd()
                    Else
                        ' The dash scale is the entity's scale times the line type's own. A zero
                        ' product would shrink every dash to nothing, so it falls back to 1. The
                        ' two shared pattern fields are reset before the first edge, so the
                        ' pattern starts at segment 1 and then runs on unbroken around the
                        ' corners, including the closing edge from the last point back to point 0.
                        Dim nonScaledLineScale As Double = LinetypeScale * MyLineType.LineTypeScale
                        If nonScaledLineScale = 0 Then nonScaledLineScale = 1
                        Common.Helper.kesikliCizgipattern = 1
                        Common.Helper.kesikliCizgipatCount = 0
                        For c = 0 To Points.Count - 2
                            kesiklicizgigenerate(Points(c), Points(c + 1), MyLineType, nonScaledLineScale)
                        Next
                        kesiklicizgigenerate(Points(Points.Count - 1), Points(0), MyLineType, nonScaledLineScale)
                        Gl.glBegin(Gl.GL_POINTS)
                        For c = 0 To Points.Count - 1
                            Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
                        Next
                        Gl.glEnd()
                    End If
                Else
                    If kesikliCizgi = False Then
                        Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINE_STRIP)
                        For c = 0 To Points.Count - 1
                            Tao.OpenGl.Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
                        Next
                        Tao.OpenGl.Gl.glVertex3f(Points(0).X, Points(0).Y, Points(0).Z)
                        Tao.OpenGl.Gl.glEnd()
                    Else
                        ' Same dashed outline as the fillarea branch, without the vertex points.
                        Dim LScale = LinetypeScale * MyLineType.LineTypeScale
                        If LScale = 0 Then LScale = 1

                        Common.Helper.kesikliCizgipattern = 1
                        Common.Helper.kesikliCizgipatCount = 0
                        For c = 0 To Points.Count - 2
                            kesiklicizgigenerate(Points(c), Points(c + 1), MyLineType, LScale)
                        Next
                        kesiklicizgigenerate(Points(Points.Count - 1), Points(0), MyLineType, LScale)
                    End If
                End If
            End If
        End If
        ' Common exit for the textured path: restores the matrix and turns off the alpha test and
        ' stipple state enabled above.
        Tao.OpenGl.Gl.glPopMatrix()
        Gl.glDisable(Gl.GL_ALPHA_TEST)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    ''' <summary>
    ''' Draws one edge from StPt to EnpT with the dash pattern of CizgiTip, walking the same pattern
    ''' twice. The first pass emits GL_POINTS for dot segments (Deger 0). The second emits GL_LINES
    ''' for dashes (Deger &gt; 0), skips gaps (Deger &lt; 0) and draws text segments (type 1). The
    ''' pattern index and leftover length are read from Common.Helper at the start and written back
    ''' at the end, so consecutive edges share one continuous pattern.
    ''' </summary>
    Sub kesiklicizgigenerate(ByVal StPt As Vector, ByVal EnpT As Vector, ByVal CizgiTip As CizgiTipi, ByVal LScale As Double)
        Dim BasPt As Vector = StPt

        ' vubup is the unit direction of the edge, and DikVec is perpendicular to it in the XY
        ' plane. pakacı is the edge's angle to the X axis; it is added to each text segment's
        ' rotation so text follows the edge.
        Dim vubup As Vector = (EnpT - BasPt).norm()
        Dim DikVec As Vector = vubup.crossProduct(New Vector(0, 0, 1), vubup)
        Dim pakacı As Double = Common.Helper.AngleBetween(New Vector(1, 0, 0), vubup)
        Dim SegPt As Vector = BasPt
        ' fark is the edge length. A zero-length edge draws nothing and leaves the shared pattern
        ' state untouched.
        Dim fark As Double = (StPt - EnpT).norm2
        If fark = 0 Then
            'cizgi cizilmeyecek
        Else
            Dim pattern As Integer = Common.Helper.kesikliCizgipattern
            Dim patSegType As CizgiTipiSegType
            Dim trimmedSegLenght As Double = 0
            ' Upper bound on how many times the whole pattern repeats on this edge; the loops
            ' normally leave earlier through GoTo when a segment runs past the edge end. The
            ' conversion to Integer rounds: an edge of 10 with a pattern of total length 2 at
            ' scale 1 gives 10 / 2 + 1 = 6.
            Dim segCount As Integer = fark / (CizgiTip.Lenght * LScale) + 1
            ' Pass 1 works on local copies of the shared index and leftover, so only pass 2
            ' changes the shared state.
            Dim pSegUsed As Double = Common.Helper.kesikliCizgipatCount

            Gl.glBegin(Gl.GL_POINTS)
            For seg = 1 To segCount
                For patSeg = 1 To CizgiTip.segments.Count
                    ' Pattern segments are fetched with a 1-based index into CizgiTip.segments,
                    ' and the index wraps back to 1 after the last one.
                    patSegType = CType(CizgiTip.segments.Item(pattern), CizgiTipiSegType)
                    Select Case patSegType.type
                        Case 0
                            Select Case (patSegType.Deger)
                                Case 0
                                    Gl.glVertex3f(SegPt.X, SegPt.Y, SegPt.Z)
                                    'nokta oluştur
                                Case Is < 0
                                    ' A negative Deger is a gap: the position advances by its
                                    ' absolute length, less any part already used on the previous
                                    ' edge. If the gap reaches past the edge end, the distance
                                    ' still left on the edge is recorded and the pass stops.
                                    Dim segEndPt As Vector = SegPt + vubup * ((patSegType.Deger * LScale) + pSegUsed) * -1
                                    If (segEndPt - BasPt).norm2 > fark Then
                                        'last dot
                                        trimmedSegLenght = fark - (SegPt - BasPt).norm2
                                        GoTo cizgisonu
                                    End If
                                    SegPt = segEndPt
                                Case Is > 0
                                    ' A positive Deger is a dash. In this pass it only advances
                                    ' the position, stopping at the edge end so later dots are not
                                    ' placed beyond the edge.
                                    Dim segEndPt As Vector = SegPt + vubup * ((patSegType.Deger * LScale) - pSegUsed)
                                    If (segEndPt - BasPt).norm2 > fark Then
                                        trimmedSegLenght = (segEndPt - BasPt).norm2 - fark
                                        segEndPt = SegPt + vubup * ((patSegType.Deger * LScale) - pSegUsed - trimmedSegLenght)
                                        trimmedSegLenght = (patSegType.Deger * LScale) - trimmedSegLenght
                                        SegPt = segEndPt
                                        GoTo cizgisonu
                                    End If
                                    SegPt = segEndPt
                            End Select
                        Case 1
                            Dim segEndPt As Vector
                            ' Text segment: its end is shifted sideways along DikVec by the text
                            ' offsets and forward by the text width. Pass 1 only checks whether it
                            ' still fits on the edge.
                            segEndPt = SegPt - New Vector(DikVec.X * patSegType.TextOffsetX * LScale, DikVec.Y * patSegType.TextOffsetX * LScale, 0) + New Vector(DikVec.X * patSegType.TextOffsetY * LScale, DikVec.Y * patSegType.TextOffsetY * LScale, 0) + vubup * ((patSegType.TextWidth * LScale) - pSegUsed)
                            If (segEndPt - BasPt).norm2 > fark Then
                                trimmedSegLenght = (segEndPt - BasPt).norm2 - fark
                                segEndPt = SegPt + vubup * ((patSegType.TextWidth * LScale) - pSegUsed - trimmedSegLenght)
                                trimmedSegLenght = (patSegType.TextWidth * LScale) - trimmedSegLenght - pSegUsed
                                GoTo cizgisonu
                            End If
                    End Select
                    ' Once a full segment is done, the carried-over length is used up, so later
                    ' segments start at full length.
                    pSegUsed = 0
                    pattern += 1
                    If pattern > CizgiTip.segments.Count Then
                        pattern = 1
                    End If
                Next
            Next
cizgisonu:
            Gl.glEnd()

            ' Pass 2 starts again from the edge start and the shared pattern index, and draws the
            ' visible dashes and text.
            Gl.glBegin(Gl.GL_LINES)
            SegPt = BasPt
            trimmedSegLenght = 0
            pattern = Common.Helper.kesikliCizgipattern
            For seg = 1 To segCount
                For patSeg = 1 To CizgiTip.segments.Count
                    patSegType = CType(CizgiTip.segments.Item(pattern), CizgiTipiSegType)
                    Select Case patSegType.type
                        Case 0
                            Select Case (patSegType.Deger)
                                Case 0
                                Case Is < 0
                                    ' Gap handling matches pass 1 but reads the leftover straight
                                    ' from the shared field, which is zeroed after the first
                                    ' completed segment.
                                    Dim segEndPt As Vector = SegPt + vubup * ((patSegType.Deger * LScale) + Common.Helper.kesikliCizgipatCount) * -1
                                    If (segEndPt - BasPt).norm2 > fark Then
                                        'last dot
                                        trimmedSegLenght = fark - (SegPt - BasPt).norm2
                                        GoTo cizgisonu2
                                    End If
                                    SegPt = segEndPt
                                Case Is > 0
                                    ' Dash from the current point to its end. If the end passes
                                    ' the edge end, the dash is cut at the edge, and
                                    ' trimmedSegLenght records how much of it was drawn so the
                                    ' next edge can finish it. Example: dash 3 and gap 1 at scale
                                    ' 1 on an edge of length 5. The dash covers 0 to 3 and the gap
                                    ' reaches 4. The next dash would end at 7, so it is cut back
                                    ' by 2 to end at 5, and 3 - 2 = 1 is carried over, so the next
                                    ' edge opens with a dash of 2.
                                    Dim segEndPt As Vector = SegPt + vubup * ((patSegType.Deger * LScale) - Common.Helper.kesikliCizgipatCount)
                                    If (segEndPt - BasPt).norm2 > fark Then
                                        trimmedSegLenght = (segEndPt - BasPt).norm2 - fark
                                        segEndPt = SegPt + vubup * ((patSegType.Deger * LScale) - Common.Helper.kesikliCizgipatCount - trimmedSegLenght)
                                        trimmedSegLenght = (patSegType.Deger * LScale) - trimmedSegLenght
                                        Dim segStartPt As Vector = SegPt
                                        Dim segEndPt2 As Vector = segEndPt
                                        Gl.glVertex3f(segStartPt.X, segStartPt.Y, segStartPt.Z)
                                        Gl.glVertex3f(segEndPt2.X, segEndPt2.Y, segEndPt2.Z)
                                        GoTo cizgisonu2
                                    Else
                                        Dim segStartPt As Vector = SegPt
                                        SegPt = segEndPt
                                        Gl.glVertex3f(segStartPt.X, segStartPt.Y, segStartPt.Z)
                                        Gl.glVertex3f(SegPt.X, SegPt.Y, SegPt.Z)
                                    End If
                            End Select
                        Case 1
                            Dim segEndPt As Vector
                            Dim segEndPt2 As Vector
                            ' Text segment: segEndPt is the offset text origin and segEndPt2 the
                            ' point after the text width. Text that would run past the edge end is
                            ' not drawn, and its length is carried over instead.
                            segEndPt = SegPt - New Vector(DikVec.X * patSegType.TextOffsetX * LScale, DikVec.Y * patSegType.TextOffsetX * LScale, 0) + New Vector(DikVec.X * patSegType.TextOffsetY * LScale, DikVec.Y * patSegType.TextOffsetY * LScale, 0)
                            segEndPt2 = segEndPt + vubup * ((patSegType.TextWidth * LScale) - Common.Helper.kesikliCizgipatCount)
                            If (segEndPt2 - BasPt).norm2 > fark Then
                                trimmedSegLenght = (segEndPt2 - BasPt).norm2 - fark
                                segEndPt2 = SegPt + vubup * ((patSegType.TextWidth * LScale) - Common.Helper.kesikliCizgipatCount - trimmedSegLenght)
                                trimmedSegLenght = (patSegType.TextWidth * LScale) - trimmedSegLenght - Common.Helper.kesikliCizgipatCount
                                GoTo cizgisonu2
                            Else
                                ' The GL_LINES batch is closed before drawing text and reopened
                                ' afterwards, because the text emits its own primitives and
                                ' glBegin cannot be nested. The shared TextObj is reconfigured for
                                ' each text segment.
                                Tao.OpenGl.Gl.glEnd()
                                TextObj.Origin = segEndPt
                                TextObj.TextStyle = patSegType.TextStyle
                                TextObj.textStr = patSegType.degerStr
                                TextObj.FontSize = patSegType.TextHeight * LScale
                                TextObj.Rotation = patSegType.TextRotation + pakacı
                                TextObj.drawalt()
                                Tao.OpenGl.Gl.glBegin(Gl.GL_LINES)
                            End If
                    End Select
                    ' The shared index is written after every completed segment. When a segment is
                    ' cut at the edge end, the index still points at it, so the next edge resumes
                    ' that segment.
                    Common.Helper.kesikliCizgipatCount = 0
                    pattern += 1
                    If pattern > CizgiTip.segments.Count Then pattern = 1
                    Common.Helper.kesikliCizgipattern = pattern
                Next
            Next

cizgisonu2:
            ' Leftover for the next edge: the drawn part of a cut dash, or the part of a gap or
            ' text already used; it stays 0 if the loops run out without cutting a segment.
            Common.Helper.kesikliCizgipatCount = trimmedSegLenght
            Gl.glEnd()
        End If
    End Sub
    ''' <summary>
    ''' Preview of a move by (dx, dy, dz) that leaves the entity unchanged. In ColorDrawing mode
    ''' only the outline is drawn, at the shifted origin read through the rounded Origin properties.
    ''' Otherwise the origin is shifted, the full image is drawn and the origin is restored. MoveEnd
    ''' makes the shift permanent.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        If ColorDrawing Then
            Dim c As Integer

            Tao.OpenGl.Gl.glPushMatrix()
            Tao.OpenGl.Gl.glTranslated(Me.OriginX + dx, Me.OriginY + dy, Me.OriginZ + dz)
            Tao.OpenGl.Gl.glRotated(_Rotation, 0, 0, 1)

            Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINE_LOOP)
            For c = 0 To Points.Count - 1
                Tao.OpenGl.Gl.glVertex3f(Points(c).X, Points(c).Y, Points(c).Z)
            Next
            Tao.OpenGl.Gl.glEnd()

            Tao.OpenGl.Gl.glPopMatrix()
            Exit Sub
        End If
        ' The copy is taken before the shift so the restore at the end returns the exact original
        ' origin.
        Dim prevOrigin As New Vector(_origin.X, _origin.Y, _origin.Z)


        _origin.X = _origin.X + dx
        _origin.Y = _origin.Y + dy
        _origin.Z = _origin.Z + dz

        ' White at half alpha is the current color that drawalt starts from, unless it sets its
        ' own.
        Gl.glColor4f(1, 1, 1, 0.5)
        Me.Draw()

        _origin = prevOrigin
    End Sub
    Public Overrides Function GetList() As String
        Return BOŞLUK
    End Function
    ''' <summary>
    ''' Commits a move by shifting only the origin; because Points are local, the whole image
    ''' follows.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        _origin.X += dx
        _origin.Y += dy
        _origin.Z += dz

    End Sub
    ''' <summary>
    ''' Draws a preview outline for dragging grip GripNo from Pt to rawcoord; Points are not
    ''' written. Grip 0 is a whole move through Move. Grips 1 to 4 act on corners and grips 5 to 8
    ''' on edges. In both cases the drag vector is first rotated by -_Rotation about Z, so it is
    ''' expressed along the image's own unrotated axes.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Dim dx As Double = (rawcoord.X - Pt.X)
        Dim dy As Double = (rawcoord.Y - Pt.Y)
        Dim dz As Double = (rawcoord.Z - Pt.Z)
        Dim tempNewGripPoint As Vector
        Select Case GripNo
            Case 0
                Me.Move(dx, dy, dz)
            Case 1, 2, 3, 4
                Dim tempRatio As Double = Ratio
                Dim copiedPts(3) As Vector
                Dim DistVec As Vector
                For y = 0 To 3
                    copiedPts(y) = Points(y)
                Next
                Dim MyTransferVec As Vector = Common.Helper.RotateAroundAxis(New Vector(dx, dy, 0), New Vector(0, 0, 1), -_Rotation * PI / 180)

                Select Case GripNo
                    ' Grip 1 shifts all four corners and so moves the outline; grip 2 shifts
                    ' corners 1 and 2 along X; grip 4 shifts corners 2 and 3 along Y.
                    Case 1
                        copiedPts(0) += New Vector(MyTransferVec.X, MyTransferVec.Y, 0)
                        copiedPts(1) += New Vector(MyTransferVec.X, MyTransferVec.Y, 0)
                        copiedPts(2) += New Vector(MyTransferVec.X, MyTransferVec.Y, 0)
                        copiedPts(3) += New Vector(MyTransferVec.X, MyTransferVec.Y, 0)
                    Case 2
                        copiedPts(1) += New Vector(MyTransferVec.X, 0, 0)
                        copiedPts(2) += New Vector(MyTransferVec.X, 0, 0)
                    Case 3
                        ' With FixSize, the cursor is brought into local coordinates relative to
                        ' corner 0, and the height is derived from the new width and Ratio.
                        ' Example: Ratio 2 and a local width of 10 give a height of 10 / 2 = 5, so
                        ' the corners become corner 0 plus (10,0), (10,5) and (0,5).
                        If FixSize Then
                            DistVec = Common.Helper.RotateAroundAxis(rawcoord - _origin, New Vector(0, 0, 1), -_Rotation * PI / 180) - Points(0)
                            Dim tempYR As Double = DistVec.Y
                            tempYR = DistVec.X / tempRatio
                            copiedPts(1) = (copiedPts(0) + New Vector(DistVec.X, 0, 0))
                            copiedPts(2) = copiedPts(0) + New Vector(DistVec.X, tempYR, 0)
                            copiedPts(3) = copiedPts(0) + New Vector(0, tempYR, 0)
                        Else
                            copiedPts(1) += New Vector(MyTransferVec.X, 0, 0)
                            copiedPts(2) += New Vector(MyTransferVec.X, MyTransferVec.Y, 0)
                            copiedPts(3) += New Vector(0, MyTransferVec.Y, 0)
                        End If
                    Case 4
                        copiedPts(2) += New Vector(0, MyTransferVec.Y, 0)
                        copiedPts(3) += New Vector(0, MyTransferVec.Y, 0)
                End Select

                Tao.OpenGl.Gl.glPushMatrix()
                Tao.OpenGl.Gl.glTranslated(_origin.X, _origin.Y, _origin.Z)
                Tao.OpenGl.Gl.glRotated(_Rotation, 0, 0, 1)
                Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINE_LOOP)
                Dim vectorx As New Vector(1, 0, 0)

                For c = 0 To copiedPts.Count - 1
                    tempNewGripPoint = copiedPts(c)
                    Tao.OpenGl.Gl.glVertex3f(tempNewGripPoint.X, tempNewGripPoint.Y, tempNewGripPoint.Z)
                Next
                Tao.OpenGl.Gl.glEnd()
                Tao.OpenGl.Gl.glPopMatrix()
            Case 5, 6, 7, 8
                Dim copiedPts(3) As Vector
                For y = 0 To 3
                    copiedPts(y) = Points(y)
                Next
                ' Edge grips: grip n moves the 1-based corners n-4 and n-3, with grip 8 wrapping
                ' to corner 1. In 0-based terms, 5 moves corners 0 and 1, 6 moves 1 and 2, 7 moves
                ' 2 and 3, and 8 moves 3 and 0.
                Dim mygripStart As Integer = GripNo - 4
                Dim mygripEnd As Integer = GripNo - 3
                If GripNo = 8 Then mygripEnd = 1
                Dim MyTransferVec As Vector = Common.Helper.RotateAroundAxis(New Vector(dx, dy, 0), New Vector(0, 0, 1), -_Rotation * PI / 180)
                Dim tempVec As Vector
                Dim yzericizgitrans As Double
                ' Each edge moves only along its own axis: grips 5 and 7 use the local Y of the
                ' drag, and 6 and 8 the local X. For grips 5 and 8, the sign flip and the negative
                ' direction vector cancel, so every edge moves by the plain drag component.
                Select Case GripNo
                    Case 5
                        tempVec = New Vector(0, -1, 0)
                        yzericizgitrans = MyTransferVec.Y * -1
                    Case 6
                        tempVec = New Vector(1, 0, 0)
                        yzericizgitrans = MyTransferVec.X
                    Case 7
                        tempVec = New Vector(0, 1, 0)
                        yzericizgitrans = MyTransferVec.Y
                    Case 8
                        tempVec = New Vector(-1, 0, 0)
                        yzericizgitrans = MyTransferVec.X * -1
                End Select
                copiedPts(mygripStart - 1) += (tempVec * (yzericizgitrans))
                copiedPts(mygripEnd - 1) += (tempVec * (yzericizgitrans))

                Tao.OpenGl.Gl.glPushMatrix()
                Tao.OpenGl.Gl.glTranslated(_origin.X, _origin.Y, _origin.Z)
                Tao.OpenGl.Gl.glRotated(_Rotation, 0, 0, 1)
                Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINE_LOOP)
                Dim vectorx As New Vector(1, 0, 0)
                For c = 0 To copiedPts.Count - 1
                    tempNewGripPoint = copiedPts(c)
                    Tao.OpenGl.Gl.glVertex3f(tempNewGripPoint.X, tempNewGripPoint.Y, tempNewGripPoint.Z)
                Next
                Tao.OpenGl.Gl.glEnd()
                Tao.OpenGl.Gl.glPopMatrix()
        End Select
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub
    ''' <summary>
    ''' Preview of a rotation by Aci radians. The angle is added in degrees, the origin is swung
    ''' around p1 about the axis EksenPt2, the image is drawn, and both values are restored. Only
    ''' _Rotation and the origin change, never the local points, since drawing applies the rotation.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As ObjLib.Vector, ByVal Aci As Double)
        Dim p02 As Vector
        Dim beforeRot As Double = _Rotation
        Dim beforeOrigin As Vector = _origin
        _Rotation += Aci * 180 / Math.PI

        p02 = _origin - p1
        p02 = Common.Helper.RotateAroundAxis(p02, EksenPt2, Aci)
        _origin = p02 + p1

        Draw()

        _Rotation = beforeRot
        _origin = beforeOrigin
    End Sub
    ''' <summary>
    ''' Same steps as Rotate, but the new angle and origin are kept, and the bounding box is
    ''' refreshed before the redraw.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As ObjLib.Vector, ByVal Aci As Double)
        Dim p02 As Vector
        _Rotation += Aci * 180 / Math.PI
        p02 = _origin - p1
        p02 = Common.Helper.RotateAroundAxis(p02, EksenPt2, Aci)
        _origin = p02 + p1

        Draw()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Scales about p1 with a separate factor per axis. Each local point is made absolute by adding
    ''' the origin. Its offset from p1 is split into unit direction times length and multiplied
    ''' component-wise by sFactor, which equals scaling the offset itself: p1 at (0,0), a point at
    ''' (4,2) and factor (2,3) give (8,6). The origin is scaled the same way, and subtracting the
    ''' new origin makes Points local again. Contours from index 1 go through the same steps.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim wQaunetity, tempPts, tempPts2 As Vector
        For x = 0 To Points.Count - 1
            tempPts = Points(x) + _origin
            wQaunetity = (tempPts - p1).norm
            tempPts2 = p1 + ((tempPts - p1).norm2 * New Vector(wQaunetity.X * sFactor.X, wQaunetity.Y * sFactor.Y, wQaunetity.Z * sFactor.Z))
            Points(x) = New Vector(tempPts2.X, tempPts2.Y, tempPts2.Z)
        Next
        For x = 1 To Contours.Count - 1
            For y = 0 To Contours(x).Points.Count - 1
                tempPts = Contours(x).Points(y).Location + _origin
                wQaunetity = (tempPts - p1).norm
                tempPts2 = p1 + ((tempPts - p1).norm2 * New Vector(wQaunetity.X * sFactor.X, wQaunetity.Y * sFactor.Y, wQaunetity.Z * sFactor.Z))
                Contours(x).Points(y).Location = New Vector(tempPts2.X, tempPts2.Y, tempPts2.Z)
            Next
        Next
        tempPts = _origin
        wQaunetity = (tempPts - p1).norm
        tempPts2 = p1 + (tempPts - p1).norm2 * New Vector(wQaunetity.X * sFactor.X, wQaunetity.Y * sFactor.Y, wQaunetity.Z * sFactor.Z)
        _origin = New Vector(tempPts2.X, tempPts2.Y, tempPts2.Z)
        For c = 0 To Points.Count - 1
            Points(c) -= _origin
        Next
        For x = 1 To Contours.Count - 1
            For y = 0 To Contours(x).Points.Count - 1
                Contours(x).Points(y).Location -= _origin
            Next
        Next
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Computes the axis-aligned box around the four rotated world corners from GetRealBoundingBox;
    ''' the ±1e11 start values are replaced by the first corner. Widths or heights under 0.001
    ''' become 0.01, so the box never has zero size and Ratio never divides by zero. Example:
    ''' corners spanning 200 by 100 give Ratio 2.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim p1 As Vector
        p1.X = 100000000000
        p1.Y = 100000000000
        Dim p2 As Vector
        p2.X = -100000000000
        p2.Y = -100000000000
        Dim tempPts(3) As Vector
        GetRealBoundingBox(tempPts(0), tempPts(1), tempPts(2), tempPts(3))

        For P = 0 To 3
            If tempPts(P).X < p1.X Then p1.X = tempPts(P).X
            If tempPts(P).Y < p1.Y Then p1.Y = tempPts(P).Y
            If tempPts(P).X > p2.X Then p2.X = tempPts(P).X
            If tempPts(P).Y > p2.Y Then p2.Y = tempPts(P).Y
        Next

        Dim nWidth, nHeight As Double
        nWidth = Math.Abs(p1.X - p2.X)
        nHeight = Math.Abs(p1.Y - p2.Y)
        If nWidth < 0.001 Then nWidth = 0.01
        If nHeight < 0.001 Then nHeight = 0.01
        BOundingBox.X = p1.X
        BOundingBox.Y = p1.Y
        BOundingBox.Width = nWidth
        BOundingBox.Height = nHeight
        Ratio = nWidth / nHeight
    End Sub
    ''' <summary>
    ''' Appends one contour after the existing ones, growing the array by one each call. Because of
    ''' the placeholder at index 0, the first call fills index 1.
    ''' </summary>
    Public Sub addContour(ByVal Points1() As Vector)
        Dim x As Integer
        Dim index As Integer = Contours.Count
        ReDim Preserve Contours(index)
        ReDim Contours(index).Points(Points1.Count - 1)
        Contours(index).Points(Points1.Count - 1).Location = New Vector()
        For x = 0 To Points1.Count - 1
            Contours(index).Points(x).Location = Points1(x)
        Next
    End Sub
    ''' <summary>
    ''' Appends one triangle. The first call lands at index 1 after the placeholder, which brings
    ''' Triangles.Count to 2 and switches drawalt to the triangle path.
    ''' </summary>
    Public Sub addTriangles(ByVal Triangle1 As TriangleEski)
        Dim index As Integer = Triangles.Count
        ReDim Preserve Triangles(index)

        Triangles(index) = Triangle1

    End Sub
    ''' <summary>
    ''' MemberwiseClone gives a shallow copy. Points and each contour from index 1 are then rebuilt,
    ''' so the copy can be edited without moving the source. Arrays not rebuilt here, such as
    ''' Triangles and TextCoordinate, remain shared between the two entities.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim x As Integer
        Dim Ent As New Images
        Ent = MyBase.MemberwiseClone
        ReDim Ent.Points(Points.Count - 1)
        For x = 0 To Points.Count - 1
            Ent.Points(x) = New Vector(Points(x).X, Points(x).Y, Points(x).Z)
        Next
        ReDim Ent.Contours(Contours.Count - 1)
        For pts = 1 To Contours.Count - 1
            ReDim Ent.Contours(pts).Points(Contours(pts).Points.Count - 1)
            If Contours(pts).TextCoordinate IsNot Nothing Then
                ReDim Ent.Contours(pts).TextCoordinate(Contours(pts).TextCoordinate.Count - 1)
                Array.Copy(Contours(pts).TextCoordinate, Ent.Contours(pts).TextCoordinate, Contours(pts).TextCoordinate.Length)
            End If
            For y As Integer = 0 To Contours(pts).Points.Count - 1
                Ent.Contours(pts).Points(y).Location = New Vector(Contours(pts).Points(y).Location.X, Contours(pts).Points(y).Location.Y, Contours(pts).Points(y).Location.Z)
            Next
        Next
        Obj = Ent
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub LineWeightUpdate()

    End Sub
    ''' <summary>
    ''' Preview: draws the outline reflected across the line through p1 and p2, without changing the
    ''' entity. For each absolute point, NPt is the projection parameter onto the line and pt0 the
    ''' foot of the perpendicular; the point is then placed the same distance past pt0. Example: a
    ''' line along the X axis and point (3,2) give NPt 3, pt0 (3,0) and the reflection (3,-2). p1
    ''' and p2 must differ, or the denominator is zero.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As ObjLib.Vector)
        Tao.OpenGl.Gl.glDisable(Tao.OpenGl.Gl.GL_LINE_STIPPLE)
        Tao.OpenGl.Gl.glBegin(Gl.GL_LINE_LOOP)
        Dim p_str, p_str2 As Vector
        For c = 0 To Points.Count - 1
            p_str = Points(c) + _origin
            Dim NPt As Double = ((p_str.X - p1.X) * (p2.X - p1.X) + (p_str.Y - p1.Y) * (p2.Y - p1.Y) + (p_str.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
            Dim pt0 As New Vector(p1.X + NPt * (p2.X - p1.X), p1.Y + NPt * (p2.Y - p1.Y), p1.Z + NPt * (p2.Z - p1.Z))
            Dim uzaklik As Double = (p_str - pt0).norm2
            Dim yon As Vector = (pt0 - p_str).norm
            p_str2 = pt0 + (yon * uzaklik)
            Gl.glVertex3f(p_str2.X, p_str2.Y, p_str2.Z)

        Next
        Gl.glEnd()


    End Sub
    ''' <summary>
    ''' Reflects the origin, and a point one unit above it, across the line. The direction between
    ''' the two reflected points is the new up direction, and the new rotation is its angle to X
    ''' minus 90 minus the old rotation. The local corners are then negated in X and swapped in
    ''' pairs. Corners (0,0), (w,0), (w,h), (0,h) become (-w,0), (0,0), (0,h), (-w,h), so corner 0
    ''' stays lower-left and the winding is kept.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As ObjLib.Vector)
        Dim p_str, p_str2, p_str4, p_str0, p_str02 As Vector
        p_str0 = _origin
        p_str02 = _origin + New Vector(0, 1, 0)

        Dim NPt As Double = ((p_str0.X - p1.X) * (p2.X - p1.X) + (p_str0.Y - p1.Y) * (p2.Y - p1.Y) + (p_str0.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        p_str = New Vector(p1.X + NPt * (p2.X - p1.X), p1.Y + NPt * (p2.Y - p1.Y), p1.Z + NPt * (p2.Z - p1.Z))
        Dim uzaklik As Double = (p_str0 - p_str).norm2
        Dim yon As Vector = (p_str - p_str0).norm
        _origin = p_str + (yon * uzaklik)

        NPt = ((p_str02.X - p1.X) * (p2.X - p1.X) + (p_str02.Y - p1.Y) * (p2.Y - p1.Y) + (p_str02.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        p_str2 = New Vector(p1.X + NPt * (p2.X - p1.X), p1.Y + NPt * (p2.Y - p1.Y), p1.Z + NPt * (p2.Z - p1.Z))
        uzaklik = (p_str02 - p_str2).norm2
        yon = (p_str2 - p_str02).norm
        p_str4 = p_str2 + (yon * uzaklik)
        p1 = New Vector(1, 0, 0)
        p2 = (p_str4 - _origin).norm

        Dim Angle As Double = Common.Helper.AngleBetween(p1, p2)
        _Rotation = Angle - 90 - _Rotation
        Dim temppts(3) As Vector
        temppts(0) = New Vector(-Points(1).X, Points(1).Y, Points(1).Z)
        temppts(1) = New Vector(-Points(0).X, Points(0).Y, Points(0).Z)
        temppts(2) = New Vector(-Points(3).X, Points(3).Y, Points(3).Z)
        temppts(3) = New Vector(-Points(2).X, Points(2).Y, Points(2).Z)

        Points = temppts
        BBoxupdate()
        regen()


    End Sub

    ''' <summary>
    ''' Prints through GDI+ in device units, and requires _ImageName to be installed.
    ''' InstalledImages bitmaps are stored flipped for OpenGL, as imgRequest does, so the clone is
    ''' flipped back. The transform moves to the scaled, panned origin with Y negated, because GDI+
    ''' Y grows downward, and rotates by -_Rotation for the same reason. The image is drawn into the
    ''' bounding rectangle of the four scaled corners, and the transform is reset afterwards so
    ''' later drawing on Gr is not offset.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As ObjLib.Vector, ByVal scale1 As ObjLib.Vector)
        Dim bmp As System.Drawing.Bitmap
        If ImageScaleX = 0 Then ImageScaleX = 1
        If ImageScaley = 0 Then ImageScaley = 1
        Dim newLocX, newLocY As Single
        Dim point1, point2, point3, point4 As PointF

        Dim imagesStruct As InstalledImageStructure = InstalledImages(_ImageName)
        bmp = imagesStruct.image.Clone()
        bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)

        newLocX = _origin.X * scale1.X - Panpt.X
        newLocY = _origin.Y * scale1.Y - Panpt.Y

        Gr.ResetTransform()

        Gr.TranslateTransform(newLocX, -newLocY)
        Gr.RotateTransform(-_Rotation)
        Dim tempAngle As Double = _Rotation


        point1 = New PointF(Points(0).X * scale1.X, -Points(0).Y * scale1.Y)
        point2 = New PointF(Points(1).X * scale1.X, -Points(1).Y * scale1.Y)
        point3 = New PointF(Points(2).X * scale1.X, -Points(2).Y * scale1.Y)
        point4 = New PointF(Points(3).X * scale1.X, -Points(3).Y * scale1.Y)
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        path.AddLine(point1, point2)
        path.AddLine(point2, point3)
        path.AddLine(point3, point4)
        path.CloseFigure()
        Dim region As RectangleF = path.GetBounds()
        Gr.DrawImage(bmp, region, New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)

        Gr.ResetTransform()
        path.Dispose()
        bmp.Dispose()
        bmp = Nothing

    End Sub
    ''' <summary>
    ''' Fills a five-entry list: color index, layer, then three ONEMLİ entries. SetProperties reads
    ''' only the first two and skips any entry whose text equals ONEMLİ, so an entry left at that
    ''' value changes nothing.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        Dim Proparray As New ArrayList
        Proparray.Add(_Color.Index)
        Proparray.Add(Layer)
        Proparray.Add(ONEMLİ)
        Proparray.Add(ONEMLİ)
        Proparray.Add(ONEMLİ)
        Prop = Proparray

    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        If Prop.Item(0).ToString <> ONEMLİ Then
            _Color.Index = CType(Prop.Item(0), Short)

        End If
        If Prop.Item(1).ToString <> ONEMLİ Then
            Layer = CType(Prop.Item(1), String)
        End If
    End Sub
    ''' <summary>
    ''' Returns the four corners in world XY. Each local corner is rotated about Z by _Rotation,
    ''' converted from degrees to radians, and then offset by the origin's X and Y; Z keeps the
    ''' rotated local value.
    ''' </summary>
    Sub GetRealBoundingBox(ByRef Pt1 As Vector, ByRef Pt2 As Vector, ByRef Pt3 As Vector, ByRef Pt4 As Vector)
        Dim p1 As Vector = Points(0)
        Dim p2 As Vector = Points(1)
        Dim p3 As Vector = Points(2)
        Dim p4 As Vector = Points(3)
        Dim WazUplnt1 As Vector = New Vector(0, 0, 0)
        Dim WazUplnt2 As Vector = New Vector(0, 0, 1)
        Dim rotationangle As Double = _Rotation * PI / 180
        Pt1 = Common.Helper.RotateAroundAxis(p1, WazUplnt2, rotationangle)
        Pt2 = Common.Helper.RotateAroundAxis(p2, WazUplnt2, rotationangle)
        Pt3 = Common.Helper.RotateAroundAxis(p3, WazUplnt2, rotationangle)
        Pt4 = Common.Helper.RotateAroundAxis(p4, WazUplnt2, rotationangle)
        Pt1.X = Pt1.X + _origin.X : Pt1.Y = Pt1.Y + _origin.Y
        Pt2.X = Pt2.X + _origin.X : Pt2.Y = Pt2.Y + _origin.Y
        Pt3.X = Pt3.X + _origin.X : Pt3.Y = Pt3.Y + _origin.Y
        Pt4.X = Pt4.X + _origin.X : Pt4.Y = Pt4.Y + _origin.Y

    End Sub
    ''' <summary>
    ''' Rebuilds Triangles by ear clipping the outline in Points as a single region; with fewer than
    ''' three points the old data is kept. Contours and Triangles are first reset to one element.
    ''' The result list then replaces Triangles without a placeholder, so drawalt takes the triangle
    ''' path only when two or more triangles come back.
    ''' </summary>
    Public Sub RegenTriangulate()
        If Points.Count < 3 Then Exit Sub
        ReDim Contours(0)
        ReDim Triangles(0)
        ReDim Contours(0).Points(Points.Count - 1)
        Dim regions As New Microsoft.VisualBasic.Collection
        Dim Reg1 As New reginfo
        Reg1.SegmentPtler = Points
        Reg1.RegionNo = 1
        regions.Add(Reg1)
        Dim Triangels1 As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(regions)
        Triangles = Triangels1.ToArray()
    End Sub
    ''' <summary>
    ''' Fills a missing line type and layer from the active document (line type 1 and the layer
    ''' named LayerName01) before drawing, so an entity built without them can still be drawn. When
    ''' a line type is present, the layer is left as it is.
    ''' </summary>
    Public Overrides Sub regen()
        If MyLineType Is Nothing Then
            MyLineType = ActiveDoc1.LineTypesCollection(1)
            _Layer = ActiveDoc1.activePage.LayerCollection(LayerName01)
        End If
        drawalt()
    End Sub
    ''' <summary>
    ''' Re-fetches the picture of a map image. The first Select reads the key and base URL for
    ''' MapProvider from the settings store via GetSetting, falling back to built-in defaults, and
    ''' picks a style string by MapType. Zero tile sizes and zoom default to 256 and 17 on this
    ''' local copy, which imgRequest then stores back. The second Select builds the request:
    ''' provider 0 by tile indices, providers 1 to 3 by the latitude and longitude of the pixel
    ''' position.
    ''' </summary>
    Public Sub UpdateMapImage()
        Dim imagesstruct As InstalledImageStructure = InstalledImages(_ImageName)
        Dim secondary, secondaryExtended, strUrl As String
        secondary = BOŞLUK
        secondaryExtended = BOŞLUK
        strUrl = BOŞLUK
        Select Case imagesstruct.MapProvider
            Case 0
                secondary = GetSetting(cizimyolu, MAPREG, GOOGLEKEYREG, BOŞLUK)
                strUrl = GetSetting(cizimyolu, MAPREG, GOOGLEURLREG, GoogleMapsBaseUrl)
            Case 1
                secondary = GetSetting(cizimyolu, MAPREG, BINGKEYREG, BOŞLUK)
                strUrl = GetSetting(cizimyolu, MAPREG, BINGURLREG, BingMapsBaseUrl)
                Select Case imagesstruct.MapType
                    Case 0
                        secondaryExtended = BingTileServerÜrl
                    Case 1
                        secondaryExtended = BingTileServerÜrl2
                    Case 2
                        secondaryExtended = BingTileServerÜrl3
                End Select
            Case 2
                secondary = GetSetting(cizimyolu, MAPREG, OSMKEYREG, BOŞLUK)
                strUrl = GetSetting(cizimyolu, MAPREG, OSMURLREG, OpenStreetMapBaseUrl)
                Select Case imagesstruct.MapType
                    Case 0
                        secondaryExtended = OpenStreetMapBaseImageOsmarenderer
                    Case 1
                        secondaryExtended = OpenStreetMapBaseImageMapnik
                    Case 2
                        secondaryExtended = OpenStreetMapBaseImageCyclemap
                End Select
            Case 3
                secondary = GetSetting(cizimyolu, MAPREG, WMSKEYREG, BOŞLUK)
                strUrl = GetSetting(cizimyolu, MAPREG, WMSURLREG, BaseUrlWms)
                Select Case imagesstruct.MapType
                    Case 0
                        secondaryExtended = WMSLAYERONEMLİ
                    Case 1
                        secondaryExtended = WMSLAYER2
                    Case 2
                        secondaryExtended = WMSLAYERROADS
                    Case 3
                        secondaryExtended = WMSLAYERUSGS
                End Select
        End Select
        If imagesstruct.TileWidth = 0 Then imagesstruct.TileWidth = 256
        If imagesstruct.TileHeight = 0 Then imagesstruct.TileHeight = 256
        If imagesstruct.zoom = 0 Then imagesstruct.zoom = 17
        Select Case imagesstruct.MapProvider
            Case 0
                ' Tile indices are pixel positions divided by tile size, rounded down: PixelCoordX
                ' 1000 with width 256 gives tile 3.
                Dim tileX As Long = Math.Floor(imagesstruct.PixelCoordX / imagesstruct.TileWidth)
                Dim tileY As Long = Math.Floor(imagesstruct.PixelCoordY / imagesstruct.TileHeight)
                Dim req As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(strUrl & imagesstruct.zoom & KATALOGAYRACI & tileX & KATALOGAYRACI & tileY & GOOGLETILEEKLENTI), System.Net.HttpWebRequest)
                imgRequest(req, imagesstruct, googlemaplayerimg)
            Case 1
                ' FromPixelToLatLng returns latitude in X and longitude in Y. Provider 1 sends
                ' them as lat,lng, while providers 2 and 3 send lng,lat. Commas become dots so
                ' that a culture with a comma decimal separator still yields valid numbers in the
                ' URL.
                Dim p1 As Vector = FromPixelToLatLng(imagesstruct.PixelCoordX, imagesstruct.PixelCoordY, imagesstruct.zoom)
                Dim req As Net.WebRequest = Net.WebRequest.Create(strUrl & secondaryExtended & KATALOGAYRACI & Replace(p1.X.ToString, ",", ".") & "," & Replace(p1.Y.ToString, ",", ".") & KATALOGAYRACI & imagesstruct.zoom & STATIC_IMAGERY_STYLE & imagesstruct.TileWidth & "," & imagesstruct.TileHeight & REQUESTEKLENTI & secondary)
                imgRequest(req, imagesstruct, bingmaplayerimg)
            Case 2
                Dim p1 As Vector = FromPixelToLatLng(imagesstruct.PixelCoordX, imagesstruct.PixelCoordY, imagesstruct.zoom)
                Dim req As Net.WebRequest = Net.WebRequest.Create(strUrl & CENTERWORD & Replace(p1.Y.ToString, ",", ".") & "," & Replace(p1.X.ToString, ",", ".") & ZOOMWORTD & imagesstruct.zoom & SIZEWORD & secondaryExtended & APPID & imagesstruct.TileWidth & "," & imagesstruct.TileHeight)
                imgRequest(req, imagesstruct, openstreetmaplayerimg)

            Case 3

                Dim p1 As Vector = FromPixelToLatLng(imagesstruct.PixelCoordX, imagesstruct.PixelCoordY, imagesstruct.zoom)
                Dim req As Net.WebRequest = Net.WebRequest.Create(strUrl & SERVICEWMS & secondaryExtended & BBOXEKLENTI & Replace(p1.Y.ToString, ",", ".") & "," & Replace(p1.X.ToString, ",", ".") & WIDTHEKLENTI & imagesstruct.zoom & APPID & imagesstruct.TileWidth & HEIGHTEKLENTI & imagesstruct.TileHeight & REQUESTEKLENTI & secondary)
                imgRequest(req, imagesstruct, WMSLAYERIMG)

        End Select

    End Sub
    ''' <summary>
    ''' Downloads the image synchronously and swaps it in. The decoded image is copied into a new
    ''' Bitmap so it no longer depends on the response stream, then flipped vertically because
    ''' OpenGL takes the first row as the bottom. It is uploaded under the existing texture ID, so
    ''' drawalt needs no change. The entry is removed and re-added under the same key, since a keyed
    ''' Collection rejects duplicates. A failure while downloading or decoding shows ServerName in a
    ''' message box and leaves the old texture and entry as they were.
    ''' </summary>
    Public Sub imgRequest(ByVal req As System.Net.HttpWebRequest, ByVal imagestruct1 As InstalledImageStructure, ByVal ServerName As String)
        Try
            Using resp As System.Net.WebResponse = req.GetResponse()
                Using stream As System.IO.Stream = resp.GetResponseStream()
                    Dim bmp As System.Drawing.Bitmap
                    Using srcImg As System.Drawing.Image = System.Drawing.Image.FromStream(stream)
                        bmp = New Bitmap(srcImg)
                    End Using
                    bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)
                    LoadTexture(bmp, imagestruct1.ID)
                    InstalledImages.Remove(_ImageName)
                    If imagestruct1.image IsNot Nothing Then imagestruct1.image.Dispose()
                    Dim imagesstruct As New InstalledImageStructure
                    imagesstruct.image = bmp
                    imagesstruct.ID = imagestruct1.ID
                    imagesstruct.imageName = imagestruct1.imageName
                    imagesstruct.MapImage = imagestruct1.MapImage

                    imagesstruct.MapProvider = imagestruct1.MapProvider
                    imagesstruct.MapType = imagestruct1.MapType
                    imagesstruct.PixelCoordX = imagestruct1.PixelCoordX
                    imagesstruct.PixelCoordY = imagestruct1.PixelCoordY
                    imagesstruct.TileHeight = imagestruct1.TileHeight
                    imagesstruct.TileWidth = imagestruct1.TileWidth
                    imagesstruct.zoom = imagestruct1.zoom
                    InstalledImages.Add(imagesstruct, _ImageName, Nothing, Nothing)
                    Draw()
                    ActiveDoc1.refresh()
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ServerName & GOOGLEMAPERRORURL & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uploads the bitmap as a 2D RGBA texture under id. Locking the bits as 32bppArgb gives bytes
    ''' in B, G, R, A order in memory, which is why the upload format is GL_BGRA_EXT. The old
    ''' texture is deleted first, so the name is rebound fresh with the new size. The bits must stay
    ''' locked until glTexImage2D has copied them.
    ''' </summary>
    Public Sub LoadTexture(ByVal Image As Bitmap, ByVal id As Integer)
        Dim rect As New System.Drawing.Rectangle(0, 0, Image.Width, Image.Height)
        Dim data As System.Drawing.Imaging.BitmapData = Image.LockBits(rect, _
      System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

        Gl.glDeleteTextures(1, id)
        Gl.glEnable(Gl.GL_TEXTURE_2D)
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, id)

        Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, Gl.GL_RGBA, Image.Width, Image.Height, 0, _
             Gl.GL_BGRA_EXT, Gl.GL_UNSIGNED_BYTE, data.Scan0)

        ' The second call overrides the first, leaving GL_MODULATE, so texels are multiplied by
        ' the current color, including its alpha.
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_REPLACE)
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)

        ' Both filters are GL_LINEAR because no mipmaps are built, and the default minifying
        ' filter would need them.
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)

        Image.UnlockBits(data)
        Image = Nothing
        data = Nothing
        rect = New System.Drawing.Rectangle()
        Gl.glDisable(Gl.GL_TEXTURE_2D)
    End Sub
    ''' <summary>
    ''' Projects latitude and longitude to Web Mercator pixels at a zoom level whose map is 256 ×
    ''' 2^zoom pixels square. x is the longitude as a fraction of 360 degrees. y is 0.5 minus the
    ''' Mercator ordinate divided by 2π, so 0 is the top. Adding 0.5 and converting with CLng rounds
    ''' halves to even: longitude 45 at zoom 0 gives 0.625 × 256 + 0.5 = 160.5, stored as 160.
    ''' Results are clipped to 0 through size - 1.
    ''' </summary>
    Public Function FromLatLngToPixel(ByVal lat As Double, ByVal lng As Double, ByVal zoom As Integer) As Vector
        Dim ret As New Vector

        lat = Clip(lat, MinLatitude, MaxLatitude)
        lng = Clip(lng, MinLongitude, MaxLongitude)

        Dim x As Double = (lng + 180.0) / 360.0
        Dim sinLatitude As Double = Math.Sin(lat * Math.PI / 180.0)
        Dim y As Double = 0.5 - Math.Log((1 + sinLatitude) / (1 - sinLatitude)) / (4 * Math.PI)

        Dim mapSize As Vector = GetTileMatrixSizePixel(zoom)
        Dim tileMatrixSizeX As Long = mapSize.X
        Dim tileMatrixSizeY As Long = mapSize.Y

        ret.X = CLng(Clip(x * tileMatrixSizeX + 0.5, 0, tileMatrixSizeX - 1))
        ret.Y = CLng(Clip(y * tileMatrixSizeY + 0.5, 0, tileMatrixSizeY - 1))


        Return ret
    End Function
    ''' <summary>
    ''' Clamps n into [minValue, maxValue]. Max is applied first, so if minValue exceeds maxValue
    ''' the result is maxValue.
    ''' </summary>
    Protected Function Clip(ByVal n As Double, ByVal minValue As Double, ByVal maxValue As Double) As Double
        Return Math.Min(Math.Max(n, minValue), maxValue)
    End Function
    ''' <summary>
    ''' Map size in pixels: tiles per axis times the 256-pixel tile size.
    ''' </summary>
    Public Overridable Function GetTileMatrixSizePixel(ByVal zoom As Integer) As Vector
        Dim vec1 As Vector = GetTileMatrixSizeXY(zoom)
        Return New Vector(vec1.X * tileSize.X, vec1.Y * tileSize.Y, 0)
    End Function
    ''' <summary>
    ''' Tiles per axis, max - min + 1. At zoom 3 this is 7 - 0 + 1 = 8, which GetTileMatrixSizePixel
    ''' turns into 2048 pixels.
    ''' </summary>
    Public Overridable Function GetTileMatrixSizeXY(ByVal zoom As Integer) As Vector
        Dim vec1 As Vector = GetTileMatrixMinXY(zoom)
        Dim vec2 As Vector = GetTileMatrixMaxXY(zoom)
        Return New Vector(vec2.X - vec1.X + 1, vec2.Y - vec1.Y + 1, 0)
    End Function
    ''' <summary>
    ''' Inverse of FromLatLngToPixel, returning latitude in X and longitude in Y. The pixel is
    ''' clipped to the map, and pixelX and pixelY become offsets from the map centre as fractions of
    ''' the map size, with pixelY positive upward. Example at zoom 0: pixel (128,128) gives pixelX =
    ''' pixelY = 0, so latitude is 90 - 360 × (π/4) / π = 0 and longitude is 0.
    ''' </summary>
    Public Function FromPixelToLatLng(ByVal x As Long, ByVal y As Long, ByVal zoom As Integer) As Vector
        Dim ret As New Vector

        Dim mapSize As Vector = GetTileMatrixSizePixel(zoom)
        Dim tileMatrixSizeX As Double = mapSize.X
        Dim tileMatrixSizeY As Double = mapSize.Y

        Dim pixelX As Double = (Clip(x, 0, tileMatrixSizeX - 1) / tileMatrixSizeX) - 0.5
        Dim pixelY As Double = 0.5 - (Clip(y, 0, tileMatrixSizeY - 1) / tileMatrixSizeY)

        ret.X = 90.0 - 360.0 * Math.Atan(Math.Exp(-pixelY * 2 * Math.PI)) / Math.PI
        ret.Y = 360.0 * pixelX

        Return ret
    End Function
    Public Function GetTileMatrixMinXY(ByVal zoom As Integer) As Vector
        Return New Vector(0, 0, 0)
    End Function
    Public Function GetTileMatrixMaxXY(ByVal zoom As Integer) As Vector
        ' 1 << zoom is the number of tiles per axis (2^zoom), so the largest tile index is one
        ' less.
        Dim tileMatrixSizeTiles As Long = 1 << zoom
        Return New Vector(CLng(tileMatrixSizeTiles - 1), CLng(tileMatrixSizeTiles - 1), 0)
    End Function
    ''' <summary>
    ''' Setting either scale redraws at once through BBoxupdate and regen; the value scales texture
    ''' coordinates, not the outline.
    ''' </summary>
    <Category("Image Scale"), Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), DefaultValue(1), Description("Image Scale X"), DisplayName("Scale X")> Public Property ImageScaleX() As Double
        Get
            Return _ImageScaleX
        End Get
        Set(ByVal value As Double)
            _ImageScaleX = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <Category("Image Scale"), Browsable(True), [ReadOnly](False), Bindable(False), DesignOnly(False), DefaultValue(1), Description("Image Scale Y"), DisplayName("Scale Y")> Public Property ImageScaley() As Double
        Get
            Return _ImageScaley
        End Get
        Set(ByVal value As Double)
            _ImageScaley = value
            BBoxupdate()
            regen()
        End Set
    End Property
    ''' <summary>
    ''' Reads return BOŞLUK when no name is set. Writes apply only when a name already exists, so an
    ''' image created without a name keeps drawing untextured. A new name must be a key in
    ''' InstalledImages before the next draw.
    ''' </summary>
    <Description("Image name"), Category("Image"), DefaultValue(""), TypeConverter(GetType(CizimImageList)), DisplayName("Image name")> Public Property ImageName() As String
        Get
            If _ImageName IsNot Nothing Then Return _ImageName
            Return BOŞLUK
        End Get
        Set(ByVal ImgName As String)
            If _ImageName IsNot Nothing Then
                _ImageName = ImgName
                BBoxupdate()
                regen()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the other display and geometry properties below, setting this refreshes the bounding
    ''' box and redraws immediately.
    ''' </summary>
    <Category("General"), DisplayName("Border"), DefaultValue("1.0"), [ReadOnly](False)> Property Border() As Boolean
        Get
            Return _border
        End Get
        Set(ByVal Value As Boolean)
            _border = Value
            BBoxupdate()
            regen()
        End Set
    End Property
    <Category("General"), DisplayName("Fix Ratio"), DefaultValue("1.0"), [ReadOnly](False)> Property FixRatio() As Boolean
        Get
            Return FixSize
        End Get
        Set(ByVal Value As Boolean)
            FixSize = Value
            BBoxupdate()
            regen()
        End Set
    End Property
    ''' <summary>
    ''' Reads are rounded to four decimals; writes store the raw degrees.
    ''' </summary>
    <Category("Geometry"), DisplayName("Angle"), DefaultValue("1.0"), [ReadOnly](False)> Property Angle() As Double
        Get
            Angle = CDbl(Math.Round(_Rotation, 4))
        End Get
        Set(ByVal Value As Double)
            _Rotation = Value
            BBoxupdate()
            regen()
        End Set
    End Property
    ''' <summary>
    ''' Rounded to four decimals on read; the ColorDrawing preview in Move offsets from these
    ''' rounded values.
    ''' </summary>
    <Category("Geometry"), DisplayName("Origin X"), DefaultValue("1.0"), [ReadOnly](False)> Property OriginX() As Double
        Get
            OriginX = CDbl(Math.Round(_origin.X, 4))
        End Get
        Set(ByVal Value As Double)
            _origin.X = Value
            BBoxupdate()
            regen()
        End Set
    End Property
    <Category("Geometry"), DisplayName("Origin Y"), DefaultValue("1.0"), [ReadOnly](False)> Property OriginY() As Double
        Get
            OriginY = CDbl(Math.Round(_origin.Y, 4))
        End Get
        Set(ByVal Value As Double)
            _origin.Y = Value
            BBoxupdate()
            regen()
        End Set
    End Property
    <Category("Geometry"), DisplayName("Origin Z"), DefaultValue("1.0"), [ReadOnly](False)> Property OriginZ() As Double
        Get
            OriginZ = CDbl(Math.Round(_origin.Z, 4))

        End Get
        Set(ByVal Value As Double)
            _origin.Z = Value
            BBoxupdate()
            regen()
        End Set
    End Property

End Class
