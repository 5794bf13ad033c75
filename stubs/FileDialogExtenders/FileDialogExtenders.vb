' Stands in for FileDialogExtenders (a control added to the Windows Open/Save dialog): here the control is shown in
' a small form with OK and Cancel, OK opens the plain file dialog, and the chosen file raises EventClosingDialog.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace FileDialogExtenders
Public Enum AddonWindowLocation
    TopLeft
End Enum

''' <summary>Folders of the places bar (CSIDL numbers).</summary>
Public Enum Places
    Desktop = 0
    Programs = 2
    Printers = 4
    Favorites = 6
    Fonts = 20
End Enum

Public NotInheritable Class Win32Types
    Public Enum FileDialogType
        OpenFileDlg
        SaveFileDlg
    End Enum
    Public Enum FolderViewMode
        [Default] = &H7028
    End Enum
End Class

Public NotInheritable Class FileDialogPlaces
    ''' <summary>Puts the given folders in the dialog's custom places; folders without a path (Printers) are left out.</summary>
    Public Shared Sub SetPlaces(dialog As FileDialog, ParamArray places As Object())
        dialog.CustomPlaces.Clear()
        For Each p In places
            If Not [Enum].IsDefined(GetType(Environment.SpecialFolder), CInt(p)) Then Continue For
            Dim path = Environment.GetFolderPath(CType(CInt(p), Environment.SpecialFolder))
            If path <> "" Then dialog.CustomPlaces.Add(path)
        Next
    End Sub
End Class

Public Class FileDialogControlBase
    Inherits UserControl

    Private initialDirectory As String
    Public Property MSDialog As FileDialog
    Public Property FileDlgType As Win32Types.FileDialogType
    Public Property FileDlgStartLocation As AddonWindowLocation = AddonWindowLocation.TopLeft
    Public Property FileDlgDefaultViewMode As Win32Types.FolderViewMode = Win32Types.FolderViewMode.Default

    ''' <summary>Raised when a file has been chosen; Cancel keeps the dialog open.</summary>
    Public Event EventClosingDialog(sender As Object, e As CancelEventArgs)

    Public Property FileDlgInitialDirectory As String
        Get
            Return initialDirectory
        End Get
        Set(value As String)
            initialDirectory = value
            If MSDialog IsNot Nothing Then MSDialog.InitialDirectory = value
        End Set
    End Property

    ''' <summary>Called with MSDialog set, before anything is shown.</summary>
    Protected Overridable Sub OnPrepareMSDialog()
        If initialDirectory <> "" Then MSDialog.InitialDirectory = initialDirectory
    End Sub

    Friend Function ShowDialogExt(dialog As FileDialog, owner As IWin32Window) As DialogResult
        MSDialog = dialog
        FileDlgType = If(TypeOf dialog Is SaveFileDialog, Win32Types.FileDialogType.SaveFileDlg, Win32Types.FileDialogType.OpenFileDlg)
        OnPrepareMSDialog()
        Using host As New Form With {.Text = dialog.Title, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False,
                                     .MaximizeBox = False, .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent}
            Dim ok As New Button With {.Text = "OK", .Size = New Size(80, 25)}
            Dim cancel As New Button With {.Text = "Cancel", .Size = New Size(80, 25), .DialogResult = DialogResult.Cancel}
            host.ClientSize = New Size(Width, Height + 37)
            Location = Point.Empty
            ok.Location = New Point(Width - 172, Height + 6)
            cancel.Location = New Point(Width - 86, Height + 6)
            host.Controls.AddRange({Me, ok, cancel})
            host.AcceptButton = ok
            host.CancelButton = cancel
            AddHandler ok.Click, Sub()
                                     If dialog.ShowDialog(host) <> DialogResult.OK Then Return
                                     Dim e As New CancelEventArgs()
                                     RaiseEvent EventClosingDialog(Me, e)
                                     If Not e.Cancel Then host.DialogResult = DialogResult.OK
                                 End Sub
            ' Disposing MSDialog (as the control does before a pick in the drawing) closes the whole dialog.
            Dim closer As EventHandler = Sub() host.DialogResult = DialogResult.Cancel
            AddHandler dialog.Disposed, closer
            Try
                Return host.ShowDialog(owner)
            Finally
                RemoveHandler dialog.Disposed, closer
                host.Controls.Remove(Me)
            End Try
        End Using
    End Function
End Class

Public Module Extensions
    <Extension>
    Public Function ShowDialog(dialog As FileDialog, ctrl As FileDialogControlBase, owner As IWin32Window) As DialogResult
        Return ctrl.ShowDialogExt(dialog, owner)
    End Function
End Module
End Namespace
