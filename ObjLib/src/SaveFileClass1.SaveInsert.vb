Partial Public Class SaveFileClass1
    Private Sub CreateDimArrows(ByVal dimName As String)
        DimentionModule.CreateDimArrows(dimName)
    End Sub

    ''' <summary>
    ''' Insert record as open_entities_insert reads it: code 9, the upper bound of the block name bytes, the Ver1Insert
    ''' record, the attribute count, then per attribute its insert point, name upper bound and bytes, value upper bound
    ''' and bytes, and type. The block name ends as save_blocks ends block names, so that the two match when read back.
    ''' </summary>
    Public Sub save_entities_insert(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim ins As BlockInsert = objee1
        Dim MF As New Vector
        If bxj = False Then MF = Class1.ActiveDoc1.MyMatrix
        Dim yaz As New Ver1Insert
        yaz.BlockName = System.Text.Encoding.UTF8.GetBytes(ins.BlockName & ClassActiveDoc1.pp)
        yaz.Origin = ins.Origin + MF
        yaz.Scale = ins.Scale
        yaz.Angle = ins.Angle
        yaz.fixscale = ins.fixscale
        yaz.Layer = ins._Layer.GlID
        yaz.LineType = ins.MyLineType.id
        With yaz.Color
            .R = ins._Color.R : .G = ins._Color.G : .B = ins._Color.B : .i = ins._Color.Index : .T = ins._Color.UseTrueColor
        End With
        yaz.LineWeight = ins._LineWeight
        yaz.TypeAlt = ins.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = ins._LineTypeScale
        yaz.kalinlik = ins.kalinlik
        FilePut(Fileno, 9)
        FilePut(Fileno, yaz.BlockName.Length - 1)
        FilePut(Fileno, yaz)
        Dim atts As New List(Of AttributeStructureShort)
        If ins.Attributes IsNot Nothing Then atts.AddRange(ins.Attributes.Values)
        FilePut(Fileno, atts.Count)
        For Each att As AttributeStructureShort In atts
            FilePut(Fileno, att.InsertPt)
            Dim ad As Byte() = System.Text.Encoding.UTF8.GetBytes(att.Name & ClassActiveDoc1.pp)
            FilePut(Fileno, ad.Length - 1)
            FilePut(Fileno, ad)
            Dim deger As Byte() = System.Text.Encoding.UTF8.GetBytes(att.DefaultValue & ClassActiveDoc1.pp)
            FilePut(Fileno, deger.Length - 1)
            FilePut(Fileno, deger)
            FilePut(Fileno, att.Type)
        Next
    End Sub

    ''' <summary>
    ''' Writes nothing, like save_entities_Solid3d for the object it belongs to: open_entities has no code for a light
    ''' record (open_entities_Light would need the solid, which the format does not store), so one would put the reader
    ''' out of step with the records after it.
    ''' </summary>
    Public Sub save_entities_Light(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
    End Sub
End Class
