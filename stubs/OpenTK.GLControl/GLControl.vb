' Stands in for OpenTK.GLControl (OpenTK's WinForms GL control): a UserControl whose X11 window under Mono
' gets a GLX visual with depth and stencil buffers and a GLX context shared with the first control's one.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports OpenTK.Graphics

Namespace OpenTK
Public Class GLControl
    Inherits UserControl

    Private Declare Function glXChooseVisual Lib "libGL.so.1" (dpy As IntPtr, screen As Integer, attribs As Integer()) As IntPtr
    Private Declare Function glXCreateContext Lib "libGL.so.1" (dpy As IntPtr, vis As IntPtr, share As IntPtr, direct As Boolean) As IntPtr
    Private Declare Function glXMakeCurrent Lib "libGL.so.1" (dpy As IntPtr, drawable As IntPtr, ctx As IntPtr) As Boolean
    Private Declare Sub glXSwapBuffers Lib "libGL.so.1" (dpy As IntPtr, drawable As IntPtr)
    Private Declare Sub glXDestroyContext Lib "libGL.so.1" (dpy As IntPtr, ctx As IntPtr)
    Private Declare Function glXGetCurrentContext Lib "libGL.so.1" () As IntPtr
    Private Declare Function glXGetCurrentDrawable Lib "libGL.so.1" () As IntPtr
    Private Declare Sub glReadPixels Lib "libGL.so.1" (x As Integer, y As Integer, width As Integer, height As Integer, format As Integer, type As Integer, pixels As Byte())
    Private Declare Function glXGetProcAddressARB Lib "libGL.so.1" (name As String) As IntPtr
    Private Declare Function XCreateColormap Lib "libX11.so.6" (dpy As IntPtr, w As IntPtr, visual As IntPtr, alloc As Integer) As IntPtr
    Private Declare Function XFree Lib "libX11.so.6" (data As IntPtr) As Integer

    ' GLX_RGBA, GLX_DOUBLEBUFFER, GLX_RED/GREEN/BLUE_SIZE 8, GLX_DEPTH_SIZE 24, GLX_STENCIL_SIZE 8.
    Private Shared ReadOnly Attribs As Integer() = {4, 5, 8, 8, 9, 8, 10, 8, 12, 24, 13, 8, 0}
    Private Shared ReadOnly X11 As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
    Private Shared sharedCtx As IntPtr
    Private display, ctx, vi As IntPtr
    Private gc As GraphicsContext

    Public Sub New()
        SetStyle(ControlStyles.Opaque Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.OptimizedDoubleBuffer, False)
        DoubleBuffered = False
    End Sub

    ''' <summary>OpenTK's view of this control's context (OpenTK's GL class works while it is current).</summary>
    Public ReadOnly Property Context As IGraphicsContext
        Get
            Return gc
        End Get
    End Property

    Private Shared Function XField(name As String) As FieldInfo
        Return X11.GetField(name, BindingFlags.Static Or BindingFlags.NonPublic)
    End Function

    Protected Overrides Sub CreateHandle()
        If DesignMode Then MyBase.CreateHandle() : Return
        display = CType(XField("DisplayHandle").GetValue(Nothing), IntPtr)
        vi = glXChooseVisual(display, CInt(XField("ScreenNo").GetValue(Nothing)), Attribs)
        If vi = IntPtr.Zero Then Throw New NotSupportedException("No GLX visual with RGBA, double buffer, depth 24 and stencil 8.")
        Dim visual = Marshal.ReadIntPtr(vi)
        XField("CustomVisual").SetValue(Nothing, visual)
        XField("CustomColormap").SetValue(Nothing, XCreateColormap(display, CType(XField("RootWindow").GetValue(Nothing), IntPtr), visual, 0))
        Try
            MyBase.CreateHandle()
        Finally
            XField("CustomVisual").SetValue(Nothing, IntPtr.Zero)
            XField("CustomColormap").SetValue(Nothing, IntPtr.Zero)
            XFree(vi)
            vi = IntPtr.Zero
        End Try
    End Sub

    ' The context is made as soon as the window exists, as OpenTK's control does: an MDI child is shown (and its Load raised) inside CreateHandle.
    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        If vi <> IntPtr.Zero Then
            ctx = glXCreateContext(display, vi, sharedCtx, True)
            If sharedCtx = IntPtr.Zero Then sharedCtx = ctx
            MakeCurrent()
            gc = New GraphicsContext(New ContextHandle(ctx), Function(f) glXGetProcAddressARB(f), Function() New ContextHandle(glXGetCurrentContext()))
        End If
        MyBase.OnHandleCreated(e)
    End Sub

    Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
        If ctx <> IntPtr.Zero Then
            If glXGetCurrentContext() = ctx Then glXMakeCurrent(display, IntPtr.Zero, IntPtr.Zero)
            gc.Dispose()
            ' The first context stays: the later ones name it as the sharer of their display lists.
            If ctx <> sharedCtx Then glXDestroyContext(display, ctx)
            ctx = IntPtr.Zero
        End If
        MyBase.OnHandleDestroyed(e)
    End Sub

    ' Mesa's software GLX reads the window size again only after a swap, and clips glReadPixels by the old size until a read or draw
    ' takes the new one (a read past the new size then runs off the buffer): without both, the first frame or read after a resize uses the old size.
    Protected Overrides Sub OnResize(e As EventArgs)
        If ctx <> IntPtr.Zero Then
            Dim prevCtx = glXGetCurrentContext(), prevDrawable = glXGetCurrentDrawable()
            MakeCurrent()
            glXSwapBuffers(display, Handle)
            glReadPixels(0, 0, 1, 1, &H1908, &H1401, New Byte(3) {})
            If prevCtx <> ctx Then glXMakeCurrent(display, prevDrawable, prevCtx)
        End If
        MyBase.OnResize(e)
    End Sub

    Public Sub MakeCurrent()
        glXMakeCurrent(display, Handle, ctx)
    End Sub

    Public Sub SwapBuffers()
        glXSwapBuffers(display, Handle)
    End Sub
End Class
End Namespace
