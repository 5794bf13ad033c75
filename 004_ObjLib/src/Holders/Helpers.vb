''' <summary>The entity helpers of module A.H under the names other entity files call them by.</summary>
Public Class Helpers
    Public Shared Sub AddEntity(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Function AngleOf(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Shared Function RotateVector(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Shared Sub SetLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    Public NotInheritable Class EntityTools
        Public Shared Sub NotifyEntityAdded(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        Public Shared Function RotateAroundAxis(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        Public Shared Sub ApplyLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
            A.H.updateLinewieghtALL(ent, layer1, lw)
        End Sub
    End Class
End Class

''' <summary>The same helpers as Hatch and the dimension files reach them through CadTools.</summary>
Public NotInheritable Class CadTools
    Public Class Helpers
        Inherits Global.ObjLib.Helpers
    End Class
    Public Shared Sub DrawingEntityAdds(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Function GetAngle(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Shared Function GetvectorRotation(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Shared Sub LineWeightBasildimi(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    ''' <summary>Where the infinite line through p1 and p2 meets the circle or arc (Class1.intersection_line_circle).</summary>
    Public Shared Function KenarKesisimi(ByVal p1 As Vector, ByVal p2 As Vector, ByVal circle1 As Object, ByRef out1 As Vector, ByRef out2 As Vector) As Boolean
        Return Class1.intersection_line_circle(p1, p2, circle1, out1, out2)
    End Function
End Class

''' <summary>The same helpers under the names the entity classes call unqualified.</summary>
Public Module EntityGeometry
    Public Function acilaracı(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function angbetween2Vec(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function RadtoDegree(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function rotateVector(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Function RotatePoint(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Function doRotation(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Sub LayerLineWeightUpdate(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
End Module
