Imports System.ComponentModel

''' <summary>One named value the property grid shows as a property of a CustomClass.</summary>
Public Class CustomProperty
    ''' <summary>
    ''' The descriptor passes this to its base as the property's name, so the grid lists and sorts
    ''' the entry under it.
    ''' </summary>
    Public Property Name As String
    ''' <summary>
    ''' Read and written directly by the descriptor's GetValue and SetValue; its runtime type also
    ''' decides the type the grid edits.
    ''' </summary>
    Public Property Value As Object
    Public Property [ReadOnly] As Boolean
    ''' <summary>
    ''' False keeps the entry out of GetProperties, so the grid never shows it, though it stays in
    ''' the list.
    ''' </summary>
    Public Property Visible As Boolean = True

    Public Sub New(ByVal name As String, ByVal value As Object, ByVal [readOnly] As Boolean, ByVal visible As Boolean)
        Me.Name = name
        Me.Value = value
        Me.ReadOnly = [readOnly]
        Me.Visible = visible
    End Sub
End Class

''' <summary>A list of CustomProperty that the property grid shows as properties of one object (BlockInsert.Attribute).</summary>
Public Class CustomClass
    Inherits List(Of CustomProperty)
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' One descriptor per visible entry, in list order; the attributes passed in are given to each
    ''' descriptor as its own, not used to filter, and an empty list gives an empty collection.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim liste As New List(Of PropertyDescriptor)
        For Each p As CustomProperty In Me
            If p.Visible Then liste.Add(New CustomPropertyDescriptor(p, attributes))
        Next
        Return New PropertyDescriptorCollection(liste.ToArray())
    End Function
    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(New Attribute() {})
    End Function
    ''' <summary>
    ''' Passing True makes TypeDescriptor read this class's own metadata instead of calling back
    ''' into this descriptor, which would recurse.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function
    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function
    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function
    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function
    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function
    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        ' Nothing means no property starts selected in the grid.
        Return Nothing
    End Function
    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function
    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function
    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function
    ''' <summary>
    ''' This is the component the grid hands to GetValue and SetValue, though the descriptor ignores
    ''' it and uses its own CustomProperty.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function

    ''' <summary>
    ''' Empty text in place of the list's inherited type name wherever the object itself is shown as
    ''' text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function
End Class

''' <summary>Describes a CustomProperty to the property grid: its name, its value's type and whether it can be changed.</summary>
Public Class CustomPropertyDescriptor
    Inherits PropertyDescriptor
    ''' <summary>
    ''' Holds the entry itself, so grid edits land in the same object that sits in the CustomClass
    ''' list.
    ''' </summary>
    Private ReadOnly Ozellik As CustomProperty

    Public Sub New(ByVal ozellik As CustomProperty, ByVal attrs() As Attribute)
        MyBase.New(ozellik.Name, attrs)
        Me.Ozellik = ozellik
    End Sub

    Public Overrides ReadOnly Property ComponentType As Type
        Get
            Return GetType(CustomClass)
        End Get
    End Property
    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            Return Ozellik.ReadOnly
        End Get
    End Property
    ''' <summary>
    ''' Follows the current value: 2.5 gives Double and "abc" gives String; a Nothing value is
    ''' treated as String, so it can still be edited as text.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyType As Type
        Get
            Return If(Ozellik.Value Is Nothing, GetType(String), Ozellik.Value.GetType())
        End Get
    End Property
    ''' <summary>
    ''' With CanResetValue False and ResetValue empty, the grid offers no reset.
    ''' </summary>
    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function
    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return Ozellik.Value
    End Function
    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub
    ''' <summary>
    ''' Stores the value as given with no conversion, so a later PropertyType reports the new
    ''' value's type.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        Ozellik.Value = value
    End Sub
    ''' <summary>
    ''' False means the grid never shows the value in bold as changed from a default.
    ''' </summary>
    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class
