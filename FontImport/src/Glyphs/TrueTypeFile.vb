Imports System.Drawing.Drawing2D

Namespace Glyphs
''' <summary>
''' The outlines and metrics of a TrueType font file (tables head, hhea, hmtx, cmap format 4, loca, glyf), read
''' directly: GDI+ of Mono draws no font of a private font collection. Composite glyphs are placed by their offsets.
''' </summary>
Friend Class TrueTypeFile
    ''' <summary>
    ''' Every offset in this class is a byte position in this array, and U16, S16 and U32 read from
    ''' it big-endian.
    ''' </summary>
    Private ReadOnly data() As Byte
    ''' <summary>
    ''' Maps each table tag to that table's offset from the start of the file. The constructor looks
    ''' up head, hhea and cmap, so a file without one of them throws KeyNotFoundException there.
    ''' </summary>
    Private ReadOnly tables As New Dictionary(Of String, Integer)
    Private ReadOnly locaLong As Boolean
    Private ReadOnly metricsCount As Integer
    Private ReadOnly cmap4 As Integer
    Public ReadOnly UnitsPerEm, Ascender, Descender, LineGap As Integer

    Public Sub New(ByVal path As String)
        data = IO.File.ReadAllBytes(path)
        ' The table count sits at byte 4, and the directory records start at byte 12, 16 bytes
        ' each (tag, checksum, offset, length), so a record's offset is at 12 + 16 * i + 8 = 20 +
        ' 16 * i.
        For i As Integer = 0 To U16(4) - 1
            tables(Text.Encoding.ASCII.GetString(data, 12 + 16 * i, 4)) = CInt(U32(20 + 16 * i))
        Next
        UnitsPerEm = U16(tables("head") + 18)
        ' head's index-to-location format at byte 50 is 1 when loca entries are 32-bit offsets.
        ' Otherwise they are 16-bit halved offsets.
        locaLong = S16(tables("head") + 50) = 1
        Ascender = S16(tables("hhea") + 4) : Descender = S16(tables("hhea") + 6) : LineGap = S16(tables("hhea") + 8)
        ' Glyphs numbered at or above this count have no record of their own and share the last
        ' advance (see Advance).
        metricsCount = U16(tables("hhea") + 34)
        Dim cmap As Integer = tables("cmap")
        For i As Integer = 0 To U16(cmap + 2) - 1
            Dim subtable As Integer = cmap + CInt(U32(cmap + 8 + 8 * i))
            ' Encoding records are 8 bytes from cmap + 4 (platform, encoding, offset). Only
            ' platform 3, encoding 0 or 1, format 4 is taken, and a later match overwrites an
            ' earlier one. With no match cmap4 stays 0, which HasOutlines reports.
            If U16(cmap + 4 + 8 * i) = 3 AndAlso U16(cmap + 6 + 8 * i) <= 1 AndAlso U16(subtable) = 4 Then cmap4 = subtable
        Next
    End Sub

    ''' <summary>True when the file holds TrueType outlines (a glyf table) and a Unicode character map.</summary>
    Public ReadOnly Property HasOutlines As Boolean
        Get
            Return tables.ContainsKey("glyf") AndAlso cmap4 <> 0
        End Get
    End Property

    Private Function U16(ByVal p As Integer) As Integer
        Return data(p) * 256 + data(p + 1)
    End Function

    Private Function S16(ByVal p As Integer) As Integer
        Dim v As Integer = U16(p)
        Return If(v >= 32768, v - 65536, v)
    End Function

    Private Function U32(ByVal p As Integer) As Long
        Return CLng(U16(p)) * 65536 + U16(p + 2)
    End Function

    ''' <summary>Glyph number of a Unicode character; 0 (the missing glyph) when the font has none.</summary>
    Public Function GlyphIndex(ByVal c As Integer) As Integer
        ' Format 4 stores the segment count doubled at +6 and end codes at +14. After the end
        ' codes come two bytes of padding, then the start codes, deltas and range offsets, each
        ' array segX2 bytes long.
        Dim segX2 As Integer = U16(cmap4 + 6)
        Dim ends As Integer = cmap4 + 14, starts As Integer = ends + segX2 + 2
        Dim deltas As Integer = starts + segX2, ranges As Integer = deltas + segX2
        For s As Integer = 0 To segX2 - 2 Step 2
            ' Segments are in ascending end-code order. The first with end >= c is the only
            ' candidate, and if its start is above c, c lies in a gap.
            If U16(ends + s) < c Then Continue For
            If U16(starts + s) > c Then Return 0
            ' Example: c = 65 with delta 65507 gives (65 + 65507) And &HFFFF = 36.
            If U16(ranges + s) = 0 Then Return (c + U16(deltas + s)) And &HFFFF
            ' A nonzero range offset counts bytes from its own slot into the glyph id array,
            ' stepping 2 bytes per code after the segment's start.
            Dim g As Integer = U16(ranges + s + U16(ranges + s) + 2 * (c - U16(starts + s)))
            Return If(g = 0, 0, (g + U16(deltas + s)) And &HFFFF)
        Next
        Return 0
    End Function

    ''' <summary>Advance width of a glyph in font units.</summary>
    Public Function Advance(ByVal g As Integer) As Integer
        ' hmtx records are 4 bytes (advance, side bearing). Example: with metricsCount 5, glyph 9
        ' reads record 4.
        Return U16(tables("hmtx") + 4 * Math.Min(g, metricsCount - 1))
    End Function

    ''' <summary>Adds the contours of a glyph to path in font units (y up), moved by dx, dy.</summary>
    Public Sub AddGlyph(ByVal path As GraphicsPath, ByVal g As Integer, ByVal dx As Single, ByVal dy As Single)
        Dim loca As Integer = tables("loca")
        ' Short loca entries hold the offset divided by 2.
        Dim start As Long = If(locaLong, U32(loca + 4 * g), 2 * U16(loca + 2 * g))
        Dim finish As Long = If(locaLong, U32(loca + 4 * g + 4), 2 * U16(loca + 2 * g + 2))
        ' Equal offsets mark a glyph with no outline, such as a space, so nothing is added.
        If finish <= start Then Return
        Dim p As Integer = tables("glyf") + CInt(start)
        Dim contours As Integer = S16(p)
        ' Skips the contour count and the four 16-bit bounding values.
        Dim q As Integer = p + 10
        ' A negative contour count marks a composite glyph made of other glyphs.
        If contours < 0 Then
            Dim flags As Integer
            Do
                flags = U16(q)
                Dim part As Integer = U16(q + 2)
                Dim ax, ay As Integer
                ' Flag bit 0 makes the two arguments 16-bit words, otherwise they are signed
                ' bytes. Both are used as an x, y offset.
                If (flags And 1) <> 0 Then
                    ax = S16(q + 4) : ay = S16(q + 6) : q += 8
                Else
                    ax = If(data(q + 4) > 127, data(q + 4) - 256, data(q + 4)) : ay = If(data(q + 5) > 127, data(q + 5) - 256, data(q + 5)) : q += 6
                End If
                ' Skips any scale (one value, x and y, or a 2-by-2 matrix). The scale is not
                ' applied.
                If (flags And 8) <> 0 Then
                    q += 2
                ElseIf (flags And &H40) <> 0 Then
                    q += 4
                ElseIf (flags And &H80) <> 0 Then
                    q += 8
                End If
                ' Offsets add up through nested composites.
                AddGlyph(path, part, dx + ax, dy + ay)
            Loop While (flags And &H20) <> 0
            Return
        End If
        Dim endPts(contours - 1) As Integer
        For i As Integer = 0 To contours - 1
            endPts(i) = U16(q + 2 * i)
        Next
        ' Points are numbered across all contours, so the last end point plus one is the total
        ' count.
        Dim n As Integer = If(contours = 0, 0, endPts(contours - 1) + 1)
        q += 2 * contours
        ' Skips the instruction length and the instruction bytes.
        q += 2 + U16(q)
        Dim f(n - 1) As Byte
        Dim k As Integer = 0
        While k < n
            f(k) = data(q) : q += 1
            ' Flag bit 3 means the next byte tells how many more points repeat this flag.
            If (f(k) And 8) <> 0 Then
                Dim repeat As Integer = data(q) : q += 1
                For r As Integer = 1 To repeat
                    f(k + r) = f(k)
                Next
                k += repeat
            End If
            k += 1
        End While
        Dim xs(n - 1), ys(n - 1) As Single
        ' The y values follow all x values, so x must be read first to learn where y begins. x
        ' uses flag bits 1 and 4, y uses bits 2 and 5.
        q = ReadCoordinates(q, f, xs, 2, 16)
        ReadCoordinates(q, f, ys, 4, 32)
        Dim first As Integer = 0
        For c As Integer = 0 To contours - 1
            AddContour(path, xs, ys, f, first, endPts(c), dx, dy)
            first = endPts(c) + 1
        Next
    End Sub

    ''' <summary>Reads one coordinate per point as running deltas: a byte (its sign in sameOrPositive) or a word, or none.</summary>
    Private Function ReadCoordinates(ByVal q As Integer, ByVal f() As Byte, ByVal v() As Single, ByVal shortBit As Integer, ByVal sameOrPositive As Integer) As Integer
        Dim value As Integer = 0
        For i As Integer = 0 To f.Length - 1
            If (f(i) And shortBit) <> 0 Then
                ' For a byte delta the second bit gives its sign. Without the byte bit, a set
                ' second bit means unchanged from the previous point.
                value += If((f(i) And sameOrPositive) <> 0, data(q), -data(q)) : q += 1
            ElseIf (f(i) And sameOrPositive) = 0 Then
                value += S16(q) : q += 2
            End If
            v(i) = value
        Next
        Return q
    End Function

    ''' <summary>One closed contour of quadratic B-spline points (flag bit 0: on the curve) as lines and cubic Béziers.</summary>
    Private Shared Sub AddContour(ByVal path As GraphicsPath, ByVal xs() As Single, ByVal ys() As Single, ByVal f() As Byte, ByVal a As Integer, ByVal b As Integer, ByVal dx As Single, ByVal dy As Single)
        Dim count As Integer = b - a + 1
        ' Contours of fewer than two points are skipped.
        If count < 2 Then Return
        ' Mod binds tighter than +, so index count wraps back to the contour's first point.
        Dim pt = Function(i As Integer) New PointF(xs(a + i Mod count) + dx, ys(a + i Mod count) + dy)
        Dim onCurve = Function(i As Integer) (f(a + i Mod count) And 1) <> 0
        Dim middle = Function(u As PointF, w As PointF) New PointF((u.X + w.X) / 2, (u.Y + w.Y) / 2)
        Dim s As Integer = 0
        While s < count AndAlso Not onCurve(s)
            s += 1
        End While
        Dim current As PointF
        If s < count Then
            current = pt(s)
        Else
            ' With no on-curve point, the midpoint of points 0 and 1 serves as an implied on-curve
            ' start.
            s = 0
            current = middle(pt(0), pt(1))
        End If
        path.StartFigure()
        Dim k As Integer = 1
        ' Walks count points past s, ending back at s, so the figure returns to its start.
        While k <= count
            Dim i As Integer = s + k
            If onCurve(i) Then
                path.AddLine(current, pt(i))
                current = pt(i)
            Else
                Dim control As PointF = pt(i)
                ' Two off-curve points in a row imply an on-curve point at their midpoint.
                Dim [next] As PointF = If(onCurve(i + 1), pt(i + 1), middle(control, pt(i + 1)))
                If onCurve(i + 1) Then k += 1
                ' The quadratic is raised to a cubic with controls 2/3 of the way toward the
                ' quadratic control. Example: current (0,0), control (3,0), next (3,3) give (2,0)
                ' and (3,2).
                path.AddBezier(current, New PointF(current.X + (control.X - current.X) * 2 / 3, current.Y + (control.Y - current.Y) * 2 / 3),
                               New PointF([next].X + (control.X - [next].X) * 2 / 3, [next].Y + (control.Y - [next].Y) * 2 / 3), [next])
                current = [next]
            End If
            k += 1
        End While
        path.CloseFigure()
    End Sub
End Class
End Namespace
