' Manages the form's drawing pages by keeping the PageTabs tab strip in step with the ActivePages
' dictionary, which is keyed by page name. A new page gets a default layer and a viewport. It
' takes over the trailing tab, and a fresh trailing tab is then appended, so that tab is always
' last. Deleting or renaming a page updates both the tab and the dictionary entry. On closing, the
' user may cancel over unsaved changes; otherwise layers are cleared, undo/redo handles are freed
' and the form's collections are released. Option Compare Text makes the = name comparisons here
' ignore case, but dictionary key lookups stay case-sensitive.
Option Compare Text

Imports System.ComponentModel
Imports OpenTK
Imports System.IO
Imports ObjLib.GeometryHelpers
Imports OpenTK.Graphics.OpenGL
Imports App
Imports App.Resources


Namespace AlnoRen
Partial Public Class Form1
    Inherits Form










    ''' <summary>
    ''' Picks the first free numbered name and passes it to TabEkleByName. x is incremented before
    ''' the first check, so numbering starts at 2; if tabs ending in 2 and 3 exist, the scan rejects
    ''' 2 and 3 and settles on 4.
    ''' </summary>
    Sub TabEkle()

        Dim sp = ActivePages.Values(1)
        Dim tp = True
        Dim x As Integer = 1
        ' Each candidate number is checked against every tab from scratch, and any match sets tp
        ' so the next number is tried.
        Do While tp = True
            tp = False
            x += 1
            For i As Integer = 0 To PageTabs.TabPages.Count - 1
                If GetStr(StringTable.CachedString1444()) & x = PageTabs.TabPages(i).Text Then
                    tp = True
                    Exit For
                End If
            Next
        Loop
        Dim TabPageText = GetStr(StringTable.CachedString1444()) & x
        TabEkleByName(TabPageText)

    End Sub

    ''' <summary>
    ''' Builds a page with one default layer, registers it, creates its viewport, then turns the
    ''' trailing tab into the page's tab and appends a new trailing tab.
    ''' </summary>
    Public Sub TabEkleByName(SayfaAdi As String)

        Dim hp As New ObjLib.SayfaStructure
        hp.SayfaAdi = SayfaAdi
        hp.LayerCollection = New Dictionary(Of String, ObjLib.Layers)
        hp.SecilenCizgiler = New List(Of IntPtr)
        Dim cizgiTipi As ObjLib.CizgiTipi = LineTypesCollection(StringTable.CachedString1480())
        Dim llayer = New ObjLib.Layers(StringTable.DefaultLayerName(),
                                            New ObjLib.AciColor(7), False, False,
                                            True, cizgiTipi, ObjLib.LineWeight.Default, True)
        With llayer

            ' The shared counter is incremented before use, so each new layer gets a GL list
            ' number above every earlier one.
            RibbonSetup.MainForm.SonGlListNo += 1
            .GlID = RibbonSetup.MainForm.SonGlListNo

            ' Owner and hp.id both read lastPageCount before it is incremented, so the layer's
            ' owner equals its page's id.
            .Owner = Me.lastPageCount

        End With

        hp.LayerCollection.Add(StringTable.DefaultLayerName(), llayer)
        llayer = Nothing
        hp.ActiveColorIndex = New ObjLib.AciColor(256)
        hp.ActiveLayerIndex = hp.LayerCollection(StringTable.DefaultLayerName())

        hp.ActiveLineWeight = ObjLib.LineWeight.ByLayer
        hp.ActiveLineType = RibbonSetup.MainForm.LineTypesCollection(StringTable.GetString855())
        hp.ActiveLineTypeScale = 1.0

        hp.id = Me.lastPageCount
        lastPageCount += 1
        ' Dictionary.Add throws if the name already exists, so callers must pass a name not yet in
        ' ActivePages; TabEkle guarantees this for generated names.
        ActivePages.Add(hp.SayfaAdi, hp)
        createViewPort(hp)
        hp = Nothing


        ' Relies on the last tab being the trailing tab added by this method or by
        ' TabPageGuncelle; renaming it makes it the new page's tab.
        PageTabs.TabPages.Item(PageTabs.TabPages.Count - 1).Text = SayfaAdi
        Dim TabPageText = SayfaAdi
        PageTabs.TabPages.Add(StringTable.CachedString661(), StringTable.CachedString661())
        ' Count - 2 is the tab just renamed, since the freshly added trailing tab is now last.
        PageTabs.SelectedIndex = PageTabs.TabPages.Count - 2
        ActiveTab = TabPageText

        activePage = ActivePages.Item(ActiveTab.ToString())
        activePage.activeViewPort = activePage.ViewPort(0)
        RibbonSetup.MainForm.glControlPaint()

        ' Flags unsaved work so that GetResponseClose will prompt before closing.
        RibbonSetup.MainForm.DegisiklikVar = True
    End Sub
    ''' <summary>
    ''' Asks with No as the default button; on Yes, removes the active page's tab and dictionary
    ''' entry, then activates the tab to its left.
    ''' </summary>
    Sub TabSil()
        Dim k = ActivePages.Item(ActiveTab)
        Dim res As MsgBoxResult = MsgBox(ActiveTab & GetStr(StringTable.CachedString1481()), MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Critical, StringTable.CachedString527())
        If res = vbYes Then


            ' Starting at 1 means the first tab is never removed, and tab i - 1 always exists as
            ' the fallback. With tabs A, B, C and active C at index 2, B at index 1 becomes
            ' active.
            For i As Integer = 1 To PageTabs.TabPages.Count - 1
                If PageTabs.TabPages(i).Text = ActiveTab Then
                    ' ks keeps the deleted page's name across the removal, so the dictionary entry
                    ' is looked up and removed under that name.
                    Dim ks As String = ActiveTab
                    PageTabs.TabPages.Remove(PageTabs.TabPages(i))
                    ActiveTab = ks

                    Dim k1 = ActivePages.Item(ActiveTab.ToString())
                    ActivePages.Remove(ActiveTab.ToString())
                    Dim vte = PageTabs.TabPages(i - 1)
                    ActiveTab = vte.Text


                    PageTabs.SelectedIndex = i - 1
                    activePage = ActivePages.Item(ActiveTab.ToString())
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                    RibbonSetup.MainForm.DegisiklikVar = True

                    Exit For
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Renames the tab at EditedTabIndex to TabTextControl.Text. The name is rejected if any tab
    ''' already shows it, ignoring case, and this includes the edited tab itself.
    ''' </summary>
    Sub TabPageNameChange()
        Try
            Dim benzerVar As Boolean = False
            For i As Integer = 0 To PageTabs.TabPages.Count - 1
                If PageTabs.TabPages(i).Text = TabTextControl.Text Then
                    EditedTabIndex = -1
                    MsgBox(TabTextControl.Text & GetStr(StringTable.CachedString1482()))
                    benzerVar = True
                    Exit For
                End If
            Next


            If TabTextControl IsNot Nothing Then
                ' Names that trim to StringTable.ReservedText are refused the same way as
                ' duplicates, by resetting EditedTabIndex.
                If Trim(TabTextControl.Text) <> StringTable.ReservedText() And benzerVar = False Then
                    activePage = ActivePages.Item(PageTabs.TabPages(EditedTabIndex).Text)
                    PageTabs.TabPages(EditedTabIndex).Text = TabTextControl.Text
                    ' Dictionary keys cannot be changed in place, so a new dictionary is built:
                    ' the renamed page goes in under its new name and all others keep their keys.
                    Dim xxas As New Dictionary(Of String, ObjLib.SayfaStructure)
                    For t = 0 To ActivePages.Values.Count - 1
                        If ActivePages.Values(t).SayfaAdi = activePage.SayfaAdi Then
                            ActivePages.Values(t).SayfaAdi = TabTextControl.Text
                            xxas.Add(ActivePages.Values(t).SayfaAdi, ActivePages.Values(t))
                        Else
                            xxas.Add(ActivePages.Values(t).SayfaAdi, ActivePages.Values(t))
                        End If
                    Next
                    ActivePages = xxas
                    xxas = Nothing
                    ActiveTab = TabTextControl.Text
                Else
                    EditedTabIndex = -1
                End If
            End If
        Catch ex As Exception
            ' Any failure during the rename is reported in a message box instead of propagating.
            MsgBox(StringTable.CachedString1483() & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Recreates every tab from the page names, followed by the trailing tab that TabEkleByName
    ''' later renames. Values(1) makes the second page active, so at least two pages must exist.
    ''' </summary>
    Sub TabPageGuncelle()
        PageTabs.TabPages.Clear()

        For Each kp In ActivePages.Values
            PageTabs.TabPages.Add(kp.SayfaAdi)
        Next
        PageTabs.TabPages.Add(StringTable.CachedString661(), StringTable.CachedString661())

        activePage = ActivePages.Values(1)
    End Sub



    ''' <summary>
    ''' Closing is cancelled when GetResponseClose returns True; otherwise every page's layers and
    ''' undo/redo records are torn down before references are dropped.
    ''' </summary>
    Private Sub App(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Not ActivePages Is Nothing Then
            If Me.GetResponseClose() Then
                e.Cancel = True
            Else

                If Not SembollerForm Is Nothing Then

                    If SembollerForm.Visible Then SembollerForm.CheckSembolUpdateClear()

                End If

                Try

                    If Not formag Is Nothing Then

                        If formag.Visible Then formag.layerupdate()

                    End If
                    If Not ActivePages Is Nothing Then
                        For Each el As ObjLib.SayfaStructure In ActivePages.Values

                            For Each kl As ObjLib.Layers In el.LayerCollection.Values
                                If Not formag Is Nothing Then

                                    If formag.Visible Then formag.LayerSil(kl)

                                End If

                            Next
                            el.LayerCollection.Clear()
                            If Not el.UndoRedoCollection Is Nothing Then
                                ' Several undo records can carry the same pointer, and HashSet.Add
                                ' returns False on a repeat, so each GCHandle pointer of a page is
                                ' freed at most once.
                                Dim freed As New HashSet(Of IntPtr)
                                For Each kk4 As ObjLib.EventItem In el.UndoRedoCollection.Values
                                    ' Errors on a single record are swallowed so the remaining
                                    ' handles are still processed.
                                    Try
                                        If Not freed.Add(kk4.ObjeID) Then Continue For
                                        Dim varGCH1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(kk4.ObjeID)
                                        If Not CType(varGCH1.Target, ObjLib.Entity) Is Nothing Then
                                            varGCH1.Free()
                                            If Not kk4.DegisenObje Is Nothing Then
                                                If kk4.EventType = ObjLib.UndoRedoEvent.Create Or kk4.EventType = ObjLib.UndoRedoEvent.Changed Then
                                                    ' Reads a property, whose name comes from the string
                                                    ' table, from the changed object and treats its
                                                    ' value as another GCHandle pointer. This is done
                                                    ' only for Create and Changed events.
                                                    Dim d = CallByName(kk4.DegisenObje, StringTable.GetString1136(), CallType.Get)

                                                    If Not freed.Add(CType(d, IntPtr)) Then Continue For
                                                    Dim varGCH = System.Runtime.InteropServices.GCHandle.FromIntPtr(d)
                                                    If Not varGCH.Target Is Nothing Then varGCH.Free()

                                                End If

                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try


                                Next
                            End If

                            el.UndoRedoCollection = Nothing

                        Next

                    End If
                Catch ex As Exception
                    MsgBox(StringTable.CachedString1484() & ex.Message)
                End Try


                Me.LineTypesCollection = Nothing
                Me.activePage.LayerCollection = Nothing
                Me.OnlineSeciliObj = Nothing
                If Not SonSeciliObj Is Nothing Then
                    Me.SonSeciliObj = Nothing

                End If
                Me.ColorCollection = Nothing
                Me.ZoomCollection = Nothing
                Me.BlokCollection = Nothing
                Me.AttributeCollection = Nothing
                Me.LineTypeidCount = Nothing
                Me.SelectedGrips = Nothing
                Me.multilineCollection = Nothing
                Me.LastCommand = Nothing
                Me.ActivePages = Nothing
                Me.DimentionStyles = Nothing
                Me.TextStyles = Nothing

                Me.EkrandakiHatchCizimNesneleri = Nothing
                Me.PolarAcilar = Nothing

                Me.SelectedGlListNo = Nothing
                Me.SecimGrips = Nothing
                Me.OTrackPtler = Nothing
                Me.InstalledImages = Nothing

                Me.Tag = StringTable.ReservedText()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns True to cancel closing. The prompt appears only when changes are flagged and
    ''' SilmeSorusuSorma is False. MsgBoxResult 2 is Cancel and 6 is Yes.
    ''' </summary>
    Public Function GetResponseClose() As Boolean

        If Not My.Forms.MainForm.SilmeSorusuSorma And Me.DegisiklikVar Then
            Dim s = MsgBox(StringTable.CachedString1485() + Me.Text + StringTable.CachedString1486() + GetStr(StringTable.CachedString1487()), MsgBoxStyle.YesNoCancel,
                           StringTable.CachedString1488())
            If s = 2 Then
                Return True

            ElseIf s = 6 Then
                ' On Yes, the file is saved and the shared MainForm reference is cleared; No
                ' closes without saving.
                My.Forms.MainForm.saveFile(Me, False)
                RibbonSetup.MainForm = Nothing
                Return False
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function

End Class
End Namespace
