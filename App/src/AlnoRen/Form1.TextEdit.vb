' Text and dimension editing, canvas input and viewport plumbing for the drawing form, all working
' on the active page's viewport and layers. Arrow keys either move the caret in the text being
' edited or pan the active viewport. secilenTextEditUpdate restyles the selected span of the
' multi-line text preview through its per-character table of style indices, then regenerates the
' text. The two selected-style methods walk every layer's entities and restyle the selected text
' or dimension entities. Each of those three ends with a redraw: the multi-line text update
' redraws its cursor, and the two style methods rebuild the display lists and repaint.
Option Compare Text

#Region "Imports"

Imports System.Runtime.InteropServices
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports ObjLib
Imports WeifenLuo.WinFormsUI.Docking
Imports ObjLib.GeometryHelpers
Imports System.Data.Common
Imports App
Imports App.Resources

#End Region

Namespace AlnoRen
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Properties"


#End Region

#Region "MacroVariables"


#End Region


    Public Sub MyCurrentLayerUpdate(layer1 As Layers, item As Entity)
        RefreshLayerToolbar(layer1, item)
    End Sub

    ''' <summary>
    ''' Rebuilds the drawing tab strip from the MDI children and lays the properties window over the
    ''' document area when few tabs remain. Any exception is discarded.
    ''' </summary>
    Public Sub FileTabPageUpdate(addok As Boolean, closeok As Boolean)
        Try
            My.Forms.MainForm.FrmPropertiesWindow.Visible = False
            My.Forms.MainForm.FrmPropertiesWindow.SuspendLayout()
            ' The threshold counts tabs before the rebuild: a leading tab, one per child and a
            ' trailing tab. With addok False, fewer than 3 tabs means no child; when a form is
            ' closing, its tab is still counted, so the limit becomes 4.
            Dim yeniform As Integer = 3
            If closeok = True Then yeniform = 4
            If My.Forms.MainForm.TabDrawingForms.TabPages.Count < yeniform And Not addok Then
                My.Forms.MainForm.FrmPropertiesWindow.Visible = True
                My.Forms.MainForm.FrmPropertiesWindow.Left = My.Forms.MainForm.dockPanel.DocumentWindowBounds.Left
                My.Forms.MainForm.FrmPropertiesWindow.Top = My.Forms.MainForm.dockPanel.Top
                My.Forms.MainForm.FrmPropertiesWindow.Width = My.Forms.MainForm.dockPanel.DocumentWindowBounds.Width + 2
                My.Forms.MainForm.FrmPropertiesWindow.Height = My.Forms.MainForm.dockPanel.DocumentWindowBounds.Height + 6
            End If
            My.Forms.MainForm.FrmPropertiesWindow.ResumeLayout()
            ' DegisiklikYapma stays True while the tabs are cleared and refilled, and is reset
            ' once the new selection and Regen are set.
            My.Forms.MainForm.DegisiklikYapma = True
            My.Forms.MainForm.TabDrawingForms.SuspendLayout()
            My.Forms.MainForm.TabDrawingForms.TabPages.Clear()
            My.Forms.MainForm.TabDrawingForms.TabPages.Add(GetStr(StringTable.CachedString1513()))
            Dim mdiFormWindow As System.Windows.Forms.Form
            For Each mdiFormWindow In My.Forms.MainForm.MdiChildren
                My.Forms.MainForm.TabDrawingForms.TabPages.Add(mdiFormWindow.Text)
            Next mdiFormWindow
            My.Forms.MainForm.TabDrawingForms.TabPages.Add(StringTable.CachedString661())


            ' Count - 2 is the tab just before the trailing one, so the last MDI child is
            ' selected. For example, 3 children give 5 tabs and select index 3; with no children
            ' it selects the leading tab.
            My.Forms.MainForm.TabDrawingForms.SelectedTab = My.Forms.MainForm.TabDrawingForms.TabPages(My.Forms.MainForm.TabDrawingForms.TabPages.Count - 2)

            My.Forms.MainForm.TabDrawingForms.ResumeLayout()
            My.Forms.MainForm.TabDrawingForms.Regen = True
            My.Forms.MainForm.DegisiklikYapma = False
        Catch ex As System.Exception
        End Try
    End Sub

#Region "Tanımlamalar ve Initfonts"


    ''' <summary>
    ''' Reloads the cached display settings and reapplies the viewport, so changed settings take
    ''' effect on the next draw.
    ''' </summary>
    Public Sub UpdateGlobalValues()
        GlobalSettings = ActiveGlobalSettings
        segmentsayisi = GlobalSettings.Window_DisplayResArcSegment
        segmentsayisiPoly = GlobalSettings.Window_DisplayResPolyCurveSegment
        globalltscale = RibbonSetup.MainForm.DrawingProperties.DrawingUnits_LTscale
        ' A linetype scale of 0 is replaced by 1, so later scaling by globalltscale never uses
        ' zero.
        If globalltscale = 0 Then globalltscale = 1
        ApplyViewport(Me.activePage.activeViewPort)
        ResetState()
    End Sub

    ''' <summary>
    ''' In the three text-entry drawing modes, Left and Right move the caret of whichever text
    ''' object has a nonzero CubeNo. In other modes the arrow keys pan the view.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        ' Beam mouse hareketi
        If DrawingMode = &H7E4 Or DrawingMode = &H7E7 Or DrawingMode = &H7E8 Then
            If TaslakText.CubeNo <> 0 Then
                If keyData = Keys.Left Then
                    TaslakText.BeamPos -= 1
                    ' The caret index is clamped to 0..textStr.Length; the Length position is the
                    ' slot after the last character.
                    If TaslakText.BeamPos < 0 Then TaslakText.BeamPos = 0
                    TaslakText.GetBeamPositionFromInt(TaslakText.BeamPos, 3)
                End If

                If keyData = Keys.Right Then
                    TaslakText.BeamPos += 1
                    If TaslakText.BeamPos > TaslakText.textStr.Length Then TaslakText.BeamPos = TaslakText.textStr.Length
                    TaslakText.GetBeamPositionFromInt(TaslakText.BeamPos, 3)
                End If
                DrawDraftTextCursor()
            End If
            If MtextPreview.CubeNo <> 0 Then
                If keyData = Keys.Left Then

                    MtextPreview.BeamPos -= 1
                    If MtextPreview.BeamPos < 0 Then MtextPreview.BeamPos = 0

                    MtextPreview.GetBeamPositionFromInt(MtextPreview.BeamPos, 3)
                End If

                If keyData = Keys.Right Then

                    MtextPreview.BeamPos += 1
                    If MtextPreview.BeamPos > MtextPreview.textStr.Length Then MtextPreview.BeamPos = MtextPreview.textStr.Length

                    MtextPreview.GetBeamPositionFromInt(MtextPreview.BeamPos, 3)
                End If
                DrawActiveTextCursor()
            End If

        Else
            ' While DYN is set and TextDegerGirisi has a positive Left, arrow keys are left alone
            ' and no panning happens.
            If DYN And TextDegerGirisi.Left > 0 Then
            Else
                If keyData = Keys.Left Or keyData = Keys.Right Or keyData = Keys.Up Or keyData = Keys.Down Then
                    Dim p1D, p2D As ObjLib.Vector

                    ' Unprojects the control's top-left and bottom-right pixels to get the visible
                    ' world width and height.
                    p1D = PickWorldPoint(0, 0, RibbonSetup.MainForm.activePage.activeViewPort)
                    p2D = PickWorldPoint(RibbonSetup.MainForm.ActiveGlControl.Width, RibbonSetup.MainForm.ActiveGlControl.Height, RibbonSetup.MainForm.activePage.activeViewPort)
                    Dim hor, ver As Double
                    hor = Math.Abs(p2D.X - p1D.X)
                    ver = Math.Abs(p2D.Y - p1D.Y)
                    ' Each press pans by one fifth of the visible extent. For example, a visible
                    ' width of 100 units makes Left add 20 to PanPt.X and Right subtract 20.
                    If keyData = Keys.Left Then RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X = RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X + hor / 5
                    If keyData = Keys.Right Then RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X = RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X - hor / 5
                    If keyData = Keys.Up Then RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y = RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y - ver / 5
                    If keyData = Keys.Down Then RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y = RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y + ver / 5

                End If

            End If
        End If
    End Function
    Private Sub CanvasMouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Middle Then
            ' The middle button zooms to the target named by the string table, and no other
            ' handler runs. Other buttons go to the shared canvas handler.
            ZoomToLayer(StringTable.ZoomTargetName())
        Else
            CanvasEventHandlers.OnMouseDown(sender, e)

        End If
    End Sub

    Private Sub ForwardDragOver(sender As Object, e As DragEventArgs)
        CanvasEventHandlers.OnDragOver(ActiveGlControl, e)
    End Sub

    Private Sub ForwardDragDrop(sender As Object, e As DragEventArgs)
        CanvasEventHandlers.OnDragOver(ActiveGlControl, e)
    End Sub

    Public Sub KameraAyarimap()
        ApplyViewport(activePage.activeViewPort)
    End Sub

    Private Sub UpdateStatusButtons(sender As Object, e As EventArgs) Handles Me.Closed
        My.Forms.MainForm.checkStatusButtons()
    End Sub

#Region "initfonts methods"

    ''' <summary>
    ''' Gives a page exactly one viewport. With activeViewPortSay at 0, the ReDim makes a
    ''' one-element array. The viewport covers the whole GL control, starts at the origin in top
    ''' view, wireframe, with scale 10 on every axis.
    ''' </summary>
    Public Sub createViewPort(ByVal Page1 As SayfaStructure)
        Page1.activeViewPortSay = 0
        ReDim Page1.ViewPort(Page1.activeViewPortSay)
        Page1.ViewPort(0) = New ViewPortStructure

        With Page1.ViewPort(0)
            .Left = 0
            .Top = 0
            .width = SimpleOpenGlControl1.Width
            .Height = SimpleOpenGlControl1.Height
            .PanPt = New ObjLib.Vector(0, 0, 0)
            .ScaleFactor = New ObjLib.Vector(10, 10, 10)

            .View = ViewPortName.Top
            .Wireframe = True
            .MatTexture = 0
            .ID = 0
            .BORDER = False
            .TexturedMode = False

        End With
        ' Falls back to SimpleOpenGlControl1 only when no control is active yet, so an existing
        ' choice is kept.
        If ActiveGlControl Is Nothing Then ActiveGlControl = SimpleOpenGlControl1
        Page1.activeViewPort = Page1.ViewPort(0)
    End Sub

    Private Sub ForwardControlEvent(sender As Object, e As EventArgs)
        CanvasEventHandlers.OnGlControlResize(sender, e)
    End Sub

    Public Sub dxffac(fname As String, KaynakEpsg As Integer, HedefEpgs As Integer)

        ' The file path is passed both as the path and as the name argument.
        LoadDrawing(fname, fname, KaynakEpsg, HedefEpgs, True)
    End Sub
    Public Sub dxffac_externalreference(fname As String, KaynakEpsg As Integer, HedefEpgs As Integer)

        LoadDrawingForced(fname, fname, KaynakEpsg, HedefEpgs, True)
    End Sub

    Public Sub dxffsakla(fname As String, KaynakEpsg As Integer, HedefEpgs As Integer)
        ' Both save methods pass the same string-table value as the second argument; they differ
        ' only in the routine called.
        DemoGuardPlot(fname, StringTable.CachedString1514(), KaynakEpsg, HedefEpgs, True)
    End Sub

    Public Sub dwgsakla(fname As String, KaynakEpsg As Integer, HedefEpgs As Integer)
        DemoGuardPlotAlt(fname, StringTable.CachedString1514(), KaynakEpsg, HedefEpgs, True)
    End Sub

    Public Function getCenterScreen() As ObjLib.Vector
        ' Returns the world point under the pixel at the centre of the control.
        Return PickWorldPoint(SimpleOpenGlControl1.Width / 2, SimpleOpenGlControl1.Height / 2, activePage.activeViewPort)
    End Function

    ''' <summary>
    ''' p1 is the world point at the top-left pixel and p2 the one at the bottom-right; both are
    ''' returned by reference.
    ''' </summary>
    Public Sub getScreenRect(ByRef p1 As ObjLib.Vector, ByRef p2 As ObjLib.Vector)
        p1 = PickWorldPoint(0, 0, activePage.activeViewPort)
        p2 = PickWorldPoint(SimpleOpenGlControl1.Width, SimpleOpenGlControl1.Height, activePage.activeViewPort)
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' type1 picks the property that value1 sets: 0 font from FontCollections, 1 size, 2 bold, 3
    ''' italic, 4 underline, 5 strikeout, 6 colour, 7 attachment point. Only the caret-to-anchor
    ''' span of the preview is restyled.
    ''' </summary>
    Public Sub secilenTextEditUpdate(type1 As Integer, value1 As Object)
        ' eklenen MTextLineStyle listesi kendi değerleri ile eşleştirilerek istenen değer değişir

        ' sonra textin cozumu tekrar insert edilerek yenilenir


        If MtextPreview.CubeNo <> 0 Then
            ' yazının fontsize ını alalım
            Dim FSize1 As Double = 0
            ' Character sizes are stored relative to this base size. The style's FontSize is used
            ' unless it is 0, in which case the text's own size is used.
            If MtextPreview.TextStyle.FontSize = 0 Then
                FSize1 = MtextPreview.FontSize
            Else
                FSize1 = MtextPreview.TextStyle.FontSize
            End If

            Dim tsize = MtextPreview.UnformattedText
            ' eski kelimeleri eklenebilmesi için öncelikle listeyi alıp eski kısmı tamamen kaydedilir
            Dim templist As New ArrayList
            For ii As Integer = 0 To MtextPreview.unformattedinfo.Count - 1
                templist.Add(MtextPreview.unformattedinfo(ii))
            Next
            Dim mtlineformat1 As MTextLineStyle

            Dim bas, Son As Integer
            bas = MtextPreview.BeamPos
            Son = MtextPreview.BeamPos2
            ' The two caret positions are ordered so the loop runs forward. For example, BeamPos 5
            ' and BeamPos2 2 give bas 2 and Son 5, and characters 3, 4 and 5 are updated.
            If bas > Son Then
                bas = MtextPreview.BeamPos2
                Son = MtextPreview.BeamPos
            End If
            Dim sayi As Integer
            sayi = Son - bas
            mtlineformat1 = New MTextLineStyle 'Font Bold Italic StrikeOut Underline Over Subscript Superscript Overstrike
            mtlineformat1.Bold = False
            mtlineformat1.Italic = False
            mtlineformat1.FontSize = 1
            mtlineformat1.Fonts = MtextPreview.TextStyle.AlnoRenFont
            mtlineformat1.Color = New AciColor(MtextPreview._Color.Index)

            Select Case type1
                Case 7
                    Dim yUksekligi As Double
                    yUksekligi = 0.0
                    ' The full text height is the sum of all line heights, used to shift the
                    ' origin when the anchor row changes.
                    For i1 As Integer = 0 To MtextPreview.satirlarrMText.Count - 1
                        yUksekligi += MtextPreview.satirlarrMText(i1).Height
                    Next
                    ' Moving the anchor from values 1–3 to 7–9 lowers Origin by the total height,
                    ' and the reverse move raises it. For example, lines of height 2 and 3 shift
                    ' it by 5. A change within the same group leaves Origin alone.
                    If MtextPreview.AttachmentPoint = 1 Or MtextPreview.AttachmentPoint = 2 Or MtextPreview.AttachmentPoint = 3 Then
                        If value1 = 7 Or value1 = 8 Or value1 = 9 Then
                            MtextPreview.Origin += New Vector(0, -yUksekligi, 0)
                        End If
                    End If
                    If MtextPreview.AttachmentPoint = 7 Or MtextPreview.AttachmentPoint = 8 Or MtextPreview.AttachmentPoint = 9 Then
                        If value1 = 1 Or value1 = 2 Or value1 = 3 Then
                            MtextPreview.Origin += New Vector(0, yUksekligi, 0)
                        End If
                    End If

                    MtextPreview.AttachmentPoint = CType(value1, AttachmentPointStyle)

            End Select

            For ii As Integer = bas + 1 To Son
                Dim stilid As Integer = 0
                Dim sameStyleFlag As Boolean = False
                ' A character that already has a style starts from that style, so the properties
                ' not being changed are kept.
                If templist(ii) > -1 Then
                    mtlineformat1 = MtextPreview.kelimebloklari(templist(ii))
                End If
                Select Case type1
                    Case 0
                        mtlineformat1.Fonts = FontCollections(value1)
                    Case 1
                        ' The size is stored as a ratio to the base size. For example, value1 5
                        ' with FSize1 2.5 stores 2.
                        mtlineformat1.FontSize = value1 / FSize1
                    Case 2
                        mtlineformat1.Bold = value1
                    Case 3
                        mtlineformat1.Italic = value1
                    Case 4
                        mtlineformat1.Underline = value1
                    Case 5
                        mtlineformat1.StrikeOut = value1
                    Case 6
                        mtlineformat1.Color = CType(value1, AciColor)

                End Select
                stilid = 0
                For Each tstyle As MTextLineStyle In MtextPreview.kelimebloklari
                    ' Looks for an existing style equal in font name, bold, colour index, size,
                    ' italic, underline and strikeout. Under Option Compare Text the font-name
                    ' test ignores case. stilid ends as the index of the first match.
                    If tstyle.Fonts.FontName = mtlineformat1.Fonts.FontName And tstyle.Bold = mtlineformat1.Bold And tstyle.Color.Index = mtlineformat1.Color.Index _
                    And tstyle.FontSize = mtlineformat1.FontSize And tstyle.Italic = mtlineformat1.Italic And tstyle.Underline = mtlineformat1.Underline And tstyle.StrikeOut = mtlineformat1.StrikeOut Then
                        sameStyleFlag = True
                        Exit For
                    End If
                    stilid += 1
                Next
                ' When no style matches, a new style is built from the character's current style,
                ' or from the defaults for -1. The change is applied to it and it is appended, so
                ' its index is Count - 1.
                If sameStyleFlag = False Then ' ilgili yoksa yeni bir style olustur
                    mtlineformat1 = New MTextLineStyle 'Font Bold Italic StrikeOut Underline Over Subscript Superscript Overstrike
                    mtlineformat1.Bold = False
                    mtlineformat1.Italic = False
                    mtlineformat1.FontSize = 1
                    mtlineformat1.Fonts = MtextPreview.TextStyle.AlnoRenFont
                    mtlineformat1.Color = New AciColor(MtextPreview._Color.Index)

                    If templist(ii) > -1 Then
                        Dim nstyle As MTextLineStyle = MtextPreview.kelimebloklari(templist(ii))
                        mtlineformat1.Fonts = nstyle.Fonts
                        mtlineformat1.Bold = nstyle.Bold
                        mtlineformat1.Color = nstyle.Color
                        mtlineformat1.FontSize = nstyle.FontSize
                        mtlineformat1.Italic = nstyle.Italic
                        mtlineformat1.Underline = nstyle.Underline
                        mtlineformat1.StrikeOut = nstyle.StrikeOut
                    End If
                    Select Case type1
                        Case 0
                            mtlineformat1.Fonts = FontCollections(value1)
                        Case 1
                            mtlineformat1.FontSize = value1 / FSize1
                        Case 2
                            mtlineformat1.Bold = value1
                        Case 3
                            mtlineformat1.Italic = value1
                        Case 4
                            mtlineformat1.Underline = value1
                        Case 5
                            mtlineformat1.StrikeOut = value1
                        Case 6
                            mtlineformat1.Color = CType(value1, AciColor)
                    End Select
                    MtextPreview.kelimebloklari.Add(mtlineformat1)
                    stilid = MtextPreview.kelimebloklari.Count - 1
                End If
                templist(ii) = stilid

            Next

            ' The edited indices are written back at the same length before stringUpdate. The text
            ' is then regenerated and its bounding box recomputed from the new styles.
            ReDim MtextPreview.unformattedinfo(templist.Count - 1)
            For ii As Integer = 0 To templist.Count - 1
                MtextPreview.unformattedinfo(ii) = CInt(templist(ii))
            Next
            MtextPreview.stringUpdate()

            MtextPreview.RegenTextData()
            MtextPreview.BBoxupdate()


            DrawActiveTextCursor()

        End If

    End Sub

    ''' <summary>
    ''' Gives the named text style to every selected entity of type Text on all layers of the active
    ''' page, regenerating each one.
    ''' </summary>
    Public Sub SecilenTextStyleUpdate(textstylename As String)

        Dim TStyle1 As TextStylesInfo = RibbonSetup.MainForm.TextStyles(textstylename)
        For Each layerg As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            For Each item As IntPtr In layerg.CollectionEntities
                ' Entities are stored as GCHandle pointers; each is turned back into its Entity
                ' object before its type and selection are checked.
                Dim ehandle0 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(item)
                Dim Eted As Entity = CType(ehandle0.Target, Entity)
                If (Eted.Type = EntityType.Text AndAlso Eted.Selected = True) Then
                    Dim tmext As TextObj

                    tmext = CType(Eted, TextObj)
                    tmext.TextStyle = TStyle1

                    tmext.regen()
                End If
            Next
        Next
        ' After the edits, the viewport, the drawing list, the paint and the saved background
        ' image are refreshed in that order.
        ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub

    ''' <summary>
    ''' Applies DimStyle1 to each selected linear, aligned, angular, diameter or radius dimension,
    ''' regenerating each one. Other entity types are skipped.
    ''' </summary>
    Public Sub SecilenDimStyleUpdate(DimStyle1 As DimensionStyle)

        For Each layerg As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            For Each item As IntPtr In layerg.CollectionEntities
                Dim ehandle0 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(item)
                Dim Eted As Entity = CType(ehandle0.Target, Entity)
                If (Eted.Type = EntityType.DimentionLinear AndAlso Eted.Selected = True) Then
                    Dim tmext As DimentionLinear

                    tmext = CType(Eted, DimentionLinear)
                    tmext.MyDimStyle = DimStyle1

                    tmext.regen()
                End If
                If (Eted.Type = EntityType.DimentionAligned AndAlso Eted.Selected = True) Then
                    Dim tmext As DimentionAligned

                    tmext = CType(Eted, DimentionAligned)
                    tmext.MyDimStyle = DimStyle1

                    tmext.regen()
                End If
                If (Eted.Type = EntityType.DimentionAngular AndAlso Eted.Selected = True) Then
                    Dim tmext As DimentionAngular

                    tmext = CType(Eted, DimentionAngular)
                    tmext.MyDimStyle = DimStyle1

                    tmext.regen()
                End If
                If (Eted.Type = EntityType.DimentionDiameter AndAlso Eted.Selected = True) Then
                    Dim tmext As DimentionDiameter

                    tmext = CType(Eted, DimentionDiameter)
                    tmext.MyDimStyle = DimStyle1

                    tmext.regen()
                End If
                If (Eted.Type = EntityType.DimentionRadius AndAlso Eted.Selected = True) Then
                    Dim tmext As DimentionRadius

                    tmext = CType(Eted, DimentionRadius)
                    tmext.MyDimStyle = DimStyle1

                    tmext.regen()
                End If
            Next
        Next
        ' The same refresh order as the text-style update.
        ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
    End Sub


    Private Sub RelayCursorChange(sender As Object, e As EventArgs)
        CursorChange()
    End Sub
End Class
End Namespace
