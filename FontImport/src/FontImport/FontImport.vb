Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports ObjLib

Namespace FontImport
''' <summary>
''' Text styles of the drawing given to FontImportClass.ObjeAta (Glyphs.FontFactory.ActiveDocument, an AlnoRen.Form1
''' reached late-bound: TextStyles by name, CurrentTextStyle): list, new, delete, set current, edit and apply, apply
''' to the selected texts, a preview drawn with the style's own glyphs, and installing a TrueType font file as a
''' drawing font (Class1.FontCollections, saved in the program's Font folder, where the App's FontLoader reads it at start).
''' </summary>
Public Class FontImport
    Private Const FontsFolder As String = "\Font\"
    Private Const FontFileExtension As String = ".gfon"
    Private Const PreviewText As String = "AaBbCc 123"
    ''' <summary>
    ''' Set while ListStyles_SelectedIndexChanged copies a style into the controls, so
    ''' Setting_Changed skips a repaint for each control it touches; that handler repaints the
    ''' preview once at the end instead.
    ''' </summary>
    Private loading As Boolean

    ''' <summary>
    ''' Read again on every access, so each use reaches whatever Glyphs.FontFactory.ActiveDocument
    ''' holds at that moment; its members are resolved late-bound.
    ''' </summary>
    Private ReadOnly Property Document As Object
        Get
            Return Glyphs.FontFactory.ActiveDocument
        End Get
    End Property

    ''' <summary>
    ''' The style is looked up by the list item's text, and the result is Nothing when no item is
    ''' selected.
    ''' </summary>
    Private ReadOnly Property SelectedStyle As TextStylesInfo
        Get
            If ListStyles.SelectedItem Is Nothing Then Return Nothing
            Return CType(Document.TextStyles(CStr(ListStyles.SelectedItem)), TextStylesInfo)
        End Get
    End Property

    ''' <summary>
    ''' Fonts are filled before styles, because selecting a style sets ComboFont.SelectedItem to its
    ''' font name, which can only match once the combo holds the names.
    ''' </summary>
    Private Sub FontImport_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        FillFonts()
        FillStyles(CStr(Document.CurrentTextStyle))
    End Sub

    Private Sub FillFonts()
        ComboFont.Items.Clear()
        For Each f As FontConnectionInfo In Class1.FontCollections
            ComboFont.Items.Add(f.FontName)
        Next
    End Sub

    ''' <summary>
    ''' If selectName is not in the rebuilt list, for example after a delete, the first style is
    ''' selected instead; changing the selection raises ListStyles_SelectedIndexChanged, which loads
    ''' the controls.
    ''' </summary>
    Private Sub FillStyles(ByVal selectName As String)
        ListStyles.Items.Clear()
        For Each name As String In Document.TextStyles.Keys
            ListStyles.Items.Add(name)
        Next
        LabelCurrent.Text = "Current style: " & CStr(Document.CurrentTextStyle)
        ListStyles.SelectedItem = selectName
        If ListStyles.SelectedIndex < 0 AndAlso ListStyles.Items.Count > 0 Then ListStyles.SelectedIndex = 0
    End Sub

    Private Sub ListStyles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListStyles.SelectedIndexChanged
        Dim ts As TextStylesInfo = SelectedStyle
        If ts Is Nothing Then Return
        loading = True
        ComboFont.SelectedItem = ts.FontName
        ' Values are clamped to each control's range before assignment, since a NumericUpDown
        ' rejects values outside it. Example: a FontSize of 500 with a maximum of 100 shows 100.
        NumericHeight.Value = CDec(Math.Min(Math.Max(ts.FontSize, 0), NumericHeight.Maximum))
        ' A width factor of 0 is shown as 1; any other factor is clamped like the height.
        NumericWidth.Value = CDec(If(ts.widthFactor = 0, 1, Math.Min(Math.Max(ts.widthFactor, NumericWidth.Minimum), NumericWidth.Maximum)))
        NumericOblique.Value = CDec(Math.Min(Math.Max(ts.obliqueAngle, NumericOblique.Minimum), NumericOblique.Maximum))
        ' Bold and italic are separate bits of the style's FontStyle and are tested one at a time.
        CheckBold.Checked = (ts.FontStyle And FontStyle.Bold) <> 0
        CheckItalic.Checked = (ts.FontStyle And FontStyle.Italic) <> 0
        CheckUnderline.Checked = ts.isUnderline
        CheckStrikeout.Checked = ts.isStrikeout
        CheckUpsideDown.Checked = ts.isUpsideDown
        CheckBackwards.Checked = ts.isBackward
        loading = False
        PanelPreview.Invalidate()
    End Sub

    ''' <summary>
    ''' Only the preview reacts to these controls; the style itself changes only when StoreSettings
    ''' runs from New or Apply.
    ''' </summary>
    Private Sub Setting_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles ComboFont.SelectedIndexChanged, NumericWidth.ValueChanged, NumericOblique.ValueChanged, CheckBold.CheckedChanged, CheckItalic.CheckedChanged, CheckUnderline.CheckedChanged, CheckStrikeout.CheckedChanged, CheckUpsideDown.CheckedChanged, CheckBackwards.CheckedChanged
        If Not loading Then PanelPreview.Invalidate()
    End Sub

    ''' <summary>Writes the settings of the dialog into a style.</summary>
    Private Sub StoreSettings(ByVal ts As TextStylesInfo)
        ' With no font chosen, the style keeps its previous font name and font object; otherwise
        ' the font object is fetched from Class1.FontCollections by that name.
        If ComboFont.SelectedItem IsNot Nothing Then
            ts.FontName = CStr(ComboFont.SelectedItem)
            ts.AlnoRenFont = CType(Class1.FontCollections(ts.FontName), FontConnectionInfo)
        End If
        ts.FontSize = NumericHeight.Value
        ts.widthFactor = NumericWidth.Value
        ts.obliqueAngle = NumericOblique.Value
        ' Regular is the zero value, so an unchecked box adds nothing; with both boxes checked the
        ' result is Bold Or Italic.
        ts.FontStyle = If(CheckBold.Checked, FontStyle.Bold, FontStyle.Regular) Or If(CheckItalic.Checked, FontStyle.Italic, FontStyle.Regular)
        ts.isUnderline = CheckUnderline.Checked
        ts.isStrikeout = CheckStrikeout.Checked
        ts.isUpsideDown = CheckUpsideDown.Checked
        ts.isBackward = CheckBackwards.Checked
    End Sub

    Private Sub ButtonNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNew.Click
        ' A blank name does nothing, and a name already in TextStyles only raises a warning, so
        ' the existing style is never replaced.
        Dim name As String = Trim(TextNewName.Text)
        If name = "" Then Return
        If Document.TextStyles.ContainsKey(name) Then
            MsgBox("A text style named " & name & " exists already.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        Dim ts As New TextStylesInfo With {.Name = name}
        StoreSettings(ts)
        Document.TextStyles.Add(name, ts)
        TextNewName.Text = ""
        FillStyles(name)
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDelete.Click
        Dim ts As TextStylesInfo = SelectedStyle
        If ts Is Nothing Then Return
        ' Deletion is refused for the current style and for any style still referenced by a text
        ' on the active page.
        If ts.Name = CStr(Document.CurrentTextStyle) Then
            MsgBox("The current text style cannot be deleted.", MsgBoxStyle.Exclamation, Text)
        ElseIf TextsUsing(ts).Count > 0 Then
            MsgBox("Texts of the drawing use the style " & ts.Name & ".", MsgBoxStyle.Exclamation, Text)
        Else
            Document.TextStyles.Remove(ts.Name)
            FillStyles(CStr(Document.CurrentTextStyle))
        End If
    End Sub

    ''' <summary>
    ''' Only the style name is stored on the document; the label is then read back from the
    ''' document.
    ''' </summary>
    Private Sub ButtonSetCurrent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSetCurrent.Click
        If ListStyles.SelectedItem Is Nothing Then Return
        Document.CurrentTextStyle = CStr(ListStyles.SelectedItem)
        LabelCurrent.Text = "Current style: " & CStr(Document.CurrentTextStyle)
    End Sub

    ''' <summary>Stores the settings in the selected style and redraws every text that uses it.</summary>
    Private Sub ButtonApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonApply.Click
        Dim ts As TextStylesInfo = SelectedStyle
        If ts Is Nothing Then Return
        ' TextsUsing matches by reference, so the texts share this very object and see the new
        ' settings once regen rebuilds each of them; the document is then refreshed, repainted and
        ' its background image saved.
        StoreSettings(ts)
        For Each t As TextObj In TextsUsing(ts)
            t.regen()
        Next
        Document.CizimListUpdate(0)
        Document.glControlPaint()
        Document.savebackgroundimage()
    End Sub

    ''' <summary>Gives the selected texts of the drawing the selected style.</summary>
    Private Sub ButtonApplySelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonApplySelected.Click
        If ListStyles.SelectedItem Is Nothing Then Return
        ' The document does the work; this dialog passes only the selected style's name.
        Document.SecilenTextStyleUpdate(CStr(ListStyles.SelectedItem))
    End Sub

    ''' <summary>
    ''' Only layers of the active page are searched. Each entry is a GCHandle pointer resolved to
    ''' its object; anything that is not a TextObj is skipped by TryCast, and a different style
    ''' object with the same name is not matched.
    ''' </summary>
    Private Function TextsUsing(ByVal ts As TextStylesInfo) As List(Of TextObj)
        Dim texts As New List(Of TextObj)
        For Each layer As Layers In Document.activePage.LayerCollection.Values
            For Each p As IntPtr In layer.CollectionEntities
                Dim t As TextObj = TryCast(GCHandle.FromIntPtr(p).Target, TextObj)
                If t IsNot Nothing AndAlso t.TextStyle Is ts Then texts.Add(t)
            Next
        Next
        Return texts
    End Function

    ''' <summary>The sample text with the dialog's settings, drawn from the chosen font's glyphs as TextObj draws them.</summary>
    Private Sub PanelPreview_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PanelPreview.Paint
        ' With no font selected the panel stays blank.
        If ComboFont.SelectedItem Is Nothing Then Return
        Dim font As FontConnectionInfo = CType(Class1.FontCollections(CStr(ComboFont.SelectedItem)), FontConnectionInfo)
        Dim prefix As String = ada.adp.BF()
        ' Both boxes are tested first, since the single-box branches would otherwise take the
        ' bold-and-italic case.
        If CheckBold.Checked And CheckItalic.Checked Then
            prefix = ada.adp.XX()
        ElseIf CheckBold.Checked Then
            prefix = ada.adp.CP()
        ElseIf CheckItalic.Checked Then
            prefix = ada.adp.Xw()
        End If
        ' The glyph size is a third of the panel height, and width accumulates the pen position in
        ' pixels.
        Dim size As Single = PanelPreview.Height / 3
        Dim width As Double = 0
        Dim placed As New List(Of Fonts)
        For Each c As Char In PreviewText
            ' Each glyph is keyed by the prefix, ada.adp.xa() and the character code; for "A" the
            ' code part is 65.
            Dim key As String = prefix & ada.adp.xa() & CStr(Asc(c))
            ' Spaces and characters without a glyph only advance by 0.4 times the size; with a
            ' size of 30 that is 12 pixels.
            If c = " "c OrElse font.Fontlar Is Nothing OrElse Not font.Fontlar.Contains(key) Then
                width += 0.4 * size
                Continue For
            End If
            Dim glyph As Fonts = CType(font.Fontlar(key), Fonts)
            ' The glyph object from the font's collection is positioned and slanted directly, not
            ' a copy.
            glyph.x = width : glyph.y = 0 : glyph.z = 0
            glyph.ObliqAngle = NumericOblique.Value
            placed.Add(glyph)
            width += glyph.BBoxGen.X * size
        Next
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Backwards mirrors horizontally through a negative width factor, and upside down mirrors
        ' vertically.
        Dim wf As Single = NumericWidth.Value * If(CheckBackwards.Checked, -1, 1)
        Dim up As Single = If(CheckUpsideDown.Checked, -1, 1)
        ' When mirrored, the origin moves right by the scaled text width so the text stays in the
        ' panel; a width of 200 with factor -1 shifts it to 208. The baseline sits half a size
        ' below the middle, or above it when flipped.
        g.TranslateTransform(8 + If(wf < 0, CSng(width) * -wf, 0), PanelPreview.Height / 2 + size / 2 * up)
        g.ScaleTransform(wf, up)
        Using pen As New Pen(Color.Black, 1.5F)
            For Each glyph As Fonts In placed
                glyph.DrawPrint(0, size, size, New Vector(1, 1, 0), New Vector(0, 0, 0), g, pen)
            Next
            ' Both lines are drawn after the transforms, so they mirror with the text: underline
            ' 0.15 size below the baseline, strikeout 0.35 above.
            If CheckUnderline.Checked Then g.DrawLine(pen, 0, 0.15F * size, CSng(width), 0.15F * size)
            If CheckStrikeout.Checked Then g.DrawLine(pen, 0, -0.35F * size, CSng(width), -0.35F * size)
        End Using
    End Sub

    ''' <summary>
    ''' Makes a drawing font of a TrueType file as the program keeps its fonts: the outlines of characters 33 to 255,
    ''' in em units times 1.4 with the baseline at 0, under the prefixes of the regular, bold, italic and bold italic
    ''' styles (the italic ones slanted, the bold ones as the file draws them), saved in the program's Fonts folder,
    ''' where the program loads its fonts at start, and added to Class1.FontCollections.
    ''' </summary>
    Private Sub ButtonInstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonInstall.Click
        If OpenFontDialog.ShowDialog(Me) <> DialogResult.OK Then Return
        Dim ttf As New Glyphs.TrueTypeFile(OpenFontDialog.FileName)
        If Not ttf.HasOutlines Then
            MsgBox("The file holds no TrueType outlines.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        Dim files As New PrivateFontCollection()
        files.AddFontFile(OpenFontDialog.FileName)
        ' The name comes from the file's first font family, and an installed name is refused
        ' before any glyph work.
        Dim name As String = files.Families(0).Name
        If Class1.FontCollections.Contains(name) Then
            MsgBox("The font " & name & " is installed already.", MsgBoxStyle.Exclamation, Text)
            Return
        End If
        ' IsReady stays False while the shared GlyphPath is reused for every glyph, and is set
        ' back only after the font is saved and registered.
        Glyphs.FontFactory.IsReady = False
        Glyphs.FontFactory.GlyphPath = New GraphicsPath()
        Dim em As Single = ttf.UnitsPerEm
        ' Metrics are scaled to an em of 1.4. Example: UnitsPerEm 2048, Ascender 1536, Descender
        ' -512, LineGap 0 give ascent 0.75, CellAscent 1.05, CellDescent 0.35 and line spacing
        ' 1.4.
        Dim ascent As Single = ttf.Ascender / em
        Dim mf As New FontConnectionInfo With {.FontName = name, .Fontlar = New Collection, .EmHeight = 1.4, .CellAscent = ascent * 1.4,
            .CellDescent = -ttf.Descender / em * 1.4, .FontLineSpacing = (ttf.Ascender - ttf.Descender + ttf.LineGap) / em * 1.4}
        Dim prefixes() As String = {ada.adp.BF(), ada.adp.CP(), ada.adp.Xw(), ada.adp.XX()}
        ' One pass per prefix; passes 2 and 3 get a slant of 0.2.
        For s As Integer = 0 To 3
            ' harfOku takes points as GDI+ lays a 1 em string out (y down, the baseline at the ascent, x from 0.25).
            Dim slant As Single = If(s >= 2, 0.2F, 0)
            ' Maps x to x/em + slant·y/em + 0.25 and y to ascent − y/em. Example: em 2048, slant
            ' 0.2, ascent 0.75, point (1024, 1024) gives (0.85, 0.25).
            Using toEm As New Matrix(1 / em, 0, slant / em, -1 / em, 0.25F, ascent)
                For code As Integer = 33 To 255
                    ' Glyph index 0 means the file has no glyph for that code, and an empty
                    ' outline is skipped as well.
                    Dim g As Integer = ttf.GlyphIndex(AscW(Chr(code)))
                    If g = 0 Then Continue For
                    Glyphs.FontFactory.GlyphPath.Reset()
                    ttf.AddGlyph(Glyphs.FontFactory.GlyphPath, g, 0, 0)
                    If Glyphs.FontFactory.GlyphPath.PointCount = 0 Then Continue For
                    Glyphs.FontFactory.GlyphPath.Transform(toEm)
                    YeniFontimportClass.harfOku(code, prefixes(s), ttf.Advance(g) / em, ascent, 0, mf.Fontlar, False, Glyphs.FontFactory.GlyphPath, s = 2)
                Next
            End Using
            ' Each style pass adds 25 percent, and DoEvents lets the label repaint while the loop
            ' runs.
            LabelProgress.Text = ((s + 1) * 25) & " %"
            Application.DoEvents()
        Next
        ' CreateDirectory does nothing if the folder exists, and FileMode.Create overwrites a file
        ' of the same name.
        IO.Directory.CreateDirectory(Application.StartupPath & FontsFolder)
        Using fs As New IO.FileStream(Application.StartupPath & FontsFolder & name & FontFileExtension, IO.FileMode.Create)
            Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(fs, mf)
        End Using
        ' The font is keyed by its name, matching the Contains check above and the lookups by
        ' combo item.
        Class1.FontCollections.Add(mf, mf.FontName)
        Glyphs.FontFactory.IsReady = True
        FillFonts()
        ComboFont.SelectedItem = mf.FontName
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub
End Class
End Namespace
