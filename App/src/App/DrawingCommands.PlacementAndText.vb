' Places new entities in the drawing from the command state held on the main form: a Direk snapped
' onto the selected profile, an entity at a picked polyline point, a point at the mouse, and
' single-line, multi-line and attribute texts; it also commits edits to existing texts. Each
' creator reads the active layer style, takes an id from GeometryHelpers.GetGlID (0 while block
' editing), builds the entity through ENHObj or a constructor and registers it with AddEntity.
' Most then repaint and end the command by setting DrawingMode to 0 and shrinking
' CadPolylinePoints to one element. Option Compare Text makes comparisons such as those against
' txtBOS case-insensitive.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports OpenTK.Graphics.OpenGL
Imports ObjLib
Imports System.Math
Imports System.Xml.XPath
Imports OpenTK
Imports OpenTK.GLControl
Imports WeifenLuo.WinFormsUI.Docking
Namespace App
Partial Friend Module DrawingCommands
#Region "Draw Layouts"

    ''' <summary>
    ''' Creates a Direk on the selected ENH profile at the clicked X, but only in DrawingMode 48 and
    ''' only when the click lands on a profile segment and next to a qualifying coordinate point;
    ''' otherwise it shows a message or jumps to ende.
    ''' </summary>
    Public Sub PlaceDirekOnProfile()
        Dim intersectPoint As Vector
        Dim intersection_bool As Boolean

        Dim mLayer As Layers = Nothing
        Dim mColor As AciColor = New AciColor
        Dim mTip As CizgiTipi = Nothing
        Dim mWeight As LineWeight = ObjLib.LineWeight.ByLayer
        ' Colour, line type and weight come from the active style, but the layer is then replaced
        ' by the fixed drawing layer on the next line.
        Call ReadActiveLayerStyle(mLayer, mColor, mTip, mWeight)
        mLayer = RibbonSetup.MainForm.activePage.LayerCollection(DRAWING_LAYER.dLayer)
        Dim mHand As Integer = GeometryHelpers.GetGlID
        ' While a block is being edited the id is 0 instead of a fresh GL id; the same rule is
        ' repeated in every creator below.
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0

        Dim sectionScale = If(AlnoRen.MainForm.ENHObj IsNot Nothing, AlnoRen.MainForm.ENHObj.GenelAlan_Olcek, Nothing)
        Dim mHeight As Double = 12 * sectionScale
        Dim blPt As Vector = RibbonSetup.MainForm.RawCoord
        ' trPt is fixed 100 units above the raw click Y, so it does not follow the later snap of
        ' blPt.Y onto the profile.
        Dim trPt As Vector = RibbonSetup.MainForm.RawCoord + New Vector(0.0, 100.0, 0.0)

        Select Case RibbonSetup.MainForm.DrawingMode
            Case 48
                Dim mOrigin As Double = 0.0

                If AlnoRen.MainForm.ENHObj IsNot Nothing Then
                    Dim mObjKoordinatlar() As KotPtStructure = RibbonSetup.MainForm.SecilenENHProfilObj.KotlandirmaKoordinatlari
                    Dim mObjDirekler As List(Of Direk) = RibbonSetup.MainForm.SecilenENHProfilObj.DirekListesi
                    Dim mySegmentPts(1) As Vector
                    Dim polyLinePts(1) As Vector
                    ' A vertical probe line through the click X, long enough in Y to cross any
                    ' profile segment under it.
                    polyLinePts(0) = New Vector(blPt.X, 10000, 0)
                    polyLinePts(1) = New Vector(blPt.X, -10000, 0)
                    Dim isOntheDirek As Boolean = False
                    For i = 0 To mObjKoordinatlar.Count - 2
                        mySegmentPts(0) = mObjKoordinatlar(i).Gercek_Coord
                        mySegmentPts(1) = mObjKoordinatlar(i + 1).Gercek_Coord
                        ' The first profile segment crossed by the probe, within both segments'
                        ' bounds, gives the Y used as the Direk base.
                        If GeometryHelpers.intersection_line_line_no_bbox(mySegmentPts(0), mySegmentPts(1), polyLinePts(0), polyLinePts(1), intersectPoint, intersection_bool) = True Then
                            If GeometryHelpers.IntersectionBoundControl(mySegmentPts(0), mySegmentPts(1), polyLinePts(0), polyLinePts(1), intersectPoint) = True Then
                                mOrigin = intersectPoint.Y
                                blPt.Y = mOrigin
                                isOntheDirek = True
                                Exit For
                            End If
                        End If
                    Next
                    ' When no segment is crossed, control jumps to ende, which also skips the list
                    ' update, the repaint and the DrawingMode reset at the end.
                    If isOntheDirek = False Then GoTo ende
                    If isOntheDirek = True Then
                        ' A 16-pixel tolerance converted to drawing units; at ScaleFactor.X = 4 it
                        ' is 4 units, and the snap further down uses twice that, 8 units.
                        Dim pixSenstivity As Double = 16 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
                        Dim nokBelow As KotPtStructure = Nothing
                        Dim nokAbove As KotPtStructure = Nothing
                        Dim nextSegIsDirek As Boolean = False
                        Dim isDirekPoint As Boolean = False
                        Dim bpFound As Boolean = False
                        ' Finds nokAbove: the first coordinate with a nonzero SomeNo whose X is at
                        ' or right of the click. bpFound is set when a Direk StartPt.X lies within
                        ' 0.01 of that X; either way the search stops at this first match.
                        For i = 0 To mObjKoordinatlar.Count - 1
                            If mObjKoordinatlar(i).SomeNo <> 0 Then
                                Dim mPtX As Double = mObjKoordinatlar(i).Gercek_Coord.X
                                If blPt.X <= mPtX Then
                                    nokAbove = mObjKoordinatlar(i)
                                    For k = 0 To mObjDirekler.Count - 1
                                        Dim direkPosX As Double = CType(mObjDirekler(k), Line).StartPt.X
                                        If Abs(direkPosX - mPtX) < 0.01 Then
                                            bpFound = True
                                            GoTo bpOK1
                                        End If
                                    Next
                                    Exit For
                                End If
                            End If
                        Next
bpOK1:
                        ' For nokAbove numbered 2 or more, looks for the point numbered one lower
                        ' at or left of the click and sets nextSegIsDirek when a Direk already
                        ' stands at its X.
                        If nokAbove.SomeNo > 1 Then
                            For i = 0 To mObjKoordinatlar.Count - 1
                                If mObjKoordinatlar(i).SomeNo = (nokAbove.SomeNo - 1) Then
                                    Dim mPtX As Double = mObjKoordinatlar(i).Gercek_Coord.X
                                    If blPt.X >= mPtX Then
                                        nokBelow = mObjKoordinatlar(i)
                                        For j = 0 To mObjDirekler.Count - 1
                                            Dim direkPosX As Double = CType(mObjDirekler(j), Line).StartPt.X
                                            If Abs(direkPosX - mPtX) < 0.01 Then
                                                nextSegIsDirek = True
                                                GoTo bpOK2
                                            End If
                                        Next
                                        Exit For
                                    End If
                                End If
                            Next
                        End If

bpOK2:
                        If bpFound = False Then
                            For i = 0 To mObjKoordinatlar.Count - 1
                                ' Because of the Or, a nokBelow with SomeNo 0 lets every
                                ' coordinate pass; the click then counts as a Direk point if it
                                ' lies within 0.1 of any coordinate X.
                                If mObjKoordinatlar(i).SomeNo = nokBelow.SomeNo Or nokBelow.SomeNo = 0 Then
                                    Dim mPtX As Double = mObjKoordinatlar(i).Gercek_Coord.X
                                    If Abs(blPt.X - mPtX) < 0.1 Then
                                        isDirekPoint = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' Placement goes ahead only when a Direk stands at the lower neighbour or
                        ' the click sits on a coordinate point; bpFound alone is not enough. Both
                        ' rejections leave DrawingMode and CadPolylinePoints unchanged.
                        If nextSegIsDirek = False And isDirekPoint = False Then
                            MsgBox(KotlandirilSecilenNok_, MsgBoxStyle.OkOnly)
                            Exit Sub
                        End If
                        If isDirekPoint = False AndAlso (nextSegIsDirek = False And bpFound = False) Then
                            MsgBox(KotlandirilSecilenNok_, MsgBoxStyle.OkOnly)
                            Exit Sub
                        End If

                        Dim Direk1 As Object = AlnoRen.MainForm.ENHObj.Direk_Ekle(mHand, mLayer, mColor, mWeight)
                        ' The Direk is built as a polyline element from blPt (snapped Y) to trPt,
                        ' linked to the object returned by Direk_Ekle.
                        Dim mMainPLn As Object = AlnoRen.MainForm.ENHObj.PolylineElemanizi_Ekle(mHand, blPt, trPt, Direk1, mLayer, mColor, ObjLib.LineWeight.ByLayer, mTip)

                        '****** MODULE 48 *********PROFIL ÜZERINDE DIREKI IRTIFA TASIMA*************
                        Dim direkObj = CType(mMainPLn, Direk)
                        ' The length is taken from the draft Direk held on the main form.
                        direkObj.DirekBoyu = RibbonSetup.MainForm.TaslakDirek.DirekBoyu

                        ' Snaps the start X to the first coordinate within 2 * pixSenstivity of
                        ' the click and records that coordinate in SomeNokta. With no such
                        ' coordinate the unsnapped X is kept and SomeNokta is not set.
                        For i = 0 To mObjKoordinatlar.Count - 1
                            Dim mPtX As Double = mObjKoordinatlar(i).Gercek_Coord.X
                            If Abs(blPt.X - mPtX) < 2 * pixSenstivity Then
                                CType(direkObj, Line).StartPt.X = mPtX
                                direkObj.SomeNokta = mObjKoordinatlar(i)
                                Exit For
                            End If
                        Next
                        ' Project-level settings are copied onto the new Direk; TraversTertipTipi
                        ' is read from the Project just assigned, so this order must be kept.
                        direkObj.TipProje = AlnoRen.MainForm.ENHObj.Project
                        direkObj.TypeAlt = MainEntGuids.direk
                        direkObj.Direktasiyicitip = AlnoRen.MainForm.ENHObj.Direktasima_NoDirek
                        direkObj.TraversTertipTipi = direkObj.TipProje.traversTertibi
                        direkObj.TemelZeminTip = enhZeminTip.DiG_ZeminTipi
                        AddEntity(direkObj)

                        ' The bounding box and geometry are rebuilt after AddEntity so the new
                        ' start X and properties are drawn.
                        direkObj.BBoxupdate()
                        direkObj.regen()

                        ' The profile is made current and its change check run, then the ENH form
                        ' is marked as changed so the edit is tracked.
                        RibbonSetup.MainForm.SecilenENHProfilObj.MakeCurrentProfil()
                        RibbonSetup.MainForm.SecilenENHProfilObj.Degisiklik_YapildiMi()

                        GeometryHelpers.ActiveMainform1.ActiveENHform.Set_Degisiklik()
                        direkObj.HesaplamaYapildi = True

                    End If
                End If
        End Select
        ' Shared finish: refresh the entity list, repaint, store the background image and reset
        ' the command state.
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
ende:
    End Sub
    ''' <summary>
    ''' Adds an element through CizgiElemanizi_Ekle at the point stored in CadPolylinePoints(1);
    ''' that slot must have been filled first, because after the reset at the end only index 0
    ''' exists.
    ''' </summary>
    Public Sub PlaceEntityAtPolyline()
        Dim mLayer As Layers = Nothing
        Dim mColor As AciColor = New AciColor
        Dim mTip As CizgiTipi = Nothing
        Dim mWeight As LineWeight = ObjLib.LineWeight.ByLayer
        Call ReadActiveLayerStyle(mLayer, mColor, mTip, mWeight)
        Dim mHand As Integer = GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0
        Dim P1 As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim L1 As Object = AlnoRen.MainForm.ENHObj.CizgiElemanizi_Ekle(mHand, P1, mLayer, mColor, mTip, mWeight)
        ' The list is refreshed and the view repainted before AddEntity registers the new element.
        RibbonSetup.MainForm.CizimListUpdate(0)

        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

        AddEntity(L1)

        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
    End Sub
    ''' <summary>
    ''' Adds a point element at the current mouse position with the active style, then repaints and
    ''' ends the command.
    ''' </summary>
    Public Sub PlaceEntityAtMouse()
        Dim mLayer As Layers = Nothing
        Dim mColor As AciColor = New AciColor
        Dim mTip As CizgiTipi = Nothing
        Dim mWeight As LineWeight = ObjLib.LineWeight.ByLayer
        Call ReadActiveLayerStyle(mLayer, mColor, mTip, mWeight)
        Dim mHand As Integer = GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0
        Dim plocation As Vector = RibbonSetup.MainForm.newMousePt
        Dim Point1 As Object = AlnoRen.MainForm.ENHObj.NoktaElemanizi_Ekle(mHand, plocation, mLayer, mColor, mTip, mWeight)
        RibbonSetup.MainForm.CizimListUpdate(0)

        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

        AddEntity(Point1)

        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
    End Sub
    ''' <summary>
    ''' Creates a TextObj from the draft text; when the draft text equals txtBOS nothing is created,
    ''' but the repaint and command reset still run.
    ''' </summary>
    Public Sub CreateTextFromTaslak()
        If RibbonSetup.MainForm.TaslakText.textStr <> txtBOS Then
            Dim textLayer As Layers = Nothing
            Dim textColor As AciColor = New AciColor(256S)
            Dim Ctip As CizgiTipi = Nothing
            Dim weight As LineWeight = ObjLib.LineWeight.ByLayer
            Dim contents As String = RibbonSetup.MainForm.TaslakText.textStr
            Dim mTextStyle As TextStylesInfo = RibbonSetup.MainForm.TaslakText.TextStyle
            Dim mayla As Vector = RibbonSetup.MainForm.TaslakText.Angle
            Dim mHeight As Double = RibbonSetup.MainForm.TaslakText.FontSize
            Dim isMtext As Boolean = False
            Dim bm As String = txtBOS
            ' Multi-line input is packed into one string with isMtext set. For "AB" CrLf "CD" the
            ' parts give "Text|0" & "AB|" & "CD|", the last "|" is dropped and "|0" appended:
            ' "Text|0AB|CD|0". Stray vbCr left in a part is replaced with txtBOS.
            Dim txtSplt() As String = Split(contents, vbCrLf)
            If txtSplt.Count > 1 Then
                isMtext = True
                bm = "Text|0"
                For i = 0 To txtSplt.Count - 1
                    txtSplt(i) = Replace(txtSplt(i), vbCr, txtBOS)
                    bm += txtSplt(i) & "|"
                Next
                bm = VB.Left(bm, Len(bm) - 1)
                bm += "|0"
                contents = bm
            End If
            Call ReadActiveLayerStyle(textLayer, textColor, Ctip, weight)
            Dim mHand As Integer = GeometryHelpers.GetGlID
            If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0
            ' DrawingMode_alt is passed with the draft origin, style, height and angle vector.
            Dim textInfo As New TextObj(RibbonSetup.MainForm.TaslakText.Origin, RibbonSetup.MainForm.DrawingMode_alt, mHand, textLayer, textColor, Ctip, weight, mTextStyle, mHeight, contents, mayla, isMtext)
            ' In attribute mode the text takes the attribute name and an attribute definition is
            ' created. The flag is cleared afterwards in every case, so the next text is an
            ' ordinary one.
            If ObjLib.AttributeForm.AttributeMode = True Then
                textInfo.AttributeName = ObjLib.AttributeForm.AttributeName
                Call CreateAttributeDefinition()
            End If
            ObjLib.AttributeForm.AttributeMode = False
            AddEntity(textInfo)
        End If

        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
    End Sub
    ''' <summary>
    ''' Applies a pending edit: a nonzero TaslakText.CubeNo means a single-line text is being
    ''' edited, and a nonzero MtextPreview.CubeNo a multi-line one (-1 meaning a new Mtext is to be
    ''' created).
    ''' </summary>
    Public Sub CommitTextEdit()
        If RibbonSetup.MainForm.TaslakText.CubeNo <> 0 Then    'MODIFY
            ' StartIndex holds a GCHandle pointer whose Target is the text entity being edited.
            Dim gchandle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(StartIndex)
            Dim txt1 As TextObj = CType(gchandle.Target, Entity)
            txt1.textStr = RibbonSetup.MainForm.TaslakText.textStr
            ' Only Origin.X is copied from the draft; the stored Y is left as it was.
            txt1.Origin.X = RibbonSetup.MainForm.TaslakText.Origin.X
            ' A fresh four-element Points array is assigned before BBoxupdate and regen rebuild
            ' the box and geometry from the new text.
            txt1.Points = New Vector(3) {}
            txt1.BBoxupdate()
            txt1.regen()
            ' Clearing CubeNo and EditMode ends the edit; the draft origin X is set to -1000000.
            RibbonSetup.MainForm.TaslakText.CubeNo = 0
            RibbonSetup.MainForm.TaslakText.EditMode = False
            RibbonSetup.MainForm.TaslakText.Origin.X = -1000000
            RibbonSetup.MainForm.DrawingMode = 0
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()
        End If


        If Not RubberBandPreview.MtextPreview.CubeNo = 0 Then
            If RubberBandPreview.MtextPreview.CubeNo = -1 Then
                CommitMtextFromText()
            Else
                ' EndIndex holds the GCHandle pointer of the Mtext being edited. Text, origin and
                ' attachment point are copied, then the text data is regenerated, with the box
                ' updated both before and after regen.
                Dim gchandle As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(EndIndex)
                Dim mText1 As Mtext = CType(gchandle.Target, Entity)
                mText1.textStr = RubberBandPreview.MtextPreview.textStr
                mText1.Origin = RubberBandPreview.MtextPreview.Origin
                mText1.AttachmentPoint = RubberBandPreview.MtextPreview.AttachmentPoint
                mText1.Points = New Vector(3) {}
                mText1.BBoxupdate()
                mText1.RegenTextData()
                mText1.regen()
                mText1.BBoxupdate()

                RubberBandPreview.MtextPreview.CubeNo = 0
                RubberBandPreview.MtextPreview.EditMode = False
                RubberBandPreview.MtextPreview.Origin.X = -1000000
                RibbonSetup.MainForm.DrawingMode = 0
                RibbonSetup.MainForm.glControlPaint()
                RibbonSetup.MainForm.savebackgroundimage()
            End If
        End If
        ' The Mtext editor form is hidden on every call, whether or not an edit was applied.
        If GeometryHelpers.MTextForm IsNot Nothing Then GeometryHelpers.MTextForm.Hide()
    End Sub
    ''' <summary>
    ''' Builds a new Mtext from the preview, using the same multi-line packing as
    ''' CreateTextFromTaslak plus the preview's line width, line spacing and attachment point
    ''' converted to Integer.
    ''' </summary>
    Public Sub CommitMtextFromText()
        If RubberBandPreview.MtextPreview.textStr <> txtBOS Then
            Dim textLayer As Layers = Nothing
            Dim textColor As AciColor = New AciColor(256S)
            Dim Ctip As CizgiTipi = Nothing
            Dim weight As LineWeight = ObjLib.LineWeight.ByLayer
            Dim contents As String = RubberBandPreview.MtextPreview.textStr
            Dim mTextStyle As TextStylesInfo = RubberBandPreview.MtextPreview.TextStyle
            Dim mayla As Vector = RubberBandPreview.MtextPreview.Angle
            Dim mHeight As Double = RubberBandPreview.MtextPreview.FontSize
            Dim bm As String = txtBOS
            Dim txtSplt() As String = Split(contents, vbCrLf)
            If txtSplt.Count > 1 Then
                bm = "Text|0"
                For i = 0 To txtSplt.Count - 1
                    txtSplt(i) = Replace(txtSplt(i), vbCr, txtBOS)
                    bm += txtSplt(i) & "|"
                Next
                bm = VB.Left(bm, Len(bm) - 1)
                bm += "|0"
                contents = bm
            End If
            Call ReadActiveLayerStyle(textLayer, textColor, Ctip, weight)
            Dim mHand As Integer = GeometryHelpers.GetGlID
            If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0
            Dim textInfo As New Mtext(RubberBandPreview.MtextPreview.Origin, mHand, textLayer, textColor, Ctip, weight, mTextStyle, mHeight, contents, mayla, RubberBandPreview.MtextPreview.MLineWidth, RubberBandPreview.MtextPreview.MlineSpacing, CInt(RubberBandPreview.MtextPreview.AttachmentPoint))
            If ObjLib.AttributeForm.AttributeMode = True Then
                textInfo.AttributeName = ObjLib.AttributeForm.AttributeName
                Call CreateAttributeDefinition()
            End If
            ObjLib.AttributeForm.AttributeMode = False
            AddEntity(textInfo)
            ' Here the box and geometry are rebuilt after AddEntity.
            textInfo.BBoxupdate()
            textInfo.regen()


        End If

        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
    End Sub

    Public Sub DrawTextAt(ByVal Loc As Vector, Ang As Double, height As Double, valu As String, TextStylPar As TextStylesInfo)

    End Sub
    ''' <summary>
    ''' Creates a TextObj whose content is the attribute name from the attribute form.
    ''' </summary>
    Public Sub CreateAttributeText()

        Dim layer As Layers = Nothing
        Dim Color As AciColor = New AciColor(256S)
        Dim Ctip As CizgiTipi = Nothing
        Dim weight As LineWeight = ObjLib.LineWeight.ByLayer
        Dim contents As String = ObjLib.AttributeForm.AttributeName
        ' A missing style falls back to the standard text style and is stored back on the form, so
        ' later calls reuse it.
        If ObjLib.AttributeForm.TextStyle Is Nothing Then
            ObjLib.AttributeForm.TextStyle = RibbonSetup.MainForm.TextStyles(StandardTextStyleName)
        End If
        Dim mTextStyle As TextStylesInfo = ObjLib.AttributeForm.TextStyle
        ' The rotation goes in the Z component of the angle vector.
        Dim mayla As Vector = New Vector(0.0, 0.0, ObjLib.AttributeForm.TextRotation)
        Dim mHeight As Double = ObjLib.AttributeForm.TextHeight
        ' Comparing a Double with Nothing compares with 0, so a zero height becomes 2.
        If mHeight = Nothing Then mHeight = 2
        ReadActiveLayerStyle(layer, Color, Ctip, weight)
        Dim mHand As Integer = GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then mHand = 0
        Dim textInfo As TextObj = New TextObj(RibbonSetup.MainForm.TaslakText.Origin, RibbonSetup.MainForm.DrawingMode_alt, mHand, layer, Color, Ctip, weight, mTextStyle, CSng(mHeight), contents, mayla, False)
        ' In attribute mode the definition created by CreateAttributeDefinition supplies the final
        ' name, insertion point and text height, overriding the values passed to the constructor.
        If ObjLib.AttributeForm.AttributeMode = True Then
            Dim mAtt As AttributeStructure = CreateAttributeDefinition()
            textInfo.AttributeName = mAtt.Name
            textInfo.Origin = mAtt.InsertPt
            textInfo.FontSize = mAtt.TextHeight
            mAtt = Nothing
        End If
        ObjLib.AttributeForm.AttributeMode = False
        ' Box and geometry are rebuilt before AddEntity here, after the attribute values have been
        ' applied.
        textInfo.BBoxupdate()
        textInfo.regen()
        AddEntity(textInfo)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.DrawingMode = 0
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)
    End Sub


#End Region
End Module
End Namespace
