' Defines a camera entity that registers itself in a document layer and draws its mesh through
' OpenGL as a wireframe. The full constructor sets type, colour, line type and layer, then adds a
' GCHandle pointer for itself to the layer's CollectionEntities. The Posx, PosY and PosZ setters
' write both Center and the translation slots of the 16-element matrix, keeping the two equal.
' Draw reads the face and vertex data inherited from ObjeYeni.
Imports Tao.OpenGl

Public Class CameraObj
    Inherits ObjeYeni
    Public Position As Vector
    Public Forward As Vector
    Public Up As Vector
    Public Right As Vector
    Private _zoom As Double = 1.0

    Public Sub New()

    End Sub
    ' Standart Onde Doğru Bakan Kamera Olusturma
    Public Sub New(ByVal ID As Integer, ByVal position As Vector, ByVal forward As Vector, ByVal up As Vector, ByVal right As Vector, zoom As Double)
        Me.Position = position
        Me.Forward = forward 'Yandan Yana
        Me.Up = up
        Me.Right = right 'Alttan Yukari
        _zoom = zoom
        Me.Type = ObjType.Camera
        Me.TypeAlt = EntityTypeDik.EnvCamera_700
        Me.ID = ID
        Me._Color = New AciColor(1, 1, 1)
        Me.MyLineType = ActiveDoc1.LineTypesCollection(1)
        Me.Layer = ada.adp.Bt() '"LightWeight"
        ' The layer object comes from a chain of late-bound property reads on ActiveDoc1, and the
        ' last read takes the same string that was just assigned to Layer.
        Me._Layer = CallByName(CallByName(CallByName(ActiveDoc1, ada.adp.Cg(), CallType.Get), ada.adp.CH(), CallType.Get), ada.adp.Dt(), CallType.Get, ada.adp.Bt())
        Dim gch As New Runtime.InteropServices.GCHandle
        ' A GCHandle of the default Normal type keeps this camera reachable until the handle is
        ' freed, and its IntPtr is what the layer stores in place of the object.
        gch = Runtime.InteropServices.GCHandle.Alloc(Me)
        Me.Handle = Runtime.InteropServices.GCHandle.ToIntPtr(gch)
        Me._Layer.CollectionEntities.Add(Me.Handle)
        ' Indices 12, 13 and 14 of these sixteen values hold the translation, matching a
        ' column-major OpenGL 4x4 matrix.
        Me.matrix = New Single(15) {}
    End Sub
    ''' <summary>
    ''' Duzgunleme Kamera Olusturma
    ''' </summary>
    Public Shared Function Create(ByVal pos As Vector, ByVal lookat As Vector, ByVal zoom As Double) As CameraObj
        Dim d As Vector = (lookat - pos).norm()
        Dim vrefUp As New Vector(0.0, 0.0, -1.0)
        Dim vr As Vector = vrefUp.crossProduct(vrefUp, d).norm()
        Dim vu As Vector = vr.crossProduct(vr, d).norm()
        Return Nothing
    End Function
    Public Sub update()
    End Sub
    ''' <summary>
    ''' Lighting and culling are off and polygons are drawn as lines, so every triangle appears as
    ''' an outline from both sides. Afterwards culling is re-enabled, the line width returns to 1
    ''' and front faces go back to fill.
    ''' </summary>
    Public Overrides Sub Draw()
        Dim i As Integer
        GL.glPushMatrix()
        GL.glDisable(GL.GL_LIGHTING)

        GL.glDisable(GL.GL_CULL_FACE)

        GL.glPolygonMode(GL.GL_FRONT_AND_BACK, GL.GL_LINE)
        GL.glLineWidth(2)
        If ColorDrawing = False Then GL.glColor3f(1, 1, 1)
        GL.glBegin(GL.GL_TRIANGLES)

        ' Without Tri, each polygon f(i) is fanned from its first corner: five corners give
        ' triangles (0,1,2), (0,2,3) and (0,3,4) as j runs from 1 to 3. The normal is computed at
        ' j = 1 and reused for the rest of that fan.
        If Tri Is Nothing Then
            ' add indices to 3 vertices with their normals.

            Dim p1(), p2(), p3() As Double
            Dim Veka As Vector
            For i = 0 To f.Count - 1
                p1 = pt(f(i)(0)(0))
                For j As Integer = 1 To f(i).Count - 2
                    p2 = pt(f(i)(j)(0))
                    p3 = pt(f(i)(j + 1)(0))
                    If j = 1 Then Veka = Veka.CalcNormal(New Vector(p1(0), p1(1), p1(2)), New Vector(p2(0), p2(1), p2(2)), New Vector(p3(0), p3(1), p3(2)))
                    GL.glNormal3f(Veka.X, Veka.Y, Veka.Z)
                    GL.glVertex3f(p1(0), p1(1), p1(2))
                    GL.glVertex3f(p2(0), p2(1), p2(2))
                    GL.glVertex3f(p3(0), p3(1), p3(2))
                Next
            Next
        Else
            ' add indices to 3 vertices with their normals.
            Dim p1(), p2(), p3() As Double
            Dim Veka As Vector
            For i = 0 To Tri.Count - 1
                p1 = pt(Tri(i)(1))
                p2 = pt(Tri(i)(2))
                p3 = pt(Tri(i)(3))
                If i = 0 Then Veka = Veka.CalcNormal(New Vector(p1(0), p1(1), p1(2)), New Vector(p2(0), p2(1), p2(2)), New Vector(p3(0), p3(1), p3(2)))
                GL.glNormal3f(Veka.X, Veka.Y, Veka.Z)
                GL.glVertex3f(p1(0), p1(1), p1(2))
                GL.glVertex3f(p2(0), p2(1), p2(2))
                GL.glVertex3f(p3(0), p3(1), p3(2))
            Next
        End If

        GL.glEnd()
        GL.glLineWidth(1)

        GL.glEnable(GL.GL_CULL_FACE)
        GL.glDisable(GL.GL_LINE_STIPPLE)

        GL.glPolygonMode(GL.GL_FRONT, GL.GL_FILL)

        GL.glDisable(GL.GL_LIGHTING)
        GL.glPopMatrix()

    End Sub

    <ComponentModel.DisplayName("Zoom")>
    <ComponentModel.Category("Camera")>
    <ComponentModel.DefaultValue("1.0")>
    <ComponentModel.ReadOnly(False)>
    Public Property Zoom As Double
        Get
            ' The getter rounds to two decimals, so 1.234 shows as 1.23 while _zoom keeps the full
            ' value.
            Return Math.Round(_zoom, 2)
        End Get
        Set(ByVal Value As Double)
            ' Values of 0.01 or below, including zero and negatives, are ignored and leave the
            ' zoom unchanged.
            If Value > 0.01 Then _zoom = Value
        End Set
    End Property

    <ComponentModel.DisplayName("Position X")>
    <ComponentModel.Category("Geometri")>
    <ComponentModel.DefaultValue("0.0")>
    <ComponentModel.ReadOnly(False)>
    Public Property Posx As Double
        Get
            Return Math.Round(Center.X, 2)
        End Get
        Set(ByVal Value As Double)
            Center.X = Value
            matrix(12) = Center.X
        End Set
    End Property
    <ComponentModel.DisplayName("Position Y")>
    <ComponentModel.Category("Geometri")>
    <ComponentModel.DefaultValue("0.0")>
    <ComponentModel.ReadOnly(False)>
    Public Property PosY As Double
        Get
            Return Math.Round(Center.Y, 2)
        End Get
        Set(ByVal Value As Double)
            Center.Y = Value
            matrix(13) = Center.Y
        End Set
    End Property
    <ComponentModel.DisplayName("Position Z")>
    <ComponentModel.Category("Geometri")>
    <ComponentModel.DefaultValue("0.0")>
    <ComponentModel.ReadOnly(False)>
    Public Property PosZ As Double
        Get
            Return Math.Round(Center.Z, 2)
        End Get
        Set(ByVal Value As Double)
            Center.Z = Value
            matrix(14) = Center.Z
        End Set
    End Property
End Class
