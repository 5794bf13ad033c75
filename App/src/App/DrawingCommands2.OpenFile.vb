Imports ObjLib
Imports App.Resources

Namespace App
    Partial Module DrawingCommands2
        ''' <summary>Opens a file by its extension, as the open dialog does (recent files, the start-up argument).</summary>
        Public Sub openFile(ByVal FileName As String)
            If FileName Is Nothing OrElse Not System.IO.File.Exists(FileName) Then
                MsgBox(FileName & StringTable.GetString1366)
                Exit Sub
            End If
            If IsFileAlreadyOpen(FileName) Then Exit Sub
            Select Case System.IO.Path.GetExtension(FileName).ToLower
                Case StringTable.GetString1359
                    If IsNewerVersion(FileName) Then
                        MsgBox(GeometryHelpers.GetStr(StringTable.GetString1360))
                    Else
                        ReadDrawing(FileName)
                    End If
                Case StringTable.GetString1361
                    LoadDrawingFile(FileName)
                Case StringTable.GetString1362, StringTable.GetString1363
                    ImportCadFile(FileName, False)
            End Select
            Application.UseWaitCursor = False
        End Sub

        ''' <summary>True when the file's header names a major version above the running one (the open dialog's check).</summary>
        Private Function IsNewerVersion(ByVal FileName As String) As Boolean
            Dim f As Integer = FreeFile()
            Dim open_, proje_ As Integer
            FileOpen(f, FileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            Try
                FileGet(f, open_, -1)
                Dim block(open_) As Byte
                FileGet(f, block)
                FileGet(f, proje_, -1)
                Dim project(proje_) As Byte
                FileGet(f, project)
                Dim fields() As String = Split(System.Text.Encoding.UTF8.GetString(project), StringTable.CachedString426)
                Return Val(My.Application.Info.Version.Major.ToString) < Val(fields(0))
            Finally
                FileClose(f)
            End Try
        End Function

        ''' <summary>Reads a native drawing into a new document window: ObjLib.SaveFileClass1.OpenFile fills it, then
        ''' the document is set up as after any open, shown, regenerated and zoomed to its extents.</summary>
        Public Sub ReadDrawing(ByVal projeadi As String)
            Try
                If IsFileAlreadyOpen(projeadi) Then Exit Sub
                Application.UseWaitCursor = True
                CreateNewDrawing(projeadi)
                Dim doc As AlnoRen.Form1 = RibbonSetup.MainForm
                doc.Show()
                Dim reader As New SaveFileClass1
                reader.OpenFile(projeadi, doc, My.Forms.MainForm.MainProgressBar)
                My.Forms.MainForm.NewDocAfterOpen(doc)
                doc.ProjeAdi = projeadi
                doc.Text = projeadi
                doc.Focus()
                doc.UpdateGlobalValues()
                doc.CizimListUpdate(0)
                doc.FileTabPageUpdate(True, False)
                ZoomHelper.ZoomToLayer(StringTable.BlankString)
                doc.DegisiklikVar = False
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                Application.UseWaitCursor = False
            End Try
        End Sub

        ''' <summary>Reads a native drawing that belongs to a power-line project: as ReadDrawing, keeping the file as the project path.</summary>
        Public Sub ReadProjectDrawing(ByVal projeadi As String)
            ReadDrawing(projeadi)
            If RibbonSetup.MainForm IsNot Nothing AndAlso RibbonSetup.MainForm.ProjeAdi = projeadi Then
                RibbonSetup.MainForm.EnhprojeDosyaYolu = projeadi
            End If
        End Sub
    End Module
End Namespace
