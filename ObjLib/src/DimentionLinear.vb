' Models a linear dimension between two reference points, laid out either horizontally (Rotation
' 0) or vertically (Rotation 90 or -90). The constructor resolves a dimension style and runs
' DimDataUpdate, which derives every drawn point (extension-line ends, arrow tips, text gap ends)
' and positions TextObj from the reference points, midTextPoint, Rotation and style. BBoxupdate
' then reads those derived points, and regen recompiles the OpenGL display list numbered by ID.
' Grip edits, moves, scale, rotate, mirror and the property setters change only the stored points
' or settings and then rerun DimDataUpdate, so the derived fields are never edited directly.
' drawalt renders the derived geometry with OpenGL, and Print renders the same geometry with
' System.Drawing.Graphics.
Imports System.Drawing.Drawing2D
Imports Tao.OpenGl
Imports System.ComponentModel
Public Class DimentionLinear
    Inherits Entity
    Public firstreferencepoint As Vector ' referans noktası1
    Public secondreferencepoint As Vector ' referans noktası 2
    ''' <summary>
    ''' Point picked for the text. Its distance from secondreferencepoint, along Y when horizontal
    ''' or along X when vertical, sets how far the dimension line sits from the measured points.
    ''' </summary>
    Public midTextPoint As Vector
    Public ColorCurrent As Vector
    ''' <summary>
    ''' Signed distance from secondreferencepoint to the dimension line, recomputed on every
    ''' DimDataUpdate. A negative value puts the line below, or to the left of, the second point.
    ''' </summary>
    Public offset As Double
    ''' <summary>
    ''' DimDataUpdate replaces any value other than 90 or -90 with 0, so layout is always horizontal
    ''' or vertical.
    ''' </summary>
    Public Rotation As Double
    ''' <summary>
    ''' These five points are moved by MoveEnd, ScaleEnd, RotateEnd and MirrorEnd, but layout,
    ''' drawing and bounds read only the two reference points and midTextPoint.
    ''' </summary>
    Public definitionPoint As Vector
    Public FirstLineStrtPt As Vector
    Public FirstLineEndPt As Vector
    Public SecondLineStrtPt As Vector
    Public SecondLineEndPt As Vector
    ''' <summary>
    ''' Supplies the scales, gaps, arrow blocks, colours and text settings that DimDataUpdate,
    ''' drawalt and Print read. It must be set before any of them runs.
    ''' </summary>
    Public MyDimStyle As DimensionStyle
    Public dimensionType As DimensionType
    Public attachmentPoint As MTextAttachmentPoint
    Public lineSpacingStyle As MTextLineSpacingStyle
    ''' <summary>
    ''' When this equals Class1.Sabit_Yazi, the text is generated from the measured length; any
    ''' other value is shown exactly as given.
    ''' </summary>
    Public userText As String
    Public DimText As String
    Public DimTextsize As Size
    ''' <summary>
    ''' Separate text entity that DimDataUpdate measures and positions. Clone gives each copy a
    ''' fresh instance.
    ''' </summary>
    Public TextObj As New TextObj
    Public TextAngle As Double

    ''' <summary>
    ''' Unit direction along the dimension line, used to centre the text and open the gap around it.
    ''' For vertical dimensions it can be negated so the text reads from the other side.
    ''' </summary>
    Public DimVector As Vector

    ''' <summary>
    ''' Perpendicular directions of the two extension lines. YonVec1 is negated when the dimension
    ''' line passes between the two reference points, so each extension line heads toward the line
    ''' from its own side.
    ''' </summary>
    Public YonVec1 As Vector
    Public YonVec2 As Vector
    ''' <summary>
    ''' Points where the extension lines meet the dimension line.
    ''' </summary>
    Public UzantiPt1 As Vector
    Public UzantiPt2 As Vector

    ''' <summary>
    ''' Extension-line start points, pulled away from the reference points by ExtLineOffset times
    ''' DimScaleOverall.
    ''' </summary>
    Public UzantiBasPt1 As Vector
    Public UzantiBasPt2 As Vector
    ''' <summary>
    ''' Extension-line end points, carried past the dimension line by ExtLineExtend times
    ''' DimScaleOverall.
    ''' </summary>
    Public UzantiSonPt1 As Vector
    Public UzantiSonPt2 As Vector
    ''' <summary>
    ''' DimP1 and DimP2 are the arrow tips, and the measured length is the distance between them.
    ''' Dimp1_text and Dimp2_text are where the two dimension-line segments stop short of the text.
    ''' When no gap is opened, both stay at the midpoint and the line is drawn unbroken.
    ''' </summary>
    Public DimP1 As Vector
    Public Dimp1_text As Vector
    Public DimP2 As Vector
    Public Dimp2_text As Vector
    ''' <summary>
    ''' 0 or 90. drawalt and Print use it to orient the arrows.
    ''' </summary>
    Public DimAngle As Double
    Public Angular1 As Double
    Public angular2 As Double
    Dim isReversed As Boolean

    Public lineSpacing As Double
    Public OzelRenk As Integer

    ''' <summary>
    ''' Sets no style or points, so DimDataUpdate, drawing and printing cannot run until MyDimStyle
    ''' and the points are assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The order of steps matters. The style must be chosen before TextObj takes its text style.
    ''' DimDataUpdate must run before BBoxupdate, which reads the derived extension points. regen
    ''' then builds the display list, and the entity is added to model space only once its geometry
    ''' is complete.
    ''' </summary>
    Public Sub New(ByVal FirstRefPt As Vector, ByVal SecondRefPt As Vector, ByVal Tp As Integer, _
                   ByVal midtextPoint1 As Vector, ByVal RotatedAngle As Double, ByVal style1 As String, _
                   ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)
        Me.Type = ObjectType.DIMENTIONLINEAR
        Me.ID = ID
        Me._Layer = LayerName
        Me._Color = colors
        Me.Rotation = RotatedAngle
        Me.MyLineType = CizgiTip
        Me._LineTypeScale = 1
        Me._LineWeight = lineweight1
        Me.firstreferencepoint = FirstRefPt
        Me.secondreferencepoint = SecondRefPt
        Me.dimensionType = DimensionType.Linear
        Me.midTextPoint = midtextPoint1
        ' A style name that is not found falls back to the "Standard" style.
        If Class1.ActiveDoc1.DimensionStyles.Exists(style1) Then
            Me.MyDimStyle = CType(Class1.ActiveDoc1.DimensionStyles.GetStyle(style1), DimensionStyle)
        Else
            Me.MyDimStyle = CType(Class1.ActiveDoc1.DimensionStyles.GetStyle("Standard"), DimensionStyle)
        End If

        Me.TextObj.TextStyle = MyDimStyle.TextStyle

        DimDataUpdate()

        BBoxupdate()
        regen()

        MainForm.AddEntityToModelSpace(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds all derived geometry in a fixed order: offset and side, extension-line feet,
    ''' extension-line ends, measured text, then text position and gap. Each step uses the values
    ''' set by the one before it.
    ''' </summary>
    Public Sub DimDataUpdate()

        ' YONLERI BELIRLEME
        If Math.Abs(Rotation) <> 90 Then Rotation = 0

        ' Example: first (0,0), second (10,0), midTextPoint (5,4) gives offset 4, so the dimension
        ' line lies on Y = 4.
        If Rotation = 0 Then
            offset = midTextPoint.Y - secondreferencepoint.Y
        Else
            offset = midTextPoint.X - secondreferencepoint.X
        End If

        Dim firstOffset As Double = offset
        Dim YonVecDeger As Integer = 1
        Dim YonVecDeger2 As Integer = 1
        ' The sign of offset already places the feet. ExtLineOffset and ExtLineExtend are positive
        ' lengths, so these factors give them the same sign and point them toward the dimension
        ' line.
        If offset < 0 Then
            YonVecDeger = -1
            YonVecDeger2 = -1
        End If

        Dim reversed As Boolean = False

        Select Case Rotation
            Case 0
                DimVector = New Vector(1, 0, 0)

                YonVec1 = New Vector(0, 1, 0)
                YonVec2 = New Vector(0, 1, 0)

                DimAngle = 0
                TextAngle = DimAngle

                ' The second foot is the second reference point moved perpendicular by offset,
                ' which puts it on the line through midTextPoint.
                UzantiPt2 = secondreferencepoint + (YonVec2 * offset)
                ' Example: first (0,0), second (10,10), midTextPoint (5,4) gives offset -6 and
                ' UzantiPt2 (10,4). Y = 4 lies between 0 and 10, so YonVec1 flips to (0,-1). The
                ' first extension then runs upward from (0,0) while the second runs downward from
                ' (10,10), and both meet Y = 4.
                If UzantiPt2.Y > firstreferencepoint.Y And UzantiPt2.Y < secondreferencepoint.Y Then
                    YonVec1 *= -1
                    reversed = True
                End If
                If UzantiPt2.Y < firstreferencepoint.Y And UzantiPt2.Y > secondreferencepoint.Y Then
                    YonVec1 *= -1
                    reversed = True
                End If
                ' Only X comes from this sum; the next line forces Y to match the second foot, so
                ' both feet lie on one horizontal line.
                UzantiPt1 = firstreferencepoint + (YonVec1 * firstOffset)
                UzantiPt1.Y = UzantiPt2.Y
                DimP1 = UzantiPt1
                DimP2 = UzantiPt2
                DimP1.Y = DimP2.Y
            ' 90 and -90 are laid out identically. X takes the place of Y, giving a vertical
            ' dimension line whose feet share the X of the second foot.
            Case 90, -90

                DimVector = New Vector(0, 1, 0)

                YonVec1 = New Vector(1, 0, 0)
                YonVec2 = New Vector(1, 0, 0)

                DimAngle = 90
                TextAngle = 90
                UzantiPt2 = secondreferencepoint + (YonVec2 * offset)
                If UzantiPt2.X > firstreferencepoint.X And UzantiPt2.X < secondreferencepoint.X Then
                    YonVec1 *= -1
                    reversed = True
                End If
                If UzantiPt2.X < firstreferencepoint.X And UzantiPt2.X > secondreferencepoint.X Then
                    YonVec1 *= -1
                    reversed = True
                End If
                UzantiPt1 = firstreferencepoint + (YonVec1 * firstOffset)
                UzantiPt1.X = UzantiPt2.X
                DimP1 = UzantiPt1
                DimP2 = UzantiPt2
                DimP1.X = DimP2.X
            Case Else

                DimVector = (secondreferencepoint - firstreferencepoint).norm

        End Select
        ' Both gap ends default to the midpoint, giving an unbroken dimension line. Text placement
        ' below moves them apart only when the text sits inside the line.
        Dimp1_text = (DimP1 + DimP2) / 2
        Dimp2_text = (DimP1 + DimP2) / 2

        ' Start points sit a small gap away from the measured points. End points overshoot the
        ' dimension line by the style's extension length, and both are scaled by DimScaleOverall.
        UzantiBasPt1 = firstreferencepoint + (YonVec1 * YonVecDeger * MyDimStyle.ExtLineOffset * MyDimStyle.DimScaleOverall)

        UzantiSonPt1 = UzantiPt1 + (YonVec1 * YonVecDeger * MyDimStyle.ExtLineExtend * MyDimStyle.DimScaleOverall)

        UzantiBasPt2 = secondreferencepoint + (YonVec2 * YonVecDeger2 * MyDimStyle.ExtLineOffset * MyDimStyle.DimScaleOverall)

        UzantiSonPt2 = UzantiPt2 + (YonVec2 * YonVecDeger2 * MyDimStyle.ExtLineExtend * MyDimStyle.DimScaleOverall)

        ' When both extension lines run the same way, the first line's end is aligned with the
        ' second's so they finish level.
        If reversed = False Then
            If Rotation = 0 Then
                UzantiSonPt1.Y = UzantiSonPt2.Y
            Else
                UzantiSonPt1.X = UzantiSonPt2.X
            End If
        End If

        ' Length between the arrow tips, times DimScaleLinear, rounded to LengthPrecision decimals
        ' and converted with CStr. Example: tips (0,4) and (10.456,4) at scale 1 and precision 2
        ' give "10.46".
        DimText = CStr(Math.Round((DimP1 - DimP2).norm2 * MyDimStyle.DimScaleLinear, MyDimStyle.LengthPrecision))

        ' DIMTIH 0 keeps the text horizontal, and 1 turns it to TextAngle. Any other value leaves
        ' the previous angle in place.
        Select Case MyDimStyle.DIMTIH
            Case 0
                TextObj.Angle.Z = 0
            Case 1
                TextObj.Angle.Z = TextAngle
        End Select
        ' The generated text is prefix, Class1.Bosluk, the measured value, Class1.Bosluk, then
        ' suffix.
        If userText = Class1.Sabit_Yazi Then
            TextObj.textStr = MyDimStyle.prefix & Class1.Bosluk & DimText & Class1.Bosluk & MyDimStyle.suffix
        Else
            TextObj.textStr = userText
        End If

        Dim FontSize As Double
        FontSize = MyDimStyle.TextStyle.FontSize
        ' A style font size of 0 is treated as 1, so the text height is never zero. Height is
        ' TextHeight × FontSize × DimScaleOverall.
        If FontSize = 0 Then FontSize = 1
        TextObj.FontSize = CSng(MyDimStyle.TextHeight * FontSize * MyDimStyle.DimScaleOverall)
        TextObj.TextStyle = MyDimStyle.TextStyle
        TextObj._Layer = _Layer
        TextObj._Color = New AciColor(256)
        ' The text is measured at the origin; its bounding-box width and height are then used to
        ' centre it on the dimension line.
        TextObj.Points(1) = New Vector(0, 0, 0)
        TextObj.BBoxupdate()
        DimTextsize = New Size(TextObj.BOundingBox.Width, TextObj.BOundingBox.Height)
        ' Middle of the dimension line, and the centre for text placement.
        Dim RefMidPt As Vector = (UzantiPt1 + UzantiPt2) / 2
        If Rotation = 0 Then
            ' With DIMTAD 1 the text sits above the line at TextOffset and the line stays
            ' unbroken. Otherwise the text is centred on the line and the line is cut back by half
            ' the text width plus TextOffset on each side. Example: centre (5,4), width 3,
            ' TextOffset 0.5, scale 1 gives gap ends (3,4) and (7,4).
            If MyDimStyle.DIMTAD = 1 Then
                TextObj.Origin = RefMidPt - (DimVector * DimTextsize.Width / 2) + (YonVec2 * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
            Else
                TextObj.Origin = RefMidPt - (DimVector * DimTextsize.Width / 2) - (YonVec2 * TextObj.BOundingBox.Height / 2)
                Dimp1_text = RefMidPt - (DimVector * ((DimTextsize.Width / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
                Dimp2_text = RefMidPt + (DimVector * ((DimTextsize.Width / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
            End If
        Else
            ' When the vertical dimension line lies to the right of the first point, the text is
            ' turned to -90 and both directions are negated so the text faces outward.
            If RefMidPt.X > firstreferencepoint.X Then
                TextAngle = -90.0#
                YonVec2 *= -1
                DimVector *= -1
                TextObj.Angle.Z = TextAngle
            End If

            ' Horizontal text under DIMTIH 0 undoes the negation made just above, so the placement
            ' formulas below work on the unflipped directions.
            Select Case MyDimStyle.DIMTIH
                Case 0
                    TextObj.Angle.Z = 0
                    If RefMidPt.X > firstreferencepoint.X Then
                        YonVec2 *= -1
                        DimVector *= -1
                    End If
            End Select

            ' Vertical text is stacked along Y, so the gap uses the text height. DIMTAD 1 with
            ' aligned text leaves the line unbroken; the other two branches cut a vertical gap in
            ' it.
            If MyDimStyle.DIMTAD = 1 And MyDimStyle.DIMTIH = 1 Then
                TextObj.Origin = RefMidPt - (DimVector * DimTextsize.Height / 2) - (YonVec2 * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
            ElseIf MyDimStyle.DIMTIH = 1 Then
                TextObj.Origin = RefMidPt - (DimVector * DimTextsize.Height / 2) + (YonVec2 * TextObj.BOundingBox.Width / 2)
                Dimp1_text = RefMidPt - (New Vector(0, 1, 0) * ((DimTextsize.Height / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
                Dimp2_text = RefMidPt + (New Vector(0, 1, 0) * ((DimTextsize.Height / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
            Else
                TextObj.Origin = RefMidPt - (DimVector * DimTextsize.Height / 2) - (YonVec2 * TextObj.BOundingBox.Width / 2)
                Dimp1_text = RefMidPt - (New Vector(0, 1, 0) * ((DimTextsize.Height / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
                Dimp2_text = RefMidPt + (New Vector(0, 1, 0) * ((DimTextsize.Height / 2) + MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Computes the bounds of seven points: both reference points, midTextPoint and the four
    ''' extension-line ends. Despite their names, PMax collects the smallest X and Y and PMin the
    ''' largest. The stored box starts at the smallest corner. A width or height under 0.001 is
    ''' stored as 0.01, so a flat dimension still has an area.
    ''' </summary>
    Public Overrides Sub BBoxupdate()


        Dim PMin As New Vector
        Dim PMax As New Vector
        PMin.X = -100000000000
        PMin.Y = -100000000000
        PMax.X = 100000000000
        PMax.Y = 100000000000

        If firstreferencepoint.X < PMax.X Then PMax.X = firstreferencepoint.X
        If firstreferencepoint.Y < PMax.Y Then PMax.Y = firstreferencepoint.Y
        If secondreferencepoint.X < PMax.X Then PMax.X = secondreferencepoint.X
        If secondreferencepoint.Y < PMax.Y Then PMax.Y = secondreferencepoint.Y
        If midTextPoint.X < PMax.X Then PMax.X = midTextPoint.X
        If midTextPoint.Y < PMax.Y Then PMax.Y = midTextPoint.Y
        If UzantiBasPt1.X < PMax.X Then PMax.X = UzantiBasPt1.X
        If UzantiBasPt1.Y < PMax.Y Then PMax.Y = UzantiBasPt1.Y
        If UzantiSonPt1.X < PMax.X Then PMax.X = UzantiSonPt1.X
        If UzantiSonPt1.Y < PMax.Y Then PMax.Y = UzantiSonPt1.Y
        If UzantiBasPt2.X < PMax.X Then PMax.X = UzantiBasPt2.X
        If UzantiBasPt2.Y < PMax.Y Then PMax.Y = UzantiBasPt2.Y
        If UzantiSonPt2.X < PMax.X Then PMax.X = UzantiSonPt2.X
        If UzantiSonPt2.Y < PMax.Y Then PMax.Y = UzantiSonPt2.Y


        If firstreferencepoint.X > PMin.X Then PMin.X = firstreferencepoint.X
        If firstreferencepoint.Y > PMin.Y Then PMin.Y = firstreferencepoint.Y
        If secondreferencepoint.X > PMin.X Then PMin.X = secondreferencepoint.X
        If secondreferencepoint.Y > PMin.Y Then PMin.Y = secondreferencepoint.Y
        If midTextPoint.X > PMin.X Then PMin.X = midTextPoint.X
        If midTextPoint.Y > PMin.Y Then PMin.Y = midTextPoint.Y
        If UzantiBasPt1.X > PMin.X Then PMin.X = UzantiBasPt1.X
        If UzantiBasPt1.Y > PMin.Y Then PMin.Y = UzantiBasPt1.Y
        If UzantiSonPt1.X > PMin.X Then PMin.X = UzantiSonPt1.X
        If UzantiSonPt1.Y > PMin.Y Then PMin.Y = UzantiSonPt1.Y
        If UzantiBasPt2.X > PMin.X Then PMin.X = UzantiBasPt2.X
        If UzantiBasPt2.Y > PMin.Y Then PMin.Y = UzantiBasPt2.Y
        If UzantiSonPt2.X > PMin.X Then PMin.X = UzantiSonPt2.X
        If UzantiSonPt2.Y > PMin.Y Then PMin.Y = UzantiSonPt2.Y


        Dim Xw As Double = Math.Abs(PMax.X - PMin.X)
        Dim Yw As Double = Math.Abs(PMax.Y - PMin.Y)
        If Xw < 0.001 Then Xw = 0.01
        If Yw < 0.001 Then Yw = 0.01
        BOundingBox.X = PMax.X
        BOundingBox.Y = PMax.Y
        BOundingBox.Width = Xw
        BOundingBox.Height = Yw
    End Sub

    ''' <summary>
    ''' Replays the compiled list when the entity has an ID and Class1.ColorDrawing is off.
    ''' Otherwise it draws directly, which is also the path that leaves colour and width to the
    ''' caller.
    ''' </summary>
    Overrides Sub Draw()
        If ID <> 0 And Not Class1.ColorDrawing Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub
    ''' <summary>
    ''' A missing line type is set to the document's first line type and the layer to "0". Layout is
    ''' rebuilt before the list is recompiled, so the list always matches the current points. When
    ''' ID is 0, no list is built.
    ''' </summary>
    Public Overrides Sub regen()
        If MyLineType Is Nothing Then
            MyLineType = Class1.ActiveDoc1.Cizgiler(1)
            _Layer = Class1.ActiveDoc1.activePage.LayerCollection("0")
        End If
        DimDataUpdate()
        If ID Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    ''' <summary>
    ''' Draws in this order: the extension-line colour and width, the two reference points, the
    ''' extension lines, the dimension-line colour and width, the two dimension-line segments, then
    ''' the text and arrows. When Class1.ColorDrawing is set, the colour and width steps are
    ''' skipped.
    ''' </summary>
    Public Overrides Sub drawalt()

        If Class1.ColorDrawing = False Then
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                Case Else
                    Gl.glColor3f(MyDimStyle.ExtLineColor.gl_r, MyDimStyle.ExtLineColor.gl_g, MyDimStyle.ExtLineColor.gl_b)
            End Select
            If Class1.ActiveDoc1.LineweightOnOff = True Then
                Select Case MyDimStyle.ExtLineLineweight
                    Case LineWeight.ByBlock, LineWeight.ByLayer
                        Gl.glLineWidth(_Layer.Kalinlik)
                    Case Else
                        Gl.glLineWidth(MyDimStyle._ExtLineKalinlik)
                End Select
            End If
        End If
        Gl.glPointSize(1.0F)

        Gl.glBegin(Gl.GL_POINTS)

        Gl.glVertex3f(firstreferencepoint.X, firstreferencepoint.Y, firstreferencepoint.Z)
        Gl.glVertex3f(secondreferencepoint.X, secondreferencepoint.Y, secondreferencepoint.Z)
        Gl.glEnd()

        Gl.glBegin(Gl.GL_LINES)

        Gl.glVertex3f(UzantiBasPt1.X, UzantiBasPt1.Y, UzantiBasPt1.Z)
        Gl.glVertex3f(UzantiSonPt1.X, UzantiSonPt1.Y, UzantiSonPt1.Z)

        Gl.glVertex3f(UzantiBasPt2.X, UzantiBasPt2.Y, UzantiBasPt2.Z)
        Gl.glVertex3f(UzantiSonPt2.X, UzantiSonPt2.Y, UzantiSonPt2.Z)
        Gl.glEnd()

        If Class1.ColorDrawing = False Then
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                Case Else
                    Gl.glColor3f(MyDimStyle.DimLineColor.gl_r, MyDimStyle.DimLineColor.gl_g, MyDimStyle.DimLineColor.gl_b)
            End Select
            If Class1.ActiveDoc1.LineweightOnOff = True Then
                Select Case MyDimStyle.DimLineLineweight
                    Case LineWeight.ByBlock, LineWeight.ByLayer
                        Gl.glLineWidth(_Layer.Kalinlik)
                    Case Else
                        Gl.glLineWidth(MyDimStyle._DimLineKalinlik)
                End Select
            End If
        End If

        Gl.glBegin(Gl.GL_LINES)

        Gl.glVertex3f(DimP1.X, DimP1.Y, DimP1.Z)
        Gl.glVertex3f(Dimp1_text.X, Dimp1_text.Y, Dimp1_text.Z)

        Gl.glVertex3f(DimP2.X, DimP2.Y, DimP2.Z)
        Gl.glVertex3f(Dimp2_text.X, Dimp2_text.Y, Dimp2_text.Z)
        Gl.glEnd()

        ' Text and arrows are drawn only when the arrow size on screen exceeds 0.5. Example:
        ' ArrowSize 0.18, DimScaleOverall 1 and view scale 2 give 0.36, so both are skipped at
        ' that zoom.
        If MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * Class1.ActiveDoc1.activePage.activeViewPort.ScaleFactor.X > 0.5 Then
            If Class1.ColorDrawing = False Then
                ' The text takes the layer colour unless the style's text colour index is
                ' something other than 256.
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                If MyDimStyle.TextColor.Index <> 256 Then Gl.glColor3f(MyDimStyle.TextColor.gl_r, MyDimStyle.TextColor.gl_g, MyDimStyle.TextColor.gl_b)
            End If
            Dim FontSize As Double
            FontSize = MyDimStyle.TextStyle.FontSize
            If FontSize = 0 Then FontSize = 1
            TextObj.Height = MyDimStyle.TextHeight * FontSize * MyDimStyle.DimScaleOverall

            TextObj.drawalt()

            TextObj.Outline = False

            Gl.glPushMatrix()

            ' Each arrow block is placed at its tip and scaled by ArrowSize × DimScaleOverall. The
            ' first arrow is turned an extra 180 degrees so the two arrows face in opposite
            ' directions.
            Gl.glTranslatef(DimP1.X, DimP1.Y, DimP1.Z)

            Gl.glRotatef(DimAngle + 180, 0, 0, 1)

            Dim Olcu As Double = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall
            Gl.glScalef(Olcu, Olcu, Olcu)
            Gl.glCallList(MyDimStyle.DimArrow1.ID)
            Gl.glPopMatrix()
            Gl.glPushMatrix()
            Gl.glTranslatef(DimP2.X, DimP2.Y, DimP2.Z)
            Gl.glRotatef(DimAngle, 0, 0, 1)
            Gl.glScalef(Olcu, Olcu, Olcu)
            Gl.glCallList(MyDimStyle.DimArrow2.ID)
            Gl.glPopMatrix()

        End If

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    ''' <summary>
    ''' Drag preview only: draws a translated copy inside a pushed matrix and leaves every field
    ''' unchanged. MoveEnd applies the move.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)

        If Class1.ColorDrawing = False Then
            drawalt()
        Else
            drawalt()
        End If
        Gl.glPopMatrix()
    End Sub
    ''' <summary>
    ''' Returns the same Class1.Sabit_Yazi value that DimDataUpdate treats as having no user text.
    ''' </summary>
    Public Overrides Function GetList() As String

        Return Class1.Sabit_Yazi
    End Function
    ''' <summary>
    ''' Only the stored points are shifted; the derived points are rebuilt by DimDataUpdate rather
    ''' than shifted. The bounds and display list are not refreshed here.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)


        Dim Vec As New Vector(dx, dy, dz)
        definitionPoint += Vec
        FirstLineStrtPt += Vec
        FirstLineEndPt += Vec
        SecondLineStrtPt += Vec
        SecondLineEndPt += Vec
        firstreferencepoint += Vec
        secondreferencepoint += Vec
        midTextPoint += Vec
        DimDataUpdate()

    End Sub
    ''' <summary>
    ''' Grips 1 and 2 replace a reference point. Grip 3 moves the text point and may change
    ''' orientation: a point outside the X span of the reference points makes the dimension
    ''' vertical, and a point outside the Y span makes it horizontal. The Y test runs second, so it
    ''' wins. Example: first (0,0), second (10,6), grip (15,3) gives Rotation 90 and offset 5. The
    ''' points are then swapped so the first has the smaller coordinate along the line, and the text
    ''' point is centred between them.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

        Select Case GripNo
            Case 1
                firstreferencepoint = rawcoord
            Case 2
                secondreferencepoint = rawcoord
            Case 3
                midTextPoint = rawcoord
                If rawcoord.X < firstreferencepoint.X And rawcoord.X < secondreferencepoint.X Then
                    Rotation = 90
                End If
                If rawcoord.X > firstreferencepoint.X And rawcoord.X > secondreferencepoint.X Then
                    Rotation = 90
                End If
                If rawcoord.Y < firstreferencepoint.Y And rawcoord.Y < secondreferencepoint.Y Then
                    Rotation = 0
                End If
                If rawcoord.Y > firstreferencepoint.Y And rawcoord.Y > secondreferencepoint.Y Then
                    Rotation = 0
                End If
                If Rotation = 90 Then
                    If firstreferencepoint.Y > secondreferencepoint.Y Then
                        Dim vv As Vector = firstreferencepoint
                        firstreferencepoint = secondreferencepoint
                        secondreferencepoint = vv
                    End If
                Else
                    If firstreferencepoint.X > secondreferencepoint.X Then
                        Dim vv As Vector = firstreferencepoint
                        firstreferencepoint = secondreferencepoint
                        secondreferencepoint = vv
                    End If
                End If
                If Rotation = 0 Then
                    midTextPoint = New Vector((firstreferencepoint.X + secondreferencepoint.X) / 2, rawcoord.Y, rawcoord.Z)
                    offset = (rawcoord.Y - secondreferencepoint.Y)
                Else
                    midTextPoint = New Vector(rawcoord.X, (firstreferencepoint.Y + secondreferencepoint.Y) / 2, rawcoord.Z)
                    offset = (rawcoord.X - secondreferencepoint.X)
                End If

        End Select
        DimDataUpdate()

        ' Redraws the edited dimension in place as the drag preview.
        Move(0, 0, 0)

    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub
    ''' <summary>
    ''' Each point p becomes p1 + |p − p1| × (unit direction × sFactor component by component),
    ''' which equals p1 + (p − p1) scaled per axis. Example: p1 at the origin, p (4,0) and sFactor
    ''' (2,2,2) give (8,0). Style sizes such as text height and arrow size are not scaled.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)

        Dim cp As Vector


        cp = (definitionPoint - p1).norm
        definitionPoint = p1 + (definitionPoint - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (FirstLineStrtPt - p1).norm
        FirstLineStrtPt = p1 + (FirstLineStrtPt - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (FirstLineEndPt - p1).norm
        FirstLineEndPt = p1 + (FirstLineEndPt - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (SecondLineStrtPt - p1).norm
        SecondLineStrtPt = p1 + (SecondLineStrtPt - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (SecondLineEndPt - p1).norm
        SecondLineEndPt = p1 + (SecondLineEndPt - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (firstreferencepoint - p1).norm
        firstreferencepoint = p1 + (firstreferencepoint - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (secondreferencepoint - p1).norm
        secondreferencepoint = p1 + (secondreferencepoint - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        cp = (midTextPoint - p1).norm
        midTextPoint = p1 + (midTextPoint - p1).norm2 * New Vector(cp.X * sFactor.X, cp.Y * sFactor.Y, cp.Z * sFactor.Z)

        DimDataUpdate()
        BBoxupdate()
        regen()

    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)

    End Sub

    ''' <summary>
    ''' Each stored point is rotated about p1 by MainForm.Rotation2D. Rotation itself is not
    ''' changed, so the dimension is laid out again in its previous horizontal or vertical
    ''' orientation from the rotated points.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim v As Vector

        v = definitionPoint - p1
        definitionPoint = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = FirstLineStrtPt - p1
        FirstLineStrtPt = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = FirstLineEndPt - p1
        FirstLineEndPt = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = SecondLineStrtPt - p1
        SecondLineStrtPt = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = SecondLineEndPt - p1
        SecondLineEndPt = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = firstreferencepoint - p1
        firstreferencepoint = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = secondreferencepoint - p1
        secondreferencepoint = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        v = midTextPoint - p1
        midTextPoint = MainForm.Rotation2D(v, EksenPt2, Aci) + p1

        DimDataUpdate()
        BBOxUpdate()
        regen()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field. The copy then gets a new, empty TextObj and a zero text
    ''' size, so its text is not shared with the original and stays empty until DimDataUpdate runs
    ''' on the copy.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)

        Obj = DirectCast(Me.MemberwiseClone(), DimentionLinear)
        Dim size1 As New Size
        Dim text1 As New TextObj

        CType(Obj, DimentionLinear).TextObj = text1
        CType(Obj, DimentionLinear).Dimtextsize = size1
    End Sub

    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub

    ''' <summary>
    ''' Reflects each stored point across the line through p1 and p2, then rebuilds the layout,
    ''' bounds and display list.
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

        DimDataUpdate()
        BBOxUpdate()
        regen()
    End Sub
    ''' <summary>
    ''' u is the projection parameter of the point onto line a–b, pt1 is the foot of the
    ''' perpendicular, and the result is pt1 moved the same distance past it, that is 2·pt1 − p.
    ''' Example: line (0,0)–(1,0) and point (2,3) give u = 2, pt1 (2,0) and the result (2,−3).
    ''' </summary>
    Private Function MirrorPoint(ByVal dPoint As Vector, ByVal mirP1 As Vector, ByVal mirP2 As Vector) As Vector
        Dim pnt As Vector = dPoint
        Dim u As Double = ((pnt.X - mirP1.X) * (mirP2.X - mirP1.X) + (pnt.Y - mirP1.Y) * (mirP2.Y - mirP1.Y) + (pnt.Z - mirP1.Z) * (mirP2.Z - mirP1.Z)) / ((mirP2.X - mirP1.X) * (mirP2.X - mirP1.X) + (mirP2.Y - mirP1.Y) * (mirP2.Y - mirP1.Y) + (mirP2.Z - mirP1.Z) * (mirP2.Z - mirP1.Z))
        Dim pt1 As Vector = New Vector(mirP1.X + u * (mirP2.X - mirP1.X), mirP1.Y + u * (mirP2.Y - mirP1.Y), mirP1.Z + u * (mirP2.Z - mirP1.Z))
        Dim lenght As Double = (pnt - pt1).norm2
        Dim dir As Vector = (pt1 - pnt).norm
        Return pt1 + dir * lenght
    End Function
    Public Overrides Sub LineWeightUpdate()

        MainForm.SetLineWeight(Me, _Layer, _LineWeight)

    End Sub

    ''' <summary>
    ''' Repeats drawalt for printing. Model coordinates are multiplied by scale1 and Panpt is
    ''' subtracted. Y is negated because the Graphics Y axis points down. Monochrome output forces
    ''' black, and pure white is also printed black.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)

        Dim x1, y1, x2, y2 As Single

        Dim pen2 As Pen = Nothing
        Dim pColor As Color = pen1.Color
        Dim Kalinlik As Double = pen1.Width
        If Class1.ActiveDoc1.MonochromePrint Then
            pColor = Color.Black
        Else
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    pColor = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    pColor = Color.FromArgb(MyDimStyle.ExtLineColor.R, MyDimStyle.ExtLineColor.G, MyDimStyle.ExtLineColor.B)
            End Select

            If pColor.R = 255 And pColor.G = 255 And pColor.B = 255 Then
                pColor = Color.Black
            End If
        End If
        Select Case MyDimStyle.ExtLineLineweight
            Case LineWeight.ByBlock, LineWeight.ByLayer
                ' ByLayer and ByBlock take the layer's line weight; any other setting takes the
                ' style's weight. GetPenWidthPrint converts either one to a pen width.
                Kalinlik = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                Kalinlik = GetPenWidthPrint(MyDimStyle.ExtLineLineweight, pen1)
        End Select

        pen2 = New Pen(pColor, Kalinlik)

        x1 = (firstreferencepoint.X * scale1.X) - Panpt.X
        y1 = (firstreferencepoint.Y * scale1.Y) - Panpt.Y
        x2 = (secondreferencepoint.X * scale1.X) - Panpt.X
        y2 = (secondreferencepoint.Y * scale1.Y) - Panpt.Y

        Using br As New SolidBrush(pen2.Color)
            ' Each reference point is printed as a filled square as wide as the pen.
            Gr.FillRectangle(br, x1 - pen2.Width / 2, -y1 - pen2.Width / 2, pen2.Width, pen2.Width)
            Gr.FillRectangle(br, x2 - pen2.Width / 2, -y2 - pen2.Width / 2, pen2.Width, pen2.Width)
        End Using

        x1 = (UzantiBasPt1.X * scale1.X) - Panpt.X
        y1 = (UzantiBasPt1.Y * scale1.Y) - Panpt.Y
        x2 = (UzantiSonPt1.X * scale1.X) - Panpt.X
        y2 = (UzantiSonPt1.Y * scale1.Y) - Panpt.Y
        Gr.DrawLine(pen2, x1, -y1, x2, -y2)
        x1 = (UzantiBasPt2.X * scale1.X) - Panpt.X
        y1 = (UzantiBasPt2.Y * scale1.Y) - Panpt.Y
        x2 = (UzantiSonPt2.X * scale1.X) - Panpt.X
        y2 = (UzantiSonPt2.Y * scale1.Y) - Panpt.Y
        Gr.DrawLine(pen2, x1, -y1, x2, -y2)
        pen2.Dispose()

        If Class1.ActiveDoc1.MonochromePrint Then
            pColor = Color.Black
        Else
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    pColor = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    pColor = Color.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select

            If pColor.R = 255 And pColor.G = 255 And pColor.B = 255 Then
                pColor = Color.Black
            End If
        End If

        Select Case MyDimStyle.DimLineLineweight
            Case LineWeight.ByBlock, LineWeight.ByLayer
                Kalinlik = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                Kalinlik = GetPenWidthPrint(MyDimStyle.DimLineLineweight, pen1)
        End Select

        pen2 = New Pen(pColor, Kalinlik)
        x1 = (DimP1.X * scale1.X) - Panpt.X
        y1 = (DimP1.Y * scale1.Y) - Panpt.Y
        x2 = (Dimp1_text.X * scale1.X) - Panpt.X
        y2 = (Dimp1_text.Y * scale1.Y) - Panpt.Y
        Gr.DrawLine(pen2, x1, -y1, x2, -y2)

        x1 = (DimP2.X * scale1.X) - Panpt.X
        y1 = (DimP2.Y * scale1.Y) - Panpt.Y
        x2 = (Dimp2_text.X * scale1.X) - Panpt.X
        y2 = (Dimp2_text.Y * scale1.Y) - Panpt.Y
        Gr.DrawLine(pen2, x1, -y1, x2, -y2)

        ' Arrows use the dimension-line colour and keep that line's pen width.
        If Class1.ActiveDoc1.MonochromePrint Then
            pColor = Color.Black
        Else
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    pColor = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    pColor = Color.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select

            If pColor.R = 255 And pColor.G = 255 And pColor.B = 255 Then
                pColor = Color.Black
            End If
        End If
        pen2.Dispose()
        pen2 = New Pen(pColor, Kalinlik)

        Dim Olcu As Double
        Olcu = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * scale1.X
        x1 = (DimP1.X * scale1.X) - Panpt.X
        y1 = (DimP1.Y * scale1.Y) - Panpt.Y

        ' With Y negated, the rotation direction is reversed, so the arrow angles are negated to
        ' match drawalt. The transform is reset after each arrow so the next one starts clean.
        Gr.TranslateTransform(x1, -y1)
        Gr.RotateTransform(-(DimAngle + 180))
        MyDimStyle.DimArrow1.Print(Gr, pen2, Panpt, New Vector(Olcu, Olcu, Olcu))
        Gr.ResetTransform()

        x1 = (DimP2.X * scale1.X) - Panpt.X
        y1 = (DimP2.Y * scale1.Y) - Panpt.Y

        Gr.TranslateTransform(x1, -y1)
        Gr.RotateTransform(-DimAngle)
        MyDimStyle.DimArrow2.Print(Gr, pen2, Panpt, New Vector(Olcu, Olcu, Olcu))
        Gr.ResetTransform()

        If Class1.ActiveDoc1.MonochromePrint Then
            pColor = Color.Black
        Else
            Select Case MyDimStyle.TextColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    pColor = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    pColor = Color.FromArgb(MyDimStyle.TextColor.R, MyDimStyle.TextColor.G, MyDimStyle.TextColor.B)
            End Select

            If pColor.R = 255 And pColor.G = 255 And pColor.B = 255 Then
                pColor = Color.Black
            End If
        End If

        ' Text height, selection state and style are copied to TextObj before printing, using the
        ' same zero-font-size rule as DimDataUpdate.
        Dim FontSize As Double
        FontSize = MyDimStyle.TextStyle.FontSize
        If FontSize = 0 Then FontSize = 1
        TextObj.Height = MyDimStyle.TextHeight * FontSize * MyDimStyle.DimScaleOverall
        TextObj.Selected = Selected
        TextObj.TextStyle = MyDimStyle.TextStyle

        pen2.Dispose()
        pen2 = New Pen(pColor, Kalinlik)
        TextObj.Print(Gr, pen2, Panpt, scale1)
        pen2.Dispose()
        Gr.ResetTransform()

    End Sub

    ''' <summary>
    ''' Returns the colour index, the layer and the line weight, in that order.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        Dim arrDim As New ArrayList    'to send color, layer and lineweight.
        arrDim.Add(_Color.Index)
        arrDim.Add(Layer)
        arrDim.Add(_LineWeight)
        Prop = arrDim
    End Sub
    ''' <summary>
    ''' Entries equal to Class1.Farkli are left unchanged. Positions 0, 1 and 4 are read, so the
    ''' list must have at least five entries.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        If Prop.Item(0).ToString <> Class1.Farkli Then _Color.Index = Prop.Item(0)
        If Prop.Item(1).ToString <> Class1.Farkli Then Layer = Prop.Item(1)
        If Prop.Item(4).ToString <> Class1.Farkli Then _LineWeight = CInt(Prop.Item(4))
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Changing the style by name rebuilds the layout, the display list and then the bounds, in
    ''' that order.
    ''' </summary>
    <Category("Styles"), DefaultValue(""), [ReadOnly](False), DisplayName("Dimention Style"), TypeConverter(GetType(UITypeEditor_DimStyles))> _
    Public Property Style() As String
        Get
            Return MyDimStyle.name
        End Get
        Set(ByVal value As String)
            MyDimStyle = CType(Class1.ActiveDoc1.DimensionStyles.GetStyle(value), DimensionStyle)
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    ''' <summary>
    ''' The getter rounds to 4 decimals for display, while the setter stores the exact value and
    ''' then rebuilds the layout, display list and bounds. The other five geometry properties follow
    ''' the same pattern.
    ''' </summary>
    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("First reference X")> _
    Public Property firstrefx() As Double
        Get
            Return (Math.Round(firstreferencepoint.X, 4))
        End Get
        Set(ByVal value As Double)
            firstreferencepoint.X = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set

    End Property

    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("First reference Y")> _
    Public Property firstrefy() As Double
        Get
            Return (Math.Round(firstreferencepoint.Y, 4))
        End Get
        Set(ByVal value As Double)
            firstreferencepoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("Second reference X")> _
    Public Property Secondrefx() As Double
        Get
            Return (Math.Round(secondreferencepoint.X, 4))
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.X = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set

    End Property

    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("Second reference Y")> _
    Public Property secondrefy() As Double
        Get
            Return (Math.Round(secondreferencepoint.Y, 4))
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("Text pos X")> _
    Public Property TextPosx() As Double
        Get
            Return (Math.Round(midTextPoint.X, 4))
        End Get
        Set(ByVal value As Double)
            midTextPoint.X = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <Category("Geometry"), DefaultValue("0.0"), [ReadOnly](False), DisplayName("Text pos Y")> _
    Public Property TextPosy() As Double
        Get
            Return (Math.Round(midTextPoint.Y, 4))
        End Get
        Set(ByVal value As Double)
            midTextPoint.Y = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property



    ''' <summary>
    ''' Setting this to Class1.Sabit_Yazi brings back the generated measurement text.
    ''' </summary>
    <CategoryAttribute("User Text"), DefaultValue(""), [ReadOnly](False), DisplayName("Text Override")> _
    Public Property TextOverride() As String
        Get
            Return userText
        End Get
        Set(ByVal value As String)
            userText = value
            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set


    End Property

#End Region


End Class
