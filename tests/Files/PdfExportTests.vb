Imports System.Text.RegularExpressions
Imports ObjLib
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.Content
Imports PdfSharp.Pdf.Content.Objects
Imports PdfSharp.Pdf.IO

Namespace Files
    ''' <summary>
    ''' PDF export (dorneto). The App's PDF button (RunPdfExport) refuses in demo mode; past that check it loads the
    ''' plug-in from its folder by its holder names (CachedString1418/1419) and calls ShowForm, whose page dialog needs a
    ''' printer (none under the test host). The export test loads the plug-in the same way, sets what ShowForm and the
    ''' dialog set on OK (the document, an A4 portrait page in points, the view's extents, fit to paper, the file name)
    ''' and calls FileSavePdf as ShowForm does; the page's paths and texts are read back in drawing units.
    ''' </summary>
    <Collection("App")>
    Public Class PdfExportTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        Private Shared Function Ops(ByVal seq As CSequence) As IEnumerable(Of COperator)
            Return seq.OfType(Of COperator)().Concat(seq.OfType(Of CSequence)().SelectMany(AddressOf Ops))
        End Function

        Private Shared Function Num(ByVal o As CObject) As Double
            Return If(TypeOf o Is CReal, CType(o, CReal).Value, CType(o, CInteger).Value)
        End Function

        ''' <summary>The texts shown (Tj), their glyph numbers read through the fonts' ToUnicode ranges.</summary>
        Private Shared Function Texts(ByVal pdf As PdfDocument, ByVal ops As IEnumerable(Of COperator)) As List(Of String)
            Dim map As New Dictionary(Of Integer, Char)
            For Each d In pdf.Internals.GetAllObjects().OfType(Of PdfDictionary)().Where(Function(x) x.Stream IsNot Nothing)
                Dim cmap As String = Text.Encoding.ASCII.GetString(d.Stream.UnfilteredValue)
                If Not cmap.Contains("beginbfrange") Then Continue For
                For Each m As Match In Regex.Matches(cmap, "<(\w+)><(\w+)><(\w+)>")
                    Dim a = Convert.ToInt32(m.Groups(1).Value, 16), b = Convert.ToInt32(m.Groups(2).Value, 16), c = Convert.ToInt32(m.Groups(3).Value, 16)
                    For g As Integer = a To b : map(g) = ChrW(c + g - a) : Next
                Next
            Next
            Return ops.Where(Function(o) o.OpCode.Name = "Tj").Select(Function(o)
                                                                         Dim s As String = CType(o.Operands(0), CString).Value
                                                                         Return New String(Enumerable.Range(0, s.Length \ 2).Select(Function(i) map(AscW(s(2 * i)) * 256 + AscW(s(2 * i + 1)))).ToArray())
                                                                     End Function).ToList()
        End Function

        <Fact> Public Sub Drawing_ExportedToPdf_PageHoldsItsPathsAndTexts()
            Dim doc = A.NewDrawing()
            A.Run(Sub() DrawSample(doc, True))
            Dim pdf As PdfDocument = PdfReader.Open(ExportFile(doc), PdfDocumentOpenMode.Import)
            Dim page = Ops(ContentReader.ReadContent(pdf.Pages(0))).ToList()
            ' Straight segments of the page (m then l ...), in millimetres of the page's content stream.
            Dim segs As New List(Of Vector())
            Dim cur As Vector
            For Each o In page.Where(Function(x) x.OpCode.Name = "m" OrElse x.OpCode.Name = "l")
                Dim p As New Vector(Num(o.Operands(0)), Num(o.Operands(1)), 0)
                If o.OpCode.Name = "l" Then segs.Add({cur, p})
                cur = p
            Next
            ' Fitted to the paper, the extents' width (0 to 100) spans the page's 595 points: the line from (0,0) to
            ' (100,50) runs across the page and gives where y = 0 lies; the rest is read back in drawing units.
            Dim s As Double = 595 / 72 * 25.4 / 100
            Dim line = segs.Single(Function(g) Math.Abs(g(0).X) < 0.01 AndAlso Math.Abs(g(1).X - 100 * s) < 0.01 AndAlso Math.Abs(g(1).Y - g(0).Y - 50 * s) < 0.01)
            Dim ds = segs.Select(Function(g) g.Select(Function(v) New Vector(v.X / s, (v.Y - line(0).Y) / s, 0)).ToArray()).ToList()
            Dim near = Function(v As Vector, x As Double, y As Double) Math.Abs(v.X - x) < 0.01 AndAlso Math.Abs(v.Y - y) < 0.01
            Dim has = Function(x1 As Double, y1 As Double, x2 As Double, y2 As Double) ds.Any(Function(g) near(g(0), x1, y1) AndAlso near(g(1), x2, y2))
            Dim onCircle = Function(cx As Double, cy As Double, r As Double) ds.SelectMany(Function(g) g).Where(Function(v) Math.Abs(Math.Sqrt((v.X - cx) ^ 2 + (v.Y - cy) ^ 2) - r) < 0.01).ToList()
            ' Circle (50,30) r 12.5 all round; arc (20,40) r 8 from 0 to 90 degrees only.
            Dim circle = onCircle(50, 30, 12.5)
            Assert.True(circle.Count > 20)
            Assert.Equal(4, circle.Select(Function(v) (Math.Sign(Math.Round(v.X - 50, 3)) >= 0, Math.Sign(Math.Round(v.Y - 30, 3)) >= 0)).Distinct().Count())
            Dim arc = onCircle(20, 40, 8)
            Assert.True(arc.Count > 5 AndAlso arc.All(Function(v) v.X > 19.99 AndAlso v.Y > 39.99))
            Assert.True(arc.Any(Function(v) near(v, 28, 40)) AndAlso arc.Any(Function(v) near(v, 20, 48)))
            ' Closed polyline (60,5)-(80,25); the ANSI31 hatch inside it as 45-degree lines; the dimension line at y -10.
            Assert.True(has(60, 5, 80, 5) AndAlso has(80, 5, 80, 25) AndAlso has(80, 25, 60, 25) AndAlso has(60, 25, 60, 5))
            Dim inside = Function(v As Vector) v.X > 59.99 AndAlso v.X < 80.01 AndAlso v.Y > 4.99 AndAlso v.Y < 25.01
            Assert.True(ds.Where(Function(g) inside(g(0)) AndAlso inside(g(1)) AndAlso Math.Abs((g(1).X - g(0).X) - (g(1).Y - g(0).Y)) < 0.01 AndAlso g(1).X - g(0).X > 1).Count() >= 5)
            Assert.True(has(0, -10, 50, -10) AndAlso has(100, -10, 50, -10))
            ' The text and the dimension's measured value, in the fonts embedded for them.
            Assert.Equal({"Sample text", "100"}, Texts(pdf, page).Select(Function(t) t.Trim()))
        End Sub

        ''' <summary>The export as ShowForm runs it when the dialog closes on an A4 portrait page fitted to the display's extents;
        ''' the file it wrote.</summary>
        Private Function ExportFile(ByVal doc As AlnoRen.Form1) As String
            Dim path As String = TempFile("drawing.pdf")
            A.Run(Sub()
                      Dim pdfType As Type = Reflection.Assembly.LoadFrom(AppFolder & Str("CachedString1418")).GetType(Str("CachedString1419"))
                      Activator.CreateInstance(pdfType)
                      Dim setting = Sub(name As String, value As Object) pdfType.GetField(name, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, value)
                      setting("Document1", doc) : setting("filename1", path)
                      setting("PageSizeWidth", 595.0) : setting("PageSizeHeight", 842.0) : setting("PageOri", 0)
                      setting("ExtentMode", 0) : setting("scaleFixtoPaper", True)
                      pdfType.GetMethod("FileSavePdf").Invoke(Nothing, Nothing)
                  End Sub)
            Return path
        End Function

        ''' <summary>The page's straight segments of that export, in millimetres.</summary>
        Private Function Export(ByVal doc As AlnoRen.Form1) As List(Of Vector())
            Dim segs As New List(Of Vector()), cur As Vector
            For Each o In Ops(ContentReader.ReadContent(PdfReader.Open(ExportFile(doc), PdfDocumentOpenMode.Import).Pages(0))).Where(Function(x) x.OpCode.Name = "m" OrElse x.OpCode.Name = "l")
                Dim p As New Vector(Num(o.Operands(0)), Num(o.Operands(1)), 0)
                If o.OpCode.Name = "l" Then segs.Add({cur, p})
                cur = p
            Next
            Return segs
        End Function

        ''' <summary>A portrait page fitted to a drawing 100 wide shows it 141 high: the line 130 above the first is drawn too.</summary>
        <Fact> Public Sub PortraitPage_LineInItsUpperPart_IsDrawn()
            Dim doc = A.NewDrawing()
            A.Lines(0, 0, 100, 10, 0, 130, 100, 140)
            Dim s As Double = 595 / 72 * 25.4 / 100
            Assert.Equal(2, Export(doc).Where(Function(g) Math.Abs(Math.Abs(g(1).X - g(0).X) - 100 * s) < 0.01).Count())
        End Sub

        ''' <summary>A closed square multiline is drawn back to its start and nowhere else: no line out to the drawing's origin.</summary>
        <Fact> Public Sub ClosedMultiline_DrawsNoLineToTheOrigin()
            Dim doc = A.NewDrawing()
            A.Run(Sub()
                      Dim p = doc.activePage, pts(3) As PolylineVertex
                      For i As Integer = 0 To 3 : pts(i).Location = New Vector(If(i = 1 OrElse i = 2, 80, 60), If(i < 2, 5, 25), 0) : Next
                      doc.CizimNesnesiEkleGonder(New MultiLine(13, Class1.GetGlID, pts, True, p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, False, p.ActiveLineType, p.ActiveLineWeight))
                  End Sub)
            Dim all = Export(doc).SelectMany(Function(g) g).ToList()
            Assert.Equal(all.Max(Function(v) v.X) - all.Min(Function(v) v.X), all.Max(Function(v) v.Y) - all.Min(Function(v) v.Y), 2)
        End Sub

        ''' <summary>The PDF button of the output toolbar, in demo mode: the notice, and the plug-in is not loaded.</summary>
        <Fact> Public Sub PdfButton_InDemoMode_RefusedBeforeThePlugInLoads()
            Dim msgs As List(Of String) = Nothing
            Dim button = CType(A.Main.GetType().GetProperty("ToolStripButton19", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(A.Main), ToolStripButton)
            A.Run(Sub() msgs = Answer(AddressOf button.PerformClick, AddressOf Dismiss))
            Assert.True(A.Main.demomode)
            Assert.Single(msgs)
            Assert.Null(A.Main.ActivePDFObj)
        End Sub
    End Class
End Namespace
