' Floating navigation toolbar that switches the main window's view mode. Hovering over the strip
' makes the form opaque, and leaving it fades the form to 60%. The buttons set mode flags on
' App.RibbonSetup.MainForm or call App.ZoomHelper. Every handler except pan swallows exceptions
' and returns quietly.
Imports System.Windows.Forms

Namespace AlnoRen
Public Class NavigateForm


    Private Sub toolstripnavigate_focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripNavigate.MouseEnter
        ToolStripNavigate.Focus()
        Me.Opacity = 1.0#
    End Sub

    Private Sub toolstripnavigate_focuslost(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripNavigate.MouseLeave
        Me.Opacity = 0.6#
    End Sub

    ''' <summary>
    ''' Goes through the My.Forms default instance of MainForm, unlike the other buttons, and has no
    ''' exception guard.
    ''' </summary>
    Private Sub ToolStripPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPan.Click
        'Activate Pan
        My.Forms.MainForm.pancontrol()
    End Sub

    Private Sub ToolStripZoomWin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomWin.Click
        'Activate Zoom Window
        Try
            ' If any assignment throws, the ones before it stay applied and the cursor is left
            ' unchanged.
            App.RibbonSetup.MainForm.ZOOM_OUT = True
            App.RibbonSetup.MainForm.ZOOM_IN = False
            App.RibbonSetup.MainForm.pan = False
            App.RibbonSetup.MainForm.GlControlActive = True
            App.RibbonSetup.MainForm.SimpleOpenGlControl1.Cursor = App.RibbonSetup.MainForm.zoomincursor
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub ToolStripZoomUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomUndo.Click
        'Activate Undo Zoom
        Try
            ' GlControlActive is cleared only after RestoreZoom returns; if it throws, the flag
            ' keeps its previous value.
            App.ZoomHelper.RestoreZoom()
            App.RibbonSetup.MainForm.GlControlActive = False
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub ToolStripZoomExt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripZoomExt.Click
        'Activate Zoom Extends
        Try
            App.ZoomHelper.ZoomToLayer(My.Resources.adresname.m_R)
            App.RibbonSetup.MainForm.GlControlActive = False
            Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

End Class
End Namespace
