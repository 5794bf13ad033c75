' Rebuilds drawing entities (multilines, single-line and multi-line text, block inserts with
' attributes, circles, raster images with contours, lights and dimensions) from a binary file read
' with the Visual Basic FileGet functions. Each call reads one record at the current file
' position, so the calls must follow the record order of the file. Variable-length parts are
' stored as a length prefix followed by the data: the prefix is checked with CheckCount and used
' to size the array before the record is read. Layers, line types, styles, blocks and objects are
' referenced by numeric IDs, which are resolved through the shared lookup collections by their
' string form. An entity with a negative owner field is created with ID 0 and filed in the block
' keyed by the negated owner; any other entity keeps the ID from GetGlID.
Imports System.Runtime.InteropServices
Imports System.Text
Imports ada.Draw


Partial Public Class SaveFileClass1
    ''' <summary>
    ''' Lookup tables shared by the readers, keyed by the numeric IDs stored in the file, converted
    ''' to strings. Readers index them with ID.ToString, so a referenced layer, line type, style,
    ''' block, image or object must already be present when an entity that uses it is read, or the
    ''' Collection lookup throws.
    ''' </summary>
    Dim textStyleCollection As Collection
    Dim lineTypeCollection As Collection
    Dim multilineStyleCollection As Collection
    Dim imageCollection As Collection
    Dim dimensionStyleCollection As Collection
    Dim layerCollection As Collection
    ''' <summary>
    ''' Blocks keyed by block number; an entity with a negative owner is added to the Objects of the
    ''' block stored under the owner's absolute value.
    ''' </summary>
    Dim blockCollection As Collection
    Dim attributeCollection As Collection
    ''' <summary>
    ''' Objects already loaded, which open_entities_Light looks up by ObjeID and changes in place.
    ''' </summary>
    Dim objectCollection As Collection
    Dim extraCollection As Collection

    ''' <summary>
    ''' Guards a length prefix just read from the file. It must be at least -1 and no more than LOF
    ''' - Seek + 1, the bytes left from the current 1-based position through the end. For a 100-byte
    ''' file at position 91 that allows up to 10. Callers size arrays with the count as upper bound,
    ''' which holds count+1 elements, so -1 gives an empty array and 0 gives one element. A corrupt
    ''' length fails with InvalidDataException before any array is allocated.
    ''' </summary>
    Private Sub CheckCount(ByVal Fileno As Integer, ByVal count As Integer)
        If count < -1 OrElse count > LOF(Fileno) - Seek(Fileno) + 1 Then
            Throw New System.IO.InvalidDataException()
        End If
    End Sub


    ''' <summary>
    ''' Reads one multiline record and turns it into a MultiLine, copying the stored display
    ''' properties and resolving layer, line type and multiline style through the lookup
    ''' collections.
    ''' </summary>
    Public Sub open_entities_multiline(ByVal Fileno As Integer)
        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim multi As New Ver1Multiline
        ' Record number -1 reads at the current file position, which is where the previous reader
        ' stopped.
        FileGet(Fileno, multi, -1)
        ' Progress advances by the marshalled size of the record structure.
        progressBaraEkle(Marshal.SizeOf(multi))
        ' The t flag selects how the colour was saved: true means explicit R, G, B components,
        ' false means an indexed colour in I. The same rule applies to fill colours and in the
        ' text, insert, circle, image and dimension readers.
        If multi.Color.t = True Then
            ogColor = New AciColor(multi.Color.R, multi.Color.G, multi.Color.B)
        Else
            ogColor = New AciColor(multi.Color.I)
        End If

        Dim layername As Layers = layerCollection(multi.Layer.ToString)

        Dim linetypenaName As CizgiTipi = lineTypeCollection(multi.LineType.ToString)

        ' A negative owner marks an entity that belongs to a block: it is created with ID 0
        ' instead of the ID just taken from GetGlID, and is later filed under block -owner, so
        ' owner -7 ends up in the block keyed "7".
        If multi.owner < 0 Then BlockGLID = 0

        Dim multiline1 As New MultiLine(ada.DrawType.Multiline, BlockGLID, multi.Points, multi.Closed, layername, ogColor, False, linetypenaName, multi.LineWeight)
        multiline1.TypeAlt = multi.TypeAlt
        multiline1._LineTypeScale = multi.LineTypeScale
        multiline1.kalinlik = multi.kalinlik
        multiline1._Filled = multi.Filled
        If multi.Fillcolor.t = True Then
            multiline1._Fillcolor = New AciColor(multi.Fillcolor.R, multi.Fillcolor.G, multi.Fillcolor.B)
        Else
            multiline1._Fillcolor = New AciColor(multi.Fillcolor.I)
        End If
        multiline1.Closed = multi.Closed
        multiline1._Border = multi.Border
        ' Multiline styles are resolved through msCol, keyed by the string form of the style ID
        ' like the other collections.
        multiline1.mlStyle = msCol(multi.mlStyle.ToString)
        ' regen and BBoxupdate run only after every stored property has been copied, so both work
        ' from the loaded values rather than the constructor's.
        multiline1.regen()
        multiline1.BBoxupdate()

        If BlockGLID = 0 Then
            ' The handle is added under the string of its hash code; adding a second item with the
            ' same key makes the Collection throw.
            CType(blockCollection((-multi.owner).ToString), Block).Objects.Add(multiline1.Handle, multiline1.Handle.GetHashCode.ToString)
        End If
        multiline1 = Nothing
        multi = Nothing
    End Sub

    ''' <summary>
    ''' Reads a single-line text record whose string bytes are preceded by their own length, and
    ''' builds a TextObj with the resolved layer, line type and text style.
    ''' </summary>
    Public Sub open_entities_text(ByVal Fileno As Integer)

        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim textobject As New Ver1Text

        Dim sizeofEntityText As Integer
        ' The length prefix is read before the record because the record's byte array must already
        ' have the stored size when FileGet fills the structure.
        FileGet(Fileno, sizeofEntityText)
        CheckCount(Fileno, sizeofEntityText)
        ' The size of this array sets how many string bytes the next FileGet consumes, and so
        ' where every following read starts.
        textobject.textStr = New Byte(sizeofEntityText) {}

        FileGet(Fileno, textobject)

        progressBaraEkle(Marshal.SizeOf(textobject))

        If textobject.Color.t = True Then
            ogColor = New AciColor(textobject.Color.R, textobject.Color.G, textobject.Color.B)
        Else
            ogColor = New AciColor(textobject.Color.I)
        End If

        Dim layername As Layers = layerCollection(textobject.Layer.ToString)
        Dim linetypenaName As CizgiTipi = lineTypeCollection(textobject.LineType.ToString)

        Dim textstyle1 As TextStylesInfo
        textstyle1 = textStyleCollection(textobject.TextStyle.ToString)
        ' The bytes are decoded as UTF-8 and the surrounding whitespace is removed before the
        ' string is handed to the text object.
        Dim str1 As String = Encoding.UTF8.GetString(textobject.textStr).Trim
        If textobject.owner < 0 Then BlockGLID = 0

        Dim text1 As New TextObj(textobject.Origin, ada.DrawType.text, BlockGLID, layername, ogColor, linetypenaName, textobject.LineWeight, textstyle1, textobject.FontSize, str1, textobject.Angle, False)
        text1.TypeAlt = textobject.TypeAlt
        text1._LineTypeScale = textobject.LineTypeScale
        text1.kalinlik = textobject.kalinlik
        text1._Filled = textobject.Filled
        If textobject.Fillcolor.t = True Then
            text1._Fillcolor = New AciColor(textobject.Fillcolor.R, textobject.Fillcolor.G, textobject.Fillcolor.B)
        Else
            text1._Fillcolor = New AciColor(textobject.Fillcolor.I)
        End If
        text1._Border = textobject.Border
        text1.Scale = textobject.Scale
        text1.regen()
        text1.BBoxupdate()
        ' A nonzero AttributeNameID marks the text as a block attribute; its name comes from the
        ' atCol entry with that ID.
        If textobject.AttributeNameID Then
            text1.AttributeName = atCol(textobject.AttributeNameID.ToString).Name
        End If
        If BlockGLID = 0 Then
            CType(blockCollection((-textobject.owner).ToString), Block).Objects.Add(text1.Handle, text1.Handle.GetHashCode.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Reads the same layout in the same steps as open_entities_text, but builds an Mtext, which
    ''' also takes the stored line width, line spacing and attachment point.
    ''' </summary>
    Public Sub open_entities_mtext(ByVal Fileno As Integer)

        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim textobject As New Ver1Text

        Dim sizeofEntityText As Integer
        FileGet(Fileno, sizeofEntityText)
        CheckCount(Fileno, sizeofEntityText)
        textobject.textStr = New Byte(sizeofEntityText) {}

        FileGet(Fileno, textobject)

        progressBaraEkle(Marshal.SizeOf(textobject))

        If textobject.Color.t = True Then
            ogColor = New AciColor(textobject.Color.R, textobject.Color.G, textobject.Color.B)
        Else
            ogColor = New AciColor(textobject.Color.I)
        End If

        Dim layername As Layers = layerCollection(textobject.Layer.ToString)
        Dim linetypenaName As CizgiTipi = lineTypeCollection(textobject.LineType.ToString)

        Dim textstyle1 As TextStylesInfo
        textstyle1 = textStyleCollection(textobject.TextStyle.ToString)
        Dim str1 As String = Encoding.UTF8.GetString(textobject.textStr).Trim
        If textobject.owner < 0 Then BlockGLID = 0

        Dim text1 As New Mtext(textobject.Origin, BlockGLID, layername, ogColor, linetypenaName, textobject.LineWeight, textstyle1, textobject.FontSize, str1.Trim, textobject.Angle, textobject.MLineWidth, textobject.MlineSpacing, textobject.AttachmentPoint)
        text1.TypeAlt = textobject.TypeAlt
        text1._LineTypeScale = textobject.LineTypeScale
        text1.kalinlik = textobject.kalinlik
        text1._Filled = textobject.Filled
        If textobject.Fillcolor.t = True Then
            text1._Fillcolor = New AciColor(textobject.Fillcolor.R, textobject.Fillcolor.G, textobject.Fillcolor.B)
        Else
            text1._Fillcolor = New AciColor(textobject.Fillcolor.I)
        End If
        text1._Border = textobject.Border
        text1.Scale = textobject.Scale
        text1.regen()
        text1.BBoxupdate()
        If textobject.AttributeNameID Then
            text1.AttributeName = atCol(textobject.AttributeNameID.ToString).Name
        End If
        If BlockGLID = 0 Then
            CType(blockCollection((-textobject.owner).ToString), Block).Objects.Add(text1.Handle, text1.Handle.GetHashCode.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Reads a block insert: the record with its block name, followed by a counted list of
    ''' attributes. It builds a BlockInsert that refers to its block by name.
    ''' </summary>
    Public Sub open_entities_insert(ByVal Fileno As Integer)
        ' Any failure while reading an insert is shown in a message box and then rethrown, so
        ' the caller does not carry on reading from the middle of a record.
        Try


            Dim ogColor As New AciColor(256)
            Dim BlockGLID As Integer = GetGlID()
            Dim insert As New Ver1Insert

            Dim sizeofName As Integer
            FileGet(Fileno, sizeofName)
            CheckCount(Fileno, sizeofName)
            ' The block name bytes are sized from the prefix before the record read, as in the
            ' text readers.
            insert.BlockName = New Byte(sizeofName) {}

            FileGet(Fileno, insert)

            progressBaraEkle(Marshal.SizeOf(insert))

            If insert.Color.t = True Then
                ogColor = New AciColor(insert.Color.R, insert.Color.G, insert.Color.B)
            Else
                ogColor = New AciColor(insert.Color.I)
            End If

            Dim layername As Layers = layerCollection(insert.Layer.ToString)
            Dim linetypename As CizgiTipi = lineTypeCollection(insert.LineType.ToString)

            If insert.owner < 0 Then BlockGLID = 0

            ' The block is referenced by its UTF-8 decoded and trimmed name, not by an ID.
            Dim BlockInsert1 As New BlockInsert(insert.Origin, insert.Scale, insert.Angle, Encoding.UTF8.GetString(insert.BlockName).Trim, BlockGLID, layername, ogColor, linetypename, insert.LineWeight)
            BlockInsert1.TypeAlt = insert.TypeAlt
            BlockInsert1._LineTypeScale = insert.LineTypeScale
            BlockInsert1.kalinlik = insert.kalinlik


            Dim Nameleri(-1) As Byte
            Dim Degerleri(-1) As Byte
            Dim iNameLenght As Integer = 0
            Dim iDegerLenght As Integer = 0
            Dim AttLenght As Integer
            ' The attribute count follows the record; a count of 0 or -1 means the loop body does
            ' not run.
            FileGet(Fileno, AttLenght)
            CheckCount(Fileno, AttLenght)
            ' Each attribute is stored in a fixed order: insertion point, name length and bytes,
            ' value length and bytes, then type. The reads must follow that order, or every later
            ' field shifts.
            For j As Integer = 1 To AttLenght
                Dim singleAttribute As New AttributeStructureShort

                FileGet(Fileno, singleAttribute.InsertPt)

                FileGet(Fileno, iNameLenght)
                CheckCount(Fileno, iNameLenght)
                ' ReDim to the length gives length+1 bytes, and FileGet reads as many bytes as the
                ' array holds.
                ReDim Nameleri(iNameLenght)
                FileGet(Fileno, Nameleri)
                singleAttribute.Name = Encoding.UTF8.GetString(Nameleri).Trim

                ' The same length variable is reused for the value's length prefix.
                FileGet(Fileno, iNameLenght)
                CheckCount(Fileno, iNameLenght)
                ReDim Degerleri(iNameLenght)
                FileGet(Fileno, Degerleri)
                singleAttribute.DefaultValue = Encoding.UTF8.GetString(Degerleri).Trim
                FileGet(Fileno, singleAttribute.Type)
                ' Each finished attribute is added to the insert before the next one is read.
                BlockInsert1.AddAttribute(singleAttribute)
                singleAttribute = New AttributeStructureShort

            Next

            If BlockGLID = 0 Then
                CType(blockCollection((-insert.owner).ToString), Block).Objects.Add(BlockInsert1.Handle, BlockInsert1.Handle.GetHashCode.ToString)
            End If
            BlockInsert1 = Nothing
            insert = Nothing

        Catch ex As Exception
            MsgBox(kapaliDosyaAcilamaz & ex.Message)
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Reads one circle record and builds a Circle from its centre and radius, with the stored
    ''' display and fill properties.
    ''' </summary>
    Public Sub open_entities_circle(ByVal Fileno As Integer)
        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim circleobj As New Ver1Circle
        FileGet(Fileno, circleobj)
        progressBaraEkle(Marshal.SizeOf(circleobj))
        If circleobj.Color.t = True Then
            ogColor = New AciColor(circleobj.Color.R, circleobj.Color.G, circleobj.Color.B)
        Else
            ogColor = New AciColor(circleobj.Color.I)
        End If

        Dim layername As Layers = layerCollection(circleobj.Layer.ToString)

        Dim linetypenaName As CizgiTipi = lineTypeCollection(circleobj.LineType.ToString)

        If circleobj.owner < 0 Then BlockGLID = 0


        Dim circle1 As New Circle(ada.DrawType.Circle, BlockGLID, circleobj.Center, circleobj.Radius, layername, ogColor, linetypenaName, circleobj.LineWeight)

        circle1.TypeAlt = circleobj.TypeAlt
        circle1._LineTypeScale = circleobj.LineTypeScale
        circle1.kalinlik = circleobj.kalinlik
        circle1._Filled = circleobj.Filled
        If circleobj.Fillcolor.t = True Then
            circle1._Fillcolor = New AciColor(circleobj.Fillcolor.R, circleobj.Fillcolor.G, circleobj.Fillcolor.B)
        Else
            circle1._Fillcolor = New AciColor(circleobj.Fillcolor.I)
        End If
        circle1._Border = circleobj.Border
        circle1.regen()
        circle1.BBoxupdate()
        If BlockGLID = 0 Then
            CType(blockCollection((-circleobj.owner).ToString), Block).Objects.Add(circle1.Handle, circle1.Handle.GetHashCode.ToString)
        End If
        circle1 = Nothing
        circleobj = Nothing
    End Sub
    ''' <summary>
    ''' Reads a raster image in three parts: a point count, then the image record with its corner
    ''' points and texture coordinates, then a counted list of contours, each with its own point
    ''' count. It builds an Images entity and triangulates it only after all contours have been
    ''' added.
    ''' </summary>
    Public Sub open_entities_image(ByVal Fileno As Integer)

        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim ImageVer2 As New Ver1Images

        Dim s As Integer
        FileGet(Fileno, s)
        CheckCount(Fileno, s)

        ' Both arrays get s+1 elements and are placed in the structure before it is read, so
        ' FileGet fills them with the stored values; s = 3 gives 4 points and 4 texture
        ' coordinates.
        Dim cpointsIR(s) As Vector
        Dim textcoordinate(s) As Vector

        ImageVer2.Points = cpointsIR
        ImageVer2.TextCoordinate = textcoordinate
        FileGet(Fileno, ImageVer2)
        progressBaraEkle(Marshal.SizeOf(ImageVer2))

        If ImageVer2.Color.t = True Then
            ogColor = New AciColor(ImageVer2.Color.R, ImageVer2.Color.G, ImageVer2.Color.B)
        Else
            ogColor = New AciColor(ImageVer2.Color.I)
        End If


        Dim layername As Layers = layerCollection(ImageVer2.Layer.ToString)


        Dim linetypenaName As CizgiTipi = lineTypeCollection(ImageVer2.LineType.ToString)

        ' The image name is fetched by a late-bound property get through CallByName on the
        ' imageCollection entry for the record's ImageName; the property name is the value
        ' returned by ada.adp.aAJ().
        Dim ImageName As String = CStr(CallByName(imageCollection(ImageVer2.ImageName), ada.adp.aAJ(), CallType.Get))

        If ImageVer2.owner < 0 Then BlockGLID = 0

        ' The scale argument passed here is always 1.0; the stored X and Y image scales are
        ' assigned separately below.
        Dim raster1 As New Images(BlockGLID, ImageVer2.origin, ImageVer2.Points, ImageVer2.TextCoordinate, layername, 1.0, ImageName, ogColor, linetypenaName, ImageVer2.LineWeight)
        raster1._LineTypeScale = ImageVer2.LineTypeScale
        raster1.kalinlik = ImageVer2.kalinlik
        raster1._border = ImageVer2.Border


        raster1._Rotation = ImageVer2.Rotation
        raster1._ImageScaleX = ImageVer2.ImageScaleX
        raster1._ImageScaley = ImageVer2.ImageScaley

        Dim contCount As Integer
        FileGet(Fileno, contCount)
        CheckCount(Fileno, contCount)

        ' Each contour is prefixed by its point count and read into a structure whose point and
        ' texture arrays are sized to count+1 beforehand, like the image's own arrays.
        For I As Integer = 1 To contCount

            Dim contcount2 As Integer
            FileGet(Fileno, contcount2)
            CheckCount(Fileno, contcount2)

            Dim OpenClosedContours1 As New Ver1ContourStruc

            Dim CPointsCont(contcount2) As PolylineVertex
            Dim Textcoordinate2(contcount2) As Vector

            OpenClosedContours1.Points = CPointsCont
            OpenClosedContours1.TextCoordinate = Textcoordinate2

            FileGet(Fileno, OpenClosedContours1)

            Dim contour(contcount2) As Vector

            ' Only the location of each PolylineVertex is kept, so the contour is passed on as
            ' plain vectors.
            For j As Integer = 0 To contcount2

                contour(j) = New Vector(OpenClosedContours1.Points(j).Location.X, OpenClosedContours1.Points(j).Location.Y, OpenClosedContours1.Points(j).Location.Z)
            Next
            raster1.addContour(contour)
            ' Relies on addContour appending, so the last item in Contours is the one just added;
            ' its texture coordinates are then set from the stored ones.
            raster1.Contours(raster1.Contours.Count - 1).TextCoordinate = OpenClosedContours1.TextCoordinate
            OpenClosedContours1 = Nothing
        Next

        ' Triangulation runs once, after every contour exists and before regen and the
        ' bounding-box update.
        raster1.RegenTriangulate()
        raster1.regen()
        raster1.BBoxupdate()
        If BlockGLID = 0 Then
            CType(blockCollection((-ImageVer2.owner).ToString), Block).Objects.Add(raster1.Handle, raster1.Handle.GetHashCode.ToString)
        End If
        raster1 = Nothing
        ImageVer2 = Nothing

    End Sub
    Public Sub open_entities_solid3d(ByVal Fileno As Integer)
    End Sub

    Public Sub open_entities_camera(ByVal Fileno As Integer)

    End Sub
    ''' <summary>
    ''' Reads a light record and applies it to an object that is already in objectCollection under
    ''' ObjeID, instead of creating a new entity, so that object must have been read earlier.
    ''' </summary>
    Public Sub open_entities_Light(ByVal Fileno As Integer)
        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim LightobjVer1 As New Ver1Light
        FileGet(Fileno, LightobjVer1)
        progressBaraEkle(Marshal.SizeOf(LightobjVer1))
        Dim obje1 As ObjeYeni = objectCollection(LightobjVer1.ObjeID.ToString)

        ' LightType chooses the light data: 801 builds LightIesInfoPoint, 802 LightIesInfoSun, 803
        ' LightIesInfoSpot with its spot and falloff angles, and 804 and 805 both build
        ' LightIesInfoArea with Uzunluk, Genislik and Yukseklik. Each case marks the object as a
        ' light and stores the code in TypeAlt. Any other value leaves the object unchanged.
        Select Case LightobjVer1.LightType
            Case 801

                Dim lLightinfo As New LightIesInfoPoint
                lLightinfo.LightPower = LightobjVer1.LightPower
                ' The stored colour components are divided by 255 before the colour is built, so a
                ' stored 255 becomes 1.0 and 128 becomes about 0.502.
                lLightinfo.LightColor = New AciColor(LightobjVer1.LightColor.X / 255, LightobjVer1.LightColor.Y / 255, LightobjVer1.LightColor.Z / 255)
                obje1.ArmaturType = lLightinfo
                obje1.Type = DrawType.light
                obje1.TypeAlt = LightobjVer1.LightType
            Case 802

                Dim lLightinfo As New LightIesInfoSun
                lLightinfo.LightPower = LightobjVer1.LightPower
                lLightinfo.LightColor = New AciColor(LightobjVer1.LightColor.X / 255, LightobjVer1.LightColor.Y / 255, LightobjVer1.LightColor.Z / 255)
                obje1.ArmaturType = lLightinfo
                obje1.Type = DrawType.light
                obje1.TypeAlt = LightobjVer1.LightType

            Case 803

                Dim lLightinfo As New LightIesInfoSpot
                lLightinfo.LightPower = LightobjVer1.LightPower
                lLightinfo.LightColor = New AciColor(LightobjVer1.LightColor.X / 255, LightobjVer1.LightColor.Y / 255, LightobjVer1.LightColor.Z / 255)
                lLightinfo.SpotAngle = LightobjVer1.SpotAngle
                lLightinfo.FalloffAngle = LightobjVer1.FalloffAngle

                obje1.ArmaturType = lLightinfo
                obje1.Type = DrawType.light
                obje1.TypeAlt = LightobjVer1.LightType
            Case 804
                Dim lLightinfo As New LightIesInfoArea
                lLightinfo.LightPower = LightobjVer1.LightPower
                lLightinfo.LightColor = New AciColor(LightobjVer1.LightColor.X / 255, LightobjVer1.LightColor.Y / 255, LightobjVer1.LightColor.Z / 255)
                lLightinfo.Uzunluk = LightobjVer1.Uzunluk
                lLightinfo.Genislik = LightobjVer1.Genislik
                lLightinfo.Yukseklik = LightobjVer1.Yukseklik
                obje1.ArmaturType = lLightinfo
                obje1.Type = DrawType.light
                obje1.TypeAlt = LightobjVer1.LightType
            Case 805

                Dim lLightinfo As New LightIesInfoArea
                lLightinfo.LightPower = LightobjVer1.LightPower
                lLightinfo.LightColor = New AciColor(LightobjVer1.LightColor.X / 255, LightobjVer1.LightColor.Y / 255, LightobjVer1.LightColor.Z / 255)
                lLightinfo.Uzunluk = LightobjVer1.Uzunluk
                lLightinfo.Genislik = LightobjVer1.Genislik
                lLightinfo.Yukseklik = LightobjVer1.Yukseklik
                obje1.ArmaturType = lLightinfo
                obje1.Type = DrawType.light
                obje1.TypeAlt = LightobjVer1.LightType

        End Select
    End Sub
    ''' <summary>
    ''' Reads a dimension record, resolves its dimension style by ID and builds the subclass that
    ''' matches dimensionType, passing the style by name.
    ''' </summary>
    Public Sub open_entities_dimention(ByVal Fileno As Integer)

        Dim ogColor As New AciColor(256)
        Dim BlockGLID As Integer = GetGlID()
        Dim dimensionVer1 As New Ver1Dimenion
        FileGet(Fileno, dimensionVer1)
        progressBaraEkle(Marshal.SizeOf(dimensionVer1))
        If dimensionVer1.Color.t = True Then
            ogColor = New AciColor(dimensionVer1.Color.R, dimensionVer1.Color.G, dimensionVer1.Color.B)
        Else
            ogColor = New AciColor(dimensionVer1.Color.I)
        End If

        Dim layername As Layers = layerCollection(dimensionVer1.Layer.ToString)

        Dim linetypenaName As CizgiTipi = lineTypeCollection(dimensionVer1.LineType.ToString)

        If dimensionVer1.owner < 0 Then BlockGLID = 0

        Dim dimestyleVar As DimensionStyle = dimensionStyleCollection(dimensionVer1.style.ToString)

        ' Each case builds its type with the same constructor arguments, then overwrites the
        ' definition point, extension line ends, reference points, text point and attachment point
        ' with the stored values, so regen works from the saved geometry. A dimensionType outside
        ' these five creates nothing, although the record has already been read.
        Select Case dimensionVer1.dimensionType
            Case DimensionType.Linear
                Dim dim1 As New DimentionLinear(dimensionVer1.firstreferencepoint, dimensionVer1.secondreferencepoint, dimensionVer1.dimensionType, dimensionVer1.midTextPoint, dimensionVer1.Rotation, dimestyleVar.name, BlockGLID, layername, ogColor, linetypenaName, dimensionVer1.LineWeight)
                dim1.definitionPoint = dimensionVer1.definitionPoint
                dim1.FirstLineStrtPt = dimensionVer1.FirstLineStrtPt
                dim1.FirstLineEndPt = dimensionVer1.FirstLineEndPt
                dim1.SecondLineStrtPt = dimensionVer1.SecondLineStrtPt
                dim1.SecondLineEndPt = dimensionVer1.SecondLineEndPt
                dim1.firstreferencepoint = dimensionVer1.firstreferencepoint
                dim1.secondreferencepoint = dimensionVer1.secondreferencepoint
                dim1.midTextPoint = dimensionVer1.midTextPoint
                dim1.dimensionType = dimensionVer1.dimensionType
                dim1.attachmentPoint = dimensionVer1.attachmentPoint
                dim1.regen()
                dim1.BBoxupdate()
                If BlockGLID = 0 Then
                    CType(blockCollection((-dimensionVer1.owner).ToString), Block).Objects.Add(dim1.Handle, dim1.Handle.GetHashCode.ToString)
                End If
                dim1 = Nothing
            Case DimensionType.Aligned
                Dim dim1 As New DimentionAligned(dimensionVer1.firstreferencepoint, dimensionVer1.secondreferencepoint, dimensionVer1.dimensionType, dimensionVer1.midTextPoint, dimensionVer1.Rotation, dimestyleVar.name, BlockGLID, layername, ogColor, linetypenaName, dimensionVer1.LineWeight)
                dim1.definitionPoint = dimensionVer1.definitionPoint
                dim1.FirstLineStrtPt = dimensionVer1.FirstLineStrtPt
                dim1.FirstLineEndPt = dimensionVer1.FirstLineEndPt
                dim1.SecondLineStrtPt = dimensionVer1.SecondLineStrtPt
                dim1.SecondLineEndPt = dimensionVer1.SecondLineEndPt
                dim1.firstreferencepoint = dimensionVer1.firstreferencepoint
                dim1.secondreferencepoint = dimensionVer1.secondreferencepoint
                dim1.midTextPoint = dimensionVer1.midTextPoint
                dim1.dimensionType = dimensionVer1.dimensionType
                dim1.attachmentPoint = dimensionVer1.attachmentPoint
                dim1.regen()
                dim1.BBoxupdate()
                If BlockGLID = 0 Then
                    CType(blockCollection((-dimensionVer1.owner).ToString), Block).Objects.Add(dim1.Handle, dim1.Handle.GetHashCode.ToString)
                End If
                dim1 = Nothing
            Case DimensionType.Radius
                Dim dim1 As New DimentionRadius(dimensionVer1.firstreferencepoint, dimensionVer1.secondreferencepoint, dimensionVer1.dimensionType, dimensionVer1.midTextPoint, dimensionVer1.Rotation, dimestyleVar.name, BlockGLID, layername, ogColor, linetypenaName, dimensionVer1.LineWeight)
                dim1.definitionPoint = dimensionVer1.definitionPoint
                dim1.FirstLineStrtPt = dimensionVer1.FirstLineStrtPt
                dim1.FirstLineEndPt = dimensionVer1.FirstLineEndPt
                dim1.SecondLineStrtPt = dimensionVer1.SecondLineStrtPt
                dim1.SecondLineEndPt = dimensionVer1.SecondLineEndPt
                dim1.firstreferencepoint = dimensionVer1.firstreferencepoint
                dim1.secondreferencepoint = dimensionVer1.secondreferencepoint
                dim1.midTextPoint = dimensionVer1.midTextPoint
                dim1.dimensionType = dimensionVer1.dimensionType
                dim1.attachmentPoint = dimensionVer1.attachmentPoint
                dim1.regen()
                dim1.BBoxupdate()
                If BlockGLID = 0 Then
                    CType(blockCollection((-dimensionVer1.owner).ToString), Block).Objects.Add(dim1.Handle, dim1.Handle.GetHashCode.ToString)
                End If
                dim1 = Nothing
            Case DimensionType.Diameter
                Dim dim1 As New DimentionDiameter(dimensionVer1.firstreferencepoint, dimensionVer1.secondreferencepoint, dimensionVer1.dimensionType, dimensionVer1.midTextPoint, dimensionVer1.Rotation, dimestyleVar.name, BlockGLID, layername, ogColor, linetypenaName, dimensionVer1.LineWeight)
                dim1.definitionPoint = dimensionVer1.definitionPoint
                dim1.FirstLineStrtPt = dimensionVer1.FirstLineStrtPt
                dim1.FirstLineEndPt = dimensionVer1.FirstLineEndPt
                dim1.SecondLineStrtPt = dimensionVer1.SecondLineStrtPt
                dim1.SecondLineEndPt = dimensionVer1.SecondLineEndPt
                dim1.firstreferencepoint = dimensionVer1.firstreferencepoint
                dim1.secondreferencepoint = dimensionVer1.secondreferencepoint
                dim1.midTextPoint = dimensionVer1.midTextPoint
                dim1.dimensionType = dimensionVer1.dimensionType
                dim1.attachmentPoint = dimensionVer1.attachmentPoint
                dim1.regen()
                dim1.BBoxupdate()
                If BlockGLID = 0 Then
                    CType(blockCollection((-dimensionVer1.owner).ToString), Block).Objects.Add(dim1.Handle, dim1.Handle.GetHashCode.ToString)
                End If
                dim1 = Nothing
            Case DimensionType.Angular
                Dim dim1 As New DimentionAngular(dimensionVer1.firstreferencepoint, dimensionVer1.secondreferencepoint, dimensionVer1.dimensionType, dimensionVer1.midTextPoint, dimensionVer1.Rotation, dimestyleVar.name, BlockGLID, layername, ogColor, linetypenaName, dimensionVer1.LineWeight)
                dim1.definitionPoint = dimensionVer1.definitionPoint
                dim1.FirstLineStrtPt = dimensionVer1.FirstLineStrtPt
                dim1.FirstLineEndPt = dimensionVer1.FirstLineEndPt
                dim1.SecondLineStrtPt = dimensionVer1.SecondLineStrtPt
                dim1.SecondLineEndPt = dimensionVer1.SecondLineEndPt
                dim1.firstreferencepoint = dimensionVer1.firstreferencepoint
                dim1.secondreferencepoint = dimensionVer1.secondreferencepoint
                dim1.midTextPoint = dimensionVer1.midTextPoint
                dim1.dimensionType = dimensionVer1.dimensionType
                dim1.attachmentPoint = dimensionVer1.attachmentPoint
                dim1.regen()
                dim1.BBoxupdate()
                If BlockGLID = 0 Then
                    CType(blockCollection((-dimensionVer1.owner).ToString), Block).Objects.Add(dim1.Handle, dim1.Handle.GetHashCode.ToString)
                End If
                dim1 = Nothing
        End Select
        dimensionVer1 = Nothing
    End Sub
End Class
