''' <summary>Members of PropForm (PropForm.vb) that the App uses.</summary>
Partial Public Class PropForm
    ''' <summary>The attribute view the grid shows instead of entities (showEngelProp); Nothing while it shows entities.</summary>
    Public CustomObject_selected As CustomClass

    ''' <summary>Shows an obstacle polyline in the grid: its kind (engelTuru, the name of its layer kind) and its attributes.</summary>
    Public Sub showEngelProp(ByVal engel As PolyLineObj, ByVal engelTuru As String)
        Dim c As New CustomClass
        c.Add(New CustomProperty("Engel", engelTuru, True, True))
        If engel.Attributes IsNot Nothing Then
            For Each a As AttributeStructureShort In engel.Attributes.Values
                c.Add(New CustomProperty(a.Name, a.DefaultValue, False, True))
            Next
        End If
        CustomObject_selected = c
        selectedObject = c
    End Sub
End Class
