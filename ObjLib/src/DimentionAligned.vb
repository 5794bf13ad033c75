' Models an aligned linear dimension between two reference points, with its label placed at
' midTextPoint, and draws it both with OpenGL on screen and with GDI+ for printing. DimDataUpdate
' derives every drawn point from the two reference points, the text point and MyDimStyle: the
' extension lines, the two dimension line halves, and the text origin and angle. regen runs it,
' then recompiles the OpenGL display list named by ID. BBoxupdate reads the derived extension
' points, so it belongs after regen. Draw replays the list, while drawalt and Print work straight
' from the derived fields. ScaleEnd, RotateEnd and MirrorEnd transform the stored points and call
' regen; MoveEnd shifts them without recomputing.
Imports System.ComponentModel
Imports System.Drawing
Imports Tao.OpenGl

Public Class DimentionAligned : Inherits Entity

    Public ColorCurrent As Vector

    ''' <summary>
    ''' Distance from the midpoint of the two reference points to midTextPoint, which is also how
    ''' far the dimension line sits from the measured points; DimDataUpdate recomputes it from
    ''' midTextPoint on every call.
    ''' </summary>
    Public offset As Double
    Public Rotation As Double

    Public definitionPoint As Vector
    Public FirstLineStrtPt As Vector
    Public FirstLineEndPt As Vector
    Public SecondLineStrtPt As Vector
    Public SecondLineEndPt As Vector
    Public firstreferencepoint As Vector
    Public secondreferencepoint As Vector
    Public midTextPoint As Vector

    ''' <summary>
    ''' Supplies every size, color, arrow and text setting used below; the constructor falls back to
    ''' the style named "Standard" when the requested name is absent.
    ''' </summary>
    Public MyDimStyle As DimensionStyle

    Public dimensionType As DimensionType

    Public attachmentPoint As MTextAttachmentPoint
    Public lineSpacingStyle As MTextLineSpacingStyle
    ''' <summary>
    ''' When empty, the measured length is shown; any other value replaces the whole label, prefix
    ''' and suffix included.
    ''' </summary>
    Public userText As String

    'Text 
    Public DimText As String
    ''' <summary>
    ''' Width and height of the label measured unrotated and rounded to whole units by CInt; used to
    ''' center the text and to size the gap in the dimension line.
    ''' </summary>
    Public DimTextsize As Size
    ''' <summary>
    ''' Label object; DimDataUpdate sets its string, font size, style, layer, angle and origin, and
    ''' drawalt and Print render it.
    ''' </summary>
    Public TextObj As New TextObj
    Public TextAngle As Double

    'hesaplamalar
    Public DimVector As Vector
    ''' <summary>
    ''' Unit vector from the reference midpoint toward midTextPoint; the extension lines run along
    ''' it, so they lean when the text point is not on the perpendicular through the midpoint.
    ''' </summary>
    Public YonVec1 As Vector
    Public YonVec2 As Vector

    ''' <summary>
    ''' Ends of the dimension line: each reference point pushed offset along YonVec1.
    ''' </summary>
    Public UzantiPt1 As Vector
    Public UzantiPt2 As Vector

    ''' <summary>
    ''' Start of each extension line, lifted off its reference point by the style's ExtLineOffset.
    ''' </summary>
    Public UzantiBasPt1 As Vector
    Public UzantiBasPt2 As Vector

    ''' <summary>
    ''' End of each extension line, ExtLineExtend past the dimension line.
    ''' </summary>
    Public UzantiSonPt1 As Vector
    Public UzantiSonPt2 As Vector

    Public DimP1 As Vector
    ''' <summary>
    ''' Inner end of the first dimension line half; equal to Dimp2_text when the line is drawn
    ''' unbroken.
    ''' </summary>
    Public Dimp1_text As Vector

    Public DimP2 As Vector
    Public Dimp2_text As Vector

    ''' <summary>
    ''' Angle of the baseline from the +X axis as returned by intersectionFunctions.Angle; it is
    ''' passed straight to glRotatef, so it is in degrees.
    ''' </summary>
    Public DimAngle As Double
    Public Angular1 As Double
    Public angular2 As Double

    Dim buv As Boolean
    Public lineSpacing As Double

    Public OzelRenk As Integer


    Public Sub New()
        MyBase.New()

    End Sub


    ''' <summary>
    ''' Builds the dimension and registers it. ID must be set before regen so the display list is
    ''' compiled under it, and regen must run before BBoxupdate because the box reads the extension
    ''' points that regen derives.
    ''' </summary>
    Public Sub New(ByVal FirstRefPt As Vector, ByVal SecondRefPt As Vector, ByVal Tp As Integer, ByVal midtextPoint1 As Vector, ByVal RotatedAngle As Double, ByVal style1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)

        MyBase.New()

        Type = EntityType.DimentionAligned
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        Me.Rotation = RotatedAngle
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1

        Me.firstreferencepoint = FirstRefPt
        Me.secondreferencepoint = SecondRefPt

        dimensionType = DimensionType.Aligned
        midTextPoint = midtextPoint1


        ' An unknown style name falls back to "Standard" rather than leaving MyDimStyle unset.
        If ActiveDoc1.DimStyles.Contains(style1) Then
            MyDimStyle = ActiveDoc1.DimStyles.getDimStyle(style1)
        Else
            MyDimStyle = ActiveDoc1.DimStyles.getDimStyle("Standard")
        End If
        TextObj.TextStyle = MyDimStyle.TextStyle
        regen()
        BBoxupdate()

        addEntity(Me)
    End Sub

    ''' <summary>
    ''' Recomputes every derived point and the label from the reference points, midTextPoint and
    ''' MyDimStyle. Example: with references (0,0) and (10,0) and text point (5,3), offset is 3,
    ''' DimVector is (1,0,0), YonVec1 is (0,1,0), the dimension line runs from (0,3) to (10,3) and
    ''' DimAngle is 0.
    ''' </summary>
    Public Sub DimDataUpdate()

        ' The dimension line ends are the reference points shifted by YonVec1 times offset, so
        ' midTextPoint lies at the middle of the dimension line.
        offset = (midTextPoint - (secondreferencepoint + firstreferencepoint) / 2).norm2
        DimVector = (secondreferencepoint - firstreferencepoint).norm
        YonVec1 = (midTextPoint - (secondreferencepoint + firstreferencepoint) / 2).norm
        DimAngle = intersectionFunctions.Angle(New Vector(1, 0, 0), DimVector)

        UzantiPt2 = secondreferencepoint + YonVec1 * offset
        UzantiPt1 = firstreferencepoint + YonVec1 * offset

        DimP1 = UzantiPt1
        DimP2 = UzantiPt2
        ' Both inner ends start at the line's midpoint, giving an unbroken line; the centered-text
        ' branches below move them apart to open a gap for the label.
        Dimp1_text = (DimP1 + DimP2) / 2
        Dimp2_text = (DimP1 + DimP2) / 2

        ' YonRakami reverses the extension direction for a negative offset.
        Dim YonRakami = 1
        If offset < 0 Then YonRakami = -1
        ' Example with ExtLineOffset 0.625, ExtLineExtend 1.25 and DimScaleOverall 1 on the case
        ' above: the first extension line runs from (0,0.625) to (0,4.25).
        UzantiBasPt1 = firstreferencepoint + YonVec1 * YonRakami * MyDimStyle.ExtLineOffset * (MyDimStyle.DimScaleOverall)
        UzantiSonPt1 = UzantiPt1 + YonVec1 * YonRakami * (MyDimStyle.ExtLineExtend) * (MyDimStyle.DimScaleOverall)

        UzantiBasPt2 = secondreferencepoint + YonVec1 * YonRakami * MyDimStyle.ExtLineOffset * (MyDimStyle.DimScaleOverall)
        UzantiSonPt2 = UzantiPt2 + YonVec1 * YonRakami * (MyDimStyle.ExtLineExtend) * (MyDimStyle.DimScaleOverall)

        ' Measured text is the reference distance times DimScaleLinear, rounded to LengthPrecision
        ' digits, so 10.1234 at precision 2 gives "10.12". Prefix and suffix are joined with a
        ' space on each side even when they are empty.
        If userText = "" Then
            DimText = Math.Round((firstreferencepoint - secondreferencepoint).norm2 * (MyDimStyle.DimScaleLinear), MyDimStyle.LengthPrecision)
            TextObj.textStr = MyDimStyle.prefix & " " & DimText & " " & MyDimStyle.suffix
        Else
            TextObj.textStr = userText
        End If


        ' YonVec3 is YonVec1 crossed with +Z, a direction along the dimension line; for YonVec1
        ' (0,1,0) it is (1,0,0), which gives TextAngle 0.
        Dim YonVec3 = YonVec1.crossProduct(YonVec1, New Vector(0, 0, 1))
        TextAngle = intersectionFunctions.Angle(New Vector(1, 0, 0), YonVec3)
        ' A text style font size of 0 is treated as 1, so the height product below is not zeroed.
        ' Example: TextHeight 2.5, scaler 1 and DimScaleOverall 1 give FontSize 2.5.
        Dim scaler As Double = MyDimStyle.TextStyle.FontSize
        If scaler = 0 Then scaler = 1
        TextObj.FontSize = CSng(MyDimStyle.TextHeight * scaler * MyDimStyle.DimScaleOverall)
        TextObj.TextStyle = MyDimStyle.TextStyle
        TextObj._Layer = _Layer
        TextObj._Color = New AciColor(256)
        ' The label is measured at angle 0 with its point at the origin, so DimTextsize holds its
        ' unrotated extent; the angle is set again right after.
        TextObj.Angle.Z = 0
        TextObj.Points(1) = New Vector(0.0#, 0, 0)
        TextObj.BBoxupdate()
        DimTextsize = New Size(CInt(TextObj.BOundingBox.Width), CInt(TextObj.BOundingBox.Height))
        TextObj.Angle.Z = TextAngle


        ' When YonVec1 points down, meaning the text is below the baseline, the angle gains 180
        ' and both vectors are reversed. For example, YonVec1 (0,-1,0) gives YonVec3 (-1,0,0)
        ' before the flip and (1,0,0) after it.
        If YonVec1.Y < 0 Then
            TextAngle += 180
            YonVec3 *= -1
            YonVec1 *= -1
        End If

        ' DIMTIH 0 keeps the text horizontal and 1 aligns it with the dimension line; any other
        ' value keeps the angle set before the flip above.
        Select Case MyDimStyle.DIMTIH
            Case 0
                TextObj.Angle.Z = 0
            Case 1
                TextObj.Angle.Z = TextAngle
        End Select

        TextObj.BBoxupdate()

        ' Text above the line (DIMTAD 1 with aligned text): the origin is raised TextOffset along
        ' YonVec1 and pulled back half the text width along YonVec3, and the dimension line stays
        ' unbroken.
        If MyDimStyle.DIMTAD = 1 And MyDimStyle.DIMTIH = 1 Then
            TextObj.Origin = midTextPoint + YonVec1 * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall) - YonVec3 * DimTextsize.Width / 2
        ElseIf MyDimStyle.DIMTIH = 1 Then
            TextObj.Origin = midTextPoint - YonVec3 * DimTextsize.Width / 2 - YonVec1 * TextObj.FontSize / 2
            Dimp1_text = midTextPoint - DimVector * (DimTextsize.Width / 2 + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)
            Dimp2_text = midTextPoint + DimVector * (DimTextsize.Width / 2 + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)
        Else

            ' Horizontal text: the origin is offset along world X and Y by half the text size,
            ' while the gap is still cut along DimVector.
            YonVec3 = New Vector(1, 0, 0)
            TextObj.Origin = midTextPoint - YonVec3 * DimTextsize.Width / 2 - DimTextsize.Height / 2 * New Vector(0, 1, 0)
            Dimp1_text = midTextPoint - DimVector * (DimTextsize.Width / 2 + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)
            Dimp2_text = midTextPoint + DimVector * (DimTextsize.Width / 2 + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)

        End If

    End Sub

    ''' <summary>
    ''' Takes the XY extremes of the reference points, the text point and both extension line ends
    ''' as left by the last DimDataUpdate; Z and the label's own extent are not included. Sentinels
    ''' of ±1e11 start the search.
    ''' </summary>
    Public Overrides Sub BBoxupdate()

        Dim mymaxpt As New Vector
        Dim myminpt As New Vector

        myminpt.X = 1.0E+11
        myminpt.Y = 1.0E+11

        mymaxpt.X = -1.0E+11
        mymaxpt.Y = -1.0E+11


        If firstreferencepoint.X < myminpt.X Then myminpt.X = firstreferencepoint.X
        If firstreferencepoint.Y < myminpt.Y Then myminpt.Y = firstreferencepoint.Y
        If secondreferencepoint.X < myminpt.X Then myminpt.X = secondreferencepoint.X
        If secondreferencepoint.Y < myminpt.Y Then myminpt.Y = secondreferencepoint.Y
        If midTextPoint.X < myminpt.X Then myminpt.X = midTextPoint.X
        If midTextPoint.Y < myminpt.Y Then myminpt.Y = midTextPoint.Y

        If UzantiBasPt1.X < myminpt.X Then myminpt.X = UzantiBasPt1.X
        If UzantiBasPt1.Y < myminpt.Y Then myminpt.Y = UzantiBasPt1.Y
        If UzantiSonPt1.X < myminpt.X Then myminpt.X = UzantiSonPt1.X
        If UzantiSonPt1.Y < myminpt.Y Then myminpt.Y = UzantiSonPt1.Y

        If UzantiBasPt2.X < myminpt.X Then myminpt.X = UzantiBasPt2.X
        If UzantiBasPt2.Y < myminpt.Y Then myminpt.Y = UzantiBasPt2.Y
        If UzantiSonPt2.X < myminpt.X Then myminpt.X = UzantiSonPt2.X
        If UzantiSonPt2.Y < myminpt.Y Then myminpt.Y = UzantiSonPt2.Y

        If firstreferencepoint.X > mymaxpt.X Then mymaxpt.X = firstreferencepoint.X
        If firstreferencepoint.Y > mymaxpt.Y Then mymaxpt.Y = firstreferencepoint.Y
        If secondreferencepoint.X > mymaxpt.X Then mymaxpt.X = secondreferencepoint.X
        If secondreferencepoint.Y > mymaxpt.Y Then mymaxpt.Y = secondreferencepoint.Y
        If midTextPoint.X > mymaxpt.X Then mymaxpt.X = midTextPoint.X
        If midTextPoint.Y > mymaxpt.Y Then mymaxpt.Y = midTextPoint.Y

        If UzantiBasPt1.X > mymaxpt.X Then mymaxpt.X = UzantiBasPt1.X
        If UzantiBasPt1.Y > mymaxpt.Y Then mymaxpt.Y = UzantiBasPt1.Y
        If UzantiSonPt1.X > mymaxpt.X Then mymaxpt.X = UzantiSonPt1.X
        If UzantiSonPt1.Y > mymaxpt.Y Then mymaxpt.Y = UzantiSonPt1.Y

        If UzantiBasPt2.X > mymaxpt.X Then mymaxpt.X = UzantiBasPt2.X
        If UzantiBasPt2.Y > mymaxpt.Y Then mymaxpt.Y = UzantiBasPt2.Y
        If UzantiSonPt2.X > mymaxpt.X Then mymaxpt.X = UzantiSonPt2.X
        If UzantiSonPt2.Y > mymaxpt.Y Then mymaxpt.Y = UzantiSonPt2.Y

        Dim mydx As Double = Math.Abs(myminpt.X - mymaxpt.X)
        Dim mydy As Double = Math.Abs(myminpt.Y - mymaxpt.Y)

        ' A width or height under 0.001, as when every point lies on one vertical or horizontal
        ' line, becomes 0.01, so the box is never zero-sized.
        If mydx < 0.001 Then mydx = 0.01
        If mydy < 0.001 Then mydy = 0.01

        BOundingBox.X = CSng(myminpt.X)
        BOundingBox.Y = CSng(myminpt.Y)
        BOundingBox.Width = CSng(mydx)
        BOundingBox.Height = CSng(mydy)
    End Sub

    ''' <summary>
    ''' Replays the compiled display list when there is one (ID nonzero) and ColorDrawing is off;
    ''' otherwise it draws immediately.
    ''' </summary>
    Public Overrides Sub Draw()
        If ID <> 0 And ColorDrawing = False Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub

    Public Overrides Sub regen()
        ' A missing line type is replaced by the document's first one, and the layer is then also
        ' reset to layer "0".
        If MyLineType Is Nothing Then
            MyLineType = ActiveDoc1.LineTypesCollection(1)
            _Layer = ActiveDoc1.activePage.LayerCollection("0")
        End If
        DimDataUpdate()

        ' Replaces display list ID with a freshly compiled copy of drawalt; GL_COMPILE records the
        ' calls without drawing them. With ID 0, only the geometry is recomputed.
        If ID <> 0 Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    ''' <summary>
    ''' Issues the OpenGL calls for the reference points, extension lines, dimension line halves,
    ''' arrows and label. When ColorDrawing is on, no colors or widths are set here, so whatever the
    ''' caller set applies.
    ''' </summary>
    Public Overrides Sub drawalt()
        'Uzantılar______________________________________________________
        If ColorDrawing = False Then
            ' ByBlock and ByLayer both resolve to the layer color; any other index uses the
            ' style's own extension line color.
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Gl.glColor3f(CSng(_Layer.color.gl_r), CSng(_Layer.color.gl_g), CSng(_Layer.color.gl_b))
                Case Else
                    Gl.glColor3f(CSng(MyDimStyle.ExtLineColor.gl_r), CSng(MyDimStyle.ExtLineColor.gl_g), CSng(MyDimStyle.ExtLineColor.gl_b))
            End Select
            ' Line widths are applied only when the document has line weights switched on;
            ' otherwise the current GL width is kept.
            If ActiveDoc1.UseLWeightt = True Then
                Select Case MyDimStyle.ExtLineLineweight
                    Case LineWeight.ByLayer, LineWeight.Default
                        Gl.glLineWidth(CSng(_Layer.Kalinlik))
                    Case Else
                        Gl.glLineWidth(CSng(MyDimStyle._ExtLineKalinlik))
                End Select

            End If
        End If

        Gl.glPointSize(CSng(1))

        ' Each reference point is marked as a 1-pixel point.
        Gl.glBegin(Gl.GL_POINTS)

        Gl.glVertex3f(CSng(firstreferencepoint.X), CSng(firstreferencepoint.Y), CSng(firstreferencepoint.Z))
        Gl.glVertex3f(CSng(secondreferencepoint.X), CSng(secondreferencepoint.Y), CSng(secondreferencepoint.Z))

        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)

        Gl.glVertex3f(CSng(UzantiBasPt1.X), CSng(UzantiBasPt1.Y), CSng(UzantiBasPt1.Z))
        Gl.glVertex3f(CSng(UzantiSonPt1.X), CSng(UzantiSonPt1.Y), CSng(UzantiSonPt1.Z))

        Gl.glVertex3f(CSng(UzantiBasPt2.X), CSng(UzantiBasPt2.Y), CSng(UzantiBasPt2.Z))
        Gl.glVertex3f(CSng(UzantiSonPt2.X), CSng(UzantiSonPt2.Y), CSng(UzantiSonPt2.Z))

        Gl.glEnd()

        ' The dimension line halves and the arrows take the DimLine color and width, resolved the
        ' same way as the extension lines.
        If ColorDrawing = False Then
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Gl.glColor3f(CSng(_Layer.color.gl_r), CSng(_Layer.color.gl_g), CSng(_Layer.color.gl_b))
                Case Else
                    Gl.glColor3f(CSng(MyDimStyle.DimLineColor.gl_r), CSng(MyDimStyle.DimLineColor.gl_g), CSng(MyDimStyle.DimLineColor.gl_b))
            End Select

            If ActiveDoc1.UseLWeightt = True Then
                Select Case MyDimStyle.DimLineLineweight
                    Case LineWeight.ByLayer, LineWeight.Default
                        Gl.glLineWidth(CSng(_Layer.Kalinlik))
                    Case Else
                        Gl.glLineWidth(CSng(MyDimStyle._DimLineKalinlik))
                End Select
            End If
        End If

        'Dimension line 1: düz çizgiler
        Gl.glBegin(Gl.GL_LINES)
        ' Two segments run from each end inward to its inner end; when both inner ends sit at the
        ' midpoint they form one continuous line.
        Gl.glVertex3f(CSng(DimP1.X), CSng(DimP1.Y), CSng(DimP1.Z))
        Gl.glVertex3f(CSng(Dimp1_text.X), CSng(Dimp1_text.Y), CSng(Dimp1_text.Z))

        Gl.glVertex3f(CSng(DimP2.X), CSng(DimP2.Y), CSng(DimP2.Z))
        Gl.glVertex3f(CSng(Dimp2_text.X), CSng(Dimp2_text.Y), CSng(Dimp2_text.Z))

        Gl.glEnd()

        'oklar:
        If MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * ActiveDoc1.activePage.activeViewPort.ScaleFactor.X > 0.5 Then
            ' Arrows and label are drawn only when ArrowSize × DimScaleOverall × the viewport's X
            ' scale exceeds 0.5, so at small zoom both are skipped.
            Gl.glPushMatrix()
            Gl.glTranslatef(CSng(DimP1.X), CSng(DimP1.Y), CSng(DimP1.Z))
            ' The first arrow is turned a further 180 degrees so it faces the opposite way to the
            ' second; each is scaled uniformly by ArrowSize × DimScaleOverall and drawn from its
            ' arrow block's display list.
            Gl.glRotatef(CSng(DimAngle + 180), 0, 0, 1)
            Dim scaler = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall
            Gl.glScalef(scaler, scaler, scaler)
            Gl.glCallList(MyDimStyle.DimArrow1.ID)
            Gl.glPopMatrix()

            Gl.glPushMatrix()
            Gl.glTranslatef(CSng(DimP2.X), CSng(DimP2.Y), CSng(DimP2.Z))
            Gl.glRotatef(CSng(DimAngle), 0, 0, 1)
            Gl.glScalef(scaler, scaler, scaler)
            Gl.glCallList(MyDimStyle.DimArrow2.ID)
            Gl.glPopMatrix()

            If ColorDrawing = False Then
                ' Label color starts as the layer color and is replaced by the style's text color
                ' unless that index is 256.
                Gl.glColor3f(CSng(_Layer.color.gl_r), CSng(_Layer.color.gl_g), CSng(_Layer.color.gl_b))
                If MyDimStyle.TextColor.Index <> 256 Then Gl.glColor3f(CSng(MyDimStyle.TextColor.gl_r), CSng(MyDimStyle.TextColor.gl_g), CSng(MyDimStyle.TextColor.gl_b))
            End If
            Dim scaler2 As Double = MyDimStyle.TextStyle.FontSize
            If scaler2 = 0 Then scaler2 = 1
            TextObj.Height = MyDimStyle.TextHeight * scaler2 * MyDimStyle.DimScaleOverall
            ' Outline is turned on only for the ColorDrawing pass and reset right after.
            If ColorDrawing = True Then TextObj.Outline = True
            TextObj.drawalt()
            TextObj.Outline = False

        End If
        ' Line stippling is left disabled after this entity draws.
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub

    ''' <summary>
    ''' Drag preview: draws the dimension shifted by (dx,dy,dz) inside a pushed matrix, leaving the
    ''' stored points and the display list unchanged.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)

        If ColorDrawing = False Then
            drawalt()
        Else
            drawalt()
        End If

        Gl.glPopMatrix()
    End Sub
    Public Overrides Function GetList() As String
        Return ""
    End Function

    ''' <summary>
    ''' Commits a move by adding the delta to every stored point. Derived points, bounding box and
    ''' display list are not recomputed here and keep their old positions until regen and BBoxupdate
    ''' run.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim delta1 As New Vector(dx, dy, dz)

        definitionPoint += delta1
        FirstLineStrtPt += delta1
        FirstLineEndPt += delta1
        SecondLineStrtPt += delta1
        SecondLineEndPt += delta1
        firstreferencepoint += delta1
        secondreferencepoint += delta1
        midTextPoint += delta1

    End Sub
    ''' <summary>
    ''' Grips 1 and 2 move a reference point to rawcoord and keep the text at the same distance on
    ''' the same side of the new baseline; grip 3 moves the dimension line to rawcoord's distance.
    ''' Geometry is then recomputed and a preview drawn; the display list is not rebuilt.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        'noktalar
        Dim BaseLine = (secondreferencepoint - firstreferencepoint).norm
        Dim DimYon As New Vector
        ' DimYon is the baseline crossed with +Z, its right-hand perpendicular; for a baseline
        ' along +X it is (0,-1,0).
        DimYon = DimYon.crossProduct(BaseLine, New Vector(0, 0, 1)).norm
        Dim Dimsecondreferencepoint = (secondreferencepoint + firstreferencepoint) / 2 + DimYon * offset
        ' This local DimP1 hides the field of the same name inside this method; the two locals are
        ' the text positions at ±offset from the midpoint.
        Dim DimP1 = (secondreferencepoint + firstreferencepoint) / 2 - DimYon * offset

        Dim ChangedSide As Integer = 1
        ' ChangedSide records which candidate the text is nearer to. Example: references (0,0) and
        ' (10,0), text (5,3), offset 3. The candidates are (5,-3) and (5,3), and the text is
        ' nearer (5,3), which is mid − DimYon·3. ChangedSide becomes −1, so the text stays on the
        ' +Y side after a grip 1 or 2 move.
        If (DimP1 - midTextPoint).norm2 < (Dimsecondreferencepoint - midTextPoint).norm2 Then ChangedSide = -1

        Select Case GripNo
            Case 1
                firstreferencepoint = rawcoord
                BaseLine = (secondreferencepoint - firstreferencepoint).norm
                DimYon = DimYon.crossProduct(BaseLine, New Vector(0, 0, 1)).norm

                midTextPoint = (secondreferencepoint + firstreferencepoint) / 2 + ChangedSide * DimYon * offset

            Case 2
                secondreferencepoint = rawcoord
                BaseLine = (secondreferencepoint - firstreferencepoint).norm
                DimYon = DimYon.crossProduct(BaseLine, New Vector(0, 0, 1)).norm

                midTextPoint = (secondreferencepoint + firstreferencepoint) / 2 + ChangedSide * DimYon * offset


            Case 3

                Dim tempPoint As New Vector
                Dim a As Boolean
                ' Drops rawcoord onto the baseline by intersecting it with a 200-unit line through
                ' rawcoord along the old perpendicular; offset and side come from that foot point.
                ' Only the distance is kept and the text returns to the perpendicular through the
                ' midpoint. With rawcoord (8,4) on the example, the foot is (8,0), offset 4 and
                ' the text (5,4).
                intersection_line_line_no_bbox(firstreferencepoint, secondreferencepoint, rawcoord + DimYon * 100, rawcoord - DimYon * 100, tempPoint, a)
                offset = (rawcoord - tempPoint).norm2
                DimYon = (rawcoord - tempPoint).norm

                midTextPoint = (secondreferencepoint + firstreferencepoint) / 2 + DimYon * offset
        End Select
        DimDataUpdate()
        ' Draws the updated dimension in place as the drag preview.
        Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub

    ''' <summary>
    ''' Scales each stored point about p1 per axis: length times the scaled unit direction equals
    ''' the offset from p1 scaled componentwise, so (2,4) about the origin with factor (2,2,2)
    ''' becomes (4,8). Then regenerates and refreshes the box.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim tempdif As Vector
        tempdif = (definitionPoint - p1).norm
        definitionPoint = p1 + (definitionPoint - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (FirstLineStrtPt - p1).norm
        FirstLineStrtPt = p1 + (FirstLineStrtPt - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (FirstLineEndPt - p1).norm
        FirstLineEndPt = p1 + (FirstLineEndPt - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (SecondLineStrtPt - p1).norm
        SecondLineStrtPt = p1 + (SecondLineStrtPt - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (SecondLineEndPt - p1).norm
        SecondLineEndPt = p1 + (SecondLineEndPt - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (firstreferencepoint - p1).norm
        firstreferencepoint = p1 + (firstreferencepoint - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (secondreferencepoint - p1).norm
        secondreferencepoint = p1 + (secondreferencepoint - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)
        tempdif = (midTextPoint - p1).norm
        midTextPoint = p1 + (midTextPoint - p1).norm2 * New Vector(tempdif.X * sFactor.X, tempdif.Y * sFactor.Y, tempdif.Z * sFactor.Z)

        regen()
        BBoxupdate()
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)

    End Sub
    ''' <summary>
    ''' Rotates each stored point about p1 by passing its offset from p1, together with EksenPt2 and
    ''' Aci, to rotateVector and adding p1 back, then regenerates.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim tempdif As Vector

        tempdif = (definitionPoint - p1)
        definitionPoint = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (FirstLineStrtPt - p1)
        FirstLineStrtPt = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (FirstLineEndPt - p1)
        FirstLineEndPt = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (SecondLineStrtPt - p1)
        SecondLineStrtPt = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (SecondLineEndPt - p1)
        SecondLineEndPt = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (firstreferencepoint - p1)
        firstreferencepoint = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (secondreferencepoint - p1)
        secondreferencepoint = rotateVector(tempdif, EksenPt2, Aci) + p1
        tempdif = (midTextPoint - p1)
        midTextPoint = rotateVector(tempdif, EksenPt2, Aci) + p1

        regen()
        BBoxupdate()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field shallowly; the copy is then given its own new TextObj and
    ''' an empty DimTextsize instead of this dimension's, and its next DimDataUpdate fills them.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = CType(MemberwiseClone(), DimentionAligned)
        Dim size1 As New Size
        Dim textobj1 As New TextObj
        With DirectCast(Obj, DimentionAligned)
            .TextObj = textobj1
            .DimTextsize = size1
        End With
    End Sub
    'Ekranda cizim
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub
    ''' <summary>
    ''' Reflects every stored point across the line through p1 and p2, then regenerates.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)

        definitionPoint = MirrorPoint(definitionPoint, p1, p2)
        FirstLineStrtPt = MirrorPoint(FirstLineStrtPt, p1, p2)
        FirstLineEndPt = MirrorPoint(FirstLineEndPt, p1, p2)
        SecondLineStrtPt = MirrorPoint(SecondLineStrtPt, p1, p2)
        SecondLineEndPt = MirrorPoint(SecondLineEndPt, p1, p2)
        firstreferencepoint = MirrorPoint(firstreferencepoint, p1, p2)
        secondreferencepoint = MirrorPoint(secondreferencepoint, p1, p2)
        midTextPoint = MirrorPoint(midTextPoint, p1, p2)

        regen()
        BBoxupdate()
    End Sub

    ''' <summary>
    ''' Reflects pt across the line p1–p2: u is the dot product over the squared line length, footPt
    ''' the perpendicular foot, and the result lies as far beyond the foot as pt lies before it.
    ''' Example: line (0,0)–(10,0) and pt (3,2) give u 0.3, foot (3,0), distance 2 and result
    ''' (3,-2). p1 and p2 must differ, or the denominator is zero.
    ''' </summary>
    Private Function MirrorPoint(ByVal pt As Vector, ByVal lineP1 As Vector, ByVal lineP2 As Vector) As Vector
        Dim srcPt As Vector = pt
        Dim u As Double = ((srcPt.X - lineP1.X) * (lineP2.X - lineP1.X) + (srcPt.Y - lineP1.Y) * (lineP2.Y - lineP1.Y) + (srcPt.Z - lineP1.Z) * (lineP2.Z - lineP1.Z)) / ((lineP2.X - lineP1.X) * (lineP2.X - lineP1.X) + (lineP2.Y - lineP1.Y) * (lineP2.Y - lineP1.Y) + (lineP2.Z - lineP1.Z) * (lineP2.Z - lineP1.Z))
        Dim footPt As New Vector(lineP1.X + u * (lineP2.X - lineP1.X), lineP1.Y + u * (lineP2.Y - lineP1.Y), lineP1.Z + u * (lineP2.Z - lineP1.Z))
        Dim dist As Double = (srcPt - footPt).norm2
        Dim dirVec As Vector = (footPt - srcPt).norm
        Return footPt + dirVec * dist
    End Function


    Public Overrides Sub LineWeightUpdate()
        getLineWeigtByLayer(Me, _Layer, _LineWeight)
    End Sub

    ''' <summary>
    ''' Draws the same parts with GDI+, mapping each point to X·scale − pan and −(Y·scale − pan); Y
    ''' is negated because GDI+ Y grows downward. Unlike drawalt, arrows and label are always
    ''' printed.
    ''' </summary>
    Public Overrides Sub Print(Gr As Graphics, pen1 As Pen, Panpt As Vector, scale1 As Vector)


        Dim fromx, fromy, tox, toy As Single
        Dim pPen As Pen = Nothing

        '____________________RENK VE KALINLIK DUZENLEME

        Dim color1 As Drawing.Color = pen1.Color
        Dim LW As Double = pen1.Width
        ' Black-and-white printing forces black; otherwise ByBlock and ByLayer take the layer RGB,
        ' and pure white is printed as black.
        If ActiveDoc1.BlackWhite Then
            color1 = Drawing.Color.Black
        Else
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    color1 = color1.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    color1 = color1.FromArgb(MyDimStyle.ExtLineColor.R, MyDimStyle.ExtLineColor.G, MyDimStyle.ExtLineColor.B)
            End Select
            If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
        End If

        ' Widths come from GetPenWidthPrint, using the layer's weight for ByLayer and Default.
        Select Case MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.Default
                LW = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                LW = GetPenWidthPrint(MyDimStyle.ExtLineLineweight, pen1)
        End Select
        pPen = New Pen(color1, CSng(LW))

        fromx = CSng(firstreferencepoint.X * scale1.X - Panpt.X)
        fromy = CSng(firstreferencepoint.Y * scale1.Y - Panpt.Y)
        tox = CSng(secondreferencepoint.X * scale1.X - Panpt.X)
        toy = CSng(secondreferencepoint.Y * scale1.Y - Panpt.Y)
        Using refBrush As New SolidBrush(pPen.Color)
            ' Each reference point is printed as a filled square one pen width across, centered on
            ' it.
            Gr.FillRectangle(refBrush, CSng(fromx - pPen.Width / 2), CSng(-fromy - pPen.Width / 2), pPen.Width, pPen.Width)

            Gr.FillRectangle(refBrush, CSng(tox - pPen.Width / 2), CSng(-toy - pPen.Width / 2), pPen.Width, pPen.Width)
        End Using

        fromx = CSng(UzantiBasPt1.X * scale1.X - Panpt.X)
        fromy = CSng(UzantiBasPt1.Y * scale1.Y - Panpt.Y)
        tox = CSng(UzantiSonPt1.X * scale1.X - Panpt.X)
        toy = CSng(UzantiSonPt1.Y * scale1.Y - Panpt.Y)

        Gr.DrawLine(pPen, fromx, -fromy, tox, -toy)

        fromx = CSng(UzantiBasPt2.X * scale1.X - Panpt.X)
        fromy = CSng(UzantiBasPt2.Y * scale1.Y - Panpt.Y)
        tox = CSng(UzantiSonPt2.X * scale1.X - Panpt.X)
        toy = CSng(UzantiSonPt2.Y * scale1.Y - Panpt.Y)

        Gr.DrawLine(pPen, fromx, -fromy, tox, -toy)


        '____________________RENK VE KALINLIK DUZENLEME

        If ActiveDoc1.BlackWhite Then
            color1 = Drawing.Color.Black
        Else
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    color1 = color1.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    color1 = color1.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select
            If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
        End If

        Select Case MyDimStyle.DimLineLineweight
            Case LineWeight.ByLayer, LineWeight.Default
                LW = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                LW = GetPenWidthPrint(MyDimStyle.DimLineLineweight, pen1)
        End Select
        pPen.Dispose()
        pPen = New Pen(color1, CSng(LW))


        fromx = CSng(DimP1.X * scale1.X - Panpt.X)
        fromy = CSng(DimP1.Y * scale1.Y - Panpt.Y)
        tox = CSng(Dimp1_text.X * scale1.X - Panpt.X)
        toy = CSng(Dimp1_text.Y * scale1.Y - Panpt.Y)
        Gr.DrawLine(pPen, fromx, -fromy, tox, -toy)

        fromx = CSng(DimP2.X * scale1.X - Panpt.X)
        fromy = CSng(DimP2.Y * scale1.Y - Panpt.Y)
        tox = CSng(Dimp2_text.X * scale1.X - Panpt.X)
        toy = CSng(Dimp2_text.Y * scale1.Y - Panpt.Y)
        Gr.DrawLine(pPen, fromx, -fromy, tox, -toy)


        '____________________RENK VE KALINLIK DUZENLEME

        If ActiveDoc1.BlackWhite Then
            color1 = Drawing.Color.Black
        Else
            ' Arrows reuse the dimension line color and the width LW chosen for the dimension
            ' lines.
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    color1 = color1.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    color1 = color1.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select
            If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
        End If

        pPen.Dispose()
        pPen = New Pen(color1, CSng(LW))

        ' Arrow size in page units is ArrowSize × DimScaleOverall × scale1.X. The transform moves
        ' the origin to the line end and rotates by the negated angle to match the flipped Y, and
        ' ResetTransform then returns Gr to identity.
        Dim arrowsize As Double = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * scale1.X
        fromx = CSng(DimP1.X * scale1.X - Panpt.X)
        fromy = CSng(DimP1.Y * scale1.Y - Panpt.Y)
        Gr.TranslateTransform(fromx, -fromy)
        Gr.RotateTransform(-CSng((DimAngle + 180)))
        MyDimStyle.DimArrow1.Print(Gr, pPen, Panpt, New Vector(arrowsize, arrowsize, arrowsize))
        Gr.ResetTransform()

        fromx = CSng(DimP2.X * scale1.X - Panpt.X)
        fromy = CSng(DimP2.Y * scale1.Y - Panpt.Y)
        Gr.TranslateTransform(fromx, -fromy)
        Gr.RotateTransform(-CSng(DimAngle))
        MyDimStyle.DimArrow2.Print(Gr, pPen, Panpt, New Vector(arrowsize, arrowsize, arrowsize))
        Gr.ResetTransform()

        If ActiveDoc1.BlackWhite Then
            color1 = Drawing.Color.Black
        Else
            Select Case MyDimStyle.TextColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    color1 = color1.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    color1 = color1.FromArgb(MyDimStyle.TextColor.R, MyDimStyle.TextColor.G, MyDimStyle.TextColor.B)
            End Select
            If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
        End If

        ' Label height uses the same font-size rule as drawalt; position and angle come from the
        ' last DimDataUpdate, and the selection state is copied onto the label.
        Dim scaler2 As Double = MyDimStyle.TextStyle.FontSize
        If scaler2 = 0 Then scaler2 = 1
        TextObj.Height = MyDimStyle.TextHeight * scaler2 * MyDimStyle.DimScaleOverall
        TextObj.Selected = Selected
        TextObj.TextStyle = MyDimStyle.TextStyle
        pPen.Dispose()
        pPen = New Pen(color1, LW)
        TextObj.Print(Gr, pPen, Panpt, scale1)
        pPen.Dispose()

    End Sub

    ''' <summary>
    ''' Returns color index, layer and line weight, in that order.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim arrayProp As New ArrayList()
        arrayProp.Add(_Color.Index)
        arrayProp.Add(Layer)
        arrayProp.Add(_LineWeight)
        Prop = arrayProp
    End Sub

    ''' <summary>
    ''' Any entry whose text equals BACK_TO_PREVIOUS_PROPERTIES leaves that property unchanged.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        If Prop(0).ToString <> BACK_TO_PREVIOUS_PROPERTIES Then _Color.Index = Prop(0)
        If Prop(1).ToString <> BACK_TO_PREVIOUS_PROPERTIES Then Layer = Prop(1)
        If Prop(4).ToString <> BACK_TO_PREVIOUS_PROPERTIES Then _LineWeight = Prop(4)
    End Sub



    ''' <summary>
    ''' The setter switches to the named style with no fallback to "Standard", then recomputes and
    ''' rebuilds the display list; the bounding box is not refreshed here.
    ''' </summary>
    <DisplayName("Dimention Style")>
    <TypeConverter(GetType(UITypeEditor_DimStyles))>
    <CategoryAttribute("Styles")>
    <DefaultValueAttribute("")>
    <ReadOnlyAttribute(False)>
    Public Property Style As String
        Get
            Return MyDimStyle.name
        End Get
        Set(ByVal value As String)
            MyDimStyle = ActiveDoc1.DimStyles.getDimStyle(value)
            DimDataUpdate()
            regen()
        End Set
    End Property

    <DisplayName("First reference X")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property firstrefx As Double
        Get
            ' Getters round to 4 decimals for display only; the stored coordinates keep full
            ' precision.
            Return Math.Round(firstreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' Setting one coordinate recomputes the geometry and rebuilds both the display list
            ' and the box.
            firstreferencepoint.X = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("First reference Y")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property firstrefy As Double
        Get
            Return Math.Round(firstreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            firstreferencepoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("Second reference X")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property Secondrefx As Double
        Get
            Return Math.Round(secondreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.X = value
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("Second reference Y")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property secondrefy As Double
        Get
            Return Math.Round(secondreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("Text pos X")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property TextPosx As Double
        Get
            Return Math.Round(midTextPoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' Moving the text point changes the offset, and moving it across the baseline swings
            ' the extension lines to the new side.
            midTextPoint.X = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("Text pos Y")>
    <CategoryAttribute("Geometry")>
    <DefaultValueAttribute("0.0")>
    <ReadOnlyAttribute(False)>
    Public Property TextPosy As Double
        Get
            Return Math.Round(midTextPoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            midTextPoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <DisplayName("Text Override")>
    <CategoryAttribute("User Text")>
    <DefaultValueAttribute("")>
    <ReadOnlyAttribute(False)>
    Public Property TextOverride As String
        Get
            Return userText
        End Get
        Set(ByVal value As String)
            ' An empty value returns to the measured-length text. Changing the text moves no point
            ' the box reads, so the box is the same before and after the recompute.
            userText = value
            BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property

End Class
