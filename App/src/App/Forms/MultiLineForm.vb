Imports ObjLib

Namespace App
''' <summary>
''' Multiline styles of the active drawing (multilineCollection, keyed by name): the current style
''' (default_multilineStyle, which new multilines take), new styles copied from the selected one, and each style's
''' elements (offset, colour, line type), caps, joints, justification and scale. Changes apply at once; closing
''' regenerates the multilines and redraws.
''' </summary>
Public Class MultiLineForm
    ''' <summary>
    ''' The main form is captured once at construction, so every handler edits that same drawing's
    ''' collections.
    ''' </summary>
    Private ReadOnly doc As AlnoRen.Form1 = RibbonSetup.MainForm
    ''' <summary>
    ''' Holds the style selected in ListStyles, looked up in multilineCollection; every edit handler
    ''' writes into it.
    ''' </summary>
    Private stil As MultilineStructure
    ''' <summary>
    ''' Set while controls are being filled from the style. The change handlers return early during
    ''' that time, so setting a checkbox does not write half-loaded values back into the style.
    ''' </summary>
    Private dolduruluyor As Boolean

    Public Sub New()
        InitializeComponent()
        ' The colour combo starts with ByLayer (256), ByBlock (0) and indices 1 to 7. Other
        ' colours are added only when an element uses one.
        For Each i As Short In New Short() {256, 0, 1, 2, 3, 4, 5, 6, 7}
            ComboColor.Items.Add(New AciColor(i))
        Next
        For Each lt As CizgiTipi In doc.LineTypesCollection
            ComboLineType.Items.Add(lt.name)
        Next
        For Each ms As MultilineStructure In doc.multilineCollection
            ListStyles.Items.Add(ms.Name)
        Next
        LabelCurrent.Text = "Current: " & doc.default_multilineStyle
        ' Setting the selection raises SelectedIndexChanged, which loads the style. If the current
        ' style is not listed, the first one is taken instead.
        ListStyles.SelectedItem = doc.default_multilineStyle
        If ListStyles.SelectedIndex < 0 AndAlso ListStyles.Items.Count > 0 Then ListStyles.SelectedIndex = 0
    End Sub

    Private Sub ListStyles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListStyles.SelectedIndexChanged
        If ListStyles.SelectedIndex < 0 Then Exit Sub
        stil = DirectCast(doc.multilineCollection(CStr(ListStyles.SelectedItem)), MultilineStructure)
        dolduruluyor = True
        CheckCapLineStart.Checked = stil.Caps_Line_Start
        CheckCapLineEnd.Checked = stil.Caps_Line_End
        CheckCapArcStart.Checked = stil.Caps_Arc_Start
        CheckCapArcEnd.Checked = stil.Caps_Arc_End
        CheckJoints.Checked = stil.DisplayJoints
        ' Justification is clamped to the combo indices 0 to 2, so a stored 5 shows as 2.
        ComboJustification.SelectedIndex = Math.Max(0, Math.Min(2, stil.Justification))
        TextScale.Text = stil.Scale.ToString
        dolduruluyor = False
        ElemanlariDoldur()
    End Sub

    ''' <summary>
    ''' Clearing drops the row selection, so callers that edit an element select its row again
    ''' afterwards.
    ''' </summary>
    Private Sub ElemanlariDoldur()
        ListElements.Items.Clear()
        If stil.Elements Is Nothing Then Exit Sub
        For Each el As MultiLineElement In stil.Elements
            ListElements.Items.Add(New ListViewItem(New String() {el.offset.ToString, If(el.Color Is Nothing, "", el.Color.ToString), If(el.LineType Is Nothing, "", el.LineType.name)}))
        Next
    End Sub

    Private Sub ListElements_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListElements.SelectedIndexChanged
        If ListElements.SelectedIndices.Count = 0 Then Exit Sub
        Dim el As MultiLineElement = stil.Elements(ListElements.SelectedIndices(0))
        dolduruluyor = True
        TextOffset.Text = el.offset.ToString
        ComboColor.SelectedIndex = -1
        If el.Color IsNot Nothing Then
            For i As Integer = 0 To ComboColor.Items.Count - 1
                Dim c As AciColor = DirectCast(ComboColor.Items(i), AciColor)
                ' An entry is chosen only if colour mode, index and RGB all match. Otherwise a
                ' clone of the element's colour is added to the combo and selected.
                If c.UseTrueColor = el.Color.UseTrueColor AndAlso c.Index = el.Color.Index AndAlso c.R = el.Color.R AndAlso c.G = el.Color.G AndAlso c.B = el.Color.B Then ComboColor.SelectedIndex = i
            Next
            If ComboColor.SelectedIndex < 0 Then ComboColor.SelectedIndex = ComboColor.Items.Add(el.Color.Clone)
        End If
        ComboLineType.SelectedItem = If(el.LineType Is Nothing, Nothing, el.LineType.name)
        dolduruluyor = False
    End Sub

    ''' <summary>Writes the offset, colour and line type boxes into the selected element.</summary>
    Private Sub Eleman_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles TextOffset.Leave, ComboColor.SelectionChangeCommitted, ComboLineType.SelectionChangeCommitted
        ' Does nothing while the boxes are being loaded or when no element row is selected.
        If dolduruluyor OrElse stil Is Nothing OrElse ListElements.SelectedIndices.Count = 0 Then Exit Sub
        Dim i As Integer = ListElements.SelectedIndices(0)
        Dim el As MultiLineElement = stil.Elements(i)
        ' Val turns a non-numeric offset into 0.
        el.offset = Val(TextOffset.Text)
        If ComboColor.SelectedItem IsNot Nothing Then el.Color = DirectCast(ComboColor.SelectedItem, AciColor).Clone
        If ComboLineType.SelectedItem IsNot Nothing Then el.LineType = DirectCast(doc.LineTypesCollection(CStr(ComboLineType.SelectedItem)), CizgiTipi)
        ' Storing el back at i keeps the array holding the edit, whether MultiLineElement is a
        ' class or a structure.
        stil.Elements(i) = el
        ElemanlariDoldur()
        ' Reselecting raises ListElements_SelectedIndexChanged, which reloads the boxes with the
        ' flag set.
        ListElements.Items(i).Selected = True
    End Sub

    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAdd.Click
        If stil Is Nothing Then Exit Sub
        ' A new element takes the offset box, the ByLayer colour, and the selected line type or
        ' else the first listed one.
        Dim el As New MultiLineElement With {.offset = Val(TextOffset.Text), .Color = New AciColor(256)}
        If ComboLineType.Items.Count > 0 Then el.LineType = DirectCast(doc.LineTypesCollection(CStr(If(ComboLineType.SelectedItem, ComboLineType.Items(0)))), CizgiTipi)
        ' n is the old length and becomes the new last index. With two elements, n = 2 and the
        ' array grows to indices 0 to 2.
        Dim n As Integer = If(stil.Elements Is Nothing, 0, stil.Elements.Length)
        ReDim Preserve stil.Elements(n)
        stil.Elements(n) = el
        ElemanlariDoldur()
        ListElements.Items(n).Selected = True
    End Sub

    Private Sub ButtonRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRemove.Click
        If stil Is Nothing OrElse ListElements.SelectedIndices.Count = 0 Then Exit Sub
        ' A selected row means the list was filled, so Elements is not Nothing here.
        Dim l As List(Of MultiLineElement) = stil.Elements.ToList
        l.RemoveAt(ListElements.SelectedIndices(0))
        stil.Elements = l.ToArray
        ElemanlariDoldur()
    End Sub

    Private Sub Stil_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles CheckCapLineStart.CheckedChanged, CheckCapLineEnd.CheckedChanged,
            CheckCapArcStart.CheckedChanged, CheckCapArcEnd.CheckedChanged, CheckJoints.CheckedChanged, ComboJustification.SelectedIndexChanged, TextScale.Leave
        ' All style fields are written together from the controls, whichever control changed.
        If dolduruluyor OrElse stil Is Nothing Then Exit Sub
        stil.Caps_Line_Start = CheckCapLineStart.Checked
        stil.Caps_Line_End = CheckCapLineEnd.Checked
        stil.Caps_Arc_Start = CheckCapArcStart.Checked
        stil.Caps_Arc_End = CheckCapArcEnd.Checked
        stil.DisplayJoints = CheckJoints.Checked
        ' When no justification is selected (-1), 0 is stored.
        stil.Justification = Math.Max(0, ComboJustification.SelectedIndex)
        ' A scale of 0, or non-numeric text, keeps the old scale.
        If Val(TextScale.Text) <> 0 Then stil.Scale = Val(TextScale.Text)
    End Sub

    ''' <summary>A new style named in the name box, copied from the selected one.</summary>
    Private Sub ButtonNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNew.Click
        Dim ad As String = TextName.Text.Trim
        ' The name must be non-empty and not already a key of multilineCollection.
        If ad = "" OrElse doc.multilineCollection.Contains(ad) Then
            MsgBox("Enter a name that no style has.")
            Exit Sub
        End If
        ' Without a selected style, the new one gets scale 1 and no elements.
        Dim yeni As New MultilineStructure With {.Name = ad, .Scale = 1}
        If stil IsNot Nothing Then
            yeni.Scale = stil.Scale : yeni.Justification = stil.Justification : yeni.DisplayJoints = stil.DisplayJoints
            yeni.Caps_Line_Start = stil.Caps_Line_Start : yeni.Caps_Line_End = stil.Caps_Line_End
            yeni.Caps_Arc_Start = stil.Caps_Arc_Start : yeni.Caps_Arc_End = stil.Caps_Arc_End
            If stil.Elements IsNot Nothing Then
                ' Array.Clone gives a new array of the same elements. Each non-null colour is then
                ' replaced by its Clone, while line types are kept as they are.
                yeni.Elements = DirectCast(stil.Elements.Clone, MultiLineElement())
                For i As Integer = 0 To yeni.Elements.Length - 1
                    If yeni.Elements(i).Color IsNot Nothing Then yeni.Elements(i).Color = yeni.Elements(i).Color.Clone
                Next
            End If
        End If
        doc.multilineCollection.Add(yeni, ad)
        ' Selecting the new item loads it as the edited style.
        ListStyles.SelectedIndex = ListStyles.Items.Add(ad)
        TextName.Text = ""
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDelete.Click
        If ListStyles.SelectedIndex < 0 Then Exit Sub
        Dim ad As String = CStr(ListStyles.SelectedItem)
        If ad = doc.default_multilineStyle Then
            MsgBox("The current style cannot be deleted.")
            Exit Sub
        End If
        doc.multilineCollection.Remove(ad)
        ListStyles.Items.Remove(ad)
        ' Selecting the current style afterwards reloads it into the controls.
        ListStyles.SelectedItem = doc.default_multilineStyle
    End Sub

    Private Sub ButtonSetCurrent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSetCurrent.Click
        If ListStyles.SelectedIndex < 0 Then Exit Sub
        doc.default_multilineStyle = CStr(ListStyles.SelectedItem)
        LabelCurrent.Text = "Current: " & doc.default_multilineStyle
    End Sub

    ''' <summary>The multilines of the drawing take their styles' changes.</summary>
    Private Sub MultiLineForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim col As Object = doc.activePage.LayerCollection
        ' LayerCollection may be a dictionary, whose Values are walked, or else a sequence of
        ' layers that is walked directly.
        If TypeOf col Is IDictionary Then col = DirectCast(col, IDictionary).Values
        For Each lay As Layers In col
            For Each p As IntPtr In lay.CollectionEntities
                ' Entities are stored as GCHandle pointers, and only targets that are MultiLine
                ' are regenerated.
                Dim ml As MultiLine = TryCast(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, MultiLine)
                If ml IsNot Nothing Then ml.regen()
            Next
        Next
        ' CizimListUpdate and glControlPaint run once, after every multiline has been regenerated.
        doc.CizimListUpdate(0)
        doc.glControlPaint()
    End Sub
End Class
End Namespace
