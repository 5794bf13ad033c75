' Writes the line type, layer, dimension style, view, UCS and text style symbol tables of a DXF
' file to a StreamWriter, one value per line, with each group code line followed by its value
' line. Each method writes a table header with a fixed table handle taken from StringTable and
' then one record per item from _document, and all of them, except the dimension style method,
' close with the StrTableStart and StrTableEnd pair. Every record handle comes from NextHandle, so
' the order in which a caller runs these methods decides which handles each table receives.
' Numeric values from the model pass through Replace with StrDegisti and StrDegisecek before they
' are written.
Imports ObjLib
Imports CadTools

Partial Public Class DxfSave2007
    ''' <summary>
    ''' Writes the line type table: a header whose count is the fixed StrLinetypeCount rather than a
    ''' value taken from the collection, then three fixed records, then one record per remaining
    ''' entry of linetypeTablesi.
    ''' </summary>
    Public Sub dxfsaveClasses_LTYPE(ByVal file As System.IO.StreamWriter)
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrLinetypeTable)
        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(StringTable.StrLinetypeTableHandle)
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrLinetypeCount)

        ' The first fixed record, named StrLinetypeName1, has a blank description, zero segments
        ' and a zero pattern length. The second record repeats the same layout with
        ' StrLinetypeName2.
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrLinetypeTable)
        file.WriteLine(StringTable.StrHandleCode)
        ' Each record, fixed or taken from the model, calls NextHandle once, so the three fixed
        ' records receive this table's first three handles, in order, before any model line type
        ' does.
        file.WriteLine(NextHandle())
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrLinetypeTableHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableRecordClass)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrLinetypeRecordClass)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrLinetypeName1)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrDescriptionCode)
        file.WriteLine(StringTable.StrBlank)
        file.WriteLine(StringTable.StrAlignmentCode)
        file.WriteLine(StringTable.StrAlignmentValue)
        file.WriteLine(StringTable.StrSegmentCountCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrPatternLengthCode)
        file.WriteLine(StringTable.StrZeroLength)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrLinetypeTable)
        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(NextHandle())
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrLinetypeTableHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableRecordClass)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrLinetypeRecordClass)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrLinetypeName2)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrDescriptionCode)
        file.WriteLine(StringTable.StrBlank)
        file.WriteLine(StringTable.StrAlignmentCode)
        file.WriteLine(StringTable.StrAlignmentValue)
        file.WriteLine(StringTable.StrSegmentCountCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrPatternLengthCode)
        file.WriteLine(StringTable.StrZeroLength)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrLinetypeTable)
        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(NextHandle())
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrLinetypeTableHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableRecordClass)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrLinetypeRecordClass)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrLinetypeName3)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrDescriptionCode)
        ' Of the three fixed records, only the third carries a description,
        ' StrLinetypeDescription3; the other two write StrBlank.
        file.WriteLine(StringTable.StrLinetypeDescription3)
        file.WriteLine(StringTable.StrAlignmentCode)
        file.WriteLine(StringTable.StrAlignmentValue)
        file.WriteLine(StringTable.StrSegmentCountCode)
        file.WriteLine(StringTable.StrZeroFlag)
        file.WriteLine(StringTable.StrPatternLengthCode)
        file.WriteLine(StringTable.StrZeroLength)

        Dim cizgimodel As CizgiTipi
        Dim cizgiTipiDegeri As String

        Dim dsg As Object

        ' The loop starts at index 4, so the loop never writes the first three entries of
        ' linetypeTablesi; if Count is below 4, the body never runs. Because dsg is declared as
        ' Object, both the counter and the index used on the next line are late-bound.
        For dsg = 4 To _document.linetypeTablesi.Count
            cizgimodel = _document.linetypeTablesi(dsg)
            cizgiTipiDegeri = StringTable.StrBlank
            If Not cizgimodel.segments Is Nothing Then
                For joi As Integer = 1 To cizgimodel.segments.Count
                    Dim parametritr As CizgiTipiSegType = cizgimodel.segments(joi)

                    If joi <> cizgimodel.segments.Count Then
                        If parametritr.type = 0 Then
                            cizgiTipiDegeri &= Replace(Trim(parametritr.Deger), StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineMid
                        Else
                            cizgiTipiDegeri &= StringTable.StrLongLineVirgulveTirnak & parametritr.degerStr & StringTable.StrLongLineVirgulveDes & parametritr.TextStyle.Name & StringTable.StrLongLineVirgulveS & Replace(parametritr.TextHeight.ToString, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulva & Replace(parametritr.TextRotation, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulvb & Replace(parametritr.TextOffsetX, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulvc & Replace(parametritr.TextOffsetY, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulom
                        End If
                    Else
                        If parametritr.type = 0 Then
                            cizgiTipiDegeri &= Replace(Trim(parametritr.Deger), StringTable.StrDegisti, StringTable.StrDegisecek)
                        Else
                            cizgiTipiDegeri &= StringTable.StrLongLineVirgulveTirnak & parametritr.degerStr & StringTable.StrLongLineVirgulveDes & parametritr.TextStyle.Name & StringTable.StrLongLineVirgulveS & Replace(parametritr.TextHeight.ToString, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulva & Replace(parametritr.TextRotation, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulvb & Replace(parametritr.TextOffsetX, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineVirgulvc & Replace(parametritr.TextOffsetY, StringTable.StrDegisti, StringTable.StrDegisecek) & StringTable.StrLongLineEnd
                        End If
                    End If

                Next
            End If
            If cizgiTipiDegeri = StringTable.StrBlank Then
                cizgiTipiDegeri = StringTable.StrLongLineEmpty
            End If
            ' Every model line type record has the same owner handle and subclass markers as the
            ' fixed records above, so all records point back to StrLinetypeTableHandle.
            file.WriteLine(StringTable.StrTableStart)
            file.WriteLine(StringTable.StrLinetypeTable)
            file.WriteLine(StringTable.StrHandleCode)
            file.WriteLine(NextHandle())
            file.WriteLine(StringTable.StrOwnerCode)
            file.WriteLine(StringTable.StrLinetypeTableHandle)
            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrSymbolTableRecordClass)
            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrLinetypeRecordClass)
            file.WriteLine(StringTable.StrSymbolTableName)
            ' The name and description come straight from the model object and are written without
            ' any substitution.
            file.WriteLine(cizgimodel.name)
            file.WriteLine(StringTable.StrFlagsCode)
            file.WriteLine(StringTable.StrZeroFlag)
            file.WriteLine(StringTable.StrDescriptionCode)
            file.WriteLine(cizgimodel.description)
            file.WriteLine(StringTable.StrAlignmentCode)
            file.WriteLine(StringTable.StrAlignmentValue)
            file.WriteLine(StringTable.StrSegmentCountCode)
            ' A segments value of Nothing gives a count of 0. Three
            ' segments give StrNumberPrefix followed by "3". The loop below walks the same
            ' collection, so the number of length and type pairs always equals this count.
            file.WriteLine(StringTable.StrNumberPrefix & If(cizgimodel.segments Is Nothing, 0, cizgimodel.segments.Count))
            file.WriteLine(StringTable.StrPatternLengthCode)
            ' The total pattern length comes from the Lenght property and goes through the same
            ' Replace as the other numbers.
            file.WriteLine(Replace(cizgimodel.Lenght.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))
            ' Each segment writes a dash length pair holding its Deger value and an element type
            ' pair. Element type is always StrZeroFlag here, whatever the segment's own type field
            ' holds.
            If Not cizgimodel.segments Is Nothing Then
                For Each cizgi As CizgiTipiSegType In cizgimodel.segments
                    file.WriteLine(StringTable.StrDashLengthCode)
                    file.WriteLine(Replace(cizgi.Deger.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))
                    file.WriteLine(StringTable.StrElementTypeCode)
                    file.WriteLine(StringTable.StrZeroFlag)
                Next
            End If

        Next
        ' These two lines close the line type table once every model record has been written.
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTableEnd)
    End Sub
    ''' <summary>
    ''' Writes the layer table. The header and each layer record carry an application group that
    ''' points to an extension dictionary, placed between the handle and the owner.
    ''' </summary>
    Public Sub dxfsaveClasses_LAYER(ByVal file As System.IO.StreamWriter)
        'katmanlar basladi
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrLayerTable)
        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(StringTable.StrLayerTableHandle)

        file.WriteLine(StringTable.StrAppGroupCode)
        file.WriteLine(StringTable.StrXDictionaryStart)
        file.WriteLine(StringTable.StrXDictionaryCode)
        file.WriteLine(StringTable.StrXDictionaryHandle)
        file.WriteLine(StringTable.StrAppGroupCode)
        file.WriteLine(StringTable.StrAppGroupEnd)

        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrFlagsCode)
        ' The count is taken from the same layerTablesi collection that the loop below walks, so
        ' it matches the number of records written.
        file.WriteLine(StringTable.StrNumberPrefix & _document.[get].layerTablesi.Count)


        'document DXF'ine gore katmanlar eklendi
        Dim katman As ObjLib.Layers

        For Each katman In _document.[get].layerTablesi
            file.WriteLine(StringTable.StrTableStart)
            file.WriteLine(StringTable.StrLayerTable)
            file.WriteLine(StringTable.StrHandleCode)
            ' Each layer calls NextHandle twice, once for its own record and once for its
            ' extension dictionary reference. N layers therefore advance the handle counter 2N
            ' times.
            file.WriteLine(NextHandle())

            file.WriteLine(StringTable.StrAppGroupCode)
            file.WriteLine(StringTable.StrXDictionaryStart)
            file.WriteLine(StringTable.StrXDictionaryCode)
            file.WriteLine(NextHandle())
            file.WriteLine(StringTable.StrAppGroupCode)
            file.WriteLine(StringTable.StrAppGroupEnd)

            file.WriteLine(StringTable.StrOwnerCode)
            file.WriteLine(StringTable.StrLayerTableHandle)
            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrSymbolTableRecordClass)
            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrLayerRecordClass)

            file.WriteLine(StringTable.StrSymbolTableName)
            file.WriteLine(katman.Name.ToString)
            file.WriteLine(StringTable.StrFlagsCode)
            file.WriteLine(StringTable.StrZeroFlag)
            file.WriteLine(StringTable.StrColorCode)

            ' The colour index and the lineweight are written as plain integers through CInt, so
            ' they skip the Replace that the decimal values elsewhere go through.
            file.WriteLine(CInt(katman.color.Index))

            file.WriteLine(StringTable.StrLinetypeNameCode)
            ' The layer's line type is written by name. It is not a handle, so the name has to
            ' match a record written by the line type method.
            file.WriteLine(katman.LineType.name)

            file.WriteLine(StringTable.StrLineweightCode)

            file.WriteLine(CInt(katman._LineWeight))

            file.WriteLine(StringTable.StrPlotStyleCode)
            ' Every layer gets the same fixed plot style handle, StrPlotStyleHandle.
            file.WriteLine(StringTable.StrPlotStyleHandle)

            ' Only the layer whose name equals StrDiskKatman gets the extra plot flag pair, set to
            ' zero. All other layers omit that pair.
            If katman.Name = StringTable.StrDiskKatman Then
                file.WriteLine(StringTable.StrPlotFlagCode)
                file.WriteLine(StringTable.StrZeroFlag)
            End If
        Next
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTableEnd)
    End Sub
    ''' <summary>
    ''' Writes the dimension style table: a header, a fixed record named StrStandardName, and then
    ''' one record for each other style returned by GWBDIMSTYLETablosunuGetir.
    ''' </summary>
    Public Sub dxfsaveClasses_DIMSTYLE(ByVal file As System.IO.StreamWriter)
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrLayerTableHandle)
        file.WriteLine(StringTable.StrDimStyleTable)
        file.WriteLine(StringTable.StrHandleCode)

        ' The table handle is taken from NextHandle once and kept. It is written as the table's
        ' own handle and again as the owner of every style record, which ties the records to this
        ' table.
        Dim mgdHandleHexaValue = NextHandle()

        file.WriteLine(mgdHandleHexaValue)

        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrDimFlagsCode)
        file.WriteLine(StringTable.StrStyleTableHandle)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrDimStyleTableClass)
        file.WriteLine(StringTable.StrDimStyleCountCode)
        file.WriteLine(StringTable.StrLayerTableHandle)
        file.WriteLine(StringTable.StrHardPointerCode)
        file.WriteLine(StringTable.StrDimStyleHandle1)
        file.WriteLine(StringTable.StrHardPointerCode)
        file.WriteLine(StringTable.StrDimStyleHandle2)

        ' The standard record uses the fixed StrStandardDimStyleHandle instead of a new handle, so
        ' writing it consumes none from the counter.
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrDimStyleTable)
        file.WriteLine(StringTable.StrDimStyleHandleCode)
        file.WriteLine(StringTable.StrStandardDimStyleHandle)
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(mgdHandleHexaValue)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableRecordClass)
        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrDimStyleRecordClass)
        file.WriteLine(StringTable.StrLayerTableHandle)
        file.WriteLine(StringTable.StrStandardName)
        file.WriteLine(StringTable.StrDimFlagsCode)
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrHardPointerCode)
        file.WriteLine(StringTable.StrStandardName)

        Dim stM As DimensionStyle
        ' Calling GWBDIMSTYLETablosunuGetir inside For Each evaluates it once to get the
        ' collection that is walked.
        For Each stM In _document.GWBDIMSTYLETablosunuGetir
            ' The style named StrStandardName is skipped because the fixed record above has
            ' already written it. Any other name, duplicates included, gets its own record and a
            ' new handle.
            If stM.name <> StringTable.StrStandardName Then
                file.WriteLine(StringTable.StrOwnerHandle)
                file.WriteLine(StringTable.StrDimStyleTable)
                file.WriteLine(StringTable.StrDimStyleHandleCode)
                file.WriteLine(NextHandle())
                file.WriteLine(StringTable.StrOwnerCode)
                file.WriteLine(mgdHandleHexaValue)
                file.WriteLine(StringTable.StrSubclassCode)
                file.WriteLine(StringTable.StrSymbolTableRecordClass)
                file.WriteLine(StringTable.StrSubclassCode)
                file.WriteLine(StringTable.StrDimStyleRecordClass)
                file.WriteLine(StringTable.StrLayerTableHandle)
                file.WriteLine(stM.name)
                file.WriteLine(StringTable.StrDimFlagsCode)
                file.WriteLine(StringTable.StrOwnerHandle)

                file.WriteLine(StringTable.StrDimScaleCode)
                ' Each dimension value is written with ToString and then passed through Replace.
                ' For example, a DimScaleOverall of 1.5 is written as its ToString text after the
                ' StrDegisti to StrDegisecek substitution.
                file.WriteLine(Replace(stM.DimScaleOverall.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrArrowSizeCode)
                file.WriteLine(Replace(stM.ArrowSize.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrExtLineOffsetCode)
                file.WriteLine(Replace(stM.ExtLineOffset.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrBaseLineSpacingCode)
                file.WriteLine(Replace(stM.BaseLineSpacing.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrExtLineExtendCode)
                file.WriteLine(Replace(stM.ExtLineExtend.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrRoundoffCode)
                file.WriteLine(Replace(stM.DimRoundoff.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrExtLineExtend2Code)
                file.WriteLine(Replace(stM.ExtLineExtend.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrTextHeightCode)
                file.WriteLine(Replace(stM.TextHeight.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrCenterMarkCode)
                file.WriteLine(Replace(stM.CenterMarkSize.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrLinearScaleCode)
                file.WriteLine(Replace(stM.DimScaleLinear.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                file.WriteLine(StringTable.StrTextOffsetCode)
                file.WriteLine(Replace(stM.TextOffset.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

                ' Each style record ends with a hard pointer pair whose value is StrStandardName,
                ' the same closing pair the fixed standard record uses.
                file.WriteLine(StringTable.StrHardPointerCode)
                file.WriteLine(StringTable.StrStandardName)

            End If
        Next

        ' The table is closed with StrOwnerHandle followed by StrTableEnd.
        file.WriteLine(StringTable.StrOwnerHandle)
        file.WriteLine(StringTable.StrTableEnd)

    End Sub
    ''' <summary>
    ''' Writes an empty view table: a header with the fixed StrViewTableHandle and a zero entry
    ''' count, closed straight away with no records.
    ''' </summary>
    Public Sub dxfsaveClasses_VIEV(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrViewTable)

        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(StringTable.StrViewTableHandle)
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)

        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrZeroFlag)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTableEnd)
    End Sub
    ''' <summary>
    ''' Writes an empty UCS table with the same layout as the view table, differing only in its
    ''' table name and fixed handle.
    ''' </summary>
    Public Sub dxfsaveClasses_UCS(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrUcsTable)

        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(StringTable.StrUcsTableHandle)
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)

        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrZeroFlag)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTableEnd)
    End Sub
    ''' <summary>
    ''' Writes the text style table with one record per TextStylesInfo in fontParentlari. The
    ''' header's flag value is StrBackwardFlag rather than a count taken from the collection.
    ''' </summary>
    Public Sub dxfsaveClasses_STYLE(ByVal file As System.IO.StreamWriter)

        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTable)
        file.WriteLine(StringTable.StrSymbolTableName)
        file.WriteLine(StringTable.StrStyleTable)

        file.WriteLine(StringTable.StrHandleCode)
        file.WriteLine(StringTable.StrStyleTableHandle)
        file.WriteLine(StringTable.StrOwnerCode)
        file.WriteLine(StringTable.StrOwnerHandle)

        file.WriteLine(StringTable.StrSubclassCode)
        file.WriteLine(StringTable.StrSymbolTableClass)
        file.WriteLine(StringTable.StrFlagsCode)
        file.WriteLine(StringTable.StrBackwardFlag)

        For Each stil As TextStylesInfo In _document.fontParentlari
            file.WriteLine(StringTable.StrTableStart)
            file.WriteLine(StringTable.StrStyleTable)

            file.WriteLine(StringTable.StrHandleCode)
            ' Each text style calls NextHandle once and uses StrStyleTableHandle as its owner.
            file.WriteLine(NextHandle())

            file.WriteLine(StringTable.StrOwnerCode)
            file.WriteLine(StringTable.StrStyleTableHandle)

            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrSymbolTableRecordClass)
            file.WriteLine(StringTable.StrSubclassCode)
            file.WriteLine(StringTable.StrStyleRecordClass)

            file.WriteLine(StringTable.StrSymbolTableName)
            file.WriteLine(stil.Name)

            file.WriteLine(StringTable.StrFlagsCode)
            file.WriteLine(StringTable.StrZeroFlag)

            file.WriteLine(StringTable.StrPatternLengthCode)
            ' Every style gets a zero fixed height, the fixed StrWidthFactor and a zero last
            ' height. Only the oblique angle, the generation flag and the font name come from the
            ' model.
            file.WriteLine(StringTable.StrZeroLength)

            file.WriteLine(StringTable.StrWidthFactorCode)
            file.WriteLine(StringTable.StrWidthFactor)

            file.WriteLine(StringTable.StrObliqueCode)
            file.WriteLine(Replace(stil.obliqueAngle.ToString, StringTable.StrDegisti, StringTable.StrDegisecek))

            file.WriteLine(StringTable.StrGenerationCode)
            ' isBackward is tested first, so a style that is both backward and upside down gets
            ' only StrBackwardFlag. A style that is neither gets StrZeroFlag.
            If stil.isBackward = True Then
                file.WriteLine(StringTable.StrBackwardFlag)
            ElseIf stil.isUpsideDown = True Then
                file.WriteLine(StringTable.StrUpsideDownFlag)
            Else
                file.WriteLine(StringTable.StrZeroFlag)
            End If

            file.WriteLine(StringTable.StrLastHeightCode)
            file.WriteLine(StringTable.StrZeroLength)

            file.WriteLine(StringTable.StrDescriptionCode)

            ' A font name equal to StrDefaultFontName or StrStandardName is written as
            ' StrDefaultFont. Any other name is written with StrFontExtension appended; for
            ' example, a FontName of "romans" becomes "romans" followed by that extension.
            Select Case stil.FontName
                Case StringTable.StrDefaultFontName, StringTable.StrStandardName
                    file.WriteLine(StringTable.StrDefaultFont)

                Case Else
                    file.WriteLine(stil.FontName & StringTable.StrFontExtension)
            End Select

            ' The big font name is always written as StrBlank.
            file.WriteLine(StringTable.StrBigFontCode)
            file.WriteLine(StringTable.StrBlank)

        Next stil

        ' These two lines close the text style table after the last style record.
        file.WriteLine(StringTable.StrTableStart)
        file.WriteLine(StringTable.StrTableEnd)
    End Sub

End Class
