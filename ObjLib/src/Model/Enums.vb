' Entity type numbers are stored in the native file and compared as numbers across the parts
' (1 line, 2 point, 3 polyline, 4 circle, 7 text, 8 mtext, 9 insert, 10 hatch, 12 solid, 13 multiline,
' 14 spline, 18 leader, 19 and 190-193 dimensions, 40 image, 41 ray, 42 xline, 44 arc, 45 ellipse,
' 47 transmission line, 48 pole, 501-505 installation blocks). The other spellings callers use share these numbers.
Public Enum EntityType
    Line = 1 : LINECAD = 1 : _Line = 1
    Point = 2
    PolyLine = 3 : polylines = 3 : polyline3d = 3 : POLYLINE2D = 3 : PolyLine_3dPolyline = 3 : LwPolyline = 3 : _LwLine = 3
    _Lw3DPolyline = 3 : _Polyline = 3 : ClosedPolyline = 3 : PolygonMesh3d = 3 : PolyfaceMesh = 3 : Poly = 3 : COLORSHADEDPOLYLINE = 3
    Circle = 4 : CIRCLECAD = 4 : _Circle = 4
    Text = 7 : MText = 7
    Mtext2 = 8
    Insert = 9 : BlockInsert = 9 : BLOCK_INSERT = 9 : BLOCKCAD = 9 : Block = 9 : linkedObject = 9 : ProjeEntity = 9 : zincirprofil = 9 : schemeontrafod = 9
    Hatch = 10
    Solid = 12 : Solid3d = 12 : camera = 12 : light = 12
    MultiLine = 13 : MLINECAD = 13
    Spline = 14
    Leader = 18
    DimentionLinear = 19 : Dimention_Linear = 19 : LinearDimension = 19 : dimension = 19 : annodimension = 19
    DimentionAligned = 190 : Dimention_Aligned = 190 : AlignedDimension = 190
    DimentionRadius = 191 : Dimention_Radius = 191 : RadialDimension = 191
    DimentionDiameter = 192 : Dimention_Diameter = 192 : DiametricDimension = 192
    DimentionAngular = 193 : Dimention_Angular = 193 : AngularDimension = 193
    Image = 40 : Images = 40
    RayLine = 41 : Ray = 41 : Ray_Line = 41 : RAYCAD = 41
    ConstLine = 42 : XLine = 42 : Const_line = 42 : XLINECAD = 42
    Arc = 44 : ARCCAD = 44 : _Arc = 44
    Ellipse = 45 : Elips = 45
    EnhHat = 47
    Direk = 48 : IlkDirek = 48 : eskienh = 48
    catenary = 49
    ProjePolyline = 51
    KabloPolyline = 501 : TESISATCAD = 501
    attdef = 60 : xref = 61 : Seqend = 62 : Viewport = 63 : Helix = 64 : ToleranceSymbol = 65 : Plane = 66 : CREATEBOUND_TOOL = 67
End Enum

''' <summary>Entity type numbers under the names the block and dimension code uses.</summary>
Public NotInheritable Class ObjectType
    Public Const cizgi As Integer = 1, LINE As Integer = 1, Nesne_Line As Integer = 1
    Public Const Point As Integer = 2, Nokta As Integer = 2
    Public Const Polyline As Integer = 3, PLINE As Integer = 3, Nesne_PolyLine As Integer = 3
    Public Const Circle As Integer = 4, Nesne_Circle As Integer = 4
    Public Const TextObject As Integer = 7, TEXT_ As Integer = 7
    Public Const MTEXT As Integer = 8
    Public Const Blok As Integer = 9, BLOCK_INSERT As Integer = 9
    Public Const Hatch As Integer = 10
    Public Const ObjeYeni As Integer = 12
    Public Const MultiLine As Integer = 13
    Public Const Spline As Integer = 14, Nesne_Spline As Integer = 14
    Public Const DIMENTIONLINEAR As Integer = 19, DirectionalDimension As Integer = 19
    Public Const OCT_RADIAL_DIMENSION As Integer = 191, RadiusDimension As Integer = 191
    Public Const img As Integer = 40, GoruntuDosyasi As Integer = 40
    Public Const Arc As Integer = 44, yay As Integer = 44, Nesne_Arc As Integer = 44
    Public Const ELLIPSE As Integer = 45, elips As Integer = 45, Nesne_Ellipse As Integer = 45
    Public Const Profil As Integer = 50
    Public Const TESISAT_PRIZ As Integer = 505
    Public Const cizgi3d As Integer = 70, Rectangle As Integer = 71, ListTextObject As Integer = 72, Sayfa As Integer = 73
    Public Const CoordDimensionRight As Integer = 74, CoordDimensionTop As Integer = 75
    Public Const strTransmissionObj As String = "TransmissionObj"
End Class

Public Enum EntTypes
    Point = 2 : ent_Text = 7 : Text = 7 : blkInsert = 9 : Blockinsert = 9 : Leader = 18
    AG1_Hat = 756 : AG1_direk = 761 : EtiketDirek = 769
End Enum

Public Enum EntTypeEnum
    polyline2d = 3 : text = 7 : mtext = 8 : blockinsert = 9 : BLKREF = 9 : SOLID3D = 12
    dimention_linear = 19 : DimentionThings = 192 : dimention_aligned = 190 : dimention_radius = 191 : dimention_diameter = 192 : dimention_angular = 193
End Enum

Public Enum ObjType
    LINE = 1 : POLYLINE = 3 : Camera = 12 : ARC = 44
End Enum

Public Enum ObjName
    ObjeYeni = 12
End Enum

''' <summary>TypeAlt values.</summary>
Public Enum EntityTypeDik
    EnvCamera_700 = 700
End Enum

''' <summary>Type numbers the native file uses for the block entities written by these names.</summary>
Public Enum DrawType
    Circle = 4 : text = 7 : light = 12 : Multiline = 13
End Enum

''' <summary>Renderer light kinds; the native file keeps them as 801 to 805 in the light record.</summary>
Public Enum LightType
    Point = 801 : Sun = 802 : Spot = 803 : Area = 804 : Ies = 805 : Parallel = 806
End Enum

''' <summary>Undo records: 0 added and 1 deleted are also passed as numbers; other names share the event their undo handles.</summary>
Public Enum UndoRedoEvent
    Eklendi = 0 : Added = 0 : Add = 0 : EklenmisObje = 0 : _nesne_ekle = 0 : Yeni = 0 : Create = 0 : YaratmaGeriAlindi = 0
    Silindi = 1 : Deleted = 1 : Delete = 1 : ErasedObjesi = 1
    LayerDegisti = 2 : EntityLayerChanged = 2
    AttributeChange = 3 : ByBlock = 4 : BlockozetByInsert = 5 : BlockyapByInsert = 6
    GripDegisti = 7 : Grip = 7 : GripMove = 7 : UPoints = 7 : EditVertex = 7 : LineVertexChanged = 7 : ArcChanged = 7
    MirrorMove = 8
    RotateMove = 9 : Rotate = 9
    ScaleMove = 10 : Scale = 10
    TasindiRefPt = 11 : Move = 11 : MOVEEND = 11 : Tasi = 11
    DegistiGrip = 12 : StartPt = 12 : _startPoint_degistir = 12
    DegistiRefpt = 13 : EndPt = 13 : _endPoint_degistir = 13
    TasindiScalee = 14 : TasindiRefPt3d = 15
    TasindiAngle = 16 : scaleCircle = 16
    Offset = 17 : Modify = 18 : _nesne_güncelle = 19 : PolylineConverted = 20 : Changed = 21 : MoveEntLastBase = 22
    UDaireYaricap = 23 : UArkYaricap = 24 : UEllipse = 25 : Uarc = 26
End Enum

''' <summary>How the cursor position is shown (Form1.KoordinatStyleChange: 0, 1, 2).</summary>
Public Enum CoordType
    Cartesian = 0
    Polar = 1
    Circular = 2
End Enum

''' <summary>Viewport directions; stored as a number in the native file. 0 is the unset value.</summary>
Public Enum ViewPortName
    UNDEFINED = 0
    Top = 1 : ust = 1 : Topview = 1 : PlanView = 1 : PLAN = 1 : PLAN_VIEW = 1 : ACTIVE_WCS_TOP_VIEW = 1
    Front = 2 : ACTIVE_WCS_FRONT_VIEW = 2 : Back = 3 : ACTIVE_WCS_BACK_VIEW = 3
    Left = 4 : Right = 5 : Isometric = 6 : Perspective = 7 : ObjectUCS = 7 : Base = 9 : ObjectFront = 10
    PlanLeft = 11 : PlanRight = 12 : PlanTop = 13 : PlanBottom = 14 : ACTIVE_WCS_BOTTOM_VIEW = 14
    SE = 15 : NW = 16 : NE = 17 : SW = 18 : SEiso = 19 : Aksonometrik = 7
    OTHER_3D = 21 : OTHER_POINT_OF_VIEW = 22 : UserView = 23
End Enum

''' <summary>DXF dimension type (group 70).</summary>
Public Enum DimensionType
    Linear = 0 : Aligned = 1 : Angular = 2 : Diameter = 3 : Radius = 4 : Angular2Line = 5 : Ordinate = 6
End Enum

''' <summary>DXF MTEXT attachment point (group 71).</summary>
Public Enum MTextAttachmentPoint
    TopLeft = 1 : TopCenter = 2 : TopRight = 3 : MiddleLeft = 4 : MiddleCenter = 5 : MiddleRight = 6 : BottomLeft = 7 : BottomCenter = 8 : BottomRight = 9
End Enum

Public Enum AttachmentPointStyle
    TopLeft = 1 : TopCenter = 2 : TopRight = 3 : MiddleLeft = 4 : MiddleCenter = 5 : MiddleRight = 6 : BottomLeft = 7 : BottomCenter = 8 : BottomRight = 9
End Enum

''' <summary>DXF MTEXT line spacing style (group 73).</summary>
Public Enum MTextLineSpacingStyle
    AtLeast = 1 : Exact = 2
End Enum

''' <summary>DXF DIMAUNIT.</summary>
Public Enum AngleUnitType
    DecimalDegrees = 0 : Decimal_Degrees = 0 : DegreesMinutesSeconds = 1 : Gradians = 2 : Radians = 3 : SurveyorUnits = 4
End Enum

''' <summary>DXF DIMLUNIT.</summary>
Public Enum LinearUnitType
    Scientific = 1 : [Decimal] = 2 : Engineering = 3 : Architectural = 4 : Fractional = 5 : WindowsDesktop = 6
End Enum

''' <summary>DXF DIMFRAC.</summary>
Public Enum FractionFormatType
    Horizontal = 0 : Diagonal = 1 : NotStacked = 2
End Enum

''' <summary>The drawing's point style, numbered 0 to 19 in the order of the point style list: the mark (dot, none, plus,
''' cross, tick) alone, in a circle, in a square, in both (the default 8 is the cross in a circle).</summary>
Public Enum PointType
    NOKTA = 0 : NOKTA_YOK = 1 : NOKTA_ARTI = 2 : NOKTA_CARPI = 3 : NOKTA_CIZGI = 4
    NOKTA_DAIRE = 5 : NOKTA_DAIRE_OK = 6 : NOKTA_DAIRE_ARTI = 7 : NOKTA_DAIRE_CARPI = 8 : NOKTA_DAIRE_CIZGI = 9
    NOKTA_KARE = 10 : NOKTA_KARE_OK = 11 : NOKTA_KARE_ARTI = 12 : NOKTA_KARE_CARPI = 13 : NOKTA_KARE_CIZGI = 14
    NOKTA_DAIRE_KARE = 15 : NOKTA_DAIRE_KARE_OK = 16 : NOKTA_DAIRE_KARE_ARTI = 17 : NOKTA_DAIRE_KARE_CARPI = 18 : NOKTA_DAIRE_KARE_CIZGI = 19
End Enum

Public Enum SurfaceType
    Shinydiffusemat = 0 : Glass = 1 : Mirror = 2 : Plastic = 3 : Prosedural = 4
End Enum

Public Enum RenderModes
    Wiremode = 0 : ShadedMode = 1 : ShadedWireMode = 2
End Enum

Public Enum MaterialTypes
    Regular = 0 : Diffuse = 1 : Glass = 2 : Bump = 3
End Enum

Public Enum secimTip
    Standard = 0 : STANDART = 0 : Obje = 0 : ObjeSec = 0 : Face = 2 : YuzeyNormal = 2 : hepsi = 0
    Cizgi_Arc_Poly = 0 : ENDLINEMOVEOBJ = 0 : HORIZONTAL_SECIM_MODE = 6 : VERTICAL_SECIM_MODE = 7 : SOLIDPART_EDITION_MODE = 8 : USER = 0
End Enum

Public Enum ObjShapeCollisionType
    ConvexHullShape = 0 : ConvexTriangleMeshShape = 1
End Enum

Public Enum ObjConstraintsType
    Hinge = 0 : Gear = 1 : Motor = 2
End Enum

''' <summary>DXF colour numbers: 256 ByLayer.</summary>
Public Enum CizgiRengi
    Byblock = 0 : Bylayer = 256
End Enum

''' <summary>Dimension centre mark (DIMCEN sign): 0 none, 1 mark, 2 line.</summary>
Public Enum MarkerTypeDim
    None = 0 : Mark = 1 : Line = 2
End Enum

''' <summary>DXF INSUNITS.</summary>
Public Enum DrawingUnits
    Unitless = 0 : Inches = 1 : Feet = 2 : Millimeters = 4 : Centimeters = 5 : Meters = 6
End Enum

''' <summary>DXF colour numbers: 0 ByBlock, 7 white, 256 ByLayer.</summary>
Public Enum ACI_Internals
    ByBlock = 0 : white = 7 : ByLayer = 256
End Enum

''' <summary>The 3D solid edits whose previews the UCS gizmo draws (DrawingMode: 1500 move, 1501 rotate, 1505 scale) and the handle the drag follows (DrawingMode_alt: 0 free move from the base point, 1 to 3 along the UCS X, Y, Z axis, 4 in plan then up).</summary>
Public Module GizmoModes
    Public Const DIMENSIONAL As Integer = 1500, ROTATE As Integer = 1501, SCALE_3D As Integer = 1505
    Public Const MOVE As Integer = 0, XMOVE As Integer = 1, YMOVE As Integer = 2, ZMOVE As Integer = 3, Move_GraphMove As Integer = 4
End Module

''' <summary>Form1.CoordinatUCSStyle: 0 takes the world unit axes as the UCS axes.</summary>
Public Enum UCS_WCS
    UCS = 0
End Enum

''' <summary>TypeAlt of a solid that carries a dimension's text.</summary>
Public Enum ShapeType
    DIM_TEXT_ALT = 802
End Enum

''' <summary>Type numbers of the attribute definition and image records (EntityType).</summary>
Public Enum CadObjTypes
    IMAGE = EntityType.Image : ATTDEF = EntityType.attdef
End Enum

''' <summary>How a transmission line runs; a cable line is not edited vertex by vertex.</summary>
Public Enum TransmissionType
    Kablo = 1
End Enum

''' <summary>Soil kind under a pole's foundation.</summary>
Public Enum enhZeminTip
    DiG_ZeminTipi = 0
End Enum
