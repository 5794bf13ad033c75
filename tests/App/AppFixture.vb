Imports System.Reflection
Imports System.Threading
Imports System.Runtime.InteropServices
Imports ObjLib

' One program and one document at a time: ObjLib's Class1.ActiveDoc1 is shared by every test.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program started by its entry point on a thread of its own (splash screen, then the main window), as
''' `mono App.exe` starts it. Every step of a test runs on that thread through <see cref="Run"/>; the App's
''' modules (Friend) are reached by name through <see cref="CallApp"/>. Exceptions that reach the message loop
''' are kept in <see cref="Errors"/> so that one failing event does not end the program for the other tests.
''' </summary>
Public Class AppFixture
    Implements IDisposable
    Public Shared ReadOnly Asm As Assembly = GetType(AlnoRen.MainForm).Assembly
    Public ReadOnly Errors As New List(Of Exception)
    Public Main As AlnoRen.MainForm
    Private ReadOnly ui As Thread

    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(ByVal argc As Integer, ByVal argv As IntPtr()) As Integer
    End Function

    Public Sub New()
        ' Under the test host the program's folder (Application.StartupPath: fonts, plug-ins) would be the host's:
        ' the command line is made the one `mono App.exe` has.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then mono_runtime_set_main_args(1, {Marshal.StringToHGlobalAnsi(New Uri(Asm.CodeBase).LocalPath)})
        ui = New Thread(Sub()
                            AddHandler Application.ThreadException, Sub(s, e) Errors.Add(e.Exception)
                            Try
                                Asm.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                            Catch ex As Exception
                                Errors.Add(If(ex.InnerException, ex))
                            End Try
                        End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Dim until As Date = Date.Now.AddSeconds(120)
        Do While Main Is Nothing AndAlso ui.IsAlive AndAlso Date.Now < until
            Thread.Sleep(200)
            Main = Application.OpenForms.OfType(Of AlnoRen.MainForm)().FirstOrDefault(Function(f) f.Visible)
        Loop
        If Main IsNot Nothing Then Run(Sub() Application.DoEvents())
    End Sub

    ''' <summary>Runs a step on the program's thread; an exception it throws is thrown here. A step that has not
    ''' returned after half a minute waits on a window it opened (a message box): the window's text is reported and it is
    ''' closed, so that the program goes on for the other tests.</summary>
    Public Sub Run(ByVal a As Action)
        If Main Is Nothing Then Throw New InvalidOperationException("the main window did not open: " & String.Join(" | ", Errors.Select(Function(e) e.ToString())))
        Dim err As Exception = Nothing
        Dim r As IAsyncResult = Main.BeginInvoke(New MethodInvoker(Sub()
                                                                       Try
                                                                           a()
                                                                       Catch ex As Exception
                                                                           err = ex
                                                                       End Try
                                                                   End Sub))
        If Not r.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(30)) Then
            Dim shown As New List(Of String)
            Dim c As IAsyncResult = Main.BeginInvoke(New MethodInvoker(
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                        Dim t = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                        shown.Add(f.Text & ": " & If(t Is Nothing, f.Name, CStr(t.GetValue(f))))
                        f.Close()
                    Next
                End Sub))
            c.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(10))
            r.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(30))
            Throw New TimeoutException("the step did not return; windows it waited on: " & String.Join(" | ", shown))
        End If
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ''' <summary>A Sub or Function of an App module (or a module field when no method has that name).</summary>
    Public Shared Function CallApp(ByVal typeName As String, ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = Asm.GetType(typeName, True)
        Const F As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
        Dim m As MethodInfo = t.GetMethods(F).FirstOrDefault(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        If m Is Nothing Then Return t.GetField(name, F).GetValue(Nothing)
        Try
            Return m.Invoke(Nothing, args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    ''' <summary>The active drawing document (RibbonSetup.MainForm), which the commands work on.</summary>
    Public ReadOnly Property Doc As AlnoRen.Form1
        Get
            Return CType(CallApp("App.RibbonSetup", "MainForm"), AlnoRen.Form1)
        End Get
    End Property

    ''' <summary>A new drawing, as File > New makes it (DrawingCommands2.CreateNewDrawing), active from now on.</summary>
    Public Function NewDrawing() As AlnoRen.Form1
        ' Each new window cascades further down; put it at the top left so that its view stays on the screen.
        Run(Sub()
                CallApp("App.DrawingCommands2", "CreateNewDrawing", "")
                Doc.Location = Point.Empty
            End Sub)
        Return Doc
    End Function

    ''' <summary>A command word, given to CadCommandHelper.StartCommand as the command line and the ribbon give it.</summary>
    Public Sub Word(ByVal w As String)
        Run(Sub() CallApp("App.CadCommandHelper", "StartCommand", w))
    End Sub

    ''' <summary>Text typed at the command line during a command ("x,y", a distance, a keyword), then Enter.</summary>
    Public Sub Typed(ByVal s As String)
        Run(Sub()
                Dim tb As TextBox = CType(Main.GetType().GetMethod("GetInputTextBox", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Main, Nothing), TextBox)
                tb.Text = s
                Main.TextBoxKomutGirisi_KeyDown(tb, New KeyEventArgs(Keys.Enter))
            End Sub)
    End Sub

    ''' <summary>Enter (or a right click) during a command: MainForm.Menuentergirisi.</summary>
    Public Sub Enter()
        Run(Sub() Main.Menuentergirisi())
    End Sub

    ''' <summary>Esc pressed in the drawing (the canvas key handler): ends a command, and with none running clears the
    ''' editor's state (selection, tracking points).</summary>
    Public Sub Esc()
        Run(Sub() CallApp("App.CanvasEventHandlers", "OnKeyDown", Doc.ActiveGlControl, New KeyEventArgs(Keys.Escape)))
    End Sub

    ''' <summary>The window pixel of a drawing point, from the inverse of CanvasDrawing.PickWorldPoint.</summary>
    Public Function Pixel(ByVal x As Double, ByVal y As Double) As Point
        Dim p0, px, py As Vector
        Run(Sub()
                Dim vp = Doc.activePage.activeViewPort
                Doc.ActiveGlControl.MakeCurrent()
                p0 = CType(CallApp("App.CanvasDrawing", "PickWorldPoint", 0, 0, vp), Vector)
                px = CType(CallApp("App.CanvasDrawing", "PickWorldPoint", 100, 0, vp), Vector)
                py = CType(CallApp("App.CanvasDrawing", "PickWorldPoint", 0, 100, vp), Vector)
            End Sub)
        Return New Point(CInt(Math.Round((x - p0.X) * 100 / (px.X - p0.X))), CInt(Math.Round((y - p0.Y) * 100 / (py.Y - p0.Y))))
    End Function

    ''' <summary>A left click at a drawing point through the canvas handlers: the mouse moves there (an object snap
    ''' gives the exact point), is pressed, released and clicks.</summary>
    Public Sub Click(ByVal x As Double, ByVal y As Double)
        Dim p As Point = Pixel(x, y)
        Run(Sub()
                Mouse("OnMouseMove", MouseButtons.None, p)
                Doc.newMousePt = New Vector(x, y, 0)
                Mouse("OnMouseDown", MouseButtons.Left, p)
                Mouse("OnMouseUp", MouseButtons.Left, p)
                Mouse("OnMouseClick", MouseButtons.Left, p)
            End Sub)
    End Sub

    ''' <summary>A window dragged with the left button from one drawing point to another.</summary>
    Public Sub Drag(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim p1 As Point = Pixel(x1, y1), p2 As Point = Pixel(x2, y2)
        Run(Sub()
                Mouse("OnMouseMove", MouseButtons.None, p1)
                Mouse("OnMouseDown", MouseButtons.Left, p1)
                Mouse("OnMouseMove", MouseButtons.Left, p2)
                Mouse("OnMouseUp", MouseButtons.Left, p2)
            End Sub)
    End Sub

    ''' <summary>A canvas mouse handler (OnMouseMove, OnMouseDown, ...) called with a window pixel of the active drawing.</summary>
    Public Sub Mouse(ByVal handler As String, ByVal b As MouseButtons, ByVal p As Point)
        CallApp("App.CanvasEventHandlers", handler, Doc.ActiveGlControl, New MouseEventArgs(b, If(b = MouseButtons.None, 0, 1), p.X, p.Y, 0))
    End Sub

    ''' <summary>Lines (x1, y1, x2, y2 each) in the current layer and style, added to the active drawing as the caller API adds them.</summary>
    Public Function Lines(ParamArray c() As Double) As Line()
        Dim r(c.Length \ 4 - 1) As Line
        Run(Sub()
                Dim p = Doc.activePage
                For i As Integer = 0 To r.Length - 1
                    r(i) = New Line(New Vector(c(4 * i), c(4 * i + 1), 0), New Vector(c(4 * i + 2), c(4 * i + 3), 0), 1, Class1.GetGlID,
                                    p.LayerCollection(p.ActiveLayerIndex.Name), p.ActiveColorIndex, p.ActiveLineType, p.ActiveLineWeight)
                    Doc.CizimNesnesiEkleGonder(r(i))
                Next
            End Sub)
        Return r
    End Function

    ''' <summary>A selection as a pick or window leaves it: the flag set and the handle in SecilenCizgiler.</summary>
    Public Sub SelectEnts(ParamArray ents() As Entity)
        Run(Sub()
                For Each e As Entity In ents
                    e.Selected = True
                    Doc.activePage.SecilenCizgiler.Add(e.Handle)
                Next
            End Sub)
    End Sub

    ''' <summary>The entities the document's layers hold.</summary>
    Public Function Ents() As List(Of Entity)
        Dim r As New List(Of Entity)
        Run(Sub()
                For Each l As Layers In Doc.activePage.LayerCollection.Values
                    For Each h As IntPtr In l.CollectionEntities
                        Dim e = TryCast(GCHandle.FromIntPtr(h).Target, Entity)
                        If e IsNot Nothing Then r.Add(e)
                    Next
                Next
            End Sub)
        Return r
    End Function

    ''' <summary>The (2 half + 1) square of the active drawing's GL view on screen around a window point (rows padded to 4 bytes).</summary>
    Public Function ViewPixels(ByVal m As Point, Optional ByVal half As Integer = 1) As Byte()
        Dim n As Integer = 2 * half + 1
        Dim px(((n * 3 + 3) \ 4) * 4 * n - 1) As Byte
        Run(Sub()
                Doc.ActiveGlControl.MakeCurrent()
                Tao.OpenGl.Gl.glReadBuffer(Tao.OpenGl.Gl.GL_FRONT)
                Tao.OpenGl.Gl.glReadPixels(m.X - half, Doc.ActiveGlControl.Height - m.Y - half - 1, n, n, Tao.OpenGl.Gl.GL_RGB, Tao.OpenGl.Gl.GL_UNSIGNED_BYTE, px)
            End Sub)
        Return px
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class
