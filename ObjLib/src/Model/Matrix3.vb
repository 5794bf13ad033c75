''' <summary>A 3 by 3 matrix given row by row; Matrix3 * Vector is the matrix applied to the column vector.</summary>
<Serializable()>
Public Structure Matrix3
    Public M11, M12, M13, M21, M22, M23, M31, M32, M33 As Double

    Public Sub New(ByVal m11 As Double, ByVal m12 As Double, ByVal m13 As Double, ByVal m21 As Double, ByVal m22 As Double, ByVal m23 As Double, ByVal m31 As Double, ByVal m32 As Double, ByVal m33 As Double)
        Me.M11 = m11 : Me.M12 = m12 : Me.M13 = m13
        Me.M21 = m21 : Me.M22 = m22 : Me.M23 = m23
        Me.M31 = m31 : Me.M32 = m32 : Me.M33 = m33
    End Sub

    Public Shared Operator *(ByVal m As Matrix3, ByVal v As Vector) As Vector
        Return New Vector(m.M11 * v.X + m.M12 * v.Y + m.M13 * v.Z, m.M21 * v.X + m.M22 * v.Y + m.M23 * v.Z, m.M31 * v.X + m.M32 * v.Y + m.M33 * v.Z)
    End Operator
End Structure
