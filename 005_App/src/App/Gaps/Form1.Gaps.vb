' Members of the drawing document that its own code and the App's commands use and no file holds.
Imports ObjLib
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class Form1

    ' Initial values of the fields declared in Form1.vb.
    Private Shared ReadOnly Property Form1_EnhprojeDosyaYolu As String
        Get
            Return StringTable.BlankString
        End Get
    End Property
    Private Shared ReadOnly Property form1_TextDegerGirisi As String
        Get
            Return StringTable.GetString733
        End Get
    End Property
    Private Shared ReadOnly Property Form1_selectedBlockName As String
        Get
            Return StringTable.BlankString
        End Get
    End Property
    Private Const Form1_Default_HatchPattern As String = "ANSI31"
    ''' <summary>The first page's name, as LayerDrawing.CreateNewPage builds it.</summary>
    Private Shared ReadOnly Property Form1_ActiveTab As String
        Get
            Return GeometryHelpers.GetStr(StringTable.CachedString1444()) & StringTable.GetString1079()
        End Get
    End Property
    Private Shared ReadOnly Property Form1_CurrentTextStyle As String
        Get
            Return StringTable.DefaultTextStyleName
        End Get
    End Property
    ''' <summary>The layer made active when a page has none.</summary>
    Private Shared ReadOnly Property kmtaralik As String
        Get
            Return StringTable.DefaultLayerName
        End Get
    End Property
    ''' <summary>The text of the add-page placeholder tab.</summary>
    Private Shared ReadOnly Property StartMenu As String
        Get
            Return StringTable.CachedString661
        End Get
    End Property
    ''' <summary>The command level a caller passes to KomutProseseGonderDiger for the arc step of mode 1506.</summary>
    Private Const PoygonArc As String = "PolygonArc"

    ''' <summary>Reset on every activation.</summary>
    Public LastUniqID As Integer
    ''' <summary>Page and layer counters that LayerDrawing.CreateNewPage reads and raises.</summary>
    Public SF_Count As Integer
    Public LG_Layercount As Integer
    ''' <summary>Number of line types after LayerDrawing.CreateDefaultLineTypes.</summary>
    Public typeslayer As Integer

    ''' <summary>The pages by name (the same dictionary as ActivePages).</summary>
    Public ReadOnly Property SayfaCollection As Dictionary(Of String, SayfaStructure)
        Get
            Return ActivePages
        End Get
    End Property
    ''' <summary>The pages in order.</summary>
    Public ReadOnly Property Pages As List(Of SayfaStructure)
        Get
            Return ActivePages.Values.ToList()
        End Get
    End Property

    ''' <summary>Shows a page already in ActivePages as a tab before the add-page placeholder and makes it active.</summary>
    Public Sub addPage(ByVal page As SayfaStructure)
        Dim placeholder As Integer = -1
        For i As Integer = 0 To PageTabs.TabPages.Count - 1
            If PageTabs.TabPages(i).Text = StringTable.CachedString661() Then placeholder = i
        Next
        If placeholder >= 0 Then
            PageTabs.TabPages(placeholder).Text = page.SayfaAdi
        Else
            PageTabs.TabPages.Add(page.SayfaAdi, page.SayfaAdi)
        End If
        PageTabs.TabPages.Add(StringTable.CachedString661(), StringTable.CachedString661())
        ActiveTab = page.SayfaAdi
        activePage = page
        PageTabs.SelectedIndex = PageTabs.TabPages.Count - 2
    End Sub

    ''' <summary>Appends a point to the points of the running command.</summary>
    Public Sub CadPolyPtEkle(ByVal pt As Vector)
        Dim q As Integer = CadPolylinePoints.Count
        ReDim Preserve CadPolylinePoints(q)
        CadPolylinePoints(q).Location = pt
    End Sub

    ''' <summary>Adds a point entity at pt with the active layer's style (the point command's plain case).</summary>
    Public Sub etiket_ekle_point(ByVal pt As Vector)
        Dim layer As Layers = Nothing
        Dim clr As New AciColor
        Dim lt As CizgiTipi = Nothing
        Dim lw As ObjLib.LineWeight = ObjLib.LineWeight.ByLayer
        DrawingCommands.ReadActiveLayerStyle(layer, clr, lt, lw)
        Dim p As New PointEnt(pt, 0, GeometryHelpers.GetGlID, layer, clr, lw)
        p.BBoxupdate()
        p.regen()
        DrawingCommands.AddEntity(p)
    End Sub

    ''' <summary>Texts of the status bar coordinate readout and the command word KomutaGonder ignores.</summary>
    Private Shared Function TextAt(ByVal index As Integer) As String
        Select Case index
            Case 6940 : Return "0.0000"
            Case 1516 : Return "<"
            Case 1488, 4831 : Return ", "
            Case Else : Return StringTable.BlankString
        End Select
    End Function

    ' The test items of ContexMenu_Line do nothing.
    Private Sub aif_test(sender As Object, e As EventArgs)
    End Sub
    Private Sub aif_test2(sender As Object, e As EventArgs)
    End Sub

    ' The text box laid over a sheet tab while it is renamed (OnTabDoubleClick).
    Private Sub tabtextControlKeyDown1(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            TabPageNameChange()
            ClearEditedTabIndex()
        ElseIf e.KeyCode = Keys.Escape Then
            e.SuppressKeyPress = True
            ClearEditedTabIndex()
        End If
    End Sub
    Private Sub ClearEditedTabIndex()
        EditedTabIndex = -1
        Dim box As TextBox = TabTextControl
        TabTextControl = Nothing
        If box IsNot Nothing Then
            Me.Controls.Remove(box)
            box.Dispose()
        End If
    End Sub
    Private Sub AdjustTabTextWidth()
        If TabTextControl Is Nothing Then Exit Sub
        Dim need As Integer = TextRenderer.MeasureText(TabTextControl.Text, TabTextControl.Font).Width + 10
        If need > TabTextControl.Width Then TabTextControl.Width = need
    End Sub

End Class
End Namespace
