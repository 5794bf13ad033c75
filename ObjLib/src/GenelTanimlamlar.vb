' Plain data holders used across the library: a cube record of IntPtr handles, polyline segment
' selection state, photon samples, four kinds of light info, per-page drawing state with its
' viewports, wall and line-type styles, text style settings, region records and a serializable
' evaluation record, plus a property-grid colour editor. Most classes are only public fields. The
' light and viewport classes wrap some fields in attributed properties so a PropertyGrid lists
' them under named categories. Getters of the numeric light properties round to four decimals
' while setters store the raw value, so the field and its property can disagree. Apart from these
' wrappers, only CizgiTipi.Clone and RenkEditor.PaintValue hold logic.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Drawing

Public Class KdTreeCube
    Public RectCube As kdCubeVert
    ''' <summary>
    ''' Declares two slots, indexes 0 and 1, both IntPtr.Zero until assigned.
    ''' </summary>
    Public Cube(1) As IntPtr
    Public id As IntPtr
    ''' <summary>
    ''' Created empty with each instance, so callers can Add at once; FaceSay is a separate field
    ''' and nothing here keeps it equal to the list's count.
    ''' </summary>
    Public Faceler As New List(Of IntPtr)
    Public FaceSay As Integer
    Public Seviye As Integer
End Class
Public Class SegmentlerStr
    ''' <summary>
    ''' Declared without a type, so it is Object and can hold any entity.
    ''' </summary>
    Public Obje
    ''' <summary>
    ''' Not created here; a caller must assign a Collection before adding points.
    ''' </summary>
    Public points As Collection
    Public SecimID As Integer
    Public PolyLineSegNo As Integer
    Public Kullanildi As Boolean
    Public SecimPtNo As Integer
    Public SaatYonu As Boolean
    Public Selected As Boolean
    Public GroupNo As Integer

End Class
Public Class PhotonItem
    Public Energy As Double
    Public Color As Color3d
    Public Position As Vector
    Public Normal As Vector

    Public Level As Integer
    Public KdCubeNo As Integer
End Class
Public Class Photons
    ''' <summary>
    ''' Starts as Nothing; the holder must create the list before use.
    ''' </summary>
    Public PhotonItems As ArrayList
End Class
Public Class LightIesInfoPoint
    Public ID As Integer
    Public Obje As ObjeYeni
    Public LightPower As Double

    ''' <summary>
    ''' Backs the Color property below; both are public, so a write through either is seen by the
    ''' other.
    ''' </summary>
    Public LightColor As AciColor
    <System.ComponentModel.Category("General")>
    <System.ComponentModel.Description("True color of the object.")>
    <Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property Color As AciColor
        Get
            Return LightColor
        End Get
        Set(value As AciColor)
            LightColor = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Power")>
    <System.ComponentModel.Category("Lighting")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property power As Double
        Get
            ' Reads are rounded but the field keeps full precision, so a stored 1.234567 shows as
            ' 1.2346 in the grid while LightPower still holds 1.234567.
            Return Math.Round(LightPower, 4)
        End Get
        Set(value As Double)
            LightPower = value
        End Set
    End Property

End Class
Public Class LightIesInfoSun
    Public ID As Integer
    Public Obje As ObjeYeni
    Public LightPower As Double

    Public LightColor As AciColor
    <System.ComponentModel.Category("General")>
    <System.ComponentModel.Description("True color of the object.")>
    <Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property Color As AciColor
        Get
            Return LightColor
        End Get
        Set(value As AciColor)
            LightColor = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Sun Power")>
    <System.ComponentModel.Category("Lighting")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property power As Double
        Get
            ' Same rounding as the point light: the field keeps the raw value.
            Return Math.Round(LightPower, 4)
        End Get
        Set(value As Double)
            LightPower = value
        End Set
    End Property
End Class
Public Class LightIesInfoArea
    Public ID As Integer
    Public Obje As ObjeYeni
    Public LightPower As Double

    Public LightColor As AciColor
    <System.ComponentModel.Category("General")>
    <System.ComponentModel.Description("True color of the object.")>
    <Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property Color As AciColor
        Get
            Return LightColor
        End Get
        Set(value As AciColor)
            LightColor = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Power")>
    <System.ComponentModel.Category("Lighting")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property power As Double
        Get
            Return Math.Round(LightPower, 4)
        End Get
        Set(value As Double)
            LightPower = value
        End Set
    End Property
    ''' <summary>
    ''' These are fields, not properties, so a PropertyGrid does not list them.
    ''' </summary>
    Public Uzunluk As Double
    Public Genislik As Double
    Public Yukseklik As Double

End Class
Public Class LightIesInfoSpot
    Public ID As Integer
    Public Obje As ObjeYeni
    Public LightPower As Double

    Public LightColor As AciColor
    <System.ComponentModel.Category("General")>
    <System.ComponentModel.Description("True color of the object.")>
    <Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property Color As AciColor
        Get
            Return LightColor
        End Get
        Set(value As AciColor)
            LightColor = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("Power")>
    <System.ComponentModel.Category("Lighting")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property power As Double
        Get
            Return Math.Round(LightPower, 4)
        End Get
        Set(value As Double)
            LightPower = value
        End Set
    End Property
    ''' <summary>
    ''' Raw storage behind SpotAngle1 and FalloffAngle1, which the grid shows under the names
    ''' without the suffix.
    ''' </summary>
    Public SpotAngle As Double
    Public FalloffAngle As Double
    <System.ComponentModel.DisplayName("SpotAngle")>
    <System.ComponentModel.Category("Spot Parameters")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property SpotAngle1 As Double
        Get
            ' Rounded for display only; a setter value of 30.123456 is stored unchanged and read
            ' back as 30.1235.
            Return Math.Round(SpotAngle, 4)
        End Get
        Set(value As Double)
            SpotAngle = value
        End Set
    End Property
    <System.ComponentModel.DisplayName("FalloffAngle")>
    <System.ComponentModel.Category("Spot Parameters")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property FalloffAngle1 As Double
        Get
            Return Math.Round(FalloffAngle, 4)
        End Get
        Set(value As Double)
            FalloffAngle = value
        End Set
    End Property
End Class
Public Class SayfaStructure
    Public SayfaAdi As String
    ''' <summary>
    ''' Unlike UndoRedoCollection, these two are not created here and start as Nothing.
    ''' </summary>
    Public SecilenCizgiler As List(Of IntPtr)
    Public LayerCollection As Dictionary(Of String, Layers)
    ''' <summary>
    ''' Keyed by the undo counter as text.
    ''' </summary>
    Public UndoRedoCollection As New Dictionary(Of String, EventItem)
    Public UndoRedoDuzey As Integer
    Public ByLayerColor As AciColor
    Public ByBlockColor As AciColor
    Public ActiveLayerIndex As Layers
    Public ActiveColorIndex As AciColor
    Public ActiveLineType As CizgiTipi
    Public ActiveLineTypeScale As Double
    ''' <summary>
    ''' A new page draws with ByLayer weight and falls back to W25 as its default.
    ''' </summary>
    Public ActiveLineWeight As LineWeight = LineWeight.ByLayer
    Public DefaultLineWeight As LineWeight = LineWeight.W25
    ''' <summary>
    ''' Declares four slots (0 to 3), all Nothing until assigned; activeViewPort is a separate
    ''' reference and is not set from this array here.
    ''' </summary>
    Public ViewPort(3) As ViewPortStructure
    Public activeViewPort As ViewPortStructure
    Public activeViewPortSay As Integer

    Public BaseViewPort As New ViewPortStructure
    Public id As Integer

    ''' <summary>
    ''' Four empty lists are created with each page, so they can be appended to without a null
    ''' check.
    ''' </summary>
    Public PowerBuses As New ArrayList
    Public PowerLines As New ArrayList

    Public TesisatBuses As New ArrayList
    Public TesisatLines As New ArrayList


End Class
Public Class ViewPortStructure

    Private _view2 As ViewPortName
    Public Left As Double
    Public Top As Double

    Public width As Double
    Public Height As Double

    Public RotationAngle As Vector
    Public ScaleFactor As Vector
    Public PanPt As Vector
    Public GMapPan As Vector
    ''' <summary>
    ''' Public and also exposed through the ID property; both reach the same storage.
    ''' </summary>
    Public _id As Integer
    Public Type As Integer = 0

    Private bwm As Boolean
    <System.ComponentModel.Category("Viewport")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property Wireframe As Boolean
        Get
            Return bwm
        End Get
        Set(value As Boolean)
            bwm = value
        End Set
    End Property

    <System.ComponentModel.Category("Viewport")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property View As ViewPortName
        Get
            Return _view2
        End Get
        Set(value As ViewPortName)
            _view2 = value
        End Set
    End Property

    ''' <summary>
    ''' New viewports show a border and are not hidden.
    ''' </summary>
    Public BORDER As Boolean = True
    Public HIDDEN As Boolean = False
    <System.ComponentModel.Category("Viewport")>
    <System.ComponentModel.DefaultValue("1.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property ID As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

End Class
Public Class DuvarStyle
    Public ID As Integer
    Public Name As String
    Public DisYuzey As String
    Public IcYuzey As String
    Public Kalinlik As Double
    Public Yukseklik As Double
    Public LineWeight As Double
End Class
Public Class CizgiTipi
    Public name, description As String
    Public LineTypeScale As Double
    Public segments As New Collection
    Public Lenght As Double
    Public id As Integer
    ''' <summary>
    ''' Builds a new CizgiTipi field by field; id is not copied and stays 0 in the clone, and the
    ''' clone gets its own Collection so adding to one list does not change the other.
    ''' </summary>
    Public Function Clone() As CizgiTipi
        Dim LineTypei2 As New CizgiTipi
        LineTypei2.name = Me.name
        LineTypei2.description = Me.description
        LineTypei2.LineTypeScale = Me.LineTypeScale
        LineTypei2.Lenght = Me.Lenght
        LineTypei2.segments = New Collection

        ' When the source has no segment list, the clone keeps the empty Collection made above
        ' rather than Nothing.
        If Not Me.segments Is Nothing Then
            ' Typing the loop variable makes each item convert to CizgiTipiSegType, so an item of
            ' another type throws InvalidCastException part way through the copy.
            For Each i As CizgiTipiSegType In Me.segments

                LineTypei2.segments.Add(i)
            Next
        End If
        Return LineTypei2
    End Function
End Class
Public Class TextStylesInfo
    Public Name As String
    Public windowsFont As Font
    Public FontName As String
    Public FontSize As Single
    Public FontStyle As FontStyle
    Public isUnderline As Boolean
    Public isStrikeout As Boolean
    Public isBackward As Boolean
    Public isUpsideDown As Boolean
    Public isVertical As Boolean
    Public obliqueAngle As Double
    Public widthFactor As Double
    Public AlnoRenFont As FontConnectionInfo
    Public id As Integer
End Class
''' <summary>
''' Marked Serializable so instances, with their arrays and child collection, can go through the
''' .NET serialization formatters.
''' </summary>
<System.Serializable()>
Public Class reginfo

    Public RegionArea As Double
    Public segmentNolar As ArrayList
    Public SegmentPtler() As Vector
    Public MainRegion As Boolean
    Public Counter As Boolean
    Public RegionNo As Integer
    Public ChildRegionNo As Integer
    Public ChildRegions As New Collection
End Class
<System.Serializable()>
Public Class EvaluationStructure
    ''' <summary>
    ''' Fixed arrays of 128 Integers and 68 Strings are created with each instance.
    ''' </summary>
    Public RegInf1(127) As Integer
    Public RegInf2(67) As String
    Public KeyStr As String
    Public UrunAdi As String
    Public user_PC As String
    Public user_GUID As String
    Public reg_date As Date
    Public CheckCount As Integer
    Public LicensePeriod As Integer
    Public LastCheck As Date
    Public DemoStartDate As Date
    Public DemoCheckCount As Integer
    Public DemoLastCheckDate As Date
End Class
Public Class RenkEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Returning True makes the property grid call PaintValue to draw a swatch beside the value.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Sub PaintValue(ByVal e As System.Drawing.Design.PaintValueEventArgs)
        Dim renkMalzemes As New System.Drawing.Color
        Dim txtStr As String
        Dim fnt As System.Drawing.Font
        Dim fTamiliesAdi As System.Drawing.FontFamily = Nothing
        Dim FontSize As Single = Nothing

        fTamiliesAdi = FontFamily.GenericSansSerif
        FontSize = 8

        ' A Nothing value throws NullReferenceException here, before any drawing.
        txtStr = My.Resources.RESMALZEME & e.Value.ToString

        fnt = New Font(fTamiliesAdi, FontSize, FontStyle.Regular)
        ' The value is converted to Color implicitly; a value of another type throws
        ' InvalidCastException.
        renkMalzemes = e.Value

        ' Left is fixed at 1 and width and height are cut by 1, so the swatch sits one pixel
        ' inside the top and right of the cell.
        Dim boundsMalzemes As New Rectangle(1, e.Bounds.Top + 1, e.Bounds.Width - 1, e.Bounds.Height - 1)
        Using brushMalzemes As New SolidBrush(renkMalzemes)
            e.Graphics.FillRectangle(brushMalzemes, boundsMalzemes)
        End Using
        ' The font is not in a Using block, so it is disposed here by hand.
        fnt.Dispose()
    End Sub

End Class
