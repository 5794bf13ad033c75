' Loads the plugins the user ticked in a list, choosing an App.StartupLoader method from each
' item's text and calling it only when the host's ProductName is one that plugin accepts. Each
' load is then confirmed with a message box. Option Compare Text makes every string comparison
' here case-insensitive, including the Select Case, so "Autodesk Autocad 2014" and "Autodesk
' AutoCAD 2014" match alike.
Option Compare Text

Namespace AlnoRen
Public Class PluginForm

    Private Sub PluginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim listitem As ListViewItem
        For Each listitem In ListView1.Items
            If listitem.Checked Then
                Dim pluginName As String = listitem.Text
                ' Reset for every item and set only when a loader ran, so it gates the
                ' confirmation rather than reporting an error.
                Dim errornotice As Boolean = False
                ' The first matching Case wins; text that matches none of them, or a host not
                ' listed under its Case, loads nothing and shows no message.
                Select Case pluginName
                    Case My.Resources.Strings.FREEDCADKERNELPLUGIN
                        If My.Application.Info.ProductName = "BRARATIX_Rhino" Then
                            App.StartupLoader.LoadMainFormPlugin()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "SolidWorks" Then
                            App.StartupLoader.LoadMainFormPlugin()
                            errornotice = True
                        End If
                    Case My.Resources.Strings.RHINO4KERNEL
                        If My.Application.Info.ProductName = "BRARATIX_Rhino" Then
                            App.StartupLoader.LoadEnhancementPlugin()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "SolidWorks" Then
                            App.StartupLoader.LoadEnhancementPlugin()
                            errornotice = True
                        End If
                    Case My.Resources.Strings.OBJECTARXKERNELPLUGIN
                        ' The product checks are separate Ifs, but one ProductName equals at most
                        ' one literal, so the loader runs at most once per item. For example, on
                        ' "Autodesk Inventor 2013" a ticked OBJECTARXKERNELPLUGIN item calls
                        ' LoadMapPlugins once.
                        If My.Application.Info.ProductName = "Autodesk AutoCAD 2012" Then
                            App.StartupLoader.LoadMapPlugins()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "Autodesk Autocad 2014" Then
                            App.StartupLoader.LoadMapPlugins()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "BRARATIX_Rhino" Then
                            App.StartupLoader.LoadMapPlugins()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "SolidWorks" Then
                            App.StartupLoader.LoadMapPlugins()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "Autodesk Inventor 2013" Then
                            App.StartupLoader.LoadMapPlugins()
                            errornotice = True
                        End If
                    Case "RHINO4"
                        If My.Application.Info.ProductName = "SolidWorks" Then
                            App.StartupLoader.LoadActivePlugin()
                            errornotice = True
                        End If
                        If My.Application.Info.ProductName = "Autodesk Inventor 2013" Then
                            App.StartupLoader.LoadActivePlugin()
                            errornotice = True
                        End If
                    Case "Atelier Norvik"
                        If My.Application.Info.ProductName = "Autodesk Inventor 2013" Then
                            App.StartupLoader.LoadDocumentPlugin()
                            errornotice = True
                        End If
                End Select
                ' Loader exceptions are not caught here, so one that throws ends the loop and
                ' later ticked items are skipped. The message joins the name and the PluginAdded
                ' text with no separator added.
                If errornotice Then MsgBox(pluginName & My.Resources.Strings.PluginAdded)
            End If
        Next
    End Sub
End Class
End Namespace
