''' <summary>
''' Holder of the block editor's ribbon page (TabBlockEdit, the page name the App looks for) that
''' Class1.BlockEditTabPageEkle moves into the main tab control: define an attribute in the block, or save the block and
''' close the editor (the App's commands for these).
''' </summary>
Public Class BlockEditTabForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ToolStripButtonAttribute_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonAttribute.Click
        DialogDoc.Command(DialogDoc.AttDefWord)
    End Sub
    Private Sub ToolStripButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonClose.Click
        DialogDoc.Command(DialogDoc.BlockCloseWord)
    End Sub
End Class
