' Reads three kinds of DXF record from the shared reader state and turns them into drawing
' objects: raster image entities, block inserts and dimension-style table entries. Each reader
' repeatedly calls readRecord and dispatches on _groupCode and _currentValue until a group code 0
' marks the next record. It is entered right after the record's type line. Numbers go through
' ParseDouble, and hex handles through ParseHandle. Transform and CreateNormalMatrix map insert
' base points given relative to an extrusion direction. Objects read while a block definition is
' active get id 0 and have their handle added to _currentBlock.Objects.
Imports CadTools
Imports ObjLib

Partial Public Class DxfMain

    ''' <summary>
    ''' Parses an image record, then reduces its boundary vertices (14/24 pairs) to an axis-aligned
    ''' rectangle centred on the box midpoint p3. Images is built from that rectangle and a unit
    ''' square, then added to _entities in both the block and non-block cases.
    ''' </summary>
    Public Sub ReadEntity_image(Ent1 As Line, BlockAktif As Boolean)
        Dim p1 As New Vector
        Dim vx1 As New Vector
        Dim uy1 As New Vector
        Dim ImageName As String = Nothing
        Dim Num0 As Double = 0.0
        Dim VertList As New List(Of Vector)
        readRecord()
        While _groupCode <> 0
            Select Case _groupCode
                Case 10
                    p1.X = ParseDouble(_currentValue) : readRecord()
                Case 20
                    p1.Y = ParseDouble(_currentValue) : readRecord()
                Case 30
                    p1.Z = ParseDouble(_currentValue) : readRecord()
                Case 11
                    vx1.X = ParseDouble(_currentValue) : readRecord()
                Case 21
                    vx1.Y = ParseDouble(_currentValue) : readRecord()
                Case 31
                    vx1.Z = ParseDouble(_currentValue) : readRecord()
                Case 12
                    uy1.X = ParseDouble(_currentValue) : readRecord()
                Case 22
                    uy1.Y = ParseDouble(_currentValue) : readRecord()
                Case 32
                    uy1.Z = ParseDouble(_currentValue) : readRecord()
                Case 13
                    readRecord()
                Case 23
                    readRecord()
                Case 14
                    Num0 = ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    ' A vertex is completed only by a 24 code, using the X from the latest 14. A
                    ' 24 with no earlier 14 gets X 0, and two 14s in a row keep only the second.
                    VertList.Add(New Vector(Num0, ParseDouble(_currentValue), 0))
                    readRecord()
                Case 340
                    ImageName = ParseHandle(_currentValue) : readRecord()
                Case 70
                    Dim dd As Integer
                    dd = CInt(_currentValue) : readRecord()
                Case 91
                    readRecord()
                Case 280
                    Dim dd As Boolean
                    dd = CBool(_currentValue) : readRecord()
                Case 281
                    Dim dd As Short
                    dd = CShort(_currentValue) : readRecord()
                Case 282
                    Dim dd As Short
                    dd = CShort(_currentValue) : readRecord()
                Case 283
                    Dim dd As Short
                    dd = CShort(_currentValue) : readRecord()
                Case 71
                    Dim dd As Integer
                    dd = CInt(_currentValue) : readRecord()
                Case 1001
                    readRecord()
                Case Else
                    readRecord()
            End Select
        End While
        Dim zz As New Vector
        zz = zz.crossProduct(vx1, uy1)

        ' The box starts inverted at ±1e11 so the first vertex sets all four bounds. With no
        ' vertices it stays inverted, giving p3 at the origin and the corners at (1e11, 1e11),
        ' (-1e11, 1e11) and so on.
        Dim Xmin As Double = 100000000000
        Dim Ymin As Double = 100000000000
        Dim Xmax As Double = -100000000000
        Dim Ymax As Double = -100000000000

        For i = 0 To VertList.Count - 1
            If VertList(i).X < Xmin Then
                Xmin = VertList(i).X
            End If
            If VertList(i).Y < Ymin Then
                Ymin = VertList(i).Y
            End If
            If VertList(i).X > Xmax Then
                Xmax = VertList(i).X
            End If
            If VertList(i).Y > Ymax Then
                Ymax = VertList(i).Y
            End If
        Next
        Dim p3 As New Vector
        ' Corners are stored relative to the centre. Example: vertices (0,0) and (4,2) give p3 =
        ' (2,1) and corners (-2,-1), (2,-1), (2,1), (-2,1), in counter-clockwise order from the
        ' minimum corner.
        p3 = New Vector((Xmax + Xmin) / 2, (Ymax + Ymin) / 2, 0)
        Dim VertList2(3) As Vector
        VertList2(0) = New Vector(Xmin, Ymin, 0) - p3
        VertList2(1) = New Vector(Xmax, Ymin, 0) - p3
        VertList2(2) = New Vector(Xmax, Ymax, 0) - p3
        VertList2(3) = New Vector(Xmin, Ymax, 0) - p3

        ' Shifts the raw vertices by the same offset, so they share VertList2's centre-relative
        ' frame.
        For i = 0 To VertList.Count - 1
            Dim qq1 As Double
            Dim qq2 As Double
            qq1 = VertList(i).X - p3.X
            qq2 = VertList(i).Y - p3.Y
            VertList(i) = New Vector(qq1, qq2, 0)
        Next
        Dim newid As Integer
        newid = DocumentContext.GetGlID()
        Dim ColorLine As AciColor = Ent1._Color
        ' Inside a block definition the id is forced to 0, even though GetGlID was already called.
        If BlockAktif = True Then
            newid = 0
        End If
        ' Unit square in the same corner order as VertList2, so corner k of one pairs with corner
        ' k of the other.
        Dim VertList3(3) As Vector
        VertList3(0) = New Vector(0, 0, 0)
        VertList3(1) = New Vector(1, 0, 0)
        VertList3(2) = New Vector(1, 1, 0)
        VertList3(3) = New Vector(0, 1, 0)
        Dim ImageT1 As New Images(newid, p3, VertList2, VertList3, Ent1._Layer, 1, DocumentContext.activeImage, ColorLine, Ent1.MyLineType, Ent1._LineWeight)
        ImageT1.regen()
        ImageT1._ImageName = ImageName
        ' The hash code of the handle, as text, is the key under which the block's Objects
        ' collection records the image.
        If BlockAktif = True Then
            _currentBlock.Objects.Add(ImageT1.Handle, ImageT1.Handle.GetHashCode.ToString, Nothing, Nothing)
        End If

        _entities.Add(ImageT1)
        ImageT1 = Nothing
    End Sub

#Region "INSERT"

    ''' <summary>
    ''' Reads an INSERT record. The block name is group 2, the base point is 10/20/30, and the
    ''' scales are 41/42/43, defaulting to 1. The rotation is group 50 and the extrusion is
    ''' 210/220/230, defaulting to (0,0,1). Any exception is reported in a message box, and the
    ''' reader is left wherever the failure occurred.
    ''' </summary>
    Public Sub ReadEntity_Insert(ByVal Ent1 As Line, BlockAktif As Boolean)
        Dim p1 As Vector
        Try
            Dim scale1 As New Vector(1, 1, 1)
            Dim blocknametmp As String = StringTable.A()
            Dim Rotate1 As Double = 0
            Dim extrusion1 As New Vector(0, 0, 1)
            Dim attributes As New Collection
            readRecord()
            While _groupCode <> 0
                Select Case _groupCode
                    Case 2
                        blocknametmp = _currentValue : readRecord()

                    Case 10
                        p1.X = ParseDouble(_currentValue) : readRecord()
                    Case 20
                        p1.Y = ParseDouble(_currentValue) : readRecord()
                    Case 30
                        p1.Z = ParseDouble(_currentValue) : readRecord()
                    Case 41
                        scale1.X = ParseDouble(_currentValue) : readRecord()
                    Case 42
                        scale1.Y = ParseDouble(_currentValue) : readRecord()
                    Case 43
                        scale1.Z = ParseDouble(_currentValue) : readRecord()

                    Case 50
                        Rotate1 = ParseDouble(_currentValue) : readRecord()
                    Case 210
                        extrusion1.X = ParseDouble(_currentValue) : readRecord()
                    Case 220
                        extrusion1.Y = ParseDouble(_currentValue) : readRecord()
                    Case 230
                        extrusion1.Z = ParseDouble(_currentValue) : readRecord()

                    Case 1001, 1000
                        ' Values of groups 1000 and 1001 are gathered here, but the collection is
                        ' cleared after the loop and not used.
                        attributes.Add(_currentValue) : readRecord()
                    Case Else
                        readRecord()
                End Select
            End While
            Dim att As ArrayList = Nothing
            Dim listAtt As AttributeStructureShort
            attributes = Nothing
            ' When the record that ended the loop carries a marker value from StringTable,
            ' attribute records follow. Each is read by ReadAttribute until the end-marker value
            ' appears, and then the reader skips to the next group code 0.
            If _currentValue = StringTable.BT_2() Then
                att = New ArrayList
                ' Termination depends on ReadAttribute advancing the reader; the loop ends only on
                ' an exact match with the end marker.
                While _currentValue <> StringTable.BN_2()
                    listAtt = ReadAttribute()
                    att.Add(listAtt)
                End While
                readRecord()

                While _groupCode <> 0
                    readRecord()
                End While
            End If

            Dim newidins As Integer
            newidins = DocumentContext.GetGlID()
            Dim ColorLine As AciColor = Ent1._Color
            If BlockAktif = True Then
                newidins = 0
            End If
            If CallByName(CallByName(Database, StringTable.BK(), CallType.Get), StringTable.aS(), CallType.Get, blocknametmp) = False Or Left(blocknametmp, 1) = StringTable.Bt_3() Then
            End If
            ' Only a non-default extrusion moves the base point through the normal matrix. In that
            ' case the X and Z scale signs and the rotation's sign are also flipped.
            If extrusion1.X <> 0 Or extrusion1.Y <> 0 Or extrusion1.Z <> 1 Then

                Dim basept As Vector
                basept = Transform(p1, extrusion1)
                scale1.Z = scale1.Z * (-1)
                scale1.X = scale1.X * (-1)
                Rotate1 = Rotate1 * (-1)
                p1 = basept

            End If
            Dim ins1 As Vector
            ' The rotation travels in the Z component of ins1, and X and Y stay 0.
            ins1 = New Vector(0, 0, Rotate1)
            Dim bl12 As New BlockInsert(p1, scale1, ins1, blocknametmp, newidins, Ent1._Layer, ColorLine, Ent1.MyLineType, Ent1._LineWeight)
            bl12._LineTypeScale = Ent1._LineTypeScale
            If att IsNot Nothing Then
                ' Attributes are attached before regen, so they are present when the insert is
                ' regenerated.
                For Each a As AttributeStructureShort In att : bl12.AddAttribute(a) : Next
            End If


            bl12.regen()
            bl12.BBoxupdate()
            If BlockAktif = True Then
                _currentBlock.Objects.Add(bl12.Handle, bl12.Handle.GetHashCode.ToString, Nothing, Nothing)
            End If
            bl12 = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' The exact default normal (0,0,1) returns the point unchanged. Any other normal, even one
    ''' nearly equal to it, goes through the matrix from CreateNormalMatrix.
    ''' </summary>
    Public Shared Function Transform(ByVal Basepoint As Vector, Normal1 As Vector) As Vector
        Dim basepttmp As New Vector
        If Normal1.X = 0 And Normal1.Y = 0 And Normal1.Z = 1 Then
            basepttmp = Basepoint
        Else
            Dim MATSC As Matrix3
            MATSC = CreateNormalMatrix(Normal1)
            basepttmp = MATSC * Basepoint
        End If
        Return basepttmp
    End Function
    ''' <summary>
    ''' Derives axes from a normal in the DXF arbitrary-axis manner. If the normal lies within 1/64
    ''' of the Z axis in both X and Y, the new X axis is WY × N; otherwise it is WZ × N. The new Y
    ''' axis is N × X. Example: N = (0,0,-1) gives X = (-1,0,0) and Y = (0,1,0), so a point (x,y,z)
    ''' maps to (-x, y, -z).
    ''' </summary>
    Private Shared Function CreateNormalMatrix(ByVal a As Vector) As Matrix3
        Dim newAX As Vector
        Dim newAY As New Vector

        Dim WY As New Vector(0, 1, 0)
        Dim WZ As New Vector(0, 0, 1)
        ' Normalising first keeps the 1/64 test and the third matrix column independent of the
        ' normal's length.
        a = a.norm()

        If Math.Abs(a.X) < 1 / 64 AndAlso Math.Abs(a.Y) < 1 / 64 Then
            newAX = WY.crossProduct(WY, a)
        Else
            newAX = WY.crossProduct(WZ, a)
        End If

        newAX = newAX.norm()

        newAY = newAX.crossProduct(a, newAX)

        newAY = newAY.norm()

        ' The arguments list the X components of newAX, newAY and the normal, then their Y and Z
        ' components. Read row by row, the three axes therefore form the columns.
        Return New Matrix3(newAX.X, newAY.X, a.X, newAX.Y, newAY.Y, a.Y, newAX.Z, newAY.Z, a.Z)
    End Function

    ''' <summary>
    ''' Float style with the invariant culture accepts forms such as "-1.5" and "2e3" whatever the
    ''' machine locale. Empty or unparseable text yields 0, so a malformed value silently becomes 0.
    ''' </summary>
    Private Function ParseDouble(ByVal c As String) As Double
        Dim d As Double
        If Double.TryParse(c, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d) Then
            Return d
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Handles arrive as hex text and are re-emitted in the format given by StringTable, e.g. "1F"
    ''' parses to 31. Unparseable text returns 0, which converts to the string "0".
    ''' </summary>
    Private Function ParseHandle(ByVal c As String) As String
        Dim i As Long
        If Long.TryParse(c, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, i) Then
            Return i.ToString(StringTable.BU())
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Builds a DimensionStyle from one dimension-style table entry. It starts from the values of a
    ''' base style looked up by a fixed name, then overrides them from the record's group codes. It
    ''' registers the result only if no existing style has the same name, ignoring case. Finally it
    ''' fetches, colours and draws the arrow blocks for that name.
    ''' </summary>
    Public Sub ReadDimentionStyles()
        Dim dim05 As DimensionStyle = CType(CallByName(CallByName(Database, StringTable.Bu_2(), CallType.Get), StringTable.aq(), CallType.Get, StringTable.Bn()), DimensionStyle)
        Dim ds As New DimensionStyle

        ' A fresh TextStylesInfo ensures the name assignment below does not alter the base style's
        ' text style object.
        ds.TextStyle = New TextStylesInfo
        ds.DimArrow1 = dim05.DimArrow1
        ds.DimArrow2 = dim05.DimArrow2
        ds.LeaderArrow = dim05.LeaderArrow

        ds.DimLineColor = dim05.DimLineColor
        ds.ExtLineColor = dim05.ExtLineColor
        ds.MarkerType = dim05.MarkerType
        ds.ExtLineOffset = dim05.ExtLineOffset
        ds.ExtLineExtend = dim05.ExtLineExtend
        ds.CenterMarkSize = dim05.CenterMarkSize
        ds.ArrowSize = dim05.ArrowSize
        ds.DimArrow1.Name = dim05.DimArrow1.Name
        ds.DimArrow2.Name = dim05.DimArrow2.Name
        ds.TextStyle.Name = dim05.TextStyle.Name
        ds.TextColor = dim05.TextColor
        ds.TextHeight = dim05.TextHeight
        ds.DIMJUST = dim05.DIMJUST
        ds.DIMTAD = dim05.DIMTAD
        ds.TextOffset = dim05.TextOffset
        ds.DimLengthUnits = dim05.DimLengthUnits
        ds.LengthPrecision = dim05.LengthPrecision
        ds.DecimalSeparator = dim05.DecimalSeparator
        ds.DimScaleLinear = dim05.DimScaleLinear
        ds.DimAngularUnits = dim05.DimAngularUnits
        ds.AngularPrecision = dim05.AngularPrecision
        ds.DimScaleOverall = dim05.DimScaleOverall

        ' Increments a counter on Database and uses the new value as the style id, e.g. counter 4
        ' gives id 5.
        CallByName(Database, StringTable.BV(), CallType.Let, CallByName(Database, StringTable.BV(), CallType.Get) + 1)
        ds.id = CInt(CallByName(Database, StringTable.BV(), CallType.Get))
        readRecord()
        ' Everything before the first group 2 is skipped, and that value becomes the style name.
        ' The main loop then starts on this same record, which falls to Case Else.
        While _groupCode <> 2
            readRecord()
        End While
        ds.name = _currentValue

        While _groupCode <> 0
            Select Case _groupCode
                Case 40
                    ds.DimScaleOverall = ParseDouble(_currentValue)
                    ' A zero or negative overall scale would collapse the dimension, so the base
                    ' style's value is kept instead.
                    If ds.DimScaleOverall <= 0 Then
                        ds.DimScaleOverall = dim05.DimScaleOverall
                    End If
                    readRecord()
                Case 41
                    ds.ArrowSize = ParseDouble(_currentValue)
                    ' In this and the similar size checks, negative values fall back to the base
                    ' style. Zero is accepted.
                    If ds.ArrowSize < 0 Then
                        ds.ArrowSize = dim05.ArrowSize
                    End If
                    readRecord()
                Case 42
                    ds.ExtLineOffset = ParseDouble(_currentValue)
                    If ds.ExtLineOffset < 0 Then
                        ds.ExtLineOffset = dim05.ExtLineOffset
                    End If
                    readRecord()
                Case 46
                    readRecord()
                Case 45
                    readRecord()
                Case 49
                    readRecord()
                Case 74, 273
                    readRecord()
                Case 75
                    readRecord()
                Case 76
                    readRecord()
                Case 44
                    ds.ExtLineExtend = ParseDouble(_currentValue)
                    If ds.ExtLineExtend < 0 Then
                        ds.ExtLineExtend = dim05.ExtLineExtend
                    End If
                    readRecord()
                Case 140
                    ds.TextHeight = ParseDouble(_currentValue)
                    If ds.TextHeight < 0 Then
                        ds.TextHeight = dim05.TextHeight
                    End If
                    readRecord()
                Case 141
                    ds.CenterMarkSize = ParseDouble(_currentValue)
                    readRecord()
                Case 144
                    ds.DimScaleLinear = ParseDouble(_currentValue)

                    ' Unlike the other checks, a non-positive linear scale resets to 1 rather than
                    ' to the base value.
                    If ds.DimScaleLinear <= 0 Then ds.DimScaleLinear = 1
                    readRecord()
                Case 147
                    ds.TextOffset = ParseDouble(_currentValue)
                    If ds.TextOffset < 0 Then
                        ds.TextOffset = dim05.TextOffset
                    End If
                    readRecord()
                Case 176
                    Dim lnTColor As Integer = Val(_currentValue)
                    ds.DimLineColor = New AciColor(lnTColor)
                    readRecord()
                Case 177
                    Dim lnTColor As Integer = Val(_currentValue)
                    ds.ExtLineColor = New AciColor(lnTColor)
                    readRecord()
                Case 178
                    Dim lnTColor As Integer = Val(_currentValue)
                    ' ACI 0 (ByBlock) becomes 256 (ByLayer) for text colour only. Colours 176 and
                    ' 177 keep 0.
                    If lnTColor = 0 Then lnTColor = 256
                    ds.TextColor = New AciColor(lnTColor)
                    readRecord()

                Case 179
                    If ParseDouble(_currentValue) >= 0 Then
                        ' Negative precisions are ignored. CShort rounds to even, so 2.5 becomes
                        ' 2.
                        ds.AngularPrecision = CShort(ParseDouble(_currentValue))
                    End If
                    readRecord()
                Case 271
                    If ParseDouble(_currentValue) >= 0 Then
                        ds.LengthPrecision = CShort(ParseDouble(_currentValue))
                    End If
                    readRecord()
                Case 275
                    ds.DimAngularUnits = CType(ParseDouble(_currentValue), AngleUnitType)
                    readRecord()
                Case 276
                    ds.FractionalType = CType(ParseDouble(_currentValue), FractionFormatType)
                    readRecord()
                Case 277
                    ds.DimLengthUnits = CType(ParseDouble(_currentValue), LinearUnitType)
                    readRecord()
                Case 278
                    ' The separator is stored as a character code, e.g. "44" becomes ",".
                    ds.DecimalSeparator = Chr(CInt(Val(_currentValue)))
                    readRecord()
                Case 280
                    ds.DIMJUST = CInt(_currentValue)
                    readRecord()
                Case 340
                    ' Group 340 is read as a text-style key. The fixed-name style is the fallback,
                    ' replaced only when the collection reports the trimmed value as present.
                    Dim styleObj As Object = CallByName(CallByName(Database, StringTable.BS_2(), CallType.Get), StringTable.aq(), CallType.Get, StringTable.Bn())
                    If CBool(CallByName(CallByName(Database, StringTable.BS_2(), CallType.Get), StringTable.aQ_2(), CallType.Get, _currentValue.Trim())) Then
                        styleObj = CallByName(CallByName(Database, StringTable.BS_2(), CallType.Get), StringTable.aq(), CallType.Get, _currentValue.Trim())
                    End If
                    ds.TextStyle = CType(styleObj, TextStylesInfo)
                    readRecord()
                Case 371
                    ds.DimLineLineweight = Val(_currentValue)
                    readRecord()
                Case 372
                    ds.ExtLineLineweight = Val(_currentValue)
                    readRecord()
                Case Else
                    readRecord()
            End Select
        End While

        ' With no name nothing is registered, and one extra record is consumed before returning.
        If ds.name Is Nothing Then
            readRecord() : Exit Sub
        End If
        Dim IsFoundStyle As Boolean = False
        ' Styles are compared by name, ignoring case, so a duplicate leaves the existing style in
        ' place and the parsed ds is not stored. Only new names get arrow blocks created.
        For Each Item1 As DimensionStyle In CallByName(Database, StringTable.Bv_2(), CallType.Get)
            If Item1.name.ToLower = ds.name.ToLower Then
                IsFoundStyle = True : Exit For
            End If
        Next

        If IsFoundStyle = False Then
            DimentionModule.CreateDimArrows(ds.name)
            CallByName(CallByName(Database, StringTable.Bu_2(), CallType.Get), StringTable.BW_2(), CallType.Method, ds, ds.name)
        End If
        ' All three arrows are looked up under the same prefixed key, so each one resolves to the
        ' block stored for this style name.
        ds.LeaderArrow = CType(CallByName(CallByName(DocumentContext.ActiveDoc1, StringTable.BK(), CallType.Get), StringTable.az(), CallType.Get, StringTable.Bw() & ds.name), Block)
        ds.DimArrow1 = CType(CallByName(CallByName(DocumentContext.ActiveDoc1, StringTable.BK(), CallType.Get), StringTable.az(), CallType.Get, StringTable.Bw() & ds.name), Block)
        ds.DimArrow2 = CType(CallByName(CallByName(DocumentContext.ActiveDoc1, StringTable.BK(), CallType.Get), StringTable.az(), CallType.Get, StringTable.Bw() & ds.name), Block)

        ' ColorDrawing is set only around the three Draw calls, so the arrows are drawn filled
        ' with DimLineColor. It is reset afterwards.
        DocumentContext.ColorDrawing = True
        ds.LeaderArrow.colorfilled = ds.DimLineColor
        ds.DimArrow1.colorfilled = ds.DimLineColor
        ds.DimArrow2.colorfilled = ds.DimLineColor
        ds.LeaderArrow.Draw()
        ds.DimArrow1.Draw()
        ds.DimArrow2.Draw()
        ds = Nothing


        DocumentContext.ColorDrawing = False
    End Sub

End Class
