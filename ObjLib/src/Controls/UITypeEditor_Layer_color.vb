Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Property grid editor of an AciColor: a drop-down list of ByLayer, ByBlock and the seven named index colours, and
''' "Select color..." for any other colour (a true colour, or its index when the colour has one). The grid shows a swatch.
''' </summary>
Public Class UITypeEditor_Layer_color
    Inherits UITypeEditor

    ''' <summary>
    ''' The drop-down style gives the grid cell an arrow button, and EditValue then opens the list
    ''' under the cell.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.DropDown
    End Function

    ''' <summary>
    ''' Without an editor service the value is returned unchanged. Clicking a list colour returns it
    ''' as is. Picking the last item opens a colour dialog. Closing either one without a choice
    ''' keeps the old value.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim svc As IWindowsFormsEditorService = If(provider Is Nothing, Nothing, TryCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService))
        If svc Is Nothing Then Return value
        ' Ten rows of 16 pixels fit the nine colour entries and the "Select color..." item without
        ' scrolling.
        Dim liste As New ListBox With {.BorderStyle = BorderStyle.None, .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 16, .Height = 16 * 10}
        For Each i As Short In {256, 0, 1, 2, 3, 4, 5, 6, 7}
            liste.Items.Add(New AciColor(i))
        Next
        liste.Items.Add("Select color...")
        AddHandler liste.DrawItem, AddressOf SatirCiz
        ' DropDownControl blocks until CloseDropDown runs, so a click on any row ends the
        ' drop-down and the code below reads the selection.
        AddHandler liste.Click, Sub() svc.CloseDropDown()
        svc.DropDownControl(liste)
        ' Closing the drop-down without clicking a row leaves SelectedIndex at -1.
        If liste.SelectedIndex < 0 Then Return value
        Dim secilen As AciColor = TryCast(liste.SelectedItem, AciColor)
        ' The only non-AciColor item is the "Select color..." string, so a failed cast means that
        ' row was clicked.
        If secilen IsNot Nothing Then Return secilen
        Using dlg As New ColorDialog With {.FullOpen = True}
            Dim eski As AciColor = TryCast(value, AciColor)
            If eski IsNot Nothing Then dlg.Color = eski.ToColor
            If dlg.ShowDialog() <> DialogResult.OK Then Return value
            Dim c As Color = dlg.Color
            ' A result of 0 is not used as an index, so the colour is kept as a true RGB colour.
            Dim indeks As Byte = New AciColor().RgbToAci(c.R, c.G, c.B)
            If indeks > 0 Then Return New AciColor(CShort(indeks))
            Return New AciColor(c.R, c.G, c.B)
        End Using
    End Function

    ''' <summary>
    ''' Draws each row: AciColor items get a 20-pixel swatch with a black border, and the text
    ''' starts 26 pixels further right, so every row's text lines up.
    ''' </summary>
    Private Shared Sub SatirCiz(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        ' DrawItem can be raised with index -1 when there is no item to draw.
        If e.Index < 0 Then Exit Sub
        e.DrawBackground()
        Dim oge As Object = DirectCast(sender, ListBox).Items(e.Index)
        Dim renk As AciColor = TryCast(oge, AciColor)
        Dim x As Integer = e.Bounds.Left + 2
        If renk IsNot Nothing Then
            Using f As New SolidBrush(renk.ToColor)
                e.Graphics.FillRectangle(f, x, e.Bounds.Top + 2, 20, e.Bounds.Height - 4)
            End Using
            e.Graphics.DrawRectangle(Pens.Black, x, e.Bounds.Top + 2, 20, e.Bounds.Height - 4)
        End If
        TextRenderer.DrawText(e.Graphics, oge.ToString, e.Font, New Point(x + 26, e.Bounds.Top + 1), e.ForeColor)
        e.DrawFocusRectangle()
    End Sub

    Public Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Fills the grid's whole swatch rectangle; a value that is not an AciColor leaves it
    ''' unpainted.
    ''' </summary>
    Public Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
        Dim renk As AciColor = TryCast(e.Value, AciColor)
        If renk Is Nothing Then Exit Sub
        Using f As New SolidBrush(renk.ToColor)
            e.Graphics.FillRectangle(f, e.Bounds)
        End Using
    End Sub
End Class
