' Shows drawing entities in a docked PropertyGrid and adds a combo box to the grid's toolbar that
' lists the current selection by entity type. Callers put the full set in PropertyGridObjeArray
' and pass objects through selectedObject or selectedObjects. The grid's SelectedObjectsChanged
' handler then refills the combo box. Picking a type entry filters PropertyGridObjeArray into
' TutileOBJS and shows only those entities, while picking the first entry restores the saved wider
' selection. The degisiklikYapma flag lets code change the combo box without that change being
' handled as a user choice, and edits made in the grid are written back into an entity's
' Attributes or xData before a method on Class1.ActiveDoc1 is invoked.
Imports DotNetCoords

Public Class PropForm
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    ''' <summary>
    ''' sağ taraftaki pencerede dropdown comboboxu tutar
    ''' </summary>
    Public objectDropDown As ToolStripComboBox
    ''' <summary>
    ''' Varsayılan olarak bir nesne seçer
    ''' </summary>
    Public Property selectedObject As Object
        Set(value As Object)
            ' Only the single-object field is set here; mSelectedOBJS keeps its old contents.
            ' Clearing turileMSelectedOBJS means a later choice of the first combo entry falls
            ' back to mSelectedOBJS rather than to an earlier saved set.
            mSelectedOBJ = value
            turileMSelectedOBJS = Nothing
            ' Assigning to the grid raises its SelectedObjectsChanged event, so
            ' PropForm_SelectedObjectsChanged refills the combo box before Invalidate forces a
            ' repaint.
            formPropGrid.SelectedObject = value
            formPropGrid.Invalidate()

            If formPropGrid.SelectedObject IsNot Nothing Then
                formPropGrid.SelectedObject.GetType()
                formPropGrid.SelectedObject.GetType()
            End If
        End Set
        Get
            Return mSelectedOBJ
        End Get
    End Property

    ''' <summary>
    ''' Backing field for selectedObject; only that property's setter writes it.
    ''' </summary>
    Dim mSelectedOBJ As Object
    Public Property selectedObjects As Object()
        Set(value As Object())
            ' The array is stored and shown before the grid items are walked. If the walk throws,
            ' for example when the grid has no selected item, the grid still shows the new objects
            ' and the exception is dropped by the empty Catch.
            Try
                mSelectedOBJS = value
                formPropGrid.SelectedObjects = value

                Dim grdItem As GridItem = formPropGrid.SelectedGridItem
                ' Each child of the selected grid item is handled late-bound through CallByName. A
                ' nested object is read from the item, and when its property named by SB() equals
                ' the cs() or the rt() value, the property named by SC_2() on that same nested
                ' object is set to True.
                For Each grditem2 As Object In grdItem.GridItems
                    If CallByName(CallByName(grditem2, ReplacerSharp.Replacer.Sa(), CallType.Get), ReplacerSharp.Replacer.SB(), CallType.Get) = ReplacerSharp.Replacer.cs() _
                        Or CallByName(CallByName(grditem2, ReplacerSharp.Replacer.Sa(), CallType.Get), ReplacerSharp.Replacer.Sb(), CallType.Get) = ReplacerSharp.Replacer.rt() Then

                        CallByName(CallByName(grditem2, ReplacerSharp.Replacer.Sa(), CallType.Get), ReplacerSharp.Replacer.SC_2(), CallType.Let, True)

                    End If
                Next

                formPropGrid.Invalidate()
            Catch ee As Exception

            End Try

        End Set
        Get
            Return mSelectedOBJS
        End Get
    End Property


    ''' <summary>
    ''' Backing array for selectedObjects. The index-0 path of propDropDownChane falls back to it
    ''' when turileMSelectedOBJS is Nothing.
    ''' </summary>
    Dim mSelectedOBJS As Object()
    Public FormGraphics As Graphics
    ''' <summary>
    ''' PropertyGridTarafından Değiştirilen nesnleri tutar
    ''' </summary>
    Public PropertyGridObjeArray As Object()
    ''' <summary>
    ''' PropertyGridden değiştirilen properyi tutar
    ''' </summary>
    Dim ProppertyChanged As Object
    ''' <summary>
    ''' Result of the last type filter in propDropDownChane. Its reference is compared with the
    ''' current selection to tell a filtered view from a selection made by a caller.
    ''' </summary>
    Dim TutileOBJS As Object()
    ''' <summary>
    ''' Selection saved before filtering, restored when propDropDownChane takes its index-0 path;
    ''' Nothing means mSelectedOBJS is used instead.
    ''' </summary>
    Dim turileMSelectedOBJS As Object()
    'İşlemlerin birden fazla kez çalışmasının önüne geçer.
    Public degisiklikYapma As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub clearSelection()
        ' PropertyGridObjeArray and TutileOBJS are left as one-element arrays holding Nothing, not
        ' as Nothing. Checks such as "PropertyGridObjeArray IsNot Nothing" therefore still pass
        ' after clearing. The selection becomes empty and there is no saved pre-filter selection.
        ReDim mSelectedOBJS(-1)
        ReDim PropertyGridObjeArray(0)
        ReDim TutileOBJS(0)
        turileMSelectedOBJS = Nothing
    End Sub

    Private Sub modeless_dialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Double buffering is turned on for the form to reduce flicker while the grid repaints.
        SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        DoubleBuffered = True

        'Orderdaki Toolstipi initialize eder
        For Each c As Control In formPropGrid.Controls
            ' The PropertyGrid keeps its toolbar among its child controls, so the first ToolStrip
            ' found is taken as that toolbar and the combo box is appended to it; Exit For stops
            ' after that one.
            If TypeOf (c) Is ToolStrip Then
                objectDropDown = New ToolStripComboBox
                objectDropDown.AutoSize = True
                ' The starting width leaves 100 pixels of the form width for the toolbar buttons;
                ' PropForm_Resize later uses 80 and turns AutoSize off.
                objectDropDown.Width = Me.Width - 100
                objectDropDown.BackColor = Color.FromArgb(70, 70, 70)
                objectDropDown.ForeColor = Color.White
                objectDropDown.Visible = True

                TryCast(c, ToolStrip).Items.Add(objectDropDown)
                Exit For
            End If
        Next

        ' This line needs the loop to have found a ToolStrip, since objectDropDown is only created
        ' inside it.
        AddHandler objectDropDown.SelectedIndexChanged, AddressOf propDropDownChane
        ' DropDownList blocks typed text, so every choice is one of the entries added by
        ' PropForm_SelectedObjectsChanged or ComboBoxGuncelle.
        Me.objectDropDown.DropDownStyle = ComboBoxStyle.DropDownList
        ' At load the saved set refers to the same array as PropertyGridObjeArray, so the index-0
        ' path shows that array until something else replaces the saved set.
        turileMSelectedOBJS = PropertyGridObjeArray
        formPropGrid.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' Dropdownun istenilen itemleri açmasını sağlar
    ''' </summary>
    Public Sub PropertyRootShow()
        ' Needs a selected grid item. It climbs from that item to the root, so with no selection
        ' grdItem is Nothing, and reading Parent throws with no Catch here.
        Dim grdItem As GridItem = formPropGrid.SelectedGridItem
        While Not (grdItem.Parent Is Nothing)

            grdItem = grdItem.Parent

        End While

        ' Only the first top-level item whose label equals the rT_2() value is expanded, together
        ' with those of its children whose labels equal the cs() or rt() values.
        For Each childItem As GridItem In grdItem.GridItems
            If childItem.Label = ReplacerSharp.Replacer.rT_2() Then  'gerekli Parent
                childItem.Expanded = True
                For Each grditem2 As GridItem In childItem.GridItems
                    If grditem2.Label = ReplacerSharp.Replacer.cs() Or grditem2.Label = ReplacerSharp.Replacer.rt() Then

                        grditem2.Expanded = True
                    End If
                Next
                Exit For

            End If

        Next
    End Sub

    ''' <summary>
    ''' Handles the combo box's SelectedIndexChanged event, attached in the Load handler. There are
    ''' three outcomes: a pending degisiklikYapma flag consumes the event, a zero value restores the
    ''' saved wider selection, and a positive value filters PropertyGridObjeArray down to one entity
    ''' type. Exceptions are dropped by the empty Catch, leaving the grid as it was at the failing
    ''' step.
    ''' </summary>
    Public Sub propDropDownChane(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The flag is set just before code changes the combo box itself, in ComboBoxGuncelle
            ' and in the filter branch below. The next event is therefore swallowed once, and the
            ' flag is cleared for the one after it.
            If degisiklikYapma = True Then
                degisiklikYapma = False
                Exit Sub
            End If

            ' When the value read from the sender through rU() is 0, the wider set is restored:
            ' the one saved in turileMSelectedOBJS, or mSelectedOBJS when nothing was saved. The
            ' PropertyGridObjeArray check skips this while no full set exists.
            If CallByName(sender, ReplacerSharp.Replacer.rU(), CallType.Get) = 0 And PropertyGridObjeArray IsNot Nothing Then
                If turileMSelectedOBJS Is Nothing Then
                    selectedObjects = mSelectedOBJS
                    turileMSelectedOBJS = Nothing
                Else
                    selectedObjects = turileMSelectedOBJS
                End If
                formPropGrid.Invalidate()
                Exit Sub

            End If

            ' The flag is set first because assigning selectedObjects below makes
            ' PropForm_SelectedObjectsChanged refill the combo box and set its index back to 0.
            ' That event must not reach the restore path above.
            If CallByName(sender, ReplacerSharp.Replacer.ru(), CallType.Get) > 0 Then
                degisiklikYapma = True
                Dim xxx As Object
                xxx = CallByName(sender, ReplacerSharp.Replacer.ru(), CallType.Get)

                ' objecttypee starts at 0. Each check below passes a label string to the method
                ' named by Bi() on the value read through rV(). These are the same strings the
                ' single-object branch of PropForm_SelectedObjectsChanged adds, one per
                ' EntityType, so both lists must be changed together. The Ifs are independent, so
                ' when several succeed the last code wins; when none succeeds the code stays 0.
                Dim objecttypee As Integer = 0
                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.iU()) Then
                    objecttypee = 44
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.iu_2()) Then
                    objecttypee = 4
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.aH()) Then
                    objecttypee = 41
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rv_2()) Then
                    objecttypee = 42
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rW()) Then
                    objecttypee = 19
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rw_2()) Then
                    objecttypee = 190
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rX()) Then
                    objecttypee = 191
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rx_2()) Then
                    objecttypee = 192
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rY()) Then
                    objecttypee = 193
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.ry_2()) Then
                    objecttypee = 45
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.nQ()) Then
                    objecttypee = 10
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rZ()) Then
                    objecttypee = 40
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.Df()) Then
                    objecttypee = 9
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.rz_2()) Then
                    objecttypee = 18
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.FZ()) Then
                    objecttypee = 1
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.X()) Then
                    objecttypee = 13
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.iV()) Then
                    objecttypee = 2
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.aD()) Then
                    objecttypee = 3
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.SA_2()) Then
                    objecttypee = 14
                End If

                If CallByName(CallByName(sender, ReplacerSharp.Replacer.rV(), CallType.Get), ReplacerSharp.Replacer.Bi(), CallType.Method, ReplacerSharp.Replacer.fm()) Then
                    objecttypee = 7
                End If
                ' id_ counts the matches and is the next free slot in TutileOBJS.
                Dim id_ = 0
                ' The current selection is saved before narrowing, unless the grid already shows
                ' an earlier narrowed set, so that choosing the first entry later can restore it.
                If selectedObjects IsNot TutileOBJS Then
                    turileMSelectedOBJS = selectedObjects
                End If
                ' TutileOBJS starts as one empty slot and grows by one with ReDim Preserve for
                ' each match. Example: PropertyGridObjeArray holding entities of Type 4, 1 and 4
                ' with objecttypee 4 ends as a two-element array holding the first and third
                ' entity. With no match it stays one element holding Nothing, and that array is
                ' still shown.
                ReDim TutileOBJS(0)
                ' The filter runs over PropertyGridObjeArray, not the current grid selection, so
                ' each pick chooses from the whole set; every element must be an Entity.
                For Each _entity As Entity In PropertyGridObjeArray

                    If _entity.Type = objecttypee Then
                        ReDim Preserve TutileOBJS(id_)
                        TutileOBJS(id_) = _entity
                        id_ += 1

                    End If
                Next

                ' Assigning through the property runs its setter, which expands matching grid
                ' items and raises the grid's SelectedObjectsChanged event.
                selectedObjects = TutileOBJS
                formPropGrid.SuspendLayout()
                formPropGrid.Invalidate()
                formPropGrid.ResumeLayout()
            End If
        Catch ee As Exception

        End Try


    End Sub

    Private Sub PropForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        Try
            ' objectDropDown is created in the Load handler, and a Resize can arrive before Load
            ' runs, so this check avoids using it while it is Nothing.
            If Not objectDropDown Is Nothing Then
                ' AutoSize is turned off so the set width holds; the box then follows the form
                ' width minus 80 pixels.
                objectDropDown.AutoSize = False
                objectDropDown.Width = Me.Width - 80
                formPropGrid.Invalidate()
            End If
        Catch ee As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies a value edited in the grid back into the selected entity's own attribute data. Only
    ''' formPropGrid.SelectedObject is used, and it must be an Entity. The edited row is matched by
    ''' its label, the first match is updated, and then the method named by HI() is invoked on
    ''' Class1.ActiveDoc1. Exceptions such as a failed cast are dropped by the empty Catch.
    ''' </summary>
    Private Sub PropForm_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles formPropGrid.PropertyValueChanged
        Try

            If CallByName(formPropGrid.SelectedObject, ReplacerSharp.Replacer.Sc(), CallType.Get) > 0 Then

                Dim activEnty As Entity = formPropGrid.SelectedObject
                Dim componentEnties As Integer = activEnty.Type
                Select Case componentEnties

                    ' Block inserts keep their values in Attributes; every other type uses xData.
                    Case Is = EntityType.Insert
                        Dim blockdefincomponent As BlockInsert = formPropGrid.SelectedObject
                        If Not blockdefincomponent.Attributes Is Nothing Then
                            If blockdefincomponent.Attributes.Count > 0 Then


                                Dim iw As Integer
                                Dim bnc As Integer = blockdefincomponent.Attributes.Count - 1
                                Dim dataN As AttributeStructureShort
                                ' Attributes are walked by position with ElementAt over Values,
                                ' which enumerates from the start of the dictionary on each call.
                                ' The first entry whose BH() value equals the edited row's label
                                ' takes the new value as its DefaultValue.
                                For iw = 0 To bnc
                                    dataN = blockdefincomponent.Attributes.Values.ElementAt(iw)
                                    If CallByName(dataN, ReplacerSharp.Replacer.BH(), CallType.Get) = e.ChangedItem.Label Then
                                        dataN.DefaultValue = e.ChangedItem.Value

                                        ' The item is stored under its Name, so it replaces the
                                        ' entry it came from only when that Name is its dictionary
                                        ' key. regen runs only after a match, and Exit For ends
                                        ' the loop right after the dictionary changes.
                                        blockdefincomponent.Attributes(dataN.Name) = dataN
                                        blockdefincomponent.regen()
                                        Exit For
                                    End If
                                Next
                            End If
                        End If

                    Case Else

                        If Not activEnty.xData Is Nothing Then
                            ' The matching entry is written back under its own key, and the loop
                            ' ends at once, so enumeration does not go on over the dictionary it
                            ' has just changed. A label that matches no Name leaves xData
                            ' unchanged.
                            For Each data As KeyValuePair(Of String, AttributeStructureShort) In activEnty.xData
                                Dim datavalue As AttributeStructureShort = data.Value
                                If datavalue.Name = e.ChangedItem.Label Then
                                    datavalue.DefaultValue = e.ChangedItem.Value
                                    activEnty.xData(data.Key) = datavalue
                                    Exit For
                                End If
                            Next

                        End If


                End Select
                ' Runs after either branch, whether or not a matching entry was found.
                CallByName(Class1.ActiveDoc1, ReplacerSharp.Replacer.HI(), CallType.Method)


            End If

        Catch ee As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Refills the combo box each time the grid's selection changes, in one of three shapes. A
    ''' single object whose Sc() value is 0 gets one entry from SD(). Several objects get a total
    ''' entry followed by one entry per entity type with its count. Any other case gets one entry
    ''' naming the single object's type. Each shape ends by setting index 0, which raises
    ''' SelectedIndexChanged and so reaches propDropDownChane.
    ''' </summary>
    Private Sub PropForm_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles formPropGrid.SelectedObjectsChanged

        'Dropdownu doldurur
        If objectDropDown Is Nothing = False Then
            Try
                ' For one object whose Sc() value is 0, Exit Sub ends the handler inside the loop.
                ' With any other value the loop finishes, and control falls to the Else branch
                ' below, which clears the list again.
                If formPropGrid.SelectedObjects.Count = 1 Then
                    objectDropDown.Items.Clear()
                    For Each tempEnt As Object In formPropGrid.SelectedObjects

                        If CallByName(tempEnt, ReplacerSharp.Replacer.Sc(), CallType.Get) = 0 Then
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.SD())
                            objectDropDown.SelectedIndex = 0
                            Exit Sub

                        End If
                    Next

                End If

                If formPropGrid.SelectedObjects.Count > 1 Then
                    objectDropDown.Items.Clear()
                    ' Counts are indexed by the Type value itself, so only values 0 to 200 fit.
                    ' The For Each with an Entity variable needs every selected object to be an
                    ' Entity.
                    Dim EntitiCounter(200) As Integer

                    For Each tempEnt As Entity In formPropGrid.SelectedObjects

                        EntitiCounter(tempEnt.Type) += 1

                    Next
                    ' The first entry totals all selected objects, including types that get no
                    ' entry of their own. Example: two Lines and one Circle give a total entry
                    ' with 3, then a Line entry with 2 and a Circle entry with 1, in ascending
                    ' order of their type values.
                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sd_2() & CStr(formPropGrid.SelectedObjects.Count) & ReplacerSharp.Replacer.SE())
                    For i = 0 To 200

                        If EntitiCounter(i) > 0 Then
                            ' Only the types listed in these cases get an entry of their own; any
                            ' other type is counted only in the total entry.
                            Select Case i
                                Case EntityType.Arc
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Se_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Circle
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SF() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Ray
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sf_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.XLine
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SG() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.DimentionLinear
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sg_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.DimentionAligned
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SH() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.DimentionRadius
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sh_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.DimentionDiameter
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SI() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.DimentionAngular
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Si_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Ellipse
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SJ() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Hatch
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sj_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Image
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SK() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Insert
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sk_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Leader
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SL() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Line
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sl_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.MultiLine
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SM() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Point
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sm_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.PolyLine
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SN() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Spline
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.Sn_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case EntityType.Text
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.SO() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                                Case 12
                                    objectDropDown.Items.Add(ReplacerSharp.Replacer.So_2() & CStr(EntitiCounter(i)) & ReplacerSharp.Replacer.SE())
                            End Select

                        End If
                    Next

                    objectDropDown.SelectedIndex = 0

                Else

                    ' This branch is reached when fewer than two objects are selected. The list is
                    ' cleared here and then the single type's label is added.
                    objectDropDown.Items.Clear()
                    ' The entry is chosen by the value read through SP() on the single selected
                    ' object. A value outside these cases adds nothing, so the list stays empty
                    ' and the SelectedIndex assignment below throws into the empty Catch.
                    Select Case CallByName(formPropGrid.SelectedObject, ReplacerSharp.Replacer.SP(), CallType.Get)
                        Case EntityType.Arc
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.iU())
                        Case EntityType.Circle
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.iu_2())
                        Case EntityType.Ray
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.aH())
                        Case EntityType.XLine
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rv_2())
                        Case EntityType.DimentionLinear
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rW())
                        Case EntityType.DimentionAligned
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rw_2())
                        Case EntityType.DimentionRadius
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rX())
                        Case EntityType.DimentionDiameter
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rx_2())
                        Case EntityType.DimentionAngular
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rY())
                        Case EntityType.Ellipse
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.ry_2())
                        Case EntityType.Hatch
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.nQ())
                        Case EntityType.Image
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rZ())
                        Case EntityType.Insert
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.Df())
                        Case EntityType.Leader
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.rz_2())
                        Case EntityType.Line
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.FZ())
                        Case EntityType.MultiLine
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.X())
                        Case EntityType.Point
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.iV())
                        Case EntityType.PolyLine
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.aD())
                        Case EntityType.Spline
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.SA_2())
                        Case EntityType.Text
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.fm())
                        Case EntityType.Solid
                            objectDropDown.Items.Add(ReplacerSharp.Replacer.Sp_2())

                    End Select

                    objectDropDown.SelectedIndex = 0
                End If

            Catch exp As Exception

            End Try


        End If

    End Sub

    ''' <summary>
    ''' Replaces the combo box list with the one given label and selects it. degisiklikYapma is set
    ''' first, so propDropDownChane ignores the resulting index change instead of treating it as a
    ''' user choice. Needs the Load handler to have run, since objectDropDown is created there.
    ''' </summary>
    Public Sub ComboBoxGuncelle(ByVal SecType As String)
        degisiklikYapma = True
        objectDropDown.Items.Clear()
        objectDropDown.Items.Add(SecType)
        objectDropDown.SelectedIndex = 0
    End Sub

End Class
