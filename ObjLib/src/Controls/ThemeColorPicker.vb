''' <summary>
''' The colour popup of the properties panel: ByLayer, ByBlock, the index colours (1 to 9, the 240 hues and the greys),
''' the recent colours (Class1.ColorDictionaryCustom) and "True color..." for any colour. A click records the choice
''' (activecolor, ByLayerBit, UseTrueColor, RacentRenkEkleme, RenkSecildi) and closes ExternalForm, whose FormClosing
''' custoncolorform_closing makes the choice the current colour and gives it to the selected entities.
''' </summary>
Public Class ThemeColorPicker
    Inherits UserControl
    Public ExternalForm As Form
    Public activecolor As Color = Color.White
    ''' <summary>0 a colour, 1 ByLayer, 2 ByBlock.</summary>
    Public ByLayerBit As Integer
    Public UseTrueColor As Boolean
    ''' <summary>True when the colour was taken from the recent colours, which then are not added to again.</summary>
    Public RacentRenkEkleme As Boolean
    Public RenkSecildi As Boolean
    Private ReadOnly Hucreler As New List(Of KeyValuePair(Of Rectangle, Object))
    Private Uzerinde As Integer = -1

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.FromArgb(110, 110, 110)
        Font = New Font(FontFamily.GenericSansSerif, 8)
        Size = New Size(205, 305)
    End Sub

    ''' <summary>The cells: each rectangle with what a click on it chooses (a Short index, "L", "B", "T" or a recent Color).</summary>
    Private Sub HucreleriKur()
        Hucreler.Clear()
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4, 4, 96, 20), "L"))
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(104, 4, 96, 20), "B"))
        For i As Short = 1 To 9
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (i - 1) * 21, 30, 19, 19), i))
        Next
        For i As Short = 10 To 249
            Dim k As Integer = i - 10
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (k \ 10) * 8, 56 + (k Mod 10) * 8, 8, 8), i))
        Next
        For i As Short = 250 To 255
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (i - 250) * 21, 142, 19, 19), i))
        Next
        Dim son As New List(Of Color)
        For Each c As Object In ColorDictionaryCustom
            son.Add(CType(c, Color))
        Next
        For j As Integer = 0 To Math.Min(9, son.Count - 1)
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + j * 19, 186, 17, 17), son(son.Count - 1 - j)))
        Next
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4, 212, 196, 22), "T"))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Hucreler.Count = 0 Then HucreleriKur()
        TextRenderer.DrawText(e.Graphics, "Recent colors", Font, New Point(4, 168), Color.White)
        For n As Integer = 0 To Hucreler.Count - 1
            Dim r As Rectangle = Hucreler(n).Key, v As Object = Hucreler(n).Value
            If TypeOf v Is String Then
                e.Graphics.FillRectangle(If(n = Uzerinde, Brushes.Gainsboro, Brushes.Silver), r)
                Dim yazi As String = If(CStr(v) = "L", "ByLayer", If(CStr(v) = "B", "ByBlock", "True color..."))
                TextRenderer.DrawText(e.Graphics, yazi, Font, r, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Else
                Using f As New SolidBrush(If(TypeOf v Is Color, CType(v, Color), New AciColor(CShort(v)).ToColor))
                    e.Graphics.FillRectangle(f, r)
                End Using
            End If
            e.Graphics.DrawRectangle(If(n = Uzerinde, Pens.White, Pens.Black), r)
        Next
        If Uzerinde >= 0 AndAlso TypeOf Hucreler(Uzerinde).Value Is Short Then
            TextRenderer.DrawText(e.Graphics, "Index color: " & CShort(Hucreler(Uzerinde).Value), Font, New Point(4, 240), Color.White)
        End If
    End Sub

    Private Function Bul(ByVal p As Point) As Integer
        If Hucreler.Count = 0 Then HucreleriKur()
        For n As Integer = 0 To Hucreler.Count - 1
            If Hucreler(n).Key.Contains(p) Then Return n
        Next
        Return -1
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim n As Integer = Bul(e.Location)
        If n <> Uzerinde Then Uzerinde = n : Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim n As Integer = Bul(e.Location)
        If n < 0 Then Exit Sub
        Dim v As Object = Hucreler(n).Value
        ByLayerBit = 0 : UseTrueColor = False : RacentRenkEkleme = False
        If TypeOf v Is Short Then
            activecolor = New AciColor(CShort(v)).ToColor
        ElseIf TypeOf v Is Color Then
            activecolor = CType(v, Color)
            RacentRenkEkleme = True
        ElseIf CStr(v) = "L" Then
            ByLayerBit = 1
        ElseIf CStr(v) = "B" Then
            ByLayerBit = 2
        Else
            Using dlg As New ColorDialog With {.FullOpen = True, .Color = activecolor}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                activecolor = dlg.Color
                UseTrueColor = True
            End Using
        End If
        RenkSecildi = True
        If ExternalForm IsNot Nothing Then ExternalForm.Close()
    End Sub

    ''' <summary>
    ''' On the popup's closing: a chosen colour becomes the active page's current colour (ByLayer 256, ByBlock 0, an index
    ''' colour by its index unless a true colour was asked for), a new one joins the recent colours, the properties
    ''' panel's colour button is redrawn and the selected entities on visible, thawed layers take the colour.
    ''' activecolor's alpha tells the button which: 255 a colour, 1 ByLayer, 2 ByBlock.
    ''' </summary>
    Public Sub custoncolorform_closing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If Not RenkSecildi OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Dim sayfa As Object = ActiveDoc1.activePage
        Dim aci As AciColor
        Select Case ByLayerBit
            Case 1
                aci = New AciColor(CShort(256))
                Dim katman As Layers = sayfa.ActiveLayerIndex
                activecolor = Color.FromArgb(1, katman.color.R, katman.color.G, katman.color.B)
            Case 2
                aci = New AciColor(CShort(0))
                activecolor = Color.FromArgb(2, activecolor.R, activecolor.G, activecolor.B)
            Case Else
                activecolor = Color.FromArgb(255, activecolor.R, activecolor.G, activecolor.B)
                Dim indeks As Byte = If(UseTrueColor, CByte(0), New AciColor().RgbToAci(activecolor.R, activecolor.G, activecolor.B))
                aci = If(indeks > 0, New AciColor(CShort(indeks)), New AciColor(activecolor.R, activecolor.G, activecolor.B))
                If Not RacentRenkEkleme Then ColorDictionaryCustom.Add(activecolor, activecolor.R & "," & activecolor.G & "," & activecolor.B & "_" & ColorDictionaryCustom.Count)
        End Select
        sayfa.ActiveColorIndex = aci
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropColor, 1, Nothing, activecolor, Nothing, Nothing)
        For Each katman As Layers In sayfa.LayerCollection.Values
            If Not katman.IsVisible OrElse katman.isFrozen Then Continue For
            For Each h As IntPtr In katman.CollectionEntities
                Dim ent As Entity = DirectCast(Runtime.InteropServices.GCHandle.FromIntPtr(h).Target, Entity)
                If ent.Selected Then
                    ent._Color = aci.Clone
                    ent.regen()
                End If
            Next
        Next
        ActiveDoc1.glControlPaint()
    End Sub
End Class
