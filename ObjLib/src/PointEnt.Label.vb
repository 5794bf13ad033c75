''' <summary>Members of PointEnt (PointEnt.vb) that the App uses.</summary>
Partial Public Class PointEnt
    ''' <summary>The point's label (a route point's number): shown as its label text (Entity.Etiket).</summary>
    Public Property label As Object
        Get
            Return Etiket
        End Get
        Set(value As Object)
            Etiket = CStr(value)
            ShowLabel = True
        End Set
    End Property
End Class
