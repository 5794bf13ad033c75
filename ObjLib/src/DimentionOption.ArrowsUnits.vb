' Builds the dimension-style options form: on-screen line widths, keystroke filters for numeric
' boxes, owner-drawn arrowhead combo boxes, and the creation and deletion of dimension styles in
' the active document. The three combo DrawItem handlers share one drawing routine that paints a
' glyph and a label for each list position. Selection handlers write straight into the shared
' Dimstyle object, and the arrowhead handler then calls dimlistUpdate with it. The two style
' buttons change Class1.ActiveDoc1.DimensionStyles and then rebuild DimensionStyleSelectCombo from
' that collection.
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports DotNetCoords
Imports OpenTK.GLControl
Imports Tao.OpenGl
Imports System.Drawing.Text
Imports System.Drawing.Printing

Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While True, ArrowHeadCombo_SelectedIndexChanged changes nothing, so filling the combo in
    ''' code does not overwrite the style's arrow.
    ''' </summary>
    Private loading As Boolean

    ''' <summary>
    ''' Turns a lineweight code into a whole-number width of at least 1. Select Case takes the first
    ''' matching case, and any code not listed keeps the default of 1.
    ''' </summary>
    Public Function DimKalinlikAyarla(ByVal ObjLineWeight As Integer) As Double

        Dim Kalinlik As Double
        Dim AsilKalinlik As Single = 1
        Select Case ObjLineWeight
            Case -3 'yeni
                AsilKalinlik = 0.25
            Case 0
                AsilKalinlik = 0.01
            Case 5 'yeni
                AsilKalinlik = 0.05
            Case LineWeight.W09
                AsilKalinlik = 0.09
            Case LineWeight.W13
                AsilKalinlik = 0.13
            Case LineWeight.W15
                AsilKalinlik = 0.15
            Case LineWeight.W18
                AsilKalinlik = 0.18
            Case LineWeight.W20
                AsilKalinlik = 0.2
            Case LineWeight.W25
                AsilKalinlik = 0.25
            Case LineWeight.W30
                AsilKalinlik = 0.3
            Case LineWeight.W35
                AsilKalinlik = 0.35
            Case LineWeight.W40
                AsilKalinlik = 0.4
            Case LineWeight.W50
                AsilKalinlik = 0.5
            Case LineWeight.W53
                AsilKalinlik = 0.53
            Case LineWeight.W60
                AsilKalinlik = 0.6
            Case LineWeight.W70
                AsilKalinlik = 0.7
            Case LineWeight.W80
                AsilKalinlik = 0.8
            Case LineWeight.W90
                AsilKalinlik = 0.9
            Case LineWeight.W100
                AsilKalinlik = 1
            Case LineWeight.W106
                AsilKalinlik = 1.06
            Case LineWeight.W120
                AsilKalinlik = 1.2
            Case LineWeight.W140
                AsilKalinlik = 1.4
            Case LineWeight.W158
                AsilKalinlik = 1.58
            Case LineWeight.W200
                AsilKalinlik = 2
            Case LineWeight.W211
                AsilKalinlik = 2.11
        End Select

        ' The width is scaled by Class1.EkranKalinlikAyari and 1.68, divided by 2.645833333, then
        ' floored by Int. For example, W50 gives 0.5, and with a factor of 10 that is 0.5*10*1.68
        ' = 8.4, and 8.4/2.645833333 ≈ 3.17, which floors to 3.
        Kalinlik = Int((AsilKalinlik * Class1.EkranKalinlikAyari * 1.68) / 2.645833333)
        ' Thin weights or a small factor can floor to 0, so the result is raised to 1.
        If Kalinlik < 1 Then
            Kalinlik = 1
        End If
        DimKalinlikAyarla = Kalinlik
    End Function
    ''' <summary>
    ''' Swallows the current culture's number group separator so it cannot be typed into the box.
    ''' Convert.ToChar throws if that separator is not exactly one character long. The five KeyPress
    ''' handlers below use the same test.
    ''' </summary>
    Private Sub LLYtextHeight_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtheight_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub

    Private Sub decDimArrowSize_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub
    Private Sub DimOffsettextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub

    Private Sub ArrowHeadCombo_DrawItem(sender As Object, e As DrawItemEventArgs)
        drawArrowHead(e)
    End Sub

    ''' <summary>
    ''' Paints one item of an owner-drawn combo: a glyph in roughly the first 20 pixels for the
    ''' item's index, then its label from x+21. The list order must match the cases, because the
    ''' picture and the label depend only on e.Index and not on the item's text.
    ''' </summary>
    Sub drawArrowHead(e As DrawItemEventArgs)
        Dim drawFont As Font
        Dim drawFontFamily As FontFamily = Nothing
        drawFontFamily = FontFamily.GenericSansSerif
        drawFont = New Font(drawFontFamily, 8, FontStyle.Regular)

        ' This is the label for any index without a case, including -1, which DrawItem passes when
        ' there is no item to draw.
        Dim otext As String = OkunaDegerler.okunanDegerler.ScaleFactorText

        e.DrawBackground()

        Dim selectionState As Integer = e.Index

        Select Case selectionState
            Case 0
                Dim ArrowPen As Pen = Pens.Black

                ' A filled triangle with its tip at x=19, halfway down the item and 3 pixels in
                ' from the top and bottom, plus a stem from x=0 to the triangle's base at x=9.
                Dim ArrowPoints As Point() = {New Point(19, CInt(e.Bounds.Top + e.Bounds.Height / 2)),
                                              New Point(9, e.Bounds.Top + 3),
                                              New Point(9, e.Bounds.Bottom - 3)}
                e.Graphics.FillPolygon(Brushes.Black, ArrowPoints)
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(9, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotFilled
            Case 1
                Dim ArrowPen As Pen = Pens.Black
                Dim ArrowPoints As Point() = {New Point(18, CInt(e.Bounds.Top + e.Bounds.Height / 2)),
                                              New Point(9, e.Bounds.Top + 4),
                                              New Point(9, e.Bounds.Bottom - 4)}
                ' Indexes 1 and 2 draw the same outlined triangle and differ only in their labels.
                e.Graphics.DrawPolygon(ArrowPen, ArrowPoints)
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(9, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotOpen
            Case 2
                Dim ArrowPen As Pen = Pens.Black
                Dim ArrowPoints As Point() = {New Point(18, CInt(e.Bounds.Top + e.Bounds.Height / 2)),
                                              New Point(9, e.Bounds.Top + 4),
                                              New Point(9, e.Bounds.Bottom - 4)}
                e.Graphics.DrawPolygon(ArrowPen, ArrowPoints)
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(9, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotOpen30
            Case 3
                Dim ArrowPen As Pen = Pens.Black
                ' A filled 9x9 circle starting at x=9, with the stem ending at x=8 just before it.
                e.Graphics.FillEllipse(Brushes.Black, New Rectangle(9, e.Bounds.Y + 3, 9, 9))
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(8, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotOriginIndicator
            Case 4
                Dim ArrowPen As Pen = Pens.Black
                ' A slash from the bottom left to the top right, crossed by a stem that runs to
                ' x=12.
                e.Graphics.DrawLine(ArrowPen, New Point(10, e.Bounds.Bottom - 3), New Point(14, e.Bounds.Y + 3))
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(12, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotOriginIndicator2
            Case 5
                Dim ArrowPen As Pen = Pens.Black
                e.Graphics.DrawArc(ArrowPen, New Rectangle(9, e.Bounds.Y + 3, 9, 9), 0, 360)
                e.Graphics.DrawLine(ArrowPen, New Point(0, e.Bounds.Y + e.Bounds.Height / 2), New Point(8, e.Bounds.Y + e.Bounds.Height / 2))
                otext = OkunaDegerler.okunanDegerler.DotOriginIndicator3
            Case 6
                ' Index 6 has no glyph, only its label.
                otext = OkunaDegerler.okunanDegerler.CustomBlock
        End Select

        drawFont.Dispose()
        drawFont = New Font(drawFontFamily, 8, FontStyle.Regular)
        ' The label rectangle starts 21 pixels right of the item's left edge but keeps the full
        ' item width, so long text is clipped at the control's edge.
        e.Graphics.DrawString(otext, drawFont, Brushes.Black, New RectangleF(e.Bounds.X + 21, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))
        drawFont.Dispose()
    End Sub

    Private Sub ExtEndArrowsHead_DrawItem(sender As Object, e As DrawItemEventArgs)
        drawArrowHead(e)
    End Sub

    Private Sub MesafeCizgiCombo_DrawItem(sender As Object, e As DrawItemEventArgs)
        drawArrowHead(e)
    End Sub

    ''' <summary>
    ''' Maps the selected label to a block in the active document, looked up by a fixed prefix
    ''' joined to the current style's name. Labels with no branch here, such as DotOpen30,
    ''' DotOriginIndicator3 or CustomBlock, leave LeaderArrow as it was, but dimlistUpdate still
    ''' runs.
    ''' </summary>
    Private Sub ArrowHeadCombo_SelectedIndexChanged(sender As Object, e As EventArgs)
        If Not loading Then
            Dim selectionState As Object = Me.ArrowHeadCombo.SelectedItem
            If selectionState = OkunaDegerler.okunanDegerler.DotFilled Then
                Dimstyle.LeaderArrow = CType(Class1.ActiveDoc1.blocks(OkunaDegerler.okunanDegerler.CizgiEkstra1 & Dimstyle.name), Block)
            ElseIf selectionState = OkunaDegerler.okunanDegerler.DotOpen Then
                Dimstyle.LeaderArrow = CType(Class1.ActiveDoc1.blocks(OkunaDegerler.okunanDegerler.CizgiEkstra2 & Dimstyle.name), Block)
            ElseIf selectionState = OkunaDegerler.okunanDegerler.DotOriginIndicator Then
                Dimstyle.LeaderArrow = CType(Class1.ActiveDoc1.blocks(OkunaDegerler.okunanDegerler.CizgiEkstra3 & Dimstyle.name), Block)
            ElseIf selectionState = OkunaDegerler.okunanDegerler.DotOriginIndicator2 Then
                Dimstyle.LeaderArrow = CType(Class1.ActiveDoc1.blocks(OkunaDegerler.okunanDegerler.CizgiEkstra4 & Dimstyle.name), Block)
            End If
            dimlistUpdate(Dimstyle)
        End If
    End Sub

    Private Sub MesafeBirimBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' The unit value is the list index plus one, so the first entry stores 1 and the fifth
        ' stores 5.
        Dimstyle.DimLengthUnits = MesafeBirimBox.SelectedIndex + 1
    End Sub

    Private Sub MesafehassasiyetBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' The precision stored is the list index itself, so the list must be ordered from 0
        ' upward.
        Dimstyle.LengthPrecision = MesafehassasiyetBox.SelectedIndex()
    End Sub

    Private Sub ondaBirAyiricisi_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Items other than the three known labels leave the separator unchanged.
        Select Case DecimalSeparatorBox.SelectedItem
            Case OkunaDegerler.okunanDegerler.Period
                Dimstyle.DecimalSeparator = "."
            Case OkunaDegerler.okunanDegerler.Comma
                Dimstyle.DecimalSeparator = ","
            Case OkunaDegerler.okunanDegerler.Space
                Dimstyle.DecimalSeparator = " "
        End Select
    End Sub

    Private Sub decDimArrowSize_KeyPress_1(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub

    Private Sub DimTextOffsetBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim stdNegativeSign As String = Convert.ToChar(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = stdNegativeSign Then
            e.Handled = True
        End If
    End Sub

    Private Sub yeniStildenbtn_Click(sender As Object, e As EventArgs)
        ' Any exception ends the method and its message is shown to the user.
        Try
            ' The counter is raised before the style is built, so the new id equals the new count.
            ' If anything below throws, the count stays raised.
            Dim apple As DimensionStyle
            Class1.ActiveDoc1.Settings.DimensionStyleCount += 1

            apple = Nothing
            apple.id = Class1.ActiveDoc1.Settings.DimensionStyleCount
            apple.name = OkunaDegerler.okunanDegerler.Dimstilname & apple.id.ToString
            apple.DimLineColor = New AciColor(256)
            apple.DimLineLineweight = LineWeight.ByLayer
            ' The default sizes below are fixed products. For example, BaseLineSpacing ≈ 0.3806,
            ' ExtLineOffset ≈ 0.1190, ExtLineExtend ≈ 0.3429, ArrowSize and TextHeight = 0.87066,
            ' and TextOffset = 0.43533.
            apple.BaseLineSpacing = 0.07874 * 4.8342
            apple.ExtLineColor = New AciColor(256)
            apple.ExtLineLineweight = LineWeight.ByLayer
            apple.ExtLineOffset = 0.0625 * 1.90476187
            apple.ExtLineExtend = 0.18 * 1.90476187

            apple.CenterMarkSize = 0.09
            apple.MarkerType = MarkerTypeDim.Line
            ' All three arrows are looked up under the same key, the CizgiEkstra1 prefix plus the
            ' new style name. A block with that name must already exist in Blocks, or the cast or
            ' lookup fails and the Catch shows its message.
            apple.LeaderArrow = CType(Class1.ActiveDoc1.Blocks(OkunaDegerler.okunanDegerler.CizgiEkstra1 & apple.name), Block)
            apple.DimArrow1 = CType(Class1.ActiveDoc1.Blocks(OkunaDegerler.okunanDegerler.CizgiEkstra1 & apple.name), Block)
            apple.DimArrow2 = CType(Class1.ActiveDoc1.Blocks(OkunaDegerler.okunanDegerler.CizgiEkstra1 & apple.name), Block)
            apple.ArrowSize = 0.18 * 4.837
            apple.TextStyle = CType(Class1.ActiveDoc1.TextStyles(OkunaDegerler.okunanDegerler.FixedText), TextStylesInfo)
            apple.TextColor = New AciColor(256)
            apple.TextHeight = 0.18 * 4.837
            apple.DIMTAD = 1
            apple.DIMTIH = 1
            apple.DIMTOH = 1
            apple.DIMJUST = 0
            apple.TextOffset = 0.18 / 2 * 4.837
            apple.DimScaleOverall = 1
            apple.AngularPrecision = 0
            apple.LengthPrecision = 2
            apple.DecimalSeparator = "."
            apple.DimScaleLinear = 1
            apple.DimLengthUnits = LinearUnitType.Decimal
            apple.DimAngularUnits = AngleUnitType.DecimalDegrees
            apple.FractionalType = FractionFormatType.Horizontal
            apple.suppressLinearLeadingZeros = False
            apple.suppressLinearTrailingZeros = False
            apple.suppressAngularLeadingZeros = False
            apple.suppressAngularTrailingZeros = False

            apple.suppressZeroFeet = True
            apple.suppressZeroInches = True

            apple.DimRoundoff = 0
            ' The arrow fill colour is set to the dimension line colour before each block is
            ' redrawn, so each arrow is drawn in that colour.
            apple.LeaderArrow.colorfilled = apple.DimLineColor
            apple.DimArrow1.colorfilled = apple.DimLineColor
            apple.DimArrow2.colorfilled = apple.DimLineColor
            apple.LeaderArrow.Draw()
            apple.DimArrow1.Draw()
            apple.DimArrow2.Draw()
            ' If the generated name is already taken, a random number from 0 to 999999 replaces
            ' the id in the name. The new name is not checked again before Add.
            If Class1.ActiveDoc1.DimensionStyles(apple.name) = False Then
                Class1.ActiveDoc1.DimensionStyles.Add(apple, apple.name)
            Else
                apple.name = OkunaDegerler.okunanDegerler.Dimstilname & CInt(Int(Rnd() * 1000000))
                Class1.ActiveDoc1.DimensionStyles.Add(apple, apple.name)
            End If
            DimensionStyleSelectCombo.Items.Clear()

            Dim opple As DimensionStyle
            For Each opple In Class1.ActiveDoc1.DimensionStyles
                DimensionStyleSelectCombo.Items.Add(opple.name)
            Next

            ' After rebuilding the list from the collection, the last listed entry is selected.
            DimensionStyleSelectCombo.SelectedIndex = DimensionStyleSelectCombo.Items.Count - 1
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub dimstilsilbtn_Click(sender As Object, e As EventArgs)
        ' The first two entries, at index 0 and 1, can never be deleted here, and when nothing is
        ' selected (index -1) nothing happens either.
        If DimensionStyleSelectCombo.SelectedIndex > 1 Then
            Class1.ActiveDoc1.DimensionStyles.DeleteStyle(DimensionStyleSelectCombo.SelectedItem)

            DimensionStyleSelectCombo.Items.Clear()
            Dim opple As DimensionStyle
            For Each opple In Class1.ActiveDoc1.DimensionStyles
                DimensionStyleSelectCombo.Items.Add(opple.name)
            Next
            ' After a deletion the list is rebuilt and the first entry is selected.
            DimensionStyleSelectCombo.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Closes the form without any further saving, because the handlers above already wrote their
    ''' changes into Dimstyle and the document as they ran.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

End Class
