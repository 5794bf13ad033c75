' Writes a point entity to a DXF text stream as alternating StringTable lines and values.
' dxfsaveEntities_POINT first calls dxfSaveEntities_common for the shared lines (handle, layer,
' color, linetype, line weight), then appends the coordinates. IsDirty controls both the UCS
' offset and one header line.
Imports System.IO
Imports System.Math
Imports ObjLib
Imports CadTools


Partial Public Class DxfSave2007


    Public Sub dxfsaveEntities_POINT(ByVal file As StreamWriter, ByVal Ent1 As Entity)

        dxfSaveEntities_common(file, Ent1, StringTable.Be_2())

        Dim ent_pnt1 As PointEnt = Ent1
        Dim Offset_ As Vector = New Vector
        ' When IsDirty is set, the offset stays a freshly constructed Vector rather than the
        ' active document's UCS offset; Z never receives any offset.
        If Not IsDirty Then
            Offset_ = DocumentContext.ActiveDoc1.OffsetUCS()
        End If
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.IV_4())
        file.WriteLine(StringTable.gd())
        ' The ToString text of each coordinate has one StringTable substring replaced by another
        ' before it is written.
        file.WriteLine(Replace((ent_pnt1.X + Offset_.X).ToString, StringTable.af_2(), StringTable.aF()))

        file.WriteLine(StringTable.GU())
        file.WriteLine(Replace((ent_pnt1.Y + Offset_.Y).ToString, StringTable.af_2(), StringTable.aF()))

        file.WriteLine(StringTable.gF_3())
        file.WriteLine(Replace((ent_pnt1.Z).ToString, StringTable.af_2(), StringTable.aF()))


    End Sub

    Public Sub dxfSaveEntities_common(ByVal file As StreamWriter, ByVal Ent1 As Entity, ByVal EntType As String)

        file.WriteLine(StringTable.aM())
        file.WriteLine(EntType)
        file.WriteLine(StringTable.FE())
        file.WriteLine(NextHandle())

        file.WriteLine(StringTable.eu())
        If Not IsDirty Then
            file.WriteLine(StringTable.GN())
        Else
            file.WriteLine(Version)
        End If
        file.WriteLine(StringTable.eV())
        file.WriteLine(StringTable.Gu_2())
        file.WriteLine(StringTable.FH())
        file.WriteLine(Ent1._Layer.Name)

        file.WriteLine(StringTable.ga())           'color code
        file.WriteLine(Ent1._Color.Index.ToString)

        file.WriteLine(StringTable.GK_2())           'linetype
        file.WriteLine(Ent1.MyLineType.name)

        file.WriteLine(StringTable.dK())
        ' A default line weight is changed to ByLayer on Ent1 itself, so the change persists after
        ' saving.
        If Ent1._LineWeight = LineWeight.default_ Then Ent1._LineWeight = LineWeight.ByLayer

        file.WriteLine(CInt(Ent1._LineWeight))

        file.WriteLine(StringTable.gC())
        file.WriteLine(StringTable.bX())

    End Sub

End Class
