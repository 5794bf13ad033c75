Option Compare Text
Imports System.IO
Imports ObjLib
Imports App.Resources

Namespace App
    Module FontLoader

        ''' <summary>
        ''' Rebuilds GeometryHelpers.FontCollections. The embedded font resource goes in first,
        ''' under the standard font name. Then each matching file in the folder under the startup
        ''' path is deserialized and added under its own FontName. The collection is keyed by font
        ''' name and the first entry wins, so a file never replaces the standard font or an earlier
        ''' file with the same name.
        ''' </summary>
        Public Sub LoadAllFonts()
            Dim FontReader As MemoryStream

            ' Clearing first matters because ParseFontStream uses Collection.Add, which raises on
            ' a key already present. Without the clear, a second call would fail on the standard
            ' font.
            GeometryHelpers.FontCollections.Clear()
            GeometryHelpers.DegerAta(Nothing, My.Forms.MainForm, Nothing, Nothing)


            FontReader = New MemoryStream(My.Resources.GetBytes111())
            ParseFontStream(FontReader, StringTable.GetStandardFontName())
            FontReader.Close()

            Dim files As String() = System.IO.Directory.GetFiles(Application.StartupPath & StringTable.StringAt2676())
            For i As Integer = 0 To files.Count - 1
                ' Under Option Compare Text, this test of the last five characters ignores case.
                If Right(files(i), 5) = StringTable.StringAt2677() Then

                    Dim str As String = IO.Path.GetFileNameWithoutExtension(files(i))
                    Dim agli As New FontConnectionInfo
                    ' The file name without its extension is checked first, then the FontName
                    ' stored in the file. Either match skips the file, so a loaded name is never
                    ' replaced.
                    If GeometryHelpers.FontCollections.Contains(str) = False Then
                        Dim aln As String = Application.StartupPath
                        Dim fmt As Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        fmt = New Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        Dim fs As IO.FileStream = New FileStream(aln & StringTable.StringAt2676() & str & StringTable.StringAt2677(), FileMode.Open)
                        ' Finally closes the stream even when deserialization fails. The exception
                        ' is not caught here, so a bad file ends the scan and the files after it
                        ' stay unloaded.
                        Try
                            agli = CType(fmt.Deserialize(fs), FontConnectionInfo)
                            If GeometryHelpers.FontCollections.Contains(agli.FontName) = False Then
                                GeometryHelpers.FontCollections.Add(agli, agli.FontName)
                            End If
                        Finally
                            fs.Close()
                        End Try
                    End If

                End If
            Next
        End Sub

        ''' <summary>
        ''' Parses a line-based single-stroke font into one FontConnectionInfo and registers it
        ''' under fontName. A trimmed line starting with the header marker opens a glyph. The
        ''' following lines, up to the end marker, the end of the stream or 1000 lines, are drawing
        ''' commands. Their points collect into one array of segments, stored as consecutive point
        ''' pairs, which BuildFont turns into the glyph.
        ''' </summary>
        Sub ParseFontStream(ByVal FontStreamank As MemoryStream, ByVal fontName As String)
            Dim StreamThread As StreamReader
            Dim FontSingleString As String
            Dim linecount As Integer
            Dim FontsNew As FontConnectionInfo = New FontConnectionInfo()
            FontsNew.Fontlar = New Collection
            Dim x, y, bx, by As Double
            Try

                StreamThread = New StreamReader(FontStreamank)
                Do While StreamThread.Peek >= 0
                    FontSingleString = Trim(StreamThread.ReadLine)


                    If Left(FontSingleString, 1) = StringTable.CachedString662() Then
                        Dim dizi As String()

                        dizi = FontSingleString.Split(CType(" ", Char()))
                        ' The array starts with one slot and the counter at -1, so the first point
                        ' lands in slot 0. Each later point grows the array by one with ReDim
                        ' Preserve.
                        Dim intVectorKoy As Vector() = New Vector(0) {}
                        Dim intVectorSayaci As Integer = -1
                        ' Every coordinate and radius read from the stream is multiplied by 0.1.
                        ' For example, points 10,20 and 30,40 become the segment (1,2)-(3,4).
                        Dim scalefont As Double = 0.1

                        For linecount = 1 To 1000
                            FontSingleString = Trim(StreamThread.ReadLine)

                            If FontSingleString <> StringTable.GetEndMarker() Then
                                ' The command is the first space-separated token, and its numbers
                                ' are the comma-separated second token. Val turns non-numeric text
                                ' into 0.
                                Dim diziFonts As String() = FontSingleString.Split(CType(" ", Char()))
                                Dim diziFontsCopy As String() = diziFonts(1).Split(CType(",", Char()))
                                Select Case diziFonts(0)
                                    Case StringTable.GetLineCode() 'line
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = (New Vector(Val(diziFontsCopy(0)), Val(diziFontsCopy(1)), 0)) * scalefont
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = (New Vector(Val(diziFontsCopy(2)), Val(diziFontsCopy(3)), 0)) * scalefont
                                    Case StringTable.GetString754() 'arc
                                        Dim vx, vy As Double
                                        ' The first pair acts as the arc's centre: every point
                                        ' below is centre plus radius times cosine and sine.
                                        bx = Val(diziFontsCopy(0)) * scalefont 'start X point
                                        by = Val(diziFontsCopy(1)) * scalefont 'start Y point
                                        Dim vr As Double = Val(diziFontsCopy(2)) * scalefont 'radius
                                        Dim dblStartAngle As Double = Val(diziFontsCopy(3)) * Math.PI / 180 'start angle
                                        Dim dblEndAngle As Double = Val(diziFontsCopy(4)) * Math.PI / 180 'end angle


                                        ' Moving the end one full turn forward makes the sweep run
                                        ' counterclockwise from start to end. For 350 and 10
                                        ' degrees, the span becomes 20 degrees rather than -340.
                                        If dblStartAngle > dblEndAngle Then
                                            dblEndAngle += 2 * Math.PI
                                        End If

                                        ' The sweep is cut into 12 equal chords; 0 to 90 degrees
                                        ' gives a 7.5 degree step.
                                        Dim dblIncAngle As Double = (dblEndAngle - dblStartAngle) / (12)

                                        ' Prevent unnecessary segmentation where the arc is actually a circle
                                        If dblStartAngle = dblEndAngle Then
                                            ' Equal angles would give a step of 0, and a For loop
                                            ' with that step never advances. They are drawn
                                            ' instead as a full circle of 24 chords at 15 degrees.
                                            dblStartAngle = 0
                                            dblEndAngle = 2 * Math.PI
                                            dblIncAngle = 15 * Math.PI / 180
                                        End If

                                        For dblTempAngle = dblStartAngle To dblEndAngle - dblIncAngle Step dblIncAngle
                                            x = bx + vr * Math.Cos(dblTempAngle)
                                            y = by + vr * Math.Sin(dblTempAngle)
                                            vx = bx + vr * Math.Cos(dblTempAngle + dblIncAngle)
                                            vy = by + vr * Math.Sin(dblTempAngle + dblIncAngle)
                                            intVectorSayaci += 1
                                            ReDim Preserve intVectorKoy(intVectorSayaci)
                                            intVectorKoy(intVectorSayaci) = New Vector(x, y, 0)
                                            intVectorSayaci += 1
                                            ReDim Preserve intVectorKoy(intVectorSayaci)
                                            intVectorKoy(intVectorSayaci) = New Vector(vx, vy, 0)
                                        Next
                                        ' The last chord, from one step before the end up to the
                                        ' end angle, is appended after the loop. This makes the
                                        ' polyline reach the end angle exactly, however rounding
                                        ' ends the floating-point loop.
                                        x = bx + vr * Math.Cos(dblEndAngle - dblIncAngle)
                                        y = by + vr * Math.Sin(dblEndAngle - dblIncAngle)
                                        vx = bx + vr * Math.Cos(dblEndAngle)
                                        vy = by + vr * Math.Sin(dblEndAngle)
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = New Vector(x, y, 0)
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = New Vector(vx, vy, 0)

                                    Case StringTable.StringAt2678()  'arcreverse
                                        Dim vx, vy As Double
                                        bx = Val(diziFontsCopy(0)) * scalefont  'start X point
                                        by = Val(diziFontsCopy(1)) * scalefont  'start Y point
                                        Dim vr As Double = (Val(diziFontsCopy(2))) * scalefont 'radius
                                        Dim dblStartAngle As Double = Val(diziFontsCopy(3)) * Math.PI / 180 'start angle
                                        Dim dblEndAngle As Double = Val(diziFontsCopy(4)) * Math.PI / 180 'end angle

                                        ' Here the start moves a turn past the end, and points run
                                        ' counterclockwise from the end angle up to the start,
                                        ' giving the clockwise sweep from start to end. Start 90
                                        ' and end 0 gives the quarter from 0 to 90 degrees, where
                                        ' the plain arc gives 90 round to 360.
                                        If dblStartAngle < dblEndAngle Then
                                            dblStartAngle += 2 * Math.PI
                                        End If
                                        Dim dblIncAngle As Double = (dblStartAngle - dblEndAngle) / (12)

                                        'Prevent unnecessary segmentation where the arc is actually a circle
                                        If dblStartAngle = dblEndAngle Then
                                            dblEndAngle = 0
                                            dblStartAngle = 2 * Math.PI
                                            dblIncAngle = 15 * Math.PI / 180
                                        End If

                                        For dblTempAngle = dblEndAngle To dblStartAngle - dblIncAngle Step dblIncAngle
                                            x = bx + vr * Math.Cos(dblTempAngle)
                                            y = by + vr * Math.Sin(dblTempAngle)
                                            vx = bx + vr * Math.Cos(dblTempAngle + dblIncAngle)
                                            vy = by + vr * Math.Sin(dblTempAngle + dblIncAngle)
                                            intVectorSayaci += 1
                                            ReDim Preserve intVectorKoy(intVectorSayaci)
                                            intVectorKoy(intVectorSayaci) = New Vector(x, y, 0)
                                            intVectorSayaci += 1
                                            ReDim Preserve intVectorKoy(intVectorSayaci)
                                            intVectorKoy(intVectorSayaci) = New Vector(vx, vy, 0)
                                        Next
                                        x = bx + vr * Math.Cos(dblStartAngle - dblIncAngle)
                                        y = by + vr * Math.Sin(dblStartAngle - dblIncAngle)
                                        vx = bx + vr * Math.Cos(dblStartAngle)
                                        vy = by + vr * Math.Sin(dblStartAngle)
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = New Vector(x, y, 0)
                                        intVectorSayaci += 1
                                        ReDim Preserve intVectorKoy(intVectorSayaci)
                                        intVectorKoy(intVectorSayaci) = New Vector(vx, vy, 0)
                                End Select
                            End If
                            ' The end marker skips the command step above and ends the glyph here.
                            ' Because this test comes after processing, a command on the stream's
                            ' last line is still used.
                            If FontSingleString = StringTable.GetEndMarker() Or StreamThread.EndOfStream Then Exit For
                        Next
                        ' A header without a second token produces no glyph, and its segments are
                        ' dropped. Otherwise the second token becomes the glyph's text.
                        If dizi.Count > 1 Then
                            Dim xfont As Fonts = BuildFont(intVectorKoy)
                            xfont.textStr = dizi(1)
                            xfont.BBoxGen.X += 0.25
                            dizi(0) = dizi(0).Replace(StringTable.CachedString662(), StringTable.GetEndMarker())
                            dizi(0) = dizi(0).Replace(StringTable.CachedString663(), StringTable.GetEndMarker())
                            ' The first header token, after both marker strings are replaced, is
                            ' read as hexadecimal to build the glyph's key. Text that does not
                            ' parse raises into the Catch below.
                            Dim aciin As Integer = Int32.Parse(dizi(0), System.Globalization.NumberStyles.HexNumber)
                            ' A key that is already present keeps its first glyph, and later
                            ' duplicates are dropped.
                            If FontsNew.Fontlar.Contains(StringTable.StringAt2679() & aciin) = False Then
                                FontsNew.Fontlar.Add(xfont, StringTable.StringAt2679() & aciin)
                            End If
                        End If


                    End If

                Loop

            Catch exp As Exception
                ' Any failure in the loop shows its message and stops parsing. The code below
                ' still registers the font with the glyphs read so far.
                MsgBox(exp.Message)
            End Try


            FontsNew.FontName = fontName
            FontsNew.FontLineSpacing = 1.3521161417322833
            FontsNew.EmHeight = 1.2
            FontsNew.CellDescent = 0.2
            FontsNew.isSingleStroke = True
            ' Collection.Add raises if fontName is already a key; LoadAllFonts avoids this by
            ' clearing the collection first.
            GeometryHelpers.FontCollections.Add(FontsNew, FontsNew.FontName)
            FontsNew = New FontConnectionInfo
        End Sub

        Function BuildFont(ByVal noktalar As Vector()) As Fonts
            Dim mfont As Fonts
            mfont = New Fonts
            ' Contours gets two slots, and only slot 1 is filled; slot 0 stays Nothing.
            mfont.Contours = New reginfo(1) {}
            mfont.SingleLine = True
            mfont.Contours(1) = New reginfo
            ' The array reference is assigned, so the glyph holds the caller's array itself.
            mfont.Contours(1).SegmentPtler = noktalar

            mfont.BBoxupdate()
            Return mfont
        End Function
    End Module
End Namespace
