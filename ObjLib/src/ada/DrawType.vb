Namespace Global.ada
    ''' <summary>Entity type numbers as the native file reader names them; the same numbers as EntityType.</summary>
    Public Enum DrawType
        Circle = 4
        text = 7
        light = 12
        Multiline = 13
    End Enum
End Namespace
