Imports ObjLib
Imports App.Resources

Namespace App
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
