' Handlers for the main form's document actions. They set display and unit defaults on a newly
' opened document, load OBJ files, launch an external plugin form, start label placement,
' bulk-update selected block inserts, switch the viewport between top and perspective, and pick
' the coordinate transform mode. Most handlers work on shared objects (GeometryHelpers.ActiveDoc1,
' RibbonSetup.MainForm and planlamaobj) rather than on their arguments. Many finish with the same
' refresh sequence: CizimListUpdate(0), glControlPaint, then savebackgroundimage. Option Compare
' Text makes the = string comparisons below case-insensitive.
Option Compare Text

Imports WeifenLuo.WinFormsUI.Docking
Imports System.IO
Imports System.Reflection
Imports System.Drawing.Printing

Imports OpenTK.Graphics.OpenGL
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports OpenTK.Input
Imports ObjLib
Imports System.Drawing.Drawing2D
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits Form


    ''' <summary>
    ''' Doc is typed as Object, so every member access is late-bound and resolved at runtime. If no
    ''' page is active, the first page is used, which assumes Pages is not empty. cmdOBJ is replaced
    ''' with a new empty dictionary each time.
    ''' </summary>
    Public Sub NewDocAfterOpen(ByVal Doc As Object)
        If Doc.activePage Is Nothing Then Doc.activePage = Doc.Pages.Item(0)
        Doc.Commands.cmdOBJ = New Dictionary(Of String, ObjLib.Layers)
        ' The properties are edited through a local and assigned back to Doc afterwards, so the
        ' document receives the changes even if the getter hands out a copy.
        Dim props As DrawingProperties = Doc.DrawingProperties

        ' The colour channels are fractions in 0..1, for example 35/255 = 0.137..., 45/255 =
        ' 0.176... and 49/255 = 0.192....
        props.BackColor = New AciColor(0.13725490196078433, 0.17647058823529413, 0.19215686274509805)
        props.DrawingUnits_LengtType = LinearUnitType.Decimal
        ' Lengths are shown with 4 decimal places and angles with 0.
        props.DrawingUnits_LenghtPrecision = 4

        props.DrawingUnits_AngleType = AngleUnitType.Decimal_Degrees
        props.DrawingUnits_AnglePrecision = 0
        props.DrawingUnits_AngleClockwise = 0
        props.DrawingUnits_insertionScale = DrawingUnits.Millimeters
        Doc.DrawingProperties = props
        ' Only when transmode is 0. Viewport 0 is captured before SetTransform and assigned back
        ' afterwards, so the first viewport is active after the call whatever SetTransform leaves
        ' in activeViewPort.
        If Doc.activePage.transmode = 0 Then
            Doc.activePage.transmode = 0
            Dim tx = Doc.activePage.viewports(0)
            Doc.SetTransform(Doc.activePage)
            Doc.activePage.activeViewPort = tx


        End If
    End Sub
    Private Sub OnSaveAsClick2(sender As Object, e As EventArgs)
        Saveas(RibbonSetup.MainForm, True)

    End Sub
    Private Sub OnFocusDrawingClick(sender As Object, e As EventArgs)

        GetHelpToolStrip().Focus()

    End Sub
    Private Sub OnOpenFilesClick(sender As Object, e As EventArgs)
        ' The viewport is reset to perspective with a zero offset before the dialog opens, so this
        ' happens even when the user cancels.
        GeometryHelpers.ActiveDoc1.activePage.activeViewPort.Zbhstartoffset = 0
        GeometryHelpers.ActiveDoc1.activePage.activeViewPort.View = ViewPortName.Perspective


        Application.UseWaitCursor = True

        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.InitialDirectory = Directory.GetCurrentDirectory()

        openFileDialog1.Multiselect = True
        openFileDialog1.Filter = StringTable.StringAt2579()
        Dim ret = openFileDialog1.ShowDialog(GeometryHelpers.ActiveMainform1)
        If ret = System.Windows.Forms.DialogResult.OK Then
            ' Moving the current directory to the folder of the first picked file makes the next
            ' dialog open there, because InitialDirectory is read from the current directory.
            Directory.SetCurrentDirectory(Path.GetDirectoryName(openFileDialog1.FileNames(0)))
            For Each file_full_path In openFileDialog1.FileNames

                Dim file_path = Path.GetDirectoryName(file_full_path)
                ' Each file is read on its own. The screen rebuild and zoom run once, after the
                ' whole batch.
                GeometryHelpers.ReadObjFile(file_full_path, 1, True)
                GeometryHelpers.ActiveDoc1.Nesne3DVar = True
            Next
            GeometryHelpers.ActiveDoc1.DocumentToScreen(False)
            GeometryHelpers.ActiveDoc1.DocumentReload()
            GeometryHelpers.ActiveDoc1.ZoomExtends()
        End If
        Application.UseWaitCursor = False

        openFileDialog1 = Nothing
    End Sub

    Private Sub OnLoadPluginClick(sender As Object, e As EventArgs)
        ' The assembly path is the startup folder joined to a string-table entry. The type is
        ' created with its parameterless constructor and shown modelessly through a late-bound
        ' Show. If the type is missing, GetType returns Nothing and CreateInstance throws.
        Dim obje = Activator.CreateInstance(Assembly.LoadFrom(Application.StartupPath + StringTable.StringAt2580()).[GetType]("SetPDM.Form1"))


        obje.Show()

    End Sub

    Private Sub OnPlanClick(sender As Object, e As EventArgs)
        ' In demo mode a message is shown and nothing else runs.
        If demomode = True Then
            DemoMessage()
            Exit Sub
        End If
        planlamaobj.EtiketForm.EtiketWgxUpDate()

        ' After the label form is refreshed, TEXT is set as both the active draw type and the
        ' command draw type, and the command is enabled, which arms the document for text
        ' placement.
        GeometryHelpers.ActiveDoc1.EtiketboxIsAdding(StringTable.LabelKindText())

        GeometryHelpers.ActiveDoc1.activedraw = EntityType.TEXT

        GeometryHelpers.ActiveDoc1.CommandEnabled = True
        GeometryHelpers.ActiveDoc1.CommandDraw = EntityType.TEXT

    End Sub

    Private Sub OnApplyDirectionClick(sender As Object, e As EventArgs)
        ' Needs grouplist to be set. It is cleared at the end, so a second click does nothing
        ' until it is filled again.
        If planlamaobj.grouplist Is Nothing Then Exit Sub

        Dim Layerlist = GeometryHelpers.ActiveDoc1.activePage.ActiveLayouts.layers

        Dim devicelist As New List(Of BlockInsert)

        For Each Layer As Layers In Layerlist
            ' String.Contains is an ordinal, case-sensitive test, so Option Compare Text does not
            ' apply to this layer-name skip.
            If Layer.Name.Contains(StringTable.GetString1155()) Then Continue For
            ' CollectionEntities holds GCHandle pointers, and each one is turned back into its
            ' Entity through the handle's Target.
            For Each ent As Entity In Layer.CollectionEntities.Select(Function(p) CType(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, Entity))
                If ent.TypeAlt = EntityType.BLOCKINSERT Then
                    With CType(ent, BlockInsert)
                        ' A device qualifies only when it is selected, has attributes, has the key
                        ' attribute, and that attribute's default value equals one of three
                        ' string-table values (compared case-insensitively).
                        If (.Selected = True) AndAlso (.Attributes IsNot Nothing) Then
                            If .Attributes.ContainsKey(StringTable.CachedString575()) = True Then

                                Dim att As String = .Attributes(StringTable.CachedString575()).DefaultValue


                                If att = StringTable.GetString1012() OrElse att = StringTable.GetString1013() OrElse att = StringTable.GetString783() Then

                                    devicelist.Add(CType(ent, BlockInsert))
                                End If

                            End If
                        End If
                    End With

                End If
            Next
        Next
        Dim directionlist As New List(Of String)
        For Each dirdevice In devicelist

            ' The angle is zeroed before DirekTipiGuncelle(True) and the label update run on each
            ' device.
            dirdevice.Angle = New Vector(0, 0, 0)
            dirdevice.DirekTipiGuncelle(True)
            dirdevice.direk_etiket_guncelle()
        Next
        ' The message is the count followed by text; for example, 3 devices gives "3" and then the
        ' string-table text.
        MsgBox(devicelist.Count & StringTable.StringAt2583())
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
        ' Both group fields are cleared so the next run needs a new grouping.
        planlamaobj.grouplist = Nothing
        planlamaobj.deviceHashsetgrp = Nothing


    End Sub

    Private Sub OnPrimaryActionClick(ByVal sender As Object, ByVal e As EventArgs)
        DrawingCommands2.OpenDrawing()
    End Sub

    Private Sub OnSecondaryActionClick(ByVal sender As Object, ByVal e As EventArgs)
        DrawingCommands2.AttachExternalReference()
    End Sub

    Private Sub OnEditBlockClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Runs only when planlamaobj exists. Any failure in editing or reloading is reported by
        ' message box, not rethrown.
        Try
            If planlamaobj IsNot Nothing Then
                Dim primaryCabinet As BlockInsert = planlamaobj.GetTasarlamaCabinetDevice1
                GeometryHelpers.ActiveMainform1.BlockEditor.EditBlock(primaryCabinet)
                GeometryHelpers.ActiveDoc1.DocumentToScreen(False)
                GeometryHelpers.ActiveDoc1.DocumentReload()
                GeometryHelpers.ActiveDoc1.ZoomExtends()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnImportFilesClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Without planlamaobj, a message is shown and nothing is imported.
        If planlamaobj Is Nothing Then
            MsgBox(StringTable.StringAt2585())
            Exit Sub
        End If
        Dim openFileDialog1 As New OpenFileDialog()
        openFileDialog1.Filter = StringTable.StringAt2586()
        openFileDialog1.Multiselect = True
        If openFileDialog1.ShowDialog(GeometryHelpers.ActiveMainform1) = System.Windows.Forms.DialogResult.OK Then
            For Each file_full_path As String In openFileDialog1.FileNames
                planlamaobj.ImportFile(file_full_path)
            Next
        End If
        ' The dialog is disposed and the polar button is disabled whether the user confirmed or
        ' cancelled.
        openFileDialog1.Dispose()
        GetPolarButton().Enabled = False
    End Sub

    ''' <summary>
    ''' Uses the same selection filter and cleanup as OnApplyDirectionClick, but calls
    ''' DirekMalzemeGuncelle and does no label update.
    ''' </summary>
    Private Sub OnApplyMaterialClick(ByVal sender As Object, ByVal e As EventArgs)

        If planlamaobj.grouplist Is Nothing Then Exit Sub

        Dim Layerlist = GeometryHelpers.ActiveDoc1.activePage.ActiveLayouts.layers

        Dim devicelist As New List(Of BlockInsert)

        For Each Layer As Layers In Layerlist
            If Layer.Name.Contains(StringTable.GetString1155()) Then Continue For
            For Each ent As Entity In Layer.CollectionEntities.Select(Function(p) CType(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, Entity))
                If ent.TypeAlt = EntityType.BLOCKINSERT Then
                    With CType(ent, BlockInsert)
                        If (.Selected = True) AndAlso (.Attributes IsNot Nothing) Then
                            If .Attributes.ContainsKey(StringTable.CachedString575()) = True Then

                                Dim att As String = .Attributes(StringTable.CachedString575()).DefaultValue


                                If att = StringTable.GetString1012() OrElse att = StringTable.GetString1013() OrElse att = StringTable.GetString783() Then

                                    devicelist.Add(CType(ent, BlockInsert))
                                End If

                            End If
                        End If
                    End With

                End If
            Next
        Next
        Dim directionlist As New List(Of String)
        For Each dirdevice In devicelist

            dirdevice.Angle = New Vector(0, 0, 0)
            dirdevice.DirekMalzemeGuncelle(True)

        Next
        MsgBox(devicelist.Count & StringTable.StringAt2588())
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
        planlamaobj.grouplist = Nothing
        planlamaobj.deviceHashsetgrp = Nothing

    End Sub

    ''' <summary>
    ''' Decides from the top-view button: if it is checked the view becomes perspective, otherwise
    ''' top. Exceptions are swallowed silently.
    ''' </summary>
    Private Sub OnToggleViewClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If GetViewportTopButton().Checked Then
                GetViewportPerspectiveButton().Checked = True
                GetViewportTopButton().Checked = False
                RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.Perspective

            Else
                GetViewportPerspectiveButton().Checked = False
                GetViewportTopButton().Checked = True
                RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.Topview

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Decides from the perspective button instead. With exactly one button checked it behaves like
    ''' OnToggleViewClick; with neither checked, this one picks perspective and the toggle picks
    ''' top.
    ''' </summary>
    Private Sub OnSwapViewClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If GetViewportPerspectiveButton().Checked Then
                GetViewportPerspectiveButton().Checked = False
                GetViewportTopButton().Checked = True
                RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.Topview
            Else
                GetViewportPerspectiveButton().Checked = True
                GetViewportTopButton().Checked = False
                RibbonSetup.MainForm.activePage.activeViewPort.View = ViewPortName.Perspective
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mode 0 goes with move, 1 with rotate and 2 with scale. In each handler exactly one of the
    ''' three buttons ends up checked.
    ''' </summary>
    Private Sub OnSetCoordModeZeroClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RibbonSetup.MainForm.CoordinatTransMode = 0
            GetMove3DButton().Checked = True
            GetRotate3DButton().Checked = False
            GetScale3DButton().Checked = False
            ' The viewport is redrawn for the new mode before the list update and repaint.
            ViewRenderer.DrawWithCoordinateMode(RibbonSetup.MainForm.activePage.activeViewPort)

            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub OnSetCoordModeOneClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Same sequence as mode 0, with the rotate button checked.
            RibbonSetup.MainForm.CoordinatTransMode = 1
            GetMove3DButton().Checked = False
            GetRotate3DButton().Checked = True
            GetScale3DButton().Checked = False
            ViewRenderer.DrawWithCoordinateMode(RibbonSetup.MainForm.activePage.activeViewPort)
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnSetCoordModeTwoClick(sender As Object, e As EventArgs)
        Try
            ' Same sequence as mode 0, with the scale button checked.
            RibbonSetup.MainForm.CoordinatTransMode = 2
            GetMove3DButton().Checked = False
            GetRotate3DButton().Checked = False
            GetScale3DButton().Checked = True
            ViewRenderer.DrawWithCoordinateMode(RibbonSetup.MainForm.activePage.activeViewPort)

            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub OnStoreSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The selected index is copied directly, so it is -1 when nothing is selected in the combo
        ' box.
        CanvasDrawing.SelectionCount = GetFirstComboBox().SelectedIndex
    End Sub
End Class
End Namespace
