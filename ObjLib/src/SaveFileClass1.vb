' Writes a drawing document to a binary file and reads one back. SaveFile deletes the target file
' and then calls a fixed series of section writers. OpenFile skips two size-prefixed header
' blocks, then reads one Integer section id at a time and hands the open file to the matching
' open_ reader, until it meets a stop id, an unknown id or the end of the file. The readers fill
' per-load collections keyed by each record's stored id, and later sections resolve their
' references through them, so text styles must be read before attributes and line types before
' multiline styles. Each reader then replaces the matching collection in the document, keyed by
' name.
Imports OpenTK
Imports System.Drawing.Imaging
Partial Public Class SaveFileClass1
    Dim loadProgressBar As ProgressBar
    ''' <summary>
    ''' Per-load lookup tables, each keyed by a record's stored id as text. OpenFile sets these
    ''' fields back to Nothing once loading ends.
    ''' </summary>
    Dim tsCol As Collection
    Dim dsCol As Collection
    Dim llCol As Collection
    Dim msCol As Collection
    Dim imCol As Collection
    Dim skCol As Collection
    Dim atCol As Collection
    Dim blCol As Collection
    Dim dimsCol As Collection
    Dim dstCol As Collection
    Dim tcCol As Collection
    Dim enCol As Collection
    Dim layercol As Collection
    Dim matCol As Collection
    ''' <summary>
    ''' Late-bound, so members such as DrawArea, TextStyles and Attributes are resolved at run time.
    ''' </summary>
    Dim ActiveDoc As Object
    Dim FastLoad As Boolean
    Public mlStyle As MultilineStructure
    Public Sub SaveFile(ByVal FileName As String, Doc1 As Object)
        Dim FileNo As Integer = FreeFile()
        Try
            ActiveDoc = Doc1 : Materials1 = Doc1
            ' Binary mode writes over an existing file without shortening it, so a file saved
            ' before with more in it would keep its old tail after the new end.
            IO.File.Delete(FileName)
            FileOpen(FileNo, FileName, OpenMode.Binary)
            ' The writers run in this order so that text styles come ahead of attributes and line
            ' types come ahead of multiline styles. The readers look up those earlier records by
            ' id when they load the later ones.
            save_header(FileNo)
            save_Header2(FileNo)
            save_pages(FileNo)
            save_textstyles(FileNo)
            save_linetypes(FileNo)
            save_layers(FileNo)
            save_attributes(FileNo)
            save_multilinestyles(FileNo)
            save_image_styles(FileNo)
            save_blocks(FileNo)
            save_dimention_styles(FileNo)
            save_textures(FileNo)
            save_entities(FileNo)
        Catch ex As Exception
            ' An error is only shown to the user. Finally still closes the file, so a partly
            ' written file stays on disk.
            MsgBox(ex.Message)
        Finally
            FileClose(FileNo)
        End Try
    End Sub
    Public Sub OpenFile(ByVal FileName As String, Doc1 As Object, ByVal ProgresBar As ProgressBar)
        ' Points several shared references at the document before any section is read, so the
        ' readers and the code they call all work on this document.
        ActiveDoc = Doc1 : Materials1 = Doc1 : _Document = Doc1 : ActiveDocument = Doc1
        Class1.ActiveDoc1 = Doc1
        Dim FileNo As Integer = FreeFile()
        tsCol = New Collection
        llCol = New Collection
        blCol = New Collection
        dimsCol = New Collection
        layercol = New Collection
        tcCol = New Collection
        ' Every alias name is set to the same collection object, so records a reader adds can be
        ' seen under each of these names.
        LineTypes = llCol : Ltypes = llCol : _LineTypes = llCol : lineTypeCollection = llCol : CizgiTipleri = llCol : SayfaCollection = D
        Layers = layercol : _Layers = layercol : layerCollection = layercol : blok = blCol : _Blocks = blCol : blockCollection = blCol : blocks = blCol
        _TextStyles = tsCol : textStyleCollection = tsCol : _DimStyles = dimsCol : dimensionStyles = dimsCol

        Dim leng As Long
        leng = FileLen(FileName)
        ' The file length is the first guess for the progress maximum. progressBaraEkle raises the
        ' maximum if the reported bytes go past it.
        ProgresBar.Maximum = leng
        ProgresBar.Visible = True
        ProgresBar.Value = 0
        loadProgressBar = ProgresBar

        Dim bytes As Integer = 0
        Dim idFir As Integer = 0
        FileOpen(FileNo, FileName, OpenMode.Binary)
        Try

            Dim headerSize As Integer
            FileGet(FileNo, headerSize)
            ' The header bytes are read only to move past them. Dim b(n) makes n+1 bytes, and
            ' CheckedLength rejects a size that would run past the end of the file.
            Dim b(CheckedLength(FileNo, headerSize)) As Byte
            FileGet(FileNo, b)
            progressBaraEkle(4 + headerSize)


            Dim head2Size As Integer
            FileGet(FileNo, head2Size)
            Dim b3(CheckedLength(FileNo, head2Size)) As Byte
            FileGet(FileNo, b3)
            progressBaraEkle(4 + head2Size)

            ' Each section starts with an Integer id. Ids 6 to 9, 16 to 19 and any id not listed
            ' stop the loop, and every section read up to that point stays loaded.
            Do Until EOF(FileNo)
                If EOF(FileNo) Then Exit Do

                FileGet(FileNo, idFir)
                bytes = bytes + 1
                Select Case idFir
                    Case 6, 7, 8, 9
                        Exit Do
                    Case 16, 17, 18, 19
                        Exit Do
                    Case 23
                        open_header2(FileNo)
                    Case 4
                        open_pages(FileNo)
                    Case 5
                        open_textstyles(FileNo)
                    Case 10
                        open_linetypes(FileNo)
                    Case 11
                        open_multilinestyles(FileNo)
                    Case 12
                        open_image_styles(FileNo)
                    Case 13
                        open_dim_styles(FileNo)
                    Case 20
                        open_layers(FileNo)
                    Case 15
                        open_attributes(FileNo)
                    Case 14
                        open_Blocks(FileNo)
                    Case 21
                        open_textures(FileNo)
                    Case 22
                        open_Materials(FileNo)
                    Case 100
                        open_entities(FileNo)
                    Case Else
                        Exit Do
                End Select
            Loop

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        FileClose(FileNo)
        ProgresBar.Visible = False
        ' This only clears the fields. The shared aliases set earlier still hold the same
        ' collections.
        tsCol = Nothing
        llCol = Nothing
        blCol = Nothing
        dimsCol = Nothing
        msCol = Nothing
        imCol = Nothing
        tcCol = Nothing
        atCol = Nothing
        dsCol = Nothing
        skCol = Nothing
        dstCol = Nothing
        enCol = Nothing
        matCol = Nothing
        layercol = Nothing
        ' The document is redrawn even when loading stopped partway.
        ActiveDoc.DrawArea()
    End Sub
    ''' <summary>
    ''' Treats size as an array upper bound, so the array will hold size+1 bytes, and -1 gives an
    ''' empty array. Example: size 9 with 8 bytes left gives 10 &gt; 8, so it throws. CLng keeps the
    ''' size+1 from overflowing.
    ''' </summary>
    Private Function CheckedLength(ByVal FileNo As Integer, ByVal size As Integer) As Integer
        If size < -1 OrElse CLng(size) + 1 > LOF(FileNo) - Loc(FileNo) Then
            Throw New System.IO.InvalidDataException()
        End If
        Return size
    End Function
    Public Sub progressBaraEkle(ByVal byte1 As Integer)
        ' Grows the maximum instead of letting Value go past it. Example: Value 900, Maximum 1000,
        ' byte1 200 gives Maximum 2100 and Value 1100.
        If loadProgressBar.Value + byte1 > loadProgressBar.Maximum Then
            loadProgressBar.Maximum += (loadProgressBar.Value + byte1)
        End If
        loadProgressBar.Value += byte1
    End Sub
    ''' <summary>
    ''' Makes four fresh viewports and fills the base viewport to the GL control's full size, panned
    ''' to the origin at scale 20. Viewport 0 is also set up as a full-size Top view, but only when
    ''' activeViewPortSay is 0.
    ''' </summary>
    Sub createViewPort(ByVal Doc1 As Object, ByVal Page1 As SayfaStructure)
        For klm As Integer = 0 To 3
            Page1.ViewPort(klm) = New ViewPortStructure
        Next

        With Page1.BaseViewPort
            .Left = 0
            .Top = 0
            .width = Doc1.ActiveGlControl.Width
            .Height = Doc1.ActiveGlControl.Height
            .PanPt = New Vector(0, 0, 0)
            .ScaleFactor = New Vector(20, 20, 20)
            .View = ViewPortName.Base
            .Wireframe = False
            .ID = 0

        End With

        If Page1.activeViewPortSay = 0 Then
            With Page1.ViewPort(0)
                .Left = 0
                .Top = 0
                .width = Doc1.ActiveGlControl.Width
                .Height = Doc1.ActiveGlControl.Height
                .PanPt = New Vector(0, 0, 0)
                .ScaleFactor = New Vector(20, 20, 20)
                .View = ViewPortName.Top
                .Wireframe = False
                .ID = 0

            End With
        End If

    End Sub

    ''' <summary>
    ''' The Integer read first is not used. Each style starts with the bound of its name, and a
    ''' bound of 0 ends the section, followed by one more Integer that is read and dropped.
    ''' </summary>
    Sub open_textstyles(ByVal Fileno As Integer)

        Dim step11 As Integer = 5
        Dim bytes1 As Integer = 0
        FileGet(Fileno, bytes1)
        Do Until step11 = 0
            Dim tst As New TextStylesInfo

            With tst
                Dim b As Byte()
                FileGet(Fileno, step11)

                ' The bound is checked before the zero test, so even the closing 0 needs at least
                ' one byte left in the file.
                b = New Byte(CheckedLength(Fileno, step11)) {}
                If step11 = 0 Then FileGet(Fileno, bytes1) : Exit Do
                FileGet(Fileno, b)
                .Name = System.Text.Encoding.UTF8.GetString(b).Trim()

                FileGet(Fileno, step11)
                b = New Byte(CheckedLength(Fileno, step11)) {}
                FileGet(Fileno, b)
                .FontName = System.Text.Encoding.UTF8.GetString(b).Trim()

                ' Each fixed field has an Integer in front of it. It is read into step11 and then
                ' overwritten.
                FileGet(Fileno, step11)
                FileGet(Fileno, .id)
                FileGet(Fileno, step11)
                FileGet(Fileno, .FontSize)

                FileGet(Fileno, step11)
                FileGet(Fileno, .isBackward)
                FileGet(Fileno, step11)
                FileGet(Fileno, .isUpsideDown)
                FileGet(Fileno, step11)
                FileGet(Fileno, .isVertical)
                FileGet(Fileno, step11)
                FileGet(Fileno, .obliqueAngle)
                FileGet(Fileno, step11)
                FileGet(Fileno, .widthFactor)


            End With
            ' A font name that is not installed falls back to the "DefaultFont" entry.
            If Class1.FontCollections.Contains(tst.FontName) Then
                tst.AlnoRenFont = Class1.FontCollections.Item(tst.FontName)
            Else
                tst.AlnoRenFont = Class1.FontCollections.Item("DefaultFont")
            End If

            ' Keyed by the stored id so attributes can find their text style. A repeated id makes
            ' Collection.Add throw, which stops the load.
            tsCol.Add(tst, tst.id.ToString)
        Loop
        ' The document's text styles are replaced, not merged, and the new entries are keyed by
        ' name.
        ActiveDoc.TextStyles.Clear()

        For Each ts1 As TextStylesInfo In tsCol
            ActiveDoc.TextStyles.Add(ts1.Name, ts1)
        Next
    End Sub

    Sub open_multilinestyles(ByVal Fileno As Integer)
        Dim step11 As Integer = 11
        Dim bytes1 As Integer = 0
        Dim mlVer1 As Ver1MultilineStructure = Nothing

        msCol = New Collection
        FileGet(Fileno, bytes1)

        Do Until step11 = 0
            Dim ms2 As New MultilineStructure


            FileGet(Fileno, step11)

            If step11 = 0 Then FileGet(Fileno, bytes1) : Exit Do

            ' Name is sized from the stored bound before the whole record is read into mlVer1.
            ' mlVer1 is reused for every style.
            ReDim mlVer1.Name(CheckedLength(Fileno, step11))
            FileGet(Fileno, mlVer1)
            With mlVer1
                ms2.Name = System.Text.Encoding.UTF8.GetString(.Name).Trim
                ms2.id = .id

                ms2.Scale = mlVer1.Scale

                ms2.Justification = .Justification
                ms2.Caps_Line_Start = .Caps_Line_Start
                ms2.Caps_Line_End = .Caps_Line_End
                ms2.Caps_Arc_Start = .Caps_Arc_Start
                ms2.Caps_Arc_End = .Caps_Arc_End
                ms2.DisplayJoints = .DisplayJoints

                ' A style with no elements gets ReDim (-1), which is an empty array.
                ReDim ms2.Elements((.Elements.Count - 1))
                For x As Integer = 0 To .Elements.Count - 1
                    With ms2.Elements(x)
                        .offset = mlVer1.Elements(x).offset
                        ' The line type is looked up by its stored id in llCol. If the line types
                        ' have not been read, or the id is not there, the lookup throws.
                        .LineType = CType(llCol(mlVer1.Elements(x).LineType.ToString), CizgiTipi)
                        ' When the T flag is set the color is built from its RGB parts. Otherwise
                        ' it is an index color taken from i.
                        If mlVer1.Elements(x).Color.T Then
                            .Color = New AciColor(mlVer1.Elements(x).Color.R, mlVer1.Elements(x).Color.G, mlVer1.Elements(x).Color.B)
                        Else
                            .Color = New AciColor(mlVer1.Elements(x).Color.i)
                        End If

                    End With

                Next
            End With

            msCol.Add(ms2, ms2.id.ToString)
        Loop
        ActiveDoc.multilineCollection.Clear()
        For Each ms4 As MultilineStructure In msCol
            ActiveDoc.multilineCollection.Add(ms4, ms4.Name)
        Next
    End Sub

    Sub open_image_styles(ByVal FileNo As Integer)
        imCol = New Collection
        ' The Integer read into step12 is not used. A name bound of 0, followed by one more
        ' Integer, ends the section.
        Dim step11 As Integer = 12
        Dim step12 As Integer = 0
        FileGet(FileNo, step12)

        Do Until step11 = 0
            Dim im As New InstalledImageStructure

            FileGet(FileNo, step11)

            If step11 = 0 Then FileGet(FileNo, step12) : Exit Do

            Dim b(CheckedLength(FileNo, step11)) As Byte
            FileGet(FileNo, b)
            im.imageName = System.Text.Encoding.UTF8.GetString(b).Trim()

            FileGet(FileNo, im.ID)
            FileGet(FileNo, im.MapImage)
            FileGet(FileNo, im.zoom)
            FileGet(FileNo, im.PixelCoordX)
            FileGet(FileNo, im.PixelCoordY)
            FileGet(FileNo, im.TileWidth)
            FileGet(FileNo, im.TileHeight)
            FileGet(FileNo, im.MapProvider)
            FileGet(FileNo, im.MapType)

            FileGet(FileNo, step11)
            b = New Byte(CheckedLength(FileNo, step11)) {}
            FileGet(FileNo, b)
            ' Only more than two bytes count as a stored picture. A bound of -1, 0 or 1 gives 0 to
            ' 2 bytes, and the entry is marked as a map image with no bitmap.
            If b.Length > 2 Then
                ' The stream is left open because an Image made by FromStream needs its stream for
                ' as long as the image is in use.
                Dim ms = New System.IO.MemoryStream(b, 0, b.Length)

                im.image = System.Drawing.Image.FromStream(ms, True)
            Else
                im.MapImage = True
            End If

            imCol.Add(im, im.ID.ToString)

        Loop
        ' The shared installed-image list is replaced and keyed by name. A texture is loaded, by
        ' ID, only for entries that have a bitmap.
        Class1.InstalledImages.Clear()
        For Each imd As InstalledImageStructure In imCol
            Class1.InstalledImages.Add(imd, imd.imageName)
            If imd.image IsNot Nothing Then
                ImageForm.LoadTexture(imd.image, imd.ID)
            End If

        Next
    End Sub

    Sub open_attributes(ByVal Fileno As Integer)


        atCol = New Collection
        Dim step11 As Integer = 15
        Dim bytes1 As Integer = 0
        FileGet(Fileno, bytes1)
        ' Only the zero length ends the loop. step11 also takes the bound of the version text,
        ' which is 0 for a one-character version, so it cannot be the loop's test.
        Do
            FileGet(Fileno, step11)
            If step11 = 0 Then FileGet(Fileno, bytes1) : Exit Do
            ' The Name, DefaultValue and Promt arrays are sized from three bounds read in turn.
            ' The version text is read next, and only then is the whole record read into atVer1,
            ' so those arrays must already have their sizes.
            Dim b(CheckedLength(Fileno, step11)) As Byte
            Dim atVer1 As Ver1AttributeYapi = Nothing
            atVer1.Name = New Byte(CheckedLength(Fileno, step11)) {}
            FileGet(Fileno, step11)

            atVer1.DefaultValue = New Byte(CheckedLength(Fileno, step11)) {}
            FileGet(Fileno, step11)

            atVer1.Promt = New Byte(CheckedLength(Fileno, step11)) {}
            FileGet(Fileno, step11)
            b = New Byte(CheckedLength(Fileno, step11)) {}
            FileGet(Fileno, b)
            Dim vers As String = System.Text.Encoding.UTF8.GetString(b).Trim()
            FileGet(Fileno, atVer1)
            Dim at As New AttributeStructure
            With atVer1
                at.Type = .Type1
                at.InsertPt = .InsertPt

                at.Name = System.Text.Encoding.UTF8.GetString(.Name).Trim
                at.DefaultValue = System.Text.Encoding.UTF8.GetString(.DefaultValue).Trim
                at.Promt = System.Text.Encoding.UTF8.GetString(.Promt).Trim
                ' The text style is found by its stored id in tsCol, so the text-style section
                ' must come earlier in the file.
                at.TextStyle = tsCol(.TextStyle.ToString)
                at.TextJustification = .TextJustification
                at.TextHeight = .TextHeight
                at.TextRotation = .TextRotation

                ' The version text is compared as a number. Version 1 leaves Invisible, Verify,
                ' Lock and Constant at their defaults, and any other version copies them from the
                ' record.
                Select Case vers
                    Case 1
                    Case Else
                        at.Invisible = .Invisible
                        at.Verify = .Verify
                        at.Lock = .Lock
                        at.Constant = .Constant
                End Select
                at.ID = .ID

            End With
            atCol.Add(at, at.ID.ToString)
        Loop

        ' The document's attributes are replaced, with the new entries keyed by name, while atCol
        ' stays keyed by id.
        ActiveDoc.Attributes.Clear()

        For Each at As AttributeStructure In atCol
            ActiveDoc.Attributes.Add(at, at.Name)

        Next
    End Sub
End Class
