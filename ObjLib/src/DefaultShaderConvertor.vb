''' <summary>
''' Gives a property grid a drop-down of material names, taken from the Name of each item in
''' ObjLib.Class1.SurfacesMats and rebuilt on every GetStandardValues call. Because
''' GetStandardValuesExclusive returns False, a user may also type a name that is not in the list.
''' </summary>
Class DefaultShaderConvertor
    Inherits System.ComponentModel.TypeConverter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim names As New Collection
        Dim Name As String
        For Each item In ObjLib.Class1.SurfacesMats
            Name = item.Name
            names.Add(Name)
        Next
        Return (New System.ComponentModel.TypeConverter.StandardValuesCollection(names))

    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class
