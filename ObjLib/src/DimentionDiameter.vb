' Models a diameter dimension: firstreferencepoint acts as the center, secondreferencepoint as a
' point on the circle, and definitionPoint is derived as the second point reflected through the
' first. DimDataUpdate is the hub that builds the measured or user text, sizes and places the
' TextObj, and re-projects midTextPoint onto the center-to-point ray. The constructor, the
' property setters and MoveEnd, ScaleEnd, RotateEnd and MirrorEnd change points and then call it.
' regen recompiles the OpenGL display list numbered by ID that Draw replays, drawalt draws
' immediately, and Print renders the same lines, arrows and text through GDI+.
Imports Tao.OpenGl
Imports System.ComponentModel

Public Class DimentionDiameter : Inherits Entity
    Public ColorCurrent As Vector
    Public offset As Double
    Public Rotation As Double
    ''' <summary>
    ''' Derived, not taken from the caller: first minus unit(second - first) times |first - second|,
    ''' so first (0,0) and second (5,0) give (-5,0), the far end of the diameter.
    ''' </summary>
    Public definitionPoint As Vector 'Second referance point of Straight Line
    Public FirstLineStrtPt As Vector
    Public FirstLineEndPt As Vector
    Public SecondLineStrtPt As Vector
    Public SecondLineEndPt As Vector
    ''' <summary>
    ''' Treated as the circle center; the measured value is twice its distance to
    ''' secondreferencepoint.
    ''' </summary>
    Public firstreferencepoint As Vector 'First referance point of dim
    Public secondreferencepoint As Vector 'Second referance point of dim
    ''' <summary>
    ''' Only its distance from firstreferencepoint is kept; each DimDataUpdate moves it back onto
    ''' the ray from firstreferencepoint through secondreferencepoint.
    ''' </summary>
    Public midTextPoint As Vector
    Public MyDimStyle As DimensionStyle
    Public dimensionType As DimensionType
    Public attachmentPoint As MTextAttachmentPoint
    Public lineSpacingStyle As MTextLineSpacingStyle
    ''' <summary>
    ''' When it equals ObjectsText the measured diameter is shown; any other value replaces both the
    ''' number and the suffixes.
    ''' </summary>
    Public userText As String
    Public DimText As String
    ''' <summary>
    ''' Width and height of the text measured unrotated; used to shift the origin so the text ends
    ''' at midTextPoint instead of starting there.
    ''' </summary>
    Public DimTextsize As System.Drawing.Size
    ''' <summary>
    ''' Each instance owns its own TextObj; Clone swaps in a fresh one so copies do not share it.
    ''' </summary>
    Public TextObj As New TextObj
    Public TextAngle As Double
    Private DimXdir As Vector
    Private DimYdir As Vector
    Private DimZdir As Vector
    Private upVector As Vector
    Private temp1 As Vector
    Private temp3 As Vector
    Private temp4 As Vector
    Private DimPt1 As Vector
    Private DimPt2 As Vector
    Public DimP1 As Vector
    Public Dimp1_text As Vector
    Public DimP2 As Vector
    Public Dimp2_text As Vector
    ''' <summary>
    ''' Angle from the +X axis to DimXdir; it is passed to glRotatef, which takes degrees, and is
    ''' added to 180 for the text and the first arrow.
    ''' </summary>
    Public DimAngle, Angular1 As Double
    Public angular2 As Double
    Private bur As Boolean
    Public lineSpacing As Double
    Public OzelRenk As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal FirstRefPt As Vector, ByVal SecondRefPt As Vector, ByVal Tp As Integer, ByVal midtextPoint1 As Vector, ByVal RotatedAngle As Double, ByVal style1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)
        Type = EntTypeEnum.DimentionThings
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        Me.Rotation = RotatedAngle
        MyLineType = CizgiTip
        _LineTypeScale = 1
        Me._LineWeight = lineweight1
        Me.firstreferencepoint = FirstRefPt
        Me.secondreferencepoint = SecondRefPt
        Me.dimensionType = DimensionType.Diameter
        Me.midTextPoint = midtextPoint1
        ' An unknown style name falls back to "standard", so the style lookup below always gets a
        ' key to read.
        If ActiveDoc1.DimStyles.ContainsKey(style1) Then
            MyDimStyle = ActiveDoc1.DimStyles.Item(style1)
        Else
            MyDimStyle = ActiveDoc1.DimStyles.Item("standard")
        End If
        Me.TextObj.TextStyle = MyDimStyle.TextStyle
        ' Keeps only the distance of the picked text point from the center and places it on the
        ' center-to-point ray: first (0,0), second (5,0), text pick (3,4) gives dist 5 and
        ' midTextPoint (5,0).
        Dim dist = (midtextPoint1 - FirstRefPt).norm2
        Dim dir = (SecondRefPt - FirstRefPt).norm
        midTextPoint = (FirstRefPt + dist * dir)
        definitionPoint = (FirstRefPt - dir * (FirstRefPt - SecondRefPt).norm2)
        ' Order matters: DimDataUpdate sets the text and derived points that BBoxupdate reads,
        ' regen runs it again and compiles the display list, and AddEntity registers the object
        ' only once it is fully built.
        DimDataUpdate()
        BBoxupdate()
        regen()
        CadTools.Helpers.AddEntity(Me)
    End Sub
    ''' <summary>
    ''' Recomputes every derived value from the two reference points, midTextPoint and MyDimStyle,
    ''' so any change to those must be followed by a call here.
    ''' </summary>
    Public Sub DimDataUpdate()
        ' Diameter = twice the center-to-point distance times DimScaleLinear: points (0,0) and
        ' (5,0) with scale 1 give 10.
        Dim R = (firstreferencepoint - secondreferencepoint).norm2 * 2 * MyDimStyle.DimScaleLinear
        Me.DimXdir = (secondreferencepoint - firstreferencepoint).norm
        ' Unit vector perpendicular to DimXdir in the XY plane, used to lift the text off the
        ' dimension line by TextOffset.
        Me.DimYdir = DimYdir.crossProduct(DimXdir, New Vector(0, 0, 1)).norm
        DimAngle = CadTools.Helpers.AngleOf(New Vector(1, 0, 0), DimXdir)
        ' Math.Round returns a Double that VB converts implicitly to the String field, rounded to
        ' LengthPrecision decimals.
        DimText = Math.Round(R, MyDimStyle.LengthPrecision)
        If userText = ObjectsText Then 'if user not given any text then take the dim text from auto cad measurement
            Me.DimText = Math.Round((firstreferencepoint - secondreferencepoint).norm2 * MyDimStyle.DimScaleLinear * 2, MyDimStyle.LengthPrecision)
            ' Prefix, rounded number, diameter suffix and the style suffix, in that order; the
            ' override branch below keeps only the prefix.
            TextObj.textStr = Class1.PrefixDiameter & DimText & Class1.SuffixDiameter & MyDimStyle.suffix
        Else
            TextObj.textStr = Class1.PrefixDiameter & userText
        End If
        Me.TextAngle = Me.DimAngle
        Dim DimTextScale As Double
        ' A font size of 0 in the text style is treated as 1 so the height is not zeroed:
        ' TextHeight 2.5, FontSize 0, DimScaleOverall 1 gives 2.5.
        DimTextScale = MyDimStyle.TextStyle.FontSize
        If DimTextScale = 0 Then
            DimTextScale = 1
        End If
        TextObj.FontSize = MyDimStyle.TextHeight * DimTextScale * MyDimStyle.DimScaleOverall
        TextObj.TextStyle = MyDimStyle.TextStyle
        TextObj._Layer = _Layer
        ' Index 256 is the same value drawalt tests TextColor against before overriding the layer
        ' color.
        TextObj._Color = New AciColor(256)
        ' The text is measured with its angle at 0 so DimTextsize holds the unrotated width, then
        ' the real angle is applied.
        TextObj.Angle.Z = 0
        TextObj.BBoxupdate()
        DimTextsize = New System.Drawing.Size(TextObj.BOundingBox.Width, TextObj.BOundingBox.Height)
        TextObj.Angle.Z = Me.TextAngle
        ' DIMTIH 0 keeps the text horizontal, 1 aligns it with the dimension; any other value
        ' keeps TextAngle from the line above.
        Select Case MyDimStyle.DIMTIH
            Case 0
                TextObj.Angle.Z = 0
            Case 1
                TextObj.Angle.Z = Me.TextAngle
        End Select
        TextObj.BBoxupdate()
        ' Aligned text: when the center lies left of the point, the text is pulled back by its
        ' width along DimXdir so it ends at midTextPoint.
        If TextObj.Angle.Z <> 0 Then
            If Me.firstreferencepoint.X < Me.secondreferencepoint.X Then
                TextObj.Origin = midTextPoint - DimYdir * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall) - DimXdir * DimTextsize.Width
            Else
                ' When the center lies right of the point, the text is turned 180 degrees so it
                ' reads upright, and the offset is applied along +DimYdir instead.
                TextObj.Angle.Z = TextAngle + 180
                TextObj.Origin = midTextPoint + DimYdir * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)
            End If
        Else
            ' Horizontal text is always raised along +Y; it is shifted left by its width only when
            ' the center lies right of the point, so it stays on the outer side.
            If Me.firstreferencepoint.X > Me.secondreferencepoint.X Then
                TextObj.Origin = midTextPoint + New Vector(0, 1, 0) * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall) - New Vector(1, 0, 0) * (DimTextsize.Width)
            Else
                TextObj.Origin = midTextPoint + New Vector(0, 1, 0) * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall)
            End If
        End If
        ' This projection runs after the text origin was set, so the origin above is based on
        ' midTextPoint as it was on entry; regen calls this method again, which then places the
        ' text from the projected point.
        Dim dist = (midTextPoint - firstreferencepoint).norm2
        Dim dir = (secondreferencepoint - firstreferencepoint).norm
        midTextPoint = firstreferencepoint + dist * dir
        definitionPoint = (firstreferencepoint - dir * (firstreferencepoint - secondreferencepoint).norm2)
    End Sub
    ''' <summary>
    ''' Bounds cover only the reference points, midTextPoint and definitionPoint in X and Y; the
    ''' text extent is not included.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim TopRightBPt As New Vector
        Dim BottonLeftBPt As New Vector
        ' Seeds of ±1e11 let the first compared point set both corners; coordinates beyond that
        ' range would be missed.
        TopRightBPt.X = -100000000000.0
        TopRightBPt.Y = -100000000000.0
        BottonLeftBPt.X = 100000000000.0
        BottonLeftBPt.Y = 100000000000.0
        ' temp3, temp4, DimPt1 and DimPt2 are copies of points already listed, so the comparisons
        ' below repeat the same values.
        temp3 = definitionPoint
        temp4 = definitionPoint
        DimPt1 = firstreferencepoint
        DimPt2 = secondreferencepoint
        If firstreferencepoint.X < BottonLeftBPt.X Then BottonLeftBPt.X = (firstreferencepoint.X)
        If firstreferencepoint.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (firstreferencepoint.Y)
        If secondreferencepoint.X < BottonLeftBPt.X Then BottonLeftBPt.X = (secondreferencepoint.X)
        If secondreferencepoint.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (secondreferencepoint.Y)
        If midTextPoint.X < BottonLeftBPt.X Then BottonLeftBPt.X = (midTextPoint.X)
        If midTextPoint.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (midTextPoint.Y)
        If temp3.X < BottonLeftBPt.X Then BottonLeftBPt.X = (temp3.X)
        If temp3.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (temp3.Y)
        If temp4.X < BottonLeftBPt.X Then BottonLeftBPt.X = (temp4.X)
        If temp4.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (temp4.Y)
        If DimPt1.X < BottonLeftBPt.X Then BottonLeftBPt.X = (DimPt1.X)
        If DimPt1.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (DimPt1.Y)
        If DimPt2.X < BottonLeftBPt.X Then BottonLeftBPt.X = (DimPt2.X)
        If DimPt2.Y < BottonLeftBPt.Y Then BottonLeftBPt.Y = (DimPt2.Y)
        If firstreferencepoint.X > TopRightBPt.X Then TopRightBPt.X = (firstreferencepoint.X)
        If firstreferencepoint.Y > TopRightBPt.Y Then TopRightBPt.Y = (firstreferencepoint.Y)
        If secondreferencepoint.X > TopRightBPt.X Then TopRightBPt.X = (secondreferencepoint.X)
        If secondreferencepoint.Y > TopRightBPt.Y Then TopRightBPt.Y = (secondreferencepoint.Y)
        If midTextPoint.X > TopRightBPt.X Then TopRightBPt.X = (midTextPoint.X)
        If midTextPoint.Y > TopRightBPt.Y Then TopRightBPt.Y = (midTextPoint.Y)
        If temp3.X > TopRightBPt.X Then TopRightBPt.X = (temp3.X)
        If temp3.Y > TopRightBPt.Y Then TopRightBPt.Y = (temp3.Y)
        If temp4.X > TopRightBPt.X Then TopRightBPt.X = (temp4.X)
        If temp4.Y > TopRightBPt.Y Then TopRightBPt.Y = (temp4.Y)
        If DimPt1.X > TopRightBPt.X Then TopRightBPt.X = (DimPt1.X)
        If DimPt1.Y > TopRightBPt.Y Then TopRightBPt.Y = (DimPt1.Y)
        If DimPt2.X > TopRightBPt.X Then TopRightBPt.X = (DimPt2.X)
        If DimPt2.Y > TopRightBPt.Y Then TopRightBPt.Y = (DimPt2.Y)
        Dim W As Double = Math.Abs(BottonLeftBPt.X - TopRightBPt.X)
        Dim H As Double = Math.Abs(BottonLeftBPt.Y - TopRightBPt.Y)
        ' A box narrower or flatter than 0.001, as for a purely horizontal or vertical dimension,
        ' gets 0.01 so it keeps a nonzero size.
        If W < 0.001 Then W = 0.01
        If H < 0.001 Then H = 0.01
        BOundingBox.X = BottonLeftBPt.X
        BOundingBox.Y = BottonLeftBPt.Y
        BOundingBox.Width = W
        BOundingBox.Height = H
    End Sub

    Public Overrides Sub Draw()
        ' With a display list compiled by regen, Draw just replays it; ID 0 or ColorDrawing fall
        ' through to immediate drawing.
        If ID <> 0 And Not ColorDrawing Then
            Gl.glCallList(ID)
            Exit Sub
        End If
        drawalt()
    End Sub
    Public Overrides Sub regen()
        ' A missing line type also resets the layer to "0", so the colors and widths read in
        ' drawalt come from that layer.
        If MyLineType Is Nothing Then
            MyLineType = ActiveDoc1.LineTypesCollection(1)
            _Layer = ActiveDoc1.activePage.LayerCollection("0")
        End If
        Me.DimDataUpdate() 'updates all dimension finer data for current style
        ' The old list under ID is deleted and recompiled from drawalt, so the list captures the
        ' colors and widths in effect at compile time.
        If ID <> 0 Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    Public Overrides Sub drawalt()
        ' Color and width are set only when not in ColorDrawing, and color only when not selected,
        ' so the caller's current color is kept in those cases.
        If ColorDrawing = False Then
            If Selected = False Then
                Select Case MyDimStyle.ExtLineColor.Index
                    Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                        Gl.glColor3f(Me._Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    Case Else
                        Gl.glColor3f(MyDimStyle.ExtLineColor.gl_r, MyDimStyle.ExtLineColor.gl_g, MyDimStyle.ExtLineColor.gl_b)
                End Select
            End If
            If ActiveDoc1.ShowLineWeight = True Then
                Select Case MyDimStyle.ExtLineLineweight
                    Case LineWeight.ByLayer, LineWeight.ByBlock
                        Gl.glLineWidth(_Layer.Kalinlik)
                    Case Else
                        Gl.glLineWidth(MyDimStyle._ExtLineKalinlik)
                End Select
            End If
        End If
        ' Two segments: the leader from the text point to the point on the circle, and the
        ' diameter line from definitionPoint to that point.
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(midTextPoint.X, midTextPoint.Y, midTextPoint.Z)
        Gl.glVertex3f(secondreferencepoint.X, secondreferencepoint.Y, secondreferencepoint.Z)
        Gl.glEnd()
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(definitionPoint.X, definitionPoint.Y, definitionPoint.Z)
        Gl.glVertex3f(secondreferencepoint.X, secondreferencepoint.Y, secondreferencepoint.Z)
        Gl.glEnd()
        ' Arrows and text are drawn only when the arrow size in screen units exceeds 0.5:
        ' ArrowSize 2.5, overall scale 1 and view scale 0.1 give 0.25, so they are skipped.
        If (MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall) * ActiveDoc1.activePage.activeViewPort.ScaleFactor.X > 0.5 Then
            Gl.glPushMatrix()
            Gl.glTranslatef(secondreferencepoint.X, secondreferencepoint.Y, secondreferencepoint.Z)
            ' The first arrow at the circle point is turned DimAngle + 180, the second at
            ' definitionPoint DimAngle, so the two face opposite ways along the line.
            Gl.glRotatef(DimAngle + 180, 0, 0, 1)
            Dim Factor = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall
            Gl.glScalef(Factor, Factor, Factor)
            Gl.glCallList(MyDimStyle.DimArrow1.ID)
            Gl.glPopMatrix()
            Gl.glPushMatrix()
            Gl.glTranslatef(definitionPoint.X, definitionPoint.Y, definitionPoint.Z)
            Gl.glRotatef(DimAngle, 0, 0, 1)
            Gl.glScalef(Factor, Factor, Factor)
            Gl.glCallList(MyDimStyle.DimArrow2.ID)
            Gl.glPopMatrix()
            If ColorDrawing = False And Selected = False Then
                Gl.glColor3f(Me._Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                ' The text takes the layer color unless the style's text color index differs from
                ' 256.
                If MyDimStyle.TextColor.Index <> 256 Then
                    Gl.glColor3f(MyDimStyle.TextColor.gl_r, MyDimStyle.TextColor.gl_g, MyDimStyle.TextColor.gl_b)
                End If
            End If
            Dim DimTextScale As Double
            DimTextScale = MyDimStyle.TextStyle.FontSize
            If DimTextScale = 0 Then
                DimTextScale = 1
            End If
            TextObj.Height = MyDimStyle.TextHeight * DimTextScale * MyDimStyle.DimScaleOverall
            ' Outline is set only for ColorDrawing and cleared right after, so normal drawing of
            ' the shared TextObj stays unaffected.
            If ColorDrawing = True Then TextObj.Outline = True
            TextObj.drawalt()
            TextObj.Outline = False
        End If
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    ''' <summary>
    ''' Draws a translated copy inside a pushed matrix for preview; no stored point changes.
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
        Return ObjectsText
    End Function

    ''' <summary>
    ''' Shifts every stored point by the same vector, then DimDataUpdate; the display list and
    ''' bounding box are not rebuilt here.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim v = New Vector(dx, dy, dz)
        definitionPoint += v
        FirstLineStrtPt += v
        FirstLineEndPt += v
        SecondLineStrtPt += v
        SecondLineEndPt += v
        firstreferencepoint += v
        secondreferencepoint += v
        midTextPoint += v
        DimDataUpdate()
    End Sub

    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Select Case GripNo
            ' Only grip 3, the text point, is handled; any other grip number leaves the points as
            ' they are but still runs the projection below.
            Case 3
                midTextPoint = rawcoord
        End Select
        ' The dragged raw coordinate is reduced to its distance from the center and put back on
        ' the ray, so the text slides only along the diameter.
        Dim dist = (midTextPoint - firstreferencepoint).norm2
        Dim dir = (secondreferencepoint - firstreferencepoint).norm
        midTextPoint = firstreferencepoint + dist * dir
        DimDataUpdate()
        ' Move with zero offsets redraws the dimension in place as the drag preview.
        Me.Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        ' Each point becomes p1 plus its offset scaled per axis: p1 (0,0), point (3,4), factor
        ' (2,2,2) gives dist 5, dir (0.6,0.8) and (6,8).
        Dim dir As Vector = (definitionPoint - p1).norm
        definitionPoint = p1 + (definitionPoint - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (FirstLineStrtPt - p1).norm
        FirstLineStrtPt = p1 + (FirstLineStrtPt - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (FirstLineEndPt - p1).norm
        FirstLineEndPt = p1 + (FirstLineEndPt - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (SecondLineStrtPt - p1).norm
        SecondLineStrtPt = p1 + (SecondLineStrtPt - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (SecondLineEndPt - p1).norm
        SecondLineEndPt = p1 + (SecondLineEndPt - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (firstreferencepoint - p1).norm
        firstreferencepoint = p1 + (firstreferencepoint - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (secondreferencepoint - p1).norm
        secondreferencepoint = p1 + (secondreferencepoint - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        dir = (midTextPoint - p1).norm
        midTextPoint = p1 + (midTextPoint - p1).norm2() * New Vector(dir.X * sFactor.X, dir.Y * sFactor.Y, dir.Z * sFactor.Z)
        ' regen calls DimDataUpdate again before compiling, and BBoxupdate runs last on the
        ' updated points.
        DimDataUpdate()
        Me.regen()
        Me.BBoxupdate()
    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        ' Each point is rotated as an offset from p1 through RotateVector with EksenPt2 and Aci,
        ' then shifted back by p1.
        Dim v As Vector = (definitionPoint - p1)
        definitionPoint = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (FirstLineStrtPt - p1)
        FirstLineStrtPt = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (FirstLineEndPt - p1)
        FirstLineEndPt = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (SecondLineStrtPt - p1)
        SecondLineStrtPt = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (SecondLineEndPt - p1)
        SecondLineEndPt = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (firstreferencepoint - p1)
        firstreferencepoint = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (secondreferencepoint - p1)
        secondreferencepoint = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        v = (midTextPoint - p1)
        midTextPoint = (CadTools.Helpers.RotateVector(v, EksenPt2, Aci) + p1)
        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Clone(ByRef Obj As Entity)
        ' MemberwiseClone copies fields shallowly, so the clone's TextObj is replaced with a new
        ' one; its text, style and origin are filled in only when DimDataUpdate runs on the clone.
        Obj = CType(MemberwiseClone(), DimentionDiameter)
        Dim Size1 As New System.Drawing.Size
        Dim TobjClone As New TextObj
        CType(Obj, DimentionDiameter).TextObj = TobjClone
        CType(Obj, DimentionDiameter).DimTextsize = Size1
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        ' PerpendicularFoot returns the reflection of each point across the line through p1 and
        ' p2, so the whole dimension is mirrored.
        definitionPoint = (PerpendicularFoot(definitionPoint, p1, p2))
        FirstLineStrtPt = (PerpendicularFoot(FirstLineStrtPt, p1, p2))
        FirstLineEndPt = (PerpendicularFoot(FirstLineEndPt, p1, p2))
        SecondLineStrtPt = (PerpendicularFoot(SecondLineStrtPt, p1, p2))
        SecondLineEndPt = (PerpendicularFoot(SecondLineEndPt, p1, p2))
        firstreferencepoint = (PerpendicularFoot(firstreferencepoint, p1, p2))
        secondreferencepoint = (PerpendicularFoot(secondreferencepoint, p1, p2))
        midTextPoint = (PerpendicularFoot(midTextPoint, p1, p2))
        DimDataUpdate()
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Finds the foot of the perpendicular from Pt to the line, then steps the same distance past
    ''' it, returning the mirror image: line (0,0)-(1,0) and point (2,3) give u = 2, foot (2,0),
    ''' result (2,-3).
    ''' </summary>
    Private Function PerpendicularFoot(ByVal Pt As Vector, ByVal Linept1 As Vector, ByVal Linpt2 As Vector) As Vector
        Dim p3 = Pt
        Dim p1 = Linept1
        Dim p2 = Linpt2
        Dim u As Double
        Dim ix, iy, iz As Double
        Dim dist As Double
        ' u divides by the squared length of Linpt2 - Linept1, so the two line points must differ;
        ' equal points give 0/0, which is NaN for Double.
        u = ((p3.X - p1.X) * (p2.X - p1.X) + (p3.Y - p1.Y) * (p2.Y - p1.Y) + (p3.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        'Point pointo on the line##################
        ix = p1.X + u * (p2.X - p1.X)
        iy = p1.Y + u * (p2.Y - p1.Y)
        iz = p1.Z + u * (p2.Z - p1.Z)
        Dim ptoondorp = New Vector(ix, iy, iz)

        dist = (p3 - ptoondorp).norm2

        'Point on other side################################
        Dim dir = (ptoondorp - p3).norm
        Return ptoondorp + dir * dist
    End Function
    Public Overrides Sub LineWeightUpdate()
        CadTools.Helpers.SetLineWeight(Me, Me._Layer, Me._LineWeight)
    End Sub
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        'drawing extension line 1 start
        Dim x, y, x1, y1 As Single
        Dim pen2 As System.Drawing.Pen = Nothing
        Dim col As System.Drawing.Color = pen1.Color
        Dim pw As Double = pen1.Width
        ' In work-draft mode everything prints black; otherwise ByBlock and ByLayer take the layer
        ' color, and pure white becomes black.
        If ActiveDoc1.workdraft Then
            col = System.Drawing.Color.Black
        Else
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    col = System.Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    col = System.Drawing.Color.FromArgb(MyDimStyle.ExtLineColor.R, MyDimStyle.ExtLineColor.G, MyDimStyle.ExtLineColor.B)
            End Select
            If col.R = 255 And col.G = 255 And col.B = 255 Then col = System.Drawing.Color.Black
        End If

        ' One pen width, from the layer or the style's extension lineweight, is used for lines,
        ' arrows and text.
        Select Case MyDimStyle.ExtLineLineweight
            Case LineWeight.ByLayer, LineWeight.ByBlock
                pw = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                pw = GetPenWidthPrint(MyDimStyle.ExtLineLineweight, pen1)
        End Select
        pen2 = New System.Drawing.Pen(col, pw)
        ' World coordinates are scaled and shifted by Panpt, and Y is negated because GDI+ Y grows
        ' downward.
        x = midTextPoint.X * scale1.X - Panpt.X
        y = midTextPoint.Y * scale1.Y - Panpt.Y
        x1 = secondreferencepoint.X * scale1.X - Panpt.X
        y1 = secondreferencepoint.Y * scale1.Y - Panpt.Y
        Gr.DrawLine(pen2, x, -y, x1, -y1)
        x = definitionPoint.X * scale1.X - Panpt.X
        y = definitionPoint.Y * scale1.Y - Panpt.Y
        x1 = secondreferencepoint.X * scale1.X - Panpt.X
        y1 = secondreferencepoint.Y * scale1.Y - Panpt.Y
        Gr.DrawLine(pen2, x, -y, x1, -y1)
        If ActiveDoc1.workdraft Then
            col = System.Drawing.Color.Black
        Else
            ' The two lines above use the extension-line color; the arrows below use the
            ' dimension-line color.
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    col = System.Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    col = System.Drawing.Color.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select
            If col.R = 255 And col.G = 255 And col.B = 255 Then col = System.Drawing.Color.Black
        End If
        pen2.Dispose()
        pen2 = New System.Drawing.Pen(col, pw)
        ' Arrow size scales with scale1.X only, and RotateTransform gets negated angles because of
        ' the flipped Y axis.
        Dim DimArrowSize = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * scale1.X
        x = secondreferencepoint.X * scale1.X - Panpt.X
        y = secondreferencepoint.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(x, -y)
        Gr.RotateTransform(-(DimAngle + 180))
        MyDimStyle.DimArrow1.Print(Gr, pen2, Panpt, New Vector(DimArrowSize, DimArrowSize, DimArrowSize))
        ' ResetTransform clears the whole Graphics transform, including any the caller had set,
        ' rather than restoring it.
        Gr.ResetTransform()
        x = definitionPoint.X * scale1.X - Panpt.X
        y = definitionPoint.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(x, -y)
        Gr.RotateTransform(-DimAngle)
        MyDimStyle.DimArrow2.Print(Gr, pen2, Panpt, New Vector(DimArrowSize, DimArrowSize, DimArrowSize))
        Gr.ResetTransform()
        If ActiveDoc1.workdraft Then
            col = System.Drawing.Color.Black
        Else
            Select Case MyDimStyle.TextColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    col = System.Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    col = System.Drawing.Color.FromArgb(MyDimStyle.TextColor.R, MyDimStyle.TextColor.G, MyDimStyle.TextColor.B)
            End Select
            If col.R = 255 And col.G = 255 And col.B = 255 Then col = System.Drawing.Color.Black
        End If
        Dim DimTextScale As Double
        DimTextScale = MyDimStyle.TextStyle.FontSize
        If DimTextScale = 0 Then
            DimTextScale = 1
        End If
        TextObj.Height = MyDimStyle.TextHeight * DimTextScale * MyDimStyle.DimScaleOverall
        TextObj.Selected = Selected
        TextObj.TextStyle = MyDimStyle.TextStyle
        ' Each pen is disposed before the next is made; pen1 is only read for its color and width,
        ' never disposed here.
        pen2.Dispose()
        pen2 = New System.Drawing.Pen(col, pw)
        TextObj.Print(Gr, pen2, Panpt, scale1)
        pen2.Dispose()
    End Sub
    ''' <summary>
    ''' Returns three entries: color index, layer and lineweight.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim proparra As New ArrayList
        proparra.Add(Me._Color.Index)
        proparra.Add(Me.Layer)
        proparra.Add(Me._LineWeight)
        Prop = proparra
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        ' Entries equal to NotAvailable are left unchanged; positions 0, 1 and 4 are read, so the
        ' list needs at least five entries, with position 4 as the lineweight.
        If Not Prop(0).ToString = NotAvailable Then Me._Color.Index = Prop(0)
        If Not Prop(1).ToString = NotAvailable Then Me.Layer = Prop(1)
        If Not Prop(4).ToString = NotAvailable Then Me._LineWeight = Prop(4)
    End Sub
    <DisplayName("Dimention Style")>
    <TypeConverter(GetType(UITypeEditor_DimStyles))>
    <Category("Styles")>
    <System.ComponentModel.DefaultValue("")>
    <[ReadOnly](False)>
    Public Property Style() As String
        Get
            Return MyDimStyle.name
        End Get
        Set(ByVal value As String)
            ' Unlike the constructor, there is no ContainsKey check or fallback to "standard"
            ' here.
            MyDimStyle = ActiveDoc1.DimStyles.Item(value)
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("First reference X")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property firstrefx() As Double
        Get
            ' Rounded to 4 decimals for display only; the stored coordinate keeps full precision.
            Return Math.Round(firstreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' Changing the center also re-projects midTextPoint and recomputes definitionPoint
            ' inside DimDataUpdate.
            firstreferencepoint.X = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property

    <DisplayName("First reference Y")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property firstrefy() As Double
        Get
            Return Math.Round(firstreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            firstreferencepoint.Y = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("Second reference X")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property Secondrefx() As Double
        Get
            Return Math.Round(secondreferencepoint.X, 4)
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.X = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("Second reference Y")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property secondrefy() As Double
        Get
            Return Math.Round(secondreferencepoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            secondreferencepoint.Y = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("Text pos X")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property TextPosx() As Double
        Get
            Return Math.Round(midTextPoint.X, 4)
        End Get
        Set(ByVal value As Double)
            ' The new value lasts only until DimDataUpdate projects the point back onto the ray:
            ' center (0,0), point (5,0), text (5,0) set to Y 4 becomes about (6.40,0).
            midTextPoint.X = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("Text pos Y")>
    <Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <[ReadOnly](False)>
    Public Property TextPosy() As Double
        Get
            Return Math.Round(midTextPoint.Y, 4)
        End Get
        Set(ByVal value As Double)
            midTextPoint.Y = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
    <DisplayName("Text Override")>
    <Category("User Text")>
    <System.ComponentModel.DefaultValue("")>
    <[ReadOnly](False)>
    Public Property TextOverride() As String
        Get
            Return userText
        End Get
        Set(ByVal value As String)
            ' Setting ObjectsText restores the measured value with its suffixes; any other string
            ' is shown after the prefix alone.
            userText = value
            Me.DimDataUpdate()
            Me.regen()
            Me.BBoxupdate()
        End Set
    End Property
End Class
