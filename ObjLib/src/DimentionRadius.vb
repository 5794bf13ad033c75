' Builds, edits, draws and prints a radius dimension: a line from the text point to the centre
' (firstreferencepoint), an arrowhead at secondreferencepoint and an "R" text showing the distance
' between the two reference points. The constructor snaps the text point onto the ray from the
' centre towards the second point. DimDataUpdate then derives the direction, angle, text string,
' text size and text origin from the points and the dimension style. Every editing path changes
' stored points first and then calls DimDataUpdate, mostly followed by BBoxupdate and regen. regen
' compiles drawalt into the OpenGL display list named by ID, which Draw replays, while Print
' redraws the geometry through GDI+.
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports Tao.OpenGl
Imports ObjLib.Class1

''' <summary>
''' Points are public fields read directly by drawing and printing, so after changing one outside
''' the setters below, call DimDataUpdate and regen, or the text and cached list stay stale.
''' </summary>
Public Class DimentionRadius
    Inherits Entity
    ''' <summary>
    ''' Never read inside this class; Print declares a local of the same name that hides it.
    ''' </summary>
    Public ColorCurrent As Vector

    Public offset As Double
    Public Rotation As Double
    ''' <summary>
    ''' Set by the constructor to the point opposite secondreferencepoint across
    ''' firstreferencepoint. Afterwards it is only moved, scaled, rotated and mirrored, never drawn.
    ''' </summary>
    Public definitionPoint As Vector     ' the dimension line's location point. 
    Public FirstLineStrtPt As Vector           ' first extension line location point
    Public FirstLineEndPt As Vector           ' first extension line location point
    Public SecondLineStrtPt As Vector          ' second extension line location point
    Public SecondLineEndPt As Vector          ' second extension line location point
    Public firstreferencepoint As Vector      ' center of circle, center of arc when 3rd line of intersect is picked or first extension line Origin point
    Public secondreferencepoint As Vector      ' center of circle, center of arc when 3rd line of intersect is picked or second extension line location point 
    ''' <summary>
    ''' midTextPoint is both where the leader starts and the anchor for the text origin. Constructor
    ''' and MoveGrip keep it on the ray from firstreferencepoint towards secondreferencepoint.
    ''' </summary>
    Public midTextPoint, Dimp1_text, Dimp2_text As Vector         ' middle of the text when 3rd line of intersect is picked
    Public MyDimStyle As DimensionStyle


    ''' <summary>
    ''' The constructor always stores DimensionType.Radius here.
    ''' </summary>
    Public dimensionType As DimensionType
    Public attachmentPoint As MTextAttachmentPoint
    Public lineSpacingStyle As MTextLineSpacingStyle
    ''' <summary>
    ''' An empty or Nothing value means the measured radius is shown. Any other value replaces the
    ''' number but keeps the " R" prefix.
    ''' </summary>
    Public userText As String
    Public DimText As String
    ''' <summary>
    ''' Pixel-rounded width and height of the unrotated text, taken in DimDataUpdate. Used to shift
    ''' the text origin back by one text width.
    ''' </summary>
    Public DimTextsize As System.Drawing.Size


    ''' <summary>
    ''' Each instance owns one TextObj. Clone replaces it, so copies do not share text state with
    ''' the original.
    ''' </summary>
    Public TextObj As New TextObj
    Public TextAngle As Double
    '=====TempVals
    Dim bus, perpVec, ptB, ptB2, ptC, ptC2, ptD, ptD2, ptE As Vector
    Public DimP1, DimP2 As Vector
    ''' <summary>
    ''' DimAngle is handed to glRotatef and RotateTransform with 180 added, so it is treated as
    ''' degrees.
    ''' </summary>
    Public DimAngle, Angular1, angular2 As Double


    Dim but As Boolean
    Public lineSpacing As Double
    Public OzelRenk As Integer

    Sub New()

    End Sub


    ''' <summary>
    ''' Takes the centre, a point giving the direction, and a picked text point. Only the distance
    ''' of the picked point from the centre is kept, as traced at the snapping step below.
    ''' </summary>
    Sub New(ByVal FirstRefPt As Vector, ByVal SecondRefPt As Vector, ByVal Tp As Integer,
            ByVal midtextPoint1 As Vector, ByVal RotatedAngle As Double,
            ByVal style1 As String, ByVal ID As Integer,
            ByVal LayerName As Layers, ByVal colors As AciColor,
            ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)


        ' Type, ID, layer, colour, line type and weight are set before DimDataUpdate and regen
        ' run, because both read them.
        Me.Type = ObjectType.OCT_RADIAL_DIMENSION

        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        Me.Rotation = RotatedAngle
        Me.MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Me.firstreferencepoint = FirstRefPt
        Me.secondreferencepoint = SecondRefPt
        Me.dimensionType = DimensionType.Radius
        Me.midTextPoint = midtextPoint1
        '======================
        'set dimension style
        If (ActiveDoc1.DimStyles.Exists(style1)) Then
            Me.MyDimStyle = ActiveDoc1.DimStyles.Item(style1)
        Else
            Me.MyDimStyle = ActiveDoc1.DimStyles.Item(ada.adp.HH)
        End If

        Me.TextObj.TextStyle = MyDimStyle.TextStyle
        '''''''''''''''''''''''''''''''''''''''''
        Dim radius1, midtextDist As Double
        Dim sect As Vector
        ' Example: centre (0,0), second point (10,0), pick (0,5) gives radius1 = 5 and sect =
        ' (1,0), so midTextPoint = (5,0) and definitionPoint = (-10,0).
        radius1 = (midtextPoint1 - FirstRefPt).norm2
        sect = (SecondRefPt - FirstRefPt).norm
        Me.midTextPoint = FirstRefPt + (radius1 * sect)
        Me.definitionPoint = FirstRefPt - sect * (FirstRefPt - SecondRefPt).norm2
        '=============================

        DimDataUpdate()
        BBoxupdate()
        regen()
        A.H.a(Me)
    End Sub

    ''' <summary>
    ''' Recomputes every derived value from firstreferencepoint, secondreferencepoint, midTextPoint
    ''' and MyDimStyle. It changes none of those points, so it can be called again after any edit.
    ''' </summary>
    Public Sub DimDataUpdate()

        Dim radiusLength, TextScale As Double

        ' Distance between the reference points times the linear scale. With centre (0,0), second
        ' (3,4) and DimScaleLinear 1 this is 5.
        radiusLength = (Me.firstreferencepoint - Me.secondreferencepoint).norm2 * Me.MyDimStyle.DimScaleLinear

        ' bus points from the centre towards the second point. If the two points coincide, the
        ' direction, and so the angle and placement below, depend on how norm treats a zero
        ' vector.
        Me.bus = (Me.secondreferencepoint - Me.firstreferencepoint).norm
        Me.perpVec = Me.perpVec.crossProduct(Me.bus, New Vector(0, 0, 1)).norm
        Me.DimAngle = A.H.A(New Vector(1, 0, 0), Me.bus)

        ' Math.Round with a digit count outside 0 to 15 throws ArgumentOutOfRangeException, so
        ' LengthPrecision must stay in that range. The rounded Double is converted to String on
        ' assignment.
        DimText = Math.Round(radiusLength, Me.MyDimStyle.LengthPrecision)

        ' In Visual Basic a Nothing string compares equal to "", so an unset override also takes
        ' this branch.
        If userText = ("") Then
            DimText = Math.Round((Me.firstreferencepoint - Me.secondreferencepoint).norm2 * Me.MyDimStyle.DimScaleLinear, Me.MyDimStyle.LengthPrecision)


            ' Example: radius 5 at precision 2 rounds to 5 and gives " R5 " followed by the style
            ' suffix.
            Me.TextObj.textStr = " R" + DimText + " " + MyDimStyle.suffix


        Else ' 'user override of text. replaces the text
            Me.TextObj.textStr = " R" + userText
        End If

        ' The following logic sets the text's angle
        Me.TextAngle = Me.DimAngle

        TextScale = Me.MyDimStyle.TextStyle.FontSize
        ' A font size of 0 would give zero-height text, so it is treated as a scale of 1.
        If (TextScale = 0) Then
            TextScale = 1
        End If

        ' Set the text's size, height, and font
        Me.TextObj.FontSize = MyDimStyle.TextHeight * TextScale * MyDimStyle.DimScaleOverall
        Me.TextObj.TextStyle = Me.MyDimStyle.TextStyle
        Me.TextObj._Layer = _Layer
        Me.TextObj._Color = New AciColor(256)
        ' The angle is cleared before measuring so DimTextsize holds the unrotated width and
        ' height. The aligned angle is then restored.
        Me.TextObj.Angle.Z = 0
        Me.TextObj.BBoxupdate()
        Me.DimTextsize = New System.Drawing.Size(CInt(Me.TextObj.BOundingBox.Width), CInt(Me.TextObj.BOundingBox.Height))
        Me.TextObj.Angle.Z = Me.TextAngle

        ' DIMTIH 0 keeps text horizontal and 1 aligns it with the leader. Any other value keeps
        ' the aligned angle set just above.
        Select Case (Me.MyDimStyle.DIMTIH)
            Case 0
                Me.TextObj.Angle.Z = 0
                '''''''''''''''''''''''''''''

            Case 1
                Me.TextObj.Angle.Z = Me.TextAngle
                '''''''''''''''''''''''''''''''

        End Select
        Me.TextObj.BBoxupdate()
        ' Aligned text: when the second point lies to the right, the origin moves back one text
        ' width along bus and one offset along -perpVec, so the text ends at midTextPoint.
        ' Otherwise the text turns by 180 so it does not read upside down, and it starts at
        ' midTextPoint on the +perpVec side.
        If (Me.TextObj.Angle.Z <> 0) Then
            If (Me.firstreferencepoint.X < Me.secondreferencepoint.X) Then
                Me.TextObj.Origin = Me.midTextPoint - Me.perpVec * (Me.MyDimStyle.TextOffset * Me.MyDimStyle.DimScaleOverall) - Me.bus * Me.DimTextsize.Width
            Else

                Me.TextObj.Angle.Z = Me.TextAngle + 180
                Me.TextObj.Origin = Me.midTextPoint + Me.perpVec * (Me.MyDimStyle.TextOffset * Me.MyDimStyle.DimScaleOverall)
                '''''''''''''''''''''''''''''''''''
            End If
        Else
            ' Horizontal text sits TextOffset times DimScaleOverall above midTextPoint. When the
            ' second point lies left of the centre, it also shifts left by its width, so it ends
            ' at the text point.
            If (Me.firstreferencepoint.X > Me.secondreferencepoint.X) Then
                Me.TextObj.Origin = Me.midTextPoint + New Vector(0, 1, 0) * (Me.MyDimStyle.TextOffset * Me.MyDimStyle.DimScaleOverall) - New Vector(1, 0, 0) * Me.DimTextsize.Width
                '''''''
            Else
                Me.TextObj.Origin = Me.midTextPoint + New Vector(0, 1, 0) * (Me.MyDimStyle.TextOffset * Me.MyDimStyle.DimScaleOverall)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The box covers only the two reference points and the text point, because the four scratch
    ''' points are set to the centre. The text extent is not included.
    ''' </summary>
    Public Overrides Sub BBoxupdate()

        ' Despite the names, BBoxMaxPt collects the smallest X and Y and BBoxMinPt collects the
        ' largest, starting from opposite extremes of 1e11.
        Dim BBoxMaxPt, BBoxMinPt As New Vector
        BBoxMinPt.X = -10 ^ 11
        BBoxMinPt.Y = -10 ^ 11
        BBoxMaxPt.X = 10 ^ 11
        BBoxMaxPt.Y = 10 ^ 11
        ' Nothing else sets these four, so they take the centre rather than pull the box to the
        ' drawing origin.
        ptC2 = firstreferencepoint : ptD2 = firstreferencepoint : ptD = firstreferencepoint : ptE = firstreferencepoint
        'Find Min Point of BoundingBox
        If firstreferencepoint.X < BBoxMaxPt.X Then BBoxMaxPt.X = firstreferencepoint.X
        If firstreferencepoint.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = firstreferencepoint.Y

        If secondreferencepoint.X < BBoxMaxPt.X Then BBoxMaxPt.X = secondreferencepoint.X
        If secondreferencepoint.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = secondreferencepoint.Y

        If midTextPoint.X < BBoxMaxPt.X Then BBoxMaxPt.X = midTextPoint.X
        If midTextPoint.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = midTextPoint.Y

        If ptC2.X < BBoxMaxPt.X Then BBoxMaxPt.X = ptC2.X
        If ptC2.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = ptC2.Y

        If ptD2.X < BBoxMaxPt.X Then BBoxMaxPt.X = ptD2.X
        If ptD2.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = ptD2.Y


        If ptD.X < BBoxMaxPt.X Then BBoxMaxPt.X = ptD.X
        If ptD.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = ptD.Y
        If ptE.X < BBoxMaxPt.X Then BBoxMaxPt.X = ptE.X
        If ptE.Y < BBoxMaxPt.Y Then BBoxMaxPt.Y = ptE.Y

        'Find Max Point of BoundingBox

        If firstreferencepoint.X > BBoxMinPt.X Then BBoxMinPt.X = firstreferencepoint.X
        If firstreferencepoint.Y > BBoxMinPt.Y Then BBoxMinPt.Y = firstreferencepoint.Y

        If secondreferencepoint.X > BBoxMinPt.X Then BBoxMinPt.X = secondreferencepoint.X
        If secondreferencepoint.Y > BBoxMinPt.Y Then BBoxMinPt.Y = secondreferencepoint.Y

        If midTextPoint.X > BBoxMinPt.X Then BBoxMinPt.X = midTextPoint.X
        If midTextPoint.Y > BBoxMinPt.Y Then BBoxMinPt.Y = midTextPoint.Y

        If ptC2.X > BBoxMinPt.X Then BBoxMinPt.X = ptC2.X
        If ptC2.Y > BBoxMinPt.Y Then BBoxMinPt.Y = ptC2.Y

        If ptD2.X > BBoxMinPt.X Then BBoxMinPt.X = ptD2.X
        If ptD2.Y > BBoxMinPt.Y Then BBoxMinPt.Y = ptD2.Y

        If ptD.X > BBoxMinPt.X Then BBoxMinPt.X = ptD.X
        If ptD.Y > BBoxMinPt.Y Then BBoxMinPt.Y = ptD.Y

        If ptE.X > BBoxMinPt.X Then BBoxMinPt.X = ptE.X
        If ptE.Y > BBoxMinPt.Y Then BBoxMinPt.Y = ptE.Y


        Dim Width1 As Double = Math.Abs(BBoxMaxPt.X - BBoxMinPt.X)
        Dim Height1 As Double = Math.Abs(BBoxMaxPt.Y - BBoxMinPt.Y)

        ' A degenerate extent is widened to 0.01. Example: centre (0,0), second (10,0) and text
        ' (5,0) give width 10 and height 0, so the height becomes 0.01.
        If (Width1 < 0.001) Then
            Width1 = 0.01
        End If
        If (Height1 < 0.001) Then
            Height1 = 0.01
        End If
        ' X and Y of BOundingBox hold the lower-left corner, that is, the minimum values.
        BOundingBox.X = BBoxMaxPt.X
        BOundingBox.Y = BBoxMaxPt.Y
        BOundingBox.Width = Width1
        BOundingBox.Height = Height1

    End Sub
    ''' <summary>
    ''' ID is an Integer, so comparing with Nothing tests against 0. A zero ID, or colour-pick
    ''' drawing, goes through drawalt immediately instead of the compiled list.
    ''' </summary>
    Public Overrides Sub Draw()

        'Draw With ID
        If (Me.ID <> Nothing) And (ColorDrawing = False) Then
            Gl.glCallList(Me.ID)
        Else
            'Draw Without ID (Without Cache):
            drawalt()
        End If

    End Sub
    ''' <summary>
    ''' Recomputes the dimension data and then rebuilds the display list. Nothing is compiled when
    ''' ID is 0, so such entities rely on the direct path in Draw.
    ''' </summary>
    Public Overrides Sub regen()
        'Line Thickness problem
        If Me.MyLineType Is Nothing Then
            ' A missing line type is filled from the document's list along with the layer keyed by
            ' ada.adp.Bt, so later drawing does not meet a null line type.
            Me.MyLineType = ActiveDoc1.cizgiler(1)
            Me._Layer = ActiveDoc1.activePage.LayerCollection(ada.adp.Bt)
        End If
        DimDataUpdate()

        'FIRST DELETE THEN CREATE
        If (Me.ID) <> 0 Then
            Gl.glDeleteLists(Me.ID, 1)
            'CREATE LIST
            Gl.glNewList(Me.ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    ''' <summary>
    ''' Emits raw OpenGL geometry and is used both inside display-list compilation and for direct
    ''' drawing. Colours and widths are only set when not drawing for colour picking.
    ''' </summary>
    Public Overrides Sub drawalt()

        If ColorDrawing = False Then
            ' When selected, the colour already set by the caller is left in place.
            If Selected = False Then
                Select Case MyDimStyle.ExtLineColor.Index
                    ' ByBlock and ByLayer both fall back to the layer colour. Any other index uses
                    ' the style's extension-line colour.
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    Case Else
                        Gl.glColor3f(MyDimStyle.ExtLineColor.gl_r, MyDimStyle.ExtLineColor.gl_g, MyDimStyle.ExtLineColor.gl_b)
                End Select
            End If

            If ActiveDoc1.ShowLineWeight = True Then
                Select Case MyDimStyle.ExtLineLineweight
                    Case LineWeight.kLnWtByBlock, LineWeight.kLnWtByLayer
                        Gl.glLineWidth(_Layer.Kalinlik)
                    Case Else
                        Gl.glLineWidth(MyDimStyle._ExtLineKalinlik)
                End Select
            End If
        End If

        '================DRAW LINES==============================

        Gl.glBegin(Gl.GL_LINES)

        ' Draw the line.
        Gl.glVertex3f(Me.midTextPoint.X, Me.midTextPoint.Y, Me.midTextPoint.Z)
        Gl.glVertex3f(Me.firstreferencepoint.X, Me.firstreferencepoint.Y, Me.firstreferencepoint.Z)

        Gl.glEnd()

        ' Check whether there is enough room to display the arrow.
        If (((Me.MyDimStyle.ArrowSize * Me.MyDimStyle.DimScaleOverall) * ActiveDoc1.activePage.activeViewPort.ScaleFactor.X) > 0.5) Then
            ' Draw the arrowhead.
            Gl.glPushMatrix()
            Gl.glTranslatef(Me.secondreferencepoint.X, Me.secondreferencepoint.Y, Me.secondreferencepoint.Z)
            ' Adding 180 turns the arrow from the bus direction to face back along it, at the
            ' second reference point.
            Gl.glRotatef(Me.DimAngle + 180, 0, 0, 1)
            Dim ratio As Double

            ratio = (Me.MyDimStyle.ArrowSize * Me.MyDimStyle.DimScaleOverall)
            Gl.glScalef(ratio, ratio, ratio)
            Gl.glCallList(Me.MyDimStyle.DimArrow1.ID)
            ' The matrix pop restores the transform, so the text below is drawn in drawing
            ' coordinates using TextObj.Origin.
            Gl.glPopMatrix()
            ' Return to the original coordinate system.
            If (ColorDrawing = False) Then
                If Selected = False Then
                    Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    ' Text colour index 256 leaves the layer colour in place. Any other index
                    ' overrides it.
                    If (Me.MyDimStyle.TextColor.Index <> 256) Then Gl.glColor3f(Me.MyDimStyle.TextColor.gl_r, Me.MyDimStyle.TextColor.gl_g, Me.MyDimStyle.TextColor.gl_b)
                End If
            End If

            ' We must do some preliminary work in order to draw the rotated text.
            Dim TextScale As Double

            TextScale = Me.MyDimStyle.TextStyle.FontSize
            If (TextScale = 0) Then
                TextScale = 1
            End If

            Me.TextObj.Height = MyDimStyle.TextHeight * TextScale * MyDimStyle.DimScaleOverall
            ' Outline is switched on only for colour-pick drawing and always reset afterwards, so
            ' normal drawing never sees it left on.
            If (ColorDrawing = True) Then Me.TextObj.Outline = True
            Me.TextObj.drawalt()
            Me.TextObj.Outline = False
        End If

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub



    ''' <summary>
    ''' Draws a translated preview only; no stored point changes until MoveEnd. Both branches call
    ''' drawalt.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        'List movement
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
        Return ada.adp.BF
    End Function
    ''' <summary>
    ''' Shifts every stored point by the same vector, then recomputes the text placement. The
    ''' display list and bounding box are not rebuilt here.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, _
                                ByVal dy As Double, ByVal dz As Double)
        Dim movedist As New Vector(dx, dy, dz)
        Me.definitionPoint += movedist

        Me.FirstLineStrtPt += movedist
        Me.FirstLineEndPt += movedist

        Me.SecondLineStrtPt += movedist
        Me.SecondLineEndPt += movedist

        Me.firstreferencepoint += movedist
        Me.secondreferencepoint += movedist

        Me.midTextPoint += movedist

        DimDataUpdate()

    End Sub

    ''' <summary>
    ''' Only grip 3 moves the text point. For any grip, the text point is then pulled back onto the
    ''' centre-to-second-point ray at its current distance. Example: centre (0,0), second (10,0),
    ''' drag to (3,4) gives distance 5 and midTextPoint (5,0).
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Select Case GripNo
            Case 3 'Text Middle
                Me.midTextPoint = rawcoord
        End Select
        Dim radiusLength As Double
        Dim sect As Vector

        radiusLength = (Me.midTextPoint - Me.firstreferencepoint).norm2
        sect = (Me.secondreferencepoint - Me.firstreferencepoint).norm
        Me.midTextPoint = Me.firstreferencepoint + (radiusLength * sect)


        DimDataUpdate()
        ' A zero move draws the updated dimension at once through drawalt.
        Me.Move(0, 0, 0)
    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

    End Sub


    ''' <summary>
    ''' Each point is rebuilt as distance times a per-axis scaled unit direction from p1, which
    ''' equals scaling (pt - p1) component-wise. Example: p1 at the origin, pt (3,4,0) and sFactor
    ''' (2,2,1) give distance 5, sect (0.6,0.8,0) and a result of (6,8,0).
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim sect As Vector
        sect = (definitionPoint - p1).norm
        Me.definitionPoint = p1 + ((definitionPoint - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (FirstLineStrtPt - p1).norm
        Me.FirstLineStrtPt = p1 + ((FirstLineStrtPt - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (FirstLineEndPt - p1).norm
        Me.FirstLineEndPt = p1 + ((FirstLineEndPt - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (SecondLineStrtPt - p1).norm
        Me.SecondLineStrtPt = p1 + ((SecondLineStrtPt - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (SecondLineEndPt - p1).norm
        Me.SecondLineEndPt = p1 + ((SecondLineEndPt - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (firstreferencepoint - p1).norm
        Me.firstreferencepoint = p1 + ((firstreferencepoint - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (secondreferencepoint - p1).norm
        Me.secondreferencepoint = p1 + ((secondreferencepoint - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        sect = (midTextPoint - p1).norm
        Me.midTextPoint = p1 + ((midTextPoint - p1).norm2 * New Vector(sect.X * sFactor.X, sect.Y * sFactor.Y, sect.Z * sFactor.Z))

        ' Derived data is refreshed before regen, so the recompiled list uses the new text
        ' position.
        DimDataUpdate()
        regen()
        BBoxupdate()
    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
    End Sub
    ''' <summary>
    ''' Each stored point is taken relative to p1, passed through A.H.A with EksenPt2 and Aci, and
    ''' shifted back by p1. Derived data, box and list are then refreshed.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim vec1 As Vector
        vec1 = Me.definitionPoint - p1
        Me.definitionPoint = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.FirstLineStrtPt - p1
        Me.FirstLineStrtPt = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.FirstLineEndPt - p1
        Me.FirstLineEndPt = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.SecondLineStrtPt - p1
        Me.SecondLineStrtPt = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.SecondLineEndPt - p1
        Me.SecondLineEndPt = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.firstreferencepoint - p1
        Me.firstreferencepoint = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.secondreferencepoint - p1
        Me.secondreferencepoint = A.H.A(vec1, EksenPt2, Aci) + p1

        vec1 = Me.midTextPoint - p1
        Me.midTextPoint = A.H.A(vec1, EksenPt2, Aci) + p1

        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy. A new TextObj and an empty text size are then
    ''' assigned, so the copy's text is rebuilt on its next DimDataUpdate instead of changing the
    ''' original's.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = CType(MemberwiseClone(), DimentionRadius)

        Dim auxTextNeg, auxTextPos As New System.Drawing.Size
        Dim auxtextDiam As New TextObj

        Dim aux As DimentionRadius = Obj
        aux.TextObj = auxtextDiam
        aux.DimTextsize = auxTextNeg


    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub

    ''' <summary>
    ''' Reflects every stored point across the line through p1 and p2, then refreshes the derived
    ''' data, box and display list.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Me.definitionPoint = MirrorPoint(Me.definitionPoint, p1, p2)

        Me.FirstLineStrtPt = MirrorPoint(Me.FirstLineStrtPt, p1, p2)
        Me.FirstLineEndPt = MirrorPoint(Me.FirstLineEndPt, p1, p2)

        Me.SecondLineStrtPt = MirrorPoint(Me.SecondLineStrtPt, p1, p2)
        Me.SecondLineEndPt = MirrorPoint(Me.SecondLineEndPt, p1, p2)

        Me.firstreferencepoint = MirrorPoint(Me.firstreferencepoint, p1, p2)
        Me.secondreferencepoint = MirrorPoint(Me.secondreferencepoint, p1, p2)

        Me.midTextPoint = MirrorPoint(Me.midTextPoint, p1, p2)

        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Projects the point onto the line p1-p2 (parameter t0), then steps the same distance past the
    ''' projection. Example: p1 (0,0,0), p2 (1,0,0) and point (2,3,0) give projection (2,0,0) and
    ''' result (2,-3,0). p1 and p2 must differ, or the divisor of t0 is zero.
    ''' </summary>
    Private Function MirrorPoint(ByVal vec1 As Vector, ByVal p1 As Vector, ByVal p2 As Vector) As Vector
        Dim vec11 As Vector
        vec11 = vec1

        Dim t0, t1 As Double
        t0 = ((vec11.X - p1.X) * (p2.X - p1.X) + (vec11.Y - p1.Y) * (p2.Y - p1.Y) + (vec11.Z - p1.Z) * (p2.Z - p1.Z)) / _
                    ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim v1 As New Vector(p1.X + t0 * (p2.X - p1.X), p1.Y + t0 * (p2.Y - p1.Y), p1.Z + t0 * (p2.Z - p1.Z))

        t1 = (vec11 - v1).norm2
        Dim vec1Dir As Vector = (v1 - vec11).norm


        Return v1 + (vec1Dir * t1)
    End Function
    Public Overrides Sub LineWeightUpdate()
        A.H.A(Me, Me._Layer, Me._LineWeight)

    End Sub
    ''' <summary>
    ''' Draws the line between the text point and the second reference point, the arrowhead and the
    ''' text with GDI+. Y is negated because screen Y grows downward.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim pen As System.Drawing.Pen = Nothing
        Dim ColorCurrent As Drawing.Color = pen1.Color
        Dim PenWidth As Double = pen1.Width
        Dim X1, Y1, X2, Y2 As Single
        Dim AltCizgi As Double

        ' In black-and-white mode every part prints black. Otherwise pure white is turned to black
        ' so it shows on paper.
        If ActiveDoc1.aBw() Then
            ColorCurrent = Color.Black
        Else
            Select Case Me.MyDimStyle.ExtLineColor.Index()
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer 'bylayer,byblock
                    ColorCurrent = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    ColorCurrent = Color.FromArgb(Me.MyDimStyle.ExtLineColor.R, Me.MyDimStyle.ExtLineColor.G, Me.MyDimStyle.ExtLineColor.B)
            End Select
            If ColorCurrent.R = 255 And ColorCurrent.G = 255 And ColorCurrent.B = 255 Then
                ColorCurrent = Color.Black
            End If
        End If
        'Line Weight Kalemin Kalinligi
        Select Case Me.MyDimStyle.ExtLineLineweight
            Case LineWeight.kLnWtByBlock, LineWeight.kLnWtByLayer
                PenWidth = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                PenWidth = GetPenWidthPrint(Me.MyDimStyle.ExtLineLineweight, pen1)
        End Select
        pen = New Pen(ColorCurrent, PenWidth)

        X1 = Me.midTextPoint.X * scale1.X - Panpt.X
        Y1 = Me.midTextPoint.Y * scale1.Y - Panpt.Y
        X2 = Me.secondreferencepoint.X * scale1.X - Panpt.X
        Y2 = Me.secondreferencepoint.Y * scale1.Y - Panpt.Y

        Gr.DrawLine(pen, X1, -Y1, X2, -Y2)

        '=============================

        If ActiveDoc1.aBw() Then
            ColorCurrent = Color.Black
        Else
            Select Case Me.MyDimStyle.DimLineColor.Index()
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    ColorCurrent = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    ColorCurrent = Color.FromArgb(Me.MyDimStyle.DimLineColor.R, Me.MyDimStyle.DimLineColor.G, Me.MyDimStyle.DimLineColor.B)
            End Select
            If ColorCurrent.R = 255 And ColorCurrent.G = 255 And ColorCurrent.B = 255 Then
                ColorCurrent = Color.Black
            End If
        End If
        pen = New Pen(ColorCurrent, PenWidth)

        'Draw the arrowhead.
        AltCizgi = Me.MyDimStyle.ArrowSize * Me.MyDimStyle.DimScaleOverall * scale1.X
        X1 = Me.secondreferencepoint.X * scale1.X - Panpt.X
        Y1 = Me.secondreferencepoint.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(X1, -Y1)
        'Rotate the arrow to the dimension line's rotation.
        Gr.RotateTransform(-(Me.DimAngle + 180))
        'Draw the arrow.
        Me.MyDimStyle.DimArrow1.Print(Gr, pen, Panpt, New Vector(AltCizgi, AltCizgi, AltCizgi))
        'Rotate back.
        Gr.ResetTransform()

        ' Set the pen by Text Color declaration if it exists.


        If (ActiveDoc1.aBw()) Then
            ColorCurrent = Color.Black
        Else
            Select Case Me.MyDimStyle.TextColor.Index()
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    ColorCurrent = Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    ColorCurrent = Color.FromArgb(Me.MyDimStyle.TextColor.R, Me.MyDimStyle.TextColor.G, Me.MyDimStyle.TextColor.B)
            End Select
            If ColorCurrent.R = 255 And ColorCurrent.G = 255 And ColorCurrent.B = 255 Then
                ColorCurrent = Color.Black
            End If

        End If
        ' We must do some preliminary work in order to draw the rotated text.
        Dim TextScale As Double

        TextScale = Me.MyDimStyle.TextStyle.FontSize
        If (TextScale = 0) Then
            TextScale = 1
        End If

        Me.TextObj.Height = MyDimStyle.TextHeight * TextScale * MyDimStyle.DimScaleOverall

        'draw the text.
        Me.TextObj.Selected = Selected
        Me.TextObj.TextStyle = Me.MyDimStyle.TextStyle
        pen = New Pen(ColorCurrent, PenWidth)
        Me.TextObj.Print(Gr, pen, Panpt, scale1)

    End Sub
    ''' <summary>
    ''' Returns colour index, layer and line weight, in that order, as a new list.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        Dim listPrint As New System.Collections.ArrayList
        listPrint.Add(Me._Color.Index)
        listPrint.Add(Me.Layer)
        listPrint.Add(Me._LineWeight)
        Prop = listPrint
    End Sub
    ''' <summary>
    ''' Reads entries 0, 1 and 4, so the list needs at least five items or ArrayList indexing
    ''' throws. Each entry is applied only when its string form differs from ada.adp.EF.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        Dim val, val1 As String


        val = Prop(0).ToString
        val1 = ada.adp.EF
        If val <> val1 Then
            Me._Color.Index = CShort(Prop(0))
        End If

        val = Prop(1).ToString
        val1 = ada.adp.EF
        If val <> val1 Then
            Me.Layer = Prop(1)
        End If


        val = Prop(4).ToString
        val1 = ada.adp.EF
        If val <> val1 Then
            Me._LineWeight = Prop(4)
        End If


    End Sub

#Region "Properties"
    <DisplayName("Dimention Style"), _
    TypeConverter(GetType(UITypeEditor_DimStyles)), _
    Category("Styles"), DefaultValue(""), _
    [ReadOnly](False)> _
    Public Property Style() As String
        Get
            Return (MyDimStyle.name)
        End Get
        Set(ByVal value As String)
            Me.MyDimStyle = ActiveDoc1.DimStyles.Item(value)
            DimDataUpdate()
            regen()
        End Set
    End Property
    <DisplayName("First reference X"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property firstrefx() As Double
        Get
            ' Getters round to four decimals for display; setters store the exact value.
            Return Math.Round(Me.firstreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' Each coordinate setter changes one component, then refreshes box, derived data and
            ' display list in that order.
            Me.firstreferencepoint.X = value
            Me.BBoxupdate()

            DimDataUpdate()
            regen()
        End Set
    End Property
    <DisplayName("First reference Y"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property firstrefy() As Double
        Get
            Return Math.Round(Me.firstreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            Me.firstreferencepoint.Y = value
            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property
    '==============
    <DisplayName("Second reference X"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property Secondrefx() As Double
        Get
            Return Math.Round(Me.secondreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            Me.secondreferencepoint.X = value
            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property
    <DisplayName("Second reference Y"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property secondrefy() As Double
        Get
            Return Math.Round(Me.secondreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            Me.secondreferencepoint.Y = value
            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property

    <DisplayName("Text pos X"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property TextPosx() As Double
        Get
            Return Math.Round(Me.midTextPoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' Setting the text position does not snap it back onto the ray; only the constructor
            ' and MoveGrip do that.
            Me.midTextPoint.X = value
            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property
    <DisplayName("Text pos Y"), _
    Category("Geometry"), DefaultValue("0.0"), _
    [ReadOnly](False)> _
    Public Property TextPosy() As Double
        Get
            Return Math.Round(Me.midTextPoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            Me.midTextPoint.Y = value
            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property
    <DisplayName("Text Override"), _
    Category("User Text"), DefaultValue(""), _
    [ReadOnly](False)> _
    Public Property TextOverride() As String
        Get
            Return Me.userText
        End Get
        Set(ByVal value As String)
            ' An empty string restores the measured radius text on the following DimDataUpdate.
            Me.userText = value

            Me.BBoxupdate()
            DimDataUpdate()
            regen()
        End Set
    End Property

#End Region

End Class
