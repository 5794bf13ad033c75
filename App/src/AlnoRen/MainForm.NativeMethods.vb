' Holds the main form's docking and tab controls plus two user32 imports for window messages and
' caret hiding.
#Region " Imports "

Imports WeifenLuo.WinFormsUI.Docking

#End Region

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Controls "

    ''' <summary>
    ''' WithEvents lets Handles clauses in this partial class bind these controls' events.
    ''' </summary>
    Public WithEvents MainTabControl As ObjLib.Controls.Vs2010TabControl
    Friend WithEvents ToolOutputButton As ToolStripButton
    Public WithEvents dockPanel As DockPanel

#End Region

#Region " API Functions "

    ''' <summary>
    ''' Passing p3 ByRef hands user32 a pointer to the Rect as lParam.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function SendMessage(ByVal p0 As IntPtr, _
                                        ByVal p1 As Integer, _
                                        ByVal p2 As IntPtr, _
                                        ByRef p3 As Rect) _
                                        As Integer

    End Function

    ''' <summary>
    ''' Returns False if hiding fails.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32")> _
    Private Shared Function HideCaret(ByVal hWnd As IntPtr) As Boolean

    End Function
#End Region

End Class
End Namespace
