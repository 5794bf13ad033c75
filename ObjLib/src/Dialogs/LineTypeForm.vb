''' <summary>
''' The line type list of the active document: choose the current line type, or load line types from a .lin file.
''' CizgiTipiStringSegmentEkle reads the pattern text that the native file and .lin files hold.
''' </summary>
Public Class LineTypeForm
    Inherits Form
    Private ReadOnly Liste As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}

    ''' <summary>
    ''' Adds to segments the elements of a line type pattern read from position start (1-based): numbers separated by
    ''' "," (a dash, a gap when negative, a dot when 0) and text elements ["text",STYLE,S=height,R=rotation,X=x,Y=y].
    ''' </summary>
    Public Shared Sub CizgiTipiStringSegmentEkle(ByVal pattern As String, ByVal start As Integer, ByVal segments As Collection)
        ' Mid is 1-based, so a start of 0 or less reads from the first character; a start past the
        ' end gives an empty string and adds no segments.
        Dim s As String = Mid(pattern, Math.Max(1, start)).Trim
        Dim i As Integer = 0
        Do While i < s.Length
            If s(i) = "["c Then
                ' An unclosed "[" takes the rest of the pattern as the text element, and the loop
                ' then ends.
                Dim son As Integer = s.IndexOf("]"c, i)
                If son < 0 Then son = s.Length
                ' Only the text between the brackets is passed on, e.g. ["GAS",STANDARD,S=.1]
                ' passes "GAS",STANDARD,S=.1.
                segments.Add(YaziElemani(s.Substring(i + 1, son - i - 1)))
                i = son + 1
            Else
                ' A number runs to the next comma, so ".5,-.25,0" gives three segments: 0.5, -0.25
                ' and 0.
                Dim son As Integer = s.IndexOf(","c, i)
                If son < 0 Then son = s.Length
                Dim sayi As String = s.Substring(i, son - i).Trim
                ' A leading comma gives an empty field here, and no segment is added for it.
                If sayi <> "" Then
                    Dim seg As New CizgiTipiSegType
                    seg.type = 0
                    ' Val reads with a period as the decimal separator and gives 0 for text that
                    ' does not start with a number, so such a field becomes a dot.
                    seg.Deger = Val(sayi)
                    segments.Add(seg)
                End If
                ' i is left on the comma so the loop below skips it.
                i = son
            End If
            ' Skips commas and spaces, so ", " and repeated commas between elements are stepped
            ' over.
            Do While i < s.Length AndAlso (s(i) = ","c OrElse s(i) = " "c)
                i += 1
            Loop
        Loop
    End Sub
    Private Shared Function YaziElemani(ByVal icerik As String) As CizgiTipiSegType
        Dim seg As New CizgiTipiSegType
        seg.type = 1
        ' A text element without an S= field keeps the height 1.
        seg.TextHeight = 1
        ' The text is taken only when two double quotes are found; with a single quote the whole
        ' content is read as fields.
        Dim q1 As Integer = icerik.IndexOf(""""c), q2 As Integer = If(q1 >= 0, icerik.IndexOf(""""c, q1 + 1), -1)
        Dim kalan As String = icerik
        If q2 > q1 Then
            seg.degerStr = icerik.Substring(q1 + 1, q2 - q1 - 1)
            kalan = icerik.Substring(q2 + 1)
        End If
        ' After the closing quote the rest starts with a comma, so the first field is empty and is
        ' skipped below.
        Dim alanlar As String() = kalan.Split(","c)
        For k As Integer = 0 To alanlar.Length - 1
            Dim a As String = alanlar(k).Trim
            If a = "" Then Continue For
            Dim esit As Integer = a.IndexOf("="c)
            ' A field without "=" names the text style; if several appear, the last one wins.
            If esit < 0 Then
                seg.TextStyle = YaziStili(a)
                Continue For
            End If
            Dim deger As Double = Val(a.Substring(esit + 1))
            ' Keys are trimmed and compared in upper case; "A" sets the rotation like "R", and
            ' other keys are ignored.
            Select Case a.Substring(0, esit).Trim.ToUpperInvariant
                Case "S" : seg.TextHeight = deger
                Case "R", "A" : seg.TextRotation = deger
                Case "X" : seg.TextOffsetX = deger
                Case "Y" : seg.TextOffsetY = deger
            End Select
        Next
        ' With no style field, the style named by Class1.StandartString is used.
        If seg.TextStyle Is Nothing Then seg.TextStyle = YaziStili(Class1.StandartString)
        Return seg
    End Function
    ''' <summary>The active document's text style of that name, or a style that only carries the name.</summary>
    Private Shared Function YaziStili(ByVal ad As String) As TextStylesInfo
        ' When the lookup fails or there is no document, a new style holding only the name is
        ' returned, and it is not added to the document.
        Try
            If ActiveDoc1 IsNot Nothing AndAlso ActiveDoc1.TextStyles.ContainsKey(ad) Then Return ActiveDoc1.TextStyles(ad)
        Catch ex As Exception
        End Try
        Dim st As New TextStylesInfo
        st.Name = ad
        Return st
    End Function

    Public Sub New()
        Text = "Linetype"
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        ClientSize = New Size(420, 300)
        Liste.Columns.Add("Name", 120)
        Liste.Columns.Add("Description", 150)
        Liste.Columns.Add("Pattern", 140)
        ' The panel flows right to left, so Cancel ends up at the right edge, then OK, then
        ' Load...
        Dim alt As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim iptal As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim tamam As New Button With {.Text = "OK"}
        Dim yukleDugme As New Button With {.Text = "Load..."}
        alt.Controls.AddRange(New Control() {iptal, tamam, yukleDugme})
        ' The list is added before the bottom panel so that the panel is docked first and the list
        ' fills only the space left above it.
        Controls.Add(Liste)
        Controls.Add(alt)
        AcceptButton = tamam
        CancelButton = iptal
        AddHandler tamam.Click, AddressOf Uygula
        AddHandler Liste.DoubleClick, AddressOf Uygula
        AddHandler iptal.Click, Sub() Close()
        AddHandler yukleDugme.Click, AddressOf Yukle
        ' The list is filled here and again after each load; the document's line types are not
        ' watched for later changes.
        Doldur()
    End Sub

    Private Sub Doldur()
        Liste.Items.Clear()
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim etkin As Object = Nothing
        ' If the active line type cannot be read, nothing is preselected.
        Try
            etkin = ActiveDoc1.activePage.ActiveLineType
        Catch ex As Exception
        End Try
        For Each lt As CizgiTipi In ActiveDoc1.LineTypesCollection
            Dim desen As New List(Of String)
            For Each seg As CizgiTipiSegType In lt.segments
                ' Numbers show up to three decimals in invariant form (-0.25 shows as "-0.25"),
                ' and text segments show their text in quotes.
                desen.Add(If(seg.type = 0, seg.Deger.ToString("0.###", Globalization.CultureInfo.InvariantCulture), """" & seg.degerStr & """"))
            Next
            Dim oge As New ListViewItem(New String() {lt.name, lt.description, String.Join(", ", desen)}) With {.Tag = lt}
            Liste.Items.Add(oge)
            ' The comparison is by reference, so only the document's own current object is
            ' preselected.
            If lt Is etkin Then oge.Selected = True
        Next
    End Sub

    ''' <summary>Reads a .lin file ("*NAME,description" then the pattern line "A,...") and adds the line types the document lacks.</summary>
    Private Sub Yukle(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Linetype files (*.lin)|*.lin|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim tipler As Collection = ActiveDoc1.LineTypesCollection
            Dim satirlar As String() = IO.File.ReadAllLines(dlg.FileName)
            ' The loop stops one line before the end because each header needs the pattern line
            ' that follows it; a header on the last line is ignored.
            For i As Integer = 0 To satirlar.Length - 2
                Dim baslik As String = satirlar(i).Trim
                If Not baslik.StartsWith("*") Then Continue For
                Dim virgul As Integer = baslik.IndexOf(","c)
                ' "*DASHED,Dashed __ __" gives the name "DASHED" and the description "Dashed __
                ' __".
                Dim ad As String = If(virgul < 0, baslik.Substring(1), baslik.Substring(1, virgul - 1)).Trim
                ' A name already in the collection is kept unchanged; within one file only the
                ' first header with that name is added.
                If ad = "" OrElse tipler.Contains(ad) Then Continue For
                Dim lt As New CizgiTipi
                lt.name = ad
                lt.description = If(virgul < 0, "", baslik.Substring(virgul + 1).Trim)
                lt.LineTypeScale = 1
                ' The line right after the header is always taken as the pattern.
                Dim desen As String = satirlar(i + 1).Trim
                If desen.StartsWith("A,", StringComparison.OrdinalIgnoreCase) Then desen = desen.Substring(2)
                CizgiTipiStringSegmentEkle(desen, 1, lt.segments)
                ' The length is the sum of absolute lengths, e.g. "A,.5,-.25" gives 0.75.
                For Each seg As CizgiTipiSegType In lt.segments
                    lt.Lenght += Math.Abs(seg.Deger)
                Next
                ' With 5 line types already present, the new one gets id 6.
                lt.id = tipler.Count + 1
                ' The line type is keyed by its name, so a later header with the same name in this
                ' file is skipped.
                tipler.Add(lt, ad)
            Next
        End Using
        Doldur()
    End Sub

    ''' <summary>The chosen line type becomes the active page's current one, shown on the properties panel.</summary>
    Private Sub Uygula(ByVal sender As Object, ByVal e As EventArgs)
        ' Without a selection nothing changes, but the form still closes with OK.
        If Liste.SelectedItems.Count > 0 AndAlso ActiveDoc1 IsNot Nothing Then
            ActiveDoc1.activePage.ActiveLineType = DirectCast(Liste.SelectedItems(0).Tag, CizgiTipi)
            If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLType, 3, Nothing, Nothing, Nothing, ActiveDoc1.activePage.ActiveLineType)
            ActiveDoc1.glControlPaint()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
