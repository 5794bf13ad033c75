''' <summary>A block attribute definition (DXF ATTDEF); block inserts carry their values as AttributeStructureShort.</summary>
Public Class AttributeStructure
    Public Type As Integer
    Public TypeValue As Type
    Public Name As String
    Public DefaultValue As String
    Public Promt As String
    Public InsertPt As Vector
    Public TextStyle As TextStylesInfo
    Public TextJustification As Integer
    Public TextHeight As Double
    Public TextRotation As Double
    Public Invisible As Boolean
    Public Verify As Boolean
    Public Lock As Boolean
    Public Constant As Boolean
    Public ID As Integer
End Class
