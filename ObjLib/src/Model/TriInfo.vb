''' <summary>The triangle a ray hit: its solid, the three vertex indices, and the tangent axes rotx and roty of its surface.</summary>
Public Structure TriInfo
    Public Obje As ObjeYeni
    Public p1 As Integer
    Public p2 As Integer
    Public p3 As Integer
    Public rotx As Vector
    Public roty As Vector
End Structure
