''' <summary>
''' Floating bar shown while a multiline text is typed in the drawing (the App keeps it and hides it when the text is
''' committed): picks the drawing's current text style; OK hands the keyboard back to the drawing.
''' </summary>
Public Class MTextEdit

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MTextEdit_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible OrElse ActiveDoc1 Is Nothing Then Exit Sub
        ComboStyle.Items.Clear()
        For Each k As Object In ActiveDoc1.TextStyles.Keys
            ComboStyle.Items.Add(k)
        Next
        If ComboStyle.Items.Contains(ActiveDoc1.CurrentTextStyle) Then ComboStyle.SelectedItem = ActiveDoc1.CurrentTextStyle
    End Sub

    Private Sub ComboStyle_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboStyle.SelectionChangeCommitted
        If ComboStyle.SelectedItem IsNot Nothing Then ActiveDoc1.CurrentTextStyle = CStr(ComboStyle.SelectedItem)
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.Activate()
        ActiveDoc1.ActiveGlControl.Focus()
    End Sub
End Class
