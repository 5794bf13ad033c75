Imports App.Resources

''' <summary>The program's start as `mono App.exe` runs it (the fixture calls the entry point): splash screen, main window
''' unregistered and so in demo mode, and the drawing the start opens, with its layers, page and GL view.</summary>
<Collection("App")>
Public Class StartTests
    Private ReadOnly A As AppFixture

    Public Sub New(ByVal f As AppFixture)
        A = f
    End Sub

    <Fact> Public Sub Start_ShowsMainWindowWithADrawing_InDemoMode()
        A.Run(Sub()
                  Assert.False(Application.OpenForms.OfType(Of AlnoRen.SplashScreen1)().Any(Function(s) s.Visible))
                  Assert.True(A.Main.Visible)
                  Assert.True(A.Main.demomode)
                  Assert.EndsWith(StringTable.GetString2371(), A.Main.Text)
                  Dim doc As AlnoRen.Form1 = A.Main.MdiChildren.OfType(Of AlnoRen.Form1)().First()
                  Assert.True(doc.Visible)
                  Assert.Contains(A.Doc, A.Main.MdiChildren)
                  Assert.True(doc.activePage.LayerCollection.ContainsKey(StringTable.DefaultLayerName()))
                  Assert.NotNull(doc.activePage.ActiveLayerIndex)
                  Assert.NotNull(doc.activePage.activeViewPort)
                  Assert.True(doc.glInitialized)
                  Assert.True(doc.SimpleOpenGlControl1.Visible)
              End Sub)
    End Sub

    ''' <summary>LINE after its first point: a mouse move through the canvas handler draws the rubber band to the cursor in the
    ''' GL view (CanvasDrawing.DrawOverlay: the saved background, then the command's preview and the crosshair).</summary>
    <Fact> Public Sub Line_MouseMove_DrawsTheRubberBand()
        Dim d As AlnoRen.Form1 = A.NewDrawing()
        ' Drawings that other tests opened cascade the new one partly past the documents' area: it is put at its top left.
        A.Run(Sub() d.Location = Point.Empty)
        A.Word("LINE") : A.Click(0, 0)
        Dim p As Point = A.Pixel(0, 0), m As New Point(p.X + 60, p.Y - 20)
        Dim before As Byte() = A.ViewPixels(m)
        A.Run(Sub() AppFixture.CallApp("App.CanvasEventHandlers", "OnMouseMove", d.ActiveGlControl, New MouseEventArgs(MouseButtons.None, 0, p.X + 120, p.Y - 40, 0)))
        Dim after As Byte() = A.ViewPixels(m)
        A.Esc()
        Assert.NotEqual(before, after)
    End Sub

    ''' <summary>A font file in the Font folder under another name than the font it holds (an installed font copied as
    ''' "txt copy.gfon"): the start's font loading (FontLoader.LoadAllFonts, from the splash screen) goes through.</summary>
    <Fact> Public Sub Start_FontFileUnderAnotherName_FontsLoad()
        Dim file As String = IO.Path.Combine(Application.StartupPath, "Font", "txt copy.gfon")
        Using fs As New IO.FileStream(file, IO.FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, New ObjLib.FontConnectionInfo With {.FontName = StringTable.GetStandardFontName(), .Fontlar = New Collection})
        End Using
        Try
            A.Run(Sub()
                      ' The loading forgets the active drawing (GeometryHelpers.DegerAta): it is given back for the other tests.
                      Dim doc As Object = ObjLib.Class1.ActiveDoc1
                      Try
                          AppFixture.CallApp("App.FontLoader", "LoadAllFonts")
                      Finally
                          ObjLib.Class1.ActiveDoc1 = doc
                      End Try
                  End Sub)
            Assert.True(ObjLib.Class1.FontCollections.Contains(StringTable.GetStandardFontName()))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
