''' <summary>
''' Quick select: selects the entities of the active page's visible, thawed layers by type and by layer, colour or
''' lineweight (equal or not equal), as a new selection or added to the current one.
''' </summary>
Public Class QuickSearchForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub QuickSearchForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ComboType.Items.Clear()
        ComboType.Items.Add("(all)")
        ' Each entity class name is listed once, after "(all)".
        For Each ent As Entity In DialogDoc.Entities()
            If Not ComboType.Items.Contains(ent.GetType().Name) Then ComboType.Items.Add(ent.GetType().Name)
        Next
        ComboType.SelectedIndex = 0
        ComboProperty.SelectedIndex = 0
        ComboOperator.SelectedIndex = 0
    End Sub

    ''' <summary>The entity's value of the property as the value list shows it.</summary>
    Private Shared Function PropertyText(ByVal ent As Entity, ByVal prop As String) As String
        Select Case prop
            Case "Layer"
                Return If(ent._Layer Is Nothing, "", ent._Layer.Name)
            Case "Color"
                If ent._Color Is Nothing Then Return ""
                ' Colour index 256 shows as "ByLayer", 0 as "ByBlock", and any other index as its
                ' number, e.g. "1".
                If ent._Color.Index = 256 Then Return "ByLayer"
                If ent._Color.Index = 0 Then Return "ByBlock"
                Return ent._Color.Index.ToString
            Case "Lineweight"
                ' The enum member name is used, e.g. LineWeight.Lw025 gives "Lw025".
                Return ent._LineWeight.ToString
        End Select
        Return ""
    End Function

    Private Sub ComboProperty_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboProperty.SelectedIndexChanged
        ComboValue.Items.Clear()
        ComboValue.Text = ""
        ' At index 0 no property is compared, so the value list stays empty.
        If ComboProperty.SelectedIndex <= 0 Then Exit Sub
        For Each ent As Entity In DialogDoc.Entities()
            Dim t As String = PropertyText(ent, CStr(ComboProperty.SelectedItem))
            ' Only distinct, non-empty values are listed.
            If t <> "" AndAlso Not ComboValue.Items.Contains(t) Then ComboValue.Items.Add(t)
        Next
        If ComboValue.Items.Count > 0 Then ComboValue.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Selects the matching entities (typeName "(all)" or a class name; prop "(none)", "Layer", "Color" or "Lineweight")
    ''' and returns how many are selected.
    ''' </summary>
    Public Function SelectMatching(ByVal typeName As String, ByVal prop As String, ByVal equal As Boolean, ByVal value As String, ByVal append As Boolean) As Integer
        Dim sel As Object = ActiveDoc1.activePage.SecilenCizgiler
        If Not append Then
            ' Without append, the old selection is cleared both on the entities and in the page's
            ' handle list.
            For Each ent As Entity In DialogDoc.Selected()
                ent.Selected = False
            Next
            sel.Clear()
        End If
        ' Handles already in the list are recorded so that appending does not add a handle twice.
        Dim have As New HashSet(Of IntPtr)
        For Each p As Object In sel
            have.Add(CType(p, IntPtr))
        Next
        Dim count As Integer = 0
        For Each lay As Layers In DialogDoc.Layers()
            ' Entities on hidden or frozen layers are never selected.
            If Not lay.IsVisible OrElse lay.isFrozen Then Continue For
            For Each p As IntPtr In lay.CollectionEntities
                Dim ent As Entity = DialogDoc.Ent(p)
                If ent Is Nothing Then Continue For
                If typeName <> "(all)" AndAlso ent.GetType().Name <> typeName Then Continue For
                ' Values are compared without case against the trimmed value; when equal is False
                ' the test inverts, so Color "not equal" ByLayer also matches entities whose
                ' colour text is empty.
                If prop <> "(none)" AndAlso (String.Compare(PropertyText(ent, prop), value.Trim, True) = 0) <> equal Then Continue For
                ent.Selected = True
                If have.Add(ent.Handle) Then sel.Add(ent.Handle)
                ' Every match is counted, including entities that were already selected.
                count += 1
            Next
        Next
        DialogDoc.Repaint()
        Return count
    End Function

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ' Operator index 0 means "equal".
        Dim n As Integer = SelectMatching(CStr(ComboType.SelectedItem), CStr(ComboProperty.SelectedItem), ComboOperator.SelectedIndex = 0, ComboValue.Text, CheckAppend.Checked)
        LabelResult.Text = n & " object(s) selected"
        Close()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
