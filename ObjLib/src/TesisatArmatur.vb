' A block-insert entity that draws the entities of a named block with OpenGL and keeps its
' bounding box and grip point in step with them. The constructor looks the block up in the active
' document and sets a unit scale and one grip. BBoxupdate walks the block's entities through
' GCHandle pointers, widens their extent by the rotated corners and offsets it by Origin. Draw
' sets the transform and colour, then calls Move(0,0,0), which pushes the same transform and has
' each block entity draw itself. Move restores Origin when it finishes.
Imports DotNetCoords
Imports Tao.OpenGl

Public Class TesisatArmatur
    Inherits BlockInsert
    ''' <summary>
    ''' Backing field for Power; _enerjili backs Enerjili, which Draw and Move read to choose the
    ''' drawing colour.
    ''' </summary>
    Public _power As Double
    Public _enerjili As Boolean
    ''' <summary>
    ''' Holds integer GCHandle values of entities; semby turns them back into entities to list their
    ''' IDs.
    ''' </summary>
    Public SembolYolu As ArrayList

    Public _Material As Surface
    Public Points As ArrayList
    Public faces As ArrayList
    Public GosterimTipi As Integer
    Public UreticiAdi As String
    Public LType As Integer 'lengedindex
    Public ArmaturTipi As String
    Public ArmaturLambaAdedi As Integer
    Public ArmaturToplamLumen As Double
    Public Uzunluk As Double
    Public Genislik As Double
    Public Yukseklik As Double
    Public Simetri As Integer
    Public YatayAciAdedi As Integer
    Public YatayAciAraligi As Double
    Public DikeyAciAdedi As Integer
    Public DikeyAciAraligi As Double
    Public LumenBilgisi(,) As Double
    Public LumenDikeyAciDuzeltme(,) As Double
    Public LumenYatayAciDuzeltme(,) As Double
    Public LightType As LightType
    Public LightColor As System.Drawing.Color
    Public Normal As Vector
    Public EksenX As Vector
    Public EksenY As Vector
    Public BBox1 As Vector
    Public BBoxGen As Vector
    Public Name As String
    ''' <summary>
    ''' Only the three lists are created here, so blok1 must be assigned before BBoxupdate or Move
    ''' run, because both iterate its Objects.
    ''' </summary>
    Sub New()            'data yükleme yapılırken tanımlanacak      
        SembolYolu = New ArrayList
        Points = New ArrayList
        faces = New ArrayList
    End Sub
    Sub New(ByVal Origin1 As Vector, ByVal Tp As Integer, ByVal BlockName1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        SembolYolu = New ArrayList
        Points = New ArrayList
        faces = New ArrayList
        Type = 504
        TypeAlt = Tp
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        Me.MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Origin = Origin1
        Scale = New Vector(1, 1, 1)
        BlockName = BlockName1
        ' The block must already exist in the active document's collection, because BBoxupdate and
        ' Move draw and measure only the block's entities.
        blok1 = ActiveDoc1.BlokCollection.Item(BlockName)
        Select Case TypeAlt
            Case 0

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6
        End Select
        EksenX = New Vector(1, 0, 0)
        EksenY = New Vector(0, 1, 0)
        Normal = New Vector(0, 0, -1)
        ' A single grip; BBoxupdate sets it to Origin and redraws it.
        ReDim GripPoints(0)
        SetGripPoints(Me)
    End Sub
    Public Overrides Sub BBoxupdate()
        Dim bboxmax, bboxmin As Vector
        bboxmax = New Vector
        bboxmin = New Vector
        ' Sentinels that the first entity's box replaces. Box coordinates are local to the block,
        ' before rotation and Origin are applied.
        bboxmin.X = 100000000000.0#
        bboxmin.Y = 100000000000.0#
        bboxmax.X = -100000000000.0#
        bboxmax.Y = -100000000000.0#
        For Each entPtr As IntPtr In blok1.Objects
            Dim gch2 As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
            Dim entt2 As Entity = gch2.Target
            If entt2.BOundingBox.X < bboxmin.X Then
                bboxmin.X = entt2.BOundingBox.X
            End If
            If entt2.BOundingBox.Y < bboxmin.Y Then
                bboxmin.Y = entt2.BOundingBox.Y
            End If
            If entt2.BOundingBox.X + entt2.BOundingBox.Width > bboxmax.X Then
                bboxmax.X = entt2.BOundingBox.X + entt2.BOundingBox.Width
            End If
            If entt2.BOundingBox.Y + entt2.BOundingBox.Height > bboxmax.Y Then
                bboxmax.Y = entt2.BOundingBox.Y + entt2.BOundingBox.Height
            End If
        Next
        ' Angle.Z is kept in degrees; the rotation helper takes radians.
        Dim Angl As Double = Angle.Z * Math.PI / 180
        Dim width, height As Double
        Dim p3 As Vector
        Dim pyeni As Vector
        ' The rectangle from the local origin to the max corner is rotated about Z, and its three
        ' rotated corners can widen the box. Example: max (2,1) at 90° gives corners (0,2),
        ' (-1,2), (-1,0), so min X becomes -1 and max Y becomes 2.
        width = bboxmax.X
        height = bboxmax.Y
        pyeni = H.Rotate3Dpoint(New Vector(width, 0, 0), New Vector(0, 0, 1), Angl)
        p3 = H.Rotate3Dpoint(New Vector(width, height, 0), New Vector(0, 0, 1), Angl)
        Dim p4 As Vector
        p4 = H.Rotate3Dpoint(New Vector(0, height, 0), New Vector(0, 0, 1), Angl)
        If bboxmin.X > pyeni.X Then
            bboxmin.X = pyeni.X
        End If
        If bboxmin.Y > pyeni.Y Then
            bboxmin.Y = pyeni.Y
        End If
        If bboxmin.X > p3.X Then
            bboxmin.X = p3.X
        End If
        If bboxmin.Y > p3.Y Then
            bboxmin.Y = p3.Y
        End If
        If bboxmin.X > p4.X Then
            bboxmin.X = p4.X
        End If
        If bboxmin.Y > p4.Y Then
            bboxmin.Y = p4.Y
        End If
        If bboxmax.X < pyeni.X Then
            bboxmax.X = pyeni.X
        End If
        If bboxmax.Y < pyeni.Y Then
            bboxmax.Y = pyeni.Y
        End If
        If bboxmax.X < p3.X Then
            bboxmax.X = p3.X
        End If
        If bboxmax.Y < p3.Y Then
            bboxmax.Y = p3.Y
        End If
        If bboxmax.X < p4.X Then
            bboxmax.X = p4.X
        End If
        If bboxmax.Y < p4.Y Then
            bboxmax.Y = p4.Y
        End If
        width = Math.Abs(bboxmin.X - bboxmax.X)
        height = Math.Abs(bboxmin.Y - bboxmax.Y)
        ' A box thinner than 0.001 in either direction is given a size of 0.01, so a block made of
        ' a single point or a straight line still has an area.
        If width < 0.001 Then
            width = 0.01
        End If
        If height < 0.001 Then
            height = 0.01
        End If
        ' The local box is moved to world position by adding Origin; width and height are left as
        ' they are.
        BOundingBox.X = bboxmin.X + Origin.X
        BOundingBox.Y = bboxmin.Y + Origin.Y
        BOundingBox.Width = width
        BOundingBox.Height = height
        ' The grip follows the insert point, so it stays at Origin after any Move.
        GripPoints(0) = Origin
        Select Case TypeAlt
            Case 0

            Case 1

            Case 2

        End Select
        DrawGripPoints(Me)

    End Sub
    Public Overrides Sub Draw()
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        ' With fixscale set, the scale is uniform and divided by the viewport's X scale factor.
        ' For example, fixscale 2 with ScaleFactor.X 4 gives 0.5 on every axis.
        If fixscale <> 0 Then
            Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
        Else
            Gl.glScalef(Scale.X, Scale.Y, Scale.Z)
        End If
        If ColorDrawing = False Then
            ' Index 256 takes the layer's colour instead of the entity's own.
            If (_Color.Index = 256) Then        'siyah kırmızı olacak
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
            Else
                Gl.glColor3f(_Color.gl_r, _Color.gl_g, _Color.gl_b)
            End If
        End If
        ' Runs after the colour choice, so a fixture that is not energised is drawn in this fixed
        ' olive colour whenever ColorDrawing is off.
        If ColorDrawing = False AndAlso Enerjili = False Then
            Gl.glColor3f(0.5, 0.5, 0)
        End If
        If Angle.Z <> 0 Then
            Gl.glRotated(Angle.Z, 0, 0, 1)
        End If
        If Selected Then
            Gl.glEnable(Gl.GL_LINE_STIPPLE)
            Gl.glLineStipple(3, 43690)
        End If
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glPopMatrix()
        ' The block's geometry is drawn by the zero move, which applies its own transform after
        ' this one is popped.
        Me.Move(0, 0, 0)
    End Sub
    ''' <summary>
    ''' Origin is offset only for the time the block is drawn and is put back at the end. A non-zero
    ''' move therefore draws the block at a shifted place without relocating the entity.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim s1 As New Vector(Origin.X, Origin.Y, Origin.Z) 'move bbox lardan gideriyor
        Origin.X = Origin.X + dx
        Origin.Y = Origin.Y + dy
        Origin.Z = Origin.Z + dz
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        If fixscale <> 0 Then
            Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
        Else
            Gl.glScalef(Scale.X, Scale.Y, Scale.Z)
        End If
        ' Rotations apply in X, Y, Z order about the translated and scaled origin.
        Gl.glRotated(Angle.X, 1.0, 0.0, 0.0)
        Gl.glRotated(Angle.Y, 0.0, 1.0, 0.0)
        Gl.glRotated(Angle.Z, 0.0, 0.0, 1.0)
        If ColorDrawing = False AndAlso Enerjili = False Then
            Gl.glColor3f(0.5, 0.5, 0)
        End If
        For Each entPtr As IntPtr In Me.blok1.Objects
            Dim gch1 As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entPtr)
            Dim ent1 As Entity = gch1.Target
            ' Each entity gets its own matrix push and pop, so any transform it applies does not
            ' carry over to the next one.
            Gl.glPushMatrix()
            Select Case ent1.Type
                ' Filled polylines and arcs have _Filled cleared while they draw, so they appear
                ' as outlines inside the block, and the flag is set back afterwards.
                Case 3 'polylineobj
                    Dim pol As PolyLineObj = ent1
                    If pol._Filled = True Then
                        pol._Filled = False
                        pol.Move(0, 0, 0)
                        pol._Filled = True
                    Else
                        pol.Move(0, 0, 0)
                    End If
                Case 44 'arc
                    Dim arc As Arc = ent1
                    If arc._Filled = True Then
                        arc._Filled = False
                        arc.Move(0, 0, 0)
                        arc._Filled = True
                    Else
                        arc.Move(0, 0, 0)
                    End If
                Case Else
                    ent1.Move(0, 0, 0)
            End Select
            Gl.glPopMatrix()
        Next
        Gl.glPopMatrix()
        Origin = s1
    End Sub
    ''' <summary>
    ''' Maps TypeAlt 0, 1 and 2 to their symbol file; any other value falls back to "Priz.dxf".
    ''' </summary>
    Function getSymbolName() As String
        Dim name As String
        Select Case Me.TypeAlt
            Case 0
                name = "Lamba.dxf"
            Case 1
                name = "Priz.dxf"
            Case 2
                name = "Anahtar.dxf"
            Case Else
                name = "Priz.dxf"
        End Select
        Return name
    End Function
    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the ArrayLists and blok1 with the original.
    ''' GripPoints alone gets a new array, so changing the copy's grips leaves the original's
    ''' untouched.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = CType(Me.MemberwiseClone(), TesisatArmatur)
        ReDim Obj.GripPoints(GripPoints.Count - 1)
        For i = 0 To GripPoints.Count - 1
            Obj.GripPoints(i) = GripPoints(i)
        Next
    End Sub
    ''' <summary>
    ''' Shown in the property grid under "Other" as "Power (W)" and editable there.
    ''' </summary>
    <System.ComponentModel.DisplayName("Power (W)"), System.ComponentModel.Category("Other"), System.ComponentModel.DefaultValue(""), System.ComponentModel.ReadOnly(False)> Public Property Power() As Double
        Get
            Return _power
        End Get
        Set(ByVal Value1 As Double)
            _power = Value1
        End Set
    End Property
    ''' <summary>
    ''' Read-only in the property grid, though code can still set it through the setter.
    ''' </summary>
    <System.ComponentModel.DisplayName("Enerjili"), System.ComponentModel.Category("Other"), System.ComponentModel.DefaultValue(""), System.ComponentModel.ReadOnly(True)> Public Property Enerjili() As Boolean
        Get
            Return _enerjili
        End Get
        Set(ByVal Value2 As Boolean)
            _enerjili = Value2

        End Set
    End Property
    ''' <summary>
    ''' Builds a chain of entity IDs from SembolYolu. For example, entries for entities with IDs 5
    ''' and 9 give "-&gt;5-&gt;9", and an empty list gives "".
    ''' </summary>
    <System.ComponentModel.DisplayName("Sembol Yolu"), System.ComponentModel.Category("Other"), System.ComponentModel.DefaultValue(""), System.ComponentModel.ReadOnly(True)> Public Property semby() As String
        Get
            semby = ""
            Dim i As Integer
            For i = 0 To SembolYolu.Count - 1

                ' Each entry is converted with CInt before it becomes an IntPtr, so the list holds
                ' handle values as integers.
                Dim gch3 As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(CType(CInt(SembolYolu.Item(i)), IntPtr))
                Dim Enta2 As Entity = gch3.Target
                semby = semby & "->" & Enta2.ID
            Next
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
End Class
