' Compiles an OpenGL display list that redraws every selected entity in its own flat color, so a
' color read back from a picked pixel can identify the entity. A helper keeps the nearest
' candidate point that also passes a direction check.
Imports ObjLib.Vector
Imports ObjLib.Matrix
Imports ObjLib
Imports System.Windows.Forms

Namespace App
Module SelectionPicker

    Dim agg As New Line()
    Private Function TryNearerPoint(ByVal point As Vector, ByVal direction As Vector, ByRef minDistance As Double,
                       ByRef nearestPoint As Vector, ByVal candidate As Vector) _
                            As Boolean
        ' A candidate replaces the current best only if it is strictly closer. The ByRef minimum
        ' and point are updated in place, and True reports the replacement.
        Dim distance As Double = (point - candidate).Lenght
        If distance < minDistance Then
            Dim dir As Vector = (agg.StartPt - candidate).norm
            If dir.dot_product(dir, direction) < 0.0001 Then
                minDistance = distance
                nearestPoint = candidate
                Return True
            End If
        End If
        Return False
    End Function
    Public Sub BuildSelectionPickList()
#Region "veriler gl penceresine gönderilir"
        Try
            Dim ad As Integer
            ' The old list is deleted first so each call rebuilds it from the current selection.
            Tao.OpenGl.Gl.glDeleteLists(RibbonSetup.ErrorCodeEmpty, 1)
            Tao.OpenGl.Gl.glNewList(RibbonSetup.ErrorCodeEmpty, Tao.OpenGl.Gl.GL_COMPILE)
            ObjLib.GeometryHelpers.ColorDrawing = True

            ad = 0
            ''nesne gönderilir
            For Each pt In RibbonSetup.MainForm.activePage.SecilenCizgiler
                ''ad 1 artırılıyor
                ad += 1
                Dim gch As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(pt)
                Dim cz As ObjLib.Entity = gch.Target
                Tao.OpenGl.Gl.glLineWidth(1)
                ' Example: ad=1 gives 1000001 (0x0F4241), which becomes red 65, green 66, blue 15.
                Dim sonSayac As Integer = 1000000 + ad
                Dim red As Byte = sonSayac And 255
                Dim green As Byte = (sonSayac And 65280) >> 8
                Dim blue As Byte = (sonSayac And 16711680) >> 16
                Tao.OpenGl.Gl.glColor3f(red / 255.0, green / 255.0, blue / 255.0)
                cz.Move(0, 0, 0)
            Next

            Tao.OpenGl.Gl.glEndList()
            ObjLib.GeometryHelpers.ColorDrawing = False
        Catch ex As Exception
            ' Closing the list and clearing the flag here keeps GL out of compile mode after a
            ' failure.
            Tao.OpenGl.Gl.glEndList()
            ObjLib.GeometryHelpers.ColorDrawing = False
            MessageBox.Show(ex.Message)
        End Try
#End Region

    End Sub


End Module
End Namespace
