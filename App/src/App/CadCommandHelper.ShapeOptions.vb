Namespace App
    Partial Module CadCommandHelper
        ''' <summary>Polyline width entry in progress.</summary>
        Public IsWidthActive As Boolean
        ''' <summary>Rectangle with filleted corners, and the fillet radius (0 for square corners).</summary>
        Public UseRoundedCorners As Boolean
        Public RoundCorners As Double
    End Module
End Namespace
