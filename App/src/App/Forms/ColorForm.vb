Imports ObjLib

Namespace App
''' <summary>
''' The colour dialog: the 255 index colours (1 to 9 and the greys 250 to 255 in the top row, 10 to 249 one hue a
''' column), ByLayer, ByBlock or a true colour. OK gives the choice in outColor (Nothing after Cancel) and makes it the
''' active page's current colour, as the ribbon's colour button shows it.
''' </summary>
Public Class ColorForm
    Public outColor As AciColor
    Private secilen As New AciColor(256)
    Private Const Hucre As Integer = 15

    Public Sub New()
        InitializeComponent()
        If RibbonSetup.MainForm IsNot Nothing AndAlso RibbonSetup.MainForm.activePage.ActiveColorIndex IsNot Nothing Then
            secilen = RibbonSetup.MainForm.activePage.ActiveColorIndex.Clone()
        End If
        Goster()
    End Sub

    ''' <summary>The cell of index i in PanelIndex.</summary>
    Private Shared Function HucreAlani(ByVal i As Integer) As Rectangle
        If i >= 1 AndAlso i <= 9 Then Return New Rectangle((i - 1) * Hucre, 0, Hucre - 1, Hucre - 1)
        If i >= 250 Then Return New Rectangle((i - 250 + 18) * Hucre, 0, Hucre - 1, Hucre - 1)
        Return New Rectangle(((i - 10) \ 10) * Hucre, 16 + ((i - 10) Mod 10) * Hucre, Hucre - 1, Hucre - 1)
    End Function

    Private Sub PanelIndex_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PanelIndex.Paint
        For i As Integer = 1 To 255
            Dim r As Rectangle = HucreAlani(i)
            Using b As New SolidBrush(New AciColor(CShort(i)).ToColor)
                e.Graphics.FillRectangle(b, r)
            End Using
            If Not secilen.UseTrueColor AndAlso secilen.Index = i Then e.Graphics.DrawRectangle(Pens.Black, r)
        Next
    End Sub

    Private Sub PanelIndex_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PanelIndex.MouseDown
        For i As Integer = 1 To 255
            If HucreAlani(i).Contains(e.Location) Then
                secilen = New AciColor(CShort(i))
                Goster()
                If e.Clicks > 1 Then Tamam()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub Goster()
        LabelSample.BackColor = secilen.ToColor
        LabelColorName.Text = If(secilen.UseTrueColor, secilen.ToString, If(secilen.Index = 0 OrElse secilen.Index = 256, secilen.ToString, "Color " & secilen.ToString))
        PanelIndex.Invalidate()
    End Sub

    Private Sub ButtonByLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonByLayer.Click
        secilen = New AciColor(256)
        Goster()
    End Sub

    Private Sub ButtonByBlock_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonByBlock.Click
        secilen = New AciColor(0)
        Goster()
    End Sub

    Private Sub ButtonTrueColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonTrueColor.Click
        Using dlg As New ColorDialog With {.FullOpen = True, .Color = secilen.ToColor}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                secilen = New AciColor(dlg.Color.R, dlg.Color.G, dlg.Color.B)
                Goster()
            End If
        End Using
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        Tamam()
    End Sub

    ''' <summary>
    ''' Sets outColor and the current colour; the ribbon's colour button takes it with its alpha flag (255 a colour,
    ''' 1 ByLayer, 2 ByBlock).
    ''' </summary>
    Private Sub Tamam()
        outColor = secilen
        If RibbonSetup.MainForm IsNot Nothing Then
            RibbonSetup.MainForm.activePage.ActiveColorIndex = outColor
            Dim bayrak As Integer = If(outColor.UseTrueColor, 255, If(outColor.Index = 256, 1, If(outColor.Index = 0, 2, 255)))
            My.Forms.MainForm.ToolstripLayerLayerUpdateCurrent(My.Forms.MainForm.ToolStripPropColor, 1, Nothing, Color.FromArgb(bayrak, outColor.R, outColor.G, outColor.B), Nothing, Nothing)
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
End Namespace
