Imports ModelSpace


Partial Public Class SaveFileClass1

    ''' <summary>
    ''' Line types read from the file, keyed by the id string stored in each entity record; each
    ''' open_entities_* method casts the lookup to CizgiTipi, so an id with no entry makes
    ''' Collection.Item throw.
    ''' </summary>
    Dim _LineTypes As Collection
    Dim ImagebaseC As Collection
    ''' <summary>
    ''' Dimension styles rebuilt by open_dim_styles, keyed by the style id as a string; a repeated
    ''' id makes the Add call throw.
    ''' </summary>
    Dim _DimStyles As Collection
    ''' <summary>
    ''' Layers keyed by id string; every entity reader looks its layer up here, so layers must be
    ''' loaded before open_entities runs.
    ''' </summary>
    Dim _Layers As Collection
    ''' <summary>
    ''' Blocks keyed by block number as a string; used both for the arrow lookups in open_dim_styles
    ''' and as the target when an entity's owner is negative.
    ''' </summary>
    Dim _Blocks As Collection
    Dim _UcsClass As Collection
    Dim _LayoutClass As Collection
    ''' <summary>
    ''' Text styles keyed by id string, looked up while dimension styles are read, so they must be
    ''' filled before open_dim_styles.
    ''' </summary>
    Dim _TextStyles As Collection
    ''' <summary>
    ''' Declared as Object, so dimstyles, DrawingProperties and SetuptheDimStyles are resolved by
    ''' late binding at run time, and a missing member fails only when that line executes.
    ''' </summary>
    Dim _Document As Object

    ''' <summary>
    ''' Reads a run of dimension style records, each prefixed by the length of its name, until a
    ''' zero length appears; needs _Blocks and _TextStyles already filled, and afterwards hands
    ''' every style to the document.
    ''' </summary>
    Public Sub open_dim_styles(FileNo As Integer)

        ' Seeded non-zero only so the loop body runs once; the first real value comes from the
        ' file inside the loop.
        Dim n_DimentionStyle As Integer = 13
        Dim ner As Integer = 0
        ' A leading integer is read and kept in ner but not used afterwards; it must still be
        ' consumed so the next read starts at the first name length.
        FileGet(FileNo, ner)

        While Not n_DimentionStyle = 0
            Dim DimentionStyle_ver1 As Ver1DimensionStyle = Nothing
            ' The name length doubles as the end marker: a zero here means no more styles follow.
            FileGet(FileNo, n_DimentionStyle)
            If n_DimentionStyle = 0 Then
                ' One more integer trails the zero marker and is consumed so the caller's next
                ' read starts past this section.
                FileGet(FileNo, n_DimentionStyle)
                Exit While
            End If
            Dim n_name As Integer
            ' ReDim takes an upper bound, so a length of 5 gives a 6-byte array; the string arrays
            ' are sized from the lengths read here before the whole structure is read.
            ReDim DimentionStyle_ver1.name(n_DimentionStyle)
            Dim n_prefix As Integer
            ' The four lengths come in a fixed order, prefix, suffix, decimal separator, dimpost,
            ' ahead of the structure itself, so that order must match the writer.
            FileGet(FileNo, n_prefix)
            ReDim DimentionStyle_ver1.Prefix(n_prefix)
            Dim n_suffix As Integer
            FileGet(FileNo, n_suffix)
            ReDim DimentionStyle_ver1.suffix(n_suffix)
            Dim n_DecimalSeparator As Integer
            FileGet(FileNo, n_DecimalSeparator)
            ReDim DimentionStyle_ver1.DecimalSeparator(n_DecimalSeparator)
            Dim n_dimpost As Integer
            FileGet(FileNo, n_dimpost)
            ReDim DimentionStyle_ver1.m_dimpost(n_dimpost)
            ' Reads the fixed part of the record together with the arrays sized above.
            FileGet(FileNo, DimentionStyle_ver1)

            Dim DimentionStyle As New DimensionStyle
            ' Name bytes are decoded as UTF-8 and trimmed of surrounding whitespace before use as
            ' a key.
            DimentionStyle.name = System.Text.Encoding.UTF8.GetString(DimentionStyle_ver1.name).Trim
            DimentionStyle.id = DimentionStyle_ver1.id
            ' T selects the colour form: True builds the colour from R, G and B, False from the
            ' index i; the same rule is used for every colour in this file.
            If DimentionStyle_ver1.DimLineColor.T = True Then
                DimentionStyle.DimLineColor = New AciColor(DimentionStyle_ver1.DimLineColor.R, DimentionStyle_ver1.DimLineColor.G, DimentionStyle_ver1.DimLineColor.B)
            Else
                DimentionStyle.DimLineColor = New AciColor(DimentionStyle_ver1.DimLineColor.i)
            End If
            DimentionStyle.DimLineLineweight = DimentionStyle_ver1.DimLineLineweight
            DimentionStyle._DimLineKalinlik = DimentionStyle_ver1._DimLineKalinlik
            DimentionStyle.BaseLineSpacing = DimentionStyle_ver1.BaseLineSpacing

            If DimentionStyle_ver1.ExtLineColor.T = True Then
                DimentionStyle.ExtLineColor = New AciColor(DimentionStyle_ver1.ExtLineColor.R, DimentionStyle_ver1.ExtLineColor.G, DimentionStyle_ver1.ExtLineColor.B)
            Else
                DimentionStyle.ExtLineColor = New AciColor(DimentionStyle_ver1.ExtLineColor.i)
            End If

            DimentionStyle.ExtLineLineweight = DimentionStyle_ver1.ExtLineLineweight
            DimentionStyle._ExtLineKalinlik = DimentionStyle_ver1._ExtLineKalinlik
            DimentionStyle.ExtLineOffset = DimentionStyle_ver1.ExtLineOffset
            DimentionStyle.ExtLineExtend = DimentionStyle_ver1.ExtLineExtend

            DimentionStyle.ArrowSize = DimentionStyle_ver1.ArrowSize
            DimentionStyle.CenterMarkSize = DimentionStyle_ver1.CenterMarkSize
            DimentionStyle.MarkerType = DimentionStyle_ver1.MarkerType
            ' Arrow and text style references are stored as ids and resolved through the
            ' collections by their string form; these block assignments are replaced again after
            ' the loop.
            DimentionStyle.LeaderArrow = _Blocks.Item(DimentionStyle_ver1.LeaderArrow.ToString)
            DimentionStyle.DimArrow1 = _Blocks.Item(DimentionStyle_ver1.DimArrow1.ToString)
            DimentionStyle.DimArrow2 = _Blocks.Item(DimentionStyle_ver1.DimArrow2.ToString)

            DimentionStyle.TextStyle = _TextStyles.Item(DimentionStyle_ver1.TextStyle.ToString)
            If DimentionStyle_ver1.TextColor.T = True Then
                DimentionStyle.TextColor = New AciColor(DimentionStyle_ver1.TextColor.R, DimentionStyle_ver1.TextColor.G, DimentionStyle_ver1.TextColor.B)
            Else
                DimentionStyle.TextColor = New AciColor(DimentionStyle_ver1.TextColor.i)
            End If

            DimentionStyle.TextHeight = DimentionStyle_ver1.TextHeight
            DimentionStyle.DIMJUST = DimentionStyle_ver1.DIMJUST
            DimentionStyle.DIMTAD = DimentionStyle_ver1.DIMTAD

            DimentionStyle.TextOffset = DimentionStyle_ver1.TextOffset
            DimentionStyle.DimScaleOverall = DimentionStyle_ver1.DimScaleOverall
            DimentionStyle.DIMTIH = DimentionStyle_ver1.DIMTIH
            DimentionStyle.DIMTOH = DimentionStyle_ver1.DIMTOH

            DimentionStyle.prefix = System.Text.Encoding.UTF8.GetString(DimentionStyle_ver1.Prefix).Trim
            DimentionStyle.suffix = System.Text.Encoding.UTF8.GetString(DimentionStyle_ver1.suffix).Trim
            DimentionStyle.AngularPrecision = DimentionStyle_ver1.AngularPrecision
            DimentionStyle.LengthPrecision = DimentionStyle_ver1.LengthPrecision
            DimentionStyle.m_dimpost = System.Text.Encoding.UTF8.GetString(DimentionStyle_ver1.m_dimpost).Trim
            DimentionStyle.DecimalSeparator = System.Text.Encoding.UTF8.GetString(DimentionStyle_ver1.DecimalSeparator).Trim
            DimentionStyle.DimScaleLinear = DimentionStyle_ver1.DimScaleLinear
            DimentionStyle.DimLengthUnits = DimentionStyle_ver1.DimLengthUnits
            DimentionStyle.DimAngularUnits = DimentionStyle_ver1.DimAngularUnits
            DimentionStyle.FractionalType = DimentionStyle_ver1.FractionalType

            DimentionStyle.suppressLinearLeadingZeros = DimentionStyle_ver1.suppressLinearLeadingZeros
            DimentionStyle.suppressLinearTrailingZeros = DimentionStyle_ver1.suppressLinearTrailingZeros
            DimentionStyle.suppressAngularLeadingZeros = DimentionStyle_ver1.suppressAngularLeadingZeros
            DimentionStyle.suppressAngularTrailingZeros = DimentionStyle_ver1.suppressAngularTrailingZeros
            DimentionStyle.suppressZeroFeet = DimentionStyle_ver1.suppressZeroFeet
            DimentionStyle.suppressZeroInches = DimentionStyle_ver1.suppressZeroInches
            DimentionStyle.DimRoundoff = DimentionStyle_ver1.DimRoundoff
            ' Styles are held in _DimStyles first and only pushed to the document once all are
            ' read, after the document's own setup runs.
            _DimStyles.Add(DimentionStyle, DimentionStyle.id.ToString)

        End While


        ' Runs before any loaded style is added, so the loaded styles are added after whatever
        ' this call sets up.
        _Document.dimstyles.SetuptheDimStyles()

        For Each DimStyle As DimensionStyle In _DimStyles
            ' Arrow blocks are built per style and fetched from ActiveDoc1 under dim_arrows_prefix
            ' plus the style name; all three arrows use the same key, and each one is given the
            ' dimension line colour and drawn before the style is registered by name.
            CreateDimArrows(DimStyle.name)
            DimStyle.LeaderArrow = ActiveDoc1.blocks(dim_arrows_prefix & DimStyle.name)
            DimStyle.DimArrow1 = ActiveDoc1.blocks(dim_arrows_prefix & DimStyle.name)
            DimStyle.DimArrow2 = ActiveDoc1.blocks(dim_arrows_prefix & DimStyle.name)
            DimStyle.LeaderArrow.colorfilled = DimStyle.DimLineColor
            DimStyle.DimArrow1.colorfilled = DimStyle.DimLineColor
            DimStyle.DimArrow2.colorfilled = DimStyle.DimLineColor
            DimStyle.LeaderArrow.draw()
            DimStyle.DimArrow1.draw()
            DimStyle.DimArrow2.draw()
            ' The document keys styles by name, while _DimStyles keys them by id.
            _Document.dimstyles.Add(DimStyle, DimStyle.name)
        Next

    End Sub

    ''' <summary>
    ''' Returns a font description by name, first from FontCollections, otherwise by deserialising
    ''' the file Font\&lt;name&gt;.gfon under the application start folder; any exception is
    ''' swallowed and Nothing is returned.
    ''' </summary>
    Public Function FontAl(ByVal fontName As String) As FontConnectionInfo
        Try

            If FontCollections.Contains(fontName) Then
                ' A font already in FontCollections is returned without touching the disk; this
                ' method does not add the loaded font to that collection.
                Return CType(FontCollections.Item(fontName), FontConnectionInfo)
            End If

            Dim yol As String = Application.StartupPath
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' GetFullPath resolves any ".." in the name, so the prefix test below compares the
            ' real target against the Font folder; for example "..\x" resolves outside it and
            ' yields Nothing.
            Dim fontDir As String = System.IO.Path.GetFullPath(yol & "\Font\")
            Dim fontPath As String = System.IO.Path.GetFullPath(fontDir & fontName & ".gfon")
            If Not fontPath.StartsWith(fontDir, StringComparison.OrdinalIgnoreCase) Then
                Return Nothing
            End If
            Dim fs As New System.IO.FileStream(fontPath, IO.FileMode.Open)
            ' The stream is closed only after a successful deserialise; if Deserialize throws,
            ' control goes straight to the Catch.
            Dim SerilestirilecekFontBase As FontConnectionInfo = DirectCast(bf.Deserialize(fs), FontConnectionInfo)
            fs.Close()

            Return SerilestirilecekFontBase
        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads entity records until a zero type code, dispatching each code to its reader; every
    ''' reader consumes its own record, so after a code is read the file position must be at that
    ''' record.
    ''' </summary>
    Public Sub open_entities(Fileno As Integer)
        ' Seeded non-zero so the loop is entered; the real type code is read at the top of each
        ' pass.
        Dim SS As Integer = 100
        Dim entitytip As Integer = 0
        ' A leading integer is consumed before the first type code.
        FileGet(Fileno, entitytip)

        While Not SS = 0
            Try

                FileGet(Fileno, SS)
                ' Each integer read advances the progress bar by 4, its size in bytes.
                progressBaraEkle(4)
                If SS = 0 Then 'bu kısım eskiden bitmiyordu
                    ' After the zero code one more integer is read, mirroring the trailing value
                    ' in open_dim_styles.
                    FileGet(Fileno, entitytip)
                    progressBaraEkle(4)
                    Exit While
                End If

                Select Case SS
                    ' Codes map to readers as follows: 1 line, 2 point, 3 polyline, 4 circle, 44
                    ' arc, 7 text, 8 mtext, 13 multiline, 14 spline, 45 ellipse, 40 image, 10
                    ' hatch, 9 insert, 19 and 190 the two dimension forms, 18 leader, 41 ray, 42
                    ' construction line.
                    Case 1
                        open_entities_line(Fileno)
                    Case 3
                        open_entities_polyline(Fileno)
                    Case 4
                        open_entities_circle(Fileno)
                    Case 44
                        open_entities_arc(Fileno)
                    Case 7
                        open_entities_text(Fileno)
                    Case 8
                        open_entities_mtext(Fileno)
                    Case 13
                        open_entities_multiline(Fileno)
                    Case 14
                        open_entities_Spline(Fileno)
                    Case 45
                        open_entities_ellipse(Fileno)
                    Case 40
                        open_entities_image(Fileno)
                    Case 2
                        open_entities_point(Fileno)
                    Case 10
                        open_entities_Hatch(Fileno)
                    Case 9
                        open_entities_insert(Fileno)
                    Case 19
                        open_entities_dimention(Fileno)
                    Case 190
                        open_entities_dimention2(Fileno)
                    Case 18
                        open_entities_Leader(Fileno)
                    Case 41
                        open_entities_Ray(Fileno)
                    Case 42
                        open_entities_ConsRay(Fileno)
                    ' Codes 700 and 750, like any code not listed, read nothing further here, so
                    ' the next pass reads the following bytes as a new type code.
                    Case 700
                    Case 750
                End Select



            Catch ex As Exception
                ' Any exception from a reader shows a message box and stops reading entities,
                ' leaving the file position wherever that reader stopped; the caller carries on.
                MsgBox("Error while reading entities: " & ex.Message)
                Exit While

            End Try


        End While
    End Sub

    ''' <summary>
    ''' Reads tagged header values: each tag says which field follows, and tag 0 ends the section
    ''' after one more integer is read.
    ''' </summary>
    Sub open_header2(Fileno As Integer)
        Dim wchar As Integer
        Dim SS As Integer = 20


        ' A leading integer is consumed and kept in wchar but not used afterwards.
        FileGet(Fileno, wchar)
        Dim DrawProps As New DrawingProperties
        ' backcolor must exist before tags 992 to 994 read its components into it.
        DrawProps.backcolor = New AciColor
        Dim global_pos As Integer
        While Not SS = 0
            ' A tag that matches no Case reads no value, so the next pass treats the following
            ' integer as another tag.
            FileGet(Fileno, SS)
            Select Case SS
                Case 991
                    FileGet(Fileno, DrawProps.DrawingUnits_LTscale)
                Case 992
                    FileGet(Fileno, DrawProps.backcolor.R)
                Case 993
                    FileGet(Fileno, DrawProps.backcolor.G)
                Case 994
                    FileGet(Fileno, DrawProps.backcolor.B)
                Case 995
                    FileGet(Fileno, DrawProps.DrawingUnits_iso)
                    ' Hatch types are loaded only when the units value is above 1, and
                    ' immediately, before any later tags are read.
                    If DrawProps.DrawingUnits_iso > 1 Then
                        OpenHatchTypes()
                    End If
                Case 0
                    FileGet(Fileno, global_pos)
                    Exit While
            End Select
        End While
        ' Properties are applied only after the end tag, and the line type scale is also copied to
        ' the global used elsewhere.
        _Document.DrawingProperties = DrawProps
        globalltscale = DrawProps.DrawingUnits_LTscale
    End Sub

    ''' <summary>
    ''' Reads one line record, resolves its colour, layer and line type, and builds a Line; records
    ''' with a negative owner become members of a block instead of taking a fresh id.
    ''' </summary>
    Public Sub open_entities_line(Fileno As Integer)
        Dim Lincolor As New AciColor(256)
        ' A new id is taken from GetGlID before the record is read, even when the owner test later
        ' sets it to 0.
        Dim LinGlid As Integer = GetGlID()
        Dim InLine As New SaveFileClass1.Ver1Line

        FileGet(Fileno, InLine)
        ' Progress advances by the marshalled size of the structure, not by the bytes actually
        ' read.
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InLine))
        If InLine.Color.T = True Then
            Lincolor = New AciColor(InLine.Color.R, InLine.Color.G, InLine.Color.B)
        Else
            Lincolor = New AciColor(InLine.Color.i)
        End If

        Dim Lin_Layer = CType(_Layers.Item(InLine.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InLine.LineType.ToString), CizgiTipi)
        Dim own1 = InLine.owner
        ' A negative owner marks block membership: owner -5 gives id 0 and puts the line into the
        ' block keyed "5".
        If own1 < 0 Then
            LinGlid = 0
        End If
        Dim Line As New Line(InLine.StartPt, InLine.EndPt, 1, LinGlid, Lin_Layer, Lincolor, lineType, InLine.LineWeight)
        Line.TypeAlt = InLine.TypeAlt
        Line._LineTypeScale = InLine.LineTypeScale
        Line.kalinlik = InLine.kalinlik
        ' regen runs before BBoxupdate, so the bounding box is computed from the regenerated
        ' geometry.
        Line.regen()
        Line.BBoxupdate()
        If LinGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            ' The block's Objects collection stores the handle keyed by the handle's hash code as
            ' a string, so two handles with the same hash would clash on Add.
            blocksC.Objects.Add(Line.Handle, Line.Handle.GetHashCode.ToString)
        End If
        Line = Nothing
        InLine = Nothing
    End Sub


    ''' <summary>
    ''' Same record layout and owner handling as open_entities_line, but builds a RayLine.
    ''' </summary>
    Sub open_entities_Ray(Fileno As Integer)
        Dim Lincolor As New AciColor(256)
        Dim LinGlid As Integer = GetGlID()
        Dim InLine As New SaveFileClass1.Ver1Line

        FileGet(Fileno, InLine)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InLine))
        If InLine.Color.T = True Then
            Lincolor = New AciColor(InLine.Color.R, InLine.Color.G, InLine.Color.B)
        Else
            Lincolor = New AciColor(InLine.Color.i)
        End If

        Dim Lin_Layer = CType(_Layers.Item(InLine.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InLine.LineType.ToString), CizgiTipi)
        Dim own1 = InLine.owner
        If own1 < 0 Then
            LinGlid = 0
        End If
        Dim Line As New RayLine(InLine.StartPt, InLine.EndPt, 1, LinGlid, Lin_Layer, Lincolor, lineType, InLine.LineWeight)
        Line.TypeAlt = InLine.TypeAlt
        Line._LineTypeScale = InLine.LineTypeScale
        Line.kalinlik = InLine.kalinlik
        Line.regen()
        Line.BBoxupdate()
        If LinGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(Line.Handle, Line.Handle.GetHashCode.ToString)
        End If
        Line = Nothing
        InLine = Nothing
    End Sub


    ''' <summary>
    ''' Same record layout and owner handling as open_entities_line, but builds a ConstLine.
    ''' </summary>
    Sub open_entities_ConsRay(Fileno As Integer)
        Dim Lincolor As New AciColor(256)
        Dim LinGlid As Integer = GetGlID()
        Dim InLine As New SaveFileClass1.Ver1Line

        FileGet(Fileno, InLine)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InLine))
        If InLine.Color.T = True Then
            Lincolor = New AciColor(InLine.Color.R, InLine.Color.G, InLine.Color.B)
        Else
            Lincolor = New AciColor(InLine.Color.i)
        End If

        Dim Lin_Layer = CType(_Layers.Item(InLine.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InLine.LineType.ToString), CizgiTipi)
        Dim own1 = InLine.owner
        If own1 < 0 Then
            LinGlid = 0
        End If
        Dim Line As New ConstLine(InLine.StartPt, InLine.EndPt, 1, LinGlid, Lin_Layer, Lincolor, lineType, InLine.LineWeight)
        Line.TypeAlt = InLine.TypeAlt
        Line._LineTypeScale = InLine.LineTypeScale
        Line.kalinlik = InLine.kalinlik
        Line.regen()
        Line.BBoxupdate()
        If LinGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(Line.Handle, Line.Handle.GetHashCode.ToString)
        End If
        Line = Nothing
        InLine = Nothing
    End Sub

    ''' <summary>
    ''' Reads a point record with separate x, y and z fields; unlike lines it carries no line type.
    ''' </summary>
    Sub open_entities_point(Fileno As Integer)
        Dim Lincolor As New AciColor(256)
        Dim PntGlid As Integer = GetGlID()
        Dim Inpoint As New SaveFileClass1.Ver1Point

        FileGet(Fileno, Inpoint)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(Inpoint))
        If Inpoint.Color.T = True Then
            Lincolor = New AciColor(Inpoint.Color.R, Inpoint.Color.G, Inpoint.Color.B)
        Else
            Lincolor = New AciColor(Inpoint.Color.i)
        End If

        ' The new Layers object is replaced at once by the layer looked up by id.
        Dim Lin_Layer As New Layers
        Lin_Layer = CType(_Layers.Item(Inpoint.Layer.ToString), Layers)

        Dim own1 = Inpoint.owner
        If own1 < 0 Then
            PntGlid = 0
        End If
        ' The line weight is converted with CInt, so a fractional stored value is rounded to the
        ' nearest integer.
        Dim Point As New PointEnt(New Vector(Inpoint.x, Inpoint.y, Inpoint.z), 2, PntGlid, Lin_Layer, Lincolor, CInt(Inpoint.LineWeight))
        Point.TypeAlt = Inpoint.TypeAlt
        Point._LineTypeScale = Inpoint.LineTypeScale
        Point.kalinlik = Inpoint.kalinlik
        Point.regen()
        Point.BBoxupdate()
        If PntGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(Point.Handle, Point.Handle.GetHashCode.ToString)
        End If
        Point = Nothing
        Inpoint = Nothing
    End Sub

    ''' <summary>
    ''' Reads a polyline record and builds a PolyLineObj with fill settings; the owner rule matches
    ''' open_entities_line.
    ''' </summary>
    Sub open_entities_polyline(Fileno As Integer)
        'Polyline 3
        Dim PolyLincolor As New AciColor(256)
        Dim PolylGlid As Integer = GetGlID()
        Dim InPolyln As New SaveFileClass1.Ver1Polyline


        FileGet(Fileno, InPolyln)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InPolyln))

        ' A record with no points is dropped before any colour, layer or line type lookup, so no
        ' object is built for it.
        If InPolyln.Points.Count = 0 Then
            Exit Sub
        End If
        If InPolyln.Color.T = True Then
            PolyLincolor = New AciColor(InPolyln.Color.R, InPolyln.Color.G, InPolyln.Color.B)
        Else
            PolyLincolor = New AciColor(InPolyln.Color.i)
        End If
        Dim Polyln_Layer = CType(_Layers.Item(InPolyln.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InPolyln.LineType.ToString), CizgiTipi)
        Dim own1 = InPolyln.owner
        If own1 < 0 Then
            PolylGlid = 0
        End If
        Dim PolyLineObj As New PolyLineObj(3, PolylGlid, InPolyln.Points, InPolyln.Closed, Polyln_Layer, PolyLincolor, False, lineType, InPolyln.LineWeight)
        PolyLineObj.TypeAlt = InPolyln.TypeAlt
        PolyLineObj._LineTypeScale = InPolyln.LineTypeScale
        PolyLineObj.kalinlik = InPolyln.kalinlik
        PolyLineObj._Filled = InPolyln.Filled
        ' The fill colour follows the same T rule as the outline colour.
        If InPolyln.Fillcolor.T = True Then
            PolyLineObj._Fillcolor = New AciColor(InPolyln.Fillcolor.R, InPolyln.Fillcolor.G, InPolyln.Fillcolor.B)
        Else
            PolyLineObj._Fillcolor = New AciColor(InPolyln.Fillcolor.i)
        End If
        PolyLineObj._Closed = InPolyln.Closed
        PolyLineObj._Border = InPolyln.Border
        PolyLineObj.regen()
        PolyLineObj.BBoxupdate()
        If PolylGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(PolyLineObj.Handle, PolyLineObj.Handle.GetHashCode.ToString)
        End If
        PolyLineObj = Nothing
        InPolyln = Nothing
    End Sub
    ''' <summary>
    ''' Reads a leader whose text length precedes the structure; the third point can carry a TypeAlt
    ''' value instead of a location.
    ''' </summary>
    Sub open_entities_Leader(Fileno As Integer)
        Dim Lincolor As New AciColor(256)
        Dim LinGlid As Integer = GetGlID()
        Dim InPolyln As New SaveFileClass1.Ver1Leader
        Dim TypeAlt As Integer
        Dim n_name As Integer
        FileGet(Fileno, n_name)
        ' The text array is sized before the structure read, using the same upper-bound rule as
        ' the dimension style strings.
        ReDim InPolyln.DimText(n_name)

        FileGet(Fileno, InPolyln)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InPolyln))
        If InPolyln.points.Count = 0 Then
            Exit Sub
        End If

        TypeAlt = 0
        ' When the third point's X equals this exact value, its Y is taken as TypeAlt and the
        ' point is moved onto the second point's location; otherwise TypeAlt stays 0.
        If InPolyln.points(2).Location.X = -99009976 Then
            TypeAlt = CInt(InPolyln.points(2).Location.Y)
            InPolyln.points(2).Location = InPolyln.points(1).Location
        End If

        If InPolyln.Color.T = True Then
            Lincolor = New AciColor(InPolyln.Color.R, InPolyln.Color.G, InPolyln.Color.B)
        Else
            Lincolor = New AciColor(InPolyln.Color.i)
        End If
        Dim Insert_Layer = CType(_Layers.Item(InPolyln.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InPolyln.LineType.ToString), CizgiTipi)
        ' Leader text is decoded from UTF-8 and trimmed like the dimension style strings.
        Dim Text As String = System.Text.Encoding.UTF8.GetString(InPolyln.DimText).Trim
        Dim own1 = InPolyln.owner
        If own1 < 0 Then
            LinGlid = 0
        End If
        Dim oLeader As New Leader(18, LinGlid, InPolyln.points, Text, Insert_Layer, Lincolor, False, lineType, InPolyln.LineWeight)
        oLeader._LineTypeScale = InPolyln.LineTypeScale
        oLeader.kalinlik = InPolyln.kalinlik
        oLeader.TypeAlt = TypeAlt
        ' Dimension data is refreshed first, the bounding box is computed, then regen runs and the
        ' box is recomputed from the regenerated shape.
        oLeader.DimDataUpdate()
        oLeader.BBoxupdate()
        oLeader.regen()
        oLeader.BBoxupdate()
        If LinGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(oLeader.Handle, oLeader.Handle.GetHashCode.ToString)
        End If
        oLeader = Nothing
        InPolyln = Nothing
    End Sub
    ''' <summary>
    ''' Reads a spline from the same record layout as a polyline, but with no empty-points check
    ''' before building it.
    ''' </summary>
    Sub open_entities_Spline(Fileno As Integer)
        Dim PolyLincolor As New AciColor(256)
        Dim PolylGlid As Integer = GetGlID()
        Dim InPolyln As New SaveFileClass1.Ver1Polyline


        FileGet(Fileno, InPolyln)
        progressBaraEkle(System.Runtime.InteropServices.Marshal.SizeOf(InPolyln))
        If InPolyln.Color.T = True Then
            PolyLincolor = New AciColor(InPolyln.Color.R, InPolyln.Color.G, InPolyln.Color.B)
        Else
            PolyLincolor = New AciColor(InPolyln.Color.i)
        End If
        Dim Polyln_Layer = CType(_Layers.Item(InPolyln.Layer.ToString), Layers)
        Dim lineType = CType(_LineTypes.Item(InPolyln.LineType.ToString), CizgiTipi)
        Dim own1 = InPolyln.owner
        If own1 < 0 Then
            PolylGlid = 0
        End If
        Dim Spline As New Spline(14, PolylGlid, InPolyln.Points, InPolyln.Closed, Polyln_Layer, PolyLincolor, False, lineType, InPolyln.LineWeight)
        Spline.TypeAlt = InPolyln.TypeAlt
        Spline._LineTypeScale = InPolyln.LineTypeScale
        Spline.kalinlik = InPolyln.kalinlik
        Spline._Filled = InPolyln.Filled
        If InPolyln.Fillcolor.T = True Then
            Spline._Fillcolor = New AciColor(InPolyln.Fillcolor.R, InPolyln.Fillcolor.G, InPolyln.Fillcolor.B)
        Else
            Spline._Fillcolor = New AciColor(InPolyln.Fillcolor.i)
        End If
        Spline._Closed = InPolyln.Closed
        Spline._Border = InPolyln.Border
        ' Vertices are regenerated before the geometry, and the bounding box comes last from the
        ' result.
        Spline.regenVertex()
        Spline.regen()
        Spline.BBoxupdate()
        If PolylGlid = 0 Then
            Dim blocksC As Block = _Blocks(CStr(-own1))
            blocksC.Objects.Add(Spline.Handle, Spline.Handle.GetHashCode.ToString)
        End If
        Spline = Nothing
        InPolyln = Nothing
    End Sub


End Class
