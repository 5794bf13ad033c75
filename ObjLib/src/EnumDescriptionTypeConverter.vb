' Lets an enum's Description attribute texts stand in for its member names wherever values are
' shown or typed as strings. ConvertTo turns members into descriptions, and ConvertFrom maps a
' description or member name back to the member. The shared helpers do the reflection lookups and
' can be called without a converter instance.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization

Public Class EnumDescriptionTypeConverter
    Inherits EnumConverter
    Public Sub New(ByVal type As Type)
        MyBase.New(type)
    End Sub
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        ' Accepts strings itself and defers every other source type to the converter that
        ' TypeDescriptor returns for System.Enum.
        Return sourceType Is GetType(String) OrElse TypeDescriptor.GetConverter(GetType([Enum])).CanConvertFrom(context, sourceType)
    End Function
    ''' <summary>
    ''' When nothing matches, GetEnumValue returns the input string, so the caller can receive a
    ''' String instead of an enum. Any enum value is passed back unchanged, whatever its type.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Return GetEnumValue(MyBase.EnumType, DirectCast(value, String))
        End If
        If TypeOf value Is [Enum] Then
            Return value
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If TypeOf value Is [Enum] AndAlso destinationType Is GetType(String) Then
            Return GetEnumDescription(DirectCast(value, [Enum]))
        End If
        If TypeOf value Is String AndAlso destinationType Is GetType(String) Then
            Return GetEnumDescription(MyBase.EnumType, DirectCast(value, String))
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
    ''' <summary>
    ''' For an undefined value such as 99, ToString gives "99" and no field has that name. The
    ''' resulting exception is swallowed, and the msg_unknownerror text is returned instead.
    ''' </summary>
    Public Shared Function GetEnumDescription(ByVal value As [Enum]) As String
        Try
            Dim attributes As DescriptionAttribute() = CType(value.GetType().GetField(value.ToString()).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            Return If(attributes.Length > 0, attributes(0).Description, value.ToString())
        Catch ex As Exception
        End Try
        Return Language.Texts.msg_unknownerror()

    End Function
    ''' <summary>
    ''' No exception handling here, so an unknown name throws to the caller.
    ''' </summary>
    Public Shared Function GetEnumDescription(ByVal value As Type, ByVal name As String) As String
        Dim attributes As DescriptionAttribute() = CType(value.GetField(name).GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
        Return If(attributes.Length > 0, attributes(0).Description, name)
    End Function
    ''' <summary>
    ''' Returns the first public field whose description or name equals the text, checking the
    ''' description first on each field. With no match, the original string is returned unchanged.
    ''' </summary>
    Public Shared Function GetEnumValue(ByVal value As Type, ByVal description As String) As Object
        Dim fields() As System.Reflection.FieldInfo = value.GetFields()
        For Each item As System.Reflection.FieldInfo In fields
            Dim attributes As DescriptionAttribute() = CType(item.GetCustomAttributes(GetType(DescriptionAttribute), False), DescriptionAttribute())
            If attributes.Length > 0 AndAlso attributes(0).Description = description Then
                Return item.GetValue(item.Name)
            End If
            If item.Name = description Then
                Return item.GetValue(item.Name)
            End If

        Next
        Return description
    End Function
End Class
