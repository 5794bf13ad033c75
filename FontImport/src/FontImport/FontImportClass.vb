Namespace FontImport
Public Class FontImportClass
    ''' <summary>
    ''' Holds at most one form at a time; showFontImport closes it and builds a new one on each
    ''' call.
    ''' </summary>
    Dim importForm As FontImport
    Public Sub showFontImport(ByVal pos As Point)
        If importForm Is Nothing Then
            importForm = New FontImport
        End If
        If Not (importForm Is Nothing) Then
            importForm.Close()
            importForm = Nothing
            importForm = New FontImport
        End If
        importForm.Location = pos
        importForm.TopMost = True
        ' ShowDialog blocks until the dialog closes; TopMost keeps it above other windows
        ' meanwhile.
        importForm.ShowDialog()
    End Sub

    Public Sub ObjeAta(activedoc As Object)
        ' Stored in a shared module field, so all FontFactory code sees the last document passed
        ' here.
        Glyphs.FontFactory.ActiveDocument = activedoc

    End Sub
End Class
End Namespace
