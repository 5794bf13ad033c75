''' <summary>
''' Light holds the shared fields and three abstract queries that each light type supplies: a sample
''' position, the same sample written into three Singles, and a power at a point. LightArea points n
''' from position toward LookAt and moves its position 0.1 along n. It builds RotX perpendicular to
''' n in the XZ plane when |n.X| &gt; |n.Y|, otherwise in the YZ plane, and sets RotY to n cross
''' RotX, normalizing both. Each sampling call draws u = sqrt(Rnd()) and v = Rnd(), then returns
''' Position + (1 - u) * En * RotX + (1 - v) * u * Boy * RotY. GetLumen returns Power whatever Pt
''' is.
''' </summary>
Public MustInherit Class Light
    Public Position As Vector
    Public Color As Color3d
    Public Power As Double
    Public Type As LightType
    Public n, RotX, RotY As Vector
    MustOverride Function GetPosition() As Vector
    MustOverride Sub GetPositionEmbree(ByRef x As Single, ByRef y As Single, ByRef z As Single)
    MustOverride Function GetLumen(ByVal Pt As Vector) As Double
End Class 'Light
Public Class LightArea
    Inherits Light
    Public En As Double
    Public Boy As Double
    Public Yukseklik As Double
    Public Sub New(ByVal position As Vector, ByVal LookAt As Vector, ByVal enx As Double, ByVal boyy As Double, ByVal h As Double, ByVal color As Color3d, ByVal Power As Double)
        Me.Position = position
        Me.Color = color
        Me.Power = Power
        Me.Type = LightType.Area
        Me.n = (LookAt - Me.Position).norm()
        En = enx
        Boy = boyy
        Yukseklik = h

        Me.Position += Me.n * 0.1
        'Create Rotating Coordinate System
        If (System.Math.Abs(Me.n.X) > System.Math.Abs(Me.n.Y)) Then

            'n.X or n.Z is the largest magnitude component, so
            'divide by the length of (n.Z, 0 , -n.X)
            Dim invLen As Double = 1.0 / Math.Sqrt(Me.n.X * Me.n.X + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(-Me.n.Z * invLen, 0.0, Me.n.X * invLen)
        Else

            'n.Y or n.Z is the largest magnitude component, so
            'divide by the length of (0 ,  n.Z, -n.Y);
            Dim invLen As Double = 1.0 / Math.Sqrt(Me.n.Y * Me.n.Y + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(0.0, Me.n.Z * invLen, -Me.n.Y * invLen)
        End If
        Me.RotY = Me.RotY.crossProduct(Me.n, Me.RotX)
        Me.RotX = Me.RotX.norm
        Me.RotY = Me.RotY.norm
    End Sub
    Public Overrides Function GetPosition() As Vector
        Dim u, v As Double
        u = Math.Sqrt(Math.Abs(Rnd()))
        v = Rnd()
        Dim v1 As Double = 1.0 - u
        Dim v2 As Double = (1.0 - v) * u
        Return v1 * Me.En * Me.RotX + v2 * Me.Boy * Me.RotY + Me.Position
    End Function
    Public Overrides Sub GetPositionEmbree(ByRef x As Single, ByRef y As Single, ByRef z As Single)
        Dim pos2 As Vector
        Dim u, v As Double
        u = Math.Sqrt(Math.Abs(Rnd()))
        v = Rnd()
        Dim v1 As Double = 1.0 - u
        Dim v2 As Double = (1.0 - v) * u

        pos2 = v1 * Me.En * Me.RotX + v2 * Me.Boy * Me.RotY + Me.Position
        x = pos2.X
        y = pos2.Y
        z = pos2.Z
    End Sub
    Public Overrides Function GetLumen(ByVal Pt As Vector) As Double
        Return Me.Power
    End Function
End Class
