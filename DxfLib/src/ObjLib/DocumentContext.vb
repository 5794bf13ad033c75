Namespace Global.ObjLib
    ''' <summary>DxfLib's name for ObjLib.Class1 (the application-wide shared state): DxfMain reaches its shared
    ''' members as ObjLib.DocumentContext.X and, through Imports ObjLib, as DocumentContext.X.</summary>
    Public NotInheritable Class DocumentContext
        Inherits Class1
    End Class
End Namespace
