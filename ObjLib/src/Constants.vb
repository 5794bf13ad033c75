''' <summary>The "varies" marker as Arc's SetProperties reads it.</summary>
Public NotInheritable Class EntityOrhanVar
    Public Const EF As String = Class1.Farkli
End Class

''' <summary>What the native file writer appends to names (the reader trims it) and the attribute record version.</summary>
Public NotInheritable Class ClassActiveDoc1
    Public Const pp As String = " "
    ''' <summary>Version 2: the reader also takes Invisible, Verify, Lock and Constant (version 1 leaves them at their defaults).</summary>
    Public Const aAk As String = "2"
End Class

''' <summary>DimentionAngular's names: no user text (show the measured angle) and the standard dimension style.</summary>
Public NotInheritable Class raltafen
    Public Const Tanimsiz As String = ""
    Public NotInheritable Class iOtoCAD
        Public Const Standart As String = "Standard", Tanimsiz As String = ""
    End Class
End Class

Public NotInheritable Class obj_types
    Public Const angularDimension As Integer = EntityType.DimentionAngular
End Class

''' <summary>ObjeYeni's "varies" marker.</summary>
Public NotInheritable Class kApplication
    Public NotInheritable Class vblib
        Public NotInheritable Class strings
            Public Const Varies As String = Class1.Farkli
        End Class
    End Class
End Class
