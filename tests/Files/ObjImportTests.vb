Imports ObjLib

Namespace Files
    ''' <summary>
    ''' File > Import > OBJ File (issue 18): the meshes of the OBJ file chosen in its dialog (tests/data/house.obj with its MTL:
    ''' two objects) are added to the drawing as solids and drawn; the mouse moved over them and a click pick one.
    ''' </summary>
    <Collection("App")>
    Public Class ObjImportTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        <Fact> Public Sub ObjFile_MeshesAddedShownAndPicked()
            Dim doc As AlnoRen.Form1 = A.NewDrawing(), n As Integer = A.Errors.Count
            A.Run(Sub() Assert.Single(Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(IO.Path.Combine(DataFolder, "house.obj")))))
            Dim solids As Solid3d() = Ents(doc).OfType(Of Solid3d)().OrderBy(Function(s) s.pt.Length).ToArray()
            Assert.Equal({5 * 3, 8 * 3}, solids.Select(Function(s) s.pt.Length))
            Assert.Equal({4 * 9, 6 * 2 * 9}, solids.Select(Function(s) s.tri.Length))
            ' Each object stays where the file put it: the roof (its top at 30: the file's Y is up, the drawing's Z) on the box (0 to 20).
            Assert.Equal({10, -10, 30, 0, 0, 0}, {solids(0).DunyaNoktasi(4), solids(1).DunyaNoktasi(0)}.SelectMany(Function(v) {v.X, v.Y, v.Z}).Select(Function(v) Math.Round(v, 3)))
            ' The import shows the perspective view: the coordinates follow the mouse, and the wheel zooms back in and
            ' forward out, about the point under the cursor (snaps off: they would give the solid's corners or the grid's points).
            A.Run(Sub()
                      doc.OSNAP = False : doc.SNAP = False
                  End Sub)
            Dim at = Function(x As Integer, y As Integer) As Vector
                         A.Run(Sub() A.Mouse("OnMouseMove", MouseButtons.None, New Point(x, y)))
                         Return doc.RawCoord
                     End Function
            Dim c0 As Vector = at(300, 200), c1 As Vector = at(400, 300)
            Assert.True(c1.X > c0.X AndAlso c1.Y < c0.Y)
            For Each delta As Integer In {-120, 120}
                Dim s0 As Double = doc.activePage.activeViewPort.ScaleFactor.X
                A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 300, 200, delta)))
                Assert.True(If(delta < 0, doc.activePage.activeViewPort.ScaleFactor.X > s0, doc.activePage.activeViewPort.ScaleFactor.X < s0))
                Dim c As Vector = at(300, 200)
                Dim tol As Double = (c1.X - c0.X) / 50
                Assert.InRange(c.X, c0.X - tol, c0.X + tol) : Assert.InRange(c.Y, c0.Y - tol, c0.Y + tol)
            Next
            A.Run(Sub()
                      Dim middle As New Point(doc.ActiveGlControl.Width \ 2, doc.ActiveGlControl.Height \ 2)
                      A.Mouse("OnMouseMove", MouseButtons.None, middle)
                      A.Mouse("OnMouseDown", MouseButtons.Left, middle)
                      A.Mouse("OnMouseUp", MouseButtons.Left, middle)
                      A.Mouse("OnMouseClick", MouseButtons.Left, middle)
                  End Sub)
            Assert.Contains(solids, Function(s) s.Selected)
            Assert.Equal(n, A.Errors.Count)
        End Sub
    End Class
End Namespace
