''' <summary>
''' A form that edits the text string, style, height and rotation stored in ActiveDoc1.TaslakText.
''' On load it lists the document's text styles plus one extra GetStr("519") entry. It also fills
''' the height and rotation lists with the current value first, then preset values, and sets the
''' label captions. The OK button or Enter runs yaziok, which validates the input, sends a command,
''' copies the control values into TaslakText and the public fields, sends a style command and
''' closes. The form paints its own gradient background, and dragging Label1 moves the window.
''' </summary>
Public Class FontEdit

    Public TextStyle As String = StyleDef

    ' Yazı Tipi Açısı ve Boyutu
    Public TextFontAngle As Double = 0
    ''' <summary>
    ''' Read only by updateDegerler. yaziok writes the height to TaslakText.FontSize, not to this
    ''' field.
    ''' </summary>
    Public TextFontHeight As Double = 12
    Public textinsertPt As Vector

    'Annotative Check
    Public FontEditCheckHeight1 As Boolean = False
    Public FontEditCheckRotation1 As Boolean = False

    ''' <summary>
    ''' Captured when the form is created. yaziok writes the edited string, style and size through
    ''' this field.
    ''' </summary>
    Public TaslakText As TextObj = ActiveDoc1.TaslakText

    Public FontEdit3D As Boolean

    Private Const EM_GETRECT As Integer = 178
    Private Const EM_SETRECT As Integer = 179
    ''' <summary>
    ''' WM_NCLBUTTONDOWN with HT_CAPTION (2) is the pair Label1_MouseDown sends to start a window
    ''' drag.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = 161
    Private Const WM_NCLBUTTONUP As Integer = 162
    Private Const HTBORDER As Integer = 18
    Private Const HTBOTTOM As Integer = 15
    Private Const HTBOTTOMLEFT As Integer = 16
    Private Const HTBOTTOMRIGHT As Integer = 17
    Private Const HTCAPTION As Integer = 2
    Private Const HTLEFT As Integer = 10
    Private Const HTRIGHT As Integer = 11
    Private Const HTTOP As Integer = 12
    Private Const HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14
    Public Const HT_CAPTION As Integer = 2

    ''' <summary>
    ''' Same field order as the Win32 RECT. It is passed ByRef because SendMessage declares its
    ''' lParam as Rect.
    ''' </summary>
    Public Structure Rect
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure


    Public Declare Function ReleaseCapture Lib "user32.dll" () As Boolean

    ''' <summary>
    ''' Because lParam is declared as a Rect, callers must pass one even for messages that ignore
    ''' it. Label1_MouseDown passes an empty one.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" ( _
    ByVal hWnd As IntPtr, _
    ByVal Msg As Integer, _
    ByVal wParam As IntPtr, _
    ByRef lParam As Rect) As Integer


    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        yaziok()
    End Sub

    Sub yaziok()
        ' Text equal to StyleDef (after trimming) or to the GetStr("522") placeholder counts as
        ' empty. The placeholder is put back and the form stays open.
        If FontEditText.Text.Trim = StyleDef Or FontEditText.Text = GetStr("522") Then
            FontEditText.Text = GetStr("522")
            Exit Sub
        End If

        Dim yaziBoyu As Double
        ' A height that does not parse, such as "12pt", makes the method return silently before
        ' anything is changed. The height is still read here even when its box is disabled.
        If Not Double.TryParse(FontEditHeight.Text, yaziBoyu) Then Exit Sub

        ActiveDoc1.SendCommandSzkc("GstlIşınla" & Chr(13))

        TextStyle = FontEditTextStyle.SelectedItem

        ' Val never fails, unlike the height check: "45abc" gives 45 and "abc" gives 0.
        TextFontAngle = Val(FontEditRotation.Text)
        textinsertPt = New Vector(0, 0, 0)

        'Annotative
        FontEditCheckHeight1 = FontEditCheckHeight.Checked
        FontEditCheckRotation1 = FontEditCheckRotation.Checked

        FontEdit3D = FontEditCheck3D.Checked

        TaslakText.TextStyle = ActiveDoc1.TextStyles(TextStyle)

        TaslakText.textStr = FontEditText.Text
        TaslakText.FontSize = yaziBoyu

        ' The list's Text becomes the document's active style name just before the style command
        ' is sent.
        ActiveDoc1.ActiveTextStyleName = FontEditTextStyle.Text
        ActiveDoc1.SendCommandSzkc("_TxtStyle" & Chr(13))

        ' Reached only when both checks above pass, so rejected input leaves the form open.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Pushes the stored height and angle back into the combo boxes through implicit conversion to
    ''' text.
    ''' </summary>
    Sub updateDegerler()
        FontEditHeight.Text = TextFontHeight
        FontEditRotation.Text = TextFontAngle

    End Sub

    Private Sub FontEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If any step fails, it is skipped and loading continues with the next one.
        On Error Resume Next

        FontEditTextStyle.Items.Clear()
        For Each TextSt In ActiveDoc1.TextStyles.Values
            FontEditTextStyle.Items.Add(TextSt.name)
        Next

        FontEditText.Focus()
        ' Added after all styles, so it is always the last item. Choosing it opens the style
        ' editor (see the selection handler).
        FontEditTextStyle.Items.Add(GetStr("519"))
        If ActiveDoc1.ActiveTextStyleName = StyleDef Then ActiveDoc1.ActiveTextStyleName = "Standard"
        FontEditTextStyle.Text = ActiveDoc1.ActiveTextStyleName
        FontEditText.Text = TaslakText.textStr
        If FontEditText.Text = StyleDef Then FontEditText.Text = "522"

        ' A size of 0 is replaced with 12 before it is shown.
        If TaslakText.FontSize = 0 Then TaslakText.FontSize = 12

        FontEditHeight.Items.Clear()
        ' Item 0 is the current size rounded to two places (12.345 shows as 12.35). Items 1 to 30
        ' and 40 to 100 in steps of 10 follow, and index 0 is selected.
        FontEditHeight.Items.Add(Math.Round(TaslakText.FontSize, 2))
        For i As Integer = 1 To 30
            FontEditHeight.Items.Add(i)
        Next
        For i As Integer = 40 To 100 Step 10
            FontEditHeight.Items.Add(i)
        Next
        FontEditHeight.SelectedIndex = 0

        FontEditRotation.Items.Clear()
        FontEditRotation.Items.Add(Math.Round(TextFontAngle, 2))

        ' Adds 0, 90, 180, 270 and 360 after the current angle, which stays at index 0.
        For i As Integer = 0 To 360 Step 90
            FontEditRotation.Items.Add(i)
        Next
        FontEditRotation.SelectedIndex = 0

        'Annotative Text
        FontEditCheckHeight.Checked = FontEditCheckHeight1
        FontEditCheckRotation.Checked = FontEditCheckRotation1

        'localization
        LabelTextStyle.Text = GetStr("524")
        LabelHeight.Text = GetStr("525")
        LabelRottaion.Text = GetStr("526")
        FontEditCheckHeight.Text = GetStr("520")
        FontEditCheckRotation.Text = GetStr("520")


        Me.Text = GetStr("521")
        ' Runs last, so the text box always opens showing the placeholder, whatever
        ' TaslakText.textStr holds. Focusing the box clears it.
        FontEditText.Text = GetStr("522")

    End Sub

    ''' <summary>
    ''' Choosing a real style copies its FontSize into the height box. Choosing the extra entry
    ''' opens the editor and then rebuilds the list. Setting SelectedIndex to Count - 1 selects the
    ''' last style, which sits just before the extra entry. That selection fires this handler again,
    ''' which then fills the height. Any exception is ignored.
    ''' </summary>
    Private Sub FontEditTextStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontEditTextStyle.SelectedIndexChanged
        Try
            If FontEditTextStyle.Text <> GetStr("519") Then
                Dim TextStyle As TextStylesInfo = ActiveDoc1.TextStyles.Item(FontEditTextStyle.SelectedItem)
                FontEditHeight.Text = TextStyle.FontSize
            Else

                TextStyleEditor.ShowEditor()

                FontEditTextStyle.Items.Clear()
                For Each TextSt In ActiveDoc1.TextStyles.Values
                    FontEditTextStyle.Items.Add(TextSt.name)
                Next
                FontEditTextStyle.Items.Add(GetStr("519"))
                FontEditTextStyle.SelectedIndex = ActiveDoc1.TextStyles.Count - 1
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Disabling only blocks editing. yaziok still parses whatever the height box holds.
    ''' </summary>
    Private Sub FontEditCheckHeight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontEditCheckHeight.CheckedChanged
        If FontEditCheckHeight.Checked = True Then
            FontEditHeight.Enabled = False
        Else
            FontEditHeight.Enabled = True
        End If
    End Sub
    Private Sub FontEditCheckRotation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FontEditCheckRotation.CheckedChanged
        If FontEditCheckRotation.Checked = True Then
            FontEditRotation.Enabled = False
        Else
            FontEditRotation.Enabled = True
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    Private Sub FontEditText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FontEditText.KeyDown
        ' Enter is ignored while the box is empty.
        If Len(FontEditText.Text) > 0 And e.KeyCode = Windows.Forms.Keys.Enter Then yaziok()
    End Sub

    ''' <summary>
    ''' On focus the placeholder is swapped for StyleDef, and yaziok rejects StyleDef as empty.
    ''' </summary>
    Private Sub FontEditText_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontEditText.Enter
        If FontEditText.Text = GetStr("522") Then
            FontEditText.Text = StyleDef
        End If
    End Sub

    Private Sub FontEdit_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        ' Vertical gradient over the full form height, from dark gray at the top to lighter gray
        ' at the bottom. The brush is disposed after filling.
        Dim Fırca As New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), _
                                                                New Point(0, Me.Height), _
                                                                Color.FromArgb(255, 88, 88, 88), _
                                                                Color.FromArgb(255, 155, 155, 155))
        e.Graphics.FillRectangle(Fırca, 0, 0, Me.Width, Me.Height)
        Fırca.Dispose()
    End Sub


    Private Sub Label1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown
        ' Releasing the mouse capture and posting a caption hit makes Windows treat the press as a
        ' title-bar drag, so dragging Label1 moves the form.
        ReleaseCapture()
        Dim r As New Rect
        SendMessage(Handle, WM_NCLBUTTONDOWN, HT_CAPTION, r)
    End Sub


    Private Sub Label1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Label1.Paint
        Dim Brush As System.Drawing.Drawing2D.LinearGradientBrush
        Brush = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Label1.Width, Label1.Height), Color.FromArgb(255, 70, 70, 70), Color.FromArgb(255, 80, 80, 80), _
      Drawing2D.LinearGradientMode.Vertical)

        e.Graphics.Clear(Color.FromArgb(255, 90, 90, 90))
        e.Graphics.FillRectangle(Brush, 0, 0, Label1.Width, Label1.Height)

        Brush.Dispose()

        Dim Aile As New FontFamily(popupFontAyar)
        Dim FontFamilyEsya As New Font(Aile, 8, FontStyle.Regular)

        ' Draws the form's own Text, set from GetStr("521") on load, not the label's text, at
        ' (1,1) in an 8-point font taken from popupFontAyar.
        e.Graphics.DrawString(Text, FontFamilyEsya, Brushes.White, New Point(1, 1))
        FontFamilyEsya.Dispose()
        Aile.Dispose()

    End Sub

    Private Sub FontEditHeight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontEditHeight.SelectedIndexChanged
    End Sub
End Class
