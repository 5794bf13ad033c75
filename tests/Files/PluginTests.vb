Imports ObjLib

Namespace Files
    ''' <summary>
    ''' The options dialog (DialogOptions) from the OPTIONS command, and text styles (FontImport) from PluginLauncher.LoadMainForm
    ''' (what the Format toolbar's text-style button calls), each modal form driven as a user would and closed with its own button.
    ''' </summary>
    <Collection("App")>
    Public Class PluginTests
        Private ReadOnly A As AppFixture

        Public Sub New(ByVal f As AppFixture)
            A = f
        End Sub

        ''' <summary>
        ''' Find searches the form's whole control tree, and Single throws if the name is missing or
        ''' appears twice, so a renamed control fails the test at this lookup.
        ''' </summary>
        Private Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
            Return CType(f.Controls.Find(name, True).Single(), T)
        End Function

        <Fact> Public Sub Options_ChangedInFormOptions_ReadBackByTheDocument()
            ' Whether profiles.dat existed beforehand is recorded so that the Finally block
            ' deletes the file only when this test's OK click created it.
            Dim profiles As String = IO.Path.Combine(AppFolder, "profiles.dat"), had As Boolean = IO.File.Exists(profiles)
            Dim doc As AlnoRen.Form1 = A.NewDrawing(), pick As Integer, read As GlobalSettingsStructure
            Try
                A.Run(Sub()
                          ' For any non-negative size k, k Mod 9 + 2 lies between 2 and 10 and
                          ' never equals k, so the dialog must really change it: 5 gives 7, 9
                          ' gives 2, 10 gives 3.
                          pick = Class1.ActiveGlobalSettings.Selection_PickboxSize Mod 9 + 2
                          ' Answer runs the command's start and hands each modal form shown to the
                          ' callback; the names it returns are then checked to prove that only
                          ' FormOptions opened.
                          Dim shown = Answer(Sub() AppFixture.CallApp("App.CadCommandHelper", "StartCommand", Str("SettingsCommandText")),
                                             Sub(f)
                                                 Find(Of NumericUpDown)(f, "NumericPickbox").Value = pick
                                                 Find(Of NumericUpDown)(f, "NumericGridX").Value = 25
                                                 Find(Of Button)(f, "ButtonOK").PerformClick()
                                             End Sub)
                          Assert.Equal({"FormOptions"}, shown)
                          ' The pickbox size is read back through RibbonSetup.GlobalSettings
                          ' rather than the value set in the dialog, so the OK click must have
                          ' carried it into what the app reads.
                          read = CType(AppFixture.CallApp("App.RibbonSetup", "GlobalSettings"), GlobalSettingsStructure)
                      End Sub)
                Assert.Equal(pick, read.Selection_PickboxSize)
                Assert.Equal(25, doc.GRID_SIZE.X)
                Assert.True(IO.File.Exists(profiles))
            Finally
                ' A file that existed before the test is left in place, whatever the test wrote
                ' into it.
                If Not had Then IO.File.Delete(profiles)
            End Try
        End Sub

        <Fact> Public Sub TextStyle_CreatedInFontImport_AppliedToTheSelectedText()
            Dim doc As AlnoRen.Form1 = A.NewDrawing(), text As TextObj = Nothing
            A.Run(Sub()
                      DrawSample(doc, False)
                      text = Ents(doc).OfType(Of TextObj)().Single()
                      text.Selected = True
                      ' The text is marked in both ways: its Selected flag is set, and its handle
                      ' is added to the page's SecilenCizgiler list.
                      doc.activePage.SecilenCizgiler.Add(text.Handle)
                      Dim shown = Answer(Sub() AppFixture.CallApp("App.PluginLauncher", "LoadMainForm"),
                                         Sub(f)
                                             Find(Of TextBox)(f, "TextNewName").Text = "Titles"
                                             Find(Of NumericUpDown)(f, "NumericHeight").Value = 5
                                             ' The steps run in order: New creates "Titles" at
                                             ' height 5, ApplySelected gives it to the text, then
                                             ' the width is changed and Apply stores it.
                                             Find(Of Button)(f, "ButtonNew").PerformClick()
                                             Find(Of Button)(f, "ButtonApplySelected").PerformClick()
                                             Find(Of NumericUpDown)(f, "NumericWidth").Value = 0.8D
                                             Find(Of Button)(f, "ButtonApply").PerformClick()
                                             Find(Of Button)(f, "ButtonClose").PerformClick()
                                         End Sub)
                      Assert.Equal({"FontImport"}, shown)
                  End Sub)
            Dim style As TextStylesInfo = doc.TextStyles("Titles")
            ' Same, not Equal: the text holds the style object itself, so the later width of 0.8
            ' reaches it through that shared instance.
            Assert.Same(style, text.TextStyle)
            Assert.Equal(5, style.FontSize)
            ' The dialog's Decimal 0.8 comes back as a Double, so it is compared to six decimal
            ' places.
            Assert.Equal(0.8, style.widthFactor, 6)
            Assert.Same(CType(Class1.FontCollections(style.FontName), FontConnectionInfo).Fontlar, style.AlnoRenFont.Fontlar)
        End Sub

        ''' <summary>The fill of an imported glyph (YeniFontimportClass.FontProcess, which harfOku runs on each glyph's outline)
        ''' whose second shape has a hole, as in a percent sign: the hole of the smaller shape stays open.</summary>
        <Fact> Public Sub FontImport_HoleInTheSmallerShape_StaysOpen()
            Dim pts As New List(Of Vector), types As New List(Of Integer)
            ' There are three squares: a side of 10 at the origin, a side of 6 at (20,0), and a
            ' side of 2 at (22,2) inside the second one. Their points use the GraphicsPath codes 0
            ' (start), 1 (line) and 129 (a line closing the figure).
            For Each sq In {({0.0, 0.0, 10.0}), ({20.0, 0.0, 6.0}), ({22.0, 2.0, 2.0})}
                Dim x As Double = sq(0), y As Double = sq(1), s As Double = sq(2)
                pts.AddRange({New Vector(x, y, 0), New Vector(x + s, y, 0), New Vector(x + s, y + s, 0), New Vector(x, y + s, 0)})
                types.AddRange({0, 1, 1, 129})
            Next
            Dim area As Double
            A.Run(Sub()
                      Dim g As Fonts = YeniFontimportClass.FontProcess(pts.ToArray(), types.ToArray())
                      ' A child index of 0 names the contour itself; any other index names that
                      ' contour's child region. The point is taken from whichever of these is
                      ' named.
                      Dim at = Function(r As Integer, c As Integer, i As Integer) If(c = 0, g.Contours(r), g.Contours(r).ChildRegions(c)).SegmentPtler(i)
                      For Each t As TriangleEski In g.triangles
                          Dim p1 = at(t.P1_Obj, t.P1_child_Obj, t.P1), p2 = at(t.P2_Obj, t.P2_child_Obj, t.P2), p3 = at(t.P3_Obj, t.P3_child_Obj, t.P3)
                          ' This is the triangle's area as half the absolute cross product, so
                          ' winding does not matter. For example, (0,0), (10,0), (0,10) gives
                          ' |10·10 − 0·0| / 2 = 50.
                          area += Math.Abs((p2.X - p1.X) * (p3.Y - p1.Y) - (p3.X - p1.X) * (p2.Y - p1.Y)) / 2
                      Next
                  End Sub)
            ' The square of 10, and the square of 6 without its hole of 2.
            Assert.Equal(100 + 36 - 4, area, 6)
        End Sub
    End Class
End Namespace
