' Shows a dimension style in a dialog and draws an OpenGL preview of it. It also paints the colour
' and line-weight combo boxes by hand. Picking a name in the style list goes through
' selectDimStyle, which stores the style in arv and calls dimlistUpdate. dimlistUpdate fills every
' control and draws a sample linear dimension, then calls DrawBlokk to place each arrow block. The
' colour painter and dimlistUpdate must agree on item order: item 0 is by layer, item 1 is by
' block, and item n+1 shows colour index n.
Imports System.Math
Imports Tao.OpenGl
Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dimension style currently shown in the dialog. selectDimStyle sets it, and dimlistUpdate
    ''' sets it again to the style it is given.
    ''' </summary>
    Private arv As DimensionStyle
    ''' <summary>
    ''' Set to True while dimlistUpdate is filling controls and drawing the preview, and cleared on
    ''' both its normal and error exits.
    ''' </summary>
    Private arw As Boolean

    ''' <summary>
    ''' Owner-draw painter for a colour combo item, drawn as a filled swatch square followed by a
    ''' label. Item e.Index stands for colour index e.Index - 1, except items 0 and 1, which are the
    ''' by-layer and by-block choices.
    ''' </summary>
    Public Sub drawColorCombo(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim MyColor As New Drawing.Color
        Dim MyAciColor As AciColor
        Dim MyFontFamily As System.Drawing.FontFamily = Nothing
        Dim MyFont As System.Drawing.Font
        Dim MyFontSize As Single = 0.0
        Dim LayerName As String = LanguageStrings.DefaultString
        MyFontFamily = System.Drawing.FontFamily.GenericSansSerif
        MyFontSize = 8
        Dim quadBounds As Rectangle
        ' Default label for items above 10 is the colour number. For example, item 12 is labelled
        ' "11" and gets AciColor(11) below; items 0 to 10 get the fixed language strings instead.
        LayerName = CStr(e.Index - 1)
        Select Case e.Index
            Case 0
                LayerName = LanguageStrings.By_layerString
            Case 1
                LayerName = LanguageStrings.By_blockString
            Case 2
                LayerName = LanguageStrings.per_colorString
            Case 3
                LayerName = LanguageStrings.percolorP1String
            Case 4
                LayerName = LanguageStrings.percolorP2String
            Case 5
                LayerName = LanguageStrings.percolorP3String
            Case 6
                LayerName = LanguageStrings.percolorP4String
            Case 7
                LayerName = LanguageStrings.percolorP5String
            Case 8
                LayerName = LanguageStrings.percolorP6String
            Case 9
                LayerName = LanguageStrings.percolorP7String
            Case 10
                LayerName = LanguageStrings.percolorP8String
        End Select


        MyFont = New System.Drawing.Font(MyFontFamily, MyFontSize, Drawing.FontStyle.Regular)
        ' Items 0 and 1 have no colour of their own, so they show the fixed AciColor(7) swatch;
        ' every other item shows its own colour, such as item 2 showing AciColor(1).
        Select Case e.Index
            Case 0
                'give unchangable colors to these
                MyAciColor = New AciColor(7)
                MyColor = System.Drawing.Color.FromArgb(MyAciColor.R, MyAciColor.G, MyAciColor.B)
            Case 1
                MyAciColor = New AciColor(7)
                MyColor = System.Drawing.Color.FromArgb(MyAciColor.R, MyAciColor.G, MyAciColor.B)
            Case Else
                MyAciColor = New AciColor(e.Index - 1)
                MyColor = System.Drawing.Color.FromArgb(MyAciColor.R, MyAciColor.G, MyAciColor.B)
        End Select


        e.DrawBackground()
        ' The swatch is a square whose side is the item height minus 5, set 15 pixels from the
        ' left. For a 16-pixel item the square is 11 by 11 and the text starts at X + 33.
        quadBounds = New Rectangle(15, e.Bounds.Top + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
        Using swatchBrush As New System.Drawing.SolidBrush(MyColor)
            e.Graphics.FillRectangle(swatchBrush, quadBounds)
        End Using
        e.Graphics.DrawRectangle(System.Drawing.Pens.Black, quadBounds)
        MyFont.Dispose()
        MyFont = New Font(MyFontFamily, MyFontSize, System.Drawing.FontStyle.Regular)
        e.Graphics.DrawString(LayerName, MyFont, System.Drawing.Brushes.Black, New RectangleF(e.Bounds.X + quadBounds.Width + 22, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))
        e.DrawFocusRectangle()

        MyFont.Dispose()
        MyFont = Nothing
    End Sub

    ''' <summary>
    ''' The first arrow combo is painted by the colour painter and so gets the same swatch-and-label
    ''' layout.
    ''' </summary>
    Private Sub DimArrow1ComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Me.drawColorCombo(sender, e)
    End Sub

    ''' <summary>
    ''' Owner-draw painter for a line-weight combo item: a horizontal sample stroke followed by its
    ''' label.
    ''' </summary>
    Public Sub drawComboLineWeight(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim MyFontFamily As System.Drawing.FontFamily = Nothing
        MyFontFamily = System.Drawing.FontFamily.GenericSansSerif
        e.DrawBackground()

        Dim LayerName As String = LanguageStrings.DefaultString
        Dim cizilcekKalinlik As Single = 1

        ' CizgiKalinlikCiz is given the item index along with the label and width variables; the
        ' label and pen width used below are whatever those variables hold after the call,
        ' starting from DefaultString and 1.
        LineWeightForm.CizgiKalinlikCiz(e.Index, LayerName, cizilcekKalinlik)
        'draw line
        Dim MyPen As New Pen(Color.Black, cizilcekKalinlik * EkranKalinlikAyari * 1.68 / 2.645833333)
        Dim MyFont As Font
        MyFont = New System.Drawing.Font(MyFontFamily, 8, Drawing.FontStyle.Regular)

        ' The sample stroke runs from X + 5 to X + 40 at the vertical middle of the item. Height /
        ' 2 is a Double that is converted to Integer for the Point, so a 17-pixel item gives 8.5,
        ' which rounds to 8.
        e.Graphics.DrawLine(MyPen, New Point(e.Bounds.X + 5, e.Bounds.Y + e.Bounds.Height / 2), New Point(e.Bounds.X + 40, e.Bounds.Y + e.Bounds.Height / 2))
        MyFont.Dispose()
        MyFont = New Font(MyFontFamily, 8, System.Drawing.FontStyle.Regular)
        e.Graphics.DrawString(LayerName, MyFont, System.Drawing.Brushes.Black, New RectangleF(e.Bounds.X + 50, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))
        MyFont.Dispose()
        MyPen.Dispose()

    End Sub

    ''' <summary>
    ''' Both line-weight combos share one painter, so their items look the same.
    ''' </summary>
    Private Sub DimLineWeightComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        drawComboLineWeight(sender, e)
    End Sub

    Private Sub ExtLineWeightComboBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        drawComboLineWeight(sender, e)
    End Sub

    ''' <summary>
    ''' Looks up the style whose name is the selected list item, keeps it in arv, then loads it into
    ''' the controls and redraws the preview.
    ''' </summary>
    Private Sub selectDimStyle(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.arv = ActiveDoc1.DimentionStyles.Item(DimStyleListBox.SelectedItem)
        Me.dimlistUpdate(arv)
    End Sub

    Public Sub DrawBlokk(ByVal Blok1 As Block)
        Dim Blok1Origin As Vector = New Vector(1, 1, 1)
        ' Block.Objects holds GCHandle pointers rather than entities; each one is turned back into
        ' its Entity through GCHandle.FromIntPtr before it is drawn.
        For Each tempEnt In Blok1.Objects
            Dim tempGCH As System.Runtime.InteropServices.GCHandle
            Dim tempPtr As IntPtr
            tempPtr = tempEnt
            tempGCH = System.Runtime.InteropServices.GCHandle.FromIntPtr(tempPtr)
            Dim tEnt As Entity = tempGCH.Target

            ' Only the listed types are processed; any other type is skipped. Move with no offset
            ' draws the entity where it is, since Block.AddEntity already made its coordinates
            ' relative to the block origin.
            Select Case tEnt.Type
                Case 1, 2, 4, 10, 11, 13, 14, 18, 19, 40
                    ' The push and pop around Move keep any matrix change made while drawing one
                    ' entity from carrying over to the next entity or to the caller's arrow
                    ' transform.
                    Gl.glPushMatrix()
                    tEnt.Move(0, 0, 0)
                    Gl.glPopMatrix()
                Case 3 'pline
                    ' Type-3 entities must convert to PolyLineObj or this line throws; after that
                    ' they are drawn exactly like the listed types.
                    Dim tEnt2 As PolyLineObj = tEnt
                    'kordinatık sisteminde blok arrow seçmişiz
                    Gl.glPushMatrix()
                    tEnt.Move(0, 0, 0)
                    Gl.glPopMatrix()
                Case 7 'attribute object
                    ' Attribute text is drawn when its attribute name is DefaultString, or when
                    ' the document's Attributes collection holds that name and it is not
                    ' Invisible. A name missing from the collection is not drawn.
                    Dim tEnt2 As TextObj = tEnt
                    If tEnt2.AttributeName = LanguageStrings.DefaultString Then
                        'tag gözükecek
                        Gl.glPushMatrix()
                        tEnt.Move(0, 0, 0)
                        Gl.glPopMatrix()
                    Else
                        If ActiveDoc1.Attributes.Contains(tEnt2.AttributeName) Then
                            'tag görünmez
                            If CType(ActiveDoc1.Attributes.Item(tEnt2.AttributeName), AttributeStructure).Invisible = False Then
                                Gl.glPushMatrix()
                                tEnt.Move(0, 0, 0)
                                Gl.glPopMatrix()
                            End If
                        End If
                    End If

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Fills every control from DimStyle1 and redraws the preview. arw stays True from here until
    ''' after the buffers are swapped, or until an error ends the update.
    ''' </summary>
    Public Sub dimlistUpdate(ByVal DimStyle1 As DimensionStyle)
        Try
            arw = True
            ' The preview control's GL context must be current before the viewport and every later
            ' GL call, or the drawing would go to another context.
            PreviewGlControl.MakeCurrent()
            Gl.glViewport(0, 0, PreviewGlControl.Width, PreviewGlControl.Height)
            ' Default, ByBlock and ByLayer map to items 2, 1 and 0, and the numeric weights map in
            ' ascending order to items 3 to 26. For example, 25 selects item 10. A value not
            ' listed leaves the selection as it was.
            Select Case DimStyle1.DimLineLineweight
                Case LineWeight.Default
                    DimLineWeightComboBox.SelectedIndex = 2
                Case LineWeight.ByBlock
                    DimLineWeightComboBox.SelectedIndex = 1
                Case LineWeight.ByLayer
                    DimLineWeightComboBox.SelectedIndex = 0
                Case 0
                    DimLineWeightComboBox.SelectedIndex = 3
                Case 5
                    DimLineWeightComboBox.SelectedIndex = 4
                Case 9
                    DimLineWeightComboBox.SelectedIndex = 5
                Case 13
                    DimLineWeightComboBox.SelectedIndex = 6
                Case 15
                    DimLineWeightComboBox.SelectedIndex = 7
                Case 18
                    DimLineWeightComboBox.SelectedIndex = 8
                Case 20
                    DimLineWeightComboBox.SelectedIndex = 9
                Case 25
                    DimLineWeightComboBox.SelectedIndex = 10
                Case 30
                    DimLineWeightComboBox.SelectedIndex = 11
                Case 35
                    DimLineWeightComboBox.SelectedIndex = 12
                Case 40
                    DimLineWeightComboBox.SelectedIndex = 13
                Case 50
                    DimLineWeightComboBox.SelectedIndex = 14
                Case 53
                    DimLineWeightComboBox.SelectedIndex = 15
                Case 60
                    DimLineWeightComboBox.SelectedIndex = 16
                Case 70
                    DimLineWeightComboBox.SelectedIndex = 17
                Case 80
                    DimLineWeightComboBox.SelectedIndex = 18
                Case 90
                    DimLineWeightComboBox.SelectedIndex = 19
                Case 100
                    DimLineWeightComboBox.SelectedIndex = 20
                Case 106
                    DimLineWeightComboBox.SelectedIndex = 21
                Case 120
                    DimLineWeightComboBox.SelectedIndex = 22
                Case 140
                    DimLineWeightComboBox.SelectedIndex = 23
                Case 158
                    DimLineWeightComboBox.SelectedIndex = 24
                Case 200
                    DimLineWeightComboBox.SelectedIndex = 25
                Case 211
                    DimLineWeightComboBox.SelectedIndex = 26
            End Select

            ' Colour index 256 selects item 0 (by layer) and 0 selects item 1 (by block); any
            ' other index n selects item n + 1. For example, index 5 selects item 6, which the
            ' colour painter draws with AciColor(5).
            Select Case DimStyle1.DimLineColor.Index
                Case 0
                    DimLineColorComboBox.SelectedIndex = 1
                Case 256
                    DimLineColorComboBox.SelectedIndex = 0
                Case Else
                    DimLineColorComboBox.SelectedIndex = DimStyle1.DimLineColor.Index + 1
            End Select

            Select Case DimStyle1.ExtLineColor.Index
                Case 0
                    ExtLineColorComboBox.SelectedIndex = 1
                Case 256
                    ExtLineColorComboBox.SelectedIndex = 0
                Case Else
                    ExtLineColorComboBox.SelectedIndex = DimStyle1.ExtLineColor.Index + 1
            End Select

            ' Same item positions as the dimension-line weight above, written with the LineWeight
            ' members.
            Select Case DimStyle1.ExtLineLineweight
                Case LineWeight.ByLayer
                    ExtLineWeightComboBox.SelectedIndex = 0
                Case LineWeight.ByBlock
                    ExtLineWeightComboBox.SelectedIndex = 1
                Case LineWeight.Default1
                    ExtLineWeightComboBox.SelectedIndex = 2
                Case LineWeight.W0
                    ExtLineWeightComboBox.SelectedIndex = 3
                Case LineWeight.W5
                    ExtLineWeightComboBox.SelectedIndex = 4
                Case LineWeight.W9
                    ExtLineWeightComboBox.SelectedIndex = 5
                Case LineWeight.W13
                    ExtLineWeightComboBox.SelectedIndex = 6
                Case LineWeight.W15
                    ExtLineWeightComboBox.SelectedIndex = 7
                Case LineWeight.W18
                    ExtLineWeightComboBox.SelectedIndex = 8
                Case LineWeight.W20
                    ExtLineWeightComboBox.SelectedIndex = 9
                Case LineWeight.W25
                    ExtLineWeightComboBox.SelectedIndex = 10
                Case LineWeight.W30
                    ExtLineWeightComboBox.SelectedIndex = 11
                Case LineWeight.W35
                    ExtLineWeightComboBox.SelectedIndex = 12
                Case LineWeight.W40
                    ExtLineWeightComboBox.SelectedIndex = 13
                Case LineWeight.W50
                    ExtLineWeightComboBox.SelectedIndex = 14
                Case LineWeight.W53
                    ExtLineWeightComboBox.SelectedIndex = 15
                Case LineWeight.W60
                    ExtLineWeightComboBox.SelectedIndex = 16
                Case LineWeight.W70
                    ExtLineWeightComboBox.SelectedIndex = 17
                Case LineWeight.W80
                    ExtLineWeightComboBox.SelectedIndex = 18
                Case LineWeight.W90
                    ExtLineWeightComboBox.SelectedIndex = 19
                Case LineWeight.W100
                    ExtLineWeightComboBox.SelectedIndex = 20
                Case LineWeight.W106
                    ExtLineWeightComboBox.SelectedIndex = 21
                Case LineWeight.W120
                    ExtLineWeightComboBox.SelectedIndex = 22
                Case LineWeight.W140
                    ExtLineWeightComboBox.SelectedIndex = 23
                Case LineWeight.W158
                    ExtLineWeightComboBox.SelectedIndex = 24
                Case LineWeight.W200
                    ExtLineWeightComboBox.SelectedIndex = 25
                Case LineWeight.W211
                    ExtLineWeightComboBox.SelectedIndex = 26
            End Select

            Select Case DimStyle1.TextColor.Index
                Case 0
                    TextColorComboBox.SelectedIndex = 1
                Case 256
                    TextColorComboBox.SelectedIndex = 0
                Case Else
                    TextColorComboBox.SelectedIndex = DimStyle1.TextColor.Index + 1
            End Select


            ' Marker types 0 to 2 each check one radio button; any other value leaves the radio
            ' buttons untouched.
            Select Case DimStyle1.MarkerType
                Case 0
                    MarkerType0RadioButton.Checked = True
                Case 1
                    MarkerType1RadioButton.Checked = True
                Case 2
                    MarkerType2RadioButton.Checked = True
            End Select

            ' Numeric style values are put into the text boxes through implicit conversion to
            ' String.
            ExtLineOffsetTextBox.Text = DimStyle1.ExtLineOffset
            ExtLineExtendTextBox.Text = DimStyle1.ExtLineExtend


            CenterMarkSizeTextBox.Text = DimStyle1.CenterMarkSize
            ArrowSizeTextBox.Text = DimStyle1.ArrowSize
            ' Arrow block names are compared with each arrow label string joined to the name of
            ' the style held in arv at this point. Matches select items 0, 1, 3 or 4, and a name
            ' matching none leaves the selection unchanged.
            Select Case DimStyle1.DimArrow1.Name
                Case LanguageStrings.ClosedFilledArrowString & arv.name
                    DimArrow1ComboBox.SelectedIndex = 0
                Case LanguageStrings.clsoedBlankArrowString & arv.name
                    DimArrow1ComboBox.SelectedIndex = 1
                Case LanguageStrings.OpenArrowString & arv.name
                    DimArrow1ComboBox.SelectedIndex = 3
                Case LanguageStrings.ObliqueArrowString & arv.name
                    DimArrow1ComboBox.SelectedIndex = 4
            End Select
            Select Case DimStyle1.DimArrow2.Name
                Case LanguageStrings.ClosedFilledArrowString & arv.name
                    DimArrow2ComboBox.SelectedIndex = 0
                Case LanguageStrings.clsoedBlankArrowString & arv.name
                    DimArrow2ComboBox.SelectedIndex = 1
                Case LanguageStrings.OpenArrowString & arv.name
                    DimArrow2ComboBox.SelectedIndex = 3
                Case LanguageStrings.ObliqueArrowString & arv.name
                    DimArrow2ComboBox.SelectedIndex = 4
            End Select
            ' The leader arrow is not read from the style and always goes back to the first item.
            LeaderArrowComboBox.SelectedIndex = 0


            'text maim graphic area settings
            arv = DimStyle1
            TextStyleComboBox.SelectedItem = DimStyle1.TextStyle.Name

            Select Case DimStyle1.TextColor.Index
                Case 0
                    TextColorComboBox.SelectedIndex = 1
                Case 256
                    TextColorComboBox.SelectedIndex = 0
                Case Else
                    TextColorComboBox.SelectedIndex = DimStyle1.TextColor.Index + 1
            End Select
            TextHeightTextBox.Text = DimStyle1.TextHeight
            ' DIMTAD, DIMTIH and the precisions are used directly as item positions. A value of -1
            ' clears a ComboBox selection, and any other value outside the list throws, which the
            ' Catch below absorbs.
            TextVerticalComboBox.SelectedIndex = DimStyle1.DIMTAD
            TextAlignmentComboBox.SelectedIndex = arv.DIMTIH
            TextOffsetTextBox.Text = DimStyle1.TextOffset
            ' Length units are stored starting at 1, so unit value 1 selects the first item; a
            ' value of 0 would clear the selection.
            LengthUnitsComboBox.SelectedIndex = DimStyle1.DimLengthUnits - 1
            LengthPrecisionComboBox.SelectedIndex = DimStyle1.LengthPrecision
            ' The separator '.' selects item 0, ',' selects item 1 and a space selects item 2; any
            ' other character keeps the current item.
            Select Case DimStyle1.DecimalSeparator
                Case ","c
                    DecimalSeparatorComboBox.SelectedIndex = 1
                Case " "c
                    DecimalSeparatorComboBox.SelectedIndex = 2
                Case "."c
                    DecimalSeparatorComboBox.SelectedIndex = 0
            End Select
            RoundoffTextBox.Text = DimStyle1.DimRoundoff


            PrefixTextBox.Text = DimStyle1.prefix
            SuffixTextBox.Text = DimStyle1.suffix
            ScaleLinearTextBox.Text = DimStyle1.DimScaleLinear
            AngularUnitsComboBox.SelectedIndex = DimStyle1.DimAngularUnits
            AngularPrecisionComboBox.SelectedIndex = DimStyle1.AngularPrecision
            ScaleOverallTextBox.Text = DimStyle1.DimScaleOverall


            'draw the lines on the screen
            StyleNameTextBox.Enabled = True
            StyleNameTextBox.Text = arv.name
            ' The Standard and ISO25 styles keep their names, so their name box stays disabled;
            ' every other style can be renamed.
            If arv.name = LanguageStrings.StandardString Or arv.name = LanguageStrings.ISO25String Then
                StyleNameTextBox.Enabled = False
            End If
            Gl.glScaled(1, 1, 1)

            Dim dim1577(3) As Byte
            ' The preview is drawn into the back buffer and only appears when SwapBuffers is
            ' called at the end.
            Gl.glDrawBuffer(Gl.GL_BACK)
            '*** Now initialize and draw stuff ***
            Gl.glLoadIdentity() ' Reset The Projection Matrix
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            Gl.glClearColor(0.0, 0.0, 0.0, 1.0)
            ' A sample dimension is built in memory only for the preview. It measures between two
            ' points 20 units apart on X, and its text and dimension line are placed above them.
            Dim tDimlin As DimentionLinear
            tDimlin = New DimentionLinear()

            tDimlin.MyDimStyle = arv

            tDimlin.firstreferencepoint = New Vector(-10, 0, 0)
            tDimlin.secondreferencepoint = New Vector(10, 0, 0)
            tDimlin.Rotation = 0
            tDimlin.midTextPoint = New Vector(0, 10, 0)
            tDimlin.offset = 5
            ' DimText is norm2 of the difference between the two points, formatted with the linear
            ' format string.
            tDimlin.DimText = Format((tDimlin.secondreferencepoint - tDimlin.firstreferencepoint).norm2, LanguageStrings.LinearstyleDimFormatString)
            Dim dimFontName As String
            Dim dimFontSize As Single
            dimFontName = arv.TextStyle.FontName
            dimFontSize = arv.TextHeight

            Dim dimFont As Font
            ' The label's size is measured with a GDI font built from the style's font name and
            ' TextHeight, and that font is disposed as soon as the size is known.
            dimFont = New Font(dimFontName, dimFontSize, FontStyle.Regular)
            tDimlin.DimTextsize = System.Windows.Forms.TextRenderer.MeasureText(tDimlin.DimText, dimFont)
            dimFont.Dispose()
            dimFont = Nothing
            tDimlin.MyDimStyle = arv
            tDimlin.Layer = LanguageStrings.ByLayerSpecialTerm
            tDimlin.TextObj.TextStyle = tDimlin.MyDimStyle.TextStyle
            tDimlin.TextObj.Angle.Z = tDimlin.TextAngle - 90
            tDimlin.TextObj.textStr = tDimlin.DimText
            ' The preview text height is scaled by the overall scale; for example, a TextHeight of
            ' 2.5 with DimScaleOverall 2 gives 5.
            tDimlin.TextObj.FontSize = arv.TextHeight * arv.DimScaleOverall
            tDimlin.TextObj._Layer = ActiveDoc1.activePage.LayerCollection(LanguageStrings.ByLayerSpecialTerm)

            tDimlin.TextObj._Color = New AciColor(256)

            ' The scale is applied before the translate, so the translate is in scaled units. The
            ' points at x = ±10 end up at ±0.8, and the 7-unit shift moves the whole drawing down
            ' by 0.56.
            Gl.glLoadIdentity()
            Gl.glScalef(0.08, 0.08, 0.08)

            Gl.glTranslatef(0, -7, 0)

            Gl.glColor3f(0.5, 0.5, 0.5)

            ' Grey reference geometry: the line between the two points and a 3-unit tick hanging
            ' down from each point, which the dimension is drawn against.
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(tDimlin.firstreferencepoint.X, tDimlin.firstreferencepoint.Y, tDimlin.firstreferencepoint.Z)
            Gl.glVertex3f(tDimlin.secondreferencepoint.X, tDimlin.secondreferencepoint.Y, tDimlin.secondreferencepoint.Z)
            Gl.glVertex3f(tDimlin.firstreferencepoint.X, tDimlin.firstreferencepoint.Y, tDimlin.firstreferencepoint.Z)
            Gl.glVertex3f(tDimlin.firstreferencepoint.X, tDimlin.firstreferencepoint.Y - 3, tDimlin.firstreferencepoint.Z)
            Gl.glVertex3f(tDimlin.secondreferencepoint.X, tDimlin.secondreferencepoint.Y, tDimlin.secondreferencepoint.Z)
            Gl.glVertex3f(tDimlin.secondreferencepoint.X, tDimlin.secondreferencepoint.Y - 3, tDimlin.secondreferencepoint.Z)
            Gl.glEnd()

            tDimlin.Draw()

            ' By-block and by-layer text colours have no colour of their own here, so the text is
            ' drawn white; otherwise the style's GL colour components are used.
            If DimStyle1.TextColor.Index = 0 Or DimStyle1.TextColor.Index = 256 Then
                Gl.glColor3f(1, 1, 1)
            Else
                Gl.glColor3f(DimStyle1.TextColor.gl_r, DimStyle1.TextColor.gl_g, DimStyle1.TextColor.gl_b)
            End If

            tDimlin.TextObj.drawalt()

            ' The colour is set before the arrows, so both arrow blocks are drawn in the
            ' dimension-line colour, or in white for by-block and by-layer.
            Select Case DimStyle1.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Gl.glColor3f(1, 1, 1)
                Case Else
                    Gl.glColor3f(DimStyle1.DimLineColor.gl_r, DimStyle1.DimLineColor.gl_g, DimStyle1.DimLineColor.gl_b)
            End Select
            ' Arrow 1 is moved to DimP1 and turned 180 degrees more than arrow 2, so the two
            ' arrows point opposite ways along the dimension line.
            Gl.glPushMatrix()
            Gl.glTranslatef(tDimlin.DimP1.X, tDimlin.DimP1.Y, tDimlin.DimP1.Z)
            Gl.glRotatef(tDimlin.DimAngle + 180, 0, 0, 1)
            Dim tempSignalArrow As Double
            ' Both arrows are scaled by ArrowSize times DimScaleOverall; for example, 2.5 times 1
            ' draws the unit arrow block 2.5 units long.
            tempSignalArrow = tDimlin.MyDimStyle.ArrowSize * tDimlin.MyDimStyle.DimScaleOverall

            Gl.glScalef(tempSignalArrow, tempSignalArrow, tempSignalArrow)

            DrawBlokk(tDimlin.MyDimStyle.DimArrow1)
            Gl.glPopMatrix()

            Gl.glPushMatrix()
            Gl.glTranslatef(tDimlin.DimP2.X, tDimlin.DimP2.Y, tDimlin.DimP2.Z)
            Gl.glRotatef(tDimlin.DimAngle, 0, 0, 1)
            Gl.glScalef(tempSignalArrow, tempSignalArrow, tempSignalArrow)

            DrawBlokk(tDimlin.MyDimStyle.DimArrow2)
            Gl.glPopMatrix()

            ' Shows the finished back buffer in the preview control.
            PreviewGlControl.SwapBuffers()

            arw = False
        Catch ex As Exception
            arw = False
        End Try
    End Sub

End Class
