''' <summary>
''' A point or direction in 3D. A value type: assigning copies it, and a Dim without New is (0,0,0).
''' </summary>
<Serializable()>
Public Structure Vector
    Public X As Double
    Public Y As Double
    Public Z As Double

    Public Sub New(ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0)
        Me.X = x
        Me.Y = y
        Me.Z = z
    End Sub

    ''' <summary>Length of the vector.</summary>
    Public Function norm2() As Double
        Return Math.Sqrt(X * X + Y * Y + Z * Z)
    End Function

    Public Function Lenght() As Double
        Return norm2()
    End Function

    ''' <summary>X, Y, Z and the length under the names the trim and grip code reaches them by late binding.</summary>
    Public Function Ih() As Double
        Return X
    End Function
    Public Function HO() As Double
        Return Y
    End Function
    Public Function II() As Double
        Return Z
    End Function
    Public Function EK() As Double
        Return norm2()
    End Function

    ''' <summary>Unit vector in the same direction; a zero vector stays zero.</summary>
    Public Function norm() As Vector
        Dim l As Double = norm2()
        If l = 0 Then Return New Vector(0, 0, 0)
        Return New Vector(X / l, Y / l, Z / l)
    End Function

    Public Shared Function crossProduct(ByVal a As Vector, ByVal b As Vector) As Vector
        Return New Vector(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
    End Function

    Public Shared Function dot_product(ByVal a As Vector, ByVal b As Vector) As Double
        Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
    End Function

    ''' <summary>Unit normal of the triangle p1, p2, p3: (p2 - p1) x (p3 - p1); counter-clockwise seen from +Z gives +Z.</summary>
    Public Shared Function CalcNormal(ByVal p1 As Vector, ByVal p2 As Vector, ByVal p3 As Vector) As Vector
        Return crossProduct(p2 - p1, p3 - p1).norm
    End Function

    ''' <summary>Unit normal of a closed polygon by Newell's method (Vector items of an array, list or ArrayList).</summary>
    Public Shared Function CalcNormalPolygon(ByVal points As IList) As Vector
        Dim n As New Vector
        Dim c As Integer = points.Count
        For i As Integer = 0 To c - 1
            Dim a As Vector = points(i)
            Dim b As Vector = points((i + 1) Mod c)
            n.X += (a.Y - b.Y) * (a.Z + b.Z)
            n.Y += (a.Z - b.Z) * (a.X + b.X)
            n.Z += (a.X - b.X) * (a.Y + b.Y)
        Next
        Return n.norm
    End Function

    ''' <summary>
    ''' Ray org + t * dir against the triangle p0, p1, p2 seen from its front (counter-clockwise) side.
    ''' On a hit in front of org, sets t and the triangle's unit normal and returns True.
    ''' </summary>
    Public Shared Function TriIntersect(ByVal org As Vector, ByVal dir As Vector, ByVal p0 As Vector, ByVal p1 As Vector, ByVal p2 As Vector, ByRef t As Double, ByRef normal As Vector) As Boolean
        Const eps As Double = 0.000000001
        Dim e1 As Vector = p1 - p0
        Dim e2 As Vector = p2 - p0
        Dim pv As Vector = crossProduct(dir, e2)
        Dim det As Double = dot_product(e1, pv)
        If det < eps Then Return False
        Dim tv As Vector = org - p0
        Dim u As Double = dot_product(tv, pv) / det
        If u < 0 OrElse u > 1 Then Return False
        Dim qv As Vector = crossProduct(tv, e1)
        Dim v As Double = dot_product(dir, qv) / det
        If v < 0 OrElse u + v > 1 Then Return False
        Dim tt As Double = dot_product(e2, qv) / det
        If tt <= eps Then Return False
        t = tt
        normal = crossProduct(e1, e2).norm
        Return True
    End Function

    ''' <summary>p through the rotation and scale of a column-major OpenGL matrix (the translation, elements 12 to 14, is left out).</summary>
    Public Shared Function ToWorld(ByVal p As Vector, ByVal m() As Single) As Vector
        Return New Vector(m(0) * p.X + m(4) * p.Y + m(8) * p.Z, m(1) * p.X + m(5) * p.Y + m(9) * p.Z, m(2) * p.X + m(6) * p.Y + m(10) * p.Z)
    End Function

    ''' <summary>Angle from this vector to v in degrees, 0 to 360, as Class1.GetAngle.</summary>
    Public Function GetAngle(ByVal v As Vector) As Double
        Dim a As Double = Math.Acos(dot_product(norm, v.norm)) * 180 / Math.PI
        If v.Y < 0 Then a = 360 - a
        Return a
    End Function

    Public Overrides Function ToString() As String
        Return "X=" & X & " Y=" & Y & " Z=" & Z
    End Function

    Public Shared Operator +(ByVal a As Vector, ByVal b As Vector) As Vector
        Return New Vector(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
    End Operator
    Public Shared Operator -(ByVal a As Vector, ByVal b As Vector) As Vector
        Return New Vector(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
    End Operator
    Public Shared Operator -(ByVal a As Vector) As Vector
        Return New Vector(-a.X, -a.Y, -a.Z)
    End Operator
    Public Shared Operator *(ByVal a As Vector, ByVal d As Double) As Vector
        Return New Vector(a.X * d, a.Y * d, a.Z * d)
    End Operator
    Public Shared Operator *(ByVal d As Double, ByVal a As Vector) As Vector
        Return New Vector(a.X * d, a.Y * d, a.Z * d)
    End Operator
    Public Shared Operator /(ByVal a As Vector, ByVal d As Double) As Vector
        Return New Vector(a.X / d, a.Y / d, a.Z / d)
    End Operator
    Public Shared Operator =(ByVal a As Vector, ByVal b As Vector) As Boolean
        Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
    End Operator
    Public Shared Operator <>(ByVal a As Vector, ByVal b As Vector) As Boolean
        Return Not a = b
    End Operator
End Structure
