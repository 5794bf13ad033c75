Imports ObjLib

Namespace Files
    ''' <summary>
    ''' The native drawing file (.enh). Saving is blocked in demo mode, which the App is in without a
    ''' licence: MainForm.saveFile stops at its check, and the drawing is written behind it with SaveFileClass1.SaveFile
    ''' as saveFile calls it. It is opened by File > Open, its dialog answered with the file's name.
    ''' </summary>
    <Collection("App")>
    Public Class NativeFileTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        ''' <summary>On the App's thread: a new drawing with a layer "Walls" (colour 1) made current and the sample on it.</summary>
        Private Function Drawing(ByVal path As String) As AlnoRen.Form1
            AppFixture.CallApp("App.DrawingCommands2", "CreateNewDrawing", "")
            Dim doc As AlnoRen.Form1 = A.Doc
            Dim walls As New Layers("Walls", New AciColor(1), False, False, True, doc.activePage.ActiveLineType, LineWeight.Default, True)
            doc.activePage.LayerCollection.Add(walls.Name, walls)
            doc.activePage.ActiveLayerIndex = walls
            DrawSample(doc, False)
            doc.FileName = path
            Return doc
        End Function

        <Fact> Public Sub SavedThenOpened_SameGeometryAndLayers()
            Dim path As String = TempFile("drawing.enh")
            Dim doc As AlnoRen.Form1 = Nothing, back As AlnoRen.Form1 = Nothing, n As Integer = A.Errors.Count
            A.Run(Sub()
                      doc = Drawing(path)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      Assert.Single(Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      back = A.Doc
                  End Sub)
            Assert.Equal(n, A.Errors.Count)
            Assert.NotSame(doc, back)
            Assert.Equal(path, back.ProjeAdi)
            Assert.Equal(5, Sigs(back).Count)
            Assert.Equal(Sigs(doc), Sigs(back))
            Assert.Equal({"0", "Walls"}, back.activePage.LayerCollection.Keys.OrderBy(Function(k) k))
            Assert.Equal(1, back.activePage.LayerCollection("Walls").color.Index)
            Assert.Equal(doc.TextStyles.Keys, back.TextStyles.Keys)
            Assert.Equal(doc.TextStyles.Values.Single().FontName, back.TextStyles.Values.Single().FontName)
        End Sub

        ''' <summary>File > Open on a drawing file cut short: the open fails reading its header (the error goes on to the
        ''' caller), and the file is let go and the wait cursor cleared.</summary>
        <Fact> Public Sub Open_FileCutShort_FileLetGoAndCursorCleared()
            Dim path As String = TempFile("cut.enh")
            Dim wait As Boolean
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      IO.File.WriteAllBytes(path, IO.File.ReadAllBytes(path).Take(40).ToArray())
                      Record.Exception(Sub() Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      wait = Application.UseWaitCursor
                  End Sub)
            Assert.False(wait)
            IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        End Sub

        ''' <summary>A save that fails partway (a layer without a line type stops the layer section) shows its error and
        ''' lets the file go.</summary>
        <Fact> Public Sub Save_FailsPartway_FileLetGo()
            Dim path As String = TempFile("failed.enh")
            Dim shown As List(Of String) = Nothing
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      doc.activePage.LayerCollection.Add("Bad", New Layers("Bad", New AciColor(2), False, False, True, Nothing, LineWeight.Default, True))
                      shown = Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss)
                      doc.activePage.LayerCollection.Remove("Bad")
                  End Sub)
            Assert.Single(shown)
            IO.File.Open(path, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        End Sub

        ''' <summary>A drawing with a hatch (its boundary segments), a linear dimension (its style and points) and a
        ''' multiline (its style and points) is saved without an error and opened back with all three.</summary>
        <Fact> Public Sub SavedThenOpened_HatchDimensionAndMultiline()
            Dim path As String = TempFile("hatch.enh")
            Dim doc As AlnoRen.Form1 = Nothing, back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      doc = Drawing(path)
                      DrawSample(doc, True)
                      Dim v(2) As PolylineVertex
                      For i As Integer = 0 To 2 : v(i).Location = New Vector(10 * i, 5 * (i Mod 2), 0) : Next
                      AppFixture.CallApp("App.DrawingCommands", "AddEntity", New MultiLine(13, Class1.GetGlID, v, False, doc.activePage.ActiveLayerIndex, New AciColor(256), False, doc.activePage.ActiveLineType, LineWeight.ByLayer))
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      Assert.Single(Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      back = A.Doc
                  End Sub)
            Assert.Equal(Sigs(doc), Sigs(back))
            Assert.Equal(4, Ents(back).OfType(Of Hatch)().Single().Segments.Count)
            Dim d As DimentionLinear = Ents(back).OfType(Of DimentionLinear)().Single()
            Assert.Equal({0, 0, 100, 0}, {d.firstreferencepoint.X, d.firstreferencepoint.Y, d.secondreferencepoint.X, d.secondreferencepoint.Y})
            Assert.Equal(doc.CurrentDimStyle.name, d.MyDimStyle.name)
            Dim m As MultiLine = Ents(back).OfType(Of MultiLine)().Single()
            Assert.Equal({0, 0, 10, 5, 20, 0}, m.Points.SelectMany(Function(p) {p.Location.X, p.Location.Y}))
            Assert.Equal(Ents(doc).OfType(Of MultiLine)().Single().mlStyle.Name, m.mlStyle.Name)
        End Sub

        ''' <summary>A drawing with an attribute definition is opened back whole (the sections after the definitions too),
        ''' and a text that carries the definition's name (a block attribute's tag) keeps it.</summary>
        <Fact> Public Sub SavedThenOpened_AttributeTextKeepsItsName()
            Dim path As String = TempFile("attribute.enh")
            Dim doc As AlnoRen.Form1 = Nothing, back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      doc = Drawing(path)
                      doc.GetAttribute().Add(New AttributeStructure With {.Name = "TAG", .DefaultValue = "1", .Promt = "Number", .TextStyle = doc.TextStyles.Values.First()}, "TAG")
                      Ents(doc).OfType(Of TextObj)().Single().AttributeName = "TAG"
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      Assert.Single(Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      back = A.Doc
                  End Sub)
            Assert.Equal(Sigs(doc), Sigs(back))
            Assert.Equal("TAG", Ents(back).OfType(Of TextObj)().Single().AttributeName)
        End Sub

        ''' <summary>An insert of a block (a line) is opened back as an insert of that block.</summary>
        <Fact> Public Sub SavedThenOpened_BlockInsert()
            Dim path As String = TempFile("insert.enh")
            Dim doc As AlnoRen.Form1 = Nothing, back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      doc = Drawing(path)
                      Dim p = doc.activePage
                      Dim blk As New Block With {.Name = "B1", .ID = Class1.GetGlID, .Scale = New Vector(1, 1, 1)}
                      blk.AddEntity(New Line(New Vector(0, 0, 0), New Vector(5, 0, 0), 1, 0, p.ActiveLayerIndex, p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight), blk.Origin)
                      blk.Draw()
                      doc.BlokCollection.Add(blk, blk.Name)
                      AppFixture.CallApp("App.DrawingCommands", "AddEntity", New BlockInsert(New Vector(5, 5, 0), New Vector(1, 1, 1), New Vector(0, 0, 0), "B1", Class1.GetGlID, p.ActiveLayerIndex, New AciColor(256), p.ActiveLineType, LineWeight.ByLayer))
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      Assert.Single(Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      back = A.Doc
                  End Sub)
            Assert.Equal(Sigs(doc), Sigs(back))
            Assert.Contains("Walls: INSERT B1 5,5", Sigs(back))
        End Sub

        ''' <summary>Saving again after an entity is deleted leaves no part of the earlier, longer file behind.</summary>
        <Fact> Public Sub SavedAgainSmaller_FileShrinks()
            Dim path As String = TempFile("again.enh")
            Dim first, second As Long
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      first = New IO.FileInfo(path).Length
                      doc.activePage.LayerCollection("Walls").CollectionEntities.RemoveAt(0)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      second = New IO.FileInfo(path).Length
                  End Sub)
            Assert.InRange(second, 1, first - 1)
        End Sub

        ''' <summary>A drawing with a second layout is opened back with both layouts, each with its own layers.</summary>
        <Fact> Public Sub SavedThenOpened_TwoLayouts()
            Dim path As String = TempFile("layouts.enh")
            Dim back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      Dim first As String = doc.ActiveTab
                      doc.TabEkleByName("Second")
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      Assert.Single(Answer(AddressOf MainItem("OpenToolStripMenuItem").PerformClick, Choose(path)))
                      back = A.Doc
                      Assert.Equal({"0", "Walls"}, back.ActivePages(first).LayerCollection.Keys.OrderBy(Function(k) k))
                  End Sub)
            Assert.Equal({"0"}, back.ActivePages("Second").LayerCollection.Keys)
        End Sub

        ''' <summary>File > Save As with a .enh name, past the demo check (the flag the check reads is cleared for the step
        ''' only): the drawing is written under that name and the document takes it.</summary>
        <Fact> Public Sub SaveAs_EnhName_WritesTheDrawing()
            Dim path As String = TempFile("saved as.enh")
            Dim doc As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      doc = Drawing("")
                      A.Main.demomode = False
                      Try
                          Assert.Single(Answer(AddressOf MainItem("SaveAsToolStripMenuItem").PerformClick, Choose(path)))
                      Finally
                          A.Main.demomode = True
                      End Try
                  End Sub)
            Assert.True(IO.File.Exists(path))
            Assert.Equal(path, doc.FileName)
        End Sub

        ''' <summary>Saving with the document's offset (Form1.kaydirvec, which the writer adds to the written points)
        ''' leaves the polyline in the drawing where it was.</summary>
        <Fact> Public Sub Save_WithOffset_PolylineStaysInPlace()
            Dim path As String = TempFile("offset.enh")
            Dim before As List(Of String) = Nothing, after As List(Of String) = Nothing
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      doc.kaydirvec = New Vector(10, 20, 0)
                      before = Sigs(doc)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      after = Sigs(doc)
                  End Sub)
            Assert.Equal(before, after)
        End Sub

        ''' <summary>Saving a leader of five points leaves its points as they were (the writer marks its third point in
        ''' the file only).</summary>
        <Fact> Public Sub Save_LeaderOfFivePoints_KeepsItsPoints()
            Dim path As String = TempFile("leader.enh")
            Dim ld As Leader = Nothing, before As String = "", after As String = ""
            Dim pts = Function(l As Leader) String.Join(" ", l.points.Select(Function(v) FormattableString.Invariant($"{v.Location.X:0.###},{v.Location.Y:0.###}")))
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      Dim style As Object() = {Nothing, New AciColor, Nothing, LineWeight.ByLayer}
                      AppFixture.CallApp("App.DrawingCommands", "ReadActiveLayerStyle", style)
                      Dim v(4) As PolylineVertex
                      For i As Integer = 0 To 4 : v(i).Location = New Vector(10 * i, 5 * (i Mod 2), 0) : Next
                      ld = New Leader(18, Class1.GetGlID, v, "Note", style(0), style(1), False, style(2), style(3))
                      AppFixture.CallApp("App.DrawingCommands", "AddEntity", ld)
                      before = pts(ld)
                      Assert.Empty(Answer(Sub() Call New SaveFileClass1().SaveFile(doc.FileName, doc, "", False), AddressOf Dismiss))
                      after = pts(ld)
                  End Sub)
            Assert.Equal("0,0 10,5 20,0 30,5 40,0", before)
            Assert.Equal(before, after)
        End Sub

        <Fact> Public Sub DemoMode_SaveShowsTheNoticeAndWritesNothing()
            Dim path As String = TempFile("demo.enh")
            Dim shown As List(Of String) = Nothing
            A.Run(Sub()
                      Dim doc = Drawing(path)
                      shown = Answer(Sub() A.Main.saveFile(doc, False), AddressOf Dismiss)
                  End Sub)
            Assert.True(A.Main.demomode)
            Assert.Single(shown)
            Assert.False(IO.File.Exists(path))
        End Sub
    End Class
End Namespace
