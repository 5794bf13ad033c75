Imports System.Reflection

Namespace App
Module PluginLauncher
    Public Sub LoadMainForm()

        ' The assembly path and type name come from the string table, and the instance is held as
        ' Object, so the calls below are late-bound and resolved only at run time.
        Dim start As Object = System.Activator.CreateInstance(System.Reflection.Assembly.LoadFrom(Application.StartupPath & Resources.StringTable.GetString825()).GetType(Resources.StringTable.GetString826()))

        ' The main form is passed in before the window is shown.
        start.ObjeAta(RibbonSetup.MainForm)

        ' Places the window 100 pixels left and 50 above the cursor: (500, 400) gives (400, 350).
        start.showFontImport(New Point((System.Windows.Forms.Cursor.Position.X - 100), (Cursor.Position.Y - 50)))
        start = Nothing
    End Sub

End Module
End Namespace
