''' <summary>The label of a planning entity (line, pole): a separate text kept on the entity's layer (Etiketler).</summary>
Partial Public MustInherit Class Entity
    ''' <summary>Ties the entity to its label texts, which carry the same mmID; a new id per entity.</summary>
    Public mmID As Long = Etiketler.YeniId()
    ''' <summary>The label text.</summary>
    Public Etiket As String
    Private _showLabel As Boolean = True

    ''' <summary>The label is shown; setting it shows or hides the label, adding one for a non-empty Etiket.</summary>
    Public Property ShowLabel As Boolean
        Get
            Return _showLabel
        End Get
        Set(value As Boolean)
            _showLabel = value
            If value AndAlso Not String.IsNullOrEmpty(Etiket) Then Etiketler.Ekle(Me, mmID, Etiket, EtiketNoktasi())
            direk_etiket_guncelle()
        End Set
    End Property

    ''' <summary>Where the label stands: above the middle of the bounding box.</summary>
    Public Function EtiketNoktasi() As Vector
        Return New Vector(BOundingBox.X + BOundingBox.Width / 2, BOundingBox.Y + BOundingBox.Height, 0)
    End Function

    ''' <summary>Adds ent's label (its Etiket text) unless it has one.</summary>
    Public Sub direk_etiket_ekle(ByVal ent As Entity)
        Etiketler.Ekle(ent, ent.mmID, ent.Etiket, ent.EtiketNoktasi())
    End Sub

    ''' <summary>Brings the label's text, place and visibility up to date after the entity changed.</summary>
    Public Sub direk_etiket_guncelle()
        Etiketler.Guncelle(Me, mmID, Etiket, EtiketNoktasi(), _showLabel)
    End Sub
End Class
