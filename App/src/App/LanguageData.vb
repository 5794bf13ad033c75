Imports App.Resources

Namespace App
    ''' <summary>Names and state words of the command start (CadCommandHelper.StartCommand): the idle and trim states,
    ''' the value box's first field, the history prefixes and the command words (the command-line words of StringTable).</summary>
    Public NotInheritable Class LanguageData
        Public Const enterPointofCommandName As String = ""
        ''' <summary>
        ''' Const values are copied into each caller at compile time, so code in another assembly
        ''' keeps the old value until it is rebuilt.
        ''' </summary>
        Public Const ComplateCurve As String = "stateCurveComplete"
        Public Const TrimCurve As String = "stateTrimSelect"
        Public Const TextPosionZero As String = "0"
        Public Const Command As String = "Command: "
        Public Const PolyLineAlt As String = "Polyline: "
        ''' <summary>
        ''' Unlike the command words below, this word is fixed here and is not read from
        ''' StringTable.
        ''' </summary>
        Public Const Vektor As String = "VECTOR"
        ''' <summary>
        ''' Each Shared ReadOnly property below is set only once, when LanguageData's shared members
        ''' are first initialized. A later change in what StringTable returns is therefore not seen
        ''' here.
        ''' </summary>
        Public Shared ReadOnly Property Line As String = StringTable.GetString150
        Public Shared ReadOnly Property LineAlt As String = StringTable.GetString151
        Public Shared ReadOnly Property LineLisp As String = StringTable.GetString152
        Public Shared ReadOnly Property PolylineCommand As String = StringTable.GetString167
        Public Shared ReadOnly Property Circle As String = StringTable.GetString240
        Public Shared ReadOnly Property Arc As String = StringTable.GetString126
        Public Shared ReadOnly Property Splie As String = StringTable.GetString213
        Public Shared ReadOnly Property Ellipse As String = StringTable.GetString161
        Public Shared ReadOnly Property Point As String = StringTable.GetString249
        Public Shared ReadOnly Property Rectangle As String = StringTable.GetString156
        Public Shared ReadOnly Property Polygon As String = StringTable.GetString158
        Public Shared ReadOnly Property Hatch As String = StringTable.GetString205
    End Class
End Namespace
