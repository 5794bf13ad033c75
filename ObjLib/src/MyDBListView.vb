' A ListView that paints through an optimized double buffer and drops background-erase
' notifications, so each redraw happens in one buffered paint and flickers less.
Imports DotNetCoords

Public Class MyDBListView
    Inherits ListView

    Private Const WM_ERASEBKGND As Integer = &H14

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        SetStyle(ControlStyles.EnableNotifyMessage, True)
    End Sub 'New

    Protected Overrides Sub OnNotifyMessage(m As Message)
        If m.Msg <> WM_ERASEBKGND Then
            MyBase.OnNotifyMessage(m)
        End If
    End Sub 'OnNotifyMessage
End Class
