' Handles keys typed into the command line, resets pending drawing modes, draws blinking text
' carets with OpenGL, and builds a vertex chain from a list of lines. ComputeIntersections reads
' and writes properties of MainWindow.TesisatObj by name through CallByName, so the property names
' from StringTable must match at run time. The two caret routines dispose CursorTimer once
' MainForm is gone, flip the module-wide FlashPhase on each call, and redraw the whole frame
' before swapping buffers. ProcessDrawingMode and HandleKeyDown both act on the shared
' RibbonSetup.EmptySetting and MainForm.DrawingMode state and rewrite the command-line prompt.
Option Compare Text
Option Explicit On
Imports System.Threading
Imports System.Runtime.InteropServices
Imports ObjLib
Imports ObjLib.GeometryHelpers
Imports Tao.OpenGl
Imports OpenTK
Imports OpenTK.Input
Imports Microsoft
Imports App.Resources
Namespace App
Partial Module CadCommandHelper

    ''' <summary>
    ''' Rebuilds the vertex list on TesisatObj. It holds the block insert's origin, then the foot of
    ''' the perpendicular from that origin onto the first line, then the crossing point of each
    ''' later line with the last line that produced a point. With an empty line list, only the
    ''' origin is stored.
    ''' </summary>
    Sub ComputeIntersections()
        Dim content As Double = CDbl(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString640(), CallType.Get))
        Dim rowidx As Double = CDbl(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString641(), CallType.Get))
        Dim LL As List(Of Line) = CType(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString642(), CallType.Get), List(Of Line))
        ' Invokes a parameterless method on the object returned by this property, then reads the
        ' same property again as a List(Of Vector).
        CallByName(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString643(), CallType.Get), StringTable.CachedString644(), CallType.Method)
        Dim LLP As List(Of Vector) = CType(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString643(), CallType.Get), List(Of Vector))
        ' The list is cleared and seeded here, so the block origin is always its first entry.
        LLP.Clear()
        Dim blockins As BlockInsert = CType(CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString645(), CallType.Get), BlockInsert)
        LLP.Add(blockins.Origin)
        Dim ip1 As New Vector()

        Dim line1 As New Line()
        ' line1 is replaced only when a point is added. If a line does not intersect, the next
        ' line is tested against the same earlier line.
        For i As Integer = 0 To LL.Count - 1 Step 1
            Dim l As Line = LL(i)
            Dim temp As Boolean
            Dim ip2 As Vector
            ip1.X = 0
            ip1.Y = 0
            If i = 0 Then
                Dim ipc As New Vector()
                Dim P1 = l.EndPt
                Dim P2 = l.StartPt
                Dim p3 = blockins.Origin
                ' k is the cross product of (P2-P1) and (p3-P1) divided by the squared length of
                ' P1P2. Example: P1=(0,0), P2=(10,0), p3=(3,4) gives k=(0*3-10*4)/100=-0.4. A
                ' zero-length line makes the Double division yield NaN or Infinity instead of
                ' raising an error.
                Dim k = (((P2.Y - P1.Y) * (p3.X - P1.X)) - ((P2.X - P1.X) * (p3.Y - P1.Y))) / ((Math.Pow((P2.Y - P1.Y), 2)) + (Math.Pow((P2.X - P1.X), 2)))

                ' Moves p3 along the line's normal (dy,-dx) by k. In the example this gives
                ' X=3-(-0.4*0)=3 and Y=4+(-0.4*10)=0, the foot (3,0).
                ipc.X = p3.X - k * (P2.Y - P1.Y)
                ipc.Y = p3.Y + k * (P2.X - P1.X)
                ' Z is forced to 0, so the stored point lies in the XY plane whatever Z the origin
                ' has.
                Dim pe As New Vector(ipc.X, ipc.Y, 0)
                LLP.Add(pe)
                line1.StartPt = l.StartPt
                line1.EndPt = l.EndPt

            Else
                ' ip2 receives the crossing point only when the call returns True. The value
                ' written to temp is not read.
                Dim ise As Boolean = GeometryHelpers.intersection_line_line_no_bbox(line1.StartPt, line1.EndPt,
                                                                         l.StartPt, l.EndPt, ip2,
                                                                         temp)
                If ise Then

                    LLP.Add(ip2)
                    line1.StartPt = l.StartPt
                    line1.EndPt = l.EndPt

                End If

            End If

        Next
        ' Assigns the filled list back through the property's setter by name.
        CallByName(My.Forms.MainWindow.TesisatObj, StringTable.CachedString643(), CallType.Set, LLP)
    End Sub
    ''' <summary>
    ''' Draws one blink step of the caret for MainForm.TaslakText. Successive calls alternate
    ''' FlashPhase between 0 and 1, and the caret-end pass below runs only in phase 0.
    ''' </summary>
    Sub DrawDraftTextCursor()
        ' With no main form there is nothing to draw into, so the timer that drives these calls is
        ' disposed and cleared before returning.
        If RibbonSetup.MainForm Is Nothing Then
            CursorTimer.Dispose()
            CursorTimer = Nothing
            Exit Sub
        End If
        If FlashPhase = 1 Then
            FlashPhase = 0
        Else
            FlashPhase = 1
        End If


        ' Both buffers are cleared, so the viewport frame must be redrawn first. Depth testing
        ' stays off so the overlay is not hidden by depth.
        Gl.glClear(Gl.GL_DEPTH_BUFFER_BIT Or Gl.GL_COLOR_BUFFER_BIT)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST)
        CanvasDrawing.DrawViewPortFrame(RibbonSetup.MainForm.activePage.activeViewPort)
        ' The same LastPoint vector also supplies the RGB colour used for the text further down.
        RibbonSetup.MainForm.TaslakText.BeamColor = RibbonSetup.LastPoint
        ' Option Compare Text makes this comparison case-insensitive. For this text value, the
        ' bounding box is recomputed from a substitute string with Points(1) at the origin, and
        ' then the real text is restored. The box therefore keeps the substitute's size.
        If RibbonSetup.MainForm.TaslakText.textStr = StringTable.CachedString122() Then

            Dim tempmtext As String = RibbonSetup.MainForm.TaslakText.textStr
            RibbonSetup.MainForm.TaslakText.textStr = StringTable.CachedString646()
            RibbonSetup.MainForm.TaslakText.Points(1) = New Vector(0, 0, 0)
            RibbonSetup.MainForm.TaslakText.BBoxupdate()
            RibbonSetup.MainForm.TaslakText.textStr = tempmtext
        End If
        ' GetRealBoundingBox fills four corners. They are emitted in array order both as a filled
        ' polygon and as an outline, so they must run around the box.
        Dim patlakrec(3) As Vector
        RibbonSetup.MainForm.TaslakText.GetRealBoundingBox(patlakrec(0), patlakrec(1), patlakrec(2), patlakrec(3))
        Dim toleps As Double
        Dim tempvector As Vector
        'DRAW arkaplan
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
        ' Colour is 40% grey with alpha 0.6 while blending is enabled, so the drawing behind the
        ' text stays partly visible.
        Gl.glColor4f(0.4, 0.4, 0.4, 0.6)
        Gl.glBegin(Gl.GL_POLYGON)
        For i As Integer = 0 To 3
            Gl.glVertex3f(patlakrec(i).X, patlakrec(i).Y, 0)
        Next
        Gl.glEnd()
        'DRAW kenarlar
        tempvector = patlakrec(1) - patlakrec(0)
        Dim vbn = tempvector.norm
        ' toleps is 5 divided by the horizontal scale factor, for example 2.5 drawing units at a
        ' scale of 2. vbne is that length along the box's first edge.
        toleps = 5 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        Dim vbne = vbn * toleps
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_LINE)
        Gl.glColor3f(0.4, 0.4, 0.4)
        For i As Integer = 0 To 3
            Gl.glVertex3f(patlakrec(i).X, patlakrec(i).Y, 0)
        Next
        Gl.glEnd()
        Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        ' The text is marked unselected so drawalt renders it in its normal state.
        CType(RibbonSetup.MainForm.TaslakText, ObjLib.Entity).Selected = False
        RibbonSetup.MainForm.TaslakText.drawalt()
        ' The flag is written after the first drawalt, so the value it gets here affects only the
        ' second drawalt below and whatever draws the text afterwards.
        RibbonSetup.MainForm.TaslakText.TimerFlashDurum = 0
        If FlashPhase = 0 Then
            RibbonSetup.MainForm.TaslakText.TimerFlashDurum = 1
            RibbonSetup.MainForm.TaslakText.EditMode = True
            ' When the caret index equals the text length, the text is drawn once more with a
            ' suffix appended and then restored. This places the caret past the last character.
            If RibbonSetup.MainForm.TaslakText.BeamPos2 = RibbonSetup.MainForm.TaslakText.textStr.Length Then
                Dim tempstr As String = RibbonSetup.MainForm.TaslakText.textStr
                RibbonSetup.MainForm.TaslakText.textStr += StringTable.CachedString647()
                RibbonSetup.MainForm.TaslakText.drawalt()
                RibbonSetup.MainForm.TaslakText.textStr = tempstr
            End If
        End If
        Gl.glDisable(Gl.GL_BLEND)
        Gl.glEnable(Gl.GL_DEPTH_TEST)
        ' Replays the display list whose id is held in RibbonSetup.ErrorCodeDenied, with depth
        ' testing enabled again, before presenting the frame.
        Gl.glCallList(RibbonSetup.ErrorCodeDenied)

        RibbonSetup.MainForm.ActiveGlControl.SwapBuffers()

    End Sub
    ''' <summary>
    ''' Same blink cycle as DrawDraftTextCursor, but for RubberBandPreview.MtextPreview. EditMode is
    ''' set on every call, the background uses alpha 0.8, and the caret-end redraw is omitted.
    ''' </summary>
    Sub DrawActiveTextCursor()
        If RibbonSetup.MainForm Is Nothing Then
            CursorTimer.Dispose()
            CursorTimer = Nothing
            Exit Sub
        End If
        If FlashPhase = 1 Then
            FlashPhase = 0
        Else
            FlashPhase = 1
        End If


        Gl.glClear(Gl.GL_DEPTH_BUFFER_BIT Or Gl.GL_COLOR_BUFFER_BIT)
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glDisable(Gl.GL_DEPTH_TEST)
        CanvasDrawing.DrawViewPortFrame(RibbonSetup.MainForm.activePage.activeViewPort)
        CType(RubberBandPreview.MtextPreview, TextObj).BeamColor = RibbonSetup.LastPoint
        CType(RubberBandPreview.MtextPreview, TextObj).EditMode = True
        ' For this text value, the substitute string also goes through RegenTextData,
        ' GetBeamPositionFromInt(0,0,3) and regen before the original text is restored, so the
        ' cached layout stays built from the substitute.
        If CType(RubberBandPreview.MtextPreview, TextObj).textStr = StringTable.CachedString122() Then

            Dim tempmtext As String = CType(RubberBandPreview.MtextPreview, TextObj).textStr
            CType(RubberBandPreview.MtextPreview, TextObj).textStr = StringTable.CachedString647()
            CType(RubberBandPreview.MtextPreview, TextObj).Points(1) = New Vector(0, 0, 0)
            RubberBandPreview.MtextPreview.RegenTextData()
            RubberBandPreview.MtextPreview.GetBeamPositionFromInt(0, 0, 3)
            RubberBandPreview.MtextPreview.BBoxupdate()
            RubberBandPreview.MtextPreview.regen()
            CType(RubberBandPreview.MtextPreview, TextObj).textStr = tempmtext
        End If
        Dim patlakrec(3) As Vector
        CType(RubberBandPreview.MtextPreview, TextObj).GetRealBoundingBox(patlakrec(0), patlakrec(1), patlakrec(2), patlakrec(3))
        Dim toleps As Double
        Dim tempvector As Vector
        'DRAW arkaplan
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
        Gl.glColor4f(0.4, 0.4, 0.4, 0.8)
        Gl.glBegin(Gl.GL_POLYGON)
        For i As Integer = 0 To 3
            Gl.glVertex3f(patlakrec(i).X, patlakrec(i).Y, 0)
        Next
        Gl.glEnd()
        'DRAW kenarlar
        tempvector = patlakrec(1) - patlakrec(0)
        Dim vbn = tempvector.norm
        toleps = 5 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        Dim vbne = vbn * toleps
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_LINE)
        Gl.glColor3f(0.4, 0.4, 0.4)
        For i As Integer = 0 To 3
            Gl.glVertex3f(patlakrec(i).X, patlakrec(i).Y, 0)
        Next
        Gl.glEnd()
        Gl.glColor3f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        CType(RubberBandPreview.MtextPreview, ObjLib.Entity).Selected = False
        RubberBandPreview.MtextPreview.drawalt()
        ' Restores filled rendering for both faces, so later polygons are not drawn as outlines.
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)

        ' The flag is reset each call and set to 1 only in phase 0, after drawalt has run.
        CType(RubberBandPreview.MtextPreview, TextObj).TimerFlashDurum = 0
        If FlashPhase = 0 Then
            CType(RubberBandPreview.MtextPreview, TextObj).TimerFlashDurum = 1
        End If
        Gl.glDisable(Gl.GL_BLEND)
        Gl.glCallList(RibbonSetup.ErrorCodeDenied)

        RibbonSetup.MainForm.ActiveGlControl.SwapBuffers()

    End Sub
    ''' <summary>
    ''' The result depends on MainForm.DrawingMode and EmptySetting. It returns 0 for mode 1527 and
    ''' for unlisted modes, and 1 for the other listed modes.
    ''' </summary>
    Private Function ProcessDrawingMode(ByVal dm_ As Integer) As Integer
        Dim result_ As Integer
        Select Case RibbonSetup.MainForm.DrawingMode
            Case 1527
                ' The layer pass and reset run only while EmptySetting equals this string.
                ' Otherwise the mode is left untouched.
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    Dim layerlist As New ArrayList
                    ' SecilenCizgiler stores GCHandle pointers. FromIntPtr(...).Target recovers
                    ' each entity, so every handle must still be allocated. Contains keeps each
                    ' layer name once.
                    For Each ptr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
                        Dim ent As ObjLib.Entity = CType(GCHandle.FromIntPtr(ptr).Target, ObjLib.Entity)

                        If ent.Selected = True Then
                            If layerlist.Contains(ent._Layer.Name) = False Then layerlist.Add(ent._Layer.Name)
                        End If
                    Next
                    ' GizlenenLayerler is rebuilt from scratch. It lists exactly the layers
                    ' changed by this pass.
                    My.Forms.MainWindow.GizlenenLayerler.Clear()
                    For Each lay As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                        ' Each visible layer holding no selected entity is hidden or locked,
                        ' depending on TextCommandMode. Example: with a selection on A and layers
                        ' A and B visible and C hidden, only B is changed and recorded.
                        If layerlist.Contains(lay.Name) = False And lay.IsVisible = True Then
                            If CommandProcessor.TextCommandMode = StringTable.CachedString270() Then

                                lay.IsVisible = False
                            Else
                                lay.IsLocked = True
                            End If

                            My.Forms.MainWindow.GizlenenLayerler.Add(lay.Name)
                        End If
                    Next
                    layerlist = Nothing

                    ' Shared reset: both mode fields become 0, EmptySetting is set back, and
                    ' CadPolylinePoints is replaced. The repaint runs before savebackgroundimage.
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.CachedString122()
                    ' "New PolylineVertex(0) {}" creates a one-element array, not an empty one.
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)

                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    ShowCommandTooltips()

                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString144()) & StringTable.CachedString145())
                End If
                result_ = 0

            ' Modes 1524 to 1528 repeat the reset without touching layers and report 1 even when
            ' EmptySetting did not match.
            Case 1524
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.CachedString122()
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
                result_ = 1
            Case 1525
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.CachedString122()
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
                result_ = 1

            Case 1526
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.CachedString122()
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
                result_ = 1
            Case 1528
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    RibbonSetup.MainForm.DrawingMode = 0
                    RibbonSetup.MainForm.DrawingMode_alt = 0
                    RibbonSetup.EmptySetting = StringTable.CachedString122()
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If

                result_ = 1
            ' Mode 1530 keeps its drawing mode. It only updates the prompt and advances
            ' EmptySetting to the next value.
            Case 1530
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString648()) & StringTable.CachedString145())
                    RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                    RibbonSetup.EmptySetting = StringTable.CachedString649()
                End If
                result_ = 1

            ' Mode 1520 tests a different EmptySetting value, and it clears the polyline points
            ' whether or not that test passes.
            Case 1520
                If RibbonSetup.EmptySetting = StringTable.CachedString408() Then
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString650()) & StringTable.CachedString145())
                    RibbonSetup.EmptySetting = StringTable.CachedString649()
                    HighlightCommands(GetCommandLineText())
                End If
                RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
                result_ = 1
            ' Both branches return 1. Only the matching branch changes EmptySetting and the
            ' prompt.
            Case 1511
                If RibbonSetup.EmptySetting = StringTable.CachedString140() Then
                    RibbonSetup.EmptySetting = StringTable.CachedString543()
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString648()) & StringTable.CachedString145())
                    result_ = 1
                Else
                    result_ = 1
                End If

            Case Else
                result_ = 0
        End Select
        Return result_
    End Function

    ''' <summary>
    ''' Setting SuppressKeyPress for every key means no KeyPress follows this KeyDown, so typed
    ''' characters reach the command line only through code elsewhere.
    ''' </summary>
    Public Sub HandleKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        e.SuppressKeyPress = True
        ' Marks the key handled when the command line currently ends with the prompt separator.
        If Right(My.Forms.MainWindow.CommandLine.Text, 1) = StringTable.CachedString145() Then
            e.Handled = True
        End If

        ' Select Case takes the first matching Case, so keys listed earlier never reach the range
        ' cases at the end.
        Select Case e.KeyCode

            ' Enters pan mode. The prompt is cut back to the text before the first separator and
            ' the separator is re-added, which drops anything typed after it.
            Case Keys.P
                RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.MainForm.handcursor
                RibbonSetup.MainForm.pan = True
                Dim list = Split(GetCommandLineText(), StringTable.CachedString145())
                SetCommandLineText(StringTable.CachedString143(), Keys.None, list(0) & StringTable.CachedString145())
                e.Handled = True
            Case Keys.Z
                RibbonSetup.MainForm.ZOOM_OUT = True
                RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.MainForm.zoomincursor
                RibbonSetup.MainForm.pan = False
                Dim list = Split(GetCommandLineText(), StringTable.CachedString145())
                SetCommandLineText(StringTable.CachedString143(), Keys.None, list(0) & StringTable.CachedString145())
                e.Handled = True


            ' The function keys from F3 to F10 each invert one drawing-aid flag. Only F9 repaints
            ' at once.
            Case Keys.F3
                If RibbonSetup.MainForm.OSNAP = True Then
                    RibbonSetup.MainForm.OSNAP = False
                Else
                    RibbonSetup.MainForm.OSNAP = True

                End If

            Case Keys.F7
                If RibbonSetup.MainForm.GRID = True Then
                    RibbonSetup.MainForm.GRID = False

                Else
                    RibbonSetup.MainForm.GRID = True
                End If
            Case Keys.F8
                If RibbonSetup.MainForm.ORTHO = True Then
                    RibbonSetup.MainForm.ORTHO = False
                Else
                    RibbonSetup.MainForm.ORTHO = True
                End If

            Case Keys.F9
                If RibbonSetup.MainForm.SNAP = True Then
                    RibbonSetup.MainForm.SNAP = False
                Else
                    RibbonSetup.MainForm.SNAP = True
                End If
                RibbonSetup.MainForm.glControlPaint()
            Case Keys.F10
                If RibbonSetup.MainForm.POLAR = True Then
                    RibbonSetup.MainForm.POLAR = False

                Else
                    RibbonSetup.MainForm.POLAR = True
                End If

            ' The selected list is cleared first. An active drawing mode is cancelled through
            ' StartCommand, and otherwise the editor state is reset.
            Case Keys.Escape  'reset App
                RibbonSetup.MainForm.SelectedGlListNo.Clear()
                If RibbonSetup.MainForm.DrawingMode <> 0 Then
                    StartCommand(StringTable.CachedString124())

                Else
                    CommandCleanup.ResetEditorState()

                End If

            ' Drops typed input the same way as P and Z, then moves the caret to the end of the
            ' command line.
            Case Keys.Delete

                Dim list = Split(GetCommandLineText(), StringTable.CachedString145())
                SetCommandLineText(StringTable.CachedString143(), Keys.None, list(0) & StringTable.CachedString145())
                My.Forms.MainWindow.CommandLine.SelectionStart = Len(GetCommandLineText())
                e.Handled = True

            Case Keys.Escape

            Case Keys.Back

            Case Keys.OemMinus

            Case Keys.Oemplus

            Case Keys.OemPeriod

            Case Keys.Oemcomma

            Case Keys.Return


                Dim tempnumlines As Integer = My.Forms.MainWindow.CommandLine.Lines.Count - 1
                If tempnumlines = -1 Then
                    SetCommandLineText(StringTable.CachedString143(), Keys.None, GeometryHelpers.GetStr(StringTable.CachedString144()) & StringTable.CachedString145())
                    tempnumlines = 0
                End If
                Dim last_line As String = My.Forms.MainWindow.CommandLine.Lines(tempnumlines)
                If last_line = StringTable.CachedString122() Then

                Else
                    ' Splitting on the separator leaves the prompt in element 0 and the typed text
                    ' in element 1.
                    Dim liste = Split(last_line, StringTable.CachedString145())
                    If Not liste Is Nothing Then
                        ' At the default prompt, either of two lower-cased inputs starts a fixed
                        ' command.
                        If liste(0) = GeometryHelpers.GetStr(StringTable.CachedString144()) Then
                            Dim lowerinput As String = LCase(liste(1))
                            If lowerinput = StringTable.CachedString651() OrElse lowerinput = StringTable.CachedString652() Then

                                StartCommand(StringTable.CachedString150())

                            End If
                        End If

                        ' At any other prompt, two inputs map to fixed commands and return at
                        ' once. Any other input is passed to ProcessCommand as typed, then the
                        ' prompt is restored and focus returns to the GL control.
                        If Not liste(0) = GeometryHelpers.GetStr(StringTable.CachedString144()) Then


                            Select Case LCase(liste(1))
                                Case StringTable.CachedString653()
                                    CommandProcessor.ProcessCommand(StringTable.CachedString241())
                                    Exit Sub

                                Case StringTable.CachedString654()
                                    CommandProcessor.ProcessCommand(StringTable.CachedString655())
                                    Exit Sub

                                Case Else
                                    CommandProcessor.ProcessCommand(liste(1))
                                    SetCommandLineText(StringTable.CachedString143(), Keys.None, liste(0) & StringTable.CachedString145())
                                    RibbonSetup.MainForm.ActiveGlControl.Focus()

                            End Select
                        End If
                    End If
                End If


            ' Letters and digits not matched by an earlier case arrive here and are left without
            ' action.
            Case Keys.A To Keys.Z
            Case Keys.D0 To Keys.D9
            ' Every remaining key is marked handled.
            Case Else
                e.Handled = True

        End Select
    End Sub
End Module
End Namespace
