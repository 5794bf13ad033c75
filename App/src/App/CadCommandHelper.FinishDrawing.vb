' Finishes or advances CAD input for the form held in RibbonSetup.MainForm, and manages the
' command line and in-place text editing. DispatchDrawingCommand reads the picked points in
' CadPolylinePoints and DrawingMode, then hands off to the matching drawing, edit, print or PDF
' routine, or clears the mode and points. CopySelectedEntityText copies the listing text of
' selected entities into KomutCollection. SetCommandLineText writes to CommandInput or
' CommandLine, and in modes 2020 to 2024 it edits draft text or the mtext preview at the caret.
' GetCommandLineText supplies the prefix for coordinate echoes. Option Compare Text makes every =
' and <> string comparison here, such as the EmptySetting checks, compare as text rather than
' binary.
Option Compare Text
Imports OpenTK
Imports System.Runtime.InteropServices
Imports System.Math
Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports App.Resources

Namespace App
Partial Module CadCommandHelper


    ''' <summary>
    ''' Runs when a pick or Enter should advance the active command. Most modes act only once a set
    ''' number of points has been picked. Some modes reset DrawingMode to 0 and replace
    ''' CadPolylinePoints with a one-slot array, and that is what lets the final block restore the
    ''' default prompt.
    ''' </summary>
    Public Sub DispatchDrawingCommand()
        Dim NoktaSayisi As Integer
        Dim PNoktaSayisi As Integer
        Dim fark As Vector
        Dim p1 As Vector
        Dim p2 As Vector
        Dim genislik As Double, yukseklik As Double
        Dim arg1, arg2, arg3 As String
        With RibbonSetup.MainForm
            ' Slot 0 stays unused, because every reset creates a one-slot array and picks are read
            ' from index 1. So Count - 1 is the number of picks: after two picks Count is 3 and
            ' NoktaSayisi is 2. PNoktaSayisi holds the same value.
            NoktaSayisi = (.CadPolylinePoints.Count - 1)
            PNoktaSayisi = (.CadPolylinePoints.Count - 1)
            '//// polyline istisna !!!!
            If .Flag_Polyline = 60 AndAlso ((.DrawingMode <> 1) And (.DrawingMode <> 3) And (.DrawingMode <> 300) And
                    (.DrawingMode <> 301) And (.DrawingMode <> 18) And (.DrawingMode <> 51)) Then
                ' When Flag_Polyline is 60 and the mode is not 1, 3, 300, 301, 18 or 51, the
                ' current mouse point is appended as a new last vertex. The code then calls
                ' HandleCommand and returns before the dispatch, so no mode action and no
                ' CizimListUpdate run. Mode 47 is not in the exclusion list, so with flag 60 it
                ' takes this path and not the CreatePolyline case.
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(NoktaSayisi + 1)
                .CadPolylinePoints(NoktaSayisi + 1).Location = .newMousePt
                ' PNoktaSayisi equals NoktaSayisi here, so this resize keeps the length just set
                ' and writes the same last slot again.
                ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(PNoktaSayisi + 1)
                .CadPolylinePoints(PNoktaSayisi + 1).Location = .newMousePt
                ' Clearing the flag means a later call with the same mode no longer matches the 60
                ' test and reaches the normal dispatch.
                .Flag_Polyline = 0
                HandleCommand(StringTable.CachedString122())
                Exit Sub
            End If
            NoktaSayisi = (.CadPolylinePoints.Count - 1)
            PNoktaSayisi = (.CadPolylinePoints.Count - 1)
            ' DegisiklikVar is set for every mode that gets past the exception branch, even when
            ' no case below does anything.
            .DegisiklikVar = True
            Select Case .DrawingMode
                Case 1
                    If .Flag_Polyline > 20 Then
                        ' Enter: a ray or construction line (drawn at each pick) ends as LINE does.
                        If .DrawingMode_alt > 1 Then .DrawingMode_alt = 1
                        DrawingCommands.DrawPolylineSegments()
                    End If
                    If .DrawingMode_alt > 1 And NoktaSayisi > 1 Then
                        DrawingCommands.DrawPolylineSegments()
                    End If
                Case 2
                    ' Mode 2 draws a polygon after one pick in sub-mode 2, but only while both
                    ' PolygonRadiusScreenON and PolygonAngleScreenON are False. After two picks it
                    ' passes the points to RunEntityCommand as a polyline.
                    If NoktaSayisi = 1 AndAlso .DrawingMode_alt = 2 AndAlso (Not PolygonRadiusScreenON And Not PolygonAngleScreenON) Then
                        DrawingCommands.DrawPolygon()
                    End If
                    If NoktaSayisi = 2 Then
                        PolylineCommandModule.RunEntityCommand(EntityType.Polyline, StringTable.CachedString122(), 2)
                    End If
                Case 3, 47, 300, 301
                    ' The flag must lie strictly between 20 and 90. For example, 60 qualifies, and
                    ' modes 3, 300 and 301 are excluded from the exception branch, so they reach
                    ' this call.
                    If .Flag_Polyline > 20 And .Flag_Polyline < 90 Then
                        DrawingCommands.CreatePolyline()
                    End If
                Case 4, 41, 42, 44
                    ' Modes 4, 41, 42 and 44 share one circle routine and wait for exactly two
                    ' picks.
                    If NoktaSayisi = 2 Then
                        DrawingCommands.DrawCircleByCenterRadius()
                    End If
                Case 5
                    ' Mode 5 creates a point entity on every call, whatever the number of picks.
                    DrawingCommands.CreatePointEntity()
                Case 6
                    ' With exactly three picks, DrawingMode_alt from 1 to 10 chooses the circle or
                    ' arc construction, and any other sub-mode does nothing. With any other count,
                    ' the last picked point is echoed to the history instead.
                    If NoktaSayisi = 3 Then
                        Select Case .DrawingMode_alt
                            Case 1
                                DrawingCommands.DrawCircle()
                            Case 2
                                DrawingCommands.DrawArcFromPointAngles()
                            Case 3
                                DrawingCommands.DrawArcFromPointSweep()
                            Case 4
                                DrawingCommands.DrawArcByBulge()
                            Case 5
                                DrawingCommands.DrawFilletArc()
                            Case 6
                                DrawingCommands.DrawArcThroughThreePoints()
                            Case 7
                                DrawingCommands.DrawArcByRadiusThroughPoints()
                            Case 8
                                DrawingCommands.DrawArcCenterThroughPoints()
                            Case 9
                                DrawingCommands.DrawArcCenterSweepAngle()
                            Case 10
                                DrawingCommands.DrawArc()
                        End Select
                    Else
                        ' Each coordinate is formatted with the CachedString424 pattern. Then
                        ' every occurrence of CachedString425 is replaced by CachedString426
                        ' (start 1, count -1 means all, text comparison).
                        arg1 = Replace(Format(.CadPolylinePoints(NoktaSayisi).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        arg2 = Replace(Format(.CadPolylinePoints(NoktaSayisi).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        arg3 = Replace(Format(.CadPolylinePoints(NoktaSayisi).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        ' The history entry is the current command-line text, then
                        ' CachedString143, then X, Y and Z joined by CachedString658.
                        .KomutCollection.Add(GetCommandLineText() + StringTable.CachedString143() + arg1 + StringTable.CachedString658() + arg2 + StringTable.CachedString658() + arg3)
                    End If
                Case 10
                    If .Flag_Polyline > 20 Then
                        DrawingCommands.CreateHatch()
                    End If
                Case 11
                    ' Mode 11 finishes after a single pick. It resets the mode and the point array
                    ' to one slot, so NoktaSayisi reads 0 on the next call.
                    If NoktaSayisi = 1 Then
                        ' ID reports the point's X, Y and Z as a point pick does.
                        arg1 = Replace(Format(.CadPolylinePoints(1).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        arg2 = Replace(Format(.CadPolylinePoints(1).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        arg3 = Replace(Format(.CadPolylinePoints(1).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), 1, -1, CompareMethod.Text)
                        .KomutCollection.Add(GetCommandLineText() + StringTable.CachedString143() + arg1 + StringTable.CachedString658() + arg2 + StringTable.CachedString658() + arg3)
                        ShowCommandTooltips()
                        .DrawingMode = 0
                        .CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                Case 12
                    ' Mode 12 calls CreateBox3D on every call without checking the pick count.
                    DrawingCommands.CreateBox3D()
                Case 18
                    ' Mode 18 is excluded from the exception branch, so a leader is inserted once
                    ' two or more points exist, whatever the flag.
                    If NoktaSayisi > 1 Then
                        DrawingCommands.InsertPolylineLeader()
                    End If
                Case 19
                    ' When EmptySetting matches CachedString536, two or more picks are enough. The
                    ' Exit Sub also skips the final prompt reset and CizimListUpdate. Without it,
                    ' a third pick would call CreateDimension a second time through the test
                    ' below.
                    If NoktaSayisi > 1 AndAlso RibbonSetup.EmptySetting = StringTable.CachedString536() Then
                        DrawingCommands.CreateDimension()
                        Exit Sub
                    End If
                    If NoktaSayisi = 3 Then
                        DrawingCommands.CreateDimension()
                    End If
                Case 33, 36, 37, 38, 39
                    ' Modes 33 to 39 create nothing here. After two picks they only clear
                    ' DrawingMode and the points, and the same holds for the separate 34 and 35
                    ' cases.
                    If NoktaSayisi = 2 Then
                        .DrawingMode = 0
                        .CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                Case 34
                    If NoktaSayisi = 2 Then
                        .DrawingMode = 0
                        .CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                Case 35
                    If NoktaSayisi = 2 Then
                        .DrawingMode = 0
                        .CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                Case 40
                    ' The three-point circle waits for exactly three picks. A fourth pick would
                    ' not trigger it.
                    If NoktaSayisi = 3 Then
                        DrawingCommands.DrawCircleThreePoint()
                    End If
                Case 51
                    ' Mode 51 is excluded from the exception branch, and PlaceDirekOnProfile runs
                    ' on every call.
                    DrawingCommands.PlaceDirekOnProfile()
                Case 133
                    If NoktaSayisi = 3 Then
                        DrawingCommands.DrawEllipseFromPoints()
                    End If
                Case 140
                    ' The image is inserted after two picks, or at any pick count while
                    ' ImageScaleFix is True.
                    If NoktaSayisi = 2 Or ImageScaleFix Then
                        DrawingCommands.InsertImage()
                    End If
                Case 200
                    If NoktaSayisi > 0 Then
                        ' The first pick becomes the block base point. StartCommand then receives
                        ' one of two command strings, depending on BlockEditBaslandi. DrawingMode
                        ' is not reset here, so the final prompt reset depends on what
                        ' StartCommand leaves.
                        BlockDefinition.BasePt = .CadPolylinePoints(1).Location
                        If Not .BlockEditBaslandi Then
                            StartCommand(StringTable.CachedString179())
                        Else
                            StartCommand(StringTable.CachedString182())
                        End If
                        .CadPolylinePoints = New PolylineVertex(0) {}
                    End If
                Case 1500
                    If NoktaSayisi = 2 Then
                        GripMover.CommitPolylineMove()
                    End If
                Case 1501
                    ' A nonzero LastAngle applies the rotation at once. Otherwise rotation needs
                    ' two picks unless EmptySetting matches CachedString561, or four picks when
                    ' EmptySetting matches CachedString122.
                    If LastAngle <> 0 Then
                        RotateTool.ApplyRotation()
                    Else
                        If NoktaSayisi = 2 And RibbonSetup.EmptySetting <> StringTable.CachedString561() Then
                            RotateTool.ApplyRotation()
                        End If
                        If NoktaSayisi = 4 And RibbonSetup.EmptySetting = StringTable.CachedString122() Then
                            RotateTool.ApplyRotation()
                        End If
                    End If
                Case 1502
                    If NoktaSayisi = 2 Then
                        ' After the curve is created, the viewport is reapplied, repainted and
                        ' saved as background while DrawingMode is 0. Then a two-slot array is
                        ' seeded with the mouse point at index 1, so NoktaSayisi reads 1 next time
                        ' and the next curve starts where this one ended.
                        CopyCommands.CreateSHPcurve()
                        .DrawingMode = 0
                        SceneRenderer.ApplyViewport(.activePage.activeViewPort)
                        .glControlPaint()
                        .savebackgroundimage()
                        .CadPolylinePoints = New PolylineVertex(1) {}
                        .CadPolylinePoints(1).Location = .newMousePt
                        ' Mode 1502 is restored before the final check, so the command line is not
                        ' reset and the command keeps running.
                        .DrawingMode = 1502
                        RibbonSetup.EmptySetting = StringTable.CachedString556()
                    End If
                Case 1503
                    If NoktaSayisi = 2 Then
                        MirrorCommands.MirrorSelection()
                    End If
                Case 1504
                    If NoktaSayisi = 2 Then
                        ' Selected grips move by the offset from the first pick to the second.
                        ' Then the selection is cleared, the mode and points are reset, and the
                        ' view is repainted and saved as background.
                        GripMover.MoveSelectedGrips(.CadPolylinePoints(1).Location, .CadPolylinePoints(2).Location)
                        .SelectedGlListNo.Clear()
                        .DrawingMode = 0
                        .CizimListUpdate(0)
                        .CadPolylinePoints = New PolylineVertex(0) {}
                        .glControlPaint()
                        .savebackgroundimage()
                    End If
                Case 1505
                    ' A positive LastRadius is applied directly as the scale factor. If two picks
                    ' also exist, ApplyScale runs a second time in the same call with the factor
                    ' below.
                    If LastRadius > 0 Then
                        ScaleTool.ApplyScale(LastRadius)
                    End If
                    If NoktaSayisi = 2 Then
                        ' The offset runs from the first pick to the current mouse point, not to
                        ' the second pick. The factor is 5 times its norm2 divided by the viewport
                        ' width: a norm2 of 100 on a 1000-wide viewport gives 0.5.
                        fark = .newMousePt - .CadPolylinePoints(1).Location
                        ScaleTool.ApplyScale(5 * fark.norm2() / .activePage.activeViewPort.ScreenRect.Width)
                    End If
                Case 9001
                    If NoktaSayisi > 1 Then
                        ' The print window is built from two corner picks in any order. For p1
                        ' (10,40) and p2 (30,20), the center is (20,30), SelectedWindow is
                        ' (20,20,0) and PrinterWindowRect is (10,20,20,20), converted to Single.
                        My.Forms.MainWindow.ActivePrintPrev.PrintCenter = (.CadPolylinePoints(1).Location + .CadPolylinePoints(2).Location) / 2
                        My.Forms.MainWindow.ActivePrintPrev.SelectedWindow = New Vector(Abs(.CadPolylinePoints(1).Location.X - .CadPolylinePoints(2).Location.X), Abs(.CadPolylinePoints(1).Location.Y - .CadPolylinePoints(2).Location.Y), 0)
                        p1 = .CadPolylinePoints(1).Location
                        p2 = .CadPolylinePoints(2).Location
                        genislik = Abs(p2.X - p1.X)
                        yukseklik = Abs(p2.Y - p1.Y)
                        My.Forms.MainWindow.ActivePrintPrev.PrinterWindowRect = New RectangleF(CSng(Min(p1.X, p2.X)), CSng(Min(p1.Y, p2.Y)), CSng(genislik), CSng(yukseklik))
                        .CadPolylinePoints = New PolylineVertex(0) {}
                        .DrawingMode = 0
                        ' The print preview is shown owned by MainWindow only after the mode and
                        ' points are cleared.
                        My.Forms.MainWindow.ActivePrintPrev.Show(My.Forms.MainWindow)
                    End If
                Case 9002
                    ' The PDF object is driven late-bound. The property named by CachedString656
                    ' is set to the first pick, then the method named by CachedString657 is
                    ' invoked with the form. There is no count check, so index 1 must already
                    ' exist.
                    CallByName(My.Forms.MainWindow.ActivePDFObj, StringTable.CachedString656(), CallType.Let, .CadPolylinePoints(1).Location)
                    .CadPolylinePoints = New PolylineVertex(0) {}
                    .DrawingMode = 0
                    CallByName(My.Forms.MainWindow.ActivePDFObj, StringTable.CachedString657(), CallType.Method, RibbonSetup.MainForm)
            End Select
            ' The default prompt returns only when a case above reset DrawingMode to 0, or when it
            ' was already 0.
            If .DrawingMode = 0 Then
                SetCommandLineText(StringTable.CachedString143(), Keys.None, GetStr(StringTable.CachedString144()) + StringTable.CachedString145())
            End If
            ' The entity list is refreshed at the end of every call, except for the early exits in
            ' the exception branch and the dimension case.
            .CizimListUpdate(0)
        End With
    End Sub

    ''' <summary>
    ''' Each layer stores entities as IntPtr values of GCHandles. For every selected entity, the
    ''' GetList text is split on vbCrLf, CachedString659 and CachedString660 are replaced by
    ''' CachedString122 in each piece, and every piece is added to the history. Any exception is
    ''' swallowed. Lines added before it stay, and the prompt reset, focus and history window steps
    ''' are skipped.
    ''' </summary>
    Public Sub CopySelectedEntityText()
        Dim handle As GCHandle
        Dim d As Entity
        Try
            For Each L As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                For Each pointer As IntPtr In L.CollectionEntities
                    ' FromIntPtr only recovers the existing handle from the stored pointer, and
                    ' the handle stays allocated.
                    handle = GCHandle.FromIntPtr(pointer)
                    d = CType(handle.Target, Entity)
                    If d.Selected = True Then
                        Dim a() As String = d.GetList.Split(vbCrLf)
                        For m As Integer = 0 To a.Count - 1
                            a(m) = Replace(a(m), StringTable.CachedString659(), StringTable.CachedString122(), 1, -1, CompareMethod.Text)
                            a(m) = Replace(a(m), StringTable.CachedString660(), StringTable.CachedString122(), 1, -1, CompareMethod.Text)
                            RibbonSetup.MainForm.KomutCollection.Add(a(m))
                        Next
                    End If
                Next
            Next
            SetCommandLineText(StringTable.CachedString143(), Keys.None, GetStr(StringTable.CachedString144()) + StringTable.CachedString145())
            ' After copying, the prompt is reset, the GL control gets focus back and the history
            ' window is shown.
            ShowCommandTooltips()
            RibbonSetup.MainForm.ActiveGlControl.Focus()
            ShowHistoryWindow()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Routes text by key and target. With no key, CommandInput is cleared first. With no key and
    ''' yazi equal to CachedString122, the default prompt is shown and the method returns. In
    ''' text-edit modes, a key edits the draft or preview text. Back trims CommandInput. Otherwise
    ''' yazi is appended to CommandInput when hedef is CachedString661, or replaces CommandLine.
    ''' </summary>
    Public Sub SetCommandLineText(ByVal hedef As String, ByVal tus As Keys, ByVal yazi As String)
        If tus = Keys.None Then
            My.Forms.MainWindow.CommandInput.Text = StringTable.CachedString122()
        End If
        ' This check runs after CommandInput is cleared, so an empty-style call both clears the
        ' input and restores the prompt, with the caret placed and focus set.
        If yazi = StringTable.CachedString122() And tus = Keys.None Then
            My.Forms.MainWindow.CommandLine.Text = GetStr(StringTable.CachedString144()) + StringTable.CachedString145()
            LayoutCommandLine()
            My.Forms.MainWindow.CommandInput.SelectionStart = My.Forms.MainWindow.CommandInput.Text.Length
            My.Forms.MainWindow.CommandInput.Focus()
            Exit Sub
        End If
        If tus = Keys.None Then
            My.Forms.MainWindow.CommandLine.Text = yazi
        ElseIf RibbonSetup.EmptySetting = StringTable.CachedString633() AndAlso (RibbonSetup.MainForm.DrawingMode = 2020 Or RibbonSetup.MainForm.DrawingMode = 2022 Or RibbonSetup.MainForm.DrawingMode = 2023 Or RibbonSetup.MainForm.DrawingMode = 2024) Then
            Dim metin As String = StringTable.CachedString122()
            Dim bas As Integer = 0
            Dim son As Integer = 0
            Dim tur As Object = Nothing
            With RibbonSetup.MainForm
                ' Modes 2020 and 2023 edit TaslakText (tur 1). Caret and anchor are swapped when
                ' needed so bas <= son whichever way the selection was made.
                If .DrawingMode = 2020 Or .DrawingMode = 2023 Then
                    metin = .TaslakText.textStr
                    bas = .TaslakText.BeamPos
                    son = .TaslakText.BeamPos2
                    If bas > son Then
                        bas = .TaslakText.BeamPos2
                        son = .TaslakText.BeamPos
                    End If
                    tur = 1
                End If
                If .DrawingMode = 2022 Or .DrawingMode = 2024 Then
                    bas = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos
                    son = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2
                    tur = 2
                End If
                If tus <> Keys.None Then
                    If tur = 1 Then
                        Select Case tus
                            ' Backspace needs a caret above 0. With a selection, bas is raised by
                            ' one so the Left trim below removes only the selected span: "abcdef"
                            ' with bas 1 and son 3 becomes "adef". With a collapsed caret at 2,
                            ' the character before it goes: "abcdef" becomes "acdef".
                            Case Keys.Back
                                If .TaslakText.BeamPos > 0 Then
                                    If metin.Length > 0 And bas > -1 Then
                                        If bas <> son Then
                                            bas = bas + 1
                                        End If
                                        Dim onKisim As String = Mid(metin, 1, bas)
                                        Dim arkaKisim As String = StringTable.CachedString122()
                                        If metin.Length - son > 0 And son < metin.Length Then
                                            arkaKisim = Mid(metin, son + 1, metin.Length - son + 1)
                                        End If
                                        If onKisim.Length > 0 Then
                                            onKisim = Left(onKisim, onKisim.Length - 1)
                                        End If
                                        metin = onKisim + arkaKisim
                                    Else
                                        metin = yazi
                                    End If
                                    ' A caret right of its anchor collapses onto the anchor. A
                                    ' collapsed caret moves left by one. A caret left of the
                                    ' anchor stays where it is.
                                    If .TaslakText.BeamPos > .TaslakText.BeamPos2 Then
                                        .TaslakText.BeamPos = .TaslakText.BeamPos2
                                    ElseIf .TaslakText.BeamPos = .TaslakText.BeamPos2 Then
                                        .TaslakText.BeamPos -= 1
                                        .TaslakText.BeamPos2 -= 1
                                    End If
                                End If
                            ' Delete needs the caret below the text length. With a selection, son
                            ' is lowered by one so the slice from son + 2 starts right after the
                            ' span: "abcdef" with bas 1 and son 3 becomes "adef". With a collapsed
                            ' caret at 2, the character after it goes: "abcdef" becomes "abdef".
                            Case Keys.Delete
                                If .TaslakText.BeamPos < metin.Length Then
                                    If metin.Length > 0 And bas > -1 Then
                                        If bas <> son Then
                                            son = son - 1
                                        End If
                                        Dim onKisim As String = Mid(metin, 1, bas)
                                        Dim arkaKisim As String = StringTable.CachedString122()
                                        If metin.Length - son > 0 And son < metin.Length Then
                                            arkaKisim = Mid(metin, son + 2, metin.Length - son + 1)
                                        End If
                                        metin = onKisim + arkaKisim
                                    Else
                                        metin = yazi
                                    End If
                                    If .TaslakText.BeamPos > .TaslakText.BeamPos2 Then
                                        .TaslakText.BeamPos = .TaslakText.BeamPos2
                                    End If
                                End If
                            Case Else
                                ' Typed text replaces any selection: "abcdef" with bas 1, son 3
                                ' and yazi "X" becomes "aXdef". Empty text simply becomes yazi.
                                ' BeamPos then grows by one, whatever the length of yazi.
                                If metin.Length > 0 And bas > -1 Then
                                    Dim onKisim As String = Mid(metin, 1, bas)
                                    Dim arkaKisim As String = StringTable.CachedString122()
                                    If metin.Length - son > 0 And son < metin.Length Then
                                        arkaKisim = Mid(metin, son + 1, metin.Length - son + 1)
                                    End If
                                    metin = onKisim + yazi + arkaKisim
                                Else
                                    metin = yazi
                                End If
                                .TaslakText.BeamPos += 1
                        End Select
                        .TaslakText.textStr = metin
                        ' The edited string is written back. Points(1) is reset to the origin
                        ' before the bounding box and regen. Then caret geometry is recomputed
                        ' from BeamPos with argument 3, and the cursor is redrawn.
                        .TaslakText.Points(1) = New Vector(0, 0, 0)
                        .TaslakText.BBoxupdate()
                        .TaslakText.regen()
                        .TaslakText.GetBeamPositionFromInt(.TaslakText.BeamPos, 3)
                        DrawDraftTextCursor()
                    End If
                    If tur = 2 Then
                        ' harfler holds one single-character entry per character behind a
                        ' CachedString122 placeholder at index 0. So index k is the k-th
                        ' character, and index bas + 1 is the character right after caret bas.
                        ' bilgiler is a working copy of unformattedinfo, edited at the same
                        ' indices.
                        metin = RubberBandPreview.MtextPreview.UnformattedText
                        Dim harfler As New ArrayList
                        harfler.Add(StringTable.CachedString122())
                        For i As Integer = 1 To RubberBandPreview.MtextPreview.UnformattedText.Length
                            harfler.Add(Mid(RubberBandPreview.MtextPreview.UnformattedText, i, 1))
                        Next
                        Dim bilgiler As New ArrayList
                        For i As Integer = 0 To RubberBandPreview.MtextPreview.unformattedinfo.Length - 1
                            bilgiler.Add(RubberBandPreview.MtextPreview.unformattedinfo(i))
                        Next
                        bas = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos
                        son = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2
                        If bas > son Then
                            bas = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2
                            son = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos
                        End If
                        Select Case tus
                            Case Keys.Back
                                If CType(RubberBandPreview.MtextPreview, TextObj).BeamPos > 0 Then
                                    ' A selection removes son - bas entries at bas + 1 from both
                                    ' lists. A collapsed caret removes entry bas, the character
                                    ' before it: "abc" with the caret at 2 becomes "ac". The text
                                    ' is always rebuilt from harfler starting at index 1, so the
                                    ' placeholder never enters it.
                                    If metin.Length > 0 And bas > -1 Then
                                        Dim fark As Integer = son - bas
                                        If fark > 0 Then
                                            For i As Integer = 1 To fark
                                                harfler.RemoveAt(bas + 1)
                                            Next
                                            metin = StringTable.CachedString122()
                                            For i As Integer = 1 To harfler.Count - 1
                                                metin = metin & harfler(i)
                                            Next
                                            For i As Integer = 1 To fark
                                                bilgiler.RemoveAt(bas + 1)
                                            Next
                                        Else
                                            harfler.RemoveAt(bas)
                                            metin = StringTable.CachedString122()
                                            For i As Integer = 1 To harfler.Count - 1
                                                metin = metin & harfler(i)
                                            Next
                                            bilgiler.RemoveAt(bas)
                                        End If
                                    Else
                                        metin = yazi
                                    End If
                                    If CType(RubberBandPreview.MtextPreview, TextObj).BeamPos > CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2 Then
                                        CType(RubberBandPreview.MtextPreview, TextObj).BeamPos = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2
                                    ElseIf CType(RubberBandPreview.MtextPreview, TextObj).BeamPos = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2 Then
                                        CType(RubberBandPreview.MtextPreview, TextObj).BeamPos -= 1
                                        CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2 -= 1
                                    End If
                                End If
                            Case Keys.Delete
                                ' Delete removes at least one character, the one at the caret, and
                                ' needs BeamPos below length.
                                If CType(RubberBandPreview.MtextPreview, TextObj).BeamPos < metin.Length Then
                                    ' "abc" with the caret collapsed at 1 has fark raised to 1, so
                                    ' index 2 is removed and the text becomes "ac". The same
                                    ' indices are removed from bilgiler.
                                    If metin.Length > 0 And bas > -1 Then
                                        Dim fark As Integer = son - bas
                                        If fark = 0 Then
                                            fark = 1
                                        End If
                                        For i As Integer = 1 To fark
                                            harfler.RemoveAt(bas + 1)
                                        Next
                                        For i As Integer = 1 To fark
                                            bilgiler.RemoveAt(bas + 1)
                                        Next
                                        metin = StringTable.CachedString122()
                                        For i As Integer = 1 To harfler.Count - 1
                                            metin = metin & harfler(i)
                                        Next
                                    Else
                                        metin = yazi
                                    End If
                                    If CType(RubberBandPreview.MtextPreview, TextObj).BeamPos > CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2 Then
                                        CType(RubberBandPreview.MtextPreview, TextObj).BeamPos = CType(RubberBandPreview.MtextPreview, TextObj).BeamPos2
                                    End If
                                End If
                            Case Else
                                ' The selection is removed first. The new text then goes into
                                ' harfler as one entry at bas + 1, and rebuilding joins it like
                                ' any other. For "ab" with the caret at 1 and yazi "X", harfler
                                ' becomes placeholder, a, X, b, and the text is "aXb".
                                If metin.Length > 0 And bas > -1 Then
                                    Dim fark As Integer = son - bas
                                    For i As Integer = 1 To fark
                                        harfler.RemoveAt(bas + 1)
                                    Next
                                    ' Return inserts CachedString659 instead of the key text and
                                    ' duplicates the next info entry for it, or the current one at
                                    ' the end of the text. Every typed character
                                    ' then gets a copy of the bilgiler entry on its left.
                                    If tus = Keys.Return Then
                                        harfler.Insert(bas + 1, StringTable.CachedString659())
                                        bilgiler.Insert(bas + 1, If(bas + 1 < bilgiler.Count, bilgiler(bas + 1), bilgiler(bas)))
                                    Else
                                        harfler.Insert(bas + 1, yazi)
                                    End If
                                    metin = StringTable.CachedString122()
                                    For i As Integer = 1 To harfler.Count - 1
                                        metin = metin & harfler(i)
                                    Next
                                    ' Info entries for the removed selection are dropped. bas then
                                    ' advances once per typed character, so each inserted copy
                                    ' follows the previous one.
                                    For i As Integer = 1 To fark
                                        bilgiler.RemoveAt(bas + 1)
                                    Next
                                    For i As Integer = 1 To yazi.Length
                                        bilgiler.Insert(bas + 1, bilgiler(bas))
                                        bas = bas + 1
                                    Next
                                Else
                                    metin = yazi
                                End If
                                ' BeamPos grows by one per key, also when yazi is longer than one
                                ' character.
                                CType(RubberBandPreview.MtextPreview, TextObj).BeamPos += 1
                        End Select
                        ' The edited info list goes back as a new integer array. It and
                        ' UnformattedText are both replaced before stringUpdate, the bounding box,
                        ' caret placement, RegenTextData and regen run. The text cursor is redrawn
                        ' last.
                        RubberBandPreview.MtextPreview.unformattedinfo = New Integer(bilgiler.Count - 1) {}
                        For i As Integer = 0 To bilgiler.Count - 1
                            RubberBandPreview.MtextPreview.unformattedinfo(i) = CInt(bilgiler(i))
                        Next
                        RubberBandPreview.MtextPreview.UnformattedText = metin
                        RubberBandPreview.MtextPreview.stringUpdate()
                        CType(RubberBandPreview.MtextPreview, TextObj).Points(1) = New Vector(0, 0, 0)
                        RubberBandPreview.MtextPreview.BBoxupdate()
                        CType(RubberBandPreview.MtextPreview, TextObj).GetBeamPositionFromInt(CType(RubberBandPreview.MtextPreview, TextObj).BeamPos, 3)
                        RubberBandPreview.MtextPreview.RegenTextData()
                        RubberBandPreview.MtextPreview.regen()
                        DrawActiveTextCursor()
                    End If
                End If
            End With
            ' Returning here keeps text-edit keys out of the command-input handling below.
            Exit Sub
        End If
        If tus <> Keys.None Then
            ' Backspace outside text editing trims the last character of CommandInput, if there is
            ' one, and returns without re-laying out the command line. Other keys continue to the
            ' append step.
            Select Case tus
                Case Keys.Back
                    If My.Forms.MainWindow.CommandInput.Text.Length > 0 Then
                        My.Forms.MainWindow.CommandInput.Text = Left(My.Forms.MainWindow.CommandInput.Text, My.Forms.MainWindow.CommandInput.Text.Length - 1)
                    End If
                    Exit Sub
            End Select
        End If
        ' When hedef matches CachedString661, yazi is appended to the typed input. Any other
        ' target replaces the prompt text in CommandLine.
        If hedef = StringTable.CachedString661() Then
            My.Forms.MainWindow.CommandInput.Text = My.Forms.MainWindow.CommandInput.Text + yazi
        Else
            My.Forms.MainWindow.CommandLine.Text = yazi
        End If
        LayoutCommandLine()
        ' The caret is put at the end of the input after each update, so the next typed characters
        ' append.
        My.Forms.MainWindow.CommandInput.SelectionStart = My.Forms.MainWindow.CommandInput.Text.Length
        My.Forms.MainWindow.CommandInput.Focus()
    End Sub

    ''' <summary>
    ''' Returns the prompt text from CommandLine, not the typed CommandInput text.
    ''' DispatchDrawingCommand uses it to prefix coordinate echoes.
    ''' </summary>
    Public Function GetCommandLineText() As String
        Dim s As String
        With My.Forms.MainWindow
            s = .CommandLine.Text
            Return s
        End With
    End Function
End Module
End Namespace
