' Writes drawing entities to an open VB file handle as binary records. Each public method casts
' the passed Entity to one concrete kind and copies its geometry, layer id, line type id, colors,
' weights and owner into a Ver1 record. It then writes an integer kind code followed by that
' record with FilePut. Text and image data are preceded by extra integer upper bounds so a reader
' can size its arrays before reading them. Multiline styles and installed images are stored as ids
' taken from lookup tables, so those tables must hold the needed entries before entities are
' saved.
Imports System
Imports System.Drawing.Drawing2D
Partial Public Class SaveFileClass1

    Dim mainLayers As Collection
    Dim linetypes As Collection
    Dim Textstyles As Collection
    Dim dimstyles As Collection
    Dim mLineStyles As Collection
    ''' <summary>
    ''' When False, the save methods add Class1.ActiveDoc1.aAL to the origins, centers or points
    ''' they write; when True, positions are saved unshifted.
    ''' </summary>
    Dim useVisibleLayers As Boolean

    ''' <summary>
    ''' Writes nothing at all when the text equals ada.adp.BF. Otherwise it writes code 8, then the
    ''' upper bound of the text bytes, then the record.
    ''' </summary>
    Public Sub save_entities_MText(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As Mtext = objee1
        Dim txtlenght As Integer = 1
        If obj.textStr <> ada.adp.BF Then
            Dim vOrigin As Vector = New Vector

            Dim yaz As Ver1Text
            ' vOrigin stays the zero vector when useVisibleLayers is True, so adding it leaves the
            ' origin unchanged.
            If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
            yaz = New Ver1Text
            yaz.MText = True
            yaz.Origin = obj.Origin + vOrigin
            yaz.Layer = obj._Layer.GlID
            yaz.LineType = obj.MyLineType.id
            With yaz.Color
                .R = obj._Color.R
                .G = obj._Color.G
                .B = obj._Color.B
                .i = obj._Color.Index
                .T = obj._Color.UseTrueColor
            End With
            yaz.LineWeight = obj._LineWeight
            yaz.TypeAlt = obj.TypeAlt
            yaz.owner = ownerid
            yaz.LineTypeScale = obj._LineTypeScale
            yaz.kalinlik = obj.kalinlik
            yaz.Border = obj._Border
            yaz.Filled = obj._Filled
            ' A missing fill color is replaced on the source entity itself with black, so the With
            ' block below can read it; the entity keeps that color after saving.
            If obj._Fillcolor Is Nothing Then
                obj._Fillcolor = New AciColor(0.0F, 0.0F, 0.0F)
            End If
            With yaz.Fillcolor
                .R = obj._Fillcolor.R
                .G = obj._Fillcolor.G
                .B = obj._Fillcolor.B
                .i = obj._Fillcolor.Index
                .T = obj._Fillcolor.UseTrueColor
            End With
            yaz.TextStyle = obj.TextStyle.id 'textstyle
            yaz.FontSize = obj.FontSize
            ' The text is stored as UTF-8 bytes with ada.adp.wu appended. txtlenght is the array's
            ' upper bound, not its length: for example, 6 encoded bytes give 5. It is written
            ' ahead of the record so the reader can size the byte array.
            Dim Bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(obj.textStr & ada.adp.wu)
            txtlenght = Bytes.Count - 1
            yaz.textStr = Bytes
            yaz.Angle = obj.Angle
            yaz.Scale = obj.Scale
            ' AttributeNameID is set only when the name differs from ada.adp.BF and is a key in
            ' the document's Attributes; otherwise it keeps the record's default value.
            If obj.AttributeName <> ada.adp.BF Then
                If Class1.ActiveDoc1.Attributes.Contains(obj.AttributeName) Then
                    yaz.AttributeNameID = Class1.ActiveDoc1.Attributes.Item(obj.AttributeName).ID
                End If
            End If
            yaz.MLineWidth = obj.MLineWidth
            yaz.MlineSpacing = obj.MlineSpacing
            yaz.AttachmentPoint = obj.AttachmentPoint

            ' A record number of -1 makes FilePut write at the current file position, so the code,
            ' the length and the record land back to back in this order.
            FilePut(Fileno, 8, -1)
            FilePut(Fileno, txtlenght, -1)
            FilePut(Fileno, yaz, -1)
            yaz = New Ver1Text
        End If
    End Sub
    ''' <summary>
    ''' Writes code 3 and then the polyline record, with no separate length value between them,
    ''' unlike the MText writer.
    ''' </summary>
    Public Sub save_entities_Polyline(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As PolyLineObj = objee1
        Dim vOrigin As New Vector

        Dim yaz As Ver1Polyline

        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
        yaz = New Ver1Polyline
        ' The vOrigin shift is applied to the cloned list held by the record.
        yaz.Points = obj.Points.Clone()
        For x As Integer = 0 To yaz.Points.Count - 1
            yaz.Points(x).Location += vOrigin
        Next
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id
        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor

        End With
        yaz.LineWeight = obj._LineWeight
        yaz.TypeAlt = obj.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik
        yaz.Closed = obj._Closed
        yaz.Border = obj._Border
        yaz.Filled = obj._Filled
        With yaz.Fillcolor
            .R = obj._Fillcolor.R
            .G = obj._Fillcolor.G
            .B = obj._Fillcolor.B
            .i = obj._Fillcolor.Index
            .T = obj._Fillcolor.UseTrueColor
        End With

        FilePut(Fileno, 3, -1)
        FilePut(Fileno, yaz, -1)
        yaz = New Ver1Polyline
    End Sub
    ''' <summary>
    ''' The leader record has no TypeAlt or fill fields of its own; TypeAlt travels only in the
    ''' marker point set below. The record is preceded by code 18 and the upper bound of the DimText
    ''' bytes.
    ''' </summary>
    Public Sub save_entities_Leader(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As Leader = objee1
        Dim vOrigin As New Vector


        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
        Dim DimTextLength As Integer = 0

        Dim yaz As New Ver1Leader
        ' With more than four vertices, the third saved point is replaced by a marker carrying
        ' TypeAlt in Y. This happens after the points are copied and shifted, so the marker is
        ' not shifted by vOrigin.
        yaz.points = obj.points.Clone()
        For x As Integer = 0 To yaz.points.Count - 1
            yaz.points(x).Location += vOrigin
        Next
        ' The test counts vertexler, not points, but it writes into points(2), so points must hold
        ' at least three entries whenever vertexler has more than four.
        If obj.vertexler.Count > 4 Then
            yaz.points(2).Location = New Vector(-99009976.0F, obj.TypeAlt, 0)
        End If
        ' DimText uses the same UTF-8 and upper-bound scheme as MText text.
        yaz.DimText = System.Text.Encoding.UTF8.GetBytes(obj.DimText & ada.adp.wu)
        DimTextLength = yaz.DimText.Count - 1
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id
        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor

        End With
        yaz.LineWeight = obj._LineWeight
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik

        FilePut(Fileno, 18, -1)
        FilePut(Fileno, DimTextLength, -1)
        FilePut(Fileno, yaz, -1)
        yaz = New Ver1Leader
    End Sub
    ''' <summary>
    ''' A spline is saved in the same Ver1Polyline layout as a polyline; only its code 14 lets a
    ''' reader tell the two apart.
    ''' </summary>
    Public Sub save_entities_Spline(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As Spline = objee1
        Dim vOrigin As New Vector

        Dim yaz As Ver1Polyline
        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL

        yaz = New Ver1Polyline
        yaz.Points = obj.Points.Clone()
        For x As Integer = 0 To yaz.Points.Count - 1
            yaz.Points(x).Location += vOrigin
        Next
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id
        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor

        End With
        yaz.LineWeight = obj._LineWeight
        yaz.TypeAlt = obj.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik
        yaz.Closed = obj._Closed
        yaz.Border = obj._Border
        yaz.Filled = obj._Filled
        With yaz.Fillcolor
            .R = obj._Fillcolor.R
            .G = obj._Fillcolor.G
            .B = obj._Fillcolor.B
            .i = obj._Fillcolor.Index
            .T = obj._Fillcolor.UseTrueColor
        End With
        FilePut(Fileno, 14, -1)
        FilePut(Fileno, yaz, -1)
        yaz = New Ver1Polyline
    End Sub
    Public Sub save_entities_Multiline(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As MultiLine = objee1
        Dim vOrigin As New Vector


        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
        Dim yaz As New Ver1Multiline

        yaz.Points = obj.Points.Clone()
        For x As Integer = 0 To yaz.Points.Count - 1
            yaz.Points(x).Location += vOrigin
        Next
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id
        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor
        End With
        yaz.LineWeight = obj._LineWeight
        yaz.TypeAlt = obj.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik
        ' Closed is read through the public property here, while the polyline and spline writers
        ' read the _Closed field.
        yaz.Closed = obj.Closed
        yaz.Border = obj._Border
        yaz.Filled = obj._Filled
        With yaz.Fillcolor
            .R = obj._Fillcolor.R
            .G = obj._Fillcolor.G
            .B = obj._Fillcolor.B
            .i = obj._Fillcolor.Index
            .T = obj._Fillcolor.UseTrueColor
        End With

        ' The style is looked up by its Name in the MultilineStyles Collection that
        ' save_multilinestyles fills. That key must already exist, because a missing key makes
        ' Collection throw. The file stores the style's id, not its name.
        yaz.mlStyle = MultilineStyles(obj.mlStyle.Name).id
        FilePut(Fileno, 13, -1)
        FilePut(Fileno, yaz, -1)
        yaz = New Ver1Multiline
    End Sub
    ''' <summary>
    ''' Only the center is shifted by vOrigin. The radius is copied unchanged, and nothing but code
    ''' 4 precedes the record.
    ''' </summary>
    Public Sub save_entities_Circle(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As Circle = objee1
        Dim vOrigin As New Vector

        Dim yaz As Ver1Circle
        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
        yaz = New Ver1Circle
        yaz.Center = obj.Center + vOrigin
        yaz.Radius = obj._radius
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id
        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor

        End With
        yaz.LineWeight = obj._LineWeight
        yaz.TypeAlt = obj.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik
        yaz.Border = obj._Border
        yaz.Filled = obj._Filled
        With yaz.Fillcolor
            .R = obj._Fillcolor.R
            .G = obj._Fillcolor.G
            .B = obj._Fillcolor.B
            .i = obj._Fillcolor.Index
            .T = obj._Fillcolor.UseTrueColor
        End With

        FilePut(Fileno, 4, -1)
        FilePut(Fileno, yaz, -1)
        yaz = New Ver1Circle
    End Sub
    ''' <summary>
    ''' Writes code 40, the upper bound of the image's point list, and the image record. It then
    ''' writes the contour count minus one and, for each written contour, that contour's point upper
    ''' bound and its contour record.
    ''' </summary>
    Public Sub save_entities_Image(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim obj As Images = objee1
        Dim vOrigin As New Vector

        Dim yaz As New Ver1Images
        Dim BTypeLength As Integer
        If Not useVisibleLayers Then vOrigin = Class1.ActiveDoc1.aAL
        ' The image is stored as the ID of its entry in Class1.InstalledImages, looked up by
        ' _ImageName. This lookup runs before anything is written for the entity.
        Dim ImageForSave As InstalledImageStructure = Class1.InstalledImages(obj._ImageName)
        yaz.ImageName = ImageForSave.ID
        ' Points and TextCoordinate are assigned as they are, with no clone and no vOrigin shift;
        ' only origin receives the shift.
        yaz.Points = obj.Points
        yaz.TextCoordinate = obj.TextCoordinate
        yaz.ImageScaleX = obj._ImageScaleX
        yaz.ImageScaley = obj._ImageScaley
        yaz.Rotation = obj._Rotation
        yaz.origin = obj._origin + vOrigin
        yaz.Layer = obj._Layer.GlID
        yaz.LineType = obj.MyLineType.id

        With yaz.Color
            .R = obj._Color.R
            .G = obj._Color.G
            .B = obj._Color.B
            .i = obj._Color.Index
            .T = obj._Color.UseTrueColor
        End With

        yaz.LineWeight = obj._LineWeight
        yaz.owner = ownerid
        yaz.LineTypeScale = obj._LineTypeScale
        yaz.kalinlik = obj.kalinlik
        yaz.Border = obj._border
        BTypeLength = obj.Contours.Count - 1
        FilePut(Fileno, 40, -1)
        FilePut(Fileno, obj.Points.Count - 1, -1)
        FilePut(Fileno, yaz, -1)
        FilePut(Fileno, BTypeLength, -1)
        ' The loop covers indices 1 through Count - 1, which is exactly BTypeLength entries. For
        ' example, with three contours BTypeLength is 2, and contours 1 and 2 are written,
        ' matching the count already given to the reader.
        For x As Integer = 1 To obj.Contours.Count - 1
            Dim BTypeObj As Ver1ContourStruc = New Ver1ContourStruc
            BTypeObj.Points = obj.Contours(x).Points
            BTypeObj.TextCoordinate = obj.Contours(x).TextCoordinate
            FilePut(Fileno, obj.Contours(x).Points.Count - 1, -1)
            FilePut(Fileno, BTypeObj, -1)
            BTypeObj = New Ver1ContourStruc
        Next
        yaz = New Ver1Images


    End Sub
    Public Sub save_entities_Solid3d(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
    End Sub
    Public Sub save_entities_camera(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
    End Sub

End Class
