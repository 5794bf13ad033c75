Imports ObjLib

Namespace App
    ''' <summary>The caret ticks of the text editors (CadCommandHelper.CursorTimer, 500 ms).</summary>
    Friend NotInheritable Class EventHooks
        Public Shared ReadOnly Instance As New EventHooks()
        ''' <summary>Multiline text: the editor form, shown hidden with the main window as owner, appears on the first tick; the caret blinks.</summary>
        Friend Sub OnShown(ByVal sender As Object, ByVal e As EventArgs)
            If GeometryHelpers.MTextForm IsNot Nothing AndAlso Not GeometryHelpers.MTextForm.Visible Then GeometryHelpers.MTextForm.Visible = True
            CadCommandHelper.DrawActiveTextCursor()
        End Sub
        ''' <summary>Single-line text: the caret blinks.</summary>
        Friend Sub OnClosing(ByVal sender As Object, ByVal e As EventArgs)
            CadCommandHelper.DrawDraftTextCursor()
        End Sub
    End Class
End Namespace
