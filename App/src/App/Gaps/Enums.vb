' Enumerations and constants that only the App's files use and no file holds. Each value is the number the
' code elsewhere compares it with (DrawingMode, DrawingMode_alt, an entity's Type or TypeAlt), as noted.

Namespace Global.ObjLib
    ''' <summary>DrawingMode / DrawingMode_alt numbers under names (dm 0 idle, 1 line, 2 rectangle/polygon with alt 1
    ''' rectangle and 2 polygon, 3 polyline, 4 circle, 5 point, 6 arc, 18 leader, 133 ellipse, 301 spline, 1508 trim, 1600 hatch).</summary>
    Public Enum DrawingMode
        none = 0
        Line = 1
        DIKDORTGEN_POLYLINE = 1
        Rectangle = 2
        Polygon = 2
        PolylineCommand = 3
        Vektor = 3
        Circle = 4
        Point = 5
        Arc = 6
        vLeader_Olustur = 18
        Ellipse = 133
        Splie = 301
        tekstcizgilerial = EntityTypeAlt.Insert_Flans
        BeginTrim = 1508
        Hatch = 1600
        ' The names the dynamic-dimension code uses (CanvasDrawing.6): 12 box, 40/41/42 circle 2P/centre-diameter/3P,
        ' 140 image, 1500 move, 1503 mirror; the names no command of this program sets get numbers no command sets.
        BasitCizgi = 1 : Polyline = 3 : Daire = 4 : Kutu = 12 : Daire2Nokta = 40 : Daire_Diameter = 41 : Daire3Nokta = 42
        Ellipse2P = 133 : Image_on = 140 : Tasi = 1500 : Ayna = 1503
        BasitCizgi_Normal = -1 : Dik_Cizgi = -2 : Dik_Cizgi1 = -3 : DikCizgiNoktadan = -4 : KonumCizgi = -5
        ParalelCizgi = -6 : Circle1Center = -7 : Ellipse3P = -8 : RevisionCloud = -9
    End Enum

    ''' <summary>TypeAlt / DrawingMode_alt of the installation inserts (501 installation marker, 502 panel, 505 room).</summary>
    Public Enum EntityTypeAlt
        Text = 7
        Insert_Tesisat = 501
        Insert_Kumanda = 502
        Insert_Fan = 503
        Insert_SifonDreni = 504
        Insert_Flans = 506
        Insert_OlcekYazisi = 507
    End Enum

    ''' <summary>Pole features kept as a number in a pole block's attribute (bit flags).</summary>
    <Flags>
    Public Enum DirekOzellikFlag
        Yok = 0
        OgClemens = 1
        OgTopraksız = 2
        OgTopragaGidecek = 4
        OgBackup = 8
        kombineTipiAlternatif = 16
    End Enum

    ''' <summary>How a pole is carried, kept as a number in a pole block's attribute.</summary>
    Public Enum direktasimatip
        normal = 0
        pergel_kombine = 1
        pergel_parcali = 2
    End Enum
End Namespace

Namespace App
    ''' <summary>Project types of a lighting plan.</summary>
    Public Enum EnhTipProje
        MB1 = 1 : MB2 = 2 : MB3 = 3 : MB4 = 4 : MB5 = 5 : MB6 = 6 : MB7 = 7
        MB8 = 8 : MB9 = 9 : MB10 = 10 : MB11 = 11 : MB12 = 12 : MB13 = 13 : MB14 = 14
    End Enum

    ''' <summary>Leader kinds: DrawingMode_alt 0 to 4 that the five leader words set with dm 18, kept as the leader's TypeAlt.</summary>
    Public Enum vizisTipi
        Madde = 0
        Y_Aynasi = 1
        X_Aynasi = 2
        Alfa_Kodu = 3
        Iledeme_Noktasi = 4
    End Enum

    ''' <summary>Entity Type numbers under the names the nearest-point code uses.</summary>
    Public Enum enumObjectType
        iLine = 1
        iPoint = 2
        iCircle = 4
        iArc = 44
    End Enum

    ''' <summary>Entity Type numbers under the names the UCS code uses.</summary>
    Public Enum EntityTypeEnum
        line = 1
        polyline = 3
        circle = 4
        block_reference = 9
        Hatch = 10
        MultiLine = 13
        Spline = 14
        arc = 44
        ellipse = 45
    End Enum

    ''' <summary>Entity Type numbers under the names the chamfer code uses.</summary>
    Public Module obToolsLIB
        Public Enum obTypes
            Line = 1
            PolyLine = 3
        End Enum
    End Module

    ''' <summary>DrawingMode 0, no command.</summary>
    Public Enum cizgiModu
        hicbiri = 0
    End Enum

    ''' <summary>DrawingMode 0, no command.</summary>
    Public Enum DrawingEnum
        None = 0
    End Enum

    ''' <summary>DrawingMode 1, line.</summary>
    Public Enum DrawingModeEnum
        DRAWLINE = 1
    End Enum

    ''' <summary>Installation modes: DrawingMode_alt 501 (the installation marker) and DrawingMode 48 (power line).</summary>
    Public Enum AppModeType
        TesisatILETIMHATTI = 48
        TesisatGetMarker = 501
    End Enum

    ''' <summary>CoordinatTransMode: 0 move (cones), 1 scale (disks), 2 rotate (points).</summary>
    Public Enum CoordinatTrans3DTypeEnum
        ViewDirectionBiewer = 0
        TargetPoint = 1
        Free3d = 2
    End Enum

    ''' <summary>TypeAlt 761, a pole block insert.</summary>
    Public Enum acadobjtypes
        acadblockinsert761 = 761
    End Enum

    ''' <summary>The argument of Form1.CizimListUpdate: 0 rebuilds the display lists as usual.</summary>
    Public Enum EntityUpdate
        Normal = 0
    End Enum
End Namespace

