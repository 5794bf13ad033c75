Namespace App
    ''' <summary>An edge picked for a solid edit.</summary>
    Public Structure SelectEdgeStr
    End Structure
End Namespace
