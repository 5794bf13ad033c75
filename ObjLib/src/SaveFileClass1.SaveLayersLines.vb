' Writes the document's layers, blocks and entities to an open file number with FilePut, each as a
' section that opens with a marker and closes with 0 followed by the same marker. save_layers and
' save_blocks open their sections with a marker and a record count, while the entity sections open
' with 100 and 0. save_blocks and save_entities turn each stored IntPtr back into an Entity
' through its GCHandle and dispatch on Entity.Type to per-type writers. Each writer puts an
' integer type code and then a Ver1 record. The shared bxj flag tells the writers whether to add
' Class1.ActiveDoc1.MyMatrix to coordinates; save_blocks sets it True around the block-content
' section.
Imports System.Runtime.InteropServices
Partial Public Class SaveFileClass1
    Dim B As Microsoft.VisualBasic.Collection
    Dim f As Microsoft.VisualBasic.Collection
    Dim G As Microsoft.VisualBasic.Collection
    Dim bxi As Object
    ''' <summary>
    ''' When True, the entity writers keep their default-constructed offset Vector instead of taking
    ''' Class1.ActiveDoc1.MyMatrix; save_blocks sets it for block contents and clears it afterwards.
    ''' </summary>
    Dim bxj As Boolean

    Public Sub save_layers(ByVal Fileno As Integer)
        ' The total layer count over every page is needed before any record, since it follows the
        ' opening marker; two pages with 3 and 4 layers make the section start 20, 7.
        Dim GetLong As Integer = 0 : For Each sk As SayfaStructure In ActiveDoc.ActivePages.Values : GetLong += sk.LayerCollection.Count : Next
        FilePut(Fileno, 20)
        FilePut(Fileno, GetLong)
        For Each sk As SayfaStructure In ActiveDoc.ActivePages.Values
            For Each Lay As Layers In sk.LayerCollection.Values
                Dim color001 As New Ver1AciColor
                color001.R = Lay.color.R
                color001.G = Lay.color.G
                color001.B = Lay.color.B
                color001.i = Lay.color.Index
                color001.T = Lay.color.UseTrueColor
                Dim Layer001 As New Ver1Layers
                Layer001.color = color001
                Layer001.isFrozen = Lay.isFrozen
                Layer001.IsLocked = Lay.IsLocked
                Layer001.IsVisible = Lay.IsVisible
                Layer001.Plot = Lay.Plot
                Layer001.LineType = Lay.LineType.id
                Layer001.LineWeight = Lay._LineWeight
                Layer001.IsShowScale = Lay.IsShowScale
                ' The name is stored as the UTF-8 bytes of the name followed by
                ' ClassActiveDoc1.pp, so its length is counted in bytes, not characters.
                Layer001.Name = System.Text.Encoding.UTF8.GetBytes(Lay.Name & ClassActiveDoc1.pp)
                Layer001.ID = Lay.GlID
                ' owner ties the layer record to the id of the page whose LayerCollection holds
                ' it.
                Layer001.owner = sk.id
                color001 = Nothing

                ' The full byte count of the name is written just before its record.
                Dim x001 As Integer = CInt(Layer001.Name.Count)
                FilePut(Fileno, x001)
                FilePut(Fileno, Layer001)
                Layer001 = Nothing
            Next
        Next
        ' The pair 0, 20 closes the layer section.
        FilePut(Fileno, 0)
        FilePut(Fileno, 20)
    End Sub

    Public Sub save_blocks(ByVal Fileno As Integer)
        ' The block count is written right after marker 14; a block whose record throws is
        ' reported in a message box and the loop goes on with the next block.
        Dim GetLong As Integer = ActiveDoc.BlokCollection.Count
        Try
            FilePut(Fileno, 14)
            FilePut(Fileno, GetLong)
            For Each bl As Block In ActiveDoc.BlokCollection

                Try
                    Dim BL1 As New Ver1Block
                    BL1.Name = System.Text.Encoding.UTF8.GetBytes(bl.Name & ClassActiveDoc1.pp)
                    BL1.Cathegory = System.Text.Encoding.UTF8.GetBytes(bl.Cathegory & ClassActiveDoc1.pp)
                    BL1.ID = bl.ID
                    BL1.Fixscale = bl.Fixscale
                    BL1.Scale = bl.Scale
                    BL1.FixsHeight = bl.FixsHeight
                    BL1.Origin = bl.Origin
                    ' Both lengths are written as byte count minus one, so a 6-byte name goes out
                    ' as 5.
                    Dim cxxss As Integer = BL1.Name.Count - 1
                    Dim cxxs As Integer = BL1.Cathegory.Count - 1
                    FilePut(Fileno, cxxss)
                    FilePut(Fileno, cxxs)
                    FilePut(Fileno, BL1)
                    BL1 = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

            ' 0, 14 closes the block headers; 100, 0 then opens a separate entity section holding
            ' the contents of every block.
            FilePut(Fileno, 0)
            FilePut(Fileno, 14)
            FilePut(Fileno, 100)
            FilePut(Fileno, 0)
            ' With bxj True the writers do not add MyMatrix to the coordinates of block contents.
            bxj = True
            For Each bl As Block In ActiveDoc.BlokCollection
                For Each obje As IntPtr In bl.Objects
                    ' Each IntPtr in bl.Objects is a GCHandle, and its Target is the Entity to
                    ' save.
                    Dim gch3 As GCHandle = GCHandle.FromIntPtr(obje)
                    Dim obje1 As Entity = gch3.Target

                    Try
                        Select Case obje1.Type
                            Case 1 'entLine
                                ' The owner is the negated block ID, so block 5 gives owner -5,
                                ' whereas save_entities passes the page id.
                                save_entities_line(obje1, 0 - bl.ID, Fileno)
                            Case 3 'entpline
                                save_entities_Polyline(obje1, 0 - bl.ID, Fileno)
                            Case 4 'entcircle
                                save_entities_Circle(obje1, 0 - bl.ID, Fileno)
                            Case 44 'entarc
                                save_entities_Arc(obje1, 0 - bl.ID, Fileno)
                            Case 7 'ent text
                                save_entities_Text(obje1, 0 - bl.ID, Fileno)
                            Case 8 'ent Mtext
                                save_entities_MText(obje1, 0 - bl.ID, Fileno)
                            Case 13 'Ent Multiline
                                save_entities_Multiline(obje1, 0 - bl.ID, Fileno)
                            Case 14 'Ent Spline
                                save_entities_Spline(obje1, 0 - bl.ID, Fileno)
                            Case 2
                                save_entities_point(obje1, 0 - bl.ID, Fileno)
                            Case 19
                                save_entities_Dimention2(obje1, 0 - bl.ID, Fileno)
                            Case 190
                                save_entities_Dimention2(obje1, 0 - bl.ID, Fileno)
                            Case 191
                                save_entities_Dimention2(obje1, 0 - bl.ID, Fileno)
                            Case 192
                                save_entities_Dimention2(obje1, 0 - bl.ID, Fileno)
                            Case 193
                                save_entities_Dimention2(obje1, 0 - bl.ID, Fileno)
                            Case 18
                                save_entities_Leader(obje1, 0 - bl.ID, Fileno)
                            Case 40
                                save_entities_Image(obje1, 0 - bl.ID, Fileno)
                            Case 10
                                save_entities_Hatch(obje1, 0 - bl.ID, Fileno)
                            Case 45
                                save_entities_Ellipse(obje1, 0 - bl.ID, Fileno)
                            Case 9
                                save_entities_insert(obje1, 0 - bl.ID, Fileno)
                            Case 41
                                save_entities_Ray(obje1, 0 - bl.ID, Fileno)
                            Case 42
                                save_entities_ConsRay(obje1, 0 - bl.ID, Fileno)

                            ' These type codes, 12 among them, write nothing when they occur
                            ' inside a block.
                            Case 5
                            Case 6
                            Case 11
                            Case 12
                            Case 15
                            Case 16
                            Case 17
                            Case 43
                        End Select
                    Catch ex As Exception
                        ' A failing entity is reported and skipped, and the rest of the block is
                        ' still written.
                        MsgBox(ex.Message)
                    End Try
                Next
            Next
            ' Cleared before the closing 0, 100 so that entity writers called from save_entities
            ' add MyMatrix again.
            bxj = False
            FilePut(Fileno, 0)
            FilePut(Fileno, 100)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub save_entities(ByVal Fileno As Integer)
        ' The entity section opens with 100 and 0 rather than a count, so records can be written
        ' without counting them first; every entity on every layer of every page is visited.
        FilePut(Fileno, 100)
        FilePut(Fileno, 0)

        For Each scy As SayfaStructure In ActiveDoc.ActivePages.Values
            For Each Layerr In scy.LayerCollection.Values
                For Each obje As IntPtr In Layerr.CollectionEntities
                    Dim gch As GCHandle = GCHandle.FromIntPtr(obje)
                    Dim obje1 As Entity = gch.Target
                    ' Entities for which Kaydedilsin returns False are left out of the file.
                    If Not Kaydedilsin(Layerr, obje1) Then Continue For
                    Select Case obje1.Type
                        Case 1 'entLine
                            ' Page entities take the page id as their owner.
                            save_entities_line(obje1, scy.id, Fileno)
                        Case 3 'entpline
                            save_entities_Polyline(obje1, scy.id, Fileno)
                        Case 4 'entcircle
                            save_entities_Circle(obje1, scy.id, Fileno)
                        Case 44 'entarc
                            save_entities_Arc(obje1, scy.id, Fileno)
                        Case 7 'ent text
                            save_entities_Text(obje1, scy.id, Fileno)
                        Case 8 'ent Mtext
                            save_entities_MText(obje1, scy.id, Fileno)
                        Case 13 'Ent Multiline
                            save_entities_Multiline(obje1, scy.id, Fileno)
                        Case 14 'Ent Spline
                            save_entities_Spline(obje1, scy.id, Fileno)
                        Case 2
                            save_entities_point(obje1, scy.id, Fileno)
                        Case 19
                            save_entities_Dimention2(obje1, scy.id, Fileno)
                        Case 190
                            save_entities_Dimention2(obje1, scy.id, Fileno)
                        Case 191
                            save_entities_Dimention2(obje1, scy.id, Fileno)
                        Case 192
                            save_entities_Dimention2(obje1, scy.id, Fileno)
                        Case 193
                            save_entities_Dimention2(obje1, scy.id, Fileno)
                        Case 18
                            save_entities_Leader(obje1, scy.id, Fileno)
                        Case 40
                            save_entities_Image(obje1, scy.id, Fileno)
                        Case 10
                            save_entities_Hatch(obje1, scy.id, Fileno)
                        Case 45
                            save_entities_Ellipse(obje1, scy.id, Fileno)
                        Case 9
                            save_entities_insert(obje1, scy.id, Fileno)
                        Case 41
                            save_entities_Ray(obje1, scy.id, Fileno)
                        Case 42
                            save_entities_ConsRay(obje1, scy.id, Fileno)
                        ' Type 12 splits on TypeAlt: 700 writes a camera and any other value a 3D
                        ' solid; an ObjeYeni with an ArmaturType also gets a light record, so one
                        ' entity can produce two records.
                        Case 12
                            Dim sld4 As ObjeYeni = obje1
                            If obje1.TypeAlt <> 700 Then
                                save_entities_Solid3d(obje1, scy.id, Fileno)
                            End If
                            If obje1.TypeAlt = 700 Then
                                save_entities_camera(obje1, scy.id, Fileno)
                            End If
                            If sld4.ArmaturType IsNot Nothing Then
                                save_entities_Light(obje1, scy.id, Fileno)
                            End If
                        Case 5
                        Case 6
                        Case 11
                        Case 15
                        Case 16
                        Case 17
                        Case 43
                    End Select
                Next
            Next
        Next
        ' The pair 0, 100 closes the page entity section.
        FilePut(Fileno, 0)
        FilePut(Fileno, 100)
    End Sub

    ''' <summary>
    ''' Writes code 1 and then a Ver1Line copied from the Line; for page entities (bxj False) both
    ''' end points are shifted by ActiveDoc1.MyMatrix.
    ''' </summary>
    Public Sub save_entities_line(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim EntLine As Line = objee1
        Dim MF As New Vector
        Dim ln001 As Ver1Line
        If bxj = False Then
            MF = Class1.ActiveDoc1.MyMatrix
        End If
        ln001 = New Ver1Line
        ln001.StartPt = EntLine.StartPt + MF
        ln001.EndPt = EntLine.EndPt + MF
        ln001.Layer = EntLine._Layer.GlID
        ln001.LineType = EntLine.MyLineType.id
        ' The colour is copied field by field into the record's own colour layout, with the index
        ' and the true-colour flag alongside R, G and B.
        With ln001.Color
            .R = EntLine._Color.R : .G = EntLine._Color.G : .B = EntLine._Color.B : .i = EntLine._Color.Index : .T = EntLine._Color.UseTrueColor
        End With
        ln001.LineWeight = EntLine._LineWeight
        ln001.TypeAlt = EntLine.TypeAlt
        ln001.owner = ownerid
        ln001.LineTypeScale = EntLine._LineTypeScale
        ln001.kalinlik = EntLine.kalinlik
        FilePut(Fileno, 1)
        FilePut(Fileno, ln001)
        ln001 = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same Ver1Line layout as save_entities_line; only the leading code 41 marks the
    ''' record as a ray.
    ''' </summary>
    Public Sub save_entities_Ray(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim EntLine As RayLine = objee1
        Dim MF As New Vector
        Dim ln001 As Ver1Line
        If bxj = False Then
            MF = Class1.ActiveDoc1.MyMatrix
        End If
        ln001 = New Ver1Line
        ln001.StartPt = EntLine.StartPt + MF
        ln001.EndPt = EntLine.EndPt + MF
        ln001.Layer = EntLine._Layer.GlID
        ln001.LineType = EntLine.MyLineType.id
        With ln001.Color
            .R = EntLine._Color.R : .G = EntLine._Color.G : .B = EntLine._Color.B : .i = EntLine._Color.Index : .T = EntLine._Color.UseTrueColor
        End With
        ln001.LineWeight = EntLine._LineWeight
        ln001.TypeAlt = EntLine.TypeAlt
        ln001.owner = ownerid
        ln001.LineTypeScale = EntLine._LineTypeScale
        ln001.kalinlik = EntLine.kalinlik
        ' Code 41 matches Case 41 in both dispatchers.
        FilePut(Fileno, 41)
        FilePut(Fileno, ln001)
        ln001 = Nothing
    End Sub
    ''' <summary>
    ''' Also writes a Ver1Line record; the leading code 42 marks it as a ConstLine.
    ''' </summary>
    Public Sub save_entities_ConsRay(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim EntLine As ConstLine = objee1
        Dim MF As New Vector
        Dim ln001 As Ver1Line
        If bxj = False Then
            MF = Class1.ActiveDoc1.MyMatrix
        End If
        ln001 = New Ver1Line
        ln001.StartPt = EntLine.StartPt + MF
        ln001.EndPt = EntLine.EndPt + MF
        ln001.Layer = EntLine._Layer.GlID
        ln001.LineType = EntLine.MyLineType.id
        With ln001.Color
            .R = EntLine._Color.R : .G = EntLine._Color.G : .B = EntLine._Color.B : .i = EntLine._Color.Index : .T = EntLine._Color.UseTrueColor
        End With
        ln001.LineWeight = EntLine._LineWeight
        ln001.TypeAlt = EntLine.TypeAlt
        ln001.owner = ownerid
        ln001.LineTypeScale = EntLine._LineTypeScale
        ln001.kalinlik = EntLine.kalinlik
        ' Code 42 matches Case 42 in both dispatchers.
        FilePut(Fileno, 42)
        FilePut(Fileno, ln001)
        ln001 = Nothing
    End Sub
    ''' <summary>
    ''' Writes code 2 and a Ver1Point built from the point's X, Y and Z.
    ''' </summary>
    Public Sub save_entities_point(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim EntLine As PointEnt = objee1
        Dim MF As New Vector
        Dim ln001 As Ver1Point
        If bxj = False Then
            MF = Class1.ActiveDoc1.MyMatrix
        End If
        ln001 = New Ver1Point
        ' Only X and Y take the offset, and Z is copied unchanged.
        ln001.x = EntLine.X + MF.X
        ln001.y = EntLine.Y + MF.Y
        ln001.z = EntLine.Z
        ln001.Layer = EntLine._Layer.GlID
        ln001.LineType = EntLine.MyLineType.id
        With ln001.Color
            .R = EntLine._Color.R : .G = EntLine._Color.G : .B = EntLine._Color.B : .i = EntLine._Color.Index : .T = EntLine._Color.UseTrueColor
        End With
        ln001.LineWeight = EntLine._LineWeight
        ln001.TypeAlt = EntLine.TypeAlt
        ln001.owner = ownerid
        ln001.LineTypeScale = EntLine._LineTypeScale
        ln001.kalinlik = EntLine.kalinlik
        FilePut(Fileno, 2)
        FilePut(Fileno, ln001)
        ln001 = Nothing
    End Sub
    ''' <summary>
    ''' Writes code 7, the text's byte length minus one and then a Ver1Text record.
    ''' </summary>
    Public Sub save_entities_Text(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim EntLine As TextObj = objee1
        Dim ggd As Integer = 1
        ' When textStr = Nothing, which in VB also holds for an empty string, nothing is written
        ' at all, not even the type code.
        If EntLine.textStr = Nothing Then
        Else
            Dim MF As New Vector
            Dim ln001 As Ver1Text
            If bxj = False Then
                MF = Class1.ActiveDoc1.MyMatrix

            End If
            ln001 = New Ver1Text
            ln001.Origin = EntLine.Origin + MF
            ln001.Layer = EntLine._Layer.GlID
            ln001.LineType = EntLine.MyLineType.id
            With ln001.Color
                .R = EntLine._Color.R : .G = EntLine._Color.G : .B = EntLine._Color.B : .i = EntLine._Color.Index : .T = EntLine._Color.UseTrueColor
            End With

            ln001.LineWeight = EntLine._LineWeight
            ln001.TypeAlt = EntLine.TypeAlt
            ln001.owner = ownerid
            ln001.LineTypeScale = EntLine._LineTypeScale
            ln001.kalinlik = EntLine.kalinlik
            ln001.Border = EntLine._Border
            ln001.Filled = EntLine._Filled
            ' A missing fill colour is replaced on the entity itself with AciColor(0,0,0) before
            ' it is copied, so saving changes the object in memory.
            If EntLine._Fillcolor Is Nothing Then EntLine._Fillcolor = New AciColor(0, 0, 0)
            With ln001.Fillcolor
                .R = EntLine._Fillcolor.R : .G = EntLine._Fillcolor.G : .B = EntLine._Fillcolor.B : .i = EntLine._Fillcolor.Index : .T = EntLine._Fillcolor.UseTrueColor
            End With
            ln001.TextStyle = EntLine.TextStyle.id
            ln001.FontSize = EntLine.FontSize
            Dim EvtHndMetod As Byte() = System.Text.Encoding.UTF8.GetBytes(EntLine.textStr & ClassActiveDoc1.pp)
            ' ggd is the UTF-8 byte count minus one and goes out between code 7 and the record; a
            ' 4-byte string is written as 3.
            ggd = EvtHndMetod.Count - 1
            ln001.textStr = EvtHndMetod
            ln001.Angle = EntLine.Angle
            ln001.Scale = EntLine.Scale
            ' AttributeNameID is set only when the text has an attribute name that exists in
            ' ActiveDoc1.Attributes; otherwise it keeps the record's default value.
            If EntLine.AttributeName = Nothing Then
            Else
                If Class1.ActiveDoc1.Attributes.exists(EntLine.AttributeName) Then
                    ln001.AttributeNameID = Class1.ActiveDoc1.Attributes.Item(EntLine.AttributeName).Id
                End If
            End If
            ' Code 7 matches Case 7 in both dispatchers.
            FilePut(Fileno, 7)
            FilePut(Fileno, ggd)
            FilePut(Fileno, ln001)
            ln001 = Nothing
        End If
    End Sub


End Class
