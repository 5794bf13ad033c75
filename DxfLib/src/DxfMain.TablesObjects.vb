' Reads DXF line type and layer table records, the objects section and the entities section from a
' stream of group code and value pairs. Every reader advances with readRecord, which updates the
' shared _groupCode and _currentValue, so each method begins where the previous one stopped. The
' two table readers stop on group code 0, leaving the next record's opening pair current. New line
' types and layers are added to Database under their names with an increasing Database.id, and
' names already present are skipped. IsBinary separately checks a stream's opening bytes for the
' binary DXF sentinel.
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports IO = System.IO
Imports ObjLib

Partial Public Class DxfMain

#Region "Records"
#End Region

#Region "Indexes"
#End Region

#Region "Tables"
    Public Sub ReadLineType()
        Dim scale As Double = ParseDouble(Database.GetByName(CadEnums.defLt.Explicit).Description) 'with getting lineType scale value
        ' A zero scale would turn every dash length into zero, so it falls back to 1.0.
        If scale = 0 Then scale = 1.0
        Dim obj As New CizgiTipi
        readRecord()
        ' Pairs are skipped until the LayerTableRecord group code, and that pair's value is then
        ' taken as the line type name.
        Do Until _groupCode = CadEnums.Dxf.LayerTableRecord
            readRecord()
        Loop
        obj.name = _currentValue
        'Eğer çizgi tipi ByLayer veya ByBlock ise Scale (ölçekleme) 1.0 olarak alınmalı.
        If _currentValue.Contains(CadEnums.defLt.ByLayer) Or _currentValue.Contains(CadEnums.defLt.ByBlock) Then
            scale = 1.0
        End If
        Do
            readRecord()
            Select Case _groupCode
                Case 3
                    obj.description = _currentValue
                Case 49
                    ' The collection is created on the first 49 code only, so a line type with no
                    ' dash entries keeps segments as Nothing, which the length step checks.
                    If obj.segments Is Nothing Then obj.segments = New Collection
                    Dim val = Double.Parse(_currentValue)
                    Dim seg As New CizgiTipiSegType
                    ' Plain dash lengths are scaled, so 0.5 with scale 2 is stored as 1.0 with
                    ' type 0; values containing "A=" keep the parsed number unscaled as type 1.
                    If Not _currentValue.Contains("A=") Then
                        seg.Deger = ParseDouble(_currentValue) * scale
                        seg.type = 0
                    Else
                        seg.degerStr = val
                        seg.type = 1
                    End If
                    obj.segments.Add(seg)
            End Select
        Loop Until _groupCode = 0
        If obj.name Is Nothing Then Exit Sub
        ' When the name is already registered, the existing entry is kept and this record is
        ' dropped.
        If Database.GetByName(obj.name) Is Nothing Then
            obj.Lenght = 0
            If obj.LineTypeScale = Nothing Then obj.LineTypeScale = 1.0
            Dim ctp As CizgiTipiSegType
            'Çizgi tipi uzunuğunu al (lenght)
            If obj.segments IsNot Nothing Then
                For Each ctp In obj.segments
                    ' Gaps are negative, so absolute values are summed: segments 0.5 and -0.25
                    ' give a length of 0.75.
                    obj.Lenght += Math.Abs(ctp.Deger)
                Next
            End If
            'Harici çiziglerde Scale değeri 100 ile çarpılarak büyütülmelidir.
            If obj.segments IsNot Nothing AndAlso obj.Lenght < 0.01 And obj.segments.Count > 0 Then obj.LineTypeScale *= 100
            If obj.LineTypeScale < 0.05 Then obj.LineTypeScale *= 100
            ' The id is incremented before it is assigned, so each added record gets a new id.
            Database.id = Database.id + 1
            obj.id = Database.id
            Database.Add(obj, obj.name)
        End If
        obj = Nothing
    End Sub
    Public Sub ReadLayers()
        CurrentLayer = New Layers
        ' A layer with no color group keeps this starting color.
        CurrentLayer.color = New AciColor(1, 1, 1)
        readRecord()
        'Layer tablosuna giriş yapabilmek için
        Do Until _groupCode = CadEnums.Dxf.LayerTableRecord
            readRecord()
        Loop
        CurrentLayer.Name = _currentValue
        Do Until _groupCode = 0
            'we read until reach another block/line/layer
            readRecord()
            Select Case _groupCode
                Case CadEnums.Dxf.LayerLineTypeName
                    CurrentLayer.LineType = Database.GetByName(_currentValue)
                Case CadEnums.Dxf.LayerColorNumber
                    Dim lcolor As Integer = _currentValue
                    ' A negative color number marks the layer as hidden, and its absolute value is
                    ' the color index.
                    If lcolor < 0 Then
                        CurrentLayer.IsVisible = False
                        lcolor = Math.Abs(lcolor)
                    End If
                    If CurrentLayer.color.UseTrueColor = False Then
                        CurrentLayer.color = AciColor.FromCadIndex(lcolor)
                    End If
                    If CurrentLayer.color.IsByBlock Or CurrentLayer.color.IsByLayer Then
                        CurrentLayer.color = AciColor.Default
                    End If
                    ' This assignment decides the result, so a true color group wins only when it
                    ' appears after the color number.
                    CurrentLayer.color = AciColor.FromCadIndex(lcolor)
                Case CadEnums.Dxf.LayerLineWeight
                    ' Val yields 0 for text that is not numeric.
                    CurrentLayer._LineWeight = Val(_currentValue)
                Case CadEnums.Dxf.LayerPlotFlag
                    CurrentLayer.Plot = _currentValue
                Case CadEnums.Dxf.LayerTrueColor
                    Dim rgb As Long = _currentValue
                    CurrentLayer.color = AciColor.FromTrueColor(rgb)
            End Select
        Loop

        'add layer to table
        If Database.GetByName(CurrentLayer.Name) Is Nothing Then
            'get layer's line type pattern
            If CurrentLayer.LineType Is Nothing Then CurrentLayer.LineType = Database.GetByName("Continuous")
            Database.id += 1
            CurrentLayer.GlID = Database.id
            ' The GCHandle keeps the layer alive behind the pointer stored in Handle, and clearing
            ' the local variable does not free it.
            Dim hGtype = GCHandle.Alloc(CurrentLayer)
            CurrentLayer.Handle = GCHandle.ToIntPtr(hGtype)
            hGtype = Nothing
            Database.Add(CurrentLayer, CurrentLayer.Name)
            CurrentLayer.LineKalinlikAyarla(CurrentLayer._LineWeight)
        End If
        CurrentLayer = Nothing
    End Sub
#End Region

#Region "Objects"
    Public Sub ReadObjects()
        ' Each branch has to read at least one record, or the loop would never advance; stopping
        ' on Nothing ends the loop at the end of input.
        Do Until _currentValue Is Nothing OrElse _currentValue = CadEnums.Dxf.EndSec
            Select Case _currentValue
                Case CadEnums.Dxf.TypeDictionary
                    readRecord()
                Case CadEnums.Dxf.TypeRasterCopy
                    readRecord()
                Case CadEnums.Dxf.TypeRasterBase
                    readimagedef()
                Case CadEnums.Dxf.ObjMLStyle
                    readRecord()
                Case CadEnums.Dxf.ObjMLStyleTable
                    ' The multiline style table is skipped up to the next dictionary marker before
                    ' its styles are read.
                    Do Until _currentValue = CadEnums.Dxf.TypeDictionary
                        readRecord()
                    Loop
                    ReadMLineStyles()
                Case CadEnums.Dxf.TypeGroup
                    readRecord()
                Case CadEnums.Dxf.ObjectDictionary
                    readRecord()
                Case CadEnums.Dxf.TypeLayout
                    readRecord()
                Case CadEnums.Dxf.TypeLayer
                    readRecord()
                Case CadEnums.Dxf.TypeXRecord
                    readRecord()
                Case Else
                    readRecord()
            End Select
        Loop
    End Sub

    Public Sub ReadMLineStyles()
        ' Comparing with Nothing tests for group code 0, and codes 2 and 3 are matched without
        ' storing anything.
        Do Until _groupCode = Nothing
            readRecord()
            Select Case _groupCode
                Case 2
                Case 3
            End Select
        Loop
    End Sub
#End Region

    Public Shared Function IsBinary(ByVal stream As IO.Stream) As Boolean
        Dim br As New IO.BinaryReader(stream)
        ' The stream needs at least 18 bytes, and only the first 18 are compared with the sentinel
        ' before the position is rewound to the start for the caller.
        Dim sen() As Byte = br.ReadBytes(22)
        Dim sb As New StringBuilder(18)
        For i As Integer = 0 To 17
            sb.Append(Chr(sen(i)))
        Next
        br.BaseStream.Position = 0
        Return sb.ToString() = CadEnums.Dxf.HeaderBinary
    End Function

    Public Sub ReadEntities()
        ' The first record is read up front so the end-of-section test sees a current value, and
        ' each ReadEntity call then has to move past one entity.
        readRecord()
        'do until entities section end
        Do Until _currentValue = CadEnums.Dxf.EndSec
            ReadEntity(False)
            EntityObject.Value = EntityHandle
            EntityCount += 1
        Loop
    End Sub

End Class
