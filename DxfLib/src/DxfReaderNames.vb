''' <summary>Entity, section and block names the DXF reader (DxfMain.EntityBlocks) compares with the value lines it reads.</summary>
Public NotInheritable Class DxfConst
    Public Shared ReadOnly Property [ENTITIES] As String = "ENTITIES"
    Public Shared ReadOnly Property [LayerDefaultName] As String = "0"
    Public Shared ReadOnly Property [LINE] As String = "LINE"
    Public Shared ReadOnly Property [LWPOLYLINE] As String = "LWPOLYLINE"
    Public Shared ReadOnly Property [TEXT] As String = "TEXT"
    Public Shared ReadOnly Property [MTEXT] As String = "MTEXT"
    Public Shared ReadOnly Property [DIMENSİON] As String = "DIMENSION"
    Public Shared ReadOnly Property [ARC] As String = "ARC"
    Public Shared ReadOnly Property [CIRCLE] As String = "CIRCLE"
    Public Shared ReadOnly Property [ELLİPSE] As String = "ELLIPSE"
    Public Shared ReadOnly Property [INSERT] As String = "INSERT"
    Public Shared ReadOnly Property [POİNT] As String = "POINT"
    Public Shared ReadOnly Property [ATTRİBUTE] As String = "ATTRIB"
    Public Shared ReadOnly Property [SPLİNE] As String = "SPLINE"
    Public Shared ReadOnly Property [HATCH] As String = "HATCH"
    Public Shared ReadOnly Property [SOLID] As String = "SOLID"
    Public Shared ReadOnly Property [POLYLİNE] As String = "POLYLINE"
    Public Shared ReadOnly Property [Reactors] As String = "{ACAD_REACTORS"
    Public Shared ReadOnly Property [http] As String = "http"
    ''' <summary>ReadBlocks reads the BLOCKS section up to this value, the end of the section.</summary>
    Public Shared ReadOnly Property [TABLES] As String = "ENDSEC"
    Public Shared ReadOnly Property [BLOCK] As String = "BLOCK"
    Public Shared ReadOnly Property [EndBlock] As String = "ENDBLK"
    Public Shared ReadOnly Property [Model] As String = "*Model_Space"
    Public Shared ReadOnly Property [PAPER] As String = "*Paper_Space"
End Class

''' <summary>Group codes and object names the table and object readers (DxfMain.TablesObjects) compare.</summary>
Public NotInheritable Class CadEnums
    Public NotInheritable Class Dxf
        Public Const LayerTableRecord As Integer = 2
        Public Const LayerLineTypeName As Integer = 6
        Public Const LayerColorNumber As Integer = 62
        Public Const LayerLineWeight As Integer = 370
        Public Const LayerPlotFlag As Integer = 290
        Public Const LayerTrueColor As Integer = 420
        Public Const EndSec As String = "ENDSEC"
        ''' <summary>The first 18 bytes of a binary DXF file.</summary>
        Public Const HeaderBinary As String = "AutoCAD Binary DXF"
        Public Const TypeDictionary As String = "DICTIONARY"
        Public Const TypeRasterCopy As String = "IMAGEDEF_REACTOR"
        Public Const TypeRasterBase As String = "IMAGEDEF"
        Public Const ObjMLStyle As String = "MLINESTYLE"
        Public Const ObjMLStyleTable As String = "ACAD_MLINESTYLE"
        Public Const TypeGroup As String = "GROUP"
        Public Const ObjectDictionary As String = "ACDBDICTIONARYWDFLT"
        Public Const TypeLayout As String = "LAYOUT"
        Public Const TypeLayer As String = "LAYER_INDEX"
        Public Const TypeXRecord As String = "XRECORD"
    End Class
    ''' <summary>Line type names: ByLayer and ByBlock keep scale 1; Explicit is the document's default line type,
    ''' whose description ReadLineType parses as the dash scale.</summary>
    Public NotInheritable Class defLt
        Public Const ByLayer As String = "ByLayer"
        Public Const ByBlock As String = "ByBlock"
        Public Const Explicit As String = "Continuous"
    End Class
End Class

''' <summary>The text style a leader read from DXF is drawn with.</summary>
Public NotInheritable Class txtStyle
    Public Shared ReadOnly Property TextStyle As String = "Standard"
End Class

''' <summary>Messages the DXF reader shows; index 2 prefixes a hatch read error.</summary>
Public NotInheritable Class DIL1
    Public Shared ReadOnly DIL_Msg() As String = {"", "", "Hatch read error: "}
End Class

''' <summary>Flags of an attribute definition (group 70 of ATTDEF), as DxfMain.DimensionsText tests them.</summary>
<Flags>
Public Enum AttributeFlag
    Invisible = 1
    Constant = 2
    Verify = 4
    Preset = 8
End Enum
