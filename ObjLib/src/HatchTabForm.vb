Imports TreeViewExplorer
Public Class HatchTabForm
    ''' <summary>
    ''' Shared across every instance of the form. When it is not Nothing and HatchSecimID is zero,
    ''' edits to pattern, angle and scale are copied onto it and then followed by the AF, Dp(False),
    ''' EE, CO call sequence on ActiveDoc1.
    ''' </summary>
    Public Shared TaslakHatch As Hatch
    ''' <summary>
    ''' Holds the borderless popup built by the Additional button; orenMetod and
    ''' orenMetodbirklikKapa close whichever popup was created last.
    ''' </summary>
    Private dropform As Form = Nothing
    ''' <summary>
    ''' While True, the change handlers store values on ActiveDoc1 but skip pushing them to
    ''' HatchSecimID or TaslakHatch. Code that sets controls itself raises it first, so the events
    ''' it triggers do not loop back into the document.
    ''' </summary>
    Public _islemyapma As Boolean = True
    ''' <summary>
    ''' Works in two modes. If the pattern combo already holds more than five entries, it only
    ''' reselects the list item named by ActiveDoc1.On. Otherwise it fills both list views and the
    ''' combo from the two image lists and paints the toolbar. The filling path leaves _islemyapma
    ''' True.
    ''' </summary>
    Sub imageListGuncelle()

        _islemyapma = True

        ' The item count is the only test of whether the lists were already filled, so a combo
        ' with five or fewer entries is filled again.
        If ToolHatchHatchPattern.Items.Count > 5 Then


            For i = 0 To ToolHatchListView1.Items.Count - 1

                If ToolHatchListView1.Items(i).Text = ActiveDoc1.On Then

                    ' Selecting the item raises ToolHatchListView1_SelectedIndexChanged. Because
                    ' _islemyapma is True at this point, that handler only syncs the combo text
                    ' and does not reapply the hatch.
                    ToolHatchListView1.Items(i).Selected = True
                    ToolHatchListView1.Items(i).EnsureVisible()
                    ToolHatchListView1.FocusedItem = ToolHatchListView1.Items(i)

                    Exit For
                End If
            Next

            ' Cleared only on this path, so user edits are propagated again after a reselect.
            _islemyapma = False

            Exit Sub

        End If


        Dim iml As ImageList = ActiveMainform1.Har00001
        Dim iml2 As ImageList = ActiveMainform1.Har00002
        ToolHatchListView1.SmallImageList = iml
        ToolHatchListViewPicture.SmallImageList = iml2
        ToolHatchListView1.LargeImageList = iml
        ToolHatchListViewPicture.LargeImageList = iml2

        ' sayi pairs each key with its image index, because Keys enumerates in image order. The
        ' third key, for example, gets image index 2.
        Dim sayi As Integer = 0
        Dim clw As ListViewItem
        For Each key As String In iml.Images.Keys
            clw = New ListViewItem(key, sayi)
            sayi += 1
            ToolHatchListView1.Items.Add(clw)
            clw = Nothing
        Next

        sayi = 0
        For Each key As String In iml2.Images.Keys
            clw = New ListViewItem(key, sayi)
            sayi += 1
            ToolHatchListViewPicture.Items.Add(clw)
            clw = Nothing
        Next

        ToolHatchHatchPattern.Items.Clear()
        For Each strs As String In ActiveMainform1.Har00001.Images.Keys
            ToolHatchHatchPattern.Items.Add(strs)
        Next
        ' Requires Har00001 to hold at least one image, or setting index 0 throws. The change
        ' event this raises is ignored because _islemyapma is still True.
        ToolHatchHatchPattern.SelectedIndex = 0

        ' The bitmap is as wide as the primary screen, so the gradient covers the toolbar at any
        ' width. The colour runs vertically from RGB 80,80,80 at the top to 70,70,70 at the
        ' bottom.
        Dim bmpGrad As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, ToolHatchToolStrip.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim rect As Rectangle
        rect = New Rectangle(0, 0, Screen.PrimaryScreen.Bounds.Width, Me.Height)
        Dim linGrBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rect, Color.FromArgb(80, 80, 80), Color.FromArgb(70, 70, 70), Drawing2D.LinearGradientMode.Vertical)
        Using grp As Graphics = Graphics.FromImage(bmpGrad)
            grp.FillRectangle(linGrBrush, rect)
        End Using
        linGrBrush.Dispose()
        ' The old image is disposed only after the new one is assigned, so the toolbar never
        ' paints a disposed image.
        Dim eskiResim As Image = ToolHatchToolStrip.BackgroundImage
        ToolHatchToolStrip.BackgroundImage = bmpGrad
        If eskiResim IsNot Nothing Then eskiResim.Dispose()
        ToolHatchToolStrip.Renderer = New MyBlackRenderer(New ColorTableBlack)

    End Sub
    Private Sub ToolHatchButtonPick_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchButtonPick.Click
        pickButton()

    End Sub

    ''' <summary>
    ''' Copies pattern, angle and scale into ActiveDoc1 before El("Ok"). Val reads a leading number,
    ''' so "45abc" gives 45 and empty text gives 0. Double.Parse uses the current culture and throws
    ''' on empty text. A scale of 0 is replaced by 1.
    ''' </summary>
    Sub pickButton()
        ActiveDoc1.On = Me.ToolHatchHatchPattern.Text
        ActiveDoc1.Op = Val(Me.ToolHatchHatchAngle.Text)
        ActiveDoc1.UW = Double.Parse(Me.ToolHatchHatchScale.Text)
        If ActiveDoc1.UW = 0 Then ActiveDoc1.UW = 1
        ActiveDoc1.El("Ok")

    End Sub

    Private Sub ToolHatchHatchAngle_GotFocus(ByVal s As Object, ByVal e As System.EventArgs)
        ActiveDoc1.MR()
    End Sub

    Private Sub ToolHatchListView1_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchListView1.SelectedIndexChanged

        ' Exceptions are swallowed. This includes reading SelectedItems(0) while the selection is
        ' empty, which happens when WinForms raises the event for the deselection step as the
        ' selection moves.
        Try
            ActiveDoc1.On = Me.ToolHatchListView1.SelectedItems(0).Text

            If Not _islemyapma Then

                ' A nonzero HatchSecimID sends El("Or"). Otherwise only a preview in TaslakHatch
                ' is updated.
                If HatchSecimID <> 0 Then
                    ActiveDoc1.El("Or")
                ElseIf Not TaslakHatch Is Nothing Then

                        TaslakHatch._PatternName = ActiveDoc1.On
                        ActiveDoc1.AF()
                        ActiveDoc1.Dp(False)
                        ActiveDoc1.EE()
                        ActiveDoc1.CO()
                End If
            End If

            ' The flag is raised while the combo text is written, so the pattern combo's own
            ' change handler does not apply the pattern a second time. It always ends False,
            ' whatever its earlier value.
            _islemyapma = True
            Me.ToolHatchHatchPattern.Text = ActiveDoc1.On
            ActiveDoc1.Os = False
            _islemyapma = False
        Catch ex As Exception

        End Try

    End Sub


    Private Sub ToolHatchListViewPicture_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchListViewPicture.SelectedIndexChanged

    End Sub

    Private Sub ToolHatchHatchAngle_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchHatchAngle.SelectedIndexChanged

        If ActiveDoc1 Is Nothing Then Exit Sub

        ' Op is stored even while _islemyapma is True; only the propagation below is skipped.
        ActiveDoc1.Op = Val(Me.ToolHatchHatchAngle.Text)

        If _islemyapma Then Exit Sub

        If HatchSecimID <> 0 Then
            ActiveDoc1.El("Or")
        Else
            If Not TaslakHatch Is Nothing Then
                TaslakHatch.HatchAngle = ActiveDoc1.Op
                ActiveDoc1.AF()
                ActiveDoc1.Dp(False)
                ActiveDoc1.EE()
                ActiveDoc1.CO()
            End If
        End If
    End Sub

    Private Sub ToolHatchHatchScale_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchHatchScale.SelectedIndexChanged

        If ActiveDoc1 Is Nothing Then Exit Sub

        If _islemyapma Then Exit Sub

        ' Parsed with the current culture. A zero scale becomes 1, and the box is reset to match.
        ActiveDoc1.UW = Double.Parse(Me.ToolHatchHatchScale.Text)
        If ActiveDoc1.UW = 0 Then
            ActiveDoc1.UW = 1
            ' The integer 1 is converted to the text "1". This raises TextChanged, which reparses
            ' the box into UW.
            Me.ToolHatchHatchScale.Text = 1
        End If
        If HatchSecimID <> 0 Then
            ActiveDoc1.El("Or")
        Else
            If Not TaslakHatch Is Nothing Then
                TaslakHatch.HatchScale = ActiveDoc1.UW
                ActiveDoc1.AF()
                ActiveDoc1.Dp(False)
                ActiveDoc1.EE()
                ActiveDoc1.CO()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens a popup listing copies of whichever list view is visible. Picking an item sets the
    ''' pattern combo, and a click or focus loss closes the popup.
    ''' </summary>
    Private Sub ToolHatchButtonAdditional_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchButtonAdditional.Click


        Dim hatchCombo As ToolStripComboBox = ToolHatchHatchPattern
        Dim clwNew As ListView = New ListView

        If Not Me.ToolHatchListViewPicture.Visible Then
            Dim colum = ToolHatchListView1.Items.Count / 2
            dropform = New Form
            With dropform
                .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                .Size = New System.Drawing.Size(ToolHatchListView1.Bounds.Width, 400)
                .StartPosition = FormStartPosition.Manual
                ' Converted to screen coordinates: 4 px right of the list view and 37 px below the
                ' tab's top edge.
                .Location = New Point(ToolHatchListView1.Parent.PointToScreen(ToolHatchListView1.Bounds.Location).X + 4, TabHatch.Parent.PointToScreen(TabHatch.Bounds.Location).Y + 37)
            End With

            clwNew.View = View.LargeIcon
            clwNew.LargeImageList = ActiveMainform1.Har00001
            clwNew.BackColor = Color.FromArgb(64, 64, 64)
            clwNew.ForeColor = Color.White

            For Each str As ListViewItem In ToolHatchListView1.Items

                ' Items are cloned because a ListViewItem can belong to only one ListView at a
                ' time.
                Dim clwItem As ListViewItem = str.Clone()
                For Each str2 As ListViewItem.ListViewSubItem In str.SubItems

                    Dim lwItemSub As New ListViewItem.ListViewSubItem(clwItem, str2.Text, str2.ForeColor, str2.BackColor, str2.Font)
                    clwItem.SubItems.Add(lwItemSub)

                Next

                clwNew.Items.Add(clwItem)

            Next

        Else

            Dim colum = ToolHatchListViewPicture.Items.Count / 2
            dropform = New Form
            With dropform
                .FormBorderStyle = Windows.Forms.FormBorderStyle.None
                .Size = New System.Drawing.Size(ToolHatchListViewPicture.Bounds.Width, 400)
                .StartPosition = FormStartPosition.Manual
                .Location = New Point(ToolHatchListViewPicture.Bounds.Left + 4, TabHatch.Bounds.Top + TabHatch.Bounds.Height + 8)
            End With

            clwNew.View = View.LargeIcon
            clwNew.LargeImageList = ActiveMainform1.Har00002

            For Each str As ListViewItem In ToolHatchListViewPicture.Items

                Dim clwItem As ListViewItem = str.Clone()
                For Each str2 As ListViewItem.ListViewSubItem In str.SubItems

                    Dim lwItemSub As New ListViewItem.ListViewSubItem(clwItem, str2.Text, str2.ForeColor, str2.BackColor, str2.Font)
                    clwItem.SubItems.Add(lwItemSub)

                Next

                clwNew.Items.Add(clwItem)

            Next

        End If


        ' The lambda captures hatchCombo and clwNew. Setting the combo text can raise the pattern
        ' combo's change handler, which applies the pattern when _islemyapma is False.
        AddHandler clwNew.SelectedIndexChanged, Sub()
                                                    If clwNew.SelectedItems.Count > 0 Then
                                                        hatchCombo.Text = clwNew.SelectedItems(0).Text
                                                        ActiveDoc1.On = Me.ToolHatchHatchPattern.Text
                                                    End If
                                                End Sub
        AddHandler clwNew.Click, AddressOf orenMetod
        AddHandler clwNew.LostFocus, AddressOf orenMetodbirklikKapa


        clwNew.Dock = DockStyle.Fill
        dropform.Controls.Add(clwNew)
        ' Shown non-modally and owned by the main form, so it stays above it.
        dropform.Show(ActiveMainform1)
        clwNew.Focus()
    End Sub
    Private Sub orenMetod()
        dropform.Close()
    End Sub
    Private Sub orenMetodbirklikKapa()
        dropform.Close()
    End Sub

    ''' <summary>
    ''' Accepts either decimal separator: "2,5" becomes "2.5" and is parsed invariantly as 2.5.
    ''' Invalid text is ignored. Only UW is updated, and unlike the SelectedIndexChanged handler,
    ''' zero is kept here.
    ''' </summary>
    Private Sub ToolHatchHatchScale_TextChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchHatchScale.TextChanged
        If Not _islemyapma Then
            If ToolHatchHatchScale.Text <> "" Then
                Dim olcek As Double
                If Not ActiveDoc1 Is Nothing AndAlso Double.TryParse(Replace(ToolHatchHatchScale.Text, ",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, olcek) Then _
                ActiveDoc1.UW = olcek
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to the picture layout. The angle and scale controls are hidden, the separator
    ''' margin grows to 145 px, and GroupBox1 sits 15 px right of the picture list and 10 px above
    ''' its top.
    ''' </summary>
    Private Sub TarihceButton(ByVal s As Object, ByVal e As System.EventArgs)
        ToolHatchListView1.Visible = False
        ToolHatchLabelAngel.Visible = False
        ToolHatchLabelScale.Visible = False
        ToolHatchHatchAngle.Visible = False
        ToolHatchHatchScale.Visible = False
        ToolHatchSeparator4.Margin = New Padding(145, 0, 0, 0)

        ToolHatchListViewPicture.Location = New Point(325, 3)
        ToolHatchListViewPicture.Visible = True
        GroupBox1.Width = 140
        GroupBox1.Height = 70
        GroupBox1.Location = New Point(ToolHatchListViewPicture.Left + ToolHatchListViewPicture.Width + 15, ToolHatchListViewPicture.Top - 10)
        GroupBox1.Visible = True
    End Sub

    ''' <summary>
    ''' Restores the pattern layout that TarihceButton replaced.
    ''' </summary>
    Private Sub Etikettext(ByVal s As Object, ByVal e As System.EventArgs)

        ToolHatchListView1.Visible = True
        ToolHatchLabelAngel.Visible = True
        ToolHatchLabelScale.Visible = True
        ToolHatchHatchAngle.Visible = True
        ToolHatchHatchScale.Visible = True
        ToolHatchSeparator4.Margin = New Padding(5, 0, 0, 0)
        ToolHatchListViewPicture.Visible = False
        GroupBox1.Visible = False

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal s As Object, ByVal e As System.EventArgs)
        If ToolHatchListViewPicture.Visible Then


        End If

    End Sub
    ''' <summary>
    ''' Removes the hatch tab page and resets EX on the document.
    ''' </summary>
    Private Sub ToolStripButtonClose_Click(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolStripButtonClose.Click
        HatchTabPageRemove(TabHatch)
        ActiveDoc1.EX = 0
    End Sub
    ''' <summary>
    ''' Each caption comes from GetStr with a fixed key.
    ''' </summary>
    Sub LanguageSettings()
        ToolHatchButtonPick.Text = GetStr("mr")
        ToolHatchLabelAngel.Text = GetStr("Lu")
        ToolHatchLabelScale.Text = GetStr("KE")
        ToolHatchButtonCreate.Text = GetStr("KY")
        ToolStripButtonClose.Text = GetStr("LL")
    End Sub
    ''' <summary>
    ''' Same propagation as the list-view handler, but without a Try block. Both paths are skipped
    ''' while _islemyapma is True.
    ''' </summary>
    Private Sub ToolHatchHatchPattern_SelectedIndexChanged(ByVal s As Object, ByVal e As System.EventArgs) Handles ToolHatchHatchPattern.SelectedIndexChanged
        If Not _islemyapma Then
            If ActiveDoc1 IsNot Nothing Then
                ActiveDoc1.On = ToolHatchHatchPattern.Text
                If HatchSecimID <> 0 Then
                    ActiveDoc1.El("Or")
                Else
                    If Not TaslakHatch Is Nothing Then
                        TaslakHatch._PatternName = ActiveDoc1.On
                        ActiveDoc1.AF()
                        ActiveDoc1.Dp(False)
                        ActiveDoc1.EE()
                        ActiveDoc1.CO()
                    End If
                End If
            End If
        End If


    End Sub
    Private Sub ApplyHatchOnEnter(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Comparing with Nothing tests against the type's default value, so for a numeric
            ' HatchSecimID this equals the <> 0 checks elsewhere.
            If Not HatchSecimID = Nothing Then
                ActiveDoc1.El("Or")
            End If
        End If
    End Sub


    Private Sub ToolHatchHatchScale_GotFocus(ByVal s As Object, ByVal e As System.EventArgs)
        ActiveDoc1.El("RZ")
    End Sub

    ''' <summary>
    ''' Handles Enter in both the angle and scale boxes. In either case it re-reads
    ''' ToolHatchHatchAngle through Val and applies the angle.
    ''' </summary>
    Private Sub ToolHatchHatchAngle_KeyDown(ByVal s As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolHatchHatchAngle.KeyDown, ToolHatchHatchScale.KeyDown
        If e.KeyCode = Keys.Enter Then
            ActiveDoc1.Op = Val(Me.ToolHatchHatchAngle.Text)
            If _islemyapma Then Exit Sub
            If HatchSecimID <> 0 Then
                ActiveDoc1.El("Or")
            Else
                If Not TaslakHatch Is Nothing Then
                    TaslakHatch.HatchAngle = ActiveDoc1.Op
                    ActiveDoc1.AF()
                    ActiveDoc1.Dp(False)
                    ActiveDoc1.EE()
                    ActiveDoc1.CO()
                End If
            End If
        End If
    End Sub

    Private Sub ToolHatchListView1_MouseDown(ByVal s As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolHatchListView1.MouseDown

        ' The net effect leaves _islemyapma False, so the selection change caused by the click is
        ' propagated.
        _islemyapma = True
        _islemyapma = False
    End Sub

    ''' <summary>
    ''' The flag is set both through the property and directly on the field. Changes are not
    ''' propagated until a later step clears it.
    ''' </summary>
    Private Sub HatchTabForm_Load(ByVal s As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.islemyapma = True
        Me._islemyapma = True
    End Sub

    Public Property islemyapma() As Boolean
        Get
            Return _islemyapma
        End Get
        Set(ByVal value As Boolean)

            _islemyapma = value

        End Set
    End Property


    Private Sub ToolHatchButtonCreate_Click(sender As Object, e As EventArgs) Handles ToolHatchButtonCreate.Click

        ' With a selected hatch it sends El("Or"). Otherwise it sends El("Pt") then El("Xq") and
        ' clears HatchSecimID and TaslakHatch, so later edits no longer touch that preview.
        If Not HatchSecimID = Nothing Then
            ActiveDoc1.El("Or")
        Else
            ActiveDoc1.El("Pt")
            ActiveDoc1.El("Xq")
            HatchSecimID = Nothing
            TaslakHatch = Nothing
        End If

    End Sub
End Class
