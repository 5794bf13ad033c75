''' <summary>
''' A small borderless window that shows one line of text (Label1) at a screen location, above the other windows.
''' Timer1 hides it when it ticks; ResizeMe fits the window to the text.
''' </summary>
Public Class CustomToolTipPanel
    Inherits Form
    Public WithEvents Label1 As New Label
    Public WithEvents Timer1 As New Timer

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        TopMost = True
        BackColor = Color.FromArgb(255, 255, 225)
        Padding = New Padding(1)
        Label1.AutoSize = False
        Label1.Dock = DockStyle.Fill
        Label1.TextAlign = ContentAlignment.MiddleLeft
        Label1.Font = New Font(FontFamily.GenericSansSerif, 8)
        Controls.Add(Label1)
        Size = New Size(100, 20)
    End Sub

    ''' <summary>Shows the window without taking the focus from the command line.</summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub ResizeMe()
        Dim s As Size = TextRenderer.MeasureText(Label1.Text, Label1.Font)
        Size = New Size(s.Width + 8, Math.Max(20, s.Height + 4))
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Hide()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
    End Sub
End Class
