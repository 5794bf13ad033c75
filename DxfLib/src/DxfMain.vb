Imports ObjLib
Imports System.IO
Imports System.Text
Partial Public Class DxfMain


    Private _reader As System.IO.StreamReader
    Private _groupCode As Integer = 0
    Private _currentValue As String = "" ' _currentValue = can contain the returned string as an arrayentry
    Private EntityHandle As Long = 0
    Private _lineCount As Long = 1
    Private _mainForm As Object
    Private Database As Object
    Private EntityObject As Object
    Private _layerName As String = ""
    Private CurrentOwner As String = ""
    Private _defaultText As String = ""
    ' Ayrıstırılacak blok
    Private _currentBlock As Block
    ' Ayrıstırılacak layer lar
    Private CurrentLayer As ObjLib.Layers
    ' ayrıstırılacak ltype lar
    Private _entities As New Collection

    Private EntityCount As Integer = 0

    ' aktive edilcek hatch
    Private CurrentHatch As Hatch

    Public Sub opendxf(ByVal FileName As String, ByVal myMainForm1 As Object, ByVal MyActivedoc1 As Object, ByVal ToolStripKoordinat1 As Object, ByRef ToplamEnt As Integer)


        _mainForm = myMainForm1
        Database = MyActivedoc1

        ' layerları ekleyelim.
        Database.Ltypes.AddLayer()
        ' default ltype ları yükleyelim
        Dim NewType As New CizgiTipi
        ' The three default line types are added with ids 1 to 3 before the file is parsed. They
        ' are present even when the file is rejected as binary.
        NewType.name = ObjLib.DocumentContext.defaultLineTypeName
        NewType.id = 1
        Database.Ltypes.Add(NewType, ObjLib.DocumentContext.defaultLineTypeName)
        NewType = New CizgiTipi
        NewType.name = ObjLib.DocumentContext.defaultLineTypeNameHIDDEN
        NewType.id = 2
        Database.Ltypes.Add(NewType, ObjLib.DocumentContext.defaultLineTypeNameHIDDEN)
        NewType = New CizgiTipi
        NewType.name = ObjLib.DocumentContext.defaultLineTypeNameCENTER
        NewType.id = 3
        Database.Ltypes.Add(NewType, ObjLib.DocumentContext.defaultLineTypeNameCENTER)
        ' Id 3 is the CENTER line type added just above.
        Database.CurrentLtypeId = 3
        EntityCount = 0
        ' bize default proje olustur yazan pencereyi kapatalım
        Database.CloseUntitledProject("")
        EntityObject = ToolStripKoordinat1

        Dim MyFileinfo As IO.FileInfo = New System.IO.FileInfo(FileName)

        Dim f As IO.Stream = Nothing
        Try    'Opens a file to read

            f = IO.File.Open(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)

            ' A binary file gets only a message. No section is parsed, so EntityCount stays 0.
            If (IsBinary(f)) Then
                MsgBox(ObjLib.DocumentContext.GetStr("ERROR_IS_BINARY"))
            Else
                ' The whole file is read a second time here only to size the progress bar. For
                ' example, 5000 lines gives a Maximum of 5002 and a Step of 500, so the bar fills
                ' in about ten steps.
                _lineCount = System.IO.File.ReadAllLines(FileName).Count
                EntityObject.Maximum = _lineCount + 2
                EntityObject.Value = 0
                EntityObject.Step = _lineCount / 10
                EntityObject.Style = System.Windows.Forms.ProgressBarStyle.Continuous

                EntityHandle = 0
                ' True lets a byte order mark override the UTF8 default.
                _reader = New System.IO.StreamReader(f, System.Text.Encoding.UTF8, True)
                ' load first record, partially to test the file type
                readRecord()

                While _currentValue IsNot Nothing

                    ' jump over end action
                    If _currentValue = ObjLib.DocumentContext.endAction Then
                        readRecord()
                    End If

                    ' Stops once the number of lines consumed equals the line count taken before
                    ' parsing.
                    If EntityHandle = _lineCount Then
                        Exit While
                    End If

                    ' A section opens with startAction, and the next record holds the section
                    ' name.
                    If _currentValue = ObjLib.DocumentContext.startAction Then
                        readRecord()
                        Select Case _currentValue

                            ' HEADER Section
                            Case ObjLib.DocumentContext.headerAction
                                ' header section getirir. eof bulana kadar tabloyu okur.
                                readHeader()
                                EntityObject.Value = EntityHandle

                                ' classes section
                            Case ObjLib.DocumentContext.classesAction
                                ' classes section getirir. eof bulana kadar tabloyu okur.
                                readClasses()
                                EntityObject.Value = EntityHandle

                                ' tables section
                            Case ObjLib.DocumentContext.tablesAction
                                ' tables section getirir. eof bulana kadar tabloyu okur.
                                readTables()
                                EntityObject.Value = EntityHandle

                                ' blocks section
                            Case ObjLib.DocumentContext.blocksAction
                                ReadBlocks()
                                EntityObject.Value = EntityHandle

                                ' entities section
                            Case ObjLib.DocumentContext.entitiesAction

                                ' The progress bar is not moved here. It is updated when a later
                                ' section ends or at the end of opendxf.
                                ReadEntities()


                                ' objects section
                            Case ObjLib.DocumentContext.objectsAction
                                'objects section getirir. eof bulana kadar tabloyu okur.
                                ReadObjects()
                                EntityObject.Value = EntityHandle

                            ' Unknown sections are skipped record by record up to their endAction.
                            Case Else
                                ' read until ENDSEC is found
                                Do Until _currentValue Is Nothing OrElse _currentValue = ObjLib.DocumentContext.endAction
                                    readRecord()
                                Loop
                        End Select


                    Else
                        ' Records outside a section start are consumed one at a time so the loop
                        ' keeps advancing.
                        readRecord()

                    End If
                End While


            End If


        Catch fileOpenError As Exception
            ' Any failure while opening or parsing is shown to the user. ToplamEnt is still
            ' assigned below, and the reader is still closed.
            MsgBox(fileOpenError.Message)
        End Try

        ' Bize entity sayısı lazımmış
        ToplamEnt = EntityCount

        ' dosyayı development mod'unda kilitliyor
        If EntityHandle < EntityObject.Maximum Then
            EntityObject.Value = EntityHandle
        End If

        If _reader IsNot Nothing Then
            ' Closing the reader also closes the underlying file stream f. The fields are cleared
            ' so a later call starts with no reader.
            _reader.Close()
            f = Nothing
            _reader = Nothing
        ElseIf f IsNot Nothing Then
            f.Close()
            f = Nothing
        End If


    End Sub

#Region "Private dxf file reading subs"

    'Convert a pair of records for processing
    ' _groupCode     = numeric value of current record type
    ' _currentValue  = the actual current record
    Public Sub readRecord()
        ' Every record is two lines, a numeric group code followed by its value. CInt throws on a
        ' code line that is not numeric, and the Catch in opendxf then reports it.
        _groupCode = CInt(_reader.ReadLine)
        ' At end of stream ReadLine returns Nothing, and that ends the main While loop.
        _currentValue = _reader.ReadLine
        ' EntityHandle counts lines consumed, two per record (group code and value). The main loop
        ' compares it with _lineCount, and it also drives the progress bar.
        EntityHandle += 2
    End Sub

#End Region
#Region "Private dxf reader subs"

    ''' <summary>
    ''' Header records come in pairs: a record naming the variable, then a record with its value.
    ''' Only the names listed below are kept, and everything else is skipped up to endAction.
    ''' </summary>
    Public Sub readHeader()

        Dim newHeaderVariables As New ObjLib.MyHeaderVariables
        Dim DrawingProp As ObjLib.DrawingProperties
        ' second code is always the header variable name
        ' need to align this with the class to get filedvariables
        Do Until _currentValue Is Nothing OrElse _currentValue = ObjLib.DocumentContext.endAction

            Select Case _currentValue

                Case ObjLib.DocumentContext.AcadVerAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.AcadVer = _currentValue

                Case ObjLib.DocumentContext.HandleSeedAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.HandleSeed = _currentValue

                Case ObjLib.DocumentContext.AngbaseAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.Angbase = _currentValue

                Case ObjLib.DocumentContext.AngdirAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.Angdir = _currentValue

                Case ObjLib.DocumentContext.AttModeAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.AttMode = _currentValue

                Case ObjLib.DocumentContext.AUnitsAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.AUnits = _currentValue

                Case ObjLib.DocumentContext.AUprecAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.AUprec = _currentValue

                Case ObjLib.DocumentContext.CeColorAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CeColor = _currentValue

                Case ObjLib.DocumentContext.CeLtScaleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CeLtScale = _currentValue

                Case ObjLib.DocumentContext.CeLweightAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CeLweight = _currentValue

                Case ObjLib.DocumentContext.CeLtypeAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CeLtype = _currentValue

                Case ObjLib.DocumentContext.CLayerAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CLayer = _currentValue

                Case ObjLib.DocumentContext.CMLJustAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CMLJust = _currentValue

                Case ObjLib.DocumentContext.CMLScaleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CMLScale = _currentValue

                Case ObjLib.DocumentContext.CMLStyleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.CMLStyle = _currentValue

                Case ObjLib.DocumentContext.DimStyleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.DimStyle = _currentValue

                Case ObjLib.DocumentContext.TextSizeAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TextSize = _currentValue

                Case ObjLib.DocumentContext.TextStyleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TextStyle = _currentValue

                Case ObjLib.DocumentContext.LUnitsAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.LUnits = _currentValue

                Case ObjLib.DocumentContext.LUprecAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.LUprec = _currentValue

                Case ObjLib.DocumentContext.DwgCodePageAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.DwgCodePage = _currentValue

                Case ObjLib.DocumentContext.ExtnamesAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.Extnames = _currentValue

                Case ObjLib.DocumentContext.InsBaseAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.InsBase = _currentValue

                Case ObjLib.DocumentContext.InsUnitsAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.InsUnits = _currentValue

                Case ObjLib.DocumentContext.LastSavedByAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.LastSavedBy = _currentValue

                Case ObjLib.DocumentContext.LwDisplayAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.LwDisplay = _currentValue

                Case ObjLib.DocumentContext.LtScaleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.LtScale = _currentValue

                Case ObjLib.DocumentContext.PdModeAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.PdMode = _currentValue

                Case ObjLib.DocumentContext.PdSizeAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.PdSize = _currentValue

                Case ObjLib.DocumentContext.PLineGenAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.PLineGen = _currentValue

                Case ObjLib.DocumentContext.PsLtScaleAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.PsLtScale = _currentValue


                Case ObjLib.DocumentContext.TdCreateAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TdCreate = _currentValue

                Case ObjLib.DocumentContext.TduCreateAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TduCreate = _currentValue

                Case ObjLib.DocumentContext.TdUpdateAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TdUpdate = _currentValue

                Case ObjLib.DocumentContext.TduUpdateAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TduUpdate = _currentValue

                Case ObjLib.DocumentContext.TdinDwgAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.TdinDwg = _currentValue

                Case ObjLib.DocumentContext.MeasurementAction

                    ' read next line for value
                    readRecord()
                    newHeaderVariables.Measurement = _currentValue

                Case Else
                    ' skip on to next record - other variables may be valid
                    readRecord()
            End Select
        Loop
        ' Add the variables to the manager
        If newHeaderVariables.Measurement = 0 Then
            newHeaderVariables.Measurement = 2
            ' global ltypes açmak lazim
            ObjLib.DocumentContext.OpenHatchTypes()
        End If
        Database.DetectedHeader = newHeaderVariables
        DrawingProp = New ObjLib.DrawingProperties
        ' Each header value is converted to Integer before being cast to its unit enum. A value
        ' that cannot be converted throws.
        Dim result_int As Integer = newHeaderVariables.LUnits

        DrawingProp.BackColor = New ObjLib.AciColor(0.0F, 0.0F, 0.0F)
        ' DrawingUnits_LengtType
        DrawingProp.DrawingUnits_LengtType = CType(result_int, ObjLib.LinearUnitType)
        result_int = newHeaderVariables.LUprec
        DrawingProp.DrawingUnits_LenghtPrecision = result_int
        result_int = newHeaderVariables.AUnits
        DrawingProp.DrawingUnits_AngleType = CType(result_int, ObjLib.AngleUnitType)
        result_int = newHeaderVariables.AUprec
        DrawingProp.DrawingUnits_AnglePrecision = result_int
        result_int = newHeaderVariables.Angdir
        DrawingProp.DrawingUnits_AngleClockwise = result_int

        ' One separator is swapped for the other before Double.Parse, which uses the current
        ' culture's decimal separator.
        Dim temp1 As String = Replace(newHeaderVariables.CeLtScale, ObjLib.DocumentContext.globalCultureDecSep, ObjLib.DocumentContext.globalCultureDecSep2)
        Dim tempdecimal1 As Double = Double.Parse(temp1)

        result_int = newHeaderVariables.InsUnits
        DrawingProp.DrawingUnits_insertionScale = CType(result_int, ObjLib.DrawingUnits)


        ' The same separator swap applies to LtScale before parsing, and the result becomes the
        ' drawing line-type scale.
        DrawingProp.DrawingUnits_LTscale = Double.Parse(Replace(newHeaderVariables.LtScale, ObjLib.DocumentContext.globalCultureDecSep, ObjLib.DocumentContext.globalCultureDecSep2))

        result_int = newHeaderVariables.Measurement

        DrawingProp.DrawingUnits_iso = result_int

        Database.ProjectProperties = DrawingProp

        ' The parsed line-type scale is also copied to a global setting.
        ObjLib.DocumentContext.globalltscale = Database.ProjectProperties.DrawingUnits_LTscale

    End Sub

    ''' <summary>
    ''' The classes section is not used. Its records are consumed up to endAction.
    ''' </summary>
    Public Sub readClasses()

        Do Until _currentValue Is Nothing OrElse _currentValue = ObjLib.DocumentContext.endAction


            readRecord()

        Loop

    End Sub

    ''' <summary>
    ''' Each table runs from tableAction to endtabAction. The outer loop advances one record after
    ''' each table or stray record, up to endAction.
    ''' </summary>
    Public Sub readTables()

        Do Until _currentValue Is Nothing OrElse _currentValue = ObjLib.DocumentContext.endAction

            If _currentValue = ObjLib.DocumentContext.tableAction Then
                Do Until _currentValue Is Nothing OrElse _currentValue = ObjLib.DocumentContext.endtabAction

                    Select Case _currentValue

                        Case ObjLib.DocumentContext.appidAction
                            ' appid tablosunu oku
                            readRecord()
                            ' Here the group code, not the value, is compared with newtableAction.
                            ' This skips the rest of the appid table.
                            Do Until _groupCode = ObjLib.DocumentContext.newtableAction
                                readRecord()

                            Loop

                            ' section getirir. eof bulana kadar tabloyu okur.
                        Case ObjLib.DocumentContext.dimstyleAction_2
                            ReadDimentionStyles()

                        Case ObjLib.DocumentContext.ltypeAction

                            Dim CurrentLineTypename As String = ObjLib.DocumentContext.StrEmp

                            readRecord()


                            ' Reads the line-type table up to the next record with group code 0.
                            Do Until _groupCode = 0

                                Select Case _groupCode

                                    ' Group 2 is kept only when its value equals layerAction. The
                                    ' handle read under group 5 is then recorded as the owner.
                                    Case 2
                                        ' 5 linetype 2 namn burdan donduruyoruz
                                        If _currentValue = ObjLib.DocumentContext.layerAction Then
                                            _layerName = _currentValue
                                            CurrentOwner = CurrentLineTypename
                                        End If

                                    ' Group 5 carries the handle stored as CurrentLineTypename.
                                    Case 5

                                        ' LType tablosunun numarasını aldık
                                        CurrentLineTypename = _currentValue

                                End Select
                                readRecord()
                            Loop

                            ' Layer tablosuna poziyon ver
                        Case ObjLib.DocumentContext.layerAction
                            ' The layerAction case calls ReadLineType, and the layersAction case
                            ' calls ReadLayers.
                            ReadLineType()
                        Case ObjLib.DocumentContext.layersAction
                            ReadLayers()

                        Case ObjLib.DocumentContext.styleAction
                            ReadTextStyle()


                        Case ObjLib.DocumentContext.ucsAction
                            ' Only one record is consumed. The remaining UCS records are advanced
                            ' through by Case Else.
                            readRecord()

                            ' View tablosu
                        Case ObjLib.DocumentContext.viewAction
                            ' view tablsounu oku
                            readRecord()
                            ' The view table is skipped until a group code equals newtableAction.
                            Do Until _groupCode = ObjLib.DocumentContext.newtableAction
                                readRecord()

                            Loop

                            ' viewport tablosu
                        Case ObjLib.DocumentContext.viewportAction
                            ' view port tablosunu oku
                            readRecord()
                            ' The viewport table is skipped in the same way as the view table.
                            Do Until _groupCode = ObjLib.DocumentContext.newtableAction
                                readRecord()

                            Loop


                        Case Else
                            ' Unmatched records advance one at a time so the inner loop cannot
                            ' stall.
                            readRecord()
                    End Select

                Loop
            End If
            ' This advances past endtabAction, or past a record outside a table, so the outer loop
            ' always moves forward.
            readRecord()


        Loop

    End Sub


#End Region

End Class
