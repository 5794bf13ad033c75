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
    ''' <summary>The same objects given again leave the grid as it is and raise no SelectedObjectsChanged, as .NET's grid
    ''' does; Mono's raises it on every assignment, and the palette's handlers (PropForm) give the selection again from it.</summary>
    Public Shadows Property SelectedObjects As Object()
        Get
            Return MyBase.SelectedObjects
        End Get
        Set(ByVal value As Object())
            Dim now As Object() = MyBase.SelectedObjects
            If value IsNot Nothing AndAlso now IsNot Nothing AndAlso value.Length = now.Length AndAlso Enumerable.Range(0, value.Length).All(Function(i) value(i) Is now(i)) Then Exit Property
            MyBase.SelectedObjects = value
        End Set
    End Property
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
