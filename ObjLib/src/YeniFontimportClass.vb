' Converts the outlines of an installed font into filled, triangulated glyph data and saves the
' result to disk. FontYukle draws each character from 33 to 255 in four styles into one reused
' GraphicsPath and passes it to harfOku, which flips and scales the points. harfOku then calls
' FontProcess, which splits the path into closed contours, puts the largest first, marks holes by
' nesting depth and triangulates each filled region with its holes. Each glyph goes into a shared
' collection, and progress is written to the caller's text object after every character. The font
' metrics and that collection are then serialized with BinaryFormatter and added to
' FontCollections under the font name.
Imports System.Drawing
Imports System.Windows.Forms

Public Class YeniFontimportClass
    Public Shared Sub FontYukle(fontname1 As String, TextObj As Object)

        Dim gPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim txt1 As String = ada.adp.BF()
        Dim font_style As Drawing.FontStyle

        font_style = New Drawing.FontStyle()
        Dim fontismi As String = fontname1
        Dim privateF As Boolean = False

        Dim vs As Integer = 0
        Dim carray As New Collection()

        Dim frm As Form = New Form()
        Dim grp As Graphics = frm.CreateGraphics

        Dim mf As FontConnectionInfo = Nothing
        Dim mfs As Collection = New Collection
        mf.FontName = fontismi
        Dim font1 As New Font(fontismi, 1, FontStyle.Regular, GraphicsUnit.Pixel)
        ' Font family metrics are in design units, so this factor scales them; at 96 dpi it is 1.4
        ' / 96 / 25.4 ≈ 0.000574, turning an em height of 2048 units into about 1.18.
        Dim mm_per_pixel As Double = (1.4 / grp.DpiY) / 25.4
        mf.FontLineSpacing = font1.FontFamily.GetLineSpacing(FontStyle.Regular) * mm_per_pixel
        mf.EmHeight = font1.FontFamily.GetEmHeight(FontStyle.Regular) * mm_per_pixel
        mf.CellAscent = font1.FontFamily.GetCellAscent(FontStyle.Regular) * mm_per_pixel
        mf.CellDescent = font1.FontFamily.GetCellDescent(FontStyle.Regular) * mm_per_pixel
        txt1 = ada.adp.BF()

        'Text Write
        '----------------------------

        For ii As Integer = 1 To 4
            If ii = 1 Then
                txt1 = ada.adp.BF()
                font_style = FontStyle.Regular

            End If
            If ii = 2 Then
                txt1 = ada.adp.CP()
                font_style = FontStyle.Bold
            End If


            If ii = 3 Then
                txt1 = ada.adp.Xw()
                font_style = FontStyle.Italic
            End If


            If ii = 4 Then
                txt1 = ada.adp.XX()
                font_style = FontStyle.Bold Or FontStyle.Italic
            End If

            ' The font is rebuilt for each style because MeasureString below must measure with the
            ' current style.
            font1.Dispose()
            font1 = New Font(fontismi, 1, font_style, GraphicsUnit.Pixel)
            Dim italic As Boolean = False
            ' This is true only when the style text equals the third pass's text, so the
            ' bold-italic pass gets False.
            If txt1 = ada.adp.Xw() Then
                italic = True
            End If


            Dim i = 33
            ' Each pass handles 223 characters, which makes 892 steps over the four passes; the
            ' progress counter vs counts them all.
            While i <= 255
                'harf i olsun
                vs += 1
                ' Reset clears the previous character so the path holds exactly one glyph outline.
                gPath.Reset()
                Dim harf As Char = Chr(i)
                If privateF = False Then


                    ' An em size of 1 puts the path coordinates in fractions of the em, the same
                    ' scale that harfOku's offsets and factors assume.
                    gPath.AddString(harf, font1.FontFamily, font_style, 1, New Point(0, 0), StringFormat.GenericDefault)
                Else

                    Dim pfc As New Drawing.Text.PrivateFontCollection
                    gPath.AddString(harf, pfc.Families(0), font_style, 1, New Point(0, 0), StringFormat.GenericDefault)
                End If
                ' GenericTypographic measures without the extra padding of the default format, so
                ' the width is close to the glyph's advance; harfOku uses it as the glyph width.
                Dim Millimetre As SizeF = grp.MeasureString(harf, font1, 1, StringFormat.GenericTypographic)

                harfOku(i, txt1, Millimetre.Width, Millimetre.Height, mf.CellDescent, mfs, privateF, gPath, italic)

                ' DoEvents lets the form repaint the progress text during this long loop on the UI
                ' thread.
                Application.DoEvents()
                ' The percentage is CInt(vs * 100 / 888); for example vs = 444 shows 50.
                TextObj.text = ada.adp.Xx_2() + fontname1 + ada.adp.XY() + CStr(CInt((vs * 100) / 888R)) + ada.adp.SE()
                TextObj.Draw()

                i += 1
            End While
        Next

        font1.Dispose()
        grp.Dispose()
        frm.Dispose()
        gPath = Nothing
        ' The glyphs are attached before serialization, so the file holds both the metrics and
        ' every glyph.
        mf.Fontlar = mfs
        mfs = Nothing

        ' Construct a Formatter and serialize the data obtained to a file.
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        If privateF = True Then

            Dim fs_Renamed As New System.IO.FileStream(ada.adp.XZ(), System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            formatter.Serialize(fs_Renamed, mf)
            fs_Renamed.Close()
        Else
            ' The file name is built from the startup folder, the font name and fixed pieces
            ' around them, so importing the same font again overwrites its file.
            Dim fs_Renamed22 As New System.IO.FileStream(Application.StartupPath & ada.adp.Xz_2() & fontismi & ada.adp.xA_2(), System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
            formatter.Serialize(fs_Renamed22, mf)
            fs_Renamed22.Close()
        End If
        gPath = Nothing

        ' Visual Basic's Collection.Add throws if the key already exists, so registering the same
        ' font name twice in one session raises an exception here.
        FontCollections.Add(mf, mf.FontName, Nothing, Nothing)
        mf = Nothing


    End Sub


    ''' <summary>
    ''' harfOku flips the glyph's Y axis, because GDI+ Y runs downward, and scales it. For example,
    ''' with hvr 1.4, harfh 1.2 and decent1 0.3, a path point (0.5, 0.2) becomes X = 0.25 × 1.4 =
    ''' 0.35 and Y = 1.0 × 1.4 − 0.33 = 1.07.
    ''' </summary>
    Public Shared Sub harfOku(ByVal harf As Integer, ByVal FontStyleEk As String, ByVal harfw As Double, ByVal harfh As Double, ByVal decent1 As Double, ByVal FontCollection As Collection, ByVal singleStroke As Boolean, ByVal graphics_path As Drawing.Drawing2D.GraphicsPath, ByVal italic As Boolean)

        ' Any exception drops only this character, and its key is never added. An empty path
        ' leaves FontProcess with a single-slot layer array, which it indexes past.
        Try
            Dim Tst(graphics_path.PathPoints.Count - 1) As Vector
            Dim Typelezr(graphics_path.PathPoints.Count - 1) As Integer

            Dim ggbounds As System.Drawing.RectangleF = graphics_path.GetBounds
            Dim hvr As Single = 1

            If singleStroke = True Then

                hvr = 1.56
            Else
                hvr = 1.4
            End If


            For i = 0 To graphics_path.PathPoints.Count - 1
                Tst(i) = New Vector
                Tst(i).X = (graphics_path.PathPoints(i).X - 0.25) * hvr
                Tst(i).Y = (harfh - graphics_path.PathPoints(i).Y) * hvr - decent1 * 1.1
            Next

            For i = 0 To graphics_path.PathPoints.Count - 1
                ' The point types carry GDI+ flag bits above the low type value. For example 129
                ' is a line point that closes its figure and 131 is a Bézier point that closes it;
                ' FontProcess relies on these values being above 3.
                Typelezr(i) = graphics_path.PathTypes(i)
            Next


            Dim ModifiedFontData As Fonts = New Fonts

            ModifiedFontData.SingleLine = False

            ModifiedFontData = FontProcess(Tst, Typelezr)
            ModifiedFontData.textStr = Chr(harf)
            ModifiedFontData.BBoxupdate()
            ' This overwrites the X that BBoxupdate just computed with the scaled measured width,
            ' for filled outlines only.
            If singleStroke = False Then ModifiedFontData.BBoxGen.X = harfw * hvr
            ' The key joins the style text, the separator text and the decimal character code,
            ' such as 65 for A.
            FontCollection.Add(ModifiedFontData, FontStyleEk & ada.adp.xa() & harf, Nothing, Nothing)
            ModifiedFontData = Nothing
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' FontProcess walks the typed points in order. A start point opens a segment, line points
    ''' extend it, and runs of Bézier points are flattened into it. A point with flag bits above 3,
    ''' or the last point, closes the figure, which is then deduplicated, oriented and stored as a
    ''' layer from index 1 up; slot 0 stays empty.
    ''' </summary>
    Public Shared Function FontProcess(ByVal TextData() As Vector, ByVal typedata() As Integer) As Fonts

        'bütün polygon sınırları için
        Dim Layers(0) As reginfo
        Dim lastlayer As Integer
        'line arc spline yaylar


        Dim splineA() As SplineRegion = {New SplineRegion}
        Dim lineA() As lineRegion = {New lineRegion}

        Dim firstPOint, lastPOint As Vector
        firstPOint = New Vector(0, 0, 0)




        Dim quadro As New List(Of Vector)
        Dim segment As New List(Of Vector)
        Dim max_area As Double = -1000000000
        Dim area As Double
        Dim biggest_i As Integer = 1


        For i = 0 To typedata.Count - 1
            Dim piptal_bezi_yay As Boolean = False
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            'Path Point Type = 0: başlangıç noktası
            'Path Point Type = 1: düz çizgi ya da poligonun köşe yerleri
            'Path Point Type = 3: eğri başlangıç veya devam noktası
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            If typedata(i) = 0 Then
                segment.Clear()
                segment.Add(TextData(i))

            ElseIf typedata(i) = 1 Then

                segment.Add(TextData(i))


            ElseIf typedata(i) = 3 Then
                quadro.Clear()

                ' When the segment holds only the start point, that point moves into the curve and
                ' the segment is cleared. Otherwise the previous point stays in the segment as
                ' well, and the duplicate is removed at closing.
                If segment.Count = 1 Then
                    quadro.Add(TextData(i - 1))
                    segment.Clear()
                Else

                    quadro.Add(TextData(i - 1))
                End If

                ' This inner loop consumes consecutive type-3 points by moving i forward. The
                ' first point of another type, such as 131, also ends the curve, and i is set just
                ' before it so the outer loop handles it again and closes the figure.
                For k = i To typedata.Count - 1

                    If k = typedata.Count - 1 Then

                        quadro.Add(TextData(k))
                        i = k
                        piptal_bezi_yay = True
                        Exit For
                    End If
                    If typedata(k) = 3 Then
                        quadro.Add(TextData(k))
                        i = k
                    Else
                        quadro.Add(TextData(k))
                        i = k - 1
                        Exit For
                    End If
                Next


                ' GetQuadraticBezierPoints works on groups of four points. For example, the
                ' previous point plus three control points at limiter 4 gives t = 0, 0.25, 0.5,
                ' 0.75 and 1, and then the last point once more.
                If quadro.Count > 2 Then
                    Dim pnts() As Vector = GetQuadraticBezierPoints(quadro, 4)
                    For Each P In pnts
                        segment.Add(P)
                    Next
                End If

            ElseIf typedata(i) > 3 Then
                segment.Add(TextData(i))
                piptal_bezi_yay = True

            End If


            If piptal_bezi_yay = True Or i = typedata.Count - 1 Then
                Dim yeniver As New List(Of Vector)
                For jj = 0 To segment.Count - 1


                    ' This drops repeats within 1e-8, including the closing point that equals the
                    ' first point and the joins between curves.
                    If YeniPtCheck(yeniver, segment(jj)) = False Then
                        yeniver.Add(segment(jj))
                    End If
                Next
                segment = yeniver
                yeniver = Nothing

                Dim OrtakDusum As Vector
                OrtakDusum = OrtakDusum.CalcNormalPolygon(segment.ToArray)

                ' Reversing on a negative Z normal gives every stored contour the same winding
                ' before area and triangulation use it.
                If OrtakDusum.Z < 0 Then
                    segment.Reverse()
                End If


                lastlayer += 1

                ReDim Preserve Layers(lastlayer)
                Layers(lastlayer) = New reginfo()
                Layers(lastlayer).RegionArea = GetAreaCalcAreaNowell(segment.ToArray)
                ReDim Layers(lastlayer).SegmentPtler(segment.Count - 1)

                For ddd = 0 To segment.Count - 1
                    Layers(lastlayer).SegmentPtler(ddd) = New Vector(segment(ddd).X, segment(ddd).Y, 0)
                Next

                piptal_bezi_yay = False
                segment.Clear()

            End If

        Next

        Dim LayersY() As reginfo
        max_area = -1000000000
        biggest_i = 1


        ' The contours are reordered so the largest by area sits at index 1 and the rest follow in
        ' their original order.
        ReDim LayersY(Layers.Count - 1)

        'Clearly identifying the largest polygon to create the polygon port (contour) 
        For i = 1 To Layers.Count - 1
            If Layers(i).RegionArea > max_area Then
                max_area = Layers(i).RegionArea
                biggest_i = i
            End If
        Next i

        'Ilk indis en buyuk polygona ait olması için örneğin outer contour
        Dim j As Integer = 1
        LayersY(j) = Layers(biggest_i) ' outer largest contour found 
        For i = 1 To Layers.Count - 1
            If i <> biggest_i Then 'Finding contours other than outer contour 
                'other than Outer contour found
                j += 1
                LayersY(j) = Layers(i)

            End If
        Next

        Layers = LayersY
        LayersY = Nothing

        ' Entries stay 0 when no other contour contains the contour. Index 1 is never examined, so
        ' the largest contour is always treated as the outer one.
        Dim parent(Layers.Count - 1) As Integer
        For j = 2 To Layers.Count - 1

            Dim depth As Integer = 0
            Dim parent_area As Double = Double.MaxValue
            For kk = 1 To Layers.Count - 1
                If kk = j Then Continue For
                ' This counts how many of contour j's points fall inside contour kk.
                Dim stay As Integer = 0
                For jj = 0 To Layers(j).SegmentPtler.Count - 1
                    If TestPtinPolygon(Layers(kk).SegmentPtler, Layers(j).SegmentPtler(jj)) = True Then
                        stay += 1
                    End If
                Next

                ' A contour lies inside another only when every one of its points does.
                If stay = Layers(j).SegmentPtler.Count Then
                    depth += 1
                    ' The smallest container is the direct parent. For example, a contour inside
                    ' both contour 1 and a smaller contour 3 has depth 2 and parent 3, so it stays
                    ' filled.
                    If Layers(kk).RegionArea < parent_area Then
                        parent_area = Layers(kk).RegionArea
                        parent(j) = kk
                    End If
                End If
            Next


            ' A contour inside an odd number of others is a hole of the smallest one holding it.
            ' Otherwise it stays a separate filled shape.
            If depth Mod 2 = 1 Then
                Layers(j).Counter = True
            End If
        Next

        Dim ModifiedFontData As Fonts = New Fonts(New Vector(0, 0, 0), 0, 0, ada.adp.Bt(), ada.adp.BF(), 1, ada.adp.BF(), 0)
        ModifiedFontData.Contours = Layers

        ModifiedFontData.BBoxupdate()
        Dim carray As New Collection()
        ' Build the projection referred Contours -
        For i = 1 To ModifiedFontData.Contours.Count - 1
            ModifiedFontData.Contours(i).RegionNo = i
            ' The outer contour is triangulated together with its holes. Every other filled
            ' contour is triangulated below together with its own holes.
            If (i = 1) Or (ModifiedFontData.Contours(i).Counter = True AndAlso parent(i) = 1) Then
                carray.Add(ModifiedFontData.Contours(i), Nothing, Nothing, Nothing)
            End If

        Next

        ' For example, in "B" both holes lie only inside the outer contour, so they are
        ' triangulated together with it here. The dot of an "i" has depth 0 and is handled in the
        ' next loop.
        Dim lstT As List(Of TriangleEski) = TriangulateEarClipping.Triangulate(carray)
        For Each Toii In lstT
            ModifiedFontData.triangles.Add(Toii)
        Next

        ' Each filled contour other than the first is triangulated with the holes whose direct
        ' parent it is.
        For i = 2 To ModifiedFontData.Contours.Count - 1

            carray.Clear()
            If ModifiedFontData.Contours(i).Counter = False Then

                carray.Add(ModifiedFontData.Contours(i), Nothing, Nothing, Nothing)
                For kk = 2 To ModifiedFontData.Contours.Count - 1
                    If ModifiedFontData.Contours(kk).Counter = True AndAlso parent(kk) = i Then
                        carray.Add(ModifiedFontData.Contours(kk), Nothing, Nothing, Nothing)
                    End If
                Next
                lstT = TriangulateEarClipping.Triangulate(carray)
                For Each Toii In lstT
                    ModifiedFontData.triangles.Add(Toii)
                Next
            End If

        Next


        Return ModifiedFontData
    End Function

    Private Structure SplineRegion
        Dim startPt As Integer
        Dim EndPt As Integer
        Dim startTangent As Integer
        Dim endTangent As Integer
        Dim arc As arcRegion

    End Structure
    Private Structure arcRegion
        '1= CircleCenter
        '2=startpt
        '3=endpt
        '4= dikey arc yüksekliği'
        '5=diger ucuna veya ara noktaya bir nokta eşlenecek

        Dim startangle As Double
        Dim endangle As Double

        Dim radius As Double '
        Dim height As Double
    End Structure
    Private Structure lineRegion
        Dim startpt As Vector
        Dim EndPt As Vector
        Dim arc As arcRegion

    End Structure

    ''' <summary>
    ''' Despite the name, this evaluates cubic Bézier segments over groups of four points, each
    ''' group sharing its end point with the next. Seven points give groups starting at 0 and 3.
    ''' Points beyond the last full group are skipped except the final one, which is always
    ''' appended.
    ''' </summary>
    Public Shared Function GetQuadraticBezierPoints(ByVal Ptler As List(Of Vector), ByVal limiter As Integer) As Vector()
        Dim updateRation As Double = 1 / limiter
        Dim fltP As New List(Of Vector)


        For I As Integer = 0 To Ptler.Count - 1 - 3 Step 3


            Dim diff As Double = updateRation
            ' The step is 1 / limiter. With 4 the step 0.25 is exact in binary, so t lands on 1
            ' and the exit check ends the loop after t = 1.
            For t As Double = 0.00 To 2 Step diff
                If t > 1 Then
                    Exit For
                End If
                Dim npt As Vector
                'Bézier Curve 
                npt = System.Math.Pow(1 - t, 3) * Ptler(I) + 3 * System.Math.Pow(1 - t, 2) * t * Ptler(I + 1) + 3 * System.Math.Pow(1 - t, 1) * System.Math.Pow(t, 2) * Ptler(I + 2) + System.Math.Pow(t, 3) * Ptler(I + 3)
                fltP.Add(npt)
            Next

        Next

        fltP.Add(Ptler(Ptler.Count - 1))
        Return fltP.ToArray


    End Function

    ''' <summary>
    ''' This returns True if any existing point lies within 1e-8 of the new point in both X and Y; Z
    ''' is ignored.
    ''' </summary>
    Private Shared Function YeniPtCheck(segment As List(Of Vector), newPt As Vector) As Boolean
        For Each P In segment
            If (Math.Abs(P.X - newPt.X) < 0.00000001) AndAlso (Math.Abs(P.Y - newPt.Y) < 0.00000001) Then
                Return True

            End If
        Next
        Return False

    End Function


End Class
