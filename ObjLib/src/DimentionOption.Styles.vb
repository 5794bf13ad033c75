Imports Tao.OpenGl

''' <summary>
''' What the dimension-style dialog does with the drawing's styles (the document's DimentionStyles, keyed by name, and
''' CurrentDimStyle): list them, make a new one from the selected one, delete one no dimension uses, set the current one,
''' and save the edited values (dimensions of that style are rebuilt with them). The selected style is shown through
''' dimlistUpdate and drawn as a linear dimension in the GL preview.
''' </summary>
Partial Public Class DimentionOption
    ' Arrow kinds by list position (the order of drawArrowHead's glyphs); positions 2, 5 and 6 have no arrow block.
    Private Shared ReadOnly ArrowPrefixes As String() = {DimentionModule.ADVANCE_STEEL, DimentionModule.DWT_Detail_Num, Nothing, DimentionModule.Accent1, Layers.Hidden, Nothing, Nothing}
    ''' <summary>
    ''' Decimal separator list position maps straight to this array: 0 gives ".", 1 gives "," and 2
    ''' gives a space. ReadControls indexes it with the combo's SelectedIndex, so that combo can
    ''' hold at most three rows.
    ''' </summary>
    Private Shared ReadOnly Separators As String() = {".", ",", " "}

    Private Sub DimentionOption_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Shown comes after Load, so the lists Load filled already exist here. Nothing means the
        ' drawing's current style is selected, and that selection reaches ShowStyle through
        ' ListBox1_SelectedIndexChanged.
        StyleListUpdate(Nothing)
    End Sub

    ''' <summary>The colour lists hold 257 rows (ByLayer, ByBlock, ACI 1-255), the weight lists LineWeightForm's 27 rows.</summary>
    Private Sub EnsureLists()
        ' Colour lists are only padded with empty rows and never trimmed, so a list that already
        ' has 257 or more rows is left as it is.
        For Each c As ComboBox In New ComboBox() {ComboDimLineColor, ComboDimExLineColor, ComboTextColor}
            While c.Items.Count < 257
                c.Items.Add("")
            End While
        Next
        For Each c As ComboBox In New ComboBox() {ComboLineWeight, ComboExLineWeight}
            ' A weight list is rebuilt from scratch whenever its count is not exactly 27. The 25
            ' rows the Load handler adds are therefore replaced by LineWeightForm's names, and the
            ' weight value w is not used.
            If c.Items.Count <> 27 Then
                c.Items.Clear()
                For i As Integer = 0 To 26
                    Dim name As String = "", w As Single
                    LineWeightForm.CizgiKalinlikCiz(i, name, w)
                    c.Items.Add(name)
                Next
            End If
        Next
        ' The text style list is filled only when it is empty. ReadControls looks up
        ' ActiveDoc1.TextStyles by the selected item, so whatever rows are present must work as
        ' keys of that collection.
        If ComboTextStyle.Items.Count = 0 Then
            For Each k As Object In ActiveDoc1.TextStyles.Keys
                ComboTextStyle.Items.Add(k)
            Next
        End If
    End Sub

    Private Function Styles() As Object
        ' The result is typed Object, so Keys, ContainsKey, Values, Add, Remove and the indexer
        ' used on it throughout the class are all resolved late, at run time.
        Return ActiveDoc1.DimentionStyles
    End Function

    ''' <summary>Lists the drawing's styles and selects selectName (the current style when Nothing).</summary>
    Public Sub StyleListUpdate(ByVal selectName As String)
        EnsureLists()
        ' A style with no name shows as an empty label rather than failing.
        Dim cur As String = If(ActiveDoc1.CurrentDimStyle.name, "")
        LabelCurDimStyle.Text = cur
        ListBox1.Items.Clear()
        For Each k As Object In Styles().Keys
            ListBox1.Items.Add(k)
        Next
        If selectName Is Nothing Then selectName = cur
        ' Setting SelectedItem or SelectedIndex raises SelectedIndexChanged, which loads that
        ' style into the controls. If the requested name is gone (for example, just deleted), the
        ' first style is chosen instead. An empty list leaves nothing selected and the controls
        ' unchanged.
        If ListBox1.Items.Contains(selectName) Then
            ListBox1.SelectedItem = selectName
        ElseIf ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The order matters here. Pending edits belong to arv, which still holds the previously
        ' shown style, so SaveStyle must run before ShowStyle replaces arv.
        If loading OrElse ListBox1.SelectedItem Is Nothing Then Exit Sub
        If isChanged Then SaveStyle()
        ShowStyle(Styles()(CStr(ListBox1.SelectedItem)))
    End Sub

    ''' <summary>Fills the controls from a style (dimlistUpdate, plus the values it leaves out) and draws the preview.</summary>
    Public Sub ShowStyle(ByVal st As DimensionStyle)
        ' While loading is True, Value_Changed and the list handler return at once. Without it,
        ' each control assignment below would call ReadControls and copy half-filled controls back
        ' into arv.
        loading = True
        EnsureLists()
        arv = st
        dimlistUpdate(st)
        TextBaselineSpacing.Text = st.BaseLineSpacing.ToString
        ComboLeader.SelectedIndex = ArrowKind(st.LeaderArrow)
        CheckBoxTextSupress.Checked = st.suppressLinearLeadingZeros
        CheckBoxAngularSupress.Checked = st.suppressAngularLeadingZeros
        loading = False
        ' Filling the controls does not count as an edit. The preview is drawn only after loading
        ' is cleared.
        isChanged = False
        DrawPreview(st)
    End Sub

    Private Shared Function ArrowKind(ByVal b As Block) As Integer
        ' The first prefix that the block name starts with wins, and positions holding Nothing are
        ' skipped. A missing block, an unnamed block or no match all give 0, which the preview
        ' draws as a filled triangle.
        If b IsNot Nothing AndAlso b.Name IsNot Nothing Then
            For i As Integer = 0 To ArrowPrefixes.Length - 1
                If ArrowPrefixes(i) IsNot Nothing AndAlso b.Name.StartsWith(ArrowPrefixes(i)) Then Return i
            Next
        End If
        Return 0
    End Function

    ''' <summary>The style's arrow block of the kind at list position pos; the old block for a kind without one.</summary>
    Private Shared Function ArrowBlock(ByVal pos As Integer, ByVal styleName As String, ByVal old As Block) As Block
        ' A combo with no selection (-1) keeps the old block. The lookup key is the prefix
        ' followed by the style name, and if the block table has no such entry the old block is
        ' kept as well.
        If pos < 0 OrElse ArrowPrefixes(pos) Is Nothing Then Return old
        Dim key As String = ArrowPrefixes(pos) & styleName
        If ActiveDoc1.BlockTable.Contains(key) Then Return CType(ActiveDoc1.BlockTable(key), Block)
        Return old
    End Function

    ''' <summary>Colour list row to ACI index: row 0 ByLayer (256), row 1 ByBlock (0), row n colour n - 1.</summary>
    Private Shared Function RowColor(ByVal row As Integer, ByVal old As AciColor) As AciColor
        Select Case row
            Case -1 : Return old
            ' For example, row 2 gives ACI 1 and row 256 gives ACI 255. Row -1 (no selection)
            ' keeps the existing colour.
            Case 0 : Return New AciColor(256S)
            Case 1 : Return New AciColor(0S)
            Case Else : Return New AciColor(CShort(row - 1))
        End Select
    End Function

    ''' <summary>The style st with the values the controls show.</summary>
    Public Function ReadControls(ByVal st As DimensionStyle) As DimensionStyle
        ' Every field follows the same rule: an unselected combo leaves its field untouched, and
        ' each text box is passed through DialogDoc.Num along with the field's current value.
        st.DimLineColor = RowColor(ComboDimLineColor.SelectedIndex, st.DimLineColor)
        If ComboLineWeight.SelectedIndex >= 0 Then st.DimLineLineweight = LineWeightForm.WeightOfRow(ComboLineWeight.SelectedIndex)
        st.BaseLineSpacing = DialogDoc.Num(TextBaselineSpacing.Text, st.BaseLineSpacing)
        st.ExtLineColor = RowColor(ComboDimExLineColor.SelectedIndex, st.ExtLineColor)
        If ComboExLineWeight.SelectedIndex >= 0 Then st.ExtLineLineweight = LineWeightForm.WeightOfRow(ComboExLineWeight.SelectedIndex)
        st.ExtLineExtend = DialogDoc.Num(TextExtLineExtent.Text, st.ExtLineExtend)
        st.ExtLineOffset = DialogDoc.Num(TextExtLineOffset.Text, st.ExtLineOffset)
        st.DimArrow1 = ArrowBlock(ComboArrow1.SelectedIndex, st.name, st.DimArrow1)
        st.DimArrow2 = ArrowBlock(ComboArrow2.SelectedIndex, st.name, st.DimArrow2)
        st.LeaderArrow = ArrowBlock(ComboLeader.SelectedIndex, st.name, st.LeaderArrow)
        st.ArrowSize = DialogDoc.Num(TextArrowSize.Text, st.ArrowSize)
        If RadioButtonCenterMarkNone.Checked Then st.MarkerType = MarkerTypeDim.None
        If RadioButtonCenterMarkMark.Checked Then st.MarkerType = MarkerTypeDim.Mark
        If RadioButtonCenterMarkLine.Checked Then st.MarkerType = MarkerTypeDim.Line
        st.CenterMarkSize = DialogDoc.Num(TextCenterSize.Text, st.CenterMarkSize)
        If ComboTextStyle.SelectedItem IsNot Nothing Then st.TextStyle = ActiveDoc1.TextStyles(ComboTextStyle.SelectedItem)
        st.TextColor = RowColor(ComboTextColor.SelectedIndex, st.TextColor)
        st.TextHeight = DialogDoc.Num(TextBoxTextHeight.Text, st.TextHeight)
        ' DIMTAD and DIMTIH take the combo index itself, so the order of the combo rows must match
        ' those values. DrawPreview treats DIMTAD 0 as text centred on the dimension line.
        If ComboTextVertical.SelectedIndex >= 0 Then st.DIMTAD = ComboTextVertical.SelectedIndex
        If ComboTextRotation.SelectedIndex >= 0 Then st.DIMTIH = ComboTextRotation.SelectedIndex
        st.TextOffset = DialogDoc.Num(TextBoxTextOffset.Text, st.TextOffset)
        st.DimScaleOverall = DialogDoc.Num(TextUnitOverallScale.Text, st.DimScaleOverall)
        ' The unit format is offset by one (row 0 gives LinearUnitType value 1), while the angular
        ' unit on a later line uses its row unchanged.
        If TextUnitFormat.SelectedIndex >= 0 Then st.DimLengthUnits = CType(TextUnitFormat.SelectedIndex + 1, LinearUnitType)
        If TextUnitPrecision.SelectedIndex >= 0 Then st.LengthPrecision = CShort(TextUnitPrecision.SelectedIndex)
        If ComboUnitDecimalSep.SelectedIndex >= 0 Then st.DecimalSeparator = Separators(ComboUnitDecimalSep.SelectedIndex)
        st.DimRoundoff = DialogDoc.Num(TextUnitRoundOff.Text, st.DimRoundoff)
        st.prefix = TextUnitPrefix.Text
        st.suffix = TextUnitSuffix.Text
        st.DimScaleLinear = DialogDoc.Num(TextUnitMeasurementScale.Text, st.DimScaleLinear)
        st.suppressLinearLeadingZeros = CheckBoxTextSupress.Checked
        If ComboAngularUnit.SelectedIndex >= 0 Then st.DimAngularUnits = CType(ComboAngularUnit.SelectedIndex, AngleUnitType)
        If ComboAngularPrecision.SelectedIndex >= 0 Then st.AngularPrecision = CShort(ComboAngularPrecision.SelectedIndex)
        st.suppressAngularLeadingZeros = CheckBoxAngularSupress.Checked
        ' These thickness values are derived from the lineweights, so they must be computed after
        ' both lineweights have been read above.
        st._DimLineKalinlik = DimKalinlikAyarla(st.DimLineLineweight)
        st._ExtLineKalinlik = DimKalinlikAyarla(st.ExtLineLineweight)
        Return st
    End Function

    Private Sub Value_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles ComboDimLineColor.SelectedIndexChanged, ComboLineWeight.SelectedIndexChanged,
            TextBaselineSpacing.TextChanged, ComboDimExLineColor.SelectedIndexChanged, ComboExLineWeight.SelectedIndexChanged, TextExtLineExtent.TextChanged,
            TextExtLineOffset.TextChanged, ComboArrow1.SelectedIndexChanged, ComboArrow2.SelectedIndexChanged, ComboLeader.SelectedIndexChanged,
            TextArrowSize.TextChanged, RadioButtonCenterMarkNone.CheckedChanged, RadioButtonCenterMarkMark.CheckedChanged, RadioButtonCenterMarkLine.CheckedChanged,
            TextCenterSize.TextChanged, ComboTextStyle.SelectedIndexChanged, ComboTextColor.SelectedIndexChanged, TextBoxTextHeight.TextChanged,
            ComboTextVertical.SelectedIndexChanged, ComboTextRotation.SelectedIndexChanged, TextBoxTextOffset.TextChanged, TextUnitOverallScale.TextChanged,
            TextUnitFormat.SelectedIndexChanged, TextUnitPrecision.SelectedIndexChanged, ComboUnitDecimalSep.SelectedIndexChanged, TextUnitRoundOff.TextChanged,
            TextUnitPrefix.TextChanged, TextUnitSuffix.TextChanged, TextUnitMeasurementScale.TextChanged, CheckBoxTextSupress.CheckedChanged,
            ComboAngularUnit.SelectedIndexChanged, ComboAngularPrecision.SelectedIndexChanged, CheckBoxAngularSupress.CheckedChanged
        ' Nothing happens before a style has been shown (arv.name is Nothing) or while arw is
        ' True. Edits only change arv and the preview; the drawing's style collection is left
        ' alone until SaveStyle.
        If loading OrElse arw OrElse arv.name Is Nothing Then Exit Sub
        isChanged = True
        arv = ReadControls(arv)
        DrawPreview(arv)
    End Sub

    ''' <summary>
    ''' Saves the edited values into the drawing's style of that name (and the current style when it is that one);
    ''' the arrows take the dimension line colour, and the drawing's dimensions of the style are rebuilt with it.
    ''' </summary>
    Public Sub SaveStyle()
        ' With no style shown yet, saving does nothing, but OK still closes the dialog.
        If arv.name Is Nothing Then Exit Sub
        arv = ReadControls(arv)
        ' The entry is replaced under the same name, because the name is not one of the values
        ' read from the controls.
        Styles()(arv.name) = arv
        ' The current style is matched by name, so the current style picks up the edits.
        If ActiveDoc1.CurrentDimStyle.name = arv.name Then ActiveDoc1.CurrentDimStyle = arv
        DialogDoc.MakeCurrent()
        ' Each arrow block is filled with the dimension line colour and redrawn. A block shared by
        ' more than one slot is simply coloured and drawn again.
        For Each b As Block In New Block() {arv.LeaderArrow, arv.DimArrow1, arv.DimArrow2}
            If b IsNot Nothing Then
                b.colorfilled = arv.DimLineColor
                b.Draw()
            End If
        Next
        For Each ent As Entity In DialogDoc.Entities()
            If TypeOf ent Is DimentionLinear OrElse TypeOf ent Is DimentionAligned OrElse TypeOf ent Is DimentionRadius OrElse TypeOf ent Is DimentionDiameter OrElse TypeOf ent Is DimentionAngular Then
                ' The five dimension types are used through Object, so MyDimStyle and
                ' DimDataUpdate are late-bound calls.
                Dim d As Object = ent
                If d.MyDimStyle.name = arv.name Then
                    d.MyDimStyle = arv
                    ' The data is updated with the new style first, then the entity is
                    ' regenerated, and the bounding box is refreshed last, after regen.
                    d.DimDataUpdate()
                    ent.regen()
                    ent.BBoxupdate()
                End If
            End If
        Next
        isChanged = False
        DialogDoc.Repaint()
    End Sub

    ''' <summary>A new style with the values of basedOn and its own arrow blocks; Nothing when the name is taken.</summary>
    Public Function NewStyle(ByVal name As String, ByVal basedOn As DimensionStyle) As Object
        name = name.Trim
        ' A blank name gets the first free generated one. For example, if the base name followed
        ' by 1 is taken, the base name followed by 2 is used. Generated names therefore never
        ' collide, so the duplicate check below only rejects names the user typed.
        If name = "" Then
            Dim n As Integer = 1
            Do
                name = OkunaDegerler.okunanDegerler.Dimstilname & n
                n += 1
            Loop While Styles().ContainsKey(name)
        End If
        If Styles().ContainsKey(name) Then Return Nothing
        ' The new style starts from basedOn's values and receives its own name, id and arrows
        ' below.
        Dim st As DimensionStyle = basedOn
        st.name = name
        ' The id is one more than the highest existing id. For example, ids 1 and 3 give 4, and an
        ' empty collection gives 1.
        Dim id As Integer = 0
        For Each s As DimensionStyle In Styles().Values
            id = Math.Max(id, s.id)
        Next
        st.id = id + 1
        DialogDoc.MakeCurrent()
        ' The arrow blocks for the new name are created before ArrowBlock looks them up by prefix
        ' and style name. Each arrow keeps basedOn's kind, and where no block of that name exists,
        ' basedOn's block is reused.
        DimentionModule.CreateDimArrows(name)
        st.DimArrow1 = ArrowBlock(ArrowKind(basedOn.DimArrow1), name, basedOn.DimArrow1)
        st.DimArrow2 = ArrowBlock(ArrowKind(basedOn.DimArrow2), name, basedOn.DimArrow2)
        st.LeaderArrow = ArrowBlock(ArrowKind(basedOn.LeaderArrow), name, basedOn.LeaderArrow)
        Styles().Add(name, st)
        Return st
    End Function

    ''' <summary>True when a dimension of the drawing uses the style.</summary>
    Public Shared Function StyleInUse(ByVal name As String) As Boolean
        ' Every entity in the drawing is scanned on each call, and the scan stops at the first
        ' dimension whose style name matches.
        For Each ent As Entity In DialogDoc.Entities()
            If TypeOf ent Is DimentionLinear OrElse TypeOf ent Is DimentionAligned OrElse TypeOf ent Is DimentionRadius OrElse TypeOf ent Is DimentionDiameter OrElse TypeOf ent Is DimentionAngular Then
                Dim d As Object = ent
                If d.MyDimStyle.name = name Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Deletes a style unless it is Standard, ISO-25, the current one, or used by a dimension.</summary>
    Public Function DeleteStyle(ByVal name As String) As Boolean
        ' The checks short-circuit, so the entity scan runs only when the cheaper name tests all
        ' pass. A refused name leaves the collection unchanged.
        If name = LanguageStrings.StandardString OrElse name = LanguageStrings.ISO25String OrElse name = ActiveDoc1.CurrentDimStyle.name OrElse StyleInUse(name) Then Return False
        Styles().Remove(name)
        Return True
    End Function

    ''' <summary>New dimensions take this style.</summary>
    Public Sub SetCurrentStyle(ByVal name As String)
        ' The label is updated here; the list selection and the shown style stay as they are.
        ActiveDoc1.CurrentDimStyle = Styles()(name)
        LabelCurDimStyle.Text = name
    End Sub

    Private Sub ButtonNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNew.Click
        ' Pending edits are saved first so that the new style copies them. An empty TextBox1
        ' yields a generated name.
        If arv.name Is Nothing Then Exit Sub
        If isChanged Then SaveStyle()
        Dim st As Object = NewStyle(TextBox1.Text, arv)
        If st Is Nothing Then
            MessageBox.Show(Me, "A dimension style with this name already exists.", Text)
        Else
            TextBox1.Text = ""
            ' Selecting the new style by name raises the list handler, which shows it.
            StyleListUpdate(st.name)
        End If
    End Sub
    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDelete.Click
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        ' Pending edits are dropped before deleting, whether or not the delete succeeds. This
        ' keeps the reselection in StyleListUpdate from running SaveStyle, which would assign the
        ' deleted style back into the collection under its name.
        isChanged = False
        If DeleteStyle(CStr(ListBox1.SelectedItem)) Then
            StyleListUpdate(Nothing)
        Else
            MessageBox.Show(Me, "This style cannot be deleted: it is a built-in or the current style, or dimensions use it.", Text)
        End If
    End Sub
    Private Sub ButtonSetCurrent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSetCurrent.Click
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        ' Edits are saved before the style is made current, so the current style carries them.
        If isChanged Then SaveStyle()
        SetCurrentStyle(CStr(ListBox1.SelectedItem))
    End Sub
    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ' OK saves even when isChanged is False. Cancel only closes, so edits already saved by
        ' switching styles, New or Set Current stay in the drawing.
        SaveStyle()
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class

Partial Public Class DimentionOption
    ''' <summary>
    ''' Draws the style in the preview control: two object points measured by a linear dimension, with the style's
    ''' extension line offset and extension, arrow kind and size, text height, placement, prefix, suffix, precision and
    ''' separator (ByLayer/ByBlock colours as white), all times the overall scale.
    ''' </summary>
    Public Sub DrawPreview(ByVal st As DimensionStyle)
        ' Without a window handle there is no GL context to draw into, so the preview is skipped.
        If Not PreviewGlControl.IsHandleCreated Then Exit Sub
        ' An exception in any GL or GDI+ step ends this drawing before SwapBuffers, and the
        ' preview keeps its previous image.
        Try
            PreviewGlControl.MakeCurrent()
            ' Both sizes are at least 1, so the aspect calculation below never divides by zero,
            ' for example when the window is minimised.
            Dim w As Integer = Math.Max(1, PreviewGlControl.Width), h As Integer = Math.Max(1, PreviewGlControl.Height)
            Dim s As Double = If(st.DimScaleOverall > 0, st.DimScaleOverall, 1)
            ' Everything is sized from u. For example, arrow size 2.5, text height 2.5 and scale 1
            ' give u 2.5, L 30 and yd 10. When both sizes are zero, u is 1.
            Dim u As Double = Math.Max(st.ArrowSize, st.TextHeight) * s
            If u <= 0 Then u = 1
            Dim L As Double = 12 * u, yd As Double = L / 3
            Gl.glViewport(0, 0, w, h)
            Gl.glMatrixMode(Gl.GL_PROJECTION)
            Gl.glLoadIdentity()
            ' The view is 1.5 L wide, its height follows the control's aspect ratio, and it is
            ' centred vertically on yd/2. For example, L 30 in a 300x200 control gives x from
            ' -22.5 to 22.5 and y from -10 to 20.
            Dim halfW As Double = 0.75 * L, halfH As Double = halfW * h / w
            Gl.glOrtho(-halfW, halfW, yd / 2 - halfH, yd / 2 + halfH, -1, 1)
            Gl.glMatrixMode(Gl.GL_MODELVIEW)
            Gl.glLoadIdentity()
            Gl.glDisable(Gl.GL_DEPTH_TEST)
            Gl.glClearColor(0, 0, 0, 1)
            Gl.glClear(Gl.GL_COLOR_BUFFER_BIT Or Gl.GL_DEPTH_BUFFER_BIT)
            Gl.glLineWidth(1)
            ' the measured object
            Gl.glColor3f(0.5F, 0.5F, 0.5F)
            Gl.glBegin(Gl.GL_LINES)
            ' The object is a horizontal edge of length L with a tick of L/8 hanging down at each
            ' end.
            Gl.glVertex2d(-L / 2, 0) : Gl.glVertex2d(L / 2, 0)
            Gl.glVertex2d(-L / 2, 0) : Gl.glVertex2d(-L / 2, -L / 8)
            Gl.glVertex2d(L / 2, 0) : Gl.glVertex2d(L / 2, -L / 8)
            Gl.glEnd()
            ' extension lines
            SetColor(st.ExtLineColor)
            Gl.glBegin(Gl.GL_LINES)
            For Each x As Double In New Double() {-L / 2, L / 2}
                ' Each extension line starts at the offset above the object and runs past the
                ' dimension line at yd by the extension amount.
                Gl.glVertex2d(x, st.ExtLineOffset * s) : Gl.glVertex2d(x, yd + st.ExtLineExtend * s)
            Next
            Gl.glEnd()
            ' text, then the dimension line (broken around centred text) and the arrows
            Dim value As Double = Math.Round(L * If(st.DimScaleLinear > 0, st.DimScaleLinear, 1), Math.Max(0, CInt(st.LengthPrecision)))
            ' The invariant culture always formats with ".", which is then replaced by the style's
            ' separator, or kept when the separator is Nothing.
            Dim txt As String = st.prefix & value.ToString("F" & Math.Max(0, CInt(st.LengthPrecision)), Globalization.CultureInfo.InvariantCulture).Replace(".", If(st.DecimalSeparator, ".")) & st.suffix
            Dim th As Double = If(st.TextHeight > 0, st.TextHeight, u) * s
            ' With DIMTAD 0, y0 is yd - th/2, so the text straddles the dimension line; otherwise
            ' it sits TextOffset above it. A style with no text colour draws in white, as ByLayer.
            Dim tw As Double = DrawPreviewText(txt, th, If(st.TextColor, New AciColor(256S)), If(st.DIMTAD = 0, yd - th / 2, yd + st.TextOffset * s), st)
            SetColor(st.DimLineColor)
            Gl.glBegin(Gl.GL_LINES)
            If st.DIMTAD = 0 Then
                ' For centred text, the line stops TextOffset short of each side of the text,
                ' leaving a gap of tw + 2 × TextOffset.
                Gl.glVertex2d(-L / 2, yd) : Gl.glVertex2d(-tw / 2 - st.TextOffset * s, yd)
                Gl.glVertex2d(tw / 2 + st.TextOffset * s, yd) : Gl.glVertex2d(L / 2, yd)
            Else
                Gl.glVertex2d(-L / 2, yd) : Gl.glVertex2d(L / 2, yd)
            End If
            Gl.glEnd()
            ' With no arrow size, a quarter of u is used. The left arrow gets dir -1, so both tips
            ' sit on the extension lines and point outward.
            Dim a As Double = If(st.ArrowSize > 0, st.ArrowSize, u / 4) * s
            DrawPreviewArrow(ArrowKind(st.DimArrow1), -L / 2, yd, -1, a)
            DrawPreviewArrow(ArrowKind(st.DimArrow2), L / 2, yd, 1, a)
            PreviewGlControl.SwapBuffers()
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub SetColor(ByVal c As AciColor)
        ' ByBlock (0) and ByLayer (256) have no layer or block to resolve against in the preview,
        ' so they draw white, as does a missing colour.
        If c Is Nothing OrElse c.Index = 0 OrElse c.Index = 256 Then
            Gl.glColor3f(1, 1, 1)
        Else
            Gl.glColor3f(CSng(c.gl_r), CSng(c.gl_g), CSng(c.gl_b))
        End If
    End Sub

    ''' <summary>An arrowhead with its tip at (x, y) pointing along dir (+1 right, -1 left), size a.</summary>
    Private Shared Sub DrawPreviewArrow(ByVal kind As Integer, ByVal x As Double, ByVal y As Double, ByVal dir As Integer, ByVal a As Double)
        ' The base is a behind the tip, and hw gives a 20-degree head. For example, a 2.5 gives hw
        ' of about 0.44.
        Dim bx As Double = x - dir * a, hw As Double = a * Math.Tan(10 * Math.PI / 180)
        Select Case kind
            Case 0, 1
                Gl.glBegin(If(kind = 0, Gl.GL_TRIANGLES, Gl.GL_LINE_LOOP))
                Gl.glVertex2d(x, y) : Gl.glVertex2d(bx, y + hw) : Gl.glVertex2d(bx, y - hw)
                Gl.glEnd()
            Case 3
                Gl.glBegin(Gl.GL_POLYGON)
                For i As Integer = 0 To 15
                    ' Sixteen points spaced π/8 apart make a dot of radius a/4 centred on the tip.
                    Gl.glVertex2d(x + a / 4 * Math.Cos(i * Math.PI / 8), y + a / 4 * Math.Sin(i * Math.PI / 8))
                Next
                Gl.glEnd()
            ' Kinds 2 and 4 and above draw a 45-degree slash through the tip, with half-length a/2
            ' along each axis.
            Case Else
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex2d(x - a / 2, y - a / 2) : Gl.glVertex2d(x + a / 2, y + a / 2)
                Gl.glEnd()
        End Select
    End Sub

    ''' <summary>The text as a texture of its GDI+ rendering, height th, centred at x 0 from y0 up; returns its width.</summary>
    Private Function DrawPreviewText(ByVal txt As String, ByVal th As Double, ByVal c As AciColor, ByVal y0 As Double, ByVal st As DimensionStyle) As Double
        Dim family As String = If(st.TextStyle IsNot Nothing AndAlso Not String.IsNullOrEmpty(st.TextStyle.FontName), st.TextStyle.FontName, FontFamily.GenericSansSerif.Name)
        Dim bmp As Bitmap
        ' Text is always rasterised at 32 pixels; only the width-to-height ratio carries over to
        ' the preview size th.
        Using f As New Font(family, 32, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim sz As Size = TextRenderer.MeasureText(txt, f)
            bmp = New Bitmap(Math.Max(1, sz.Width), Math.Max(1, sz.Height), Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.Transparent)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                g.DrawString(txt, f, Brushes.White, 0, 0)
            End Using
        End Using
        ' For example, a 96x37 bitmap at th 2.5 gives tw of about 6.49.
        Dim tw As Double = th * bmp.Width / bmp.Height
        Dim tex As Integer
        ' A texture is created for each draw and deleted at the end, so repeated redraws do not
        ' pile up textures.
        Gl.glGenTextures(1, tex)
        Gl.glBindTexture(Gl.GL_TEXTURE_2D, tex)
        Dim data As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        ' GDI+ stores 32bppArgb pixels in memory as B, G, R, A bytes, which is the layout
        ' GL_BGRA_EXT reads.
        Gl.glTexImage2D(Gl.GL_TEXTURE_2D, 0, Gl.GL_RGBA, bmp.Width, bmp.Height, 0, Gl.GL_BGRA_EXT, Gl.GL_UNSIGNED_BYTE, data.Scan0)
        bmp.UnlockBits(data)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MIN_FILTER, Gl.GL_LINEAR)
        Gl.glTexParameteri(Gl.GL_TEXTURE_2D, Gl.GL_TEXTURE_MAG_FILTER, Gl.GL_LINEAR)
        ' The texture is white, so modulating it with the colour set next yields the text colour,
        ' and blending applies the bitmap's alpha.
        Gl.glTexEnvf(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, Gl.GL_MODULATE)
        Gl.glEnable(Gl.GL_TEXTURE_2D)
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
        SetColor(c)
        Gl.glBegin(Gl.GL_POLYGON)
        ' The bitmap's top row is uploaded first, at t = 0, so t = 1 is placed at the bottom (y0)
        ' to keep the text upright.
        Gl.glTexCoord2d(0, 1) : Gl.glVertex2d(-tw / 2, y0)
        Gl.glTexCoord2d(1, 1) : Gl.glVertex2d(tw / 2, y0)
        Gl.glTexCoord2d(1, 0) : Gl.glVertex2d(tw / 2, y0 + th)
        Gl.glTexCoord2d(0, 0) : Gl.glVertex2d(-tw / 2, y0 + th)
        Gl.glEnd()
        ' Texturing and blending are turned off again so the dimension line and arrows drawn after
        ' this are plain.
        Gl.glDisable(Gl.GL_TEXTURE_2D)
        Gl.glDisable(Gl.GL_BLEND)
        Gl.glDeleteTextures(1, tex)
        bmp.Dispose()
        Return tw
    End Function
End Class
