Imports ObjLib

Namespace Files
    ''' <summary>
    ''' DXF import and export: a file opened by DrawingCommands2.ImportCadFile, the App's path once the
    ''' Import DXF dialog has given the name (a new drawing window, the reader loaded from the App's folder, okuprogress); a
    ''' drawing written by DxfSave2007.dxfSaveModule.
    ''' </summary>
    <Collection("App")>
    Public Class DxfTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        ''' <summary>On the App's thread: the drawing the file is read into. The messages the App shows meanwhile go to shown
        ''' (none are expected when it is not given).</summary>
        Private Function Import(ByVal path As String, Optional ByVal shown As List(Of String) = Nothing) As AlnoRen.Form1
            Dim msgs = Answer(Sub() AppFixture.CallApp("App.DrawingCommands2", "ImportCadFile", path, False), AddressOf Dismiss)
            If shown Is Nothing Then Assert.Empty(msgs) Else shown.AddRange(msgs)
            Return A.Doc
        End Function

        <Fact> Public Sub SampleFile_EntitiesLayersLineTypesAndBlock()
            Dim doc As AlnoRen.Form1 = Nothing
            A.Run(Sub() doc = Import(IO.Path.Combine(DataFolder, "sample.dxf")))
            Assert.Equal({"0: CIRCLE 50,30 r12.5", "0: LINE 0,0 100,50", "0: PLINE closed 60,5 80,5 80,25 60,25", "0: TEXT 5,55 h2.5 Sample text",
                          "Walls: ARC 20,40 r8 0-90", "Walls: INSERT Box 30,5", "Walls: LINE 10,10 90,10"}, Sigs(doc))
            Dim walls As Layers = doc.activePage.LayerCollection("Walls")
            Assert.Equal(1, walls.color.Index)
            Assert.Equal("DASHED", walls.LineType.name)
            Assert.Equal({0.5, -0.25}, walls.LineType.segments.Cast(Of CizgiTipiSegType)().Select(Function(s) s.Deger))
            Dim dashedLine As Line = Ents(doc).OfType(Of Line)().Single(Function(l) l._Layer Is walls)
            Assert.Equal(3, dashedLine._Color.Index)
            Assert.Same(walls.LineType, dashedLine.MyLineType)
            Dim box As Block = doc.BlokCollection("Box")
            Assert.Equal(3, box.Objects.Count)
        End Sub

        ''' <summary>As File > Open of a DXF file at the program's start: the untitled drawing, the only window, is closed by the
        ''' reader (its GL context was the current one) and the file's entities are still read.</summary>
        <Fact> Public Sub OpenedInPlaceOfTheOnlyUntitledDrawing_EntitiesRead()
            A.Run(Sub()
                      For Each f As AlnoRen.Form1 In A.Main.MdiChildren.OfType(Of AlnoRen.Form1)().ToList()
                          f.DegisiklikVar = False
                          f.Close()
                      Next
                  End Sub)
            Dim untitled As AlnoRen.Form1 = A.NewDrawing(), doc As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      untitled.glControlPaint()
                      doc = Import(IO.Path.Combine(DataFolder, "sample.dxf"))
                  End Sub)
            Assert.True(untitled.IsDisposed)
            Assert.Equal(7, Ents(doc).Count)
        End Sub

        <Fact> Public Sub WrittenByDxfSaveModule_ReadsBackTheSame()
            Dim path As String = TempFile("written.dxf")
            Dim doc As AlnoRen.Form1 = Nothing, back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      doc = Import(IO.Path.Combine(DataFolder, "sample.dxf"))
                      Call New DxfLib.DxfSave2007().dxfSaveModule(path, A.Main, doc, A.Main.MainProgressBar, 0)
                      back = Import(path)
                  End Sub)
            Assert.NotEmpty(Sigs(doc)) : Assert.Equal(Sigs(doc), Sigs(back))
            Assert.Equal("DASHED", back.activePage.LayerCollection("Walls").LineType.name)
            Assert.Equal(3, back.BlokCollection("Box").Objects.Count)
        End Sub

        <Fact> Public Sub BinaryDxf_RefusedWithAMessage_NothingRead()
            Dim path As String = TempFile("binary.dxf")
            IO.File.WriteAllBytes(path, Text.Encoding.ASCII.GetBytes("AutoCAD Binary DXF" & vbCrLf & ChrW(26) & ChrW(0) & "  more bytes"))
            Dim doc As AlnoRen.Form1 = Nothing, shown As New List(Of String)
            A.Run(Sub() doc = Import(path, shown))
            Assert.Equal({"This is a binary DXF file. Only ASCII DXF files can be opened."}, shown)
            Assert.Empty(Ents(doc))
        End Sub

        ''' <summary>A copy of sample.dxf with the given entity records (group code and value lines) added at the end of its
        ''' ENTITIES section.</summary>
        Private Function SampleWith(ByVal ParamArray records As String()) As String
            Dim lines As List(Of String) = IO.File.ReadAllLines(IO.Path.Combine(DataFolder, "sample.dxf")).ToList()
            Dim at As Integer = lines.IndexOf("ENTITIES")
            Do : at += 1 : Loop Until lines(at) = "ENDSEC"
            lines.InsertRange(at - 1, records)
            Dim path As String = TempFile("added.dxf")
            IO.File.WriteAllLines(path, lines)
            Return path
        End Function

        <Fact> Public Sub ClosedPolyline_ReadClosed()
            Dim doc As AlnoRen.Form1 = Nothing
            A.Run(Sub() doc = Import(SampleWith("  0", "POLYLINE", "  5", "60", "330", "1F", "100", "AcDbEntity", "  8", "0", "100", "AcDb2dPolyline",
                                                " 66", "1", " 70", "1",
                                                "  0", "VERTEX", "100", "AcDbEntity", "  8", "0", "100", "AcDbVertex", " 10", "0.0", " 20", "70.0",
                                                "  0", "VERTEX", "100", "AcDbEntity", "  8", "0", "100", "AcDbVertex", " 10", "10.0", " 20", "70.0",
                                                "  0", "VERTEX", "100", "AcDbEntity", "  8", "0", "100", "AcDbVertex", " 10", "10.0", " 20", "80.0",
                                                "  0", "SEQEND", "100", "AcDbEntity", "  8", "0")))
            Assert.Contains("0: PLINE closed 0,70 10,70 10,80", Sigs(doc))
        End Sub

        <Fact> Public Sub MTextPointingDown_TurnedMinus90Degrees()
            Dim doc As AlnoRen.Form1 = Nothing
            A.Run(Sub() doc = Import(SampleWith("  0", "MTEXT", "  5", "60", "330", "1F", "100", "AcDbEntity", "  8", "0", "100", "AcDbMText",
                                                " 10", "5.0", " 20", "70.0", " 30", "0.0", " 40", "2.5", " 41", "20.0", " 71", "1", "  1", "Down",
                                                " 11", "0.0", " 21", "-1.0", " 31", "0.0")))
            Dim text As Mtext = Ents(doc).OfType(Of Mtext)().Single()
            Assert.Equal(-90, text.Angle.Z, 6)
        End Sub

        <Fact> Public Sub TaperedPolyline_WrittenAndReadBack_KeepsItsEndWidths()
            Dim path As String = TempFile("tapered.dxf")
            Dim back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      Dim doc = Import(SampleWith("  0", "LWPOLYLINE", "  5", "60", "330", "1F", "100", "AcDbEntity", "  8", "0", "100", "AcDbPolyline",
                                                  " 90", "3", " 70", "0", " 10", "0.0", " 20", "70.0", " 40", "0.5", " 41", "0.0",
                                                  " 10", "10.0", " 20", "70.0", " 40", "0.5", " 41", "0.0", " 10", "20.0", " 20", "70.0", " 40", "0.5", " 41", "0.0"))
                      Call New DxfLib.DxfSave2007().dxfSaveModule(path, A.Main, doc, A.Main.MainProgressBar, 0)
                      back = Import(path)
                  End Sub)
            Dim pl As PolyLineObj = Ents(back).OfType(Of PolyLineObj)().Single(Function(p) p.Points.Length = 3)
            Assert.Equal({0.5, 0.5, 0.5}, pl.Points.Select(Function(v) v.StartWidth))
            Assert.Equal({0.0, 0.0, 0.0}, pl.Points.Select(Function(v) v.EndWidth))
        End Sub

        ''' <summary>An INSERT of Box (a 10 by 10 square) at (-30,5) and 90 degrees in the coordinate system of the extrusion
        ''' (0,0,-1), whose X axis is the world's -X: the square lies at x 30 to 40, y 5 to 15.</summary>
        <Fact> Public Sub InsertExtrudedDownAndTurned_LiesWhereItsOcsPutsIt()
            Dim doc As AlnoRen.Form1 = Nothing
            A.Run(Sub() doc = Import(SampleWith("  0", "INSERT", "  5", "60", "330", "1F", "100", "AcDbEntity", "  8", "0", "100", "AcDbBlockReference",
                                                "  2", "Box", " 10", "-30.0", " 20", "5.0", " 30", "0.0", " 50", "90.0", "210", "0.0", "220", "0.0", "230", "-1.0")))
            Dim box As RectangleF = Ents(doc).OfType(Of BlockInsert)().Single(Function(b) b._Layer.Name = "0").BOundingBox
            Assert.Equal({30.0, 5.0, 40.0, 15.0}, {box.Left, box.Top, box.Right, box.Bottom}.Select(Function(v) Math.Round(v, 1)))
        End Sub

        ''' <summary>An INSERT of a block the file does not define cannot be built: the import says so, as the other
        ''' entities' readers do, instead of dropping it silently.</summary>
        <Fact> Public Sub InsertOfUndefinedBlock_Reported()
            Dim shown As New List(Of String)
            A.Run(Sub() Import(SampleWith("  0", "INSERT", "  5", "60", "330", "1F", "100", "AcDbEntity", "  8", "0", "100", "AcDbBlockReference",
                                          "  2", "Nowhere", " 10", "0.0", " 20", "0.0", " 30", "0.0"), shown))
            Assert.Single(shown)
        End Sub
    End Class
End Namespace
