' Partial form code that declares toolbar, menu, button and tab control fields wired for events,
' exposes the demo flag and the product name, and fills a TreeView one directory level at a time
' from the file system.
Imports System.Runtime.InteropServices
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents BomMenuItem As ToolStripMenuItem
    Friend WithEvents FirstSeparator As ToolStripSeparator
    Friend WithEvents Move3DButton As ToolStripButton
    Friend WithEvents Rotate3DButton As ToolStripButton
    Friend WithEvents Scale3DButton As ToolStripButton
    Friend WithEvents FirstComboBox As ToolStripComboBox
    Friend WithEvents FirstToolButton As ToolStripButton
    Friend WithEvents SecondComboBox As ToolStripComboBox
    Friend WithEvents GroupToolItem As ToolStripMenuItem
    Friend WithEvents GroupingSeparator As ToolStripSeparator
    Friend WithEvents GroupMenuItem As ToolStripMenuItem
    Friend WithEvents UngroupMenuItem As ToolStripMenuItem
    Friend WithEvents GroupSeparator As ToolStripSeparator
    Friend WithEvents ActionButton As Button
    Public WithEvents TabDrawingForms As ObjLib.Controls.Vs2010TabControl

    Public Function GetDemoMode() As Boolean
        Return demomode
    End Function
    ''' <summary>
    ''' Adds one child node per immediate subdirectory of Dir; any exception, such as a missing or
    ''' inaccessible folder, is shown in a message box and stops further nodes being added.
    ''' </summary>
    Private Sub PopulateDirectoryNodes(ByVal ParentNode As TreeNode, ByVal Dir As String)
        Try
            Dim dirs As String() = System.IO.Directory.GetDirectories(Dir)
            For Each d As String In dirs
                ' Key and text are both the last path segment, so C:\Data\Parts gives Parts; image
                ' index 1 is used for every folder.
                Dim node As TreeNode = ParentNode.Nodes.Add(d.Substring(d.LastIndexOf("\"c) + 1), d.Substring(d.LastIndexOf("\"c) + 1), 1)
                ' The full path goes in Tag because the node text holds only the folder name.
                node.Tag = d
                ' This extra child makes the folder node show as expandable.
                node.Nodes.Add(StringTable.GetString2363())
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function GetProductName() As String
        Return My.Application.Info.ProductName
    End Function

End Class
End Namespace
