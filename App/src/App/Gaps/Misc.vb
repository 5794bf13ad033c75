' App-only members, holders and helpers that the App's files use and no file holds.
Imports System.Runtime.InteropServices
Imports ObjLib
Imports App.Resources

''' <summary>A callback with no arguments (the main window's deactivate cache, the help window's close).</summary>
Public Delegate Sub CloseCallback()

Namespace App
    ''' <summary>Names and state words of the command start (CadCommandHelper.StartCommand): the idle and trim states,
    ''' the value box's first field, the history prefixes and the command words (the command-line words of StringTable).</summary>
    Public NotInheritable Class LanguageData
        Public Const enterPointofCommandName As String = ""
        Public Const ComplateCurve As String = "stateCurveComplete"
        Public Const TrimCurve As String = "stateTrimSelect"
        Public Const TextPosionZero As String = "0"
        Public Const Command As String = "Command: "
        Public Const PolyLineAlt As String = "Polyline: "
        Public Const Vektor As String = "VECTOR"
        Public Shared ReadOnly Property Line As String = StringTable.GetString150
        Public Shared ReadOnly Property LineAlt As String = StringTable.GetString151
        Public Shared ReadOnly Property LineLisp As String = StringTable.GetString152
        Public Shared ReadOnly Property PolylineCommand As String = StringTable.GetString167
        Public Shared ReadOnly Property Circle As String = StringTable.GetString240
        Public Shared ReadOnly Property Arc As String = StringTable.GetString126
        Public Shared ReadOnly Property Splie As String = StringTable.GetString213
        Public Shared ReadOnly Property Ellipse As String = StringTable.GetString161
        Public Shared ReadOnly Property Point As String = StringTable.GetString249
        Public Shared ReadOnly Property Rectangle As String = StringTable.GetString156
        Public Shared ReadOnly Property Polygon As String = StringTable.GetString158
        Public Shared ReadOnly Property Hatch As String = StringTable.GetString205
    End Class

    ''' <summary>The caret ticks of the text editors (CadCommandHelper.CursorTimer, 500 ms).</summary>
    Friend NotInheritable Class EventHooks
        Public Shared ReadOnly Instance As New EventHooks()
        ''' <summary>Multiline text: the editor form, shown hidden with the main window as owner, appears on the first tick; the caret blinks.</summary>
        Friend Sub OnShown(ByVal sender As Object, ByVal e As EventArgs)
            If GeometryHelpers.MTextForm IsNot Nothing AndAlso Not GeometryHelpers.MTextForm.Visible Then GeometryHelpers.MTextForm.Visible = True
            CadCommandHelper.DrawActiveTextCursor()
        End Sub
        ''' <summary>Single-line text: the caret blinks.</summary>
        Friend Sub OnClosing(ByVal sender As Object, ByVal e As EventArgs)
            CadCommandHelper.DrawDraftTextCursor()
        End Sub
    End Class

    ''' <summary>OsnapType 6: tracking parallel to a segment (the second point of the track is used).</summary>
    Public Enum Osnap
        parallel = 6
    End Enum

    ''' <summary>Pole label kinds (attribute EtiketTipi).</summary>
    Public Enum EtiketType
        IdDirekAdet = 1
    End Enum

    ''' <summary>Holders of the planning blocks' attribute tags and block type names.</summary>
    Public Module PlanningNames
        Public Const InsertTip As String = "TIP"
        Public Const InsertTuru As String = "TURU"
        Public Const Direkler As String = "Direk"
        Public Const TrafoDirek As String = "TrafoDirek"
        Public Const TrafoMerkezi As String = "TrafoMerkezi"
        Public Const Pano As String = "Pano"
        Public Const TrafoAyak As String = "TrafoAyak"
    End Module

    ''' <summary>The layer the pole command draws on.</summary>
    Public NotInheritable Class DRAWING_LAYER
        Public Shared ReadOnly Property dLayer As String
            Get
                Return StringTable.DefaultLayerName
            End Get
        End Property
    End Class

    ''' <summary>TypeAlt of a pole (761).</summary>
    Public Enum MainEntGuids
        direk = 761
    End Enum

    Partial Module SelectionOps
        ''' <summary>The layer of the temporary edge lines.</summary>
        Private Function LayerColor1() As String
            Return StringTable.DefaultLayerName
        End Function
    End Module

    Partial Module DrawingCommands
        Private Const txtBOS As String = ""
        Private Const KotlandirilSecilenNok_ As String = "The selected point is not a pole or a profile point."
        Private ReadOnly Property StandardTextStyleName As String
            Get
                Return StringTable.DefaultTextStyleName
            End Get
        End Property

        ''' <summary>Adds the block insert being placed (CanvasDrawing.BlockInsertTool, with its point, scale and angle)
        ''' with its block's attributes to the drawing, then ends the command.</summary>
        Public Sub CommitBlockInsert()
            Dim t As BlockInsert = CanvasDrawing.BlockInsertTool
            If t Is Nothing OrElse t.blok1 Is Nothing Then Exit Sub
            Dim lyr As Layers = Nothing, clr As New AciColor, lt As CizgiTipi = Nothing, lw As ObjLib.LineWeight = ObjLib.LineWeight.ByLayer
            ReadActiveLayerStyle(lyr, clr, lt, lw)
            If t._Layer IsNot Nothing Then lyr = t._Layer
            If t._Color IsNot Nothing Then clr = t._Color
            Dim id As Integer = If(RibbonSetup.MainForm.BlockEditBaslandi, 0, GeometryHelpers.GetGlID)
            Dim ins As New BlockInsert(t.Origin, t.Scale, t.Angle, t.BlockName, id, lyr, clr, lt, lw)
            ins.TypeAlt = t.TypeAlt
            UpdateAttributs(ins)
            AddEntity(ins)
            RibbonSetup.MainForm.DrawingMode = 0
            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
        End Sub

        ''' <summary>Inserts the block named in the insert form at point 1 with the form's scale and angle, on the
        ''' active layer, with DrawingMode_alt as its TypeAlt (the planning route's poles).</summary>
        Public Sub InsertBlock()
            Dim name As String = BlockInsertForm.BlockName
            If Not RibbonSetup.MainForm.BlokCollection.Contains(name) OrElse RibbonSetup.MainForm.CadPolylinePoints.Count < 2 Then Exit Sub
            Dim lyr As Layers = Nothing, clr As New AciColor, lt As CizgiTipi = Nothing, lw As ObjLib.LineWeight = ObjLib.LineWeight.ByLayer
            ReadActiveLayerStyle(lyr, clr, lt, lw)
            Dim f As BlockInsertForm = GeometryHelpers.InsertForm
            Dim sc As New Vector(1, 1, 1), ang As New Vector(0, 0, 0)
            If f IsNot Nothing Then
                sc = New Vector(f.BlkScaleX, f.BlkScaleY, f.BlkScaleZ)
                ang.Z = f.BlkAngle
                If sc.X = 0 Then sc = New Vector(1, 1, 1)
            End If
            Dim id As Integer = If(RibbonSetup.MainForm.BlockEditBaslandi, 0, GeometryHelpers.GetGlID)
            Dim ins As New BlockInsert(RibbonSetup.MainForm.CadPolylinePoints(1).Location, sc, ang, name, id, lyr, clr, lt, lw)
            ins.TypeAlt = RibbonSetup.MainForm.DrawingMode_alt
            AddEntity(ins)
        End Sub

        ''' <summary>Draws the picked points as one polyline with the given style (a route the planning tool keeps as a set).</summary>
        Public Sub AddDrawingPolylineSet(ByVal bknot As Boolean, ByVal lyr As Layers, ByVal clr As AciColor, ByVal clrtype As Boolean, ByVal ltp As CizgiTipi, ByVal Lwg As LineWeight)
            Dim pts As PolylineVertex() = RibbonSetup.MainForm.CadPolylinePoints
            If pts.Length < 3 Then Exit Sub
            Dim arr(pts.Length - 2) As PolylineVertex
            For i As Integer = 1 To pts.Length - 1
                arr(i - 1) = pts(i)
            Next
            CreatePolyline(StringTable.DefaultName(), False, bknot, lyr, clr, clrtype, ltp, Lwg, arr)
        End Sub
    End Module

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

Namespace App
    Partial Module RubberBandPreview
        ''' <summary>Other names of the arc rubber-band preview (ArcPreview).</summary>
        Public Property CadEleman As ArcEntity
            Get
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ArcPreview = value
            End Set
        End Property
        Public Property age As ArcEntity
            Get
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ArcPreview = value
            End Set
        End Property
        Public Property PreviewArc As ArcEntity
            Get
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ArcPreview = value
            End Set
        End Property
    End Module

    Partial Module CadCommandHelper
        ''' <summary>Polyline width entry in progress.</summary>
        Public IsWidthActive As Boolean
        ''' <summary>Rectangle with filleted corners, and the fillet radius (0 for square corners).</summary>
        Public UseRoundedCorners As Boolean
        Public RoundCorners As Double
    End Module

    Partial Module DrawingCommands
        ''' <summary>Starts placing the block named in the insert form with its scale and angle (as the insert command does): the preview follows the cursor and a click inserts it.</summary>
        Public Sub BeginBlockInsert()
            Dim name As String = BlockInsertForm.BlockName
            If Not RibbonSetup.MainForm.BlokCollection.Contains(name) Then Exit Sub
            CanvasDrawing.BlockInsertTool = New BlockInsert()
            CanvasDrawing.BlockInsertTool.Scale = New Vector(BlockInsertForm.BlkScaleX, BlockInsertForm.BlkScaleY, BlockInsertForm.BlkScaleZ)
            CanvasDrawing.BlockInsertTool.Angle.Z = BlockInsertForm.BlkAngle
            CanvasDrawing.BlockInsertTool.BlockName = name
            CanvasDrawing.BlockInsertTool.blok1 = CType(RibbonSetup.MainForm.BlokCollection(name), Block)
            CanvasDrawing.BlockInsertTool._Layer = RibbonSetup.MainForm.activePage.ActiveLayerIndex
            CanvasDrawing.BlockInsertTool._Color = New AciColor(256)
            CanvasDrawing.BlockInsertTool.regen()
            RibbonSetup.MainForm.CadPolylinePoints = New PolylineVertex(0) {}
            RibbonSetup.MainForm.DrawingMode = 9
            RibbonSetup.EmptySetting = StringTable.GetString193
            CadCommandHelper.SetCommandLineText(StringTable.GetString143, 0, GeometryHelpers.GetStr(StringTable.GetString192) & StringTable.GetString145)
        End Sub

        ''' <summary>Inserts the prepared block insert (CanvasDrawing.BlockInsertTool) at point 1 (the callers' API insert).</summary>
        Public Sub Ekle()
            If RibbonSetup.MainForm.CadPolylinePoints.Count < 2 Then Exit Sub
            CanvasDrawing.BlockInsertTool.Origin = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            CommitBlockInsert()
        End Sub

        ''' <summary>Finishes the running command with the points given so far (the power-line tool's finish call).</summary>
        Public Sub FinishInstallation()
            If RibbonSetup.MainForm IsNot Nothing AndAlso RibbonSetup.MainForm.DrawingMode <> 0 Then CadCommandHelper.DispatchDrawingCommand()
        End Sub
    End Module
End Namespace

Namespace AlnoRen
    Partial Public Class NavigateForm
        ''' <summary>The navigator's buttons (with ViewToolStrip and ViewPanel), created disabled, as the document code enables them.</summary>
        Friend ReadOnly Property NavigateToolStrip As ToolStripItem
            Get
                Return ToolStripPan
            End Get
        End Property
        Friend ReadOnly Property NavigatePanel As ToolStripItem
            Get
                Return ToolStripZoomWin
            End Get
        End Property
    End Class

    Partial Public Class quickaccessform
        ''' <summary>The quick access strip and its window, as the document code enables them.</summary>
        Friend ReadOnly Property QuickAccessToolStrip As ToolStrip
            Get
                Return MenuStrip
            End Get
        End Property
        Friend ReadOnly Property QuickAccessPanel As Control
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace
