' Reads dimension subtypes, single-line text, multi-line text and attribute entities from a DXF
' stream into the drawing model. Each reader pulls group-code/value pairs through readRecord until
' group code 0 is current. The dimension readers only copy reference-point coordinates into a
' DimentionLinear supplied by the caller. The text and attribute readers gather values into
' locals, resolve a text style from the database, and build TextObj or Mtext entities whose layer,
' color, line type and weight come from a Line holding the entity's common properties; with
' BlockAktif set, the entity gets id 0 and its handle is added to _currentBlock. DecodeMtext
' strips MTEXT control codes, and GetAttachmentPoint maps DXF justification pairs to
' AttachmentPointStyle.
Imports ObjLib
Imports System.Text

Partial Public Class DxfMain


#Region "Ana Yapı"
#End Region


#Region "Read Entity"


    'DIMENSIONS
    '******************************************************************************
    Public Sub ReadEntity_Dimension_Radius(ByVal DimTaslak As DimentionLinear)
        ' Each readRecord call advances to the next group pair. The loop stops as soon as group
        ' code 0 is current and leaves that record current for whatever reads next, so no branch
        ' may skip its readRecord call or the loop would never advance.
        readRecord()
        Do Until _groupCode = 0
            Select Case _groupCode
                Case 15
                    ' Only groups 15 and 25 are kept, as the X and Y of firstreferencepoint.
                    DimTaslak.firstreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 25
                    DimTaslak.firstreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 35
                    ' Z is forced to 0 whatever value group 35 carries, so the point stays in the
                    ' XY plane.
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()
                Case 40
                    ' Group 40 is consumed without storing its value, just like any unlisted code.
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
    End Sub
    ''' <summary>
    ''' Diameter dimensions are read exactly like radius ones: groups 15 and 25 go into
    ''' firstreferencepoint, and Z is set to 0.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Diameter(ByVal DimTaslak As DimentionLinear)
        readRecord()
        Do Until _groupCode = 0
            Select Case _groupCode
                Case 15
                    DimTaslak.firstreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 25
                    DimTaslak.firstreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 35
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()
                Case 40
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Groups 13/23 and 14/24 fill the first and second reference points, and 15/25 fill
    ''' definitionPoint. Every Z group is replaced by 0.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Angular3Point(ByVal DimTaslak As DimentionLinear)
        readRecord()
        Do Until _groupCode = 0
            Select Case _groupCode
                Case 13
                    DimTaslak.firstreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    DimTaslak.firstreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()
                Case 14
                    DimTaslak.secondreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    DimTaslak.secondreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 34
                    DimTaslak.secondreferencepoint.Z = 0
                    readRecord()
                Case 15
                    DimTaslak.definitionPoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 25
                    DimTaslak.definitionPoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 35
                    DimTaslak.definitionPoint.Z = 0
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
    End Sub
    ''' <summary>
    ''' Four point pairs fill the two lines. 13/23 and 14/24 are the start and end of the first
    ''' line, and 15/25 and 16/26 are the start and end of the second. Z groups 33 to 36 are stored
    ''' as 0.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Angular2Point(ByVal DimTaslak As DimentionLinear)
        readRecord()
        Do Until _groupCode = 0
            Select Case _groupCode
                Case 13
                    DimTaslak.FirstLineStrtPt.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    DimTaslak.FirstLineStrtPt.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    DimTaslak.FirstLineStrtPt.Z = 0
                    readRecord()
                Case 14
                    DimTaslak.FirstLineEndPt.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    DimTaslak.FirstLineEndPt.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 34
                    DimTaslak.FirstLineEndPt.Z = 0
                    readRecord()
                Case 15
                    DimTaslak.SecondLineStrtPt.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 25
                    DimTaslak.SecondLineStrtPt.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 35
                    DimTaslak.SecondLineStrtPt.Z = 0
                    readRecord()
                Case 16
                    DimTaslak.SecondLineEndPt.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 26
                    DimTaslak.SecondLineEndPt.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 36
                    DimTaslak.SecondLineEndPt.Z = 0
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
    End Sub
    ''' <summary>
    ''' Groups 13/23 and 14/24 become the first and second reference points with Z zeroed. All other
    ''' groups are skipped.
    ''' </summary>
    Public Sub ReadEntity_Dimension_Ordinate(ByVal DimTaslak As DimentionLinear)
        readRecord()


        Do Until _groupCode = 0
            Select Case _groupCode
                Case 13
                    DimTaslak.firstreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 23
                    DimTaslak.firstreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 33
                    DimTaslak.firstreferencepoint.Z = 0
                    readRecord()

                Case 14
                    DimTaslak.secondreferencepoint.X = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 24
                    DimTaslak.secondreferencepoint.Y = Me.ParseDouble(_currentValue)
                    readRecord()
                Case 34
                    DimTaslak.secondreferencepoint.Z = 0
                    readRecord()

                Case Else
                    readRecord()
            End Select
        Loop
    End Sub

    'TEXT And MTEXT and ATTRIBUTE
    '******************************************************************************
    Public Sub ReadEntity_Text(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        ' These are the defaults when a group is absent: height 2.5, zero rotation, and an empty
        ' style name that later falls back to the standard style.
        Dim sTextStr As String = DocumentContext.EmptyString
        Dim Insert As Vector
        Dim TextHeight As Double = 2.5
        Dim TextRotation As New Vector(0.0R, 0.0R, 0.0R)
        Dim TextStyle As String = DocumentContext.EmptyString
        readRecord()
        While _groupCode <> 0
            Select Case _groupCode
                Case 1
                    sTextStr = _currentValue
                    ' Continue While restarts the loop after each handled group, so only the Case
                    ' Else path reaches the end of the Select.
                    readRecord() : Continue While
                Case 7
                    ' An empty style name from group 7 is replaced at once by the standard name.
                    If _currentValue = DocumentContext.EmptyString Then _currentValue = DocumentContext.StandartString
                    TextStyle = _currentValue
                    readRecord() : Continue While
                Case 10
                    Insert.X = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 20
                    Insert.Y = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 30
                    Insert.Z = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 40
                    ' A zero or negative height from group 40 is replaced by 2.5, so 0 and -1 both
                    ' give 2.5.
                    TextHeight = Me.ParseDouble(_currentValue)
                    If TextHeight <= 0 Then
                        TextHeight = 2.5
                    End If
                    readRecord() : Continue While
                Case 41
                    ' Group 41 is read past without being used.
                    readRecord() : Continue While
                Case 50
                    ' The group 50 value is stored into the rotation's Z as it is, with no unit
                    ' conversion.
                    TextRotation.Z = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case Else
                    readRecord()
            End Select
        End While

        ' This covers entities where group 7 never appeared.
        If TextStyle = DocumentContext.EmptyString Then
            TextStyle = DocumentContext.StandartString
        End If

        Dim GlID As Integer = DocumentContext.GetGlID
        Dim MyColor = Ent1._Color
        Dim MyTextStyle As TextStylesInfo = Nothing
        ' A style name missing from the collection falls back to the standard style, so
        ' MyTextStyle is taken from the collection in both branches.
        If Database.CollectionTextStyles.Exist(TextStyle) Then
            MyTextStyle = Database.CollectionTextStyles.Find(TextStyle)
        Else
            MyTextStyle = Database.CollectionTextStyles.Find(DocumentContext.StandartString)
        End If

        ' Entities inside a block get id 0 instead of the id just taken from GetGlID.
        If BlockAktif Then GlID = 0
        ' The second argument is fixed at 7, and the common drawing properties are taken from
        ' Ent1.
        Dim TxtEnt As New TextObj(Insert, 7, GlID, Ent1._Layer, MyColor, Ent1.MyLineType, Ent1._LineWeight, MyTextStyle, TextHeight, sTextStr, TextRotation, False)
        TxtEnt._LineTypeScale = Ent1._LineTypeScale
        TxtEnt.regen()
        ' Only entities inside a block have their handle recorded here, keyed by the string form
        ' of the handle's hash code.
        If BlockAktif Then _currentBlock.Objects.Add(TxtEnt.Handle, TxtEnt.Handle.GetHashCode().ToString)
        TxtEnt = Nothing
    End Sub
    Public Sub ReadEntity_MText(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        Dim sTextStr As String = DocumentContext.EmptyString
        Dim Insert As Vector
        Dim TextHeight As Double = 2.5
        Dim TextRotation As New Vector(0.0R, 0.0R, 0.0R)
        ' Width 10 and spacing factor 1 remain when groups 41 and 44 are absent.
        Dim rectangleWidth As Double = 10.0R
        Dim lineSpaceFactor As Double = 1.0R
        Dim Diraction As Vector
        ' DiractionOk becomes True only when group 31 is read. A direction given only by groups 11
        ' and 21 therefore leaves the rotation from group 50 in place.
        Dim DiractionOk As Boolean = False
        Dim TextStyle As String = DocumentContext.EmptyString
        Dim Attach As AttachmentPointStyle = AttachmentPointStyle.BottomLeft
        readRecord()
        While _groupCode <> 0
            Select Case _groupCode
                Case 1
                    sTextStr = _currentValue
                    readRecord() : Continue While
                Case 7
                    If _currentValue = DocumentContext.EmptyString Then _currentValue = DocumentContext.StandartString
                    TextStyle = _currentValue
                    readRecord() : Continue While
                Case 10
                    Insert.X = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 20
                    Insert.Y = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 30
                    Insert.Z = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 11
                    Diraction.X = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 21
                    Diraction.Y = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 31
                    Diraction.Z = Me.ParseDouble(_currentValue)
                    DiractionOk = True
                    readRecord() : Continue While
                Case 40
                    TextHeight = Me.ParseDouble(_currentValue)
                    ' MTEXT height falls back to 1 here, while ReadEntity_Text uses 2.5.
                    If TextHeight <= 0 Then
                        TextHeight = 1
                    End If
                    readRecord() : Continue While
                Case 41
                    ' The width read is widened by 5: 20 gives 25, while -8 gives -3, which the
                    ' next check replaces with 1000.
                    rectangleWidth = Me.ParseDouble(_currentValue) + 5
                    If rectangleWidth <= 0 Then
                        rectangleWidth = 1000
                    End If
                    readRecord() : Continue While
                Case 44
                    lineSpaceFactor = Me.ParseDouble(_currentValue)
                    ' A zero or negative spacing factor becomes 10.
                    If lineSpaceFactor <= 0 Then
                        lineSpaceFactor = 10
                    End If
                    readRecord() : Continue While
                Case 50
                    ' Group 50 is converted from degrees to radians, so 90 gives about 1.5708.
                    TextRotation.Z = Me.ParseDouble(_currentValue) * Math.PI / 180
                    readRecord() : Continue While

                Case 71
                    ' Val takes the leading number of the value, so "5" gives 5, which is stored
                    ' as the attachment style.
                    Attach = Val(_currentValue)
                    readRecord() : Continue While
                Case 72
                    ' Group 72 is read past without being used.
                    readRecord() : Continue While
                Case Else
                    readRecord()
            End Select
        End While
        Dim GlID As Integer = DocumentContext.GetGlID
        Dim MyColor = Ent1._Color
        If DiractionOk = True Then
            ' Atan2 gives the full angle and keeps the sign of the Y component; the rotation is in
            ' degrees, as the text's Angle.Z is drawn. For a unit direction (0,-1,0), the result is
            ' -90. It replaces the radian value taken from group 50.
            TextRotation.Z = Math.Atan2(Diraction.Y, Diraction.X) * 180 / Math.PI
        End If
        ' This covers entities where group 7 never appeared.
        If TextStyle = DocumentContext.EmptyString Then
            TextStyle = DocumentContext.StandartString
        End If
        Dim MyTextStyle As TextStylesInfo = Nothing
        If Database.CollectionTextStyles.Exist(TextStyle) Then
            MyTextStyle = Database.CollectionTextStyles.Find(TextStyle)
        Else
            MyTextStyle = Database.CollectionTextStyles.Find(DocumentContext.StandartString)
        End If
        If BlockAktif Then GlID = 0
        ' Empty MTEXT produces no entity at all.
        If sTextStr <> DocumentContext.EmptyString Then
            ' Text without SendSymbol gets width 1000, overriding any width derived from group 41.
            If Not sTextStr.Contains(DocumentContext.SendSymbol) Then rectangleWidth = 1000
            Dim TxtEnt As New Mtext(Insert, GlID, Ent1._Layer, MyColor, Ent1.MyLineType, Ent1._LineWeight, MyTextStyle, TextHeight, sTextStr, TextRotation, rectangleWidth, lineSpaceFactor, Attach)
            ' The bounding box is updated before the handle is stored in the block and before
            ' regen runs.
            TxtEnt.BBoxupdate()
            If BlockAktif Then _currentBlock.Objects.Add(TxtEnt.Handle, TxtEnt.Handle.GetHashCode().ToString)
            TxtEnt.regen()
            TxtEnt = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Turns MTEXT formatting into plain text in a single left-to-right pass. Escaped \, { and }
    ''' stay as literal characters, \~ becomes a no-break space, \U+XXXX becomes that code point,
    ''' and \P becomes a line break. The switches L, l, O, o, K, k and X are dropped. Every other
    ''' code is skipped up to its ';', except \S, whose body is kept. Bare braces are removed, so
    ''' "{\H2.5x;AB}\PC" gives "AB", a new line and "C".
    ''' </summary>
    Public Function DecodeMtext(ByVal Txt As String) As String
        Dim str As String = Txt
        '\P Yeni bir paragraf başlatır.
        'AutoCAD Dikenli işaretler \W Metin yüksekliğini ayarlar, örneğin, \W0. 5x;.
        '\F dosyası adı | b | i; b i Yazı tipi, kalın ve italik şeklinde değiştirir.
        '\H yazı tipi boyutu ayarlar, örneğin, \H3 mm yüksekliğini ayarlar, \H3x; X 3 mevcut boyutun.
        '\S istiflemek x ^ Kesir i, ya kullanılarak uygulanabilir, # ya da ( / ).
        '\T Karakter aralık ayarlar tipik izler.
        '\Q planlama eğik ayarlar.
        Dim sb As New StringBuilder()
        Dim chars As CharEnumerator = str.GetEnumerator()
        While chars.MoveNext()
            Dim ch As Char = chars.Current
            If ch = "\"c Then
                ' A trailing backslash ends the result without adding anything for it.
                If chars.MoveNext() Then
                    ch = chars.Current
                Else
                    Return sb.ToString()
                End If
                If ch = "\"c Or ch = "{"c Or ch = "}"c Then
                    sb.Append(ch)
                ElseIf ch = "~"c Then
                    sb.Append(ChrW(&HA0))
                ElseIf ch = "U"c Then
                    ' Up to five characters after U are consumed. Only the form +XXXX with four
                    ' hex digits is converted, so \U+0041 gives A. Otherwise the consumed
                    ' characters are appended as they are, without the U.
                    Dim hexSb As New StringBuilder()
                    While hexSb.Length < 5 AndAlso chars.MoveNext()
                        hexSb.Append(chars.Current)
                    End While
                    Dim code As Integer
                    If hexSb.Length = 5 AndAlso hexSb(0) = "+"c AndAlso Integer.TryParse(hexSb.ToString(1, 4), System.Globalization.NumberStyles.HexNumber, Nothing, code) Then
                        sb.Append(ChrW(code))
                    Else
                        sb.Append(hexSb.ToString())
                    End If
                ElseIf ch = "L"c Or ch = "l"c Or ch = "O"c Or ch = "o"c Or ch = "K"c Or ch = "k"c Or ch = "P"c Or ch = "X"c Then
                    ' Of these switches only P adds output. The others are single letters with no
                    ' argument, so nothing more is consumed.
                    If ch = "P"c Then
                        sb.Append(Environment.NewLine)
                    End If
                Else
                    ' Other codes consume characters through the next ';'. If no ';' follows, the
                    ' text built so far is returned.
                    Dim isStack As Boolean = ch = "S"c
                    While ch <> ";"c
                        If chars.MoveNext() Then
                            ch = chars.Current
                        Else
                            Return sb.ToString()
                        End If
                        ' For \S the characters between S and ';' are kept, so "\S1^2;" gives
                        ' "1^2" and the stack separator stays in the output.
                        If isStack AndAlso ch <> ";"c Then
                            sb.Append(ch)
                        End If
                    End While
                End If
            ElseIf Not (ch = "{"c Or ch = "}"c) Then
                sb.Append(ch)
            End If
        End While
        Return sb.ToString()
    End Function
    Public Sub ReadEntity_Attribute(ByVal Ent1 As Line, ByVal BlockAktif As Boolean)
        ' The attribute starts with the active document's standard style and justification 0.
        ' Group 7 replaces the style only when that name exists in the collection.
        Dim TempAttStruct As New AttributeStructure
        TempAttStruct.TextStyle = CType(DocumentContext.ActiveDoc1.CollectionTextStyles.Find(DocumentContext.StandartString), TextStylesInfo)
        TempAttStruct.TextJustification = 0
        Dim FieldLength As Integer
        Dim VerticalJustification As Integer
        Dim HorizontalJustification As Integer
        readRecord()
        While _groupCode <> 0
            Select Case _groupCode
                Case 1
                    TempAttStruct.DefaultValue = _currentValue
                    readRecord() : Continue While
                Case 2
                    ' The name's characters are turned back into bytes with the system default
                    ' encoding and then read again as UTF-8.
                    TempAttStruct.Name = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(_currentValue.ToString))
                    readRecord() : Continue While
                Case 3
                    TempAttStruct.Promt = _currentValue
                    readRecord() : Continue While
                Case 10
                    TempAttStruct.InsertPt.X = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 20
                    TempAttStruct.InsertPt.Y = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 30
                    TempAttStruct.InsertPt.Z = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 40
                    TempAttStruct.TextHeight = Me.ParseDouble(_currentValue)
                    ' Zero or negative heights become 2.5, as for single-line text.
                    If TempAttStruct.TextHeight <= 0 Then
                        TempAttStruct.TextHeight = 2.5
                    End If
                    readRecord() : Continue While
                Case 50
                    TempAttStruct.TextRotation = Me.ParseDouble(_currentValue)
                    readRecord() : Continue While
                Case 7
                    If DocumentContext.ActiveDoc1.CollectionTextStyles.Exist(_currentValue) Then
                        TempAttStruct.TextStyle = CType(DocumentContext.ActiveDoc1.CollectionTextStyles.Find(_currentValue), TextStylesInfo)
                    End If
                    readRecord() : Continue While
                Case 70
                    ' Int truncates the value and the result is tested flag by flag. Flags can
                    ' only switch properties on, never off.
                    Dim af As AttributeFlag = 0 Or Int(_currentValue)
                    If af.HasFlag(AttributeFlag.Invisible) Then TempAttStruct.Invisible = True
                    If af.HasFlag(AttributeFlag.Constant) Then TempAttStruct.Constant = True
                    If af.HasFlag(AttributeFlag.Verify) Then TempAttStruct.Verify = True
                    readRecord() : Continue While
                Case 72
                    HorizontalJustification = CInt(_currentValue)
                    readRecord() : Continue While
                Case 73
                    FieldLength = CInt(_currentValue)
                    readRecord() : Continue While
                Case 74
                    VerticalJustification = CInt(_currentValue)
                    readRecord() : Continue While
                Case Else
                    readRecord()

            End Select
        End While
        ' The group 72 value is passed as the first argument and the group 74 value as the second.
        TempAttStruct.TextJustification = CStr(Me.GetAttachmentPoint(HorizontalJustification, VerticalJustification))
        Dim GlID As Integer = DocumentContext.GetGlID
        Dim MyColor = Ent1._Color
        ' Names that CheckName reports as not yet known are registered in the usable list, typed
        ' as String.
        If Database.mDxflib.CheckName(TempAttStruct.Name) = False Then
            TempAttStruct.TypeValue = GetType(String)
            Database.mDxflib.AddToUsableList(TempAttStruct, TempAttStruct.Name)
        End If
        ' The displayed text is the attribute name, not its default value. The style is the
        ' database's standard entry rather than TempAttStruct.TextStyle. The height is narrowed to
        ' Single, and the rotation goes into the vector's Z.
        Dim SingleTextEnt As TextObj = New TextObj(TempAttStruct.InsertPt, 0, GlID, Ent1._Layer, MyColor, Ent1.MyLineType, Ent1._LineWeight, CType(Database.TextStyles(DocumentContext.StandartString), TextStylesInfo), CSng(TempAttStruct.TextHeight), TempAttStruct.Name, New Vector(0, 0, TempAttStruct.TextRotation), False)
        SingleTextEnt.AttributeName = TempAttStruct.Name
        SingleTextEnt._LineTypeScale = Ent1._LineTypeScale
        SingleTextEnt.regen()
        ' As with the other readers, only block members have their handle recorded here.
        If BlockAktif Then _currentBlock.Objects.Add(SingleTextEnt.Handle, SingleTextEnt.Handle.GetHashCode().ToString)
        SingleTextEnt = Nothing
        TempAttStruct = Nothing
    End Sub
    ''' <summary>
    ''' Maps the DXF pair (horizontal, vertical) to a style number. Vertical 3, 2 and 1 select the
    ''' top, middle and bottom rows, and horizontal 0, 1 and 2 select left, center and right, so
    ''' (1,2) gives 5 and (2,1) gives 9. The pair (0,0) gives 0. Any other pair, such as (3,1),
    ''' leaves the local at its default of 0.
    ''' </summary>
    Private Function GetAttachmentPoint(ByVal HorizontalAlgn As Integer, ByVal VerticalAlgn As Integer) As AttachmentPointStyle
        Dim AttachAing As AttachmentPointStyle
        'TopLeft = 1
        'TopCenter = 2
        'TopRight = 3
        'MiddleLeft = 4
        'MiddleCenter = 5
        'MiddleRight = 6
        'BottomLeft = 7
        'BottomCenter = 8
        'BottomRight = 9
        If HorizontalAlgn = 0 AndAlso VerticalAlgn = 3 Then 'TopLeft
            AttachAing = 1
        ElseIf HorizontalAlgn = 1 AndAlso VerticalAlgn = 3 Then
            AttachAing = 2
        ElseIf HorizontalAlgn = 2 AndAlso VerticalAlgn = 3 Then
            AttachAing = 3

        ElseIf HorizontalAlgn = 0 AndAlso VerticalAlgn = 2 Then
            AttachAing = 4
        ElseIf HorizontalAlgn = 1 AndAlso VerticalAlgn = 2 Then
            AttachAing = 5
        ElseIf HorizontalAlgn = 2 AndAlso VerticalAlgn = 2 Then
            AttachAing = 6

        ElseIf HorizontalAlgn = 0 AndAlso VerticalAlgn = 1 Then
            AttachAing = 7
        ElseIf HorizontalAlgn = 1 AndAlso VerticalAlgn = 1 Then
            AttachAing = 8
        ElseIf HorizontalAlgn = 2 AndAlso VerticalAlgn = 1 Then
            AttachAing = 9


        ElseIf HorizontalAlgn = 0 AndAlso VerticalAlgn = 0 Then
            AttachAing = 0
        End If

        ' This check runs after the If chain. It is the only place the vertical-0 cases are set:
        ' horizontal 1 gives 2 and horizontal 2 gives 3, which are the top-row values.
        If HorizontalAlgn = 1 AndAlso VerticalAlgn = 0 Then
            AttachAing = 2
        ElseIf HorizontalAlgn = 2 AndAlso VerticalAlgn = 0 Then
            AttachAing = 3
        End If

        Return AttachAing
    End Function

#End Region


End Class
