''' <summary>
''' Models a distant directional light. The constructor keeps only the direction toward the look-at
''' point, moves the position 1.47e11 units back against it, and builds a sign-flipped RotX/RotY
''' frame. GetPosition samples a point near that position within the frame's plane, while GetLumen
''' returns Power for any point.
''' </summary>
Public Class LightSun : Inherits Light
    Public Sub New(ByVal position As Vector, ByVal LookAt As Vector, ByVal color As Color3d, ByVal Power As Double)
        MyBase.New()
        Me.Position = position
        Me.Color = color
        Me.Power = Power
        Me.Type = LightType.Sun
        Me.n = (LookAt - Me.Position).norm()

        Me.Position = 1.47 * 10 ^ 11 * Me.n * -1

        If (System.Math.Abs(Me.n.X) > System.Math.Abs(Me.n.Y)) Then
            Dim invLen As Double = 1.0 / System.Math.Sqrt(Me.n.X * Me.n.X + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(-Me.n.Z * invLen, 0.0, Me.n.X * invLen)
        Else
            Dim invLen As Double = 1.0 / System.Math.Sqrt(Me.n.Y * Me.n.Y + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(0.0, Me.n.Z * invLen, -Me.n.Y * invLen)
        End If
        Me.RotY = Me.RotY.crossProduct(Me.n, Me.RotX)
        Me.RotX = Me.RotX.norm() * -1
        Me.RotY = Me.RotY.norm() * -1
    End Sub

    Public Overrides Function GetPosition() As Vector
        ' sample directional light from around world cente
        Dim World_Radius As Double = 1.39102 * 1000000000.0
        ' sx and sy are never negative and sx + sy = 1 − u·v ≤ 1, so the sample lies in the
        ' triangle spanned by the scaled axes; Rnd values 0.25 and 0.5 give sx 0.5 and sy 0.25.
        Dim u As Double = Math.Sqrt(Math.Abs(Rnd()))
        Dim v As Double = Rnd()
        Dim sx As Double = (1.0 - u)
        Dim sy As Double = (1.0 - v) * u

        Return sx * World_Radius * Me.RotX + sy * World_Radius * Me.RotY + Me.Position
    End Function
    Public Overrides Sub GetPositionEmbree(ByRef x As Single, ByRef y As Single, ByRef z As Single)
        x = CSng(Me.Position.X)
        y = CSng(Me.Position.Y)
        z = CSng(Me.Position.Z)
    End Sub

    Public Overrides Function GetLumen(ByVal Pt As Vector) As Double
        Return Me.Power
    End Function
End Class
