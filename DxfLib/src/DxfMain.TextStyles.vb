' Reads one text-style entry from the DXF group-code stream and either updates the matching entry
' in Database.CollectionTextStyles or adds a new one. It moves through the stream with readRecord,
' which sets _groupCode and _currentValue. It first skips ahead to the record holding the style
' name. It then consumes records until group code 0, returning with that record current. Font
' names are mapped and looked up in DocumentContext.FontCollections, falling back to the entry
' keyed by StringTable.Bn().
Imports CadTools
Imports ObjLib


Partial Public Class DxfMain

#Region "Methods"


    Public Sub ReadTextStyle()

        Dim styleName As String = Nothing
        Dim fontName As String = Nothing
        Dim height As Double = 0
        Dim widthFactor As Double = 0
        Dim obliqueAngle As Double = 0



        ' The record current on entry is discarded; every record before the first whose group code
        ' equals StringTable.aO() is skipped, and that record's value becomes the style name.
        readRecord()
        Do Until _groupCode = StringTable.aO()
            readRecord()
        Loop


        styleName = _currentValue


        ' Each Case calls readRecord after using its value, so each pass advances one record; a
        ' branch without that call would loop forever on the same record.
        readRecord()
        Do Until _groupCode = 0
            Select Case _groupCode
                Case 3
                    fontName = _currentValue
                    ' A trailing four-character suffix matching either StringTable value is
                    ' removed, compared case-insensitively; a 10-character match keeps its first 6
                    ' characters.
                    If LCase(Right(fontName, 4)) = StringTable.BX_2() Or LCase(Right(fontName, 4)) = StringTable.Bx_3() Then
                        fontName = Left(fontName, Len(fontName) - 4)
                    End If
                    readRecord()
                Case 4
                    Dim bigFontName As String = _currentValue
                    readRecord()
                Case 70
                    Dim flags As Integer = _currentValue
                    readRecord()
                Case 71
                    Select Case CInt(_currentValue)
                        Case 6, 2
                        Case Else
                    End Select
                    readRecord()
                Case 40
                    height = ParseDouble(_currentValue)
                    ' Zero or negative heights are stored as 0, so -2.5 becomes 0.
                    If (height <= 0) Then
                        height = 0
                    End If
                    readRecord()
                Case 41
                    widthFactor = ParseDouble(_currentValue)
                    ' Values outside 0.01 to 100 reset to 1: 0.005 becomes 1, while 100 is kept.
                    If (widthFactor < 0.01 OrElse widthFactor > 100) Then
                        widthFactor = 1
                    End If
                    readRecord()
                Case 50
                    obliqueAngle = ParseDouble(_currentValue)
                    ' Angles beyond ±85 reset to 0: 90 becomes 0, -85 is kept.
                    If (obliqueAngle < -85 OrElse obliqueAngle > 85) Then
                        obliqueAngle = 0
                    End If
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
        ' A style is stored only when both a name and a font were read; otherwise the records are
        ' consumed and nothing changes.
        If (Not String.IsNullOrEmpty(styleName)) And (Not String.IsNullOrEmpty(fontName)) Then

            ' The collection is queried through a late-bound member whose name comes from
            ' StringTable; a true result updates the existing entry in place instead of adding
            ' one.
            If CallByName(Database.CollectionTextStyles, StringTable.aQ_2(), CallType.Get, styleName) Then

                Dim oTextStyleInF As ObjLib.TextStylesInfo = CType(CallByName(Database.CollectionTextStyles, StringTable.aq(), CallType.Get, styleName), ObjLib.TextStylesInfo)
                With oTextStyleInF
                    .Name = styleName
                    .FontName = fontName
                    ' FontName keeps the name as read; only the local copy is mapped below for the
                    ' font lookup.
                    .FontSize = height
                    Select Case fontName
                        Case StringTable.BY_2()
                            fontName = StringTable.Bn()
                        Case StringTable.By_3()
                            fontName = StringTable.Bn()
                        Case StringTable.BZ_4()
                            fontName = StringTable.Bz()
                    End Select
                    ' Every name except StringTable.Bn() gets StringTable.bA() appended before the
                    ' lookup.
                    If fontName <> StringTable.Bn() Then
                        fontName = fontName & StringTable.bA()
                    End If

                    If DocumentContext.FontCollections.Contains(fontName) Then
                        .AlnoRenFont.Fontlar = DocumentContext.FontCollections(fontName).Fontlar
                    End If

                    ' If no font was found, the Bn() entry's Fontlar and name are used, so that
                    ' entry must exist in FontCollections.
                    If .AlnoRenFont.Fontlar Is Nothing Then
                        .AlnoRenFont.Fontlar = DocumentContext.FontCollections(StringTable.Bn()).Fontlar
                        .FontName = StringTable.Bn()
                    End If
                End With

            Else
                Dim oTextStyleInF As ObjLib.TextStylesInfo = New ObjLib.TextStylesInfo
                With oTextStyleInF
                    .Name = styleName
                    .FontName = fontName
                    .FontSize = height
                    Select Case fontName
                        Case StringTable.BY_2()
                            fontName = StringTable.Bn()
                        Case StringTable.By_3()
                            fontName = StringTable.Bn()
                        Case StringTable.bB()
                            fontName = StringTable.Bz()
                    End Select

                    If fontName <> StringTable.Bn() Then
                        fontName = fontName & StringTable.bA()
                    End If

                    If DocumentContext.FontCollections.Contains(fontName) Then
                        .AlnoRenFont.Fontlar = DocumentContext.FontCollections(fontName).Fontlar
                    End If

                    If .AlnoRenFont.Fontlar Is Nothing Then
                        .AlnoRenFont.Fontlar = DocumentContext.FontCollections(StringTable.Bn()).Fontlar
                        .FontName = StringTable.Bn()
                    End If
                End With

                ' The style name is the collection key, matching the lookup at the top of this
                ' branch.
                Database.CollectionTextStyles.Add(oTextStyleInF, styleName)
                oTextStyleInF = Nothing
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Groups an image file name, a name and three integer sizes; being a Structure, it is copied
    ''' on assignment.
    ''' </summary>
    Public Structure imagedef
        Public fileName As String
        Public name As String
        Public width As Integer
        Public factor As Integer
        Public height As Integer
    End Structure

End Class
