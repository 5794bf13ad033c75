Imports System.Globalization
Imports Tao.OpenGl

''' <summary>
''' Multiline text, Type 8. textStr holds the text with its MText formatting codes; RegenTextData
''' reads them into UnformattedText (paragraphs separated by vbCr), unformattedinfo (for character k,
''' counted from 1, the index of its style in kelimebloklari, or −1 for the text's own style; index 0
''' is unused) and kelimebloklari, then lays the text out in satirlarrMText, wrapped at MLineWidth.
''' stringUpdate writes edited UnformattedText and unformattedinfo back into textStr. Origin is the
''' AttachmentPoint of the block; Points holds the block corners relative to Origin (0 bottom left,
''' 1 bottom right, 2 top right, 3 top left).
''' </summary>
Public Class Mtext
    Inherits TextObj
    ''' <summary>
    ''' One laid-out line: its characters (ending with the vbCr or space it breaks at), width and
    ''' the distance from the previous baseline (from the top for the first line).
    ''' </summary>
    Public Class MtextSatir
        Public Text As String
        Public Width As Double
        Public Height As Double
    End Class
    Public AttachmentPoint As AttachmentPointStyle = AttachmentPointStyle.TopLeft
    Public MLineWidth As Double
    Public MlineSpacing As Double = 1
    Public UnformattedText As String = ""
    Public unformattedinfo() As Integer = {-1}
    Public kelimebloklari As New List(Of MTextLineStyle)
    Public satirlarrMText As New List(Of MtextSatir)

    Public Sub New()
    End Sub
    Public Sub New(ByVal Origin As Vector, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight, ByVal TextStyle1 As TextStylesInfo, ByVal fontSize1 As Double, ByVal StringText As String, ByVal angle1 As Vector, ByVal MLineWidth As Double, ByVal MlineSpacing As Double, ByVal AttachmentPoint As AttachmentPointStyle)
        Type = EntityType.Mtext2
        Me.ID = ID
        Me.Origin = Origin
        _Layer = LayerName
        _Color = colors
        _Fillcolor = New AciColor(256)
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        TextStyle = TextStyle1
        FontSize = CSng(fontSize1)
        textStr = StringText
        Angle = angle1
        Me.MLineWidth = MLineWidth
        Me.MlineSpacing = If(MlineSpacing <= 0, 1, MlineSpacing)
        Me.AttachmentPoint = AttachmentPoint
        RegenTextData()
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

#Region "Format codes"
    ''' <summary>
    ''' Reads textStr into UnformattedText, unformattedinfo and kelimebloklari, then lays it out.
    ''' </summary>
    Public Sub RegenTextData()
        Dim duz As String = ""
        Dim bilgi As New List(Of Integer)
        kelimebloklari = New List(Of MTextLineStyle)
        Coz(If(textStr, ""), duz, bilgi, True)
        UnformattedText = duz
        bilgi.Insert(0, -1)
        unformattedinfo = bilgi.ToArray
        Yerlesim()
    End Sub
    ''' <summary>
    ''' Strips the MText codes of UserText: plainText gets the text (paragraphs split by vbCr),
    ''' formatText the text as given.
    ''' </summary>
    Public Sub UnformatMtext(ByVal UserText As String, ByRef formatText As String, ByRef plainText As String)
        Dim duz As String = ""
        Coz(If(UserText, ""), duz, New List(Of Integer), False)
        formatText = UserText
        plainText = duz
    End Sub
    Private Function Varsayilan() As MTextLineStyle
        Dim s As New MTextLineStyle
        If TextStyle IsNot Nothing Then s.Fonts = TextStyle.AlnoRenFont
        s.FontSize = 1
        Return s
    End Function
    Private Shared Function Kopya(ByVal s As MTextLineStyle) As MTextLineStyle
        Return New MTextLineStyle With {.Fonts = s.Fonts, .Color = s.Color, .FontSize = s.FontSize, .Bold = s.Bold, .Italic = s.Italic, .Underline = s.Underline, .StrikeOut = s.StrikeOut}
    End Function
    Private Shared Function FontAdi(ByVal f As FontConnectionInfo) As String
        Return If(f.FontName, "")
    End Function
    Private Shared Function Ayni(ByVal a As MTextLineStyle, ByVal b As MTextLineStyle) As Boolean
        Dim ca As Integer = If(a.Color Is Nothing, 256, a.Color.Index), cb As Integer = If(b.Color Is Nothing, 256, b.Color.Index)
        Return FontAdi(a.Fonts) = FontAdi(b.Fonts) AndAlso a.Bold = b.Bold AndAlso a.Italic = b.Italic AndAlso a.FontSize = b.FontSize AndAlso
            a.Underline = b.Underline AndAlso a.StrikeOut = b.StrikeOut AndAlso ca = cb AndAlso
            (a.Color Is Nothing OrElse b.Color Is Nothing OrElse (a.Color.UseTrueColor = b.Color.UseTrueColor AndAlso a.Color.R = b.Color.R AndAlso a.Color.G = b.Color.G AndAlso a.Color.B = b.Color.B))
    End Function
    ''' <summary>
    ''' Index of style s in kelimebloklari, added when missing; −1 for the text's own style.
    ''' </summary>
    Private Function StilNo(ByVal s As MTextLineStyle) As Integer
        If Ayni(s, Varsayilan()) Then Return -1
        For i As Integer = 0 To kelimebloklari.Count - 1
            If Ayni(kelimebloklari(i), s) Then Return i
        Next
        kelimebloklari.Add(Kopya(s))
        Return kelimebloklari.Count - 1
    End Function
    ''' <summary>
    ''' Walks the codes: \P paragraph, \~ fixed space, \\ \{ \} literals, { } style groups,
    ''' \f|\F font with |b |i, \H height (x: relative), \C colour index, \c true colour, \L \l
    ''' underline, \K \k strike-out, \S stacked text as a/b; \O \o \W \Q \T \A and %%d %%p %%c
    ''' as the text shows them. Each character written gets its style in bilgi when stil is set.
    ''' </summary>
    Private Sub Coz(ByVal s As String, ByRef duz As String, ByVal bilgi As List(Of Integer), ByVal stil As Boolean)
        Dim yigin As New Stack(Of MTextLineStyle)
        Dim simdi As MTextLineStyle = Varsayilan()
        Dim sb As New System.Text.StringBuilder
        Dim ekle = Sub(t As String)
                       sb.Append(t)
                       If stil Then
                           Dim no As Integer = StilNo(simdi)
                           For k As Integer = 1 To t.Length
                               bilgi.Add(no)
                           Next
                       End If
                   End Sub
        Dim i As Integer = 0
        While i < s.Length
            Dim c As Char = s(i)
            If c = "{"c Then
                yigin.Push(Kopya(simdi))
                i += 1
            ElseIf c = "}"c Then
                If yigin.Count > 0 Then simdi = yigin.Pop()
                i += 1
            ElseIf c = "%"c AndAlso i + 2 < s.Length AndAlso s(i + 1) = "%"c Then
                Select Case Char.ToLower(s(i + 2))
                    Case "d"c : ekle("°")
                    Case "p"c : ekle("±")
                    Case "c"c : ekle("⌀")
                    Case Else : ekle(s.Substring(i + 2, 1))
                End Select
                i += 3
            ElseIf c = "\"c AndAlso i + 1 < s.Length Then
                Dim k As Char = s(i + 1)
                i += 2
                Select Case k
                    Case "P"c, "p"c
                        If k = "P"c Then ekle(vbCr)
                        If k = "p"c Then i = Son(s, i)
                    Case "~"c : ekle(" ")
                    Case "\"c, "{"c, "}"c : ekle(k.ToString)
                    Case "L"c : simdi.Underline = True
                    Case "l"c : simdi.Underline = False
                    Case "K"c : simdi.StrikeOut = True
                    Case "k"c : simdi.StrikeOut = False
                    Case "O"c, "o"c
                    Case "f"c, "F"c
                        Dim e As Integer = Son(s, i)
                        Dim parca() As String = s.Substring(i, e - 1 - i).Split("|"c)
                        If FontCollections IsNot Nothing AndAlso parca(0) <> "" AndAlso FontCollections.Contains(parca(0)) Then simdi.Fonts = FontCollections(parca(0))
                        For Each p As String In parca
                            If p = "b1" Then simdi.Bold = True
                            If p = "b0" Then simdi.Bold = False
                            If p = "i1" Then simdi.Italic = True
                            If p = "i0" Then simdi.Italic = False
                        Next
                        i = e
                    Case "H"c
                        Dim e As Integer = Son(s, i)
                        Dim v As String = s.Substring(i, e - 1 - i)
                        Dim d As Double
                        If v.EndsWith("x") OrElse v.EndsWith("X") Then
                            If Double.TryParse(v.Substring(0, v.Length - 1), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then simdi.FontSize *= d
                        ElseIf Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, d) AndAlso FontSize > 0 Then
                            simdi.FontSize = d / FontSize
                        End If
                        i = e
                    Case "C"c
                        Dim e As Integer = Son(s, i)
                        Dim n As Short
                        If Short.TryParse(s.Substring(i, e - 1 - i), n) Then simdi.Color = New AciColor(n)
                        i = e
                    Case "c"c
                        Dim e As Integer = Son(s, i)
                        Dim n As Long
                        If Long.TryParse(s.Substring(i, e - 1 - i), n) Then simdi.Color = AciColor.FromTrueColor(n)
                        i = e
                    Case "S"c
                        Dim e As Integer = Son(s, i)
                        ekle(s.Substring(i, e - 1 - i).Replace("^", "/").Replace("#", "/"))
                        i = e
                    Case "W"c, "Q"c, "T"c, "A"c
                        i = Son(s, i)
                    Case Else
                        ekle(k.ToString)
                End Select
            Else
                ekle(c.ToString)
                i += 1
            End If
        End While
        duz = sb.ToString
    End Sub
    ''' <summary>
    ''' Position just after the ';' that ends a code's value, or the end of s.
    ''' </summary>
    Private Shared Function Son(ByVal s As String, ByVal i As Integer) As Integer
        Dim e As Integer = s.IndexOf(";"c, i)
        If e < 0 Then Return s.Length + 1
        Return e + 1
    End Function
    ''' <summary>
    ''' Writes UnformattedText back into textStr: runs of characters with the same style become a
    ''' {…} group with the codes of that style, paragraph breaks \P.
    ''' </summary>
    Public Sub stringUpdate()
        Dim sb As New System.Text.StringBuilder
        Dim i As Integer = 1
        Dim n As Integer = UnformattedText.Length
        While i <= n
            Dim no As Integer = StilAl(i)
            Dim j As Integer = i
            While j + 1 <= n AndAlso StilAl(j + 1) = no
                j += 1
            End While
            Dim parca As String = UnformattedText.Substring(i - 1, j - i + 1).Replace("\", "\\").Replace("{", "\{").Replace("}", "\}").Replace(vbCr, "\P")
            If no < 0 OrElse no >= kelimebloklari.Count Then
                sb.Append(parca)
            Else
                Dim st As MTextLineStyle = kelimebloklari(no)
                sb.Append("{\f").Append(FontAdi(st.Fonts)).Append("|b").Append(If(st.Bold, 1, 0)).Append("|i").Append(If(st.Italic, 1, 0)).Append(";")
                If st.FontSize <> 1 Then sb.Append("\H").Append(st.FontSize.ToString(CultureInfo.InvariantCulture)).Append("x;")
                If st.Color IsNot Nothing Then
                    If st.Color.UseTrueColor Then
                        sb.Append("\c").Append((CLng(st.Color.R) << 16) Or (CLng(st.Color.G) << 8) Or st.Color.B).Append(";")
                    Else
                        sb.Append("\C").Append(st.Color.Index).Append(";")
                    End If
                End If
                If st.Underline Then sb.Append("\L")
                If st.StrikeOut Then sb.Append("\K")
                sb.Append(parca).Append("}")
            End If
            i = j + 1
        End While
        textStr = sb.ToString
    End Sub
    Private Function StilAl(ByVal k As Integer) As Integer
        If unformattedinfo Is Nothing OrElse k > unformattedinfo.Count - 1 Then Return -1
        Return unformattedinfo(k)
    End Function
#End Region

#Region "Layout"
    ''' <summary>
    ''' Style of character k: its block, or the text's own style.
    ''' </summary>
    Private Function Stil(ByVal k As Integer) As MTextLineStyle
        Dim no As Integer = StilAl(k)
        If no >= 0 AndAlso no < kelimebloklari.Count Then Return kelimebloklari(no)
        Return Varsayilan()
    End Function
    ''' <summary>
    ''' Glyph of a character in the style's font, keyed as TextObj keys it: style prefix (bold,
    ''' italic, both) + xa + Asc code; the regular glyph when the styled one is missing. Nothing for
    ''' a space or a missing glyph.
    ''' </summary>
    Private Function Glif(ByVal harf As Char, ByVal st As MTextLineStyle) As Fonts
        Dim f As FontConnectionInfo = st.Fonts
        If f.Fontlar Is Nothing AndAlso TextStyle IsNot Nothing Then f = TextStyle.AlnoRenFont
        If f.Fontlar Is Nothing OrElse AscW(harf) <= 32 Then Return Nothing
        Dim bold As Boolean = st.Bold, italic As Boolean = st.Italic
        If TextStyle IsNot Nothing AndAlso FontAdi(f) = FontAdi(TextStyle.AlnoRenFont) Then
            bold = bold OrElse (TextStyle.FontStyle And FontStyle.Bold) <> 0
            italic = italic OrElse (TextStyle.FontStyle And FontStyle.Italic) <> 0
        End If
        Dim onek As String = If(bold AndAlso italic, XX, If(bold, CP, If(italic, Xw, "")))
        Dim anahtar As String = onek & xa & Asc(harf)
        If Not f.Fontlar.Contains(anahtar) Then anahtar = xa & Asc(harf)
        If Not f.Fontlar.Contains(anahtar) Then Return Nothing
        Return f.Fontlar(anahtar)
    End Function
    Private Function Boy(ByVal st As MTextLineStyle) As Double
        Return FontSize * If(st.FontSize <= 0, 1, st.FontSize)
    End Function
    ''' <summary>
    ''' Advance of character k: the glyph width, 0.4 of the size for a space.
    ''' </summary>
    Private Function Genislik(ByVal k As Integer) As Double
        Dim harf As Char = UnformattedText(k - 1)
        Dim st As MTextLineStyle = Stil(k)
        If harf = vbCr Then Return 0
        If harf = " "c OrElse AscW(harf) = 160 Then Return 0.4 * Boy(st)
        Dim g As Fonts = Glif(harf, st)
        If g Is Nothing Then Return 0
        Return g.BBoxGen.X * Boy(st)
    End Function
    ''' <summary>
    ''' Breaks UnformattedText into lines at vbCr and, when MLineWidth is set, after the last space
    ''' that keeps the line within it; then sets the line heights (the first the largest size on it,
    ''' the others 5/3 of it times MlineSpacing) and the block corners from AttachmentPoint.
    ''' </summary>
    Public Sub Yerlesim()
        satirlarrMText = New List(Of MtextSatir)
        Dim n As Integer = UnformattedText.Length
        Dim bas As Integer = 1
        While bas <= n OrElse satirlarrMText.Count = 0
            Dim w As Double = 0, sonBosluk As Integer = 0, k As Integer = bas
            Dim bitis As Integer = n
            While k <= n
                Dim harf As Char = UnformattedText(k - 1)
                If harf = vbCr Then
                    bitis = k
                    Exit While
                End If
                Dim gw As Double = Genislik(k)
                If MLineWidth > 0 AndAlso w + gw > MLineWidth AndAlso sonBosluk >= bas Then
                    bitis = sonBosluk
                    Exit While
                End If
                If harf = " "c Then sonBosluk = k
                w += gw
                k += 1
            End While
            If k > n Then bitis = n
            Dim satir As New MtextSatir
            satir.Text = If(bitis >= bas, UnformattedText.Substring(bas - 1, bitis - bas + 1), "")
            Dim enBuyuk As Double = 0
            satir.Width = 0
            For j As Integer = bas To bitis
                enBuyuk = Math.Max(enBuyuk, Boy(Stil(j)))
                If j < bitis OrElse (UnformattedText(j - 1) <> " "c AndAlso UnformattedText(j - 1) <> vbCr) Then satir.Width += Genislik(j)
            Next
            If enBuyuk = 0 Then enBuyuk = Boy(Stil(Math.Max(bas - 1, 0)))
            satir.Height = If(satirlarrMText.Count = 0, enBuyuk, enBuyuk * 5 / 3 * MlineSpacing)
            satirlarrMText.Add(satir)
            If bitis < bas Then Exit While
            bas = bitis + 1
        End While
        Dim genis As Double = 0, yuksek As Double = 0
        For Each s As MtextSatir In satirlarrMText
            genis = Math.Max(genis, s.Width)
            yuksek += s.Height
        Next
        yuksek += FontSize / 3
        If genis < 0.001 Then genis = FontSize
        Dim x0 As Double = 0, ust As Double = 0
        Select Case AttachmentPoint
            Case AttachmentPointStyle.TopCenter, AttachmentPointStyle.MiddleCenter, AttachmentPointStyle.BottomCenter : x0 = -genis / 2
            Case AttachmentPointStyle.TopRight, AttachmentPointStyle.MiddleRight, AttachmentPointStyle.BottomRight : x0 = -genis
        End Select
        Select Case AttachmentPoint
            Case AttachmentPointStyle.MiddleLeft, AttachmentPointStyle.MiddleCenter, AttachmentPointStyle.MiddleRight : ust = yuksek / 2
            Case AttachmentPointStyle.BottomLeft, AttachmentPointStyle.BottomCenter, AttachmentPointStyle.BottomRight : ust = yuksek
        End Select
        Dim sx As Double = Scale.X, sy As Double = Scale.Y
        Points(0) = New Vector(x0 * sx, (ust - yuksek) * sy, 0)
        Points(1) = New Vector((x0 + genis) * sx, (ust - yuksek) * sy, 0)
        Points(2) = New Vector((x0 + genis) * sx, ust * sy, 0)
        Points(3) = New Vector(x0 * sx, ust * sy, 0)
    End Sub
    ''' <summary>
    ''' Start of line i in unscaled block coordinates, shifted for centred or right attachment.
    ''' </summary>
    Private Function SatirBasi(ByVal i As Integer, ByVal genis As Double) As Double
        Dim x0 As Double = Points(3).X / If(Scale.X = 0, 1, Scale.X)
        Select Case AttachmentPoint
            Case AttachmentPointStyle.TopCenter, AttachmentPointStyle.MiddleCenter, AttachmentPointStyle.BottomCenter : Return x0 + (genis - satirlarrMText(i).Width) / 2
            Case AttachmentPointStyle.TopRight, AttachmentPointStyle.MiddleRight, AttachmentPointStyle.BottomRight : Return x0 + genis - satirlarrMText(i).Width
        End Select
        Return x0
    End Function
    ''' <summary>
    ''' Calls f(character number, style, glyph, x, baseline y, advance) for every character, in
    ''' unscaled block coordinates.
    ''' </summary>
    Private Sub Harfler(ByVal f As Action(Of Integer, MTextLineStyle, Fonts, Double, Double, Double))
        If satirlarrMText Is Nothing OrElse satirlarrMText.Count = 0 Then Yerlesim()
        Dim sx As Double = If(Scale.X = 0, 1, Scale.X), sy As Double = If(Scale.Y = 0, 1, Scale.Y)
        Dim genis As Double = (Points(1).X - Points(0).X) / sx
        Dim y As Double = Points(3).Y / sy
        Dim k As Integer = 0
        For i As Integer = 0 To satirlarrMText.Count - 1
            y -= satirlarrMText(i).Height
            Dim x As Double = SatirBasi(i, genis)
            For j As Integer = 1 To satirlarrMText(i).Text.Length
                k += 1
                Dim st As MTextLineStyle = Stil(k)
                Dim w As Double = Genislik(k)
                f(k, st, Glif(UnformattedText(k - 1), st), x, y, w)
                x += w
            Next
        Next
    End Sub
#End Region

    Public Overrides Sub BBoxupdate()
        If TextStyle Is Nothing Then Exit Sub
        Yerlesim()
        Dim p(3) As Vector
        GetRealBoundingBox(p(0), p(1), p(2), p(3))
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        For Each v As Vector In p
            minX = Math.Min(minX, v.X) : maxX = Math.Max(maxX, v.X)
            minY = Math.Min(minY, v.Y) : maxY = Math.Max(maxY, v.Y)
        Next
        BOundingBox.X = minX
        BOundingBox.Y = minY
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
    End Sub
    Public Overrides Sub regen()
        If TextStyle Is Nothing Then Exit Sub
        Yerlesim()
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    ''' <summary>
    ''' Every character in its style's font, size and colour (0 or 256: the entity's), with its
    ''' underline and strike-out; in edit mode the selection between BeamPos and BeamPos2 is shaded
    ''' and the caret drawn before character BeamPos2 + 1.
    ''' </summary>
    Public Overrides Sub drawalt()
        If TextStyle Is Nothing Then Exit Sub
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        Gl.glRotated(Angle.Z, 0, 0, 1)
        Gl.glScaled(If(Scale.X = 0, 1, Scale.X), If(Scale.Y = 0, 1, Scale.Y), 1)
        If _Filled Then Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
        Dim b1 As Integer = Math.Min(BeamPos, BeamPos2), b2 As Integer = Math.Max(BeamPos, BeamPos2)
        Harfler(Sub(k, st, g, x, y, w)
                    Dim boyut As Double = Boy(st)
                    If EditMode AndAlso k > b1 AndAlso k <= b2 Then
                        Gl.glColor4f(0.2F, 0.2F, 0.9F, 0.6F)
                        Dikdortgen(x, y, x + w, y + boyut)
                    End If
                    If Not ColorDrawing Then
                        If st.Color Is Nothing OrElse (Not st.Color.UseTrueColor AndAlso (st.Color.Index = 0 OrElse st.Color.Index = 256)) Then
                            CizgiRengiAyarla()
                        Else
                            Gl.glColor3f(st.Color.gl_r, st.Color.gl_g, st.Color.gl_b)
                        End If
                    End If
                    If g IsNot Nothing Then
                        g.x = x : g.y = y : g.z = 0
                        g.ObliqAngle = TextStyle.obliqueAngle
                        If g.SingleLine OrElse _Filled Then g.Draw(0, boyut, boyut) Else g.DrawOutline(0, boyut, boyut)
                        If Outline AndAlso Not g.SingleLine Then g.DrawOutline(0, boyut, boyut)
                    End If
                    If st.Underline Then Dikdortgen(x, y - boyut * 0.2, x + w, y - boyut * 0.15)
                    If st.StrikeOut Then Dikdortgen(x, y + boyut * 0.35, x + w, y + boyut * 0.4)
                    If EditMode AndAlso TimerFlashDurum <> 0 AndAlso k = BeamPos2 + 1 Then
                        Gl.glColor3f(BeamColor.X, BeamColor.Y, BeamColor.Z)
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(x, y - boyut * 0.2, 0)
                        Gl.glVertex3d(x, y + boyut * 1.1, 0)
                        Gl.glEnd()
                    End If
                End Sub)
        Gl.glPopMatrix()
    End Sub
    Private Shared Sub Dikdortgen(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Gl.glBegin(Gl.GL_POLYGON)
        Gl.glVertex3d(x1, y1, 0)
        Gl.glVertex3d(x2, y1, 0)
        Gl.glVertex3d(x2, y2, 0)
        Gl.glVertex3d(x1, y2, 0)
        Gl.glEnd()
    End Sub
    ''' <summary>
    ''' Puts the caret on character sutun of line satir (both from 0): beamm 1 sets BeamPos, 2
    ''' BeamPos2, 3 both. Returns BeamPos.
    ''' </summary>
    Public Overloads Function GetBeamPositionFromInt(ByVal satir As Integer, ByVal sutun As Integer, ByVal beamm As Integer) As Integer
        If satirlarrMText Is Nothing OrElse satirlarrMText.Count = 0 Then Yerlesim()
        Dim no As Integer = 0
        For i As Integer = 0 To Math.Min(satir, satirlarrMText.Count) - 1
            no += satirlarrMText(i).Text.Length
        Next
        no = Math.Min(no + Math.Max(sutun, 0), UnformattedText.Length)
        If beamm = 1 OrElse beamm = 3 Then BeamPos = no
        If beamm = 2 OrElse beamm = 3 Then BeamPos2 = no
        Return BeamPos
    End Function
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If TextStyle Is Nothing Then Exit Sub
        Dim c As Double = Math.Cos(Angle.Z * Math.PI / 180), s As Double = Math.Sin(Angle.Z * Math.PI / 180)
        Dim sx As Double = If(Scale.X = 0, 1, Scale.X), sy As Double = If(Scale.Y = 0, 1, Scale.Y)
        Harfler(Sub(k, st, g, x, y, w)
                    If g Is Nothing Then Exit Sub
                    Dim boyut As Double = Boy(st)
                    Dim px As Double = x * sx, py As Double = y * sy
                    Dim eski As Double = g.ObliqAngle
                    g.x = Origin.X + px * c - py * s
                    g.y = Origin.Y + px * s + py * c
                    g.ObliqAngle = TextStyle.obliqueAngle
                    If g.SingleLine OrElse _Filled Then g.DrawPrint(Angle.Z, boyut * sx, boyut * sy, scale1, Panpt, Gr, pen1)
                    g.ObliqAngle = eski
                End Sub)
    End Sub
    ''' <summary>
    ''' The copy gets its own corners, character styles and lines.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim m As Mtext = DirectCast(Me.MemberwiseClone, Mtext)
        m.Points = DirectCast(Points.Clone, Vector())
        If unformattedinfo IsNot Nothing Then m.unformattedinfo = DirectCast(unformattedinfo.Clone, Integer())
        m.kelimebloklari = New List(Of MTextLineStyle)(kelimebloklari)
        m.satirlarrMText = New List(Of MtextSatir)(satirlarrMText)
        Obj = m
    End Sub
    Public Overrides Function GetList() As String
        Return ListeBasligi() & "Insertion point: " & Origin.ToString & Chr(9) & "Height: " & FontSize & Chr(9) &
            "Contents: " & UnformattedText.Replace(vbCr, " ") & Chr(9)
    End Function
End Class
