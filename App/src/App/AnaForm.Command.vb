' Holds the shared state of the drawing command system and starts commands typed or picked by the
' user. The public fields hold the cursor position, scale factors, pick and grip sizes, the
' current command text and five input slots. Handlers and drawing code elsewhere read and write
' these fields. StartCommand clears that state, maps the line-family command names to a drawing
' sub-mode and passes the name down a chain of handlers. It then records the command in the form's
' history and refreshes the cursor and tooltips. Option Compare Text makes every string comparison
' here case-insensitive, including the Select Case on command names.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports ObjLib
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports OpenTK
Imports System.Collections.Generic
Imports Rectangle = System.Drawing.Rectangle
Imports Point = System.Drawing.Point
Imports Color = System.Drawing.Color
Imports Line = ObjLib.Line


Namespace App
Partial Module CadCommandHelper

    Public CursorTimer As System.Windows.Forms.Timer
    Public PrimaryToolTip As New CustomToolTipPanel
    Public SecondaryToolTip As New CustomToolTipPanel
    Public TertiaryToolTip As New CustomToolTipPanel
    Public IsCommandActive As Boolean
    ''' <summary>
    ''' StartCommand resets this to the same prompt text each time a command starts.
    ''' </summary>
    Public CurrentCommandName As String = LanguageData.enterPointofCommandName
    Public ZoomFactor As Double
    Public CommandCounter As Integer
    ''' <summary>
    ''' StartCommand replaces all five input slots with new structures at each command start, so
    ''' earlier input never carries over.
    ''' </summary>
    Public PrimaryInput As ObjLib.KomutGirisiStructure
    Public SecondaryInput As ObjLib.KomutGirisiStructure
    Public TertiaryInput As ObjLib.KomutGirisiStructure
    Public FourthInput As ObjLib.KomutGirisiStructure
    Public FifthInput As ObjLib.KomutGirisiStructure
    Public IsDrawingActive As Boolean
    Public ValueInputMethod As ObjLib.DegerGirisMetodu
    Public CursorX, CursorY, CursorZ As Double
    Public IsOrbiting, IsPanning As Boolean
    Public LineWidth As Double
    Public SelectionPath As Drawing2D.GraphicsPath
    Public DefaultScale As Double = 1.0
    Public LastRadius As Double
    Public LastAngle As Double
    Public OffsetZ As Double
    Public ScaleX As Double
    Public ScaleY As Double
    Public ScaleZ As Double
    Public Scale As Double
    ''' <summary>
    ''' These are plain integer sizes. Only the defaults are set here.
    ''' </summary>
    Public PickAperture As Integer = 10
    Public GripSize As Integer = 8
    Public HandleSize As Integer = 8
    Public LineSpacing As Integer = 4
    Public GridSpacing As Double, SnapY As Double
    Public PrintActions As Double
    Public IsDirty As Boolean
    Public LastPoint As ObjLib.Vector
    Public HoveredEntity, SelectedEntity As ObjLib.Entity
    Public ActiveIndex As Integer
    Public WorldMinX As Double, WorldMinY As Double
    Public EntityActions As Double, WorldMaxY As Double
    Public OriginPoint As ObjLib.Vector = New ObjLib.Vector()
    ''' <summary>
    ''' StartCommand sets this to the history count plus one, except for the polyline command.
    ''' </summary>
    Public PendingCommandCount As Integer = 0
    Public FlashPhase As Integer = 0
    Public HighlightedWords As New Collection()
    Public IsInitialized As Boolean = False
    Private CaretLocation As Point
    Public CaretBlinkCount As Integer
    ''' <summary>
    ''' Maps a command name to its entry.
    ''' </summary>
    Public CommandRegistry As New Dictionary(Of String, CommandEntry)()
    Private _helpForm As Form
    Private _helpTextBox As TextBox
    ''' <summary>
    ''' Resets the command state, dispatches w, then records w in the command history unless the
    ''' curve-trim branch exits early.
    ''' </summary>
    Sub StartCommand(ByVal w As String)
        ' Exits before any state is touched when the main form is missing or not yet created.
        If RibbonSetup.MainForm Is Nothing Then Exit Sub
        If RibbonSetup.MainForm.Created = False Then Exit Sub
        If My.Forms.MainWindow.TesisatObj IsNot Nothing Then
            ' Moves the object to (-10000, -10000), which parks it far off the drawing area.
            My.Forms.MainWindow.TesisatObj.Konum = New ObjLib.Vector(-10000, -10000)
        End If
        If w <> LanguageData.PolylineCommand Then
            PendingCommandCount = RibbonSetup.MainForm.KomutCollection.Count + 1
        End If
        LayerDrawing.RefreshLayerToolbar(RibbonSetup.MainForm.activePage.ActiveLayerIndex, Nothing)
        ' These lines clear the snap, drawing, orbit and pan flags. They also reset the last
        ' segment direction to the +X unit vector.
        EntityCommands.HitIndex = 0
        CanvasDrawing.IsSnapEnabled = False
        IsDrawingActive = False
        RibbonSetup.MainForm.ORBIT = False
        RibbonSetup.MainForm.pan = False
        RibbonSetup.MainForm.LastSegmentVec = New Vector(1, 0, 0)
        ' New PolylineVertex(0) {} makes a one-element array, so the point buffer restarts with
        ' one empty slot.
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
        RibbonSetup.MainForm.ActiveGlControl.Cursor = RibbonSetup.CurrentCursor
        RibbonSetup.MainForm.DegisiklikVar = True
        RibbonSetup.EmptySetting = LanguageData.enterPointofCommandName
        ResetCommandLine()
        CurrentCommandName = LanguageData.enterPointofCommandName
        PrimaryInput = New ObjLib.KomutGirisiStructure()
        SecondaryInput = New ObjLib.KomutGirisiStructure()
        TertiaryInput = New ObjLib.KomutGirisiStructure()
        FourthInput = New ObjLib.KomutGirisiStructure()
        FifthInput = New ObjLib.KomutGirisiStructure()
        RibbonSetup.MainForm.TextDegerGirisi.Tag = LanguageData.TextPosionZero
        ' Moves the value entry box to x = -10000, far off-screen, until a command places it
        ' again.
        RibbonSetup.MainForm.TextDegerGirisi.Location = New Point(-10000, 0)
        ' This must run after the input slots are recreated above, or the new structure would lose
        ' the prompt text.
        PrimaryInput.Text = LanguageData.enterPointofCommandName
        RibbonSetup.EmptySetting = LanguageData.enterPointofCommandName
        RibbonSetup.MainForm.SecimKaresiCizilebilir = False


        ' The case matches here only when the first three letters of w equal the line name. In
        ' that case the exact name picks the sub-mode, and w becomes the plain line name so that
        ' one handler serves the whole family.
        If LCase(Left(w, 3)) = LanguageData.Line Then
            Select Case w
                Case LanguageData.Line, LanguageData.LineAlt, LanguageData.LineLisp
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Line
                Case LanguageData.PolylineCommand
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.PolylineCommand
                Case LanguageData.Circle
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Circle
                Case LanguageData.Arc
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Arc
                Case LanguageData.Splie
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Splie
                Case LanguageData.Ellipse
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Ellipse
                Case LanguageData.Vektor
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Vektor
                Case LanguageData.Point
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Point
                Case LanguageData.Rectangle
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Rectangle
                Case LanguageData.Polygon
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Polygon
                Case LanguageData.Hatch
                    RibbonSetup.MainForm.DrawingMode_alt = DrawingMode.Hatch

            End Select
            w = LanguageData.Line
        End If
        My.Forms.MainWindow.CommandLine.Tag = w

        ' Each handler returns 1 when it has handled the name. Any other value passes the name on,
        ' ending with ExecuteCommand.
        If ExecuteCommand2(w) <> 1 Then
            If RunCommand(w) <> 1 Then
                If ProcessCommand(w) <> 1 Then
                    ExecuteCommand(w)
                End If

            End If
        End If

        ' And evaluates both sides. The selection count is read even when the setting does not
        ' match.
        If RibbonSetup.EmptySetting = LanguageData.ComplateCurve And RibbonSetup.MainForm.activePage.SecilenCizgiler.Count > 0 Then
            If RibbonSetup.MainForm.DrawingMode <> DrawingMode.vLeader_Olustur AndAlso RibbonSetup.MainForm.DrawingMode <> DrawingMode.BeginTrim Then
                RibbonSetup.EmptySetting = LanguageData.TrimCurve ' Curve tamamlandi , truc icin sec
                ' Switches to the trim prompt and re-enters the handler. Exit Sub skips the
                ' history entry and the tooltip refresh.
                HandleCommand(LanguageData.enterPointofCommandName)
                Exit Sub
            End If
        End If

        If w <> LanguageData.PolylineCommand Then
            ' The polyline command is stored under a different prefix from every other command.
            RibbonSetup.MainForm.KomutCollection.Add(LanguageData.Command & w, , , )
        Else
            RibbonSetup.MainForm.KomutCollection.Add(LanguageData.PolyLineAlt & w, , , )
        End If

        RibbonSetup.MainForm.cursorsizeupdate()
        ShowCommandTooltips()
        ' Puts the caret at the end of the command line, so typing continues after the existing
        ' text.
        My.Forms.MainWindow.CommandLine.SelectionStart = My.Forms.MainWindow.CommandLine.Text.Length
    End Sub

End Module
End Namespace
