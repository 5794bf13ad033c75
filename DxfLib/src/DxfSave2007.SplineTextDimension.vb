' Writes spline, text, multiline text, ray, construction line and linear dimension entities to a
' DXF StreamWriter as a sequence of lines, mixing fixed tag constants from DxfTags and
' DxftagsLayers with the entity's own values. Each writer first calls dxfSaveEntities_common with
' its entity tag, then casts the generic Entity to its concrete type before writing the
' type-specific part. When IsDirty is False, positions get the active document's getEcsPos offset
' on X and Y only. Numbers go through ToString and then have every DxfTags.locale replaced by
' DxfTags.localeC3D. Dimensions enter through dxfsaveEntities_DIMENSION, which writes the common
' part once and dispatches on the runtime type name.
Option Strict Off
Option Explicit On
Imports System.Math
Imports ObjLib
Imports System.IO

Partial Public Class DxfSave2007

    ''' <summary>
    ''' Writes a spline from its Points collection, using each point's Location as the coordinate
    ''' source.
    ''' </summary>
    Sub dxfsaveEntities_SPLINE(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        Dim i As Integer
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.Spline)
        ' With Option Strict Off this narrowing assignment compiles, but an Ent1 that is not a
        ' Spline throws InvalidCastException here, after the common part is already written.
        Dim dim1 As Spline = Ent1
        Dim offset As New Vector
        ' The offset applies only when IsDirty is False; otherwise it keeps the freshly
        ' constructed Vector. For example, a point X of 10 with an offset X of 100 is written as
        ' 110.
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()
        file.WriteLine(DxftagsLayers.snewFileLine)
        file.WriteLine(DxfTags.subclassEntity)
        file.WriteLine(DxfTags.subclassImplicitPtr)
        file.WriteLine(DxfTags.Ni)
        'spline Flag
        file.WriteLine(DxfTags.snl)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxfTags.sw)
        file.WriteLine(DxfTags.thetalpha)
        file.WriteLine(DxfTags.alphagamma)
        file.WriteLine(DxfTags.EO)
        file.WriteLine(DxfTags.golden9)
        file.WriteLine(DxftagsLayers.Dh1)
        ' The same Points.Count is written under three different tags, so all three counts always
        ' agree; for an empty spline each is 0 and both point loops below write nothing.
        file.WriteLine(DxftagsLayers.Dg1) 'count
        file.WriteLine(dim1.Points.Count)
        file.WriteLine(DxftagsLayers.Di1) 'count
        file.WriteLine(dim1.Points.Count)
        file.WriteLine(DxftagsLayers.Dv1)   'count
        file.WriteLine(dim1.Points.Count)
        file.WriteLine(DxfTags.Sas)
        file.WriteLine(DxfTags.et1)
        file.WriteLine(DxfTags.et1A)
        file.WriteLine(DxfTags.ett2)
        file.WriteLine(DxfTags.ett2A)
        file.WriteLine(DxfTags.et1)

        ' Four iterations, each writing the same fixed pair of lines regardless of the spline's
        ' data.
        For i = 0 To 3
            file.WriteLine(DxftagsLayers.golden)
            file.WriteLine(DxfTags.Ni)
        Next i

        ' First pass over the points: X and Y are shifted by offset, while Z is written as stored.
        For i = 0 To dim1.Points.Count - 1
            file.WriteLine(DxftagsLayers.cmm1)
            ' ToString follows the current culture, so the Replace call swaps every occurrence of
            ' DxfTags.locale, starting at character 1 with no limit on the count and using a
            ' case-sensitive comparison.
            file.WriteLine(Replace((dim1.Points(i).Location.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
            file.WriteLine(DxftagsLayers.cmm2)
            file.WriteLine(Replace((dim1.Points(i).Location.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
            file.WriteLine(DxftagsLayers.cmm3)
            file.WriteLine(Replace(dim1.Points(i).Location.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        Next i
        ' Second pass writes the same shifted coordinates again, this time under the ff1, ff1A and
        ' ff1B tags, so each point appears twice in the output.
        For i = 0 To dim1.Points.Count - 1
            file.WriteLine(DxfTags.ff1)
            file.WriteLine(Replace((dim1.Points(i).Location.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
            file.WriteLine(DxfTags.ff1A)
            file.WriteLine(Replace((dim1.Points(i).Location.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
            file.WriteLine(DxfTags.ff1B)
            file.WriteLine(Replace(dim1.Points(i).Location.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        Next i
    End Sub


    ''' <summary>
    ''' Writes a single-line text entity: its string, insertion point, height, rotation and style
    ''' name.
    ''' </summary>
    Sub dxfsaveEntities_TEXT(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.TextObjTag)
        Dim dim1 As TextObj = Ent1
        Dim offset As New Vector
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()

        file.WriteLine(DxftagsLayers.snewFileLine)
        'A subclass
        file.WriteLine(DxftagsLayers.text2007_Al)
        ' The text string goes out on one line unchanged, with no substitution like the one MTEXT
        ' applies.
        file.WriteLine(DxftagsLayers.textSt)
        'text
        file.WriteLine(dim1.textStr)

        file.WriteLine(DxftagsLayers.gammaCodeX)
        ' Only X and Y of Origin are written, each shifted by offset; no Z value is emitted for
        ' the insertion point.
        file.WriteLine(Replace((dim1.Origin.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'x inserpos

        file.WriteLine(DxftagsLayers.gammaCodeY)
        file.WriteLine(Replace((dim1.Origin.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'y inserpos
        file.WriteLine(DxfTags.acsNormalx1)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxftagsLayers.golden)
        ' Height is written without the offset because it is a size, not a position.
        file.WriteLine(Replace(dim1.Height.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'text height
        file.WriteLine(DxfTags.Alphabelta)
        file.WriteLine(DxfTags.thetalpha)

        file.WriteLine(DxftagsLayers.gammaCodeSt)
        ' Rotation is written as stored, with only the separator substitution applied.
        file.WriteLine(Replace(dim1.Rotation.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'text angle degree
        file.WriteLine(DxftagsLayers.golden1)
        file.WriteLine(dim1.TextStyle.Name) 'text style

        ' The same subclass marker pair used at the start is written again to close the entity.
        file.WriteLine(DxftagsLayers.snewFileLine)
        'A subclass
        file.WriteLine(DxftagsLayers.text2007_Al)
    End Sub
    ''' <summary>
    ''' Writes a multiline text entity: insertion point, height, line width, rotation, attachment
    ''' point, style and text.
    ''' </summary>
    Sub dxfsaveEntities_MTEXT(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.MTextTag)
        Dim dim1 As Mtext = Ent1
        Dim offset As New Vector
        Dim Tempor As String
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()

        file.WriteLine(DxftagsLayers.snewFileLine)
        'A subclass
        file.WriteLine(DxftagsLayers.Mtext2007Al)
        file.WriteLine(DxftagsLayers.gammaCodeX)
        file.WriteLine(Replace((dim1.Origin.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'x inserpos

        file.WriteLine(DxftagsLayers.gammaCodeY)
        file.WriteLine(Replace((dim1.Origin.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'y inserpos
        file.WriteLine(DxfTags.acsNormalx1)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxftagsLayers.golden)
        file.WriteLine(Replace(dim1.Height.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'text height
        file.WriteLine(DxfTags.Alphabelta)
        ' MLineWidth is written as stored, like Height, without any offset.
        file.WriteLine(Replace(dim1.MLineWidth.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'text width
        file.WriteLine(DxfTags.golden8)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxftagsLayers.gammaCodeSt)
        file.WriteLine(Replace(dim1.Rotation.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        'text angle degree
        file.WriteLine(DxfTags.golden9)
        ' CInt writes AttachmentPoint as its integer value rather than its name, and no separator
        ' substitution is applied.
        file.WriteLine(CInt(dim1.AttachmentPoint))

        file.WriteLine(DxftagsLayers.Dg1)
        file.WriteLine(DxfTags.golden2)
        file.WriteLine(DxftagsLayers.golden1)
        file.WriteLine(dim1.TextStyle.Name) 'text style
        file.WriteLine(DxftagsLayers.textSt)
        ' Every DxfTags.Dl in the text is replaced by DxfTags.crlf before the text is written.
        Tempor = Replace(dim1.textStr, DxfTags.Dl, DxfTags.crlf, 1, -1, CompareMethod.Binary)
        Tempor = Replace(Tempor, DxfTags.Dl, DxfTags.crlf, 1, -1, CompareMethod.Binary)

        file.WriteLine(Tempor) 'text
        ' Four fixed trailing tags close the entity after the text.
        file.WriteLine(DxfTags.nC0)
        file.WriteLine(DxfTags.allph)
        file.WriteLine(DxfTags.alphatheta)
        file.WriteLine(DxfTags.thetalpha)
    End Sub
    ''' <summary>
    ''' Writes a ray as a start point plus a direction derived from its two stored points.
    ''' </summary>
    Sub dxfsaveEntities_RAY(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.RayLineTag)
        Dim dim1 As RayLine = Ent1
        Dim offset As New Vector
        Dim tempVector As Vector
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()

        file.WriteLine(DxftagsLayers.snewFileLine)
        'A subclass
        file.WriteLine(DxfTags.fx3)
        file.WriteLine(DxftagsLayers.cmm1)

        ' The start point gets the X and Y offset; Z is written as stored.
        file.WriteLine(Replace((dim1.StartPt.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxftagsLayers.cmm2)
        file.WriteLine(Replace((dim1.StartPt.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxftagsLayers.cmm3)
        file.WriteLine(Replace(dim1.StartPt.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        ' The direction comes from EndPt minus StartPt, which is the same with or without the
        ' translation, so no offset is added. For example, start (1,1,0) and end (4,5,0) give
        ' (3,4,0) before norm is applied.
        tempVector = (dim1.EndPt - dim1.StartPt)
        tempVector = tempVector.norm
        file.WriteLine(DxfTags.ff1)
        file.WriteLine(Replace(tempVector.X.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.ff1A)
        file.WriteLine(Replace(tempVector.Y.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.ff1B)
        file.WriteLine(Replace(tempVector.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
    End Sub
    ''' <summary>
    ''' Writes a construction line using exactly the same steps as the ray writer, differing only in
    ''' its entity tag and the subclass tag gt3a.
    ''' </summary>
    Sub dxfsaveEntities_XLINE(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.ConsLineTag)
        Dim dim1 As ConstLine = Ent1
        Dim offset As New Vector
        Dim tempVector As Vector
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()

        file.WriteLine(DxftagsLayers.snewFileLine)
        'A subclass
        file.WriteLine(DxfTags.gt3a)
        file.WriteLine(DxftagsLayers.cmm1)

        file.WriteLine(Replace((dim1.StartPt.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxftagsLayers.cmm2)
        file.WriteLine(Replace((dim1.StartPt.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxftagsLayers.cmm3)
        file.WriteLine(Replace(dim1.StartPt.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        ' The direction is the norm of EndPt minus StartPt, written without the offset, as in the
        ' ray writer.
        tempVector = (dim1.EndPt - dim1.StartPt)
        tempVector = tempVector.norm
        file.WriteLine(DxfTags.ff1)
        file.WriteLine(Replace(tempVector.X.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.ff1A)
        file.WriteLine(Replace(tempVector.Y.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.ff1B)
        file.WriteLine(Replace(tempVector.Z.ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
    End Sub
    ''' <summary>
    ''' Writes the shared dimension header once, then hands the rest to a type-specific writer, so
    ''' those writers must not call dxfSaveEntities_common themselves.
    ''' </summary>
    Sub dxfsaveEntities_DIMENSION(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, DxftagsEntities.dimTag)
        'saving ....
        Select Case Ent1.GetType.Name
            ' Ent1.GetType.Name is compared with tag strings; a type whose name matches none of
            ' the six cases gets only the common part, since there is no Case Else.
            Case DxftagsEntities.dimLinearTag
                dxfsaveEntities_DIMENSION_LINEAR(file, Ent1)
            Case DxftagsEntities.dimAligTag
                dxfsaveEntities_DIMENSION_ALIGNED(file, Ent1)
            Case DxftagsEntities.dimRadialTag
                dxfsaveEntities_DIMENSION_RADIAL(file, Ent1)
            Case DxftagsEntities.dimDiametricTag
                dxfsaveEntities_DIMENSION_DIAMETRIC(file, Ent1)
            Case DxftagsEntities.dimangular2Tag
                dxfsaveEntities_DIMENSION_ANGULAR_2LINE(file, Ent1)
            Case DxftagsEntities.dimOrdinateTag
                dxfsaveEntities_DIMENSION_ORDINATE(file, Ent1)
        End Select
    End Sub
    ''' <summary>
    ''' Writes the linear dimension body: the text midpoint, definition point, user text, style
    ''' name, both reference points and the angle.
    ''' </summary>
    Sub dxfsaveEntities_DIMENSION_LINEAR(ByVal file As System.IO.StreamWriter, ByVal Ent1 As Entity)
        'saving Linear dimension
        Dim dim1 As DimentionLinear
        ' The implicit cast throws if Ent1 is not a DimentionLinear, which the caller's type-name
        ' match is meant to prevent.
        dim1 = Ent1
        Dim offset As New Vector
        If IsDirty = False Then offset = DocumentContext.ActiveDoc1.getEcsPos()

        file.WriteLine(DxftagsLayers.snewFileLine)
        file.WriteLine(DxfTags.bcomLine)
        file.WriteLine(DxftagsLayers.gammaCodeX)
        ' All points in this writer emit only X and Y, each shifted by the same offset as the
        ' other entities.
        file.WriteLine(Replace((dim1.midTextPoint.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxftagsLayers.gammaCodeY)
        file.WriteLine(Replace((dim1.midTextPoint.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxfTags.acsNormalx1)
        file.WriteLine(DxfTags.Ni)

        file.WriteLine(DxfTags.golden6)
        ' The definition point is written under golden6 and cm3, followed by fixed lines that
        ' carry no entity data.
        file.WriteLine(Replace((dim1.definitionPoint.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.cm3)
        file.WriteLine(Replace((dim1.definitionPoint.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.com1)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxfTags.alphagamma)
        file.WriteLine(DxfTags.bcomDimsyl)
        file.WriteLine(DxftagsLayers.textSt)
        ' userText is written on a single line exactly as stored.
        file.WriteLine(dim1.userText)
        file.WriteLine(DxfTags.golden9)
        file.WriteLine(DxfTags.setas)
        file.WriteLine(DxfTags.Sas)
        file.WriteLine(DxftagsLayers.et1B)
        file.WriteLine(DxfTags.nC0)
        file.WriteLine(DxftagsLayers.Zi)
        file.WriteLine(DxfTags.Assoc)
        file.WriteLine(DxftagsLayers.Zi)
        file.WriteLine(DxfTags.cty)
        file.WriteLine(DxftagsLayers.Zi)
        file.WriteLine(DxftagsLayers.Dh1)
        ' The dimension style is referenced by name only; the style's own settings are not written
        ' here.
        file.WriteLine(dim1.MyDimStyle.name)
        file.WriteLine(DxftagsLayers.snewFileLine)

        file.WriteLine(DxfTags.bck2L)
        file.WriteLine(DxfTags.golden4)
        ' The first reference point follows the bck2L subclass line, using the same X and Y offset
        ' rule.
        file.WriteLine(Replace((dim1.firstreferencepoint.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.golden5)
        file.WriteLine(Replace((dim1.firstreferencepoint.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        file.WriteLine(DxfTags.golden7)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxfTags.nsix)
        ' The second reference point is written under nsix and Ln, after a fixed golden7 pair.
        file.WriteLine(Replace((dim1.secondreferencepoint.X + offset.X).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxftagsLayers.Ln)
        file.WriteLine(Replace((dim1.secondreferencepoint.Y + offset.Y).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))
        file.WriteLine(DxfTags.Jc)
        file.WriteLine(DxfTags.Ni)
        file.WriteLine(DxftagsLayers.gammaCodeSt)
        ' DimAngle is written as stored, with only the separator substitution applied.
        file.WriteLine(Replace((dim1.DimAngle).ToString, DxfTags.locale, DxfTags.localeC3D, 1, -1, CompareMethod.Binary))

        ' A final subclass marker pair ends the linear dimension record.
        file.WriteLine(DxftagsLayers.snewFileLine)
        file.WriteLine(DxfTags.bCL3)

    End Sub
End Class
