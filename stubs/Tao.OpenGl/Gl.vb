' Stands in for Tao.OpenGl.Gl (Tao Framework): the OpenGL 1.x calls and constants the parts use, imported from libGL.so.1.
Imports System.Runtime.InteropServices

Namespace Tao.OpenGl
Public NotInheritable Class Gl
    Public Const GL_ALPHA_TEST As Integer = &HBC0, GL_ALWAYS As Integer = &H207, GL_AMBIENT As Integer = &H1200
    Public Const GL_AMBIENT_AND_DIFFUSE As Integer = &H1602, GL_BACK As Integer = &H405, GL_BGR As Integer = &H80E0
    Public Const GL_BGRA_EXT As Integer = &H80E1, GL_BLEND As Integer = &HBE2, GL_CCW As Integer = &H901
    Public Const GL_COLOR_ARRAY As Integer = &H8076, GL_COLOR_BUFFER_BIT As Integer = &H4000, GL_COLOR_LOGIC_OP As Integer = &HBF2
    Public Const GL_COLOR_MATERIAL As Integer = &HB57, GL_COMPILE As Integer = &H1300, GL_COMPILE_AND_EXECUTE As Integer = &H1301
    Public Const GL_CULL_FACE As Integer = &HB44, GL_DEPTH As Integer = &H1801, GL_DEPTH_BUFFER_BIT As Integer = &H100
    Public Const GL_DEPTH_COMPONENT As Integer = &H1902, GL_DEPTH_TEST As Integer = &HB71, GL_DIFFUSE As Integer = &H1201
    Public Const GL_DITHER As Integer = &HBD0, GL_EMISSION As Integer = &H1600, GL_ENABLE_BIT As Integer = &H2000
    Public Const GL_EQUAL As Integer = &H202, GL_FALSE As Integer = 0, GL_FASTEST As Integer = &H1101
    Public Const GL_FILL As Integer = &H1B02, GL_FLAT As Integer = &H1D00, GL_FLOAT As Integer = &H1406
    Public Const GL_FOG As Integer = &HB60, GL_FRONT As Integer = &H404, GL_FRONT_AND_BACK As Integer = &H408
    Public Const GL_GREATER As Integer = &H204, GL_KEEP As Integer = &H1E00, GL_LIGHT0 As Integer = &H4000
    Public Const GL_LIGHT1 As Integer = &H4001, GL_LIGHT2 As Integer = &H4002, GL_LIGHTING As Integer = &HB50
    Public Const GL_LINE As Integer = &H1B01, GL_LINEAR As Integer = &H2601, GL_LINES As Integer = &H1
    Public Const GL_LINE_LOOP As Integer = &H2, GL_LINE_SMOOTH As Integer = &HB20, GL_LINE_SMOOTH_HINT As Integer = &HC52
    Public Const GL_LINE_STIPPLE As Integer = &HB24, GL_LINE_STRIP As Integer = &H3, GL_LIST_BIT As Integer = &H20000
    Public Const GL_MODELVIEW As Integer = &H1700, GL_MODELVIEW_MATRIX As Integer = &HBA6, GL_MODULATE As Integer = &H2100
    Public Const GL_NICEST As Integer = &H1102, GL_NORMALIZE As Integer = &HBA1, GL_ONE_MINUS_SRC_ALPHA As Integer = &H303
    Public Const GL_PACK_SWAP_BYTES As Integer = &HD00, GL_POINTS As Integer = &H0, GL_POINT_SMOOTH As Integer = &HB10
    Public Const GL_POLYGON As Integer = &H9, GL_POLYGON_OFFSET_FILL As Integer = &H8037, GL_POLYGON_SMOOTH As Integer = &HB41
    Public Const GL_POLYGON_SMOOTH_HINT As Integer = &HC53, GL_POLYGON_STIPPLE As Integer = &HB42, GL_POSITION As Integer = &H1203
    Public Const GL_PROJECTION As Integer = &H1701, GL_PROJECTION_MATRIX As Integer = &HBA7, GL_RENDER As Integer = &H1C00
    Public Const GL_REPLACE As Integer = &H1E01, GL_RGB As Integer = &H1907, GL_RGBA As Integer = &H1908
    Public Const GL_SCISSOR_TEST As Integer = &HC11, GL_SELECT As Integer = &H1C02, GL_SHININESS As Integer = &H1601
    Public Const GL_SMOOTH As Integer = &H1D01, GL_SPECULAR As Integer = &H1202, GL_SRC_ALPHA As Integer = &H302
    Public Const GL_STENCIL_BUFFER_BIT As Integer = &H400, GL_STENCIL_TEST As Integer = &HB90, GL_TEXTURE_2D As Integer = &HDE1
    Public Const GL_TEXTURE_ENV As Integer = &H2300, GL_TEXTURE_ENV_MODE As Integer = &H2200, GL_TEXTURE_MAG_FILTER As Integer = &H2800
    Public Const GL_TEXTURE_MIN_FILTER As Integer = &H2801, GL_TRIANGLES As Integer = &H4, GL_TRUE As Integer = 1
    Public Const GL_UNSIGNED_BYTE As Integer = &H1401, GL_VERTEX_ARRAY As Integer = &H8074, GL_VIEWPORT As Integer = &HBA2

    Public Declare Sub glAlphaFunc Lib "libGL.so.1" (func As Integer, ref As Single)
    Public Declare Sub glBegin Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glBindTexture Lib "libGL.so.1" (target As Integer, texture As Integer)
    Public Declare Sub glBlendFunc Lib "libGL.so.1" (sfactor As Integer, dfactor As Integer)
    Public Declare Sub glCallList Lib "libGL.so.1" (list As Integer)
    Public Declare Sub glCallLists Lib "libGL.so.1" (n As Integer, type As Integer, lists As Byte())
    Public Declare Sub glClear Lib "libGL.so.1" (mask As Integer)
    Public Declare Sub glClearColor Lib "libGL.so.1" (red As Single, green As Single, blue As Single, alpha As Single)
    Public Declare Sub glColor3f Lib "libGL.so.1" (red As Single, green As Single, blue As Single)
    Public Declare Sub glColor4f Lib "libGL.so.1" (red As Single, green As Single, blue As Single, alpha As Single)
    Public Declare Sub glColorMask Lib "libGL.so.1" (red As Byte, green As Byte, blue As Byte, alpha As Byte)
    Public Declare Sub glColorMaterial Lib "libGL.so.1" (face As Integer, mode As Integer)
    Public Declare Sub glCullFace Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glDeleteLists Lib "libGL.so.1" (list As Integer, range As Integer)
    Public Declare Sub glDeleteTextures Lib "libGL.so.1" (n As Integer, ByRef textures As Integer)
    Public Declare Sub glDepthMask Lib "libGL.so.1" (flag As Byte)
    Public Declare Sub glDisable Lib "libGL.so.1" (cap As Integer)
    Public Declare Sub glDisableClientState Lib "libGL.so.1" (array As Integer)
    Public Declare Sub glDrawArrays Lib "libGL.so.1" (mode As Integer, first As Integer, count As Integer)
    Public Declare Sub glDrawBuffer Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glEnable Lib "libGL.so.1" (cap As Integer)
    Public Declare Sub glEnableClientState Lib "libGL.so.1" (array As Integer)
    Public Declare Sub glEnd Lib "libGL.so.1" ()
    Public Declare Sub glEndList Lib "libGL.so.1" ()
    Public Declare Sub glFrontFace Lib "libGL.so.1" (mode As Integer)
    Private Declare Function GenLists Lib "libGL.so.1" Alias "glGenLists" (range As Integer) As Integer
    Private Shared nextList As Integer = 1
    ''' <summary>Mesa gives the highest list name in use + 1, negative as Integer past the code's fixed lists (glNewList(-430000)); then low names are given, as other drivers do.</summary>
    Public Shared Function glGenLists(range As Integer) As Integer
        Dim id As Integer = GenLists(range)
        If id < 0 Then id = nextList
        If id > 0 Then nextList = Math.Max(nextList, id + range)
        Return id
    End Function
    Public Declare Sub glGenTextures Lib "libGL.so.1" (n As Integer, ByRef textures As Integer)
    Public Declare Sub glGetDoublev Lib "libGL.so.1" (pname As Integer, <Out> params As Double())
    Public Declare Sub glGetIntegerv Lib "libGL.so.1" (pname As Integer, <Out> params As Integer())
    Public Declare Sub glHint Lib "libGL.so.1" (target As Integer, mode As Integer)
    Public Declare Sub glInitNames Lib "libGL.so.1" ()
    Public Declare Sub glLightfv Lib "libGL.so.1" (light As Integer, pname As Integer, params As Single())
    Public Declare Sub glLineStipple Lib "libGL.so.1" (factor As Integer, pattern As UShort)
    Public Declare Sub glLineWidth Lib "libGL.so.1" (width As Single)
    Public Declare Sub glListBase Lib "libGL.so.1" (base As Integer)
    Public Declare Sub glLoadIdentity Lib "libGL.so.1" ()
    Public Declare Sub glLoadName Lib "libGL.so.1" (name As Integer)
    Public Declare Sub glMaterialf Lib "libGL.so.1" (face As Integer, pname As Integer, param As Single)
    Public Declare Sub glMaterialfv Lib "libGL.so.1" (face As Integer, pname As Integer, params As Single())
    Public Declare Sub glMatrixMode Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glMultMatrixf Lib "libGL.so.1" (m As Single())
    Public Declare Sub glNewList Lib "libGL.so.1" (list As Integer, mode As Integer)
    Public Declare Sub glNormal3f Lib "libGL.so.1" (nx As Single, ny As Single, nz As Single)
    Public Declare Sub glOrtho Lib "libGL.so.1" (left As Double, right As Double, bottom As Double, top As Double, zNear As Double, zFar As Double)
    Public Declare Sub glPixelStorei Lib "libGL.so.1" (pname As Integer, param As Integer)
    Public Declare Sub glPointSize Lib "libGL.so.1" (size As Single)
    Public Declare Sub glPolygonMode Lib "libGL.so.1" (face As Integer, mode As Integer)
    Public Declare Sub glPolygonOffset Lib "libGL.so.1" (factor As Single, units As Single)
    Public Declare Sub glPopAttrib Lib "libGL.so.1" ()
    Public Declare Sub glPopMatrix Lib "libGL.so.1" ()
    Public Declare Sub glPushAttrib Lib "libGL.so.1" (mask As Integer)
    Public Declare Sub glPushMatrix Lib "libGL.so.1" ()
    Public Declare Sub glPushName Lib "libGL.so.1" (name As Integer)
    Public Declare Sub glReadBuffer Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glReadPixels Lib "libGL.so.1" (x As Integer, y As Integer, width As Integer, height As Integer, format As Integer, type As Integer, <Out> pixels As Byte())
    Public Declare Sub glReadPixels Lib "libGL.so.1" (x As Integer, y As Integer, width As Integer, height As Integer, format As Integer, type As Integer, ByRef pixels As Single)
    Public Declare Function glRenderMode Lib "libGL.so.1" (mode As Integer) As Integer
    Public Declare Sub glRotated Lib "libGL.so.1" (angle As Double, x As Double, y As Double, z As Double)
    Public Declare Sub glRotatef Lib "libGL.so.1" (angle As Single, x As Single, y As Single, z As Single)
    Public Declare Sub glScaled Lib "libGL.so.1" (x As Double, y As Double, z As Double)
    Public Declare Sub glScalef Lib "libGL.so.1" (x As Single, y As Single, z As Single)
    Public Declare Sub glShadeModel Lib "libGL.so.1" (mode As Integer)
    Public Declare Sub glStencilFunc Lib "libGL.so.1" (func As Integer, ref As Integer, mask As Integer)
    Public Declare Sub glStencilOp Lib "libGL.so.1" (fail As Integer, zfail As Integer, zpass As Integer)
    Public Declare Sub glTexCoord2d Lib "libGL.so.1" (s As Double, t As Double)
    Public Declare Sub glTexCoord2f Lib "libGL.so.1" (s As Single, t As Single)
    Public Declare Sub glTexEnvf Lib "libGL.so.1" (target As Integer, pname As Integer, param As Single)
    Public Declare Sub glTexEnvi Lib "libGL.so.1" (target As Integer, pname As Integer, param As Integer)
    Public Declare Sub glTexImage2D Lib "libGL.so.1" (target As Integer, level As Integer, internalformat As Integer, width As Integer, height As Integer, border As Integer, format As Integer, type As Integer, pixels As IntPtr)
    Public Declare Sub glTexParameteri Lib "libGL.so.1" (target As Integer, pname As Integer, param As Integer)
    Public Declare Sub glTranslated Lib "libGL.so.1" (x As Double, y As Double, z As Double)
    Public Declare Sub glTranslatef Lib "libGL.so.1" (x As Single, y As Single, z As Single)
    Public Declare Sub glVertex2d Lib "libGL.so.1" (x As Double, y As Double)
    Public Declare Sub glVertex2f Lib "libGL.so.1" (x As Single, y As Single)
    Public Declare Sub glVertex3d Lib "libGL.so.1" (x As Double, y As Double, z As Double)
    Public Declare Sub glVertex3f Lib "libGL.so.1" (x As Single, y As Single, z As Single)
    Public Declare Sub glViewport Lib "libGL.so.1" (x As Integer, y As Integer, width As Integer, height As Integer)

    ' GL keeps these pointers past the call (the select buffer until glRenderMode, the client arrays until the draw), so the arrays stay pinned.
    Private Declare Sub SelectBuffer Lib "libGL.so.1" Alias "glSelectBuffer" (size As Integer, buffer As IntPtr)
    Private Declare Sub VertexPointer Lib "libGL.so.1" Alias "glVertexPointer" (size As Integer, type As Integer, stride As Integer, pointer As IntPtr)
    Private Declare Sub ColorPointer Lib "libGL.so.1" Alias "glColorPointer" (size As Integer, type As Integer, stride As Integer, pointer As IntPtr)
    Private Shared selectPin, vertexPin, colorPin As GCHandle

    Private Shared Function Pin(ByRef h As GCHandle, data As Object) As IntPtr
        If h.IsAllocated Then h.Free()
        h = GCHandle.Alloc(data, GCHandleType.Pinned)
        Return h.AddrOfPinnedObject()
    End Function

    Public Shared Sub glSelectBuffer(size As Integer, buffer As Integer())
        SelectBuffer(size, Pin(selectPin, buffer))
    End Sub

    Public Shared Sub glVertexPointer(size As Integer, type As Integer, stride As Integer, pointer As Array)
        VertexPointer(size, type, stride, Pin(vertexPin, pointer))
    End Sub

    Public Shared Sub glColorPointer(size As Integer, type As Integer, stride As Integer, pointer As Array)
        ColorPointer(size, type, stride, Pin(colorPin, pointer))
    End Sub
End Class
End Namespace
