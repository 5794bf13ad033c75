Imports System.Reflection
Imports ObjLib

Namespace Files
    ''' <summary>
    ''' DXF export: File > Export > Save DXF and Save As go to MainForm.Saveas, whose .dxf branch calls the
    ''' document's dxffsakla; its demo guard (DrawingCommands2.DemoGuardPlot) refuses in demo mode, and past it loads the
    ''' writer from the App's folder by its holder names. Clipboard through the Edit menu's entries, and a new
    ''' drawing from the quick access toolbar.
    ''' </summary>
    <Collection("App")>
    Public Class ExportTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        Private Function Item(ByVal name As String) As ToolStripItem
            Return CType(A.Main.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(A.Main), ToolStripItem)
        End Function

        <Fact> Public Sub SaveDxf_InDemoMode_RefusedWithTheNotice_NothingWritten()
            Dim path As String = TempFile("demo.dxf")
            Dim menu As List(Of String) = Nothing, direct As List(Of String) = Nothing
            Dim doc = A.NewDrawing()
            A.Run(Sub()
                      DrawSample(doc, False)
                      menu = Answer(AddressOf Item("dsToolStripMenuItem").PerformClick, AddressOf Dismiss)
                      direct = Answer(Sub() doc.dxffsakla(path, 0, 0), AddressOf Dismiss)
                  End Sub)
            Assert.True(A.Main.demomode)
            Assert.Single(menu)
            Assert.Equal(menu, direct)
            Assert.False(IO.File.Exists(path))
        End Sub

        ''' <summary>Behind the check: the writer as DemoGuardPlot loads and calls it, on a drawing drawn in the App; the file
        ''' reads back through the App's import with the same entities.</summary>
        <Fact> Public Sub DxfWriter_LoadedByTheAppsNames_WritesTheDrawing()
            Dim path As String = TempFile("export.dxf")
            Dim doc = A.NewDrawing(), back As AlnoRen.Form1 = Nothing
            A.Run(Sub()
                      DrawSample(doc, False)
                      Dim writer As Object = Activator.CreateInstance(Assembly.LoadFrom(AppFolder & Str("CachedString1434")).GetType(Str("DxfWriterTypeName")))
                      writer.dxfSaveModule(path, A.Main, A.Doc, A.Main.MainProgressBar, 0)
                      Assert.Empty(Answer(Sub() AppFixture.CallApp("App.DrawingCommands2", "ImportCadFile", path, False), AddressOf Dismiss))
                      back = A.Doc
                  End Sub)
            Assert.NotSame(doc, back)
            Assert.Equal(5, Sigs(back).Count)
            Assert.Equal(Sigs(doc), Sigs(back))
        End Sub

        ''' <summary>Edit > Paste with nothing on the clipboard does nothing; a line cut (Edit > Cut) leaves the drawing;
        ''' Edit > Paste puts it back moved by the step from the point it was cut at to the point pasted at.</summary>
        <Fact> Public Sub CutThenPaste_MovesTheEntity()
            Dim doc = A.NewDrawing()
            A.Run(Sub()
                      Clipboard.Clear()
                      Item("PasteToolStripMenuItem").PerformClick()
                  End Sub)
            Assert.Empty(A.Ents())
            A.Word("LINE") : A.Typed("0,0") : A.Typed("2,1") : A.Enter()
            Dim ln = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
            A.SelectEnts(ln)
            A.Run(Sub()
                      doc.newMousePt = New Vector(1, 1, 0)
                      Item("CutToolStripMenuItem").PerformClick()
                  End Sub)
            Assert.Empty(A.Ents())
            A.Run(Sub()
                      doc.newMousePt = New Vector(11, 6, 0)
                      Item("PasteToolStripMenuItem").PerformClick()
                  End Sub)
            Dim pasted = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
            Assert.NotSame(ln, pasted)
            Assert.Equal({10.0, 5, 12, 6}, {pasted.StartPt.X, pasted.StartPt.Y, pasted.EndPt.X, pasted.EndPt.Y})
        End Sub

        ''' <summary>Edit > Paste as Block after Copy, Esc (Esc empties the clipboard) and a new pick does nothing; Copy, then
        ''' Paste as Block makes a block of the copied line (origin at the point copied at) and starts its insert: a click places
        ''' a block insert there, and the line stays; after Esc the block no longer follows the mouse.</summary>
        <Fact> Public Sub PasteAsBlock_ClickInsertsTheNewBlock()
            Dim doc = A.NewDrawing()
            A.Word("LINE") : A.Typed("0,0") : A.Typed("8,4") : A.Enter()
            Dim ln = Assert.IsType(Of Line)(Assert.Single(A.Ents()))
            Dim blocks As Integer = doc.BlokCollection.Count
            A.SelectEnts(ln)
            A.Run(Sub() Item("CopyToolStripMenuItem").PerformClick())
            A.Esc()
            A.SelectEnts(ln)
            A.Run(Sub() Item("PasteAsBlockToolStripMenuItem").PerformClick())
            Assert.Equal(blocks, doc.BlokCollection.Count)
            A.Run(Sub()
                      doc.newMousePt = New Vector(0, 0, 0)
                      Item("CopyToolStripMenuItem").PerformClick()
                      Item("PasteAsBlockToolStripMenuItem").PerformClick()
                  End Sub)
            A.Click(20, 10)
            A.Esc()
            Dim ins = Assert.Single(A.Ents().OfType(Of BlockInsert)())
            Assert.Equal(2, A.Ents().Count)
            Assert.Equal(20.0, ins.Origin.X, 6) : Assert.Equal(10.0, ins.Origin.Y, 6)
            Dim blk As Block = doc.BlokCollection(ins.BlockName)
            Dim inBlock = Assert.IsType(Of Line)(Assert.Single(blk.Objects.Cast(Of IntPtr)().Select(Function(h) Runtime.InteropServices.GCHandle.FromIntPtr(h).Target)))
            Assert.Equal({0.0, 0, 8, 4}, {inBlock.StartPt.X, inBlock.StartPt.Y, inBlock.EndPt.X, inBlock.EndPt.Y})
            ' After Esc the block no longer follows the mouse: where its line would lie beside the cursor, the view
            ' shows the same as with the cursor far away.
            A.Run(Sub() doc.Location = Point.Empty)
            Dim m As Point = A.Pixel(-36, -18), onIt As Point = A.Pixel(-40, -20), away As Point = A.Pixel(-40, 20)
            A.Run(Sub() A.Mouse("OnMouseMove", MouseButtons.None, onIt))
            Dim near As Byte() = A.ViewPixels(m)
            A.Run(Sub() A.Mouse("OnMouseMove", MouseButtons.None, away))
            Assert.Equal(near, A.ViewPixels(m))
        End Sub

        ''' <summary>The quick access toolbar's New button opens a second, empty drawing window that becomes the active one.</summary>
        <Fact> Public Sub NewButton_OpensAnotherDrawingAndMakesItActive()
            Dim before = A.NewDrawing(), count As Integer = 0
            A.Run(Sub()
                      count = A.Main.MdiChildren.OfType(Of AlnoRen.Form1)().Count()
                      Dim q = Application.OpenForms.OfType(Of AlnoRen.quickaccessform)().Single()
                      CType(q.GetType().GetProperty("ToolNewFile", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(q), ToolStripButton).PerformClick()
                  End Sub)
            Dim d As AlnoRen.Form1 = A.Doc
            Assert.NotSame(before, d)
            Assert.Equal(count + 1, A.Main.MdiChildren.OfType(Of AlnoRen.Form1)().Count())
            Assert.True(d.Visible)
            Assert.Empty(A.Ents())
        End Sub
    End Class
End Namespace
