' Runs the main form's status-bar toggles, file menu, recent-file list, tab handling and the
' placement of its floating windows. Each toggle handler flips one drawing flag on
' RibbonSetup.MainForm and swaps its button image, and the right-click handlers set context-menu
' check marks from the current state before showing the menu. Saving goes through saveFile, which
' keeps numbered backups of an existing .enh file, or through Saveas, which asks for a name and
' writes .enh or .dxf. Option Compare Text makes every string comparison here ignore case, so a
' chosen name ending in ".DXF" still matches ".dxf" and Tag tests against "" follow the same rule.
Option Compare Text

Imports System.IO
Imports ObjLib
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits Form



    ''' <summary>
    ''' Acts only on a right click; the left-click menu path calls the same routine with 1 instead
    ''' of 0.
    ''' </summary>
    Private Sub OnDrawingAidsMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If RibbonSetup.MainForm IsNot Nothing And e.Button = MouseButtons.Right Then
            showDrawingAids(0)
        End If
    End Sub

    ''' <summary>
    ''' A flag equal to 0 (False) is switched on and any other value is switched off, so the flag
    ''' alternates on each click. The button image is set to match the new state. Any exception is
    ''' swallowed, so a failure after the flag is set leaves the flag changed and the image as it
    ''' was.
    ''' </summary>
    Private Sub OnOrthoToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If (RibbonSetup.MainForm.ORTHO = 0) Then
                RibbonSetup.MainForm.ORTHO = True
                OrthoButton.Image = My.Resources.GetBitmap76()
            Else
                RibbonSetup.MainForm.ORTHO = False
                OrthoButton.Image = My.Resources.GetBitmap75()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same toggle pattern as the ortho button, applied to POLAR and the polar button image.
    ''' </summary>
    Private Sub OnPolarToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If (RibbonSetup.MainForm.POLAR = 0) Then
                RibbonSetup.MainForm.POLAR = True
                PolarButton.Image = My.Resources.GetBitmap89()
            Else
                RibbonSetup.MainForm.POLAR = False
                PolarButton.Image = My.Resources.GetBitmap88()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' All eight check marks are cleared first, so at most one is checked afterwards. The increment
    ''' angle is matched by exact Double equality, which works for the listed values because 22.5
    ''' and the whole numbers are exact in binary. Any other angle, such as 60, leaves every item
    ''' unchecked, and the menu still opens at the mouse position.
    ''' </summary>
    Private Sub OnPolarMenuMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If RibbonSetup.MainForm IsNot Nothing And e.Button = MouseButtons.Right Then
                GetMenuItem37().Checked = False
                GetMenuItem38().Checked = False
                GetMenuItem39().Checked = False
                GetFirstMenuItem().Checked = False
                GetSecondMenuItem2().Checked = False
                GetThirdMenuItem().Checked = False
                GetFourthMenuItem().Checked = False
                GetFifthMenuItem().Checked = False

                Dim Ang As Double
                Ang = RibbonSetup.MainForm.PolarIncrementAngle
                If Ang = 90 Then
                    GetMenuItem37().Checked = True
                ElseIf Ang = 45 Then
                    GetMenuItem38().Checked = True
                ElseIf Ang = 30 Then
                    GetMenuItem39().Checked = True
                ElseIf Ang = 22.5 Then
                    GetFirstMenuItem().Checked = True
                ElseIf Ang = 18 Then
                    GetSecondMenuItem2().Checked = True
                ElseIf Ang = 15 Then
                    GetThirdMenuItem().Checked = True
                ElseIf Ang = 10 Then
                    GetFourthMenuItem().Checked = True
                ElseIf Ang = 5 Then
                    GetFifthMenuItem().Checked = True

                End If
                GetContextMenu04().Show(Control.MousePosition)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same toggle pattern, applied to OSNAP and its tool button image.
    ''' </summary>
    Private Sub OnOsnapToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If (RibbonSetup.MainForm.OSNAP = 0) Then
                RibbonSetup.MainForm.OSNAP = True
                GetToolOSNAP().Image = My.Resources.GetBitmap78()
            Else
                RibbonSetup.MainForm.OSNAP = False
                GetToolOSNAP().Image = My.Resources.GetBitmap77()
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Same toggle pattern, applied to OTRACK and its button image.
    ''' </summary>
    Private Sub OnOtrackToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If (RibbonSetup.MainForm.OTRACK = 0) Then
                RibbonSetup.MainForm.OTRACK = True
                OtrackButton.Image = My.Resources.GetBitmap80()
            Else
                RibbonSetup.MainForm.OTRACK = False
                OtrackButton.Image = My.Resources.GetBitmap79()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same toggle pattern, applied to DYN and its button image.
    ''' </summary>
    Private Sub OnDynToggleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If (RibbonSetup.MainForm.DYN = 0) Then
                RibbonSetup.MainForm.DYN = True
                DynButton.Image = My.Resources.GetBitmap27()
            Else
                RibbonSetup.MainForm.DYN = False
                DynButton.Image = My.Resources.GetBitmap26()
            End If
        Catch ex As Exception

        End Try
    End Sub


    Public Sub ToolStripKoordinat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Menu-click counterpart of the right-click handler above; it passes 1 to showDrawingAids.
    ''' </summary>
    Private Sub OnDrawingAidsShowClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If RibbonSetup.MainForm IsNot Nothing Then
            showDrawingAids(1)

        End If
    End Sub


    ''' <summary>
    ''' Places the progress panel over the coordinate label, converting the label's position inside
    ''' the status strip into form coordinates by adding the strip's bounds. It is inset 2 px from
    ''' the left and 4 px from the top, and made 4 px narrower and 6 px shorter. Example: a label at
    ''' Left 100 with width 200 in a strip at Left 0 gives a panel at Left 102 with width 196. The
    ''' bar then fills the panel.
    ''' </summary>
    Public Sub panelProgressBarResize()
        PanelProgressBar.Top = StatusStrip.Bounds.Top + CoordinateLabel.Bounds.Top + 4
        PanelProgressBar.Left = StatusStrip.Bounds.Left + CoordinateLabel.Bounds.Left + 2
        PanelProgressBar.Width = CoordinateLabel.Width - 4
        PanelProgressBar.Height = CoordinateLabel.Height - 6
        MainProgressBar.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Rebuilds the five recent-file entries from stored settings. All five are hidden first, and
    ''' each is shown again only if its Tag still holds a path at the end. GetSetting returns "" for
    ''' a key that was never written, so an unused slot stays hidden.
    ''' </summary>
    Public Sub showHistoryFile()
        Try
            RecentFile1MenuItem.Visible = False
            RecentFile2MenuItem.Visible = False
            RecentFile3MenuItem.Visible = False
            GetFile4ToolStripMenuItem().Visible = False
            GetFile5ToolStripMenuItem().Visible = False
            Dim file As String
            file = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1430())
            ' Text shows only the file name, while Tag keeps the full path that the click handlers
            ' open.
            RecentFile1MenuItem.Text = System.IO.Path.GetFileName(file)
            RecentFile1MenuItem.Tag = file
            If RecentFile1MenuItem.Tag <> "" Then
                ' A stored path whose file no longer exists gets its Tag cleared, which hides the
                ' entry and makes its click handler do nothing.
                If System.IO.File.Exists(RecentFile1MenuItem.Tag) = False Then
                    RecentFile1MenuItem.Tag = ""
                End If
            End If
            file = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1429())
            RecentFile2MenuItem.Text = System.IO.Path.GetFileName(file)
            RecentFile2MenuItem.Tag = file
            If RecentFile2MenuItem.Tag <> "" Then
                If System.IO.File.Exists(RecentFile2MenuItem.Tag) = False Then
                    RecentFile2MenuItem.Tag = ""
                End If
            End If

            file = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1428())
            RecentFile3MenuItem.Text = System.IO.Path.GetFileName(file)
            RecentFile3MenuItem.Tag = file
            If RecentFile3MenuItem.Tag <> "" Then
                If System.IO.File.Exists(RecentFile3MenuItem.Tag) = False Then
                    RecentFile3MenuItem.Tag = ""
                End If
            End If
            file = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1427())
            GetFile4ToolStripMenuItem().Text = System.IO.Path.GetFileName(file)
            GetFile4ToolStripMenuItem().Tag = file
            If GetFile4ToolStripMenuItem().Tag <> "" Then
                If System.IO.File.Exists(GetFile4ToolStripMenuItem().Tag) = False Then
                    GetFile4ToolStripMenuItem().Tag = ""
                End If
            End If

            file = GetSetting(StringTable.GetString953(), StringTable.CachedString1425(), StringTable.CachedString1426())
            GetFile5ToolStripMenuItem().Text = System.IO.Path.GetFileName(file)
            GetFile5ToolStripMenuItem().Tag = file
            If GetFile5ToolStripMenuItem().Tag <> "" Then
                If System.IO.File.Exists(GetFile5ToolStripMenuItem().Tag) = False Then
                    GetFile5ToolStripMenuItem().Tag = ""
                End If
            End If
            If RecentFile1MenuItem.Tag <> "" Then
                RecentFile1MenuItem.Visible = True
            End If
            If RecentFile2MenuItem.Tag <> "" Then
                RecentFile2MenuItem.Visible = True
            End If
            If RecentFile3MenuItem.Tag <> "" Then
                RecentFile3MenuItem.Visible = True
            End If
            If GetFile4ToolStripMenuItem().Tag <> "" Then
                GetFile4ToolStripMenuItem().Visible = True
            End If
            If GetFile5ToolStripMenuItem().Tag <> "" Then
                GetFile5ToolStripMenuItem().Visible = True
            End If
            ' Reached only when every step above succeeded; an exception skips it and is
            ' swallowed.
            RibbonSetup.IsLocked = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Splits the decoded text on "|" and puts each part on its own line with vbCr, then adds a
    ''' second decoded line before showing an OK-only box.
    ''' </summary>
    Public Sub DemoMessage()
        Dim strs() As String = GeometryHelpers.GetStr("L|NEQCgk4OwkeHxMxGhIEbw==|hHxszLRY7Nws4OU04LBILIxwgKi4vLA8oHyA=|CScsIBknKBYvNDsgLSkRJyElHRAtICc6GDQ=").Split("|")
        Dim msg As String = ""
        For i = 0 To strs.Count - 1
            msg &= strs(i) & vbCr
        Next
        msg &= GeometryHelpers.GetStr("LSciPyIiH30rLzEmKH0jLC49NDEI|")
        MsgBox(msg, MsgBoxStyle.OkOnly, "alnoren 1.1 Demo")
    End Sub

    ''' <summary>
    ''' In demo mode nothing is written; only the notice is shown. Any selected profile is passed to
    ''' ENHObj.ENHProfilNoktaTedisiniBitir first, so the saved data does not carry it still open for
    ''' editing.
    ''' </summary>
    Public Sub saveFile(ByVal Document1 As Object, ByVal saveSelected As Boolean)
        If demomode = True Then
            Call DemoMessage()
            Exit Sub
        End If

        If RibbonSetup.MainForm.SecilenENHProfilObj IsNot Nothing Then
            ENHObj.ENHProfilNoktaTedisiniBitir()
        End If

        ' Calls, through late binding, the method whose name comes from the string table on the
        ' ClosedWithoutAsking value, and clears that value when the call returns True.
        If CallByName(Document1.ClosedWithoutAsking, StringTable.CachedString501(), CallType.Method, StringTable.GetString1361()) Then
            Document1.ClosedWithoutAsking = ""
        End If
        ' A document that has no .enh file name yet is sent to Save As instead.
        If System.IO.Path.GetExtension(Document1.FileName).ToLower = ".enh" Then
            Dim fix As String = System.IO.Path.GetExtension(Document1.FileName)
            If System.IO.File.Exists(Document1.FileName) = True Then
                ' Backups are made only when the setting is nonzero and the file is already on
                ' disk. A first save of a new path makes none.
                If RibbonSetup.GlobalSettings.File_Safety_CreateBackupEverySave <> 0 Then

                    ' Drops the last four characters, the ".enh" extension. Example:
                    ' "C:\a\plan.enh" becomes "C:\a\plan", and with a backup extension ".bak" the
                    ' backup is "C:\a\plan.bak".
                    Dim fixedname As String = Strings.Left(Document1.FileName, Document1.FileName.ToString.Length - 4)
                    ' An existing backup is moved to a numbered name before the new backup is
                    ' made, so older backups are not overwritten.
                    If System.IO.File.Exists(fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention) = True Then
                        ' The number starts from the text after the first "$" in the backup path.
                        ' Empty text, or a path with no "$", counts as 1, so the first numbered
                        ' copy tries 2. Text that is not a number goes through Val as 0 and becomes 1.
                        Dim bakno As String = (fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention).Split("$").ElementAtOrDefault(1)
                        If bakno = "" Then bakno = "1"
                        bakno = CStr(Val(bakno) + 1)
                        ' Counts up until a name is free. Example: with plan.bak and plan.bak2
                        ' present, the first try is 2, which is taken, then 3 is free, so plan.bak
                        ' becomes plan.bak3.
                        Do While True
                            If System.IO.File.Exists(fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention & bakno) = False Then
                                Exit Do
                            Else
                                bakno = CStr(Val(bakno) + 1)
                            End If
                        Loop
                        System.IO.File.Copy(fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention, fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention & bakno)
                        System.IO.File.Delete(fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention)
                    End If
                    ' The backup without a number always holds the file as it was just before this
                    ' save.
                    System.IO.File.Copy(Document1.FileName, fixedname & RibbonSetup.GlobalSettings.File_Safety_BackupExtention)
                End If
            End If
            'File Save Shape
            Dim newfilesave As New SaveFileClass1
            If System.IO.Path.GetExtension(Document1.FileName).ToLower = ".enh" Then
                newfilesave.SaveFile(Document1.FileName, Document1, "", False)

            End If
            newfilesave = Nothing

            ' Marks the document as unchanged and puts its full path on the selected drawing tab.
            Document1.Change = False
            TabDrawingForms.SelectedTab.Text = Document1.FileName
        Else
            Call Saveas(Document1, False)
        End If
    End Sub
    ''' <summary>
    ''' When saveSelected is True, the file is written but the document keeps its old name, tag and
    ''' change flag. The same demo-mode block and profile finishing as in saveFile run before the
    ''' dialog opens.
    ''' </summary>
    Public Sub Saveas(ByVal Document1 As Object, ByVal saveSelected As Boolean)
        If demomode = True Then
            Call DemoMessage()
            Exit Sub
        End If
        If RibbonSetup.MainForm.SecilenENHProfilObj IsNot Nothing Then
            ENHObj.ENHProfilNoktaTedisiniBitir()
        End If
        Dim par As New SaveFileDialog
        par.InitialDirectory = System.IO.Directory.GetCurrentDirectory
        par.Filter = "Dxf File (2004)(*.dxf)|*.dxf|Eski Enh File (*.enh)|*.enh||"
        If System.IO.Path.GetExtension(Document1.FileName).ToLower = ".enh" Then
            par.Filter = "Dxf File (2004)(*.dxf)|*.dxf|Eski Enh File (*.enh)|*.enh||"
        End If

        If par.ShowDialog(Me) = DialogResult.OK Then
            ' The dialog starts in the current directory, so moving it to the chosen folder makes
            ' the next Save As open there.
            System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(par.FileName))
            Dim file As String = par.FileName
            ' Only the typed or completed file name decides the format; the filter the user picked
            ' is not read. A name ending in neither .enh nor .dxf writes nothing.
            If LCase(Strings.Right(file, 4)) = ".enh" Then
                ' When overwriting, the old file is kept as one "<name>.enh.bak" copy, replacing
                ' any older one. Unlike saveFile, there are no numbered backups.
                If System.IO.File.Exists(file) = True Then
                    If System.IO.File.Exists(file & ".bak") = True Then
                        System.IO.File.Delete(file & ".bak")
                    End If
                    System.IO.File.Copy(file, file & ".bak")
                End If
                'File Save Shape
                Dim newfilesave As New SaveFileClass1
                newfilesave.SaveFile(file, Document1, "", saveSelected)
                If saveSelected = False Then
                    Document1.FileName = file
                    Document1.Tag = file
                    Document1.Change = False

                    TabDrawingForms.SelectedTab.Text = file
                End If
            ElseIf Strings.Right(file, 4) = ".dxf" Then
                Document1.dxffsakla(file, 0, 0)
            End If
        End If
    End Sub
    Public Sub closeform()
        Close()
    End Sub

    ''' <summary>
    ''' Each of these menu handlers passes the click straight to one command in DrawingCommands2 or
    ''' to the print preview.
    ''' </summary>
    Private Sub OnOpenTemplateClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call DrawingCommands2.CreateNewDrawing("")
    End Sub
    Private Sub OnRecentListClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call DrawingCommands2.OpenDrawingWithCheck()
    End Sub
    ''' <summary>
    ''' Both save entries pass RibbonSetup.MainForm as the document, so they act on whatever object
    ''' that property holds.
    ''' </summary>
    Private Sub OnSaveClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call saveFile(RibbonSetup.MainForm, False)
    End Sub
    Private Sub OnSaveAsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call Saveas(RibbonSetup.MainForm, False)
    End Sub
    Private Sub OnRecentListRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call DrawingCommands2.ImportFile(True)
    End Sub
    Private Sub OnPrintClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call DrawingCommands2.ShowDemoNotice()
    End Sub
    Private Sub OnPrintPreviewClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call printprevshow()
    End Sub

    ''' <summary>
    ''' Tag was set by showHistoryFile and cleared there for missing files, so an empty Tag means
    ''' there is nothing to open.
    ''' </summary>
    Private Sub OnRecentFile1Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RecentFile1MenuItem.Tag <> "" Then
            Call DrawingCommands2.openFile(RecentFile1MenuItem.Tag)
        End If
    End Sub
    Private Sub OnRecentFile2Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RecentFile2MenuItem.Tag <> "" Then
            Call DrawingCommands2.openFile(RecentFile2MenuItem.Tag)
        End If
    End Sub
    Private Sub OnRecentFile3Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RecentFile3MenuItem.Tag <> "" Then
            Call DrawingCommands2.openFile(RecentFile3MenuItem.Tag)
        End If
    End Sub
    Private Sub OnRecentFile4Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetFile4ToolStripMenuItem().Tag <> "" Then
            Call DrawingCommands2.openFile(GetFile4ToolStripMenuItem().Tag)
        End If
    End Sub
    Private Sub OnRecentFile5Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If GetFile5ToolStripMenuItem().Tag <> "" Then
            Call DrawingCommands2.openFile(GetFile5ToolStripMenuItem().Tag)
        End If
    End Sub

    Private Sub OnExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        closeform()
    End Sub

    ''' <summary>
    ''' Starts the command whose name comes from the string table, through the same entry point as
    ''' the toolbar items.
    ''' </summary>
    Private Sub OnHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call CadCommandHelper.StartCommand(StringTable.CachedString386())
    End Sub

    ''' <summary>
    ''' A fresh box is created on each click and kept in GeometryHelpers.AboutBox1, then shown
    ''' modally. Errors are swallowed.
    ''' </summary>
    Private Sub OnAboutClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            GeometryHelpers.AboutBox1 = New AboutBox1
            GeometryHelpers.AboutBox1.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These four handlers run ClipboardActions cut, copy, a refresh with argument 0, and paste, in
    ''' that order of declaration.
    ''' </summary>
    Private Sub OnZoomAllClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ClipboardActions.CutSelection()
    End Sub
    Private Sub OnZoomWindowClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ClipboardActions.CopySelection()
    End Sub
    Private Sub OnZoomOneClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ClipboardActions.doc_Refresh(0)
    End Sub
    Private Sub OnZoomExtentsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ClipboardActions.PasteSelection()
    End Sub


    ''' <summary>
    ''' Tab 0 works as a file-menu button. When it becomes selected while the cursor is near the
    ''' form's top-left corner, the recent list is refreshed, the selection moves to tab 1 and the
    ''' file menu opens. The vertical limit is 28 px larger when maximized, and 20 otherwise.
    ''' Example: a normal window at (0,0) with the cursor at (40,60) gives 60 &lt; 70, so the menu
    ''' opens at (15,85).
    ''' </summary>
    Private Sub OnTabDrawingFormsSelecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles MainTabControl.Selected
        Dim mpos As System.Drawing.Point
        mpos = Cursor.Position
        Dim heightdiff As Integer = 28
        If Me.WindowState <> FormWindowState.Maximized Then
            heightdiff = 20
        End If
        If e.TabPageIndex = 0 And mpos.X < 83 + Me.Left And mpos.Y < 50 + Me.Top + heightdiff Then
            showHistoryFile()
            MainTabControl.SelectedTab = MainTabControl.TabPages(1)

            If Me.WindowState = FormWindowState.Maximized Then
                MainFileContextMenu.Show(New Point(Me.Left + 2, Me.Top + 53))
            Else
                MainFileContextMenu.Show(New Point(Me.Left + 15, Me.Top + 50 + 35))
            End If

        End If
        vstabselected()
    End Sub
    ''' <summary>
    ''' Keeps tab 0 from staying selected. When the drawing tab is active, any open profile edit is
    ''' finished before the control points of all profiles are shown again.
    ''' </summary>
    Public Sub vstabselected()
        If MainTabControl.SelectedIndex = 0 Then
            MainTabControl.SelectedTab = MainTabControl.TabPages(1)
        End If
        If MainTabControl.SelectedTab.Name = "TabDrawingFormsTab" Then
            ENHObj.ENHProfilNoktaTedisiniBitir()
            ENHObj.TempENHProfilLabelsClose = False
            ENHObj.showALLENHProfilesCtrlPoint()
        End If
    End Sub

    ''' <summary>
    ''' The clicked item's Tag is used as the command name; an item without a Tag passes Nothing to
    ''' StartCommand.
    ''' </summary>
    Private Sub OnToolStripItemClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Call CadCommandHelper.StartCommand(e.ClickedItem.Tag)
        Exit Sub

    End Sub
    Private Sub OnToolStripMenuItemClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Call CadCommandHelper.StartCommand(e.ClickedItem.Tag)
        Exit Sub

    End Sub


    ''' <summary>
    ''' Moves keyboard focus off the drawing area to the status strip.
    ''' </summary>
    Private Sub OnFocusPanelClick(ByVal sender As Object, ByVal e As System.EventArgs)
        StatusStrip.Focus()
    End Sub

    ''' <summary>
    ''' Wired to the add-vertex item; starts a polyline grip edit.
    ''' </summary>
    Private Sub OnNavigationCommandClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddVertexToolStripMenuItem.Click
        DrawingCommands.BeginPolylineGripEdit()
    End Sub

    ''' <summary>
    ''' Wired to the remove-vertex item; commits the polyline grip edit.
    ''' </summary>
    Private Sub OnZoomClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveVertexToolStripMenuItem.Click
        DrawingCommands.CommitPolylineGripEdit()
    End Sub

    ''' <summary>
    ''' All eleven check marks are cleared and then set from OSNAP_MODES. Unlike the polar menu,
    ''' several modes can be checked at once.
    ''' </summary>
    Private Sub OnOsnapMenuMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If RibbonSetup.MainForm IsNot Nothing And e.Button = MouseButtons.Right Then
            EndPointMenuItem.Checked = False
            MidpointMenuItem.Checked = False
            CenterMenuItem.Checked = False
            NodeMenuItem.Checked = False
            QuadrantMenuItem.Checked = False
            IntersectionMenuItem.Checked = False
            ExtensionMenuItem.Checked = False
            GetInsertionToolStripMenuItem().Checked = False
            PerpendicularMenuItem.Checked = False
            GetTangentToolStripMenuItem().Checked = False
            NearestMenuItem.Checked = False

            Dim m As ObjSnaps = RibbonSetup.MainForm.OSNAP_MODES
            If m.Endpoint Then EndPointMenuItem.Checked = True
            If m.Midpoint Then MidpointMenuItem.Checked = True
            If m.Center Then CenterMenuItem.Checked = True
            If m.Node Then NodeMenuItem.Checked = True
            If m.Quadrant Then QuadrantMenuItem.Checked = True
            If m.Intersection Then IntersectionMenuItem.Checked = True
            If m.Extension Then ExtensionMenuItem.Checked = True
            If m.Insertion Then GetInsertionToolStripMenuItem().Checked = True
            If m.Perpendicular Then PerpendicularMenuItem.Checked = True
            If m.Tangent Then GetTangentToolStripMenuItem().Checked = True
            If m.Nearest Then NearestMenuItem.Checked = True

            ' Opens the menu above and slightly left of the cursor. Example: a cursor at (500,900)
            ' with a 300 px menu puts its corner at (470,595).
            OsnapContextMenu.Show(New Point(Cursor.Position.X - 30, _
      Cursor.Position.Y - OsnapContextMenu.Height - 5))
        End If

    End Sub

    ''' <summary>
    ''' Changing the active document re-places the floating navigator and track bar forms.
    ''' </summary>
    Private Sub OnFormResizeForNavigation(ByVal sender As Object, ByVal e As System.EventArgs) Handles dockPanel.ActiveContentChanged


        navigasyonResize()

    End Sub

    Private Sub OnPanControlClick(ByVal sender As Object, ByVal e As System.EventArgs)
        pancontrol()
    End Sub

    Private Sub OnSizeChangedNavigation(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        navigasyonResize()
    End Sub
    ''' <summary>
    ''' The navigator sits 220 px below the form's top and 50 px left of its right edge. Example:
    ''' Left 100 and Width 1200 give Left 1250. The track bar has a fixed 171 x 25 size, and its
    ''' offsets depend on whether the window is maximized.
    ''' </summary>
    Public Sub navigasyonResize()
        Try
            My.Forms.NavigatorForm.Top = Me.Top + 220
            My.Forms.NavigatorForm.Left = Me.Left + Me.Width - 50
            My.Forms.TrackBarForm.Size = New Size(171, 25)
            If Me.WindowState = FormWindowState.Maximized Then
                My.Forms.TrackBarForm.Top = Me.Top + 6
                My.Forms.TrackBarForm.Left = Me.Left + 30
            Else
                My.Forms.TrackBarForm.Top = Me.Top + 1
                My.Forms.TrackBarForm.Left = Me.Left + 35
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The map flag and the virtual pan are read before the resize and written back afterwards, so
    ''' the values in place before ResizeDocuments are the ones left after it. The starting panel is
    ''' made to cover the document area, 2 px wider and 6 px taller.
    ''' </summary>
    Private Sub OnMapObjVisibilityClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dockPanel.RegionChanged, dockPanel.Layout
        Try
            Dim mapisopen As Boolean = False
            If RibbonSetup.MainForm IsNot Nothing Then
                mapisopen = RibbonSetup.MainForm.activePage.activeViewPort.MapObjVar
            End If
            Dim tempVirtualPan As Vector
            If RibbonSetup.MainForm IsNot Nothing Then
                tempVirtualPan = RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan
            End If
            navigasyonResize()
            ResizeDocuments()

            GetStartingPanel().Left = dockPanel.DocumentWindowBounds.Left
            GetStartingPanel().Top = dockPanel.Top
            GetStartingPanel().Width = dockPanel.DocumentWindowBounds.Width + 2
            GetStartingPanel().Height = dockPanel.DocumentWindowBounds.Height + 6
            If RibbonSetup.MainForm IsNot Nothing Then
                RibbonSetup.MainForm.activePage.activeViewPort.MapObjVar = mapisopen

                If mapisopen Then
                    ' The double negation reduces to epsg_code = 4326 or epsg_code = 0.
                    If Not (Not (RibbonSetup.MainForm.epsg_code = 4326) And RibbonSetup.MainForm.epsg_code <> 0) Then
                        If MapObj IsNot Nothing Then
                            Dim panx As Double = RibbonSetup.MainForm.panx
                        End If

                    End If

                    ' The drawing list is updated and painted before the background image is
                    ' saved, so the saved image matches the repainted view.
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()

                    RibbonSetup.MainForm.savebackgroundimage()
                End If
            End If
            If RibbonSetup.MainForm IsNot Nothing Then
                ' The pan is restored on both the active viewport and viewport 0.
                RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan = tempVirtualPan
                RibbonSetup.MainForm.activePage.ViewPort(0).VirtualPan = tempVirtualPan
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Takes the world point under the centre of the active GL control as the new mouse point
    ''' before refreshing. Example: an 800 x 600 control picks the point at pixel (400,300).
    ''' </summary>
    Private Sub OnCenterViewClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If RibbonSetup.MainForm IsNot Nothing Then
            RibbonSetup.MainForm.newMousePt = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width / 2, RibbonSetup.MainForm.ActiveGlControl.Height / 2, RibbonSetup.MainForm.activePage.activeViewPort)
            Call ClipboardActions.doc_Refresh(0)

        End If
    End Sub


    Private Sub OnZoomPreviousClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ClipboardActions.doc_Refresh(1)
    End Sub

    Private Sub OnToolCommandClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call CadCommandHelper.StartCommand(StringTable.CachedString405())
    End Sub

    ''' <summary>
    ''' Same recentering, done only while _hasFocus is False, that is while the pointer is not
    ''' counted as over the panel.
    ''' </summary>
    Private Sub OnCenterViewIdleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If RibbonSetup.MainForm IsNot Nothing AndAlso _hasFocus = False Then
            RibbonSetup.MainForm.newMousePt = CanvasDrawing.PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width / 2, RibbonSetup.MainForm.ActiveGlControl.Height / 2, RibbonSetup.MainForm.activePage.activeViewPort)
            Call ClipboardActions.doc_Refresh(0)
        End If
    End Sub

    Private Sub OnPointerEnterPanel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _hasFocus = True

    End Sub

    Private Sub OnPointerLeavePanel(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _hasFocus = False

    End Sub

    ''' <summary>
    ''' The leftmost 20 px of the panel count as outside it. Moving there clears _hasFocus, which
    ''' lets the idle recentering above run again.
    ''' </summary>
    Private Sub OnPanelMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _hasFocus = False
        If e.X > 20 Then
            _hasFocus = True
        End If

    End Sub
End Class
End Namespace
