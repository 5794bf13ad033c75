''' <summary>Saving part of a drawing (SaveFileClass1): one layer's entities or the selected ones only.</summary>
Partial Public Class SaveFileClass1
    Private kaydedilecekKatman As String = ""
    Private sadeceSecililer As Boolean

    ''' <summary>Saves as SaveFile(FileName, Doc1) does, writing only the entities of layer LayerName ("" for every layer) and, with SelectedOnly, only the selected ones.</summary>
    Public Sub SaveFile(ByVal FileName As String, Doc1 As Object, ByVal LayerName As String, ByVal SelectedOnly As Boolean)
        kaydedilecekKatman = If(LayerName, "")
        sadeceSecililer = SelectedOnly
        SaveFile(FileName, Doc1)
        kaydedilecekKatman = ""
        sadeceSecililer = False
    End Sub

    ''' <summary>The entity on layer katman is written by save_entities.</summary>
    Private Function Kaydedilsin(ByVal katman As Layers, ByVal ent As Entity) As Boolean
        If kaydedilecekKatman <> "" AndAlso katman.Name <> kaydedilecekKatman Then Return False
        Return Not sadeceSecililer OrElse ent.Selected
    End Function
End Class
