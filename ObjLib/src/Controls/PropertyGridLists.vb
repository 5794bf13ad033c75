' Property grid lists: each converter offers the names the property can take, from the active document or Class1.
''' <summary>The names of the active document's dimension styles.</summary>
Public Class UITypeEditor_DimStyles
    Inherits ListeConverter
    ''' <summary>
    ''' Keys come in the dictionary's order. With no document the list is empty, and because the
    ''' values are exclusive the drop-down then offers nothing to pick.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each ad As String In ActiveDoc1.DimentionStyles.Keys
                l.Add(ad)
            Next
        End If
        Return l
    End Function
End Class

''' <summary>The names of the active document's text styles.</summary>
Public Class UITypeEditor_TextStyles
    Inherits ListeConverter
    ''' <summary>
    ''' Read again each time the grid asks, so a style added since the last call is listed.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each ad As String In ActiveDoc1.TextStyles.Keys
                l.Add(ad)
            Next
        End If
        Return l
    End Function
End Class

''' <summary>The names of the active document's blocks.</summary>
Public Class UITypeEditor_BlockList
    Inherits ListeConverter
    ''' <summary>
    ''' Lists the names in BlokCollection order; two blocks with the same name would both appear.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each b As Block In ActiveDoc1.BlokCollection
                l.Add(b.Name)
            Next
        End If
        Return l
    End Function
End Class

''' <summary>The loaded hatch pattern names.</summary>
Public Class HatchPatternNameConverter
    Inherits ListeConverter
    ''' <summary>
    ''' Read from the loaded patterns, not the document, so the list is filled even with no document
    ''' open.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each p As HatcDefinitionStructure In HatchPatternsCollection
            l.Add(p.PatternName)
        Next
        Return l
    End Function
End Class

''' <summary>The material names (SurfacesMats).</summary>
Public Class MatTypeConverter
    Inherits ListeConverter
    ''' <summary>
    ''' Like the patterns, the materials do not depend on the active document.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each s As Surface In SurfacesMats
            l.Add(s.Name)
        Next
        Return l
    End Function
End Class

''' <summary>The names of the installed images.</summary>
Public Class CizimImageList
    Inherits ListeConverter
    ''' <summary>
    ''' Lists every installed image's name, in the collection's order.
    ''' </summary>
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each im As InstalledImageStructure In InstalledImages
            l.Add(im.imageName)
        Next
        Return l
    End Function
End Class

''' <summary>A string property the grid edits by choosing one of the names Adlar gives.</summary>
Public MustInherit Class ListeConverter
    Inherits System.ComponentModel.StringConverter
    ''' <summary>
    ''' Each subclass gives its names here; GetStandardValues calls it afresh every time.
    ''' </summary>
    Protected MustOverride Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' True makes the grid offer a drop-down of the names.
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' True means the names are the only valid values, so the grid shows a list rather than
        ' free text.
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
        ' The names are copied into an ArrayList because StandardValuesCollection needs a
        ' collection, not just an IEnumerable.
        Return New StandardValuesCollection(New ArrayList(Adlar(context).Cast(Of Object)().ToArray()))
    End Function
End Class

''' <summary>The vertex numbers of the polyline being edited, 1 to its number of points.</summary>
Public Class UITypeEditor_PolyLineVertex
    Inherits System.ComponentModel.Int32Converter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
        Dim l As New ArrayList
        ' A missing context, or an instance that is not a polyline, gives an empty list.
        Dim pl As PolyLineObj = If(context Is Nothing, Nothing, TryCast(context.Instance, PolyLineObj))
        If pl IsNot Nothing AndAlso pl.Points IsNot Nothing Then
            ' Vertex numbers start at 1: four points give 1, 2, 3 and 4.
            For i As Integer = 1 To pl.Points.Length
                l.Add(i)
            Next
        End If
        Return New StandardValuesCollection(l)
    End Function
End Class
