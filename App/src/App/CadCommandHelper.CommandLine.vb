' Drives the CAD command line: it highlights command words in the prompt box frmMain.CommandLine,
' parses the built-in command list into CommandRegistry, and feeds that list to the input box
' frmMain.CommandLineT as autocomplete entries. It also lays out the prompt and input boxes,
' extracts the word under a mouse point, and opens a read-only history window of past commands.
' HighlightedWords and CommandRegistry are shared module state. LoadSuggestions must run before
' anything reads CommandRegistry, and ResetCommandLine empties HighlightedWords. Option Compare
' Text makes the string "=" comparisons below case-insensitive.
Option Compare Text

Imports App.Resources

Namespace App
Partial Module CadCommandHelper


#Region "Properties"

    ''' <summary>
    ''' One parsed command from the built-in list, filled by AddSuggestion and stored in
    ''' CommandRegistry under its Name; only Replacement is offered to autocomplete.
    ''' </summary>
    Public Structure CommandEntry
        Public Replacement As String
        Public Name As String
        Public Description As String
    End Structure

#End Region

#Region "Methods"


    ''' <summary>
    ''' Takes the text between the two markers in Expression, splits it on a separator into words,
    ''' and highlights each word's last occurrence in the prompt box.
    ''' </summary>
    Public Sub HighlightCommands(ByVal Expression As String)
        Try
            If Expression.Contains(StringTable.CachedString662()) Then
                Dim s As String = Expression
                Dim st1 As Integer = s.IndexOf(StringTable.CachedString662())
                Dim st2 As Integer = s.IndexOf(StringTable.CachedString663())
                ' st1 is 0-based and Mid is 1-based, so Mid starts one character after the first
                ' marker. Example: first marker at index 5, second at 12, Mid(…, 7, 6) takes
                ' 0-based characters 6 to 11. If the second marker comes first, the length is
                ' negative, Mid throws, and the empty Catch ends the sub.
                Dim txt() As String = Split(Mid(Expression, st1 + 2, st2 - st1 - 1), StringTable.CachedString664())
                ' Rewrites the prompt box's own text so the separator becomes StringTable.Bt().
                ' This changes character positions before HighlightWord searches the box.
                frmMain.CommandLine.Text = frmMain.CommandLine.Text.Replace(StringTable.CachedString664(), StringTable.Bt())
                For i As Integer = 0 To txt.Count - 1
                    HighlightWord(Trim(txt(i)), Drawing.Color.Red, (FontStyle.Underline))
                Next i

            End If
        Catch ex As Exception
        End Try

    End Sub

    Public Sub HighlightWord(ByVal I As String, ByVal Renk As Drawing.Color, ByVal Font_ As FontStyle)
        frmMain.CommandLine.SuspendLayout()
        Try
            Dim Loc As Integer = frmMain.CommandLine.Find(I, RichTextBoxFinds.Reverse)

            ' HighlightedWords is keyed by the word itself, so a repeated word is stored once. It
            ' is stored even when the search below finds nothing.
            If Not HighlightedWords.Contains(I) Then
                HighlightedWords.Add(I, I)
            End If 'listeye eklenecek


            ' A leading digit widens the bold prefix to two characters. Example: for "12ab", "12"
            ' is bold and "ab" only gets the gray background.
            Dim LeftN As Integer = 1
            If IsNumeric(Left(I, 1)) Then
                LeftN = 2
            End If

            If Loc < 0 Then
                Exit Sub
            End If

            frmMain.CommandLine.SelectionStart = Loc
            frmMain.CommandLine.SelectionLength = LeftN
            frmMain.CommandLine.SelectionBackColor = Drawing.Color.FromArgb(210, 210, 210)
            frmMain.CommandLine.SelectionColor = Drawing.Color.FromArgb(20, 15, 255)
            frmMain.CommandLine.SelectionFont = New Drawing.Font(frmMain.CommandLine.SelectionFont.FontFamily, frmMain.CommandLine.SelectionFont.Size, Drawing.FontStyle.Bold)

            frmMain.CommandLine.SelectionStart = Loc + LeftN
            frmMain.CommandLine.SelectionLength = Len(I.Trim) - LeftN
            frmMain.CommandLine.SelectionBackColor = Drawing.Color.FromArgb(210, 210, 210)

            ' Collapses the selection at the end so typing continues after the prompt rather than
            ' replacing the styled word.
            frmMain.CommandLine.SelectionStart = frmMain.CommandLine.Text.Length
            frmMain.CommandLine.Focus()

        Catch ex As Exception
        End Try
        frmMain.CommandLine.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Scrolls the prompt box to the caret, forgets all highlighted words, and returns the caret
    ''' and focus to the end of the text.
    ''' </summary>
    Public Sub ResetCommandLine()

        frmMain.CommandLine.ScrollToCaret()

        HighlightedWords.Clear()
        frmMain.CommandLine.SelectionStart = frmMain.CommandLine.Text.Length
        frmMain.CommandLine.Focus()

    End Sub


    ''' <summary>
    ''' Rebuilds CommandRegistry from scratch out of the fixed command strings, then makes every
    ''' Replacement an autocomplete entry of the input box. The strings are added in this order;
    ''' each must parse in AddSuggestion.
    ''' </summary>
    Public Sub LoadSuggestions()
        CommandRegistry.Clear()

        Dim AllCommands As String
        AllCommands = StringTable.CachedString665()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString666()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString667()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString668()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString669()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString670()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString671()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString672()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString673()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString674()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString675()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString676()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString677()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString678()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString679()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString680()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString681()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString682()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString683()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString684()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString685()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString686()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString687()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString688()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString689()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString690()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString691()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString692()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString693()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString694()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString695()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString696()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString697()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString698()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString699()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString700()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString701()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString702()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString703()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString704()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString705()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString706()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString707()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.CachedString708()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.CachedString709()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString710()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString711()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString712()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString713()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString714()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString715()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString716()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString717()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString718()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString719()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString720()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString721()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString722()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString723()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString724()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString725()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString726()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString727()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString728()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString729()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString730()
        AddSuggestion(AllCommands)
        AllCommands = StringTable.GetString731()
        AddSuggestion(AllCommands)

        AllCommands = StringTable.GetString732()
        AddSuggestion(AllCommands)

        frmMain.CommandLineT.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        Dim BufferList As New AutoCompleteStringCollection()
        Dim AutocomPlete As String
        Dim f As New Font(StringTable.GetString733(), 9, FontStyle.Regular)


        ' CaretBlinkCount keeps the widest Replacement measured in the 9-point font. It is only
        ' ever raised here and never reset, so repeated loads can only keep or grow it.
        For Each entry As CommandEntry In CommandRegistry.Values
            AutocomPlete = entry.Replacement
            Dim size As Integer = TextRenderer.MeasureText(AutocomPlete, f).Width
            If size > CaretBlinkCount Then CaretBlinkCount = size
            BufferList.Add(AutocomPlete)
        Next

        With frmMain.CommandLineT
            .AutoCompleteMode = AutoCompleteMode.SuggestAppend
            ' CustomSource makes the input box suggest only the entries in BufferList.
            .AutoCompleteSource = AutoCompleteSource.CustomSource
            .AutoCompleteCustomSource = BufferList
        End With

    End Sub

    ''' <summary>
    ''' Parses one "Name: Replacement) Description" string. Example: "ABC: xyz) text" gives Name
    ''' "ABC", Replacement "xyz" (with every StringTable.GetString734() occurrence replaced by
    ''' StringTable.BJ()) and Description "text".
    ''' </summary>
    Private Sub AddSuggestion(ByVal AllCommands As String)
        Dim itemc As New CommandEntry

        ' Only the part after the first colon and before any second colon is read. A string with
        ' no colon makes tsplit(1) throw, and nothing here catches it.
        Dim tsplit() As String = AllCommands.Split(":")
        ' The description is only the text after the first ")" and before any second one. A string
        ' with no ")" makes ispl(1) throw.
        Dim ispl() As String = tsplit(1).Split(")")

        itemc.Name = tsplit(0).Trim
        itemc.Replacement = Replace(ispl(0), StringTable.GetString734(), StringTable.BJ()).Trim
        itemc.Description = ispl(1).Trim

        CommandRegistry.Add(itemc.Name, itemc)
    End Sub

    ''' <summary>
    ''' Sizes the prompt box to the measured width of its current text and puts the input box right
    ''' after it, so typed input starts where the prompt ends. Any layout exception is swallowed.
    ''' </summary>
    Public Sub LayoutCommandLine()
        Try

            frmMain.CommandLine.Height = frmMain.CommandLinePanel.Height - 4
            frmMain.CommandLineT.Multiline = False

            frmMain.CommandLine.Left = 2
            frmMain.CommandLine.Top = 4

            ' The width follows the text, so this must run again whenever the prompt text changes,
            ' or the input box will overlap or drift.
            frmMain.CommandLine.Width = TextRenderer.MeasureText(frmMain.CommandLine.Text, frmMain.CommandLine.Font).Width
            frmMain.CommandLineT.Multiline = False
            frmMain.CommandLineT.Top = 4
            frmMain.CommandLineT.Left = frmMain.CommandLine.Left + frmMain.CommandLine.Width

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reloads the command list, then shows, relabels, repaints and hides each of the three tooltip
    ''' forms in one pass, so all three end hidden with the same label.
    ''' </summary>
    Public Sub RefreshTooltips()
        LoadSuggestions()

        PrimaryToolTip.Show()
        SecondaryToolTip.Show()
        TertiaryToolTip.Show()

        PrimaryToolTip.Label1.Text = StringTable.GetString735()
        SecondaryToolTip.Label1.Text = StringTable.GetString735()
        TertiaryToolTip.Label1.Text = StringTable.GetString735()
        PrimaryToolTip.Invalidate()
        SecondaryToolTip.Invalidate()
        TertiaryToolTip.Invalidate()
        PrimaryToolTip.Hide()
        SecondaryToolTip.Hide()
        TertiaryToolTip.Hide()
    End Sub
    Public Sub MeasureCommandLineText()
        If Not RibbonSetup.MainForm Is Nothing Then
            Dim s As String = frmMain.CommandLine.Text
            Dim f As Font = frmMain.CommandLine.Font
            Dim sz As Drawing.Size = TextRenderer.MeasureText(s, f)
        End If
    End Sub

    ''' <summary>
    ''' Returns the delimited word at client point (x, y) of the prompt box, or StringTable.BJ()
    ''' when the point is on the first character or beyond the text width. When RibbonSetup.MainForm
    ''' is Nothing it reaches its end with no Return, so the caller receives Nothing.
    ''' </summary>
    Public Function GetWordAtPosition(ByVal x As Integer, ByVal y As Integer) As String
        If Not RibbonSetup.MainForm Is Nothing Then
            Dim locScreen As New Point
            locScreen.X = x
            locScreen.Y = y

            Dim sonuc As String = Nothing

            Dim ParamBaslangıc As Integer
            Dim ParamBitiş As Integer

            Dim s As String = frmMain.CommandLine.Text
            Dim f As Font = frmMain.CommandLine.Font
            Dim sz As Drawing.Size = TextRenderer.MeasureText(s, f)

            Dim strT As String
            Dim i As Integer
            Dim CharIndex As Integer

            With frmMain.CommandLine
                Dim l As Integer = Len(.Text)
                strT = .Text
                ' GetCharIndexFromPosition is 0-based while Mid below is 1-based. So Mid(strT,
                ' CharIndex, 1) reads the character just before the one under the point.
                CharIndex = frmMain.CommandLine.GetCharIndexFromPosition(locScreen)
                If CharIndex > 0 And locScreen.X < sz.Width Then

                    ' Scans left for the start: one past the nearest StringTable.Bt(),
                    ' CachedString662() or CachedString659() character, or position 1 if none is
                    ' found.
                    For i = CharIndex To 1 Step -1
                        Dim ch As String = Mid(strT, i, 1)
                        If ch = StringTable.Bt() Or ch = StringTable.CachedString662() Or ch = StringTable.CachedString659() Or i = 1 Then
                            If ch = StringTable.CachedString659() Or ch = StringTable.Bt() Or ch = StringTable.CachedString662() Then
                                ParamBaslangıc = i + 1
                            Else
                                ParamBaslangıc = i
                            End If
                            Exit For
                        End If
                    Next


                    ' Scans right for an exclusive end: one past the first Bt(), CachedString663()
                    ' or CachedString659() character, or one past the last character.
                    For i = CharIndex To l
                        If Mid(strT, i, 1) = StringTable.Bt() Or Mid(strT, i, 1) = StringTable.CachedString663() Or Mid(strT, i, 1) = StringTable.CachedString659() Or i = l Then
                            ParamBitiş = i + 1
                            Exit For
                        End If
                    Next

                    If ParamBitiş >= ParamBaslangıc And (ParamBitiş - 1) <= l Then
                        ' Example: a delimiter at 5 gives start 6, and one at 11 gives end 12.
                        ' Mid(…, 6, 6) takes positions 6 to 11, including the closing delimiter,
                        ' which the Replace calls then strip.
                        sonuc = Trim(Mid(strT, ParamBaslangıc, ParamBitiş - ParamBaslangıc))
                        sonuc = Trim(sonuc.Replace(StringTable.CachedString662(), StringTable.BJ()))
                        sonuc = Trim(sonuc.Replace(StringTable.CachedString663(), StringTable.BJ()))
                        sonuc = Trim(sonuc.Replace(StringTable.Bt(), StringTable.BJ()))
                        Return sonuc
                    End If

                End If
            End With
            Return StringTable.BJ()
        End If
    End Function

    ''' <summary>
    ''' Opens one history window at a time: _helpForm stays set while it is open, and the FormClosed
    ''' handler clears it so the next call builds a new one.
    ''' </summary>
    Public Sub ShowHistoryWindow()
        Try
            If Not _helpForm Is Nothing Then Exit Sub

            _helpForm = New Form
            _helpForm.ShowInTaskbar = False
            _helpForm.Text = StringTable.GetString736()
            _helpForm.FormBorderStyle = FormBorderStyle.SizableToolWindow

            _helpForm.Size = New Size(600, 250)

            _helpTextBox = New TextBox
            _helpTextBox.Size = New Size(600, 250)
            _helpTextBox.Font = New Font(StringTable.GetString737(), 9, FontStyle.Regular)

            _helpTextBox.Multiline = True
            _helpTextBox.Dock = DockStyle.Fill
            _helpForm.Controls.Add(_helpTextBox)

            Dim ilk As Integer = 1

            ' Estimates how many 15-pixel lines fit in the box, after 25 pixels of margin, and
            ' starts that many entries before the end. The "/" is floating division, rounded when
            ' stored. Example: 100 entries and height 250 give 100 - 225/15 = 85, so entries 85 to
            ' 100 are listed.
            ilk = RibbonSetup.MainForm.KomutCollection.Count - (_helpTextBox.Height - 25) / 15
            If ilk < 1 Then ilk = 1

            Dim TKText As String = StringTable.BJ()

            ' KomutCollection is read from 1 to Count. Entries are joined with
            ' StringTable.CachedString502() placed only between them.
            For i As Integer = ilk To RibbonSetup.MainForm.KomutCollection.Count
                If i > ilk Then
                    TKText = TKText & StringTable.CachedString502() & RibbonSetup.MainForm.KomutCollection(i)
                Else
                    TKText = RibbonSetup.MainForm.KomutCollection(i)
                End If
            Next

            _helpTextBox.Text = TKText
            _helpTextBox.ReadOnly = True
            ' HideCaret is only called on Win32NT platforms.
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then HideCaret(_helpTextBox.Handle)

            ' Anchors the window to a point in Button1's coordinate space. The Y offset of minus
            ' the panel height plus 32 minus the form height lifts the form's full height above
            ' the command line panel.
            Dim pos As Point = frmMain.Button1.PointToScreen(New Point(frmMain.DockingManager1.Bounds.Left + frmMain.DockingManager1.Bounds.Width - 6, -frmMain.CommandLinePanel.Height + 32 - _helpForm.Height))
            _helpForm.StartPosition = FormStartPosition.Manual
            _helpForm.Location = pos

            AddHandler _helpForm.FormClosed, Sub(sender As Object, args As FormClosedEventArgs)
                                                 Dim callback As CloseCallback = Sub() _helpForm = Nothing
                                                 callback.Invoke()
                                             End Sub
            ' The three tooltip timers are stopped and the tooltips hidden. Nothing here restarts
            ' the timers.
            PrimaryToolTip.Timer1.Enabled = False
            SecondaryToolTip.Timer1.Enabled = False
            TertiaryToolTip.Timer1.Enabled = False

            PrimaryToolTip.Hide()
            SecondaryToolTip.Hide()
            TertiaryToolTip.Hide()

            ' Showing with frmMain as owner keeps the window above the main form and closes it
            ' together with the main form.
            _helpForm.Show(frmMain)

        Catch ex As Exception

        End Try


    End Sub

#End Region

End Module
End Namespace
