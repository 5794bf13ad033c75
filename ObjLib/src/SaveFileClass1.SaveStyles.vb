' Writes the document's style tables (multiline styles, installed images, materials, attributes
' and dimension styles) to an open binary file, and reads layer records back from one. Each writer
' emits a section as an integer tag, a header integer, one record per item with byte lengths
' written ahead of the data they size, then a 0 and the same tag again, so a reader can loop until
' it meets the 0. Every write uses FilePut with RecordNumber -1, which appends at the current
' position, so sections land in the order the caller invokes these methods on one file number.
' Records that point into another table store that table's id, so the referenced objects must
' already carry their saved IDs. open_layers builds Layers first and only then attaches each layer
' to its page in SayfaCollection, so pages and line types must be loaded before it runs.
Imports System.Runtime.InteropServices
Imports ObjLib.ObjDXF

Partial Public Class SaveFileClass1

    ''' <summary>
    ''' Line types available while reading; open_layers resolves each layer's stored LineType value
    ''' against it, so it must be filled first.
    ''' </summary>
    Dim Ltypes As Collection
    ''' <summary>
    ''' Rebuilt on every call to save_multilinestyles and keyed by style name, holding the records
    ''' exactly as they were written.
    ''' </summary>
    Dim MultilineStyles As Collection
    ''' <summary>
    ''' Layers read by open_layers, keyed by the layer's saved ID as a string.
    ''' </summary>
    Dim Layers As Collection
    Dim SayfaCollection As Collection
    Dim BlockTables As Collection
    ''' <summary>
    ''' Surfaces iterated by save_materials; entries whose name also appears in Class1.SurfacesMats
    ''' get their MyMaterial replaced from there before writing.
    ''' </summary>
    Dim Materials As Collection
    ''' <summary>
    ''' Late-bound, so GlIDCounter is resolved at run time; open_layers increments it once per layer
    ''' to hand out GlIDs.
    ''' </summary>
    Private ActiveDocument As Object

#Region "Multiline Styles"

    ''' <summary>
    ''' Section 11. The header is the style count, each style is preceded by its name length minus
    ''' one, and the section ends with 0 then 11.
    ''' </summary>
    Public Sub save_multilinestyles(ByVal FileNo As Integer)
        MultilineStyles = New Collection
        Dim MultilineStylesN As Integer
        FilePut(FileNo, 11, RecordNumber:=-1)
        MultilineStylesN = ActiveDoc.multilineCollection.Count
        FilePut(FileNo, MultilineStylesN, RecordNumber:=-1)
        ' IDs restart at 1 on every save and are written back onto the live style, so anything
        ' saved later that refers to a multiline style by id sees the renumbered value.
        Dim ID = 0
        For Each _MultilineStyle As MultilineStructure In ActiveDoc.multilineCollection
            ID += 1
            _MultilineStyle.id = ID
            Dim YazilacakYazi As String = _MultilineStyle.Name & ClassActiveDoc1.pp

            Dim MyCodes() As Byte = System.Text.Encoding.UTF8.GetBytes(YazilacakYazi)
            ' The length is stored as the last index, not the count: a 9-byte name is written as
            ' 8, and a reader sizes the array with ReDim(8) to get 9 bytes back.
            Dim Say As Integer = MyCodes.Count - 1

            Dim multilinestyle As New Ver1MultilineStructure
            multilinestyle.Name = MyCodes
            multilinestyle.id = _MultilineStyle.id
            multilinestyle.Scale = _MultilineStyle.Scale
            multilinestyle.Justification = _MultilineStyle.Justification
            multilinestyle.Caps_Line_Start = _MultilineStyle.Caps_Line_Start
            multilinestyle.Caps_Line_End = _MultilineStyle.Caps_Line_End
            multilinestyle.Caps_Arc_Start = _MultilineStyle.Caps_Arc_Start
            multilinestyle.Caps_Arc_End = _MultilineStyle.Caps_Arc_End
            multilinestyle.DisplayJoints = _MultilineStyle.DisplayJoints

            ' The array is sized to the element count, so a style with no elements gets an empty
            ' array, because (-1) means zero items.
            multilinestyle.Elements = New Ver1MultiLineElement(_MultilineStyle.Elements.Count - 1) {}
            For i = 0 To _MultilineStyle.Elements.Count - 1
                Dim multilinestyleelement As New Ver1MultiLineElement
                multilinestyleelement.offset = _MultilineStyle.Elements(i).offset
                ' Only the line type's id is stored, so line types must have their saved IDs
                ' before this runs.
                multilinestyleelement.LineType = _MultilineStyle.Elements(i).LineType.id
                multilinestyleelement.Color.R = _MultilineStyle.Elements(i).Color.R
                multilinestyleelement.Color.G = _MultilineStyle.Elements(i).Color.G
                multilinestyleelement.Color.B = _MultilineStyle.Elements(i).Color.B
                ' Both the RGB and the index are kept, with T recording which one applies;
                ' open_layers uses the same scheme for layer colours.
                multilinestyleelement.Color.i = _MultilineStyle.Elements(i).Color.Index
                multilinestyleelement.Color.T = _MultilineStyle.Elements(i).Color.UseTrueColor
                multilinestyle.Elements(i) = multilinestyleelement
            Next
            FilePut(FileNo, Say, RecordNumber:=-1)
            FilePut(FileNo, multilinestyle, RecordNumber:=-1)
            ' Collection.Add throws ArgumentException on a duplicate key, so two styles sharing a
            ' name stop the save after the first one has already been written to the file.
            MultilineStyles.Add(multilinestyle, _MultilineStyle.Name, Nothing, Nothing)
        Next
        FilePut(FileNo, 0, RecordNumber:=-1)
        FilePut(FileNo, 11, RecordNumber:=-1)

    End Sub


#End Region
#Region "Image Styles"

    ''' <summary>
    ''' Section 12 with header 1. Each image record holds the name length and bytes, the ID, the map
    ''' settings, then the PNG length and the PNG bytes.
    ''' </summary>
    Public Sub save_image_styles(ByVal FileNo As Integer)
        FilePut(FileNo, 12, RecordNumber:=-1)

        FilePut(FileNo, 1, RecordNumber:=-1)
        Dim imageID As Integer = 0
        For Each ImageStyle As InstalledImageStructure In Class1.InstalledImages
            imageID += 1
            ImageStyle.ID = imageID
            Dim yazilacakyazi As String = ImageStyle.imageName & ClassActiveDoc1.pp


            Dim MyCodes() As Byte = System.Text.Encoding.UTF8.GetBytes(yazilacakyazi)
            Dim Say As Integer = MyCodes.Count - 1
            Dim themAuth As New System.IO.MemoryStream

            ' Map images are not encoded, so their stream stays empty.
            If ImageStyle.MapImage = False Then
                ImageStyle.image.Save(themAuth, Drawing.Imaging.ImageFormat.Png)
            End If
            Dim test1 As Byte() = themAuth.ToArray()
            Dim Say123 As Integer = test1.Count - 1
            ' An empty stream would give a length of -1, so it is replaced by a two-byte zero
            ' array. For a map image, Say123 is therefore written as 1 and followed by two zero
            ' bytes.
            If Say123 < 0 Then
                ReDim test1(1)
                Say123 = test1.Count - 1
            End If
            FilePut(FileNo, Say, RecordNumber:=-1)
            FilePut(FileNo, MyCodes, RecordNumber:=-1)
            FilePut(FileNo, ImageStyle.ID, RecordNumber:=-1)   'imageStyleID
            FilePut(FileNo, ImageStyle.MapImage, RecordNumber:=-1) 'MapImage
            FilePut(FileNo, ImageStyle.zoom, RecordNumber:=-1) 'Zoom
            FilePut(FileNo, ImageStyle.PixelCoordX, RecordNumber:=-1) 'PixelCoordX
            FilePut(FileNo, ImageStyle.PixelCoordY, RecordNumber:=-1) 'PixelCoordY
            FilePut(FileNo, ImageStyle.TileWidth, RecordNumber:=-1) 'TileWidth
            FilePut(FileNo, ImageStyle.TileHeight, RecordNumber:=-1)    'TileHeight 
            FilePut(FileNo, ImageStyle.MapProvider, RecordNumber:=-1)    'MapProvider
            FilePut(FileNo, ImageStyle.MapType, RecordNumber:=-1) 'MapType
            FilePut(FileNo, Say123, RecordNumber:=-1)
            FilePut(FileNo, test1, RecordNumber:=-1)

        Next
        FilePut(FileNo, 0, RecordNumber:=-1)
        FilePut(FileNo, 12, RecordNumber:=-1)

    End Sub
#End Region


#Region "Texture Styles"


    Public Sub save_textures(ByVal FileNo As Integer)

    End Sub
#End Region
#Region "Materials"


    ''' <summary>
    ''' Section 22 with header 1. Surfaces are numbered in Class1.SurfacesMats order, and then one
    ''' record is written per Materials entry whose type is handled.
    ''' </summary>
    Public Sub save_materials(ByVal FileNo As Integer)

        FilePut(FileNo, 22, RecordNumber:=-1)

        FilePut(FileNo, 1, RecordNumber:=-1)

        Dim ID As Integer = 0
        ' Class1.SurfacesMats is a 1-based Collection, so IDs run from 1 to Count in collection
        ' order.
        For I = 1 To Class1.SurfacesMats.Count
            ID += 1
            Class1.SurfacesMats(I).ID = ID

            If Materials.Contains(Class1.SurfacesMats(I).Name) Then
                Dim MySurfaceMat As Surface = CType(Class1.SurfacesMats(I), Surface)



            End If
        Next

        ' This matches by name and copies the current MyMaterial from SurfacesMats into the entry
        ' in Materials, so the values written below come from the live surfaces.
        For I = 1 To Materials.Count
            If Class1.SurfacesMats.Contains(Materials(I).Name) Then
                Materials.Item(I).MyMaterial = Class1.SurfacesMats(Materials(I).Name).MyMaterial
            End If
        Next

        For Each MyMaterialK As Surface In Materials
            ' Diffuse, regular and bump surfaces all share this layout, which starts with a
            ' literal 3 as the record type and ends with two texture IDs and the BumpMap value.
            If MyMaterialK.GetMaterialType = MaterialTypes.Diffuse Or MyMaterialK.GetMaterialType = MaterialTypes.Regular Or MyMaterialK.GetMaterialType = MaterialTypes.Bump Then
                Dim MyMaterial As DiffuseShader = CType(MyMaterialK, DiffuseShader)

                Dim YazilacakYazi As String = MyMaterial.Name & ClassActiveDoc1.pp

                Dim MyCodes() As Byte = System.Text.Encoding.UTF8.GetBytes(YazilacakYazi)
                Dim Say As Integer = MyCodes.Count - 1

                FilePut(FileNo, 3, RecordNumber:=-1)
                FilePut(FileNo, MyMaterialK.ID, RecordNumber:=-1)     'ID
                FilePut(FileNo, Say, RecordNumber:=-1)
                FilePut(FileNo, MyCodes, RecordNumber:=-1)

                ' Each colour is written as a Vector of its R, G and B, so a reader must read
                ' three Vector values here.
                FilePut(FileNo, New Vector(MyMaterial.Ambient.R, MyMaterial.Ambient.G, MyMaterial.Ambient.B), RecordNumber:=-1) 'Ambient
                FilePut(FileNo, New Vector(MyMaterial.Diffuse.R, MyMaterial.Diffuse.G, MyMaterial.Diffuse.B), RecordNumber:=-1) 'Diffuse
                FilePut(FileNo, New Vector(MyMaterial.Specular.R, MyMaterial.Specular.G, MyMaterial.Specular.B), RecordNumber:=-1) 'Specular

                FilePut(FileNo, MyMaterial.AmbientFactor, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Freshnel, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Reflection, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Alpha, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Ior, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.shinees, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Roughness, RecordNumber:=-1)

                FilePut(FileNo, MyMaterial.Emissive, RecordNumber:=-1)
                ' A texture ID of 0 marks "no texture". Texture IDs must therefore be non-zero for
                ' a reader to tell the two cases apart.
                If Not MyMaterial.MyTexture Is Nothing Then
                    FilePut(FileNo, MyMaterial.MyTexture.ID, RecordNumber:=-1)
                Else
                    FilePut(FileNo, 0, RecordNumber:=-1)
                End If

                If Not MyMaterial.MyBumpTexture Is Nothing Then
                    FilePut(FileNo, MyMaterial.MyBumpTexture.ID, RecordNumber:=-1)
                Else
                    FilePut(FileNo, 0, RecordNumber:=-1)
                End If

                FilePut(FileNo, MyMaterial.BumpMap, RecordNumber:=-1)
            End If

            ' Glass records begin with the shader's own Type value instead of a literal and stop
            ' after Roughness, with no emissive, texture or bump fields. Types matched by neither
            ' branch write nothing at all.
            If MyMaterialK.GetMaterialType = MaterialTypes.Glass Then
                Dim MyMaterial As GlassShader = CType(MyMaterialK, GlassShader)

                Dim YazilacakYazi As String = MyMaterial.Name & ClassActiveDoc1.pp

                Dim MyCodes() As Byte = System.Text.Encoding.UTF8.GetBytes(YazilacakYazi)
                Dim Say As Integer = MyCodes.Count - 1

                FilePut(FileNo, MyMaterial.Type, RecordNumber:=-1)
                FilePut(FileNo, MyMaterialK.ID, RecordNumber:=-1)     'ID
                FilePut(FileNo, Say, RecordNumber:=-1)

                FilePut(FileNo, MyCodes, RecordNumber:=-1)

                FilePut(FileNo, New Vector(MyMaterial.Ambient.R, MyMaterial.Ambient.G, MyMaterial.Ambient.B), RecordNumber:=-1) 'Ambient
                FilePut(FileNo, New Vector(MyMaterial.Diffuse.R, MyMaterial.Diffuse.G, MyMaterial.Diffuse.B), RecordNumber:=-1) 'Diffuse
                FilePut(FileNo, New Vector(MyMaterial.Specular.R, MyMaterial.Specular.G, MyMaterial.Specular.B), RecordNumber:=-1) 'Specular

                FilePut(FileNo, MyMaterial.AmbientFactor, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Freshnel, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Reflection, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Alpha, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Ior, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.shinees, RecordNumber:=-1)
                FilePut(FileNo, MyMaterial.Roughness, RecordNumber:=-1)
            End If
        Next

        FilePut(FileNo, 0, RecordNumber:=-1)
        FilePut(FileNo, 22, RecordNumber:=-1)


    End Sub
#End Region
#Region "Attributes"

    ''' <summary>
    ''' Section 15. Each attribute writes four lengths (name, default value, prompt, then the
    ''' ClassActiveDoc1.aAk bytes), then those bytes, then the structure.
    ''' </summary>
    Public Sub save_attributes(ByVal FileNo As Integer)

        FilePut(FileNo, 15, RecordNumber:=-1)

        FilePut(FileNo, 1, RecordNumber:=-1) ' MaxID=1
        Dim ID As Integer = 0

        For Each MyAttribute As AttributeStructure In Class1.ActiveDoc1.Attributes

            ID += 1
            ' Attributes are renumbered from 1 in collection order, and the new ID is both stored
            ' on the source and written in the record.
            MyAttribute.ID = ID
            Dim Attribute As New Ver1AttributeYapi

            Dim yazilacakyazi As String = ClassActiveDoc1.aAk
            Dim MyCodes2() As Byte = System.Text.Encoding.UTF8.GetBytes(yazilacakyazi)

            Attribute.Type1 = MyAttribute.Type
            Attribute.InsertPt = MyAttribute.InsertPt
            ' Each text field has ClassActiveDoc1.pp appended before encoding, as every other
            ' saved string in this file does, and the length written below is taken after that
            ' append.
            Attribute.Name = System.Text.Encoding.UTF8.GetBytes(MyAttribute.Name & ClassActiveDoc1.pp)
            Attribute.DefaultValue = System.Text.Encoding.UTF8.GetBytes(MyAttribute.DefaultValue & ClassActiveDoc1.pp)
            Attribute.Promt = System.Text.Encoding.UTF8.GetBytes(MyAttribute.Promt & ClassActiveDoc1.pp)
            ' Only the text style's id is stored, so text styles must already carry their saved
            ' IDs.
            Attribute.TextStyle = MyAttribute.TextStyle.id
            Attribute.TextJustification = MyAttribute.TextJustification
            Attribute.TextHeight = MyAttribute.TextHeight
            Attribute.TextRotation = MyAttribute.TextRotation
            Attribute.Invisible = MyAttribute.Invisible
            Attribute.Verify = MyAttribute.Verify
            Attribute.Lock = MyAttribute.Lock
            Attribute.Constant = MyAttribute.Constant
            Attribute.ID = MyAttribute.ID

            ' These three lengths are written in the order name, default value, prompt. A reader
            ' has to size the three arrays in the same order before it reads the structure.
            FilePut(FileNo, Attribute.Name.Count - 1, RecordNumber:=-1)
            FilePut(FileNo, Attribute.DefaultValue.Count - 1, RecordNumber:=-1)
            FilePut(FileNo, Attribute.Promt.Count - 1, RecordNumber:=-1)

            FilePut(FileNo, MyCodes2.Count - 1, RecordNumber:=-1)
            FilePut(FileNo, MyCodes2, RecordNumber:=-1)
            FilePut(FileNo, Attribute, RecordNumber:=-1)
            Attribute = Nothing
        Next
        FilePut(FileNo, 0, RecordNumber:=-1)

        FilePut(FileNo, 15, RecordNumber:=-1)

    End Sub


#End Region
#Region "Dimension Styles"

    ''' <summary>
    ''' Section 13. The header is the style count and, unlike the other writers, existing style IDs
    ''' are kept rather than renumbered.
    ''' </summary>
    Public Sub save_dimention_styles(ByVal FileNo As Integer)
        FilePut(FileNo, 13, RecordNumber:=-1)
        Dim max_ID As Integer = Class1.ActiveDoc1.DimensionStyles.Count
        FilePut(FileNo, max_ID, RecordNumber:=-1)
        Dim i, j, k, l As Integer
        For Each dimstyle As DimensionStyle In Class1.ActiveDoc1.DimensionStyles
            Dim YaziliyaziName As String = dimstyle.name & ClassActiveDoc1.pp
            Dim ss As Byte() = System.Text.Encoding.UTF8.GetBytes(YaziliyaziName)
            i = ss.Count - 1
            Dim _dimensiontyle As New Ver1DimensionStyle
            _dimensiontyle.name = ss
            _dimensiontyle.id = dimstyle.id

            _dimensiontyle.DimLineColor.R = dimstyle.DimLineColor.R
            _dimensiontyle.DimLineColor.G = dimstyle.DimLineColor.G
            _dimensiontyle.DimLineColor.B = dimstyle.DimLineColor.B
            _dimensiontyle.DimLineColor.i = dimstyle.DimLineColor.Index
            _dimensiontyle.DimLineColor.T = dimstyle.DimLineColor.UseTrueColor


            _dimensiontyle.DimLineLineweight = dimstyle.DimLineLineweight
            _dimensiontyle._DimLineKalinlik = dimstyle._DimLineKalinlik
            _dimensiontyle.BaseLineSpacing = dimstyle.BaseLineSpacing
            _dimensiontyle.ExtLineColor.R = dimstyle.ExtLineColor.R
            _dimensiontyle.ExtLineColor.G = dimstyle.ExtLineColor.G
            _dimensiontyle.ExtLineColor.B = dimstyle.ExtLineColor.B
            _dimensiontyle.ExtLineColor.i = dimstyle.ExtLineColor.Index
            _dimensiontyle.ExtLineColor.T = dimstyle.ExtLineColor.UseTrueColor

            _dimensiontyle.ExtLineLineweight = dimstyle.ExtLineLineweight
            _dimensiontyle._ExtLineKalinlik = dimstyle._ExtLineKalinlik

            _dimensiontyle.ExtLineOffset = dimstyle.ExtLineOffset
            _dimensiontyle.ExtLineExtend = dimstyle.ExtLineExtend
            _dimensiontyle.ArrowSize = dimstyle.ArrowSize
            _dimensiontyle.CenterMarkSize = dimstyle.CenterMarkSize
            _dimensiontyle.MarkerType = dimstyle.MarkerType
            ' Arrows and the text style are stored by their ID, so those objects must be numbered
            ' before this section is written.
            _dimensiontyle.LeaderArrow = dimstyle.LeaderArrow.ID
            _dimensiontyle.DimArrow1 = dimstyle.DimArrow1.ID
            _dimensiontyle.DimArrow2 = dimstyle.DimArrow2.ID
            _dimensiontyle.TextStyle = dimstyle.TextStyle.id
            _dimensiontyle.TextColor.R = dimstyle.TextColor.R
            _dimensiontyle.TextColor.G = dimstyle.TextColor.G
            _dimensiontyle.TextColor.B = dimstyle.TextColor.B
            _dimensiontyle.TextColor.i = dimstyle.TextColor.Index
            _dimensiontyle.TextColor.T = dimstyle.TextColor.UseTrueColor
            _dimensiontyle.TextHeight = dimstyle.TextHeight
            _dimensiontyle.DIMJUST = dimstyle.DIMJUST
            _dimensiontyle.DIMTAD = dimstyle.DIMTAD
            _dimensiontyle.TextOffset = dimstyle.TextOffset
            _dimensiontyle.DimScaleOverall = dimstyle.DimScaleOverall
            _dimensiontyle.DIMTIH = dimstyle.DIMTIH
            _dimensiontyle.DIMTOH = dimstyle.DIMTOH


            Dim YaziliyaziData1 As String = dimstyle.prefix & ClassActiveDoc1.pp
            Dim tt As Byte() = System.Text.Encoding.UTF8.GetBytes(YaziliyaziData1)
            j = tt.Count - 1
            _dimensiontyle.prefix = tt

            Dim yaziliyaziData2 As String = dimstyle.suffix & ClassActiveDoc1.pp

            Dim ttt As Byte() = System.Text.Encoding.UTF8.GetBytes(yaziliyaziData2)
            k = ttt.Count - 1
            _dimensiontyle.suffix = ttt

            _dimensiontyle.AngularPrecision = dimstyle.AngularPrecision
            _dimensiontyle.LengthPrecision = dimstyle.LengthPrecision

            Dim yaziliyaziData3 As String = dimstyle.m_dimpost & ClassActiveDoc1.pp

            Dim tttt As Byte() = System.Text.Encoding.UTF8.GetBytes(yaziliyaziData3)
            l = tttt.Count - 1
            _dimensiontyle.m_dimpost = tttt

            ' The decimal separator gets the same pp suffix and last-index length as the other
            ' four strings in this record.
            Dim DecSep As String = dimstyle.DecimalSeparator & ClassActiveDoc1.pp
            Dim _DecSep As Byte() = System.Text.Encoding.UTF8.GetBytes(DecSep)
            Dim p As Integer
            p = _DecSep.Count - 1
            _dimensiontyle.DecimalSeparator = _DecSep

            _dimensiontyle.DimScaleLinear = dimstyle.DimScaleLinear
            _dimensiontyle.DimLengthUnits = dimstyle.DimLengthUnits
            _dimensiontyle.DimAngularUnits = dimstyle.DimAngularUnits
            _dimensiontyle.FractionalType = dimstyle.FractionalType
            _dimensiontyle.suppressLinearLeadingZeros = dimstyle.suppressLinearLeadingZeros
            _dimensiontyle.suppressLinearTrailingZeros = dimstyle.suppressLinearTrailingZeros
            _dimensiontyle.suppressAngularLeadingZeros = dimstyle.suppressAngularLeadingZeros
            _dimensiontyle.suppressAngularTrailingZeros = dimstyle.suppressAngularTrailingZeros
            _dimensiontyle.suppressZeroFeet = dimstyle.suppressZeroFeet
            _dimensiontyle.suppressZeroInches = dimstyle.suppressZeroInches
            _dimensiontyle.DimRoundoff = dimstyle.DimRoundoff

            ' The lengths go out as name, prefix, suffix, decimal separator, then dimpost, which
            ' differs from the order the fields are filled above. A reader must follow this
            ' written order.
            FilePut(FileNo, i, RecordNumber:=-1)
            FilePut(FileNo, j, RecordNumber:=-1)
            FilePut(FileNo, k, RecordNumber:=-1)
            FilePut(FileNo, p, RecordNumber:=-1)
            FilePut(FileNo, l, RecordNumber:=-1)
            FilePut(FileNo, _dimensiontyle, RecordNumber:=-1)
            _dimensiontyle = Nothing
        Next
        FilePut(FileNo, 0, RecordNumber:=-1)
        FilePut(FileNo, 13, RecordNumber:=-1)

    End Sub

#End Region

    ''' <summary>
    ''' Reads the layer section, whose opening integer has already been matched by the caller. It
    ''' reads name lengths and layer records until a 0 length, then the closing integer, and then
    ''' links each layer to its page.
    ''' </summary>
    Public Sub open_layers(ByVal Fileno As Integer)
        Dim Header_Length = 20
        Dim ID As Integer = 0
        Dim StructLen As Integer = 0
        ' This consumes the section's header integer. Its value is not used.
        FileGet(Fileno, ID)

        While Header_Length <> 0
            FileGet(Fileno, Header_Length)
            ' progressBaraEkle is given the byte count just read, which is 4 for each Integer here
            ' and the structure's marshalled size below.
            progressBaraEkle(4)
            If Header_Length = 0 Then
                FileGet(Fileno, ID)
                progressBaraEkle(4)
                Exit While
            End If
            StructLen = Header_Length
            ' Seek is 1-based, so the bytes left are LOF - Seek + 1. For example, with LOF 1000
            ' and Seek 990 there are 11 bytes left, so a length of 11, which needs a 12-byte name,
            ' is rejected.
            If StructLen < 0 OrElse CLng(StructLen) >= LOF(Fileno) - Seek(Fileno) + 1 Then
                Throw New System.IO.InvalidDataException()
            End If
            Dim _Layer As New Ver1Layers
            ' The header holds the last index, so ReDim(StructLen) gives StructLen + 1 bytes.
            ' FileGet fills the array at that size, which is why the length has to be set before
            ' the structure is read.
            ReDim _Layer.Name(StructLen)
            FileGet(Fileno, _Layer)
            progressBaraEkle(Marshal.SizeOf(_Layer))

            Dim NewLayer As New Layers

            With NewLayer
                ' Trim removes only whitespace from the decoded name. Any pp bytes the writer
                ' appended that are not whitespace remain in the name.
                .Name = System.Text.Encoding.UTF8.GetString(_Layer.Name).Trim()


                ' T false means the saved index selects the colour, while T true rebuilds it from
                ' R, G and B. This mirrors how colours are written in the save methods.
                If _Layer.color.T = False Then
                    .color = New AciColor(_Layer.color.i)
                Else
                    .color = New AciColor(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                End If

                .isFrozen = _Layer.isFrozen
                .IsLocked = _Layer.IsLocked
                .IsVisible = _Layer.IsVisible
                .LineType = Ltypes(_Layer.LineType)
                ._LineWeight = _Layer.LineWeight
                .Kalinlik = _Layer.Kalinlik
                .Plot = _Layer.Plot

                .Transparency = _Layer.Transparency
                .IsShowScale = _Layer.IsShowScale
                .Owner = _Layer.owner
            End With

            ' Collection.Add throws on a duplicate key, so two records with the same ID abort the
            ' load.
            Layers.Add(NewLayer, _Layer.ID.ToString)

        End While


        ' Linking happens only after the whole section is read. Owner is the page id, the key
        ' open_pages files each page under in SayfaCollection; a missing key throws.
        For Each Layer As Layers In Layers
            Dim MySayfa As SayfaStructure = SayfaCollection.Item(CStr(Layer.Owner))
            ActiveDocument.GlIDCounter += 1
            Layer.GlID = ActiveDocument.GlIDCounter
            ' LayerCollection is keyed by layer name, so two layers with the same name on one page
            ' make this Add fail.
            MySayfa.LayerCollection.Add(Layer.Name, Layer)

            Dim gc As New GCHandle
            ' A normal GCHandle keeps the layer reachable for as long as the handle is allocated,
            ' and its IntPtr form is what gets stored in Handle.
            gc = GCHandle.Alloc(Layer)

            Layer.Handle = GCHandle.ToIntPtr(gc)

            ' This clears only the local copy. The allocated handle stays valid through the IntPtr
            ' stored in Layer.Handle.
            gc = Nothing

        Next


    End Sub

End Class
