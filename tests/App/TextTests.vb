Imports System.Reflection
Imports ObjLib

Namespace App
''' <summary>Registration: a made-up key refused from Help > Activate; text placed from the text dialog.</summary>
<Collection("App")>
Public Class TextTests
    Private ReadOnly A As AppFixture

    Public Sub New(ByVal f As AppFixture)
        A = f
        A.NewDrawing()
        A.Esc()
    End Sub

    ''' <summary>Each modal window as it opens goes to act (on the program's thread) while step runs.</summary>
    Private Sub WithModal(ByVal act As Action(Of Form), ByVal stepRun As Action)
        A.Run(Sub()
                  Dim t As New Timer With {.Interval = 200}
                  AddHandler t.Tick, Sub()
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                             act(f)
                                         Next
                                     End Sub
                  t.Start()
                  Try
                      stepRun()
                  Finally
                      t.Dispose()
                  End Try
              End Sub)
    End Sub

    ''' <summary>Help > Activate opens the registration form; a made-up licence key is refused (no licence server
    ''' answers here: the refusal path) and the program stays in demo mode.</summary>
    <Fact> Public Sub Activate_MadeUpKey_Refused_StaysDemo()
        Dim seen As New List(Of String)
        WithModal(Sub(f)
                      If TypeOf f Is RegisterForm Then
                          If seen.Contains("form") Then Exit Sub
                          seen.Add("form")
                          f.Controls.Find("txtGUID", True).Single().Text = "1234ABCD-0000-0000-0000-FEDCBA987654"
                          ' Clicked after this tick returns, so that the next ticks close the message boxes it shows.
                          f.BeginInvoke(New MethodInvoker(Sub() CType(f.Controls.Find("btnActivate", True).Single(), Button).PerformClick()))
                      Else
                          Dim t = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                          seen.Add(f.Text & ":" & If(t Is Nothing, "", CStr(t.GetValue(f)))) : f.Close()
                      End If
                  End Sub,
                  Sub() CType(A.Main.GetType().GetProperty("ToolStripHelpActivate", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(A.Main), ToolStripItem).PerformClick())
        ' Before it: the hardware ID (not available under Mono) and the licence server (unreachable) report their errors.
        Assert.Equal("form", seen.First())
        Assert.Equal("Registro:The licence could not be registered.", seen.Last())
        Assert.True(A.Main.GetDemoMode())
        Assert.Equal(String.Empty, GeometryHelpers.EvaluationStructureCollection(1).user_GUID)
    End Sub
    ''' <summary>TEXTDIALOG opens the text dialog; its OK hands the text to the placing step, and a click puts it there.</summary>
    <Fact> Public Sub DialogText_OK_ThenClick_PlacesTheText()
        A.Word("TEXTDIALOG")
        A.Run(Sub()
                  Dim fe As FontEdit = Application.OpenForms.OfType(Of FontEdit)().Single()
                  fe.Controls.Find("FontEditText", True).Single().Text = "HELLO"
                  CType(fe.Controls.Find("ButtonOK", True).Single(), Button).PerformClick()
              End Sub)
        A.Click(5, 5)
        Dim t = Assert.IsType(Of TextObj)(Assert.Single(A.Ents()))
        Assert.Equal("HELLO", t.textStr)
        Assert.Equal(5, t.BOundingBox.X, 3) : Assert.Equal(5, t.BOundingBox.Y, 3)
    End Sub
    ''' <summary>TEXT, a click for the insertion point, Enter for the height and for the rotation, letters typed on the canvas
    ''' (CanvasEventHandlers.OnKeyDown), Enter: the text is in the drawing, and the next line typed holds only its own
    ''' letters. The Standard style first gets glyphs as a user gives them: a TrueType font installed and set on it in
    ''' the text style dialog.</summary>
    <Fact> Public Sub Text_TypedOnTheCanvas()
        Dim file As String = "", had As Boolean, std As String = A.Doc.CurrentTextStyle, stage As Integer = 0
        WithModal(Sub(f)
                      Dim all As New List(Of Control)(f.Controls.Cast(Of Control)()), i As Integer = 0
                      Do While i < all.Count : all.AddRange(all(i).Controls.Cast(Of Control)()) : i += 1 : Loop
                      If f.Name = "FontImport" AndAlso stage = 0 Then
                          stage = 1 : file = IO.Path.Combine(Application.StartupPath, "Font", "DejaVu Sans.gfon") : had = IO.File.Exists(file)
                          f.BeginInvoke(New MethodInvoker(Sub() CType(f.Controls.Find("ButtonInstall", True).Single(), Button).PerformClick()))
                      ElseIf f.Name = "FontImport" AndAlso stage = 2 AndAlso Class1.FontCollections.Contains("DejaVu Sans") Then
                          stage = 3
                          CType(f.Controls.Find("ListStyles", True).Single(), ListBox).SelectedItem = std
                          CType(f.Controls.Find("ComboFont", True).Single(), ComboBox).SelectedItem = "DejaVu Sans"
                          CType(f.Controls.Find("ButtonApply", True).Single(), Button).PerformClick()
                          CType(f.Controls.Find("ButtonClose", True).Single(), Button).PerformClick()
                      ElseIf f.Name <> "FontImport" AndAlso stage = 1 Then
                          ' The file dialog: the file name box (the empty one beside the filter box), then Open.
                          stage = 2
                          all.OfType(Of ComboBox)().First(Function(c) c.Text = "").Text = "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"
                          all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                      End If
                  End Sub,
                  Sub() AppFixture.CallApp("App.PluginLauncher", "LoadMainForm"))
        If Not had AndAlso file <> "" Then IO.File.Delete(file)
        Assert.Equal(3, stage)
        A.Word("TEXT")
        A.Click(5, 5)
        A.Typed("") : A.Typed("")
        Dim inView As Boolean
        A.Run(Sub()
                  ' The mouse comes over the view (its MouseEnter gives it the focus), where the letters are typed.
                  GetType(Control).GetMethod("OnMouseEnter", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(A.Doc.ActiveGlControl, {EventArgs.Empty})
                  For Each k As Keys In {Keys.H Or Keys.Shift, Keys.I, Keys.Space, Keys.D2, Keys.X, Keys.Back, Keys.Enter}
                      AppFixture.CallApp("App.CanvasEventHandlers", "OnKeyDown", A.Doc.ActiveGlControl, New KeyEventArgs(k))
                  Next
                  inView = A.Doc.ActiveGlControl.Focused
              End Sub)
        Dim t = Assert.IsType(Of TextObj)(Assert.Single(A.Ents()))
        Assert.Equal("Hi 2", t.textStr)
        Assert.Equal(5, t.Origin.X, 3) : Assert.Equal(5, t.Origin.Y, 3)
        ' Enter began the next line below it and left the focus in the view, where that line's letters go too (not into
        ' the command box); that line holds only its own letters.
        Assert.True(inView)
        A.Run(Sub()
                  For Each k As Keys In {Keys.O, Keys.K, Keys.Enter}
                      AppFixture.CallApp("App.CanvasEventHandlers", "OnKeyDown", A.Doc.ActiveGlControl, New KeyEventArgs(k))
                  Next
              End Sub)
        Dim t2 = Assert.IsType(Of TextObj)(A.Ents()(1))
        Assert.Equal("ok", t2.textStr)
        Assert.True(t2.Origin.Y < 5)
    End Sub
    ''' <summary>TEXT with its height typed in the value box (Enter there), then the rotation clicked straight above the
    ''' insertion point: the text turns to the clicked direction, 90 degrees.</summary>
    <Fact> Public Sub Text_HeightTypedInTheValueBox_RotationClicked()
        A.Word("TEXT")
        A.Click(5, 5)
        A.Run(Sub()
                  Dim tb As TextBox = A.Doc.TextDegerGirisi
                  tb.Text = "2" : A.Doc.TextDegerGirisiIslemYapildi = True
                  A.Doc.TextDegerGirisi_Keydown_preview(tb, New PreviewKeyDownEventArgs(Keys.Enter))
              End Sub)
        A.Click(5, 15)
        A.Run(Sub()
                  Assert.Equal(2, A.Doc.TaslakText.FontSize, 6)
                  Assert.Equal(90, A.Doc.TaslakText.Angle.Z, 6)
              End Sub)
        A.Esc()
    End Sub
End Class
End Namespace
