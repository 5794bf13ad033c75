' Custom drawing for the rows of the color, line-type, layer and line-weight lists, plus routines
' that set up a first page, apply the page's active color, weight or type to selected entities,
' move or release a layer's entities, and refresh the layer toolbar. Every routine works through
' shared state on RibbonSetup.MainForm: its activePage, ColorCollection and LineTypesCollection.
' Entities are kept in each layer's CollectionEntities as GCHandle pointers and are turned back
' into objects with GCHandle.FromIntPtr. CreateDefaultLineTypes has to run before CreateNewPage,
' because CreateNewPage looks up two of those line types by key. The draw handlers swallow every
' exception, so a failing row is simply left unpainted.
Option Compare Text
Imports System.Runtime.InteropServices
Imports App.Resources
Imports ObjLib
Namespace App
Module LayerDrawing
    ''' <summary>
    ''' ShowColorDialog raises this flag just before it may add a picked color to ColorCollection
    ''' and call layercombocolorupdate, and lowers it once that step is done.
    ''' </summary>
    Public ColorChangeActive As Boolean = False
    ''' <summary>
    ''' Row 0 shows the page's by-layer color and row 1 a fixed label. Row n from 2 upward shows
    ''' color number n - 1, with its RGB from GeometryHelpers.getColor. The handler draws nothing
    ''' when there is no main form, when the page has no layer collection, or while a process is
    ''' running.
    ''' </summary>
    Public Sub DrawColorItem(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.ProcessRunning = True Then Exit Sub
            ' colorbyte starts as the empty Color, which has every ARGB part zero. Row 1 never
            ' sets it, so that row's swatch is filled fully transparent and only its white outline
            ' shows.
            Dim colorbyte As Drawing.Color = New Drawing.Color
            Dim fontsize As Single = 0.0
            Dim fontFam As Drawing.FontFamily = Nothing
            Dim fontstr As String
            Dim myfont As Drawing.Font
            fontstr = StringTable.DefaultText()
            fontFam = Drawing.FontFamily.GenericSansSerif
            fontsize = 8
            Dim varR As Integer, varG As Integer, varB As Integer
            Select Case e.Index
                Case = 0
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = StringTable.StringAt2680()
                    Dim ress As AciColor = RibbonSetup.MainForm.activePage.ByLayerColor
                    colorbyte = Drawing.Color.FromArgb(ress.R, ress.G, ress.B)
                Case = 1
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = StringTable.StringAt2681()
                Case Else
                    ' In VB the & operator binds more loosely than -, so this appends the number
                    ' e.Index - 1. For example, row 12 gets the prefix followed by 11. This
                    ' numeric label stays for color numbers 10 and above.
                    fontstr = StringTable.GetString852() & e.Index - 1
                    ' Color numbers 1 to 9 replace the numeric label with a named one. For
                    ' example, row 5 is color 4 and takes its name from StringAt2685.
                    Select Case e.Index - 1
                        Case = 1
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2682())
                        Case = 2
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2683())
                        Case = 3
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2684())
                        Case = 4
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2685())
                        Case = 5
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2686())
                        Case = 6
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2687())
                        Case = 7
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2688())
                        Case = 8
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2689())
                        Case = 9
                            fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2690())
                    End Select
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    ' getColor receives the color number and the three variables, which are then
                    ' read back as the swatch's red, green and blue.
                    GeometryHelpers.getColor(e.Index - 1, varR, varG, varB)
                    colorbyte = Drawing.Color.FromArgb(varR, varG, varB)
            End Select
            e.DrawBackground()
            ' The swatch is a square inset 6 px from the left and 2 px from the row top, with a
            ' side of the row height minus 5. A 17-px row therefore gets a 12 × 12 square. The
            ' text box starts at the row's X plus that width.
            Dim crecL As Drawing.Rectangle = New Rectangle(6, e.Bounds.Top + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
            Dim lcbr As Drawing.SolidBrush = New Drawing.SolidBrush(colorbyte)
            e.Graphics.FillRectangle(lcbr, crecL)
            e.Graphics.DrawRectangle(Drawing.Pens.White, crecL)
            myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
            ' The text is white, 8-point regular generic sans-serif, and is drawn over the
            ' background that DrawBackground painted.
            e.Graphics.DrawString(fontstr, myfont, Drawing.Brushes.White, New Drawing.RectangleF(e.Bounds.X + crecL.Width, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
            myfont = Nothing
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Rows 0 to 2 show the keys of the three line types that CreateDefaultLineTypes adds. The
    ''' remaining rows show the names of entries from LineTypesCollection. Unlike the other lists,
    ''' this text is drawn in black, and no swatch is painted. Rows with a negative index are
    ''' skipped.
    ''' </summary>
    Public Sub DrawLineTypeItem(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If e.Index < 0 Then Exit Sub
            If RibbonSetup.MainForm.ProcessRunning = True Then Exit Sub
            Dim fontsize As Single = 0.0
            Dim fontFam As Drawing.FontFamily = Nothing
            Dim fontstr As String = StringTable.DefaultText()
            Dim myfont As Drawing.Font
            fontFam = Drawing.FontFamily.GenericSansSerif
            fontsize = 8
            Select Case e.Index
                Case = 0
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = StringTable.GetString855()
                Case = 1
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = StringTable.CachedString1461()
                Case = 2
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = StringTable.CachedString1480()
                Case Else
                    ' LineTypesCollection is 1-based, so list index n shows collection item n + 1.
                    ' Indexes 0 to 2 show the three fixed labels instead.
                    Dim ltypee As CizgiTipi = CType(RibbonSetup.MainForm.LineTypesCollection(e.Index + 1), CizgiTipi)
                    myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                    fontstr = ltypee.name
            End Select

            e.DrawBackground()
            ' Here crecL only supplies a width that offsets the text to the right; nothing is
            ' drawn into it.
            Dim crecL As Drawing.Rectangle = New Rectangle(6, e.Bounds.Top + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
            myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
            e.Graphics.DrawString(fontstr, myfont, Drawing.Brushes.Black, New Drawing.RectangleF(e.Bounds.X + crecL.Width, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height))
            e.DrawFocusRectangle()
            myfont = Nothing
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' sender is a late-bound Object, so every member used on it is resolved at run time. A missing
    ''' member throws here, since the routine has no Try. SF_Count is forced to 1 first, so after
    ''' this call the page id and the layer's Owner are 1 and SF_Count is 2.
    ''' </summary>
    Public Sub CreateNewPage(ByVal sender As System.Object)
        sender.SF_Count = 1
        Dim SayfaSB As New SayfaStructure
        ' This name also becomes the page's key in SayfaCollection at the end of the routine.
        SayfaSB.SayfaAdi = GeometryHelpers.GetStr(StringTable.CachedString1444()) & StringTable.GetString1079()
        SayfaSB.LayerCollection = New Dictionary(Of String, Layers)
        SayfaSB.SecilenCizgiler = New List(Of IntPtr)

        ' A Collection lookup by a key that is absent throws. The default layer's line type
        ' therefore relies on CreateDefaultLineTypes having added this entry already.
        Dim ltype As CizgiTipi = CType(sender.LineTypesCollection.Item(StringTable.CachedString1480()), CizgiTipi)
        Dim layer1 As New Layers(StringTable.DefaultLayerName(), New AciColor(7), False, False, True, ltype, ObjLib.LineWeight.ByLWDefault, True)

        ' LG_Layercount is a running counter on sender, not per page. It is incremented before
        ' being read, so a counter at 0 gives this layer a GlID of 1.
        sender.LG_Layercount += 1
        layer1.GlID = sender.LG_Layercount
        layer1.Owner = sender.SF_Count

        ' The default layer is stored under its name, and the same key is used just below to make
        ' it the active layer.
        SayfaSB.LayerCollection.Add(StringTable.DefaultLayerName(), layer1)
        layer1 = Nothing
        ' Index 256 is the value the rest of this module treats as by-layer. Together with ByLayer
        ' weight, new drawing starts out following the default layer. The active line type is the
        ' GetString855 entry, whereas the layer itself holds the CachedString1480 entry.
        SayfaSB.ActiveColorIndex = New AciColor(256)
        SayfaSB.ActiveLayerIndex = SayfaSB.LayerCollection.Item(StringTable.DefaultLayerName())
        SayfaSB.ActiveLineWeight = ObjLib.LineWeight.ByLayer
        SayfaSB.ActiveLineType = CType(sender.LineTypesCollection.Item(StringTable.GetString855()), CizgiTipi)
        SayfaSB.ActiveLineTypeScale = 1
        SayfaSB.id = sender.SF_Count
        ' The page takes the current SF_Count as its id, and the counter then moves on to the next
        ' number.
        sender.SF_Count += 1
        sender.SayfaCollection.Add(SayfaSB.SayfaAdi, SayfaSB)
        sender.addPage(SayfaSB)
        SayfaSB = Nothing
    End Sub
    ''' <summary>
    ''' Adds up to three built-in line types with ids 1, 2 and 3. Each is keyed by its own name,
    ''' uses scale 1.0, and has an empty segment collection, which DrawLineTypePreview draws as a
    ''' solid line. Each type is added only when its key is absent, so a second call adds nothing.
    ''' </summary>
    Public Sub CreateDefaultLineTypes(ByVal sender As System.Object)
        If sender.LineTypesCollection.Contains(StringTable.GetString855()) = False Then
            Dim lt As CizgiTipi = New CizgiTipi
            lt.name = StringTable.GetString855()
            lt.LineTypeScale = 1.0
            lt.segments = New Microsoft.VisualBasic.Collection
            lt.description = StringTable.DefaultText()
            lt.id = 1
            sender.LineTypesCollection.Add(lt, StringTable.GetString855())
            lt = Nothing
        End If

        If sender.LineTypesCollection.Contains(StringTable.CachedString1461()) = False Then
            Dim lt2 As CizgiTipi = New CizgiTipi
            lt2.name = StringTable.CachedString1461()
            lt2.LineTypeScale = 1.0
            lt2.segments = New Microsoft.VisualBasic.Collection
            lt2.description = StringTable.DefaultText()
            lt2.id = 2
            sender.LineTypesCollection.Add(lt2, StringTable.CachedString1461())
            lt2 = Nothing
        End If

        If sender.LineTypesCollection.Contains(StringTable.CachedString1480()) = False Then
            Dim lt3 As CizgiTipi = New CizgiTipi
            lt3.name = StringTable.CachedString1480()
            lt3.LineTypeScale = 1.0
            lt3.segments = New Microsoft.VisualBasic.Collection
            lt3.description = StringTable.DefaultText()
            lt3.id = 3
            sender.LineTypesCollection.Add(lt3, StringTable.CachedString1480())
            lt3 = Nothing
        End If

        ' typeslayer takes the collection's full count, which includes any entries that were there
        ' before this call.
        sender.typeslayer = sender.LineTypesCollection.Count

    End Sub
    ''' <summary>
    ''' Row n shows the n-th layer in the dictionary's enumeration order, and reaches it with
    ''' ElementAt on both Values and Keys. Left to right, the row holds a visibility icon at x 6, a
    ''' frozen icon at 26, a locked icon at 46, a 12 × 12 color swatch at 66 and the layer name at
    ''' 85. Unlike the other handlers, this one does not check ProcessRunning.
    ''' </summary>
    Public Sub DrawLayerItem(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
            Dim fontsize As Single = 0.0
            Dim fontFam As Drawing.FontFamily = Nothing
            Dim fontstr As String = StringTable.DefaultText()
            Dim myfont As Drawing.Font
            If e.Index < 0 Then Exit Sub
            ' FromArgb with three arguments makes the swatch fully opaque, using the layer's
            ' AciColor R, G and B.
            Dim varColor As AciColor = RibbonSetup.MainForm.activePage.LayerCollection.Values.ElementAt(e.Index).color
            Dim colorbyte As Drawing.Color = Drawing.Color.FromArgb(varColor.R, varColor.G, varColor.B)
            fontsize = 8
            fontFam = Drawing.FontFamily.GenericSansSerif
            fontstr = RibbonSetup.MainForm.activePage.LayerCollection.Keys.ElementAt(e.Index)
            ' Row n draws the page's n-th layer, keyed by its name in fontstr. An index past the
            ' last layer throws before DrawBackground, and the catch leaves the row unpainted.
            Dim curlayer As Layers = RibbonSetup.MainForm.activePage.LayerCollection.Item(fontstr)
            e.DrawBackground()
            Dim crecL As Drawing.Rectangle = New Rectangle(66, e.Bounds.Top + 2, 12, 12)
            Dim lcbr As Drawing.SolidBrush = New Drawing.SolidBrush(colorbyte)
            e.Graphics.FillRectangle(lcbr, crecL)
            e.Graphics.DrawRectangle(Drawing.Pens.Black, crecL)
            ' Each of the three layer flags picks one of two bitmaps. All three bitmaps are drawn
            ' at the row top, 20 px apart.
            If curlayer.IsVisible Then
                e.Graphics.DrawImage(My.Resources.GetBitmap6(), 6, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.GetBitmap7(), 6, e.Bounds.Top)
            End If

            If curlayer.isFrozen Then
                e.Graphics.DrawImage(My.Resources.GetBitmap35(), 26, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.GetBitmap34(), 26, e.Bounds.Top)
            End If

            If curlayer.IsLocked Then
                e.Graphics.DrawImage(My.Resources.GetBitmap57(), 46, e.Bounds.Top)
            Else
                e.Graphics.DrawImage(My.Resources.GetBitmap56(), 46, e.Bounds.Top)
            End If

            myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
            e.Graphics.DrawString(fontstr, myfont, Drawing.Brushes.White, New Drawing.PointF(e.Bounds.X + 85, e.Bounds.Y + 1))
            e.DrawFocusRectangle()
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' The rows follow this layout. Rows 0 to 10 match DrawColorItem, except that the swatch RGB
    ''' comes from New AciColor(e.Index - 1). Rows 11 up to Count - 1 show custom entries from
    ''' ColorCollection. The row whose index equals Count shows a special label with no swatch.
    ''' </summary>
    Public Sub DrawColorComboItem(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.ProcessRunning = True Then Exit Sub
            Dim colorbyte As Drawing.Color = New Drawing.Color
            Dim fontsize As Single = 0.0
            Dim fontFam As Drawing.FontFamily = Nothing
            Dim fontstr As String = StringTable.DefaultText()
            Dim myfont As Drawing.Font
            fontFam = Drawing.FontFamily.GenericSansSerif
            fontsize = 8
            myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
            Dim ActiveColor As AciColor
            ActiveColor = RibbonSetup.MainForm.activePage.ActiveColorIndex
            ' Row n above 10 reads the 1-based item n + 1. With 15 entries, for example, row 11
            ' shows item 12 and row 14 shows item 15, the last one; row 15 is the special label.
            If e.Index > 10 And e.Index < RibbonSetup.MainForm.ColorCollection.Count Then
                Dim ColorIndex As AciColor = CType(RibbonSetup.MainForm.ColorCollection(e.Index + 1), AciColor)
                colorbyte = Drawing.Color.FromArgb(ColorIndex.R, ColorIndex.G, ColorIndex.B)
                ' A custom row's label is the prefix followed by R, G and B, separated by
                ' CachedString425.
                fontstr = StringTable.GetString852() & ColorIndex.R & StringTable.CachedString425() & ColorIndex.G & StringTable.CachedString425() & ColorIndex.B
            ElseIf e.Index = RibbonSetup.MainForm.ColorCollection.Count Then
                fontstr = GeometryHelpers.GetStr(StringTable.StringAt2694())
            Else
                Select Case e.Index
                    Case = 0
                        myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                        fontstr = StringTable.StringAt2680()
                        ActiveColor = RibbonSetup.MainForm.activePage.ByLayerColor
                        colorbyte = Drawing.Color.FromArgb(ActiveColor.R, ActiveColor.G, ActiveColor.B)
                    Case = 1
                        myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
                        fontstr = StringTable.StringAt2681()
                    Case Else
                        fontstr = StringTable.GetString852() & e.Index - 1
                        Select Case e.Index - 1
                            Case = 1
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2682())
                            Case = 2
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2683())
                            Case = 3
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2684())
                            Case = 4
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2685())
                            Case = 5
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2686())
                            Case = 6
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2687())
                            Case = 7
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2688())
                            Case = 8
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2689())
                            Case = 9
                                fontstr = StringTable.GetString852() & GeometryHelpers.GetStr(StringTable.StringAt2690())
                        End Select
                        ActiveColor = New AciColor(e.Index - 1)
                        colorbyte = Drawing.Color.FromArgb(ActiveColor.R, ActiveColor.G, ActiveColor.B)
                End Select
            End If
            e.DrawBackground()
            ' The swatch is skipped by comparing the label text with the special row's label.
            ' Under Option Compare Text this comparison ignores case.
            If fontstr <> GeometryHelpers.GetStr(StringTable.StringAt2694()) Then
                Dim crecL As Drawing.Rectangle = New Rectangle(6, e.Bounds.Top + 2, e.Bounds.Height - 5, e.Bounds.Height - 5)
                Dim lcbr As Drawing.SolidBrush = New Drawing.SolidBrush(colorbyte)
                e.Graphics.FillRectangle(lcbr, crecL)
                e.Graphics.DrawRectangle(Drawing.Pens.White, crecL)
            End If

            myfont = New Drawing.Font(fontFam, fontsize, Drawing.FontStyle.Regular)
            ' The text starts at a fixed 24 px from the row's left edge.
            e.Graphics.DrawString(fontstr, myfont, Drawing.Brushes.White, New Point(e.Bounds.X + 24, e.Bounds.Y + 2))
            e.DrawFocusRectangle()
            myfont = Nothing
        Catch ex As Exception

        End Try

    End Sub
    Public Sub DrawLineWeightItem(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub

            If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.ProcessRunning = True Then Exit Sub
            Dim fontstr As String = StringTable.DefaultText()
            Dim kalinlikdegeri As Single = 1.0
            Dim activelayer As Layers = RibbonSetup.MainForm.activePage.ActiveLayerIndex
            ' CizgiKalinlikCiz receives the row index along with fontstr and kalinlikdegeri.
            ' Whatever they hold afterwards is used as the row's label and weight.
            LineWeightForm.CizgiKalinlikCiz(e.Index, fontstr, kalinlikdegeri)
            If e.Index = 0 Then
                kalinlikdegeri = LineWeightForm.getWeightfromType(activelayer._LineWeight)
            End If
            ' The pen width is weight × EkranKalinlikAyari × 1.68 / 2.645833333. For example, a
            ' weight of 1.0 with a factor of 1 gives about 0.635 px, and a weight of 2.0 gives
            ' about 1.27 px.
            Dim sPen As Pen = New Pen(Color.White, kalinlikdegeri * GeometryHelpers.EkranKalinlikAyari * 1.68 / 2.645833333)
            e.DrawBackground()
            Dim myfont As Drawing.Font
            Dim fontFam As Drawing.FontFamily = Nothing
            fontFam = Drawing.FontFamily.GenericSansSerif
            myfont = New Drawing.Font(fontFam, 8, Drawing.FontStyle.Regular)
            ' Height / 2 is a Double, and the implicit conversion to Integer rounds to even. For
            ' example, Y = 0 with a height of 17 gives 8.5, which becomes 8.
            e.Graphics.DrawLine(sPen, New Point(e.Bounds.X + 1, (e.Bounds.Y + (e.Bounds.Height / 2))), New Point(e.Bounds.X + 30, (e.Bounds.Y + (e.Bounds.Height / 2))))

            e.Graphics.DrawString(fontstr, myfont, Brushes.White, New Point(e.Bounds.X + 33, e.Bounds.Y + 2))
            e.DrawFocusRectangle()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Row 0 shows a fixed label and previews the active layer's line type. Row 1 shows a fixed
    ''' label with a solid line. Row n from 2 upward shows LineTypesCollection item n + 1 when that
    ''' item exists. Past the end, the row shows a special label and draws no line. For example,
    ''' with 5 types, row 4 shows item 5 and row 5 gets the special label.
    ''' </summary>
    Public Sub DrawLineTypePreview(ByVal sender As System.Object, e As DrawItemEventArgs)
        Try
            If RibbonSetup.MainForm Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.activePage.LayerCollection Is Nothing Then Exit Sub
            If RibbonSetup.MainForm.ProcessRunning = True Then Exit Sub
            If e.Index < 0 Then Exit Sub
            e.DrawBackground()
            Dim sPen As Pen

            sPen = New Pen(Color.White, 1)
            Dim linewidth As Integer = 30
            Dim active_type_form As String = StringTable.DefaultText()
            Dim typex As String = StringTable.DefaultText()
            Select Case e.Index
                Case = 0
                    Dim curActiveType As CizgiTipi = RibbonSetup.MainForm.activePage.ActiveLayerIndex.LineType
                    typex = StringTable.GetString855()
                    active_type_form = curActiveType.name
                Case = 1
                    Dim curActiveType As CizgiTipi = RibbonSetup.MainForm.activePage.ActiveLayerIndex.LineType
                    typex = StringTable.CachedString1461()
                    active_type_form = StringTable.CachedString1480()
                Case Else
                    If e.Index + 1 <= RibbonSetup.MainForm.LineTypesCollection.Count Then
                        Dim typee As CizgiTipi = CType(RibbonSetup.MainForm.LineTypesCollection.Item(e.Index + 1), CizgiTipi)
                        typex = typee.name
                        active_type_form = typee.name
                    Else
                        typex = GeometryHelpers.GetStr(StringTable.StringAt2695())
                        active_type_form = GeometryHelpers.GetStr(StringTable.StringAt2695())
                    End If
            End Select

            ' A line type keyed CachedString1480 is drawn solid without consulting its segments.
            ' This comparison also ignores case under Option Compare Text.
            If active_type_form = StringTable.CachedString1480() Then
                e.Graphics.DrawLine(sPen, New Point(e.Bounds.X + 1, (CInt(e.Bounds.Top + (e.Bounds.Height / 2)))), New Point(e.Bounds.X + linewidth, (CInt(e.Bounds.Top + (e.Bounds.Height / 2)))))
            ElseIf active_type_form = GeometryHelpers.GetStr(StringTable.StringAt2695()) Then
            Else
                Dim vt As CizgiTipi = Nothing
                ' The lookup is by key. This works because the line types added in this module are
                ' keyed by their own names.
                vt = CType(RibbonSetup.MainForm.LineTypesCollection.Item(active_type_form), CizgiTipi)
                ' The array starts with a single zero element and grows by one with each segment.
                ' If there are no segments, totallength stays 0, no dash pattern is set, and the
                ' line is drawn solid.
                Dim ltypeArr(0) As Single
                Dim totallen As Integer = 0
                Dim totallength As Double = 0
                ' Every segment adds one positive length. A zero length becomes 2, a negative
                ' length its absolute value, and a positive length stays as it is. Pen.DashPattern
                ' alternates dash and space lengths, so the segment order alone decides which
                ' entries are gaps.
                For Each eltype As CizgiTipiSegType In vt.segments
                    If eltype.length = 0 Then
                        ReDim Preserve ltypeArr(totallen)
                        ltypeArr(totallen) = 2
                        totallength += ltypeArr(totallen)
                        totallen += 1
                    End If
                    If eltype.length < 0 Then
                        ReDim Preserve ltypeArr(totallen)
                        ltypeArr(totallen) = Math.Abs(eltype.length)
                        totallength += ltypeArr(totallen)
                        totallen += 1
                    End If
                    If eltype.length > 0 Then
                        ReDim Preserve ltypeArr(totallen)
                        ltypeArr(totallen) = eltype.length
                        totallength += ltypeArr(totallen)
                        totallen += 1
                    End If
                Next
                If totallength > 0 Then
                    ' The pattern is scaled so that one repeat spans 20% of the 30-px line, which
                    ' is 6 px with a 1-px pen. For example, segments 0.5 and -0.25 total 0.75, so
                    ' sca = 6 / 0.75 = 8, giving a 4-px dash and a 2-px gap that repeat five
                    ' times.
                    Dim sca As Double = (linewidth * 0.2) / totallength
                    For g As Integer = 0 To ltypeArr.Count - 1
                        ltypeArr(g) *= sca
                    Next
                    sPen.DashPattern = ltypeArr
                End If
                e.Graphics.DrawLine(sPen, New Point(e.Bounds.X + 1, (CInt(e.Bounds.Top + (e.Bounds.Height / 2)))), New Point(e.Bounds.X + linewidth, (CInt(e.Bounds.Top + (e.Bounds.Height / 2)))))
            End If
            Dim myfont As Drawing.Font
            Dim fontFam As Drawing.FontFamily = Nothing
            fontFam = Drawing.FontFamily.GenericSansSerif
            myfont = New Drawing.Font(fontFam, 8, Drawing.FontStyle.Regular)
            e.Graphics.DrawString(typex, myfont, Brushes.White, New Point(e.Bounds.X + 33, e.Bounds.Y + 2))
            e.DrawFocusRectangle()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The active color is cloned once, and that one clone is assigned to every selected entity on
    ''' visible, unfrozen layers of GeometryHelpers.ActiveDoc1.activePage. Each changed entity is
    ''' regenerated. Selected entities on hidden or frozen layers stay unchanged.
    ''' </summary>
    Public Sub ApplyColorToSelected()
        If RibbonSetup.MainForm IsNot Nothing Then
            Dim newcol As New AciColor
            newcol = RibbonSetup.MainForm.activePage.ActiveColorIndex.Clone
            For Each curlayer As Layers In GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                If curlayer.IsVisible = True And curlayer.isFrozen = False Then
                    For Each eHandle As IntPtr In curlayer.CollectionEntities
                        ' The stored IntPtr has to be a live GCHandle. A handle already released,
                        ' for example by ClearLayerEntities, cannot be resolved here, and this
                        ' routine has no Try.
                        Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(eHandle)
                        Dim selent As Entity = CType(selectedHandle.Target, Entity)
                        If selent.Selected Then
                            selent._Color = newcol
                            selent.regen()
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the same walk as ApplyColorToSelected. Each selected entity takes the page's
    ''' ActiveLineWeight, and LineWeightUpdate is called before regen.
    ''' </summary>
    Public Sub ApplyLineWeightToSelected()
        If RibbonSetup.MainForm IsNot Nothing Then
            For Each curlayer As Layers In GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                If curlayer.IsVisible = True And curlayer.isFrozen = False Then
                    For Each eHandle As IntPtr In curlayer.CollectionEntities
                        Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(eHandle)
                        Dim selent As Entity = CType(selectedHandle.Target, Entity)
                        If selent.Selected Then
                            selent._LineWeight = RibbonSetup.MainForm.activePage.ActiveLineWeight
                            selent.LineWeightUpdate()
                            selent.regen()
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Uses the same walk again. Each selected entity gets the page's ActiveLineType as MyLineType
    ''' and is then regenerated.
    ''' </summary>
    Public Sub ApplyLineTypeToSelected()
        If RibbonSetup.MainForm IsNot Nothing Then
            For Each curlayer As Layers In GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                If curlayer.IsVisible = True And curlayer.isFrozen = False Then
                    For Each eHandle As IntPtr In curlayer.CollectionEntities
                        Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(eHandle)
                        Dim selent As Entity = CType(selectedHandle.Target, Entity)
                        If selent.Selected Then
                            selent.MyLineType = RibbonSetup.MainForm.activePage.ActiveLineType
                            selent.regen()
                        End If
                    Next
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' The modal dialog opens centered horizontally on the mouse cursor and 20 px below it. For
    ''' example, a 300-px-wide form at cursor X 500 gets a left edge of 350. If outColor comes back
    ''' Nothing, nothing changes.
    ''' </summary>
    Public Sub ShowColorDialog(ByVal mpos As System.Drawing.Point)
        Dim ccFORM As New ColorForm
        ccFORM.Location = New Point(CInt((System.Windows.Forms.Cursor.Position.X) - Int(ccFORM.Width / 2)), System.Windows.Forms.Cursor.Position.Y + 20)
        ccFORM.ShowDialog()
        If ccFORM.outColor IsNot Nothing Then
            ' Picking index 256 always clears UseTrueColor, so the by-layer choice stays an
            ' indexed color.
            If ccFORM.outColor.Index = 256 Then
                ccFORM.outColor.UseTrueColor = False
                ccFORM.outColor.Index = 256
            End If
            ColorChangeActive = True
            ' clex decides whether the pick is stored in ColorCollection. True colors are always
            ' stored. Indexed colors are stored only above 9, so 0, 256 and 1 to 9 are never
            ' added. For example, index 5 is not added, while index 42 is.
            Dim clex As Boolean = False
            If ccFORM.outColor.UseTrueColor = False Then
                If ccFORM.outColor.Index <> 256 And ccFORM.outColor.Index <> 0 Then
                    If ccFORM.outColor.Index > 9 Then clex = True
                End If
            Else
                clex = True
            End If
            If clex Then
                ' The key is R, G and B joined by CachedString358. A color whose RGB is already
                ' present is therefore not added again, and layercombocolorupdate runs only after
                ' an actual add.
                If RibbonSetup.MainForm.ColorCollection.Contains(ccFORM.outColor.R & StringTable.CachedString358() & ccFORM.outColor.G & StringTable.CachedString358() & ccFORM.outColor.B) = False Then
                    RibbonSetup.MainForm.ColorCollection.Add(ccFORM.outColor, ccFORM.outColor.R & StringTable.CachedString358() & ccFORM.outColor.G & StringTable.CachedString358() & ccFORM.outColor.B)
                    AlnoRen.MainForm.layercombocolorupdate()
                End If
            End If
            ColorChangeActive = False
            ' The active color becomes the dialog's own outColor object, not a copy. Any color
            ' but by-layer (256) and by-block (0) is then marked as a true color.
            RibbonSetup.MainForm.activePage.ActiveColorIndex = ccFORM.outColor
            If ccFORM.outColor.Index <> 256 And ccFORM.outColor.Index <> 0 Then RibbonSetup.MainForm.activePage.ActiveColorIndex.UseTrueColor = True
            Dim ccx As Integer = 0
            For Each ColorIndex As AciColor In RibbonSetup.MainForm.ColorCollection
                ccx += 1
                If ccx > 9 And ColorIndex.R = RibbonSetup.MainForm.activePage.ActiveColorIndex.R And ColorIndex.G = RibbonSetup.MainForm.activePage.ActiveColorIndex.G And ColorIndex.B = RibbonSetup.MainForm.activePage.ActiveColorIndex.B Then
                    Exit For
                End If
            Next
            AlnoRen.MainForm.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' One undo sequence number is taken for the whole call, so every entity moved here is filed
    ''' under it. Selected entities on visible, unfrozen layers are detached from their layer,
    ''' recorded for undo, pointed at curlayertopage, regenerated and appended to that layer's list.
    ''' The lists and views are then refreshed. Any exception is shown in a message box, and moves
    ''' already made stay in place.
    ''' </summary>
    Public Sub MoveSelectedToLayer(ByVal curlayertopage As Layers)
        Try
            RibbonSetup.MainForm.UndoClass.SiraNo += 1
            For Each curlayer As Layers In GeometryHelpers.ActiveDoc1.activePage.LayerCollection.Values
                If curlayer.IsVisible = True And curlayer.isFrozen = False Then
                    ' ToList iterates over a snapshot, because the loop removes from the same
                    ' layer list it is walking.
                    For Each eHandle As IntPtr In curlayer.CollectionEntities.ToList()
                        Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(eHandle)
                        Dim selent As Entity = CType(selectedHandle.Target, Entity)
                        If selent.Selected Then
                            ' Deselecting first matters when curlayertopage is enumerated later in
                            ' the outer loop. Entities already moved there are then no longer
                            ' selected and are not processed again.
                            selent.Selected = False
                            selent._Layer.CollectionEntities.Remove(selent.Handle)
                            ' The undo entry is added after the handle leaves the old list but
                            ' while selent._Layer still refers to the source layer.
                            RibbonSetup.MainForm.UndoClass.Ekle(selent, curlayertopage, New ObjLib.Vector, UndoRedoEvent.EntityLayerChanged, RibbonSetup.MainForm.UndoClass.SiraNo)
                            selent._Layer = curlayertopage
                            selent.regen()
                            ' The same IntPtr moves to the target list, so the GCHandle stays live
                            ' and keeps resolving to the entity.
                            selent._Layer.CollectionEntities.Add(selent.Handle)
                        End If
                    Next
                End If
            Next
            If EditorForm.UndoToolStripButton.Enabled = False Then
                EditorForm.UndoToolStripButton.Enabled = True
            End If
            ' The entity list is refreshed, then the view is repainted, then the background image
            ' is saved, so the saved image already shows the move.
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Each entity's GCHandle is freed and the layer's list is then emptied. Any copy of these
    ''' IntPtrs held elsewhere no longer resolves once freed. If a handle fails partway through, the
    ''' exception goes to a message box and Clear is not reached, so the list keeps every pointer,
    ''' including those just freed.
    ''' </summary>
    Public Sub ClearLayerEntities(ByVal curlayer As Layers)
        Try
            Dim delFreeLayers As New Collection
            For Each eHandle As IntPtr In curlayer.CollectionEntities
                Dim selectedHandle As GCHandle = GCHandle.FromIntPtr(eHandle)
                Dim selent As Entity = CType(selectedHandle.Target, Entity)
                selectedHandle.Free()
            Next
            curlayer.CollectionEntities.Clear()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Updates four toolbar controls through ToolstripLayerLayerUpdateCurrent, using mode 0 for the
    ''' layer combo, 1 for color, 2 for line weight and 3 for line type. The values come from ent
    ''' when one is given, and otherwise from the active page's settings. Nothing is updated when
    ''' curlayer is Nothing.
    ''' </summary>
    Public Sub RefreshLayerToolbar(ByVal curlayer As Layers, ByVal ent As Entity)

        If curlayer IsNot Nothing Then
            AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolLayerLayerCombo, 0, curlayer, Nothing, Nothing, Nothing)
            Dim F_layerColor As System.Drawing.Color = Nothing
            If ent IsNot Nothing Then

                ' A true color or an ordinary index gives the entity's RGB fully opaque. By-layer
                ' (256) and by-block (0) both carry the layer's RGB and differ only in alpha, 3
                ' against 4. For example, a red layer with a by-layer entity gives ARGB 3, 255, 0,
                ' 0.
                If ent._Color.UseTrueColor = True Then
                    F_layerColor = Drawing.Color.FromArgb(255, ent.Color.R, ent.Color.G, ent.Color.B)
                Else
                    If ent._Color.Index = 256 Then
                        F_layerColor = Drawing.Color.FromArgb(3, curlayer.color.R, curlayer.color.G, curlayer.color.B)
                    ElseIf ent._Color.Index = 0 Then
                        F_layerColor = Drawing.Color.FromArgb(4, curlayer.color.R, curlayer.color.G, curlayer.color.B)
                    Else
                        F_layerColor = Drawing.Color.FromArgb(255, ent.Color.R, ent.Color.G, ent.Color.B)
                    End If
                End If
            Else
                ' With no entity, the same rule is applied to the page's active color.
                If RibbonSetup.MainForm.activePage.ActiveColorIndex.UseTrueColor = True Then
                    F_layerColor = Drawing.Color.FromArgb(255, RibbonSetup.MainForm.activePage.ActiveColorIndex.R, RibbonSetup.MainForm.activePage.ActiveColorIndex.G, RibbonSetup.MainForm.activePage.ActiveColorIndex.B)
                Else
                    If RibbonSetup.MainForm.activePage.ActiveColorIndex.Index = 256 Then
                        F_layerColor = Drawing.Color.FromArgb(3, curlayer.color.R, curlayer.color.G, curlayer.color.B)
                    ElseIf RibbonSetup.MainForm.activePage.ActiveColorIndex.Index = 0 Then
                        F_layerColor = Drawing.Color.FromArgb(4, curlayer.color.R, curlayer.color.G, curlayer.color.B)
                    Else
                        F_layerColor = Drawing.Color.FromArgb(255, RibbonSetup.MainForm.activePage.ActiveColorIndex.R, RibbonSetup.MainForm.activePage.ActiveColorIndex.G, RibbonSetup.MainForm.activePage.ActiveColorIndex.B)
                    End If
                End If
            End If
            AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolStripPropColor, 1, Nothing, F_layerColor, Nothing, Nothing)
            If ent IsNot Nothing Then
                ' With an entity, its own weight is passed along with the layer. Without one, the
                ' page's active weight is passed with no layer.
                AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolStripPropLWeight, 2, curlayer, Nothing, ent._LineWeight, Nothing)
            Else
                AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolStripPropLWeight, 2, Nothing, Nothing, RibbonSetup.MainForm.activePage.ActiveLineWeight, Nothing)
            End If

            If ent IsNot Nothing Then
                ' The line type follows the same split: the entity's MyLineType with the layer, or
                ' the page's ActiveLineType alone.
                AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolStripPropLType, 3, curlayer, Nothing, Nothing, ent.MyLineType)
            Else
                AlnoRen.MainForm.ToolstripLayerLayerUpdateCurrent(AlnoRen.MainForm.ToolStripPropLType, 3, Nothing, Nothing, Nothing, RibbonSetup.MainForm.activePage.ActiveLineType)
            End If
        End If
    End Sub
End Module
End Namespace
