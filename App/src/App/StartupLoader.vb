' Reads a startup list file and loads plugin assemblies by reflection, based on the entries in
' that list and the running product name, then hooks the new objects into the main form.
' RunStartupChecks is the entry point. For one product it goes straight to LoadMapPlugins;
' otherwise it scans the list and calls the other Load routines. Each of those loads an assembly
' from the startup folder, creates a named type and calls its members late-bound through
' CallByName. Created objects are kept on MainForm fields or handed to
' GeometryHelpers.ActiveMainform1, and Option Compare Text makes every = string comparison here
' case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Reflection
Imports ObjLib
Imports App.Resources

Namespace App

    Module StartupLoader

        Public Sub RunStartupChecks()
            Try
                ' A matching product name skips the list file entirely and loads only the map
                ' plugins.
                If Application.ProductName = StringTable.GetString908() Then
                    LoadMapPlugins()
                    Exit Sub
                End If
                ' The list is optional; when the file is absent nothing more is loaded and no
                ' message is shown.
                If File.Exists(Application.StartupPath & StringTable.StringAt2696()) Then
                    Dim reader As New StreamReader(Application.StartupPath & StringTable.StringAt2696())
                    While reader.Peek() <> -1
                        Dim line As String = reader.ReadLine()
                        ' An entry spans two lines: a marker line whose first character matches,
                        ' then the name line read next. Reading it here consumes that line, so it
                        ' is never itself tested as a marker.
                        If Left(line, 1) = StringTable.GetString1248() Then
                            line = reader.ReadLine()
                            ' Only names with the expected three-character ending are considered.
                            ' The whole lowered name then picks the loader, and each loader is
                            ' further gated by the product name, so an entry not meant for this
                            ' product is skipped silently.
                            If Right(line, 3).ToLower() = StringTable.StringAt2697() Then
                                Dim lowerLine As String = line.ToLower()
                                If lowerLine = StringTable.GetString903() Then
                                    ' The product checks are separate If blocks rather than
                                    ' ElseIf, so the loader runs once for each check that matches.
                                    If My.Application.Info.ProductName = StringTable.GetString904() Then
                                        LoadMainFormPlugin()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString838() Then
                                        LoadMainFormPlugin()
                                    End If
                                ElseIf lowerLine = StringTable.GetString905() Then
                                    If My.Application.Info.ProductName = StringTable.GetString904() Then
                                        LoadEnhancementPlugin()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString838() Then
                                        LoadEnhancementPlugin()
                                    End If
                                ElseIf lowerLine = StringTable.GetString906() Then
                                    If My.Application.Info.ProductName = StringTable.GetString907() Then
                                        LoadMapPlugins()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString908() Then
                                        LoadMapPlugins()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString904() Then
                                        LoadMapPlugins()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString838() Then
                                        LoadMapPlugins()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString909() Then
                                        LoadMapPlugins()
                                    End If
                                ElseIf lowerLine = StringTable.GetString891() Then
                                    If My.Application.Info.ProductName = StringTable.GetString838() Then
                                        LoadActivePlugin()
                                    End If
                                    If My.Application.Info.ProductName = StringTable.GetString909() Then
                                        LoadActivePlugin()
                                    End If
                                ElseIf lowerLine = StringTable.GetString893() AndAlso My.Application.Info.ProductName = StringTable.GetString909() Then
                                    LoadDocumentPlugin()
                                End If
                            End If
                        End If
                    End While
                    reader.Close()
                End If
            Catch ex As Exception
                ' The loaders catch their own exceptions, so this mainly reports errors from
                ' opening or reading the list, and reading stops there.
                MsgBox(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Creates the main-form plugin, sets it up with the main form and the ribbon's form, and
        ''' stores it in MainForm.ENHObj. It then passes the plugin the main tab control.
        ''' LoadEnhancementPlugin depends on the stored object, so this entry must come earlier in
        ''' the list.
        ''' </summary>
        Public Sub LoadMainFormPlugin()
            If File.Exists(Application.StartupPath & StringTable.StringAt2698()) Then
                Try
                    Dim plugin As Object = Activator.CreateInstance(Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2698()).GetType(StringTable.StringAt2699()))
                    ' The same setup member name is called with two arguments on the map and plan
                    ' objects too; here it receives the main form and RibbonSetup.MainForm.
                    CallByName(plugin, StringTable.GetString827(), CallType.Method, My.Forms.MainForm, RibbonSetup.MainForm)
                    My.Forms.MainForm.ENHObj = plugin
                    CallByName(plugin, StringTable.StringAt2700(), CallType.Method, My.Forms.MainForm.MainTabControl)
                    ' Only the local reference is cleared; the instance stays reachable through
                    ' ENHObj.
                    plugin = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Else
                ' A missing assembly is reported with its full path.
                MsgBox(Application.StartupPath & StringTable.StringAt2701())
            End If
        End Sub

        Public Sub LoadEnhancementPlugin()
            If File.Exists(Application.StartupPath & StringTable.StringAt2702()) Then
                ' When LoadMainFormPlugin has not stored ENHObj, a warning is shown, but the
                ' routine still goes on into the Try, where the property set on ENHObj relies on
                ' that object.
                If My.Forms.MainForm.ENHObj Is Nothing Then
                    MsgBox(Application.StartupPath & StringTable.StringAt2703())
                End If
                Try
                    Dim plugin As Object = Activator.CreateInstance(Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2702()).GetType(StringTable.StringAt2704()))
                    CallByName(plugin, StringTable.GetString827(), CallType.Method, My.Forms.MainForm, RibbonSetup.MainForm)
                    ' The new plugin is handed to the main-form plugin through a property set
                    ' rather than being stored on MainForm.
                    CallByName(My.Forms.MainForm.ENHObj, StringTable.GetString1383(), CallType.Set, plugin)
                    plugin = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Else
                MsgBox(Application.StartupPath & StringTable.StringAt2705())
            End If
        End Sub

        Public Sub LoadMapPlugins()
            ' The existence test covers the assembly loaded second; the first is loaded without
            ' its own test, and an absent tested file ends the routine with no message.
            If File.Exists(Application.StartupPath & StringTable.StringAt2706()) Then
                Try
                    Dim pluginType As Type
                    Dim pluginAssembly As Assembly = Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2707())
                    pluginType = pluginAssembly.GetType(StringTable.StringAt2708())
                    ' The first assembly supplies two objects, MapObj and MapObj_itrf. Each is set
                    ' up with Nothing and the main form.
                    My.Forms.MainForm.MapObj = Activator.CreateInstance(pluginType)
                    Dim planObject As Object
                    CallByName(My.Forms.MainForm.MapObj, StringTable.GetString827(), CallType.Method, Nothing, My.Forms.MainForm)
                    pluginType = pluginAssembly.GetType(StringTable.StringAt2709())
                    My.Forms.MainForm.MapObj_itrf = Activator.CreateInstance(pluginType)
                    CallByName(My.Forms.MainForm.MapObj_itrf, StringTable.GetString827(), CallType.Method, Nothing, My.Forms.MainForm)
                    ' The plan object comes from the second assembly. Unlike the main-form plugin,
                    ' it receives the tab control before its setup call, and it is kept in
                    ' planlamaobj.
                    pluginAssembly = Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2706())
                    pluginType = pluginAssembly.GetType(StringTable.StringAt2710())
                    planObject = Activator.CreateInstance(pluginType)
                    CallByName(planObject, StringTable.StringAt2700(), CallType.Method, My.Forms.MainForm.MainTabControl)
                    CallByName(planObject, StringTable.GetString827(), CallType.Method, My.Forms.MainForm, Nothing)
                    My.Forms.MainForm.planlamaobj = planObject
                    planObject = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End Sub

        Public Sub LoadActivePlugin()
            ' The existence check is for the same file as the one loaded below.
            If File.Exists(Application.StartupPath & StringTable.StringAt2711()) Then
                Try
                    Dim plugin As Object = Activator.CreateInstance(Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2711()).GetType(StringTable.StringAt2712()))
                    ' The plugin is attached to ActiveMainform1 through a property set and is not
                    ' kept on MainForm. It gets only the tab-control call, with no setup call.
                    CallByName(GeometryHelpers.ActiveMainform1, StringTable.StringAt2713(), CallType.Set, plugin)
                    CallByName(plugin, StringTable.StringAt2700(), CallType.Method, My.Forms.MainForm.MainTabControl)
                    plugin = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End Sub

        Public Sub LoadDocumentPlugin()
            Dim plugin As Object
            Dim pageFound As Boolean
            If File.Exists(Application.StartupPath & StringTable.StringAt2714()) Then
                Try
                    ' ActiveDoc1 is set to the ribbon's form before the plugin is created and
                    ' attached.
                    GeometryHelpers.ActiveDoc1 = RibbonSetup.MainForm
                    plugin = Activator.CreateInstance(Assembly.LoadFrom(Application.StartupPath & StringTable.StringAt2714()).GetType(StringTable.StringAt2715()))
                    CallByName(GeometryHelpers.ActiveMainform1, StringTable.CachedString485(), CallType.Set, plugin)
                    pageFound = False
                    ' The loop does not stop at a match. It only records whether any tab page has
                    ' the given name, and the names are compared case-insensitively.
                    For Each page As TabPage In My.Forms.MainForm.MainTabControl.TabPages
                        If page.Name = StringTable.StringAt2716() Then
                            pageFound = True
                        End If
                    Next
                    ' The tab-control call is made only when no such page exists, so a repeat run
                    ' with the page already present does not pass the tab control again.
                    If Not pageFound Then
                        CallByName(plugin, StringTable.StringAt2700(), CallType.Method, My.Forms.MainForm.MainTabControl)
                    End If
                    plugin = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End Sub

    End Module

End Namespace
