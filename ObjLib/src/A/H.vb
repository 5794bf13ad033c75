Imports System.Runtime.InteropServices

Namespace Global.A
    ''' <summary>
    ''' Geometry and bookkeeping the entity classes share: rotation about an axis, the angle of a direction,
    ''' registering a new entity with its layer and the screen width of its line weight.
    ''' </summary>
    Public Module H

        ''' <summary>v turned by angle radians about axis (through the origin), right-handed.</summary>
        Public Function GetRotatedVector(ByVal v As ObjLib.Vector, ByVal axis As ObjLib.Vector, ByVal angle As Double) As ObjLib.Vector
            Dim k As ObjLib.Vector = axis.norm
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle)
            Dim kxv As ObjLib.Vector = ObjLib.Vector.crossProduct(k, v)
            Dim kv As Double = ObjLib.Vector.dot_product(k, v) * (1 - c)
            Return New ObjLib.Vector(v.X * c + kxv.X * s + k.X * kv, v.Y * c + kxv.Y * s + k.Y * kv, v.Z * c + kxv.Z * s + k.Z * kv)
        End Function
        Public Function Rotate3Dpoint(ByVal v As ObjLib.Vector, ByVal axis As ObjLib.Vector, ByVal angle As Double) As ObjLib.Vector
            Return GetRotatedVector(v, axis, angle)
        End Function
        Public Function Rotate_vector3D(ByVal v As ObjLib.Vector, ByVal axis As ObjLib.Vector, ByVal angle As Double) As ObjLib.Vector
            Return GetRotatedVector(v, axis, angle)
        End Function
        Public Function A(ByVal v As ObjLib.Vector, ByVal axis As ObjLib.Vector, ByVal angle As Double) As ObjLib.Vector
            Return GetRotatedVector(v, axis, angle)
        End Function

        ''' <summary>Angle from p1 to p2 in degrees, 0 to 360 (Class1.GetAngle).</summary>
        Public Function GetAngle(ByVal p1 As ObjLib.Vector, ByVal p2 As ObjLib.Vector) As Double
            Return ObjLib.Class1.GetAngle(p1, p2)
        End Function
        Public Function AcadeAngle(ByVal p1 As ObjLib.Vector, ByVal p2 As ObjLib.Vector) As Double
            Return ObjLib.Class1.GetAngle(p1, p2)
        End Function
        Public Function A(ByVal p1 As ObjLib.Vector, ByVal p2 As ObjLib.Vector) As Double
            Return ObjLib.Class1.GetAngle(p1, p2)
        End Function

        ''' <summary>
        ''' Registers a newly built entity: a GCHandle gives it its Handle, and an entity with a display list (ID not 0) is
        ''' added to its layer's entity list. Entities of a block definition have ID 0 and are kept by their block.
        ''' </summary>
        Public Sub AddObjToCollection(ByVal ent As ObjLib.Entity)
            If ent.Handle = IntPtr.Zero Then ent.Handle = GCHandle.ToIntPtr(GCHandle.Alloc(ent))
            If ent.ID <> 0 AndAlso ent._Layer IsNot Nothing Then ent._Layer.CollectionEntities.Add(ent.Handle)
        End Sub
        Public Sub AddEntitytoLayer(ByVal ent As ObjLib.Entity)
            AddObjToCollection(ent)
        End Sub
        Public Sub A(ByVal ent As ObjLib.Entity)
            AddObjToCollection(ent)
        End Sub
        Public Sub çizgiClasstanobjeolusturmazamanı(ByVal ent As ObjLib.Entity)
            AddObjToCollection(ent)
        End Sub
        Public ReadOnly EntityCollection As New EntityRegistry
        Public NotInheritable Class EntityRegistry
            Public Sub Add(ByVal ent As ObjLib.Entity)
                AddObjToCollection(ent)
            End Sub
        End Class

        ''' <summary>Sets the entity's screen line width (kalinlik) from its weight; ByLayer and ByBlock take the layer's.</summary>
        Public Sub updateLinewieghtALL(ByVal ent As ObjLib.Entity, ByVal layer1 As ObjLib.Layers, ByVal lw As ObjLib.LineWeight)
            ent.kalinlik = ObjLib.Class1.GetLayerLineKalinlik(layer1, lw)
        End Sub
        Public Sub upddateLineWeight(ByVal ent As ObjLib.Entity, ByVal layer1 As ObjLib.Layers, ByVal lw As ObjLib.LineWeight)
            updateLinewieghtALL(ent, layer1, lw)
        End Sub
        Public Sub A(ByVal ent As ObjLib.Entity, ByVal layer1 As ObjLib.Layers, ByVal lw As ObjLib.LineWeight)
            updateLinewieghtALL(ent, layer1, lw)
        End Sub

        ''' <summary>After MemberwiseClone: gives the copy its own xData, attribute and grip collections.</summary>
        Public Sub copyentity(ByVal src As ObjLib.Entity, ByVal dst As ObjLib.Entity)
            If src.xData IsNot Nothing Then dst.xData = New Dictionary(Of String, ObjLib.AttributeStructureShort)(src.xData)
            dst.mmID = ObjLib.Etiketler.YeniId()
            If src.GripPoints IsNot Nothing Then dst.GripPoints = CType(src.GripPoints.Clone(), ObjLib.Vector())
            Dim ins As ObjLib.BlockInsert = TryCast(dst, ObjLib.BlockInsert)
            If ins IsNot Nothing AndAlso ins.Attributes IsNot Nothing Then ins.Attributes = New Dictionary(Of String, ObjLib.AttributeStructureShort)(ins.Attributes)
        End Sub
    End Module
End Namespace
