Imports Tao.OpenGl

''' <summary>
''' One glyph of a font: its outlines in Contours (from index 1, as reginfo point lists in glyph
''' units) and, for filled glyphs, the triangles of their fill. x, y and z place the glyph and
''' ObliqAngle (degrees) slants it before each draw; BBoxGen holds its size (X the advance).
''' </summary>
<Serializable()>
Public Class Fonts
    Public x As Double
    Public y As Double
    Public z As Double
    Public ObliqAngle As Double
    Public textStr As String
    Public SingleLine As Boolean
    Public Contours() As reginfo
    Public triangles As New List(Of TriangleEski)
    Public BBoxGen As Vector

    Public Sub New()
    End Sub

    ''' <summary>Position, text and slant of the glyph; the type, id, layer, size and style arguments are not kept.</summary>
    Public Sub New(ByVal position As Vector, ByVal type As Integer, ByVal id As Integer, ByVal layerName As String, ByVal text As String, ByVal size As Single, ByVal styleName As String, ByVal oblique As Double)
        x = position.X : y = position.Y : z = position.Z
        textStr = text
        ObliqAngle = oblique
    End Sub

    ''' <summary>BBoxGen from the outline points: X the largest x (the advance from the origin), Y the height.</summary>
    Public Sub BBoxupdate()
        Dim maxX As Double = 0, minY As Double = Double.MaxValue, maxY As Double = Double.MinValue
        If Contours IsNot Nothing Then
            For i As Integer = 1 To Contours.Length - 1
                If Contours(i) Is Nothing OrElse Contours(i).SegmentPtler Is Nothing Then Continue For
                For Each p As Vector In Contours(i).SegmentPtler
                    If p.X > maxX Then maxX = p.X
                    If p.Y < minY Then minY = p.Y
                    If p.Y > maxY Then maxY = p.Y
                Next
            Next
        End If
        If maxY < minY Then minY = 0 : maxY = 0
        BBoxGen = New Vector(maxX, maxY - minY, 0)
    End Sub

    ''' <summary>Glyph point p placed: slanted by ObliqAngle and scaled by sx, sy.</summary>
    Private Function Place(ByVal p As Vector, ByVal sx As Double, ByVal sy As Double) As Vector
        Return New Vector((p.X + p.Y * Math.Tan(ObliqAngle * Math.PI / 180)) * sx, p.Y * sy, 0)
    End Function

    Private Function TrianglePoint(ByVal tri As TriangleEski, ByVal k As Integer) As Vector
        Dim reg As Integer = Choose(k, tri.P1_Obj, tri.P2_Obj, tri.P3_Obj)
        Dim child As Integer = Choose(k, tri.P1_child_Obj, tri.P2_child_Obj, tri.P3_child_Obj)
        Dim r As reginfo = Contours(reg)
        If child <> 0 Then r = r.ChildRegions(child)
        Return r.SegmentPtler(Choose(k, tri.P1, tri.P2, tri.P3))
    End Function

    Private Sub Begin(ByVal rotation As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(x, y, z)
        Gl.glRotated(rotation, 0, 0, 1)
    End Sub

    ''' <summary>Draws the glyph in GL at (x, y, z), turned by rotation degrees and scaled by sx, sy: single-line glyphs as their strokes
    ''' (point pairs, as FontLoader reads them), others filled.</summary>
    Public Sub Draw(ByVal rotation As Double, ByVal sx As Double, ByVal sy As Double)
        If SingleLine Then
            DrawContours(rotation, sx, sy, Gl.GL_LINES)
            Return
        End If
        Begin(rotation)
        Gl.glBegin(Gl.GL_TRIANGLES)
        For Each tri As TriangleEski In triangles
            For k As Integer = 1 To 3
                Dim v As Vector = Place(TrianglePoint(tri, k), sx, sy)
                Gl.glVertex3d(v.X, v.Y, 0)
            Next
        Next
        Gl.glEnd()
        Gl.glPopMatrix()
    End Sub

    ''' <summary>Draws the glyph's outlines as closed loops.</summary>
    Public Sub DrawOutline(ByVal rotation As Double, ByVal sx As Double, ByVal sy As Double)
        DrawContours(rotation, sx, sy, Gl.GL_LINE_LOOP)
    End Sub

    Private Sub DrawContours(ByVal rotation As Double, ByVal sx As Double, ByVal sy As Double, ByVal mode As Integer)
        If Contours Is Nothing Then Return
        Begin(rotation)
        For i As Integer = 1 To Contours.Length - 1
            If Contours(i) Is Nothing OrElse Contours(i).SegmentPtler Is Nothing Then Continue For
            Gl.glBegin(mode)
            For Each p As Vector In Contours(i).SegmentPtler
                Dim v As Vector = Place(p, sx, sy)
                Gl.glVertex3d(v.X, v.Y, 0)
            Next
            Gl.glEnd()
        Next
        Gl.glPopMatrix()
    End Sub

    ''' <summary>
    ''' Prints the glyph with GDI+ the way entities print: a point p goes to
    ''' (p.X * scale1.X - Panpt.X, -(p.Y * scale1.Y - Panpt.Y)). Single-line glyphs are stroked with
    ''' pen1, others filled in its colour.
    ''' </summary>
    Public Sub DrawPrint(ByVal rotation As Double, ByVal sx As Double, ByVal sy As Double, ByVal scale1 As Vector, ByVal Panpt As Vector, ByVal Gr As Graphics, ByVal pen1 As Pen)
        Dim c As Double = Math.Cos(rotation * Math.PI / 180), s As Double = Math.Sin(rotation * Math.PI / 180)
        Dim toPage = Function(p As Vector) As PointF
                         Dim v As Vector = Place(p, sx, sy)
                         Dim wx As Double = x + v.X * c - v.Y * s, wy As Double = y + v.X * s + v.Y * c
                         Return New PointF(CSng(wx * scale1.X - Panpt.X), CSng(-(wy * scale1.Y - Panpt.Y)))
                     End Function
        If SingleLine Then
            If Contours Is Nothing Then Return
            For i As Integer = 1 To Contours.Length - 1
                If Contours(i) Is Nothing OrElse Contours(i).SegmentPtler Is Nothing OrElse Contours(i).SegmentPtler.Length < 2 Then Continue For
                Dim p As PointF() = Contours(i).SegmentPtler.Select(toPage).ToArray
                For k As Integer = 0 To p.Length - 2 Step 2
                    Gr.DrawLine(pen1, p(k), p(k + 1))
                Next
            Next
        Else
            Using b As New SolidBrush(pen1.Color)
                For Each tri As TriangleEski In triangles
                    Gr.FillPolygon(b, {toPage(TrianglePoint(tri, 1)), toPage(TrianglePoint(tri, 2)), toPage(TrianglePoint(tri, 3))})
                Next
            End Using
        End If
    End Sub
End Class

''' <summary>A loaded font (a value type): its glyphs in Fontlar, keyed by style prefix and character code, and its metrics in em units.</summary>
<Serializable()>
Public Structure FontConnectionInfo
    Public FontName As String
    Public Fontlar As Collection
    Public FontLineSpacing As Double
    Public EmHeight As Double
    Public CellAscent As Double
    Public CellDescent As Double
    Public isSingleStroke As Boolean
End Structure

''' <summary>Formatting of one run of words in a multiline text.</summary>
Public Class MTextLineStyle
    Public Fonts As FontConnectionInfo
    Public Color As AciColor
    Public FontSize As Double
    Public Bold As Boolean
    Public Italic As Boolean
    Public Underline As Boolean
    Public StrikeOut As Boolean
End Class
