Imports WeifenLuo.WinFormsUI.Docking
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL
Imports routines

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
