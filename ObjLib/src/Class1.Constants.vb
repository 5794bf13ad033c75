''' <summary>
''' Members of Class1 that DxfLib (as DocumentContext), the App (as GeometryHelpers) and the ObjLib files use.
''' </summary>
Partial Public Class Class1

    ' Words the DXF reader compares record values with (section, table and header variable names).
    Public Const startAction As String = "SECTION", endAction As String = "ENDSEC"
    Public Const headerAction As String = "HEADER", classesAction As String = "CLASSES", tablesAction As String = "TABLES"
    Public Const blocksAction As String = "BLOCKS", entitiesAction As String = "ENTITIES", objectsAction As String = "OBJECTS"
    Public Const tableAction As String = "TABLE", endtabAction As String = "ENDTAB"
    ''' <summary>Compared with the group code, not the value: the next record that opens an entry.</summary>
    Public Const newtableAction As Integer = 0
    Public Const appidAction As String = "APPID", dimstyleAction_2 As String = "DIMSTYLE", ltypeAction As String = "BLOCK_RECORD"
    Public Const layerAction As String = "LTYPE", layersAction As String = "LAYER", styleAction As String = "STYLE"
    Public Const ucsAction As String = "UCS", viewAction As String = "VIEW", viewportAction As String = "VPORT"
    Public Const AcadVerAction As String = "$ACADVER", HandleSeedAction As String = "$HANDSEED", AngbaseAction As String = "$ANGBASE"
    Public Const AngdirAction As String = "$ANGDIR", AttModeAction As String = "$ATTMODE", AUnitsAction As String = "$AUNITS"
    Public Const AUprecAction As String = "$AUPREC", CeColorAction As String = "$CECOLOR", CeLtScaleAction As String = "$CELTSCALE"
    Public Const CeLweightAction As String = "$CELWEIGHT", CeLtypeAction As String = "$CELTYPE", CLayerAction As String = "$CLAYER"
    Public Const CMLJustAction As String = "$CMLJUST", CMLScaleAction As String = "$CMLSCALE", CMLStyleAction As String = "$CMLSTYLE"
    Public Const DimStyleAction As String = "$DIMSTYLE", TextSizeAction As String = "$TEXTSIZE", TextStyleAction As String = "$TEXTSTYLE"
    Public Const LUnitsAction As String = "$LUNITS", LUprecAction As String = "$LUPREC", DwgCodePageAction As String = "$DWGCODEPAGE"
    Public Const ExtnamesAction As String = "$EXTNAMES", InsBaseAction As String = "$INSBASE", InsUnitsAction As String = "$INSUNITS"
    Public Const LastSavedByAction As String = "$LASTSAVEDBY", LwDisplayAction As String = "$LWDISPLAY", LtScaleAction As String = "$LTSCALE"
    Public Const PdModeAction As String = "$PDMODE", PdSizeAction As String = "$PDSIZE", PLineGenAction As String = "$PLINEGEN"
    Public Const PsLtScaleAction As String = "$PSLTSCALE", TdCreateAction As String = "$TDCREATE", TduCreateAction As String = "$TDUCREATE"
    Public Const TdUpdateAction As String = "$TDUPDATE", TduUpdateAction As String = "$TDUUPDATE", TdinDwgAction As String = "$TDINDWG"
    Public Const MeasurementAction As String = "$MEASUREMENT"

    Public Const EmptyString As String = "", StrEmp As String = "", StandartString As String = "Standard"
    ''' <summary>MText paragraph break; a text without it is laid out on one wide line.</summary>
    Public Const SendSymbol As String = "\P"
    Public Const defaultLineTypeName As String = "Continuous", defaultLineTypeNameHIDDEN As String = "HIDDEN", defaultLineTypeNameCENTER As String = "CENTER"
    ''' <summary>The DXF file's decimal point, replaced by the one of the current culture before numbers are parsed.</summary>
    Public Const globalCultureDecSep As String = "."
    Public Shared ReadOnly Property globalCultureDecSep2 As String
        Get
            Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Get
    End Property

    ' App state read and written through GeometryHelpers.
    Public Shared ColorClass As ToolStripRenderer = New ToolStripOverride()
    Public Shared scaleFactor As Double = 1
    Public Shared colorActivedrawingWidth As Double = 1
    Public Shared iletken_J_renk_goster As Boolean
    Public Const RegistryRoot As String = "AlnoRen PC", CadRootName As String = "Settings"
    Public Const virgL As String = ","

    ''' <summary>Screen width in pixels of lines drawn with weight lw on layer1: the layer's own width for ByLayer and ByBlock.</summary>
    Public Shared Function GetLayerLineKalinlik(ByVal layer1 As Layers, ByVal lw As Integer) As Double
        If lw = LineWeight.ByLayer Or lw = LineWeight.ByBlock Then Return If(layer1 Is Nothing, 1, layer1.Kalinlik)
        Dim mm As Double = If(lw = 0, 0.01, If(lw > 0, lw / 100, If(lw = LineWeight.Default, 0.25, 1)))
        Return Math.Max(1, Int((mm * EkranKalinlikAyari * 1.68) / 2.645833333))
    End Function

    ''' <summary>A new OpenGL texture name.</summary>
    Public Shared Function GetTextureID() As Integer
        Dim id As Integer
        Tao.OpenGl.Gl.glGenTextures(1, id)
        Return id
    End Function

    ''' <summary>Opens the options dialog of the DialogOptions plug-in that the build puts beside the program.</summary>
    Public Shared Sub ShowGeneralSettingForm()
        Dim dlg As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(IO.Path.Combine(Application.StartupPath, "DialogOptions.dll")).GetType("DialogOptions.DialogClass"))
        dlg.Degerata(ActiveDoc1, ActiveMainform1)
        dlg.Show()
    End Sub

    ' Strings of the ObjLib entity files.
    ''' <summary>The value a property slot holds when the selected entities differ; SetProperties leaves it unchanged.</summary>
    Public Const Farkli As String = "*"
    ''' <summary>A dimension user text equal to this (none: Nothing or empty) shows the measured value.</summary>
    Public Const Sabit_Yazi As String = "", Bosluk As String = " "
    Public Const PrefixDiameter As String = ChrW(216), SuffixDiameter As String = ""
    Public Const BilesenAdı As String = "BilesenAdi", BilesenNiteligi As String = "BilesenNiteligi", BilesenNo As String = "BilesenNo"
    Public Const BaglantiBilesenNo As String = "BaglantiBilesenNo", Gerilim As String = "Gerilim", cnf As String = "Cnf"
    Public Const Uzunluk As String = "Uzunluk", UzatmaAdı As String = "UzatmaAdi", UzatmaBaglantiNo As String = "UzatmaBaglantiNo"
    Public Const UzatmaCekmeDurum As String = "UzatmaCekmeDurum", ReaktorAdı As String = "ReaktorAdi", ReaktorNo As String = "ReaktorNo"
    Public Const OtobusGerilim As String = "OtobusGerilim", OtobusNo As String = "OtobusNo", TrafoGuc As String = "TrafoGuc"
    Public Const PrimerGerilim As String = "PrimerGerilim", SekonderGerilim As String = "SekonderGerilim", TrafoNo As String = "TrafoNo"
    Public Const sonek As String = " ", sonek2 As String = " No", sonek3 As String = " ", sonek5 As String = " TR"
    Public Const kVsonek As String = " kV ", kVsonek2 As String = " kV", kVAsonek As String = " kVA", ayrac As String = "/"

    ' Words of the OBJ/MTL reader and material names, private to Class1.
    ' The MTL words are lower case: ReadObjFile matches them against the line's first word put in lower case.
    Private Const newmtl As String = "newmtl", Ka As String = "ka", Kd As String = "kd", Ks As String = "ks", d As String = "d"
    Private Const Tr As String = "tr", Ns As String = "ns", Illum As String = "illum", map_kd As String = "map_kd"
    Private Const map_Bump As String = "map_bump", bump As String = "bump", V As String = "v", vt As String = "vt", vn As String = "vn"
    Private Const f As String = "f", s As String = "s", off As String = "off", Group As String = "g", useingmtl As String = "o"
    Private Const useingmat As String = "usemtl", ch1 As String = vbCr
    Private Const DefaultBlack As String = "DefaultBlack", Emr As String = "Emerald", Vase As String = "Vase", Wall As String = "Wall"
    Private Const Steel As String = "Steel", SteelBlue As String = "SteelBlue", SteelGreen As String = "SteelGreen", Strawberry As String = "Strawberry"
    Private Const YellowCol As String = "Yellow", YellowGold As String = "YellowGold", Redcol As String = "Red", Greencol As String = "Green"
    Private Const Bluecol As String = "Blue", LightBlue As String = "LightBlue", LightCyan As String = "LightCyan", LightGreen As String = "LightGreen"
    Private Const LightRed As String = "LightRed", LightWhu As String = "LightWhite", GlassBiLine As String = "Glass", GlassMat1 As String = "Glass2"
    Private Const GoldOkside As String = "Gold", BrassMRT As String = "Brass", Mirror1 As String = "Mirror", MatDrawing As String = "Drawing_"
    Private Const Comma As String = ",", Emptstr As String = "", ModellingFont As String = "Tahoma", UserTypeStr As String = "_USER"
    Private Const Xhatchkalınlık As String = "X"
    Private Shared ReadOnly DefaultTextureFile As String = IO.Path.Combine(Application.StartupPath, "Textures", "default.png")
    Private Shared ReadOnly SphereObjectFile As String = IO.Path.Combine(Application.StartupPath, "Objects", "sphere.obj")
    ' Panel layout kept in the registry: one value per tab, records "display;name;row;kind;width;height|".
    Private Const AndSystem As String = "AlnoRen PC", ModBarli As String = "Panels", Tag_ziplama As String = "MainTabWidth"
    Private Const AraCaracterWrite As String = ";", Rai As String = "|", tag_PanelIsnumberRef As String = "#", Tag_content As String = "="
    Private Const tag_panelend As String = "|"
End Class

Partial Public Class Class1
    ''' <summary>The document's line types as the App hands them to DegerAta.</summary>
    Public Shared AktifCizgiTipleri As CizgiTipi()
    Public Const CRLF As String = vbCrLf
    ''' <summary>Unit normal of the triangle p1, p2, p3 (Vector.CalcNormal), as BumpMap calls it.</summary>
    Public Shared Function CalcNormal(ByVal p1 As Vector, ByVal p2 As Vector, ByVal p3 As Vector) As Vector
        Return Vector.CalcNormal(p1, p2, p3)
    End Function
End Class
