''' <summary>
''' Models a spotlight aimed at a look-at point. The constructor turns both angles, given in
''' degrees, into the thresholds A and FalloffLimit, each of the form 1 − cos(angle), plus the scale
''' B. GetLumen compares 1 − cos of a point's angle from n against them and returns full Power, a
''' smooth ramp or 0.
''' </summary>
Public Class LightSpot : Inherits Light
    Public SpotAngle As Double
    Public FalloffAngle As Double
    Private A As Double
    Private FalloffLimit As Double
    Private B As Double
    Public Sub New(ByVal position As Vector, ByVal LookAt As Vector, ByVal color As Color3d, ByVal Power As Double, ByVal spotAngle1 As Double, ByVal FalloffAngle1 As Double)
        Me.Position = position
        Me.Color = color
        Me.Power = Power
        Me.Type = LightType.Spot
        Me.n = (LookAt - Me.Position).norm()
        Me.Position += Me.n * 0.1
        Me.SpotAngle = spotAngle1
        Me.FalloffAngle = FalloffAngle1

        ' SpotAngle 30 and FalloffAngle 45 give A ≈ 0.134, FalloffLimit ≈ 0.293 and B ≈ −6.29;
        ' equal angles make B infinite.
        Me.A = 1.0 - Math.Cos(spotAngle1 * Math.PI / 180)
        Me.FalloffLimit = 1.0 - Math.Cos(FalloffAngle1 * Math.PI / 180)
        Me.B = 1.0 / (Me.A - Me.FalloffLimit)

        If (System.Math.Abs(Me.n.X) > System.Math.Abs(Me.n.Y)) Then
            Dim invLen As Double = 1.0 / System.Math.Sqrt(Me.n.X * Me.n.X + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(-Me.n.Z * invLen, 0.0, Me.n.X * invLen)
        Else
            Dim invLen As Double = 1.0 / System.Math.Sqrt(Me.n.Y * Me.n.Y + Me.n.Z * Me.n.Z)
            Me.RotX = New Vector(0.0, Me.n.Z * invLen, -Me.n.Y * invLen)
        End If
        Me.RotY = Me.RotY.crossProduct(Me.n, Me.RotX)
        Me.RotX = Me.RotX.norm()
        Me.RotY = Me.RotY.norm()
    End Sub

    Public Overrides Function GetPosition() As Vector
        Return Me.Position
    End Function
    Public Overrides Sub GetPositionEmbree(ByRef x As Single, ByRef y As Single, ByRef z As Single)
        x = CSng(Me.Position.X)
        y = CSng(Me.Position.Y)
        z = CSng(Me.Position.Z)
    End Sub

    Public Overrides Function GetLumen(ByVal Pt As Vector) As Double
        Dim Sampled As Vector = Me.Position
        Dim L As Vector = (Pt - Sampled).norm()
        Dim LdotN As Double = Pt.dot_product(Me.n, L)
        ' Points more than 90° off axis receive nothing.
        If LdotN < 0.0 Then
            Return 0.0
        End If
        LdotN = 1.0 - LdotN

        If LdotN < Me.FalloffLimit Then
            If LdotN <= Me.A Then
                Return Me.Power
            Else
                'R = 1 - 3x^2 + 2x^3 denkleminin cozumu
                Dim delta As Double
                ' With B negative, delta falls from 1 at A to 0 at FalloffLimit, and the
                ' smoothstep keeps that range; midway, at x ≈ 0.2135 in the example, delta is 0.5
                ' and the result is Power*0.5.
                delta = (LdotN - Me.FalloffLimit) * Me.B
                delta = delta * delta * (3.0 - 2.0 * delta)
                Return Me.Power * delta
            End If
        Else
            Return 0.0
        End If
    End Function
End Class
