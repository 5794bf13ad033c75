''' <summary>Texts the files read as Language.Texts.</summary>
Public NotInheritable Class Language
    Public NotInheritable Class Texts
        ''' <summary>What GetEnumDescription returns for a value it cannot describe.</summary>
        Public Shared Function msg_unknownerror() As String
            Return "Unknown error"
        End Function
    End Class
End Class
