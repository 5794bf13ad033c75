''' <summary>The child index Hatch gives a hole ring (0 for an outline); the triangulator copies it into P*_child_Obj.</summary>
Partial Public Class reginfo
    Public tehditli As Integer
    ''' <summary>The outline's points, under the name the hatch preview reads.</summary>
    Public ReadOnly Property Points As Vector()
        Get
            Return SegmentPtler
        End Get
    End Property
End Class
