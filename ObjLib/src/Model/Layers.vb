''' <summary>
''' A drawing layer: its drawing settings and, in CollectionEntities, the GCHandle pointers of the
''' entities on it, in drawing order.
''' </summary>
Public Class Layers
    Public Name As String
    Public color As AciColor
    Public isFrozen As Boolean
    Public IsLocked As Boolean
    Public IsVisible As Boolean = True
    Public LineType As CizgiTipi
    Public _LineWeight As LineWeight = LineWeight.Default
    ''' <summary>Screen line width in pixels for _LineWeight, as LineKalinlikAyarla sets it.</summary>
    Public Kalinlik As Double = 1
    Public Plot As Boolean = True
    Public Transparency As Boolean
    Public IsShowScale As Double
    Public Owner As Integer
    Public GlID As Integer
    Public Handle As IntPtr
    Public CollectionEntities As New List(Of IntPtr)

    ''' <summary>Names the default dimension styles, the oblique-tick arrow block and the layer of the arrow blocks are made with.</summary>
    Public Const Standard As String = "Standard", HighLevel As String = "ISO-25", Hidden As String = "_Oblique", Dimension As String = "0"

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal color As AciColor, ByVal isFrozen As Boolean, ByVal isLocked As Boolean, ByVal isVisible As Boolean, ByVal lineType As CizgiTipi, ByVal lineWeight As LineWeight, ByVal plot As Boolean)
        Me.Name = name
        Me.color = color
        Me.isFrozen = isFrozen
        Me.IsLocked = isLocked
        Me.IsVisible = isVisible
        Me.LineType = lineType
        Me.Plot = plot
        LineKalinlikAyarla(lineWeight)
    End Sub

    ''' <summary>Sets _LineWeight and Kalinlik, the screen width of that weight (Class1.GetLayerLineKalinlik).</summary>
    Public Sub LineKalinlikAyarla(ByVal lw As LineWeight)
        _LineWeight = lw
        Kalinlik = Class1.GetLayerLineKalinlik(Me, lw)
    End Sub

    ''' <summary>A copy with its own colour and an empty entity list.</summary>
    Public Function Clone() As Layers
        Dim l As Layers = DirectCast(MemberwiseClone(), Layers)
        If color IsNot Nothing Then l.color = color.Clone
        l.CollectionEntities = New List(Of IntPtr)
        Return l
    End Function
End Class
