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
End Class
