' Stands in for a DockPanelSuite theme package (DockPanelSuite 3.x needs DockPanel.Theme set): the package's own internal
' DefaultTheme factories, with an auto-hide strip that takes no room: Mono does not clip the default strip by its Region;
' and a pane caption with the content's text and a close button, which the DefaultTheme's caption (0 high, no buttons) lacks.
Imports System.Reflection
Imports WeifenLuo.WinFormsUI.Docking

Namespace DockTheme
Public Class MonoDockTheme
    Inherits ThemeBase

    Public Sub New()
        Dim defaultTheme = CType(Activator.CreateInstance(GetType(ThemeBase).Assembly.GetType("WeifenLuo.WinFormsUI.Docking.DefaultTheme"), True), ThemeBase)
        For Each p In GetType(DockPanelExtender).GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If p.CanWrite AndAlso p.Name.EndsWith("Factory") Then p.SetValue(Extender, p.GetValue(defaultTheme.Extender, Nothing), Nothing)
        Next
        Extender.AutoHideStripFactory = New AutoHideStripFactory()
        Extender.DockPaneCaptionFactory = New DockPaneCaptionFactory()
    End Sub

    Private Class DockPaneCaptionFactory
        Implements DockPanelExtender.IDockPaneCaptionFactory
        Public Function CreateDockPaneCaption(pane As DockPane) As DockPaneCaptionBase Implements DockPanelExtender.IDockPaneCaptionFactory.CreateDockPaneCaption
            Return New DockPaneCaption(pane)
        End Function
    End Class

    ''' <summary>A docked pane's caption: the active content's text, and a close button that closes it as the theme packages'
    ''' captions do (DockPane.CloseActiveContent: hidden when HideOnClose, else closed).</summary>
    Private Class DockPaneCaption
        Inherits DockPaneCaptionBase
        Private ReadOnly _close As New Button With {.Name = "CloseButton", .Text = "X", .Dock = DockStyle.Right, .Width = 24, .FlatStyle = FlatStyle.Flat, .TabStop = False}
        Public Sub New(pane As DockPane)
            MyBase.New(pane)
            _close.FlatAppearance.BorderSize = 0
            AddHandler _close.Click, Sub() DockPane.CloseActiveContent()
            Controls.Add(_close)
        End Sub
        Protected Overrides Function MeasureHeight() As Integer
            Return Font.Height + 10
        End Function
        Protected Overrides Sub OnRefreshChanges()
            Invalidate()
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(SystemColors.ActiveCaption)
            TextRenderer.DrawText(e.Graphics, DockPane.CaptionText, Font, New Rectangle(3, 0, Width - _close.Width - 3, Height), SystemColors.ActiveCaptionText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub
    End Class

    Private Class AutoHideStripFactory
        Implements DockPanelExtender.IAutoHideStripFactory
        Public Function CreateAutoHideStrip(panel As DockPanel) As AutoHideStripBase Implements DockPanelExtender.IAutoHideStripFactory.CreateAutoHideStrip
            Return New AutoHideStrip(panel)
        End Function
    End Class

    Private Class AutoHideStrip
        Inherits AutoHideStripBase
        Public Sub New(panel As DockPanel)
            MyBase.New(panel)
        End Sub
        ' The panel gives the strip its whole client area and shows only its Region; Mono ignores the Region, so the strip keeps no size.
        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            MyBase.SetBoundsCore(x, y, 0, 0, specified)
        End Sub
        Protected Overrides Function MeasureHeight() As Integer
            Return 0
        End Function
        Protected Overrides Function HitTest(point As Point) As IDockContent
            Return Nothing
        End Function
        Protected Overrides Function GetTabBounds(tab As Tab) As Rectangle
            Return Rectangle.Empty
        End Function
    End Class
End Class
End Namespace
