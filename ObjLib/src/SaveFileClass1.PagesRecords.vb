' Writes the active document's page list to a file opened by number with FilePut, and reads it
' back with FileGet; it also declares the Ver1 field-layout structures. save_pages writes the
' Integer 4 and the page count. It then writes, for each page, a length-prefixed UTF-8 name, the
' page id and the first viewport's pan, scale, rotation, view, border, wireframe and map-pan
' values, and closes with a 0 and another 4. open_pages reads records until it meets a 0 length,
' rebuilding each page into the class field D keyed by id. It then copies D into
' ActiveDoc.ActivePages keyed by name and makes D's first entry the active page. The format has no
' per-field markers, so both methods must agree exactly on the order and type of every value.
Imports System.Text
Partial Public Class SaveFileClass1
    ''' <summary>
    ''' Pages rebuilt by open_pages, keyed by their id as text; Collection indexes from 1, and Add
    ''' throws on a key already present, so two pages with the same id stop the load.
    ''' </summary>
    Dim D As New Collection
    Dim otherCollection As Collection
    ''' <summary>
    ''' Pages are written in the order ActivePages.Values yields them, and open_pages adds them to D
    ''' in that same file order.
    ''' </summary>
    Public Sub save_pages(ByVal Fileno As Integer)
        Dim i, k, l As Integer
        Dim byteDizi() As Byte
        i = ActiveDoc.ActivePages.Count
        ' A leading Integer 4 and then the page count; open_pages reads one Integer before
        ' entering its record loop.
        FilePut(Fileno, 4)
        FilePut(Fileno, i)
        For Each P As SayfaStructure In ActiveDoc.ActivePages.Values
            ' The appended CrLf is stripped by Trim on load; because it adds 2 bytes, every name
            ' gives at least 2 bytes and k at least 1, so k can never be the 0 that ends the list.
            byteDizi = System.Text.Encoding.UTF8.GetBytes(P.SayfaAdi & vbCrLf)
            ' k is the last index, not the length: "P1" plus CrLf is 4 bytes, so 3 is written, and
            ' open_pages declares byteDizi(3), which again has 4 elements.
            k = byteDizi.Count - 1
            FilePut(Fileno, k)
            FilePut(Fileno, byteDizi)
            ' A constant 1 between the name and the id; open_pages reads it into dl and keeps
            ' nothing of it.
            FilePut(Fileno, 1)
            FilePut(Fileno, P.id)
            ' Only viewport 0 of each page is written, whatever other viewports the page has.
            FilePut(Fileno, P.ViewPort(0).PanPt)
            FilePut(Fileno, P.ViewPort(0).ScaleFactor)
            FilePut(Fileno, P.ViewPort(0).RotationAngle)
            l = 0
            ' View passes through the Integer l so it is always written as a 4-byte Integer,
            ' matching the Integer that open_pages reads back.
            l = P.ViewPort(0).View
            FilePut(Fileno, l)
            FilePut(Fileno, P.ViewPort(0).BORDER)
            FilePut(Fileno, P.ViewPort(0).Wireframe)
            FilePut(Fileno, P.ViewPort(0).GMapPan)
        Next

        ' The 0 stands where the next name length would be and ends the loop in open_pages; the
        ' trailing 4 is then read into k there.
        FilePut(Fileno, 0)
        FilePut(Fileno, 4)
    End Sub
    ''' <summary>
    ''' Rebuilds ActivePages from records in save_pages' order; the file position must already be at
    ''' that data. Pages are added to ActivePages only after the loop, so a failed read inside the
    ''' loop leaves ActivePages empty.
    ''' </summary>
    Public Sub open_pages(ByVal Fileno As Integer)
        ActiveDoc.ActivePages.Clear()
        Dim dl, k, l As Integer
        ' dl starts non-zero only so the While test passes once; the first read inside the loop
        ' overwrites it.
        dl = 4
        k = 0

        ' One Integer is read here before the records start, and k only receives it.
        FileGet(Fileno, k)

        While dl <> 0
            FileGet(Fileno, dl)
            ' A length of 0 marks the end of the list; the Integer after it is read so the file
            ' position moves past the whole block before leaving.
            If dl = 0 Then
                FileGet(Fileno, k)
                Exit While
            End If
            ' Declaring byteDizi(dl) gives dl + 1 elements, which is the byte count that
            ' save_pages encoded as Count - 1.
            Dim byteDizi(dl) As Byte
            Dim sec As New SayfaStructure
            ' The bytes are read through the Array variable s, and the array's preset size decides
            ' how many bytes FileGet takes; byteDizi is then pointed back at s.
            Dim s As Array = byteDizi
            FileGet(Fileno, s)
            byteDizi = s

            ' Trim removes the CrLf that save_pages appended, together with any leading or
            ' trailing spaces of the name itself.
            sec.SayfaAdi = System.Text.Encoding.UTF8.GetString(byteDizi).Trim
            ' Reads the constant 1 written after the name; dl is overwritten again at the top of
            ' the next pass.
            FileGet(Fileno, dl)
            FileGet(Fileno, sec.id)
            ' Called before the viewport reads, because those reads write into sec.ViewPort(0).
            createViewPort(ActiveDoc, sec)
            FileGet(Fileno, sec.ViewPort(0).PanPt)
            FileGet(Fileno, sec.ViewPort(0).ScaleFactor)
            FileGet(Fileno, sec.ViewPort(0).RotationAngle)

            l = 0
            ' View travels as a 4-byte Integer through l, matching save_pages.
            FileGet(Fileno, l)

            sec.ViewPort(0).View = l
            FileGet(Fileno, sec.ViewPort(0).BORDER)
            FileGet(Fileno, sec.ViewPort(0).Wireframe)
            FileGet(Fileno, sec.ViewPort(0).GMapPan)
            ' Keeps lastPageCount above every loaded id: ids 0, 2 and 5 leave it at 6 or higher.
            If sec.id >= ActiveDoc.lastPageCount Then ActiveDoc.lastPageCount = sec.id + 1
            ' Layers, selected items and the active color, line weight and line-type scale are not
            ' part of the page record, so each loaded page gets fresh values here.
            sec.LayerCollection = New Dictionary(Of String, Layers)
            sec.SecilenCizgiler = New List(Of IntPtr)
            sec.ActiveColorIndex = New AciColor(256)
            sec.ActiveLineWeight = LineWeight.ByLayer
            sec.ActiveLineTypeScale = 1
            ' Pages go into D first, so every record is read before any page reaches ActivePages.
            D.Add(sec, sec.id.ToString)
        End While
        ' Copies D into ActivePages keyed by trimmed name and points each page at viewport 0, the
        ' only viewport the file stores.
        For Each Sayfa As SayfaStructure In D
            Sayfa.SayfaAdi = Sayfa.SayfaAdi.Trim
            ActiveDoc.ActivePages.Add(Sayfa.SayfaAdi, Sayfa)
            Sayfa.activeViewPortSay = 0
            Sayfa.activeViewPort = Sayfa.ViewPort(0)
        Next
        ' Collection indexes from 1, so D(1) is the first entry of D; if D has no entries, this
        ' index throws.
        ActiveDoc.ActiveTab = D(1).SayfaAdi

        ' The active page is looked up by name in ActivePages, so it is the same object that was
        ' added from D for that tab.
        ActiveDoc.activePage = ActiveDoc.ActivePages(ActiveDoc.ActiveTab)
        ActiveDoc.activePage.activeViewPortSay = 0
        ActiveDoc.activePage.activeViewPort = ActiveDoc.activePage.ViewPort(0)
    End Sub

    ''' <summary>
    ''' Color value embedded in most Ver1 entity structures, as Color and, where present, as
    ''' Fillcolor.
    ''' </summary>
    Public Structure Ver1AciColor
        Public i As Short
        Public R As Byte
        Public G As Byte
        Public B As Byte
        Public T As Boolean
    End Structure

    ''' <summary>
    ''' Same fields as Ver1Circle, with EndAngle and StartAngle added between Radius and Type.
    ''' </summary>
    Public Structure Ver1Arc
        Public ID As Integer
        Public HandleNo As Integer
        Public Center As Vector
        Public Radius As Double
        Public EndAngle As Double
        Public StartAngle As Double
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
    End Structure

    ''' <summary>
    ''' Name, DefaultValue and Promt hold text as Byte arrays, not String.
    ''' </summary>
    Public Structure Ver1AttributeYapi
        Public Type1 As Integer
        Public InsertPt As Vector
        Public Name() As Byte
        Public DefaultValue() As Byte
        Public Promt() As Byte
        Public TextStyle As Integer
        Public TextJustification As Integer
        Public TextHeight As Double
        Public TextRotation As Double
        Public Invisible As Boolean
        Public Verify As Boolean
        Public Lock As Boolean
        Public Constant As Boolean
        Public ID As Integer
    End Structure

    Public Structure Ver1Block
        Public Name() As Byte
        Public Cathegory() As Byte
        Public ID As Integer
        Public Fixscale As Boolean
        Public Scale As Vector
        Public FixsHeight As Double
        Public Origin As Vector
    End Structure

    ''' <summary>
    ''' Holds every Ver1Solid3d field in the same order, with SurfaceID added before Smooth and with
    ''' Position, Forward, Up, Right and Zoom added at the end.
    ''' </summary>
    Public Structure Ver1Camera
        Public ID As Integer
        Public HandleNo As Integer
        Public Points() As Vector
        Public Faces() As Vector
        Public Name() As Byte
        Public center As Vector
        Public matrix() As Single
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public SurfaceID As Integer
        Public Smooth As Boolean
        Public ArmaturTypeID As Integer
        Public ObjPhysicsID As Integer
        Public Position As Vector
        Public Forward As Vector
        Public Up As Vector
        Public Right As Vector
        Public Zoom As Double
    End Structure

    Public Structure Ver1Circle
        Public ID As Integer
        Public HandleNo As Integer
        Public Center As Vector
        Public Radius As Double
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
    End Structure

    ''' <summary>
    ''' Unlike the other Ver1 structures, which keep text in Byte arrays, name and description here
    ''' are String fields.
    ''' </summary>
    Public Structure Ver1CizgiTipi
        Public name As String
        Public description As String
        Public LineTypeScale As Double
        Public Lenght As Double
        Public Handle As Integer
    End Structure

    Public Structure Ver1ContourStruc
        Public Points() As PolylineVertex
        Public TextCoordinate() As Vector
    End Structure

    ''' <summary>
    ''' Ver1Dimenion2 repeats these fields in the same order and adds Usertext at the end.
    ''' </summary>
    Public Structure Ver1Dimenion
        Public style As Integer
        Public Rotation As Double
        Public definitionPoint As Vector
        Public FirstLineStrtPt As Vector
        Public FirstLineEndPt As Vector
        Public SecondLineStrtPt As Vector
        Public SecondLineEndPt As Vector
        Public firstreferencepoint As Vector
        Public secondreferencepoint As Vector
        Public midTextPoint As Vector
        Public dimensionType As DimensionType
        Public attachmentPoint As MTextAttachmentPoint
        Public lineSpacingStyle As MTextLineSpacingStyle
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
    End Structure

    Public Structure Ver1Dimenion2
        Public style As Integer
        Public Rotation As Double
        Public definitionPoint As Vector
        Public FirstLineStrtPt As Vector
        Public FirstLineEndPt As Vector
        Public SecondLineStrtPt As Vector
        Public SecondLineEndPt As Vector
        Public firstreferencepoint As Vector
        Public secondreferencepoint As Vector
        Public midTextPoint As Vector
        Public dimensionType As DimensionType
        Public attachmentPoint As MTextAttachmentPoint
        Public lineSpacingStyle As MTextLineSpacingStyle
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Usertext() As Byte
    End Structure

    ''' <summary>
    ''' DimLineLineweight is an Integer while ExtLineLineweight is a LineWeight, so the two
    ''' line-weight settings do not share a type.
    ''' </summary>
    Public Structure Ver1DimensionStyle
        Public name() As Byte
        Public id As Integer
        Public DimLineColor As Ver1AciColor
        Public DimLineLineweight As Integer
        Public _DimLineKalinlik As Double
        Public BaseLineSpacing As Double
        Public ExtLineColor As Ver1AciColor
        Public ExtLineLineweight As LineWeight
        Public _ExtLineKalinlik As Double
        Public ExtLineOffset As Double
        Public ExtLineExtend As Double
        Public ArrowSize As Double
        Public CenterMarkSize As Double
        Public MarkerType As Integer
        Public LeaderArrow As Integer
        Public DimArrow1 As Integer
        Public DimArrow2 As Integer
        Public TextStyle As Integer
        Public TextColor As Ver1AciColor
        Public TextHeight As Double
        Public DIMJUST As Integer
        Public DIMTAD As Integer
        Public TextOffset As Double
        Public DimScaleOverall As Double
        Public DIMTIH As Integer
        Public DIMTOH As Integer
        Public prefix() As Byte
        Public suffix() As Byte
        Public AngularPrecision As Short
        Public LengthPrecision As Short
        Public m_dimpost() As Byte
        Public DecimalSeparator() As Byte
        Public DimScaleLinear As Double
        Public DimLengthUnits As LinearUnitType
        Public DimAngularUnits As AngleUnitType
        Public FractionalType As FractionFormatType
        Public suppressLinearLeadingZeros As Boolean
        Public suppressLinearTrailingZeros As Boolean
        Public suppressAngularLeadingZeros As Boolean
        Public suppressAngularTrailingZeros As Boolean
        Public suppressZeroFeet As Boolean
        Public suppressZeroInches As Boolean
        Public DimRoundoff As Double
    End Structure

    Public Structure Ver1EdgePt
        Public Faceno As Integer
        Public FaceSurfaceID As Integer
        Public PtNo As Integer
        Public tX As Double
        Public tY As Double
    End Structure

    ''' <summary>
    ''' Shares the common entity fields of Ver1Arc, with m_center, m_MajorAxisPt and Ratio in place
    ''' of Center and Radius.
    ''' </summary>
    Public Structure Ver1Ellipse
        Public ID As Integer
        Public HandleNo As Integer
        Public m_center As Vector
        Public m_MajorAxisPt As Vector
        Public Ratio As Double
        Public m_startAngle As Double
        Public m_endAngle As Double
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
    End Structure

    Public Structure Ver1Hatch
        Public Points() As PolylineVertex
        Public Origin As Vector
        Public Rotation As Double
        Public PatternName() As Byte
        Public HatchAngle As Double
        Public HatchScale As Double
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
    End Structure

    Public Structure Ver1Images
        Public ImageName As Integer
        Public Points() As Vector
        Public TextCoordinate() As Vector
        Public ImageScaleX As Double
        Public ImageScaley As Double
        Public Rotation As Double
        Public origin As Vector
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
    End Structure

    ''' <summary>
    ''' Angle is a Vector rather than a single value, and fixscale is a Double here while
    ''' Ver1Block.Fixscale is a Boolean.
    ''' </summary>
    Public Structure Ver1Insert
        Public BlockName() As Byte
        Public Origin As Vector
        Public Scale As Vector
        Public Angle As Vector
        Public fixscale As Double
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
    End Structure

    Public Structure Ver1Layers
        Public Name() As Byte
        Public color As Ver1AciColor
        Public isFrozen As Boolean
        Public IsLocked As Boolean
        Public IsVisible As Boolean
        Public LineType As Integer
        Public LineWeight As LineWeight
        Public Kalinlik As Double
        Public Plot As Boolean
        Public Transparency As Boolean
        Public IsShowScale As Double
        Public ID As Integer
        Public owner As Integer
    End Structure

    Public Structure Ver1Leader
        Public style As Integer
        Public points() As PolylineVertex
        Public DimText() As Byte
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
    End Structure

    Public Structure Ver1Light
        Public LightType As Integer
        Public ObjeID As Integer
        Public LightPower As Double
        Public LightColor As Vector
        Public Uzunluk As Double
        Public Genislik As Double
        Public Yukseklik As Double
        Public SpotAngle As Double
        Public FalloffAngle As Double
        Public IESid As Integer
    End Structure

    Public Structure Ver1Line
        Public ID As Integer
        Public HandleNo As Integer
        Public StartPt As Vector
        Public EndPt As Vector
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
    End Structure

    Public Structure Ver1MultiLineElement
        Public offset As Double
        Public Color As Ver1AciColor
        Public LineType As Integer
    End Structure

    ''' <summary>
    ''' Same fields in the same order as Ver1Polyline, with mlStyle added at the end.
    ''' </summary>
    Public Structure Ver1Multiline
        Public ID As Integer
        Public HandleNo As Integer
        Public Points() As PolylineVertex
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Closed As Boolean
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
        Public mlStyle As Integer
    End Structure

    ''' <summary>
    ''' Elements is an array of Ver1MultiLineElement, each carrying its own offset, Color and
    ''' LineType.
    ''' </summary>
    Public Structure Ver1MultilineStructure
        Public Name() As Byte
        Public Scale As Double
        Public Justification As Integer
        Public Caps_Line_Start As Boolean
        Public Caps_Line_End As Boolean
        Public Caps_Arc_Start As Boolean
        Public Caps_Arc_End As Boolean
        Public DisplayJoints As Boolean
        Public Elements() As Ver1MultiLineElement
        Public id As Integer
    End Structure

    ''' <summary>
    ''' Coordinates are three separate Double fields rather than a Vector as in the other entity
    ''' structures.
    ''' </summary>
    Public Structure Ver1Point
        Public ID As Integer
        Public HandleNo As Integer
        Public x As Double
        Public y As Double
        Public z As Double
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
    End Structure

    Public Structure Ver1Polyline
        Public ID As Integer
        Public HandleNo As Integer
        Public Points() As PolylineVertex
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Closed As Boolean
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
    End Structure

    Public Structure Ver1Solid3d
        Public ID As Integer
        Public HandleNo As Integer
        Public Points() As Vector
        Public Faces() As Vector
        Public Name() As Byte
        Public center As Vector
        Public matrix() As Single
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Smooth As Boolean
        Public ArmaturTypeID As Integer
        Public ObjPhysicsID As Integer
    End Structure

    ''' <summary>
    ''' textStr holds the string as bytes, and the Boolean MText flag shares this one layout with
    ''' MLineWidth and MlineSpacing.
    ''' </summary>
    Public Structure Ver1Text
        Public ID As Integer
        Public HandleNo As Integer
        Public Origin As Vector
        Public MText As Boolean
        Public [Type] As Integer
        Public Layer As Integer
        Public LineType As Integer
        Public Color As Ver1AciColor
        Public LineWeight As LineWeight
        Public TypeAlt As Integer
        Public owner As Integer
        Public LineTypeScale As Double
        Public kalinlik As Double
        Public Border As Boolean
        Public Filled As Boolean
        Public Fillcolor As Ver1AciColor
        Public TextStyle As Integer
        Public FontSize As Single
        Public textStr() As Byte
        Public Angle As Vector
        Public Scale As Vector
        Public AttributeNameID As Integer
        Public AttachmentPoint As AttachmentPointStyle
        Public MLineWidth As Double
        Public MlineSpacing As Double
    End Structure
End Class
