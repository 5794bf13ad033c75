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
