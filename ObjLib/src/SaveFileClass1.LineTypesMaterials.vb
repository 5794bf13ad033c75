' Reads and writes the line-type, block, texture and material sections of a binary file through
' FileGet and FilePut on a file number that is already open. Each section starts with one Integer
' and is a run of records that ends with an Integer 0 plus one more Integer. Each string field is
' stored as an Integer upper bound followed by UTF-8 bytes, so the reader allocates New
' Byte(bound), and CheckFieldLength rejects any bound larger than the data left in the file.
' Loaded items go into per-file collections keyed by their stored ID and are then registered with
' the shared lists or with the late-bound Materials1 object. open_textures must run before
' open_Materials, because materials look up their textures by the texture IDs kept in
' surfaceTextures.
Imports System.IO
Imports System.Text
Imports Utility
Imports DotNetCoords

Partial Public Class SaveFileClass1
    ''' <summary>
    ''' open_Blocks adds to this collection without clearing it and skips any ID already present.
    ''' </summary>
    Dim blok As Collection
    ''' <summary>
    ''' Textures of the file being opened, keyed by the texture ID stored in the file; open_textures
    ''' rebuilds it and open_Materials uses it to resolve texture indices.
    ''' </summary>
    Dim surfaceTextures As Collection
    ''' <summary>
    ''' Reached only through CallByName, so its members are looked up by name at run time.
    ''' </summary>
    Dim Materials1 As Object

    ''' <summary>
    ''' Writes a leading 10 and the count, then one record per line type, then the 0 and 10 that
    ''' open_linetypes expects as the terminator.
    ''' </summary>
    Public Sub save_linetypes(FileNo As Integer)
        FilePut(FileNo, 10)
        Dim linetypesCount As Integer = CInt(CallByName(CallByName(Materials1, CJ(), CallType.Get), Cl_2(), CallType.Get))

        FilePut(FileNo, linetypesCount)
        Dim i As Integer = 0
        For Each ltype As CizgiTipi In CallByName(Materials1, CJ(), CallType.Get)
            i += 1
            ' IDs are renumbered in enumeration order and written back to each line type, so three
            ' line types get 1, 2 and 3 whatever IDs they had before.
            ltype.id = i
            Dim namebyte As Byte() = System.Text.Encoding.UTF8.GetBytes(ltype.name & wu())
            ' The stored length is the upper bound, one less than the byte count: 5 encoded bytes
            ' are written as 4, and open_linetypes allocates New Byte(4), which again holds 5
            ' bytes.
            Dim namelength As Integer = namebyte.Count - 1

            If ltype.description = BF() Then
                ltype.description = wu()
            End If

            Dim descriptionbyte As Byte() = System.Text.Encoding.UTF8.GetBytes(ltype.description & wu())
            Dim descriptionlength As Integer = descriptionbyte.Count - 1

            Dim segmentString As String = BF()
            If Not ltype.segments Is Nothing Then
                ' The Collection is 1-based; every segment except the last ends with its own token
                ' (Pb() or PW()), while the last ends with nothing or with PS().
                For j = 1 To ltype.segments.Count
                    Dim segmt As CizgiTipiSegType = CType(ltype.segments.Item(j), CizgiTipiSegType)
                    If j <> ltype.segments.Count Then
                        ' Type 0 segments store only their trimmed value; other types store their
                        ' text, style name, height, rotation and X/Y offsets between delimiter
                        ' tokens, with each number passed through a binary-compare Replace.
                        If segmt.type = 0 Then
                            segmentString = segmentString & Replace(Trim(segmt.Deger), EN(), Em(), , , vbBinaryCompare) & Pb()
                        Else
                            segmentString = segmentString & PT() & segmt.degerStr & Pt_2() & segmt.TextStyle.Name & PU() & Replace(segmt.TextHeight.ToString, EN(), Em(), , , vbBinaryCompare) & Pu_2() & _
                                            Replace(CStr(segmt.TextRotation), EN(), Em(), , , vbBinaryCompare) & PV() & _
                                            Replace(CStr(segmt.TextOffsetX), EN(), Em(), , , vbBinaryCompare) & Pv_2() & _
                                            Replace(CStr(segmt.TextOffsetY), EN(), Em(), , , vbBinaryCompare) & PW()

                        End If
                    Else
                        If segmt.type = 0 Then
                            segmentString = segmentString & Replace(Trim(segmt.Deger), EN(), Em(), , , vbBinaryCompare)
                        Else
                            segmentString = segmentString & PT() & segmt.degerStr & Pt_2() & segmt.TextStyle.Name & PU() & Replace(segmt.TextHeight.ToString, EN(), Em(), , , vbBinaryCompare) & Pu_2() & _
                                            Replace(CStr(segmt.TextRotation), EN(), Em(), , , vbBinaryCompare) & PV() & _
                                            Replace(CStr(segmt.TextOffsetX), EN(), Em(), , , vbBinaryCompare) & Pv_2() & _
                                            Replace(CStr(segmt.TextOffsetY), EN(), Em(), , , vbBinaryCompare) & PS()
                        End If

                    End If
                Next
            End If
            ' If the built string still equals its starting BF() value, the Wy() value is written
            ' in its place.
            If segmentString = BF() Then segmentString = Wy()
            Dim segmentsbyte As Byte() = System.Text.Encoding.UTF8.GetBytes(segmentString & wu())
            Dim segmentslen As Integer = segmentsbyte.Count - 1

            FilePut(FileNo, namelength)
            FilePut(FileNo, namebyte)
            FilePut(FileNo, descriptionlength)
            FilePut(FileNo, descriptionbyte)
            FilePut(FileNo, segmentslen)
            FilePut(FileNo, segmentsbyte)
            ' This value must stay nonzero: open_linetypes reads it into Header and tests Header
            ' at the top of its loop, so a 0 would end the loop before the section's terminator is
            ' consumed.
            FilePut(FileNo, 1)
            FilePut(FileNo, ltype.id)

        Next

        FilePut(FileNo, 0)
        FilePut(FileNo, 10)
    End Sub

    ''' <summary>
    ''' Adds each line type to LineTypes under its ID as text, so a repeated ID makes Collection.Add
    ''' throw.
    ''' </summary>
    Public Sub open_linetypes(Fileno As Integer)
        Dim Header As Integer = 10
        Dim length As Integer = 0
        ' The leading Integer is read and not used; the loop ends on the 0 terminator, not on a
        ' count.
        FileGet(Fileno, length)
        Do Until Header = 0
            Dim cizTipi As New CizgiTipi
            With cizTipi

                FileGet(Fileno, Header)
                ' The Integer after the terminator is read too, so the file position ends up past
                ' the whole section.
                If Header = 0 Then
                    FileGet(Fileno, length)
                    Exit Do
                End If
                ' The bound is checked before allocating, so a corrupt value raises
                ' InvalidDataException instead of creating a huge array or reading past the end of
                ' the file.
                CheckFieldLength(Fileno, Header)
                Dim namebyte As Byte() = New Byte(Header) {}

                FileGet(Fileno, namebyte)

                .name = System.Text.Encoding.UTF8.GetString(namebyte).Trim()

                FileGet(Fileno, Header)
                CheckFieldLength(Fileno, Header)
                Dim descriptionbyte As Byte() = New Byte(Header) {}
                FileGet(Fileno, descriptionbyte)
                .description = System.Text.Encoding.UTF8.GetString(descriptionbyte).Trim()

                FileGet(Fileno, Header)
                CheckFieldLength(Fileno, Header)
                Dim segmentsbyte As Byte() = New Byte(Header) {}
                FileGet(Fileno, segmentsbyte)
                .segments = New Collection
                Dim segments As String = System.Text.Encoding.UTF8.GetString(segmentsbyte).Trim()
                ' Segments are parsed only when the stored text differs from the BF() value;
                ' otherwise the line type keeps an empty segment collection.
                If segments.Trim <> BF() Then
                    LineTypeForm.CizgiTipiStringSegmentEkle(segments, 1, .segments)

                    ' Adds the absolute value of each segment's Deger, so values 0.5 and -0.25 add
                    ' 0.75.
                    For Each seg As CizgiTipiSegType In .segments
                        .Lenght += Math.Abs(seg.Deger)
                    Next
                End If

                ' This is the Integer that save_linetypes writes as 1; its only role is as the
                ' loop condition.
                FileGet(Fileno, Header)

                FileGet(Fileno, .id)

            End With

            LineTypes.Add(cizTipi, cizTipi.id.ToString,,)
        Loop
        ' Eo() is invoked first, then DU() is called once for each loaded line type with the type
        ' and its name.
        CallByName(CallByName(Materials1, CJ(), CallType.Get), Eo(), CallType.Method)
        For Each ltyp As CizgiTipi In LineTypes

            CallByName(CallByName(Materials1, CJ(), CallType.Get), DU(), CallType.Method, ltyp, ltyp.name)
        Next
    End Sub

    ''' <summary>
    ''' Reads block records until the 0 terminator or the first failing record, then registers
    ''' everything in blok with the object reached through EB().
    ''' </summary>
    Public Sub open_Blocks(Fileno As Integer)
        Dim Header As Integer = 14
        Dim length As Integer = 0

        FileGet(Fileno, length)
        Do Until Header = 0
            Try
                Dim cls As New Ver1Block
                FileGet(Fileno, Header)
                If Header = 0 Then
                    FileGet(Fileno, length)
                    Exit Do
                End If

                CheckFieldLength(Fileno, Header)
                ' Both arrays are sized from their stored upper bounds before the whole Ver1Block
                ' is read with a single FileGet, so that read fills arrays of those sizes.
                ReDim cls.Name(Header)
                FileGet(Fileno, length)

                CheckFieldLength(Fileno, length)
                ReDim cls.Cathegory(length)


                FileGet(Fileno, cls)
                Dim con As New Block

                With con
                    .Name = System.Text.Encoding.UTF8.GetString(cls.Name).Trim
                    .Cathegory = System.Text.Encoding.UTF8.GetString(cls.Cathegory).Trim
                    .ID = cls.ID
                    .Fixscale = cls.Fixscale
                    .Scale = cls.Scale
                    .FixsHeight = cls.FixsHeight
                    .Origin = cls.Origin
                    ' The first block with a given ID is kept; later blocks with the same ID are
                    ' read but dropped.
                    If Not blok.Contains(.ID.ToString()) Then
                        blok.Add(con, .ID.ToString,,)
                    End If

                End With
            Catch ex As Exception
                ' After an error the message is shown and reading of blocks stops.
                MsgBox(ex.Message)
                Exit Do
            End Try
        Loop
        ' Runs even when the loop ended on an error, so blocks read before the failing record are
        ' still registered.
        CallByName(CallByName(Materials1, EB(), CallType.Get), Eo(), CallType.Method)
        For Each blk As Block In blok

            CallByName(CallByName(Materials1, EB(), CallType.Get), DU(), CallType.Method, blk, blk.Name)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds surfaceTextures from the file's records, reusing the shared SurfacesTextures entry
    ''' that has the same name, then adds the new names to SurfacesTextures.
    ''' </summary>
    Public Sub open_textures(Fileno As Integer)
        Dim Header As Integer = 10
        Dim length As Integer = 0
        FileGet(Fileno, length)
        surfaceTextures = New Collection
        Do Until Header = 0
            FileGet(Fileno, Header)
            If Header = 0 Then
                FileGet(Fileno, length)
                Exit Do
            End If
            CheckFieldLength(Fileno, Header)
            Dim namebyte As Byte() = New Byte(Header) {}

            FileGet(Fileno, namebyte)

            Dim imageFileName As String = System.Text.Encoding.UTF8.GetString(namebyte).Trim()

            FileGet(Fileno, Header)
            CheckFieldLength(Fileno, Header)
            Dim SurfaceTextureName As Byte() = New Byte(Header) {}
            FileGet(Fileno, SurfaceTextureName)
            Dim SurfaceTextureNameStr As String = System.Text.Encoding.UTF8.GetString(SurfaceTextureName).Trim()
            ' Matching is by name, not by ID, so two files can refer to one shared texture object
            ' under different IDs.
            If Not SurfacesTextures.Contains(SurfaceTextureNameStr) Then
                Dim smtx As New Texture

                With smtx
                    .FileName = imageFileName
                    .Name = SurfaceTextureNameStr
                    ' A missing image path is retried as the same file name in the folder of the
                    ' active document's path; if that file exists, the texture keeps only the bare
                    ' file name.
                    If Not File.Exists(.FileName) Then
                        Dim projxpath As String = Path.GetDirectoryName(Path.GetFullPath(CStr(CallByName(ActiveDoc1, BD_2(), CallType.Get)))) & Bd() & Path.GetFileName(.FileName)
                        If File.Exists(projxpath) Then
                            .FileName = Path.GetFileName(projxpath)
                        End If
                    End If
                    ' These five fields follow the two name fields in every record, in this order
                    ' in both branches.
                    FileGet(Fileno, .ID)
                    FileGet(Fileno, .width)
                    FileGet(Fileno, .height)
                    FileGet(Fileno, .RepeatX)
                    FileGet(Fileno, .RepeatY)
                End With

                surfaceTextures.Add(smtx, smtx.ID.ToString(),,)
            Else
                ' The fields are still read to move past this record. The texture already in the
                ' shared list is used, keyed by the ID from the file.
                Dim smtx As New Texture


                FileGet(Fileno, smtx.ID)

                FileGet(Fileno, smtx.width)
                FileGet(Fileno, smtx.height)
                FileGet(Fileno, smtx.RepeatX)
                FileGet(Fileno, smtx.RepeatY)
                Dim mytxtr As Texture = SurfacesTextures(SurfaceTextureNameStr)
                surfaceTextures.Add(mytxtr, smtx.ID.ToString(),,)
            End If


        Loop
        ' Only textures with new names are added to the shared list, keyed by name.
        For Each mytxr As Texture In surfaceTextures
            If Not SurfacesTextures.Contains(mytxr.Name) Then
                SurfacesTextures.Add(mytxr, mytxr.Name,,)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds Materials from typed records, resolving texture indices through surfaceTextures,
    ''' then merges the result into SurfacesMats by name.
    ''' </summary>
    Public Sub open_Materials(Fileno As Integer)
        Dim Header As Integer = 10
        Dim length As Integer = 0

        Dim Lwrk As New Vector
        Materials = New Collection
        FileGet(Fileno, length)
        Do Until Header = 0
            Dim TypeM As Integer = 0
            FileGet(Fileno, TypeM)
            ' TypeM 0 ends the section; a value other than 1, 3 or 99 matches no Case and reads
            ' nothing, so the next Integer is taken as the next TypeM.
            If TypeM = 0 Then
                FileGet(Fileno, length)
                Exit Do
            End If
            Select Case TypeM
                Case 3, 99
                    Dim mm As New DiffuseShader

                    With mm
                        FileGet(Fileno, .ID)
                        FileGet(Fileno, Header)
                        CheckFieldLength(Fileno, Header)
                        Dim namebyte As Byte() = New Byte(Header) {}
                        FileGet(Fileno, namebyte)
                        .Name = System.Text.Encoding.UTF8.GetString(namebyte).Trim()
                        ' Types 3 and 99 keep the three stored colour vectors as they are; glass
                        ' records scale theirs by 1/255.
                        FileGet(Fileno, Lwrk)
                        .Ambient = New Color3d(Lwrk.X, Lwrk.Y, Lwrk.Z)
                        FileGet(Fileno, Lwrk)
                        .Diffuse = New Color3d(Lwrk.X, Lwrk.Y, Lwrk.Z)
                        FileGet(Fileno, Lwrk)
                        .Specular = New Color3d(Lwrk.X, Lwrk.Y, Lwrk.Z)
                        FileGet(Fileno, .AmbientFactor)
                        FileGet(Fileno, .Freshnel)
                        FileGet(Fileno, .Reflection)
                        FileGet(Fileno, .Alpha)
                        FileGet(Fileno, .Ior)
                        FileGet(Fileno, .shinees)
                        FileGet(Fileno, .Roughness)
                        FileGet(Fileno, .Emissive)
                        Dim tindx As Integer = 0

                        ' An index of 0 means no texture; any other value is used as a key in
                        ' surfaceTextures, and a missing key makes the lookup throw.
                        FileGet(Fileno, tindx)
                        If tindx <> 0 Then .MyTexture = surfaceTextures(tindx.ToString)
                        FileGet(Fileno, tindx)
                        If tindx <> 0 Then .MyBumpTexture = surfaceTextures(tindx.ToString)
                        FileGet(Fileno, .BumpMap)


                    End With

                    Materials.Add(mm, mm.ID.ToString(),,)
                Case 1


                    Dim mm As New GlassShader
                    With mm
                        FileGet(Fileno, .ID)

                        FileGet(Fileno, Header)

                        ' Only glass records check for a 0 name bound, which ends the section the
                        ' same way a TypeM of 0 does.
                        If Header = 0 Then
                            FileGet(Fileno, length)
                            Exit Do
                        End If
                        CheckFieldLength(Fileno, Header)
                        Dim namebyte As Byte() = New Byte(Header) {}

                        FileGet(Fileno, namebyte)

                        .Name = System.Text.Encoding.UTF8.GetString(namebyte).Trim()


                        FileGet(Fileno, Lwrk)
                        ' Each component is divided by 255, so a stored (255, 128, 0) becomes (1,
                        ' about 0.502, 0).
                        .Ambient = New Color3d(Lwrk.X / 255, Lwrk.Y / 255, Lwrk.Z / 255)

                        FileGet(Fileno, Lwrk)
                        .Diffuse = New Color3d(Lwrk.X / 255, Lwrk.Y / 255, Lwrk.Z / 255)

                        FileGet(Fileno, Lwrk)
                        .Specular = New Color3d(Lwrk.X / 255, Lwrk.Y / 255, Lwrk.Z / 255)

                        FileGet(Fileno, .AmbientFactor)
                        FileGet(Fileno, .Freshnel)
                        FileGet(Fileno, .Reflection)
                        FileGet(Fileno, .Alpha)
                        FileGet(Fileno, .Ior)
                        FileGet(Fileno, .shinees)
                        FileGet(Fileno, .Roughness)

                    End With

                    Materials.Add(mm, mm.ID.ToString(),,)
            End Select

        Loop
        ' A new name adds this file's object; an existing name keeps the shared object but gives
        ' it this file's ID, while Materials still holds the file's own object under that ID.
        For Each svr As Surface In Materials
            If Not SurfacesMats.Contains(svr.Name) Then
                SurfacesMats.Add(svr, svr.Name,,)
            Else
                CType(SurfacesMats(svr.Name), Surface).ID = svr.ID

            End If
        Next
        ' If the file had no material records, the first shared surface whose name equals li() is
        ' put into Materials under its own ID.
        If Materials.Count = 0 Then
            For Each srf As Surface In SurfacesMats

                If srf.Name = li() Then
                    Materials.Add(srf, srf.ID.ToString(),,)
                    Exit For

                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Throws if the upper bound is below -1 or if bound + 1 bytes exceed the bytes left, LOF -
    ''' Seek + 1, since Seek gives the 1-based next position. With LOF 100 and Seek 91, 10 bytes
    ''' remain: bound 9 passes and bound 10 throws. A bound of -1 means an empty array, and CLng
    ''' stops bound + 1 from overflowing at Integer.MaxValue.
    ''' </summary>
    Private Shared Sub CheckFieldLength(Fileno As Integer, upperBound As Integer)
        If upperBound < -1 OrElse CLng(upperBound) + 1 > LOF(Fileno) - Seek(Fileno) + 1 Then
            Throw New InvalidDataException("Field length exceeds the remaining file data.")
        End If
    End Sub

End Class
