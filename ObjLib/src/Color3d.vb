''' <summary>
''' The arithmetic operators ignore aeb, so every result has aeb = 1.
''' </summary>
Public Structure Color3d
    Public Shared illuminant As String = ada.adp.BE()
    ''' <summary>
    ''' Individual color components are decimals typically ranging
    ''' from 0.0 to 1.0, though HDR values and exotic colors may lay outside
    ''' this range.
    ''' </summary>
    Public R, G, B, aeb As Double
    Public Shared ReadOnly Background As Color3d = New Color3d(0, 0, 0)
    Public Shared ReadOnly DefaultColor As Color3d = New Color3d(0, 0, 0)
#Region "Constructor"
    Public Sub New(ByVal r As Double, ByVal g As Double, ByVal b As Double)
        Me.R = r
        Me.G = g
        Me.B = b
        Me.aeb = 1.0
    End Sub
    Public Sub New(ByVal r As Double, ByVal g As Double, ByVal b As Double, ByVal a As Double)
        Me.R = r
        Me.G = g
        Me.B = b
        Me.aeb = a
    End Sub
    ''' <summary>
    ''' Needs exactly three comma-separated numbers, such as "0.5,1,0", parsed with the invariant
    ''' culture. aeb is not assigned here and stays 0.
    ''' </summary>
    Public Sub New(ByVal str As String)
        Dim tokens As String() = str.Split(New Char() {","c})
        If tokens.Length <> 3 Then
            Throw New ArgumentException("This is not a valid RGB color string.")
        End If
        Me.R = Double.Parse(tokens(0), System.Globalization.CultureInfo.InvariantCulture)
        Me.G = Double.Parse(tokens(1), System.Globalization.CultureInfo.InvariantCulture)
        Me.B = Double.Parse(tokens(2), System.Globalization.CultureInfo.InvariantCulture)
    End Sub
#End Region
    Shared Operator *(ByVal n As Double, ByVal c As Color3d) As Color3d
        Return New Color3d(n * c.R, n * c.G, n * c.B)
    End Operator
    Shared Operator *(ByVal c As Color3d, ByVal n As Double) As Color3d
        Return New Color3d(n * c.R, n * c.G, n * c.B)
    End Operator
    Shared Operator *(ByVal c1 As Color3d, ByVal c2 As Color3d) As Color3d
        Return New Color3d(c1.R * c2.R, c1.G * c2.G, c1.B * c2.B)
    End Operator
    Shared Operator /(ByVal c As Color3d, ByVal n As Double) As Color3d
        Return New Color3d(c.R / n, c.G / n, c.B / n)
    End Operator
    Shared Operator +(ByVal c1 As Color3d, ByVal c2 As Color3d) As Color3d
        Return New Color3d(c1.R + c2.R, c1.G + c2.G, c1.B + c2.B)
    End Operator
    Shared Operator -(ByVal c1 As Color3d, ByVal c2 As Color3d) As Color3d
        Return New Color3d(c1.R - c2.R, c1.G - c2.G, c1.B - c2.B)
    End Operator
#Region "Renk değerlerini Legalize etmek için"
    ''' <summary>
    ''' Clamps only the upper end. Negative values pass through unchanged.
    ''' </summary>
    Public Shared Function Legalize(ByVal d As Double) As Double
        If d > 1 Then
            Return 1
        Else
            Return d
        End If
    End Function
    ''' <summary>
    ''' Rounds 255 * d to a byte. For example, 0.5 gives 128. A negative d gives
    ''' 0.
    ''' </summary>
    Public Shared Function ToByte(ByVal d As Double) As Byte
        Return CType(255 * Math.Max(0.0, Legalize(d)), Byte)
    End Function
    ''' <summary>
    ''' 1.0 gives 255, and 2.0 gives 510, which is clamped to 255. Negative values are not clamped.
    ''' </summary>
    Public Shared Function ToInt32(ByVal c As Double) As Integer
        Dim i As Integer = CType(255 * c, Int32)
        If (i > 255) Then
            Return 255
        Else
            Return i
        End If
    End Function
#End Region
    ''' <summary>
    ''' For all non-object purposes, it is sufficient to consider
    ''' colors as a three dimensional array of R, G and B. 
    ''' </summary>
    Public Function ToInt32() As Integer
        ' Packs the value as 0xAARRGGBB with alpha forced to 255. For example, (1, 0, 0) gives
        ' &HFFFF0000.
        Return ((Math.Max(0, ToInt32(B))) Or ((Math.Max(0, ToInt32(G))) << 8) Or ((Math.Max(0, ToInt32(R))) << 16) Or (CType(255, Int32) << 24))
    End Function
    Friend Function toColor() As Drawing.Color
        Return Color.FromArgb(Me.ToInt32())
    End Function
    Public Shared Function ConvertXYZtoRGB(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Color3d
        Dim tmp As New Color3d(x, y, z)
        Return tmp
    End Function
    Public Shared Function convertRGBtoXYZ(ByVal R As Int32, ByVal G As Int32, ByVal B As Int32) As Color3d
        Dim tmp As New Color3d(CType(R, Double), CType(G, Double), CType(B, Double))
        Return tmp
    End Function

End Structure
