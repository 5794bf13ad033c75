Partial Public Class DimentionLinear
    ''' <summary>The helpers DimentionLinear calls through the name MainForm.</summary>
    Private NotInheritable Class MainForm
        ''' <summary>
        ''' Hands the entity straight to A.H.AddObjToCollection.
        ''' </summary>
        Public Shared Sub AddEntityToModelSpace(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        ''' <summary>
        ''' Axis and angle reach A.H.GetRotatedVector unchanged; despite the name, no plane is fixed
        ''' here.
        ''' </summary>
        Public Shared Function Rotation2D(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        ''' <summary>
        ''' Entity, layer and weight go together to A.H.updateLinewieghtALL.
        ''' </summary>
        Public Shared Sub SetLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
            A.H.updateLinewieghtALL(ent, layer1, lw)
        End Sub
    End Class
End Class
