' Opens, imports and creates drawing documents as MDI children of the main form. The open commands
' show a file dialog, reject files whose window is already open, and dispatch by extension. One
' format has its binary header version-checked before reading, one goes through LoadDrawingFile,
' and two go through ImportCadFile, which may run an external converter before handing off to
' LoadDrawingCore, where a reader loaded by reflection fills the drawing. CreateNewDrawing builds
' the child form and makes it RibbonSetup.MainForm, the current drawing every later step reads and
' writes; ApplyDrawingDefaults then resets its page, layer, units and viewport, and
' DocumentCounter is shared by all loaders to give new windows titles not already in use. Option
' Compare Text makes every string comparison in the module case-insensitive, including extension
' and window-title matches.
Option Compare Text

Imports System.IO
Imports ObjLib
Imports Tao.OpenGl
Imports System.Runtime.InteropServices
Imports App.Resources

Namespace App
Partial Module DrawingCommands2

    Public PendingCount As Integer
    Public LoadedCount As Integer
    ''' <summary>
    ''' Running counter used to number new drawing windows. CreateNewDrawing, LoadDrawingFile and
    ''' LoadDrawingCore each increment it, and keep incrementing while an MDI child already carries
    ''' the candidate title, so it only grows and each drawing's ID is taken from it.
    ''' </summary>
    Public DocumentCounter As Integer

    ''' <summary>
    ''' Lets the user pick a drawing, remembers the chosen filter, refuses files already open and
    ''' opens the file according to its lowercased extension. It matches OpenDrawing step for step
    ''' except that the version-checked format is read with ReadDrawing instead of
    ''' ReadProjectDrawing, so changes to the dialog or dispatch usually need making in both.
    ''' </summary>
    Public Sub OpenDrawingWithCheck()
        ' The wait cursor is set for the whole command; each exit below, including the rethrow
        ' path, clears it again.
        Application.UseWaitCursor = True
        Dim openfile1 As New System.Windows.Forms.OpenFileDialog
        openfile1.RestoreDirectory = False
        ' With no current drawing the default filter is used whatever the product name; otherwise
        ' the product name picks between the two filter strings.
        If RibbonSetup.MainForm Is Nothing Then
            openfile1.Filter = StringTable.GetString1355
        Else
            Select Case My.Application.Info.ProductName
                Case StringTable.GetString904, StringTable.GetString838
                    openfile1.Filter = StringTable.GetString1356
                Case Else
                    openfile1.Filter = StringTable.GetString1355
            End Select
        End If
        ' The last filter index is kept in the user settings with a default of 0 and is converted
        ' implicitly from text to the integer FilterIndex. It is written back only after the user
        ' confirms, so cancelling keeps the previous choice.
        Dim filterSettingString As String = GetSetting(StringTable.GetString953, StringTable.GetString1357, StringTable.GetString1358, 0)
        openfile1.FilterIndex = filterSettingString
        Dim open_ As Integer
        Dim proje_ As Integer
        If openfile1.ShowDialog(My.Forms.MainForm) = Windows.Forms.DialogResult.OK Then
            ' IsFileAlreadyOpen shows its own message, so this only restores the cursor and
            ' leaves.
            If IsFileAlreadyOpen(openfile1.FileName) Then
                Application.UseWaitCursor = False : Exit Sub
            End If
            Dim ext As String = System.IO.Path.GetExtension(openfile1.FileName).ToLower
            SaveSetting(StringTable.GetString953, StringTable.GetString1357, StringTable.GetString1358, openfile1.FilterIndex)
            ' ImportFile and AttachExternalReference start their dialogs in the current directory,
            ' so they open in the folder of the last file picked here.
            System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(openfile1.FileName))
            Select Case ext
                ' This format stores two length-prefixed blocks: an Integer, a byte array, another
                ' Integer, another byte array. Only the second block is used; the first is read to
                ' move the file position past it.
                Case StringTable.GetString1359
                    Dim version As String = My.Application.Info.Version.ToString
                    ' FreeFile returns the next unused file number for the FileOpen family of
                    ' functions.
                    Dim yeniouta As Integer = FreeFile()

                    FileOpen(yeniouta, openfile1.FileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    Dim binraydata2() As Byte
                    Try
                        FileGet(yeniouta, open_, -1)
                        ' The stored Integer is used as the array's upper bound, so one more byte
                        ' than its value is read: a stored 9 gives a 10-byte array.
                        Dim binraydata(open_) As Byte
                        FileGet(yeniouta, binraydata)

                        FileGet(yeniouta, proje_, -1)
                        ReDim binraydata2(proje_)
                        FileGet(yeniouta, binraydata2)
                    Catch
                        FileClose(yeniouta)
                        Application.UseWaitCursor = False
                        Throw
                    End Try

                    ' FileClose with no argument closes every file opened through FileOpen,
                    ' including the one above.
                    FileClose()
                    ' The second block is decoded as UTF-8 and split on the separator string, and
                    ' its first field is compared as a major version. Val turns that field into a
                    ' number, so with the application at major 3 a field of 4 is refused with a
                    ' message while 3 or 2 is opened; text that Val cannot read becomes 0 and
                    ' passes.
                    Dim project_data As String = System.Text.Encoding.UTF8.GetString(binraydata2)
                    Dim splited() As String = Split(project_data, StringTable.CachedString426)
                    If Val(My.Application.Info.Version.Major.ToString) < Val(splited(0)) Then
                        MsgBox(GeometryHelpers.GetStr(StringTable.GetString1360))
                        Application.UseWaitCursor = False
                        openfile1 = Nothing
                        Exit Sub
                    Else
                        ReadDrawing(openfile1.FileName)
                    End If
                ' The remaining extensions need no header check. Both CAD extensions go to
                ' ImportCadFile with is_enhextref False, and ImportCadFile itself decides whether
                ' the external converter runs first.
                Case StringTable.GetString1361
                    LoadDrawingFile(openfile1.FileName)
                Case StringTable.GetString1362
                    ImportCadFile(openfile1.FileName, False)
                Case StringTable.GetString1363
                    ImportCadFile(openfile1.FileName, False)
            End Select
        End If
        Application.UseWaitCursor = False
        openfile1 = Nothing
    End Sub
    ''' <summary>
    ''' Same dialog, stored filter, duplicate check and dispatch as OpenDrawingWithCheck; the only
    ''' difference is that a file passing the version check is read with ReadProjectDrawing.
    ''' </summary>
    Public Sub OpenDrawing()
        Application.UseWaitCursor = True
        Dim openfile1 As New System.Windows.Forms.OpenFileDialog
        openfile1.RestoreDirectory = False
        If RibbonSetup.MainForm Is Nothing Then
            openfile1.Filter = StringTable.GetString1355
        Else
            Select Case My.Application.Info.ProductName
                Case StringTable.GetString904, StringTable.GetString838
                    openfile1.Filter = StringTable.GetString1356
                Case Else
                    openfile1.Filter = StringTable.GetString1355
            End Select
        End If
        Dim filterSettingString As String = GetSetting(StringTable.GetString953, StringTable.GetString1357, StringTable.GetString1358, 0)
        openfile1.FilterIndex = filterSettingString
        Dim open_ As Integer
        Dim proje_ As Integer
        If openfile1.ShowDialog(My.Forms.MainForm) = Windows.Forms.DialogResult.OK Then
            If IsFileAlreadyOpen(openfile1.FileName) Then
                Application.UseWaitCursor = False : Exit Sub
            End If
            Dim ext As String = System.IO.Path.GetExtension(openfile1.FileName).ToLower
            SaveSetting(StringTable.GetString953, StringTable.GetString1357, StringTable.GetString1358, openfile1.FilterIndex)
            System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(openfile1.FileName))
            Select Case ext
                Case StringTable.GetString1359
                    Dim version As String = My.Application.Info.Version.ToString
                    Dim yeniouta As Integer = FreeFile()

                    FileOpen(yeniouta, openfile1.FileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                    Dim binraydata2() As Byte
                    Try
                        FileGet(yeniouta, open_, -1)
                        Dim binraydata(open_) As Byte
                        FileGet(yeniouta, binraydata)

                        FileGet(yeniouta, proje_, -1)
                        ReDim binraydata2(proje_)
                        FileGet(yeniouta, binraydata2)
                    Catch
                        FileClose(yeniouta)
                        Application.UseWaitCursor = False
                        Throw
                    End Try

                    FileClose()
                    Dim project_data As String = System.Text.Encoding.UTF8.GetString(binraydata2)
                    Dim splited() As String = Split(project_data, StringTable.CachedString426)
                    ' Same version gate as in OpenDrawingWithCheck: a file whose first header
                    ' field exceeds the application's major version is refused.
                    If Val(My.Application.Info.Version.Major.ToString) < Val(splited(0)) Then
                        MsgBox(GeometryHelpers.GetStr(StringTable.GetString1360))
                        Application.UseWaitCursor = False
                        openfile1 = Nothing
                        Exit Sub
                    Else
                        ReadProjectDrawing(openfile1.FileName)
                    End If
                Case StringTable.GetString1361
                    LoadDrawingFile(openfile1.FileName)
                Case StringTable.GetString1362
                    ImportCadFile(openfile1.FileName, False)
                Case StringTable.GetString1363
                    ImportCadFile(openfile1.FileName, False)
            End Select
        End If
        Application.UseWaitCursor = False
        openfile1 = Nothing
    End Sub
    ''' <summary>
    ''' Picks a CAD file and passes the caller's external-reference flag through to ImportCadFile.
    ''' AndAlso means the duplicate check, and its message, only happen after the user clicks OK.
    ''' Cursor.Current is used here instead of Application.UseWaitCursor, so only the cursor shape
    ''' changes during the import.
    ''' </summary>
    Public Sub ImportFile(ByVal is_enhexternalref As Boolean)
        Dim openfile1 As New System.Windows.Forms.OpenFileDialog
        openfile1.InitialDirectory = System.IO.Directory.GetCurrentDirectory
        openfile1.Filter = StringTable.GetString1364
        If openfile1.ShowDialog(My.Forms.MainForm) = Windows.Forms.DialogResult.OK AndAlso Not IsFileAlreadyOpen(openfile1.FileName) Then
            System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(openfile1.FileName))
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ImportCadFile(openfile1.FileName, is_enhexternalref)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        openfile1 = Nothing
    End Sub
    ''' <summary>
    ''' Picks a CAD file with the same filter as ImportFile and hands it to the current drawing's
    ''' dxffac_externalreference, passing that drawing's epsg_code for both code arguments.
    ''' RibbonSetup.MainForm must be set, since its members are read without a null check.
    ''' </summary>
    Public Sub AttachExternalReference()
        Dim openfile1 As New System.Windows.Forms.OpenFileDialog
        openfile1.InitialDirectory = System.IO.Directory.GetCurrentDirectory
        openfile1.Filter = StringTable.GetString1364
        If openfile1.ShowDialog(My.Forms.MainForm) = Windows.Forms.DialogResult.OK AndAlso Not IsFileAlreadyOpen(openfile1.FileName) Then
            System.IO.Directory.SetCurrentDirectory(System.IO.Path.GetDirectoryName(openfile1.FileName))
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            RibbonSetup.MainForm.dxffac_externalreference(openfile1.FileName, RibbonSetup.MainForm.epsg_code, RibbonSetup.MainForm.epsg_code)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        openfile1 = Nothing
    End Sub
    ''' <summary>
    ''' Shows the main form's demo message when demo mode is on and does nothing otherwise.
    ''' </summary>
    Public Sub ShowDemoNotice()
        If My.Forms.MainForm.demomode = True Then
            My.Forms.MainForm.DemoMessage()
        End If
    End Sub
    ''' <summary>
    ''' Returns True, after showing a message, when any MDI child's title equals the full path, the
    ''' bare file name with GetString1359 appended, or the full path with its extension removed and
    ''' GetString1359 appended. For C:\work\site.abc the three candidates are that path, site
    ''' followed by GetString1359, and C:\work\site followed by GetString1359.
    ''' </summary>
    Public Function IsFileAlreadyOpen(ByVal filename As String) As Boolean
        Dim projename As String = System.IO.Path.GetFileNameWithoutExtension(filename) & StringTable.GetString1359
        Dim ext As String = System.IO.Path.GetExtension(filename)
        ' Replace removes every case-insensitive occurrence of the extension text, not only the
        ' final one: with extension .b, C:\a.b\x.b becomes C:\a\x.
        Dim raw_projename As String = Replace(filename, ext, StringTable.BlankString, , , CompareMethod.Text) & StringTable.GetString1359
        For Each child As System.Windows.Forms.Form In My.Forms.MainForm.MdiChildren
            If child.Text = filename Or child.Text = projename Or child.Text = raw_projename Then
                ' The first matching child ends the search; callers treat True as a reason to
                ' abort their open or import.
                MsgBox(GeometryHelpers.GetStr(StringTable.GetString1365))
                Return True
            End If
        Next child
        Return False
    End Function
    ''' <summary>
    ''' Opens a project file into a fresh drawing window: creates the drawing, resets defaults, runs
    ''' the profile and project steps on the ENH object, resets defaults again, gives the window a
    ''' unique title, then redraws dimension arrows, regenerates entities and reloads image
    ''' textures. Any exception anywhere is reported in a message box and the method returns with
    ''' whatever state it had reached.
    ''' </summary>
    Public Sub LoadDrawingFile(ByVal projeadi As String)
        Try
            If IsFileAlreadyOpen(projeadi) Then Exit Sub
            ' A missing file is reported with its path and nothing is created.
            If Not System.IO.File.Exists(projeadi) Then
                MsgBox(projeadi & StringTable.GetString1366)
                Exit Sub
            End If
            Dim filename As String = System.IO.Path.GetFileName(projeadi)
            Dim dirname As String = System.IO.Path.GetDirectoryName(projeadi)
            ' CreateNewDrawing makes the new window RibbonSetup.MainForm, so every following
            ' RibbonSetup.MainForm reference addresses the drawing being loaded.
            CreateNewDrawing(projeadi)
            RibbonSetup.MainForm = RibbonSetup.MainForm
            Application.UseWaitCursor = True
            ' Defaults are applied here and again after the ENH steps, so page, layer, units and
            ' viewport are reset both before and after the project content is brought in.
            ApplyDrawingDefaults(projeadi, RibbonSetup.MainForm)
            ' Because the field is cleared just before the test, the branch always runs: the
            ' profile view is shown with arguments 2 and 4 and enhBitirGonder is called.
            RibbonSetup.MainForm.SecilenENHProfilObj = Nothing
            If RibbonSetup.MainForm.SecilenENHProfilObj Is Nothing Then
                My.Forms.MainForm.ENHObj.showenhprofile(2, 4)
                RibbonSetup.MainForm.enhBitirGonder()
            End If
            ' These three ENH calls run in this order on the main form's ENH object, with the
            ' selected path passed to SaveENHProject.
            My.Forms.MainForm.ENHObj.CloseEnh()
            My.Forms.MainForm.ENHObj.SaveENHProject(projeadi)
            My.Forms.MainForm.ENHObj.addexternalreferences()

            ' The coordinate code and virtual pan are captured now and restored after
            ' regeneration, so the later defaults and redraw steps cannot leave them changed.
            Dim tempepgs As Integer = RibbonSetup.MainForm.epsg_code
            Dim temppan As Vector = RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan
            ' These override what CreateNewDrawing set: point style 2, grid off and object snap
            ' on.
            RibbonSetup.MainForm.PointStyle = 2
            RibbonSetup.MainForm.GRID = False
            RibbonSetup.MainForm.OSNAP = True
            ApplyDrawingDefaults(projeadi, RibbonSetup.MainForm)

            ' Finds the first counter value whose title (base name, separator, counter) no MDI
            ' child uses. The scan restarts after each bump: with the counter at 4 after
            ' incrementing and a child already titled site, separator, 4, the counter moves to 5
            ' and all children are checked again until none matches.
            DocumentCounter += 1
            Dim i As Integer = 0
            Do While i <> 1
                i = 1
                For Each child As Windows.Forms.Form In My.Forms.MainForm.MdiChildren
                    If child.Text = System.IO.Path.GetFileNameWithoutExtension(projeadi) & StringTable.Separator & DocumentCounter Then
                        DocumentCounter += 1
                        i = 0
                        Exit For
                    End If
                Next
            Loop

            Dim newprojeadi As String = System.IO.Path.GetFileNameWithoutExtension(projeadi) & StringTable.Separator & DocumentCounter
            RibbonSetup.MainForm.UpdateGlobalValues()
            ' The line type named by GetString855 is indexed directly below, so the default line
            ' types are created first if it is missing.
            If RibbonSetup.MainForm.LineTypesCollection.Contains(StringTable.GetString855) = False Then
                LayerDrawing.CreateDefaultLineTypes(RibbonSetup.MainForm)
            End If
            RibbonSetup.MainForm.activePage.ActiveLineType = RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855)
            ' The drawing's GL context is made current before the arrowheads are drawn and the
            ' image textures are loaded, so both go into this drawing's context.
            RibbonSetup.MainForm.ActiveGlControl.MakeCurrent()
            ' ColorDrawing is held True only while each dimension style's three arrowheads are
            ' refilled with the style's dimension line colour and redrawn, and is set back to
            ' False before entities are regenerated.
            GeometryHelpers.ColorDrawing = True
            For Each dimstyle As ObjLib.DimensionStyle In RibbonSetup.MainForm.DimentionStyles.Values
                dimstyle.LeaderArrow.colorfilled = dimstyle.DimLineColor
                dimstyle.DimArrow1.colorfilled = dimstyle.DimLineColor
                dimstyle.DimArrow2.colorfilled = dimstyle.DimLineColor
                dimstyle.LeaderArrow.Draw()
                dimstyle.DimArrow1.Draw()
                dimstyle.DimArrow2.Draw()
            Next

            GeometryHelpers.ColorDrawing = False
            ' Only layers that are not frozen are visited. Entities are stored as GCHandle
            ' pointers, so each is turned back into its object, deselected and, for text and the
            ' five dimension kinds, regenerated and given a fresh bounding box.
            For Each lyr As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If lyr.isFrozen = False Then
                    For Each ent As IntPtr In lyr.CollectionEntities
                        Dim gch As GCHandle = GCHandle.FromIntPtr(ent)
                        Dim obj1 As Entity = gch.Target
                        obj1.Selected = False
                        Select Case obj1.Type
                            Case EntTypeEnum.polyline2d
                                Dim obj As PolyLineObj = obj1
                                If obj.TypeAlt = 756 Then
                                End If
                            Case EntTypeEnum.text
                                obj1.regen()
                                obj1.BBoxupdate()
                            Case EntTypeEnum.dimention_linear
                                Dim DimLinear As DimentionLinear = obj1
                                ' Each dimension is rebound to the style of the same name in this
                                ' drawing's DimentionStyles, whose arrows were just redrawn; a
                                ' name missing from that collection throws and ends the load
                                ' through the outer handler.
                                DimLinear.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimLinear.MyDimStyle.name)
                                DimLinear.DimDataUpdate()
                                DimLinear.regen()
                                DimLinear.BBoxupdate()
                            Case EntTypeEnum.dimention_aligned
                                Dim DimAligned As DimentionAligned = obj1
                                DimAligned.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAligned.MyDimStyle.name)
                                DimAligned.DimDataUpdate()
                                DimAligned.regen()
                                DimAligned.BBoxupdate()
                            Case EntTypeEnum.dimention_radius
                                Dim DimRadius As DimentionRadius = obj1
                                DimRadius.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimRadius.MyDimStyle.name)
                                DimRadius.DimDataUpdate()
                                DimRadius.regen()
                                DimRadius.BBoxupdate()
                            Case EntTypeEnum.dimention_diameter
                                Dim DimDiameter As DimentionDiameter = obj1
                                DimDiameter.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimDiameter.MyDimStyle.name)
                                DimDiameter.DimDataUpdate()
                                DimDiameter.regen()
                                DimDiameter.BBoxupdate()
                            Case EntTypeEnum.dimention_angular
                                Dim DimAngular As DimentionAngular = obj1
                                DimAngular.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAngular.MyDimStyle.name)
                                DimAngular.DimDataUpdate()
                                DimAngular.regen()
                                DimAngular.BBoxupdate()
                        End Select
                    Next
                End If
            Next

            ' Every installed image that holds a bitmap has its texture reloaded under its own ID
            ' in the current GL context; entries without an image are skipped.
            For Each obj As Object In RibbonSetup.MainForm.InstalledImages
                Dim insimg As InstalledImageStructure = obj
                If insimg.image IsNot Nothing Then
                    ImageForm.LoadTexture(insimg.image, insimg.ID)
                End If
            Next
            ' Restores the values saved before the defaults and regeneration ran.
            RibbonSetup.MainForm.epsg_code = tempepgs
            RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan = temppan

            ' The window is given the generated unique title followed by GetString1359, its
            ' ProjeAdi is cleared and it is flagged as changed.
            RibbonSetup.MainForm.ProjeAdi = StringTable.BlankString
            RibbonSetup.MainForm.Text = newprojeadi & StringTable.GetString1359
            RibbonSetup.MainForm.DegisiklikVar = True
            ' With a planning object present, code 4326 leads to a direct redraw of the viewport,
            ' display list and background image, while any other code records the source path and
            ' drives the active document through late-bound calls whose member names come from the
            ' string table. Without a planning object the view is zoomed with a blank layer name.
            If My.Forms.MainForm.planlamaobj IsNot Nothing Then
                If RibbonSetup.MainForm.epsg_code = 4326 Then
                    SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                Else
                    RibbonSetup.MainForm.EnhprojeDosyaYolu = projeadi
                    GeometryHelpers.ActiveMainform1.ENHGlControlObj.showenhprofile(2, 4)
                    ' CallByName resolves each member by name at run time; a name the document
                    ' does not have raises an exception that the outer handler reports.
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1380, CallType.Method)
                    CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString996, CallType.Get), StringTable.DocumentMethodName, CallType.Method)
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1381, CallType.Let, projeadi)
                    CallByName(GeometryHelpers.ActiveDoc1, StringTable.CachedString510, CallType.Method, StringTable.CachedString366)
                End If
            Else
                ZoomHelper.ZoomToLayer(StringTable.BlankString)
            End If
            RibbonSetup.MainForm.FileTabPageUpdate(True, False)

            ' For code 4326 the first viewport is marked as carrying valid map coordinates and
            ' switched to coordinate style 2.
            If RibbonSetup.MainForm.epsg_code = 4326 Then
                RibbonSetup.MainForm.activePage.ViewPort(0).mapkoordinatgecerli = True
                RibbonSetup.MainForm.activePage.ViewPort(0).MapObjVar = True
                RibbonSetup.MainForm.activePage.ViewPort(0).KoordinatStyle = 2
            End If
            ' Slot 0 is overwritten with the active viewport, so both references afterwards point
            ' to the same configured viewport.
            RibbonSetup.MainForm.activePage.ViewPort(0) = RibbonSetup.MainForm.activePage.activeViewPort
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a project file after checking its extension. Unlike LoadDrawingFile it reopens the ENH
    ''' project through late-bound calls, does not retitle the window that CreateNewDrawing titled
    ''' with the source path, and pans the view to a polyline point found during regeneration.
    ''' Errors are reported in a message box and end the method.
    ''' </summary>
    Public Sub OpenProjectFile(ByVal projeadi As String)
        Dim pan As Vector
        Try
            If IsFileAlreadyOpen(projeadi) Then Exit Sub
            If Not System.IO.File.Exists(projeadi) Then
                MsgBox(projeadi & StringTable.GetString1366)
                Exit Sub
            End If
            ' Right takes the last four characters, so only an extension text of that length can
            ' match GetString1382.
            If Right(projeadi.ToString.ToLower, 4) <> StringTable.GetString1382 Then
                MsgBox(GeometryHelpers.GetStr(StringTable.GetString1367))
                Exit Sub
            End If
            Dim filename As String = System.IO.Path.GetFileName(projeadi)
            Dim dirname As String = System.IO.Path.GetDirectoryName(projeadi)
            CreateNewDrawing(projeadi)
            RibbonSetup.MainForm = RibbonSetup.MainForm
            Application.UseWaitCursor = True
            ApplyDrawingDefaults(projeadi, RibbonSetup.MainForm)
            RibbonSetup.MainForm.UpdateGlobalValues()
            RibbonSetup.MainForm.SecilenENHProfilObj = Nothing
            If RibbonSetup.MainForm.SecilenENHProfilObj Is Nothing Then
                My.Forms.MainForm.ENHObj.showenhprofile(2, 4)
                RibbonSetup.MainForm.enhBitirGonder()
            End If
            My.Forms.MainForm.ENHObj.CloseEnh()
            ' Member names for these late-bound calls on the ENH project come from the string
            ' table; a missing member raises an exception that the outer handler reports.
            CallByName(My.Forms.MainForm.ENHObj.ActiveENHProje, StringTable.GetString1384, CallType.Method, False)
            CallByName(My.Forms.MainForm.ENHObj.ActiveENHProje, StringTable.GetString1385, CallType.Method)
            My.Forms.MainForm.ENHObj.ActiveENHProje.ActiveigeriSart.Iptal()
            My.Forms.MainForm.ENHObj.ProjeKlasorAdi(projeadi)

            ' Only the file name without its folder is stored here, with GetString1361 appended,
            ' whereas LoadDrawingFile stores the full path.
            RibbonSetup.MainForm.EnhprojeDosyaYolu = (System.IO.Path.GetFileNameWithoutExtension(projeadi)) & StringTable.GetString1361

            CallByName(RibbonSetup.MainForm.SecilenENHProfilObj, StringTable.GetString822, CallType.Method)
            ' Defaults are applied a second time after the ENH steps, as in LoadDrawingFile.
            ApplyDrawingDefaults(projeadi, RibbonSetup.MainForm)
            RibbonSetup.MainForm.UpdateGlobalValues()
            If RibbonSetup.MainForm.LineTypesCollection.Contains(StringTable.GetString855) = False Then
                LayerDrawing.CreateDefaultLineTypes(RibbonSetup.MainForm)
            End If
            RibbonSetup.MainForm.activePage.ActiveLineType = RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855)
            RibbonSetup.MainForm.ActiveGlControl.MakeCurrent()
            GeometryHelpers.ColorDrawing = True
            For Each dimstyle As ObjLib.DimensionStyle In RibbonSetup.MainForm.DimentionStyles.Values
                dimstyle.LeaderArrow.colorfilled = dimstyle.DimLineColor
                dimstyle.DimArrow1.colorfilled = dimstyle.DimLineColor
                dimstyle.DimArrow2.colorfilled = dimstyle.DimLineColor
                dimstyle.LeaderArrow.Draw()
                dimstyle.DimArrow1.Draw()
                dimstyle.DimArrow2.Draw()
            Next

            GeometryHelpers.ColorDrawing = False
            ' Same unfrozen-layer regeneration as in LoadDrawingFile, with polylines additionally
            ' feeding the pan point.
            For Each lyr As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If lyr.isFrozen = False Then
                    For Each ent As IntPtr In lyr.CollectionEntities
                        Dim gch As GCHandle = GCHandle.FromIntPtr(ent)
                        Dim obj1 As Entity = gch.Target
                        obj1.Selected = False
                        Select Case obj1.Type
                            Case EntTypeEnum.polyline2d
                                Dim obj As PolyLineObj = obj1
                                ' pan is overwritten by every polyline visited, so after the loop
                                ' it holds the first point of the last polyline in the last
                                ' unfrozen layer that has one; with no polyline it keeps its
                                ' initial value.
                                pan = obj.Points(0).Location
                                If obj.TypeAlt = 756 Then
                                End If
                            Case EntTypeEnum.text
                                obj1.regen()
                                obj1.BBoxupdate()
                            Case EntTypeEnum.dimention_linear
                                Dim DimLinear As DimentionLinear = obj1
                                DimLinear.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimLinear.MyDimStyle.name)
                                DimLinear.DimDataUpdate()
                                DimLinear.regen()
                                DimLinear.BBoxupdate()
                            Case EntTypeEnum.dimention_aligned
                                Dim DimAligned As DimentionAligned = obj1
                                DimAligned.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAligned.MyDimStyle.name)
                                DimAligned.DimDataUpdate()
                                DimAligned.regen()
                                DimAligned.BBoxupdate()
                            Case EntTypeEnum.dimention_radius
                                Dim DimRadius As DimentionRadius = obj1
                                DimRadius.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimRadius.MyDimStyle.name)
                                DimRadius.DimDataUpdate()
                                DimRadius.regen()
                                DimRadius.BBoxupdate()
                            Case EntTypeEnum.dimention_diameter
                                Dim DimDiameter As DimentionDiameter = obj1
                                DimDiameter.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimDiameter.MyDimStyle.name)
                                DimDiameter.DimDataUpdate()
                                DimDiameter.regen()
                                DimDiameter.BBoxupdate()
                            Case EntTypeEnum.dimention_angular
                                Dim DimAngular As DimentionAngular = obj1
                                DimAngular.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAngular.MyDimStyle.name)
                                DimAngular.DimDataUpdate()
                                DimAngular.regen()
                                DimAngular.BBoxupdate()
                        End Select
                    Next
                End If
            Next

            ' Textures are reloaded exactly as in LoadDrawingFile.
            For Each obj As Object In RibbonSetup.MainForm.InstalledImages
                Dim insimg As InstalledImageStructure = obj
                If insimg.image IsNot Nothing Then
                    ImageForm.LoadTexture(insimg.image, insimg.ID)
                End If
            Next

            If My.Forms.MainForm.planlamaobj IsNot Nothing Then
                ' The view pan is set to the negated point, so a polyline starting at (500, 200)
                ' gives PanPt (-500, -200); the map object then recomputes its zoom and pan values
                ' before the viewport is applied and redrawn.
                RibbonSetup.MainForm.activePage.activeViewPort.PanPt = pan * -1
                My.Forms.MainForm.MapObj.metforzoom_and_pan_veriables_ayarla()
                SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                RibbonSetup.MainForm.CizimListUpdate(0)
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
            Else
                ZoomHelper.ZoomToLayer(StringTable.BlankString)
            End If
            RibbonSetup.MainForm.FileTabPageUpdate(True, False)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Resets a drawing passed as Object, so every member on x is resolved at run time. It makes
    ''' the first page active, activates a layer carrying the default name, fixes drawing units and
    ''' background colour, and, when no viewport has been counted yet, creates one, applies form
    ''' settings and switches to the drawing tab. The page dictionary must hold at least one page
    ''' and the first page at least one layer.
    ''' </summary>
    Public Sub ApplyDrawingDefaults(ByVal projeadi As String, ByVal x As Object)
        My.Forms.MainForm.Cursor = Cursors.Default
        Dim sayfalar As Dictionary(Of String, SayfaStructure) = x.ActivePages
        ' Whatever this test finds, the next assignment makes the first page in the dictionary the
        ' active page.
        If x.activePage Is Nothing Then
            x.activePage = sayfalar.Values(0)
        End If

        x.activePage = sayfalar.Values(0)
        Dim lyrs As Dictionary(Of String, Layers) = x.activePage.LayerCollection
        ' When no layer has the default name, the first layer is renamed to it; only its Name
        ' changes, not its key in LayerCollection. The first layer then becomes active either way.
        If lyrs.ContainsKey(StringTable.DefaultLayerName) = False Then
            lyrs.Values(0).Name = StringTable.DefaultLayerName
        End If
        x.activePage.ActiveLayer = lyrs.Values(0)
        x.AutoGroups = False
        ' The drawing properties are read, changed and assigned back as a whole.
        Dim activedp As DrawingProperties = x.Drawing_Properties
        ' The colour components are fractions of 255: 35/255 = 0.137, 45/255 = 0.176 and 49/255 =
        ' 0.192.
        activedp.BackColor = New AciColor(0.13725490196078433, 0.17647058823529413, 0.19215686274509805)
        ' Lengths use decimal notation with 4 places, angles decimal degrees with 0 places, and
        ' inserted content is scaled as millimetres.
        activedp.DrawingUnits_LengtType = LinearUnitType.Decimal
        activedp.DrawingUnits_LenghtPrecision = 4
        activedp.DrawingUnits_AngleType = AngleUnitType.DecimalDegrees
        activedp.DrawingUnits_AnglePrecision = 0
        activedp.DrawingUnits_AngleClockwise = 0
        activedp.DrawingUnits_insertionScale = DrawingUnits.Millimeters
        x.Drawing_Properties = activedp
        ' This block runs only while the page's viewport count is 0. The viewport at index 0 is
        ' remembered before createViewPort runs and made active again afterwards; then form
        ' members named in the string table are set or called late-bound, the wait cursor is
        ' cleared, the viewport is applied and the main tab control switches to the page named by
        ' CachedString1402.
        If x.activePage.activeViewPortSay = 0 Then
            x.activePage.activeViewPortSay = 0
            Dim firstViewPort As Object = x.activePage.ViewPort(0)
            x.createViewPort(x.activePage)
            x.activePage.activeViewPort = firstViewPort
            CallByName(x, StringTable.GetString1396, CallType.Let, False)
            CallByName(x, StringTable.CachedString1397, CallType.Let, FormBorderStyle.None)
            CallByName(x, StringTable.FormMethodName, CallType.Method)
            CallByName(x, StringTable.GetString1227, CallType.Method)
            Application.UseWaitCursor = False
            CallByName(CallByName(x, StringTable.CachedString1398, CallType.Get), StringTable.GetString1228, CallType.Method)
            CallByName(CallByName(x, StringTable.CachedString1399, CallType.Get), StringTable.CachedString1400, CallType.Method)
            SceneRenderer.ApplyViewport(x.activePage.activeViewPort)
            x.SELECTION_MODE = secimTip.Standard
            My.Forms.MainForm.MainTabControl.SelectedTab = My.Forms.MainForm.MainTabControl.TabPages(StringTable.CachedString1402)
        End If
    End Sub
    ''' <summary>
    ''' Runs the external converter on projeadi, waits for it to exit, and loads its output as a new
    ''' drawing. The output path is built from the source's folder and base name with GetString1363
    ''' appended, and the command line is assembled from string-table pieces with each path's
    ''' GetString1258 replaced by CachedString664.
    ''' </summary>
    Public Sub RunExternalConverter(ByVal projeadi As String, ByVal is_enhextref As Boolean)
        Dim converterPath As String = StringTable.CachedString1403
        Dim sourceFile As String = projeadi
        Dim targetFile As String = System.IO.Path.GetDirectoryName(projeadi) & StringTable.GetString1258 & System.IO.Path.GetFileNameWithoutExtension(projeadi) & StringTable.GetString1363
        Dim converterOptions As String = StringTable.CachedString1404
        ' Shell with Wait set to True blocks until the converter process ends, so the existence
        ' check that follows sees the finished output.
        Shell(converterPath & StringTable.CachedString1405 & sourceFile.Replace(StringTable.GetString1258, StringTable.CachedString664) & StringTable.CachedString1406 & converterOptions & StringTable.CachedString1405 & targetFile.Replace(StringTable.GetString1258, StringTable.CachedString664) & StringTable.GetString1261, AppWinStyle.NormalFocus, True)
        If Not System.IO.File.Exists(targetFile) Then
            MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1407))
            Exit Sub
        End If
        ' The output path is passed for both name arguments, and 0 for ms_ps and cancel_count,
        ' which makes the read non-partial in LoadDrawingCore.
        LoadDrawing(targetFile, targetFile, 0, 0, is_enhextref)
    End Sub
    ''' <summary>
    ''' Imports a CAD file unless a window for it is open. The extension must match GetString1363 or
    ''' GetString1362, and files of the second kind are first run through a converter whose path
    ''' comes from the settings. The resulting file is passed to LoadDrawing with the original file
    ''' name as the title source, so the new window is named after the file the user picked.
    ''' </summary>
    Public Sub ImportCadFile(ByVal projeadi As String, ByVal is_enhextref As Boolean)
        If Not IsFileAlreadyOpen(projeadi) Then
            If Right(projeadi.ToString.ToLower, 4) <> StringTable.GetString1363 And Right(projeadi.ToString.ToLower, 4) <> StringTable.GetString1362 Then
                MsgBox(GeometryHelpers.GetStr(StringTable.GetString1367))
                Exit Sub
            End If
            Dim filename As String = System.IO.Path.GetFileName(projeadi)
            Dim dirname As String = System.IO.Path.GetDirectoryName(projeadi)
            ' Working and output folders live under the startup path and are created on demand; if
            ' creation fails the message is shown and the import stops.
            Dim localadreslistetemptakipdir As String = Application.StartupPath & StringTable.CachedString1408
            Dim template_folder As String = Application.StartupPath & StringTable.CachedString1409
            If System.IO.Directory.Exists(localadreslistetemptakipdir) = False Then
                Try
                    System.IO.Directory.CreateDirectory(localadreslistetemptakipdir)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
            End If
            If System.IO.Directory.Exists(template_folder) = False Then
                Try
                    System.IO.Directory.CreateDirectory(template_folder)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
            End If
            If LCase(Right(projeadi, 4)) = StringTable.GetString1362 Then
                ' The converter path comes from the user settings; when blank, a file under the
                ' startup path is used if it exists. The path must then be non-blank, contain
                ' CachedString1413 and exist, otherwise the CachedString1417 message is shown and
                ' nothing is imported.
                Dim setcadadresyol As String = GetSetting(StringTable.GetString953, StringTable.CachedString1410, StringTable.CachedString1411, StringTable.BlankString)
                If setcadadresyol = StringTable.BlankString Then
                    Dim lisansexist As String = System.Windows.Forms.Application.StartupPath & StringTable.CachedString1412
                    If System.IO.File.Exists(lisansexist) Then
                        setcadadresyol = System.Windows.Forms.Application.StartupPath & StringTable.CachedString1412
                    End If
                End If

                If setcadadresyol <> StringTable.BlankString And setcadadresyol.Contains(StringTable.CachedString1413) Then
                    If System.IO.File.Exists(setcadadresyol) Then
                        ' The old working copy is deleted because File.Copy without the overwrite
                        ' argument throws when the target already exists; the old output file in
                        ' the template folder is deleted as well.
                        Dim newenhprojeadi As String = localadreslistetemptakipdir & StringTable.CachedString1414
                        If System.IO.File.Exists(localadreslistetemptakipdir & StringTable.CachedString1414) = True Then
                            System.IO.File.Delete(localadreslistetemptakipdir & StringTable.CachedString1414)
                        End If
                        If System.IO.File.Exists(template_folder & StringTable.CachedString1415) = True Then
                            System.IO.File.Delete(template_folder & StringTable.CachedString1415)
                        End If
                        System.IO.File.Copy(projeadi, newenhprojeadi)
                        ' The converter runs hidden and Shell waits for it to exit, so the
                        ' interface is blocked during conversion; afterwards projeadi points at
                        ' the expected output and the working copy is removed.
                        Shell(setcadadresyol & StringTable.Separator & localadreslistetemptakipdir & StringTable.Separator & template_folder & StringTable.CachedString1416, AppWinStyle.Hide, True)
                        projeadi = template_folder & System.IO.Path.GetFileNameWithoutExtension(newenhprojeadi) & StringTable.GetString1363
                        System.IO.File.Delete(newenhprojeadi)
                    Else
                        MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1417))
                        Exit Sub
                    End If
                Else
                    MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1417))
                    Exit Sub
                End If
            End If
            ' Reached for both kinds of file: a conversion that produced no output, or a source
            ' that does not exist, ends here with a message.
            If Not System.IO.File.Exists(projeadi) Then
                MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1407))
                Exit Sub
            End If
            If LCase(Right(projeadi, 4)) = StringTable.GetString1363 Or LCase(Right(projeadi, 4)) = StringTable.GetString1362 Then
                LoadDrawing(projeadi, filename, 0, 0, is_enhextref)
            End If
        End If
    End Sub
    ''' <summary>
    ''' In demo mode only the demo message is shown. Otherwise a writer type is created by
    ''' reflection from an assembly under the startup path and asked to save the current drawing to
    ''' dxfprojeadi, reporting on the main progress bar; entityCount starts at 0 and is passed to
    ''' the late-bound call.
    ''' </summary>
    Public Sub DemoGuardPlot(ByVal dxfprojeadi As String, ByVal dwgprojeadi As String, ByVal ms_ps As Integer, ByVal cancel_count As Integer, ByVal is_enhextref As Boolean)
        If My.Forms.MainForm.demomode = True Then
            My.Forms.MainForm.DemoMessage()
            Exit Sub
        End If
        ' The writer comes from the same assembly as the reader in LoadDrawingCore.
        Dim entityCount As Integer = 0
        Dim dxfWriter As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Application.StartupPath & StringTable.CachedString1434).GetType(StringTable.DxfWriterTypeName))
        dxfWriter.dxfSaveModule(dxfprojeadi, My.Forms.MainForm, RibbonSetup.MainForm, My.Forms.MainForm.MainProgressBar, entityCount)
    End Sub
    ''' <summary>
    ''' Shows the demo message in demo mode and does nothing else in either case.
    ''' </summary>
    Public Sub DemoGuardPlotAlt(ByVal dxfprojeadi As String, ByVal dwgprojeadi As String, ByVal ms_ps As Integer, ByVal cancel_count As Integer, ByVal is_enhextref As Boolean)
        If My.Forms.MainForm.demomode = True Then
            My.Forms.MainForm.DemoMessage()
        End If
    End Sub
    ''' <summary>
    ''' Exports through a PDF object that is loaded by reflection on first use and kept on the main
    ''' form, so later calls reuse the same instance.
    ''' </summary>
    Public Sub RunPdfExport()
        If My.Forms.MainForm.demomode = True Then
            My.Forms.MainForm.DemoMessage()
            Exit Sub
        End If
        Application.UseWaitCursor = True
        Dim pdfType As Type
        If My.Forms.MainForm.ActivePDFObj Is Nothing Then
            pdfType = Reflection.Assembly.LoadFrom(Application.StartupPath & StringTable.CachedString1418).GetType(StringTable.CachedString1419)
            My.Forms.MainForm.ActivePDFObj = Nothing
            My.Forms.MainForm.ActivePDFObj = Activator.CreateInstance(pdfType)
        End If
        ' Passing the array lets the late-bound call write a ByRef argument back into pdfArgs(0).
        ' The result is read back as the current drawing and must be a AlnoRen.Form1, or CType
        ' throws.
        Dim pdfArgs() As Object = {RibbonSetup.MainForm}
        CallByName(My.Forms.MainForm.ActivePDFObj, StringTable.CachedString657, CallType.Method, pdfArgs)
        RibbonSetup.MainForm = CType(pdfArgs(0), AlnoRen.Form1)
        Application.UseWaitCursor = False
        My.Forms.MainForm.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Creates a blank drawing window, makes it the current drawing and prepares it: the start
    ''' panel is hidden and the main controls enabled, the form is titled and numbered, snap and
    ''' grid defaults are set, one default text style, the default line types, a page and its first
    ''' viewport are created, and map objects are refreshed when present. A window created for a
    ''' non-blank path is not shown by this method.
    ''' </summary>
    Public Sub CreateNewDrawing(ByVal projeadi As String)
        My.Forms.MainForm.StartingPanel.Visible = False
        My.Forms.MainForm.MainTabControl.Enabled = True
        My.Forms.MainForm.StatusStrip.Enabled = True
        My.Forms.MainForm.InputTextBox.Enabled = True
        My.Forms.MainForm.DrawingPanel.Enabled = True
        My.Forms.QuickAccessForm.QuickAccessToolStrip.Enabled = True
        My.Forms.QuickAccessForm.QuickAccessPanel.Enabled = True
        My.Forms.NavigateForm.NavigateToolStrip.Enabled = True
        My.Forms.NavigateForm.NavigatePanel.Enabled = True
        My.Forms.NavigateForm.ViewToolStrip.Enabled = True
        My.Forms.NavigateForm.ViewPanel.Enabled = True
        Dim newDrawing As New AlnoRen.Form1
        newDrawing.MdiParent = My.Forms.MainForm
        DocumentCounter += 1
        newDrawing.ProjeAdi = projeadi
        ' A blank name gets a generated title: the text GetStr returns for CachedString1420, the
        ' separator, and the first counter value no MDI child already uses in that title; if the
        ' counter reaches 2 and a child already has that title, the window becomes number 3.
        If projeadi = StringTable.BlankString Then
            Dim i As Integer = 0
            Do While i <> 1
                i = 1
                For Each child As Windows.Forms.Form In My.Forms.MainForm.MdiChildren
                    If child.Text = GeometryHelpers.GetStr(StringTable.CachedString1420) & StringTable.Separator & DocumentCounter Then
                        DocumentCounter += 1
                        i = 0
                        Exit For
                    End If
                Next
            Loop
            newDrawing.Text = GeometryHelpers.GetStr(StringTable.CachedString1420) & StringTable.Separator & DocumentCounter
        Else
            newDrawing.Text = projeadi
        End If
        ' The ID is the counter value after the uniqueness search, so it matches the number in a
        ' generated title.
        newDrawing.ID = DocumentCounter
        newDrawing.Tag = StringTable.CachedString1421
        newDrawing.DegisiklikVar = False
        ' Polar increment is 90. Object snap starts off, but six modes (endpoint, centre, node,
        ' intersection, extension and insertion) are preselected for when it is turned on.
        newDrawing.PolarIncrementAngle = 90
        newDrawing.OSNAP = False
        newDrawing.OSNAP_MODES.Endpoint = True
        newDrawing.OSNAP_MODES.Midpoint = False
        newDrawing.OSNAP_MODES.Center = True
        newDrawing.OSNAP_MODES.Node = True
        newDrawing.OSNAP_MODES.Quadrant = False
        newDrawing.OSNAP_MODES.Intersection = True
        newDrawing.OSNAP_MODES.Extension = True
        newDrawing.OSNAP_MODES.Perpendicular = False
        newDrawing.OSNAP_MODES.Tangent = False
        newDrawing.OSNAP_MODES.Nearest = False
        newDrawing.OSNAP_MODES.Parallel = False
        newDrawing.OSNAP_MODES.Insertion = True
        ' Grid starts off, with spacing 10 on each axis, bold spacing 10, 10, 5, and type, bold
        ' type and level all 1.
        newDrawing.GRID = False
        newDrawing.GRID_SIZE = New Vector(10, 10, 10)
        newDrawing.GRID_BOLD_SIZE = New Vector(10, 10, 5)
        newDrawing.GRID_TYPE = 1
        newDrawing.GRID_BOLD_TYPE = 1
        newDrawing.GRID_LEVEL = 1
        newDrawing.POLAR = False
        newDrawing.PERSFECTIVE = False
        ' From here RibbonSetup.MainForm is the new window, so every helper below configures it
        ' rather than the previously current drawing.
        RibbonSetup.MainForm = newDrawing
        RibbonSetup.MainForm = RibbonSetup.MainForm
        RibbonSetup.MainForm.ActiveGlControl = RibbonSetup.MainForm.SimpleOpenGlControl1
        GeometryHelpers.DegerAta(RibbonSetup.MainForm, My.Forms.MainForm, RibbonSetup.MainForm.activePage.activeViewPort, RibbonSetup.LineTypes)
        Dim fontSize As Double = 0
        ' Text styles are reset to a single style under the default name, using the font
        ' CachedString1422 taken from GeometryHelpers.FontCollections with size 0.
        RibbonSetup.MainForm.TextStyles.Clear()
        Dim textStyle As New TextStylesInfo
        textStyle.Name = StringTable.DefaultTextStyleName
        textStyle.FontName = StringTable.CachedString1422
        textStyle.FontSize = fontSize
        textStyle.AlnoRenFont = GeometryHelpers.FontCollections(StringTable.CachedString1422)
        RibbonSetup.MainForm.TextStyles.Add(StringTable.DefaultTextStyleName, textStyle)
        textStyle = Nothing
        ' Line types, a page, FormLoadProcess and the first viewport are set up in this order; the
        ' viewport count is reset to 0 before createViewPort, and the viewport at index 0 becomes
        ' active.
        LayerDrawing.CreateDefaultLineTypes(RibbonSetup.MainForm)
        LayerDrawing.CreateNewPage(RibbonSetup.MainForm)
        RibbonSetup.MainForm.FormLoadProcess()
        RibbonSetup.MainForm.activePage.activeViewPortSay = 0
        RibbonSetup.MainForm.createViewPort(RibbonSetup.MainForm.activePage)
        RibbonSetup.MainForm.activePage.activeViewPort = RibbonSetup.MainForm.activePage.ViewPort(0)
        ' The drawing is sized to the main form's dock panel.
        RibbonSetup.MainForm.Width = My.Forms.MainForm.dockPanel.Width - 0
        RibbonSetup.MainForm.Height = My.Forms.MainForm.dockPanel.Height - 0
        If projeadi = StringTable.BlankString Then
            RibbonSetup.MainForm.Show()
            RibbonSetup.MainForm.Focus()
            RibbonSetup.MainForm.FileTabPageUpdate(True, False)
        End If
        My.Forms.MainForm.ResizeDocuments()
        DimentionModule.CreateDimentionStyles()
        RibbonSetup.MainForm.SELECTION_MODE = secimTip.Standard
        RibbonSetup.MainForm.GlControlActive = False
        My.Forms.MainForm.ResizeDocuments()
        RibbonSetup.MainForm.cursorsizeupdate()
        RibbonSetup.MainForm.CursorChange()
        RibbonSetup.MainForm.GlControlActive = False
        ' Each map object is refreshed only when the matching late-bound property on
        ' ActiveMainform1 returns something.
        If CallByName(GeometryHelpers.ActiveMainform1, StringTable.CachedString1423, CallType.Get) IsNot Nothing Then
            CallByName(My.Forms.MainForm.MapObj_itrf, StringTable.CachedString1424, CallType.Method)
        End If
        If CallByName(GeometryHelpers.ActiveMainform1, StringTable.GetString857, CallType.Get) IsNot Nothing Then
            CallByName(My.Forms.MainForm.MapObj, StringTable.CachedString1424, CallType.Method)
        End If
        ' Selects the second tab page of the main tab control, so that control needs at least two
        ' pages.
        Dim drawingsTab As TabPage = My.Forms.MainForm.MainTabControl.TabPages(1)
        My.Forms.MainForm.MainTabControl.SelectedTab = drawingsTab
    End Sub
    ''' <summary>
    ''' Keeps a five-entry recent list in the user settings. The new value is compared against the
    ''' keys CachedString1431 with suffix 1 to 5; if none holds it, the four values read from
    ''' CachedString1427 to CachedString1430 are written to suffixes 1 to 4 and the new value to
    ''' CachedString1430. With stored values A to E and new value F, suffixes 1 to 4 receive B, C, D
    ''' and E and CachedString1430 receives F, so A, read from CachedString1426, drops out.
    ''' </summary>
    Public Sub SaveRecentFile(ByVal dates4 As String)
        Dim dates(5) As String
        dates(1) = GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1426, StringTable.BlankString)
        dates(2) = GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1427, StringTable.BlankString)
        dates(3) = GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1428, StringTable.BlankString)
        dates(4) = GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1429, StringTable.BlankString)
        dates(5) = GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1430, StringTable.BlankString)

        Dim isthereit As Boolean = False
        ' A value already present anywhere in the list leaves every entry unchanged, so reopening
        ' a file does not move it to the newest slot.
        For i As Integer = 1 To 5
            If GetSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1431 & i, StringTable.BlankString) = dates4 Then
                isthereit = True
            End If
        Next
        If isthereit = False Then
            For i As Integer = 1 To 4
                SaveSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1431 & i, dates(i + 1))
            Next i
            SaveSetting(StringTable.GetString953, StringTable.CachedString1425, StringTable.CachedString1430, dates4)
        End If
    End Sub
    ''' <summary>
    ''' Loads a drawing from its path; dwgprojeadi supplies the name the new window is titled after.
    ''' </summary>
    Public Sub LoadDrawing(ByVal dxfprojeadi As String, ByVal dwgprojeadi As String, ByVal ms_ps As Integer, ByVal cancel_count As Integer, ByVal is_enhextref As Boolean)
        LoadDrawingCore(dxfprojeadi, dwgprojeadi, ms_ps, cancel_count, is_enhextref, False)
    End Sub
    ''' <summary>
    ''' Same as LoadDrawing but with Reload_file True, which makes the reader receive the path with
    ''' CachedString1437 appended.
    ''' </summary>
    Public Sub LoadDrawingForced(ByVal dxfprojeadi As String, ByVal dwgprojeadi As String, ByVal ms_ps As Integer, ByVal cancel_count As Integer, ByVal is_enhextref As Boolean)
        LoadDrawingCore(dxfprojeadi, dwgprojeadi, ms_ps, cancel_count, is_enhextref, True)
    End Sub
    ''' <summary>
    ''' Reads a CAD file into a drawing: ensures the working folders, converts files matching
    ''' GetString1362 through the external converter, creates and titles a new window unless loading
    ''' an external reference into an existing drawing, runs a reader loaded by reflection, then
    ''' sets a default view and regenerates every entity. Failures inside the main block are
    ''' reported with a message box and leave the progress panel hidden and ProcessRunning False.
    ''' </summary>
    Public Sub LoadDrawingCore(ByVal dxfprojeadi As String, ByVal dwgprojeadi As String, ByVal ms_ps As Integer, ByVal cancel_count As Integer, ByVal is_enhextref As Boolean, ByVal Reload_file As Boolean)
        Dim filename As String = System.IO.Path.GetFileName(dxfprojeadi)
        Dim dirname As String = System.IO.Path.GetDirectoryName(dxfprojeadi)
        Dim localadreslistetemptakipdir As String = Application.StartupPath & StringTable.CachedString1408
        Dim template_folder As String = Application.StartupPath & StringTable.CachedString1409
        Dim enhprojeadi_dxf As Object
        If System.IO.Directory.Exists(localadreslistetemptakipdir) = False Then
            Try
                System.IO.Directory.CreateDirectory(localadreslistetemptakipdir)
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try
        End If
        If System.IO.Directory.Exists(template_folder) = False Then
            Try
                System.IO.Directory.CreateDirectory(template_folder)
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try
        End If
        ' Same converter handling as ImportCadFile, except that the stale output deleted is
        ' CachedString1432 and the output path has GetString1258 between the template folder and
        ' the base name.
        If LCase(Right(dxfprojeadi, 4)) = StringTable.GetString1362 Then
            Dim setcadadresyol As String = GetSetting(StringTable.GetString953, StringTable.CachedString1410, StringTable.CachedString1411, StringTable.BlankString)
            If setcadadresyol = StringTable.BlankString Then
                Dim lisansexist As String = System.Windows.Forms.Application.StartupPath & StringTable.CachedString1412
                If System.IO.File.Exists(lisansexist) Then
                    setcadadresyol = System.Windows.Forms.Application.StartupPath & StringTable.CachedString1412
                End If
            End If

            If setcadadresyol <> StringTable.BlankString And setcadadresyol.Contains(StringTable.CachedString1413) Then
                If System.IO.File.Exists(setcadadresyol) Then
                    Dim newenhprojeadi As String = localadreslistetemptakipdir & StringTable.CachedString1414
                    If System.IO.File.Exists(localadreslistetemptakipdir & StringTable.CachedString1414) = True Then
                        System.IO.File.Delete(localadreslistetemptakipdir & StringTable.CachedString1414)
                    End If
                    If System.IO.File.Exists(template_folder & StringTable.CachedString1432) = True Then
                        System.IO.File.Delete(template_folder & StringTable.CachedString1432)
                    End If
                    System.IO.File.Copy(dxfprojeadi, newenhprojeadi)
                    Shell(setcadadresyol & StringTable.Separator & localadreslistetemptakipdir & StringTable.Separator & template_folder & StringTable.CachedString1433, AppWinStyle.Hide, True)
                    dxfprojeadi = template_folder & StringTable.GetString1258 & System.IO.Path.GetFileNameWithoutExtension(newenhprojeadi) & StringTable.GetString1363
                    System.IO.File.Delete(newenhprojeadi)
                Else
                    MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1417))
                    Exit Sub
                End If
            Else
                MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1417))
                Exit Sub
            End If
        End If
        ' Whether converted or given directly, the file to read must exist at this point.
        If Not System.IO.File.Exists(dxfprojeadi) Then
            MsgBox(GeometryHelpers.GetStr(StringTable.CachedString1407))
            Exit Sub
        End If
        ' enhprojeadi_dxf holds the reader instance only for this call and is cleared again after
        ' the Try block.
        enhprojeadi_dxf = Nothing
        Try
            ' A new window is created when there is no current drawing or the file is not an
            ' external reference, and is_enhextref is then reset to False so the default view is
            ' applied later. Only an external reference with a current drawing is read into that
            ' existing drawing.
            If RibbonSetup.MainForm Is Nothing Or Not is_enhextref Then
                is_enhextref = False
                CreateNewDrawing(System.IO.Path.GetFileNameWithoutExtension(dwgprojeadi))
                ' The window is made visible here only while the drawing tab control has fewer
                ' than three pages.
                If My.Forms.MainForm.TabDrawingForms.TabPages.Count < 3 Then
                    RibbonSetup.MainForm.Visible = True
                End If
                ' Same unique-title search as in LoadDrawingFile, based on the name in
                ' dwgprojeadi; the window then gets that title with GetString1359 appended, an
                ' empty ProjeAdi and the changed flag.
                DocumentCounter += 1
                Dim i As Integer = 0
                Do While i <> 1
                    i = 1
                    For Each child As Windows.Forms.Form In My.Forms.MainForm.MdiChildren
                        If child.Text = System.IO.Path.GetFileNameWithoutExtension(dwgprojeadi) & StringTable.Separator & DocumentCounter Then
                            DocumentCounter += 1
                            i = 0
                            Exit For
                        End If
                    Next
                Loop
                Dim newprojeadi As String = System.IO.Path.GetFileNameWithoutExtension(dwgprojeadi) & StringTable.Separator & DocumentCounter
                RibbonSetup.MainForm.ProjeAdi = StringTable.BlankString
                RibbonSetup.MainForm.Text = newprojeadi & StringTable.GetString1359
                RibbonSetup.MainForm.DegisiklikVar = True
            End If
            RibbonSetup.MainForm.ActiveGlControl = RibbonSetup.MainForm.SimpleOpenGlControl1
            My.Forms.MainForm.panelProgressBarResize()
            My.Forms.MainForm.PanelProgressBar.Visible = True
            Dim progressValue As Integer = 0
            Dim isPartial As Boolean = False
            ' The read counts as partial whenever ms_ps and cancel_count differ;
            ' RunExternalConverter and ImportCadFile pass 0 for both, so their reads are complete.
            If ms_ps <> cancel_count Then
                isPartial = True
            End If

            ' The reader type is created anew from the assembly under the startup path on every
            ' call; okuprogress is late-bound, reports through the main progress bar, and its
            ' return value replaces RibbonSetup.MainForm.
            enhprojeadi_dxf = Activator.CreateInstance(Reflection.Assembly.LoadFrom(Application.StartupPath & StringTable.CachedString1434).GetType(StringTable.CachedString1435))

            If Reload_file = False Then
                RibbonSetup.MainForm = enhprojeadi_dxf.okuprogress(dxfprojeadi, My.Forms.MainForm, RibbonSetup.MainForm, My.Forms.MainForm.MainProgressBar, progressValue, isPartial, ms_ps, cancel_count)
            Else
                RibbonSetup.MainForm = enhprojeadi_dxf.okuprogress(dxfprojeadi & StringTable.CachedString1437, My.Forms.MainForm, RibbonSetup.MainForm, My.Forms.MainForm.MainProgressBar, progressValue, isPartial, ms_ps, cancel_count)
            End If

            ' Resets face state in the current GL context after reading: culling off, back faces
            ' selected for culling, both faces filled, counter-clockwise winding as front.
            Gl.glDisable(Gl.GL_CULL_FACE)
            Gl.glCullFace(Gl.GL_BACK)
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glFrontFace(Gl.GL_CCW)
            ' The running flag and progress panel are cleared here on success and in the Catch
            ' block on failure.
            RibbonSetup.MainForm.ProcessRunning = False
            My.Forms.MainForm.PanelProgressBar.Visible = False
            ' For a new window the view is reset: defaults applied, the first page's first
            ' viewport made active and panned to the negated view centre, and the scale set from
            ' half the width. A width_half of 0 is treated as 150, giving 1500 / 300 = 5; a
            ' width_half of 375 gives 2. Y always takes the same scale as X.
            If is_enhextref = False Then

                ApplyDrawingDefaults(System.IO.Path.GetFileNameWithoutExtension(dwgprojeadi), RibbonSetup.MainForm)
                RibbonSetup.MainForm.FileTabPageUpdate(True, False)
                RibbonSetup.MainForm.activePage.activeViewPort = RibbonSetup.MainForm.ActivePages.Values(0).ViewPort(0)
                RibbonSetup.MainForm.activePage.activeViewPort.PanPt = (RibbonSetup.MainForm.ViewCenterPt * -1)
                If RibbonSetup.MainForm.width_half = 0 Then RibbonSetup.MainForm.width_half = 150
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 1500 / (2 * RibbonSetup.MainForm.width_half)
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                ' When the pan's Y exceeds 1,000,000 in magnitude, for example a centre at Y
                ' 4,500,000 giving PanPt.Y -4,500,000, the virtual pan is applied, but only when
                ' the coordinate code is 0 and no virtual pan X is set yet.
                If Math.Abs(RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y) > 1000000 Then
                    If RibbonSetup.MainForm.epsg_code = 0 And RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.X = 0 Then
                        ZoomHelper.ApplyVirtualPan()
                    End If
                End If

            End If

            Dim pan As Vector = RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan
            ' Unlike the other loaders, every layer is visited here, frozen or not. Entries whose
            ' handle no longer points to an object, and block inserts whose block has no members,
            ' are gathered in deletedEntity and removed from the layer only after its walk ends.
            For Each lyr As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                Dim deletedEntity As Microsoft.VisualBasic.Collection = New Microsoft.VisualBasic.Collection
                For Each ent As IntPtr In lyr.CollectionEntities
                    Dim gch As GCHandle = GCHandle.FromIntPtr(ent)
                    Dim obj1 As Entity = gch.Target
                    If obj1 IsNot Nothing Then
                        obj1.Selected = False
                        Select Case obj1.Type
                            Case EntTypeEnum.mtext
                                Dim obj As Mtext = obj1
                                obj.RegenTextData()
                                obj.regen()
                            Case EntTypeEnum.blockinsert
                                Dim blokinsert1 As BlockInsert = obj1
                                ' The insert is rebound to the block of the same name in this
                                ' drawing's BlokCollection when one exists; otherwise it keeps
                                ' whatever block it already had.
                                If RibbonSetup.MainForm.BlokCollection.Contains(blokinsert1.BlockName) Then
                                    blokinsert1.blok1 = RibbonSetup.MainForm.BlokCollection(blokinsert1.BlockName)
                                End If
                                If blokinsert1.blok1 IsNot Nothing Then
                                    If blokinsert1.blok1.Objects.Count = 0 Then
                                        deletedEntity.Add(obj1.Handle)
                                    Else
                                        blokinsert1.blok1.Draw()

                                        ' Block members whose regeneration throws are collected
                                        ' and removed from the block afterwards by the text form
                                        ' of their handle, so one failing member does not stop the
                                        ' insert from being drawn.
                                        Dim deleted As New List(Of IntPtr)

                                        For Each entin As IntPtr In blokinsert1.blok1.Objects
                                            Try
                                                Dim gch1 As GCHandle = GCHandle.FromIntPtr(entin)
                                                CType(gch1.Target, Entity).regen()
                                            Catch ex As Exception
                                                deleted.Add(entin)
                                            End Try
                                        Next
                                        For Each listent As IntPtr In deleted
                                            blokinsert1.blok1.Objects.Remove(listent.ToString)
                                        Next
                                    End If
                                    blokinsert1.BBoxupdate()
                                    blokinsert1.regen()
                                End If
                            Case EntTypeEnum.dimention_linear
                                Dim DimLinear As DimentionLinear = obj1
                                ' Dimensions are rebound to this drawing's style of the same name
                                ' before their data and geometry are rebuilt, as in
                                ' LoadDrawingFile.
                                DimLinear.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimLinear.MyDimStyle.name)
                                DimLinear.DimDataUpdate()
                                DimLinear.regen()
                                DimLinear.BBoxupdate()
                            Case EntTypeEnum.dimention_aligned
                                Dim DimAligned As DimentionAligned = obj1
                                DimAligned.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAligned.MyDimStyle.name)
                                DimAligned.DimDataUpdate()
                                DimAligned.regen()
                                DimAligned.BBoxupdate()
                            Case EntTypeEnum.dimention_radius
                                Dim DimRadius As DimentionRadius = obj1
                                DimRadius.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimRadius.MyDimStyle.name)
                                DimRadius.DimDataUpdate()
                                DimRadius.regen()
                                DimRadius.BBoxupdate()
                            Case EntTypeEnum.dimention_diameter
                                Dim DimDiameter As DimentionDiameter = obj1
                                DimDiameter.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimDiameter.MyDimStyle.name)
                                DimDiameter.DimDataUpdate()
                                DimDiameter.regen()
                                DimDiameter.BBoxupdate()
                            Case EntTypeEnum.dimention_angular
                                Dim DimAngular As DimentionAngular = obj1
                                DimAngular.MyDimStyle = RibbonSetup.MainForm.DimentionStyles(DimAngular.MyDimStyle.name)
                                DimAngular.DimDataUpdate()
                                DimAngular.regen()
                                DimAngular.BBoxupdate()
                            ' Every other entity type is regenerated and given a fresh bounding
                            ' box.
                            Case Else
                                obj1.regen()
                                obj1.BBoxupdate()
                                If obj1.Type = EntTypeEnum.dimention_linear Then
                                    GeometryHelpers.ColorDrawing = False
                                    obj1.regen()
                                    obj1.BBoxupdate()
                                End If
                        End Select
                        If RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.X <> 0 Then
                        End If
                    Else
                        deletedEntity.Add(ent)
                    End If
                Next
                For Each ent As Object In deletedEntity
                    lyr.CollectionEntities.Remove(ent)
                Next
                deletedEntity = Nothing
            Next
            ' Map coordinates are marked invalid for the active viewport, then the viewport is
            ' applied, the display list rebuilt, the control repainted and the background image
            ' saved.
            RibbonSetup.MainForm.activePage.activeViewPort.mapkoordinatgecerli = False
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()

        Catch ex As Exception
            RibbonSetup.MainForm.ProcessRunning = False
            My.Forms.MainForm.PanelProgressBar.Visible = False
            MsgBox(ex.Message)
        End Try
        enhprojeadi_dxf = Nothing
    End Sub

End Module
End Namespace
