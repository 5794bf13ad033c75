' Copies the reference entity's properties onto another entity and, when both are block inserts,
' gives the target its own new attribute entries built from the reference's.
Namespace App
Module EntityAttributeSync
    Public ReferenceEntity As ObjLib.Entity = Nothing
    Public Sub CopyBlockAttributes(w As ObjLib.Entity)
        ' With no reference chosen, a message is shown and w is left unchanged.
        If ReferenceEntity Is Nothing Then
            MsgBox(ObjLib.GeometryHelpers.GetStr(Resources.StringTable.GetString987()))
            Exit Sub
        End If
        Dim Attrload As ArrayList = Nothing
        Call ReferenceEntity.GetProperties(Attrload)
        Call w.SetProperties(Attrload)
        If w.Type = ObjLib.EntTypeEnum.BLKREF And ReferenceEntity.Type = ObjLib.EntTypeEnum.BLKREF Then
            Dim Ins1 As ObjLib.BlockInsert = w
            Dim Ins As ObjLib.BlockInsert = ReferenceEntity
            If Ins.Attributes IsNot Nothing Then

                Ins1.Attributes = Nothing    'Attributes are deep copied
                Ins1.Attributes = New Dictionary(Of String, ObjLib.AttributeStructureShort)
                ' Only Name, InsertPt, DefaultValue and TypeValue are carried into each new entry.
                ' When the reference has no attribute dictionary, w keeps whatever attributes
                ' SetProperties left on it.
                For Each OAttr As ObjLib.AttributeStructureShort In Ins.Attributes.Values
                    Dim CAttr As New ObjLib.AttributeStructureShort

                    CAttr.Name = OAttr.Name
                    CAttr.InsertPt = OAttr.InsertPt
                    CAttr.DefaultValue = OAttr.DefaultValue
                    CAttr.TypeValue = OAttr.TypeValue
                    Ins1.AddAttribute(CAttr)
                    CAttr = Nothing
                Next
            End If
        End If

    End Sub
End Module
End Namespace
