''' <summary>
''' The list of a popup under the properties panel, 18 pixels a row: the active page's layers (MyStyle 0: visible,
''' frozen and locked switches, colour and name; a click on the name moves the selected objects to the layer, or with
''' none selected makes it current), the 27 line weights (MyStyle 1: the OK strip or closing makes the chosen one
''' current) or the document's line types (MyStyle 2: a click chooses, selecteditem, and closes the popup). The popup
''' scrolls it by moving Top (ScrollControl, CustomPanelScrool).
''' </summary>
Public Class CustomPanelControl
    Inherits UserControl
    ''' <summary>
    ''' Every use checks Popup for Nothing first. Its client width sets the list's width in drawme.
    ''' </summary>
    Private ReadOnly Popup As Form
    Public MyStyle As Integer
    ''' <summary>
    ''' Set by the caller, not by drawme. It bounds the painted and clickable rows and the height:
    ''' 27 rows give 27 * 18 + 5 = 491 pixels.
    ''' </summary>
    Public itemCount As Integer
    ''' <summary>Row chosen: the line weight value (MyStyle 1) or the line type's 0-based row (MyStyle 2); -5 none.</summary>
    Public selecteditem As Integer = -5
    ''' <summary>Set while a message box is open, so that the popup's deactivation does not close it.</summary>
    Public MessageBoxVar As Boolean
    ''' <summary>Layer names in row order (MyStyle 0).</summary>
    Public resultDic As New List(Of String)
    ''' <summary>
    ''' Row under the mouse, set by OnMouseMove and -1 until the mouse first moves. It is not
    ''' limited to itemCount, so a row past the end is simply never painted.
    ''' </summary>
    Private Uzerinde As Integer = -1
    ''' <summary>
    ''' 0 plain, 1 hovered, 2 pressed; OkPaint shades the OK strip from it.
    ''' </summary>
    Private OkDurum As Integer

    Public Sub New(ByVal popup As Form)
        Me.Popup = popup
        ' Double buffering stops the list flickering when each mouse move to a new row repaints
        ' it.
        DoubleBuffered = True
        BackColor = Color.FromArgb(110, 110, 110)
        ForeColor = Color.White
        Font = New Font(FontFamily.GenericSansSerif, 8)
    End Sub

    ''' <summary>Fills the rows and sizes the list: itemCount rows, as wide as the popup less a scroll bar.</summary>
    Public Sub drawme()
        ' Refilled on every call, so layers added or renamed since the last call appear. Only
        ' style 0 fills it, so in other styles Katman always returns Nothing.
        resultDic.Clear()
        If MyStyle = 0 AndAlso ActiveDoc1 IsNot Nothing Then
            For Each k As Layers In ActiveDoc1.activePage.LayerCollection.Values
                resultDic.Add(k.Name)
            Next
        End If
        ' Style 1 starts on the page's current weight, so closing without a click leaves
        ' everything as it was, because the closing handler exits when the weights are equal.
        If MyStyle = 1 AndAlso ActiveDoc1 IsNot Nothing Then selecteditem = CInt(ActiveDoc1.activePage.ActiveLineWeight)
        Location = New Point(0, 0)
        ' The width is the popup width less 18 for the scroll bar, at least 40, or 132 with no
        ' popup. The height is at least 18: 10 rows give 185 and 0 rows give 18.
        Size = New Size(Math.Max(40, If(Popup Is Nothing, 150, Popup.ClientSize.Width) - 18), Math.Max(18, itemCount * 18 + 5))
        Invalidate()
    End Sub

    ''' <summary>
    ''' Finds the row's layer by the name stored for it in resultDic, so rows keep the order the
    ''' collection had when drawme ran.
    ''' </summary>
    Private Function Katman(ByVal satir As Integer) As Layers
        If satir < 0 OrElse satir >= resultDic.Count Then Return Nothing
        Return ActiveDoc1.activePage.LayerCollection.Item(resultDic(satir))
    End Function
    ''' <summary>
    ''' Rows start at 0, but the collection is read from index 1 here: row 0 gives item 1.
    ''' </summary>
    Private Function Tip(ByVal satir As Integer) As CizgiTipi
        If ActiveDoc1 Is Nothing OrElse satir < 0 OrElse satir >= ActiveDoc1.LineTypesCollection.Count Then Return Nothing
        Return ActiveDoc1.LineTypesCollection(satir + 1)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        ' Rows whose layer or line type is Nothing are skipped completely, without any highlight.
        For satir As Integer = 0 To itemCount - 1
            Dim y As Integer = satir * 18
            Dim secili As Boolean
            Dim ad As String = ""
            ' The first pass finds the label and whether the row is the chosen one. The second
            ' pass draws the row over the highlight.
            Select Case MyStyle
                Case 0
                    Dim k As Layers = Katman(satir)
                    If k Is Nothing Then Continue For
                    ad = k.Name
                    ' The current layer is matched by reference.
                    secili = ActiveDoc1.activePage.ActiveLayerIndex Is k
                Case 1
                    Dim mm As Single = 0.25
                    LineWeightForm.CizgiKalinlikCiz(satir, ad, mm)
                    ' In style 1 selecteditem holds a weight value, not a row, so it is mapped
                    ' back to its row before the comparison.
                    Dim lw As Integer = LineWeightForm.getindexfromType(selecteditem)
                    ' The -5 check comes first so that "none chosen" never matches a row.
                    secili = selecteditem <> -5 AndAlso lw = satir
                Case 2
                    Dim t As CizgiTipi = Tip(satir)
                    If t Is Nothing Then Continue For
                    ad = t.name
                    secili = satir = selecteditem
            End Select
            ' The chosen row's SteelBlue wins over the hover colour.
            If secili OrElse satir = Uzerinde Then g.FillRectangle(If(secili, Brushes.SteelBlue, Brushes.DimGray), 0, y, Width, 18)
            Select Case MyStyle
                Case 0
                    Dim k As Layers = Katman(satir)
                    ' The circles span x 5–17, 25–37 and 45–57, inside the 20, 40 and 60 bands
                    ' OnMouseClick uses for the switches. The frozen circle is filled when the
                    ' layer is thawed.
                    Isaret(g, 3, y, k.IsVisible, Brushes.Gold)
                    Isaret(g, 23, y, Not k.isFrozen, Brushes.Orange)
                    Isaret(g, 43, y, k.IsLocked, Brushes.LightGray)
                    Using f As New SolidBrush(k.color.ToColor)
                        g.FillRectangle(f, 66, y + 3, 12, 12)
                    End Using
                    g.DrawRectangle(Pens.Black, 66, y + 3, 12, 12)
                    TextRenderer.DrawText(g, ad, Font, New Point(90, y + 2), ForeColor)
                Case 1
                    Dim mm As Single = 0.25
                    LineWeightForm.CizgiKalinlikCiz(satir, ad, mm)
                    ' The pen is scaled by EkranKalinlikAyari but is never thinner than 1 pixel.
                    Using kalem As New Pen(ForeColor, Math.Max(1.0F, CSng(mm * EkranKalinlikAyari * 1.68 / 2.645833333)))
                        g.DrawLine(kalem, 4, y + 9, 44, y + 9)
                    End Using
                    TextRenderer.DrawText(g, ad, Font, New Point(50, y + 2), ForeColor)
                Case 2
                    Dim t As CizgiTipi = Tip(satir)
                    DesenCiz(g, t, 4, y + 9, 60)
                    TextRenderer.DrawText(g, ad, Font, New Point(70, y + 2), ForeColor)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Always draws the outline; the fill appears only when acik is set.
    ''' </summary>
    Private Shared Sub Isaret(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal acik As Boolean, ByVal renk As Brush)
        If acik Then g.FillEllipse(renk, x + 2, y + 3, 12, 12)
        g.DrawEllipse(Pens.Black, x + 2, y + 3, 12, 12)
    End Sub
    ''' <summary>A sample of the line type over w pixels: dashes and dots, the pattern scaled to fill the width once.</summary>
    Private Sub DesenCiz(ByVal g As Graphics, ByVal t As CizgiTipi, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)
        ' With no pattern, or a length of zero or less, a solid line is drawn. This also keeps the
        ' division below from using a zero length.
        If t Is Nothing OrElse t.segments Is Nothing OrElse t.segments.Count = 0 OrElse t.Lenght <= 0 Then
            g.DrawLine(Pens.White, x, y, x + w, y)
            Exit Sub
        End If
        ' Pixels per pattern unit. For example, w 60 and Lenght 10 give 3, so a dash of 5 is 15
        ' pixels and the pattern repeats until the width is covered.
        Dim olcek As Double = w / t.Lenght / 2, konum As Double = x
        Do While konum < x + w
            For Each seg As CizgiTipiSegType In t.segments
                Dim boy As Double = Math.Abs(seg.Deger) * olcek
                ' A type 0 segment that is positive draws a dash, cut at the right edge. Zero
                ' draws a one-pixel dot. Negative values and other types only move the position
                ' on.
                If seg.type = 0 AndAlso seg.Deger > 0 Then g.DrawLine(Pens.White, CSng(konum), y, CSng(Math.Min(x + w, konum + boy)), y)
                If seg.type = 0 AndAlso seg.Deger = 0 Then g.FillRectangle(Brushes.White, CSng(konum), y, 1, 1)
                konum += boy
                ' Stops in the middle of the pattern once the right edge is reached.
                If konum >= x + w Then Exit For
            Next
        Loop
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' Integer division by the row height gives the row: Y 40 is row 2. Scrolling moves Top, so
        ' e.Y is already in list coordinates.
        Dim satir As Integer = e.Y \ 18
        ' Repaints only when the row changes.
        If satir <> Uzerinde Then Uzerinde = satir : Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim satir As Integer = e.Y \ 18
        ' Clicks below the last row, or with no document, do nothing.
        If satir < 0 OrElse satir >= itemCount OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Select Case MyStyle
            Case 0
                Dim k As Layers = Katman(satir)
                If k Is Nothing Then Exit Sub
                Dim etkin As Boolean = ActiveDoc1.activePage.ActiveLayerIndex Is k
                If e.X < 20 Then
                    k.IsVisible = Not k.IsVisible
                ElseIf e.X < 40 Then
                    ' Only freezing the current layer is refused; thawing it is still allowed.
                    If etkin AndAlso Not k.isFrozen Then
                        MessageBoxVar = True
                        MessageBox.Show("The current layer cannot be frozen.")
                        MessageBoxVar = False
                    Else
                        k.isFrozen = Not k.isFrozen
                    End If
                ElseIf e.X < 60 Then
                    k.IsLocked = Not k.IsLocked
                ElseIf ActiveDoc1.activePage.SecilenCizgiler.Count > 0 Then
                    ActiveDoc1.MoveSelectedToLayer(k)
                    If Popup IsNot Nothing Then Popup.Close()
                    Exit Sub
                Else
                    ActiveDoc1.activePage.ActiveLayerIndex = k
                    Invalidate()
                    ActiveDoc1.glControlPaint()
                    If Popup IsNot Nothing Then Popup.Close()
                    Exit Sub
                End If
                ' The switch toggles keep the popup open and redraw both the list and the drawing.
                Invalidate()
                ActiveDoc1.glControlPaint()
            Case 1
                ' Stores the weight itself, not the row. Nothing is applied until the popup
                ' closes.
                selecteditem = CInt(LineWeightForm.WeightOfRow(satir))
                Invalidate()
            Case 2
                ' Unlike style 1, a line-type click closes the popup at once.
                selecteditem = satir
                Invalidate()
                If Popup IsNot Nothing Then Popup.Close()
        End Select
    End Sub

    Public Sub ScrollControl(ByVal sender As Object, ByVal e As ScrollEventArgs)
        ' The scroll value moves the list up: a value of 36 hides two rows.
        Top = -e.NewValue
    End Sub
    ''' <summary>The mouse wheel moves the popup's scroll bar a step and the list with it.</summary>
    Public Sub CustomPanelScrool(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Uses the first VScrollBar among the parent's controls; without one the wheel does
        ' nothing.
        If Parent Is Nothing Then Exit Sub
        For Each c As Control In Parent.Controls
            Dim sb As VScrollBar = TryCast(c, VScrollBar)
            If sb Is Nothing Then Continue For
            ' A positive Delta (wheel up) lowers the value by one SmallChange, moving the list
            ' down, clamped to Minimum..Maximum.
            sb.Value = Math.Max(sb.Minimum, Math.Min(sb.Maximum, sb.Value - Math.Sign(e.Delta) * sb.SmallChange))
            Top = -sb.Value
            Exit For
        Next
    End Sub
    Public Sub customcolorform_deact(ByVal sender As Object, ByVal e As EventArgs)
        If Not MessageBoxVar AndAlso Popup IsNot Nothing Then Popup.Close()
    End Sub
    ''' <summary>Closing the line weight popup with a weight chosen makes it the current one, with its screen width.</summary>
    Public Sub custoncolorpanel_formclosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        ' Acts only for the line-weight list with a weight chosen.
        If MyStyle <> 1 OrElse selecteditem = -5 OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Dim sayfa As Object = ActiveDoc1.activePage
        ' If the weight is unchanged, nothing is done, and the selection keeps its weights.
        If CInt(sayfa.ActiveLineWeight) = selecteditem Then Exit Sub
        sayfa.ActiveLineWeight = CType(selecteditem, LineWeight)
        sayfa.ActiveLineWeightKalinlik = GetLayerLineKalinlik(sayfa.ActiveLayerIndex, selecteditem)
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLWeight, 2, Nothing, Nothing, sayfa.ActiveLineWeight, Nothing)
        ' Only selected entities on visible, thawed layers take the new weight.
        For Each katman As Layers In sayfa.LayerCollection.Values
            If Not katman.IsVisible OrElse katman.isFrozen Then Continue For
            For Each h As IntPtr In katman.CollectionEntities
                ' Entities are held as GCHandle pointers, and FromIntPtr recovers each object.
                Dim ent As Entity = DirectCast(Runtime.InteropServices.GCHandle.FromIntPtr(h).Target, Entity)
                If ent.Selected Then
                    ent._LineWeight = CType(selecteditem, LineWeight)
                    ent.LineWeightUpdate()
                    ent.regen()
                End If
            Next
        Next
        ' The drawing is redrawn once, after all the entities are updated.
        ActiveDoc1.glControlPaint()
    End Sub

    ' The OK strip under the line weight list: hover and press show on it; releasing closes the popup.
    Public Sub OkPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim p As Control = DirectCast(sender, Control)
        If OkDurum > 0 Then e.Graphics.FillRectangle(If(OkDurum = 2, Brushes.DimGray, Brushes.Gray), p.ClientRectangle)
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, p.Width - 1, p.Height - 1)
        TextRenderer.DrawText(e.Graphics, "OK", Font, p.ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub
    Public Sub OKMouseHover(ByVal sender As Object, ByVal e As EventArgs)
        OkDurum = 1 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        OkDurum = 0 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        OkDurum = 2 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The weight is applied by custoncolorpanel_formclosing when the popup closes, not here.
        OkDurum = 0
        If Popup IsNot Nothing Then Popup.Close()
    End Sub
End Class
