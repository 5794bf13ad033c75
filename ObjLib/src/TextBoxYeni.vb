Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Panel that draws a label and a bar with a knob for a value between MinValue and MaxValue, with a
''' small text box on the right for typing the value.
''' </summary>
Public Class TextBoxYeni
    Inherits Panel

    Dim _bordercolor As Color
    ''' <summary>
    ''' Writing this field directly raises no ValueChanged and triggers no repaint.
    ''' </summary>
    Public _MyValue As Double
    Dim MinV As Double
    Dim MaxV As Double
    Dim VBox As TextBox

    Dim _label As String
    Dim _labelsize As Integer

    Dim _vtype As Integer
    Dim _color As Color

    Dim Oldpos As Point

    Public Event ValueChanged(ByVal Value As Double)

    Public Sub New()
        VBox = New TextBox
        _color = New Color()

        BorderColor = Color.Gray
        VBox.Text = _MyValue
        Me.VBox.SelectionStart = 0
        Me.VBox.SelectedText = Len(Me.VBox.Text)

        VBox.Width = 30
        VBox.Top = 6
        VBox.BorderStyle = BorderStyle.None
        VBox.Height = 10
        VBox.Font = New Font(My.Resources.Resource1.Tahoma, 7, FontStyle.Regular)
        VBox.BackColor = Color.White
        VBox.TextAlign = HorizontalAlignment.Left
        Controls.Add(VBox)
        AddHandler VBox.KeyDown, AddressOf TextBox_Change

        Width = 200
        Height = 15

        ' VBox.Text was already set from the earlier value of 0, and the first paint replaces it
        ' with this default.
        _MyValue = 100
        MinV = 0
        MaxV = 255
        _label = My.Resources.Resource1.Brightness_3
        _labelsize = 40
        _vtype = 0
    End Sub

    Public Sub TextBox_Change(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            Dim newValue As Double = 0
            If Double.TryParse(VBox.Text, newValue) Then
                ' Parsed values outside MinV..MaxV go to the nearer bound. Text that does not
                ' parse leaves the value alone, and the next paint puts the current value back in
                ' the box.
                If newValue >= MinV And newValue <= MaxV Then
                    _MyValue = newValue
                    Invalidate()
                Else
                    If newValue < MinV Then _MyValue = MinV
                    If newValue > MaxV Then _MyValue = MaxV
                    Invalidate()
                End If
            End If
        End If
    End Sub

    Public Property BorderColor As Color
        Get
            Return _bordercolor
        End Get
        Set(ByVal value As Color)
            _bordercolor = value
        End Set
    End Property
    Public Property FillColor As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
    ''' <summary>
    ''' Only this setter raises ValueChanged. Enter in the box and dragging write _MyValue directly.
    ''' This setter does not repaint.
    ''' </summary>
    Public Property MyValue As Double
        Get
            Return _MyValue
        End Get
        Set(ByVal value As Double)
            _MyValue = value

            RaiseEvent ValueChanged(value)
        End Set
    End Property
    Public Property MaxValue As Double
        Get
            Return MaxV
        End Get
        Set(ByVal value As Double)
            MaxV = value
        End Set
    End Property
    Public Property MinValue As Double
        Get
            Return MinV
        End Get
        Set(ByVal value As Double)
            MinV = value
        End Set
    End Property
    ''' <summary>
    ''' VType and ValueType read and write the same field.
    ''' </summary>
    Public Property VType As Integer
        Get
            Return _vtype
        End Get
        Set(ByVal value As Integer)
            _vtype = value
        End Set
    End Property
    Public Property Label As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property
    Public Property LabelWidth As Integer
        Get
            Return _labelsize
        End Get
        Set(ByVal value As Integer)
            _labelsize = value
        End Set
    End Property
    Public Property ValueType As Integer
        Get
            Return _vtype
        End Get
        Set(ByVal value As Integer)
            _vtype = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim t As Size = TextRenderer.MeasureText(Me.Text, Me.Font)


        Dim tbw As Integer = Width - VBox.Width - _labelsize - 6

        Dim padread As Rectangle = DisplayRectangle
        padread.Y = 0
        padread.X = 1
        padread.Width = padread.Width
        padread.Height = padread.Height
        ''' FOR MENU TEXT 
        Using labelBrush As New SolidBrush(ForeColor)
            e.Graphics.DrawString(_label, VBox.Font, labelBrush, 1, 1)
        End Using


        ' Maps the value to pixels along the track, which needs MaxValue above MinValue. Example:
        ' the defaults give tbw 200 - 30 - 40 - 6 = 124, and value 100 of 0..255 gives 100 / 255 *
        ' 116 ≈ 45.5.
        Dim offset As Double = ((_MyValue - MinV) / (MaxV - MinV)) * (tbw - 8)

        Dim grect As New Rectangle(_labelsize + 1, 2, tbw - 4, Me.Height - 5)

        e.Graphics.FillRectangle(Brushes.White, grect)
        e.Graphics.DrawRectangle(Pens.Gray, grect)

        Dim orect As New Rectangle(_labelsize + 2, 3, offset, Me.Height - 6)
        Using fillBrush As New SolidBrush(_color)
            e.Graphics.FillRectangle(fillBrush, orect)
        End Using
        Dim arec As New Rectangle(_labelsize + offset, 2, Height - 5, Height - 5)
        e.Graphics.FillEllipse(Brushes.LightSlateGray, arec)
        e.Graphics.DrawEllipse(Pens.LightGray, arec)

        ''' TEXT BOX UPDATE
        If ValueType = 0 Then
            ' The box is rewritten from _MyValue on every paint. ValueType 0 shows Int, which
            ' floors, so -2.5 shows -3. Any other ValueType rounds to 3 decimals.
            VBox.Text = Int(_MyValue)
        Else
            VBox.Text = Math.Round(_MyValue, 3)
        End If

    End Sub

    Private Sub ResizeBox(ByVal Sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Keeps the box right-aligned, 2 pixels in from the edge.
        VBox.Left = Width - VBox.Width - 2
        VBox.Top = 2
        Invalidate()
    End Sub

    Private Sub Midmove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Oldpos = e.Location
    End Sub

    Private Sub Move2(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim tbw As Integer = Width - VBox.Width - 18 - _labelsize
            Dim hareket As Integer = e.X - Oldpos.X
            ' The drag step scales pixel movement to the value range. Example: Width 200, a
            ' 30-pixel box and a 40-pixel label give tbw 112, so a 10-pixel drag over 0..255 adds
            ' about 22.8.
            Dim degisim As Double = _MyValue + ((hareket * (MaxV - MinV) / (tbw)))
            ' Values past either bound are set to that bound.
            If (degisim >= MinV And degisim <= MaxV) Then
                _MyValue = degisim
            Else
                If (Math.Abs(degisim - MinV) < 0.001) Then _MyValue = MinV
                If (Math.Abs(degisim - MaxV) < 0.001) Then _MyValue = MaxV
                If (degisim > MaxV) Then _MyValue = MaxV
                If (degisim < MinV) Then _MyValue = MinV
            End If
            ' Oldpos is reset after each move, so every step uses only the movement since the last
            ' event.
            Invalidate() : Oldpos = e.Location
        End If
    End Sub

    ''' <summary>
    ''' ValueChanged fires once on release, not on every move during a drag.
    ''' </summary>
    Private Sub changed(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        RaiseEvent ValueChanged(_MyValue)
    End Sub

End Class
