' Builds the toolbar drop-down popups and painted button images for layer, color, line weight and
' line type. Three mouse-up handlers (layer combo, color button via ShowCustomColor, and
' line-weight button) share one popup field, custoncolorform. Each closes any popup already open,
' creates a borderless, taskbar-less form positioned from the toolbar parent and the window state,
' fills it with a panel or picker, and shows it owned by the main form.
' ToolstripLayerLayerUpdateCurrent paints a button bitmap in one of four modes chosen by Methot1.
' Option Compare Text makes every = comparison of layer and line type names here ignore letter
' case.
Option Compare Text

Imports ObjLib
Imports Tao.OpenGl
Imports ObjLib.ObjFunc
Imports ObjLib.Cizgi
Imports System.Math
Imports AlnoRen.CadFunc
Imports AlnoRen.FileBlock
Imports AlnoRen.PlatformFunc
Imports AlnoRen.GuiFunc
Imports AlnoRen.ObjFunc
Imports AlnoRen.ComFunc
Imports AlnoRen.ComFunc.CmdFunc

Imports System.Drawing.Drawing2D
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sizes the layer popup from the active page: 18 px per layer, capped at 23 visible rows, and
    ''' wide enough for the longest layer name. With more than 23 layers it adds a scroll bar and
    ''' pre-scrolls toward the active layer.
    ''' </summary>
    Private Sub ShowLayerDropDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolLayerLayerCombo.MouseUp

        Dim customcolorpanel As CustomPanelControl
        Dim fnt As Font
        Dim f As System.Drawing.FontFamily
        f = New System.Drawing.FontFamily(StringTable.CachedString1521())
        fnt = New Font(f, 8, FontStyle.Regular)
        fnt.Dispose()
        f.Dispose()

        ' Only one popup exists at a time because every opener closes and replaces the shared
        ' field first.
        If custoncolorform IsNot Nothing Then
            custoncolorform.Close()
            custoncolorform = Nothing
        End If
        custoncolorform = New Form
        custoncolorform.Tag = StringTable.StringAt2556()
        custoncolorform.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        custoncolorform.ShowInTaskbar = False
        custoncolorform.StartPosition = FormStartPosition.Manual
        custoncolorform.MinimumSize = New Size(0, 18)
        ' X comes from the layer strip's parent and Y from the properties strip's parent. The
        ' non-maximized case adds the form's Left and Top, plus 8 extra pixels on each axis
        ' compared with the maximized offsets.
        If Me.WindowState = FormWindowState.Maximized Then
            custoncolorform.Location = New Point(GetToolStripLayer().Parent.Location.X + 71, GetToolStripProperties().Parent.Location.Y + 120)
        Else
            custoncolorform.Location = New Point(GetToolStripLayer().Parent.Location.X + Me.Left + 79, GetToolStripProperties().Parent.Location.Y + Me.Top + 128)
        End If

        ' Total list height in pixels; 10 layers give 180.
        Dim boyut As Integer = RibbonSetup.MainForm.activePage.LayerCollection.Count * 18

        customcolorpanel = New CustomPanelControl(custoncolorform)

        Dim genislik As Integer = 0
        For Each layer In RibbonSetup.MainForm.activePage.LayerCollection.Values
            ' Names are measured with the panel's own font so the width matches what the panel
            ' draws.
            Dim boyut1 As SizeF = TextRenderer.MeasureText(layer.Name, customcolorpanel.Font)
            If boyut1.Width > genislik Then
                genislik = boyut1.Width
            End If
        Next
        ' Reserves 110 px beside the widest name, and the popup is never narrower than the combo
        ' itself.
        Dim genislik1 As Integer = 110 + genislik
        If genislik1 < ToolLayerLayerCombo.Width Then
            genislik1 = ToolLayerLayerCombo.Width
        End If

        ' Above 23 rows (414 px) the height is fixed at 419, otherwise it is boyut + 7. For
        ' example, 10 layers give 187 and 30 layers give 419.
        custoncolorform.Size = New Size(genislik1, IIf(boyut > 18 * 23, 23 * 18 + 5, boyut + 7))
        custoncolorform.BackColor = Color.FromArgb(110, 110, 110)
        customcolorpanel.Dock = DockStyle.None

        customcolorpanel.MyStyle = 0

        ' itemCount must be set before drawme so the panel is built for every layer.
        customcolorpanel.itemCount = RibbonSetup.MainForm.activePage.LayerCollection.Count
        customcolorpanel.drawme()

        custoncolorform.Controls.Add(customcolorpanel)
        ' Without a scroll bar, the panel takes the 18 px strip the bar would use. With exactly 23
        ' layers (boyut = 414) neither this branch nor the scroll branch runs.
        If boyut < 23 * 18 Then
            customcolorpanel.Width += 18
        End If
        If boyut > 23 * 18 Then
            Dim St As New VScrollBar
            ' Scroll range covers the rows beyond the first 23 plus 36 px. For 30 layers: (30 −
            ' 23) × 18 + 36 = 162, and both change steps become 16 after integer conversion of
            ' 16.2.
            St.Maximum = (customcolorpanel.itemCount - 23) * 18 + 36
            St.LargeChange = St.Maximum / 10
            St.SmallChange = St.Maximum / 10
            St.Dock = DockStyle.None
            ' The bar sits in the rightmost 18 px at full form height.
            St.Location = New Point(custoncolorform.Width - 18, 0)
            St.Size = New Size(17, custoncolorform.Height)
            Dim sonuc As Integer = 0

            ' Counts the position of the active layer in the panel's resultDic order. If it is not
            ' found, sonuc ends at the number of entries.
            For Each layer As String In customcolorpanel.resultDic
                If layer = RibbonSetup.MainForm.activePage.ActiveLayerIndex.Name Then Exit For
                sonuc += 1
            Next
            ' With 30 layers the threshold is 7. Index 3 gives Value 3 × 18 + 5 = 59, index 10
            ' gives 162 − 18 = 144, and index 0 gives 0.
            If sonuc > customcolorpanel.itemCount - 23 Then
                St.Value = St.Maximum - 18
            ElseIf sonuc > 0 Then
                St.Value = sonuc * 18 + 5
            Else
                St.Value = 0
            End If
            ' Scrolling works by moving the panel up by the scroll value inside the fixed-size
            ' form.
            customcolorpanel.Top = -St.Value
            AddHandler St.Scroll, AddressOf customcolorpanel.ScrollControl
            AddHandler customcolorpanel.MouseWheel, AddressOf customcolorpanel.CustomPanelScrool
            custoncolorform.Controls.Add(St)
            ' BringToFront keeps the bar drawn above the panel, which overlaps the bar's strip.
            St.BringToFront()
        End If
        ' Loss of focus is handled by the panel's own handler.
        AddHandler custoncolorform.Deactivate, AddressOf customcolorpanel.customcolorform_deact
        custoncolorform.Show(Me)


    End Sub
    ''' <summary>
    ''' Repaints ButtonStrip's image: a gradient background and a dark border, then one of four
    ''' contents, then the arrow bitmap at the right. Methot1 selects the content: 0 for layer
    ''' state, 1 for a color swatch, 2 for a line-weight sample, 3 for a line-type sample. Nothing
    ''' happens when LineTypesCollection is empty, and each mode reads only its own parameter.
    ''' </summary>
    Public Sub ToolstripLayerLayerUpdateCurrent(ByVal ButtonStrip As ToolStripButton, ByVal Methot1 As Integer, ByVal layer1 As Layers, ByVal Color1 As Color, ByVal Lineweight1 As LineWeight, ByVal linetype1 As CizgiTipi)
        If RibbonSetup.MainForm.LineTypesCollection.Count <> 0 Then
            Dim f As System.Drawing.FontFamily
            Dim fnt As Font
            f = New System.Drawing.FontFamily(StringTable.CachedString1521())
            fnt = New Font(f, 8, FontStyle.Regular)
            ' No scaling, so the bitmap shows at pixel size; pixels of color (1,0,1) render
            ' transparent.
            ButtonStrip.ImageScaling = ToolStripItemImageScaling.None
            ButtonStrip.ImageAlign = ContentAlignment.BottomLeft
            ButtonStrip.ImageTransparentColor = Color.FromArgb(1, 0, 1)
            ' The bitmap is sized from the button's current size, so the button must already have
            ' its final size.
            Dim NewImage As New Bitmap(ButtonStrip.Width, ButtonStrip.Height, Imaging.PixelFormat.Format32bppArgb)

            With NewImage

                Dim re As New LinearGradientBrush(NewImage.GetBounds(GraphicsUnit.Pixel), Color.FromArgb(250, 250, 250), Color.FromArgb(230, 230, 230), LinearGradientMode.Vertical)
                Dim G As Graphics = Graphics.FromImage(NewImage)
                ButtonStrip.ToolTipText = StringTable.GetDefaultText()
                G.FillRectangle(re, New RectangleF(NewImage.GetBounds(GraphicsUnit.Pixel).Left + 1, NewImage.GetBounds(GraphicsUnit.Pixel).Top + 1, NewImage.GetBounds(GraphicsUnit.Pixel).Width - 2, NewImage.GetBounds(GraphicsUnit.Pixel).Height - 2))
                ' The border is 5 px smaller than the bitmap in each dimension; a 100×22 button
                ' gets a rectangle at 0,0 of 95×17.
                Dim cizerrec As New Rectangle(NewImage.GetBounds(GraphicsUnit.Pixel).Left, NewImage.GetBounds(GraphicsUnit.Pixel).Top, NewImage.GetBounds(GraphicsUnit.Pixel).Width - 5, NewImage.GetBounds(GraphicsUnit.Pixel).Height - 5)
                Dim koyulycizerpen As New Pen(Color.FromArgb(100, 100, 100))
                G.DrawRectangle(koyulycizerpen, cizerrec)
                ' With no active line type, item 1 of the collection is taken and the active
                ' layer's line weight is copied along with it.
                If RibbonSetup.MainForm.activePage.ActiveLineType Is Nothing Then
                    RibbonSetup.MainForm.activePage.ActiveLineType = RibbonSetup.MainForm.LineTypesCollection(1)
                    RibbonSetup.MainForm.activePage.ActiveLineWeight = RibbonSetup.MainForm.activePage.ActiveLayerIndex._LineWeight

                End If
                If RibbonSetup.MainForm.activePage.ActiveLineType IsNot Nothing Then
                    Select Case Methot1

                        Case 0
                            ' With no layer, only the arrow is drawn over the background. The
                            ' method then assigns the image, disposes the drawing objects and
                            ' exits, repeating the normal ending.
                            If layer1 Is Nothing Then
                                G.DrawImage(My.Resources.GetBitmap71(), New Point(ButtonStrip.Width - 20, 8))
                                ButtonStrip.Image = NewImage
                                NewImage = Nothing
                                G.Dispose()
                                re.Dispose()
                                koyulycizerpen.Dispose()
                                fnt.Dispose()
                                f.Dispose()
                                Exit Sub
                            End If
                            ' Visibility, frozen and lock icons are placed 20 px apart, each
                            ' chosen between two bitmaps by the layer flag.
                            G.DrawImage(IIf(layer1.IsVisible = True, My.Resources.GetBitmap6(), My.Resources.GetBitmap7()), New Point(3, 2))
                            G.DrawImage(IIf(layer1.isFrozen = True, My.Resources.GetBitmap35(), My.Resources.GetBitmap34()), New Point(23, 2))
                            G.DrawImage(IIf(layer1.IsLocked = True, My.Resources.GetBitmap57(), My.Resources.GetBitmap56()), New Point(43, 2))
                            G.DrawRectangle(Pens.Gray, New Rectangle(66, 4, 12, 12))
                            ' The alpha channel is dropped so the swatch is always opaque.
                            Dim katmanrengi As New SolidBrush(Color.FromArgb(layer1.color.R, layer1.color.G, layer1.color.B))
                            G.FillRectangle(katmanrengi, New RectangleF(67, 5, 11, 11))
                            ' These quality settings come after the icons and swatch, so they
                            ' affect only the text drawn next.
                            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            G.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            G.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

                            G.DrawString(layer1.Name, fnt, Brushes.Black, New Rectangle(90, 3, 90, 14))

                            ' The tooltip becomes the layer name; in the other modes it keeps the
                            ' default text set above.
                            ButtonStrip.ToolTipText = layer1.Name
                        Case 1
                            Dim coloryetki As String = StringTable.GetDefaultText()
                            Dim aci1 As New AciColor
                            Dim dizin As Integer = 0
                            ' Color1.A is used as a selector, not as transparency. A = 1
                            ' substitutes the active layer's color, and A = 2 substitutes black. A
                            ' = 255 converts the RGB to an index. A = 3 and A = 4 only change the
                            ' label and keep Color1.
                            Select Case Color1.A
                                Case 1
                                    layer1 = RibbonSetup.MainForm.activePage.ActiveLayerIndex
                                    Color1 = Color.FromArgb(layer1.color.R, layer1.color.G, layer1.color.B)
                                    dizin = 256
                                    coloryetki = StringTable.GetString855()
                                Case 2
                                    Color1 = Color.FromArgb(0, 0, 0)
                                    dizin = 0
                                    coloryetki = StringTable.CachedString1461()
                                Case 255
                                    ' The label starts as R, G and B joined by a separator. If
                                    ' RgbToAci finds an index above 0, the label becomes that
                                    ' number when above 9 (for example "12"), or aci1.ToString for
                                    ' 1 through 9.
                                    dizin = aci1.RgbToAci(Color1.R, Color1.G, Color1.B)
                                    coloryetki = Color1.R & StringTable.CachedString425() & Color1.G & StringTable.CachedString425() & Color1.B
                                    If dizin > 0 Then
                                        aci1 = New ObjLib.AciColor(dizin)
                                        aci1.UseTrueColor = False
                                        If dizin > 9 Then
                                            coloryetki = dizin
                                        Else
                                            coloryetki = aci1.ToString
                                        End If
                                    End If
                                Case 3
                                    coloryetki = StringTable.GetString855()
                                Case 4
                                    coloryetki = StringTable.CachedString1461()
                            End Select
                            G.DrawRectangle(Pens.Gray, New Rectangle(5, 3, 12, 12))
                            ' The swatch again drops alpha, and the label is drawn to its right at
                            ' x 24.
                            Dim katmanrengi As New SolidBrush(Color.FromArgb(Color1.R, Color1.G, Color1.B))
                            G.FillRectangle(katmanrengi, New RectangleF(6, 4, 11, 11))
                            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                            G.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                            G.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality

                            G.DrawString(coloryetki, fnt, Brushes.Black, New Point(24, 2))
                        Case 2
                            Dim VarsayilanKalinlik As String = StringTable.GetDefaultText()
                            Dim VarsayilanKalinlik2 As Single = 0.25
                            Dim Yaz As Brush = Brushes.Black
                            ' Converts the weight to an index. CizgiKalinlikCiz is then given the
                            ' index together with the label and width variables, which are read
                            ' back afterwards.
                            Dim lint As Double = LineWeightForm.getindexfromType(Lineweight1)

                            LineWeightForm.CizgiKalinlikCiz(lint, VarsayilanKalinlik, VarsayilanKalinlik2)

                            ' If the label equals one of the two special strings, the width is
                            ' recomputed from the active layer's weight, or from layer1's weight
                            ' when given. The special label is then restored, so the button shows
                            ' that label with the resolved width.
                            If layer1 Is Nothing Then
                                If VarsayilanKalinlik = StringTable.GetString855() Then
                                    lint = LineWeightForm.getindexfromType(RibbonSetup.MainForm.activePage.ActiveLayerIndex._LineWeight)
                                    LineWeightForm.CizgiKalinlikCiz(lint, VarsayilanKalinlik, VarsayilanKalinlik2)
                                    VarsayilanKalinlik = StringTable.GetString855()
                                ElseIf VarsayilanKalinlik = StringTable.CachedString1461() Then
                                    lint = LineWeightForm.getindexfromType(RibbonSetup.MainForm.activePage.ActiveLayerIndex._LineWeight)
                                    LineWeightForm.CizgiKalinlikCiz(lint, VarsayilanKalinlik, VarsayilanKalinlik2)
                                    VarsayilanKalinlik = StringTable.CachedString1461()
                                End If
                            End If

                            If layer1 IsNot Nothing Then
                                If VarsayilanKalinlik = StringTable.GetString855() Then
                                    lint = LineWeightForm.getindexfromType(layer1._LineWeight)
                                    LineWeightForm.CizgiKalinlikCiz(lint, VarsayilanKalinlik, VarsayilanKalinlik2)
                                    VarsayilanKalinlik = StringTable.GetString855()
                                ElseIf VarsayilanKalinlik = StringTable.CachedString1461() Then
                                    lint = LineWeightForm.getindexfromType(layer1._LineWeight)
                                    LineWeightForm.CizgiKalinlikCiz(lint, VarsayilanKalinlik, VarsayilanKalinlik2)
                                    VarsayilanKalinlik = StringTable.CachedString1461()
                                End If
                            End If
                            ' Converts width to pixels and rounds to an integer with a minimum of
                            ' 1. For example, 0.25 with a factor of 10 gives 0.25 × 10 × 1.3 /
                            ' 2.6458 ≈ 1.23, so 1.
                            Dim ekrankalinlikfloat As Integer = VarsayilanKalinlik2 * GeometryHelpers.EkranKalinlikAyari * 1.3 / 2.645833333
                            If ekrankalinlikfloat < 1 Then ekrankalinlikfloat = 1
                            Dim cizgiPen As New Pen(Color.Black, ekrankalinlikfloat)
                            Dim yazialani As New RectangleF(2, lint * 18 - 10, Me.Width - 26, 18)
                            ' The sample line runs from x 5 to 45 at y 9, and the label starts at
                            ' x 50.
                            G.DrawLine(cizgiPen, New Point(5, 9), New Point(45, 9))
                            G.DrawString(VarsayilanKalinlik, fnt, Yaz, New Point(50, 2))
                        Case 3
                            ' A missing line type falls back to the page's active line type.
                            If linetype1 Is Nothing Then linetype1 = RibbonSetup.MainForm.activePage.ActiveLineType

                            Dim GenislikDropDown_Paint_kalem As New Pen(Color.Black, 1)
                            Dim cizgiboyutu As Integer = 45
                            Dim yazirengi As Brush = Brushes.Black
                            Dim yaziismi As String = linetype1.name
                            ' Cuts characters from the right until the measured name is narrower
                            ' than the button width minus 80. On a 100 px button the name must fit
                            ' in under 20 px; k reaching 0 leaves an empty string.
                            For k As Integer = yaziismi.Length To 0 Step -1
                                yaziismi = Microsoft.VisualBasic.Left(yaziismi, k)
                                Dim Boyut As SizeF = TextRenderer.MeasureText(yaziismi, fnt)
                                If Boyut.Width < ButtonStrip.Width - 80 Then Exit For
                            Next
                            ' The suffix is added only when the name was shortened and still has
                            ' more than 7 characters.
                            If yaziismi.Length > 7 And yaziismi.Length <> linetype1.name.Length Then yaziismi += StringTable.StringAt2558()
                            ' The name is drawn before the special names are resolved, so the
                            ' label keeps the special name while the sample shows the layer's line
                            ' type.
                            G.DrawString(yaziismi, fnt, yazirengi, New Point(50, 2))
                            If layer1 Is Nothing Then
                                If linetype1.name = StringTable.GetString855() Then
                                    linetype1 = RibbonSetup.MainForm.activePage.ActiveLayerIndex.LineType
                                ElseIf linetype1.name = StringTable.CachedString1461() Then
                                    linetype1 = RibbonSetup.MainForm.activePage.ActiveLayerIndex.LineType
                                End If
                            End If
                            If layer1 IsNot Nothing Then
                                If linetype1.name = StringTable.GetString855() Then
                                    linetype1 = layer1.LineType
                                ElseIf linetype1.name = StringTable.CachedString1461() Then
                                    linetype1 = layer1.LineType
                                End If
                            End If

                            ' A line type with this name is drawn solid; all others get a dash
                            ' pattern built from their segments.
                            If linetype1.name = StringTable.CachedString1480() Then
                                G.DrawLine(GenislikDropDown_Paint_kalem, New Point(cizerrec.X + 5, 9), New Point(cizerrec.X + cizgiboyutu, 9))
                            Else
                                ' Each segment adds one pattern entry: its length if positive, its
                                ' absolute value if negative, and 2 if zero.
                                Dim GenislikDropDown_Paint_pattern(0) As Single
                                Dim ss1 As Integer = 0, toplampattern As Double = 0
                                For Each cc As Object In linetype1.segments
                                    Dim cc2 As CizgiTipiSegType = CType(cc, CizgiTipiSegType)
                                    If cc2.length = 0 Then
                                        ReDim Preserve GenislikDropDown_Paint_pattern(ss1)
                                        GenislikDropDown_Paint_pattern(ss1) = 2
                                        toplampattern += GenislikDropDown_Paint_pattern(ss1)
                                        ss1 += 1

                                    End If
                                    If cc2.length < 0 Then
                                        ReDim Preserve GenislikDropDown_Paint_pattern(ss1)
                                        GenislikDropDown_Paint_pattern(ss1) = Abs(cc2.length)
                                        toplampattern += GenislikDropDown_Paint_pattern(ss1)
                                        ss1 += 1

                                    End If
                                    If cc2.length > 0 Then
                                        ReDim Preserve GenislikDropDown_Paint_pattern(ss1)
                                        GenislikDropDown_Paint_pattern(ss1) = cc2.length
                                        toplampattern += GenislikDropDown_Paint_pattern(ss1)
                                        ss1 += 1

                                    End If
                                Next
                                ' The pattern is scaled so one repeat spans 45 × 0.4 = 18 pen
                                ' widths. For example, segments 0.5 and −0.25 give [0.5, 0.25],
                                ' total 0.75, factor 24, so [12, 6]. With a total of 0 no dash
                                ' pattern is set and the line is solid.
                                If toplampattern > 0 Then
                                    Dim cizgikoyu As Double = cizgiboyutu * 0.4 / toplampattern
                                    For i_pat As Integer = 0 To GenislikDropDown_Paint_pattern.Count - 1
                                        GenislikDropDown_Paint_pattern(i_pat) *= cizgikoyu
                                    Next
                                    GenislikDropDown_Paint_kalem.DashPattern = GenislikDropDown_Paint_pattern
                                End If
                                G.DrawLine(GenislikDropDown_Paint_kalem, New Point(cizerrec.X + 5, 9), New Point(cizerrec.X + cizgiboyutu, 9))
                            End If
                    End Select
                End If
                ' The normal ending draws the arrow and hands the bitmap to the button, which is
                ' why NewImage is only cleared and not disposed.
                G.DrawImage(My.Resources.GetBitmap71(), New Point(ButtonStrip.Width - 20, 8))
                ButtonStrip.Image = NewImage
                NewImage = Nothing
                G.Dispose()
                re.Dispose()
                koyulycizerpen.Dispose()
                fnt.Dispose()
                f.Dispose()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Mouse-up on the color button opens the color picker popup.
    ''' </summary>
    Private Sub OnCustomColorClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripPropColor.MouseUp


        ShowCustomColor()


    End Sub
    ''' <summary>
    ''' Opens a fixed 205×305 popup filled by a ThemeColorPicker. The picker is given the popup
    ''' through ExternalForm.
    ''' </summary>
    Public Sub ShowCustomColor()
        Dim CPC1 As ThemeColorPicker
        If custoncolorform IsNot Nothing Then
            custoncolorform.Close()
            custoncolorform = Nothing
        End If
        custoncolorform = New Form
        custoncolorform.Tag = StringTable.StringAt2556()
        custoncolorform.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        custoncolorform.ShowInTaskbar = False
        custoncolorform.StartPosition = FormStartPosition.Manual
        If Me.WindowState = FormWindowState.Maximized Then
            custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + 32, GetToolStripProperties().Parent.Location.Y + 75)
        Else
            ' The popup's position depends on whether the strip's grandparent is a TabPage. If
            ' not, it is placed from the grandparent's location, 110 px lower.
            If GetToolStripProperties().Parent.Parent.GetType = GetType(TabPage) Then
                custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + Me.Left + 35 + 6, GetToolStripProperties().Parent.Location.Y + Me.Top + 82)
            Else
                custoncolorform.Location = New Point(GetToolStripProperties().Parent.Parent.Location.X, GetToolStripProperties().Parent.Parent.Location.Y + 110)
            End If
        End If

        CPC1 = New ThemeColorPicker
        CPC1.Dock = DockStyle.Fill
        CPC1.ExternalForm = custoncolorform
        custoncolorform.Controls.Add(CPC1)
        custoncolorform.Size = New Size(205, 305)
        ' Closing is handled by the picker. Loss of focus goes to the custoncolorpanel1 field's
        ' handler, not to a locally created panel.
        AddHandler custoncolorform.FormClosing, AddressOf CPC1.custoncolorform_closing
        AddHandler custoncolorform.Deactivate, AddressOf custoncolorpanel1.customcolorform_deact
        custoncolorform.Show(Me)

    End Sub

    ''' <summary>
    ''' Opens a 260 px tall line-weight list of 27 items, as wide as the button, with a scroll bar
    ''' and an 18 px bottom strip wired to the panel's OK handlers.
    ''' </summary>
    Private Sub ShowLineWeightPanel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStripPropLWeight.MouseUp
        Dim fnt As Font
        Dim f As System.Drawing.FontFamily
        f = New System.Drawing.FontFamily(StringTable.CachedString1521())
        fnt = New Font(f, 8, FontStyle.Regular)

        If custoncolorform IsNot Nothing Then
            custoncolorform.Close()
            custoncolorform = Nothing
        End If
        custoncolorform = New Form
        custoncolorform.Tag = StringTable.StringAt2556()
        custoncolorform.BackColor = Color.FromArgb(110, 110, 110)
        custoncolorform.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        custoncolorform.ShowInTaskbar = False
        custoncolorform.StartPosition = FormStartPosition.Manual
        If Me.WindowState = FormWindowState.Maximized Then
            custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + 36, GetToolStripProperties().Parent.Location.Y + 80 + 22 + 2)
        Else
            If GetToolStripProperties().Parent.Parent.GetType = GetType(TabPage) Then
                custoncolorform.Location = New Point(GetToolStripProperties().Parent.Location.X + Me.Left + 35 + 9, GetToolStripProperties().Parent.Location.Y + Me.Top + 80 + 31 + 20 + 4)
            Else
                custoncolorform.Location = New Point(GetToolStripProperties().Parent.Parent.Location.X + 9, GetToolStripProperties().Parent.Parent.Location.Y + 100)
            End If
        End If

        custoncolorform.Size = New Size(ToolStripPropLWeight.Width, 260)
        Dim customcolorpanel As CustomPanelControl
        customcolorpanel = New CustomPanelControl(custoncolorform)
        customcolorpanel.Dock = DockStyle.None
        customcolorpanel.MyStyle = 1
        customcolorpanel.itemCount = 27
        customcolorpanel.drawme()
        custoncolorform.Controls.Add(customcolorpanel)
        Dim BoyutAyar As New VScrollBar
        BoyutAyar.Maximum = 280
        BoyutAyar.LargeChange = BoyutAyar.Maximum / 10
        BoyutAyar.SmallChange = BoyutAyar.Maximum / 10
        BoyutAyar.Dock = DockStyle.None
        BoyutAyar.Location = New Point(custoncolorform.Width - 18, 0)
        ' The bar stops 20 px above the bottom so it does not overlap the OK strip.
        BoyutAyar.Size = New Size(17, custoncolorform.Height - 18 - 2)
        ' Pre-scrolls to the active weight. An index above 13 gives 280 − 23 = 257, an index of 5
        ' gives 5 × 18 + 5 = 95, and 0 or below gives 0.
        Dim secilenkalinlik As Double = LineWeightForm.getindexfromType(RibbonSetup.MainForm.activePage.ActiveLineWeight)
        If secilenkalinlik > 13 Then
            BoyutAyar.Value = BoyutAyar.Maximum - 18 - 5
        ElseIf secilenkalinlik > 0 Then
            BoyutAyar.Value = secilenkalinlik * 18 + 5
        Else
            BoyutAyar.Value = 0
        End If
        customcolorpanel.Top = -BoyutAyar.Value

        AddHandler BoyutAyar.Scroll, AddressOf customcolorpanel.ScrollControl
        AddHandler customcolorpanel.MouseWheel, AddressOf customcolorpanel.CustomPanelScrool

        custoncolorform.Controls.Add(BoyutAyar)
        BoyutAyar.BringToFront()
        ' The bottom panel is docked and brought to front, while the list panel is sent to the
        ' back so the bar and strip stay visible above it.
        Dim okbutton As New Panel
        okbutton.Dock = DockStyle.Bottom
        okbutton.BackColor = Color.FromArgb(150, 150, 150)
        okbutton.Height = 18
        custoncolorform.Controls.Add(okbutton)
        okbutton.BringToFront()
        customcolorpanel.SendToBack()
        AddHandler okbutton.Paint, AddressOf customcolorpanel.OkPaint
        AddHandler okbutton.MouseDown, AddressOf customcolorpanel.OKMouseDown
        AddHandler okbutton.MouseUp, AddressOf customcolorpanel.OKMouseUp
        AddHandler okbutton.MouseEnter, AddressOf customcolorpanel.OKMouseHover
        AddHandler okbutton.MouseLeave, AddressOf customcolorpanel.OKMouseLeave

        AddHandler custoncolorform.FormClosing, AddressOf customcolorpanel.custoncolorpanel_formclosing
        ' Unlike the layer list, loss of focus here goes through CloseColorFormIfTabParent instead
        ' of the panel's handler.
        AddHandler custoncolorform.Deactivate, Sub()
                                                   CloseColorFormIfTabParent()
                                               End Sub

        custoncolorform.Show(Me)

    End Sub


End Class
End Namespace
