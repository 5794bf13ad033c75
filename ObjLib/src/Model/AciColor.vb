''' <summary>
''' A colour as an AutoCAD Colour Index (1 to 255, 0 ByBlock, 256 ByLayer) or as a true colour.
''' R, G and B always hold the RGB; gl_r, gl_g and gl_b give them from 0 to 1 for OpenGL.
''' A true colour keeps the nearest index in Index.
''' </summary>
<Serializable()>
Partial Public Class AciColor
    Public Enum ColorTypeAci
        BYBLOCK = 0
        BYLAYER = 256
    End Enum

    Private Shared ReadOnly Table As Byte(,) = BuildTable()
    Private Shared ReadOnly Names As String() = {"Red", "Yellow", "Green", "Cyan", "Blue", "Magenta", "White"}
    Private _index As Short = 256
    Public R As Byte = 255
    Public G As Byte = 255
    Public B As Byte = 255
    Public UseTrueColor As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal index As Short)
        Me.Index = index
    End Sub

    ''' <summary>True colour from 0 to 255 per channel.</summary>
    Public Sub New(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        SetRgb(r, g, b)
    End Sub

    ''' <summary>True colour from 0 to 1 per channel, as OpenGL takes it.</summary>
    Public Sub New(ByVal r As Double, ByVal g As Double, ByVal b As Double)
        SetRgb(ToByte(r), ToByte(g), ToByte(b))
    End Sub

    Private Sub SetRgb(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte)
        Me.R = r : Me.G = g : Me.B = b
        UseTrueColor = True
        _index = Nearest(r, g, b)
    End Sub

    Private Shared Function ToByte(ByVal v As Double) As Byte
        Return CByte(Math.Max(0, Math.Min(255, Math.Round(v * 255))))
    End Function

    ''' <summary>Setting it takes the RGB of that index; 0 gives black and 256 white.</summary>
    Public Property Index As Short
        Get
            Return _index
        End Get
        Set(ByVal value As Short)
            _index = value
            If value >= 1 AndAlso value <= 255 Then
                R = Table(value, 0) : G = Table(value, 1) : B = Table(value, 2)
            ElseIf value = 0 Then
                R = 0 : G = 0 : B = 0
            Else
                R = 255 : G = 255 : B = 255
            End If
        End Set
    End Property

    Public Property gl_r As Single
        Get
            Return R / 255.0F
        End Get
        Set(ByVal value As Single)
            R = ToByte(value)
        End Set
    End Property
    Public Property gl_g As Single
        Get
            Return G / 255.0F
        End Get
        Set(ByVal value As Single)
            G = ToByte(value)
        End Set
    End Property
    Public Property gl_b As Single
        Get
            Return B / 255.0F
        End Get
        Set(ByVal value As Single)
            B = ToByte(value)
        End Set
    End Property

    Public ReadOnly Property IsByLayer As Boolean
        Get
            Return _index = 256
        End Get
    End Property
    Public ReadOnly Property IsByBlock As Boolean
        Get
            Return _index = 0
        End Get
    End Property

    ''' <summary>White, index 7.</summary>
    Public Shared ReadOnly Property [Default] As AciColor
        Get
            Return New AciColor(7)
        End Get
    End Property

    Public Shared Function FromCadIndex(ByVal index As Short) As AciColor
        Return New AciColor(index)
    End Function

    ''' <summary>From a DXF group 420 value, &amp;HRRGGBB.</summary>
    Public Shared Function FromTrueColor(ByVal rgb As Long) As AciColor
        Return New AciColor(CByte((rgb >> 16) And 255), CByte((rgb >> 8) And 255), CByte(rgb And 255))
    End Function

    ''' <summary>The index from 1 to 255 whose RGB is exactly r, g, b; 0 when there is none.</summary>
    Public Function RgbToAci(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte) As Byte
        For i As Integer = 1 To 255
            If Table(i, 0) = r AndAlso Table(i, 1) = g AndAlso Table(i, 2) = b Then Return CByte(i)
        Next
        Return 0
    End Function

    Private Shared Function Nearest(ByVal r As Byte, ByVal g As Byte, ByVal b As Byte) As Short
        Dim best As Integer = 7, bestD As Integer = Integer.MaxValue
        For i As Integer = 1 To 255
            Dim dr As Integer = CInt(Table(i, 0)) - r, dg As Integer = CInt(Table(i, 1)) - g, db As Integer = CInt(Table(i, 2)) - b
            Dim d As Integer = dr * dr + dg * dg + db * db
            If d < bestD Then bestD = d : best = i
        Next
        Return CShort(best)
    End Function

    Public Function Clone() As AciColor
        Return DirectCast(MemberwiseClone(), AciColor)
    End Function

    ''' <summary>System.Drawing.Color.Black; entity code reaches it as Color.Black through its Color property.</summary>
    Public Shared ReadOnly Property Black As Color
        Get
            Return Color.Black
        End Get
    End Property

    ''' <summary>System.Drawing.Color.FromArgb; entity code reaches it as Color.FromArgb through its Color property.</summary>
    Public Shared Function FromArgb(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As Color
        Return Color.FromArgb(r, g, b)
    End Function

    Public Function ToColor() As Color
        Return Color.FromArgb(R, G, B)
    End Function

    Public Overrides Function ToString() As String
        If UseTrueColor Then Return R & "," & G & "," & B
        Select Case _index
            Case 0 : Return "ByBlock"
            Case 256 : Return "ByLayer"
            Case 1 To 7 : Return Names(_index - 1)
        End Select
        Return _index.ToString
    End Function

    ''' <summary>
    ''' The standard colour index table: 1 to 9 the named colours, 10 to 249 twenty-four hues 15 degrees
    ''' apart, each at values 255, 204, 153, 127 and 76 with full (even index) and half (odd index)
    ''' saturation, and 250 to 255 six greys.
    ''' </summary>
    Private Shared Function BuildTable() As Byte(,)
        Dim t(255, 2) As Byte
        Dim named As Integer() = {&HFF0000, &HFFFF00, &HFF00, &HFFFF, &HFF, &HFF00FF, &HFFFFFF, &H808080, &HC0C0C0}
        For i As Integer = 1 To 9
            t(i, 0) = CByte(named(i - 1) >> 16) : t(i, 1) = CByte((named(i - 1) >> 8) And 255) : t(i, 2) = CByte(named(i - 1) And 255)
        Next
        Dim vals As Double() = {255, 204, 153, 127, 76}
        For i As Integer = 10 To 249
            Dim h As Double = ((i - 10) \ 10) * 15.0
            Dim v As Double = vals(((i - 10) Mod 10) \ 2)
            Dim mn As Double = If((i Mod 2) = 0, 0.0, v / 2)
            Dim sector As Integer = CInt(Math.Floor(h / 60)), f As Double = (h - sector * 60) / 60
            Dim up As Double = mn + (v - mn) * f, dn As Double = v - (v - mn) * f
            Dim c As Double()
            Select Case sector
                Case 0 : c = {v, up, mn}
                Case 1 : c = {dn, v, mn}
                Case 2 : c = {mn, v, up}
                Case 3 : c = {mn, dn, v}
                Case 4 : c = {up, mn, v}
                Case Else : c = {v, mn, dn}
            End Select
            For k As Integer = 0 To 2
                t(i, k) = CByte(Math.Floor(c(k)))
            Next
        Next
        Dim greys As Integer() = {51, 91, 132, 173, 214, 255}
        For i As Integer = 250 To 255
            t(i, 0) = CByte(greys(i - 250)) : t(i, 1) = t(i, 0) : t(i, 2) = t(i, 0)
        Next
        Return t
    End Function
End Class
