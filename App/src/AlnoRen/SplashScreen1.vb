Option Compare Text
Imports ObjLib.GeometryHelpers
Namespace AlnoRen
''' <summary>
''' The splash window sets its own style, then does the startup loading on a timer tick. It then
''' either shows the main window or, after an accepted update, closes the application.
''' </summary>
Public Class SplashScreen1
    Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so these values override whatever the designer set for
        ' border and position.
        setformattributes()
    End Sub


    Private Sub setformattributes()

        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub
    ''' <summary>
    ''' Adds a folder to the native DLL search path; SplashScreen1_Load uses it for the
    ''' bitness-specific OpenAL folder.
    ''' </summary>
    Private Declare Auto Function SetDllDirectory Lib "kernel32.dll" Alias "SetDllDirectory" (ByVal p0 As String) As Boolean
    ''' <summary>
    ''' VersionCheck uses this to open the downloaded file once the user accepts the update.
    ''' </summary>
    Public Declare Auto Function ShellExecute Lib "Shell32" Alias "ShellExecute" (ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal pParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr

    Private Sub LoadTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles LoadTimer.Tick
        ' Turning the timer off first makes this handler run once; without it the tick would
        ' repeat the whole load after returning.
        LoadTimer.Enabled = False

        LabelProgress.Text = "Loading " & GetStr("13") & "..."
        ' The loading calls below block the UI thread, so Refresh is needed to paint the label now
        ' rather than after they finish.
        LabelProgress.Refresh()
        App.FontLoader.LoadAllFonts()


        LabelProgress.Text = "Loading " & GetStr("13") & "..."
        LabelProgress.Refresh()

        Call OpenHatchTypesiso()

        LabelProgress.Text = "Loading " & GetStr("13") & "..."
        LabelProgress.Refresh()

        Call OpenTextures()

        LabelProgress.Text = "CadBundle "

        LabelProgress.Refresh()

        ' VersionCheck returns True only when the user chose to install an update; every other
        ' outcome continues into the main window.
        If VersionCheck() = False Then
            My.Forms.MainWindow.Show()
            LoadTimer.Enabled = False
            Me.Hide()
            ' A new drawing is created only when the main window has no MDI child yet.
            If My.Forms.MainWindow.MdiChildren.Length = 0 Then App.DrawingCommands2.CreateNewDrawing(App.Resources.StringTable.GetDefaultDrawingName())
        Else

            Me.Close()
            Application.Exit()
            End

        End If

    End Sub


    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, so the label shows the
        ' process bitness, not the OS bitness.
        If (IntPtr.Size = 8) Then
            LabelEdition.Text = "64 Bit:"
        ElseIf (IntPtr.Size = 4) Then
            LabelEdition.Text = "32 Bit:"
        End If
        LabelProductName.Text = ""

        Dim productname As String = My.Application.Info.ProductName
        Select Case productname
            Case "SetCADI"
                LabelProductName.Text = "Product Version: "
            Case "AlnoRen"
                LabelProductName.Text = "Product Version:"
            Case "SetCADP"
                LabelProductName.Text = "Product Version: "
            Case "SetCADIW"
                LabelProductName.Text = "Product Version: "
        End Select

        ' The OpenAL subfolder next to the entry assembly is chosen to match the process bitness.
        ' A failed call throws out of Load.
        If Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso SetDllDirectory(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), If(IntPtr.Size = 8, "OpenAL\Win64", "OpenAL\Win32"))) = False Then
            Throw New ComponentModel.Win32Exception
        End If

        LabelVersion.Text = "v" & My.Application.Info.Version.ToString
        LabelCopyright.Text = My.Application.Info.Copyright.ToString

        Me.Icon = My.Resources.GetIcon33()
        ' The "en-US" default applies only when no value is stored; an empty string is replaced
        ' below: ENU gives en-US and any other Windows language gives de-DE.
        Dim langstr As String = GetSetting("AlnoRen PC", "Settings", "Language", "en-US")

        If langstr = "" Then
            If System.Globalization.CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName = "ENU" Then
                langstr = "en-US"
            Else
                langstr = "de-DE"

            End If
        End If

        Call GetLanguageSetting(langstr)

    End Sub
    Public Function VersionCheck() As Boolean
        ' Two product names, demo mode, or an UpdateCheck setting of 0 (also the default when
        ' unset) skip the online check entirely.
        If Application.ProductName = "ALNOREN 4" Or Application.ProductName = "SetCADI" Then
            Return False

        ElseIf My.Forms.MainWindow.demomode Then
            Return False
        ElseIf CInt(GetSetting("AlnoRen PC", "Settings", "UpdateCheck", 0)) = 0 Then
            Return False

        Else
            Try
                Dim URLstr As String = "https://updates.example/"

                Dim UpdateURL As String

                Dim doc As New System.Xml.XmlDocument 'The xml document

                ' A load failure or a missing node (SelectSingleNode returns Nothing) is caught by
                ' the outer Catch. That Catch shows a message and returns False, so startup
                ' continues.
                doc.Load(URLstr & "AlnorenVersions.xml") 'Load the xml file from the server.


                UpdateURL = doc.SelectSingleNode("AlnoRen4/VersionAlnoRen4").InnerText
                Dim oldlatestver As String = doc.SelectSingleNode("AlnoRen4/VersionAlnoRen4old").InnerText
                Dim middlelatestver As String = doc.SelectSingleNode("AlnoRen4/VersionMiddleDll").InnerText
                Dim acadhtversion As String = ""
                ' A missing local DLL throws inside this Try and leaves the version "". An empty
                ' version never equals a server version, so the update prompt appears.
                Try

                    Dim fpath As String = Application.StartupPath & "\acadht.dll"
                    Dim ht As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                    acadhtversion = FileVersionInfo.GetVersionInfo(fpath).FileVersion
                Catch ex As Exception
                End Try
                Dim ACADMIDDLEHTVERSION As String = ""

                Try
                    Dim fpathmiddle As String = Application.StartupPath & "\Acad.middle.dll"
                    Dim htmiddle As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                    ACADMIDDLEHTVERSION = FileVersionInfo.GetVersionInfo(fpathmiddle).FileVersion
                Catch ex As Exception

                End Try
                Dim URLDLL As String = ""

                Dim COPYFILE As String = "Acadht.dll"
                Dim pname = Application.ProductName

                ' COPYFILE defaults to Acadht.dll; only the two names in the second branch switch
                ' it to a8ht.dll.
                If pname = "ALNOREN 4" OrElse pname = "SetCADIW" Then

                ElseIf pname = "SetCADI" OrElse pname = "ALNOREN I" Then
                    COPYFILE = "a8ht.dll"
                ElseIf pname = "AlnoRen" OrElse pname = "ALNOREN P" Then
                    COPYFILE = "Acadht.dll"
                ElseIf pname = "SetCADP" Then
                    COPYFILE = "Acadht.dll"

                End If


                Try
                    ' The installer is downloaded to the Backup folder only when no copy is there
                    ' yet. A download error shows a message and returns False.
                    If System.IO.File.Exists(Application.StartupPath & "\Backup\" & COPYFILE) = False Then

                        Try
                            Call My.Computer.Network.DownloadFile(UpdateURL & "Dll/" & COPYFILE, Application.StartupPath & "\Backup\" & COPYFILE)
                        Catch ex As Exception
                            MsgBox("Download Error:" & ex.Message)
                            Return False
                        End Try
                    End If
                    Dim ht As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                    URLDLL = FileVersionInfo.GetVersionInfo(Application.StartupPath & "\Backup\" & COPYFILE).FileVersion

                Catch ex As Exception

                End Try

                ' If the server's VersionDll differs from the backup copy's file version, the copy
                ' is deleted and fetched again. This includes an empty URLDLL, where the version
                ' could not be read.
                If doc.SelectSingleNode("AlnoRen4/VersionDll").InnerText <> URLDLL Then

                    Try
                        System.IO.File.Delete(Application.StartupPath & "\Backup\" & COPYFILE)
                        Call My.Computer.Network.DownloadFile(UpdateURL & "Dll/" & COPYFILE, Application.StartupPath & "\Backup\" & COPYFILE)
                    Catch ex As Exception
                        MsgBox("Download Error:" & ex.Message)
                        Return False
                    End Try

                End If
                'check if the latest version is different to the current version
                If oldlatestver <> acadhtversion Or ACADMIDDLEHTVERSION <> middlelatestver Then

                    ' Answering Yes opens the backup file through the shell and returns True,
                    ' which makes the caller exit. Answering No falls through to return False.
                    If MsgBox("A new version is available. Do you want to install it now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                        ShellExecute(IntPtr.Zero, "open", Application.StartupPath & "\Backup\" & COPYFILE, 1, 1, 1)
                        Return True
                    End If
                End If
            Catch ex As Exception

                MsgBox(ex.Message, MsgBoxStyle.MsgBoxSetForeground, "Online Update Error")
            End Try
            Return False

        End If
    End Function

End Class

End Namespace
