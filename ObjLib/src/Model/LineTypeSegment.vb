''' <summary>
''' One element of a line type: type 0 a dash of length Deger (negative for a gap), type 1 text
''' (degerStr) drawn with the text settings.
''' </summary>
<Serializable()>
Public Structure CizgiTipiSegType
    Public type As Integer
    Public Deger As Double
    Public degerStr As String
    Public TextStyle As TextStylesInfo
    Public TextHeight As Double
    Public TextWidth As Double
    Public TextRotation As Double
    Public TextOffsetX As Double
    Public TextOffsetY As Double

    Public ReadOnly Property length As Double
        Get
            Return Deger
        End Get
    End Property
End Structure
