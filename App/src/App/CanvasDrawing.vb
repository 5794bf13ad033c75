' Draws the cursor overlay and hover highlighting on an OpenGL drawing canvas. DrawOsnapCursor
' chooses the cursor position: the raw coordinate, or the object-snap coordinate when a snap point
' exists and entities are under the cursor. It then draws a crosshair, a hit dot and tracking
' markers at that position. DrawActiveEntities redraws hovered entities with wide translucent
' lines under a temporary view, then restores a second view. Both read shared state on the main
' form and in EntityCommands. When DrawOsnapCursor runs first, the snapped position it writes to
' newMousePt is where DrawActiveEntities places its badges.
Option Compare Text
Option Explicit On
Imports PropertyGridEx
Imports ObjLib
Imports Tao.OpenGl
Imports System.Drawing
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Tao.OpenGl.Gl
Namespace App
Partial Module CanvasDrawing


    Public IsSnapEnabled As Boolean
    Public CursorPosition As ObjLib.Vector
    Public SelectionCount As Integer
    Private _lastSnapIndex As Integer = -1
    Private _lastHitIndex As Integer = -1
    Public BlockInsertTool As New ObjLib.BlockInsert
    Public PolyLineTool As New ObjLib.PolyLineObj
    Public EnhancedSymbol As New ObjLib.Enh_sembol
    Public PenBuffer(3) As Byte
    Public ZeroVector As New ObjLib.Vector(0, 0, 0)
    Private DimStartPoint As ObjLib.Vector
    Private DimEndPoint As ObjLib.Vector
    Public ViewScaleX As Double
    Public ViewScaleY As Double
    Public DisplayCenter As ObjLib.Vector
    Public RubberBandVector As ObjLib.Vector
    Public HandleList As New List(Of Integer)

 

    Public SelectedHandles As New List(Of Integer)

    Public MatrixRows()() As Double
    Public PointBuffer() As ObjLib.Vector
    Public IsDynamicInput As Boolean
    Public EmptyPoint As ObjLib.Vector
    Public HandlesByColor As New Collection
    Public LayerCollection As New Collection
    Private _stateSlots(0) As SlotState
    Public MarkerIds(1) As Integer
    Private _drawDepth As Integer = 1
    ''' <summary>
    ''' The coord argument is replaced at once by the raw cursor coordinate, so the value a caller
    ''' passes has no effect. pt only places the snap marker.
    ''' </summary>
    Public Sub DrawOsnapCursor(pt As Point, coord As Vector)
        coord = RibbonSetup.MainForm.RawCoord
        If Not RibbonSetup.MainForm.DYN Then
            ' Tracking lines are drawn only when dynamic input is off and at least one tracking
            ' point exists.
            If RibbonSetup.MainForm.OTrackPtler.Count > 0 Then
                DrawOsnapAndTracks(RibbonSetup.MainForm.newMousePt)
            End If
        End If
        ' Snapping needs both a snap point and at least one hovered entity. The snapped coordinate
        ' then replaces both the local crosshair position and the form's newMousePt, which later
        ' drawing reads.
        If RibbonSetup.MainForm.OsnapNoktaVar Then
            If EntityCommands.HitHandles.Count > 0 Then
                SnapEngine.DrawSnapMarker(pt, RibbonSetup.MainForm.OsnapCoord)
                coord = RibbonSetup.MainForm.OsnapCoord
                RibbonSetup.MainForm.newMousePt = RibbonSetup.MainForm.OsnapCoord
            End If
        End If
        Gl.glEnable(Gl.GL_BLEND)
        Gl.glDisable(Gl.GL_LINE_SMOOTH)
        Gl.glLineWidth(1)
        ' The crosshair colour comes from the components of LastPoint, read as red, green and
        ' blue, at 0.7 alpha.
        Gl.glColor4f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z, 0.7)
        Gl.glPushMatrix()
        Gl.glTranslated(coord.X, coord.Y, coord.Z)
        ' This is the half-length of each crosshair arm. For example, LineWidth 1 and ZoomScale 4
        ' give arms from -5 to 5. The vertices are relative because the matrix was translated to
        ' coord.
        Dim pase As Double = RibbonSetup.LineWidth + RibbonSetup.ZoomScale
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex2f(-pase, 0)
        Gl.glVertex2f(pase, 0)
        Gl.glVertex2f(0, -pase)
        Gl.glVertex2f(0, pase)
        Gl.glEnd()
        Gl.glPopMatrix()
        ' A HitId of -1 means nothing is hit. Any other value adds a 5-pixel red dot at the cursor
        ' position.
        If EntityCommands.HitId > -1 Then
            Gl.glColor3f(1, 0, 0)
            Gl.glPointSize(5)
            Gl.glBegin(Gl.GL_POINTS)
            Gl.glVertex3f(coord.X, coord.Y, coord.Z)
            Gl.glEnd()
        End If

        ' Only tracking entries with ObjeNo above zero get a marker: a plus sign centred on Pt
        ' whose arms reach ZoomScale each way.
        If RibbonSetup.MainForm.OTRACK = True Or RibbonSetup.MainForm.OTRACK_GECICI Then
            If RibbonSetup.MainForm.SecimOTracks.Count > 0 Then
                Dim i As Integer
                For i = 0 To RibbonSetup.MainForm.SecimOTracks.Count - 1
                    If RibbonSetup.MainForm.SecimOTracks(i).ObjeNo > 0 Then
                        If i <> RibbonSetup.MainForm.CurrentSecimOTracksNo Then
                            Gl.glColor3f(0, 0, 1)

                        Else
                            Gl.glColor3f(0, 0, 1)
                        End If
                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3d(RibbonSetup.MainForm.SecimOTracks(i).Pt.X - RibbonSetup.ZoomScale, RibbonSetup.MainForm.SecimOTracks(i).Pt.Y, RibbonSetup.MainForm.SecimOTracks(i).Pt.Z)
                        Gl.glVertex3d(RibbonSetup.MainForm.SecimOTracks(i).Pt.X + RibbonSetup.ZoomScale, RibbonSetup.MainForm.SecimOTracks(i).Pt.Y, RibbonSetup.MainForm.SecimOTracks(i).Pt.Z)
                        Gl.glVertex3d(RibbonSetup.MainForm.SecimOTracks(i).Pt.X, RibbonSetup.MainForm.SecimOTracks(i).Pt.Y - RibbonSetup.ZoomScale, RibbonSetup.MainForm.SecimOTracks(i).Pt.Z)
                        Gl.glVertex3d(RibbonSetup.MainForm.SecimOTracks(i).Pt.X, RibbonSetup.MainForm.SecimOTracks(i).Pt.Y + RibbonSetup.ZoomScale, RibbonSetup.MainForm.SecimOTracks(i).Pt.Z)
                        Gl.glEnd()
                    End If
                Next
            End If
        End If
        'tesisat
        If RibbonSetup.MainForm.TesisatDrawing AndAlso My.Forms.MainWindow.TesisatObj IsNot Nothing Then
            ' The marker is drawn at the same, possibly snapped, coordinate as the crosshair.
            DrawCursorMarker(coord)
        End If
        Gl.glDisable(Gl.GL_BLEND)

    End Sub

    Private _clipBounds As RectangleF
    Private _hoverIndex As Integer
    Private _activeIndex As Integer
    Private _selectionInfos(0) As ObjLib.SecimInfo

    Public LineTolerance As Double


    Private _charWidths As Object
    Private _lastState As Object
    Public CurrentText As New ObjLib.TextObj

    ''' <summary>
    ''' The view w is applied while hovered entities are drawn, and x is applied afterwards on every
    ''' path that draws, including the early exit.
    ''' </summary>
    Public Sub DrawActiveEntities(ByVal w As ObjLib.ViewPortName, ByVal x As ObjLib.ViewPortName)

        Gl.glEnable(Gl.GL_BLEND)

        ' With no hovered entities, nothing is drawn and the view is left unchanged.
        If EntityCommands.HitHandles.Count > 0 Then
            RibbonSetup.MainForm.activePage.activeViewPort.View = w
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
            Gl.glLineWidth(7)
            ' In the installation modes, a positive-or-zero value read late-bound through
            ' CallByName switches to a different drawing. A yellow half-transparent line is drawn
            ' between the X and Y values of two child objects, also read through CallByName, and
            ' normal highlighting is skipped.
            If My.Forms.MainWindow.TesisatObj IsNot Nothing AndAlso (RibbonSetup.MainForm.DrawingMode_alt = AppModeType.TesisatGetMarker Or RibbonSetup.MainForm.DrawingMode = AppModeType.TesisatILETIMHATTI) AndAlso CallByName(My.Forms.MainWindow.TesisatObj, App.Resources.StringTable.StringAt2599(), CallType.Get) > -1 Then
                Gl.glColor4f(1, 1, 0, 0.5)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex2d(CDbl(CallByName(CallByName(My.Forms.MainWindow.TesisatObj, App.Resources.StringTable.StringAt2600(), CallType.Get), App.Resources.StringTable.GetString847(), CallType.Get)), CDbl(CallByName(CallByName(My.Forms.MainWindow.TesisatObj, App.Resources.StringTable.StringAt2600(), CallType.Get), App.Resources.StringTable.GetString756(), CallType.Get)))
                Gl.glVertex2d(CDbl(CallByName(CallByName(My.Forms.MainWindow.TesisatObj, App.Resources.StringTable.StringAt2601(), CallType.Get), App.Resources.StringTable.GetString847(), CallType.Get)), CDbl(CallByName(CallByName(My.Forms.MainWindow.TesisatObj, App.Resources.StringTable.StringAt2601(), CallType.Get), App.Resources.StringTable.GetString756(), CallType.Get)))
                Gl.glEnd()
                RibbonSetup.MainForm.activePage.activeViewPort.View = x
                SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
                Exit Sub
            End If

            ' ColorDrawing stays on only while the hovered entities are processed and is cleared
            ' after the loop.
            ObjLib.GeometryHelpers.ColorDrawing = True
            ObjLib.GeometryHelpers.ColorDrawingYapiliyor = False
            Dim handle As GCHandle = New GCHandle
            Dim entity As ObjLib.Entity = Nothing
            Dim kilitvar As Boolean = False
            Dim i As Integer
            For i = 0 To EntityCommands.HitHandles.Count - 1
                ' Each HitHandles entry is the IntPtr form of a GCHandle. Its Target is the
                ' entity, and a null target is skipped.
                handle = GCHandle.FromIntPtr(EntityCommands.HitHandles(i))
                entity = handle.Target
                If Not (entity Is Nothing) Then
                    ' Highlighting applies only to entities that are not selected, are not on a
                    ' locked layer, and are not of type 12. The highlight colour is LastPoint at
                    ' 0.3 alpha.
                    If Not entity.Selected And Not entity._Layer.IsLocked AndAlso entity.Type <> 12 Then
                        Gl.glColor4f(RibbonSetup.LastPoint.X, RibbonSetup.LastPoint.Y, RibbonSetup.LastPoint.Z, 0.3)
                        GeometryHelpers.colorActivedrawingcolor.gl_r = RibbonSetup.LastPoint.X
                        GeometryHelpers.colorActivedrawingcolor.gl_g = RibbonSetup.LastPoint.Y
                        GeometryHelpers.colorActivedrawingcolor.gl_b = RibbonSetup.LastPoint.Z
                        GeometryHelpers.colorActivedrawingcoloralpha = 0.3
                        ' Type 10 gets a 2-pixel line and every other type a 7-pixel line. For a
                        ' type 48 Direk, the online flag is set when the cursor X lies left of the
                        ' box's right edge minus 6. For example, X 100 and Width 50 give a limit
                        ' of 144, so a cursor X of 140 sets it.
                        Select Case entity.Type
                            Case 10
                                Gl.glLineWidth(2)
                            Case 48
                                Gl.glLineWidth(7)
                                Dim direk As ObjLib.Direk = entity
                                direk.DirekSablonOnlineSecim = False
                                If (RibbonSetup.MainForm.newMousePt.X < direk.BOundingBox.X + direk.BOundingBox.Width - 6) Then
                                    direk.DirekSablonOnlineSecim = True
                                End If
                            Case Else
                                Gl.glLineWidth(7)
                        End Select

                        ' Called with a zero offset while the highlight colour and width are
                        ' active.
                        entity.Move(0, 0, 0)
                    End If
                    ' A locked layer is noted for any hovered entity, selected or not. This
                    ' triggers the lock badge below.
                    If entity._Layer.IsLocked Then kilitvar = True
                End If
            Next

            GeometryHelpers.ColorDrawing = False
            Gl.glLineWidth(1)
            If kilitvar Then
                Gl.glColor3f(0.4, 0.9, 0.5)
                ' Dividing by the viewport scale keeps the badge a fixed size on screen. For
                ' example, a ScaleFactor.X of 3 gives 5 units, so the square spans cursor+5 to
                ' cursor+10.
                Dim scl As Double = 15 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                Dim newCursor = RibbonSetup.MainForm.newMousePt
                Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
                Gl.glBegin(Gl.GL_POLYGON)
                Gl.glVertex3f(newCursor.X + scl, newCursor.Y + scl, newCursor.Z)
                Gl.glVertex3f(newCursor.X + scl * 2, newCursor.Y + scl, newCursor.Z)
                Gl.glVertex3f(newCursor.X + scl * 2, newCursor.Y + scl * 2, newCursor.Z)
                Gl.glVertex3f(newCursor.X + scl, newCursor.Y + scl * 2, newCursor.Z)
                Gl.glEnd()
                ' The arc is centred above the square's top edge, raised by a tenth of scl, with
                ' radius half of scl. Teta steps by pi/8 from 0. The upper bound sits just above
                ' pi, so pi itself is reached and the arc gets 9 vertices forming a half circle.
                Dim lokpt As New ObjLib.Vector(newCursor.X + scl * 1.5, newCursor.Y + scl * 2 + scl / 10, newCursor.Z)
                Dim r As Double = scl / 2
                Gl.glBegin(Gl.GL_LINE_STRIP)
                Dim teta As Double
                For teta = 0 To 3.241592653589793 Step 0.39269908169872414
                    newCursor = (lokpt + New ObjLib.Vector(r * Math.Cos(teta), r * Math.Sin(teta), 0))
                    Gl.glVertex3f(newCursor.X, newCursor.Y, newCursor.Z)
                Next
                Gl.glEnd()
                ' Restores outline polygon mode after the filled square.
                Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
            End If
            ' entity still holds the target of the last handle from the loop. A plus sign appears
            ' when several entities are hovered, shift-to-add is off, and that last entity is not
            ' selected.
            If EntityCommands.HitHandles.Count > 1 And Not entity Is Nothing Then
                If RibbonSetup.GlobalSettings.Selection_Modes_UseShiftToAdd = 0 And Not entity.Selected Then
                    Dim scl As Double = 23 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                    Dim ats As Vector = RibbonSetup.MainForm.newMousePt + New Vector(scl, scl, 0)
                    Dim r As Double = scl / 3
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex2f(ats.X - r, ats.Y)
                    Gl.glVertex2f(ats.X + r, ats.Y)
                    Gl.glVertex2f(ats.X, ats.Y - r)
                    Gl.glVertex2f(ats.X, ats.Y + r)
                    Gl.glEnd()
                End If
            End If
            ' Returns the viewport to view x after all highlight drawing.
            RibbonSetup.MainForm.activePage.activeViewPort.View = x
            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        End If
    End Sub

End Module
End Namespace
