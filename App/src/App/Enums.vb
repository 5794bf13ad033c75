' Enumerations that the App's files use. Each value is the number the
' code elsewhere compares it with (DrawingMode, DrawingMode_alt, an entity's Type or TypeAlt), as noted.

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

    ''' <summary>OsnapType 6: tracking parallel to a segment (the second point of the track is used).</summary>
    Public Enum Osnap
        parallel = 6
    End Enum

    ''' <summary>Pole label kinds (attribute EtiketTipi).</summary>
    Public Enum EtiketType
        IdDirekAdet = 1
    End Enum

    ''' <summary>TypeAlt of a pole (761).</summary>
    Public Enum MainEntGuids
        direk = 761
    End Enum
End Namespace
