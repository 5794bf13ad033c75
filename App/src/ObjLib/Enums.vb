' Enumerations that the App's files use. Each value is the number the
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
        ' The names the dynamic-dimension code uses (CanvasDrawing.DynamicDimension): 12 box, 40/41/42 circle 2P/centre-diameter/3P,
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
