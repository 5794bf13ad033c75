' Parses a text DXF drawing into module-level collections of line types, layers, dimension styles,
' attribute definitions and block definitions, and returns the blocks. opendxfBlocks resets state,
' refuses binary files, then walks the file pair by pair and hands each section to readheader,
' readclasses, readtables or readblok. Every reader shares one cursor, SayacPointCode and
' ReadingLineValue, which only read_ advances. Each reader returns with the cursor on the pair
' that stopped it, and its caller carries on from there. Entities are parsed by readEntity and the
' call_ readers, which add to currentBlok, so they draw only inside call_BLOCK. Line types must be
' loaded before layers and entities look them up.
Imports System.IO
Imports System.Runtime.InteropServices
Imports OpenTK
Imports DotNetCoords
Imports ada

''' <summary>
''' All state lives at module level. The public collections hold the result of the last parse until
''' the next opendxfBlocks or clearCollection. The private fields form a single reader cursor used
''' by every routine below, so only one file can be parsed at a time and no two parses may overlap.
''' </summary>
Public Module ReadBlockList
    ''' <summary>
    ''' Block definitions keyed by block name, holding BlockPrev objects. Filled by call_BLOCK and
    ''' returned by opendxfBlocks. Keys of a VB Collection are case-insensitive, so two names that
    ''' differ only in case count as one block.
    ''' </summary>
    Public MyBlokCollection As Collection
    ''' <summary>
    ''' Attribute definitions keyed by their re-encoded name. call_ATTDEF adds the first definition
    ''' of each name, and ReadAttribute looks names up here to copy the insert point and type.
    ''' </summary>
    Public MyAttributeCollection As Collection
    ''' <summary>
    ''' Dimension styles keyed by style name, added by call_DIMSTYLE after their arrows are built.
    ''' </summary>
    Public MyDimentionStyles As Collection
    ''' <summary>
    ''' Layers keyed by layer name. readEntity indexes it with the trimmed code-8 value, so an
    ''' entity naming a layer not listed here throws inside readEntity's Try.
    ''' </summary>
    Public MyLayerCollection As Collection
    Public MyTextStyleCollection As Collection
    ''' <summary>
    ''' Shared counter. call_BLOCK increments it and uses it as the block ID, and each drawn entity
    ''' increments it too, so IDs are not consecutive. For example, a first block gets 1, two lines
    ''' inside it raise the count to 3, and the next block gets 4.
    ''' </summary>
    Public MyLayerDrawingObjCount As Integer
    ''' <summary>
    ''' Header variables exactly as read, one raw string per variable, replaced as a whole when
    ''' readheader finishes.
    ''' </summary>
    Public MyYeniHeaderVariables As MyHeaderVariables
    ''' <summary>
    ''' Line types keyed by name. Each id equals its 1-based position, so MyLineTypeCollection(1),
    ''' the default used by readEntity, is the first line type stored.
    ''' </summary>
    Public MyLineTypeCollection As Collection


    ' Hatch:
    Enum HatchBoundaryPathTypeFlag
        ''' <summary>
        ''' Values are powers of two so that a boundary path type can combine several of them;
        ''' Default has no bit set.
        ''' </summary>
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
    End Enum

#Region "attributes structure"
    Enum AttributeFlag
        'These are flags and may be bitwise combined:
        Visible = 0
        Hidden = 1
        Constant = 2
        Verify = 4
        Predefined = 8
    End Enum

#End Region

#Region " DXF file Value Read Routine "

    Private ChckPoint As Collection
    ''' <summary>
    ''' Text reader over the open file. It is created in opendxfBlocks, consumed only by read_, and
    ''' set back to Nothing in the Finally block.
    ''' </summary>
    Private layersb As StreamReader
    ''' <summary>
    ''' Block being filled while its entities are read. call_BLOCK sets it before calling
    ''' readEntity(True) and clears it afterwards; every drawing reader adds into it.
    ''' </summary>
    Dim currentBlok As BlockPrev
    ''' <summary>
    ''' Source of layer GlID values. It is reset to 0 per parse, so the first new layer gets 1.
    ''' </summary>
    Dim LayerNameCounter As Integer = 0
    ''' <summary>
    ''' Group code of the current pair. It is 0 at each entity or record boundary, and also after
    ''' end of file, because CInt of a Nothing line gives 0.
    ''' </summary>
    Private SayacPointCode As Integer = 0
    ''' <summary>
    ''' Value line of the current pair, or Nothing once the reader has passed the end of the file.
    ''' </summary>
    Private ReadingLineValue As String = adp.BF()
    ''' <summary>
    ''' Running count of lines consumed by read_, two for each pair.
    ''' </summary>
    Private FileNameLenght As Long = 0
    ''' <summary>
    ''' Total number of lines in the file, set by the counting pass in opendxfBlocks.
    ''' </summary>
    Private GlobalRedingLineNumber As Long = 1
    ''' <summary>
    ''' Set together with currenObjectHandle in readtables when a record's code-2 name equals
    ''' adp.hK_4().
    ''' </summary>
    Private currentBlockName As String = adp.BF()
    Private currenObjectHandle As String = adp.BF()
    ''' <summary>
    ''' Holds the value of the 0-code pair that started the current entity. readEntity chooses the
    ''' entity reader by it and resets it when done.
    ''' </summary>
    Private currenObjectOwnerID As String = adp.BF()

    ''' <summary>
    ''' Gives each parse fresh result collections and resets the cursor fields, so a second call
    ''' does not mix its data with the first. It must run before any reader, because the readers
    ''' index these collections directly.
    ''' </summary>
    Private Sub InitializeCollections()
        MyBlokCollection = New Collection
        MyAttributeCollection = New Collection
        MyDimentionStyles = New Collection
        MyLayerCollection = New Collection
        MyLayerDrawingObjCount = 0
        MyYeniHeaderVariables = New MyHeaderVariables
        MyLineTypeCollection = New Collection
        LayerNameCounter = 0
        ChckPoint = New Collection
        SayacPointCode = 0
        ReadingLineValue = adp.BF()
        FileNameLenght = 0
        GlobalRedingLineNumber = 1
        currentBlockName = adp.BF()
        currenObjectHandle = adp.BF()
        currenObjectOwnerID = adp.BF()
    End Sub

    ''' <summary>
    ''' Returns the populated block collection, or Nothing after a message box if the file cannot be
    ''' opened. A binary file gets a message and an empty collection. An exception not caught inside
    ''' a reader passes out of this function after the Finally block has closed the file.
    ''' </summary>
    Public Function opendxfBlocks(ByVal FileName As String) As Collection

        ' *New Blok Collection 
        MyBlokCollection = New Collection

        ' *Initialize Collections
        InitializeCollections()

        Dim finfo As New FileInfo(FileName)
        ' Open and read file
        Dim filestream As Stream = Nothing

        ' Open the file.
        Try
            ' FileShare.ReadWrite lets the file be read while another program still has it open
            ' for writing.
            filestream = File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try

        Try
        ' IsBinary rewinds the stream to position 0 before returning, so the text reader created
        ' below starts at the first byte.
        If IsBinary(filestream) Then
            MsgBox(Class1.GetStr(adp.HK_3()))
        Else
            ' Counting uses a second, independent stream, so the position of filestream is not
            ' moved. A file of 1000 lines leaves GlobalRedingLineNumber at 1000.
            Using countReader As New StreamReader(New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                GlobalRedingLineNumber = 0
                While countReader.ReadLine() IsNot Nothing
                    GlobalRedingLineNumber += 1
                End While
            End Using
            FileNameLenght = 0
            ' Decodes with Windows code page 1254 unless a byte order mark at the start of the
            ' file names another encoding, because detectEncodingFromByteOrderMarks is True.
            layersb = New StreamReader(filestream, System.Text.Encoding.GetEncoding(1254), True)

            ' First read of the file.
            Call read_() 'Group
            ' Parse the file.
            Dim Flag_ENDSEC As Boolean = False
            ' Each pass either handles a section start or advances one pair. The loop ends at end
            ' of file, at an unrecognised section name, or on the adp.Hk() marker once the blocks
            ' section has been read.
            While ReadingLineValue IsNot Nothing
                ' The adp.Hk() marker left by a section reader is stepped over, and the pair after
                ' it is then tested below as a possible section start. After readblok the same
                ' marker ends the whole parse instead.
                If ReadingLineValue = adp.Hk() Then
                    If Flag_ENDSEC = True Then
                        Exit While
                    Else
                        read_()
                    End If
                End If

                ' A pair whose value is adp.HL() opens a section, and the value of the following
                ' pair names which section it is.
                If ReadingLineValue = adp.HL() Then
                    read_()
                    Dim savesec As String = ReadingLineValue
                    ' Only these four section names are read. Any other name stops the parse, so
                    ' sections after it are never reached.
                    Select Case savesec
                        Case adp.Hl_2()
                            readheader()
                        Case adp.HM()
                            readclasses()
                        Case adp.Hm_2()
                            readtables()
                        Case adp.HN()
                            ' The flag is set before readblok so that when readblok stops on the
                            ' adp.Hk() marker, the check above exits the loop instead of reading
                            ' on.
                            Flag_ENDSEC = True
                            readblok()
                        Case Else
                            Exit While
                    End Select
                Else
                    read_()
                End If

            End While
        End If
        Finally

        ' Close the file.
        If layersb IsNot Nothing Then layersb.Close()
        ' Closing layersb already closes filestream beneath it. A second Close on a stream does
        ' nothing, so both calls are harmless in either order.
        filestream.Close()

        layersb = Nothing
        filestream = Nothing
        End Try

        ' * Return List of Blocks
        Return MyBlokCollection

    End Function

    ''' <summary>
    ''' Drops every result collection. Until opendxfBlocks runs again and rebuilds them, any reader
    ''' that indexes them would fail on Nothing.
    ''' </summary>
    Public Sub clearCollection()

        MyBlokCollection = Nothing
        MyAttributeCollection = Nothing
        MyDimentionStyles = Nothing
        MyLayerCollection = Nothing
        MyYeniHeaderVariables = Nothing
        MyLineTypeCollection = Nothing
        ChckPoint = Nothing

    End Sub

#End Region

#Region " DXF file Read Base Routine "

    ''' <summary>
    ''' Reads one group pair: a code line, then a value line. A code line that is not an integer
    ''' throws InvalidCastException. At end of file both ReadLine calls return Nothing, which CInt
    ''' turns into code 0, so the loops that stop on code 0 also stop at end of file.
    ''' </summary>
    Private Sub read_()
        SayacPointCode = CInt(layersb.ReadLine())
        ReadingLineValue = layersb.ReadLine()
        FileNameLenght += 2
    End Sub

#End Region

#Region "HEADER"

    ''' <summary>
    ''' Reads header variables until the adp.Hk() marker. When a recognised variable name is seen,
    ''' one read_ moves onto its value, which is stored as a raw string. No read_ follows the store,
    ''' so the next pass tests that same value, which normally falls to Case Else and steps on.
    ''' </summary>
    Private Sub readheader()
        Dim tmpMyYeniHeaderVariables As New MyHeaderVariables
        While ReadingLineValue <> adp.Hk()
            Select Case ReadingLineValue
                Case adp.Hn_2()
                    read_()
                    tmpMyYeniHeaderVariables.AcadVer = ReadingLineValue
                Case adp.HO()
                    read_()
                    tmpMyYeniHeaderVariables.HandleSeed = ReadingLineValue
                Case adp.Ho_2()
                    read_()
                    tmpMyYeniHeaderVariables.Angbase = ReadingLineValue
                Case adp.HP()
                    read_()
                    tmpMyYeniHeaderVariables.Angdir = ReadingLineValue
                Case adp.Hp_2()
                    read_()
                    tmpMyYeniHeaderVariables.AttMode = ReadingLineValue
                Case adp.HQ()
                    read_()
                    tmpMyYeniHeaderVariables.AUnits = ReadingLineValue
                Case adp.Hq_2()
                    read_()
                    tmpMyYeniHeaderVariables.AUprec = ReadingLineValue
                Case adp.HR()
                    read_()
                    tmpMyYeniHeaderVariables.CeColor = ReadingLineValue
                Case adp.Hr_2()
                    read_()
                    tmpMyYeniHeaderVariables.CeLtScale = ReadingLineValue
                Case adp.HS()
                    read_()
                    tmpMyYeniHeaderVariables.CeLweight = ReadingLineValue
                Case adp.Hs_2()
                    read_()
                    tmpMyYeniHeaderVariables.CeLtype = ReadingLineValue
                Case adp.HT()
                    read_()
                    tmpMyYeniHeaderVariables.CLayer = ReadingLineValue
                Case adp.Ht_2()
                    read_()
                    tmpMyYeniHeaderVariables.CMLJust = ReadingLineValue
                Case adp.HU()
                    read_()
                    tmpMyYeniHeaderVariables.CMLScale = ReadingLineValue
                Case adp.Hu_2()
                    read_()
                    tmpMyYeniHeaderVariables.CMLStyle = ReadingLineValue
                Case adp.HV()
                    read_()
                    tmpMyYeniHeaderVariables.DimStyle = ReadingLineValue
                Case adp.Hv_2()
                    read_()
                    tmpMyYeniHeaderVariables.TextSize = ReadingLineValue
                Case adp.HW()
                    read_()
                    tmpMyYeniHeaderVariables.TextStyle = ReadingLineValue
                Case adp.Hw_2()
                    read_()
                    tmpMyYeniHeaderVariables.LUnits = ReadingLineValue
                Case adp.HX()
                    read_()
                    tmpMyYeniHeaderVariables.LUprec = ReadingLineValue
                Case adp.Hx_2()
                    read_()
                    tmpMyYeniHeaderVariables.DwgCodePage = ReadingLineValue
                Case adp.HY()
                    read_()
                    tmpMyYeniHeaderVariables.Extnames = ReadingLineValue
                Case adp.Hy_2()
                    read_()
                    tmpMyYeniHeaderVariables.InsBase = ReadingLineValue
                Case adp.HZ()
                    read_()
                    tmpMyYeniHeaderVariables.InsUnits = ReadingLineValue
                Case adp.Hz_2()
                    read_()
                    tmpMyYeniHeaderVariables.LastSavedBy = ReadingLineValue
                Case adp.hA_2()
                    read_()
                    tmpMyYeniHeaderVariables.LwDisplay = ReadingLineValue
                Case adp.ha_3()
                    read_()
                    tmpMyYeniHeaderVariables.LtScale = ReadingLineValue
                Case adp.hB_3()
                    read_()
                    tmpMyYeniHeaderVariables.PdMode = ReadingLineValue
                Case adp.hb_4()
                    read_()
                    tmpMyYeniHeaderVariables.PdSize = ReadingLineValue
                Case adp.hC_3()
                    read_()
                    tmpMyYeniHeaderVariables.PLineGen = ReadingLineValue
                Case adp.hc_4()
                    read_()
                    tmpMyYeniHeaderVariables.PsLtScale = ReadingLineValue
                Case adp.hD_3()
                    read_()
                    tmpMyYeniHeaderVariables.TdCreate = ReadingLineValue
                Case adp.hd_4()
                    read_()
                    tmpMyYeniHeaderVariables.TduCreate = ReadingLineValue
                Case adp.hE_3()
                    read_()
                    tmpMyYeniHeaderVariables.TdUpdate = ReadingLineValue
                Case adp.he_4()
                    read_()
                    tmpMyYeniHeaderVariables.TduUpdate = ReadingLineValue
                Case adp.hF_3()
                    read_()
                    tmpMyYeniHeaderVariables.TdinDwg = ReadingLineValue
                Case Else
                    read_()
            End Select
        End While

        MyYeniHeaderVariables = tmpMyYeniHeaderVariables

        Dim tmpHeaderVar As New DrawingProperties
        Dim tempinteger As Integer

        ' The CInt conversions need integer text in these header variables; a non-numeric value
        ' throws out of readheader. The enum CType casts do not check range, so an out-of-range
        ' number becomes an undefined enum value.
        tempinteger = CInt(tmpMyYeniHeaderVariables.LUnits)
        tmpHeaderVar.BackColor = New AciColor(0.0F, 0.0F, 0.0F)
        tmpHeaderVar.DrawingUnits_LengtType = CType(tempinteger, LinearUnitType)

        tempinteger = CInt(tmpMyYeniHeaderVariables.LUprec)
        tmpHeaderVar.DrawingUnits_LenghtPrecision = tempinteger

        tempinteger = CInt(tmpMyYeniHeaderVariables.AUnits)
        tmpHeaderVar.DrawingUnits_AngleType = CType(tempinteger, AngleUnitType)

        tempinteger = CInt(tmpMyYeniHeaderVariables.AUprec)
        tmpHeaderVar.DrawingUnits_AnglePrecision = tempinteger

        tempinteger = CInt(tmpMyYeniHeaderVariables.Angdir)
        tmpHeaderVar.DrawingUnits_AngleClockwise = tempinteger

        tempinteger = CInt(tmpMyYeniHeaderVariables.InsUnits)
        tmpHeaderVar.DrawingUnits_insertionScale = CType(tempinteger, DrawingUnits)

    End Sub

#End Region

#Region "Section Readers"

    ''' <summary>
    ''' Skips every pair of the section up to the adp.Hk() marker and keeps none of them.
    ''' </summary>
    Private Sub readclasses()

        While Not ReadingLineValue = adp.Hk()
            read_()

        End While
    End Sub

    ''' <summary>
    ''' Walks the tables section until the adp.Hk() marker. A pair valued adp.hf_4() starts an inner
    ''' loop that runs until adp.hL_3(), dispatching on table and record names. The read_ after the
    ''' inner loop steps past the pair that ended it.
    ''' </summary>
    Private Sub readtables()
        While ReadingLineValue <> adp.Hk()
            If ReadingLineValue = adp.hf_4() Then
                While ReadingLineValue <> adp.hL_3()
                    Select Case ReadingLineValue
                        Case adp.hG_3()
                            read_()
                        Case adp.bT_2()
                            call_DIMSTYLE()
                        ' Records are read up to the next 0 code. The latest code-5 value is kept
                        ' as the handle, and when a code-2 name equals adp.hK_4(), that name and
                        ' the handle seen before it are stored. A code 5 that comes after the name
                        ' is not paired with it.
                        Case adp.hg_4()
                            Dim tmphandle As String = adp.BF()
                            read_()
                            While SayacPointCode <> 0
                                Select Case SayacPointCode
                                    Case 2
                                        If ReadingLineValue = adp.hK_4() Then
                                            currentBlockName = ReadingLineValue
                                            currenObjectHandle = tmphandle
                                        End If
                                    Case 5
                                        tmphandle = ReadingLineValue
                                End Select
                                read_()
                            End While
                        ' Pairs are skipped until the value equals adp.hk_2(). One record is then
                        ' handed to call_LTYPE, which returns on the next 0 code, and the Select
                        ' re-tests that pair's value. The layer and style branches below work the
                        ' same way.
                        Case adp.hH_2()
                            While ReadingLineValue <> adp.hk_2()
                                read_()
                            End While
                            call_LTYPE()
                        Case adp.hh_3()
                            While ReadingLineValue <> adp.hk_2()
                                read_()
                            End While
                            call_LAYER_TABLE()
                        Case adp.hI()
                            read_()
                        Case adp.hi_2()
                            While ReadingLineValue <> adp.hk_2()
                                read_()
                            End While
                            call_STYLE_TABLE()
                        Case adp.hJ()
                            read_()
                        Case adp.hj_2()
                            read_()
                        Case Else
                            read_()
                    End Select
                End While
            End If
            read_()
        End While
    End Sub

    ''' <summary>
    ''' Builds one line type from the record at the cursor. The name is taken from the first pair
    ''' whose code equals adp.Fd(). If the header's CeLtScale does not parse, GetDbl gives 0, and
    ''' every type-0 segment of a line type whose name lacks both adp.hl_4() and adp.hM_3() becomes
    ''' 0.
    ''' </summary>
    Private Sub call_LTYPE()
        Dim NewLType As New CizgiTipi
        Dim LTypeScale As Double = GetDbl(CStr(MyYeniHeaderVariables.CeLtScale))
        read_()
        While SayacPointCode <> adp.Fd()
            read_()
        End While
        NewLType.name = ReadingLineValue

        If (ReadingLineValue.Contains(adp.hl_4()) Or ReadingLineValue.Contains(adp.hM_3())) Then
            LTypeScale = 1
        End If

        ' read_ runs before the Select, so the name pair is not looked at again. The loop stops on
        ' the next 0 code, which begins the following record or table marker.
        While SayacPointCode <> 0

            read_()

            Select Case SayacPointCode
                Case 3
                    NewLType.description = ReadingLineValue
                Case 49
                    If NewLType.segments Is Nothing Then NewLType.segments = New Collection
                    ' CDbl follows the current culture and throws on text that does not parse,
                    ' unlike GetDbl. A bad code-49 value therefore leaves call_LTYPE with an
                    ' exception.
                    Dim SegValueOrginal As Double = CDbl(ReadingLineValue)
                    Dim Seg As CizgiTipiSegType = Nothing
                    ' A value without adp.hm_4() becomes a type-0 segment scaled by LTypeScale. A
                    ' value containing it keeps its unscaled number in degerStr as type 1.
                    If ReadingLineValue.Contains(adp.hm_4()) = False Then
                        Seg.Deger = GetDbl(ReadingLineValue) * LTypeScale
                        Seg.type = 0
                    Else
                        Seg.degerStr = SegValueOrginal
                        Seg.type = 1
                    End If
                    NewLType.segments.Add(Seg)
            End Select
        End While

        ' Only the first line type of a given name is stored; later records with the same name
        ' (ignoring case) are read and dropped.
        If NewLType.name IsNot Nothing AndAlso Not MyLineTypeCollection.Contains(NewLType.name) Then
            If NewLType.segments Is Nothing Then NewLType.segments = New Collection

            ' The length is the sum of the absolute segment values, so dashes and gaps both count.
            NewLType.Lenght = 0
            For Each Element As CizgiTipiSegType In NewLType.segments
                NewLType.Lenght += System.Math.Abs(Element.Deger)
            Next

            ' Very short patterns are enlarged a hundredfold. For example, segments 0.1 and -0.05
            ' give a length of 0.15, below 0.4, so they become 10 and -5 and the length becomes
            ' 15. A pattern with no segments is left at length 0.
            If NewLType.segments.Count > 0 And NewLType.Lenght < 0.4 Then
                Dim tmpCollection As New Collection
                Dim ts As CizgiTipiSegType
                For j As Integer = 1 To NewLType.segments.Count
                    ts = NewLType.segments(j)
                    ts.Deger *= 100
                    tmpCollection.Add(ts)
                Next

                NewLType.segments = tmpCollection
                tmpCollection = Nothing

                NewLType.Lenght = 0
                For Each Element As CizgiTipiSegType In NewLType.segments
                    NewLType.Lenght += System.Math.Abs(Element.Deger)
                Next
            End If
            ' id equals the position the entry is about to take, so ids run 1, 2, 3 and so on in
            ' file order.
            NewLType.id = MyLineTypeCollection.Count + 1
            MyLineTypeCollection.Add(NewLType, NewLType.name)
        End If

        NewLType = Nothing

    End Sub

    ''' <summary>
    ''' Reads one layer record up to the next 0 code. Codes 62, 420, 6, 290 and 370 write to the
    ''' layer created by the preceding code 2, so a name must come first in the record. A duplicate
    ''' name creates a layer object that is never stored, so the first definition wins.
    ''' </summary>
    Private Sub call_LAYER_TABLE()
        Dim newLayer As Layers = Nothing
        While SayacPointCode <> 0
            read_()
            Select Case SayacPointCode
                Case 2
                    newLayer = New Layers
                    newLayer.Name = ReadingLineValue
                    If Not MyLayerCollection.Contains(newLayer.Name) Then
                        LayerNameCounter += 1
                        newLayer.GlID = LayerNameCounter
                        MyLayerCollection.Add(newLayer, newLayer.Name)
                    End If
                Case 62
                    ' A negative colour index marks the layer hidden and is used as a positive
                    ' value. For example, -7 sets IsVisible to False and the colour to index 7.
                    Dim clrx As Integer = CInt(ReadingLineValue)
                    If clrx < 0 Then
                        newLayer.IsVisible = False
                        clrx = Math.Abs(clrx)
                    End If
                    newLayer.color = AciColor.FromCadIndex(CShort(clrx))
                Case 420 'True Color Code
                    newLayer.color = AciColor.FromTrueColor(CInt(ReadingLineValue))
                Case 6
                    ' An unknown line type name falls back to the entry keyed adp.CL(); if that
                    ' key is also missing, the indexer throws.
                    If MyLineTypeCollection.Contains(ReadingLineValue) Then
                        newLayer.LineType = CType(MyLineTypeCollection(ReadingLineValue), CizgiTipi)
                    Else : newLayer.LineType = CType(MyLineTypeCollection(adp.CL()), CizgiTipi)
                    End If
                Case 290
                    ' CBool accepts numeric text, so "0" gives False and "1" gives True.
                    newLayer.Plot = CBool(ReadingLineValue)
                Case 370 'Lineweight enumeration value
                    newLayer._LineWeight = CType(CInt(ReadingLineValue), LineWeight)
                Case 70
                Case 1001
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Consumes one style record up to the next 0 code; its values are not kept.
    ''' </summary>
    Private Sub call_STYLE_TABLE()
        While SayacPointCode <> 0
            read_()
            Select Case SayacPointCode
                Case 2

                Case 3
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Skips pairs up to the adp.Hk() marker. At adp.hP_3() it skips to adp.hS_3() and lets
    ''' call_OBJECT_ENTRY consume that entry up to its next 0 code.
    ''' </summary>
    Private Sub readObjects()
        While ReadingLineValue <> adp.Hk()
            Select Case ReadingLineValue
                Case adp.hN_3()
                    read_()
                Case adp.hn_4()
                    read_()
                Case adp.hO_3()
                    read_()
                Case adp.ho_4()
                    read_()
                Case adp.hP_3()
                    While ReadingLineValue <> adp.hS_3()
                        read_()
                    End While
                    call_OBJECT_ENTRY()
                Case adp.hp_4()
                    read_()
                Case adp.hQ_3()
                    read_()
                Case adp.hq_4()
                    read_()
                Case adp.hR_3()
                    read_()
                Case adp.hr_4()
                    read_()
                Case Else
                    read_()
            End Select
        End While
    End Sub

    Private Sub call_OBJECT_ENTRY()
        While SayacPointCode <> 0
            read_()
            Select Case SayacPointCode
                Case 2

                Case 3
            End Select
        End While
    End Sub

#End Region

#Region "Binary Routine"

    ''' <summary>
    ''' Returns True when the first 18 bytes, taken one byte per character, equal adp.hs(). A file
    ''' shorter than 18 bytes gives False. The reader is not closed, because closing a BinaryReader
    ''' closes the stream that opendxfBlocks still reads. The position is set back to 0 so that the
    ''' text reader starts at the first byte.
    ''' </summary>
    Public Function IsBinary(ByVal stream As Stream) As Boolean
        ' ReadBytes returns fewer than 22 bytes when the stream is shorter than that, which is why
        ' the length is checked before indexing.
        Dim reader As New BinaryReader(stream)

        ' get the first bytes from the file
        Dim buf As Byte() = reader.ReadBytes(22)
        If buf.Length < 18 Then
            reader.BaseStream.Position = 0
            Return False
        End If
        ' convert to string
        Dim sb As New System.Text.StringBuilder(18)
        Dim idx As Integer = 0
        While idx <= 17
            ' Only bytes 0 through 17 are compared; any bytes read after them are ignored.
            sb.Append(Chr(buf(idx)))
            idx += 1
        End While
        ' reset the stream position
        reader.BaseStream.Position = 0

        ' check if this is the right string
        Return sb.ToString() = adp.hs_4()
    End Function

#End Region

#Region "DxfObjectReader"

    ''' <summary>
    ''' Steps past the section name pair, then reads entities with ProcessDraw False, so they are
    ''' parsed but none is added to a block.
    ''' </summary>
    Private Sub readentities()
        read_()
        While ReadingLineValue <> adp.Hk()
            readEntity(False)
        End While
    End Sub

    ''' <summary>
    ''' Reads one entity that starts on its 0-code pair. Common properties are gathered into a Line
    ''' used only as a carrier, then the entity name picks a call_ reader. That reader consumes the
    ''' rest of the entity and leaves the cursor on the next 0 code, where the caller's loop
    ''' continues.
    ''' </summary>
    Private Sub readEntity(ByVal ProcessDraw As Boolean)
        currenObjectOwnerID = adp.BF()
        Dim layerobj As New Line
        ' The defaults are colour index 256 and LineWeight.ByLayer; codes 62, 420 and 370 below
        ' replace them when present.
        layerobj._Color = New AciColor(CShort(256))
        layerobj._LineWeight = LineWeight.ByLayer
        ' This line runs before the Try, so an empty MyLineTypeCollection makes it throw straight
        ' out of readEntity and, through opendxfBlocks, to its caller.
        layerobj.MyLineType = CType(MyLineTypeCollection(1), CizgiTipi)
        Try
            ' If the cursor is not on a 0 code, no entity name is captured; the Select below then
            ' normally falls to Case Else and skips to the next 0 code.
            If SayacPointCode = 0 Then
                currenObjectOwnerID = ReadingLineValue
            End If
            read_()
            ' First stage: skips to the first code-100 subclass marker and keeps only the owner
            ' from code 330. The test at the end of each pass stops at end of file, and also on a
            ' 0 code whose value is an empty string.
            While SayacPointCode <> 100
                Select Case SayacPointCode
                    Case 0
                        read_()
                    Case 5
                        read_()
                    Case 102
                        read_()
                    Case 330
                        layerobj.owner = ReadingLineValue
                        read_()
                    Case Else
                        read_()
                End Select
                If SayacPointCode = 0 And ReadingLineValue = Nothing Then Exit While
            End While

            ' Second stage: steps past the first marker and reads common properties up to the next
            ' code 100, leaving the entity-specific pairs for the call_ reader.
            read_()
            While SayacPointCode <> 100
                Select Case SayacPointCode
                    Case 8
                        layerobj._Layer = CType(MyLayerCollection(Trim(ReadingLineValue)), Layers)
                        read_()
                    Case 62
                        ' Val reads the leading number and ignores any text after it, so "7 " and
                        ' "7abc" both give 7.
                        Dim clrindex As Integer = CInt(Val(ReadingLineValue))
                        layerobj._Color = New AciColor(CShort(clrindex))
                        read_()
                    Case 420
                        Dim truecolor As Integer = CInt(ReadingLineValue)
                        layerobj._Color = AciColor.FromTrueColor(truecolor)
                        read_()
                    Case 6
                        If Not MyLineTypeCollection.Contains(ReadingLineValue) Then
                            layerobj.MyLineType = CType(MyLineTypeCollection(1), CizgiTipi)
                        Else
                            layerobj.MyLineType = CType(MyLineTypeCollection(ReadingLineValue), CizgiTipi)
                        End If
                        read_()
                    Case 370
                        layerobj._LineWeight = CType(CInt(ReadingLineValue), LineWeight)
                        read_()
                    Case 48
                        ' A scale that is zero, negative or unparsable, since GetDbl returns 0, is
                        ' replaced by 1.
                        layerobj._LineTypeScale = GetDbl(ReadingLineValue)
                        If layerobj._LineTypeScale <= 0 Then
                            layerobj._LineTypeScale = 1
                        End If
                        read_()
                    Case Else
                        read_()
                End Select
                If SayacPointCode = 0 And ReadingLineValue = Nothing Then Exit While
            End While

            Select Case currenObjectOwnerID
                Case adp.hT_3()
                    call_ARC(layerobj, ProcessDraw)
                Case adp.ht_4()
                    call_ATTDEF(layerobj, ProcessDraw)
                Case adp.hU_3()
                    call_CIRCLE(layerobj, ProcessDraw)
                Case adp.bz()
                    call_ELLIPSE(layerobj, ProcessDraw)
                Case adp.hu_4()
                    call_DIMENSION(layerobj, ProcessDraw)
                Case adp.hV_3()
                    call_INSERT(layerobj, ProcessDraw)
                Case adp.hv_4()
                    call_LINE(layerobj, ProcessDraw)
                Case adp.hW_3()
                    call_LWPOLYLINE(layerobj, ProcessDraw)
                Case adp.hw_4()
                    call_MTEXT(layerobj, ProcessDraw)
                Case adp.hX_3()
                    call_POINT(layerobj, ProcessDraw)
                Case adp.hx_4()
                    call_TEXT(layerobj, ProcessDraw)
                ' An unrecognised entity is skipped: after one read_, and a second one at end of
                ' file, pairs are consumed up to the next 0 code so the caller resumes at an
                ' entity boundary.
                Case Else
                    read_()
                    If SayacPointCode = 0 And ReadingLineValue = Nothing Then read_()
                    If Not (SayacPointCode = 0 And ReadingLineValue = Nothing) Then
                        While SayacPointCode <> 0
                            read_()
                        End While
                    End If
            End Select
        Catch ex As Exception
            ' After an error the cursor may be in the middle of the entity. The caller's loop just
            ' continues from wherever it stopped.
            MsgBox(ex.Message)
        End Try
        layerobj = Nothing
        currenObjectOwnerID = adp.BF()
    End Sub

    ''' <summary>
    ''' Reads one attribute entity that follows an insert, up to the next 0 code. It skips to the
    ''' first code 100 and then takes the name (code 2) and value (code 1). The rest comes from the
    ''' matching definition in MyAttributeCollection.
    ''' </summary>
    Public Function ReadAttribute() As AttributeStructureShort

        Dim Attribute As New AttributeStructureShort
        read_()

        While SayacPointCode <> 100
            read_()
        End While

        While SayacPointCode <> 0
            Select Case SayacPointCode
                Case 2
                    Attribute.Name = ReadingLineValue
                    read_()
                Case 1
                    Attribute.DefaultValue = ReadingLineValue
                    read_()
                Case 70
                    read_()
                Case Else
                    read_()
            End Select
        End While

        ' The name goes through the same Default-bytes-to-UTF-8 conversion as call_ATTDEF, so the
        ' key matches the stored definition. A name with no definition makes the indexer throw,
        ' which call_INSERT catches.
        Dim strd As AttributeStructureShort = CType(MyAttributeCollection(System.Text.Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes(Attribute.Name))), AttributeStructureShort)
        Attribute.InsertPt = strd.InsertPt
        Attribute.Type = strd.Type
        Attribute.TypeValue = strd.TypeValue

        Return Attribute
    End Function

    ''' <summary>
    ''' Consumes pairs up to the next 0 code; codes 2 and 3 are matched but nothing is kept.
    ''' </summary>
    Private Sub call_ENTRY_SKIP()
        While SayacPointCode <> 0
            read_()
            Select Case SayacPointCode
                Case 2

                Case 3
            End Select
        End While
    End Sub

#End Region

#Region "dxf_Blocks"

    ''' <summary>
    ''' Steps past the section name pair, then reads until the adp.Hk() marker. Each adp.hY_3() pair
    ''' starts one block via call_BLOCK, and every other pair is skipped.
    ''' </summary>
    Private Sub readblok()
        read_()
        While ReadingLineValue <> adp.Hk()
            Select Case ReadingLineValue
                Case adp.hY_3()
                    call_BLOCK()
                Case Else
                    read_()
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Reads the block header up to its first 0 code, which begins its first entity. Entities are
    ''' then read with ProcessDraw True into currentBlok until the adp.hy_4() pair is reached.
    ''' </summary>
    Private Sub call_BLOCK()
        read_()
        currentBlok = New BlockPrev
        While SayacPointCode <> 0
            Select Case SayacPointCode
                Case 1
                    read_()
                Case 5
                    read_()
                Case 8
                    read_()
                Case 2
                    currentBlok.Name = ReadingLineValue
                    read_()
                Case 70
                    read_()
                Case 10
                    currentBlok.Origin.X = GetDbl(ReadingLineValue)
                    read_()
                Case 20
                    currentBlok.Origin.Y = GetDbl(ReadingLineValue)
                    read_()
                Case 30
                    currentBlok.Origin.Z = GetDbl(ReadingLineValue)
                    read_()
                Case 3
                    read_()
                Case Else
                    read_()
            End Select
        End While

        ' A later block with a name already stored still has its entities read into currentBlok,
        ' but that block object is never stored, so the first definition wins.
        If Not MyBlokCollection.Contains(currentBlok.Name) Then
            MyLayerDrawingObjCount += 1
            currentBlok.ID = MyLayerDrawingObjCount
            MyBlokCollection.Add(currentBlok, currentBlok.Name)
        End If

        ' Each readEntity call consumes at least the pairs of one entity, which moves the cursor
        ' forward toward the adp.hy_4() pair that ends the block.
        While ReadingLineValue <> adp.hy_4()
            readEntity(True)
        End While

        ' The bounding box is updated only after every entity of the block has been added.
        currentBlok.bboxupdate()
        currentBlok = Nothing
    End Sub

    ''' <summary>
    ''' Consumes pairs up to the next 0 code without keeping any value.
    ''' </summary>
    Private Sub call_RECORD_SKIP()
        While SayacPointCode <> 0
            read_()
            Select Case SayacPointCode
                Case 2

                Case 3
            End Select
        End While
    End Sub

#End Region

#Region "COMMON OBJECTS Routine"

    ' * Read Line : Draw the Line Object via A Block
    Private Sub call_LINE(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        ' Coordinate codes missing from the entity leave that component at its default value.
        Dim tmpstartpt As Vector
        Dim tmpendpt As Vector
        Try
            Dim resolvedusetruecolor As AciColor = Nothing
            Dim tmpentitydata As Collection = Nothing
            read_()
            ' Reads until the next 0 code, which is the start of the following entity; the cursor
            ' is left there for readEntity's caller.
            While Not SayacPointCode = 0
                Select Case SayacPointCode
                    Case 10
                        tmpstartpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        tmpstartpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        tmpstartpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 11
                        tmpendpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 21
                        tmpendpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 31
                        tmpendpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 39
                        Dim tmptickness As Double = GetDbl(ReadingLineValue)
                        read_()
                    ' Codes 1000 and 1040 append to the list created by code 1001, so they need a
                    ' 1001 earlier in the same entity. Without one, Add on Nothing throws and the
                    ' Catch below reports it.
                    Case 1001
                        tmpentitydata = New Collection
                        read_()
                    Case 1000
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case 1040
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            ' Only when drawing into a block is an entity built and counted. Parsing still happens
            ' either way, because the cursor must move past the entity.
            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                'Obje Rengininin belirlenmesi
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)
                Else
                    resolvedusetruecolor = layerobj._Color
                End If

                Dim tmpLine As New Line
                With tmpLine
                    .StartPt = tmpstartpt
                    .EndPt = tmpendpt

                    ._Layer = layerobj._Layer
                    .MyLineType = layerobj.MyLineType
                    ._LineTypeScale = layerobj.LinetypeScale
                    ._LineWeight = layerobj._LineWeight
                    ._Color = resolvedusetruecolor
                    .Type = EntityType.Line

                    .BBoxupdate()
                End With
                ' The block origin goes with the entity to AddEntity, so every entity in the block
                ' is added against the same origin.
                currentBlok.AddEntity(tmpLine, currentBlok.Origin)
                tmpLine = Nothing

                tmpentitydata = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' * Read Hatch
    Private Sub call_HATCH(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim colindex As Integer
        Try
            Dim resolvedusetruecolor As AciColor = Nothing

            ' Reads pairs up to the next 0 code. When drawing, only the count and the resolved
            ' colour are produced; no hatch object is added to the block.
            Call read_()
            Dim List As New ArrayList
            While (Not SayacPointCode = 0)

                Select Case SayacPointCode
                    Case 30
                        Dim Elev As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 91
                        Dim contstrategyinversion As Integer = CInt(Val(ReadingLineValue))

                        While List.Count < contstrategyinversion

                            Select Case SayacPointCode
                                Case 92
                                    Dim rowindex As Integer = CInt(Val(ReadingLineValue))
                                Case 93
                                    colindex = CInt(Val(ReadingLineValue))
                            End Select

                        End While
                    Case 93
                        call_LWP89(colindex)
                        read_()
                    Case 70
                        read_()
                    Case 71
                        read_()
                    Case 75
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                'Obje Rengininin belirlenmesi
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)
                Else
                    resolvedusetruecolor = layerobj._Color
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub call_LWP89(ByVal LinePathCount As Integer)
    End Sub

    ''' <summary>
    ''' Reads the point location up to the next 0 code and, when drawing, adds a PointEnt carrying
    ''' the layer, line weight and colour but no line type.
    ''' </summary>
    Private Sub call_POINT(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim Location2 As Vector
        Try
            read_()

            '--> Location/Vertex
            Dim tmpentitydata As Collection = Nothing

            While Not SayacPointCode = 0
                Select Case SayacPointCode
                    Case 10
                        Location2.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        Location2.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        Location2.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 39
                        Dim tmpthickness As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 1001
                        tmpentitydata = New Collection
                        read_()
                    Case 1000
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case 1040
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            '--> Dedicated Handling of TrueColor and Index Color
            If ProcessDraw Then

                MyLayerDrawingObjCount += 1		'Total Drawing Object Count

                'Color Resolve
                Dim newobjclr As AciColor = Nothing
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    newobjclr = New AciColor(r, g, b)
                Else
                    newobjclr = layerobj._Color
                End If

                Dim newobj As New PointEnt
                With newobj
                    ._x = Location2.X
                    ._y = Location2.Y
                    ._z = Location2.Z
                    ._Layer = layerobj._Layer
                    ._LineWeight = layerobj._LineWeight
                    ._Color = newobjclr

                    .Type = EntityType.Point
                    .BBoxupdate()

                End With
                currentBlok.AddEntity(newobj, currentBlok.Origin)

                newobj = Nothing
            End If
            tmpentitydata = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub call_SOLID(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
    End Sub

    'Lwpolyline
    Private Sub call_LWPOLYLINE(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim X As Double
        Try
            read_()

            Dim Y As Double

            ' * Vertex Count
            Dim vertice_count As Integer = 0

            Dim nvertex As PolylineVertex = Nothing

            ' * is Polyline Closed ?
            Dim bCloseFlag As Boolean = False

            ' * New Line Path Vertexes
            Dim VertexList(0) As PolylineVertex
            ' Collects vertices up to the next 0 code. A vertex is built when a code 20 arrives,
            ' using the most recent code-10 X, so an X with no Y after it adds nothing. Every
            ' vertex gets Z 0.
            While Not SayacPointCode = 0

                Select Case SayacPointCode
                    Case 38
                        Dim Elev As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 39
                        Dim Tickness As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 70    '   * BITMASK - values may be bitmasked.
                        Dim Bitm As Double = Val(ReadingLineValue)
                        ' Bit 1 of the flags closes the polyline. For example, 129 is 128 plus 1,
                        ' so (129 And 1) = 1 and the polyline is closed.
                        If (CInt(Bitm) And 1) = 1 Then bCloseFlag = True
                        Select Case Bitm
                            Case 0
                            Case 1
                                bCloseFlag = True
                            Case 2
                            Case 4
                            Case 8
                            Case 16
                            Case 32
                            Case 64
                        End Select
                        read_()
                    Case 90   ' * 90 	Number of vertices
                        read_()
                    Case 10
                        X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        Y = GetDbl(ReadingLineValue)
                        '--> Construct your vertex
                        nvertex = New PolylineVertex
                        nvertex.Location = New Vector(X, Y, 0)

                        '--> Add the Vertex
                        If vertice_count > VertexList.GetUpperBound(0) Then
                            ' The array grows to twice the count when full. Tracing it: the upper
                            ' bound starts at 0; the second vertex raises it to 2, the fourth to 6
                            ' and the eighth to 14. Unused slots are trimmed after the loop.
                            ReDim Preserve VertexList(vertice_count * 2)
                        End If
                        VertexList(vertice_count) = nvertex
                        vertice_count += 1
                        read_()

                    Case 42
                        If vertice_count > 0 Then
                            ' A bulge applies to the vertex read just before it; a bulge that
                            ' comes before any vertex is ignored.
                            VertexList(vertice_count - 1).Bulge = GetDbl(ReadingLineValue)
                        End If
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            If vertice_count > 0 Then
                ' After this trim the array length equals the vertex count. With no vertices, the
                ' array keeps its single slot, which stays unset.
                ReDim Preserve VertexList(vertice_count - 1)
            End If

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1

                Dim resolvedusetruecolor As AciColor = Nothing
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B

                    resolvedusetruecolor = New AciColor(r, g, b)

                Else : resolvedusetruecolor = layerobj._Color
                End If

                'Line dönderken mevcut katman değerlerini kullan 

                Dim newPolyline As New PolyLineObj

                With newPolyline
                    .Points = VertexList
                    ._Closed = bCloseFlag

                    ._Layer = layerobj._Layer
                    .MyLineType = layerobj.MyLineType
                    ._LineTypeScale = layerobj.LinetypeScale
                    ._LineWeight = layerobj._LineWeight
                    ._Color = resolvedusetruecolor

                    .Type = EntityType.PolyLine
                    .BBoxupdate()
                End With

                currentBlok.AddEntity(newPolyline, currentBlok.Origin)

                newPolyline = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub call_CIRCLE(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim tmp_centerpt As Vector
        Try
            ' The radius starts at 1, and a zero or negative code-40 value is also replaced by 1.
            Dim tmpradius As Double = 1

            read_()

            While Not SayacPointCode = 0
                Select Case SayacPointCode

                    Case 10
                        tmp_centerpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        tmp_centerpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        tmp_centerpt.Z = GetDbl(ReadingLineValue)
                        read_()

                    Case 40
                        tmpradius = GetDbl(ReadingLineValue)
                        If (tmpradius <= 0) Then
                            tmpradius = 1
                        End If
                        read_()

                    Case 39
                        Dim Tickness As Double = GetDbl(ReadingLineValue)
                        read_()

                    Case Else
                        read_()

                End Select
            End While

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                Dim resolvedusetruecolor As AciColor = Nothing
                'Object Color Dec.
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B

                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If


                Dim newCircle As New Circle
                With newCircle
                    .Center = tmp_centerpt
                    ._radius = tmpradius

                    ._Layer = layerobj._Layer
                    .MyLineType = layerobj.MyLineType
                    ._LineTypeScale = layerobj.LinetypeScale
                    ._LineWeight = layerobj._LineWeight
                    ._Color = resolvedusetruecolor
                    .Type = EntityType.Circle
                    .BBoxupdate()

                End With

                currentBlok.AddEntity(newCircle, currentBlok.Origin)
                newCircle = Nothing
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the centre (10/20/30), the major axis point (11/21/31) and the ratio (40) up to the
    ''' next 0 code. When drawing, it adds an Ellipse built from these values.
    ''' </summary>
    Private Sub call_ELLIPSE(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim Starpt As Vector
        Dim Endpt As Vector
        Dim ElipseRatio As Double
        Dim Direction_Vector As Vector
        Try
            ' The ratio stays 1 when the entity has no code 40.
            ElipseRatio = 1
            Dim PartialVariables(1) As Double

            read_()

            While Not SayacPointCode = 0
                Select Case SayacPointCode
                    Case 10
                        Starpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        Starpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        Starpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 11
                        Endpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 21
                        Endpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 31
                        Endpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 40
                        ElipseRatio = GetDbl(ReadingLineValue)
                        read_()
                    Case 41
                        PartialVariables(0) = GetDbl(ReadingLineValue)
                        read_()
                    Case 42
                        PartialVariables(1) = GetDbl(ReadingLineValue)
                        read_()
                    Case 210 'X
                        Direction_Vector.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 220 'Y
                        Direction_Vector.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case Else
                        read_()

                End Select
            End While

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                Dim resolvedusetruecolor As AciColor = Nothing
                'Object Color Dec.
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If


                Dim newEllipse As New Ellipse
                With newEllipse

                    .m_center = Starpt
                    .m_MajorAxisPt = Endpt
                    .Ratio = ElipseRatio

                    ._Layer = layerobj._Layer
                    .MyLineType = layerobj.MyLineType
                    ._LineTypeScale = layerobj.LinetypeScale
                    ._LineWeight = layerobj._LineWeight
                    ._Color = resolvedusetruecolor

                    .Type = EntityType.Ellipse
                    .BBoxupdate()
                End With

                currentBlok.AddEntity(newEllipse, currentBlok.Origin)

                newEllipse = Nothing

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub call_ARC(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Dim tmp_arcstartpt As Vector
        Dim arc_radius As Double
        Dim arc_stang As Double
        Dim arc_endang As Double
        Try

            'Read Angles

            Dim resolvedusetruecolor As AciColor = Nothing

            arc_radius = 1

            read_()
            While Not SayacPointCode = 0
                Select Case SayacPointCode
                    Case 10
                        tmp_arcstartpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        tmp_arcstartpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        tmp_arcstartpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 40
                        arc_radius = GetDbl(ReadingLineValue)
                        If (arc_radius <= 0) Then
                            arc_radius = 1
                        End If
                        read_()
                    Case 39
                        Dim tmpthickness As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 50
                        ' Angles are stored in radians. For example, 90 becomes 90 × π / 180 ≈
                        ' 1.5708.
                        arc_stang = (GetDbl(ReadingLineValue) * System.Math.PI) / 180
                        read_()
                    Case 51
                        arc_endang = (GetDbl(ReadingLineValue) * System.Math.PI) / 180
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                'Obje Rengininin belirlenmesi
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B

                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If

                'Line dönderken mevcut katman değerlerini kullan 

                Dim newArc As New Arc
                With newArc
                    .Center = tmp_arcstartpt
                    ._Radius = arc_radius

                    ._StartAngle = arc_stang
                    ._EndAngle = arc_endang

                    ._Layer = layerobj._Layer
                    .MyLineType = layerobj.MyLineType
                    ._LineTypeScale = layerobj.LinetypeScale
                    ._LineWeight = layerobj._LineWeight
                    ._Color = resolvedusetruecolor
                    .Type = EntityType.Arc

                End With
                currentBlok.AddEntity(newArc, currentBlok.Origin)
                newArc = Nothing
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' * Read Dimenstion
    Private Sub call_DIMENSION(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        ' Reads the shared part of a dimension until a code-100 pair whose value is one of the
        ' seven subclass names tested below. On that pair it stops without reading further, and
        ' the type-specific reader steps past it with its first read_.
        Dim ded As DimensionType
        Try
            Dim resolvedusetruecolor As AciColor = Nothing

            ' *  Same Collector For Dim Types
            Dim tmpstartpt As Vector
            Dim tmpendpt As Vector

            Dim cont As Boolean = False

            Dim Dimen As New DimentionLinear
            read_()
            While Not cont
                Select Case SayacPointCode
                    Case 1  '*	Text string entered explicitly by user.
                        Dim dimentiontext As String = ReadingLineValue
                        read_()
                    Case 2
                        Dim bname As String = ReadingLineValue
                        read_()
                    Case 3   '*   Dimension style name
                        Dim dimstylename As String = ReadingLineValue
                        read_()
                    Case 10  '* X coordinate of first point in the current UCS
                        tmpstartpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20  '* Y coordinate of first point in the current UCS
                        tmpstartpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30  '* Z coordinate of first point in the current UCS
                        tmpstartpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 11  '* X coordinate of second point in the current UCS
                        tmpendpt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 21  '* Y coordinate of second point in the current UCS
                        tmpendpt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 31  '* Z coordinate of second point in the current UCS
                        tmpendpt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 70 '*	Dimension type

                        '--> Get dimension Type
                        Dim dimflag As Integer = CInt(Val(ReadingLineValue))

                        Select Case dimflag
                            Case Is >= 128
                                dimflag -= 128
                                If dimflag >= 64 Then
                                    dimflag -= 64
                                    If dimflag >= 32 Then
                                        dimflag -= 32
                                        ded = CType(dimflag, DimensionType)
                                    End If
                                End If
                                If dimflag >= 32 Then
                                    dimflag -= 32
                                    ded = CType(dimflag, DimensionType)
                                End If
                            Case Is >= 64    ' Ordinate X Type
                                dimflag -= 64
                                If dimflag >= 32 Then
                                    dimflag -= 32
                                    ded = CType(dimflag, DimensionType)
                                End If
                            Case Is >= 32
                                dimflag -= 32
                                ded = CType(dimflag, DimensionType)
                            Case Else
                                ded = CType(dimflag, DimensionType)
                        End Select
                        ded = CType(dimflag, DimensionType)
                        read_()

                    Case 51
                        Dim Dimenlinerotation As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 100  '* Subclass marker
                        Dim subclassmarker As String = ReadingLineValue
                        Select Case subclassmarker
                            Case adp.hZ_3(), adp.hz_4(), adp.IA(), adp.Ia_2(), adp.IB(), adp.Ib_2(), adp.IC_2()
                                cont = True

                        End Select
                    Case Else
                        read_()
                End Select
            End While

            ' Type 0 goes to call_DIMLINEAR and Aligned goes to call_DIMALIGNED. For any other
            ' type nothing more is read here, and the rest of the entity's pairs are left for the
            ' caller's next readEntity call.
            Select Case ded
                Case 0
                    call_DIMLINEAR(Dimen)
                Case DimensionType.Aligned
                    call_DIMALIGNED(Dimen)
            End Select

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                'Obje Rengininin belirlenmesi
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' *  Create Dimen For Aligned Type
    Private Sub call_DIMALIGNED(ByVal Dimen As DimentionLinear)
        ' Reads the two definition points, codes 13/23/33 and 14/24/34, up to the next 0 code.
        read_()

        While Not SayacPointCode = 0
            Select Case SayacPointCode
                Case 13  '*  X coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.X = GetDbl(ReadingLineValue)
                    read_()
                Case 23  '*  Y coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.Y = GetDbl(ReadingLineValue)
                    read_()
                Case 33  '*  Z coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.Z = GetDbl(ReadingLineValue)
                    read_()
                Case 14  '*  X coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.X = GetDbl(ReadingLineValue)
                    read_()
                Case 24  '*  Y coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.Y = GetDbl(ReadingLineValue)
                    read_()
                Case 34  '* Z coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.Z = GetDbl(ReadingLineValue)
                    read_()
                Case Else
                    read_()
            End Select
        End While

    End Sub

    Private Sub call_DIMLINEAR(ByVal Dimen As DimentionLinear)
        read_()

        While Not SayacPointCode = 0
            Select Case SayacPointCode
                Case 13  '*  X coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.X = GetDbl(ReadingLineValue)
                    read_()
                Case 23  '*  Y coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.Y = GetDbl(ReadingLineValue)
                    read_()
                Case 33  '*  Z coordinate of first definition point in the current UCS 
                    Dimen.firstreferencepoint.Z = GetDbl(ReadingLineValue)
                    read_()
                Case 14  '*  X coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.X = GetDbl(ReadingLineValue)
                    read_()
                Case 24  '*  Y coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.Y = GetDbl(ReadingLineValue)
                    read_()
                Case 34  '* Z coordinate of second definition point in the current UCS 
                    Dimen.secondreferencepoint.Z = GetDbl(ReadingLineValue)
                    read_()
                Case 50 '* Dimen line rotation
                    ' The rotation is stored in degrees as read; it is not converted to radians as
                    ' it is in call_ARC.
                    Dimen.Rotation = GetDbl(ReadingLineValue)
                    read_()
                Case Else
                    read_()
            End Select
        End While
    End Sub

    ''' <summary>
    ''' Reads text pairs up to the next 0 code. Position and rotation are held in locals only, and
    ''' rotation stays in degrees. Only the count and the resolved colour come out of this method.
    ''' </summary>
    Private Sub call_TEXT(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Try
            Dim resolvedusetruecolor As AciColor = Nothing

            ' * 2D or 3D points
            Dim pointLocation As Vector
            Dim pointNormal As New Vector(0, 0, 0)

            read_()
            While SayacPointCode <> 0
                Select Case SayacPointCode
                    Case 1
                        Dim textvalue As String = ReadingLineValue
                        read_()
                    Case 10
                        pointLocation.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        pointLocation.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        pointLocation.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 40
                        Dim textheight As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 41
                        read_()
                    Case 50
                        pointNormal.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 7
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            MyLayerDrawingObjCount += 1 'Total Drawing Object Count

            'Obje Rengininin belirlenmesi
            If layerobj._Color.UseTrueColor Then
                Dim r As Byte = layerobj._Color.R
                Dim g As Byte = layerobj._Color.G
                Dim b As Byte = layerobj._Color.B
                resolvedusetruecolor = New AciColor(r, g, b)

            Else
                resolvedusetruecolor = layerobj._Color
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Like call_TEXT, except that the code-50 rotation is converted to radians. Any error here is
    ''' swallowed without a message, unlike most other readers.
    ''' </summary>
    Private Sub call_MTEXT(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Try
            Dim resolvedusetruecolor As AciColor = Nothing

            ' * 2D or 3D points
            Dim pointLocation As Vector
            Dim pointNormal As New Vector(0, 0, 0)

            read_()
            While SayacPointCode <> 0
                Dim textdirection As Vector
                Select Case SayacPointCode
                    Case 1
                        Dim textvalue As String = ReadingLineValue
                        read_()
                    Case 10
                        pointLocation.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        pointLocation.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        pointLocation.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 11
                        textdirection.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 21
                        textdirection.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 31
                        textdirection.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 40
                        Dim textheight As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 41
                        Dim textwidth As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 44
                        Dim linespacing As Double = GetDbl(ReadingLineValue)
                        read_()
                    Case 50
                        pointNormal.Z = (GetDbl(ReadingLineValue) * System.Math.PI) / 180
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            If ProcessDraw Then

                MyLayerDrawingObjCount += 1 'Total Drawing Object Count

                'Obje Rengininin belirlenmesi
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "String Decode Function"

    ''' <summary>
    ''' Strips MTEXT formatting and keeps the plain text. For example, "{\fArial|b0;Hi}\PA\S1/2;"
    ''' becomes "Hi", a line break, then "A1/2". A backslash at the very end ends the text there.
    ''' </summary>
    Public Function DecodeMtext(ByVal Txt As String) As String

        Dim strTemp As String = Txt
        Dim sb As New System.Text.StringBuilder()
        Dim chars As CharEnumerator = strTemp.GetEnumerator()
        While chars.MoveNext()
            Dim c As Char = chars.Current
            If c = "\"c Then
                If chars.MoveNext() Then
                    c = chars.Current
                Else : Return sb.ToString
                End If
                ' Escaped backslashes and braces stay as literal characters. Unescaped braces,
                ' handled further down, are dropped.
                If c = "\"c Or c = "{"c Or c = "}"c Then
                    sb.Append(c)
                ElseIf c = "L"c Or c = "l"c Or c = "O"c Or c = "o"c Or c = "K"c Or c = "k"c Or c = "P"c Or c = "X"c Then
                    If c = "P"c Then
                        sb.Append(Environment.NewLine)
                    End If
                Else
                    ' Any other code runs up to the next ';'. Its characters are dropped, except
                    ' for S, whose stacked text is kept without the ';'. A code with no ';' after
                    ' it ends the text.
                    Dim idx As Boolean = c = "S"c
                    While c <> ";"c
                        If chars.MoveNext() Then
                            c = chars.Current
                        Else : Return sb.ToString
                        End If
                        If idx AndAlso c <> ";"c Then sb.Append(c)
                    End While
                End If
            ElseIf c = "{"c Or c = "}"c Then
                Continue While
            Else
                sb.Append(c)
            End If
        End While
        Return sb.ToString

    End Function

#End Region

    Private Sub call_ATTDEF(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)

        Try
            Dim Attribute As New AttributeStructure
            ' The default text style is fetched late-bound from the active document, using member
            ' names supplied by adp.
            Attribute.TextStyle = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.Ic(), CallType.Get), adp.Dt(), CallType.Get, adp.Fi()), TextStylesInfo)
            Attribute.TextJustification = CStr(0)

            read_()
            While Not SayacPointCode = 0

                Select Case SayacPointCode
                    Case 2
                        ' The raw name is turned into bytes with the system default encoding and
                        ' decoded as UTF-8. ReadAttribute applies the same conversion, so both
                        ' sides produce the same key.
                        Attribute.Name = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.Default.GetBytes((ReadingLineValue.ToString)))
                        read_()

                    Case 3
                        Attribute.Promt = ReadingLineValue
                        read_()

                    Case 1
                        Attribute.DefaultValue = ReadingLineValue
                        read_()

                    Case 70
                        ' Visible is 0, so the OR keeps the value as read. For example, 5 sets
                        ' Invisible and Verify but not Constant.
                        Dim AttFlag As AttributeFlag = AttributeFlag.Visible Or Int(ReadingLineValue)
                        If AttFlag.HasFlag(AttributeFlag.Hidden) Then
                            Attribute.Invisible = True
                        End If
                        If AttFlag.HasFlag(AttributeFlag.Constant) Then
                            Attribute.Constant = True
                        End If
                        If AttFlag.HasFlag(AttributeFlag.Verify) Then
                            Attribute.Verify = True
                        End If
                        read_()
                    Case 10
                        Attribute.InsertPt.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        Attribute.InsertPt.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        Attribute.InsertPt.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 40
                        Attribute.TextHeight = GetDbl(ReadingLineValue)
                        ' A text height that is zero, negative or unparsable is replaced by 2.5.
                        If Attribute.TextHeight <= 0 Then
                            Attribute.TextHeight = 2.5
                        End If
                        read_()
                    Case 50
                        Attribute.TextRotation = GetDbl(ReadingLineValue)
                        read_()
                    Case 72
                        '--> Justification
                        Attribute.TextJustification = ReadingLineValue
                        read_()
                    Case 7
                        ' The style is replaced only when the late-bound check on the document
                        ' returns true for the style name; otherwise the default style fetched
                        ' above is kept.
                        If CBool(CallByName(CallByName(Class1.ActiveDoc1, adp.bu(), CallType.Get), adp.Bi(), CallType.Get, ReadingLineValue)) Then
                            Attribute.TextStyle = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.bu(), CallType.Get), adp.BJ(), CallType.Get, ReadingLineValue), TextStylesInfo)
                        End If
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            ' * Draw The Object
            If ProcessDraw Then

                MyLayerDrawingObjCount += 1	 'Total Drawing Object Count

                Dim resolvedusetruecolor As AciColor = Nothing
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If

                ' Each attribute name is stored once, with String as its value type, and the first
                ' definition wins. It is stored only while drawing, so attributes read with
                ' ProcessDraw False never reach ReadAttribute's lookup.
                If Not MyAttributeCollection.Contains(Attribute.Name) Then
                    Attribute.TypeValue = GetType(String)
                    MyAttributeCollection.Add(Attribute, Attribute.Name)

                End If

                ' Block Ekleme
                If ProcessDraw Then

                    ' * Atribut text hazırlanıyor, Block Object ekleniyor.
                    Dim DefaultText As New TextObj()
                    Dim gch As GCHandle

                    With DefaultText

                        .Origin = New Vector(Attribute.InsertPt.X, Attribute.InsertPt.Y, Attribute.InsertPt.Z)
                        .Type = EntityType.Text
                        ' The placeholder text always goes on the layer keyed adp.Bt(), with
                        ' colour index 256 and the attribute name as its text. The indexer throws
                        ' if that layer is missing.
                        ._Layer = CType(MyLayerCollection(adp.Bt()), Layers)
                        ._Color = New AciColor(CShort(256))
                        .FontSize = CSng(Attribute.TextHeight)

                        .TextStyle = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.Ic(), CallType.Get), adp.Dt(), CallType.Get, adp.Fi()), TextStylesInfo)
                        .textStr = Attribute.Name

                        .Angle = New Vector(0, 0, Attribute.TextRotation)

                    End With

                    gch = New GCHandle
                    ' GCHandle.Alloc keeps DefaultText reachable until the handle is freed.
                    ' Whoever later recovers it from Handle through GCHandle.FromIntPtr is
                    ' responsible for calling Free.
                    gch = GCHandle.Alloc(DefaultText)
                    DefaultText.Handle = GCHandle.ToIntPtr(gch)
                    gch = Nothing

                    DefaultText.AttributeName = Attribute.Name

                    ' The text is added straight into Objects, bypassing AddEntity and the block
                    ' origin it receives.
                    currentBlok.Objects.Add(DefaultText)
                    DefaultText = Nothing
                End If

            End If

            Attribute = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' * Read INSERT OBJECT
    Private Sub call_INSERT(ByVal layerobj As Line, ByVal ProcessDraw As Boolean)
        Try
            Dim Location As Vector
            ' Block Scale Factorial, Default Scale is One.
            Dim Scale As New Vector(1, 1, 1)

            ' Block Name
            Dim BlokName As String = adp.BF()

            ' Extrusion Vector
            Dim Direction_Vector As New Vector(0, 0, 1)
            Dim tmpentitydata As New Collection
            read_()
            ' Reads insert pairs up to the next 0 code. The scale defaults to (1, 1, 1) and the
            ' extrusion to (0, 0, 1) for any axis the entity omits.
            While Not SayacPointCode = 0
                Select Case SayacPointCode
                    '--> Blok ismi
                    Case 2
                        BlokName = ReadingLineValue
                        read_()
                    Case 10
                        Location.X = GetDbl(ReadingLineValue)
                        read_()
                    Case 20
                        Location.Y = GetDbl(ReadingLineValue)
                        read_()
                    Case 30
                        Location.Z = GetDbl(ReadingLineValue)
                        read_()
                    Case 41
                        Scale.X = GetDbl(ReadingLineValue)
                        read_()

                    Case 42
                        Scale.Y = GetDbl(ReadingLineValue)
                        read_()

                    Case 43
                        Scale.Z = GetDbl(ReadingLineValue)
                        read_()

                    Case 50 ' * The rotation value may be negative.
                        Dim InsertionRotation As Double = GetDbl(ReadingLineValue) ' the default is zero
                        read_()

                    Case 210 'X  * Extrusion Direction Vector
                        Direction_Vector.X = GetDbl(ReadingLineValue)
                        read_()

                    Case 220 'Y  * Extrusion Direction Vector
                        Direction_Vector.Y = GetDbl(ReadingLineValue)
                        read_()

                    Case 230 'Z  * Extrusion Direction Vector
                        Direction_Vector.Z = GetDbl(ReadingLineValue)
                        read_()

                    ' * Entity Data 
                    Case 1001
                        ' The values are added without keys, so repeated values are all kept.
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case 1000
                        tmpentitydata.Add(ReadingLineValue)
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            tmpentitydata = Nothing
            Dim objectAttributes As ArrayList = Nothing

            'AttributeLi blocks
            If ReadingLineValue = adp.IE() Then

                objectAttributes = New ArrayList	' * Atribut ise 
                While ReadingLineValue <> adp.Ie_2()
                    '   * Read Objects Parameters
                    objectAttributes.Add(ReadAttribute())

                End While

                read_()

                While Not SayacPointCode = 0
                    read_()
                End While

            End If

            ' * Skip Borders
            If (Left(BlokName, 1) = adp.EF() Or Left(BlokName, 2) = adp.IF_2()) Then

                Exit Sub
            End If

            ' * Drawing Object

            If ProcessDraw Then
                MyLayerDrawingObjCount += 1	    ' * Total Drawing Object Count

                'Color Resolve
                Dim resolvedusetruecolor As AciColor = Nothing
                If layerobj._Color.UseTrueColor Then
                    Dim r As Byte = layerobj._Color.R
                    Dim g As Byte = layerobj._Color.G
                    Dim b As Byte = layerobj._Color.B
                    resolvedusetruecolor = New AciColor(r, g, b)

                Else
                    resolvedusetruecolor = layerobj._Color
                End If

                ' When drawing, the insert only adds to the count and resolves its colour; no
                ' object is added to the block.
                If Not MyBlokCollection.Contains(BlokName) Or Left(BlokName, 1) = adp.EF() Then
                End If

            End If


        Catch ex As Exception
            MsgBox(ex.Message)
            ' On an error, pairs are skipped to the next 0 code so the caller resumes at an entity
            ' boundary.
            While Not SayacPointCode = 0
                read_()
            End While
        End Try

    End Sub

#Region "Matrix Operations"

    ''' <summary>
    ''' A normal exactly equal to (0, 0, 1) returns the point unchanged. Any other normal, including
    ''' (0, 0, 2), goes through the matrix; for (0, 0, 2) it normalises to (0, 0, 1) and gives the
    ''' identity.
    ''' </summary>
    Public Function Transform(ByVal Basepoint As Vector, ByVal Normal1 As Vector) As Vector
        Dim vt As Vector

        If Normal1.X = 0 And Normal1.Y = 0 And _
        Normal1.Z = 1 Then
            vt = Basepoint
        Else
            vt = AxisAlgorithm(Normal1) * Basepoint
        End If

        Return vt
    End Function

    Private Function AxisAlgorithm(ByVal Normal As Vector) As Matrix3

        Normal = Normal.norm()

        Dim ax As New Vector(0, 1, 0)
        Dim az As New Vector(0, 0, 1)

        Dim Basepoint As Vector

        ' When the normal lies within 1/64 of the Z axis in both X and Y, the X axis comes from
        ' (0, 1, 0) × N; otherwise it comes from (0, 0, 1) × N. The Y axis is N × X. For N = (0,
        ' 0, -1) this gives X = (-1, 0, 0) and Y = (0, 1, 0).
        If Math.Abs(Normal.X) < (1 / 64) AndAlso Math.Abs(Normal.Y) < (1 / 64) Then
            Basepoint = Basepoint.crossProduct(ax, Normal)
        Else
            Basepoint = Basepoint.crossProduct(az, Normal)
        End If

        Basepoint = Basepoint.norm()

        Dim Npoint As Vector = Basepoint.crossProduct(Normal, Basepoint)
        Npoint = Npoint.norm()

        ' The matrix columns are the derived X axis, the derived Y axis and the normal. For N =
        ' (0, 0, -1) the columns are (-1, 0, 0), (0, 1, 0) and (0, 0, -1).
        Dim vt As New Matrix3(Basepoint.X, Npoint.X, Normal.X, _
                        Basepoint.Y, Npoint.Y, Normal.Y, _
                        Basepoint.Z, Npoint.Z, Normal.Z)

        Return vt

    End Function

#End Region

#Region "Core Value Convertor Function"

    ' * Read as Double
    Private Function GetDbl(ByVal str As String) As Double
        Dim v As Double
        ' Parsing uses the invariant culture, so "1.5" means 1.5 whatever the system locale.
        ' Signs, exponents and surrounding spaces are accepted, but thousands separators are not.
        ' Unparsable text and Nothing both give 0.
        If Double.TryParse(str, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, v) Then
            Return v
        Else
            Return 0
        End If
    End Function

    ' * Read As Hex / Long Number ( cSize = 64 bit )
    Private Function GetHex(ByVal sstr As String) As String

        Dim sValue As Long
        ' The hex text becomes a 64-bit value, so "FFFFFFFFFFFFFFFF" parses as -1 before
        ' formatting with adp.[If](). On failure the Integer 0 is returned as the string "0".
        If Long.TryParse(sstr, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, sValue) Then
            Return sValue.ToString(adp.[If]())
        Else
            Return 0
        End If

    End Function

#End Region

#Region "Create DimentionStyle Arrows"
    Private Sub call_DIMSTYLE()
        Try
            ' A template style fetched late-bound from the active document supplies every value,
            ' and also the fallback used below when a record value is out of range.
            Dim VariantTyp As Object = CallByName(CallByName(Class1.ActiveDoc1, adp.IG(), CallType.Get), adp.Dt(), CallType.Get, adp.HH())
            Dim Dimcache As DimensionStyle : Dim DXFDimStyle As DimensionStyle

            Dimcache = CType(VariantTyp, DimensionStyle)

            DXFDimStyle = New DimensionStyle
            DXFDimStyle.TextStyle = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.Ic(), CallType.Get), adp.Dt(), CallType.Get, adp.Fi()), TextStylesInfo)

            DXFDimStyle.DimArrow1 = Dimcache.DimArrow1
            DXFDimStyle.DimArrow2 = Dimcache.DimArrow2
            DXFDimStyle.LeaderArrow = Dimcache.LeaderArrow

            DXFDimStyle.DimLineColor = Dimcache.DimLineColor
            DXFDimStyle.ExtLineColor = Dimcache.ExtLineColor
            DXFDimStyle.MarkerType = Dimcache.MarkerType

            DXFDimStyle.ExtLineOffset = Dimcache.ExtLineOffset
            DXFDimStyle.ExtLineExtend = Dimcache.ExtLineExtend
            DXFDimStyle.CenterMarkSize = Dimcache.CenterMarkSize


            DXFDimStyle.ArrowSize = Dimcache.ArrowSize
            DXFDimStyle.DimArrow1.Name = Dimcache.DimArrow1.Name
            DXFDimStyle.DimArrow2.Name = Dimcache.DimArrow2.Name

            DXFDimStyle.TextStyle.Name = Dimcache.TextStyle.Name
            DXFDimStyle.TextColor = Dimcache.TextColor
            DXFDimStyle.TextHeight = Dimcache.TextHeight
            DXFDimStyle.DIMJUST = Dimcache.DIMJUST

            DXFDimStyle.DIMTAD = Dimcache.DIMTAD
            DXFDimStyle.TextOffset = Dimcache.TextOffset

            DXFDimStyle.DimLengthUnits = Dimcache.DimLengthUnits
            DXFDimStyle.LengthPrecision = Dimcache.LengthPrecision
            DXFDimStyle.DecimalSeparator = Dimcache.DecimalSeparator
            DXFDimStyle.DimScaleLinear = Dimcache.DimScaleLinear
            DXFDimStyle.DimAngularUnits = Dimcache.DimAngularUnits
            DXFDimStyle.AngularPrecision = Dimcache.AngularPrecision
            DXFDimStyle.DimScaleOverall = Dimcache.DimScaleOverall

            ' Skips to the adp.hk_2() pair, then reads one record up to the next 0 code,
            ' overriding template values code by code.
            While ReadingLineValue <> adp.hk_2()
                read_()

            End While

            While SayacPointCode <> 0
                Select Case SayacPointCode
                    Case 2
                        DXFDimStyle.name = ReadingLineValue
                        read_()
                    Case 40
                        DXFDimStyle.DimScaleOverall = GetDbl(ReadingLineValue)
                        ' An overall scale of zero or below falls back to the template's value;
                        ' arrow size, offsets, extension and text height fall back only when
                        ' negative, so 0 is kept for them.
                        If DXFDimStyle.DimScaleOverall <= 0 Then DXFDimStyle.DimScaleOverall = Dimcache.DimScaleOverall
                        read_()
                    Case 41
                        DXFDimStyle.ArrowSize = GetDbl(ReadingLineValue)
                        If DXFDimStyle.ArrowSize < 0 Then DXFDimStyle.ArrowSize = Dimcache.ArrowSize
                        read_()
                    Case 42
                        DXFDimStyle.ExtLineOffset = GetDbl(ReadingLineValue)
                        If DXFDimStyle.ExtLineOffset < 0 Then DXFDimStyle.ExtLineOffset = Dimcache.ExtLineOffset
                        read_()
                    Case 43
                        read_()
                    Case 44
                        DXFDimStyle.ExtLineExtend = GetDbl(ReadingLineValue)
                        If DXFDimStyle.ExtLineExtend < 0 Then DXFDimStyle.ExtLineExtend = Dimcache.ExtLineExtend
                        read_()
                    Case 45
                        read_()
                    Case 46
                        read_()
                    Case 140
                        DXFDimStyle.TextHeight = GetDbl(ReadingLineValue)
                        If DXFDimStyle.TextHeight < 0 Then DXFDimStyle.TextHeight = Dimcache.TextHeight
                        read_()
                    Case 141
                        DXFDimStyle.CenterMarkSize = GetDbl(ReadingLineValue)
                        read_()
                    Case 144
                        DXFDimStyle.DimScaleLinear = GetDbl(ReadingLineValue)
                        ' A linear scale of zero or below becomes 1, not the template's value.
                        If DXFDimStyle.DimScaleLinear <= 0 Then DXFDimStyle.DimScaleLinear = 1
                        read_()
                    Case 147
                        DXFDimStyle.TextOffset = GetDbl(ReadingLineValue)
                        If DXFDimStyle.TextOffset < 0 Then DXFDimStyle.TextOffset = Dimcache.TextOffset

                        read_()
                    Case 176
                        Dim Dimlineclr As Integer = CInt(Val(ReadingLineValue))
                        DXFDimStyle.DimLineColor = New AciColor(CShort(Dimlineclr))
                        read_()

                    Case 177
                        Dim Extlineclr As Integer = CInt(Val(ReadingLineValue))
                        DXFDimStyle.ExtLineColor = New AciColor(CShort(Extlineclr))
                        read_()
                    Case 178
                        Dim DimTextClr As Integer = CInt(Val(ReadingLineValue))
                        DXFDimStyle.TextColor = New AciColor(CShort(DimTextClr))
                        read_()
                    Case 179
                        ' Negative precisions are ignored and the template's value is kept.
                        If GetDbl(ReadingLineValue) >= 0 Then DXFDimStyle.AngularPrecision = CShort(GetDbl(ReadingLineValue))
                        read_()
                    Case 271
                        If GetDbl(ReadingLineValue) >= 0 Then DXFDimStyle.LengthPrecision = CShort(GetDbl(ReadingLineValue))
                        read_()
                    Case 275
                        DXFDimStyle.DimAngularUnits = CType(GetDbl(ReadingLineValue), AngleUnitType)
                        read_()
                    Case 276
                        DXFDimStyle.FractionalType = CType(GetDbl(ReadingLineValue), FractionFormatType)
                        read_()
                    Case 277
                        DXFDimStyle.DimLengthUnits = CType(GetDbl(ReadingLineValue), LinearUnitType)
                        read_()
                    Case 278
                        ' The value is a character code, so 46 gives "." and 44 gives ",".
                        DXFDimStyle.DecimalSeparator = Chr(CInt(Val(ReadingLineValue)))
                        read_()
                    Case 280
                        DXFDimStyle.DIMJUST = CInt(ReadingLineValue)
                        read_()
                    Case 340
                        ' Code 340 resets the style to the document default; the referenced handle
                        ' itself is not looked up.
                        DXFDimStyle.TextStyle = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.Ic(), CallType.Get), adp.Dt(), CallType.Get, adp.Fi()), TextStylesInfo)
                        read_()
                    Case 341 'textline type
                        read_()
                    Case 342 'arrow 1
                        read_()
                    Case 343 'arrow 2
                        read_()
                    Case 344
                        read_()
                    Case 346
                        read_()
                    Case 347
                        read_()
                    Case 371
                        DXFDimStyle.DimLineLineweight = CInt(Val(ReadingLineValue))
                        read_()
                    Case 372
                        DXFDimStyle.ExtLineLineweight = CType(CInt(Val(ReadingLineValue)), LineWeight)
                        read_()
                    Case Else
                        read_()
                End Select
            End While

            ' A record with no name advances one more pair and exits, so the cursor ends one pair
            ' beyond the 0 code that ended the record.
            If DXFDimStyle.name Is Nothing Then read_() : Exit Sub
            ' A style whose lowercased name equals adp.Ig_2() is read but not stored and gets no
            ' arrows.
            If LCase(DXFDimStyle.name) <> adp.Ig_2() Then
                ' *  Create New Arrows
                DimentionModule.CreateDimArrows(DXFDimStyle.name)

                ' All three arrows are looked up with the same block key, adp.HF() joined to the
                ' style name, so they refer to whatever that lookup returns. Each is filled with
                ' the dimension line colour and drawn.
                DXFDimStyle.LeaderArrow = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.EB(), CallType.Get), adp.Dt(), CallType.Get, adp.HF() & DXFDimStyle.name), Block)
                DXFDimStyle.DimArrow1 = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.EB(), CallType.Get), adp.Dt(), CallType.Get, adp.HF() & DXFDimStyle.name), Block)
                DXFDimStyle.DimArrow2 = CType(CallByName(CallByName(Class1.ActiveDoc1, adp.EB(), CallType.Get), adp.Dt(), CallType.Get, adp.HF() & DXFDimStyle.name), Block)

                DXFDimStyle.LeaderArrow.colorfilled = DXFDimStyle.DimLineColor
                DXFDimStyle.DimArrow1.colorfilled = DXFDimStyle.DimLineColor
                DXFDimStyle.DimArrow2.colorfilled = DXFDimStyle.DimLineColor

                DXFDimStyle.LeaderArrow.Draw()
                DXFDimStyle.DimArrow1.Draw()
                DXFDimStyle.DimArrow2.Draw()
                ' Adding a style name that is already present throws from Collection.Add, and the
                ' Catch below reports it.
                MyDimentionStyles.Add(DXFDimStyle, DXFDimStyle.name)
            End If

            DXFDimStyle = Nothing

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
#End Region

End Module
