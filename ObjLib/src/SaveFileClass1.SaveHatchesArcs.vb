' Writes drawing entities (dimensions, hatches, ellipses and arcs) and two file headers to a file
' opened for Visual Basic FilePut output. Each entity is written as an integer tag followed by a
' Ver1 record whose fields are copied from the entity. All four entity methods read the shared
' bu_blok_Degil flag. When it is False, they add the active document's AAL vector to the copied
' positions. Variable-length texts are stored as UTF-8 byte arrays, preceded by their upper bound
' so a reader can size the array before reading it. A hatch also writes its boundary segments
' after its record.
Imports System.Windows.Forms

Partial Public Class SaveFileClass1

    Dim PR As ProgressBar
    Dim hatches As Collection
    Dim dimentions As Collection
    Dim images As Collection
    Dim sunções As Collection
    Dim FaceInf As Object

    ''' <summary>
    ''' Read by every save_entities method. False means AAL is added to stored points, and True
    ''' means a freshly constructed Vector is added instead.
    ''' </summary>
    Dim bu_blok_Degil As Boolean
    ''' <summary>
    ''' Works on late-bound Object members, so any of the five dimension classes can be copied
    ''' through the same assignments.
    ''' </summary>
    Sub save_entities_Dimention2(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim Kesitli As Object
        Kesitli = Nothing
        Dim myDimemtionLinear As Vector = New Vector
        If bu_blok_Degil = False Then myDimemtionLinear = Class1.ActiveDoc1.AAL
        ' An entity type outside these five cases leaves Kesitli as Nothing, so the member reads
        ' below would throw.
        Select Case objee1.Type
            Case EntityType.Dimention_Linear
                Kesitli = New DimentionLinear
                Kesitli = objee1
            Case EntityType.Dimention_Aligned
                Kesitli = New DimentionAligned
                Kesitli = objee1
            Case EntityType.Dimention_Radius
                Kesitli = New DimentionRadius
                Kesitli = objee1
            Case EntityType.Dimention_Diameter
                Kesitli = New DimentionDiameter
                Kesitli = objee1
            Case EntityType.Dimention_Angular
                Kesitli = New DimentionAngular
                Kesitli = objee1
        End Select
        Dim tmp1 As New Ver1Dimenion2
        Dim tmp2 As Integer = 0
        tmp1.style = Kesitli.MyDimStyle.id
        tmp1.Rotation = Kesitli.Rotation
        ' Only the point fields get the offset, while Rotation, styles and ids are copied
        ' unchanged.
        tmp1.definitionPoint = CType(Kesitli.definitionPoint, Vector) + myDimemtionLinear
        tmp1.FirstLineStrtPt = CType(Kesitli.FirstLineStrtPt, Vector) + myDimemtionLinear
        tmp1.FirstLineEndPt = CType(Kesitli.FirstLineEndPt, Vector) + myDimemtionLinear
        tmp1.SecondLineStrtPt = CType(Kesitli.SecondLineStrtPt, Vector) + myDimemtionLinear
        tmp1.SecondLineEndPt = CType(Kesitli.SecondLineEndPt, Vector) + myDimemtionLinear
        tmp1.firstreferencepoint = CType(Kesitli.firstreferencepoint, Vector) + myDimemtionLinear
        tmp1.secondreferencepoint = CType(Kesitli.secondreferencepoint, Vector) + myDimemtionLinear
        tmp1.midTextPoint = CType(Kesitli.midTextPoint, Vector) + myDimemtionLinear
        tmp1.attachmentPoint = Kesitli.attachmentPoint
        tmp1.lineSpacingStyle = Kesitli.lineSpacingStyle
        tmp1.dimensionType = Kesitli.dimensionType
        tmp1.Layer = Kesitli._Layer.GlID
        tmp1.LineType = Kesitli.MyLineType.id
        With tmp1.Color
            .R = Kesitli._Color.R
            .G = Kesitli._Color.G
            .B = Kesitli._Color.B
            .i = Kesitli._Color.Index
            .T = Kesitli._Color.UseTrueColor
        End With
        tmp1.LineWeight = Kesitli._LineWeight
        tmp1.owner = ownerid
        tmp1.LineTypeScale = Kesitli._LineTypeScale
        tmp1.kalinlik = Kesitli.kalinlik
        Dim btsc12 As Byte()
        ' The text is encoded together with the ada.adp.wu() suffix. For example, a 3-byte UTF-8
        ' result gives tmp2 = 2, which is the upper bound and not the length.
        btsc12 = System.Text.Encoding.UTF8.GetBytes(Kesitli.userText & ada.adp.wu())
        tmp2 = btsc12.Count - 1
        tmp1.Usertext = btsc12

        'dosya_Versiyon kısmı
        FilePut(Fileno, 190)
        FilePut(Fileno, tmp2)
        FilePut(Fileno, tmp1)

        tmp1 = Nothing
    End Sub

    ''' <summary>
    ''' Writes the Ver1Hatch record, then a count, then one tagged entry per supported boundary
    ''' segment.
    ''' </summary>
    Sub save_entities_Hatch(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim Kesitli As Hatch = objee1
        Dim myHatch As Vector = New Vector
        If bu_blok_Degil = False Then myHatch = Class1.ActiveDoc1.AAL

        Dim tmp1 As New Ver1Hatch
        Dim tmp2 As Integer = 0
        ' Gives Points a one-element array so the record holds an allocated array rather than
        ' Nothing when written.
        Dim Vertices1(0) As PolylineVertex
        tmp1.Points = Vertices1
        Dim btsc12 As Byte()
        btsc12 = System.Text.Encoding.UTF8.GetBytes(Kesitli._PatternName & ada.adp.wu())
        tmp2 = btsc12.Count - 1
        tmp1.PatternName = btsc12
        tmp1.Origin = Kesitli.Origin + myHatch
        tmp1.HatchAngle = Kesitli.HatchAngle
        tmp1.HatchScale = Kesitli.HatchScale
        tmp1.Layer = Kesitli._Layer.GlID
        tmp1.LineType = Kesitli.MyLineType.id
        With tmp1.Color
            .R = Kesitli._Color.R
            .G = Kesitli._Color.G
            .B = Kesitli._Color.B
            .i = Kesitli._Color.Index
            .T = Kesitli._Color.UseTrueColor
        End With
        tmp1.LineWeight = Kesitli._LineWeight
        tmp1.owner = ownerid
        tmp1.LineTypeScale = Kesitli._LineTypeScale
        tmp1.kalinlik = Kesitli.kalinlik
        tmp1.Border = Kesitli._border

        ' burda dölen lineleri oluşturup kaydedecem
        'dosya_Versiyon kısmı
        FilePut(Fileno, 10)
        FilePut(Fileno, 0)
        FilePut(Fileno, tmp2)
        FilePut(Fileno, tmp1)
        ' This count includes only the segments that the loop below writes.
        Dim i As Integer
        Dim yazilanSayi As Integer = 0
        ' Counts the same four types that the writing loop handles. If a case is added to one loop
        ' and not the other, the stored count stops matching the entries that follow. For example,
        ' a boundary of two lines and one plane gives yazilanSayi = 2.
        For i = 1 To Kesitli.Segments.Count
            Dim lyn0 As Entity = Kesitli.Segments(i).Obje
            Select Case lyn0.Type
                Case EntityType.Line, EntityType.PolyLine_3dPolyline, EntityType.Arc, EntityType.Circle
                    yazilanSayi += 1
            End Select
        Next
        FilePut(Fileno, yazilanSayi)
        ' Segments is indexed from 1, in the manner of a Visual Basic Collection.
        For i = 1 To Kesitli.Segments.Count
            Dim lyn1 As Entity = Kesitli.Segments(i).Obje
            Select Case lyn1.Type
                Case EntityType.Plane
                    'bunlar file kısmına kaydedilmeyecek
                Case EntityType.Line
                    Dim lyn2 As Line = lyn1
                    ' Line entries are tag 1, followed by the start and end points. Unlike the
                    ' hatch origin, these points get no AAL offset.
                    FilePut(Fileno, 1)
                    FilePut(Fileno, lyn2.StartPt)
                    FilePut(Fileno, lyn2.EndPt)
                Case EntityType.PolyLine_3dPolyline
                    Dim lyn2 As PolyLineObj = lyn1
                    FilePut(Fileno, 3)
                    ' Writes the upper bound of Points, then the point array with ArrayIsDynamic
                    ' set to False, so no array descriptor is written and the reader relies on the
                    ' bound.
                    FilePut(Fileno, lyn2.Points.Count - 1)
                    FilePut(Fileno, lyn2.Points, , False)
                Case EntityType.Arc
                    Dim lyn2 As Arc = lyn1
                    ' Arc segments reuse tag 44, the same tag save_entities_Arc writes for a
                    ' standalone arc. Here, though, only the center, radius and angles follow.
                    FilePut(Fileno, 44)
                    FilePut(Fileno, lyn2.Center)
                    FilePut(Fileno, lyn2._Radius)
                    FilePut(Fileno, lyn2._StartAngle)
                    FilePut(Fileno, lyn2._EndAngle)
                    'ellpse gönderilmicek
                Case EntityType.Circle
                    Dim lyn2 As Circle = lyn1
                    ' Circle entries are tag 4, followed by the center and radius.
                    FilePut(Fileno, 4)
                    FilePut(Fileno, lyn2.Center)
                    FilePut(Fileno, lyn2._radius)

            End Select
        Next
        tmp1 = Nothing
    End Sub

    Sub save_entities_Ellipse(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim Elipsm As Ellipse = objee1
        Dim myellipse As Vector = New Vector
        If bu_blok_Degil = False Then myellipse = Class1.ActiveDoc1.AAL

        Dim tmp2 As New Ver1Ellipse
        ' Only the center is shifted. The major-axis point, ratio and angles are copied unchanged.
        tmp2.m_center = Elipsm.m_center + myellipse
        tmp2.m_MajorAxisPt = Elipsm.m_MajorAxisPt
        tmp2.Ratio = Elipsm.Ratio
        tmp2.m_startAngle = Elipsm.m_startAngle
        tmp2.m_endAngle = Elipsm.m_endAngle
        tmp2.Layer = Elipsm._Layer.GlID
        tmp2.LineType = Elipsm.MyLineType.id
        With tmp2.Color
            .R = Elipsm._Color.R
            .G = Elipsm._Color.G
            .B = Elipsm._Color.B
            .i = Elipsm._Color.Index
            .T = Elipsm._Color.UseTrueColor
        End With
        tmp2.LineWeight = Elipsm._LineWeight
        tmp2.TypeAlt = Elipsm.TypeAlt
        tmp2.owner = ownerid
        tmp2.LineTypeScale = Elipsm._LineTypeScale
        tmp2.kalinlik = Elipsm.kalinlik
        tmp2.Border = Elipsm._Border
        tmp2.Filled = Elipsm._Filled
        With tmp2.Fillcolor
            .R = Elipsm._Fillcolor.R
            .G = Elipsm._Fillcolor.G
            .B = Elipsm._Fillcolor.B
            .i = Elipsm._Fillcolor.Index
            .T = Elipsm._Fillcolor.UseTrueColor
        End With
        'dosya_Versiyon kısmı
        FilePut(Fileno, 45)
        FilePut(Fileno, tmp2)
        tmp2 = Nothing
    End Sub

    Sub save_entities_Arc(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim Arcm As Arc = objee1
        Dim myarc As Vector = New Vector
        If bu_blok_Degil = False Then myarc = Class1.ActiveDoc1.AAL

        Dim tmp2 As New Ver1Arc
        tmp2.Center = Arcm.Center + myarc
        tmp2.Radius = Arcm._Radius
        tmp2.StartAngle = Arcm._StartAngle
        tmp2.EndAngle = Arcm._EndAngle

        tmp2.Layer = Arcm._Layer.GlID
        tmp2.LineType = Arcm.MyLineType.id
        With tmp2.Color
            .R = Arcm._Color.R
            .G = Arcm._Color.G
            .B = Arcm._Color.B
            .i = Arcm._Color.Index
            .T = Arcm._Color.UseTrueColor
        End With
        tmp2.LineWeight = Arcm._LineWeight
        tmp2.TypeAlt = Arcm.TypeAlt
        tmp2.owner = ownerid
        tmp2.LineTypeScale = Arcm._LineTypeScale
        tmp2.kalinlik = Arcm.kalinlik
        tmp2.Border = Arcm._Border
        tmp2.Filled = Arcm._Filled
        ' A missing fill color is replaced on the source Arc itself with a new AciColor(0, 0, 0).
        ' The With block below then always has a color to read, and the entity keeps that value
        ' after saving.
        If Arcm._Fillcolor Is Nothing Then Arcm._Fillcolor = New AciColor(0.0F, 0.0F, 0.0F)
        With tmp2.Fillcolor
            .R = Arcm._Fillcolor.R
            .G = Arcm._Fillcolor.G
            .B = Arcm._Fillcolor.B
            .i = Arcm._Fillcolor.Index
            .T = Arcm._Fillcolor.UseTrueColor
        End With
        'dosya_Versiyon kısmı
        FilePut(Fileno, 44)
        FilePut(Fileno, tmp2)
        tmp2 = Nothing

    End Sub

    ''' <summary>
    ''' Writes two length-prefixed byte blocks: the header text joined with the current time, then
    ''' the application's major version.
    ''' </summary>
    Sub save_header(ByVal Fileno As Integer)
        Dim Headerstring As String = "Wold Of 3-D Drawing Relational Graph Object File Format Header "
        Dim tmp6() As Byte
        ' Now() is turned into text by string concatenation, so its format follows the current
        ' culture. The byte count, and so tmp9, can therefore differ between runs.
        tmp6 = System.Text.Encoding.UTF8.GetBytes(Headerstring & Now())
        Dim tmp9 As Integer
        tmp9 = tmp6.Count - 1
        Dim vssplite() As String
        ' Only the piece before the first ada.adp.Em() delimiter is kept. If the delimiter does
        ' not occur, the whole major-version string is kept.
        vssplite = Split(My.Application.Info.Version.Major.ToString, ada.adp.Em(), , CompareMethod.Binary)
        Dim rrrr() As Byte
        rrrr = System.Text.Encoding.UTF8.GetBytes(vssplite(0))
        Dim tmp10 As Integer = rrrr.Count - 1
        FilePut(Fileno, tmp9)
        ' ArrayIsDynamic is False, so only the raw bytes are written, and their length comes from
        ' the tmp9 written just before.
        FilePut(Fileno, tmp6, , False)
        FilePut(Fileno, tmp10)
        FilePut(Fileno, rrrr, , False)
    End Sub
    ''' <summary>
    ''' Writes 23 and 5, then five tag/value pairs (991 to 995), then 0 and 23 to close the block.
    ''' The 5 equals the number of tagged values that follow.
    ''' </summary>
    Sub save_Header2(ByVal FileNo As Integer)
        FilePut(FileNo, 23)
        FilePut(FileNo, 5)
        Dim lastheader As DrawingProperties
        ' The document's drawing properties, which open_header2 reads back into DrawingProperties.
        lastheader = ActiveDoc.DrawingProperties
        ' Each tag is an Integer literal written just before its value, so the reader can tell
        ' which property comes next.
        FilePut(FileNo, 991)
        FilePut(FileNo, lastheader.DrawingUnits_LTscale)
        FilePut(FileNo, 992)
        FilePut(FileNo, lastheader.BackColor.R)
        FilePut(FileNo, 993)
        FilePut(FileNo, lastheader.BackColor.G)
        FilePut(FileNo, 994)
        FilePut(FileNo, lastheader.BackColor.B)
        FilePut(FileNo, 995)
        FilePut(FileNo, lastheader.DrawingUnits_iso)
        ' The trailing 0 and 23 mirror the opening 23.
        FilePut(FileNo, 0)
        FilePut(FileNo, 23)
    End Sub

End Class
