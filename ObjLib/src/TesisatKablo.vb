' Defines a cable polyline entity that stores its vertices in Points, rebuilds the drawable vertex
' list vertexler through regenVertex, and renders that list with OpenGL. Move only draws an offset
' preview and leaves Points unchanged; MoveEnd adds the offset to Points and regenerates, so a
' drag calls Move repeatedly and then MoveEnd once. MoveGrip2 reshapes the cable starting from
' another polyline's geometry. Print draws the same outline to a GDI+ surface. GetProperties and
' SetProperties exchange style values as an ArrayList in one fixed order.
Imports DotNetCoords
Imports System.ComponentModel
Imports Tao.OpenGl


Public Class TesisatKablo
    Inherits PolyLineObj
    Dim _length As Double
    Dim _area As Double
    Dim _defaultLayer As Layers = Nothing
    Dim _refPoint As Vector
    Dim _widthFactor As Double = 0.2
    Public FromBus As Integer
    Public ToBus As Integer
    ''' <summary>
    ''' Read and written through Enerjili; when it is False and ColorDrawing is False, Draw forces
    ''' its own line color.
    ''' </summary>
    Public _enerjili As Boolean
    Public Sub New()
    End Sub
    Public Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal Points() As PolylineVertex, ByVal Closed As Boolean, _
        ByVal LayerName As Layers, ByVal colors As AciColor, ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)
        ' The entity type is set to KabloPolyline whatever the Type argument is, and the line-type
        ' scale is taken from the active page rather than passed in.
        Me.Type = EntityType.KabloPolyline
        Me.ID = ID
        _Closed = Closed
        Me.Points = Points
        _Layer = LayerName
        _Color = colors
        _LineTypeScale = ActiveDoc1.activePage.ActiveLineTypeScale
        _LineWeight = lineweight1
        MyLineType = CizgiTip
        _Filled = False
        _Fillcolor = New AciColor(256)
        _Border = True
        ' The new cable adds itself to H.EntityCollection before regenVertex runs, so constructing
        ' one has that side effect.
        H.EntityCollection.Add(Me)
        regenVertex()
    End Sub
    ''' <summary>
    ''' Sums half of norm2 of the cross product over the triangles from index 1 onward. A triangle's
    ''' corner comes from Points when its P*_Obj is 0, and otherwise from Contours at that index.
    ''' </summary>
    Private Function CalculateArea() As Double


        Dim Ay As Double = 0
        Dim P1 As Vector
        Dim p2 As Vector
        Dim p3 As Vector
        Dim Count As Integer


        For Signcheck As Integer = 1 To Triangles.Count() - 1
            Count = Triangles(Signcheck).P1_Obj
            If Count = 0 Then
                P1 = Points(Triangles(Signcheck).P1).Location
            Else
                P1 = Contours(Count).Points(Triangles(Signcheck).P1).Location
            End If

            Count = Triangles(Signcheck).P2_Obj
            If Count = 0 Then
                p2 = Points(Triangles(Signcheck).P2).Location
            Else
                p2 = Contours(Count).Points(Triangles(Signcheck).P2).Location
            End If

            Count = Triangles(Signcheck).P3_Obj
            If Count = 0 Then
                p3 = Points(Triangles(Signcheck).P3).Location
            Else
                p3 = Contours(Count).Points(Triangles(Signcheck).P3).Location
            End If

            Dim V1 As Vector = (p2 - P1)
            Dim V2 As Vector = (p3 - P1)
            Dim Cross As Vector = V1.crossProduct(V1, V2)

            Ay = Ay + Cross.norm2() / 2
        Next

        Return Ay

    End Function
    Public Overrides Sub Draw()
        ' A vertex list of one entry is rebuilt from Points before drawing.
        If vertexler.Count() = 1 Then
            regenVertex()
        End If

        ' When ColorDrawing is True, or the cable has _enerjili set, no color is set here and the
        ' current OpenGL color is used.
        If ColorDrawing = False Then
            If _enerjili = False Then
                Gl.glColor3f(0.5, 0.5, 0)
            End If
        End If
        ' Mode 1 is GL_LINES, so each i and i+1 pair is one segment. With vertices 0 to 3, i runs
        ' 1 to 2 and draws 1-2 and 2-3.
        Gl.glBegin(1)
        For i As Integer = 1 To vertexler.Count() - 2
            Gl.glVertex3f(vertexler(i).Location.X, vertexler(i).Location.Y, vertexler(i).Location.Z)
            Gl.glVertex3f(vertexler(i + 1).Location.X, vertexler(i + 1).Location.Y, vertexler(i + 1).Location.Z)
        Next
        Gl.glEnd()
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)

        ' Only a preview: the vertices are drawn shifted by dx, dy, dz and no stored coordinate
        ' changes. A filled shape uses mode 9 (GL_POLYGON) instead of line pairs.
        If _Filled = False Then
            Gl.glBegin(1)
            For i As Integer = 1 To vertexler.Count() - 2
                Gl.glVertex3f(vertexler(i).Location.X + dx, vertexler(i).Location.Y + dy, vertexler(i).Location.Z + dz)
                Gl.glVertex3f(vertexler(i + 1).Location.X + dx, vertexler(i + 1).Location.Y + dy, vertexler(i + 1).Location.Z + dz)
            Next
            Gl.glEnd()
        Else
            Gl.glBegin(9)
            For i As Integer = 1 To vertexler.Count() - 1
                Gl.glVertex3f(vertexler(i).Location.X + dx, vertexler(i).Location.Y + dy, vertexler(i).Location.Z + dz)
            Next
            Gl.glEnd()
        End If

    End Sub
    Public Overrides Function GetList() As String
        Return "Pipe"
    End Function
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ' Commits the move by shifting every stored vertex, then regenerates the drawable list.
        For i As Integer = 0 To Points.Count() - 1
            Points(i).Location.X = Points(i).Location.X + dx
            Points(i).Location.Y = Points(i).Location.Y + dy
            Points(i).Location.Z = Points(i).Location.Z + dz
        Next
        regenVertex()
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)


    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)


    End Sub
    ''' <summary>
    ''' Obje is converted to PolyLineObj, and its points are deep-copied into this cable on every
    ''' call. Each drag step therefore starts from the source geometry instead of adding to earlier
    ''' steps.
    ''' </summary>
    Public Sub MoveGrip2(ByVal Obje As Entity, ByVal u As Integer, ByVal GripPt As Vector, ByVal rawcoord As Vector, ByVal GripNo As Integer, ByVal GripNo2 As Integer, ByVal griptip As Integer)

        Dim Obj As PolyLineObj = Obje

        ReDim Points(Obj.Points.Count() - 1)

        For k As Integer = 0 To Obj.Points.Count() - 1
            Points(k).Bulge = Obj.Points(k).Bulge
            Points(k).Location = New Vector(Obj.Points(k).Location.X, Obj.Points(k).Location.Y, Obj.Points(k).Location.Z)
        Next k
        _Closed = Obj._Closed

        Select Case griptip 'cizgi olduğu için
            Case 0
                ' Grip type 0 is a vertex grip with 1-based numbering, so GripNo 1 moves Points(0)
                ' to the cursor. Move(0,0,0) then draws the result in place.
                Points(GripNo - 1).Location = rawcoord
                regenVertex()
                Move(0, 0, 0)
                Exit Select
            Case 1
                ' A curved segment is only previewed as the arc through its two ends and the
                ' cursor, and Points is not changed.
                If Points(GripNo).Bulge <> 0 Then
                    Dim MovingArc As New Arc
                    MovingArc.FindCircleFrom3p(Points(GripNo).Location, rawcoord, Points(GripNo2).Location)
                    MovingArc.DrawArc(MovingArc.Center, MovingArc._Radius, MovingArc._StartAngle, MovingArc._EndAngle)
                Else
                    ' A straight segment is translated so that its midpoint lands on the cursor.
                    ' With ends (0,0) and (4,0) and the cursor at (2,3), te is (0,3), giving ends
                    ' (0,3) and (4,3).
                    Dim te As Vector = rawcoord - (Points(GripNo).Location + Points(GripNo2).Location) / 2
                    Points(GripNo).Location += te
                    Points(GripNo2).Location += te
                    regenVertex()
                    Move(0, 0, 0)
                End If
                Exit Select
        End Select
        ' Resets the OpenGL color to white after the preview.
        Gl.glColor3f(1, 1, 1)
    End Sub
    Public Overrides Sub BBoxupdate()
        If Points Is Nothing Then
            Exit Sub
        End If

        ' Only X and Y count toward the box. The extremes start at plus and minus 1e11, so an
        ' empty array leaves the minimum at 1e11 and a width of 2e11.
        PolylinePointsCount = Points.Count()
        Dim MaxNokta As New Vector()
        Dim MinNokta As New Vector()
        MinNokta.X = 100000000000
        MinNokta.Y = 100000000000
        MaxNokta.X = -100000000000
        MaxNokta.Y = -100000000000

        For Sayac As Integer = 0 To Points.Count() - 1
            If Points(Sayac).Location.X < MinNokta.X Then
                MinNokta.X = Points(Sayac).Location.X
            End If
            If Points(Sayac).Location.Y < MinNokta.Y Then
                MinNokta.Y = Points(Sayac).Location.Y
            End If
            If Points(Sayac).Location.X > MaxNokta.X Then
                MaxNokta.X = Points(Sayac).Location.X
            End If
            If Points(Sayac).Location.Y > MaxNokta.Y Then
                MaxNokta.Y = Points(Sayac).Location.Y
            End If
        Next Sayac

        Dim Width As Double = Math.Abs(MinNokta.X - MaxNokta.X)
        Dim height As Double = Math.Abs(MinNokta.Y - MaxNokta.Y)
        ' A single point or an axis-parallel cable would give a zero extent, so any extent under
        ' 0.001 becomes 0.01.
        If Width < 0.001 Then
            Width = 0.01
        End If
        If height < 0.001 Then
            height = 0.01
        End If
        BOundingBox.X = MinNokta.X
        BOundingBox.Y = MinNokta.Y
        BOundingBox.Width = Width
        BOundingBox.Height = height
    End Sub
    Public Overrides Sub Clone(ByRef Obj As Entity)

        Dim Kopyam As New TesisatKablo
        ' MemberwiseClone is shallow and would share the Points array. ReDim gives the copy its
        ' own array, filled with new Vectors, so editing the copy leaves the original in place.
        Kopyam = MyBase.MemberwiseClone()

        ReDim Kopyam.Points(Points.Count() - 1)
        For i As Integer = 0 To Points.Count() - 1
            Kopyam.Points(i).Location = New Vector
            Kopyam.Points(i).Location.X = Points(i).Location.X
            Kopyam.Points(i).Location.Y = Points(i).Location.Y
            Kopyam.Points(i).Location.Z = Points(i).Location.Z
            Kopyam.Points(i).Bulge = Points(i).Bulge
        Next

        Obj = Kopyam


    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub Print(ByVal Gr As Drawing.Graphics, ByVal pen1 As Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim X1 As Single
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single
        ' World coordinates become device coordinates by scaling, then subtracting the pan. Y is
        ' negated because GDI+ Y grows downward. For example, point (10,5) with scale 2 and pan
        ' (4,2) is drawn at (16,-8).
        For i As Integer = 0 To Points.Count() - 2
            X1 = Points(i).Location.X * scale1.X - Panpt.X
            Y1 = Points(i).Location.Y * scale1.Y - Panpt.Y
            X2 = Points(i + 1).Location.X * scale1.X - Panpt.X
            Y2 = Points(i + 1).Location.Y * scale1.Y - Panpt.Y
            Gr.DrawLine(pen1, X1, -Y1, X2, -Y2)
        Next

        ' A closed cable gets a final segment from the last vertex back to the first.
        If Closed Then
            X1 = Points(Points.Count() - 1).Location.X * scale1.X - Panpt.X
            Y1 = Points(Points.Count() - 1).Location.Y * scale1.Y - Panpt.Y
            X2 = Points(0).Location.X * scale1.X - Panpt.X
            Y2 = Points(0).Location.Y * scale1.Y - Panpt.Y
            Gr.DrawLine(pen1, X1, -Y1, X2, -Y2)
        End If

    End Sub
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        ' The order is color index, layer, line type, line-type scale and line weight, and
        ' SetProperties reads the same indices.
        Dim MyArr As New Collections.ArrayList
        MyArr.Add(_Color.Index)
        MyArr.Add(Layer)
        MyArr.Add(MyLineType)
        MyArr.Add(LinetypeScale)
        MyArr.Add(_LineWeight)
        Prop = MyArr
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        ' An entry whose text equals EF() leaves that property unchanged.
        If Prop(0).ToString <> EF() Then
            _Color.Index = Prop(0)
        End If
        If Prop(1).ToString <> EF() Then
            Layer = Prop(1)
        End If
        If Prop(2).ToString <> EF() Then
            MyLineType = Prop(2)
        End If
        If Prop(3).ToString <> EF() Then
            LinetypeScale = Prop(3)
        End If
        If Prop(4).ToString <> EF() Then
            _LineWeight = Prop(4)
        End If
    End Sub
    ''' <summary>
    ''' Shown read-only in the property grid, but the setter still assigns, and the value changes
    ''' how Draw colors the cable.
    ''' </summary>
    <DisplayName("Enerjili"), _
        Category("Other"), _
        DefaultValue(""), _
        [ReadOnly](True)> _
    Public Property Enerjili() As Boolean
        Get
            Return _enerjili
        End Get
        Set(ByVal value As Boolean)
            _enerjili = value
        End Set
    End Property

    <DisplayName("Connection Start"), _
    Category("Other"), _
    DefaultValue(""), _
    [ReadOnly](True)> _
    Public Property cstart() As Double
        Get
            ' Returns FromBus widened to Double; the setter ignores any assigned value.
            Return FromBus
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    <DisplayName("Connection End"), _
  Category("Other"), _
  DefaultValue(""), _
  [ReadOnly](True)> _
    Public Property cend() As Double
        Get
            ' Returns ToBus widened to Double; the setter ignores any assigned value.
            Return ToBus
        End Get
        Set(ByVal value As Double)

        End Set
    End Property
End Class
