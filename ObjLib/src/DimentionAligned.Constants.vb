Partial Public Class DimentionAligned
    ''' <summary>
    ''' Holds the same value as Class1.Farkli, as DimentionAngular's Tanimsiz does.
    ''' </summary>
    Friend Const BACK_TO_PREVIOUS_PROPERTIES As String = Class1.Farkli
End Class
