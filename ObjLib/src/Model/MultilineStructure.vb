''' <summary>A multiline style: its elements are the parallel lines at their offsets.</summary>
Public Class MultilineStructure
    Public Name As String
    Public id As Integer
    Public handle As String
    Public Scale As Double
    Public Justification As Integer
    Public Caps_Line_Start, Caps_Line_End, Caps_Arc_Start, Caps_Arc_End, DisplayJoints As Boolean
    Public Elements() As MultiLineElement
End Class
