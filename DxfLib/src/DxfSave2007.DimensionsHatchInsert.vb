' Writes DXF entity records to a StreamWriter for diametric, ordinate and aligned dimensions,
' hatches, raster images and block inserts, each as a run of paired lines: a group-code line, then
' its value line. Every method casts the generic entity to its concrete type and reads an offset
' vector from the active document through the property named by OffsetVar, but only when IsDirty
' is False. That offset is added to coordinates before they are written. Numbers go through
' ToString and then Replace(DxfPDS, DxfAmerican), so the decimal separator in the file does not
' follow the current culture. The hatch, image and insert writers call dxfSaveEntities_common
' first, while the three dimension writers begin straight at their subclass marker. Option Strict
' Off is what allows the implicit entity casts and the late-bound CallByName result to be assigned
' to typed variables.
Option Strict Off
Option Explicit On
Imports System.IO
Imports StringTable

Partial Public Class DxfSave2007

    ''' <summary>
    ''' Writes a diametric dimension as the generic dimension subclass, then the diameter subclass,
    ''' then a fixed extended-data block. The dimension line is placed from the two reference points
    ''' and the text position.
    ''' </summary>
    Public Sub dxfsaveEntities_DIMENSION_DIAMETRIC(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)

        ' The implicit narrowing cast relies on Option Strict Off. An Ent1 that is not a
        ' DimentionDiameter raises InvalidCastException here, before anything is written.
        Dim DIMATob As ObjLib.DimentionDiameter = Ent1

        Dim OffsetVec As New ObjLib.Vector
        Dim CenterreferencepointOriginal As ObjLib.Vector

        Dim CenterreferencepointOriginalDirection As ObjLib.Vector
        Dim CenterreferencepointOriginalLenght As Double
        Dim CenterreferencepointPoint As ObjLib.Vector


        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then
            ' CallByName reads, late bound, the property whose name is held in OffsetVar on the
            ' active document. When IsDirty is True, the vector created by New is used unchanged.
            OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        End If
        '####### ------------------- END VARIABLE OFF--SET ---------- ######


        CenterreferencepointOriginal = DIMATob.firstreferencepoint - DIMATob.secondreferencepoint
        ' Length and direction come from the same difference vector. Multiplied back together,
        ' they rebuild that difference, provided norm yields a unit vector.
        CenterreferencepointOriginalLenght = CenterreferencepointOriginal.Lenght
        CenterreferencepointOriginalDirection = CenterreferencepointOriginal.norm

        ' This extends past the first point by the first-minus-second difference. For example,
        ' first (10,0) and second (0,0) give a difference of (10,0) and a point of (20,0), which
        ' is written as the definition point.
        CenterreferencepointPoint = DIMATob.firstreferencepoint + (CenterreferencepointOriginalDirection * CenterreferencepointOriginalLenght)


        '##### ENTITY Diameter to be defined as generic dimension 
        file.WriteLine(Ehcap100)
        file.WriteLine(DxfCDimension)
        file.WriteLine(DxfPDIMX10)
        ' X and Y include the document offset, but Z is always written from DxfZeroValue, so every
        ' dimension record here is flat.
        file.WriteLine(Replace((CenterreferencepointPoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY10)
        file.WriteLine(Replace((CenterreferencepointPoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ10)
        file.WriteLine(DxfZeroValue)


        file.WriteLine(DxfPDIMX11)
        ' The text position comes straight from midTextPoint, shifted only by the offset.
        file.WriteLine(Replace((DIMATob.midTextPoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY11)
        file.WriteLine(Replace((DIMATob.midTextPoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ11)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(Ehcap70)
        file.WriteLine(DxfDiameterType)
        file.WriteLine(Ehcap1)
        ' User text is written as a single value line exactly as stored, so it must not contain a
        ' line break or the code/value pairing after it shifts.
        file.WriteLine(DIMATob.userText)
        file.WriteLine(Ehcap71)
        file.WriteLine(DxfAttachmentValue)
        file.WriteLine(Ehcap42)
        file.WriteLine(DxfDiameterMeasure)
        file.WriteLine(Ehcap73)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap74)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap75)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap3)
        ' The style name is taken from the entity's own MyDimStyle, so MyDimStyle must be set.
        file.WriteLine(DIMATob.MyDimStyle.name)
        '##### ENTITY


        '##### CENTER
        file.WriteLine(Ehcap100)
        ' A second subclass marker opens the diameter-specific data. Its point is the second
        ' reference point, the opposite end from the computed definition point.
        file.WriteLine(DxfCDiameterDimension)
        file.WriteLine(DxfPDIMX15)
        file.WriteLine(Replace((DIMATob.secondreferencepoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY15)
        file.WriteLine(Replace((DIMATob.secondreferencepoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ15)
        file.WriteLine(DxfZeroValue)

        ' This length is always written as DxfZeroValue, not derived from the geometry.
        file.WriteLine(Ehcap40)
        file.WriteLine(DxfZeroValue)


        ' From here on the constants form an extended-data block of app names, a control-string
        ' open/close pair, and integer and real pairs. Each code constant must stay directly
        ' before its value, and the order must be kept as it stands.
        file.WriteLine(DxfXDataApp)
        file.WriteLine(DxfXDataAcad)
        file.WriteLine(DxfXDataString)
        file.WriteLine(DxfXDataStyle)
        file.WriteLine(DxfXDataControl)
        file.WriteLine(DxfXDataOpen)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(DxfXDataValue1)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(Ehcap1)
        file.WriteLine(DxfXDataControl)
        file.WriteLine(DxfXDataClose)
        file.WriteLine(DxfXDataApp)
        file.WriteLine(DxfXDataApp2)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(DxfXDataValue2)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(Ehcap1)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(DxfXDataValue3)
        file.WriteLine(DxfXDataReal)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfXDataInteger)
        file.WriteLine(DxfXDataValue4)
        file.WriteLine(DxfXDataReal)
        file.WriteLine(DxfZeroValue)



    End Sub
'----------------------------------------------------------------------------------------------------

    Public Sub dxfsaveEntities_DIMENSION_ORDINATE(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)

        ' Ordinate dimensions come from a Leader object. Its text object supplies the text
        ' position and its first two points supply the feature and leader end points.
        Dim DIMOrdinate As ObjLib.Leader = Ent1
        Dim OffsetVec As New ObjLib.Vector


        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then
            OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        End If
        '####### ------------------- END VARIABLE OFF--SET ---------- ######

        file.WriteLine(Ehcap100)
        file.WriteLine(DxfCDimension)
        file.WriteLine(DxfPDIMX10)
        ' The definition point is written as all zeros, not from the entity, and the offset is not
        ' applied to it.
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfPDIMY10)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfPDIMZ10)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(DxfPDIMX11)
        file.WriteLine(Replace((DIMOrdinate.TextObj.Origin.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY11)
        file.WriteLine(Replace((DIMOrdinate.TextObj.Origin.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ11)
        file.WriteLine(DxfZeroValue)


        file.WriteLine(Ehcap70)

        ' Only a TypeAlt of exactly 1 selects the alternate type constant. Zero and any other
        ' value fall through to DxfOrdinateType.
        If DIMOrdinate.TypeAlt = 1 Then
            file.WriteLine(DxfOrdinateTypeAlt)
        Else
            file.WriteLine(DxfOrdinateType)
        End If

        file.WriteLine(Ehcap71)
        file.WriteLine(DxfAttachmentValue)


        file.WriteLine(Ehcap42)
        file.WriteLine(DxfOrdinateMeasure)


        '##### ENTITY Common
        file.WriteLine(Ehcap73)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap74)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap75)
        file.WriteLine(Ehcap0)


        file.WriteLine(Ehcap3)
        ' Unlike the diametric and aligned writers, this one always writes DxfDefaultDimStyle and
        ' writes no user-text pair.
        file.WriteLine(DxfDefaultDimStyle)
        file.WriteLine(Ehcap100)
        file.WriteLine(DxfCOrdinateDimension)


        '##### SECOND Leader line Insertion point 13
        file.WriteLine(DxfPDIMX13)
        ' points(0) and points(1) are read by index, so the leader must hold at least two points
        ' or this method fails partway through the record.
        file.WriteLine(Replace((DIMOrdinate.points(0).Location.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY13)
        file.WriteLine(Replace((DIMOrdinate.points(0).Location.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ13)
        file.WriteLine(DxfZeroValue)


        '##### THIRD Leader line Insertion point 14
        file.WriteLine(DxfPDIMX14)
        file.WriteLine(Replace((DIMOrdinate.points(1).Location.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY14)
        file.WriteLine(Replace((DIMOrdinate.points(1).Location.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ14)
        file.WriteLine(DxfZeroValue)


    End Sub '##### --------------------------------------------------------------------------------------
    ''' <summary>
    ''' Writes an aligned dimension as the generic dimension subclass, then the aligned subclass
    ''' with both reference points, then the angle followed by a closing rotated-dimension marker.
    ''' </summary>
    Public Sub dxfsaveEntities_DIMENSION_ALIGNED(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)


        Dim DIMATob As ObjLib.DimentionAligned = Ent1


        Dim OffsetVec As New ObjLib.Vector
        Dim CenterreferencepointOriginal As ObjLib.Vector

        Dim CenterreferencepointOriginalDirection As ObjLib.Vector
        Dim CenterreferencepointOriginalLenght As Double
        Dim CenterreferencepointPoint As ObjLib.Vector


        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then
            OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        End If
        '####### ------------------- END VARIABLE OFF--SET ---------- ######


        CenterreferencepointOriginal = (DIMATob.firstreferencepoint + DIMATob.secondreferencepoint) / 2


        ' Length and direction are taken from the same text-minus-midpoint vector, so their
        ' product is that vector again.
        CenterreferencepointOriginalLenght = (DIMATob.midTextPoint - CenterreferencepointOriginal).Lenght
        CenterreferencepointOriginalDirection = (DIMATob.midTextPoint - CenterreferencepointOriginal).norm

        ' This shifts the first reference point by the vector from the midpoint of the two
        ' reference points to the text point. For example, first (0,0), second (10,0) and text
        ' (5,3) give a midpoint of (5,0) and a result of (0,3). This point is written as the
        ' definition point; the text point is written from midTextPoint.
        CenterreferencepointPoint = DIMATob.firstreferencepoint + (CenterreferencepointOriginalLenght * CenterreferencepointOriginalDirection)


        file.WriteLine(Ehcap100)
        file.WriteLine(DxfCDimension)
        file.WriteLine(DxfPDIMX10)
        file.WriteLine(Replace((CenterreferencepointPoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY10)
        file.WriteLine(Replace((CenterreferencepointPoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ10)
        file.WriteLine(DxfZeroValue)


        file.WriteLine(DxfPDIMX11)
        file.WriteLine(Replace((DIMATob.midTextPoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY11)
        file.WriteLine(Replace((DIMATob.midTextPoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ11)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(Ehcap70)
        file.WriteLine(DxfAlignedType)


        file.WriteLine(Ehcap1)
        file.WriteLine(DIMATob.userText)
        file.WriteLine(Ehcap71)
        file.WriteLine(DxfAttachmentValue)
        file.WriteLine(Ehcap42)
        file.WriteLine(DxfAlignedMeasure)
        file.WriteLine(Ehcap73)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap74)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap75)
        file.WriteLine(Ehcap0)

        file.WriteLine(Ehcap3)
        file.WriteLine(DIMATob.MyDimStyle.name)
        '##### ENTITY

        '##### CENTER BEGIN
        file.WriteLine(Ehcap100)
        ' Points 13 and 14 are the raw reference points plus the offset. The computed point above
        ' is used only for point 10.
        file.WriteLine(DxfCAlignedDimension)
        file.WriteLine(DxfPDIMX13)
        file.WriteLine(Replace((DIMATob.firstreferencepoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY13)
        file.WriteLine(Replace((DIMATob.firstreferencepoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ13)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(DxfPDIMX14)
        file.WriteLine(Replace((DIMATob.secondreferencepoint.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMY14)
        file.WriteLine(Replace((DIMATob.secondreferencepoint.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPDIMZ14)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(Ehcap50)
        ' DimAngle is written as stored, with no unit conversion in this method.
        file.WriteLine(Replace((DIMATob.DimAngle).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(Ehcap100)
        ' The rotated-dimension marker is the last line this method writes, with no values after
        ' it.
        file.WriteLine(DxfCRotatedDimension)

    End Sub
'----------------------------------------------------------------------------------------------------
    Public Sub dxfsaveEntities_HATCH(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)

        ' The shared entity header is written first, tagged with the hatch class name, so the
        ' subclass data below follows it.
        dxfSaveEntities_common(file, Ent1, DxfCHatch)

        Dim OffsetVec As New ObjLib.Vector
        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        '####### ------------------- END VARIABLE OFF--SET ---------- ######

        Dim hatc1 As ObjLib.Hatch = Ent1
        file.WriteLine(Ehcap100)
        ' Everything from here down is hatch-subclass data, written in the order the format
        ' expects.
        file.WriteLine(DxfCHatchSubclass)
        file.WriteLine(DxfPxBorder)
        file.WriteLine(Replace(CStr(CDbl((hatc1.Origin.X + OffsetVec.X).ToString) * -1), DxfPDS, DxfAmerican))
        file.WriteLine(DxfPyBorder)
        file.WriteLine(Replace((hatc1.Origin.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPzBorder)
        file.WriteLine(Replace((hatc1.Origin.Z + OffsetVec.Z).ToString, DxfPDS, DxfAmerican))

        ' The extrusion direction is fixed from DxfZeroValue, DxfZeroValue and DxfOneValue,
        ' regardless of the entity.
        file.WriteLine(Ehcap210)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(Ehcap220)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(Ehcap230)
        file.WriteLine(DxfOneValue)


        file.WriteLine(Ehcap2)
        file.WriteLine(hatc1._PatternName)
        file.WriteLine(Ehcap70)

        ' The solid-fill value is chosen by comparing the pattern name with SolidText. Any other
        ' name counts as a pattern fill, which later requires pattern data.
        If hatc1._PatternName = SolidText Then
            file.WriteLine(Ehcap1)
        Else
            file.WriteLine(Ehcap0)


        End If

        file.WriteLine(Ehcap71)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap91)
        ' The boundary-path count comes from Regions.Count, and the loop below writes exactly one
        ' path per region, so the count and the paths always agree.
        file.WriteLine(hatc1.Regions.Count)

        ' Each region becomes one path. Its header pairs use fixed constants, and then its vertex
        ' count matches the number of X/Y pairs the inner loop writes.
        For Each reg1 As ObjLib.reginfo In hatc1.Regions

            file.WriteLine(Ehcap92)
            file.WriteLine(DxfPathFlags)
            file.WriteLine(Ehcap72)
            file.WriteLine(Ehcap0)
            file.WriteLine(Ehcap73)
            file.WriteLine(Ehcap1)
            file.WriteLine(Ehcap93)
            file.WriteLine(reg1.SegmentPtler.Count)


            ' Only X and Y are written per vertex, so any Z in the stored vertices is dropped.
            For i1 = 0 To reg1.SegmentPtler.Count - 1
                ' Region vertices are stored relative to the hatch origin, so the origin is added
                ' back before writing. The document offset is added as well.
                Dim v1 As ObjLib.Vector = reg1.SegmentPtler(i1) + hatc1.Origin + OffsetVec

                file.WriteLine(DxfPxBorder)
                file.WriteLine(Replace(v1.X.ToString, DxfPDS, DxfAmerican))

                file.WriteLine(DxfPyBorder)
                file.WriteLine(Replace(v1.Y.ToString, DxfPDS, DxfAmerican))

            Next i1
            ' This pair closes each path before the next region begins.
            file.WriteLine(Ehcap97)
            file.WriteLine(Ehcap0)


        Next
        file.WriteLine(Ehcap75)
        file.WriteLine(Ehcap1)
        file.WriteLine(Ehcap76)
        file.WriteLine(Ehcap1)

        ' Angle, scale and line definitions are written only for non-solid hatches, so solid fills
        ' skip the pattern-collection lookup entirely.
        If hatc1._PatternName <> SolidText Then
            file.WriteLine(Ehcap52)
            file.WriteLine(Replace((hatc1.PatternAngle).ToString, DxfPDS, DxfAmerican))

            file.WriteLine(Ehcap41)
            file.WriteLine(Replace((hatc1.PatternScale).ToString, DxfPDS, DxfAmerican))

            file.WriteLine(Ehcap77)
            file.WriteLine(Ehcap0)
            ' The pattern is looked up by name in the shared HatchPatternsCollection. A name
            ' missing from that collection stops the write at this point.
            Dim HatchDef As ObjLib.HatcDefinitionStructure = DocumentContext.HatchPatternsCollection(hatc1._PatternName)

            file.WriteLine(Ehcap78)

            file.WriteLine(HatchDef.PatternItems.Count)
            ' PatternItems is indexed from 1 up to Count, while each item's dashes list below is
            ' indexed from 0.
            For i1 = 1 To HatchDef.PatternItems.Count
                Dim HatchItem As ObjLib.HatcDefinitionDetailStructure = HatchDef.PatternItems(i1)

                file.WriteLine(Ehcap53)
                file.WriteLine(Replace(HatchItem.angle.ToString, DxfPDS, DxfAmerican))
                file.WriteLine(Ehcap43)
                file.WriteLine(Replace(HatchItem.x.ToString, DxfPDS, DxfAmerican))
                file.WriteLine(Ehcap44)
                file.WriteLine(Replace(HatchItem.y.ToString, DxfPDS, DxfAmerican))

                file.WriteLine(Ehcap45)
                file.WriteLine(Replace(HatchItem.dx.ToString, DxfPDS, DxfAmerican))

                file.WriteLine(Ehcap46)
                file.WriteLine(Replace(HatchItem.dy.ToString, DxfPDS, DxfAmerican))

                file.WriteLine(Ehcap79)
                ' The dash count written here matches the number of dash pairs the inner loop
                ' writes.
                file.WriteLine(HatchItem.dashes.Count)


                For i2 = 0 To HatchItem.dashes.Count - 1
                    file.WriteLine(Ehcap49)
                    file.WriteLine(Replace(HatchItem.dashes(i2).ToString, DxfPDS, DxfAmerican))
                Next i2


            Next i1
        End If

        ' The trailer is fixed: a pixel-size pair, a seed-count pair, and one seed point written
        ' as zeros with the dimension point codes reused for X and Y.
        file.WriteLine(Ehcap47)
        file.WriteLine(DxfPixelSize)
        file.WriteLine(Ehcap98)
        file.WriteLine(Ehcap1)
        file.WriteLine(DxfPDIMX10)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfPDIMY10)
        file.WriteLine(DxfZeroValue)

    End Sub
'----------------------------------------------------------------------------------------------------
    Public Sub dxfsaveEntities_IMAGE(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)

        ' Writes a raster image after the shared header. Every value in the subclass body comes
        ' from fixed constants, not from the entity's own fields.
        dxfSaveEntities_common(file, Ent1, DxfCIMAGE)

        Dim im1 As ObjLib.Images = Ent1

        Dim OffsetVec As New ObjLib.Vector
        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        '####### ------------------- END VARIABLE OFF--SET ---------- ######

        file.WriteLine(Ehcap100)


        ' Insertion point, two direction vectors and image size follow in that order, each as
        ' code/value pairs.
        file.WriteLine(DxfCRasterImage)
        file.WriteLine(DxfPDIMX10)
        file.WriteLine(DxfImageX)
        file.WriteLine(DxfPDIMY10)
        file.WriteLine(DxfImageY)
        file.WriteLine(DxfPDIMZ10)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(DxfPDIMX11)
        file.WriteLine(DxfImageUnit)
        file.WriteLine(DxfPDIMY11)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfPDIMZ11)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(DxfPDIMX12)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(DxfPDIMY12)
        file.WriteLine(DxfImageUnit)
        file.WriteLine(DxfAlignedType)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(DxfPDIMX13)
        file.WriteLine(DxfImageSize)
        file.WriteLine(DxfPDIMY13)
        file.WriteLine(DxfImageSize)

        file.WriteLine(Ehcap340)
        ' The image-definition handle and the reactor handle further down are both constants, so
        ' every image written here points at the same definition handles.
        file.WriteLine(DxfImageDefHandle)
        file.WriteLine(Ehcap70)
        file.WriteLine(DxfPathFlags)
        file.WriteLine(Ehcap280)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap281)
        file.WriteLine(Ehcap50)
        file.WriteLine(Ehcap282)
        file.WriteLine(Ehcap50)
        file.WriteLine(Ehcap283)
        file.WriteLine(Ehcap0)
        file.WriteLine(Ehcap360)
        file.WriteLine(DxfReactorHandle)
        file.WriteLine(Ehcap71)
        file.WriteLine(Ehcap1)
        ' The vertex count pair comes first, followed by two clip-boundary vertices, a minimum
        ' corner and then a maximum corner, both written under the 14 codes.
        file.WriteLine(Ehcap91)
        file.WriteLine(Ehcap2)

        file.WriteLine(DxfPDIMX14)
        file.WriteLine(DxfClipMin)
        file.WriteLine(DxfPDIMY14)
        file.WriteLine(DxfClipMin)

        file.WriteLine(DxfPDIMX14)
        file.WriteLine(DxfClipMax)
        file.WriteLine(DxfPDIMY14)
        file.WriteLine(DxfClipMax)
    End Sub
'----------------------------------------------------------------------------------------------------
    Public Sub dxfsaveEntities_INSERT(ByVal file As StreamWriter, ByVal Ent1 As ObjLib.Entity)

        ' Writes a block reference after the shared header, with the block name, insertion point,
        ' per-axis scale, rotation and a fixed extrusion direction.
        dxfSaveEntities_common(file, Ent1, DxfCInsert)

        Dim blc As ObjLib.BlockInsert = Ent1

        Dim OffsetVec As New ObjLib.Vector
        '####### ------------------- VARIABLE OFF--SET ---------- ######
        If IsDirty = False Then OffsetVec = CallByName(DocumentContext.ActiveDoc1, OffsetVar, CallType.Get)
        '####### ------------------- END VARIABLE OFF--SET ---------- ######

        file.WriteLine(Ehcap100)
        file.WriteLine(DxfCBlockReference)
        file.WriteLine(Ehcap2)
        ' The block name is written as stored, so it must match a block definition's name for the
        ' reference to resolve.
        file.WriteLine(blc.BlockName)

        file.WriteLine(DxfPxBorder)
        file.WriteLine(Replace((blc.Origin.X + OffsetVec.X).ToString, DxfPDS, DxfAmerican))
        file.WriteLine(DxfPyBorder)
        file.WriteLine(Replace((blc.Origin.Y + OffsetVec.Y).ToString, DxfPDS, DxfAmerican))

        file.WriteLine(DxfPzBorder)
        ' Z is written without the offset, whereas X and Y above include it.
        file.WriteLine(Replace((blc.Origin.Z).ToString, DxfPDS, DxfAmerican))


        file.WriteLine(Ehcap41)
        file.WriteLine(Replace((blc.Scale.X).ToString, DxfPDS, DxfAmerican))

        file.WriteLine(Ehcap42)
        file.WriteLine(Replace((blc.Scale.Y).ToString, DxfPDS, DxfAmerican))

        file.WriteLine(Ehcap43)
        file.WriteLine(Replace((blc.Scale.Z).ToString, DxfPDS, DxfAmerican))

        file.WriteLine(Ehcap50)
        ' Only the Z component of Angle is written, as the single rotation value. Rotations about
        ' X and Y are not carried over.
        file.WriteLine(Replace((blc.Angle.Z).ToString, DxfPDS, DxfAmerican))


        file.WriteLine(Ehcap210)
        file.WriteLine(DxfZeroValue)
        file.WriteLine(Ehcap220)
        file.WriteLine(DxfZeroValue)

        file.WriteLine(Ehcap230)
        file.WriteLine(DxfOneValue)
    End Sub
'----------------------------------------------------------------------------------------------------
End Class
