''' <summary>
''' A ribbon panel: one tool strip above a caption. Tag holds the ";"-separated panel record Class1.panellerResize
''' reads ("display;name;row;kind"). When panellerResize hides the strip to save room, the panel shows its image and
''' caption, and a click lists the strip's tools. FloatFormCreate moves the strip into a floating window (ReferansForm).
''' </summary>
Public Class CustomPanel
    Inherits Panel
    Public ReferansForm As CustomPanelForm
    ''' <summary>Width with the whole strip shown.</summary>
    Public PanelDefaultWidth As Integer = 100
    ''' <summary>Names of strip items the caption's drop-down lists when _MoreButton is set.</summary>
    Public MoreButtonCollection As New Collection
    Private Strip As ToolStrip
    Private Resim As Image
    Private ReadOnly Baslik As New Label
    Private _more As Boolean

    Public Sub New()
        Height = 97
        Tag = "0;;1;0" ' not shown until initialSize sets it up (the Map panel never is)
        Baslik.Dock = DockStyle.Bottom
        Baslik.Height = 16
        Baslik.TextAlign = ContentAlignment.MiddleCenter
        Baslik.Font = New Font(FontFamily.GenericSansSerif, 7.5F)
        Baslik.ForeColor = Color.FromArgb(60, 60, 60)
        Controls.Add(Baslik)
        AddHandler Baslik.MouseClick, AddressOf BaslikTiklandi
    End Sub

    ''' <summary>
    ''' Sets the panel up around strip: width 0 fits the strip's tools, height is the panel's height, name goes into the
    ''' Tag record (shown, row 1) and the panel's Name, caption under the strip, image for the collapsed panel.
    ''' </summary>
    Public Sub initialSize(ByVal strip As ToolStrip, ByVal width As Integer, ByVal height As Integer, ByVal name As String, ByVal caption As String, ByVal image As Image)
        Me.Strip = strip
        Resim = image
        Me.Name = name
        Tag = "1;" & name & ";1;0"
        If height > 0 Then Me.Height = height
        If String.IsNullOrEmpty(CStr(strip.Tag)) Then strip.Tag = name
        StripYerlestir(strip)
        PanelDefaultWidth = If(width > 0, width, strip.PreferredSize.Width + 4)
        Me.Width = PanelDefaultWidth
        ' The strip sizes itself to its tools (their texts change with the language): the panel and its tab follow it.
        AddHandler strip.SizeChanged, Sub()
                                          If width <> 0 OrElse strip.Parent IsNot Me Then Exit Sub
                                          PanelDefaultWidth = strip.Width + 4
                                          If TypeOf Parent Is TabPage Then Class1.panellerResize(CType(Parent, TabPage))
                                      End Sub
        PanelTagValidate(caption)
    End Sub

    ''' <summary>The caption under the strip, in the current language.</summary>
    Public Sub PanelTagValidate(ByVal caption As String)
        Baslik.Text = caption & If(_more, " " & ChrW(9662), "")
        Baslik.Tag = caption
    End Sub

    Public Property _MoreButton As Boolean
        Get
            Return _more
        End Get
        Set(ByVal value As Boolean)
            _more = value
            PanelTagValidate(CStr(Baslik.Tag))
        End Set
    End Property

    ''' <summary>Moves the strip into a floating window of the given size, owned by the panel's form.</summary>
    Public Sub FloatFormCreate(ByVal width As Integer, ByVal height As Integer)
        If Strip Is Nothing OrElse ReferansForm IsNot Nothing Then Exit Sub
        ReferansForm = New CustomPanelForm(Me, Strip, CStr(Baslik.Tag), width, height)
        ReferansForm.Show(FindForm())
    End Sub

    Friend Sub StripYerlestir(ByVal s As ToolStrip)
        s.Dock = DockStyle.None
        s.AutoSize = True
        s.Location = New Point(0, 0)
        s.Height = Math.Max(25, Height - Baslik.Height)
        Controls.Add(s)
        s.Visible = True
    End Sub

    Private ReadOnly Property Daraltilmis As Boolean
        Get
            Return Strip Is Nothing OrElse Strip.Parent IsNot Me OrElse Not Strip.Visible
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Silver, 0, 0, Width - 1, Height - 1)
        If Daraltilmis AndAlso Resim IsNot Nothing Then
            e.Graphics.DrawImage(Resim, (Width - Resim.Width) \ 2, Math.Max(2, (Height - Baslik.Height - Resim.Height) \ 2))
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        If Daraltilmis AndAlso Strip IsNot Nothing Then MenuAc(Strip.Items.Cast(Of ToolStripItem)(), e.Location, Me)
    End Sub

    Private Sub BaslikTiklandi(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Strip Is Nothing Then Exit Sub
        If Daraltilmis Then
            MenuAc(Strip.Items.Cast(Of ToolStripItem)(), e.Location, Baslik)
        ElseIf _more Then
            Dim secilen As New List(Of ToolStripItem)
            For Each ad As Object In MoreButtonCollection
                secilen.AddRange(Strip.Items.Find(CStr(ad), True))
            Next
            MenuAc(secilen, e.Location, Baslik)
        End If
    End Sub

    ''' <summary>A menu of the given tools; choosing an entry clicks the tool.</summary>
    Private Shared Sub MenuAc(ByVal araclar As IEnumerable(Of ToolStripItem), ByVal yer As Point, ByVal kontrol As Control)
        Dim menu As New ContextMenuStrip
        MenuDoldur(menu.Items, araclar)
        If menu.Items.Count > 0 Then menu.Show(kontrol, yer)
    End Sub
    Private Shared Sub MenuDoldur(ByVal hedef As ToolStripItemCollection, ByVal araclar As IEnumerable(Of ToolStripItem))
        For Each arac As ToolStripItem In araclar.ToList()
            If TypeOf arac Is ToolStripSeparator OrElse Not arac.Enabled Then Continue For
            Dim liste As ToolStripComboBox = TryCast(arac, ToolStripComboBox)
            If liste IsNot Nothing Then
                ' A list's choices are entries of their own: choosing one selects it, as the list does.
                For i As Integer = 0 To liste.Items.Count - 1
                    Dim sira As Integer = i
                    hedef.Add(New ToolStripMenuItem(liste.ComboBox.GetItemText(liste.Items(i)), Nothing, Sub() liste.SelectedIndex = sira))
                Next
                Continue For
            End If
            Dim yazi As String = If(String.IsNullOrEmpty(arac.Text), arac.ToolTipText, arac.Text)
            Dim giris As New ToolStripMenuItem(yazi, arac.Image)
            Dim acilir As ToolStripDropDownItem = TryCast(arac, ToolStripDropDownItem)
            If acilir IsNot Nothing AndAlso acilir.DropDownItems.Count > 0 Then
                MenuDoldur(giris.DropDownItems, acilir.DropDownItems.Cast(Of ToolStripItem)())
            Else
                Dim hedefArac As ToolStripItem = arac
                AddHandler giris.Click, Sub() AracTikla(hedefArac)
            End If
            hedef.Add(giris)
        Next
    End Sub
    ''' <summary>Clicks the tool as its strip does: its MouseUp (the layer, colour, line weight and line type tools open their
    ''' drop-downs on it), its Click, then the strip's ItemClicked, which Mono's PerformClick does not raise.</summary>
    Private Shared Sub AracTikla(ByVal arac As ToolStripItem)
        Dim raised As Boolean = False
        Dim seen As ToolStripItemClickedEventHandler = Sub(s, e) raised = raised OrElse e.ClickedItem Is arac
        Dim strip As ToolStrip = arac.Owner
        If strip IsNot Nothing Then AddHandler strip.ItemClicked, seen
        GetType(ToolStripItem).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(arac, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        arac.PerformClick()
        If strip Is Nothing Then Exit Sub
        RemoveHandler strip.ItemClicked, seen
        If Not raised Then GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(strip, New Object() {New ToolStripItemClickedEventArgs(arac)})
    End Sub
End Class

''' <summary>
''' The floating window of a ribbon panel. Its Tag is the panel record while it floats (display 0, so the ribbon
''' leaves the panel out); closing it puts the strip back into the panel.
''' </summary>
Public Class CustomPanelForm
    Inherits Form
    Private ReadOnly Sahip As CustomPanel
    Private ReadOnly Strip As ToolStrip

    Friend Sub New(ByVal owner As CustomPanel, ByVal strip As ToolStrip, ByVal caption As String, ByVal width As Integer, ByVal height As Integer)
        Sahip = owner
        Me.Strip = strip
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Location = Cursor.Position
        Text = caption
        ClientSize = New Size(Math.Max(width, 60), Math.Max(height, 30))
        Tag = "0;" & owner.Name & ";" & width & ";" & height
        strip.Dock = DockStyle.Fill
        Controls.Add(strip)
        strip.Visible = True
    End Sub

    Public Function panelTag() As Object
        Return Tag
    End Function
    Public Function panelHeight() As Integer
        Return Height
    End Function
    Public Function panelwidthWindow() As Integer
        Return Width
    End Function

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        If Strip.Parent Is Me Then
            Sahip.StripYerlestir(Strip)
            Sahip.Tag = "1;" & Sahip.Name & ";1;0"
            Sahip.Visible = True
        End If
        If Sahip.ReferansForm Is Me Then Sahip.ReferansForm = Nothing
        MyBase.OnFormClosed(e)
    End Sub
End Class
