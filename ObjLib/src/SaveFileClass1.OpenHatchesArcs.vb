' Rebuilds drawing entities (dimensions, hatches, ellipses, arcs) from records read with FileGet
' on an open file number, and writes the text-style and layer sections. Each open routine follows
' the same path: it reads any length prefixes through ReadCount, sizes the record's arrays, reads
' the record, resolves colour, layer and line type from the shared lookup collections, and builds
' the entity. It then calls regen and BBoxupdate and, for block members, adds the entity to its
' block. The save routines wrap each section as a tag, a count, the records, a zero and the tag
' again.
Imports Tao.OpenGl
Partial Public Class SaveFileClass1
    ''' <summary>
    ''' Line types keyed by the stored line-type index as a string; every open routine looks up
    ''' CStr(record.LineType) here, so an index with no entry makes Collection.Item throw before any
    ''' entity is built.
    ''' </summary>
    Private CizgiTipleri As Collection
    Private auxCollection1 As Collection
    ''' <summary>
    ''' Dimension styles keyed by CStr of the stored style index; only the Name of the style found
    ''' is handed to the dimension constructors.
    ''' </summary>
    Private dimensionStyles As Collection
    ''' <summary>
    ''' Blocks keyed by a positive block number; an entity whose stored owner is negative is added
    ''' to the Objects of blocks.Item(CStr(-owner)).
    ''' </summary>
    Private blocks As Collection
    Private auxCollection2 As Collection
    ''' <summary>
    ''' Declared As Object, so Layouts and getindexofname are bound late and only resolved at run
    ''' time.
    ''' </summary>
    Private host As Object

#Region "Open 2 file"

    ''' <summary>
    ''' Reads one Integer used as an array upper bound, not an element count, so -1 is allowed and
    ''' gives an empty array after ReDim. Any larger value must fit in the bytes still left in the
    ''' file.
    ''' </summary>
    Private Function ReadCount(ByVal Fileno As Integer) As Integer
        Dim count As Integer
        FileGet(Fileno, count)
        ' Seek is 1-based, so LOF - Seek + 1 is the bytes remaining: with LOF 100 and Seek 91 it
        ' is 10, so 10 passes and 11 throws. The count is widened to Long before comparing with
        ' the Long file length.
        If count < -1 OrElse CLng(count) > LOF(Fileno) - Seek(Fileno) + 1 Then
            Throw New System.IO.EndOfStreamException()
        End If
        Return count
    End Function


    ''' <summary>
    ''' Reads one dimension record and rebuilds it as a linear, aligned, radius, diameter or angular
    ''' dimension. Its user text is stored as UTF-8 bytes whose upper bound precedes the record.
    ''' </summary>
    Public Sub open_entities_dimention2(ByVal Fileno As Integer)
        Dim myaci As New AciColor(256)

        Dim myCounter As Integer = Class1.GetGlID()
        Dim tdimension2 As Ver1Dimenion2 = Nothing
        ' The text length must be read and the array sized before the record itself, because
        ' FileGet fills the Usertext array at the size it already has.
        Dim usertextLength As Integer = ReadCount(Fileno)
        ReDim tdimension2.Usertext(usertextLength)
        FileGet(Fileno, tdimension2)
        ' Trim removes the surrounding spaces that the save side appends to stored strings.
        Dim dimensiontext As String = System.Text.Encoding.UTF8.GetString(tdimension2.Usertext).Trim
        ' Advances the progress bar by the managed record size from Marshal.SizeOf, not by the
        ' exact number of bytes FileGet consumed.
        progressBaraEkle(Runtime.InteropServices.Marshal.SizeOf(tdimension2))
#Region "Norm Color"
        ' The T flag selects between a true colour built from R, G and B and an indexed colour
        ' from i. Either branch replaces the initial AciColor(256).
        If tdimension2.Color.T Then
            myaci = New AciColor(tdimension2.Color.R, tdimension2.Color.G, tdimension2.Color.B)
        Else
            myaci = New AciColor(tdimension2.Color.i)
        End If
        Dim mylayer As Layers = layerCollection.Item(CStr(tdimension2.Layer))
        Dim mycizgi As CizgiTipi = CizgiTipleri.Item(CStr(tdimension2.LineType))
        ' A negative owner marks a block member; the id becomes 0 instead of a fresh GL id, and
        ' that same 0 is what sends the entity into blocks further down.
        If tdimension2.owner < 0 Then myCounter = 0
#End Region
        Dim mydimstyle As DimensionStyle = dimensionStyles.Item(CStr(tdimension2.style))
        ' Each branch calls its class constructor with the same arguments, then copies every
        ' stored point and the text back onto the object. A type matching no branch builds
        ' nothing, but its record has still been read, so the file position stays correct.
        Select Case tdimension2.dimensionType
            Case DimensionType.Linear
                Dim mylinear As New DimentionLinear(tdimension2.firstreferencepoint, tdimension2.secondreferencepoint, CInt(tdimension2.dimensionType), tdimension2.midTextPoint, tdimension2.Rotation, mydimstyle.name, myCounter, mylayer, myaci, mycizgi, CInt(tdimension2.LineWeight))
                mylinear.definitionPoint = tdimension2.definitionPoint
                mylinear.FirstLineStrtPt = tdimension2.FirstLineStrtPt
                mylinear.FirstLineEndPt = tdimension2.FirstLineEndPt
                mylinear.SecondLineStrtPt = tdimension2.SecondLineStrtPt
                mylinear.SecondLineEndPt = tdimension2.SecondLineEndPt
                mylinear.firstreferencepoint = tdimension2.firstreferencepoint
                mylinear.secondreferencepoint = tdimension2.secondreferencepoint
                mylinear.midTextPoint = tdimension2.midTextPoint
                mylinear.dimensionType = tdimension2.dimensionType
                mylinear.attachmentPoint = tdimension2.attachmentPoint
                mylinear.userText = dimensiontext
                ' regen and BBoxupdate run only after every stored field has been copied onto the
                ' object.
                mylinear.regen()
                mylinear.BBoxupdate()
                ' The object is added under its Handle, keyed by the handle's hash code as a
                ' string. For owner -3 it goes into the block with key "3".
                If myCounter = 0 Then blocks.Item(CStr(-tdimension2.owner)).Objects.Add(mylinear.Handle, mylinear.Handle.GetHashCode.ToString)
                mylinear = Nothing
            Case DimensionType.Aligned
                Dim myAligned As New DimentionAligned(tdimension2.firstreferencepoint, tdimension2.secondreferencepoint, CInt(tdimension2.dimensionType), tdimension2.midTextPoint, tdimension2.Rotation, mydimstyle.name, myCounter, mylayer, myaci, mycizgi, CInt(tdimension2.LineWeight))
                myAligned.definitionPoint = tdimension2.definitionPoint
                myAligned.FirstLineStrtPt = tdimension2.FirstLineStrtPt
                myAligned.FirstLineEndPt = tdimension2.FirstLineEndPt
                myAligned.SecondLineStrtPt = tdimension2.SecondLineStrtPt
                myAligned.SecondLineEndPt = tdimension2.SecondLineEndPt
                myAligned.firstreferencepoint = tdimension2.firstreferencepoint
                myAligned.secondreferencepoint = tdimension2.secondreferencepoint
                myAligned.midTextPoint = tdimension2.midTextPoint
                myAligned.dimensionType = tdimension2.dimensionType
                myAligned.attachmentPoint = tdimension2.attachmentPoint
                myAligned.userText = dimensiontext
                myAligned.regen()
                myAligned.BBoxupdate()
                If myCounter = 0 Then blocks.Item(CStr(-tdimension2.owner)).Objects.Add(myAligned.Handle, myAligned.Handle.GetHashCode.ToString)
                myAligned = Nothing
            Case DimensionType.Radius
                Dim myradius As New DimentionRadius(tdimension2.firstreferencepoint, tdimension2.secondreferencepoint, CInt(tdimension2.dimensionType), tdimension2.midTextPoint, tdimension2.Rotation, mydimstyle.name, myCounter, mylayer, myaci, mycizgi, CInt(tdimension2.LineWeight))
                myradius.definitionPoint = tdimension2.definitionPoint
                myradius.FirstLineStrtPt = tdimension2.FirstLineStrtPt
                myradius.FirstLineEndPt = tdimension2.FirstLineEndPt
                myradius.SecondLineStrtPt = tdimension2.SecondLineStrtPt
                myradius.SecondLineEndPt = tdimension2.SecondLineEndPt
                myradius.firstreferencepoint = tdimension2.firstreferencepoint
                myradius.secondreferencepoint = tdimension2.secondreferencepoint
                myradius.midTextPoint = tdimension2.midTextPoint
                myradius.dimensionType = tdimension2.dimensionType
                myradius.attachmentPoint = tdimension2.attachmentPoint
                myradius.userText = dimensiontext
                myradius.regen()
                myradius.BBoxupdate()
                If myCounter = 0 Then blocks.Item(CStr(-tdimension2.owner)).Objects.Add(myradius.Handle, myradius.Handle.GetHashCode.ToString)
                myradius = Nothing
            Case DimensionType.Diameter
                Dim mydiameter As New DimentionDiameter(tdimension2.firstreferencepoint, tdimension2.secondreferencepoint, CInt(tdimension2.dimensionType), tdimension2.midTextPoint, tdimension2.Rotation, mydimstyle.name, myCounter, mylayer, myaci, mycizgi, CInt(tdimension2.LineWeight))
                mydiameter.definitionPoint = tdimension2.definitionPoint
                mydiameter.FirstLineStrtPt = tdimension2.FirstLineStrtPt
                mydiameter.FirstLineEndPt = tdimension2.FirstLineEndPt
                mydiameter.SecondLineStrtPt = tdimension2.SecondLineStrtPt
                mydiameter.SecondLineEndPt = tdimension2.SecondLineEndPt
                mydiameter.firstreferencepoint = tdimension2.firstreferencepoint
                mydiameter.secondreferencepoint = tdimension2.secondreferencepoint
                mydiameter.midTextPoint = tdimension2.midTextPoint
                mydiameter.dimensionType = tdimension2.dimensionType
                mydiameter.attachmentPoint = tdimension2.attachmentPoint
                mydiameter.userText = dimensiontext
                mydiameter.regen()
                mydiameter.BBoxupdate()
                If myCounter = 0 Then blocks.Item(CStr(-tdimension2.owner)).Objects.Add(mydiameter.Handle, mydiameter.Handle.GetHashCode.ToString)
                mydiameter = Nothing
            Case DimensionType.Angular
                Dim myangular As New DimentionAngular(tdimension2.firstreferencepoint, tdimension2.secondreferencepoint, CInt(tdimension2.dimensionType), tdimension2.midTextPoint, tdimension2.Rotation, mydimstyle.name, myCounter, mylayer, myaci, mycizgi, CInt(tdimension2.LineWeight))
                myangular.definitionPoint = tdimension2.definitionPoint
                myangular.FirstLineStrtPt = tdimension2.FirstLineStrtPt
                myangular.FirstLineEndPt = tdimension2.FirstLineEndPt
                myangular.SecondLineStrtPt = tdimension2.SecondLineStrtPt
                myangular.SecondLineEndPt = tdimension2.SecondLineEndPt
                myangular.firstreferencepoint = tdimension2.firstreferencepoint
                myangular.secondreferencepoint = tdimension2.secondreferencepoint
                myangular.midTextPoint = tdimension2.midTextPoint
                myangular.dimensionType = tdimension2.dimensionType
                myangular.attachmentPoint = tdimension2.attachmentPoint
                myangular.userText = dimensiontext
                myangular.regen()
                myangular.BBoxupdate()
                If myCounter = 0 Then blocks.Item(CStr(-tdimension2.owner)).Objects.Add(myangular.Handle, myangular.Handle.GetHashCode.ToString)
                myangular = Nothing

        End Select
        tdimension2 = Nothing
    End Sub
    ''' <summary>
    ''' Reads a hatch record, then a counted list of boundary segments that follow it in the file,
    ''' and builds a Hatch from both.
    ''' </summary>
    Public Sub open_entities_Hatch(ByVal Fileno As Integer)
        Dim myaci As New AciColor(256)
        Dim myCounter As Integer = Class1.GetGlID()
        Dim thatch As Ver1Hatch = Nothing
        ' Two bounds come before the record, first for the points and then for the UTF-8 pattern
        ' name, and they must be read in this order to size both arrays before FileGet.
        Dim number_of_point As Integer = ReadCount(Fileno)
        ReDim thatch.Points(number_of_point)
        Dim PatternNameLength As Integer = ReadCount(Fileno)
        ReDim thatch.PatternName(PatternNameLength)
        FileGet(Fileno, thatch)
        progressBaraEkle(Runtime.InteropServices.Marshal.SizeOf(thatch))
#Region "Norm Color"
        If thatch.Color.T Then
            myaci = New AciColor(thatch.Color.R, thatch.Color.G, thatch.Color.B)
        Else
            myaci = New AciColor(thatch.Color.i)
        End If
        Dim mylayer As Layers = layerCollection.Item(CStr(thatch.Layer))
        Dim mycizgi As CizgiTipi = CizgiTipleri.Item(CStr(thatch.LineType))
        Dim Patternname As String = System.Text.Encoding.UTF8.GetString(thatch.PatternName).Trim
        If thatch.owner < 0 Then myCounter = 0
#End Region
        Dim sayious As Integer
        ' HatchScale is passed to the constructor and is set again right after, along with the
        ' fields the constructor does not take.
        Dim myhatch As New Hatch(10, myCounter, thatch.Origin, thatch.Points, mylayer, myaci, mycizgi, Patternname, thatch.HatchAngle, thatch.HatchScale, thatch.LineWeight)
        myhatch._LineTypeScale = thatch.LineTypeScale
        myhatch.kalinlik = thatch.kalinlik
        myhatch._border = thatch.Border
        myhatch.HatchScale = thatch.HatchScale
        Dim segment As SegmentlerStr
        sayious = 0
        ' The segment bound is read only after the whole hatch record. Each segment then starts
        ' with an Integer type tag, and the tag decides how many more values are read.
        Dim segment_obje_say As Integer = ReadCount(Fileno)
        For segmentobjeSay As Integer = 1 To segment_obje_say
            Dim objetype As Integer
            FileGet(Fileno, objetype)
            ' SecimID numbers the segments 1, 2, 3 in file order and is also their key in
            ' myhatch.Segments, so keys are unique within one hatch.
            sayious += 1
            segment = New SegmentlerStr
            segment.SecimID = sayious
            segment.points = New Collection
            Select Case objetype
                ' A line segment stores its start and end points directly, and both go into
                ' segment.points.
                Case Is = 1
                    Dim myline As New Line
                    myline.Type = EntityType.Line
                    FileGet(Fileno, myline.StartPt)
                    FileGet(Fileno, myline.EndPt)
                    segment.Obje = myline

                    segment.points.Add(myline.StartPt)
                    segment.points.Add(myline.EndPt)
                    segment.points.Count.ToString()
                    myhatch.Segments.Add(segment, CStr(segment.SecimID), Nothing)
                ' A tag of 2 reads nothing more and adds no segment, though sayious has already
                ' advanced, so the next SecimID skips a number.
                Case 2
                Case 3
                    Dim mypolyline As New PolyLineObj
                    mypolyline.Type = EntityType.PolyLine
                    ' A polyline segment carries its own upper bound before its point array, read
                    ' through ReadCount like the other lengths.
                    Dim pointCount As Integer = ReadCount(Fileno)
                    ReDim mypolyline.Points(pointCount)
                    FileGet(Fileno, mypolyline.Points)
                    segment.Obje = mypolyline
                    Dim Pstbes As New Vector(mypolyline.Points(0).Location.x, mypolyline.Points(0).Location.y, mypolyline.Points(0).Location.z)
                    Dim Pson As New Vector(mypolyline.Points(mypolyline.Points.Count - 1).Location.x, mypolyline.Points(mypolyline.Points.Count - 1).Location.y, mypolyline.Points(mypolyline.Points.Count - 1).Location.z)
                    Dim pyon As Vector = Nothing
                    pyon = Pson - Pstbes
                    pyon.norm2()
                    ' Every vertex location goes into segment.points in stored order.
                    For sayi As Integer = 0 To mypolyline.Points.Count - 1
                        segment.points.Add(mypolyline.Points(sayi).Location)
                    Next
                    myhatch.Segments.Add(segment, CStr(segment.SecimID), Nothing)

                ' An arc segment stores centre, radius and start and end angles. Its end points
                ' are derived, not stored.
                Case 44
                    Dim myarc As New Arc
                    myarc.Type = EntityType.Arc
                    FileGet(Fileno, myarc.Center)
                    FileGet(Fileno, myarc._Radius)
                    FileGet(Fileno, myarc._StartAngle)
                    FileGet(Fileno, myarc._EndAngle)
                    segment.Obje = myarc
                    Dim Pstbes As Vector = New Vector
                    Dim Pson As Vector = New Vector
                    ' Angles are in radians as Math.Cos and Math.Sin take them, and the points lie
                    ' at the centre's z. For centre (0,0,0), radius 2, start 0 and end π/2 the
                    ' points are (2,0,0) and (0,2,0).
                    Pstbes = myarc.Center + New Vector(myarc._Radius * Math.Cos(myarc._StartAngle), myarc._Radius * Math.Sin(myarc._StartAngle), 0.0)
                    Pson = myarc.Center + New Vector(myarc._Radius * Math.Cos(myarc._EndAngle), myarc._Radius * Math.Sin(myarc._EndAngle), 0.0)

                    segment.points.Add(Pstbes)
                    segment.points.Add(Pson)
                    myhatch.Segments.Add(segment, CStr(segment.SecimID), Nothing)
                ' A circle segment stores only centre and radius.
                Case 4
                    Dim mycircle As New Circle
                    mycircle.Type = EntityType.Circle
                    FileGet(Fileno, mycircle.Center)
                    FileGet(Fileno, mycircle._radius)
                    segment.Obje = mycircle

                    ' A circle gets one zero vector in segment.points; no point on the circle is
                    ' computed here.
                    segment.points.Add(New Vector(0.0, 0.0, 0.0))
                    myhatch.Segments.Add(segment, CStr(segment.SecimID), Nothing)
            End Select
            segment = Nothing
        Next

        ' Runs once every segment is in myhatch.Segments: HatchRegionBul, then HatchRegionSirala,
        ' then regen and BBoxupdate.
        myhatch.HatchRegionBul(False)
        myhatch.HatchRegionSirala()
        myhatch.regen()
        myhatch.BBoxupdate()
        If myCounter = 0 Then blocks.Item(CStr(-thatch.owner)).Objects.Add(myhatch.Handle, myhatch.Handle.GetHashCode.ToString)
        myhatch = Nothing
        thatch = Nothing
    End Sub

    ''' <summary>
    ''' Reads a fixed-size ellipse record with no length prefix and builds an Ellipse with its fill
    ''' settings.
    ''' </summary>
    Public Sub open_entities_ellipse(ByVal Fileno As Integer)
        Dim myaci As New AciColor(256)

        Dim myCounter As Integer = Class1.GetGlID()
        Dim myellipse As Ver1Ellipse = Nothing
        FileGet(Fileno, myellipse)
        progressBaraEkle(Runtime.InteropServices.Marshal.SizeOf(myellipse))
#Region "Norm Color"
        If myellipse.Color.T Then
            myaci = New AciColor(myellipse.Color.R, myellipse.Color.G, myellipse.Color.B)
        Else
            myaci = New AciColor(myellipse.Color.i)
        End If
        Dim mylayer As Layers = layerCollection.Item(CStr(myellipse.Layer))
        Dim mycizgi As CizgiTipi = CizgiTipleri.Item(CStr(myellipse.LineType))
        If myellipse.owner < 0 Then myCounter = 0
#End Region
        Dim myEllipseObj As New Ellipse(myellipse.m_center, myellipse.m_startAngle, myellipse.m_endAngle, myellipse.m_MajorAxisPt, myellipse.Ratio, 45, myCounter, mylayer, myaci, mycizgi, myellipse.LineWeight)
        myEllipseObj.TypeAlt = myellipse.TypeAlt
        myEllipseObj._LineTypeScale = myellipse.LineTypeScale
        myEllipseObj.kalinlik = myellipse.kalinlik
        myEllipseObj._Filled = myellipse.Filled
        ' The fill colour uses the same T switch as the line colour, true colour from R, G and B
        ' or else the index i.
        If myellipse.Fillcolor.T Then
            myEllipseObj._Fillcolor = New AciColor(myellipse.Fillcolor.R, myellipse.Fillcolor.G, myellipse.Fillcolor.B)
        Else
            myEllipseObj._Fillcolor = New AciColor(myellipse.Fillcolor.i)
        End If
        myEllipseObj._Border = myellipse.Border
        myEllipseObj.regen()
        myEllipseObj.BBoxupdate()
        If myCounter = 0 Then blocks.Item(CStr(-myellipse.owner)).Objects.Add(myEllipseObj.Handle, myEllipseObj.Handle.GetHashCode.ToString)
        myEllipseObj = Nothing
        myellipse = Nothing
    End Sub

    ''' <summary>
    ''' Reads a fixed-size arc record, builds an Arc with its fill and border settings, and files it
    ''' in its block when owner is negative.
    ''' </summary>
    Public Sub open_entities_arc(ByVal Fileno As Integer)
        Dim myaci As New AciColor(256)

        Dim myCounter As Integer = Class1.GetGlID()
        Dim mycircle As Ver1Arc = Nothing
        FileGet(Fileno, mycircle)
        progressBaraEkle(Runtime.InteropServices.Marshal.SizeOf(mycircle))
#Region "Norm Color"
        If mycircle.Color.T Then
            myaci = New AciColor(mycircle.Color.R, mycircle.Color.G, mycircle.Color.B)
        Else
            myaci = New AciColor(mycircle.Color.i)
        End If
        Dim mylayer As Layers = layerCollection.Item(CStr(mycircle.Layer))
        Dim mycizgi As CizgiTipi = CizgiTipleri.Item(CStr(mycircle.LineType))
        If mycircle.owner < 0 Then myCounter = 0
#End Region
        Dim Arcobje As New Arc(44, myCounter, mycircle.Center, mycircle.Radius, mycircle.StartAngle, mycircle.EndAngle, mylayer, myaci, mycizgi, mycircle.LineWeight)
        Arcobje.TypeAlt = mycircle.TypeAlt
        Arcobje._LineTypeScale = mycircle.LineTypeScale
        Arcobje.kalinlik = mycircle.kalinlik
        Arcobje._Filled = mycircle.Filled
        If mycircle.Fillcolor.T Then
            Arcobje._Fillcolor = New AciColor(mycircle.Fillcolor.R, mycircle.Fillcolor.G, mycircle.Fillcolor.B)
        Else
            Arcobje._Fillcolor = New AciColor(mycircle.Fillcolor.i)
        End If
        Arcobje._Border = mycircle.Border
        Arcobje.regen()
        Arcobje.BBoxupdate()
        If myCounter = 0 Then blocks.Item(CStr(-mycircle.owner)).Objects.Add(Arcobje.Handle, Arcobje.Handle.GetHashCode.ToString)
        Arcobje = Nothing
        mycircle = Nothing
    End Sub
#End Region

#Region "Save sector "
    ''' <summary>
    ''' Writes tag 5, the style count, one entry per style, then 0 and 5 again.
    ''' </summary>
    Public Sub save_textstyles(ByVal FileNo As Integer)
        FilePut(FileNo, 5)
        Dim totalstyle As Integer = ActiveDoc.TextStyles.Values.count
        FilePut(FileNo, totalstyle)
        Dim idsa As Integer = 0
        For Each mystyle As TextStylesInfo In ActiveDoc.TextStyles.Values
            idsa += 1
            ' Ids are given again on every save, 1 up to the count in dictionary order, and the
            ' live style objects keep the new ids.
            mystyle.id = idsa
            Dim namebyte() As Byte = System.Text.Encoding.UTF8.GetBytes(mystyle.Name & ClassActiveDoc1.pp)
            ' The length written is the upper bound: one less than the byte count, which includes
            ' the trailing space. This is what ReadCount and ReDim expect on reading. "Standard"
            ' gives 9 bytes and writes 8.
            Dim namebytelen As Integer = namebyte.Count - 1
            Dim fontnamebyte() As Byte = System.Text.Encoding.UTF8.GetBytes(mystyle.FontName & ClassActiveDoc1.pp)
            Dim fontnamebyteLen As Integer = fontnamebyte.Count - 1

            FilePut(FileNo, namebytelen)
            FilePut(FileNo, namebyte)
            FilePut(FileNo, fontnamebyteLen)
            FilePut(FileNo, fontnamebyte)
            ' Each property is written after an Integer 1, and both are written with FilePut at
            ' their own type widths.
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.id)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.FontSize)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.isBackward)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.isUpsideDown)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.isVertical)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.obliqueAngle)
            FilePut(FileNo, 1)
            FilePut(FileNo, mystyle.widthFactor)

        Next
        ' A zero and the tag again close the section after the last style.
        FilePut(FileNo, 0)
        FilePut(FileNo, 5)
    End Sub
    ''' <summary>
    ''' Writes tag 20 and the number of layers across all layouts, then one record for each
    ''' layer of every layout.
    ''' </summary>
    Public Sub save_camera(ByVal Fileno As Integer)

        ' A first pass counts the layers of every layout so the total can be written before any
        ' layer record.
        Dim CameraName As Integer = 0
        For Each olay As SayfaStructure In host.Layouts
            For Each kat As Layers In olay.LayerCollection.Values
                CameraName += 1
            Next
        Next
        ' Section layout: tag 20, the layer total, then for each layer its name byte count
        ' followed by a Ver1Layers record.
        FilePut(Fileno, 20)
        FilePut(Fileno, CameraName)
        For Each olay As SayfaStructure In host.Layouts
            For Each kat As Layers In olay.LayerCollection.Values
                Dim myvercolor As New Ver1AciColor
                myvercolor.R = kat.color.R
                myvercolor.G = kat.color.G
                myvercolor.B = kat.color.B
                myvercolor.i = kat.color.Index
                myvercolor.T = kat.color.UseTrueColor
                Dim myverlayers As New Ver1Layers

                myverlayers.color = myvercolor
                myverlayers.isFrozen = kat.isFrozen
                myverlayers.IsLocked = kat.IsLocked
                myverlayers.IsVisible = kat.IsVisible
                myverlayers.Plot = kat.Plot
                ' The layer's line type is saved as the Value that host.getindexofname returns for
                ' its name, not as the name.
                myverlayers.LineType = host.getindexofname(kat.LineType).Value
                myverlayers.LineWeight = kat._LineWeight
                myverlayers.IsShowScale = kat.IsShowScale
                ' The name is UTF-8 with a null character appended: "Layer0" gives 7 bytes.
                myverlayers.Name = System.Text.Encoding.UTF8.GetBytes(kat.Name & vbNullChar)
                myverlayers.ID = kat.GlID
                ' owner records the id of the layout the layer belongs to.
                myverlayers.owner = olay.id
                myvercolor = Nothing
                ' This writes the full byte count, 7 for "Layer0", not the upper bound that the
                ' text-style section writes.
                Dim namelength As Integer = myverlayers.Name.Count
                FilePut(Fileno, namelength)
                FilePut(Fileno, myverlayers)
                myverlayers = Nothing

            Next


        Next

        ' The section ends with a zero and tag 20, the same way as the text-style section.
        FilePut(Fileno, 0)
        FilePut(Fileno, 20)
        'tamamı yazıldı
    End Sub
#End Region
End Class
