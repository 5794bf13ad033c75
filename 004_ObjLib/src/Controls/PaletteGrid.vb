Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' The properties palette's grid (PropForm.formPropGrid). The designer sets four colours that .NET 4.7.2 added to
''' PropertyGrid; Mono's PropertyGrid has no such members, and a call to one stops the palette from being built. They
''' are set here by name, where the running framework has them.
''' </summary>
Public Class PaletteGrid
    Inherits PropertyGrid
    Private Sub SetColor(ByVal name As String, ByVal value As Color)
        Dim p As Reflection.PropertyInfo = GetType(PropertyGrid).GetProperty(name, GetType(Color))
        If p IsNot Nothing Then p.SetValue(Me, value, Nothing)
    End Sub
    Public Shadows WriteOnly Property CategorySplitterColor As Color
        Set(ByVal value As Color)
            SetColor("CategorySplitterColor", value)
        End Set
    End Property
    Public Shadows WriteOnly Property CommandsBorderColor As Color
        Set(ByVal value As Color)
            SetColor("CommandsBorderColor", value)
        End Set
    End Property
    Public Shadows WriteOnly Property DisabledItemForeColor As Color
        Set(ByVal value As Color)
            SetColor("DisabledItemForeColor", value)
        End Set
    End Property
    Public Shadows WriteOnly Property ViewBorderColor As Color
        Set(ByVal value As Color)
            SetColor("ViewBorderColor", value)
        End Set
    End Property
End Class
