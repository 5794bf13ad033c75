''' <summary>
''' The line weight picker: the 27 weights (row 0 ByLayer, 1 ByBlock, 2 Default, then 0.00 to 2.11 mm) with a line of
''' each width; OK or a double click makes the chosen one the active page's current line weight, shown on the properties panel.
''' The Shared members give the list to the other forms.
''' </summary>
Public Class LineWeightForm
    Inherits Form
    Private Shared ReadOnly Agirliklar As LineWeight() = {LineWeight.ByLayer, LineWeight.ByBlock, LineWeight.Default, LineWeight.Lw000,
        LineWeight.Lw005, LineWeight.Lw009, LineWeight.Lw013, LineWeight.Lw015, LineWeight.Lw018, LineWeight.Lw020, LineWeight.Lw025,
        LineWeight.Lw030, LineWeight.Lw035, LineWeight.Lw040, LineWeight.Lw050, LineWeight.Lw053, LineWeight.Lw060, LineWeight.Lw070,
        LineWeight.Lw080, LineWeight.Lw090, LineWeight.Lw100, LineWeight.Lw106, LineWeight.Lw120, LineWeight.Lw140, LineWeight.Lw158,
        LineWeight.Lw200, LineWeight.Lw211}
    Private ReadOnly Liste As New ListBox With {.Dock = DockStyle.Fill, .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 18, .IntegralHeight = False}

    ''' <summary>Label and width in mm of row index; ByLayer, ByBlock and Default draw 0.25 mm. Another index leaves both.</summary>
    Public Shared Sub CizgiKalinlikCiz(ByVal index As Integer, ByRef name As String, ByRef width As Single)
        If index < 0 OrElse index >= Agirliklar.Length Then Exit Sub
        Select Case Agirliklar(index)
            Case LineWeight.ByLayer : name = "ByLayer"
            Case LineWeight.ByBlock : name = "ByBlock"
            Case LineWeight.Default : name = "Default"
            Case Else : name = (Agirliklar(index) / 100).ToString("0.00") & " mm"
        End Select
        width = CSng(getWeightfromType(Agirliklar(index)))
    End Sub
    Public Shared Function WeightOfRow(ByVal index As Integer) As LineWeight
        Return Agirliklar(Math.Max(0, Math.Min(Agirliklar.Length - 1, index)))
    End Function
    ''' <summary>Row index of a line weight (0 for a value not in the list, ByLayer).</summary>
    Public Shared Function getindexfromType(ByVal lw As LineWeight) As Integer
        Return Math.Max(0, Array.IndexOf(Agirliklar, lw))
    End Function
    ''' <summary>Width in mm; ByLayer, ByBlock and Default give the default 0.25 mm.</summary>
    Public Shared Function getWeightfromType(ByVal lw As LineWeight) As Double
        If lw < 0 Then Return 0.25
        Return lw / 100
    End Function

    Public Sub New()
        Text = "Lineweight"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        ClientSize = New Size(200, 300)
        Dim alt As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim iptal As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim tamam As New Button With {.Text = "OK"}
        alt.Controls.Add(iptal)
        alt.Controls.Add(tamam)
        Controls.Add(Liste)
        Controls.Add(alt)
        AcceptButton = tamam
        CancelButton = iptal
        For i As Integer = 0 To Agirliklar.Length - 1
            Liste.Items.Add(Agirliklar(i))
        Next
        AddHandler Liste.DrawItem, AddressOf SatirCiz
        AddHandler tamam.Click, AddressOf Uygula
        AddHandler Liste.DoubleClick, AddressOf Uygula
        AddHandler iptal.Click, Sub() Close()
        Try
            Liste.SelectedIndex = getindexfromType(ActiveDoc1.activePage.ActiveLineWeight)
        Catch ex As Exception
            Liste.SelectedIndex = 0
        End Try
    End Sub

    Private Sub SatirCiz(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        If e.Index < 0 Then Exit Sub
        e.DrawBackground()
        Dim ad As String = "", mm As Single = 0.25
        CizgiKalinlikCiz(e.Index, ad, mm)
        Using kalem As New Pen(e.ForeColor, Math.Max(1.0F, CSng(mm * EkranKalinlikAyari * 1.68 / 2.645833333)))
            e.Graphics.DrawLine(kalem, e.Bounds.Left + 4, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 50, e.Bounds.Top + e.Bounds.Height \ 2)
        End Using
        TextRenderer.DrawText(e.Graphics, ad, e.Font, New Point(e.Bounds.Left + 58, e.Bounds.Top + 2), e.ForeColor)
    End Sub

    ''' <summary>The chosen weight becomes the current one, with its screen width, and the drawing is redrawn.</summary>
    Private Sub Uygula(ByVal sender As Object, ByVal e As EventArgs)
        If Liste.SelectedIndex >= 0 AndAlso ActiveDoc1 IsNot Nothing Then
            Dim lw As LineWeight = Agirliklar(Liste.SelectedIndex)
            ActiveDoc1.activePage.ActiveLineWeight = lw
            ActiveDoc1.activePage.ActiveLineWeightKalinlik = GetLayerLineKalinlik(ActiveDoc1.activePage.ActiveLayerIndex, lw)
            If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLWeight, 2, Nothing, Nothing, lw, Nothing)
            ActiveDoc1.glControlPaint()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
