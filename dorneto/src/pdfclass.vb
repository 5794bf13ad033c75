' Exports a drawing's model space to a one-page PDF through PdfSharp. ShowForm picks the target
' path in a save dialog, keeps a .bak copy of any existing file and calls FileSavePdf. FileSavePdf
' fixes a millimetre-per-unit scale and translates the page so StartPt sits at its lower-left
' corner. It then tests each layer's entities against the resulting window and hands each one,
' with its colour and pen, to a save_entities_* helper chosen by type. Helpers multiply
' coordinates by blockScaleX/blockScaleY times that scale and negate Y; block inserts and
' dimension arrows recurse through DrawBlock, and save_entities_insert swaps the shared block
' scale while it runs. Dashed lines, hatch clipping and multi-line text keep their progress in
' shared fields (cy and cz, listem, the mtext cursor), so only one export can run at a time.
Imports System.IO
Imports System.Runtime.InteropServices
Imports App.Strings
Imports FileDialogExtenders
Imports ObjLib
Imports PdfSharp

Public Class pdfclass
    ''' <summary>
    ''' 0 selects portrait in FileSavePdf. Any other value selects landscape and also swaps width
    ''' and height when the drawing window Extents1 is sized.
    ''' </summary>
    Public Shared PageOri As Integer = 0
    ''' <summary>
    ''' Lower-left corner of the exported window, in drawing units. FileSavePdf translates the page
    ''' so this point lands at the page's bottom-left. Callers set it themselves unless ExtentMode
    ''' is 0.
    ''' </summary>
    Public Shared StartPt As Vector
    Public Shared EndPt As Vector
    ''' <summary>
    ''' Assigned straight to page.Width and page.Height, which PdfSharp reads as points. The
    ''' fit-to-paper scale is then computed from the width in millimetres.
    ''' </summary>
    Public Shared PageSizeWidth As Double
    Public Shared PageSizeHeight As Double
    ''' <summary>
    ''' When True, every line, hatch, text and dimension colour is replaced by black after all the
    ''' other colour rules have run.
    ''' </summary>
    Public Shared ForceColorBlack As Boolean = False
    ''' <summary>
    ''' Only the value 0 is tested; it takes StartPt from the view extents. The default -1 keeps
    ''' whatever StartPt the caller set.
    ''' </summary>
    Public Shared ExtentMode As Integer = -1
    ''' <summary>
    ''' Carry state for OrtakkesiklicizgiCiz: cy is the 1-based index of the next linetype segment,
    ''' and cz is how much of that segment has already been used, in page millimetres.
    ''' </summary>
    Private Shared cy As Integer
    Private Shared cz As Double
    ''' <summary>
    ''' Insert scale multiplied into the page scale by every save_entities_* helper. It is 1 at
    ''' model-space level and is replaced by save_entities_insert while a block's contents are
    ''' drawn.
    ''' </summary>
    Private Shared blockScaleX As Double
    Private Shared blockScaleY As Double
    Private Shared xstart As Vector
    Private Shared ystart As Vector
    ''' <summary>
    ''' Text cursor shared by save_entities_mtext and HarfYaz. The mtext routine sets each line's
    ''' start and baseline, and HarfYaz moves xusage_Start forward after each glyph.
    ''' </summary>
    Private Shared xusage_Start As Double
    Private Shared yusage As Double
    Private Shared ptusage_start As Vector

    ''' <summary>
    ''' Target path set by ShowForm and read by FileSavePdf when saving, so FileSavePdf writes to
    ''' whatever path ShowForm last stored.
    ''' </summary>
    Private Shared filename1 As String = String.Empty
    ''' <summary>
    ''' Late-bound document. FileSavePdf needs it to expose ActiveView.Extents and
    ''' modelSpace.Layers.
    ''' </summary>
    Public Shared Document1 = Nothing
    ''' <summary>
    ''' Typed scale text, read only when scaleFixtoPaper is False.
    ''' </summary>
    Public Shared ScaleOlcek As String = String.Empty
    Public Shared ScaleComboIndex As Integer

    ''' <summary>
    ''' When True, pen widths are multiplied by the page scale so line weights follow the drawing
    ''' scale. When False they stay at fixed millimetre values.
    ''' </summary>
    Public Shared scaleLineweight As Boolean = True
    ''' <summary>
    ''' When True, the extents width is fitted to the page width. When False, ScaleOlcek supplies
    ''' the scale instead.
    ''' </summary>
    Public Shared scaleFixtoPaper As Boolean = True
    Public Shared saveDialog As New SaveFileDialog
    Public Shared saveDialogCtrl As MySaveDialogControl
    Public Shared scalepage As Double
    ''' <summary>
    ''' Scratch list of intersection points for hatch lines. KenarKesisimTest_duzcizgi_print clears
    ''' it at entry and empties it while sorting, so it only ever holds the current call's points.
    ''' </summary>
    Private Shared listem As New List(Of Vector)

    ''' <summary>
    ''' Shows the save dialog, with the custom control owned by Class1.ActiveMainform1, backs up an
    ''' existing target file and then exports. Any exception from the dialog, the backup or the
    ''' whole export, including FileSavePdf and every helper it calls, is shown in a message box and
    ''' not passed on.
    ''' </summary>
    Public Shared Sub ShowForm(ByVal Documentt As Object)
        Dim FileName As String = ""
        Try
            ' Stored before anything else because FileSavePdf reaches the document only through
            ' this shared field.
            Document1 = Documentt
            saveDialog = New SaveFileDialog
            saveDialogCtrl = New MySaveDialogControl(FileName, Class1.ActiveMainform1)
            ' The custom control and the dialog both open in the user's Pictures folder.
            saveDialogCtrl.FileDlgInitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            saveDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
            saveDialog.AddExtension = True
            saveDialog.Filter = "PDF Dosyası (*.pdf*)|*Pdf"
            saveDialog.FilterIndex = 0
            saveDialog.CheckFileExists = False
            ' With AddExtension set, DefaultExt makes the dialog append .pdf when the typed name
            ' has no extension.
            saveDialog.DefaultExt = "pdf"
            saveDialog.FileName = ""
            saveDialog.DereferenceLinks = True
            ' Custom places in the dialog's side bar are set only when the OS major version is
            ' below 6.
            If System.Environment.OSVersion.Version.Major < 6 Then
                FileDialogPlaces.SetPlaces(saveDialog, Places.Desktop,
                                                  Places.Printers, Places.Favorites,
                                                  Places.Programs, Places.Fonts)

            End If
            ' The extension method shows the dialog together with saveDialogCtrl. Cancelling skips
            ' both the backup and the export; only saveDialog is cleared.
            If FileDialogExtenders.Extensions.ShowDialog(saveDialog, saveDialogCtrl, Class1.ActiveMainform1) = DialogResult.OK Then
                filename1 = saveDialog.FileName

                ' An earlier .bak is deleted first because File.Copy without overwrite throws when
                ' the target already exists. Example: saving over plan.pdf leaves the previous
                ' plan.pdf as plan.pdf.bak.
                If System.IO.File.Exists(filename1) Then
                    If System.IO.File.Exists(filename1 & ".bak") Then
                        System.IO.File.Delete(filename1 & ".bak")
                    End If
                    System.IO.File.Copy(filename1, filename1 & ".bak")
                End If


                ' Writes the PDF to filename1, replacing the file that was just backed up.
                FileSavePdf()
                saveDialogCtrl = Nothing
                ' Forces a collection after the export; WaitForPendingFinalizers blocks until the
                ' finalizers queued by that collection have run.
                GC.Collect()
                GC.WaitForPendingFinalizers()
            End If

            ' The dialog reference is dropped whether or not the user confirmed.
            saveDialog = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Builds a one-page PDF. It sets page size and orientation, takes the scale from the extents
    ''' or the typed scale, stores the window rectangle used to skip entities, and places StartPt at
    ''' the lower-left. Then, layer by layer, each entity in the window gets its colour and pen
    ''' width and is drawn by its type helper. filename1, Document1 and StartPt (or ExtentMode 0)
    ''' must be set first.
    ''' </summary>
    Public Shared Sub FileSavePdf()
        Dim PT2, PT1 As Vector
        Dim document As PdfSharp.Pdf.PdfDocument = New PdfSharp.Pdf.PdfDocument()
        document.Info.Title = "PDF"
        Dim page As PdfSharp.Pdf.PdfPage = document.AddPage()
        page.Width = PageSizeWidth
        page.Height = PageSizeHeight
        ' The graphics work in millimetres, so every coordinate and pen width the helpers produce
        ' is in page millimetres.
        Dim gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page, PdfSharp.Drawing.XGraphicsUnit.Millimeter)

        If PageOri = 0 Then
            page.Orientation = PageOrientation.Portrait
        Else
            page.Orientation = PageOrientation.Landscape
        End If

        ' Extents fills PT1 and PT2 by reference; the mode 0 comment below relies on PT1 being the
        ' upper-left and PT2 the lower-right corner.
        Document1.ActiveView.Extents(PT1, PT2)
        ' Fit-to-width scale in millimetres per drawing unit; the page width in centimetres times
        ' 10 gives millimetres. Example: a 210 mm page over an extents width of 1000 units gives
        ' 0.21. Zero-width extents make this infinite, and the value is replaced only when
        ' scaleFixtoPaper is False.
        Dim scale1 As Double = page.Width.Centimeter * 10 / (PT2.X - PT1.X)

        ' Mode 0 starts the page at the lower-left corner of the view extents: PT1 is their upper-left
        ' and PT2 their lower-right corner, so minimum X and minimum Y.
        If ExtentMode = 0 Then
            StartPt = New Vector(PT1.X, PT2.Y)
        End If

        ' Typed scale. Text containing a hyphen is split at colons and Val reads each part's
        ' leading number: parts "1" and "50" give 1/50 × 0.352777778 ≈ 0.00706. Such text without
        ' a colon makes strsplit(1) throw, which ShowForm's Catch reports. Any other text has its
        ' dots turned into commas and is parsed by Double.Parse under the current culture.
        If Not scaleFixtoPaper Then
            If ScaleOlcek.Contains("-") Then
                Dim strsplit As String() = ScaleOlcek.Split(":"c)
                scale1 = (Val(strsplit(0)) / Val(strsplit(1))) * 0.352777778
            Else
                scale1 = (Double.Parse(ScaleOlcek.Replace(".", ","))) * 0.352777778
            End If
        End If

        If PageOri = 0 Then
            ' Drawing-unit window the page covers: its width is the page width divided by scale1
            ' and its height the page height divided by scale1. Example: 210 mm / 0.21 is about
            ' 1000 units. RectangleF stores Single, so very large coordinates lose precision.
            ActiveDoc1.Extents1 = New System.Drawing.RectangleF(StartPt.X, StartPt.Y, (page.Width.Millimeter / scale1), (page.Height.Millimeter / scale1))
        Else
            ' In landscape the window's width follows the page height and its height the page
            ' width.
            ActiveDoc1.Extents1 = New System.Drawing.RectangleF(StartPt.X, StartPt.Y, (page.Height.Millimeter / scale1), (page.Width.Millimeter / scale1))
        End If

        ' Copy of the window rectangle in drawing units, used below only to decide which entities
        ' are drawn.
        Dim panpt = ActiveDoc1.Extents1
        ' Model-space entities carry no insert scale; save_entities_insert changes these fields
        ' only while a block is drawn.
        blockScaleX = 1.0F
        blockScaleY = 1.0F
        ' Helpers emit (x × scale1, −y × scale1). This translation adds −StartPt.X × scale1 and
        ' page height + StartPt.Y × scale1, so StartPt lands at the bottom-left and drawing Y
        ' grows upward. Example: StartPt (100, 50), scale1 0.5, height 297 mm: point (300, 250)
        ' maps to x 100, y 197.
        gfx.TranslateTransform(StartPt.X * scale1 * -1, page.Height.Millimeter + StartPt.Y * scale1)

        ' Layers are drawn in the order of modelSpace.Layers, so entities on later layers paint
        ' over those on earlier ones.
        For Each e1 As Object In Document1.modelSpace.Layers
            ' Layer lineweight in millimetres; a value matching none of the cases below keeps 0.1.
            Dim myweight As Double = 0.1 'in milimeter
            Select Case e1._LineWeight
                Case LineWeight.ByLineWeightDefault
                    myweight = 0.25

                Case LineWeight.Lw000
                    myweight = 0.01

                Case LineWeight.Lw005
                    myweight = 0.05

                Case LineWeight.Lw009
                    myweight = 0.09

                Case LineWeight.Lw013
                    myweight = 0.13

                Case LineWeight.Lw015
                    myweight = 0.15

                Case LineWeight.Lw018
                    myweight = 0.18

                Case LineWeight.Lw020
                    myweight = 0.2

                Case LineWeight.Lw025
                    myweight = 0.25

                Case LineWeight.Lw030
                    myweight = 0.3

                Case LineWeight.Lw035
                    myweight = 0.35

                Case LineWeight.Lw040
                    myweight = 0.4

                Case LineWeight.Lw050
                    myweight = 0.5

                Case LineWeight.Lw053
                    myweight = 0.53

                Case LineWeight.Lw060
                    myweight = 0.6

                Case LineWeight.Lw070
                    myweight = 0.7

                Case LineWeight.Lw080
                    myweight = 0.8

                Case LineWeight.Lw090
                    myweight = 0.9

                Case LineWeight.Lw100
                    myweight = 1.0

                Case LineWeight.Lw106
                    myweight = 1.06

                Case LineWeight.Lw120
                    myweight = 1.2

                Case LineWeight.Lw140
                    myweight = 1.4

                Case LineWeight.Lw158
                    myweight = 1.58

                Case LineWeight.Lw200
                    myweight = 2.0

                Case LineWeight.Lw211
                    myweight = 2.11
            End Select

            ' Lineweight in millimetres times 2.84, then optionally times the drawing scale.
            ' Example: Lw050 gives 0.5 × 2.84 = 1.42, and with scale1 0.21 about 0.298.
            Dim kalinlik1 As Double = (myweight) * 2.84

            If scaleLineweight Then
                kalinlik1 = kalinlik1 * scale1
            End If

            ' Layer pen. Its colour is never drawn with; its width is what GetPenWidthPrint
            ' returns for lineweights it cannot map. It is replaced for each entity in the window,
            ' so a later fallback in the same layer sees the previous entity's pen.
            Dim pen1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(255, 0, 0), kalinlik1)
            Dim linecolor1 As System.Drawing.Color = Nothing
            ' Each IntPtr is turned back into its GCHandle and the handle's target cast to Entity,
            ' so every handle must still be allocated while the export runs.
            For Each i2 As IntPtr In e1.CollectionEntities
                Dim myobj As Entity = CType(GCHandle.FromIntPtr(i2).Target, Entity)
                Dim bcontrol1 As Boolean = False

                ' An entity is drawn when its bounding box lies inside the window, encloses it or
                ' overlaps it; boxes entirely outside are skipped. The containment tests run
                ' before the overlap tests.
                If panpt.Contains(myobj.BOundingBox) Then
                    bcontrol1 = True
                Else
                    If myobj.BOundingBox.Contains(panpt) = True Then
                        bcontrol1 = True
                    Else
                        If myobj.BOundingBox.IntersectsWith(panpt) Then
                            bcontrol1 = True
                        Else
                            If panpt.IntersectsWith(myobj.BOundingBox) = True Then
                                bcontrol1 = True
                            End If
                        End If
                    End If

                End If


                If bcontrol1 Then

                    ' ByLayer, and ByBlock without a true colour, take the layer colour. ByBlock
                    ' with UseTrueColor takes the entity's Color. Any other index takes _Color's
                    ' RGB directly.
                    Select Case myobj._Color.Index
                        Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                            If myobj._Color.UseTrueColor And myobj._Color.Index = ACI_Internals.ByBlock Then
                                linecolor1 = Color.FromArgb(myobj.Color.R, myobj.Color.G, myobj.Color.B)
                            Else
                                linecolor1 = Color.FromArgb(myobj._Layer.color.R, myobj._Layer.color.G, myobj._Layer.color.B)
                            End If
                        Case Else
                            linecolor1 = Color.FromArgb(myobj._Color.R, myobj._Color.G, myobj._Color.B)
                    End Select


                    ' Pure white is printed as black so it shows on a white page; ForceColorBlack
                    ' then overrides every colour.
                    If linecolor1.R = 255 And linecolor1.G = 255 And linecolor1.B = 255 Then
                        linecolor1 = Color.Black
                    End If

                    If ForceColorBlack Then
                        linecolor1 = Color.Black
                    End If


                    ' The entity's own lineweight, or its layer's for ByLayer/ByBlock, again times
                    ' 2.84 and optionally scale1. This replaces the layer width computed before
                    ' the loop.
                    Select Case myobj._LineWeight
                        Case LineWeight.ByLayer, LineWeight.ByBlock
                            kalinlik1 = GetPenWidthPrint(myobj._Layer._LineWeight, pen1) * 2.84
                        Case Else
                            kalinlik1 = GetPenWidthPrint(myobj._LineWeight, pen1) * 2.84
                    End Select


                    If scaleLineweight Then
                        kalinlik1 = kalinlik1 * scale1
                    End If

                    ' A new pen per entity carries the final colour and width; helpers may change
                    ' its cap and join without affecting other entities.
                    pen1 = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(linecolor1.R, linecolor1.G, linecolor1.B), kalinlik1)

                    ' Entity types with no case here are skipped without notice.
                    Select Case myobj.Type
                        Case Entity.Types.line
                            save_entities_line(gfx, scale1, pen1, myobj)
                        Case Entity.Types.point
                            save_entities_point(gfx, scale1, pen1, myobj)
                        Case Entity.Types.circle
                            save_entities_arc(gfx, scale1, pen1, myobj, False)
                        Case Entity.Types.polyline
                            save_entities_polyline(gfx, scale1, pen1, myobj)
                        Case Entity.Types.arc
                            save_entities_arc(gfx, scale1, pen1, myobj, True)
                        Case Entity.Types.ellipse
                            save_entities_ellipse(gfx, scale1, pen1, myobj)
                        Case Entity.Types.text
                            save_entities_text(gfx, scale1, pen1, myobj)
                        Case Entity.Types.mtext
                            save_entities_mtext(gfx, scale1, pen1, myobj)
                        Case Entity.Types.insert
                            save_entities_insert(gfx, scale1, pen1, myobj)
                        Case Entity.Types.image
                            save_entities_image(gfx, scale1, pen1, myobj)
                        Case Entity.Types.hatch
                            save_entities_hatch(gfx, scale1, pen1, myobj)

                        Case Entity.Types.multiline
                            save_entities_multiline(gfx, scale1, pen1, myobj)
                        Case Entity.Types.spline
                            save_entities_spline(gfx, scale1, pen1, myobj)
                        Case Entity.Types.rayline
                            save_entities_ray(gfx, scale1, pen1, myobj)
                        Case Entity.Types.constline
                            save_entities_xline(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionLeader
                            save_entities_DimentionLeader(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionLinear
                            save_entities_DimentionLinear(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionAligned
                            save_entities_DimentionAligned(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionRadius
                            save_entities_DimentionRadius(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionDiameter
                            save_entities_DimentionDiameter(gfx, scale1, pen1, myobj)
                        Case Entity.Types.DimentionAngular
                            save_entities_DimentionAngular(gfx, scale1, pen1, myobj)

                    End Select

                End If
            Next
        Next

        ' Saves to filename1. With no entity in the window this still writes one blank page.
        document.Save(filename1)
    End Sub
    ''' <summary>
    ''' Maps a lineweight to millimetres. ByLineWeightDefault counts as 0.25, and Lw000 as 0.01 so a
    ''' zero weight still gives a visible line. ByLayer, ByBlock and unlisted values return
    ''' PenLayer.Width unchanged, in whatever unit that pen already uses. FileSavePdf repeats the
    ''' same table inline, so both must be changed together.
    ''' </summary>
    Public Shared Function GetPenWidthPrint(ByVal lw1 As LineWeight, ByVal PenLayer As PdfSharp.Drawing.XPen) As Double
        Dim myweight As Double
        If lw1 = LineWeight.ByLayer Or lw1 = LineWeight.ByBlock Then
            myweight = PenLayer.Width
            Return myweight
        End If

        Select Case lw1
            Case LineWeight.ByLineWeightDefault
                myweight = 0.25
            Case LineWeight.Lw000
                myweight = 0.01
            Case LineWeight.Lw005
                myweight = 0.05
            Case LineWeight.Lw009
                myweight = 0.09
            Case LineWeight.Lw013
                myweight = 0.13
            Case LineWeight.Lw015
                myweight = 0.15
            Case LineWeight.Lw018
                myweight = 0.18
            Case LineWeight.Lw020
                myweight = 0.2
            Case LineWeight.Lw025
                myweight = 0.25
            Case LineWeight.Lw030
                myweight = 0.3
            Case LineWeight.Lw035
                myweight = 0.35
            Case LineWeight.Lw040
                myweight = 0.4
            Case LineWeight.Lw050
                myweight = 0.5
            Case LineWeight.Lw053
                myweight = 0.53
            Case LineWeight.Lw060
                myweight = 0.6
            Case LineWeight.Lw070
                myweight = 0.7
            Case LineWeight.Lw080
                myweight = 0.8
            Case LineWeight.Lw090
                myweight = 0.9
            Case LineWeight.Lw100
                myweight = 1.0
            Case LineWeight.Lw106
                myweight = 1.06
            Case LineWeight.Lw120
                myweight = 1.2
            Case LineWeight.Lw140
                myweight = 1.4
            Case LineWeight.Lw158
                myweight = 1.58
            Case LineWeight.Lw200
                myweight = 2.0
            Case LineWeight.Lw211
                myweight = 2.11
            Case Else
                myweight = PenLayer.Width
        End Select

        Return myweight
    End Function
    ''' <summary>
    ''' Draws a patterned line from StPt to EnpT, both already in page units with Y negated, by
    ''' walking the linetype's segments repeatedly. For type 0 segments, a positive value draws a
    ''' dash, a negative one moves on without drawing and zero draws a small filled square; type 1
    ''' segments draw text. When the line ends partway through a segment, cy and cz keep that
    ''' segment and the part already used so a following call can resume the pattern.
    ''' </summary>
    Shared Sub OrtakkesiklicizgiCiz(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal StPt As Vector, ByVal EnpT As Vector, ByVal CizgiTip As CizgiTipi, ByVal LScale As Double)
        'Gfx Genisligi kullanilmayacak

        Dim StartPt As Vector = StPt
        ' vLine1 is the unit direction of the line. vLine2 comes from crossProduct with the Z axis
        ' and is the sideways direction used for text offsets.
        Dim vLine1 As Vector = (EnpT - StartPt).norm
        Dim vLine2 As Vector = vLine1.crossProduct(New Vector(0, 0, 1), vLine1)
        ' GetAngle returns degrees here; the value is added to each text segment's rotation.
        Dim angle_ = GetAngle(New Vector(1, 0), vLine1)
        Dim pt1 As Vector = StartPt

        Dim Lenght1 As Double = (StPt - EnpT).norm2


        ' A zero-length line draws nothing and leaves cy and cz untouched.
        If Lenght1 = 0.0 Then
            Exit Sub
        End If

        Dim segmentKontrol As Integer = cy
        Dim segmentnext As CizgiTipiSegType

        'Segmentin 3 durumu var. Daha once bir islenmis segment kaldigi yerden cizilmeye devam edilir
        'Lscale aksine artikca cizgi uzar.
        Dim NewCz As Double = 0.0
        ' The pattern scale also takes Class1.globalltscale and the page scale, so pattern lengths
        ' are in page millimetres like the points. A product of zero or less falls back to 1.
        LScale = LScale * Class1.globalltscale * scalepage
        If LScale <= 0.0 Then LScale = 1.0

        ' Number of pattern repetitions, rounded when stored as Integer, plus one so the walk
        ' reaches the end; overflow handling stops it early. Example: length 100, pattern length
        ' 10, LScale 1 gives 11. A zero pattern length makes the quotient infinite and the
        ' conversion throw.
        Dim number_of_segment As Integer = Lenght1 / (CizgiTip.Lenght * LScale) + 1
        Dim mycz As Double = cz

        ' More than 500 repetitions draws nothing at all, not even a solid line. This limits work
        ' on very long or very finely patterned lines.
        If number_of_segment > 500 Then
            Exit Sub
        End If

        pt1 = StartPt

        NewCz = 0.0
        segmentKontrol = cy
        ' Half the side of the square drawn for a dot: 1% of the pen width, times the page scale
        ' when widths scale. Example: width 1.42 gives 0.0142 mm.
        Dim oneCizsec As Double = pen1.Width * 0.01
        If scaleLineweight Then oneCizsec *= scalepage
        For x1 As Integer = 1 To number_of_segment

            For y1 As Integer = 1 To CizgiTip.segments.Count
                ' Segments form a 1-based collection; segmentKontrol starts at cy and wraps from
                ' Count back to 1 further down.
                segmentnext = CizgiTip.segments.Item(segmentKontrol)

                Select Case segmentnext.type

                    Case 0
                        Select Case True
                            Case segmentnext.Deger = 0 ' normal tek point cizmek icin
                                ' Dot: a filled square with side 2 × oneCizsec, centred on the
                                ' current position; the position does not move.
                                Dim xP As Single = pt1.X
                                Dim yP As Single = pt1.Y
                                Dim pointS As PdfSharp.Drawing.XPoint() = New PdfSharp.Drawing.XPoint() {New PdfSharp.Drawing.XPoint(xP - (oneCizsec), yP + (oneCizsec)), New PdfSharp.Drawing.XPoint(xP + (oneCizsec), yP + (oneCizsec)), New PdfSharp.Drawing.XPoint(xP + (oneCizsec), yP - (oneCizsec)), New PdfSharp.Drawing.XPoint(xP - (oneCizsec), yP - (oneCizsec))}
                                gfx.DrawPolygon(pen1, New PdfSharp.Drawing.XSolidBrush(pen1.Color), pointS, PdfSharp.Drawing.XFillMode.Winding)
                            Case segmentnext.Deger < 0 ' cizgi
                                ' Negative value: the position moves forward by |Deger| × LScale
                                ' minus the already-used part cz, and nothing is drawn.
                                Dim pt3 As Vector = pt1 + (vLine1 * ((segmentnext.Deger * LScale + cz) * -1.0))
                                Dim Lenght2 As Double = (pt3 - StartPt).norm2
                                ' Moving past the line end: NewCz becomes the distance from the
                                ' current position to the end, that is the part of this gap used
                                ' on this line. The walk stops with cy still on this segment.
                                If Lenght2 > Lenght1 Then
                                    NewCz = Lenght1 - (pt1 - StartPt).norm2
                                    GoTo segmentlerBitti 'kalan kisim bir sonraki segmente birakildi

                                End If
                                pt1 = pt3
                            Case segmentnext.Deger > 0 'bosluk
                                Dim ptstart As Vector = pt1
                                ' Positive value: a dash of Deger × LScale minus cz is drawn from
                                ' the current position.
                                Dim PtEnd As Vector = pt1 + (vLine1 * ((segmentnext.Deger * LScale - cz)))
                                Dim Lenght2 As Double = (PtEnd - StartPt).norm2
                                ' A dash passing the line end is cut at the end, and NewCz becomes
                                ' the dash length minus the overshoot. Example: dash 5, cz 0,
                                ' position 98 on a line of 100: overshoot 3, draw 98 to 100, NewCz
                                ' 2, so the next call draws the remaining 3.
                                If Lenght2 > Lenght1 Then

                                    NewCz = (PtEnd - StartPt).norm2 - Lenght1
                                    PtEnd = pt1 + (vLine1 * (segmentnext.Deger * LScale - cz - NewCz))
                                    NewCz = segmentnext.Deger * LScale - NewCz

                                    pt1 = PtEnd
                                    Dim xs2 As Single = ptstart.X
                                    Dim ys2 As Single = ptstart.Y
                                    Dim xe2 As Single = PtEnd.X
                                    Dim ye2 As Single = PtEnd.Y
                                    gfx.DrawLine(pen1, xs2, ys2, xe2, ye2)

                                    GoTo segmentlerBitti 'kalan kisim bir sonraki segmente birakildi

                                End If
                                pt1 = PtEnd
                                Dim xs As Single = ptstart.X
                                Dim ys As Single = ptstart.Y
                                Dim xe As Single = pt1.X
                                Dim ye As Single = pt1.Y
                                gfx.DrawLine(pen1, xs, ys, xe, ye)

                        End Select

                    Case 1 'eger shx ise text cek
                        ' Text origin: the current position shifted along vLine2 by (TextOffsetY −
                        ' TextOffsetX) × LScale. A text segment does not move the current
                        ' position.
                        Dim ptTextStart As Vector = pt1 - New Vector(vLine2.X * (segmentnext.TextOffsetX) * LScale, vLine2.Y * (segmentnext.TextOffsetX) * LScale, 0) + New Vector(vLine2.X * (segmentnext.TextOffsetY) * LScale, vLine2.Y * (segmentnext.TextOffsetY) * LScale, 0)
                        Dim ptEndText As Vector = ptTextStart + vLine1 * (segmentnext.TextWidth * LScale - cz)
                        Dim lenght2 As Double = (ptEndText - StartPt).norm2
                        ' Text that would run past the line end is not drawn. NewCz records
                        ' TextWidth × LScale minus the overshoot minus cz, and the walk stops on
                        ' this segment.
                        If lenght2 > Lenght1 Then
                            NewCz = (ptEndText - StartPt).norm2 - Lenght1
                            ptEndText = pt1 + vLine1 * ((segmentnext.TextWidth * LScale) - cz - NewCz)
                            NewCz = segmentnext.TextWidth * LScale - NewCz - cz
                            GoTo segmentlerBitti
                        End If

                        Dim FontSizer As Single = segmentnext.TextHeight * LScale * scalepage * 3.7795
                        Dim xtext As Single = ptTextStart.X
                        Dim ytext As Single = ptTextStart.Y
                        Dim myDrawingFont As New PdfSharp.Drawing.XFont(StringTable.GetString81(), FontSizer, PdfSharp.Drawing.XFontStyleEx.Regular)

                        ' Save and Restore keep this transform local to the text. The text is
                        ' rotated by −(TextRotation + line angle) to match the page's downward Y,
                        ' and shifted by half the scaled text height toward negative Y. The font
                        ' size is the segment height times LScale, scalepage and 3.7795, with the
                        ' font name from StringTable.GetString81.
                        gfx.Save()
                        gfx.TranslateTransform(xtext, ytext)
                        gfx.RotateTransform(-(segmentnext.TextRotation + angle_))
                        gfx.TranslateTransform(0, -segmentnext.TextHeight * LScale * scalepage / 2)
                        gfx.DrawString(segmentnext.degerStr, myDrawingFont, New PdfSharp.Drawing.XSolidBrush(pen1.Color), 0, 0)

                        gfx.Restore()
                End Select
                ' The used part is cleared after each finished segment, so only the first segment
                ' of a call is shortened by the carried cz.
                cz = 0.0#
                segmentKontrol += 1 'sonraki segment

                ' Wrap back to the first segment. cy is updated after every finished segment, so
                ' an early stop resumes at the unfinished one.
                If segmentKontrol > CizgiTip.segments.Count Then
                    segmentKontrol = 1
                End If
                cy = segmentKontrol
            Next
        Next
' Reached by an overflow jump or after all repetitions. cz keeps the used part of the unfinished
' segment, or 0 when the walk ran to completion.
segmentlerBitti:
        cz = NewCz


    End Sub

    ''' <summary>
    ''' Draws a line plain or patterned. Coordinates are scaled by the insert and page scale and Y
    ''' is negated, matching the transform set in FileSavePdf.
    ''' </summary>
    Public Shared Sub save_entities_line(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim nesne1 As Line = ent1
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        Dim x1 As Double = nesne1.StartPt.X * Scale_X
        Dim y1 As Double = nesne1.StartPt.Y * Scale_Y * -1
        Dim x2 As Double = nesne1.EndPt.X * Scale_X
        Dim y2 As Double = nesne1.EndPt.Y * Scale_Y * -1

        'cizgitipi = 0 ise devam degilse gec cizgitipi cizimine

        If nesne1.MyLineType.segments.Count = 0 Then
            gfx.DrawLine(pen1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))
        Else
            ' The pattern scale is the entity's linetype scale times the linetype's own; zero
            ' counts as 1.
            Dim LScale As Double = nesne1.LinetypeScale * nesne1.MyLineType.LineTypeScale
            If LScale = 0.0 Then LScale = 1.0

            ' Each line starts its pattern at the first segment with nothing used, so patterns
            ' never carry over between lines here.
            cy = 1
            cz = 0.0

            OrtakkesiklicizgiCiz(gfx, scalepage, pen1, New Vector(x1, y1, 0.0), New Vector(x2, y2, 0.0), nesne1.MyLineType, LScale)

        End If
    End Sub


    ''' <summary>
    ''' Draws a hatch by generating its pattern lines and clipping each against the hatch regions.
    ''' An unknown pattern name falls back to the name from StringTable.GetString82, written back to
    ''' the entity. The names from StringTable.GetString83 and GetString84 are filled with triangles
    ''' through draw4_print instead. All drawing happens after translating to the scaled origin,
    ''' inside a Save/Restore pair.
    ''' </summary>
    Public Shared Sub save_entities_hatch(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)

        '---------------Display----------------------
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        Dim nesne1 As Hatch = ent1

        Dim mainptx = nesne1.Origin.X * Scale_X
        Dim mainpty = nesne1.Origin.Y * Scale_Y * -1

        ' A hatch without a pattern name draws nothing. This test comes before gfx.Save, so no
        ' Restore is needed.
        If nesne1._PatternName Is Nothing Then
            Exit Sub
        End If

        gfx.Save()
        gfx.TranslateTransform(mainptx, mainpty)

        Dim scale1 As Double = nesne1.HatchScale

        ' The fallback name is stored on the entity, so it stays after the export.
        If Not HatchPatternsCollection.Contains(nesne1._PatternName) Then
            nesne1._PatternName = StringTable.GetString82()
        End If

        If nesne1._PatternName = StringTable.GetString83() Or nesne1._PatternName = StringTable.GetString84() Then
            ' These fills use Scale_X for both axes. Restore must come before the early exit to
            ' undo the origin translation.
            draw4_print(nesne1, New Vector(Scale_X, Scale_X, 0), New Vector(0, 0, 0), gfx, pen1)
            gfx.Restore()
            Exit Sub
        End If

        ' Small fixed offset added to every pattern line's base point.
        Dim dxVekstr = New Vector(0.01, -0.02, 0)
        Dim tempPatternDef As HatcDefinitionStructure = HatchPatternsCollection.Item(nesne1._PatternName)
        Dim ang1 As Double
        ' Hatch angle in radians; each pattern item's own angle is added to it per item.
        Dim angle_main As Double = nesne1.HatchAngle * Math.PI / 180
        Dim x_ As Double

        ' A zero scale is replaced by one twentieth of the bounding-box width and written back to
        ' the entity. Example: width 200 gives 10.
        If nesne1.HatchScale = 0 Then
            nesne1.HatchScale = (nesne1.BOundingBox.Width) / 20
        End If


        Dim scale_ As Double = nesne1.HatchScale

        ' Pattern items are 1-based; each one describes a family of parallel lines.
        For index As Integer = 1 To tempPatternDef.PatternItems.Count
            Dim tempDef As HatcDefinitionDetailStructure = tempPatternDef.PatternItems(index)

            ang1 = angle_main + (tempDef.angle * Math.PI / 180)

            ' dxVektor runs along the pattern lines at ang1. dyVektor is perpendicular to it and,
            ' with dy, steps from one parallel line to the next.
            Dim dxVektor As Vector = (New Vector(Math.Cos(ang1), Math.Sin(ang1))).norm
            Dim dyVektor As Vector = dxVektor.crossProduct(dxVektor, New Vector(0, 0, 1)) * -1
            ' The item's base point is scaled, turned by the hatch angle only (the item angle
            ' already sets the direction vectors), then shifted by the fixed offset.
            Dim kayma_bskPt As Vector = New Vector(tempDef.x, tempDef.y, 0) * scale_
            If angle_main <> 0 Then
                kayma_bskPt = RotateVectorEksende(kayma_bskPt, New Vector(0, 0, 1), angle_main)
            End If
            kayma_bskPt += dxVekstr
            Dim dashlength As Double

            Dim debug1 As Double
            dashlength = tempDef.dashes.Length

            'Kesikli Cizgilerin boyu tespit ediliyor
            If tempDef.dashes.Length > 0 Then
                ' The sum of absolute dash values gives one dash period. Example: dashes 0.5 and
                ' −0.25 give 0.75.
                x_ = tempDef.dashes(0)
                dashlength = 0
                For i As Integer = 0 To tempDef.dashes.Count - 1
                    dashlength = dashlength + Math.Abs(tempDef.dashes(i))
                Next
                If debug1 < dashlength Then debug1 = dashlength


            End If
            'dashlenght tespit edildi

            Dim BasPt As Vector
            Dim EndPt As Vector
            BasPt.X = 0
            BasPt.Y = 0
            BasPt.Z = 0
            EndPt.X = 0
            EndPt.Y = 0
            EndPt.Z = 0

            ' Coverage is sized from the larger side of the bounding box so the lines reach across
            ' the hatch at any angle.
            Dim Sizer As Double = nesne1.BOundingBox.Width
            If nesne1.BOundingBox.Height > Sizer Then
                Sizer = nesne1.BOundingBox.Height
            End If
            '
            Dim cizgiuzunluklar1 As Integer = 1
            Dim cizgilersayisi1 As Integer = 1

            ' Solid patterns use ceil(4 × size / (1 + |dy| × scale)) lines on each side. Dashed
            ' ones use ceil(3 × size / (1 + |dy| × scale)) lines, and ceil(2.5 × size / (1 +
            ' period × scale)) periods along each line. Example: size 100, dy 0.125, scale 1,
            ' dashed: ceil(300 / 1.125) = 267 lines on each side.
            If dashlength = 0 Then
                dashlength = 1.0
                cizgiuzunluklar1 = Math.Ceiling((Sizer * (4)) / (1 + (Math.Abs(tempDef.dy) * scale_)))
                cizgilersayisi1 = Math.Ceiling((Sizer * (8)) / scale_)
            Else
                cizgiuzunluklar1 = Math.Ceiling((Sizer * (3)) / (1 + (Math.Abs(tempDef.dy) * scale_)))
                cizgilersayisi1 = Math.Ceiling((Sizer * (2.5)) / ((1 + (dashlength * (scale_)))))

            End If
            ' Counts above 600 drop to 200. This limits the work on large or finely spaced hatches
            ' but can leave parts of the hatch uncovered.
            If cizgiuzunluklar1 > 600 Then
                cizgiuzunluklar1 = 200
            End If
            If cizgilersayisi1 > 600 Then
                cizgilersayisi1 = 200
            End If

            ' The period is now in scaled units and serves as the step along each line.
            dashlength = dashlength * (scale_)
            For i3 As Integer = -cizgiuzunluklar1 To cizgiuzunluklar1
                ' Line i3's base point is i3 × (dx along plus dy across) from the item base, so
                ' the lines run from −count to +count around it.
                EndPt = tempDef.dy * scale_ * dyVektor * i3
                BasPt = tempDef.dx * scale_ * dxVektor * i3
                Dim Offset_ As Vector = BasPt + EndPt + kayma_bskPt

                If tempDef.dashes.Length = 0 Then
                    'cizgileri olusturalim
                    Dim ptstart As Vector
                    Dim PtEnd As Vector
                    ' Solid line: a segment 20000 units long centred on the base point, clipped
                    ' against each region's outline.
                    ptstart = Offset_ - (10000) * dxVektor
                    PtEnd = Offset_ + (10000) * dxVektor
                    For is7 As Integer = 1 To nesne1.Regions.Count
                        KenarKesisimTest_duzcizgi_print(nesne1, nesne1.Regions(is7), ptstart, PtEnd, nesne1.Regions(is7).SegmentPtler, New Vector(Scale_X, Scale_X), New Vector(0, 0, 0), gfx, pen1)
                    Next
                Else
                    ' Dashed line: start positions every period, from −count × period to +count ×
                    ' period along the line.
                    Dim min_ As Double = -(dashlength) * cizgilersayisi1
                    Dim max_ As Double = (dashlength) * cizgilersayisi1
                    For i2 = min_ To max_ Step (dashlength)

                        Dim ptstart As Vector = Offset_ + (i2 * dxVektor)
                        Dim ptstart2 As Vector
                        For count1 As Integer = 0 To tempDef.dashes.Count - 1
                            'Kesikliler cizilecek
                            x_ = tempDef.dashes(count1) * scale_
                            ' Each dash value moves the position by its absolute length; a zero
                            ' value moves 0.1 unscaled units. Positive and zero values are drawn,
                            ' negative ones are gaps. Example: dashes 0.5 and −0.25 at scale 2:
                            ' draw 1.0, skip 0.5.
                            If x_ > 0 Then
                                ptstart2 = ptstart + (x_ * dxVektor)
                            ElseIf x_ < 0 Then
                                ptstart2 = ptstart + (Math.Abs(x_) * dxVektor)
                            ElseIf x_ = 0 Then
                                ptstart2 = ptstart + (0.1 * dxVektor)
                            End If

                            If x_ >= 0 Then
                                For is7 As Integer = 1 To nesne1.Regions.Count
                                    HatchEdgeDrawTest_Print(nesne1, nesne1.Regions(is7), ptstart, ptstart2, nesne1.Regions(is7).SegmentPtler, New Vector(Scale_X, Scale_X), New Vector(0, 0, 0), gfx, pen1)
                                Next
                            End If

                            ptstart = ptstart2

                        Next
                    Next

                End If
            Next
        Next

        ' Undoes the origin translation set at the start of the method.
        gfx.Restore()
    End Sub
    ''' <summary>
    ''' Clips one long hatch line against a region. It gathers the points where the line meets the
    ''' hatch's boundary segments, sorts them by distance from cizgNok_Start, and draws each span
    ''' whose midpoint is inside myBoundingBox and outside every child region. Returns False when
    ''' there is no crossing, and True otherwise even if no span was drawn.
    ''' </summary>
    Public Shared Function KenarKesisimTest_duzcizgi_print(ByVal Hatch1 As Hatch, ByVal Mainregion1 As reginfo, ByVal cizgNok_Start As Vector, ByVal cizgNok_end As Vector, ByVal myBoundingBox As Vector(), ByVal scale1 As Vector, ByVal panpt As Vector, ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal pen1 As PdfSharp.Drawing.XPen) As Boolean
        listem.Clear()

        Dim xxx As New Vector
        Dim PT As New Vector
        Dim PTX As Vector
        Dim cx As New Circle
        Dim ARC As New Arc
        Dim SEGM As SegmentlerStr

        ' Crossings are collected against all of Hatch1.Segments, not only this region's; the
        ' polygon tests further down decide which spans belong to Mainregion1.
        For Each SEGM In Hatch1.Segments

            Select Case SEGM.Obje.IsA
                Case Entity.Types.line
                    Dim p1 As Vector = SEGM.points.Item(1)
                    Dim p2 As Vector = SEGM.points.Item(2)


                    Dim control1 As Boolean
                    ' A crossing counts only when intersection_line_line_no_bbox reports one and
                    ' IntersectionBoundControl accepts xxx. A point found twice, for example at a
                    ' shared vertex, is added once.
                    If intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, p1, p2, xxx, control1) Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, p1, p2, xxx) Then
                            If Not listem.Contains(xxx) Then
                                listem.Add(xxx)

                            End If
                        End If
                    End If
                Case Entity.Types.polyline
                    Dim hattc As PolyLineObj = SEGM.Obje


                    Dim control2 As Boolean

                    ' Polyline boundaries are tested edge by edge between consecutive 1-based
                    ' points.
                    For i4 As Integer = 1 To SEGM.points.Count - 1
                        Dim p1 As Vector = SEGM.points.Item(i4)
                        Dim p2 As Vector = SEGM.points.Item(i4 + 1)
                        If intersection_line_line_no_bbox(cizgNok_Start, cizgNok_end, p1, p2, xxx, control2) Then
                            If IntersectionBoundControl(cizgNok_Start, cizgNok_end, p1, p2, xxx) Then
                                If Not listem.Contains(xxx) Then
                                    listem.Add(xxx)

                                End If
                            End If
                        End If
                    Next

                Case Entity.Types.circle
                    cx.Center = SEGM.Obje.center
                    cx._radius = SEGM.Obje.radius

                    ' Circle: both candidate points PT and PTX are tested. Each goes to
                    ' IntersectionBoundControl with a 2 × 2 box around the point itself as the
                    ' second segment.
                    If intersection_line_circle(cizgNok_Start, cizgNok_end, cx, PT, PTX) Then
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, PT + New Vector(-1, -1, 0), PT + New Vector(1, 1, 0), PT) Then
                            If Not listem.Contains(PT) Then
                                listem.Add(PT)
                            End If
                        End If
                        If IntersectionBoundControl(cizgNok_Start, cizgNok_end, PTX + New Vector(-1, -1, 0), PTX + New Vector(1, 1, 0), PTX) Then
                            If Not listem.Contains(PTX) Then
                                listem.Add(PTX)

                            End If
                        End If

                    End If
                Case Entity.Types.arc
                    ARC.Center = SEGM.Obje.center
                    ARC._Radius = SEGM.Obje.radius
                    ARC._StartAngle = SEGM.Obje._StartAngle
                    ARC._EndAngle = SEGM.Obje._EndAngle
                    If intersection_line_circle(cizgNok_Start, cizgNok_end, ARC, PT, PTX) Then
                        Dim sta As Double = ARC._StartAngle
                        Dim endA As Double = ARC._EndAngle
                        ' Arc range: when the start angle exceeds the end, the end is raised by 2π
                        ' so the range is continuous. Example: start 5.5 and end 0.5 become 5.5 to
                        ' 6.78.
                        If sta > endA Then endA = endA + 2 * Math.PI
                        Dim ZeroAngleVector As New Vector(1, 0, 0)
                        ' Point angle in radians, converted from GetAngle's degrees. A point at
                        ' 0.2 misses 5.5 to 6.78 directly, so the check below retries with 0.2 +
                        ' 2π ≈ 6.48, which falls inside.
                        Dim aciPT As Double = (GetAngle(ZeroAngleVector, (PT - ARC.Center).norm)) * Math.PI / 180
                        Dim control2 As Boolean = False
                        If aciPT >= sta And aciPT <= endA Then
                            If Not listem.Contains(PT) Then
                                listem.Add(PT)
                                control2 = True
                            End If
                        End If
                        If endA > 2 * Math.PI And Not control2 Then
                            If (aciPT + (2 * Math.PI)) >= sta And (aciPT + (2 * Math.PI)) <= endA Then
                                If Not listem.Contains(PT) Then
                                    listem.Add(PT)
                                End If
                            End If

                        End If
                        ' PTX goes through the same two range checks; listem.Contains keeps it
                        ' from being added twice.
                        Dim ZeroAngleVector2 As New Vector(1, 0, 0)
                        aciPT = (GetAngle(ZeroAngleVector2, (PTX - ARC.Center).norm)) * Math.PI / 180
                        If aciPT >= sta And aciPT <= endA Then
                            If Not listem.Contains(PTX) Then
                                listem.Add(PTX)

                            End If
                        End If
                        If endA > 2 * Math.PI Then
                            If (aciPT + (2 * Math.PI)) >= sta And (aciPT + (2 * Math.PI)) <= endA Then
                                If Not listem.Contains(PTX) Then
                                    listem.Add(PTX)
                                End If
                            End If
                        End If

                    End If


            End Select


        Next


        If listem.Count = 0 Then
            Return False

        Else
            ' Ordering: the loop keeps taking the remaining point nearest cizgNok_Start, since PT
            ' never moves. This is a selection sort by distance from the start, which puts
            ' collinear points in order along the line.
            PTX = cizgNok_end - cizgNok_Start
            Dim dx1 As Vector = PTX.norm
            ' A VB Collection is 1-based, which the span loop below relies on.
            Dim segmentptsort As New Microsoft.VisualBasic.Collection
            PT = cizgNok_Start
            Do Until listem.Count = 0
                Dim tempkontrol As Double = 10 ^ 13
                Dim sayac1 As Integer = 0
                For i As Integer = 0 To listem.Count - 1
                    PTX = PT - listem.Item(i)
                    Dim templenght = PTX.norm2
                    If templenght < tempkontrol Then
                        tempkontrol = templenght
                        sayac1 = i
                    End If
                Next
                segmentptsort.Add(listem.Item(sayac1))
                listem.Remove(listem.Item(sayac1))
            Loop

            ' Consecutive pairs form spans. When a span is drawn, i += 1 skips the next pair.
            ' Example: points a, b, c, d draw a–b, skip b–c, then test c–d.
            For i As Integer = 1 To segmentptsort.Count - 1
                Dim PtStart = segmentptsort.Item(i)
                Dim PtEnd = segmentptsort.Item(i + 1)
                Dim MiddlePT As Vector
                MiddlePT = (PtStart + PtEnd) / 2
                ' A span is drawn only when its midpoint lies inside the outer outline and in none
                ' of the child (hole) regions.
                If TestPtinPolygon(myBoundingBox, MiddlePT) Then
                    Dim Karala As Boolean = False
                    For i6 As Integer = 1 To Mainregion1.ChildRegions.Count
                        If TestPtinPolygon(CType(Mainregion1.ChildRegions.Item(i6), reginfo).SegmentPtler, MiddlePT) Then
                            Karala = True
                            Exit For
                        End If
                    Next

                    If Karala = False Then
                        ' Points are scaled, panpt is subtracted, and Y is negated when drawing to
                        ' match the page's downward Y axis.
                        Dim noot1 As New System.Drawing.PointF((PtStart.X * scale1.X - panpt.X), PtStart.Y * scale1.Y - panpt.Y)
                        Dim noot2 As New System.Drawing.PointF((PtEnd.X * scale1.X - panpt.X), PtEnd.Y * scale1.Y - panpt.Y)

                        gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)
                        i += 1
                    End If
                End If

            Next
            segmentptsort = Nothing
            Return True
        End If
    End Function
    ''' <summary>
    ''' Draws one dash p1–p2 clipped to a region with holes. A dash with both ends outside the
    ''' outline, or both ends in one hole, is dropped. When one end lies in a hole or outside, it is
    ''' moved to the crossing from Hatch1.KenarKesisimTest, and the shortened dash is drawn only if
    ''' its midpoint is inside the outline. Returns True only when a line is drawn.
    ''' </summary>
    Public Shared Function HatchEdgeDrawTest_Print(ByVal Hatch1 As Hatch, ByVal MainRegion1 As reginfo, ByVal p1 As Vector, ByVal p2 As Vector, ByVal SegmentPtler As Vector(), ByVal scale1 As Vector, ByVal panpt As Vector, ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal pen1 As PdfSharp.Drawing.XPen) As Boolean

        Dim Pt As New Vector

        Dim testdurum1 As Boolean = TestPtinPolygon(SegmentPtler, p1)
        Dim testdurum2 As Boolean = TestPtinPolygon(SegmentPtler, p2)
        Dim testp1in As Boolean
        Dim testp2in As Boolean
        'p1 ve p2 ikisi de disarida ise direk cik
        If testdurum1 = False And testdurum2 = False Then
            ' Both ends outside drops the dash even when it passes through the region.
            Return False
        End If

        ' Holes are checked in order; the first hole holding either end decides the result and
        ' returns.
        For i As Integer = 1 To MainRegion1.ChildRegions.Count
            Dim reg1 As reginfo = MainRegion1.ChildRegions.Item(i)
            testp1in = TestPtinPolygon(reg1.SegmentPtler, p1)
            testp2in = TestPtinPolygon(reg1.SegmentPtler, p2)
            If testp1in And testp2in Then
                Return False

            ElseIf testp1in Then
                ' yol sorulur halfedge ustunden kesişim var mi? EVet ise Kesişim noktasindan p1 noktasina 1mm sniyrge cizgi gelmesi yeterli
                If Hatch1.KenarKesisimTest(p1, p2, Pt) Then
                    ' p1 lies in the hole, so it is replaced by the crossing, and the dash from
                    ' there to p2 is drawn when its midpoint is inside the outline.
                    p1 = Pt
                    Dim MiddlePT As Vector
                    MiddlePT = (p1 + p2) / 2
                    If TestPtinPolygon(SegmentPtler, MiddlePT) Then
                        Dim noot1 As New System.Drawing.PointF((p1.X * scale1.X - panpt.X), p1.Y * scale1.Y - panpt.Y)
                        Dim noot2 As New System.Drawing.PointF((p2.X * scale1.X - panpt.X), p2.Y * scale1.Y - panpt.Y)
                        gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)

                        Return True
                    End If
                End If

                Return False
            ElseIf testp2in Then
                If Hatch1.KenarKesisimTest(p1, p2, Pt) Then
                    ' Mirror case: p2 lies in the hole and is moved back to the crossing.
                    p2 = Pt
                    Dim MiddlePT As Vector
                    MiddlePT = (p1 + p2) / 2
                    If TestPtinPolygon(SegmentPtler, MiddlePT) Then
                        Dim noot1 As New System.Drawing.PointF((p1.X * scale1.X - panpt.X), p1.Y * scale1.Y - panpt.Y)
                        Dim noot2 As New System.Drawing.PointF((p2.X * scale1.X - panpt.X), p2.Y * scale1.Y - panpt.Y)
                        gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)
                        Return True
                    End If
                End If
                Return False
            End If
        Next

        ' Both ends inside and no hole involved: any boundary crossing means the dash leaves and
        ' re-enters, so it is dropped; otherwise it is drawn whole.
        If testdurum1 = True And testdurum2 Then
            If Hatch1.KenarKesisimTest(p1, p2, Pt) Then
                Return False
            Else
                Dim noot1 As New System.Drawing.PointF((p1.X * scale1.X - panpt.X), p1.Y * scale1.Y - panpt.Y)
                Dim noot2 As New System.Drawing.PointF((p2.X * scale1.X - panpt.X), p2.Y * scale1.Y - panpt.Y)
                gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)
                Return True
            End If

        End If

        ' Only p1 inside: p2 is moved back to the crossing. If the midpoint test fails, execution
        ' falls through to the final False.
        If testdurum1 = True Then
            'kesisim varsa yap yoksa cik
            If Hatch1.KenarKesisimTest(p1, p2, Pt) Then

                p2 = Pt
                Dim MiddlePT As Vector
                MiddlePT = (p1 + p2) / 2
                If TestPtinPolygon(SegmentPtler, MiddlePT) Then
                    Dim noot1 As New System.Drawing.PointF((p1.X * scale1.X - panpt.X), p1.Y * scale1.Y - panpt.Y)
                    Dim noot2 As New System.Drawing.PointF((p2.X * scale1.X - panpt.X), p2.Y * scale1.Y - panpt.Y)
                    gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)
                    Return True
                End If
            Else
                Return False
            End If
        ElseIf testdurum2 Then
            ' Only p2 inside: p1 is moved forward to the crossing, with the same midpoint test.
            If Hatch1.KenarKesisimTest(p1, p2, Pt) Then
                p1 = Pt
                Dim MiddlePT As Vector
                MiddlePT = (p1 + p2) / 2
                If TestPtinPolygon(SegmentPtler, MiddlePT) Then
                    Dim noot1 As New System.Drawing.PointF((p1.X * scale1.X - panpt.X), p1.Y * scale1.Y - panpt.Y)
                    Dim noot2 As New System.Drawing.PointF((p2.X * scale1.X - panpt.X), p2.Y * scale1.Y - panpt.Y)
                    gfx.DrawLine(pen1, noot1.X, noot1.Y * -1, noot2.X, noot2.Y * -1)
                    Return True
                End If
            Else
                Return False
            End If

        End If

        Return False
    End Function
    Public Shared Function RotateVectorEksende(ByVal Pt As Vector, ByVal Vec As Vector, ByVal RotationAngle As Double) As Vector
        'https://www.physicsforums.com/threads/transforming-3d-vector-axis-angle-rotation.712804/
        'Vec = rotation axis unit vector
        'Pt = vector to rotate Pt is initial position
        'RotationAngle = RotationAngle, Plus is counterclockwise minus is clockwise
        'cos(θ)*v + (1 - cos(θ))*k*(kdotv) + sin(θ)*(kxv)
        Dim Sint = Math.Sin(RotationAngle)
        Dim Cost = Math.Cos(RotationAngle)
        ' Component form of the formula above; Vec must have unit length for the result to keep
        ' Pt's length. With Vec = (0, 0, 1) it reduces to (x·cos − y·sin, x·sin + y·cos); for
        ' example (1, 0, 0) turned by π/2 gives (0, 1, 0).
        Return New Vector(Vec.X * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + ((Pt.X) * (Vec.Y * Vec.Y + Vec.Z * Vec.Z) - Vec.X * (Vec.Y * Pt.Y + Vec.Z * Pt.Z)) * Cost + (-Vec.Z * Pt.Y + Vec.Y * Pt.Z) * Sint,
                          Vec.Y * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + ((Pt.Y) * (Vec.X * Vec.X + Vec.Z * Vec.Z) - Vec.Y * (Vec.X * Pt.X + Vec.Z * Pt.Z)) * Cost + (Vec.Z * Pt.X - Vec.X * Pt.Z) * Sint,
                          Vec.Z * (Vec.X * Pt.X + Vec.Y * Pt.Y + Vec.Z * Pt.Z) + ((Pt.Z) * (Vec.X * Vec.X + Vec.Y * Vec.Y) - Vec.Z * (Vec.X * Pt.X + Vec.Y * Pt.Y)) * Cost + (-Vec.Y * Pt.X + Vec.X * Pt.Y) * Sint)
    End Function
    ''' <summary>
    ''' Fills a hatch with triangles. For each corner, a triangle in Hatch1.myTriangs names a region
    ''' (P*_Obj), optionally one of its child regions (P*_child_Obj, where 0 means the region
    ''' itself), and a point index into that region's SegmentPtler. Each triangle is scaled, has
    ''' panpt subtracted and Y negated, and is filled and outlined in pen1's colour.
    ''' </summary>
    Public Shared Sub draw4_print(ByVal Hatch1 As Hatch, ByVal scale1 As Vector, ByVal panpt As Vector, ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal pen1 As PdfSharp.Drawing.XPen)
        Dim KK1, KK2, KK3 As Vector
        With Hatch1
            For i As Integer = 0 To .myTriangs.Count - 1
                ' ve köşelerini noktaObj den cekip ana regionu bul
                Dim kk12 = Hatch1.myTriangs(i).P1_Obj
                Dim kk22 = Hatch1.myTriangs(i).P2_Obj
                Dim kk32 = Hatch1.myTriangs(i).P3_Obj
                Dim reg1 As reginfo
                Dim reg2 As reginfo
                Dim reg3 As reginfo
                If Hatch1.myTriangs(i).P1_child_Obj = 0 Then
                    reg1 = Hatch1.Regions.Item(kk12)
                Else
                    reg1 = Hatch1.Regions.Item(kk12).ChildRegions(Hatch1.myTriangs(i).P1_child_Obj)
                End If

                If Hatch1.myTriangs(i).P2_child_Obj = 0 Then
                    reg2 = Hatch1.Regions.Item(kk22)
                Else
                    reg2 = Hatch1.Regions.Item(kk22).ChildRegions(Hatch1.myTriangs(i).P2_child_Obj)
                End If

                If Hatch1.myTriangs(i).P3_child_Obj = 0 Then
                    reg3 = Hatch1.Regions.Item(kk32)
                Else
                    reg3 = Hatch1.Regions.Item(kk32).ChildRegions(Hatch1.myTriangs(i).P3_child_Obj)
                End If
                Dim idx As Integer = Hatch1.myTriangs(i).P1
                KK1 = (reg1.SegmentPtler(idx))
                Dim idx2 As Integer = Hatch1.myTriangs(i).P2
                KK2 = (reg2.SegmentPtler(idx2))
                Dim idx3 As Integer = Hatch1.myTriangs(i).P3
                KK3 = (reg3.SegmentPtler(idx3))

                Dim ucgen(2) As PdfSharp.Drawing.XPoint
                ucgen(0) = New PdfSharp.Drawing.XPoint(KK1.X * scale1.X - panpt.X, (KK1.Y * scale1.Y - panpt.Y) * -1)
                ucgen(1) = New PdfSharp.Drawing.XPoint(KK2.X * scale1.X - panpt.X, (KK2.Y * scale1.Y - panpt.Y) * -1)
                ucgen(2) = New PdfSharp.Drawing.XPoint(KK3.X * scale1.X - panpt.X, (KK3.Y * scale1.Y - panpt.Y) * -1)
                gfx.DrawPolygon(pen1, New PdfSharp.Drawing.XSolidBrush(pen1.Color), ucgen, PdfSharp.Drawing.XFillMode.Winding)

            Next


        End With
    End Sub
    ''' <summary>
    ''' Draws from StartPt through EndPt and 10000 drawing units beyond EndPt in the same direction.
    ''' </summary>
    Public Shared Sub save_entities_ray(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As RayLine = ent1

        Dim vec1 As Vector = (nesne1.EndPt - nesne1.StartPt).norm
        Dim x1 As Double = nesne1.StartPt.X * Scale_X
        Dim y1 As Double = nesne1.StartPt.Y * Scale_Y * -1
        Dim x2 As Double = (nesne1.EndPt.X + (10000 * vec1.X)) * Scale_X
        Dim y2 As Double = (nesne1.EndPt.Y + (10000 * vec1.Y)) * Scale_Y * -1
        gfx.DrawLine(pen1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))
    End Sub
    ''' <summary>
    ''' Extends both ends by 10000 drawing units along the line's direction, so for ordinary extents
    ''' it crosses the page in both directions.
    ''' </summary>
    Public Shared Sub save_entities_xline(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As ConstLine = ent1

        Dim vec1 As Vector = (nesne1.EndPt - nesne1.StartPt).norm
        Dim x1 As Double = (nesne1.StartPt.X - (10000 * vec1.X)) * Scale_X
        Dim y1 As Double = (nesne1.StartPt.Y - (10000 * vec1.Y)) * Scale_Y * -1
        Dim x2 As Double = (nesne1.EndPt.X + (10000 * vec1.X)) * Scale_X
        Dim y2 As Double = (nesne1.EndPt.Y + (10000 * vec1.Y)) * Scale_Y * -1
        gfx.DrawLine(pen1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))
    End Sub
    ''' <summary>
    ''' Draws a stored raster image. It is looked up in InstalledImages by name, flipped vertically
    ''' through two PNG round trips, and drawn after translating to the scaled origin and rotating
    ''' by −Angle. Width is the P0–P1 distance and height the P0–P3 distance, both scaled by
    ''' Scale_X.
    ''' </summary>
    Public Shared Sub save_entities_image(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As Images = ent1

        Dim x1 As Double = nesne1._origin.X * Scale_X
        Dim y1 As Double = nesne1._origin.Y * Scale_Y * -1
        Dim geninYerBoyut As Double = (nesne1.Points(0) - nesne1.Points(1)).Lenght() * Scale_X
        Dim yukseklikYerBoyut As Double = (nesne1.Points(0) - nesne1.Points(3)).Lenght() * Scale_X

        Dim xp0 As Double = (nesne1.Points(0).X * Scale_X)
        ' Top edge: P0's Y plus the image height, negated, because DrawImage places the image by
        ' its top-left corner on the page's downward Y axis.
        Dim yp0 As Double = (nesne1.Points(0).Y + (nesne1.Points(0) - nesne1.Points(3)).Lenght()) * Scale_Y * -1

        ' An empty image name exits after the geometry is computed but before any lookup, stream
        ' or drawing.
        If nesne1._ImageName = [String].Empty Then

            Exit Sub
        End If

        Dim db1 As InstalledImageStructure = InstalledImages.Item(nesne1._ImageName)
        Dim mstream As MemoryStream = New MemoryStream
        db1.image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
        Dim newimage2 As Image = Image.FromStream(mstream)
        ' The flip is applied to a decoded copy, so the stored image in InstalledImages is not
        ' changed.
        newimage2.RotateFlip(RotateFlipType.RotateNoneFlipY)

        mstream.Dispose()

        mstream = New MemoryStream
        newimage2.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
        Dim image1 As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(mstream)
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateTransform(nesne1.Angle * -1.0)
        gfx.DrawImage(image1, xp0, yp0, geninYerBoyut, yukseklikYerBoyut)
        gfx.Restore()
        newimage2.Dispose()
        mstream.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the vertices as one open path with round caps and bevel joins. vertexler is read from
    ''' index 1, so the array holds Count − 1 points; no closing segment is added.
    ''' </summary>
    Public Shared Sub save_entities_polyline(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As PolyLineObj = ent1

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim PointS(nesne1.vertexler.Count - 2) As PdfSharp.Drawing.XPoint
        For i As Integer = 1 To nesne1.vertexler.Count - 1
            Dim xP As Double = nesne1.vertexler(i).Location.X * Scale_X
            Dim yP As Double = nesne1.vertexler(i).Location.Y * Scale_Y * -1
            PointS(i - 1) = New PdfSharp.Drawing.XPoint(xP, yP)

        Next
        gfx.DrawLines(pen1, PointS)

    End Sub
    ''' <summary>
    ''' Draws each multiline style element as its own path from cizgiler(i). cizgiler is rebuilt
    ''' with regenVertex when it is Nothing. A closed multiline repeats each path's first point at
    ''' the end.
    ''' </summary>
    Public Shared Sub save_entities_multiline(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As MultiLine = ent1

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel
        If nesne1.cizgiler Is Nothing Then
            nesne1.regenVertex()
        End If

        For i As Integer = 0 To nesne1.mlStyle.Elements.Count - 1 'daha sonra polygonla bosluk da doldurulabilir
            Dim style1 As MultiLineElement = nesne1.mlStyle.Elements(i)
            Dim Pointsx(nesne1.cizgiler(i).Count - 1) As PdfSharp.Drawing.XPoint
            For i2 As Integer = 0 To nesne1.cizgiler.Item(i).Count - 1

                Dim xP = nesne1.cizgiler(i)(i2).X * Scale_X
                Dim yP = nesne1.cizgiler(i)(i2).Y * Scale_Y * -1

                Pointsx(i2) = New PdfSharp.Drawing.XPoint(xP, yP)
            Next
            If nesne1.Closed Then
                ReDim Preserve Pointsx(nesne1.cizgiler(i).Count)
                Dim xP = nesne1.cizgiler(i)(0).X * Scale_X
                Dim yP = nesne1.cizgiler(i)(0).Y * Scale_Y * -1
                Pointsx(nesne1.cizgiler(i).Count) = New PdfSharp.Drawing.XPoint(xP, yP)
            End If

            gfx.DrawLines(pen1, Pointsx)

        Next


    End Sub
    ''' <summary>
    ''' Passes the stored vertices to DrawCurve with tension 1, which draws a cardinal curve through
    ''' them instead of straight segments.
    ''' </summary>
    Public Shared Sub save_entities_spline(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As Spline = ent1

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim Pointsx(nesne1.vertexler.Count - 1) As PdfSharp.Drawing.XPoint
        For i2 As Integer = 0 To nesne1.vertexler.Count - 1
            Dim xP As Double = nesne1.vertexler(i2).X * Scale_X
            Dim yP As Double = nesne1.vertexler(i2).Y * Scale_Y * -1

            Pointsx(i2) = New PdfSharp.Drawing.XPoint(xP, yP)
        Next


        gfx.DrawCurve(pen1, Pointsx, 1)

    End Sub
    Public Shared Sub save_entities_point(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As PointEnt = ent1

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim xP As Double = nesne1.X * Scale_X
        Dim yP As Double = nesne1.Y * Scale_Y * -1
        ' A point is drawn as a filled square with side 0.1 × Scale_X, placed by its corner at the
        ' point.
        gfx.DrawRectangle(pen1, New PdfSharp.Drawing.XSolidBrush(pen1.Color), xP, yP, 0.1 * Scale_X, 0.1 * Scale_X)

    End Sub

    ''' <summary>
    ''' Draws circles (yay False, full turn) and arcs as chords. The step is the sweep divided by
    ''' Class1.segmentsayisi and by 2, and a step of 0.00001 rad or less draws nothing. Example: a
    ''' 90° arc with segmentsayisi 36 gives steps of π/144 and 72 chords.
    ''' </summary>
    Public Shared Sub save_entities_arc(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity, ByVal yay As Boolean)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        Dim center1 As Vector
        Dim Radius1 As Double
        Dim StartAngle1 As Double
        Dim EndAngle1 As Double
        If yay Then
            Dim nesne1 As Arc = ent1
            Radius1 = nesne1._Radius
            center1 = nesne1.Center
            StartAngle1 = nesne1._StartAngle
            EndAngle1 = nesne1._EndAngle
        Else
            Dim nesne1 As Circle = ent1
            center1 = nesne1.Center
            StartAngle1 = 0
            EndAngle1 = 2 * Math.PI
            Radius1 = nesne1._radius
        End If
        Dim xp0 As Double
        Dim yp0 As Double
        Dim xp1 As Double
        Dim yp1 As Double
        ' The sweep wraps through 0 when the start exceeds the end: start 350° and end 10° (in
        ' radians) give 20°.
        Dim angle_ As Double = If(StartAngle1 > EndAngle1, EndAngle1 + 2 * Math.PI - StartAngle1, EndAngle1 - StartAngle1) / Class1.segmentsayisi / 2.0
        Dim p1 As Vector
        Dim p2 As Vector
        If angle_ > 0.00001 Then

            Dim sta As Double = StartAngle1
            Dim endA As Double = EndAngle1
            If sta > endA Then endA = endA + 2 * Math.PI
            ' Floating-point stepping can stop short of endA, so after the loop one more chord
            ' joins endA to the last chord's end.
            For i As Double = sta To endA - angle_ Step angle_
                p1.X = center1.X + (Radius1) * Math.Cos(i)
                p1.Y = center1.Y + (Radius1) * Math.Sin(i)
                p2.X = center1.X + (Radius1) * Math.Cos(i + angle_)
                p2.Y = center1.Y + (Radius1) * Math.Sin(i + angle_)
                xp0 = p1.X * Scale_X
                yp0 = p1.Y * Scale_Y * -1
                xp1 = p2.X * Scale_X
                yp1 = p2.Y * Scale_Y * -1
                gfx.DrawLine(pen1, New PdfSharp.Drawing.XPoint(xp0, yp0), New PdfSharp.Drawing.XPoint(xp1, yp1))

            Next
            p1.X = center1.X + (Radius1) * Math.Cos(endA)
            p1.Y = center1.Y + (Radius1) * Math.Sin(endA)
            xp0 = p1.X * Scale_X
            yp0 = p1.Y * Scale_Y * -1
            xp1 = p2.X * Scale_X
            yp1 = p2.Y * Scale_Y * -1
            gfx.DrawLine(pen1, New PdfSharp.Drawing.XPoint(xp0, yp0), New PdfSharp.Drawing.XPoint(xp1, yp1))

        End If

    End Sub
    ''' <summary>
    ''' Draws the ellipse's 1-based vertexler as an open path. A sweep of exactly 2π also appends
    ''' the first vertex so the outline closes.
    ''' </summary>
    Public Shared Sub save_entities_ellipse(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)

        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As Ellipse = ent1
        Dim Pointsx(nesne1.vertexler.Count - 2) As PdfSharp.Drawing.XPoint
        For i As Integer = 1 To nesne1.vertexler.Count - 1
            Dim xP As Double = nesne1.vertexler(i).X * Scale_X
            Dim yP As Double = nesne1.vertexler(i).Y * Scale_Y * -1

            Pointsx(i - 1) = New PdfSharp.Drawing.XPoint(xP, yP)
        Next

        If Math.Abs(nesne1.m_startAngle - nesne1.m_endAngle) = 2 * Math.PI Then
            ReDim Preserve Pointsx(nesne1.vertexler.Count - 1)
            Dim xP As Double = nesne1.vertexler(1).X * Scale_X
            Dim yP As Double = nesne1.vertexler(1).Y * Scale_Y * -1

            Pointsx(nesne1.vertexler.Count - 1) = New PdfSharp.Drawing.XPoint(xP, yP)
        End If

        gfx.DrawLines(pen1, Pointsx)


    End Sub
    ''' <summary>
    ''' Font from the style's name at FontSize × scalepage × 1.3, with Unicode encoding. The string
    ''' is drawn at the scaled origin after rotating about it by −Angle.Z, and the opposite rotation
    ''' afterwards returns the transform to its previous state.
    ''' </summary>
    Public Shared Sub save_entities_text(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As TextObj = ent1

        Dim x1 As Double = nesne1.Origin.X * Scale_X
        Dim y1 As Double = nesne1.Origin.Y * Scale_Y * -1
        Dim str1 As String = nesne1.TextStyle.FontName
        Dim size1 As Double = nesne1.FontSize * scalepage * 1.3
        Dim angle1 As Double = nesne1.Angle.Z * -1
        Dim prf As PdfSharp.Drawing.XPdfFontOptions = New PdfSharp.Drawing.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode, PdfSharp.Pdf.PdfFontEmbedding.Default)

        Dim font1 As PdfSharp.Drawing.XFont = New PdfSharp.Drawing.XFont(str1, size1, PdfSharp.Drawing.XFontStyleEx.Regular, prf)
        gfx.RotateAtTransform(angle1, New PdfSharp.Drawing.XPoint(x1, y1))
        gfx.DrawString(nesne1.textStr, font1, New PdfSharp.Drawing.XSolidBrush(pen1.Color), x1, y1)
        gfx.RotateAtTransform(angle1 * -1, New PdfSharp.Drawing.XPoint(x1, y1))
    End Sub
    ''' <summary>
    ''' Draws multi-line text character by character through HarfYaz. Lines start from Points(3),
    ''' move down by each line's height, and shift right for centre or right attachments. sira
    ''' counts characters across all lines as a 1-based index into unformattedinfo, which holds −1
    ''' for plain characters and otherwise a key into kelimebloklari.
    ''' </summary>
    Public Shared Sub save_entities_mtext(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim nesne1 As Mtext = ent1

        Dim x1 As Double = nesne1.Origin.X * Scale_X
        Dim y1 As Double = nesne1.Origin.Y * Scale_Y * -1

        xusage_Start = 0
        Dim teststring() As String = nesne1.UnformattedText.Split(vbCr)

        ' Plain characters use the font set stored in FontCollections under the key from
        ' StringTable.GetString95.
        Dim finfo As FontConnectionInfo = FontCollections.Item(StringTable.GetString95())
        ptusage_start.X = nesne1.Points(3).X
        ptusage_start.Y = nesne1.Points(3).Y
        yusage = ptusage_start.Y
        Dim Brush1 As PdfSharp.Drawing.XBrush = Nothing
        Dim sira As Integer = 0
        ' An mtext whose first line has no text draws nothing.
        If nesne1.satirlarrMText(0).Text Is Nothing Then
            Exit Sub
        End If

        For i As Integer = 0 To nesne1.satirlarrMText.Count - 1
            ' yusage moves down before a line is drawn, so the first line's baseline is one line
            ' height below Points(3).
            yusage = yusage - nesne1.satirlarrMText(i).Height
            xusage_Start = ptusage_start.X
            Select Case nesne1.AttachmentPoint 'eger saga veya ortaya yazilmissa
                Case AttachmentPointStyle.BottomCenter, AttachmentPointStyle.MiddleCenter, AttachmentPointStyle.TopCenter
                    xusage_Start = xusage_Start + ((nesne1.BOundingBox.Width - (nesne1.satirlarrMText(i).Width)) / 2)
                Case AttachmentPointStyle.BottomRight, AttachmentPointStyle.MiddleRIGHT, AttachmentPointStyle.TopRIGHT
                    xusage_Start = xusage_Start + (nesne1.BOundingBox.Width - (nesne1.satirlarrMText(i).Width))
            End Select
            For i2 As Integer = 1 To nesne1.satirlarrMText(i).Text.Length

                Dim charx As String = Mid(nesne1.satirlarrMText(i).Text, i2, 1)
                sira = sira + 1
                ' A carriage return inside a line is drawn as a space, which only moves the
                ' cursor.
                If charx = vbCr Then
                    charx = " "
                End If

                If nesne1.unformattedinfo(sira) = -1 Then 'formatlanmamis donanim
                    ' With ColorDrawing True and ForceColorBlack False, Brush1 keeps the previous
                    ' character's brush, or Nothing before the first assignment.
                    If ColorDrawing = False Then
                        If nesne1._Color.Index = ACI_Internals.ByLayer Then
                            Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B))
                        Else
                            Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(nesne1.Color.R, nesne1.Color.G, nesne1.Color.B))
                        End If

                    End If
                    If ForceColorBlack = True Then
                        Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0))
                    End If

                    HarfYaz(gfx, Brush1, scalepage, nesne1, charx, finfo, Nothing, nesne1.FontSize, pen1)

                Else   'donanimli harflerin renk ve sureklerini bul veTextStyle uygula

                    ' Formatted character: its colour comes from its style block, with white
                    ' turned to black, and its font set from the block. Its size is block size ×
                    ' mtext size × X scale.
                    Dim syin As MTextLineStyle = nesne1.kelimebloklari.Item(nesne1.unformattedinfo(sira))
                    If ColorDrawing = False Then
                        If syin.Color.Index = ACI_Internals.ByLayer Then
                            If nesne1._Layer.color.Index = ACI_Internals.white Then
                                Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0))
                            Else
                                Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B))
                            End If


                        Else
                            If syin.Color.Index = ACI_Internals.white Then
                                Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0))
                            Else
                                Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(syin.Color.R, syin.Color.G, syin.Color.B))
                            End If
                        End If
                    End If
                    If ForceColorBlack = True Then
                        Brush1 = New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0))
                    End If
                    HarfYaz(gfx, Brush1, scalepage, nesne1, charx, syin.Fonts, syin, syin.FontSize * nesne1.FontSize * nesne1.Scale.X, pen1)
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' Draws an aligned dimension: reference marks and extension lines in the extension-line colour
    ''' and width, dimension lines in the dimension-line colour, arrow blocks at both ends, then the
    ''' text through save_entities_text. Each colour follows the same order: AllBlack, then
    ''' ByBlock/ByLayer to the layer colour, white to black, then ForceColorBlack.
    ''' </summary>
    Public Shared Sub save_entities_DimentionAligned(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim nesne1 As DimentionAligned = ent1
        ' pn1 is reused for every part, and its colour and width are set again before each one.
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        ' pn2 only carries pen1's width into Class1.GetPenWidthPrint as a System.Drawing.Pen and
        ' is disposed right after; the result is scaled by scalepage × 0.1.
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()


        Dim x1 As Double = nesne1.firstreferencepoint.X * Scale_X
        Dim y1 As Double = nesne1.firstreferencepoint.Y * Scale_Y * -1
        ' Reference points are marked with tiny filled squares with side 0.01 × Scale_X.
        gfx.DrawRectangle(pn1, New PdfSharp.Drawing.XSolidBrush(pn1.Color), x1, y1, 0.01 * Scale_X, 0.01 * Scale_X)

        x1 = nesne1.secondreferencepoint.X * Scale_X
        y1 = nesne1.secondreferencepoint.Y * Scale_Y * -1
        gfx.DrawRectangle(pn1, New PdfSharp.Drawing.XSolidBrush(pn1.Color), x1, y1, 0.01 * Scale_X, 0.01 * Scale_X)

        Dim x2 As Double = nesne1.UzantiBasPt1.X * Scale_X
        Dim y2 As Double = nesne1.UzantiBasPt1.Y * Scale_Y * -1
        Dim x3 As Double = nesne1.UzantiSonPt1.X * Scale_X
        Dim y3 As Double = nesne1.UzantiSonPt1.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
        x2 = nesne1.UzantiBasPt2.X * Scale_X
        y2 = nesne1.UzantiBasPt2.Y * Scale_Y * -1
        x3 = nesne1.UzantiSonPt2.X * Scale_X
        y3 = nesne1.UzantiSonPt2.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.DimLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()
        x2 = nesne1.DimP1.X * Scale_X
        y2 = nesne1.DimP1.Y * Scale_Y * -1
        x3 = nesne1.Dimp1_text.X * Scale_X
        y3 = nesne1.Dimp1_text.Y * Scale_Y * (-1)
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

        x2 = nesne1.DimP2.X * Scale_X
        y2 = nesne1.DimP2.Y * Scale_Y * -1
        x3 = nesne1.Dimp2_text.X * Scale_X
        y3 = nesne1.Dimp2_text.Y * Scale_Y * (-1)
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

        Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
        Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall

        x1 = nesne1.DimP1.X * Scale_X
        y1 = nesne1.DimP1.Y * Scale_Y * -1

        ' Each arrow is drawn in a local frame: translate to the end point, rotate by the negated
        ' dimension angle (the first arrow a further 180°), then DrawBlock with pen1. Save and
        ' Restore keep the frame local.
        Dim aci As Double = -(nesne1.DimAngle + 180)
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()

        aci = -nesne1.DimAngle
        x1 = nesne1.DimP2.X * Scale_X
        y1 = nesne1.DimP2.Y * Scale_Y * -1
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow2, Nothing)
        gfx.Restore()

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        ' The dimension's TextObj is changed in place (height, selection, style) before drawing,
        ' so these values stay on it after the export.
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With

    End Sub
    ''' <summary>
    ''' Same steps and colour order as save_entities_DimentionAligned, reading the same fields from
    ''' a DimentionLinear.
    ''' </summary>
    Public Shared Sub save_entities_DimentionLinear(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel
        Dim nesne1 As DimentionLinear = ent1
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()

        Dim x1 As Double = nesne1.firstreferencepoint.X * Scale_X
        Dim y1 As Double = nesne1.firstreferencepoint.Y * Scale_Y * -1
        gfx.DrawRectangle(pn1, New PdfSharp.Drawing.XSolidBrush(pn1.Color), x1, y1, 0.01 * Scale_X, 0.01 * Scale_X)

        x1 = nesne1.secondreferencepoint.X * Scale_X
        y1 = nesne1.secondreferencepoint.Y * Scale_Y * -1
        gfx.DrawRectangle(pn1, New PdfSharp.Drawing.XSolidBrush(pn1.Color), x1, y1, 0.01 * Scale_X, 0.01 * Scale_X)

        Dim x2 As Double = nesne1.UzantiBasPt1.X * Scale_X
        Dim y2 As Double = nesne1.UzantiBasPt1.Y * Scale_Y * -1
        Dim x3 As Double = nesne1.UzantiSonPt1.X * Scale_X
        Dim y3 As Double = nesne1.UzantiSonPt1.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
        x2 = nesne1.UzantiBasPt2.X * Scale_X
        y2 = nesne1.UzantiBasPt2.Y * Scale_Y * -1
        x3 = nesne1.UzantiSonPt2.X * Scale_X
        y3 = nesne1.UzantiSonPt2.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.DimLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()

        x2 = nesne1.DimP1.X * Scale_X
        y2 = nesne1.DimP1.Y * Scale_Y * -1
        x3 = nesne1.Dimp1_text.X * Scale_X
        y3 = nesne1.Dimp1_text.Y * Scale_Y * (-1)
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

        x2 = nesne1.DimP2.X * Scale_X
        y2 = nesne1.DimP2.Y * Scale_Y * -1
        x3 = nesne1.Dimp2_text.X * Scale_X
        y3 = nesne1.Dimp2_text.Y * Scale_Y * (-1)
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))


        Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
        Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall

        x1 = nesne1.DimP1.X * Scale_X
        y1 = nesne1.DimP1.Y * Scale_Y * -1

        Dim aci As Double = -(nesne1.DimAngle + 180)
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()

        aci = -nesne1.DimAngle
        x1 = nesne1.DimP2.X * Scale_X
        y1 = nesne1.DimP2.Y * Scale_Y * -1
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow2, Nothing)
        gfx.Restore()

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With

    End Sub

    ''' <summary>
    ''' Draws a block insert in a local frame. It translates to the insert origin, rotates by
    ''' −Angle.Z, and uses the insert's scale as blockScaleX/blockScaleY while DrawBlock runs.
    ''' Restore and the saved scales undo all three afterwards.
    ''' </summary>
    Public Shared Sub save_entities_insert(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim scl_X As Double = blockScaleX
        Dim scl_Y As Double = blockScaleY

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim nesne1 As BlockInsert = ent1
        ' The origin is scaled by scalepage alone; the block scale reaches the block's contents
        ' through the helpers.
        Dim x1 As Double = nesne1.Origin.X * scalepage
        Dim y1 As Double = nesne1.Origin.Y * scalepage * -1
        Dim angle_ As Double = -nesne1.Angle.Z
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(angle_, New PdfSharp.Drawing.XPoint(0, 0))

        ' The shared block scale is multiplied into every helper's scale while DrawBlock runs, and
        ' is set back to its earlier value afterwards.
        blockScaleX = nesne1.Scale.X
        blockScaleY = nesne1.Scale.Y
        DrawBlock(gfx, scalepage, pen1, nesne1.blok1, nesne1)

        blockScaleX = scl_X
        blockScaleY = scl_Y
        gfx.Restore()

    End Sub
    ''' <summary>
    ''' Draws each entity of a block with the same type dispatch and colour rules as FileSavePdf,
    ''' but every pen gets pen1's width instead of the entity's lineweight. Attribute texts take
    ''' their value from insert1 and their height and rotation from ActiveDoc1.Attributes. Dimension
    ''' arrows pass Nothing as insert1; only the attribute branches read it.
    ''' </summary>
    Public Shared Sub DrawBlock(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal Block1 As Block, ByVal insert1 As BlockInsert)
        For Each i2 As IntPtr In Block1.Objects
            ' Block objects are stored as GCHandle pointers, resolved the same way as layer
            ' entities.
            Dim mye As Entity = CType(GCHandle.FromIntPtr(i2).Target, Entity)

            Dim linecolor2 As System.Drawing.Color = Nothing
            Select Case mye._Color.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    If mye._Color.UseTrueColor And mye._Color.Index = ACI_Internals.ByBlock Then
                        linecolor2 = Color.FromArgb(mye.Color.R, mye.Color.G, mye.Color.B)
                    Else
                        linecolor2 = Color.FromArgb(mye._Layer.color.R, mye._Layer.color.G, mye._Layer.color.B)
                    End If
                Case Else
                    linecolor2 = Color.FromArgb(mye._Color.R, mye._Color.G, mye._Color.B)
            End Select

            If linecolor2.R = 255 And linecolor2.G = 255 And linecolor2.B = 255 Then
                linecolor2 = Color.Black
            End If

            If ForceColorBlack Then
                linecolor2 = Color.Black
            End If
            Dim pen2 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(linecolor2.R,
                                                                                                           linecolor2.G, linecolor2.B), pen1.Width)

            Select Case mye.Type
                Case Entity.Types.line
                    save_entities_line(gfx, scalepage, pen2, mye)

                Case Entity.Types.point
                    save_entities_point(gfx, scalepage, pen2, mye)

                Case Entity.Types.circle
                    save_entities_arc(gfx, scalepage, pen2, mye, False)

                Case Entity.Types.polyline
                    save_entities_polyline(gfx, scalepage, pen2, mye)

                Case Entity.Types.arc
                    save_entities_arc(gfx, scalepage, pen2, mye, True)

                Case Entity.Types.ellipse
                    save_entities_ellipse(gfx, scalepage, pen2, mye)

                Case Entity.Types.text
                    Dim yaz As TextObj = mye
                    ' Attribute text: the block's own text object gets the insert's value, height
                    ' and rotation written into it, so the block keeps the values of the last
                    ' insert drawn.
                    If yaz.AttributeName = [String].Empty Then
                        save_entities_text(gfx, scalepage, pen2, mye)
                    Else
                        Dim att1 As AttributeStructure = ActiveDoc1.Attributes.Item(yaz.AttributeName)
                        For i9 As Integer = 0 To insert1.Attributes.Count - 1
                            If insert1.Attributes.Values(i9).Name = yaz.AttributeName Then
                                yaz.textStr = insert1.Attributes.Values(i9).DefaultValue
                                yaz.Height = att1.TextHeight
                                yaz.Angle.Z = att1.TextRotation
                                Exit For
                            End If
                        Next
                        save_entities_text(gfx, scalepage, pen2, yaz)
                    End If

                Case Entity.Types.mtext
                    Dim yaz As Mtext = mye
                    If yaz.AttributeName = [String].Empty Then
                        save_entities_mtext(gfx, scalepage, pen2, mye)
                    Else
                        Dim att1 As AttributeStructure = ActiveDoc1.Attributes.Item(yaz.AttributeName)
                        For i9 As Integer = 0 To insert1.Attributes.Count - 1
                            If insert1.Attributes.Values(i9).Name = yaz.AttributeName Then
                                yaz.textStr = insert1.Attributes.Values(i9).DefaultValue
                                yaz.Height = att1.TextHeight
                                yaz.Angle.Z = att1.TextRotation
                                Exit For
                            End If
                        Next
                        save_entities_text(gfx, scalepage, pen2, yaz)
                    End If

                Case Entity.Types.insert
                    ' Nested inserts recurse through save_entities_insert, which replaces the
                    ' block scale with the inner insert's for the duration.
                    save_entities_insert(gfx, scalepage, pen2, mye)

                Case Entity.Types.image
                    save_entities_image(gfx, scalepage, pen2, mye)

                Case Entity.Types.hatch
                    save_entities_hatch(gfx, scalepage, pen2, mye)

                Case Entity.Types.multiline
                    save_entities_multiline(gfx, scalepage, pen2, mye)

                Case Entity.Types.spline
                    save_entities_spline(gfx, scalepage, pen2, mye)
                Case Entity.Types.rayline
                    save_entities_ray(gfx, scalepage, pen2, mye)
                Case Entity.Types.constline
                    save_entities_xline(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionLeader
                    save_entities_DimentionLeader(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionLinear
                    save_entities_DimentionLinear(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionAligned
                    save_entities_DimentionAligned(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionRadius
                    save_entities_DimentionRadius(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionDiameter
                    save_entities_DimentionDiameter(gfx, scalepage, pen2, mye)
                Case Entity.Types.DimentionAngular
                    save_entities_DimentionAngular(gfx, scalepage, pen2, mye)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Draws a radius dimension: a line from midTextPoint to firstreferencepoint in the
    ''' extension-line colour and width, one DimArrow1 block at secondreferencepoint, then the text.
    ''' </summary>
    Public Shared Sub save_entities_DimentionRadius(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel
        Dim nesne1 As DimentionRadius = ent1
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()

        Dim x1 As Double = nesne1.midTextPoint.X * Scale_X
        Dim y1 As Double = nesne1.midTextPoint.Y * Scale_Y * -1
        Dim x2 As Double = nesne1.firstreferencepoint.X * Scale_X
        Dim y2 As Double = nesne1.firstreferencepoint.Y * Scale_Y * -1
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If

        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.DimLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()

        Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
        Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall

        x1 = nesne1.secondreferencepoint.X * Scale_X
        y1 = nesne1.secondreferencepoint.Y * Scale_Y * -1


        Dim aci As Double = (-(nesne1.DimAngle + 180))
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()


        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With

    End Sub
    ''' <summary>
    ''' Draws a diameter dimension: lines from midTextPoint to firstreferencepoint and from
    ''' definitionPoint to secondreferencepoint, DimArrow1 at both secondreferencepoint and
    ''' definitionPoint with rotations 180° apart, then the text.
    ''' </summary>
    Public Shared Sub save_entities_DimentionDiameter(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel
        Dim nesne1 As DimentionDiameter = ent1
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()

        Dim x1 As Double = nesne1.midTextPoint.X * Scale_X
        Dim y1 As Double = nesne1.midTextPoint.Y * Scale_Y * -1
        Dim x2 As Double = nesne1.firstreferencepoint.X * Scale_X
        Dim y2 As Double = nesne1.firstreferencepoint.Y * Scale_Y * -1
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))
        x1 = nesne1.definitionPoint.X * Scale_X
        y1 = nesne1.definitionPoint.Y * Scale_Y * -1
        x2 = nesne1.secondreferencepoint.X * Scale_X
        y2 = nesne1.secondreferencepoint.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x1, y1), New PdfSharp.Drawing.XPoint(x2, y2))

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.DimLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()


        Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
        Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall

        x1 = nesne1.secondreferencepoint.X * Scale_X
        y1 = nesne1.secondreferencepoint.Y * Scale_Y * -1
        Dim aci As Double = -(nesne1.DimAngle + 180)
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()
        x1 = nesne1.definitionPoint.X * Scale_X
        y1 = nesne1.definitionPoint.Y * Scale_Y * -1
        aci = -nesne1.DimAngle
        gfx.Save()
        gfx.TranslateTransform(x1, y1)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With

    End Sub
    ''' <summary>
    ''' Draws an angular dimension: extension lines, then the arc around firstreferencepoint with
    ''' radius offset from Angular1 to angular2 (degrees), drawn as chords with the extension-line
    ''' pen, then arrows at DimP1 and DimP2 and the text.
    ''' </summary>
    Public Shared Sub save_entities_DimentionAngular(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel
        Dim nesne1 As DimentionAngular = ent1
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()
        Dim x2, x3 As Double
        Dim y2, y3 As Double
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        x2 = nesne1.UzantiBasPt1.X * Scale_X
        y2 = nesne1.UzantiBasPt1.Y * Scale_Y * -1
        x3 = nesne1.UzantiSonPt1.X * Scale_X
        y3 = nesne1.UzantiSonPt1.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
        x2 = nesne1.UzantiBasPt2.X * Scale_X
        y2 = nesne1.UzantiBasPt2.Y * Scale_Y * -1
        x3 = nesne1.UzantiSonPt2.X * Scale_X
        y3 = nesne1.UzantiSonPt2.Y * Scale_Y * -1
        gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))


        Dim arc1 As New Arc 'arkayi ciziyor
        arc1.Center.X = nesne1.firstreferencepoint.X
        arc1.Center.Y = nesne1.firstreferencepoint.Y
        arc1._StartAngle = nesne1.Angular1 * Math.PI / 180
        arc1._EndAngle = nesne1.angular2 * Math.PI / 180
        arc1._Radius = nesne1.offset

        ' The chord step is the sweep divided by Class1.segmentsayisi, without the halving in
        ' save_entities_arc. Example: a 90° sweep with segmentsayisi 36 gives 36 chords of 2.5°.
        Dim angle_ As Double = If(arc1._StartAngle > arc1._EndAngle, arc1._EndAngle + 2 * Math.PI - arc1._StartAngle, arc1._EndAngle - arc1._StartAngle) / Class1.segmentsayisi
        Dim p1 As Vector
        Dim p2 As Vector
        If angle_ > 0.00001 Then

            Dim sta As Double = arc1._StartAngle
            Dim endA As Double = arc1._EndAngle
            If sta > endA Then endA = endA + 2 * Math.PI
            For i As Double = sta To endA - angle_ Step angle_
                p1.X = arc1.Center.X + (arc1._Radius) * Math.Cos(i)
                p1.Y = arc1.Center.Y + (arc1._Radius) * Math.Sin(i)
                p2.X = arc1.Center.X + (arc1._Radius) * Math.Cos(i + angle_)
                p2.Y = arc1.Center.Y + (arc1._Radius) * Math.Sin(i + angle_)
                x2 = p1.X * Scale_X
                y2 = p1.Y * Scale_Y * -1
                x3 = p2.X * Scale_X
                y3 = p2.Y * Scale_Y * -1
                gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

            Next
            ' As in save_entities_arc, one last chord fills the gap left by floating-point
            ' stepping.
            p1.X = arc1.Center.X + (arc1._Radius) * Math.Cos(endA)
            p1.Y = arc1.Center.Y + (arc1._Radius) * Math.Sin(endA)
            x2 = p1.X * Scale_X
            y2 = p1.Y * Scale_Y * -1
            x3 = p2.X * Scale_X
            y3 = p2.Y * Scale_Y * -1
            gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))

        End If
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.DimLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()
        Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
        Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall

        x2 = nesne1.DimP1.X * Scale_X
        y2 = nesne1.DimP1.Y * Scale_Y * -1

        ' The arrow rotation uses the X component of Dimp1_text (and of Dimp2_text for the second
        ' arrow) as an angle in degrees, plus 180°.
        Dim aci As Double = -(nesne1.Dimp1_text.X + 180)
        gfx.Save()
        gfx.TranslateTransform(x2, y2)
        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))

        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
        gfx.Restore()
        aci = -(nesne1.Dimp2_text.X + 180)

        x2 = nesne1.DimP2.X * Scale_X
        y2 = nesne1.DimP2.Y * Scale_Y * -1
        gfx.Save()
        gfx.TranslateTransform(x2, y2)

        gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
        DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow2, Nothing)
        gfx.Restore()

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With


    End Sub
    ''' <summary>
    ''' Draws a leader with a pen from the extension-line settings. LeaderType.None draws straight
    ''' segments through points; straight and spline leaders draw through vertexler plus a small
    ''' mark at points(0). Only None also draws DimArrow1 at points(0). The text follows in every
    ''' case.
    ''' </summary>
    Public Shared Sub save_entities_DimentionLeader(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal scalepage As Double, ByVal pen1 As PdfSharp.Drawing.XPen, ByVal ent1 As Entity)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage

        pen1.LineCap = PdfSharp.Drawing.XLineCap.Round
        pen1.LineJoin = PdfSharp.Drawing.XLineJoin.Bevel

        Dim nesne1 As Leader = ent1
        Dim pn1 As PdfSharp.Drawing.XPen = New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColor.FromArgb(0, 0, 0), pen1.Width)
        Dim pn2 As System.Drawing.Pen
        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.ExtLineColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.ExtLineColor.R, nesne1.MyDimStyle.ExtLineColor.G, nesne1.MyDimStyle.ExtLineColor.B)
            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
        Select Case nesne1.MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
            Case Else
                pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.ExtLineLineweight, pn2) * scalepage * 0.1
        End Select
        pn2.Dispose()
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        Select Case nesne1.TypeAlt
            Case Leader.LeaderType.None
                Dim x2, x3 As Double
                Dim y2, y3 As Double
                For i As Integer = 0 To nesne1.points.Count - 2
                    x2 = nesne1.points(i).Location.X * Scale_X
                    y2 = nesne1.points(i).Location.Y * Scale_Y * -1
                    x3 = nesne1.points(i + 1).Location.X * Scale_X
                    y3 = nesne1.points(i + 1).Location.Y * Scale_Y * -1
                    gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
                Next


            Case Leader.LeaderType.StrightLeader, Leader.LeaderType.splineLeader
                Dim x2, x3 As Double
                Dim y2, y3 As Double
                For i As Integer = 0 To nesne1.vertexler.Count - 2
                    x2 = nesne1.vertexler(i).X * Scale_X
                    y2 = nesne1.vertexler(i).Y * Scale_Y * -1
                    x3 = nesne1.vertexler(i + 1).X * Scale_X
                    y3 = nesne1.vertexler(i + 1).Y * Scale_Y * -1
                    gfx.DrawLine(pn1, New PdfSharp.Drawing.XPoint(x2, y2), New PdfSharp.Drawing.XPoint(x3, y3))
                Next
                Dim x1 As Double = nesne1.points(0).Location.X * Scale_X
                Dim y1 As Double = nesne1.points(0).Location.Y * Scale_Y * -1
                gfx.DrawRectangle(pn1, New PdfSharp.Drawing.XSolidBrush(pn1.Color), x1, y1, 0.01 * Scale_X, 0.01 * Scale_X)

        End Select


        Select Case nesne1.TypeAlt
            Case Leader.LeaderType.None
                If CBool(ActiveDoc1.AllBlack) = True Then
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
                Else
                    Select Case nesne1.MyDimStyle.DimLineColor.Index
                        Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                        Case Else
                            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.DimLineColor.R, nesne1.MyDimStyle.DimLineColor.G, nesne1.MyDimStyle.DimLineColor.B)
                    End Select
                    If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                        pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
                    End If
                End If
                pn2 = New System.Drawing.Pen(System.Drawing.Color.Black, pen1.Width)
                Select Case nesne1.MyDimStyle.ExtLineLineweight
                    Case LineWeight.ByLayer, LineWeight.ByBlock
                        pn1.Width = Class1.GetPenWidthPrint(nesne1._Layer._LineWeight, pn2) * scalepage * 0.1
                    Case Else
                        pn1.Width = Class1.GetPenWidthPrint(nesne1.MyDimStyle.DimLineLineweight, pn2) * scalepage * 0.1
                End Select
                pn2.Dispose()
                Dim ok1 As Double = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
                Dim Fs_width As Double = nesne1.MyDimStyle._DimArrowSize * nesne1.MyDimStyle.LeaderArrow_Scale_Size * nesne1.MyDimStyle.LinearScaleFactor / 4 * nesne1.MyDimStyle.DimScaleOverall
                Dim x1 As Double = nesne1.points(0).Location.X * Scale_X
                Dim y1 As Double = nesne1.points(0).Location.Y * Scale_Y * -1
                Dim aci As Double = -(nesne1.DimAngle + 180) '----------< Derece ara deger.
                gfx.Save()
                gfx.TranslateTransform(x1, y1)
                gfx.RotateAtTransform(aci, New PdfSharp.Drawing.XPoint(0, 0))
                DrawBlock(gfx, scalepage, pen1, nesne1.MyDimStyle.DimArrow1, Nothing)
                gfx.Restore()

        End Select

        If CBool(ActiveDoc1.AllBlack) = True Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        Else
            Select Case nesne1.MyDimStyle.TextColor.Index
                Case ACI_Internals.ByBlock, ACI_Internals.ByLayer
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1._Layer.color.R, nesne1._Layer.color.G, nesne1._Layer.color.B)
                Case Else
                    pn1.Color = PdfSharp.Drawing.XColor.FromArgb(nesne1.MyDimStyle.TextColor.R, nesne1.MyDimStyle.TextColor.G, nesne1.MyDimStyle.TextColor.B)

            End Select
            If pn1.Color.R = 255 And pn1.Color.G = 255 And pn1.Color.B = 255 Then
                pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
            End If
        End If
        If ForceColorBlack Then
            pn1.Color = PdfSharp.Drawing.XColor.FromArgb(0, 0, 0)
        End If
        With nesne1.TextObj
            .Height = nesne1.MyDimStyle.TextHeight * nesne1.MyDimStyle.DimScaleOverall
            nesne1.TextObj.Selected = nesne1.Selected
            nesne1.TextObj.TextStyle = nesne1.MyDimStyle.TextStyle
            save_entities_text(gfx, scalepage, pn1, nesne1.TextObj)
        End With


    End Sub
    ''' <summary>
    ''' Draws one mtext character at the shared text cursor. Bold and italic come from the line
    ''' style when its Color is set, otherwise from the mtext's TextStyle.FontStyle, using three
    ''' style strings from StringTable. The glyph entry in FontAlnoren.Fontlar, keyed by style
    ''' string, an underscore and the character's Asc code, supplies the advance width.
    ''' </summary>
    Public Shared Sub HarfYaz(ByVal gfx As PdfSharp.Drawing.XGraphics, ByVal xbrush1 As PdfSharp.Drawing.XBrush, ByVal scalepage As Double, ByVal text1 As Mtext, ByVal txtstr As String, ByVal FontAlnoren As FontConnectionInfo, ByVal mtextlinestyle1 As MTextLineStyle, ByVal Fontsize1 As Double, ByVal pen1 As PdfSharp.Drawing.XPen)

        Dim angle1 As Double = text1.Angle.Z * -1
        Dim prf As PdfSharp.Drawing.XPdfFontOptions = New PdfSharp.Drawing.XPdfFontOptions(PdfSharp.Pdf.PdfFontEncoding.Unicode, PdfSharp.Pdf.PdfFontEmbedding.Default)
        Dim Scale_X As Double = blockScaleX * scalepage
        Dim Scale_Y As Double = blockScaleY * scalepage
        Dim x1 As Double = text1.Origin.X * Scale_X
        Dim y1 As Double = text1.Origin.Y * Scale_Y * -1
        ' The rotation about the mtext origin is applied first and undone at the end; the jump to
        ' istersen still passes through that undo.
        gfx.RotateAtTransform(angle1, New PdfSharp.Drawing.XPoint(x1, y1))
        Dim ftstyle As String = String.Empty
        If Not mtextlinestyle1.Color Is Nothing Then
            If mtextlinestyle1.Bold And mtextlinestyle1.Italic Then
                ftstyle = StringTable.GetString103()
            ElseIf mtextlinestyle1.Bold And mtextlinestyle1.Italic = False Then
                ftstyle = StringTable.GetString104()
            ElseIf mtextlinestyle1.Bold = False And mtextlinestyle1.Italic = True Then
                ftstyle = StringTable.GetString105()
            End If
        Else
            Select Case text1.TextStyle.FontStyle
                Case System.Drawing.FontStyle.Bold
                    ftstyle = StringTable.GetString104()
                Case System.Drawing.FontStyle.Italic
                    ftstyle = StringTable.GetString105()
                Case System.Drawing.FontStyle.Bold + System.Drawing.FontStyle.Italic
                    ftstyle = StringTable.GetString103()
            End Select
            Dim istalik = text1.TextStyle.isUnderline
            Dim Letter_Space = text1.TextStyle.isStrikeout
        End If

        Dim str1 As String = text1.TextStyle.FontName
        ' The font size is the given size times Scale_X times 1.3.
        Dim size1 As Double = Fontsize1 * Scale_X * 1.3
        Dim myFont1 As PdfSharp.Drawing.XFont = Nothing


        Select Case ftstyle
            Case StringTable.GetString104()
                myFont1 = New PdfSharp.Drawing.XFont(str1, size1, PdfSharp.Drawing.XFontStyleEx.Bold, prf)
            Case StringTable.GetString105()
                myFont1 = New PdfSharp.Drawing.XFont(str1, size1, PdfSharp.Drawing.XFontStyleEx.Italic, prf)
            Case StringTable.GetString103()
                myFont1 = New PdfSharp.Drawing.XFont(str1, size1, PdfSharp.Drawing.XFontStyleEx.BoldItalic, prf)
            Case Else
                myFont1 = New PdfSharp.Drawing.XFont(str1, size1, PdfSharp.Drawing.XFontStyleEx.Regular, prf)
        End Select
        ' A space draws nothing and moves the cursor 0.3 × size × 1.3 drawing units. Example: size
        ' 2.5 moves it 0.975.
        If txtstr = " " Then  'eger space ise ortalama 0.3 kadar bosluk yap
            xusage_Start += 0.3 * Fontsize1 * 1.3
        End If
        If Not txtstr = " " Then


            Dim textstrbrushname As Byte = Asc(txtstr)
            ' A character without a glyph entry is neither drawn nor allowed to move the cursor.
            If FontAlnoren.Fontlar.Contains(ftstyle & "_" & CStr(textstrbrushname)) Then
                Dim FontShx As Fonts = FontAlnoren.Fontlar.Item(ftstyle & "_" & CStr(textstrbrushname))
                ' The cursor is written into the shared glyph object before drawing. The character
                ' is placed at the scaled origin plus the scaled cursor, with Y negated.
                FontShx.x = xusage_Start
                FontShx.y = yusage

                FontShx.z = 0

                gfx.DrawString(txtstr, myFont1, xbrush1, x1 + FontShx.x * Scale_X, y1 + FontShx.y * Scale_Y * -1)

                ' Advance: the glyph box width × size, times a further 1.3 for SingleLine glyphs.
                ' Example: box width 0.6 and size 2.5 give 1.5, or 1.95.
                If FontShx.SingleLine = False Then
                    xusage_Start += FontShx.BBoxGen.X * Fontsize1
                Else
                    xusage_Start += (FontShx.BBoxGen.X * Fontsize1) * 1.3 'Arial icin genislik aciklidogundan 1.3 katina cikarildi 
                End If
            Else
                GoTo istersen
            End If

        End If
istersen:

        gfx.RotateAtTransform(angle1 * -1, New PdfSharp.Drawing.XPoint(x1, y1))


    End Sub
End Class
