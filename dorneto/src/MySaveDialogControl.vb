Imports System.IO
Imports App.Strings
Imports FileDialogExtenders
Imports ObjLib

Public Class MySaveDialogControl
    Private previewBitmap As Bitmap
    Friend previewImage As Image
    Private previewRotation As RotateFlipType
    Private isMouseUp As Boolean = True
    Private imageFormat As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Jpeg
    Private imageStream As MemoryStream

    Private sourceFileName As String

    Private isUpdating As Boolean

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Tries to guess the right file filter.
    ''' </summary>
    ''' <remarks>
    ''' That's only half of the work. Feel free to implement more
    ''' sophisticated filtering.
    ''' </remarks>
    Protected Overrides Sub OnPrepareMSDialog()
        MyBase.OnPrepareMSDialog()
        With Me.MSDialog
            .FilterIndex = GetFilterIndexFor(sourceFileName)
        End With


        ' The places bar is set only when the OS major version is below 6.
        If Environment.OSVersion.Version.Major < 6 Then
            FileDialogPlaces.SetPlaces(Me.MSDialog, 0, 4, 6, 2, 20)
        End If
        MyBase.FileDlgInitialDirectory =
            Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
    End Sub
    Public Sub New(originalfile As String, parent As IWin32Window)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        sourceFileName = originalfile

        ' Suppresses the ComboBox1 and ComboBox2 handlers so the initial selections don't
        ' overwrite the stored paper size, scale text or scale index. The radio button and check
        ' box handlers don't look at this flag and still run.
        isUpdating = True

        ' Only the first instance seeds the shared setting with A4. Later instances reuse the
        ' stored PageSettings, including the user's last choice. FirstOrDefault yields Nothing
        ' when the printer lists no A4 size.
        If ObjLib.Class1.DefaultPdfSetting Is Nothing Then


            PrintDocument1.DefaultPageSettings.PaperSize = PrintDocument1.PrinterSettings.PaperSizes.Cast(Of Printing.PaperSize)().Where(Function(size) size.RawKind = Printing.PaperKind.A4).FirstOrDefault()
            ObjLib.Class1.DefaultPdfSetting = PrintDocument1.DefaultPageSettings
        End If

        PageSetupDialog1.PageSettings = ObjLib.Class1.DefaultPdfSetting
        PrintDocument1.DefaultPageSettings = ObjLib.Class1.DefaultPdfSetting

        ComboBox1.Items.Clear()
        For Each i In PrintDocument1.PrinterSettings.PaperSizes
            Dim numSize As Printing.PaperSize = i
            ComboBox1.Items.Add(numSize.PaperName)

        Next
        ComboBox1.SelectedItem = PageSetupDialog1.PageSettings.PaperSize.PaperName

        If Not PageSetupDialog1.PageSettings.Landscape Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If


        If pdfclass.scaleFixtoPaper Then
            ComboBox2.Enabled = False
            CheckBoxFitToPaper.Checked = True
        Else
            ComboBox2.Enabled = True
            CheckBoxFitToPaper.Checked = False
        End If
        If pdfclass.ScaleOlcek = StringTable.GetString2() Or pdfclass.ScaleOlcek = StringTable.GetString3() Then
            ' GetString4 is item 0 of ComboBox2, so the text and the index are reset together.
            pdfclass.ScaleOlcek = StringTable.GetString4()
            pdfclass.ScaleComboIndex = 0
        End If
        ' Raises SelectedIndexChanged, which only refreshes Label13 while isUpdating is set. The
        ' stored index must be within -1 to 13, the range of the 14 designer items.
        ComboBox2.SelectedIndex = pdfclass.ScaleComboIndex


        ' -1 is treated as 0. Only 0 and 2 check a button; any other value leaves both unchecked.
        If pdfclass.ExtentMode = -1 Then pdfclass.ExtentMode = 0
        Select Case pdfclass.ExtentMode
            Case 0
                RadioButtonDisplay.Checked = True
            Case 2
                RadioButtonWindow.Checked = True
        End Select

        isUpdating = False

        Dim PageSizeWidth1 As Double = PageSetupDialog1.PageSettings.PaperSize.Width

        Dim PageSizeHeight1 As Double = PageSetupDialog1.PageSettings.PaperSize.Height
        ' PrintableArea is in hundredths of an inch, so a width of 827 gives 827 * 0.750000187 ≈
        ' 620.25. Button3_Click repeats this factor, so change both together.
        pdfclass.PageSizeWidth = PageSetupDialog1.PageSettings.PrintableArea.Width * 0.750000187
        pdfclass.PageSizeHeight = PageSetupDialog1.PageSettings.PrintableArea.Height * 0.750000187
    End Sub

    Private Sub MySaveDialogControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim str As String = ""
        If Me.DesignMode Then str = "True"
        SetPageSizeText()

    End Sub

    Private Function SetPageSizeText() As Boolean
        Try



            ' A single part is used as the scale as typed. Two parts are read as a ratio, so "1"
            ' and "4" give 0.25. More parts show a message and return False.
            Dim UserScale() As String = Split(ComboBox2.Text, StringTable.GetString5())
            Dim fraction As String = StringTable.GetString2()

            Select Case UserScale.Count
                Case 1
                    fraction = ComboBox2.Text
                Case 2
                    'Kullanıcı a:b olarak girmiş
                    fraction = CStr(Val(UserScale(0)) / Val(UserScale(1)))

                Case Else
                    MsgBox(ObjLib.Class1.GetStr(StringTable.GetString6()))
                    Return False
            End Select

            ' Double.Parse follows the current culture, so one separator string is swapped for
            ' another first. Any parse error lands in the Catch, returns False and leaves Label13
            ' unchanged.
            Me.Label13.Text = StringTable.GetString7() & Math.Round(Double.Parse(fraction.Replace(StringTable.GetString8(), StringTable.GetString9())), 2) & StringTable.GetString10()
        Catch
            Return False
        End Try

    End Function

    Private Sub MySaveDialogControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = MouseButtons.Left Then
            If TypeOf sender Is UpDownBase Then
                isMouseUp = False

            End If
        End If
    End Sub
    Private Sub MySaveDialogControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then

        End If
        isMouseUp = True
        SetPageSizeText()
    End Sub

    ''' <summary>
    ''' Finds the right filter index from filename extension.
    ''' </summary>
    ''' <param name="filename">Filename including extension.</param>
    ''' <returns>One-based filter index.</returns>
    Private Function GetFilterIndexFor(filename As String) As Integer
        ' If the extension is not in the filter, IndexOf gives -1 and Substring throws. A Nothing
        ' file name makes ToLower throw. Both cases show the error box and return 1. An empty
        ' extension matches at 0 and also yields 1.
        Try
            ' Retrieve extension from file name and convert to lower case. 
            Dim ext As String = Path.GetExtension(filename).ToLower()
            ' Find that extension in filter string.
            Dim i As Integer = Me.MSDialog.Filter.ToLower().IndexOf(ext)
            ' Each filter entry is a description|pattern pair, so the tokens before the first
            ' match, halved and plus one, give the one-based index. With "Text (*.txt)|*.txt|PDF
            ' (*.pdf)|*.pdf" and ".pdf", the text before the match splits into 3 tokens, and 3 \ 2
            ' + 1 = 2.
            Return Me.MSDialog.Filter.Substring(0, i).Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries).Length \ 2 + 1
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, StringTable.GetString11(), MessageBoxButtons.OK, MessageBoxIcon.[Error])
            Return 1
        End Try
    End Function

    Private Sub MySaveDialogControl_EventClosingDialog(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.EventClosingDialog
        ' Runs only when imageStream holds data. A failed write sets Cancel so the dialog stays
        ' open. Finally always releases both streams and clears imageStream, so a later close
        ' doesn't write again.
        If imageStream IsNot Nothing Then
            Dim stream As FileStream = Nothing

            Try
                stream = New FileStream(Me.MSDialog.FileName, FileMode.OpenOrCreate, FileAccess.Write)
                imageStream.WriteTo(stream)
                stream.Flush()
                stream.Close()
                e.Cancel = False
            Catch ex As Exception
                MessageBox.Show(Me, StringTable.GetString12() + ex.Message, StringTable.GetString13(), MessageBoxButtons.OK, MessageBoxIcon.[Error])
                e.Cancel = True
            Finally

                If stream IsNot Nothing Then
                    stream.Dispose()
                End If

                imageStream.Dispose()
                imageStream = Nothing
            End Try
        End If
    End Sub

    Private Sub ScaleInput_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SetPageSizeText()
    End Sub

    Private Sub MySaveDialogControl_Help(ByVal sender As System.Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        MessageBox.Show(StringTable.GetString14())
    End Sub

    Public Property PDFSayfa As Integer
        Get
            Return pdfPage
        End Get
        Set(value As Integer)
            pdfPage = value
        End Set
    End Property

    Private pdfPage As Integer

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PDFSayfa = 22
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Try

            ' The radio state is pushed into the defaults first, so the page setup dialog opens
            ' with the orientation shown on the panel.
            If Me.RadioButton1.Checked Then
                PrintDocument1.DefaultPageSettings.Landscape = False

            Else
                PrintDocument1.DefaultPageSettings.Landscape = True
            End If

            ObjLib.Class1.DefaultPdfSetting = PrintDocument1.DefaultPageSettings
            PageSetupDialog1.PageSettings = ObjLib.Class1.DefaultPdfSetting

            PageSetupDialog1.ShowDialog()
            Dim pr As Printing.PrintDocument = PageSetupDialog1.Document
            Dim PageSizeWidth1 As Double = PageSetupDialog1.PageSettings.PaperSize.Width

            Dim PageSizeHeight1 As Double = PageSetupDialog1.PageSettings.PaperSize.Height
            ' PageOri is 0 for portrait and 1 for landscape.
            pdfclass.PageOri = 0        ' Portrait Or Landscape
            If PageSetupDialog1.PageSettings.Landscape = True Then
                pdfclass.PageOri = 1        ' Portrait Or Landscape
            Else
                pdfclass.PageOri = 0        ' Portrait Or Landscape
            End If


            pdfclass.PageSizeWidth = PageSetupDialog1.PageSettings.PrintableArea.Width * 0.750000187
            pdfclass.PageSizeHeight = PageSetupDialog1.PageSettings.PrintableArea.Height * 0.750000187

            ObjLib.Class1.DefaultPdfSetting = PageSetupDialog1.PageSettings
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings

            ' Guards ComboBox1 so that selecting the new paper name doesn't run the paper lookup
            ' again.
            isUpdating = True
            ComboBox1.SelectedItem = PrintDocument1.DefaultPageSettings.PaperSize.PaperName
            If Not PrintDocument1.DefaultPageSettings.Landscape Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If
            isUpdating = False
        Catch ex As Exception

            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If isUpdating Then
            Exit Sub
        End If
        For Each i In PrintDocument1.PrinterSettings.PaperSizes
            Dim numSize As Printing.PaperSize = i
            ' If paper names are duplicated, the first matching size wins.
            If ComboBox1.SelectedItem = numSize.PaperName Then
                PrintDocument1.DefaultPageSettings.PaperSize = numSize
                Exit Sub
            End If
        Next
    End Sub

    Private Sub RadioButton1_MouseClick(sender As Object, e As MouseEventArgs) Handles RadioButton1.MouseClick
        Try

            If Me.RadioButton1.Checked Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            Else
                PrintDocument1.DefaultPageSettings.Landscape = True
            End If
            ObjLib.Class1.DefaultPdfSetting = PrintDocument1.DefaultPageSettings
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Both click handlers read RadioButton1, which is unchecked whenever RadioButton2 is checked.
    ''' Errors are ignored.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles RadioButton2.Click
        Try
            If Me.RadioButton1.Checked Then
                PrintDocument1.DefaultPageSettings.Landscape = False
            Else
                PrintDocument1.DefaultPageSettings.Landscape = True
            End If
            ObjLib.Class1.DefaultPdfSetting = PrintDocument1.DefaultPageSettings
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Centres the preview in Panel1 (80 x 71). A 32 x 48 box lands at (24, 12), because 71 / 2 -
    ''' 48 / 2 = 11.5 rounds to even 12 on conversion to Integer.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        'Yan Çizim 

        PictureBox1.Size = New Size(32, 48)


        PictureBox1.Location = New Point(Panel1.Width / 2 - PictureBox1.Width / 2, 0)


        'Dikey Çizim 
        PictureBox1.Location = New Point(Panel1.Width / 2 - PictureBox1.Width / 2, Panel1.Height / 2 - PictureBox1.Height / 2)

    End Sub

    ''' <summary>
    ''' A 48 x 32 box lands at (16, 20), because 19.5 rounds to even 20.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        'Yan Çizim 

        PictureBox1.Size = New Size(48, 32)


        'Dikey Çizim 
        PictureBox1.Location = New Point(Panel1.Width / 2 - PictureBox1.Width / 2, Panel1.Height / 2 - PictureBox1.Height / 2)
    End Sub

    Private Sub RadioButtonDisplay_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonDisplay.CheckedChanged
        If Me.RadioButtonDisplay.Checked Then
            Dim StartPt As ObjLib.Vector
            Dim EndPt As ObjLib.Vector
            Dim document As Object = pdfclass.Document1
            Dim args() As Object = {StartPt, EndPt}
            ' InvokeMember writes by-reference results back into args, so the vectors are read
            ' from the array rather than from StartPt and EndPt. pdfclass.Document1 must already
            ' be set, because checking RadioButtonDisplay in the constructor runs this handler.
            document.GetType().InvokeMember(StringTable.GetString67(), System.Reflection.BindingFlags.InvokeMethod, Nothing, document, args)
            StartPt = CType(args(0), ObjLib.Vector)
            EndPt = CType(args(1), ObjLib.Vector)
            pdfclass.StartPt = New ObjLib.Vector(StartPt.X, EndPt.Y, 0)
            pdfclass.ExtentMode = 0
        End If
    End Sub

    Private Sub CheckBoxForceAllColorToBlack_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxForceAllColorToBlack.CheckedChanged
        If Me.CheckBoxForceAllColorToBlack.Checked Then
            pdfclass.ForceColorBlack = True
        Else
            pdfclass.ForceColorBlack = False
        End If
    End Sub


    Private Sub CheckBoxScaleLineWeight_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxScaleLineWeight.CheckedChanged
        If Me.CheckBoxScaleLineWeight.Checked Then
            pdfclass.scaleLineweight = True
        Else
            pdfclass.scaleLineweight = False
        End If
    End Sub

    Private Sub CheckBoxFitToPaper_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxFitToPaper.CheckedChanged
        If Me.CheckBoxFitToPaper.Checked Then
            ComboBox2.Enabled = False

        Else
            ComboBox2.Enabled = True
        End If
        SetPageSizeText()


    End Sub
    Public Sub ButtonPick_Click(sender As Object, e As EventArgs) Handles ButtonPick.Click
        ' Reads the check box, which is also copied into scaleFixtoPaper below. A ratio
        ' like "1:50" becomes scalepage 0.02 only when fit to paper is off. Text without a ratio
        ' goes through the same separator swap as SetPageSizeText.
        If Me.CheckBoxFitToPaper.Checked = False Then
            If pdfclass.ScaleOlcek.Contains(StringTable.GetString5()) Then
                Dim Args() As String = pdfclass.ScaleOlcek.Split(":")
                pdfclass.scalepage = Args(0) / Args(1)
            Else
                pdfclass.scalepage = Double.Parse(pdfclass.ScaleOlcek.Replace(StringTable.GetString8(), StringTable.GetString9()))
            End If
        End If


        If Me.CheckBoxFitToPaper.Checked Then
            pdfclass.scaleFixtoPaper = True
        Else
            pdfclass.scaleFixtoPaper = False
        End If

        CallByName(ObjLib.Class1.ActiveDoc1, StringTable.GetString68(), CallType.Method, StringTable.GetString69())


        pdfclass.saveDialog.Dispose()
    End Sub

    Private Sub RadioButtonWindow_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonWindow.CheckedChanged

        If Me.RadioButtonWindow.Checked Then
            pdfclass.ExtentMode = 2
            ButtonPick.Visible = True
            ' Setting Checked in code raises CheckedChanged but not Click, so this toggles
            ' ComboBox2 without changing pdfclass.scaleFixtoPaper.
            CheckBoxFitToPaper.Checked = False
        Else
            ButtonPick.Visible = False
            CheckBoxFitToPaper.Checked = True

        End If


    End Sub

    Private Sub CheckBoxFitToPaper_Click(sender As Object, e As EventArgs) Handles CheckBoxFitToPaper.Click
        ' Only a user click reaches here. ButtonPick_Click copies the check box again before
        ' export.
        If CheckBoxFitToPaper.Checked Then
            pdfclass.scaleFixtoPaper = True
        Else
            pdfclass.scaleFixtoPaper = False
        End If
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Text equal to GetString2 is never stored. The label is refreshed either way.
        If isUpdating = False And ComboBox2.Text <> StringTable.GetString2() Then


            pdfclass.ScaleOlcek = ComboBox2.Text

            pdfclass.ScaleComboIndex = ComboBox2.SelectedIndex
        End If

        SetPageSizeText()

    End Sub
End Class
