Imports ObjLib

Namespace Files
    ''' <summary>
    ''' File > Import > OBJ File: the meshes of the OBJ file chosen in its dialog (tests/data/house.obj with its MTL:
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

        ''' <summary>Faces given by negative (relative) indices, as many exporters write them: each of two objects, a
        ''' triangle after its own three points and texture points, takes those points (the second object's, not past its own).</summary>
        <Fact> Public Sub ObjFile_RelativeIndices_EachObjectTakesItsOwnPoints()
            Dim path As String = TempFile("relative.obj")
            Dim part = Function(z As Integer) $"v 0 0 {z}{vbLf}v 10 0 {z}{vbLf}v 0 10 {z}{vbLf}vt 0 0{vbLf}vt 1 0{vbLf}vt 0 1{vbLf}f -3/-3 -2/-2 -1/-1{vbLf}"
            IO.File.WriteAllText(path, "o A" & vbLf & part(0) & "o B" & vbLf & part(5))
            Dim doc As AlnoRen.Form1 = A.NewDrawing()
            A.Run(Sub() Assert.Single(Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(path))))
            Dim solids As Solid3d() = Ents(doc).OfType(Of Solid3d)().OrderBy(Function(s) -s.Center.Y).ToArray()
            Assert.Equal(2, solids.Length)
            For Each s As Solid3d In solids
                Assert.Equal({0, 1, 1, 2, 2, 3}, s.Faces.Single().Skip(9))
            Next
            ' The file's Y is up, the drawing's Z: the second triangle lies 5 behind the first.
            Assert.Equal({0, 0, 0, 10, 0, 0, 0, 0, 10, 0, -5, 0, 10, -5, 0, 0, -5, 10},
                         solids.SelectMany(Function(s) {0, 1, 2}.Select(AddressOf s.DunyaNoktasi)).SelectMany(Function(v) {v.X, v.Y, v.Z}).Select(Function(v) Math.Round(v, 3)))
        End Sub

        ''' <summary>A material line before two objects stays current for both (an OBJ file's state carries on): both are
        ''' imported.</summary>
        <Fact> Public Sub ObjFile_MaterialBeforeTwoObjects_BothImported()
            Dim path As String = TempFile("material.obj")
            IO.File.WriteAllText(path, String.Join(vbLf, "usemtl Red", "o A", "v 0 0 0", "v 10 0 0", "v 0 10 0", "f 1 2 3", "o B", "v 0 0 5", "v 10 0 5", "v 0 10 5", "f 4 5 6"))
            Dim doc As AlnoRen.Form1 = A.NewDrawing()
            A.Run(Sub() Assert.Single(Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(path))))
            Assert.Equal(2, Ents(doc).OfType(Of Solid3d)().Count())
        End Sub

        ''' <summary>The MTL file beside an OBJ file gives its materials what its lines say: a material's Ka, Kd and Ks
        ''' colours (not white), an illum 4 material followed by another its glass shader, two materials naming one map_Kd
        ''' file both that texture (also on a face without texture points), and a map_Bump line a bump map (in the App's
        ''' shared list of materials).</summary>
        <Fact> Public Sub ObjFile_MtlMaterials_KeepColoursGlassAndSharedTexture()
            Dim path As String = TempFile("mtl.obj"), id As String = Guid.NewGuid().ToString("N").Substring(0, 8)
            Dim red As String = "r" & id, glass As String = "g" & id, other As String = "o" & id, tex As String = "t" & id & ".png"
            IO.File.WriteAllText(IO.Path.ChangeExtension(path, "mtl"), String.Join(vbLf, "newmtl " & red, "Ka 0.1 0.2 0.3", "Kd 1 0 0", "Ks 0.5 0.5 0.5", "map_Kd " & tex, "map_Bump n" & tex,
                                                                               "illum 2", "newmtl " & glass, "Kd 0.2 0.4 0.6", "illum 4", "newmtl " & other, "map_Kd " & tex, "illum 2"))
            IO.File.WriteAllText(path, String.Join(vbLf, "v 0 0 0", "v 10 0 0", "v 0 10 0", "vt 0 0", "vt 1 0", "vt 0 1", "usemtl " & red, "f 1/1 2/2 3/3",
                                                   "usemtl " & glass, "f 1/1 2/2 3/3", "usemtl " & other, "f 1 2 3"))
            A.NewDrawing()
            Dim n As Integer = A.Errors.Count
            A.Run(Sub() Assert.Single(Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(path))))
            Dim mat = Function(name As String) CType(Class1.SurfacesMats(name), Surface)
            Dim rgb = Function(c As Color3d) {c.R, c.G, c.B}
            Assert.Equal({0.1, 0.2, 0.3, 1, 0, 0, 0.5, 0.5, 0.5}, {mat(red).GetAmbientColor, mat(red).GetDiffuse, mat(red).GetSpecularColor}.SelectMany(rgb))
            Assert.IsType(Of GlassShader)(mat(glass))
            Assert.Equal({0.2, 0.4, 0.6}, rgb(mat(glass).GetDiffuse))
            Assert.Equal(tex, mat(red).GetMyTexture.Name)
            Assert.Same(mat(red).GetMyTexture, mat(other).GetMyTexture)
            Assert.Equal("n" & tex, mat(red).GetMyBumpMap.Name)
            Assert.Equal(n, A.Errors.Count)
        End Sub

        ''' <summary>A new drawing with house.obj imported through the File menu's OBJ entry, the snaps off (the saved settings
        ''' may have them on: they would move the mouse's points to the grid or the solid's corners).</summary>
        Private Function ImportHouse() As AlnoRen.Form1
            Dim doc As AlnoRen.Form1 = A.NewDrawing()
            A.Run(Sub()
                      Answer(AddressOf MainItem("ObjFileFormatToolStripMenuItem").PerformClick, Choose(IO.Path.Combine(DataFolder, "house.obj")))
                      doc.OSNAP = False : doc.SNAP = False
                  End Sub)
            Return doc
        End Function

        ''' <summary>
        ''' With the imported box picked, a drag on the X axis of the gizmo that View > Forms > Move, Rotate and
        ''' Scale show (cones, rings, dots) moves the box along X, turns it about X and stretches it along X; the release keeps it.
        ''' </summary>
        <Fact> Public Sub ObjFile_GizmoDrag_MovesTurnsScalesThePickedSolid()
            Dim doc As AlnoRen.Form1 = ImportHouse()
            Dim middle As Point
            A.Run(Sub()
                      middle = New Point(doc.ActiveGlControl.Width \ 2, doc.ActiveGlControl.Height \ 2)
                      A.Mouse("OnMouseMove", MouseButtons.None, middle)
                      A.Mouse("OnMouseDown", MouseButtons.Left, middle)
                      A.Mouse("OnMouseUp", MouseButtons.Left, middle)
                      A.Mouse("OnMouseClick", MouseButtons.Left, middle)
                  End Sub)
            Dim box As Solid3d = Ents(doc).OfType(Of Solid3d)().Single(Function(s) s.Selected)
            Dim m0 As Single() = CType(box.matrix.Clone(), Single())
            ' The X axis of the gizmo shown, pressed three quarters of the way to its tip and dragged 40 pixels to the right.
            Dim dragX = Function(item As String) As Single()
                            A.Run(Sub()
                                      MainItem(item).PerformClick()
                                      doc.ActiveGlControl.MakeCurrent()
                                      AppFixture.CallApp("App.SceneRenderer", "ApplyViewport", doc.activePage.activeViewPort)
                                      Dim t As Vector = doc.PosOk + doc.X_UCS * (150 / CDbl(AppFixture.CallApp("App.ViewRenderer", "ComputeZoomScale")))
                                      Dim w As Vector = CType(AppFixture.CallApp("App.CanvasDrawing", "ProjectToWindow", t.X, t.Y, t.Z), Vector)
                                      Dim p As New Point(CInt(w.X), CInt(w.Y)), q As New Point(CInt(w.X) + 40, CInt(w.Y))
                                      A.Mouse("OnMouseMove", MouseButtons.None, p)
                                      A.Mouse("OnMouseDown", MouseButtons.Left, p)
                                      A.Mouse("OnMouseMove", MouseButtons.Left, q)
                                      A.Mouse("OnMouseUp", MouseButtons.Left, q)
                                      A.Mouse("OnMouseClick", MouseButtons.Left, q)
                                  End Sub)
                            Return CType(box.matrix.Clone(), Single())
                        End Function
            Dim moved As Single() = dragX("ToolStripMove3D")
            Assert.True(moved(12) > m0(12) + 1 AndAlso moved(13) = m0(13) AndAlso moved(14) = m0(14), String.Join(" ", moved))
            ' The angle and the factors come from the preview drawn during the drag (UcsGizmoRenderer.DrawSelectedSolids).
            Dim turned As Single() = dragX("ToolStripRotate3D")
            Assert.True(turned(0) = 1 AndAlso turned(5) < 0.999 AndAlso Math.Abs(turned(6)) > 0.01 AndAlso turned(12) = moved(12), String.Join(" ", turned))
            Dim scaled As Single() = dragX("ToolStripScale3D")
            Assert.True(scaled(0) > 1.01 AndAlso scaled(0) < 1.5 AndAlso scaled(5) = turned(5) AndAlso scaled(12) = moved(12), String.Join(" ", scaled))
            Assert.True(box.Selected)
        End Sub

        ''' <summary>
        ''' In the perspective view of an OBJ import, View > Forms > View > Orbit makes a left drag turn the view
        ''' (no selection window, nothing picked); after Esc a drag no longer turns it.
        ''' </summary>
        <Fact> Public Sub ObjFile_Orbit_LeftDragTurnsTheView()
            Dim doc As AlnoRen.Form1 = ImportHouse()
            Dim middle As Point
            A.Run(Sub() middle = New Point(doc.ActiveGlControl.Width \ 2, doc.ActiveGlControl.Height \ 2))
            Dim drag = Sub() A.Run(Sub()
                                       A.Mouse("OnMouseMove", MouseButtons.None, middle)
                                       A.Mouse("OnMouseDown", MouseButtons.Left, middle)
                                       A.Mouse("OnMouseMove", MouseButtons.Left, middle + New Size(60, 30))
                                       A.Mouse("OnMouseUp", MouseButtons.Left, middle + New Size(60, 30))
                                       A.Mouse("OnMouseClick", MouseButtons.Left, middle + New Size(60, 30))
                                   End Sub)
            A.Run(Sub() MainItem("ToolStripMenuItem28").PerformClick())
            drag()
            Dim turned As Vector = doc.activePage.activeViewPort.RotationAngle
            Assert.Equal({7.5, 0, 15}, {turned.X, turned.Y, turned.Z})
            Assert.DoesNotContain(Ents(doc), Function(s) s.Selected)
            A.Esc()
            drag()
            Assert.Equal(turned, doc.activePage.activeViewPort.RotationAngle)
        End Sub
    End Class
End Namespace
