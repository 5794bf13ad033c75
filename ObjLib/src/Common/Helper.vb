Namespace Common
    ''' <summary>Helpers Images reaches as Common.Helper: registration, rotation, angle and the shared dash state of Entity.</summary>
    Public NotInheritable Class Helper
        Public Shared Sub AddInstance(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        Public Shared Function RotateAroundAxis(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        ''' <summary>Direction angle of v2 measured from v1, in degrees 0 to 360 (Class1.GetAngle).</summary>
        Public Shared Function AngleBetween(ByVal v1 As Vector, ByVal v2 As Vector) As Double
            Return Class1.GetAngle(v1, v2)
        End Function
        ''' <summary>1-based line type element the dash pattern is at (Entity.bwk).</summary>
        Public Shared Property kesikliCizgipattern As Integer
            Get
                Return Entity.bwk
            End Get
            Set(ByVal value As Integer)
                Entity.bwk = value
            End Set
        End Property
        ''' <summary>Length of that element already drawn (Entity.bwl).</summary>
        Public Shared Property kesikliCizgipatCount As Double
            Get
                Return Entity.bwl
            End Get
            Set(ByVal value As Double)
                Entity.bwl = value
            End Set
        End Property
    End Class
End Namespace
