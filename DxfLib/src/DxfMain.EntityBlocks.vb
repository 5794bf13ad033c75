Imports System.Drawing
Imports ObjLib
Partial Public Class DxfMain

    ''' <summary>
    ''' Reads one entity in two passes. The common properties (owner, line type, layer, line type
    ''' scale, colour and weight) are gathered into a placeholder Line. Then the reader chosen by
    ''' the type name reads the type-specific records and copies those properties from the
    ''' placeholder. BlockAktif is True while reading inside a block definition. It is passed on to
    ''' every type reader and also changes how ByBlock colours are treated.
    ''' </summary>
    Public Sub ReadEntity(ByVal BlockAktif As Boolean) 'Ana gurup kodu 0, And Gurup kodu 5 Then oku

        ' _defaultText names the section by default and holds the entity type name while this
        ' method runs. It is reset at the end, so later reading sees the section name again.
        _defaultText = DxfConst.ENTITIES

        Dim CurrentEntity As New ObjLib.Line 'For first..... 

        CurrentEntity._Color = New AciColor(ACI_Internals.ByLayer)

        CurrentEntity._LineWeight = LineWeight.Default

        CurrentEntity.MyLineType = Database.cmbLineType(1)

        ' When the method is entered on a group code 0 record, that record's value is the entity
        ' type name, which the Select below uses to pick the reader.
        If _groupCode = 0 Then _defaultText = _currentValue

        readRecord()
        ' The first pass skips the handle, group records and anything else up to the first
        ' subclass marker (group code 100), keeping only the owner handle from code 330.
        Do While Not (_groupCode = 100)
            Select Case _groupCode
                Case 0
                    readRecord()
                Case 5
                    readRecord()
                Case 102
                    readRecord()
                Case 330
                    CurrentEntity.owner = _currentValue
                    readRecord()
                Case Else
                    readRecord()
            End Select
            ' A code 0 record whose value equals Nothing ends the pass early, so the loop cannot
            ' run on past the end of the data.
            If _groupCode = 0 And _currentValue = Nothing Then Exit Do
        Loop
        ' Steps past the subclass marker. The second pass then runs to the next marker, which
        ' opens the type-specific data that the dispatched reader expects.
        readRecord()

        Do While Not (_groupCode = 100)
            Select Case _groupCode
                Case 6
                    ' An unknown line type name falls back to entry 1 of the line type list, the
                    ' same value that was set before the loop.
                    If Database.cmbLineType.Contains(_currentValue) = False Then
                        CurrentEntity.MyLineType = Database.cmbLineType(1)
                    Else
                        CurrentEntity.MyLineType = Database.cmbLineType.GetByName(_currentValue)
                    End If
                    readRecord()
                Case 8
                    ' An unknown layer name leaves _Layer as Nothing, and the default layer
                    ' replaces it after the loop.
                    If Database.Tables.cmbLayer.Contains(_currentValue) Then
                        CurrentEntity._Layer = Database.Tables.cmbLayer.Item(_currentValue)
                    End If
                    readRecord()
                Case 48
                    CurrentEntity._LineTypeScale = ParseDouble(_currentValue)
                    ' A scale of zero or less becomes 1, and a very small one is multiplied by
                    ' 100. For example, 0.005 becomes 0.5, while 0.02 is kept.
                    If CurrentEntity._LineTypeScale <= 0 Then CurrentEntity._LineTypeScale = 1
                    If CurrentEntity._LineTypeScale < 0.01 Then
                        CurrentEntity._LineTypeScale *= 100
                    End If

                    readRecord()
                Case 62
                    Dim _colorsayi As Integer = Val(_currentValue)
                    ' Outside a block, ByBlock is read as ByLayer. Inside a block, the ByBlock
                    ' value is kept as given.
                    If Not BlockAktif = True Then
                        If _colorsayi = ACI_Internals.ByBlock Then
                            _colorsayi = ACI_Internals.ByLayer
                        End If
                    End If
                    CurrentEntity._Color = New AciColor(_colorsayi)
                    readRecord()
                Case 370
                    CurrentEntity._LineWeight = CInt(_currentValue)

                    readRecord()
                ' Codes 62 and 420 each build a new colour object, so whichever comes last decides
                ' the entity's colour.
                Case 420
                    Dim _truecolor As Integer = CInt(_currentValue)
                    CurrentEntity._Color = AciColor.FromTrueColor(_truecolor)
                    readRecord()
                Case Else
                    readRecord()
            End Select

            If _groupCode = 0 And _currentValue = Nothing Then Exit Do

        Loop

        If CurrentEntity._Layer Is Nothing Then CurrentEntity._Layer = Database.Tables.cmbLayer.Item(DxfConst.LayerDefaultName())

        Try


            ' Each reader gets the placeholder as Ent1 and reads up to the next group code 0,
            ' leaving that record for the caller. Inside a block, the Line and SOLID readers below
            ' add the new object's handle to _currentBlock.Objects.
            Select Case _defaultText

                Case DxfConst.LINE 'Line
                    ReadEntity_Line(CurrentEntity, BlockAktif)
                Case DxfConst.LWPOLYLINE 'LWPolyline
                    ReadEntity_lwPolyLine(CurrentEntity, BlockAktif)
                Case DxfConst.TEXT 'Text 
                    ReadEntity_Text(CurrentEntity, BlockAktif)
                Case DxfConst.MTEXT 'Mtext
                    ReadEntity_MText(CurrentEntity, BlockAktif)
                Case DxfConst.DIMENSİON
                    ReadEntity_Dimension(CurrentEntity, BlockAktif)
                Case DxfConst.ARC 'Arc
                    ReadEntity_Arc(CurrentEntity, BlockAktif)
                Case DxfConst.CIRCLE 'Circle
                    ReadEntity_Circle(CurrentEntity, BlockAktif)
                Case DxfConst.ELLİPSE
                    ReadEntity_Ellipse(CurrentEntity, BlockAktif)
                Case DxfConst.INSERT 'Insert
                    ReadEntity_Insert(CurrentEntity, BlockAktif)
                Case DxfConst.POİNT
                    ReadEntity_Point(CurrentEntity, BlockAktif)
                Case DxfConst.ATTRİBUTE
                    ReadEntity_Attribute(CurrentEntity, BlockAktif)
                Case DxfConst.SPLİNE
                    ReadEntity_spline(CurrentEntity, BlockAktif)
                Case DxfConst.HATCH
                    ReadEntity_Hatch(CurrentEntity, BlockAktif)
                Case DxfConst.SOLID
                    ReadEntity_SOLID(CurrentEntity, BlockAktif)
                Case DxfConst.POLYLİNE
                    ReadEntity_PolyLine(CurrentEntity, BlockAktif)

                ' Types without a reader are skipped record by record up to the next group code 0,
                ' so the next call starts on the following entity's type record.
                Case Else
                    readRecord()

                    ' One code 0 record with no value is stepped over. A second one straight after
                    ' it ends the skip through exit_label.
                    If _groupCode = 0 And _currentValue = Nothing Then readRecord()

                    If _groupCode = 0 And _currentValue = Nothing Then
                        GoTo exit_label
                    End If
                    Do While Not _groupCode = 0
                        readRecord()
                    Loop

            End Select
exit_label:
        Catch ex As Exception
            ' A failure in a type reader is shown to the user. The rest of that entity is then
            ' skipped up to the next group code 0, so one bad entity does not stop the remaining
            ' ones from loading.
            MsgBox(ex.Message)
            Do While Not _groupCode = 0
                readRecord()
            Loop


        End Try
        CurrentEntity = Nothing
        _defaultText = DxfConst.Entities

    End Sub

    ''' <summary>
    ''' Reads one attribute. Records before the first subclass marker are skipped, and codes 1 and 2
    ''' give the value and the tag. The loop stops on the next group code 0, so each call moves the
    ''' reader forward, which the attribute loop in ReadEntity_Insert relies on.
    ''' </summary>
    Public Function ReadAttribute() As ObjLib.AttributeStructureShort

        Dim _atr As New ObjLib.AttributeStructureShort

        readRecord()

        Do While Not (_groupCode = 100)
            readRecord()
        Loop
        readRecord()
        Do While Not _groupCode = 0
            Select Case _groupCode
                Case 1

                    _atr.DefaultValue = _currentValue

                    readRecord()
                Case 2
                    Dim strn As String = _currentValue.ToString
                    ' The tag text is turned into bytes with the system default code page, and
                    ' those bytes are decoded as UTF-8. This changes how any character outside
                    ' plain ASCII comes out.
                    Dim strbyte() As Byte = System.Text.Encoding.Default.GetBytes(strn)

                    _atr.Name = System.Text.Encoding.UTF8.GetString(strbyte)

                    readRecord()
                Case 70
                    Dim AttDrawType As Integer = CInt(_currentValue)


                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
        ' The insert point, type and type value always come from the definition stored under the
        ' same tag in Database.cmbAttribute.
        Dim DefBlock As ObjLib.AttributeStructure = Database.cmbAttribute.Item(_atr.Name)


        _atr.InsertPt = DefBlock.InsertPt
        _atr.Type = DefBlock.Type
        _atr.TypeValue = DefBlock.TypeValue
        Return _atr
    End Function

    ''' <summary>
    ''' Consumes records until the group code is 0 and stores nothing. If the reader already stands
    ''' on a code 0 record, nothing is read. Reading happens before the Select, so the code 0 record
    ''' that ends the loop stays current for the caller.
    ''' </summary>
    Public Sub ReadMLine()

        Do While Not _groupCode = 0
            readRecord()
            Select Case _groupCode

                Case 2

                Case 3

                Case Else

            End Select

        Loop

    End Sub

    ''' <summary>
    ''' Reads an image definition and applies it to the images already in _entities. Images whose
    ''' _ImageName equals this definition's handle get the file path as their name, and the bitmap
    ''' is registered in DocumentContext.InstalledImages. ReadEntity_image stores the code 340
    ''' handle in _ImageName, so only images read before this call can match.
    ''' </summary>
    Public Sub readimagedef()

        Dim ImageName As String = Nothing
        Dim ReactorHandle As String = Nothing
        Dim ImagePath As String = Nothing
        readRecord()
        Do While Not (_groupCode = 0)
            Select Case _groupCode

                Case 5
                    ' Handles on both sides pass through ParseHandle, so their text forms are
                    ' comparable in the loop below.
                    ImageName = ParseHandle(_currentValue)
                    readRecord()
                Case 1
                    ImagePath = DecodeUnicodeEscapes(_currentValue)
                    'Image = path infornamtion.
                    readRecord()


                Case 10
                    Dim sizeU As Double = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    Dim sizeV As Double = ParseDouble(_currentValue)
                    readRecord()


                Case 11

                    Dim pixelSizeU As Double = ParseDouble(_currentValue)
                    readRecord()

                Case 21

                    Dim pixelSizeV As Double = ParseDouble(_currentValue)
                    readRecord()

                ' Inside a reactor group, only the first code 330 handle is kept, and the group
                ' runs to its closing code 102. The readRecord after the If steps past that
                ' closing record, or past a 102 that opens any other group.
                Case 102
                    If _currentValue = DxfConst.Reactors Then
                        readRecord()
                        Do While Not (_groupCode = 102)
                            If _groupCode = 330 Then
                                If String.IsNullOrEmpty(ReactorHandle) Then ReactorHandle = ParseHandle(_currentValue)
                            End If
                            readRecord()

                        Loop

                    End If
                    readRecord()

                Case 281

                    Dim t As Integer = _currentValue
                    readRecord()


                Case 330
                    ' A code 330 outside a group replaces any reactor handle found before it.
                    ReactorHandle = ParseHandle(_currentValue)
                    readRecord()
                Case Else
                    readRecord()
            End Select

        Loop
        ' A reactor handle with no handle of its own (code 5) is rejected with an exception to the
        ' caller.
        If Not ReactorHandle Is Nothing AndAlso ImageName Is Nothing Then
            Throw New NullReferenceException
        End If

        ' The bitmap is loaded inside this loop, so it is loaded only when _entities has at least
        ' one element. Once a load succeeds, the InstalledImages check stops it from being loaded
        ' again for later elements.
        For Each ImageObj As Images In _entities

            If ImageObj._ImageName = ImageName Then
                ImageObj._ImageName = ImagePath
            End If
            If Not String.IsNullOrEmpty(ImagePath) AndAlso Not ObjLib.DocumentContext.InstalledImages.Contains(ImagePath) Then


                Dim bmp As Bitmap = Nothing
                Try
                    ' Paths containing the DxfConst.http marker are downloaded as bytes and
                    ' decoded from memory. Other paths are opened as files. Any failure leaves bmp
                    ' as Nothing, so nothing is registered.
                    If ImagePath.Contains(DxfConst.http) Then
                        Dim webReq As New System.Net.WebClient
                        bmp = Bitmap.FromStream(New System.IO.MemoryStream(webReq.DownloadData(ImagePath)))
                    Else
                        bmp = New Bitmap(ImagePath)
                    End If
                Catch ex As Exception
                    bmp = Nothing
                End Try
                Dim im As New InstalledImageStructure
                im.imageName = ImagePath

                If Not bmp Is Nothing And Not ObjLib.DocumentContext.InstalledImages.Contains(im.imageName) Then
                    ' The bitmap is flipped vertically before it is handed to
                    ' ImageForm.LoadTexture under the same ID.
                    bmp.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipY)

                    im.image = bmp

                    ' IDs follow the count of installed images, so the first image gets 1, the
                    ' second 2, and so on.
                    Dim ID As Integer = ObjLib.DocumentContext.InstalledImages.Count + 1

                    im.ID = ID

                    ObjLib.DocumentContext.InstalledImages.Add(im, im.imageName, Nothing, Nothing)

                    ObjLib.ImageForm.LoadTexture(bmp, ID)
                    ' ReadEntity_image passes DocumentContext.activeImage to every Images object
                    ' it creates afterwards.
                    ObjLib.DocumentContext.activeImage = im.imageName
                    bmp = Nothing
                End If

                im = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads block definitions until the current value matches DxfConst.TABLES or equals Nothing.
    ''' Each BLOCK record starts ReadBlock, and any other record is skipped on its own.
    ''' </summary>
    Public Sub ReadBlocks()
        readRecord()

        Do While _currentValue <> DxfConst.TABLES() And _currentValue <> Nothing

            Select Case _currentValue

                Case DxfConst.BLOCK
                    ReadBlock()
                Case Else
                    readRecord()
            End Select

        Loop

    End Sub

    ''' <summary>
    ''' Reads a block header into _currentBlock, registers the block, then reads its entities with
    ''' BlockAktif set to True. _currentBlock must stay set for the whole entity loop, because the
    ''' type readers add handles to its Objects, and it is cleared at the end.
    ''' </summary>
    Public Sub ReadBlock()
        readRecord()

        _currentBlock = New ObjLib.Block


        Do While Not _groupCode = 0
            Select Case _groupCode
                Case 1
                    readRecord()
                Case 5
                    readRecord()
                Case 8
                    readRecord()
                Case 2
                    _currentBlock.Name = _currentValue
                    readRecord()
                Case 70
                    readRecord()
                Case 10
                    _currentBlock.Origin.X = ParseDouble(_currentValue)

                    readRecord()
                Case 20
                    _currentBlock.Origin.Y = ParseDouble(_currentValue)

                    readRecord()
                Case 30
                    _currentBlock.Origin.Z = ParseDouble(_currentValue)

                    readRecord()
                Case 3
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop


        ' Names containing the model or paper markers, and names already in cmbBlock, are not
        ' registered. Their entities are still read below, so the reader ends on the end-of-block
        ' record either way.
        If (_currentBlock.Name.Contains(DxfConst.Model) = False And _currentBlock.Name.Contains(DxfConst.PAPER) = False) Then
            If Database.cmbBlock.ContainsKey(_currentBlock.Name) = False Then
                ' The block gets a GL id and is drawn before it is added to cmbBlock, which
                ' happens before any of its entities are read.
                _currentBlock.ID = ObjLib.DocumentContext.GetGlID


                _currentBlock.Draw()

                Database.cmbBlock.Add(_currentBlock, _currentBlock.Name)
            End If

        End If
        ' Each ReadEntity call consumes one entity and leaves the reader on the next code 0
        ' record. The value of that record is what is compared with the end-of-block marker here.
        Do While Not _currentValue = DxfConst.EndBlock() And _currentValue <> Nothing
            ReadEntity(True)
        Loop

        _currentBlock = Nothing
    End Sub

    ''' <summary>
    ''' Like ReadMLine, consumes records up to group code 0 without storing them.
    ''' </summary>
    Public Sub ReadUnknownEnt()

        Do While Not _groupCode = 0
            readRecord()
            Select Case _groupCode
                Case 2

                Case 3

                Case Else

            End Select
        Loop

    End Sub

    ''' <summary>
    ''' Reads the start point (codes 10 to 30) and the end point (11 to 31), then builds and
    ''' regenerates a Line carrying the common properties from Ent1. Codes 1000 and 1040 add their
    ''' values to the collection opened by the latest code 1001.
    ''' </summary>
    Public Sub ReadEntity_Line(ByVal Ent1 As ObjLib.Line, ByVal BlockAktif As Boolean)
        Dim _startPoint, _endPoint As Vector


        Dim _data As Collection = Nothing
        readRecord()
        Do While Not _groupCode = 0
            Select Case _groupCode
                Case 10
                    _startPoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    _startPoint.Y = ParseDouble(_currentValue)

                    readRecord()
                Case 30
                    _startPoint.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 11
                    _endPoint.X = ParseDouble(_currentValue)
                    readRecord()
                Case 21
                    _endPoint.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 31
                    _endPoint.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 39
                    Dim Thickness As Double = ParseDouble(_currentValue)
                    readRecord()

                Case 1001


                    _data = New Collection


                    readRecord()
                Case 1000
                    _data.Add(_currentValue)
                    readRecord()
                Case 1040
                    _data.Add(_currentValue)
                    readRecord()

                Case Else
                    readRecord()
            End Select

        Loop
        Dim glid As Integer = ObjLib.DocumentContext.GetGlID

        Dim _color As ObjLib.AciColor = Ent1._Color

        ' An entity inside a block gets GL id 0, even though GetGlID has already handed out an id.
        If BlockAktif = True Then glid = 0

        Dim Line As New Line(_startPoint, _endPoint, 1, glid, Ent1._Layer, _color, Ent1.MyLineType, Ent1._LineWeight)

        Line._LineTypeScale = Ent1._LineTypeScale

        Line.regen()

        ' The key in the block's Objects collection is the handle's hash code as text.
        If BlockAktif = True Then _currentBlock.Objects.Add(Line.Handle, Line.Handle.GetHashCode.ToString, Nothing, Nothing)


        Line = Nothing
        _data = Nothing
    End Sub

    ''' <summary>
    ''' Reads a SOLID's four corners from codes 10 to 33 and builds a filled four-vertex PolyLineObj
    ''' with the common properties from Ent1. Missing coordinates keep their initial values.
    ''' </summary>
    Public Sub ReadEntity_SOLID(ByVal Ent1 As ObjLib.Line, ByVal BlockAktif As Boolean)

        readRecord()

        Dim _4points(3) As ObjLib.PolylineVertex, trench As Boolean = False
        Dim CornerPt1, CornerPt2, CornerPt3, CornerPt4 As Vector

        Do While Not _groupCode = 0
            Select Case _groupCode
                Case 10
                    CornerPt1.X = ParseDouble(_currentValue)
                    readRecord()
                Case 20
                    CornerPt1.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 30
                    CornerPt1.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 11
                    CornerPt2.X = ParseDouble(_currentValue)
                    readRecord()
                Case 21
                    CornerPt2.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 31
                    CornerPt2.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 12
                    CornerPt3.X = ParseDouble(_currentValue)
                    readRecord()
                Case 22
                    CornerPt3.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 32
                    CornerPt3.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 13
                    CornerPt4.X = ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    CornerPt4.Y = ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    CornerPt4.Z = ParseDouble(_currentValue)
                    readRecord()
                Case 70
                    Dim _secondary As Double = ParseDouble(_currentValue)
                    readRecord()
                Case Else
                    readRecord()
            End Select

        Loop
        Dim glid As Integer = ObjLib.DocumentContext.GetGlID

        Dim _color As ObjLib.AciColor = Ent1._Color

        If BlockAktif = True Then glid = 0

        _4points(0) = New PolylineVertex
        _4points(0).Location = New Vector(CornerPt1.X, CornerPt1.Y, CornerPt1.Z)

        _4points(1) = New PolylineVertex
        _4points(1).Location = New Vector(CornerPt2.X, CornerPt2.Y, CornerPt2.Z)

        ' DXF lists solid corners in crossing order, so corners 3 and 4 are swapped to walk the
        ' outline. Corners (0,0), (1,0), (0,1), (1,1) become vertices (0,0), (1,0), (1,1), (0,1).
        ' A triangle written with corner 4 equal to corner 3 gives a repeated last vertex.
        _4points(2) = New PolylineVertex
        _4points(2).Location = New Vector(CornerPt4.X, CornerPt4.Y, CornerPt4.Z)

        _4points(3) = New PolylineVertex
        _4points(3).Location = New Vector(CornerPt3.X, CornerPt3.Y, CornerPt3.Z)

        Dim _Solid As PolyLineObj
        _Solid = New PolyLineObj(ObjectType.Nesne_PolyLine, glid, _4points, trench, Ent1._Layer, _color, False, Ent1.MyLineType, Ent1._LineWeight)
        _Solid._LineTypeScale = Ent1._LineTypeScale
        ' _Filled is set before regen runs, and the block handle is stored only after
        ' regeneration.
        _Solid._Filled = True
        _Solid.regen()

        If BlockAktif = True Then _currentBlock.Objects.Add(_Solid.Handle, _Solid.Handle.GetHashCode.ToString, Nothing, Nothing)

        _Solid = Nothing
    End Sub

End Class
