Partial Public Class DimentionAngular
    ''' <summary>
    ''' Equal to Class1.Farkli, like DimentionDiameter's NotAvailable and DimentionAligned's
    ''' BACK_TO_PREVIOUS_PROPERTIES.
    ''' </summary>
    Friend Const Tanimsiz As String = Class1.Farkli
End Class
