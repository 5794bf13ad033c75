' Forwards each quick-access toolbar click to shared app commands, so the form keeps no drawing or
' undo state of its own. New and Open go to the drawing commands, Save and Print to the default
' MainForm instance, and Undo and Redo to the ribbon setup.
Namespace AlnoRen
Public Class quickaccessform

    Private Sub ToolNewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolNewFile.Click
        ' The new drawing is named from the string table's default drawing name.
        App.DrawingCommands2.CreateNewDrawing(App.Resources.StringTable.GetDefaultDrawingName())
    End Sub

    Private Sub ToolOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolOpenFile.Click
        App.DrawingCommands2.OpenDrawingWithCheck()
    End Sub

    Private Sub ToolSaveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolSaveFile.Click
        My.Forms.MainForm.saveFile(App.RibbonSetup.MainForm, False)
    End Sub

    Private Sub ToolPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolPrint.Click
        My.Forms.MainForm.printprevshow()
    End Sub

    Private Sub BtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUndo.Click
        App.RibbonSetup.Undo()
    End Sub

    Private Sub BtnRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRedo.Click
        App.RibbonSetup.Redo()
    End Sub

    Private Sub MenuStrip_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuStrip.MouseEnter
        ' Focusing the strip on hover moves focus to it before any menu item is clicked.
        MenuStrip.Focus()
    End Sub

End Class
End Namespace
