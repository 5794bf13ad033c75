Namespace App
    Partial Module RubberBandPreview
        ''' <summary>Other names of the arc rubber-band preview (ArcPreview).</summary>
        Public Property CadEleman As ArcEntity
            Get
                ' Every getter and setter in this module goes through ArcPreview, so CadEleman,
                ' age and PreviewArc always read the same value.
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ArcPreview = value
            End Set
        End Property
        ''' <summary>
        ''' age holds no value of its own; it reads and writes ArcPreview like the other two names.
        ''' </summary>
        Public Property age As ArcEntity
            Get
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ArcPreview = value
            End Set
        End Property
        Public Property PreviewArc As ArcEntity
            Get
                Return ArcPreview
            End Get
            Set(value As ArcEntity)
                ' Setting any one of the three names changes what the other two return.
                ArcPreview = value
            End Set
        End Property
    End Module
End Namespace
