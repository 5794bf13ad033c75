Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Base of every drawing entity. A layer holds its entities as GCHandle pointers (Handle), and the
''' renderer sets colour and width before calling Draw. Draw replays display list ID, which regen
''' compiles from drawalt; ID 0 means no list, and drawalt runs directly. Move, Rotate, Mirror and
''' MoveGrip only draw a preview; the *End members change the stored geometry.
''' </summary>
Partial Public MustInherit Class Entity
    ''' <summary>
    ''' Entity kind as the file and DXF code compare it: 1 line, 2 point, 3 polyline, 4 circle,
    ''' 7 text, 8 mtext, 9 insert, 10 hatch, 12 solid, 13 multiline, 14 spline, 18 leader,
    ''' 40 image, 41 ray, 42 construction line, 44 arc, 45 ellipse.
    ''' </summary>
    Public Type As Integer
    ''' <summary>
    ''' Type numbers under the names callers reach through Entity.Types.
    ''' </summary>
    Public Enum Types
        line = EntityType.Line : point = EntityType.Point : polyline = EntityType.PolyLine : circle = EntityType.Circle
        text = EntityType.Text : mtext = EntityType.Mtext2 : insert = EntityType.Insert : hatch = EntityType.Hatch
        multiline = EntityType.MultiLine : spline = EntityType.Spline : image = EntityType.Image : arc = EntityType.Arc
        ellipse = EntityType.Ellipse : rayline = EntityType.RayLine : constline = EntityType.ConstLine
        DimentionLeader = EntityType.Leader : DimentionLinear = EntityType.DimentionLinear : DimentionAligned = EntityType.DimentionAligned
        DimentionRadius = EntityType.DimentionRadius : DimentionDiameter = EntityType.DimentionDiameter : DimentionAngular = EntityType.DimentionAngular
        DIMENTION = EntityType.dimension : DIMENTION_LINEAR = EntityType.DimentionLinear : DIMENTION_ALIGNED = EntityType.DimentionAligned
        DIMENTION_ANGULAR = EntityType.DimentionAngular
        ''' <summary>A compound of several entities (its kind in TypeAlt, PolyLineObj.Multilinetypes) and a group.</summary>
        Compound = 80 : Grup = 81
    End Enum
    ''' <summary>TypeAlt of a polyline that is a path, and of one that clips an insert (PolyLineObj.spatial_filter_ref_handle).</summary>
    Public Enum enmSubGroupEntity
        Path = 790 : ClipPath = 791
    End Enum
    ''' <summary>TypeAlt of a planning closing object.</summary>
    Public Enum tipAlt
        KAPAMAOBJ = 792
    End Enum
    ''' <summary>
    ''' ObjLib.EntTypes reached through Entity, with the hatch and image numbers; inside entity
    ''' classes this is the EntTypes their code names.
    ''' </summary>
    Public Enum EntTypes
        Point = Global.ObjLib.EntTypes.Point : ent_Text = Global.ObjLib.EntTypes.ent_Text : Text = Global.ObjLib.EntTypes.Text
        blkInsert = Global.ObjLib.EntTypes.blkInsert : Leader = Global.ObjLib.EntTypes.Leader
        AG1_Hat = Global.ObjLib.EntTypes.AG1_Hat : AG1_direk = Global.ObjLib.EntTypes.AG1_direk : EtiketDirek = Global.ObjLib.EntTypes.EtiketDirek
        Hatch = EntityType.Hatch : image = EntityType.Image
    End Enum
    Public TypeAlt As Integer
    Public ID As Integer
    Public Handle As IntPtr
    Public Selected As Boolean
    Public _Layer As Layers
    Public _Color As AciColor
    Public _LineWeight As LineWeight
    Public _LineTypeScale As Double = 1
    Public MyLineType As CizgiTipi
    ''' <summary>
    ''' Pixel width drawn for _LineWeight, set by LineWeightUpdate.
    ''' </summary>
    Public kalinlik As Double
    ''' <summary>
    ''' 1 draws the entity in this pass, 0 culls it, a negative value hides it until shown again.
    ''' </summary>
    Public cizilebilir As Integer = 1
    Public GroupNo As Integer
    Public CubeNo As Integer
    Public BOundingBox As RectangleF
    Public GripPoints() As Vector
    Public xData As Dictionary(Of String, AttributeStructureShort)
    Public Attributes As Dictionary(Of String, AttributeStructureShort)

    <DisplayName("Color"), Category("General"), Description("Color"), Editor(GetType(UITypeEditor_Layer_color), GetType(UITypeEditor))>
    Public Property Color As AciColor
        Get
            Return _Color
        End Get
        Set(value As AciColor)
            _Color = value
        End Set
    End Property

    ''' <summary>The entity type, under the name the PDF export reads.</summary>
    Public ReadOnly Property IsA As Integer
        Get
            Return Type
        End Get
    End Property

    ''' <summary>The entity type, under the name the hatch boundary search reads.</summary>
    <Browsable(False)>
    Public ReadOnly Property EntityNameID As Integer
        Get
            Return Type
        End Get
    End Property

    ''' <summary>The entity's own name, its handle: the object snap tells an entity from another one by it.</summary>
    <Browsable(False)>
    Public ReadOnly Property ObjectName As String
        Get
            Return Handle.ToString
        End Get
    End Property

    <DisplayName("Linetype scale"), Category("General"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property LinetypeScale As Double
        Get
            Return _LineTypeScale
        End Get
        Set(value As Double)
            _LineTypeScale = value
        End Set
    End Property

    ''' <summary>
    ''' True when the line type has a dash pattern, so the entity is drawn segment by segment.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property kesikliCizgi As Boolean
        Get
            Return MyLineType IsNot Nothing AndAlso MyLineType.segments IsNot Nothing AndAlso MyLineType.segments.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Entity scale times the line type's own scale; a zero product counts as 1.
    ''' </summary>
    Protected Function OlcekliCizgiTipi() As Double
        Dim sf As Double = LinetypeScale * MyLineType.LineTypeScale
        If sf = 0 Then sf = 1
        Return sf
    End Function
    ''' <summary>
    ''' Page position of a model point for Print: scaled, pan subtracted, Y negated.
    ''' </summary>
    Public Shared Function EkranNoktasi(ByVal p As Vector, ByVal Panpt As Vector, ByVal scale1 As Vector) As PointF
        Return New PointF(CSng(p.X * scale1.X - Panpt.X), CSng(-(p.Y * scale1.Y - Panpt.Y)))
    End Function
    ''' <summary>
    ''' Reflection of v across the line through p1 and p2 (which must differ).
    ''' </summary>
    Public Shared Function AynaNokta(ByVal v As Vector, ByVal p1 As Vector, ByVal p2 As Vector) As Vector
        Dim d As Vector = p2 - p1
        Dim u As Double = Vector.dot_product(v - p1, d) / Vector.dot_product(d, d)
        Dim ayak As Vector = p1 + d * u
        Return ayak * 2 - v
    End Function
    ''' <summary>
    ''' v scaled about p1, each axis by its own factor.
    ''' </summary>
    Public Shared Function OlcekNokta(ByVal v As Vector, ByVal p1 As Vector, ByVal sFactor As Vector) As Vector
        Return New Vector(p1.X + (v.X - p1.X) * sFactor.X, p1.Y + (v.Y - p1.Y) * sFactor.Y, p1.Z + (v.Z - p1.Z) * sFactor.Z)
    End Function
    ''' <summary>
    ''' colour index, layer name, line type, line type scale, line weight — the order
    ''' GenelOzellikleriAta reads.
    ''' </summary>
    Protected Function GenelOzellikler() As ArrayList
        Dim liste As New ArrayList
        liste.Add(_Color.Index)
        liste.Add(_Layer.Name)
        liste.Add(MyLineType)
        liste.Add(_LineTypeScale)
        liste.Add(_LineWeight)
        Return liste
    End Function
    ''' <summary>
    ''' The colour a fill shows: the fill colour itself, or for index 0 or 256 the entity's own
    ''' colour when it has one, else the layer's.
    ''' </summary>
    Protected Function DolguRengi(ByVal fill As AciColor) As AciColor
        If fill IsNot Nothing AndAlso fill.Index <> 0 AndAlso fill.Index <> 256 Then Return fill
        If _Color IsNot Nothing AndAlso (_Color.UseTrueColor OrElse (_Color.Index <> 0 AndAlso _Color.Index <> 256)) Then Return _Color
        If _Layer IsNot Nothing Then Return _Layer.color
        Return _Color
    End Function
    ''' <summary>
    ''' The start of GetList: the kind of entity and its layer, tab-separated as Arc's list (one history line).
    ''' </summary>
    Protected Function ListeBasligi() As String
        Return Me.GetType.Name & Chr(9) & "Layer: " & If(_Layer Is Nothing, "", _Layer.Name) & Chr(9)
    End Function

    Public MustOverride Sub Clone(ByRef Obj As Entity)
    Public MustOverride Sub regen()
    Public MustOverride Sub BBoxupdate()
    Public MustOverride Sub Draw()
    Public MustOverride Sub drawalt()
    Public MustOverride Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    Public MustOverride Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
    Public MustOverride Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    Public MustOverride Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    Public MustOverride Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
    Public MustOverride Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
    Public MustOverride Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
    Public MustOverride Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
    Public MustOverride Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
    Public MustOverride Function GetList() As String
    Public MustOverride Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    Public MustOverride Sub LineWeightUpdate()
    Public MustOverride Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
    Public MustOverride Sub GetProperties(ByRef Prop As ArrayList)
    Public MustOverride Sub SetProperties(ByVal Prop As ArrayList)
End Class
