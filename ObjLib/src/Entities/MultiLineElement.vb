''' <summary>
''' One line of a multiline style: drawn at offset from the multiline's path (left of its direction
''' for a positive offset), in its own colour and line type. A structure, so an element of a style's
''' Elements array can be filled in place after ReDim.
''' </summary>
Public Structure MultiLineElement
    Public offset As Double
    Public Color As AciColor
    Public LineType As CizgiTipi
End Structure
