''' <summary>Members of Direk (Direk.vb) that the App and the profile plug-in use.</summary>
Partial Public Class Direk
    ''' <summary>Position of the pole in its profile's pole list (the plug-in's Direkler).</summary>
    Public DirekNo As Integer
    ''' <summary>The pole's template is chosen (toggled by a click left of the pole).</summary>
    Public DirekSablonSecildi As Boolean
    ''' <summary>The cursor is over the template part of the pole (set while highlighting).</summary>
    Public DirekSablonOnlineSecim As Boolean
    ''' <summary>The template curve handed to the plug-in with the highlight.</summary>
    Public SablonEgrisi As Object
    ''' <summary>The profile point the pole stands on.</summary>
    Public SomeNokta As KotPtStructure
    ''' <summary>The plug-in's project, traverse arrangement and carrier kind the pole takes when placed.</summary>
    Public TipProje As Object
    Public Direktasiyicitip As Object
    Public TraversTertipTipi As Object
    Public TemelZeminTip As enhZeminTip
    ''' <summary>The pole's spans are computed; cleared when the pole moves.</summary>
    Public HesaplamaYapildi As Boolean
    ''' <summary>The template detail points of the pole, rebuilt by the plug-in after a move.</summary>
    Public ENHsablonDetayNokta As New List(Of Vector)

    ''' <summary>
    ''' The ground point of the selected profile (ActiveDoc1.SecilenENHProfilObj.KotlandirmaKoordinatlari) at x:
    ''' Z 0 with the interpolated height in Y, or Z -1 when x lies on no profile segment.
    ''' </summary>
    Public Function KotBul(ByVal x As Double) As Vector
        Dim kp() As KotPtStructure = ActiveDoc1.SecilenENHProfilObj.KotlandirmaKoordinatlari
        If kp IsNot Nothing Then
            For i As Integer = 0 To kp.Length - 2
                Dim a As Vector = kp(i).Gercek_Coord, b As Vector = kp(i + 1).Gercek_Coord
                If a.X <> b.X AndAlso x >= Math.Min(a.X, b.X) AndAlso x <= Math.Max(a.X, b.X) Then
                    Return New Vector(x, a.Y + (b.Y - a.Y) * (x - a.X) / (b.X - a.X), 0)
                End If
            Next
        End If
        Return New Vector(x, 0, -1)
    End Function
End Class
