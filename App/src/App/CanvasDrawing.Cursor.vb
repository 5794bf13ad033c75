Option Compare Text

Imports ObjLib

Namespace App
Partial Module CanvasDrawing
    ''' <summary>The cursor of the overlay frame: the running command's preview from its picks to the cursor
    ''' (w = the index of the last pick), the block being inserted (mode 9 only: the last block stays in
    ''' BlockInsertTool after the insert ends), then the crosshair.</summary>
    Public Sub DrawCursor(xhair As Point, outpt As Vector)
        Dim w As Integer = RibbonSetup.MainForm.CadPolylinePoints.Count - 1
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 1 : RubberBandPreview.DrawRubberBand(w, outpt)
            Case 3, 47, 300, 301 : RubberBandPreview.DrawPolylineRubberBand(w, outpt)
            Case 4 : RubberBandPreview.DrawCircleRadiusPreview(w, outpt)
            Case 6 : If RibbonSetup.MainForm.DrawingMode_alt = 1 Then RubberBandPreview.DrawArcFromThreePointsPreview(w, outpt)
            Case 40 : RubberBandPreview.DrawCircleThreePointPreview(w, outpt)
            Case 41 : RubberBandPreview.DrawCenterCirclePreview(w, outpt)
            Case 42 : RubberBandPreview.DrawDiameterCirclePreview(w, outpt)
            Case 19 : RubberBandPreview.DrawDimensionPreview(w, outpt)
            Case 133 : RubberBandPreview.DrawEllipsePreview(w, outpt)
            Case 140 : RubberBandPreview.DrawImagePreview(w, outpt)
        End Select
        If RibbonSetup.MainForm.DrawingMode = 9 Then DrawSnapPreview(xhair, outpt)
        DrawPointPrompt(xhair, outpt)
    End Sub
End Module
End Namespace
