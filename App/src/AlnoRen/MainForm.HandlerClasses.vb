' Event handlers for the main CAD form, plus small handler classes whose public fields carry the
' state their event methods read. UpdateBlockInsertMatrices walks visible, unfrozen layers and
' places matching block inserts into another object model through late-bound calls by name. The
' remaining MainForm handlers switch OpenGL lighting state, start commands, load a plugin assembly
' and close drawing tab forms. The handler classes read their fields directly, so those fields
' need setting before the events are wired. Option Compare Text makes every string = and <> below
' case-insensitive, including tag and combo-text comparisons.
Option Compare Text

Imports Tao.OpenGl
Imports System.Math
Imports System.Runtime.InteropServices
Imports Tao
Imports ObjLib
Imports AlnoRen.Form1
Imports System.Drawing.Drawing2D
Imports OpenTK.Graphics
Imports System.ComponentModel
Imports AlnoRen.MainForm
Imports WeifenLuo.WinFormsUI
Imports WeifenLuo.WinFormsUI.Docking
Imports App
Imports App.Resources

Namespace AlnoRen

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gets the layer collection through three chained late-bound property reads starting from the
    ''' active document. Each layer's entities are stored as IntPtr values of GCHandles rather than
    ''' as objects, so each one is turned back into its handle and its Target read.
    ''' </summary>
    Private Sub UpdateBlockInsertMatrices(ByVal sender As Object, ByVal e As System.EventArgs)

        For Each layer As ObjLib.Layers In CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
            ' A layer is processed only when it is both visible and not frozen. And evaluates both
            ' flags every time.
            If layer.IsVisible = True And layer.isFrozen = False Then
                Dim ent As Entity
                For Each entityPtr As IntPtr In layer.CollectionEntities
                    Dim handle As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(entityPtr)
                    ent = handle.Target
                    ' A handle whose Target is Nothing is skipped.
                    If ent IsNot Nothing Then
                        Select Case ent.Type
                            Case EntityType.BlockInsert
                                ' Only block inserts with TypeAlt 761 are handled. Every other
                                ' entity type falls through the Select Case untouched.
                                If ent.TypeAlt = 761 Then
                                    Dim obje As BlockInsert = ent
                                    Dim Str As String = obje.Attributes(StringTable.CachedString575()).DefaultValue
                                    Dim Str1 As String = obje.Attributes(StringTable.GetString968()).DefaultValue
                                    'kapsülalanında box uzunlukları related değere göre düzenleme algo : Related text değeri böler daha sonra rakamlara göre uzunlukları grafiğe uyarlıyoruz.
                                    Dim Rtext As String = obje.Attributes(StringTable.StringAt2589()).DefaultValue
                                    ' The related text must hold two numbers joined by a slash.
                                    ' For example, "3.5/2" gives firstLength 3.5 and secondLength
                                    ' 2. Text without a slash splits into a single element, so
                                    ' reading index 1 throws. The implicit String-to-Double
                                    ' conversion also throws on non-numeric parts.
                                    Dim firstLength As Double = Rtext.Split("/")(0)
                                    Dim secondLength As Double = Rtext.Split("/")(1)

                                    ' The two lengths and the constant 2 go to a late-bound method
                                    ' reached through a property of planlamaobj. The object it
                                    ' returns is positioned and linked below.
                                    Dim planlambloc As Object = CallByName(CallByName(planlamaobj, StringTable.StringAt2590(), CallType.Get), StringTable.StringAt2591(), CallType.Get, firstLength, secondLength, 2)
                                    ' Slots 12, 13 and 14 are where an OpenGL-style column-major
                                    ' 4x4 matrix keeps its X, Y and Z translation, so these three
                                    ' calls place the object at the insert's origin.
                                    CallByName(planlambloc, StringTable.StringAt2592(), CallType.Let, 12, obje.Origin.X)
                                    CallByName(planlambloc, StringTable.StringAt2592(), CallType.Let, 13, obje.Origin.Y)
                                    CallByName(planlambloc, StringTable.StringAt2592(), CallType.Let, 14, obje.Origin.Z)

                                    ' rowSpacing is the vertical gap between the three solids
                                    ' stacked below.
                                    Dim rowSpacing As Double = 0.4
                                    ' VB array bounds are inclusive, so solids(2) holds three
                                    ' elements, indexes 0 to 2.
                                    Dim solids(2) As Solid3d

                                    ' Each solid comes from the same late-bound getter with the
                                    ' same argument. Each is shifted 0.05 in Y and lowered from Z
                                    ' + 7.2 by rowSpacing per row. With an origin Z of 0, the
                                    ' solids sit at 7.2, 6.8 and 6.4.
                                    solids(0) = CallByName(CallByName(planlamaobj, StringTable.StringAt2590(), CallType.Get), StringTable.StringAt2593(), CallType.Get, StringTable.StringAt2594())
                                    solids(0).matrix(12) = obje.Origin.X + 0
                                    solids(0).matrix(13) = obje.Origin.Y + 0.05
                                    solids(0).matrix(14) = obje.Origin.Z + 7.2 - rowSpacing * 0

                                    solids(1) = CallByName(CallByName(planlamaobj, StringTable.StringAt2590(), CallType.Get), StringTable.StringAt2593(), CallType.Get, StringTable.StringAt2594())
                                    solids(1).matrix(12) = obje.Origin.X + 0
                                    solids(1).matrix(13) = obje.Origin.Y + 0.05
                                    solids(1).matrix(14) = obje.Origin.Z + 7.2 - rowSpacing * 1

                                    solids(2) = CallByName(CallByName(planlamaobj, StringTable.StringAt2590(), CallType.Get), StringTable.StringAt2593(), CallType.Get, StringTable.StringAt2594())
                                    solids(2).matrix(12) = obje.Origin.X + 0
                                    solids(2).matrix(13) = obje.Origin.Y + 0.05
                                    solids(2).matrix(14) = obje.Origin.Z + 7.2 - rowSpacing * 2

                                    ' Set to True once for every insert processed. It is never
                                    ' reset here.
                                    RibbonSetup.MainForm.Nesne3DVar = True

                                    ' The block insert is handed over only after all translations
                                    ' are written.
                                    CallByName(planlambloc, StringTable.StringAt2595(), CallType.Let, obje)

                                End If
                        End Select
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Picks OpenGL lighting state from the second combo box text. The calls act on whichever GL
    ''' context is current on the calling thread.
    ''' </summary>
    Private Sub ApplyGlStateForView(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case GetSecondComboBox().Text
            Case StringTable.SoftShadingText()

                ' With GL_COLOR_MATERIAL off, lit surfaces take their colour from material
                ' settings instead of the current glColor.
                Gl.glDisable(Gl.GL_COLOR_MATERIAL)
                Gl.glEnable(Gl.GL_LIGHT0)
                Gl.glEnable(Gl.GL_LIGHTING)

            Case StringTable.GetString2299()

                ' With GL_COLOR_MATERIAL on, the current vertex colour feeds the lighting
                ' calculation.
                Gl.glEnable(Gl.GL_COLOR_MATERIAL)
                Gl.glEnable(Gl.GL_LIGHT0)
                Gl.glEnable(Gl.GL_LIGHTING)

            ' This case changes nothing. Text matching no case also leaves the GL state as it was.
            Case StringTable.GetString2300()


        End Select

    End Sub

    ''' <summary>
    ''' Starts a command by its name string through the shared command helper.
    ''' </summary>
    Private Sub RunFirstToolCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        CadCommandHelper.StartCommand(StringTable.FirstToolCommand())
    End Sub

    ''' <summary>
    ''' Same as RunFirstToolCommand, but with another command name.
    ''' </summary>
    Private Sub RunSecondToolCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        CadCommandHelper.StartCommand(StringTable.SecondToolCommand())
    End Sub

    ''' <summary>
    ''' Loads an assembly file from the startup folder, creates the named type with its
    ''' parameterless constructor, then calls a method by name with the main form as argument.
    ''' LoadFrom throws if the file is missing. If the type is not found, GetType returns Nothing
    ''' and CreateInstance throws.
    ''' </summary>
    Private Sub LoadPluginAssembly(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim plugin As Object = Activator.CreateInstance(System.Reflection.Assembly.LoadFrom(Application.StartupPath & StringTable.CachedString1418()).GetType(StringTable.CachedString1419()))
        CallByName(plugin, StringTable.CachedString657(), CallType.Method, RibbonSetup.MainForm)
    End Sub

    Private Sub CloseColorFormIfTabParent()

        ' Is compares exact types, so a parent deriving from TabPage does not count. The color
        ' form closes only when the tool strip's grandparent is exactly a TabPage.
        If GetToolStripProperties().Parent.Parent.GetType Is GetType(TabPage) Then
            custoncolorform.Close()
        End If

    End Sub

    Private Sub CloseMatchingTabForm()

        ' Scans a form collection read by name from the active main form. It closes the first form
        ' whose caption equals the selected drawing tab's text and whose Tag equals the marker
        ' string. Exit For makes sure at most one form closes.
        For Each Par As Form In CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.StringAt2596(), CallType.Get)

            If Par.Text = TabDrawingForms.SelectedTab.Text And Par.Tag = StringTable.CachedString1421() Then
                Par.Close()
                Exit For

            End If

        Next

        ' The file tab pages are refreshed even when no form matched.
        RibbonSetup.MainForm.FileTabPageUpdate(False, True)

    End Sub

    Private Sub CloseOtherTabForms()

        ' Closes every marked form except the one whose caption matches the selected tab, so only
        ' the selected drawing stays open.
        For Each Par As Form In CallByName(ObjLib.GeometryHelpers.ActiveMainform1, StringTable.StringAt2596(), CallType.Get)

            If Par.Text <> TabDrawingForms.SelectedTab.Text And Par.Tag = StringTable.CachedString1421() Then
                Par.Close()
            End If

        Next

        RibbonSetup.MainForm.FileTabPageUpdate(False, True)

    End Sub

    ''' <summary>
    ''' Holds a singleton and a lazily created CloseCallback. The first InvokeCachedDelegate call
    ''' binds the callback to EmptyAction and stores it, and later calls reuse the stored one.
    ''' Invoking therefore does nothing unless BbaDelegate is assigned another callback first.
    ''' </summary>
    <Serializable()>
    Friend NotInheritable Class DeactivateHandlerCache
        ''' <summary>
        ''' Created once when the type initialises. It is the target of the default callback.
        ''' </summary>
        Public Shared ReadOnly Instance As DeactivateHandlerCache = New DeactivateHandlerCache()
        Public Shared BbaDelegate As CloseCallback
        Public Shared SharedEventHandler As EventHandler

        Friend Sub InvokeCachedDelegate(ByVal sender As Object, ByVal e As EventArgs)
            Dim callback As CloseCallback
            If BbaDelegate IsNot Nothing Then
                callback = BbaDelegate
            Else
                callback = New CloseCallback(AddressOf Instance.EmptyAction)
                BbaDelegate = callback
            End If
            callback.Invoke()
        End Sub

        Friend Sub EmptyAction()
        End Sub
    End Class

    ''' <summary>
    ''' Handles item clicks on a tool strip that toggles or restores the CustomPanels on
    ''' OwnerTabPage. Panel tags use the form "state;group;sizeX;sizeY".
    ''' </summary>
    Friend NotInheritable Class TabPanelClickHandler
        Public OwnerTabPage As TabPage
        Public Host As MainForm

        ''' <summary>
        ''' Only OwnerTabPage is copied from the source object. Host stays unset and must be
        ''' assigned separately.
        ''' </summary>
        Public Sub New(ByVal other As TabPanelClickHandler)
            If other IsNot Nothing Then
                Me.OwnerTabPage = other.OwnerTabPage
            End If
        End Sub

        Friend Sub OnToolStripItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
            ' The cast throws InvalidCastException if the clicked item is not a ToolStripMenuItem.
            Dim clickedItem As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
            ' Restore path: every panel's tag is rebuilt from its group name. Any tool strip
            ' hosted on a referenced form is moved back into its panel.
            If e.ClickedItem.Tag = StringTable.StringAt2550() Then
                For Each ctrl As Control In OwnerTabPage.Controls
                    If ctrl.GetType() Is GetType(CustomPanel) Then
                        Dim panel As CustomPanel = CType(ctrl, CustomPanel)
                        ' The group is the second ';' field. For example, "1;Layers;200;150" gives
                        ' "Layers".
                        Dim groupName As String = panel.Tag.ToString().Split(";"c)(1)
                        panel.Tag = StringTable.StringAt2721() & groupName & StringTable.StringAt2722()
                        If panel.ReferansForm IsNot Nothing Then
                            Dim strip As ToolStrip = Nothing
                            For Each child As Control In CallByName(panel.ReferansForm, StringTable.StringAt2723(), CallType.Get)
                                ' Takes the first ToolStrip child of the referenced form whose tag
                                ' differs from the default tag.
                                If child.GetType() Is GetType(ToolStrip) AndAlso child.Tag <> StringTable.DefaultTag() Then
                                    strip = CType(child, ToolStrip)
                                    Exit For
                                End If
                            Next
                            ' Dock None and AutoSize False let the fixed Left and Width stick.
                            ' Adding the strip to panel.Controls moves it out of its former
                            ' parent.
                            strip.Dock = DockStyle.None
                            strip.AutoSize = False
                            strip.Left = 0
                            strip.Width = 1000
                            panel.Controls.Add(strip)
                            strip.Visible = True
                            strip.BringToFront()
                            ' The late-bound method on the referenced form is called only after
                            ' its strip has been taken. The reference is then cleared, so later
                            ' passes treat the panel as not hosting a form.
                            CallByName(panel.ReferansForm, StringTable.StringAt2724(), CallType.Method)
                            panel.ReferansForm = Nothing
                        End If
                    End If
                Next
                ' Lays out the panels of the host's currently selected tab, then stops. The toggle
                ' path below is not run.
                ObjLib.GeometryHelpers.panellerResize(Host.MainTabControl.SelectedTab)
                Return
            End If

            ' Toggle path: finds the first panel whose group matches the clicked item's tag and
            ' flips its state. Sizes are kept, and the method returns after that panel.
            For Each ctrl As Control In OwnerTabPage.Controls
                If ctrl.GetType() Is GetType(CustomPanel) Then
                    Dim panel As CustomPanel = CType(ctrl, CustomPanel)
                    Dim tagText As String = StringTable.EmptyTag()
                    If panel.ReferansForm Is Nothing Then
                        tagText = CStr(panel.Tag)
                    Else
                        ' When the panel hosts a form, the authoritative tag text comes from a
                        ' late-bound property of that form, not from panel.Tag.
                        tagText = CStr(CallByName(panel.ReferansForm, StringTable.GetString1226(), CallType.Get))
                    End If
                    Dim parts As String() = tagText.Split(";"c)
                    ' A tag with fewer than four fields throws IndexOutOfRangeException. A
                    ' non-numeric state or size throws InvalidCastException.
                    Dim state As Integer = CInt(parts(0))
                    Dim groupName As String = parts(1)
                    Dim sizeX As Integer = CInt(parts(2))
                    Dim sizeY As Integer = CInt(parts(3))
                    If clickedItem.Tag = groupName Then
                        ' Any nonzero state is rebuilt with one prefix and zero with the other.
                        ' Group and sizes are rejoined with the same separator string.
                        If state <> 0 Then
                            tagText = StringTable.StringAt2725() & groupName & StringTable.GetString1076() & CStr(sizeX) & StringTable.GetString1076() & CStr(sizeY)
                        Else
                            tagText = StringTable.StringAt2721() & groupName & StringTable.GetString1076() & CStr(sizeX) & StringTable.GetString1076() & CStr(sizeY)
                        End If
                        ' The new text goes to both the panel and the hosted form, so the next
                        ' click reads the same state from either source.
                        panel.Tag = tagText
                        If panel.ReferansForm IsNot Nothing Then
                            CallByName(panel.ReferansForm, StringTable.GetString1226(), CallType.Let, tagText)
                        End If
                        ObjLib.GeometryHelpers.panellerResize(OwnerTabPage)
                        Return
                    End If
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a layer panel control and its host form. Only PanelControl is copied by the
    ''' constructor.
    ''' </summary>
    Friend NotInheritable Class LayerPanelContext
        Public PanelControl As ObjLib.CustomPanelControl
        Public Host As MainForm

        Public Sub New(ByVal other As LayerPanelContext)
            If other IsNot Nothing Then
                Me.PanelControl = other.PanelControl
            End If
        End Sub

        Friend Sub OnCloseRequest(ByVal sender As Object, ByVal e As EventArgs)
            CloseIfNotMessageBox()
        End Sub

        ''' <summary>
        ''' When the panel's MessageBoxVar is False, closes the host's color form and refreshes the
        ''' layer toolbar for the active layer. When it is True, nothing changes.
        ''' </summary>
        Friend Sub CloseIfNotMessageBox()
            If Not PanelControl.MessageBoxVar Then
                Host.custoncolorform.Close()
                LayerDrawing.RefreshLayerToolbar(RibbonSetup.MainForm.activePage.ActiveLayerIndex, Nothing)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Keeps a layer panel's vertical offset in step with a scroll bar. The panel is reached
    ''' through PanelHandler, which the constructor does not copy.
    ''' </summary>
    Friend NotInheritable Class LayerScrollContext
        Public ScrollBar As VScrollBar
        Public PanelHandler As LayerPanelContext

        Public Sub New(ByVal other As LayerScrollContext)
            If other IsNot Nothing Then
                Me.ScrollBar = other.ScrollBar
            End If
        End Sub

        Friend Sub OnScrollValueChanged(ByVal sender As Object, ByVal e As ScrollEventArgs)
            ' Scroll events apply no clamping here. Top is simply the negated scroll value.
            PanelHandler.PanelControl.Top = 0 - ScrollBar.Value
        End Sub

        Friend Sub OnMouseWheelScroll(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' A negative delta steps down by SmallChange, capped at Maximum. For example, Value
            ' 90, SmallChange 20 and Maximum 100 give 100. A zero or positive delta steps up,
            ' floored at 0.
            If e.Delta < 0 Then
                If ScrollBar.Value + ScrollBar.SmallChange <= ScrollBar.Maximum Then
                    ScrollBar.Value += ScrollBar.SmallChange
                Else
                    ScrollBar.Value = ScrollBar.Maximum
                End If
            ElseIf ScrollBar.Value - ScrollBar.SmallChange >= 0 Then
                ScrollBar.Value -= ScrollBar.SmallChange
            Else
                ScrollBar.Value = 0
            End If
            PanelHandler.PanelControl.Top = 0 - ScrollBar.Value
            ' The limit is -Maximum + 23. For example, with Maximum 100 and Value 80, Top of -80
            ' is below -77, so it becomes -67. At Value 70, Top stays at -70.
            If PanelHandler.PanelControl.Top < ScrollBar.Maximum * -1 + 18 + 5 Then
                PanelHandler.PanelControl.Top = ScrollBar.Maximum * -1 + 18 + 15
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Runs when the color picker closes. If a colour was picked, it sets the page's active colour
    ''' index and updates the toolbar, the selection and the view.
    ''' </summary>
    Friend NotInheritable Class ColorPickerClosingHandler
        Public ColorPicker As ObjLib.ThemeColorPicker
        Public Host As MainForm

        Friend Sub OnColorPickerClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            ApplySelectedColor()
        End Sub

        Friend Sub ApplySelectedColor()
            If ColorPicker.RenkSecildi Then
                Dim aci As New ObjLib.AciColor()
                Select Case ColorPicker.ByLayerBit
                    ' Mode 0 is an explicit colour. Alpha is forced to 255 and the RGB channels
                    ' are kept.
                    Case 0
                        ColorPicker.activecolor = Color.FromArgb(255, ColorPicker.activecolor.R, ColorPicker.activecolor.G, ColorPicker.activecolor.B)
                        If Not ColorPicker.UseTrueColor Then
                            ' Unless true colour is requested, RGB is mapped to an index. A result
                            ' of 0 falls back to an RGB-based AciColor.
                            Dim aciIndex As Byte = aci.RgbToAci(ColorPicker.activecolor.R, ColorPicker.activecolor.G, ColorPicker.activecolor.B)
                            If aciIndex > 0 Then
                                aci = New ObjLib.AciColor(CShort(aciIndex))
                            Else
                                aci = New ObjLib.AciColor(ColorPicker.activecolor.R, ColorPicker.activecolor.G, ColorPicker.activecolor.B)
                            End If
                        Else
                            aci = New ObjLib.AciColor(ColorPicker.activecolor.R, ColorPicker.activecolor.G, ColorPicker.activecolor.B)
                        End If
                        RibbonSetup.MainForm.activePage.ActiveColorIndex = aci
                        ' Unless RacentRenkEkleme is set, the colour is added keyed by the Color
                        ' itself. The value text ends with the entry count before the add, so the
                        ' first entry gets suffix 0.
                        If Not ColorPicker.RacentRenkEkleme Then
                            ObjLib.GeometryHelpers.ColorDictionaryCustom.Add(ColorPicker.activecolor, CStr(ColorPicker.activecolor.R) & StringTable.CachedString425() & CStr(ColorPicker.activecolor.G) & StringTable.CachedString425() & CStr(ColorPicker.activecolor.B) & StringTable.ColorEntrySeparator() & CStr(ObjLib.GeometryHelpers.ColorDictionaryCustom.Count))
                        End If
                    Case 1
                        ' Mode 1 uses index 256 and takes RGB from the active layer. The alpha is
                        ' set to 1, the same as the mode number.
                        aci = New ObjLib.AciColor(CShort(256))
                        Dim activeLayer As ObjLib.Layers = RibbonSetup.MainForm.activePage.ActiveLayerIndex
                        RibbonSetup.MainForm.activePage.ActiveColorIndex = aci
                        ColorPicker.activecolor = Color.FromArgb(1, activeLayer.color.R, activeLayer.color.G, activeLayer.color.B)
                    Case 2
                        ' Mode 2 uses index 0 and keeps the current RGB, with alpha 2.
                        aci = New ObjLib.AciColor(CShort(0))
                        RibbonSetup.MainForm.activePage.ActiveColorIndex = aci
                        ColorPicker.activecolor = Color.FromArgb(2, ColorPicker.activecolor.R, ColorPicker.activecolor.G, ColorPicker.activecolor.B)
                End Select
                ' Runs for every mode. For a ByLayerBit outside 0 to 2, no case runs, activecolor
                ' stays as it was, and these updates still happen.
                Host.ToolstripLayerLayerUpdateCurrent(Host.ToolStripPropColor, 1, Nothing, ColorPicker.activecolor, Nothing, Nothing)
                LayerDrawing.ApplyColorToSelected()
                RibbonSetup.MainForm.glControlPaint()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Drives the line-weight header and its list. The header panel's Tag acts as a paint-state
    ''' marker: mouse down and leave set one marker, enter sets another, and deactivation sets the
    ''' default tag that commit looks for.
    ''' </summary>
    Friend NotInheritable Class LineWeightHeaderHandler
        Public PanelControl As ObjLib.CustomPanelControl
        Public ScrollBar As VScrollBar
        Public HeaderPanel As Panel
        Public HeaderFont As Font
        Public Host As MainForm

        Friend Sub OnPanelScroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
            PanelControl.Top = 0 - ScrollBar.Value
        End Sub

        Friend Sub OnPanelMouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Delta < 0 Then
                If ScrollBar.Value + ScrollBar.SmallChange <= ScrollBar.Maximum Then
                    ScrollBar.Value += ScrollBar.SmallChange
                Else
                    ScrollBar.Value = ScrollBar.Maximum
                End If
            ElseIf ScrollBar.Value - ScrollBar.SmallChange >= 0 Then
                ScrollBar.Value -= ScrollBar.SmallChange
            Else
                ScrollBar.Value = 0
            End If
            PanelControl.Top = 0 - ScrollBar.Value
            ' The limit is -Maximum + 5. For example, with Maximum 100 and Value 100, Top of -100
            ' is below -95, so it becomes -82.
            If PanelControl.Top < ScrollBar.Maximum * -1 + 5 Then
                PanelControl.Top = ScrollBar.Maximum * -1 + 18
            End If
        End Sub

        Friend Sub OnHeaderPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            ' The header rectangle is as wide as the host's color form and 18 pixels high. The
            ' border is inset 2 pixels, so it is 4 pixels smaller.
            Dim headerRect As New RectangleF(1.0F, 1.0F, Host.custoncolorform.Width, 18.0F)
            ' The mouse-down and leave marker gives a gray gradient with a border. The enter
            ' marker gives only the border. The label is always drawn in white.
            If HeaderPanel.Tag = StringTable.GetString1079() Then
                Using brush As New LinearGradientBrush(headerRect, Color.FromArgb(150, 150, 150), Color.FromArgb(90, 90, 90), LinearGradientMode.Vertical), borderPen As New Pen(Color.FromArgb(30, 30, 30))
                    e.Graphics.FillRectangle(brush, headerRect)
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(2, 2, CInt(headerRect.Width - 4), CInt(headerRect.Height - 4)))
                End Using
            End If
            If HeaderPanel.Tag = StringTable.GetString1239() Then
                Using borderPen As New Pen(Color.FromArgb(30, 30, 30))
                    e.Graphics.DrawRectangle(borderPen, New Rectangle(2, 2, CInt(headerRect.Width - 4), CInt(headerRect.Height - 4)))
                End Using
            End If
            e.Graphics.DrawString(StringTable.LoadString1857(), HeaderFont, Brushes.White, New Point(3, 2))
        End Sub

        Friend Sub OnHeaderMouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs)
            HeaderPanel.Tag = StringTable.GetString1239()
            HeaderPanel.Invalidate()
        End Sub

        Friend Sub OnHeaderMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            HeaderPanel.Tag = StringTable.GetString1079()
            HeaderPanel.Invalidate()
            Dim weightForm As New ObjLib.LineWeightForm()
            ' Centres the popup on the cursor. For example, a width of 200 at cursor X 500 gives
            ' Left 400. CInt rounds half values to even for an odd height.
            weightForm.Location = New Point(CInt(Cursor.Position.X - Int(weightForm.Width / 2)), CInt(Cursor.Position.Y - weightForm.Height / 2))
            weightForm.Show(Host)
        End Sub

        Friend Sub OnHeaderMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            ClearHeaderHighlight()
        End Sub

        Friend Sub ClearHeaderHighlight()
            HeaderPanel.Tag = StringTable.GetString1079()
            HeaderPanel.Invalidate()
        End Sub

        Friend Sub OnHeaderDeactivated(ByVal sender As Object, ByVal e As EventArgs)
            SetHeaderInactive()
        End Sub

        Friend Sub SetHeaderInactive()
            HeaderPanel.Tag = StringTable.DefaultTag()
            HeaderPanel.Invalidate()
        End Sub

        Friend Sub OnHeaderClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
            CommitLineWeightSelection()
        End Sub

        Friend Sub CommitLineWeightSelection()
            If HeaderPanel.Tag Is Nothing Then
                HeaderPanel.Tag = StringTable.DefaultTag()
            End If
            ' A Nothing tag is treated as the default first, so a tag never set also commits.
            ' Commit happens only when the item is not -5. ActiveLineWeight is set before the
            ' toolbar update and the thickness lookup, both of which read it.
            If HeaderPanel.Tag = StringTable.DefaultTag() And Not (PanelControl.selecteditem = -5) Then
                RibbonSetup.MainForm.activePage.ActiveLineWeight = CType(PanelControl.selecteditem, ObjLib.LineWeight)
                Host.ToolstripLayerLayerUpdateCurrent(Host.ToolStripPropLWeight, 2, Nothing, Nothing, RibbonSetup.MainForm.activePage.ActiveLineWeight, Nothing)
                LayerDrawing.ApplyLineWeightToSelected()
                RibbonSetup.MainForm.activePage.ActiveLineWeightKalinlik = ObjLib.GeometryHelpers.GetLayerLineKalinlik(RibbonSetup.MainForm.activePage.ActiveLayerIndex, CInt(RibbonSetup.MainForm.activePage.ActiveLineWeight))
                RibbonSetup.MainForm.glControlPaint()
            End If
        End Sub
    End Class

    Partial Friend NotInheritable Class ColorPanelHandlers
        Public LineTypeList As ObjLib.CustomPanelControl
        Public HeaderPanel As Panel
        Public HeaderFont As Font
        Public Host As MainForm

        ''' <summary>
        ''' Copies the list, header panel and font from the source object. Host is not copied.
        ''' </summary>
        Public Sub New(ByVal other As ColorPanelHandlers)
            If other IsNot Nothing Then
                Me.LineTypeList = other.LineTypeList
                HeaderPanel = other.HeaderPanel
                HeaderFont = other.HeaderFont
            End If
        End Sub
    End Class
End Class
End Namespace
