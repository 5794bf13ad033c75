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

''' <summary>Registration, line weight and grip helpers under the names the entity files call them by (module A.H does the work).</summary>
Public Module EntityBookkeeping
    ''' <summary>Registers a new entity with its layer (A.H.AddObjToCollection).</summary>
    Public Sub AddEntity(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Sub wrlddn(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    ''' <summary>Screen line width of ent from its weight, ByLayer taking the layer's (A.H.updateLinewieghtALL).</summary>
    Public Sub getLineWeigtByLayer(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    Public Sub Ltypemakepolyline(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    ''' <summary>An installation block has one grip, its insertion point.</summary>
    Public Sub SetGripPoints(ByVal ins As BlockInsert)
        If ins.GripPoints Is Nothing OrElse ins.GripPoints.Length = 0 Then ReDim ins.GripPoints(0)
        ins.GripPoints(0) = ins.Origin
    End Sub
    ''' <summary>Grips again after the box changed (SetGripPoints).</summary>
    Public Sub DrawGripPoints(ByVal ins As BlockInsert)
        SetGripPoints(ins)
    End Sub
    Public Sub BBGuncelle(ByVal ent As Entity)
        ent.BBoxupdate()
    End Sub
    ''' <summary>RealBoundingPts from the bounding box just computed, relative to the insertion point.</summary>
    Public Sub BBTanimla(ByVal ins As BlockInsert)
        Dim b As RectangleF = ins.BOundingBox
        ins.RealBoundingPts(0) = New Vector(b.Left, b.Top, 0) - ins.Origin
        ins.RealBoundingPts(1) = New Vector(b.Right, b.Top, 0) - ins.Origin
        ins.RealBoundingPts(2) = New Vector(b.Right, b.Bottom, 0) - ins.Origin
        ins.RealBoundingPts(3) = New Vector(b.Left, b.Bottom, 0) - ins.Origin
    End Sub
    ''' <summary>Gives the insert one attribute per attribute text of its block, holding the definition's default
    ''' as its value (the text where the drawing holds no definition of that name).</summary>
    Public Sub UpdateAttributs(ByVal ins As BlockInsert)
        If ins.blok1 Is Nothing Then Exit Sub
        ins.Attributes = Nothing
        For Each p As IntPtr In ins.blok1.Objects
            Dim t As TextObj = TryCast(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, TextObj)
            If t Is Nothing OrElse String.IsNullOrEmpty(t.AttributeName) Then Continue For
            Dim att As New AttributeStructureShort
            att.Name = t.AttributeName
            att.DefaultValue = If(ActiveDoc1.GetAttribute().Contains(t.AttributeName), ActiveDoc1.GetAttribute()(t.AttributeName).DefaultValue, t.textStr)
            att.InsertPt = t.Origin
            ins.AddAttribute(att)
        Next
    End Sub
End Module

''' <summary>The same registration and line weight helpers as the other entity files reach them.</summary>
Public NotInheritable Class drawOrderArr
    Public Shared Sub newEntityAddUpdate(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
End Class
Public NotInheritable Class EntityRegistry
    Public Shared Sub Register(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
End Class
Public NotInheritable Class LayerTools
    Public Shared Sub AddObjecttoLayerNEW(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Sub UpdateLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
End Class
Public NotInheritable Class intersectionFunctions
    ''' <summary>Direction angle of v2 measured from v1, in degrees 0 to 360 (Class1.GetAngle).</summary>
    Public Shared Function Angle(ByVal v1 As Vector, ByVal v2 As Vector) As Double
        Return Class1.GetAngle(v1, v2)
    End Function
End Class
Public NotInheritable Class Functions
    ''' <summary>v turned by angle radians about axis (A.H.GetRotatedVector).</summary>
    Public Shared Function RotatebyZ(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
End Class
