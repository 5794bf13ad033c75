''' <summary>
''' Makes a group box that collapses to a 25-pixel caption strip and expands to MyHeight, which is
''' 250 by default. Setting MyOpen applies the height and raises ValueChanged with CInt(value),
''' which is -1 when open and 0 when closed. The Resize handler reapplies the same height, so
''' outside size changes do not stick. A mouse release with Y between 0 and 30 toggles MyOpen,
''' raises MyHeightChanged and repaints. OnPaint draws a border, then a gray strip holding a state
''' prefix and the caption, in bold black when open and regular blue when closed.
''' </summary>
Public Class GroupBoxYeni
    Inherits GroupBox
    Dim Renk As Color = Color.LightSlateGray
    Event ValueChanged(ByVal Value As Double)
    Dim _MyHeight As Integer = 250
    Dim _MyOpen As Boolean = False
    Dim CaptionYeni As String = Text
    Public Event MyHeightChanged()
    Public Sub New()
        MyBase.New()
    End Sub
    Public Property BorderColor() As Color
        Get
            Return Renk
        End Get
        Set(ByVal value As Color)
            Renk = value
        End Set
    End Property
    Public Property MyHeight() As Integer
        Get
            Return _MyHeight
        End Get
        Set(ByVal value As Integer)
            _MyHeight = value
        End Set
    End Property
    Public Property MyOpen() As Boolean
        Get
            Return _MyOpen
        End Get
        Set(ByVal value As Boolean)
            _MyOpen = value
            If value Then Me.Height = _MyHeight Else Me.Height = 25
            RaiseEvent ValueChanged(CInt(value))
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return CaptionYeni
        End Get
        Set(ByVal value As String)
            CaptionYeni = value
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Get the size of the caption
        Dim captionSize As Size = TextRenderer.MeasureText(CaptionYeni, Font)

        ' draw border of the group box manually
        Dim rect As Rectangle = DisplayRectangle
        rect.Y = 5
        rect.Height = rect.Height + 5
        ControlPaint.DrawVisualStyleBorder(e.Graphics, rect)

        ' draw rectangle over border to hide the standard one
        rect = DisplayRectangle
        rect.Y = 1
        rect.X = 15
        rect.Width = rect.Width - 30
        rect.Height = captionSize.Height
        Dim FStyle As FontStyle = FontStyle.Regular
        Dim TextColor As Color = Color.Blue
        Dim Expand As String = ada.adp.BF()
        If _MyOpen = False Then
            Expand = ada.adp.Bf_2()
        Else
            Expand = ada.adp.BG()
            FStyle = FontStyle.Bold
            TextColor = Color.Black
        End If
        Dim aFont As New Font(New FontFamily(ada.adp.Bg_2()), 9, FStyle)
        e.Graphics.FillRectangle(New SolidBrush(Color.Gray), rect)
        ' draw caption
        e.Graphics.DrawString(Expand & CaptionYeni, aFont, New SolidBrush(TextColor), rect)
        e.Graphics.DrawRectangle(Pens.Gray, rect)
    End Sub
    Protected Sub Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        If _MyOpen = True Then
            Me.Height = _MyHeight
        Else
            Me.Height = 25
        End If
    End Sub

    Protected Sub MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        If e.Y > 0 And e.Y < 30 Then
            If _MyOpen = True Then
                MyOpen = False
                RaiseEvent MyHeightChanged()
            Else
                MyOpen = True
                RaiseEvent MyHeightChanged()
            End If
            Me.Invalidate()
        End If
    End Sub
End Class
