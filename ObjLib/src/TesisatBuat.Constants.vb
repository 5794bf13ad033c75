Partial Public Class TesisatBuat
    ''' <summary>
    ''' STipiBasligi names a DXF file, and STipiAyiraci is one tab character.
    ''' </summary>
    Friend Const STipiBasligi As String = "Buat.dxf", STipiSembolYolu As String = "", STipiAyiraci As String = vbTab
End Class
