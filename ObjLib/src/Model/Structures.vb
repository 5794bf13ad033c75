''' <summary>A polyline vertex; Bulge is the DXF bulge (tan of a quarter of the arc's sweep) to the next vertex.</summary>
<Serializable()>
Public Structure PolylineVertex
    Public Location As Vector
    Public StartWidth As Double
    Public EndWidth As Double
    Public Bulge As Double
    Public Selected As Boolean
End Structure

''' <summary>One triangle of a fill: P1 to P3 index the points of the regions P1_Obj to P3_Obj (child region when *_child_Obj is not 0).</summary>
<Serializable()>
Public Structure TriangleEski
    Public P1 As Integer
    Public P2 As Integer
    Public P3 As Integer
    Public P1_Obj As Integer
    Public P2_Obj As Integer
    Public P3_Obj As Integer
    Public P1_child_Obj As Integer
    Public P2_child_Obj As Integer
    Public P3_child_Obj As Integer
End Structure

''' <summary>One ring of a filled outline and its texture coordinates.</summary>
<Serializable()>
Public Structure ContourStruc
    Public Points() As PolylineVertex
    Public TextCoordinate() As Vector
End Structure

''' <summary>A named face group of a solid.</summary>
<Serializable()>
Public Structure ObjGroupStr
    Public Name As String
    Public visible As Boolean
End Structure

''' <summary>An attribute value carried by a block insert or entity, keyed by Name.</summary>
<Serializable()>
Public Structure AttributeStructureShort
    Public Name As String
    Public DefaultValue As String
    Public InsertPt As Vector
    Public Type As Integer
    Public TypeValue As Type
End Structure

''' <summary>Bounds of a kd-tree cell; no member is read yet.</summary>
Public Class kdCubeVert
End Class

''' <summary>Cone-twist limits of a motor constraint; no member is read yet.</summary>
Public Class ConeTwistLmitType
End Class

''' <summary>Conductor kind of a transmission profile; no member is read yet.</summary>
Public Class IletkenType
End Class

''' <summary>One undo/redo record.</summary>
Public Class EventItem
    Public No As Integer
    Public index As Integer
    Public EventType As UndoRedoEvent
    Public ObjeType As Integer
    Public ObjeLayer As String
    Public ObjeID As Object
    Public GripNo As Integer
    Public DegisenObje As Object
    Public DegisenObje2 As Object
    Public Angle As Double
    Public Angle2 As Double
    Public RefPt As Vector
    Public RefPt2 As Vector
End Class

''' <summary>A point of a transmission line profile: its drawn coordinate and, for a pole station, its station number (0 for other points).</summary>
Public Structure KotPtStructure
    Public Gercek_Coord As Vector
    Public SomeNo As Integer
End Structure
