''' <summary>
''' Gives the light a luminaire sends toward a point, read from the LumenBilgisi table when loaded.
''' The constructor aims n at the look-at point and builds the RotX/RotY frame. GetLumen measures
''' the vertical angle from n and the horizontal one from RotX, and folds them by Simetri into table
''' indices. With no table it returns Power times the cosine instead.
''' </summary>
Public Class LightIes : Inherits Light
    Public UreticiAdi As String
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

    Public Sub New(ByVal position As Vector, ByVal LookAt As Vector, ByVal enx As Double, ByVal boyy As Double, ByVal h As Double, ByVal color As Color3d, ByVal Power As Double)
        MyBase.New()
        Me.Position = position
        Me.Color = color
        Me.Power = Power
        Me.Type = LightType.Ies
        Me.n = (LookAt - Me.Position).norm()
        Me.Position += Me.n * 0.1

        ' rectangle light source
        Genislik = enx
        Uzunluk = boyy
        Yukseklik = h
        ' sample trough the rectangle vectors ' to pick point and compute normal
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
        x = Me.Position.X
        y = Me.Position.Y
        z = Me.Position.Z
    End Sub
    Public Overrides Function GetLumen(ByVal Pt As Vector) As Double
        Dim Sampled As Vector = Me.Position
        Dim L As Vector = (Pt - Sampled).norm()
        Dim LdotN As Double = Pt.dot_product(Me.n, L)

        Dim KarsilastirmaFaktoru As Double = 0.8
        Dim HorizantalAngle As Double

        ' Without a table the result is Power times the cosine, or 0 behind the light, so 60° off
        ' axis gives Power*0.5.
        If Me.LumenBilgisi Is Nothing Then
            If LdotN < 0 Then
                Return 0
            End If
            Return Me.Power * LdotN
        End If

        ' The cosine becomes acos(-cos)+90 degrees: on axis gives 270, 90° off axis gives 180, and
        ' straight behind gives 90.
        Select Case Me.Type
            Case LightType.Parallel
                LdotN = System.Math.Acos(-LdotN) * 180 / Math.PI + 90
            Case LightType.Area
                LdotN = System.Math.Acos(-LdotN) * 180 / Math.PI + 90
            Case LightType.Sun, LightType.Ies
                LdotN = System.Math.Acos(-LdotN) * 180 / Math.PI + 90
        End Select

        HorizantalAngle = Pt.dot_product(Me.RotX, L)
        HorizantalAngle = System.Math.Acos(HorizantalAngle) * 180 / Math.PI

        '  Ters yukleme
        Select Case Me.Simetri
            ' Only row 0 is read, and the angle is folded into 0–90: 45° off axis gives 225, then
            ' 135, then 45, which with DikeyAciAraligi 5 is column 9.
            Case 0, 1
                If LdotN >= 180 Then
                    LdotN = 360 - LdotN
                End If
                If LdotN >= 90 Then
                    LdotN = LdotN - 90
                End If

                Dim dikeyIndex As Integer = CInt(LdotN / DikeyAciAraligi)
                Return Me.LumenBilgisi(0, dikeyIndex) * KarsilastirmaFaktoru

            Case 4
                Try
                    If HorizantalAngle >= 90 Then
                        HorizantalAngle = 180 - HorizantalAngle
                    End If

                    If LdotN >= 180 Then
                        LdotN = 360 - LdotN
                    End If

                    ' This local n is an index that hides the field n; both indices are rounded by
                    ' CInt and capped at the last entry.
                    Dim m = CInt(HorizantalAngle / YatayAciAraligi)
                    Dim n = CInt(LdotN / DikeyAciAraligi)

                    If m > YatayAciAdedi - 1 Then
                        m = YatayAciAdedi - 1
                    End If
                    If n > DikeyAciAdedi - 1 Then
                        n = DikeyAciAdedi - 1
                    End If

                    ' Columns are read in reverse: with spacing 5 and 37 columns, on axis (270
                    ' folded to 90) gives n 18 and column 18, while 90° off axis (180) gives n 36
                    ' and column 0.
                    Return Me.LumenBilgisi(m, DikeyAciAdedi - 1 - n) * KarsilastirmaFaktoru

                Catch ex As Exception

                End Try
        End Select

        ' Reached for any other Simetri, or when the case-4 lookup throws.
        Return 0
    End Function
End Class
