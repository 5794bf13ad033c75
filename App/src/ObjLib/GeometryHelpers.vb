Namespace Global.ObjLib
    ''' <summary>The App's name for ObjLib.Class1 (shared state and helpers): reached as GeometryHelpers.X and ObjLib.GeometryHelpers.X.</summary>
    Public NotInheritable Class GeometryHelpers
        Inherits Class1
    End Class
End Namespace
