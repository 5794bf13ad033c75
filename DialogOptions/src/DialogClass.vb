' Keeps a document and main form in shared fields and shows the options form as a centered modal
' dialog.
Imports ObjLib
Public Class DialogClass
    Public Shared ActiveDoc1 As Object
    Public Shared ActiveMainform1 As Object

    Public Sub New()
    End Sub

    Public Sub Degerata(doc1 As Object, Anamainform As Object)
        ' A Nothing doc1 clears only ActiveDoc1, so ActiveMainform1 keeps its earlier value.
        If doc1 Is Nothing Then
            ActiveDoc1 = Nothing
            Return
        End If
        ActiveDoc1 = doc1
        ActiveMainform1 = Anamainform
    End Sub


    Public Sub Show()
        Using s As New FormOptions()
            s.StartPosition = FormStartPosition.CenterScreen
            s.ShowDialog()
        End Using
    End Sub

End Class
