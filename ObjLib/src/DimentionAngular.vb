' An angular dimension entity: from the endpoints of two lines that meet at firstreferencepoint,
' it picks the pair of line directions that encloses the text point, then computes the arc,
' extension lines, arrow positions and degree text for that sector. The constructor resolves the
' style and arc radius and then calls regen. regen runs DimDataUpdate and then compiles drawalt
' into the OpenGL display list numbered by ID, which Draw replays. The derived fields written by
' DimDataUpdate (Angular1, angular2, DimP1/DimP2, the Uzanti points, TextObj placement) are read
' by drawalt and Print, so DimDataUpdate must run before either. The transform *End methods change
' only the stored input points and then rebuild through BBoxupdate and regen.
Imports Tao.OpenGl

Public Class DimentionAngular
    Inherits Entity
    Public ColorCurrent As Vector
    ''' <summary>
    ''' Radius of the dimension arc, measured from firstreferencepoint. The constructor sets it from
    ''' the text point, grip 3 resets it, and ScaleEnd multiplies it by sFactor.X only.
    ''' </summary>
    Public offset As Double
    Public Rotation As Double
    Public definitionPoint As Vector
    ''' <summary>
    ''' The four endpoints of the two dimensioned lines. DimDataUpdate uses each one that lies more
    ''' than 1e-6 from firstreferencepoint as a candidate extension-line direction.
    ''' </summary>
    Public FirstLineStrtPt As Vector
    Public FirstLineEndPt As Vector
    Public SecondLineStrtPt As Vector
    Public SecondLineEndPt As Vector
    ''' <summary>
    ''' The vertex of the angle: the centre of the arc and the origin of every direction angle
    ''' computed in DimDataUpdate.
    ''' </summary>
    Public firstreferencepoint As Vector
    Public secondreferencepoint As Vector
    ''' <summary>
    ''' On input, its direction from the vertex selects which sector gets dimensioned. DimDataUpdate
    ''' then overwrites it with the computed text location on the sector bisector.
    ''' </summary>
    Public midTextPoint As Vector
    Public MyDimStyle As DimensionStyle
    Public dimensionType As DimensionType
    Public attachmentPoint As MTextAttachmentPoint
    Public lineSpacingStyle As MTextLineSpacingStyle
    ''' <summary>
    ''' When equal to raltafen.Tanimsiz, the generated prefix/angle/degree/suffix string is shown;
    ''' any other value is shown verbatim.
    ''' </summary>
    Public userText As String
    Public DimText As String
    ''' <summary>
    ''' Text extents measured with zero rotation, used to centre the text about midTextPoint.
    ''' </summary>
    Public DimTextsize As Drawing.Size
    Public TextObj As New TextObj
    Public TextAngle As Double
    Public DimVector As Vector
    Public YonVec1 As Vector
    Public YonVec2 As Vector
    ''' <summary>
    ''' UzantiPt1/UzantiPt2 are the chosen line endpoints that bound the sector. The Bas points are
    ''' those endpoints pushed outward by the style gap. The Son points lie on the arc, or collapse
    ''' onto the Bas points when the endpoint lies beyond the arc.
    ''' </summary>
    Public UzantiPt1 As Vector
    Public UzantiPt2 As Vector
    Public UzantiBasPt1 As Vector
    Public UzantiBasPt2 As Vector
    Public UzantiSonPt1 As Vector
    Public UzantiSonPt2 As Vector
    ''' <summary>
    ''' DimP1 and DimP2 are the arrow positions at the two arc ends; only the X of Dimp1_text and
    ''' Dimp2_text is used, holding the arrow direction angle in degrees.
    ''' </summary>
    Public DimP1, Dimp1_text As Vector
    Public DimP2, Dimp2_text As Vector
    Public DimAngle As Double
    ''' <summary>
    ''' Start and end of the dimensioned sector in degrees, swept counterclockwise from Angular1 to
    ''' angular2; angular2 smaller than Angular1 means the sweep crosses 0.
    ''' </summary>
    Public Angular1 As Double
    Public angular2 As Double
    Private buu As Boolean
    Public lineSpacing As Double
    Public OzelRenk As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal FirstRefPt As Vector, ByVal SecondRefPt As Vector, ByVal Tp As Integer, ByVal midtextPoint1 As Vector, ByVal RotatedAngle As Double, ByVal style1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)
        With Me
            .Type = obj_types.angularDimension
            .ID = ID
            ._Layer = LayerName
            ._Color = colors
            .Rotation = RotatedAngle
            .MyLineType = CizgiTip
            ._LineTypeScale = 1
            ._LineWeight = lineweight1
            .firstreferencepoint = FirstRefPt
            .secondreferencepoint = SecondRefPt
            .dimensionType = DimensionType.Angular
            .midTextPoint = midtextPoint1
            ' An unknown style name falls back to the Standart style instead of failing.
            If CType(ActiveDoc1.dimensionStyles.Haskey(style1), Boolean) = True Then
                .MyDimStyle = ActiveDoc1.dimensionStyles.Item(style1)
            Else
                .MyDimStyle = ActiveDoc1.dimensionStyles.Item(raltafen.iOtoCAD.Standart)
            End If
            .TextObj.TextStyle = .MyDimStyle.TextStyle
            ' The arc radius is the distance from the vertex to the picked text point, so the arc
            ' passes through where the user placed the text.
            .offset = (midtextPoint1 - FirstRefPt).norm2
            .regen()
            .BBoxupdate()
            wrlddn(Me)
        End With
    End Sub
    ''' <summary>
    ''' Derives all drawable geometry from the stored points. Example: vertex at the origin, first
    ''' line from (10,0) to the origin, second line from the origin to (0,10). The endpoints at the
    ''' vertex are skipped, leaving angles 0 and 90 if angbetween2Vec returns those for the
    ''' remaining endpoints. A text point at (5,5) gives midangle 45, which lies between them, so
    ''' Angular1=0, angular2=90 and the text is 90. A text point at (-5,-5) gives 225, which no pair
    ''' brackets, so the wrap case picks 90 to 0 and the text is 270.
    ''' </summary>
    Sub DimDataUpdate()
        Dim normFrstStrtPt As Vector = (FirstLineStrtPt - firstreferencepoint).norm
        Dim normFrstEndPt As Vector = (FirstLineEndPt - firstreferencepoint).norm
        Dim normScndStrtPt As Vector = (SecondLineStrtPt - firstreferencepoint).norm
        Dim normScndEndPt As Vector = (SecondLineEndPt - firstreferencepoint).norm

        Dim lengthFrstStrtPt As Double = (FirstLineStrtPt - firstreferencepoint).norm2
        Dim lengthFrstEndPt As Double = (FirstLineEndPt - firstreferencepoint).norm2
        Dim lengthScndStrtPt As Double = (SecondLineStrtPt - firstreferencepoint).norm2
        Dim lengthScndEndPt As Double = (SecondLineEndPt - firstreferencepoint).norm2

        Dim firstdegree As Double = angbetween2Vec(New Vector(1, 0), normFrstStrtPt)
        Dim seconddegree As Double = angbetween2Vec(New Vector(1, 0), normFrstEndPt)
        Dim thirddegree As Double = angbetween2Vec(New Vector(1, 0), normScndStrtPt)
        Dim fourthdegree As Double = angbetween2Vec(New Vector(1, 0), normScndEndPt)

        Dim AnglesArray As New ArrayList
        Dim sortedplanelist As New ArrayList
        Dim sortedpointslist As New ArrayList
        ' An endpoint within 1e-6 of the vertex has no usable direction, so it adds no angle; a
        ' line that starts at the vertex contributes only its far end.
        If lengthFrstStrtPt > 0.000001 Then AnglesArray.Add(firstdegree)
        If lengthFrstEndPt > 0.000001 Then AnglesArray.Add(seconddegree)
        If lengthScndStrtPt > 0.000001 Then AnglesArray.Add(thirddegree)
        If lengthScndEndPt > 0.000001 Then AnglesArray.Add(fourthdegree)


        ' Selection sort into ascending order: each pass finds the minimum, removes one occurrence
        ' and appends it. The pass count is fixed beforehand because AnglesArray shrinks. Equal
        ' angles survive as separate entries, and 1e12 is a start value larger than any angle.
        Dim lngthc As Integer = AnglesArray.Count
        For i As Integer = 1 To lngthc
            Dim iter As Double = 1000000000000
            For Each itm As Double In AnglesArray
                If itm < iter Then
                    iter = itm
                End If
            Next
            AnglesArray.Remove(iter)
            sortedplanelist.Add(iter)
        Next
        ' Each sorted angle is mapped back to a point by matching its value. Select Case takes the
        ' first matching Case, so when two endpoints share the same angle, both entries map to the
        ' earlier-listed point.
        For I1 As Integer = 0 To sortedplanelist.Count - 1
            Select Case sortedplanelist(I1)
                Case firstdegree
                    If lengthFrstStrtPt <> 0 Then
                        sortedpointslist.Add(FirstLineStrtPt)
                    Else
                        sortedpointslist.Add(FirstLineEndPt)
                    End If
                Case seconddegree
                    If lengthFrstEndPt <> 0 Then
                        sortedpointslist.Add(FirstLineEndPt)
                    Else
                        sortedpointslist.Add(FirstLineStrtPt)
                    End If
                Case thirddegree
                    If lengthScndStrtPt <> 0 Then
                        sortedpointslist.Add(SecondLineStrtPt)
                    Else
                        sortedpointslist.Add(SecondLineEndPt)
                    End If
                Case fourthdegree
                    If lengthScndEndPt <> 0 Then
                        sortedpointslist.Add(SecondLineEndPt)
                    Else
                        sortedpointslist.Add(SecondLineStrtPt)
                    End If
            End Select
        Next

        Dim midangle As Double
        Dim biguz As Boolean = False
        midangle = angbetween2Vec(New Vector(1, 0), (midTextPoint - firstreferencepoint).norm)
        Dim ang1, ang2 As Double
        Dim UzPt1, UzPt2 As Vector
        ' Looks for two neighbouring sorted angles that strictly enclose the text direction; a
        ' text point exactly on a line direction misses here and falls to the wrap case.
        For I2 As Integer = 0 To sortedplanelist.Count - 2
            ang1 = CType(sortedplanelist(I2), Double)
            UzPt1 = CType(sortedpointslist(I2), Vector)
            ang2 = CType(sortedplanelist(I2 + 1), Double)
            UzPt2 = CType(sortedpointslist(I2 + 1), Vector)
            If midangle > ang1 And midangle < ang2 Then
                UzantiPt1 = UzPt1
                UzantiPt2 = UzPt2
                Angular1 = ang1
                angular2 = ang2
                biguz = True
                Exit For
            End If
        Next
        ' Wrap case: the sector runs from the largest angle counterclockwise through 0 to the
        ' smallest. With a single angle, both ends are equal and the text reads 0. With no angles,
        ' Angular1 and angular2 keep their previous values.
        If Not biguz And sortedplanelist.Count > 0 Then
            ang1 = CType(sortedplanelist(sortedplanelist.Count - 1), Double)
            UzPt1 = CType(sortedpointslist(sortedplanelist.Count - 1), Vector)
            ang2 = CType(sortedplanelist(0), Double)
            UzPt2 = CType(sortedpointslist(0), Vector)
            UzantiPt1 = UzPt1
            UzantiPt2 = UzPt2
            Angular1 = ang1
            angular2 = ang2
        End If

        ' rad2 is lifted by a full turn when it is below rad, so the counterclockwise sweep stays
        ' positive; for 90 to 0 this gives π/2 to 2π.
        Dim rad As Double = Angular1 * Math.PI / 180
        Dim rad2 As Double = angular2 * Math.PI / 180
        If rad2 < rad Then
            rad2 += 2 * Math.PI
        End If
        DimP1 = firstreferencepoint + offset * New Vector(Math.Cos(rad), Math.Sin(rad), 0)
        DimP2 = firstreferencepoint + offset * New Vector(Math.Cos(rad2), Math.Sin(rad2), 0)

        ' Points 0.1 rad inside each arc end give short chords whose directions, stored in
        ' DimpN_text.X, orient the arrows in drawalt and Print.
        Dim dimp1plus = firstreferencepoint + offset * New Vector(Math.Cos(rad + 0.1), Math.Sin(rad + 0.1), 0)
        Dim dimp2minus = firstreferencepoint + offset * New Vector(Math.Cos(rad2 - 0.1), Math.Sin(rad2 - 0.1), 0)
        Dimp1_text.X = angbetween2Vec(New Vector(1, 0), (dimp1plus - DimP1).norm)
        Dimp2_text.X = angbetween2Vec(New Vector(1, 0), (dimp2minus - DimP2).norm)

        Dim firstlengthUzPt1 As Double = (UzantiPt1 - firstreferencepoint).norm2
        Dim secondLengthUzPt2 As Double = (UzantiPt2 - firstreferencepoint).norm2
        Dim normFrstUzPt1 As Vector = (UzantiPt1 - firstreferencepoint).norm
        Dim normFrstUzPt2 As Vector = (UzantiPt2 - firstreferencepoint).norm

        ' Extension lines start one ExtLineOffset*DimScaleOverall beyond their endpoint and run in
        ' to the arc radius. If the endpoint is already farther out than the arc (offset 5,
        ' endpoint at distance 10), the end is set to the start and the line has zero length.
        UzantiBasPt1 = UzantiPt1 + normFrstUzPt1 * MyDimStyle.ExtLineOffset * MyDimStyle.DimScaleOverall
        UzantiBasPt2 = UzantiPt2 + normFrstUzPt2 * MyDimStyle.ExtLineOffset * MyDimStyle.DimScaleOverall
        UzantiSonPt1 = firstreferencepoint + normFrstUzPt1 * offset
        UzantiSonPt2 = firstreferencepoint + normFrstUzPt2 * offset
        If offset < firstlengthUzPt1 Then
            UzantiSonPt1 = UzantiBasPt1
        End If
        If offset < secondLengthUzPt2 Then
            UzantiSonPt2 = UzantiBasPt2
        End If
        ' The measured angle is rounded to LengthPrecision decimals; for the wrap example, 0 +
        ' (360 - 90) gives 270.
        If angular2 < Angular1 Then
            DimText = CStr(Math.Round(angular2 + (360 - Angular1), CInt(MyDimStyle.LengthPrecision)))
        Else
            DimText = CStr(Math.Round(angular2 - Angular1, CInt(MyDimStyle.LengthPrecision)))
        End If
        If userText = raltafen.Tanimsiz Then
            ' ChrW(&HB0) is the degree sign.
            TextObj.textStr = MyDimStyle.prefix & DimText & ChrW(&HB0) & MyDimStyle.suffix
        Else
            TextObj.textStr = userText
        End If

        ' Bisector of the sector in degrees; for 90 to 0 this is 90 + (360 - 90 + 0) / 2 = 225.
        Dim DimTextangle As Double = 0
        If angular2 < Angular1 Then
            DimTextangle = Angular1 + (360 - Angular1 + angular2) / 2
        Else
            DimTextangle = Angular1 + (angular2 - Angular1) / 2
        End If

        ' The text sits on the bisector at radius offset + TextOffset; TextOffset is not
        ' multiplied by DimScaleOverall here, unlike the DIMTAD case below.
        midTextPoint = firstreferencepoint + (offset + MyDimStyle.TextOffset) * New Vector(Math.Cos(DimTextangle * Math.PI / 180), Math.Sin(DimTextangle * Math.PI / 180), 0)


        YonVec1 = (midTextPoint - firstreferencepoint).norm
        ' The cross product with +Z gives a direction perpendicular to the bisector in the XY
        ' plane, used as the text baseline for aligned text.
        Dim YonVec1perp As Vector = YonVec1.crossProduct(YonVec1, New Vector(0, 0, 1))
        TextAngle = angbetween2Vec(New Vector(1, 0), YonVec1perp)
        Dim fntsize As Double = MyDimStyle.TextStyle.FontSize
        ' A style font size of 0 is treated as 1 so the text height does not collapse to zero.
        If fntsize = 0 Then fntsize = 1
        TextObj.FontSize = MyDimStyle.TextHeight * fntsize * MyDimStyle.DimScaleOverall
        TextObj.TextStyle = MyDimStyle.TextStyle
        TextObj._Layer = _Layer
        TextObj._Color = New AciColor(256)
        ' Measuring with zero rotation at the origin makes DimTextsize the unrotated width and
        ' height, independent of the final angle.
        TextObj.Angle.Z = 0
        TextObj.Points(1) = New Vector(0, 0, 0)
        TextObj.BBoxupdate()
        DimTextsize = New Drawing.Size(TextObj.BOundingBox.Width, TextObj.BOundingBox.Height)
        TextObj.Angle.Z = TextAngle
        ' DIMTIH 0 forces horizontal text and 1 aligns it with the arc; any other value keeps the
        ' TextAngle set just above.
        Select Case MyDimStyle.DIMTIH
            Case 0
                TextObj.Angle.Z = 0
            Case 1
                TextObj.Angle.Z = TextAngle
        End Select
        TextObj.BBoxupdate()
        ' Aligned text is centred along the baseline by half its width. With DIMTAD 1 it is also
        ' lifted outward by the scaled TextOffset; otherwise it is pulled inward by half the font
        ' size. Horizontal text is centred on world X and Y.
        If MyDimStyle.DIMTAD = 1 And MyDimStyle.DIMTIH = 1 Then
            TextObj.Origin = midTextPoint + YonVec1 * (MyDimStyle.TextOffset * MyDimStyle.DimScaleOverall) - YonVec1perp * DimTextsize.Width / 2
        ElseIf MyDimStyle.DIMTIH = 1 Then
            TextObj.Origin = midTextPoint - YonVec1perp * DimTextsize.Width / 2 - YonVec1 * TextObj.FontSize / 2
        Else
            YonVec1perp = New Vector(1, 0, 0)
            TextObj.Origin = midTextPoint - YonVec1perp * DimTextsize.Width / 2 - DimTextsize.Height / 2 * New Vector(0, 1, 0)
        End If

        AnglesArray = Nothing
    End Sub
    ''' <summary>
    ''' The box is a square of side 2*offset centred on the vertex, covering the whole circle of the
    ''' arc radius whatever the sweep; the large start values are overwritten before use.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim BBox_point1 As New Vector
        Dim BBox_point As New Vector
        BBox_point1.X = -10 ^ 11
        BBox_point1.Y = -10 ^ 11
        BBox_point.X = 10 ^ 11
        BBox_point.Y = 10 ^ 11
        Dim BBoxWidth, BBoxheight As Double
        BBox_point = firstreferencepoint - New Vector(offset, offset, 0)

        BBoxWidth = 2 * offset
        BBoxheight = 2 * offset
        BOundingBox.X = BBox_point.X
        BOundingBox.Y = BBox_point.Y
        BOundingBox.Width = BBoxWidth
        BOundingBox.Height = BBoxheight
    End Sub
    Public Overrides Sub Draw()
        ' A nonzero ID means a compiled display list exists; colour-drawing mode always draws
        ' immediately so outline settings take effect.
        If Not ID = 0 And ColorDrawing = False Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub
    Public Overrides Sub regen()
        ' An entity with no line type gets the document's first line type and layer "0" before
        ' geometry is rebuilt.
        If MyLineType Is Nothing Then
            MyLineType = ActiveDoc1.LineTypes(1)
            _Layer = ActiveDoc1.activePage.LayerCollection("0")
        End If
        ' Geometry must be current before compiling, because drawalt reads only the fields
        ' DimDataUpdate writes.
        DimDataUpdate()
        If Not ID = 0 Then
            ' The old list is deleted and recompiled under the same ID; GL_COMPILE records the
            ' drawing without executing it.
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    ''' <summary>
    ''' Draws directly in OpenGL: the arc as a line strip in segmentsayisi steps, the two extension
    ''' lines, and then the arrows and text.
    ''' </summary>
    Public Overrides Sub drawalt()
        Dim ang As New Arc
        ang.Center = firstreferencepoint
        ang._StartAngle = Angular1 * Math.PI / 180
        ang._EndAngle = angular2 * Math.PI / 180
        ang._Radius = offset
        Dim Pt1 As Vector, delta As Double
        ' Same wrap rule as DimDataUpdate, so the strip always runs counterclockwise from start to
        ' end.
        If ang._StartAngle > ang._EndAngle Then ang._EndAngle += 2 * Math.PI

        delta = Math.Abs(ang._StartAngle - ang._EndAngle) / Class1.segmentsayisi
        ' A sweep too small to split into steps draws no arc; the last vertex is placed at the
        ' exact end angle because the stepped loop stops one step short.
        If delta > 0.00001 Then
            Gl.glBegin(Gl.GL_LINE_STRIP)
            For i As Double = ang._StartAngle To ang._EndAngle - delta Step delta
                Pt1.X = ang.Center.X + ang._Radius * Math.Cos(i)
                Pt1.Y = ang.Center.Y + ang._Radius * Math.Sin(i)
                Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
            Next
            Pt1.X = ang.Center.X + ang._Radius * Math.Cos(ang._EndAngle)
            Pt1.Y = ang.Center.Y + ang._Radius * Math.Sin(ang._EndAngle)
            Gl.glVertex3f(Pt1.X, Pt1.Y, Pt1.Z)
            Gl.glEnd()
        End If
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(UzantiBasPt1.X, UzantiBasPt1.Y, UzantiBasPt1.Z)
        Gl.glVertex3f(UzantiSonPt1.X, UzantiSonPt1.Y, UzantiSonPt1.Z)
        Gl.glVertex3f(UzantiBasPt2.X, UzantiBasPt2.Y, UzantiBasPt2.Z)
        Gl.glVertex3f(UzantiSonPt2.X, UzantiSonPt2.Y, UzantiSonPt2.Z)
        Gl.glEnd()
        ' Arrows and text are drawn only when the scaled arrow size exceeds 0.5 in viewport units,
        ' so they drop out at small zoom.
        If MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * ActiveDoc1.activePage.activeViewPort.ScaleFactor.X > 0.5 Then
            Gl.glPushMatrix()
            Gl.glTranslatef(DimP1.X, DimP1.Y, DimP1.Z)
            ' Adding 180 turns the arrow opposite to the inward chord direction computed in
            ' DimDataUpdate.
            Gl.glRotatef(Dimp1_text.X + 180, 0, 0, 1)
            Gl.glScalef(MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall, MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall, MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall)
            Gl.glCallList(MyDimStyle.DimArrow1.ID)
            Gl.glPopMatrix()
            Gl.glPushMatrix()
            Gl.glTranslatef(DimP2.X, DimP2.Y, DimP2.Z)
            Gl.glRotatef(Dimp2_text.X + 180, 0, 0, 1)
            Gl.glScalef(MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall, MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall, MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall)
            Gl.glCallList(MyDimStyle.DimArrow2.ID)
            Gl.glPopMatrix()
            ' In normal mode the text takes the layer colour, unless the style's text colour index
            ' is something other than 256.
            If ColorDrawing = False And Selected = False Then
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                If Not MyDimStyle.TextColor.Index = 256 Then
                    Gl.glColor3f(MyDimStyle.TextColor.gl_r, MyDimStyle.TextColor.gl_g, MyDimStyle.TextColor.gl_b)
                End If
            End If
            Gl.glPushMatrix()
            Dim fntsize As Double = MyDimStyle.TextStyle.FontSize
            If fntsize = 0 Then fntsize = 1
            TextObj.Height = MyDimStyle.TextHeight * fntsize * MyDimStyle.DimScaleOverall
            ' Colour drawing renders the text as an outline only for this call; the flag is reset
            ' right after.
            If ColorDrawing = True Then
                TextObj.Outline = True
            End If
            TextObj.drawalt()
            TextObj.Outline = False
            Gl.glPopMatrix()
        End If
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    ''' <summary>
    ''' Drag preview: the translation is applied through the GL matrix only, and no stored point
    ''' changes.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)
        If Not ColorDrawing Then
            drawalt()
        Else
            drawalt()
        End If
        Gl.glPopMatrix()
    End Sub
    Public Overrides Function GetList() As String
        Return raltafen.iOtoCAD.Tanimsiz
    End Function
    ''' <summary>
    ''' Shifts every stored point by the same delta; derived fields and the display list are not
    ''' rebuilt here and stay stale until the next regen.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim delta As New Vector(dx, dy, dz)
        definitionPoint += delta
        FirstLineStrtPt += delta
        FirstLineEndPt += delta
        SecondLineStrtPt += delta
        SecondLineEndPt += delta
        firstreferencepoint += delta
        secondreferencepoint += delta
        midTextPoint += delta
    End Sub
    ''' <summary>
    ''' Only grip 3 changes data: the arc radius becomes the cursor's distance from the vertex, and
    ''' the cursor becomes the text point, which also chooses the sector. Every grip number then
    ''' recomputes and previews.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Select Case GripNo
            Case 3
                offset = (rawcoord - firstreferencepoint).norm2
                midTextPoint = rawcoord
        End Select

        DimDataUpdate()
        Move(0, 0, 0)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    ''' <summary>
    ''' Each point is rebuilt as p1 plus its distance times its unit direction scaled per axis,
    ''' which equals p1 + (P - p1) scaled per axis. Example: p1 at the origin, P (3,4), sFactor
    ''' (2,2,2) gives length 5, direction (0.6,0.8) and result (6,8).
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim normal_sFactor As Vector
        normal_sFactor = (definitionPoint - p1).norm
        definitionPoint = p1 + (definitionPoint - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (FirstLineStrtPt - p1).norm
        FirstLineStrtPt = p1 + (FirstLineStrtPt - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (FirstLineEndPt - p1).norm
        FirstLineEndPt = p1 + (FirstLineEndPt - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)


        normal_sFactor = (SecondLineStrtPt - p1).norm
        SecondLineStrtPt = p1 + (SecondLineStrtPt - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (SecondLineEndPt - p1).norm
        SecondLineEndPt = p1 + (SecondLineEndPt - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (firstreferencepoint - p1).norm
        firstreferencepoint = p1 + (firstreferencepoint - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (secondreferencepoint - p1).norm
        secondreferencepoint = p1 + (secondreferencepoint - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        normal_sFactor = (midTextPoint - p1).norm
        midTextPoint = p1 + (midTextPoint - p1).norm2 * New Vector(normal_sFactor.X * sFactor.X, normal_sFactor.Y * sFactor.Y, normal_sFactor.Z * sFactor.Z)

        ' The radius uses only the X factor, so non-uniform scaling keeps the arc circular.
        offset *= sFactor.X

        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
    End Sub
    ''' <summary>
    ''' Each stored point is rotated through rotateVector relative to p1, then the box and display
    ''' list are rebuilt.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim v As Vector
        v = definitionPoint - p1
        definitionPoint = rotateVector(v, EksenPt2, Aci) + p1
        v = FirstLineStrtPt - p1
        FirstLineStrtPt = rotateVector(v, EksenPt2, Aci) + p1
        v = FirstLineEndPt - p1
        FirstLineEndPt = rotateVector(v, EksenPt2, Aci) + p1
        v = SecondLineStrtPt - p1
        SecondLineStrtPt = rotateVector(v, EksenPt2, Aci) + p1
        v = SecondLineEndPt - p1
        SecondLineEndPt = rotateVector(v, EksenPt2, Aci) + p1
        v = firstreferencepoint - p1
        firstreferencepoint = rotateVector(v, EksenPt2, Aci) + p1
        v = secondreferencepoint - p1
        secondreferencepoint = rotateVector(v, EksenPt2, Aci) + p1
        v = midTextPoint - p1
        midTextPoint = rotateVector(v, EksenPt2, Aci) + p1
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies field by field, so reference fields such as MyDimStyle and _Layer are
    ''' shared with the copy. TextObj is replaced with a fresh object so the copy does not lay out
    ''' text through the original's, and DimTextsize is reset.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = CType(MyBase.MemberwiseClone, DimentionAngular)
        Dim ext As New Drawing.Size
        Dim text1 As New TextObj
        With CType(Obj, DimentionAngular)
            .TextObj = text1
            .DimTextsize = ext
        End With
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)

    End Sub
    ''' <summary>
    ''' Every stored point is reflected across the line p1-p2 and then the geometry is rebuilt; the
    ''' sector is still chosen by the mirrored text point.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        definitionPoint = mirrorPoint(definitionPoint, p1, p2)

        FirstLineStrtPt = mirrorPoint(FirstLineStrtPt, p1, p2)

        FirstLineEndPt = mirrorPoint(FirstLineEndPt, p1, p2)

        SecondLineStrtPt = mirrorPoint(SecondLineStrtPt, p1, p2)

        SecondLineEndPt = mirrorPoint(SecondLineEndPt, p1, p2)

        firstreferencepoint = mirrorPoint(firstreferencepoint, p1, p2)

        secondreferencepoint = mirrorPoint(secondreferencepoint, p1, p2)

        midTextPoint = mirrorPoint(midTextPoint, p1, p2)

        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Reflects P across line AB: u is the projection parameter, Pmedius is the foot of the
    ''' perpendicular, and the result is Pmedius + (Pmedius - P). Example: A (0,0), B (1,0), P (2,3)
    ''' gives u=2, foot (2,0) and result (2,-3).
    ''' </summary>
    Private Function mirrorPoint(ByVal P As Vector, ByVal A As Vector, ByVal B As Vector) As Vector

        Dim u As Double = ((P.X - A.X) * (B.X - A.X) + (P.Y - A.Y) * (B.Y - A.Y) + (P.Z - A.Z) * (B.Z - A.Z)) / ((B.X - A.X) * (B.X - A.X) + (B.Y - A.Y) * (B.Y - A.Y) + (B.Z - A.Z) * (B.Z - A.Z))
        Dim Pmedius As New Vector(A.X + u * (B.X - A.X), A.Y + u * (B.Y - A.Y), A.Z + u * (B.Z - A.Z))

        Dim d As Double = (P - Pmedius).norm2
        Dim n As Vector = (Pmedius - P).norm

        Dim v As Vector = n * d
        Return Pmedius + v
    End Function

    Public Overrides Sub LineWeightUpdate()
        Ltypemakepolyline(Me, _Layer, _LineWeight)
    End Sub
    ''' <summary>
    ''' GDI+ output: world points map to device as x*scale - pan, with Y negated because device Y
    ''' grows downward. Each colour comes from the style or the layer; it is forced to black in
    ''' paper space, and pure white is also printed black.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim x1, y1, x2, y2 As Single
        Dim pw1 As Double
        Dim penlinext As Drawing.Pen
        Dim penlinedim As Drawing.Pen

        Dim renk As Drawing.Color = pen1.Color
        Dim pwdth As Double = pen1.Width
        '--------------------Extension line width---------------------------
        If CType(ActiveDoc1.PaperSpace, Boolean) = True Then
            renk = Drawing.Color.Black
        Else
            Select Case MyDimStyle.ExtLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    renk = Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    renk = Drawing.Color.FromArgb(MyDimStyle.ExtLineColor.R, MyDimStyle.ExtLineColor.G, MyDimStyle.ExtLineColor.B)
            End Select
            If renk.R = 255 And renk.G = 255 And renk.B = 255 Then
                renk = Drawing.Color.Black
            End If
        End If
        ' The extension-line pen width comes from the style, or from the layer when the style says
        ' ByBlock or ByLayer; the dimension-line pen reuses this width.
        Select Case MyDimStyle.ExtLineLineweight
            Case LineWeight.ByBlock, LineWeight.ByLayer
                pwdth = GetPenWidthPrint(_Layer._LineWeight, pen1)
            Case Else
                pwdth = GetPenWidthPrint(MyDimStyle.ExtLineLineweight, pen1)
        End Select
        penlinext = New Drawing.Pen(renk, pwdth)
        '-----------------------------------------------------------------------
        x1 = UzantiBasPt1.X * scale1.X - Panpt.X
        y1 = UzantiBasPt1.Y * scale1.Y - Panpt.Y
        x2 = UzantiSonPt1.X * scale1.X - Panpt.X
        y2 = UzantiSonPt1.Y * scale1.Y - Panpt.Y

        Gr.DrawLine(penlinext, x1, -y1, x2, -y2)

        x1 = UzantiBasPt2.X * scale1.X - Panpt.X
        y1 = UzantiBasPt2.Y * scale1.Y - Panpt.Y
        x2 = UzantiSonPt2.X * scale1.X - Panpt.X
        y2 = UzantiSonPt2.Y * scale1.Y - Panpt.Y
        Gr.DrawLine(penlinext, x1, -y1, x2, -y2)

        Dim ang As New Arc
        Dim Pt1 As New Vector
        Dim Pt2 As New Vector
        Dim delta As Double
        ang.Center.X = firstreferencepoint.X
        ang.Center.Y = firstreferencepoint.Y
        ang._StartAngle = Angular1 * Math.PI / 180
        ang._EndAngle = angular2 * Math.PI / 180
        ang._Radius = offset
        If ang._StartAngle > ang._EndAngle Then ang._EndAngle += 2 * Math.PI
        delta = Math.Abs(ang._StartAngle - ang._EndAngle) / segmentsayisi
        If delta > 0.00001 Then
            ' Each loop step draws one chord with pen1. The closing chord joins the last step's
            ' Pt2 to the exact end angle, covering the gap left because the loop stops one step
            ' short.
            For i As Double = ang._StartAngle To ang._EndAngle - delta Step delta
                '---------------------------------------------------------------
                'Bu bolum boyutlandirma cizgisini parca parca cizmek icin.
                'Once acilar kullanilarak noktalar olusturuluyor (Pt1 ve Pt2)
                '---------------------------------------------------------------
                Pt1.X = ang.Center.X + ang._Radius * Math.Cos(i)
                Pt1.Y = ang.Center.Y + ang._Radius * Math.Sin(i)
                Pt2.X = ang.Center.X + ang._Radius * Math.Cos(i + delta)
                Pt2.Y = ang.Center.Y + ang._Radius * Math.Sin(i + delta)


                '--------------------------------------------------------------
                'Scale ediliyor ve gercek bir grafik noktasi olan x1 ve y1 
                'bulunuyor.
                '---------------------------------------------------------------

                x1 = Pt1.X * scale1.X - Panpt.X
                y1 = Pt1.Y * scale1.Y - Panpt.Y
                x2 = Pt2.X * scale1.X - Panpt.X
                y2 = Pt2.Y * scale1.Y - Panpt.Y
                Gr.DrawLine(pen1, x1, -y1, x2, -y2)

            Next
            Pt1.X = ang.Center.X + ang._Radius * Math.Cos(ang._EndAngle)
            Pt1.Y = ang.Center.Y + ang._Radius * Math.Sin(ang._EndAngle)
            x1 = Pt1.X * scale1.X - Panpt.X
            y1 = Pt1.Y * scale1.Y - Panpt.Y
            x2 = Pt2.X * scale1.X - Panpt.X
            y2 = Pt2.Y * scale1.Y - Panpt.Y
            Gr.DrawLine(pen1, x1, -y1, x2, -y2)
        End If

        '--------------------Dimension line width---------------------------
        If CType(ActiveDoc1.PaperSpace, Boolean) = True Then
            renk = Drawing.Color.Black
        Else
            Select Case MyDimStyle.DimLineColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    renk = Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    renk = Drawing.Color.FromArgb(MyDimStyle.DimLineColor.R, MyDimStyle.DimLineColor.G, MyDimStyle.DimLineColor.B)
            End Select
            If renk.R = 255 And renk.G = 255 And renk.B = 255 Then
                renk = Drawing.Color.Black
            End If
        End If
        penlinedim = New Drawing.Pen(renk, pwdth)
        '-----------------------------------------------------------------------


        pw1 = MyDimStyle.ArrowSize * MyDimStyle.DimScaleOverall * scale1.X
        x1 = DimP1.X * scale1.X - Panpt.X
        y1 = DimP1.Y * scale1.Y - Panpt.Y
        ' The arrow is printed in a translated and rotated transform. The angle is negated because
        ' Y is flipped, and ResetTransform clears it before the next arrow.
        Gr.TranslateTransform(x1, -y1)
        Gr.RotateTransform(-(Dimp1_text.X + 180))
        MyDimStyle.DimArrow1.Print(Gr, penlinedim, Panpt, New Vector(pw1, pw1, pw1))
        Gr.ResetTransform()


        x1 = DimP2.X * scale1.X - Panpt.X
        y1 = DimP2.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(x1, -y1)
        Gr.RotateTransform(-(Dimp2_text.X + 180))
        MyDimStyle.DimArrow2.Print(Gr, penlinedim, Panpt, New Vector(pw1, pw1, pw1))
        Gr.ResetTransform()


        If CType(ActiveDoc1.PaperSpace, Boolean) = True Then
            renk = Drawing.Color.Black
        Else
            Select Case MyDimStyle.TextColor.Index
                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                    renk = Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                Case Else
                    renk = Drawing.Color.FromArgb(MyDimStyle.TextColor.R, MyDimStyle.TextColor.G, MyDimStyle.TextColor.B)
            End Select
            If renk.R = 255 And renk.G = 255 And renk.B = 255 Then
                renk = Drawing.Color.Black
            End If
        End If
        ' Text height follows the same rule as DimDataUpdate, so print and screen sizes match.
        Dim fntsize As Double = MyDimStyle.TextStyle.FontSize
        If fntsize = 0 Then fntsize = 1
        TextObj.Height = MyDimStyle.TextHeight * fntsize * MyDimStyle.DimScaleOverall
        TextObj.Selected = Selected
        TextObj.TextStyle = MyDimStyle.TextStyle
        penlinedim = New Drawing.Pen(renk, pwdth)
        TextObj.Print(Gr, penlinedim, Panpt, scale1)
    End Sub

    ''' <summary>
    ''' Returns three entries in order: colour index, layer, lineweight.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        ' (0)	 Color
        ' (1)	 Layer
        ' (2)	 Line type
        ' (3)	 Geometry
        ' (4)	 LineType scale
        ' (5)	 Lineweight

        Dim p As New ArrayList
        p.Add(_Color.Index)
        p.Add(Layer)
        p.Add(_LineWeight)
        Prop = p
    End Sub
    ''' <summary>
    ''' Each slot is applied only when its string differs from Tanimsiz; slots 0, 1 and 4 are read,
    ''' as colour, layer and lineweight.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)

        ' (0)	 Color
        ' (1)	 Layer
        ' (2)	 Line type
        ' (3)	 Geometry
        ' (4)	 LineType scale
        ' (5)	 Lineweight

        If Not Prop(0).ToString = Tanimsiz Then _Color.Index = CType(Prop(0), Short)

        If Not Prop(1).ToString = Tanimsiz Then Layer = CType(Prop(1), String)

        If Not Prop(4).ToString = Tanimsiz Then _LineWeight = CType(Prop(4), Integer)


    End Sub
    <System.ComponentModel.DisplayName("Dimention Style")> _
    <System.ComponentModel.TypeConverter(GetType(UITypeEditor_DimStyles))> _
    <System.ComponentModel.Category("Styles")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property Style As String
        Get
            Style = MyDimStyle.name
        End Get
        Set(ByVal value As String)
            ' Unlike the constructor, an unknown style name has no fallback here; the new style is
            ' applied immediately by recomputing geometry and the display list.
            MyDimStyle = ActiveDoc1.dimensionStyles.Item(value)

            DimDataUpdate()
            regen()
            BBoxupdate()
        End Set
    End Property

    <System.ComponentModel.DisplayName("Text Override")> _
    <System.ComponentModel.Category("User Text")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property TextOverride As String
        Get
            TextOverride = userText
        End Get
        Set(ByVal value As String)
            ' Setting the override rebuilds the text and the display list at once; a value equal
            ' to raltafen.Tanimsiz brings back the generated angle text.
            userText = value
            BBoxupdate()
            DimDataUpdate()
            regen()

        End Set
    End Property

End Class
