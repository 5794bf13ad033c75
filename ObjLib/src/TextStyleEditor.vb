''' <summary>Opens the text style editor of the FontImport plug-in that the build puts beside the program.</summary>
Public NotInheritable Class TextStyleEditor
    Public Shared Sub ShowEditor()
        Dim editor As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(IO.Path.Combine(Application.StartupPath, "FontImport.dll")).GetType("FontImport.FontImportClass"))
        editor.ObjeAta(ActiveDoc1)
        editor.showFontImport(New Point(Cursor.Position.X - 100, Cursor.Position.Y - 50))
    End Sub
End Class
