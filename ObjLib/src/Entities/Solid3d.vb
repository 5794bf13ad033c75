Imports Tao.OpenGl

''' <summary>
''' A 3D solid built by the box command, Type 12. pt holds its corners as x, y, z triples relative
''' to Center; tri lists triangle corners as (point, normal, texture coordinate) index triples, nine
''' values a triangle; n and tx are the normal and texture coordinate tables; Faces lists each face
''' as {corner count, face, face, six unused values, then point and texture indexes in pairs}.
''' matrix is the OpenGL (column-major) placement: its rotation columns and, in 12 to 14, Center.
''' </summary>
Public Class Solid3d
    Inherits ObjeYeni
    Public Shadows pt() As Double
    Public Shadows tri() As Integer
    Public n() As Double
    Public tx() As Double
    Public TextureName As String
    Public Faces()() As Integer
    ''' <summary>
    ''' A block insert that follows the solid when it is moved.
    ''' </summary>
    Public BagliinsertObject As BlockInsert

    Public Sub New()
        ReDim matrix(15)
        matrix(0) = 1 : matrix(5) = 1 : matrix(10) = 1 : matrix(15) = 1
    End Sub
    ''' <summary>
    ''' tri, n and tx are given by the caller after construction, before BBoxupdate and regen.
    ''' </summary>
    Public Sub New(ByVal pt() As Double, ByVal Faces()() As Integer, ByVal Center As Vector, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal lineweight1 As LineWeight)
        Me.New()
        Type = EntityType.Solid
        Me.ID = ID
        Me.pt = pt
        Me.Faces = Faces
        Me.Center = Center
        _Layer = LayerName
        _Color = colors
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        KonumYaz()
        A.H.AddObjToCollection(Me)
    End Sub

    ''' <summary>
    ''' The solid of a mesh read by ReadObjFile (YeniObjeYap hands it on): the mesh's points from index 1 are the corners,
    ''' each face a face, fanned into triangles that take the normal of the face's first triangle.
    ''' </summary>
    Public Sub New(ByVal mesh As ObjeYeni)
        Me.New(mesh.pt.Skip(1).SelectMany(Function(p) p.Take(3)).ToArray, mesh.f.Select(Function(y, i) {y.Count, i, i, 0, 0, 0, 0, 0, 0}.Concat(y.SelectMany(Function(c) {c(0) - 1, c(1)})).ToArray).ToArray, mesh.Center, mesh.ID, mesh._Layer, mesh._Color, mesh._LineWeight)
        Dim t As New List(Of Integer), nn As New List(Of Double)
        For i As Integer = 0 To Faces.Count - 1
            Dim yuz As Integer() = Faces(i)
            Dim nv As New Vector
            For j As Integer = 1 To yuz(0) - 2
                If j = 1 Then nv = Vector.CalcNormal(Kose(yuz(9)), Kose(yuz(11)), Kose(yuz(13)))
                t.AddRange({yuz(9), i, 0, yuz(9 + 2 * j), i, 0, yuz(11 + 2 * j), i, 0})
            Next
            nn.AddRange({nv.X, nv.Y, nv.Z})
        Next
        tri = t.ToArray : n = nn.ToArray
        BBoxupdate()
        regen()
    End Sub

    Private Sub KonumYaz()
        matrix(12) = CSng(Center.X) : matrix(13) = CSng(Center.Y) : matrix(14) = CSng(Center.Z)
    End Sub
    Private Function Kose(ByVal i As Integer) As Vector
        Return New Vector(pt(i * 3), pt(i * 3 + 1), pt(i * 3 + 2))
    End Function
    ''' <summary>
    ''' A corner in drawing coordinates: turned by the matrix, then moved to Center.
    ''' </summary>
    Public Function DunyaNoktasi(ByVal i As Integer) As Vector
        Return Vector.ToWorld(Kose(i), matrix) + Center
    End Function

    Public Overrides Sub BBoxupdate()
        If pt Is Nothing OrElse pt.Count < 3 Then Exit Sub
        Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
        For i As Integer = 0 To pt.Count \ 3 - 1
            Dim v As Vector = DunyaNoktasi(i)
            minX = Math.Min(minX, v.X) : maxX = Math.Max(maxX, v.X)
            minY = Math.Min(minY, v.Y) : maxY = Math.Max(maxY, v.Y)
        Next
        BOundingBox.X = minX
        BOundingBox.Y = minY
        BOundingBox.Width = Math.Max(maxX - minX, 0.01)
        BOundingBox.Height = Math.Max(maxY - minY, 0.01)
        ' BBox1 and BBoxGen: the least corner and the size in the solid's own axes, as ObjeYeni keeps them (the gizmo's
        ' scale divides by the size).
        Dim eksen = Function(a As Integer) pt.Where(Function(v, i) i Mod 3 = a)
        BBox1 = New Vector(eksen(0).Min, eksen(1).Min, eksen(2).Min)
        BBoxGen = New Vector(eksen(0).Max, eksen(1).Max, eksen(2).Max) - BBox1
    End Sub
    Public Overrides Sub regen()
        KonumYaz()
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    ''' <summary>
    ''' Places the solid with its matrix and draws it.
    ''' </summary>
    Public Overrides Sub Draw()
        Gl.glPushMatrix()
        Gl.glMultMatrixf(matrix)
        If ID <> 0 AndAlso Not ColorDrawing Then Gl.glCallList(ID) Else drawalt()
        Gl.glPopMatrix()
    End Sub
    ''' <summary>
    ''' In the solid's own coordinates (the caller applies matrix): the triangles of tri with their
    ''' normals in the entity colour, then the face edges. While the selection pass draws, only
    ''' the edges are drawn, in its colour.
    ''' </summary>
    Public Overrides Sub drawalt()
        If pt Is Nothing Then Exit Sub
        If Not ColorDrawing AndAlso tri IsNot Nothing Then
            Dim c As AciColor = _Color
            If c Is Nothing OrElse (c.Index = 256 AndAlso Not c.UseTrueColor) Then c = _Layer.color
            Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glBegin(Gl.GL_TRIANGLES)
            For i As Integer = 0 To tri.Count - 3 Step 3
                Dim k As Integer = tri(i)
                If k * 3 + 2 > pt.Count - 1 Then Exit For
                Dim ni As Integer = tri(i + 1) * 3
                If n IsNot Nothing AndAlso ni + 2 <= n.Count - 1 Then Gl.glNormal3f(CSng(n(ni)), CSng(n(ni + 1)), CSng(n(ni + 2)))
                Gl.glVertex3d(pt(k * 3), pt(k * 3 + 1), pt(k * 3 + 2))
            Next
            Gl.glEnd()
            CizgiRengiAyarla()
        End If
        KenarCiz()
    End Sub
    Private Sub KenarCiz()
        If Faces Is Nothing Then Exit Sub
        For Each yuz As Integer() In Faces
            If yuz Is Nothing OrElse yuz.Count < 9 Then Continue For
            Gl.glBegin(Gl.GL_LINE_LOOP)
            For j As Integer = 0 To yuz(0) - 1
                If 9 + 2 * j > yuz.Count - 1 Then Exit For
                Dim k As Integer = yuz(9 + 2 * j)
                If k * 3 + 2 <= pt.Count - 1 Then Gl.glVertex3d(pt(k * 3), pt(k * 3 + 1), pt(k * 3 + 2))
            Next
            Gl.glEnd()
        Next
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)
        Gl.glMultMatrixf(matrix)
        KenarCiz()
        Gl.glPopMatrix()
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Center += New Vector(dx, dy, dz)
        KonumYaz()
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Move(rawcoord.X - Pt.X, rawcoord.Y - Pt.Y, rawcoord.Z - Pt.Z)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        MoveEnd(rawcoord.X - Pt.X, rawcoord.Y - Pt.Y, rawcoord.Z - Pt.Z)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Applies a change of direction to the three rotation columns of matrix.
    ''' </summary>
    Private Sub Eksenler(ByVal f As Func(Of Vector, Vector))
        For c As Integer = 0 To 2
            Dim v As Vector = f(New Vector(matrix(c * 4), matrix(c * 4 + 1), matrix(c * 4 + 2)))
            matrix(c * 4) = CSng(v.X) : matrix(c * 4 + 1) = CSng(v.Y) : matrix(c * 4 + 2) = CSng(v.Z)
        Next
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim tmp As Solid3d = Kopya()
        tmp.ID = 0
        tmp.RotateEnd(p1, EksenPt2, Aci)
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Center = A.H.Rotate_vector3D(Center - p1, EksenPt2, Aci) + p1
        Eksenler(Function(v) A.H.Rotate_vector3D(v, EksenPt2, Aci))
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim tmp As Solid3d = Kopya()
        tmp.ID = 0
        tmp.MirrorEnd(p1, p2)
        tmp.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim merkez As Vector = Center
        Center = AynaNokta(Center, p1, p2)
        Eksenler(Function(v) AynaNokta(merkez + v, p1, p2) - Center)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Center scales per axis about p1, and so do the corners in the solid's own axes.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Center = OlcekNokta(Center, p1, sFactor)
        For i As Integer = 0 To pt.Count - 3 Step 3
            pt(i) *= sFactor.X : pt(i + 1) *= sFactor.Y : pt(i + 2) *= sFactor.Z
        Next
        BBoxupdate()
        regen()
    End Sub
    Private Function Kopya() As Solid3d
        Dim s As Solid3d = DirectCast(Me.MemberwiseClone, Solid3d)
        If pt IsNot Nothing Then s.pt = DirectCast(pt.Clone, Double())
        If matrix IsNot Nothing Then s.matrix = DirectCast(matrix.Clone, Single())
        Return s
    End Function
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = Kopya()
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    ''' <summary>
    ''' The face edges seen from above.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If Faces Is Nothing OrElse pt Is Nothing Then Exit Sub
        For Each yuz As Integer() In Faces
            If yuz Is Nothing OrElse yuz.Count < 9 Then Continue For
            Dim sayfa As New List(Of PointF)
            For j As Integer = 0 To yuz(0) - 1
                If 9 + 2 * j > yuz.Count - 1 Then Exit For
                sayfa.Add(EkranNoktasi(DunyaNoktasi(yuz(9 + 2 * j)), Panpt, scale1))
            Next
            If sayfa.Count > 1 Then Gr.DrawPolygon(pen1, sayfa.ToArray)
        Next
    End Sub
    Public Overrides Function GetList() As String
        Return ListeBasligi() & "Center: " & Center.ToString & Chr(9) & "Corners: " & If(pt Is Nothing, 0, pt.Count \ 3) & Chr(9)
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
End Class
