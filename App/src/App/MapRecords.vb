Namespace App
    ''' <summary>The map layer's route, point and obstacle records that a document keeps (Form1.GuzergahCollection,
    ''' NoktaCollection, EngelCollection); the map plug-in fills them.</summary>
    Public Class MapGuzergah
    End Class
    Public Class MapNokta
    End Class
    Public Class MapEngel
    End Class
End Namespace
