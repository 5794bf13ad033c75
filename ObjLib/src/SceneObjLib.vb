''' <summary>
''' Bundles a scene's list of integers, its lights array and its camera; the constructor replaces
''' the initial empty list with the one passed in.
''' </summary>
Public Class SceneObjLib
    Public Things As New List(Of Integer)
    Public Lights() As Light
    Public Camera As CameraObj
    Public Sub New(ByVal things As List(Of Integer),
                   ByVal lights() As Light,
                   ByVal camera As CameraObj)
        Me.Things = things
        Me.Lights = lights
        Me.Camera = camera

    End Sub
End Class
