Imports ObjLib

Namespace Files
    ''' <summary>
    ''' File > Import > OBJ File (issue 18): the mesh of the OBJ file chosen in its dialog (tests/data/cube.obj with its MTL)
    ''' is added to the drawing as a solid and drawn; the mouse moved over it and a click pick it.
    ''' </summary>
    <Collection("App")>
    Public Class ObjImportTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        <Fact> Public Sub ObjFile_MeshAddedShownAndPicked()
            Dim doc As AlnoRen.Form1 = A.NewDrawing(), n As Integer = A.Errors.Count
            A.Run(Sub() Assert.Single(Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(IO.Path.Combine(DataFolder, "cube.obj")))))
            Dim cube As Solid3d = Ents(doc).OfType(Of Solid3d)().Single()
            Assert.Equal(8 * 3, cube.pt.Length)
            Assert.Equal(6 * 2 * 9, cube.tri.Length)
            A.Run(Sub()
                      Dim middle As New Point(doc.ActiveGlControl.Width \ 2, doc.ActiveGlControl.Height \ 2)
                      A.Mouse("OnMouseMove", MouseButtons.None, middle)
                      A.Mouse("OnMouseDown", MouseButtons.Left, middle)
                      A.Mouse("OnMouseUp", MouseButtons.Left, middle)
                      A.Mouse("OnMouseClick", MouseButtons.Left, middle)
                  End Sub)
            Assert.True(cube.Selected)
            Assert.Equal(n, A.Errors.Count)
        End Sub
    End Class
End Namespace
