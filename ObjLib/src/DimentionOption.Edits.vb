' Handles edits made in a dimension-style dialog. Each control handler writes one setting into the
' style held in arv and then passes arv to dimlistUpdate. Every handler that changes arv first
' checks arw, and does nothing while arw is True. dimStyleSave copies the text-box values into
' arv, recolors and redraws its arrows, and puts arv into ActiveDoc1.bw in place of the entry with
' the same name. The cancel handler runs that save and then points existing dimension entities at
' the stored styles before it closes the form.
Imports System.Globalization
Imports DotNetCoord

Imports System.Math
Imports Tao.OpenGl
Imports OpenTK

Partial Public Class DimentionOption
    Inherits System.Windows.Forms.Form

    Private Sub ArrowComboBoxA1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' The selected item is compared against four ada.adp values. The matching case builds a
        ' key from a prefix joined to arv.name and looks up the arrow in ActiveDoc1.EB.Dt. If the
        ' selection matches none of the four, DimArrow1 keeps its arrow, but dimlistUpdate still
        ' runs.
        Dim secim As Object = ArrowComboBoxA1.SelectedItem
        Select Case secim
            Case ada.adp.Fq
                arv.DimArrow1 = ActiveDoc1.EB.Dt(ada.adp.HF & arv.name)
            Case ada.adp.FR
                arv.DimArrow1 = ActiveDoc1.EB.Dt(ada.adp.Hf_2 & arv.name)
            Case ada.adp.FS
                arv.DimArrow1 = ActiveDoc1.EB.Dt(ada.adp.HG & arv.name)
            Case ada.adp.Fs_2
                arv.DimArrow1 = ActiveDoc1.EB.Dt(ada.adp.Hg_2 & arv.name)
        End Select

        dimlistUpdate(arv)

    End Sub


    Private Sub ArrowComboBoxA2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' Works the same way as the first arrow list, with the same four cases and keys, but
        ' writes to DimArrow2.
        Dim secim As Object = ArrowComboBoxA2.SelectedItem
        Select Case secim
            Case ada.adp.Fq
                arv.DimArrow2 = ActiveDoc1.EB.Dt(ada.adp.HF & arv.name)
            Case ada.adp.FR
                arv.DimArrow2 = ActiveDoc1.EB.Dt(ada.adp.Hf_2 & arv.name)
            Case ada.adp.FS
                arv.DimArrow2 = ActiveDoc1.EB.Dt(ada.adp.HG & arv.name)
            Case ada.adp.Fs_2
                arv.DimArrow2 = ActiveDoc1.EB.Dt(ada.adp.Hg_2 & arv.name)
        End Select
        dimlistUpdate(arv)

    End Sub

    Private Sub CancelButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' arw is cleared first because dimStyleSave returns immediately while arw is True, and the
        ' save would be skipped otherwise.
        arw = False

        dimStyleSave()
        ActiveDoc1.Bz = False
        ActiveDoc1.bo0()

        ' Only entities whose secili is False are visited. Each entry of item.ıG is turned back
        ' into a GCHandle, and its Target is used as the Entity. Every such entity is deselected.
        ' The five dimension types also get extra work.
        For Each item In ActiveDoc1.bb0.Entities
            If item.secili = False Then
                For Each Nokta2 In item.ıG
                    Dim nokta = Runtime.InteropServices.GCHandle.FromIntPtr(Nokta2)
                    Dim varlık01 As Entity = nokta.Target
                    varlık01.Selected = False
                    Select Case varlık01.Type
                        Case EntityType.LinearDimension
                            Dim temp As DimentionLinear = varlık01
                            ' dimStyleSave has just put arv into ActiveDoc1.bw under its own name.
                            ' Looking the style up again by name therefore gives a dimension that
                            ' uses the edited style the object now held there. This happens before
                            ' DimDataUpdate, regen and BBoxupdate, so those steps work from that
                            ' object.
                            temp.MyDimStyle = ActiveDoc1.bw(temp.MyDimStyle.name)
                            temp.DimDataUpdate()
                            temp.regen()
                            temp.BBoxupdate()
                            Exit Select
                        Case EntityType.AlignedDimension
                            Dim temp As DimentionAligned = varlık01
                            temp.MyDimStyle = ActiveDoc1.bw(temp.MyDimStyle.name)
                            temp.DimDataUpdate()
                            temp.regen()
                            temp.BBoxupdate()
                            Exit Select
                        Case EntityType.RadialDimension
                            Dim temp As DimentionRadius = varlık01
                            temp.MyDimStyle = ActiveDoc1.bw(temp.MyDimStyle.name)
                            temp.DimDataUpdate()
                            temp.regen()
                            temp.BBoxupdate()
                            Exit Select
                        Case EntityType.DiametricDimension
                            Dim temp As DimentionDiameter = varlık01
                            temp.MyDimStyle = ActiveDoc1.bw(temp.MyDimStyle.name)
                            temp.DimDataUpdate()
                            temp.regen()
                            temp.BBoxupdate()
                            Exit Select
                        Case EntityType.AngularDimension
                            Dim temp As DimentionAngular = varlık01
                            temp.MyDimStyle = ActiveDoc1.bw(temp.MyDimStyle.name)
                            temp.DimDataUpdate()
                            temp.regen()
                            temp.BBoxupdate()
                            Exit Select
                    End Select
                Next
            End If
        Next
        ' These document calls run after all entities have been rebound and only then is the form
        ' closed.
        ActiveDoc1.hJ(False)
        ActiveDoc1.Dq0()
        ActiveDoc1.dr()
        Me.Close()
    End Sub

    Private Sub SaveItBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Gives the edited style object itself to ActiveDoc1.bX and shows its name in ComboBox3.
        ' No copy is made here.
        ActiveDoc1.bX = arv
        ComboBox3.Text = arv.name

    End Sub

    Private Sub GLControlPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets the viewport to the preview control's full size and loads identity into the
        ' projection matrix. It then leaves modelview as the current matrix mode, so later matrix
        ' calls affect modelview.
        Gl.glViewport(0, 0, GLControlPreview.Width, GLControlPreview.Height)
        Gl.glMatrixMode(Gl.GL_PROJECTION)
        Gl.glLoadIdentity()
        Gl.glMatrixMode(Gl.GL_MODELVIEW)
    End Sub


    Private Sub DimentionOption_Close(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Any exception from eL is caught and ignored, so the form still closes.
            ActiveDoc1.eL()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DimStyleManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Adding the preview control to the selected tab's Controls moves it there from its
        ' previous parent, at a fixed position. The style is then saved.
        TabControl1.SelectedTab.Controls.Add(Me.GLControlPreview)
        Me.GLControlPreview.Location = New Point(240, 29)

        dimStyleSave()

    End Sub


    Private Sub DimLineColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' List positions map to color indices as follows: item 0 gives 256, item 1 gives 0, and
        ' any later item gives its position minus one. For example, item 3 stores AciColor 2. This
        ' matches the swatches that DimLineColor_DrawItem paints.
        Dim renk_indeksi As Integer = 0
        Select Case DimLineColor.SelectedIndex
            Case 0
                renk_indeksi = 256
            Case 1
                renk_indeksi = 0
            Case Else
                renk_indeksi = DimLineColor.SelectedIndex - 1
        End Select
        arv.DimLineColor = New AciColor(CType(renk_indeksi, Short))
        dimlistUpdate(arv)

    End Sub

    Private Sub ExtLineColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' Uses the same position-to-color mapping as the dimension-line list. Item 0 gives 256,
        ' item 1 gives 0, and item n gives n-1.
        Dim renk_indeksi As Integer = 0
        Select Case ExtLineColor.SelectedIndex
            Case 0
                renk_indeksi = 256
            Case 1
                renk_indeksi = 0
            Case Else
                renk_indeksi = ExtLineColor.SelectedIndex - 1
        End Select
        arv.ExtLineColor = New AciColor(CType(renk_indeksi, Short))
        dimlistUpdate(arv)

    End Sub

    Private Sub TextColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub

        ' Uses the same position-to-color mapping for the text color. For example, item 8 stores
        ' AciColor 7.
        Dim renk_indeksi As Integer = 0
        Select Case TextColor.SelectedIndex
            Case 0
                renk_indeksi = 256
            Case 1
                renk_indeksi = 0
            Case Else
                renk_indeksi = TextColor.SelectedIndex - 1
        End Select
        arv.TextColor = New AciColor(CType(renk_indeksi, Short))
        dimlistUpdate(arv)

    End Sub

    Private Sub DimLineColor_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)

        ' Get the color to paint.
        Dim myColor As New Color
        Const kareKenari As Single = 4

        Dim fnt As Font
        Dim fmly As FontFamily = Nothing
        Dim sty As FontStyle = Nothing
        Dim strName As String = "Sans Serif"
        fmly = FontFamily.GenericSansSerif
        sty = FontStyle.Regular
        Dim fontHeight As Single = 8

        Dim deger As String
        deger = e.Index

        ' Items 0 to 10 get a label from ada.adp. Any later item keeps e.Index - 1 as its label
        ' text, so item 15 is labelled 14. That agrees with the color index the selection handlers
        ' store for that item.
        deger = e.Index - 1
        Select Case e.Index
            Case 0
                deger = ada.adp.CK
            Case 1
                deger = ada.adp.Ck_2
            Case 2 : deger = ada.adp.Ha
            Case 3 : deger = ada.adp.HB
            Case 4 : deger = ada.adp.Hb_2
            Case 5 : deger = ada.adp.HC
            Case 6 : deger = ada.adp.Hc_2
            Case 7 : deger = ada.adp.HD
            Case 8 : deger = ada.adp.Hd_2
            Case 9 : deger = ada.adp.HE
            Case 10 : deger = ada.adp.He_2
        End Select

        fnt = New Font(fmly, fontHeight, sty)

        ' Items 0 and 1 both show the swatch for AciColor 7. Later items show the color for
        ' e.Index - 1, the same number the selection handlers store.
        Select Case e.Index
            Case 0
                Dim aci As AciColor = New AciColor(CType(7, Short))
                myColor = Color.FromArgb(CType(aci.R, Integer), CType(aci.G, Integer), CType(aci.B, Integer))
            Case 1
                Dim aci As AciColor = New AciColor(CType(7, Short))
                myColor = Color.FromArgb(CType(aci.R, Integer), CType(aci.G, Integer), CType(aci.B, Integer))
            Case Else
                Dim aci As AciColor = New AciColor(CType(e.Index - 1, Short))
                myColor = Color.FromArgb(CType(aci.R, Integer), CType(aci.G, Integer), CType(aci.B, Integer))
        End Select

        e.DrawBackground()

        ' The swatch is a square whose side is the item height minus 5, drawn 15 pixels from the
        ' left. The label starts 22 pixels past the swatch's width.
        Dim r As Rectangle = New Rectangle(15, e.Bounds.Top + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
        Using brush As New SolidBrush(myColor)
            e.Graphics.FillRectangle(brush, r)
        End Using
        ' Add a border to Help display the Alpha Color.
        e.Graphics.DrawRectangle(Pens.Black, r)

        fnt.Dispose()
        fnt = New Font(fmly, fontHeight, sty)
        e.Graphics.DrawString(deger, fnt, Brushes.Black, New RectangleF(e.Bounds.X + r.Width + 22, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))

        e.DrawFocusRectangle()
        fnt.Dispose()
        fnt = Nothing

    End Sub

    Private Sub control_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim GroupSeparator As String
        ' Convert.ToChar needs the culture's group separator to be exactly one character. Typing
        ' that character is swallowed here, so it never reaches the control.
        GroupSeparator = Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = GroupSeparator Then
            e.Handled = True
        End If

    End Sub

    Sub dimStyleSave()

        If arw = True Then Exit Sub

        ' A new keyed collection is built. This lets arv replace the stored style of the same name
        ' while every other style keeps its order and key.
        Dim dimListC As New Microsoft.VisualBasic.Collection

        ' When the text does not parse, Double.TryParse writes 0 into the field. For example, an
        ' empty height box sets TextHeight to 0.
        Double.TryParse(TextBoxDimTextHeight.Text, arv.TextHeight)
        Double.TryParse(TextBoxDimTextOffset.Text, arv.TextOffset)
        Double.TryParse(TextBoxExtOffset.Text, arv.ExtLineOffset)
        Double.TryParse(TextBoxExtBeyond.Text, arv.ExtLineExtend)
        Double.TryParse(TextBoxCenterMarkSize.Text, arv.CenterMarkSize)
        Double.TryParse(TextBoxArrowSize.Text, arv.ArrowSize)
        ' Unlike the fields around it, the scale keeps its previous value when the text does not
        ' parse.
        Dim olcek As Double
        If Double.TryParse(TextBoxScaleOveral.Text, olcek) Then arv.DimScaleOverall = olcek

        ' The line thicknesses are recomputed with DimKalinlikAyarla from the lineweight values
        ' already set by the lineweight lists.
        arv._DimLineKalinlik = DimKalinlikAyarla(arv.DimLineLineweight)
        arv._ExtLineKalinlik = DimKalinlikAyarla(arv.ExtLineLineweight)

        arv.prefix = PrefixTextBox.Text
        arv.suffix = SuffixTextBox.Text

        Double.TryParse(TextBoxScaleLinear.Text, arv.DimScaleLinear)


        ' All three arrows take the dimension-line color and are redrawn with it, so a color
        ' change reaches the arrows only when this save runs.
        arv.LeaderArrow.colorfilled = arv.DimLineColor
        arv.DimArrow1.colorfilled = arv.DimLineColor
        arv.DimArrow2.colorfilled = arv.DimLineColor

        arv.LeaderArrow.Draw()
        arv.DimArrow1.Draw()
        arv.DimArrow2.Draw()

        ' Each entry is added under its own name. If no entry's name equals arv.name, arv is not
        ' added at all, and the collection holds only the previous styles.
        For Each xdim As DimensionStyle In ActiveDoc1.bw
            If xdim.name = arv.name Then
                dimListC.Add(arv, arv.name)
            Else
                dimListC.Add(xdim, xdim.name)
            End If
        Next

        ' Once the collection is replaced, looking up arv.name in ActiveDoc1.bw returns arv
        ' itself. The cancel handler depends on this.
        ActiveDoc1.bw = dimListC
        dimListC = Nothing

        dimlistUpdate(arv)

    End Sub

    Private Sub ComboBoxTextStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub

        ' The selected item is used as the key into ActiveDoc1.TextStyles, and the style found
        ' there is assigned to arv directly.
        arv.TextStyle = ActiveDoc1.TextStyles(ComboBoxTextStyle.SelectedItem)
        dimlistUpdate(arv)

    End Sub

    Private Sub sayiKes(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Dim GroupSeparator As String
        ' Performs the same group-separator check as control_KeyPress. The keystroke is marked
        ' handled when it matches.
        GroupSeparator = Convert.ToChar(CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator)

        If e.KeyChar = GroupSeparator Then
            e.Handled = True
        End If

    End Sub

    Private Sub DimTextAliginHor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' Only positions 0 and 1 are written, as DIMTAD 0 and 1. Any other index, such as -1 when
        ' nothing is selected, leaves DIMTAD unchanged.
        Select Case DimTextAliginHor.SelectedIndex
            Case 0 : arv.DIMTAD = 0
            Case 1 : arv.DIMTAD = 1
        End Select
        dimlistUpdate(arv)

    End Sub

    Private Sub DimTextAliginVert_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' Writes DIMTIH from positions 0 and 1 in the same way. Other indices leave it unchanged.
        Select Case DimTextAliginVert.SelectedIndex
            Case 0 : arv.DIMTIH = 0
            Case 1 : arv.DIMTIH = 1
        End Select
        dimlistUpdate(arv)

    End Sub

    Private Sub DecimalNumericUpDownDimLineLineweight_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub


        ' List positions map to stored lineweights in a fixed table. Positions 0 to 2 give -1, -2
        ' and -3, position 3 gives 0, and the values then rise to 211 at position 26. For example,
        ' position 10 stores 25. A position outside 0 to 26 stores 0.
        Dim index As Integer = 0
        Select Case DecimalNumericUpDownDimLineLineweight.SelectedIndex
            Case 0
                index = -1
            Case 1
                index = -2
            Case 2
                index = -3
            Case 3
                index = 0
            Case 4
                index = 5
            Case 5
                index = 9
            Case 6
                index = 13
            Case 7
                index = 15
            Case 8
                index = 18
            Case 9
                index = 20
            Case 10
                index = 25
            Case 11
                index = 30
            Case 12
                index = 35
            Case 13
                index = 40
            Case 14
                index = 50
            Case 15
                index = 53
            Case 16
                index = 60
            Case 17
                index = 70
            Case 18
                index = 80
            Case 19
                index = 90
            Case 20
                index = 100
            Case 21
                index = 106
            Case 22
                index = 120
            Case 23
                index = 140
            Case 24
                index = 158
            Case 25
                index = 200
            Case 26
                index = 211
        End Select

        ' The value is stored as a plain Integer here. dimStyleSave later turns it into a
        ' thickness through DimKalinlikAyarla.
        arv.DimLineLineweight = index
        dimlistUpdate(arv)

    End Sub

    Private Sub ExtLineWeight_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If arw = True Then Exit Sub

        Dim index As Integer = 0
        ' Uses the same 27-entry table as the dimension-line lineweight list. Position 14 gives
        ' 50, and any unmatched position gives 0.
        Select Case ExtLineWeight.SelectedIndex
            Case 0
                index = -1
            Case 1
                index = -2
            Case 2
                index = -3
            Case 3
                index = 0
            Case 4
                index = 5
            Case 5
                index = 9
            Case 6
                index = 13
            Case 7
                index = 15
            Case 8
                index = 18
            Case 9
                index = 20
            Case 10
                index = 25
            Case 11
                index = 30
            Case 12
                index = 35
            Case 13
                index = 40
            Case 14
                index = 50
            Case 15
                index = 53
            Case 16
                index = 60
            Case 17
                index = 70
            Case 18
                index = 80
            Case 19
                index = 90
            Case 20
                index = 100
            Case 21
                index = 106
            Case 22
                index = 120
            Case 23
                index = 140
            Case 24
                index = 158
            Case 25
                index = 200
            Case 26
                index = 211
        End Select

        ' Unlike the dimension-line value, this number is converted with CType to LineWeight
        ' before it is stored.
        arv.ExtLineLineweight = CType(index, LineWeight)
        dimlistUpdate(arv)

    End Sub


End Class
