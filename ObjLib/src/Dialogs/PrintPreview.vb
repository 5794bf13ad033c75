Imports System.Drawing.Printing

''' <summary>
''' Print preview of the active drawing: the page is drawn by the document's printPage (Class1.ActiveDoc1), centred on
''' PrintCenter, fitted to the paper or at a typed scale (mm on paper : drawing units). Plot area PrintAreaMethod:
''' 0 extents, 1 the current display, 2 a window picked in the drawing (drawing mode 9001, which fills PrintCenter,
''' SelectedWindow and PrinterWindowRect and shows this form again).
''' </summary>
Public Class PrintPreview
    Public PrintCenter As Vector
    Public SelectedWindow As Vector
    Public PrinterWindowRect As RectangleF
    Public PrintAreaMethod As Integer = 0

    Private Shared ReadOnly Kagitlar As String() = {"A4", "A3", "A2", "A1", "A0", "Letter", "Legal"}
    Private Shared ReadOnly KagitMm As SizeF() = {New SizeF(210, 297), New SizeF(297, 420), New SizeF(420, 594), New SizeF(594, 841),
        New SizeF(841, 1189), New SizeF(215.9F, 279.4F), New SizeF(215.9F, 355.6F)}
    Private _yukleniyor As Boolean = True

    Public Sub New()
        InitializeComponent()
        ComboPaper.Items.AddRange(Kagitlar)
        ComboPaper.SelectedIndex = 0
        _yukleniyor = False
    End Sub

    ''' <summary>Paper width and height in mm, turned for landscape.</summary>
    Private Function KagitBoyu() As SizeF
        Dim s As SizeF = KagitMm(Math.Max(0, ComboPaper.SelectedIndex))
        If RadioLandscape.Checked Then Return New SizeF(s.Height, s.Width)
        Return s
    End Function

    ''' <summary>The bounds of every entity on the visible, thawed, plotted layers of the active page.</summary>
    Private Shared Function CizimSinirlari() As RectangleF
        Dim sinir As RectangleF = RectangleF.Empty
        Dim ilk As Boolean = True
        Dim col As Object = ActiveDoc1.activePage.LayerCollection
        If TypeOf col Is IDictionary Then col = DirectCast(col, IDictionary).Values
        For Each lay As Layers In col
            If Not lay.IsVisible OrElse lay.isFrozen OrElse Not lay.Plot Then Continue For
            For Each p As IntPtr In lay.CollectionEntities
                Dim ent As Entity = TryCast(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, Entity)
                If ent Is Nothing Then Continue For
                Dim bb As RectangleF = ent.BOundingBox
                If ilk Then sinir = bb : ilk = False Else sinir = RectangleF.Union(sinir, bb)
            Next
        Next
        Return sinir
    End Function

    ''' <summary>Sets PrintCenter for extents and display, and returns the plotted area's width and height in drawing units.</summary>
    Private Function AlanBoyu() As SizeF
        Select Case PrintAreaMethod
            Case 0
                Dim r As RectangleF = CizimSinirlari()
                PrintCenter = New Vector(r.X + r.Width / 2, r.Y + r.Height / 2)
                Return r.Size
            Case 1
                Dim r As RectangleF = ActiveDoc1.activePage.activeViewPort.ScreenRect
                PrintCenter = New Vector(r.X + r.Width / 2, r.Y + r.Height / 2)
                Return New SizeF(Math.Abs(r.Width), Math.Abs(r.Height))
        End Select
        Return New SizeF(CSng(SelectedWindow.X), CSng(SelectedWindow.Y))
    End Function

    ''' <summary>Paper mm per drawing unit: fitted to the paper, or the typed "a:b" (a/b) or plain number.</summary>
    Private Function Olcek(ByVal kagit As SizeF, ByVal alan As SizeF) As Double
        If CheckFitToPaper.Checked Then
            If alan.Width <= 0 AndAlso alan.Height <= 0 Then Return 1
            Dim sx As Double = If(alan.Width > 0, kagit.Width / alan.Width, Double.MaxValue)
            Dim sy As Double = If(alan.Height > 0, kagit.Height / alan.Height, Double.MaxValue)
            Return Math.Min(sx, sy)
        End If
        Dim t As String = TextScale.Text.Trim
        If t.Contains(":") Then
            Dim a As String() = t.Split(":"c)
            If Val(a(1)) <> 0 Then Return Val(a(0)) / Val(a(1))
        ElseIf Val(t) > 0 Then
            Return Val(t)
        End If
        Return 1
    End Function

    ''' <summary>Draws the page on g in mm; offset moves the drawing on the paper (the printer's hard margins).</summary>
    Private Sub SayfaCiz(ByVal g As Graphics, ByVal kagit As SizeF, ByVal offset As Vector)
        g.PageUnit = GraphicsUnit.Millimeter
        Dim alan As SizeF = AlanBoyu()
        ActiveDoc1.printPage(g, kagit.Width / 10, kagit.Height / 10, offset, Olcek(kagit, alan), CheckForceBlack.Checked, PrintAreaMethod, CheckScaleLineWeight.Checked, 1.0)
    End Sub

    ''' <summary>Redraws the page image: at most 1600 pixels on the long side, 4 pixels a millimetre at most.</summary>
    Public Sub RefreshPreview()
        If _yukleniyor OrElse Not Visible OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Try
            Dim kagit As SizeF = KagitBoyu()
            Dim pxMm As Single = Math.Min(4.0F, 1600.0F / Math.Max(kagit.Width, kagit.Height))
            Dim bmp As New Bitmap(CInt(kagit.Width * pxMm), CInt(kagit.Height * pxMm))
            bmp.SetResolution(pxMm * 25.4F, pxMm * 25.4F)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                SayfaCiz(g, kagit, New Vector(0, 0))
            End Using
            Dim eski As Image = PicturePage.Image
            PicturePage.Image = bmp
            If eski IsNot Nothing Then eski.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>Hides the preview and lets the user pick two corners in the drawing (mode 9001 shows it again).</summary>
    Private Sub PencereSec()
        PrintAreaMethod = 2
        Hide()
        ActiveDoc1.CadPolylinePoints = New PolylineVertex(0) {}
        ActiveDoc1.DrawingMode = 9001
        ActiveDoc1.CommandTextUpdateGonder("PLOT", Keys.None, "Specify the window's first and opposite corner:")
        ActiveDoc1.ActiveGlControl.Focus()
    End Sub

    Private Sub PrintPreview_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        _yukleniyor = True
        If PrintAreaMethod = 2 Then RadioWindow.Checked = True
        _yukleniyor = False
        RefreshPreview()
    End Sub

    Private Sub Ayarlar_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles ComboPaper.SelectedIndexChanged, RadioLandscape.CheckedChanged,
            CheckForceBlack.CheckedChanged, CheckScaleLineWeight.CheckedChanged, TextScale.Leave
        RefreshPreview()
    End Sub

    Private Sub CheckFitToPaper_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckFitToPaper.CheckedChanged
        TextScale.Enabled = Not CheckFitToPaper.Checked
        RefreshPreview()
    End Sub

    Private Sub Alan_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioExtents.CheckedChanged, RadioDisplay.CheckedChanged, RadioWindow.CheckedChanged
        If Not DirectCast(sender, RadioButton).Checked OrElse _yukleniyor Then Exit Sub
        If RadioExtents.Checked Then PrintAreaMethod = 0
        If RadioDisplay.Checked Then PrintAreaMethod = 1
        If RadioWindow.Checked Then
            PrintAreaMethod = 2
            If SelectedWindow.X = 0 AndAlso SelectedWindow.Y = 0 Then
                PencereSec()
                Exit Sub
            End If
        End If
        RefreshPreview()
    End Sub

    Private Sub ButtonWindow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonWindow.Click
        PencereSec()
    End Sub

    ''' <summary>Prints the page on the printer chosen in the print dialog, with the paper and orientation of this form.</summary>
    Private Sub ButtonPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPrint.Click
        Try
            Using doc As New PrintDocument, dlg As New PrintDialog
                Dim mm As SizeF = KagitMm(Math.Max(0, ComboPaper.SelectedIndex))
                doc.DocumentName = Text
                doc.DefaultPageSettings.PaperSize = New PaperSize(ComboPaper.Text, CInt(mm.Width / 0.254), CInt(mm.Height / 0.254))
                doc.DefaultPageSettings.Landscape = RadioLandscape.Checked
                AddHandler doc.PrintPage, Sub(s As Object, pe As PrintPageEventArgs)
                                              Dim hm As New Vector(pe.PageSettings.HardMarginX * 0.254, pe.PageSettings.HardMarginY * 0.254)
                                              SayfaCiz(pe.Graphics, KagitBoyu(), New Vector(-hm.X, hm.Y))
                                              pe.HasMorePages = False
                                          End Sub
                dlg.Document = doc
                dlg.UseEXDialog = True
                If dlg.ShowDialog(Me) = DialogResult.OK Then doc.Print()
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
