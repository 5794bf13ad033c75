' Holds a polygon mesh whose faces are made of indexed corners, and draws it with OpenGL through a
' display list. Points, texture coordinates, normals and faces live in jagged arrays. Each face
' corner is an eight-integer row: field 0 indexes pt, field 1 indexes vt and field 5 indexes
' Materials, while mysecilenismooth matches fields 3 and 4 against a group and a smoothing number.
' regen first re-triangulates every face that has Contours into Tri, then compiles Draw into list
' ID, and Move replays that list under matrix, whose elements 12 to 14 carry Center. ScaleEnd
' changes points and so calls regen and BBoxupdate, while MoveEnd and RotateEnd change only Center
' and matrix.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

Public Class ObjeYeni
    Inherits Entity
    Public Name As String
    ''' <summary>
    ''' Lowest corner of the points after BBoxupdate; GetAbsoluteBoundingBox builds its box from
    ''' here.
    ''' </summary>
    Public BBox1 As New Vector
    ''' <summary>
    ''' BBoxupdate uses this as the running maximum and then overwrites it with the width, height
    ''' and depth, so after that call it holds extents, not a corner.
    ''' </summary>
    Public BBoxGen As New Vector
    ''' <summary>
    ''' Placement of the mesh; MoveEnd and RotateEnd copy it into matrix(12) to matrix(14), and
    ''' GetAbsoluteBoundingBox adds it to each transformed corner.
    ''' </summary>
    Public Center As New Vector
    ''' <summary>
    ''' Sixteen values passed to glMultMatrixf in OpenGL's column order: elements 0-2, 4-6 and 8-10
    ''' are the axes that RotateEnd turns, and 12-14 are the translation.
    ''' </summary>
    Public matrix() As Single
    Public EditMode As Boolean
    Public DoubleSide As Boolean
    Public ID_wire As Integer
    Public ArmaturType
    Public ObjPhysics As ObjPhysicsSettings
    ''' <summary>
    ''' Point coordinates, three per row; the loops in ScaleEnd, BBoxupdate and Clone start at index
    ''' 1, and Clone leaves row 0 as Nothing.
    ''' </summary>
    Public pt()() As Double
    ''' <summary>
    ''' Texture coordinates, two per row, indexed by corner field 1; like pt, Clone copies them from
    ''' index 1 on.
    ''' </summary>
    Public vt()() As Double
    ''' <summary>
    ''' Normals indexed by point number: mysecilenismooth sizes this array to pt and writes the
    ''' averaged normal of point p into vn(p).
    ''' </summary>
    Public vn()() As Double
    ''' <summary>
    ''' Faces, then corners, then eight fields per corner; Draw fans each face out from corner 0, so
    ''' the corners must be in polygon order.
    ''' </summary>
    Public f()()() As Integer
    ''' <summary>
    ''' Each row holds a face number in element 0, followed by the pt indices of one hole in that
    ''' face; TriangulateAyarla cuts these holes.
    ''' </summary>
    Public Contours()() As Integer
    ''' <summary>
    ''' Indexed by face number in TriangulateAyarla, which compares its entries from 1 on with the
    ''' point indices of hole corners.
    ''' </summary>
    Public ContoursTexture()() As Integer
    ''' <summary>
    ''' Triangles from TriangulateAyarla. Draw uses these for the faces they name and f for the rest.
    ''' </summary>
    Public Tri()() As Integer
    ''' <summary>
    ''' Indexed by corner field 5; Draw reads each face's material from its corner 0.
    ''' </summary>
    Public Materials() As Surface
    Public Groups() As ObjGroupStr
    Public verticesArray() As Double
    Private indicesArray() As Integer
    Private normalsArray() As Double
    Private texCoordsArray() As Double
    Private vertexCount As Integer
    Private indexCount As Integer

    ''' <summary>
    ''' Used by Clone; unlike the other constructor, it neither counts the entity nor registers a
    ''' handle in a layer.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Registers a new mesh in the active document: it counts the entity and takes the colour and
    ''' layer, and with a nonzero ID it pins itself with a GCHandle whose pointer goes into the
    ''' layer's entity collection.
    ''' </summary>
    Sub New(ByVal pt As Vector, ByVal ID1 As Integer, ByVal color1 As AciColor, ByVal layer1 As Layers)
        ID = ID1
        ' ID_wire names list ID + 1, while regen compiles only list ID, which Move calls.
        ID_wire = ID1 + 1
        ActiveDoc1.EntityCount += 1
        _Color = color1
        _Layer = layer1

        Type = ObjName.ObjeYeni
        MyLineType = ActiveDoc1.LineTypes(1)

        If ID <> 0 Then ' listede yoksa ,entity toolda degilse
            Dim obj As GCHandle = New GCHandle()
            ' GCHandle.Alloc keeps this object reachable through the IntPtr stored in the layer,
            ' so it is not collected while only that pointer refers to it.
            obj = GCHandle.Alloc(Me)
            Handle = GCHandle.ToIntPtr(obj)
            layer1.CollectionEntities.Add(Handle)
            obj = Nothing
        End If
        ' ReDim gives 16 zeros, including the axes and element 15, so matrix needs real values
        ' before Move or GetAbsoluteBoundingBox draw or transform with it.
        ReDim matrix(15)

    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
    End Sub
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)

    End Sub
    ''' <summary>
    ''' Returns two entries, the colour index and then the layer; SetProperties reads them back in
    ''' this same order.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        Dim Prop1 As New ArrayList
        Prop1.Add(_Color.Index)
        Prop1.Add(Layer)
        Prop = Prop1
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        ' An entry equal to the Varies string leaves that property unchanged, so a shared property
        ' list can pass over entries.
        If Prop(0).ToString <> kApplication.vblib.strings.Varies Then
            _Color.Index = Prop(0)
        End If
        If Prop(1).ToString <> kApplication.vblib.strings.Varies Then
            Layer = Prop(1)
        End If
    End Sub

    Public Overrides Sub drawalt()

    End Sub
    ''' <summary>
    ''' Emits the mesh as GL triangles in the current render mode, fanning each face from corner 0
    ''' unless Tri holds rows for it; regen calls this inside glNewList, so the calls are recorded
    ''' into list ID rather than drawn at once.
    ''' </summary>
    Public Overrides Sub Draw()
        Dim mesh As Vector
        ' The document's mode is saved here and put back at the end, because the lines below may
        ' overwrite it for this mesh only.
        Dim color1 = ActiveDoc1.RenderMode
        ' The texture of the first face's material switches the whole mesh to shaded mode; this
        ' reads f(0), so f must hold at least one face and Materials must have that index.
        If Materials(f(0)(0)(5)).GetMyTexture IsNot Nothing Then
            ActiveDoc1.RenderMode = RenderModes.ShadedMode
        End If
        ' ColorDrawing takes priority over the texture test above and forces wire mode.
        If ColorDrawing = True Then
            ActiveDoc1.RenderMode = RenderModes.Wiremode
        End If
        Select Case ActiveDoc1.RenderMode
            Case Is = RenderModes.Wiremode
                Gl.glBegin(Gl.GL_TRIANGLES)
                ' Faces with rows in Tri are drawn from Tri in every mode, and all other faces
                ' from f.
                If f IsNot Nothing Then
                    For s2 = 0 To f.Count - 1
                        If TriHasFace(s2) Then Continue For
                        Dim p1() As Double = pt(f(s2)(0)(0))
                        ' Fan triangulation: a face with n corners gives n - 2 triangles (0, a, a
                        ' + 1); a quad with corners 0-3 yields (0,1,2) and (0,2,3).
                        For a As Integer = 1 To (f(s2).Count - 2)
                            Dim p2() As Double = pt(f(s2)(a)(0))
                            Dim p3() As Double = pt(f(s2)(a + 1)(0))
                            ' One flat normal per face, taken from its first triangle, serves all
                            ' of that face's triangles.
                            If a = 1 Then
                                mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                       New Vector(p2(0), p2(1), p2(2)), _
                                                       New Vector(p3(0), p3(1), p3(2)))
                            End If
                            Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                            Gl.glVertex3f(p1(0), p1(1), p1(2))
                            Gl.glVertex3f(p2(0), p2(1), p2(2))
                            Gl.glVertex3f(p3(0), p3(1), p3(2))
                        Next
                    Next
                End If
                If Tri IsNot Nothing Then
                    For s2 = 0 To Tri.Count - 1
                        Dim p1() As Double = pt(Tri(s2)(1))
                        Dim p2() As Double = pt(Tri(s2)(2))
                        Dim p3() As Double = pt(Tri(s2)(3))
                        ' The normal is computed at the first Tri row of each face, and the later
                        ' rows of that face reuse it.
                        If s2 = 0 OrElse Tri(s2)(0) <> Tri(s2 - 1)(0) Then
                            mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                   New Vector(p2(0), p2(1), p2(2)), _
                                                   New Vector(p3(0), p3(1), p3(2)))
                        End If
                        Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                        Gl.glVertex3f(p1(0), p1(1), p1(2))
                        Gl.glVertex3f(p2(0), p2(1), p2(2))
                        Gl.glVertex3f(p3(0), p3(1), p3(2))
                    Next
                End If
                ' In wire mode all triangles share a single glBegin/glEnd pair.
                Gl.glEnd()
            Case Is = RenderModes.ShadedWireMode
                If f IsNot Nothing Then
                    For s = 0 To f.Count - 1
                        If TriHasFace(s) Then Continue For
                        Dim p1() As Double = pt(f(s)(0)(0))
                        Dim surf As Surface = Materials(f(s)(0)(5))
                        For a As Integer = 1 To (f(s).Count - 2)
                            Dim p2() As Double = pt(f(s)(a)(0))
                            Dim p3() As Double = pt(f(s)(a + 1)(0))
                            If a = 1 Then
                                mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                        New Vector(p2(0), p2(1), p2(2)), _
                                                        New Vector(p3(0), p3(1), p3(2)))
                            End If
                            Dim Alpha As Double = surf.GetAlpha
                            ' Blending is switched on for any alpha other than 1 and is not
                            ' switched off again in Draw, so later triangles and entities draw
                            ' with it enabled.
                            If surf.GetAlpha <> 1 Then
                                Gl.glEnable(Gl.GL_BLEND)
                                Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
                            End If
                            Dim ambientc As Color3d = surf.GetAmbientColor
                            Dim specularC As Color3d = surf.GetSpecularColor
                            Dim objColor As AciColor
                            ' Colour index 256 takes the layer's colour; any other index uses the
                            ' entity's own colour as the diffuse term.
                            If _Color.Index = 256 Then objColor = _Layer.color Else objColor = _Color
                            Gl.glColor4f(ambientc.R, ambientc.G, ambientc.B, Alpha)
                            ' Ambient and specular are scaled to a tenth, and shininess is
                            ' roughness plus one; roughness 9, for example, gives shininess 10.
                            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, New Single() {(ambientc.R * 0.1R), (ambientc.G * 0.1R), (ambientc.B * 0.1R), Alpha})
                            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_DIFFUSE, New Single() {objColor.R, objColor.G, objColor.B, Alpha})
                            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_SPECULAR, New Single() {(specularC.R * 0.1R), (specularC.G * 0.1R), (specularC.B * 0.1R), Alpha})
                            Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, (surf.GetRoughness + 1D))

                            Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                            Gl.glBegin(Gl.GL_TRIANGLES)
                            Gl.glVertex3f(p1(0), p1(1), p1(2))
                            Gl.glVertex3f(p2(0), p2(1), p2(2))
                            Gl.glVertex3f(p3(0), p3(1), p3(2))
                            Gl.glEnd()

                        Next
                    Next
                End If
                If Tri IsNot Nothing Then
                    For s2 = 0 To Tri.Count - 1
                        Dim p1() As Double = pt(Tri(s2)(1))
                        Dim p2() As Double = pt(Tri(s2)(2))
                        Dim p3() As Double = pt(Tri(s2)(3))
                        If s2 = 0 OrElse Tri(s2)(0) <> Tri(s2 - 1)(0) Then
                            mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                    New Vector(p2(0), p2(1), p2(2)), _
                                                    New Vector(p3(0), p3(1), p3(2)))
                        End If
                        ' A Tri row takes the material of corner 0 of the face named in its
                        ' element 0.
                        Dim surf As Surface = Materials(f(Tri(s2)(0))(0)(5))
                        Dim Alpha As Double = surf.GetAlpha
                        If surf.GetAlpha <> 1 Then
                            Gl.glEnable(Gl.GL_BLEND)
                            Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
                        End If
                        Dim ambientc As Color3d = surf.GetAmbientColor
                        Dim specularC As Color3d = surf.GetSpecularColor
                        Dim objColor As AciColor
                        If _Color.Index = 256 Then objColor = _Layer.color Else objColor = _Color
                        Gl.glColor4f(ambientc.R, ambientc.G, ambientc.B, Alpha)
                        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, New Single() {(ambientc.R * 0.1R), (ambientc.G * 0.1R), (ambientc.B * 0.1R), Alpha})
                        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_DIFFUSE, New Single() {objColor.R, objColor.G, objColor.B, Alpha})
                        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_SPECULAR, New Single() {(specularC.R * 0.1R), (specularC.G * 0.1R), (specularC.B * 0.1R), Alpha})
                        Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, (surf.GetRoughness + 1D))

                        Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                        Gl.glBegin(Gl.GL_TRIANGLES)
                        Gl.glVertex3f(p1(0), p1(1), p1(2))
                        Gl.glVertex3f(p2(0), p2(1), p2(2))
                        Gl.glVertex3f(p3(0), p3(1), p3(2))
                        Gl.glEnd()
                    Next
                End If
            Case Is = RenderModes.ShadedMode
                If f IsNot Nothing Then
                    For s = 0 To f.Count - 1
                        If TriHasFace(s) Then Continue For
                        Dim p1() As Double = pt(f(s)(0)(0))
                        Dim t1() As Double = vt(f(s)(0)(1))
                        Dim surf As Surface = Materials(f(s)(0)(5))
                        For a As Integer = 1 To (f(s).Count - 2)
                            Dim p2() As Double = pt(f(s)(a)(0))
                            Dim p3() As Double = pt(f(s)(a + 1)(0))
                            Dim t2() As Double = vt(f(s)(a)(1))
                            Dim t3() As Double = vt(f(s)(a + 1)(1))
                            If a = 1 Then
                                mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                        New Vector(p2(0), p2(1), p2(2)), _
                                                        New Vector(p3(0), p3(1), p3(2)))
                            End If
                            Dim Alpha As Double = surf.GetAlpha
                            ' A face without texture coordinates (t1 is the empty vt(0)) is drawn
                            ' in the material's colours below.
                            If Not surf.GetMyTexture Is Nothing AndAlso t1 IsNot Nothing Then
                                ' With the alpha test on, fragments whose alpha is 0.1 or less are
                                ' discarded instead of blended.
                                Gl.glAlphaFunc(Gl.GL_GREATER, 0.1)
                                Gl.glEnable(Gl.GL_ALPHA_TEST)
                                Gl.glEnable(Gl.GL_TEXTURE_2D)

                                Gl.glBindTexture(Gl.GL_TEXTURE_2D, surf.GetMyTexture.glTexture)

                                Gl.glTexEnvi(Gl.GL_TEXTURE_ENV, Gl.GL_TEXTURE_ENV_MODE, 34160)
                                Gl.glColor4f(1.0F, 1.0F, 1.0F, Alpha)
                                Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, New Single() {1.0F, 1.0F, 1.0F, Alpha})
                                Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, (surf.GetRoughness + 1D))
                                Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                                Gl.glBegin(Gl.GL_TRIANGLES)
                                Gl.glTexCoord2d(t1(0), t1(1)) : Gl.glVertex3f(p1(0), p1(1), p1(2))
                                Gl.glTexCoord2d(t2(0), t2(1)) : Gl.glVertex3f(p2(0), p2(1), p2(2))
                                Gl.glTexCoord2d(t3(0), t3(1)) : Gl.glVertex3f(p3(0), p3(1), p3(2))
                                Gl.glEnd()
                            Else
                                Gl.glDisable(Gl.GL_TEXTURE_2D)
                                Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0)
                                If surf.GetAlpha <> 1 Then
                                    Gl.glEnable(Gl.GL_BLEND)
                                    Gl.glBlendFunc(Gl.GL_SRC_ALPHA, Gl.GL_ONE_MINUS_SRC_ALPHA)
                                End If
                                Dim diffusec As Color3d = surf.GetDiffuse
                                Dim ambientc As Color3d = surf.GetAmbientColor
                                Dim emissionc As Color3d = surf.GetSpecularColor
                                Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, New Single() {(ambientc.R * 0.1R), (ambientc.G * 0.1R), (ambientc.B * 0.1R), Alpha})
                                ' Untextured faces in shaded mode use the material's diffuse at
                                ' 0.9, while ambient and specular stay at 0.1.
                                Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_DIFFUSE, New Single() {(diffusec.R * 0.9R), (diffusec.G * 0.9R), (diffusec.B * 0.9R), Alpha})
                                Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_SPECULAR, New Single() {(emissionc.R * 0.1R), (emissionc.G * 0.1R), (emissionc.B * 0.1R), Alpha})
                                Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, (surf.GetRoughness + 1D))
                                Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                                Gl.glBegin(Gl.GL_TRIANGLES)
                                Gl.glVertex3f(p1(0), p1(1), p1(2))
                                Gl.glVertex3f(p2(0), p2(1), p2(2))
                                Gl.glVertex3f(p3(0), p3(1), p3(2))
                                Gl.glEnd()
                            End If
                        Next
                    Next
                End If
                ' Tri rows here set no material or texture, so they draw with whatever state the
                ' previous face left, or with the defaults that regen set.
                If Tri IsNot Nothing Then
                    For s2 = 0 To Tri.Count - 1
                        Dim p1() As Double = pt(Tri(s2)(1))
                        Dim p2() As Double = pt(Tri(s2)(2))
                        Dim p3() As Double = pt(Tri(s2)(3))
                        If s2 = 0 OrElse Tri(s2)(0) <> Tri(s2 - 1)(0) Then
                            mesh = mesh.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                    New Vector(p2(0), p2(1), p2(2)), _
                                                    New Vector(p3(0), p3(1), p3(2)))
                        End If

                        Gl.glNormal3f(mesh.X, mesh.Y, mesh.Z)
                        Gl.glBegin(Gl.GL_TRIANGLES)
                        Gl.glVertex3f(p1(0), p1(1), p1(2))
                        Gl.glVertex3f(p2(0), p2(1), p2(2))
                        Gl.glVertex3f(p3(0), p3(1), p3(2))
                        Gl.glEnd()
                    Next
                End If
        End Select
        ' When wire mode was overridden only for this mesh, texturing is turned off and regen's
        ' default material is restored, so the next entity does not draw with this mesh's last
        ' material.
        If color1 = RenderModes.Wiremode And ActiveDoc1.RenderMode <> RenderModes.Wiremode Then
            Gl.glDisable(Gl.GL_TEXTURE_2D)
            Gl.glBindTexture(Gl.GL_TEXTURE_2D, 0)
            Gl.glColorMaterial(Gl.GL_FRONT, Gl.GL_AMBIENT_AND_DIFFUSE)
            Dim ambient() As Single = {0.5F, 0.5F, 0.5F, 1.0F}
            Dim diffuse() As Single = {0.7F, 0.7F, 0.7F, 1.0F}
            Dim specular() As Single = {1.0F, 1.0F, 1.0F, 1.0F}
            Dim emission() As Single = {0.0F, 0.0F, 0.0F, 1.0F}
            Dim shininess As Single = 100.0F
            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, ambient)
            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_DIFFUSE, diffuse)
            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_SPECULAR, specular)
            Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_EMISSION, emission)
            Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, shininess)
        End If
        ActiveDoc1.RenderMode = color1
    End Sub
    ''' <summary>
    ''' Produces a copy with its own pt, vt, vn, f, Groups and Materials arrays and its own
    ''' GCHandle; it starts from MemberwiseClone, so value fields such as ID and Center are copied,
    ''' and Contours, ContoursTexture and Tri still refer to this object's arrays.
    ''' </summary>
    Public Overrides Sub Clone(ByRef obj As Entity)
        Dim tridata As New ObjeYeni

        tridata = MemberwiseClone()
        Dim obj1 As GCHandle = New GCHandle()
        obj1 = GCHandle.Alloc(tridata)
        ' The clone gets its own handle but is not added to any layer collection here.
        tridata.Handle = GCHandle.ToIntPtr(obj1)
        obj1 = Nothing
        ' The rows are reallocated, so editing the clone's points or faces does not touch this
        ' object's rows.
        ReDim tridata.pt(Me.pt.Count - 1)
        ReDim tridata.vt(Me.vt.Count - 1)
        If Not vn Is Nothing Then
            ReDim tridata.vn(Me.vn.Count - 1)
        End If
        ReDim tridata.f(Me.f.Count - 1)
        ReDim tridata.Materials(Me.Materials.Count - 1)
        ' Starts at 1 like the other point loops, so tridata.pt(0) stays Nothing.
        For i = 1 To Me.pt.Count - 1
            ReDim tridata.pt(i)(2)
            tridata.pt(i)(0) = Me.pt(i)(0)
            tridata.pt(i)(1) = Me.pt(i)(1)
            tridata.pt(i)(2) = Me.pt(i)(2)
        Next
        For i = 1 To Me.vt.Count - 1
            ReDim tridata.vt(i)(1)
            tridata.vt(i)(0) = Me.vt(i)(0)
            tridata.vt(i)(1) = Me.vt(i)(1)
        Next
        If Not vn Is Nothing Then
            ' Every normal from index 1 on is copied, whatever the number of points.
            If Me.vn.Count > 0 Then
                For i = 1 To Me.vn.Count - 1
                    If Not vn(i) Is Nothing Then
                        ReDim tridata.vn(i)(2)
                        tridata.vn(i)(0) = Me.vn(i)(0)
                        tridata.vn(i)(1) = Me.vn(i)(1)
                        tridata.vn(i)(2) = Me.vn(i)(2)
                    End If
                Next
            End If
        End If
        ' Groups must not be Nothing here, and neither may pt, vt, f or Materials above, since
        ' each Count is read without a check.
        ReDim tridata.Groups(Me.Groups.Count - 1)
        For i = 0 To Me.Groups.Count - 1
            tridata.Groups(i) = Me.Groups(i)
        Next
        ' Each corner is copied field by field, all eight fields.
        For i = 0 To Me.f.Count - 1
            ReDim tridata.f(i)(Me.f(i).Count - 1)
            For s = 0 To Me.f(i).Count - 1
                ReDim tridata.f(i)(s)(7)
                tridata.f(i)(s)(0) = Me.f(i)(s)(0)
                tridata.f(i)(s)(1) = Me.f(i)(s)(1)
                tridata.f(i)(s)(2) = Me.f(i)(s)(2)
                tridata.f(i)(s)(3) = Me.f(i)(s)(3)
                tridata.f(i)(s)(4) = Me.f(i)(s)(4)
                tridata.f(i)(s)(5) = Me.f(i)(s)(5)
                tridata.f(i)(s)(6) = Me.f(i)(s)(6)
                tridata.f(i)(s)(7) = Me.f(i)(s)(7)
            Next
        Next
        ReDim tridata.Materials(Me.Materials.Count - 1)
        For i = 0 To Me.Materials.Count - 1
            tridata.Materials(i) = Me.Materials(i)
        Next
        ' obj is assigned before the matrix is set, which works because tridata refers to the same
        ' object.
        obj = tridata

        Dim arrayMatrix(15) As Single
        For i = 0 To 15
            arrayMatrix(i) = matrix(i)
        Next
        ' The clone's matrix keeps the rotation axes but has zero translation, while its Center
        ' still equals this object's Center.
        arrayMatrix(12) = 0.0
        arrayMatrix(13) = 0.0
        arrayMatrix(14) = 0.0
        tridata.matrix = arrayMatrix
    End Sub
    ''' <summary>
    ''' Scales every point about the object-space origin by the components of p1; regen then
    ''' rebuilds the holes and the display list, and BBoxupdate rebuilds the box from the new
    ''' points. For example, p1 (2,2,1) turns point (1,3,4) into (2,6,4).
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        For i = 1 To pt.Count - 1
            pt(i)(0) *= p1.X
            pt(i)(1) *= p1.Y
            pt(i)(2) *= p1.Z
        Next

        regen()
        BBoxupdate()
    End Sub
    ''' <summary>
    ''' Rebuilds Tri for faces with holes, sets the default lighting material and the texture and
    ''' colour-material switches for the current mode, and recompiles list ID from Draw.
    ''' </summary>
    Public Overrides Sub regen()
        If Not Contours Is Nothing Then
            ' TriangulateAyarla runs once per contour, so a face with two holes is triangulated
            ' twice; each run replaces that face's rows using all of its contours, so the result
            ' is the same.
            For i = 0 To Contours.Count - 1
                TriangulateAyarla(Contours(i)(0))
            Next
        End If
        Gl.glEnable(Gl.GL_LIGHTING)
        Gl.glColorMaterial(Gl.GL_FRONT, Gl.GL_AMBIENT_AND_DIFFUSE)
        Dim ambient() As Single = {0.5F, 0.5F, 0.5F, 1.0F}
        Dim diffuse() As Single = {0.7F, 0.7F, 0.7F, 1.0F}
        Dim specular() As Single = {1.0F, 1.0F, 1.0F, 1.0F}
        Dim emission() As Single = {0.0F, 0.0F, 0.0F, 1.0F}
        Dim shininess As Single = 100.0F
        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_AMBIENT, ambient)
        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_DIFFUSE, diffuse)
        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_SPECULAR, specular)
        Gl.glMaterialfv(Gl.GL_FRONT, Gl.GL_EMISSION, emission)
        Gl.glMaterialf(Gl.GL_FRONT, Gl.GL_SHININESS, shininess)

        Select Case ActiveDoc1.RenderMode
            Case Is = RenderModes.Wiremode
                Gl.glDisable(Gl.GL_TEXTURE_2D)
                Gl.glEnable(Gl.GL_COLOR_MATERIAL)
            Case Is = RenderModes.ShadedWireMode
                Gl.glDisable(Gl.GL_COLOR_MATERIAL)
                Gl.glDisable(Gl.GL_TEXTURE_2D)
            Case Is = RenderModes.ShadedMode
                Gl.glDisable(Gl.GL_COLOR_MATERIAL)
                Gl.glEnable(Gl.GL_TEXTURE_2D)
        End Select
        ' The old list under ID is deleted before recompiling; because Draw's GL calls are only
        ' recorded, the mode chosen inside Draw stays fixed in the list until the next regen.
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        Draw()
        Gl.glEndList()

    End Sub
    ''' <summary>
    ''' Triangulates face fno with each of its own contours as a hole. Rows of other faces in Tri
    ''' are kept, and earlier rows of face fno are replaced.
    ''' </summary>
    Sub TriangulateAyarla(ByVal fno As Integer)
        ' Without Contours nothing is done and Tri is left as it is.
        If Not Contours Is Nothing Then
            Dim tris As New List(Of TriangleEski)
            Dim coll1 As New Collection
            Dim region1 As New reginfo
            ' Region 1 is the outer boundary, the face's corners in order, so indices into
            ' SegmentPtler here equal corner positions in f(fno).
            ReDim region1.SegmentPtler(0 To f(fno).Count - 1)
            For i = 0 To f(fno).Count - 1
                Dim p0() As Double = pt(f(fno)(i)(0))
                region1.SegmentPtler(i) = New Vector(p0(0), p0(1), p0(2))
            Next
            region1.RegionNo = 1
            coll1.Add(region1)

            For i = 0 To Contours.Count - 1
                If Contours(i)(0) <> fno Then Continue For

                region1 = New reginfo

                ' Element 0 of a contour is the face number, so a contour with k + 1 elements
                ' gives k hole points, with SegmentPtler(j - 1) holding pt(Contours(i)(j)).
                ReDim region1.SegmentPtler(0 To Contours(i).Count - 2)
                For j = 1 To Contours(i).Count - 1
                    Dim p0() As Double = pt(Contours(i)(j))
                    region1.SegmentPtler(j - 1) = New Vector(p0(0), p0(1), p0(2))
                Next
                ' RegionNo 2 + i encodes the contour index: a triangle vertex from region 5 comes
                ' from Contours(3).
                region1.RegionNo = 2 + i
                coll1.Add(region1)
            Next

            ' Each returned triangle gives, for each vertex, its region in Pn_Obj and its index
            ' within that region's SegmentPtler in Pn.
            tris = TriangulateEarClipping.Triangulate(coll1)
            ' An empty result leaves no rows for face fno, so Draw takes that face from f.
            Dim kept As New List(Of Integer())
            If Tri IsNot Nothing Then
                For Each row In Tri
                    ' Rows for other faces keep their order and come first, and the new rows for
                    ' fno are appended as one block, so each face's rows stay adjacent, as Draw's
                    ' normal reuse needs.
                    If row(0) <> fno Then kept.Add(row)
                Next
            End If
            ReDim Tri(0 To kept.Count + tris.Count - 1)
            kept.CopyTo(Tri)
            Dim p1 As Object
            Dim p2 As Object
            Dim p3 As Object
            Dim t1 As Integer
            Dim t2 As Integer
            Dim t3 As Integer
            Dim sıra As Integer = kept.Count
            For Each tr In tris

                ' Outer vertex: tr.P1 is a corner position, which gives the point from field 0 and
                ' the texture index from field 1.
                If tr.P1_Obj = 1 Then
                    p1 = f(fno)(tr.P1)(0)
                    t1 = f(fno)(tr.P1)(1)
                Else
                    ' Hole vertex: the region number minus 2 gives the contour, and tr.P1 + 1
                    ' skips its face-number element; P1_Obj 2 with P1 0, for example, reads
                    ' Contours(0)(1).
                    p1 = Contours(tr.P1_Obj - 2)(tr.P1 + 1)
                    ' Scans ContoursTexture(fno) for an entry equal to the point index; with no
                    ' match, t1 keeps the value it had for the previous triangle.
                    For e = 1 To ContoursTexture(fno).Count - 1
                        If p1 = ContoursTexture(fno)(e) Then
                            t1 = ContoursTexture(fno)(e)
                            Exit For
                        End If
                    Next
                End If

                If tr.P2_Obj = 1 Then
                    p2 = f(fno)(tr.P2)(0)
                    t2 = f(fno)(tr.P2)(1)
                Else
                    p2 = Contours(tr.P2_Obj - 2)(tr.P2 + 1)
                    For e = 1 To ContoursTexture(fno).Count - 1
                        If p2 = ContoursTexture(fno)(e) Then
                            t2 = ContoursTexture(fno)(e)
                            Exit For
                        End If
                    Next
                End If

                If tr.P3_Obj = 1 Then
                    p3 = f(fno)(tr.P3)(0)
                    t3 = f(fno)(tr.P3)(1)
                Else
                    p3 = Contours(tr.P3_Obj - 2)(tr.P3 + 1)
                    For e = 1 To ContoursTexture(fno).Count - 1
                        If p3 = ContoursTexture(fno)(e) Then
                            t3 = ContoursTexture(fno)(e)
                            Exit For
                        End If
                    Next
                End If

                ' A Tri row is {face, three pt indices, three texture values}; Draw reads only
                ' elements 0 to 3.
                Tri(sıra) = {fno, p1, p2, p3, t1, t2, t3}
                sıra += 1
            Next
        End If

    End Sub
    ''' <summary>
    ''' A linear scan of Tri; Draw calls it for each face, so the cost grows with the number of
    ''' faces times the Tri rows. An empty Tri array returns False, just as Nothing does.
    ''' </summary>
    Private Function TriHasFace(ByVal fno As Integer) As Boolean
        If Tri Is Nothing Then Return False
        For Each row In Tri
            If row(0) = fno Then Return True
        Next
        Return False
    End Function
    Public Overrides Function GetList() As String
        Return ""
    End Function
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub
    ''' <summary>
    ''' Gives the world-space box of the mesh: it passes the eight corners of the object box (BBox1
    ''' plus the extents in BBoxGen) through ToWorld with matrix, adds Center, and takes the
    ''' per-axis minimum and maximum. BBoxupdate must have run first, so that BBoxGen holds extents.
    ''' </summary>
    Public Sub GetAbsoluteBoundingBox(ByRef pMin As Vector, ByRef pMax As Vector)
        Dim points(7) As Vector
        points(0) = BBox1
        ' Corners 0-3 go round the bottom face at BBox1's z, and corners 4-7 go round the top face
        ' raised by the depth.
        points(1) = points(0) + New Vector(BBoxGen.X, 0, 0)
        points(2) = points(1) + New Vector(0, BBoxGen.Y, 0)
        points(3) = points(2) + New Vector(-BBoxGen.X, 0, 0)
        points(4) = BBox1 + New Vector(0, 0, BBoxGen.Z)
        points(5) = points(4) + New Vector(BBoxGen.X, 0, 0)
        points(6) = points(5) + New Vector(0, BBoxGen.Y, 0)
        points(7) = points(6) + New Vector(-BBoxGen.X, 0, 0)
        ' The ±1e11 start values are replaced by the first corner that lies within that range.
        pMin.X = 100000000000.0
        pMin.Y = 100000000000.0
        pMin.Z = 100000000000.0
        pMax.X = -100000000000.0
        pMax.Y = -100000000000.0
        pMax.Z = -100000000000.0
        Dim v As Vector
        For x = 0 To 7
            v = v.ToWorld(points(x), matrix) + Center
            If v.X < pMin.X Then pMin.X = v.X
            If v.Y < pMin.Y Then pMin.Y = v.Y
            If v.Z < pMin.Z Then pMin.Z = v.Z
            If v.X > pMax.X Then pMax.X = v.X
            If v.Y > pMax.Y Then pMax.Y = v.Y
            If v.Z > pMax.Z Then pMax.Z = v.Z
        Next
    End Sub
    ''' <summary>
    ''' Recomputes BBox1 as the minimum point and BBoxGen as the width, height and depth, and sets
    ''' the 2D BOundingBox from the x and y parts.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        BBox1.X = 100000000000.0
        BBox1.Y = 100000000000.0
        BBox1.Z = 100000000000.0
        BBoxGen.X = -100000000000.0
        BBoxGen.Y = -100000000000.0
        BBoxGen.Z = -100000000000.0
        ' Index 0 is skipped as in the other point loops; with no points the start values remain,
        ' and the width comes out as 2e11.
        For x = 1 To Me.pt.Count - 1
            Dim vecpt As Vector
            vecpt.X = pt(x)(0)
            vecpt.Y = pt(x)(1)
            vecpt.Z = pt(x)(2)

            If vecpt.X < BBox1.X Then BBox1.X = vecpt.X
            If vecpt.Y < BBox1.Y Then BBox1.Y = vecpt.Y
            If vecpt.Z < BBox1.Z Then BBox1.Z = vecpt.Z
            If vecpt.X > BBoxGen.X Then BBoxGen.X = vecpt.X
            If vecpt.Y > BBoxGen.Y Then BBoxGen.Y = vecpt.Y
            If vecpt.Z > BBoxGen.Z Then BBoxGen.Z = vecpt.Z

        Next
        Dim tw As Double = Math.Abs(BBox1.X - BBoxGen.X)
        Dim th As Double = Math.Abs(BBox1.Y - BBoxGen.Y)
        Dim td As Double = Math.Abs(BBox1.Z - BBoxGen.Z)

        ' A width or height below 0.001 becomes 0.01 so the 2D box never has zero size, as for a
        ' mesh lying flat in a YZ plane; the depth is not clamped.
        If tw < 0.001 Then
            tw = 0.01
        End If
        If th < 0.001 Then
            th = 0.01
        End If
        BOundingBox.X = BBox1.X
        BOundingBox.Y = BBox1.Y
        BOundingBox.Width = tw
        BOundingBox.Height = th

        ' From here on BBoxGen holds extents; x from 2 to 5, for example, leaves BBox1.X at 2 and
        ' BBoxGen.X at 3.
        BBoxGen.X = tw
        BBoxGen.Y = th
        BBoxGen.Z = td
    End Sub
    ''' <summary>
    ''' Draws a preview at the shifted position from list ID, then restores Center and matrix,
    ''' so nothing is committed.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)

        ' Polygon mode and culling are changed for the preview and are not restored here.
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
        Gl.glDisable(Gl.GL_CULL_FACE)
        Dim OldCenter As New Vector(Center.X, Center.Y, Center.Z)
        Center.X += dx
        Center.Y += dy
        Center.Z += dz
        ' Only the translation column changes; the list was compiled in object space, so
        ' glMultMatrixf places it at the shifted Center.
        matrix(12) = Center.X
        matrix(13) = Center.Y
        matrix(14) = Center.Z

        Gl.glPushMatrix()
        Gl.glMultMatrixf(matrix)
        Gl.glCallList(ID)
        Gl.glPopMatrix()
        Center = OldCenter
        matrix(12) = Center.X
        matrix(13) = Center.Y
        matrix(14) = Center.Z
    End Sub
    ''' <summary>
    ''' Commits a move by shifting Center and copying it into the translation part of matrix; the
    ''' points in pt do not change, so the compiled list stays valid.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)

        Center += New Vector(dx, dy, dz)
        matrix(12) = Center.X
        matrix(13) = Center.Y
        matrix(14) = Center.Z
    End Sub
    ''' <summary>
    ''' Center is taken relative to p1, passed with EksenPt2 and Aci to RotatePoint, and moved back
    ''' by p1, and the three axis columns of matrix are turned with the same call; pt is not
    ''' changed.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Center = RotatePoint(Center - p1, EksenPt2, Aci) + p1
        matrix(12) = Center.X
        matrix(13) = Center.Y
        matrix(14) = Center.Z
        ' The axis columns are directions, so they go to RotatePoint without the p1 offset.
        Dim X_Vec As New Vector(matrix(0), matrix(1), matrix(2))
        Dim Y_Vec As New Vector(matrix(4), matrix(5), matrix(6))
        Dim Z_Vec As New Vector(matrix(8), matrix(9), matrix(10))

        X_Vec = RotatePoint(X_Vec, EksenPt2, Aci)
        Y_Vec = RotatePoint(Y_Vec, EksenPt2, Aci)
        Z_Vec = RotatePoint(Z_Vec, EksenPt2, Aci)

        matrix(0) = X_Vec.X
        matrix(1) = X_Vec.Y
        matrix(2) = X_Vec.Z
        matrix(4) = Y_Vec.X
        matrix(5) = Y_Vec.Y
        matrix(6) = Y_Vec.Z
        matrix(8) = Z_Vec.X
        matrix(9) = Z_Vec.Y
        matrix(10) = Z_Vec.Z

    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)


    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)

    End Sub
    ''' <summary>
    ''' Averages face normals into vn for the points of corners whose field 3 equals the group and
    ''' whose field 4 equals the smoothing number, then points field 2 of every corner at its own
    ''' point index.
    ''' </summary>
    Public Sub mysecilenismooth(ByVal GrupNosMMOTHNO As String)
        ' The string is split at the comma, so "2,1" gives group 2 and smoothing 1; a string
        ' without a comma fails on index 1.
        Dim GrupNo As Integer = GrupNosMMOTHNO.Split(",")(0)
        Dim MMothNo As Integer = GrupNosMMOTHNO.Split(",")(1)

        ' vn is resized to one row per point when it is missing or of another length; ReDim
        ' without Preserve drops any normals already stored.
        If vn Is Nothing Then ReDim vn(0 To pt.Count - 1)

        If vn.Count <> pt.Count Then ReDim vn(0 To pt.Count - 1)

        ' ptinFacesList(p) collects the faces that have a matching corner at point p, and ptids
        ' collects the distinct points found.
        Dim ptinFacesList(0 To pt.Count - 1) As ArrayList

        For s1 = 0 To pt.Count - 1
            ptinFacesList(s1) = New ArrayList
        Next
        Dim ptids As New ArrayList
        For s1 = 0 To f.Count - 1
            For a1 = 0 To f(s1).Count - 1
                If f(s1)(a1)(3) = GrupNo Then
                    If f(s1)(a1)(4) = MMothNo Then

                        ' With smoothing 0, matching corners are changed to 1.
                        If MMothNo = 0 Then f(s1)(a1)(4) = 1

                        ptinFacesList(f(s1)(a1)(0)).Add(s1)
                        If Not ptids.Contains(f(s1)(a1)(0)) Then
                            ptids.Add(f(s1)(a1)(0))
                        End If
                    End If
                End If
            Next
        Next

        ' Group 0 with smoothing 0 also gathers corners already at 1, so they are averaged
        ' together with the ones just changed.
        If GrupNo = 0 And MMothNo = 0 Then
            For s1 = 0 To f.Count - 1
                For a1 = 0 To f(s1).Count - 1
                    ' A corner matches when it is in group 0 with smoothing 0 or 1 and its face is
                    ' not yet listed for its point.
                    If f(s1)(a1)(3) = GrupNo And (f(s1)(a1)(4) = MMothNo Or f(s1)(a1)(4) = 1) And Not ptinFacesList(f(s1)(a1)(0)).Contains(s1) Then
                        f(s1)(a1)(4) = 1
                        ptinFacesList(f(s1)(a1)(0)).Add(s1)
                        If Not ptids.Contains(f(s1)(a1)(0)) Then
                            ptids.Add(f(s1)(a1)(0))
                        End If
                    End If
                Next
            Next
        End If

        Dim sum1 As Integer = 0
        Dim avgnormal As New Vector

        Dim vecnormal As Vector
        For Each pt1 In ptids
            avgnormal.X = 0 : avgnormal.Y = 0 : avgnormal.Z = 0 : sum1 = 0
            For Each f1 In ptinFacesList(pt1)
                ' Each face's normal comes from its first three corners only.
                Dim p1ind As Integer = f(f1)(0)(0)
                Dim p2ind As Integer = f(f1)(1)(0)
                Dim p3ind As Integer = f(f1)(2)(0)

                Dim p1 As New Vector(Me.pt(p1ind)(0), Me.pt(p1ind)(1), Me.pt(p1ind)(2))
                Dim p2 As New Vector(Me.pt(p2ind)(0), Me.pt(p2ind)(1), Me.pt(p2ind)(2))
                Dim p3 As New Vector(Me.pt(p3ind)(0), Me.pt(p3ind)(1), Me.pt(p3ind)(2))
                avgnormal += vecnormal.CalcNormal(p1, p2, p3) : sum1 += 1

            Next
            If sum1 > 0 Then
                ' Dividing by the count does not change the direction, and norm gives unit length;
                ' faces with normals (0,0,1) and (1,0,0) give (0.5,0,0.5), which is stored as
                ' about (0.707,0,0.707).
                avgnormal /= sum1
                avgnormal = avgnormal.norm
                vn(pt1) = {avgnormal.X, avgnormal.Y, avgnormal.Z}
            End If
        Next

        ptids = Nothing : ptinFacesList = Nothing

        ' This runs over all corners, not only the matching ones.
        For s1 = 0 To f.Count - 1
            For a1 = 0 To f(s1).Count - 1
                f(s1)(a1)(2) = f(s1)(a1)(0)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Splits non-planar faces from the given list into triangles: a face goes into ds when any fan
    ''' triangle's normal differs from the first one's by more than 0.0001 in any component.
    ''' </summary>
    Public Sub FaceNormalControl(ByVal ptfaceler As List(Of Integer))
        Dim ds As New ArrayList
        Dim MyNormal As Vector
        For s1 = 0 To ptfaceler.Count - 1
            Dim f1()() As Integer = f(ptfaceler(s1))
            Dim p1() As Double = pt(f1(0)(0))
            Dim p2() As Double = pt(f1(1)(0))
            Dim p3() As Double = pt(f1(2)(0))
            MyNormal = MyNormal.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                             New Vector(p2(0), p2(1), p2(2)), _
                                                             New Vector(p3(0), p3(1), p3(2)))

            ' a = 1 repeats the first triangle and always matches; a face can be added to ds more
            ' than once, which the later Contains test absorbs.
            For a1 = 1 To (f1.Count - 2)
                p2 = pt(f1(a1)(0))
                p3 = pt(f1(a1 + 1)(0))
                Dim MyNormal1 As Vector = MyNormal.CalcNormal(New Vector(p1(0), p1(1), p1(2)), _
                                                      New Vector(p2(0), p2(1), p2(2)), _
                                                      New Vector(p3(0), p3(1), p3(2)))
                If Math.Abs(MyNormal.X - MyNormal1.X) > 0.0001 Or _
                Math.Abs(MyNormal.Y - MyNormal1.Y) > 0.0001 Or _
                Math.Abs(MyNormal.Z - MyNormal1.Z) > 0.0001 Then
                    ds.Add(ptfaceler(s1))

                End If
            Next
        Next

        ' All listed faces, planar or not, are re-triangulated for holes before f is rebuilt.
        For s1 = 0 To ptfaceler.Count - 1
            TriangulateAyarla(ptfaceler(s1))
        Next

        Dim yenifs As New List(Of Integer()())()
        ' The For bound is evaluated once, so triangles that yenifaceUret3 appends to f during the
        ' loop are not visited.
        For s1 = 0 To f.Count - 1
            If Not ds.Contains(s1) Then
                yenifs.Add(f(s1))
            Else
                ' A flagged face with n corners is replaced by n - 2 triangles in fan order; a
                ' pentagon at index 3, for example, becomes faces 3, 4 and 5, and the old face 4
                ' moves to 6.
                For a1 = 1 To (f(s1).Count - 2)
                    Dim myp1 As Object = f(s1)(0)(0)
                    Dim myp2 As Object = f(s1)(a1)(0)
                    Dim myp3 As Object
                    If a1 < f(s1).Count - 1 Then
                        myp3 = f(s1)(a1 + 1)(0)
                    Else
                        myp3 = f(s1)(0)(0)
                    End If

                    yenifaceUret3(s1, myp1, myp2, myp3)
                    ' The triangle just appended is the last element of f; it is taken into
                    ' yenifs, and the appended tail of f disappears when f is replaced below.
                    yenifs.Add(f(f.Count - 1))

                Next
            End If
        Next
        f = yenifs.ToArray

        ds = Nothing
        yenifs = Nothing

    End Sub
    ''' <summary>
    ''' Appends one triangle to f. Corner t takes fields 1 to 6 from the corner of face benzerf
    ''' that holds its point.
    ''' </summary>
    Sub yenifaceUret3(ByVal benzerf As Integer, ByVal p1 As Integer, ByVal p2 As Integer, ByVal p3 As Integer)
        ' ReDim Preserve grows f by one face at index yenic and keeps the existing faces.
        Dim yenic As Integer = f.Count
        ReDim Preserve f(0 To yenic)
        ReDim f(yenic)(2)
        For t = 0 To 2
            ReDim f(yenic)(t)(7)
            Select Case t
                Case Is = 0
                    f(yenic)(t)(0) = p1
                Case Is = 1
                    f(yenic)(t)(0) = p2
                Case Is = 2
                    f(yenic)(t)(0) = p3
            End Select

            ' If the point is not found in benzerf, the corner at the same position t supplies the
            ' fields; with benzerf points 10, 11, 12 and 13, for example, a new corner at point 12
            ' takes its fields from k = 2.
            Dim c As Integer = t
            For k = 0 To f(benzerf).Count - 1
                If f(benzerf)(k)(0) = f(yenic)(t)(0) Then
                    c = k
                    Exit For
                End If
            Next
            f(yenic)(t)(1) = f(benzerf)(c)(1)
            f(yenic)(t)(2) = f(benzerf)(c)(2)
            f(yenic)(t)(3) = f(benzerf)(c)(3)
            f(yenic)(t)(4) = f(benzerf)(c)(4)
            f(yenic)(t)(5) = f(benzerf)(c)(5)
            f(yenic)(t)(6) = f(benzerf)(c)(6)
            f(yenic)(t)(7) = 0
        Next
    End Sub
#Region "ListBoxdata"
    ''' <summary>
    ''' Reads and writes the Name field, so SolidName and Name always hold the same value.
    ''' </summary>
    Public Property SolidName As String
        Get
            Return Name

        End Get
        Set(ByVal value As String)
            Name = value
        End Set
    End Property
    <TypeConverter(GetType(MatTypeConverter)), Category("Material"), DefaultValue(""), _
    Description("Materyal")> _
    Public Property Material As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region
End Class
