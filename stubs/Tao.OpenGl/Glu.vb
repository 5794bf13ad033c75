' Stands in for Tao.OpenGl.Glu (Tao Framework): the GLU calls the parts use, imported from libGLU.so.1.
Imports System.Runtime.InteropServices

Namespace Tao.OpenGl
Public NotInheritable Class Glu
    Public Const GLU_SMOOTH As Integer = 100000, GLU_FILL As Integer = 100012

    ''' <summary>A GLU quadric object (the pointer gluNewQuadric returns).</summary>
    Public Class GLUquadric
        Friend ReadOnly Handle As IntPtr
        Friend Sub New(h As IntPtr)
            Handle = h
        End Sub
    End Class

    Public Declare Sub gluLookAt Lib "libGLU.so.1" (eyeX As Double, eyeY As Double, eyeZ As Double, centerX As Double, centerY As Double, centerZ As Double, upX As Double, upY As Double, upZ As Double)
    Public Declare Sub gluPerspective Lib "libGLU.so.1" (fovy As Double, aspect As Double, zNear As Double, zFar As Double)
    Public Declare Sub gluPickMatrix Lib "libGLU.so.1" (x As Double, y As Double, width As Double, height As Double, viewport As Integer())
    Public Declare Function gluProject Lib "libGLU.so.1" (objX As Double, objY As Double, objZ As Double, model As Double(), proj As Double(), view As Integer(), ByRef winX As Double, ByRef winY As Double, ByRef winZ As Double) As Integer
    Public Declare Function gluUnProject Lib "libGLU.so.1" (winX As Double, winY As Double, winZ As Double, model As Double(), proj As Double(), view As Integer(), ByRef objX As Double, ByRef objY As Double, ByRef objZ As Double) As Integer
    Private Declare Function NewQuadric Lib "libGLU.so.1" Alias "gluNewQuadric" () As IntPtr
    Private Declare Sub Cylinder Lib "libGLU.so.1" Alias "gluCylinder" (q As IntPtr, base As Double, top As Double, height As Double, slices As Integer, stacks As Integer)
    Private Declare Sub Disk Lib "libGLU.so.1" Alias "gluDisk" (q As IntPtr, inner As Double, outer As Double, slices As Integer, loops As Integer)
    Private Declare Sub Sphere Lib "libGLU.so.1" Alias "gluSphere" (q As IntPtr, radius As Double, slices As Integer, stacks As Integer)
    Private Declare Sub QuadricDrawStyle Lib "libGLU.so.1" Alias "gluQuadricDrawStyle" (q As IntPtr, drawStyle As Integer)
    Private Declare Sub QuadricNormals Lib "libGLU.so.1" Alias "gluQuadricNormals" (q As IntPtr, normal As Integer)

    Public Shared Function gluNewQuadric() As GLUquadric
        Return New GLUquadric(NewQuadric())
    End Function
    Public Shared Sub gluCylinder(q As GLUquadric, base As Double, top As Double, height As Double, slices As Integer, stacks As Integer)
        Cylinder(q.Handle, base, top, height, slices, stacks)
    End Sub
    Public Shared Sub gluDisk(q As GLUquadric, inner As Double, outer As Double, slices As Integer, loops As Integer)
        Disk(q.Handle, inner, outer, slices, loops)
    End Sub
    Public Shared Sub gluSphere(q As GLUquadric, radius As Double, slices As Integer, stacks As Integer)
        Sphere(q.Handle, radius, slices, stacks)
    End Sub
    Public Shared Sub gluQuadricDrawStyle(q As GLUquadric, drawStyle As Integer)
        QuadricDrawStyle(q.Handle, drawStyle)
    End Sub
    Public Shared Sub gluQuadricNormals(q As GLUquadric, normal As Integer)
        QuadricNormals(q.Handle, normal)
    End Sub
End Class
End Namespace
