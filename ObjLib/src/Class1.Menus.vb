''' <summary>Members of Class1 that the App's start and selection menus use.</summary>
Partial Public Class Class1
    Private Shared _selectSimilar As SelectSimilarSetting

    ''' <summary>The select-similar settings and command, made on first use.</summary>
    Public Shared ReadOnly Property Select_Similar_Setting As SelectSimilarSetting
        Get
            If _selectSimilar Is Nothing OrElse _selectSimilar.IsDisposed Then _selectSimilar = New SelectSimilarSetting
            Return _selectSimilar
        End Get
    End Property

    ''' <summary>Loads the built-in materials with their textures and a texture for each installed image (MateryalEkle).</summary>
    Public Shared Sub OpenTextures()
        MateryalEkle()
    End Sub
End Class
