''' <summary>
''' Models an omnidirectional light whose GetLumen returns Power for any point, with no falloff by
''' angle or distance. The constructor fixes n at (0,0,-1), moves the position 0.1 along it and
''' builds the RotX/RotY frame.
''' </summary>
Public Class LightPoint : Inherits Light
    Public Sub New(ByVal position As Vector, ByVal color As Color3d, ByVal Power As Double)
        MyBase.New()
        Me.Position = position
        Me.Color = color
        Me.Power = Power
        Me.Type = LightType.Point
        Me.n = New Vector(0, 0, -1)
        Me.Position += Me.n * 0.1

        ' With n = (0,0,-1) the else branch runs, and RotX comes out as (0,-1,0).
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
    ''' <summary>
    ''' The position is narrowed to Single for this output.
    ''' </summary>
    Public Overrides Sub GetPositionEmbree(ByRef x As Single, ByRef y As Single, ByRef z As Single)
        x = CSng(Me.Position.X)
        y = CSng(Me.Position.Y)
        z = CSng(Me.Position.Z)
    End Sub

    Public Overrides Function GetLumen(ByVal Pt As Vector) As Double
        Return Me.Power
    End Function
End Class
