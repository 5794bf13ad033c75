Partial Public Class DimentionDiameter
    ''' <summary>A user text equal to this (none given) shows the measured diameter.</summary>
    Friend Const ObjectsText As String = ""
    Friend Const NotAvailable As String = Class1.Farkli
End Class
