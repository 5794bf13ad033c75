Partial Public Class TransmissionObj
    ''' <summary>
    ''' Friend constant fixed at compile time to Class1.Farkli's value.
    ''' </summary>
    Friend Const strIgnore As String = Class1.Farkli
End Class
