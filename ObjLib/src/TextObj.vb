' Holds one text entity's string, style, size, origin and angles, and draws it glyph by glyph from
' the style's font table with OpenGL, compiled into the display list named by ID. The constructor
' rewrites control sequences in the string, then runs BBoxupdate (which calls BBoxupdate2, then
' GetRealBoundingBox) before regen, so the corners and box exist before the list is compiled.
' Drawing, caret hit-testing and printing share one layout rule: a running x grows by each glyph's
' BBoxGen.X × FontSize. Move, Rotate and Mirror change Origin or Angle, draw, and restore them;
' their End forms keep the change and rebuild. Every property setter calls regen and then
' BBoxupdate.
Imports System.ComponentModel
Imports Tao.OpenGl
Imports A
Public Class TextObj : Inherits Entity
    ''' <summary>
    ''' Insertion point. drawalt translates to it, and the corners in Points are relative to it.
    ''' </summary>
    Public Origin As Vector
    ''' <summary>
    ''' When True, drawalt sets polygon fill mode and draws non-single-line glyphs solid. When False
    ''' it draws their outlines instead, and Print skips them.
    ''' </summary>
    Public _Filled As Boolean = True
    Public _Fillcolor As AciColor
    Public _Border As Boolean
    ''' <summary>
    ''' When True, non-single-line glyphs also get an outline drawn over the fill. Move forces it
    ''' True only for its preview.
    ''' </summary>
    Public Outline As Boolean
    Public TextStyle As TextStylesInfo
    ''' <summary>
    ''' Scales every glyph advance and height. A character equal to Ef_2 advances by 0.4 × FontSize.
    ''' </summary>
    Public FontSize As Single
    Public textStr As String
    ''' <summary>
    ''' Rotation in degrees about X, Y and Z, applied in that order in drawalt. Only Z is exposed,
    ''' through the Rotation property.
    ''' </summary>
    Public Angle As Vector
    ''' <summary>
    ''' A negative X component shifts the drawing start right by the box width, both in drawalt and
    ''' in Print.
    ''' </summary>
    Public Scale As New Vector(1.0, 1, 1)
    Public OzelRenk As Integer
    Public AttributeName As String = BF
    ''' <summary>
    ''' Four corners relative to Origin, in the order (0,0), (MaxX,0), (MaxX,MaxY), (0,MaxY).
    ''' BBoxupdate2 fills them and GetRealBoundingBox places them in the world.
    ''' </summary>
    Public Points(3) As Vector
    ''' <summary>
    ''' Caret indexes from 0 to the text length. Index n sits after character n. drawalt orders the
    ''' pair so the smaller is the selection start, and BeamPos2 decides where the caret is drawn.
    ''' </summary>
    Public BeamPos, BeamPos2 As Integer
    ''' <summary>
    ''' Prefix put before every glyph key in drawalt, Print and GetBeamPosition. regen picks it from
    ''' the style's FontStyle.
    ''' </summary>
    Private fontbold As String = BF
    'Code is Created To enact a 'stupid' beam moving over it. 
    Public EditMode As Boolean ' while Editing the text 
    Public TimerFlashDurum As Integer
    ''' <summary>
    ''' RGB components used for the caret lines.
    ''' </summary>
    Public BeamColor As Vector
    ''' <summary>
    ''' Leaves every field at its declared default. Clone creates one of these but replaces it at
    ''' once with a memberwise copy.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' Copies the arguments and sets the fill colour to AciColor(256). It then rewrites the string,
    ''' measures it and compiles it. The order matters: BBoxupdate must set Points and BOundingBox
    ''' before regen compiles the list, because drawalt reads the box width when Scale.X is
    ''' negative.
    ''' </summary>
    Sub New(ByVal Pt As Vector, ByVal Tp As Integer, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight, ByVal TextStyle1 As TextStylesInfo, ByVal fontSize1 As Single, ByVal StringText As String, ByVal angle1 As Vector, ByVal MText1 As Boolean)
        Origin = Pt
        Type = EntTypes.ent_Text
        Me.ID = ID
        _Layer = LayerName
        Me.FontSize = fontSize1
        Me.TextStyle = TextStyle1
        Me.textStr = StringText
        Me.Angle = angle1
        _Color = colors
        _Fillcolor = New AciColor(CShort(256))
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Dim Text1 As String = textStr
        Dim InstrRetVal As Integer
        Dim ControlString As String
        'Every next Line is being written so that the StringText Coming from It Is compatible to Viewer and  displayed Correctly.
        While True
            ' Each pass finds the marker aCr_2 and uses the character two positions after the
            ' marker's start to pick one pair. It then replaces every occurrence of that pair's
            ' search string across the whole text. The loop ends when no marker is left.
            InstrRetVal = InStr(Text1, aCr_2, CompareMethod.Binary)
            If InstrRetVal = 0 Then Exit While
            ControlString = Mid(Text1, InstrRetVal + 2, 1)
            Select Case ControlString
                Case wy_2
                    Text1 = Replace(Text1, aCs, aCT, 1, -1, CompareMethod.Binary)
                Case aBD
                    Text1 = Replace(Text1, aCt_2, aCU, 1, -1, CompareMethod.Binary)
                Case aCS_2
                    Text1 = Replace(Text1, aCu_2, aCV, 1, -1, CompareMethod.Binary)
                Case aBL_3
                    Text1 = Replace(Text1, aCv_2, aCT, 1, -1, CompareMethod.Binary)
                Case aBP_3
                    Text1 = Replace(Text1, aCW, aCU, 1, -1, CompareMethod.Binary)
                Case XX
                    Text1 = Replace(Text1, aCw_2, aCV, 1, -1, CompareMethod.Binary)
                ' An unrecognised selector ends the loop, leaving that marker and any later ones
                ' in the text as they are.
                Case Else
                    Exit While
            End Select
        End While
        'BBox Should be Updated before Drawing Text.
        textStr = Text1
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub
    ''' <summary>
    ''' Faster function for drawing objects.Generally calls a display list.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Draw()
        ' regen compiles a list only when ID is nonzero. With ID 0 there is no list, so the
        ' geometry is issued directly each time.
        If ID <> 0 Then
            Gl.glCallList(ID)
        Else
            drawalt() ' function is called with the actual code of drawing.
        End If
    End Sub
    ''' <summary>
    ''' Updates the BoundingBox of the Object.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        ' The ±1e11 sentinels make the first corner replace both extremes. Only X and Y are
        ' tracked, so Z never affects the box.
        Dim BBoxDn As Vector
        BBoxDn.X = 1.0E+11
        BBoxDn.Y = 1.0E+11
        Dim BBoxUp As Vector
        BBoxUp.X = -1.0E+11
        BBoxUp.Y = -1.0E+11
        ' Corner points are rebuilt on every call, then rotated and translated. A change of
        ' text, size or style therefore resizes the corners here.
        BBoxupdate2()
        Dim Pts(3) As Vector
        ' World-space corners, already rotated by Rotation and shifted by Origin.
        GetRealBoundingBox(Pts(0), Pts(1), Pts(2), Pts(3))
        For cnt1 As Integer = 0 To 3
            If Pts(cnt1).X < BBoxDn.X Then BBoxDn.X = Pts(cnt1).X
            If Pts(cnt1).Y < BBoxDn.Y Then BBoxDn.Y = Pts(cnt1).Y
            If Pts(cnt1).X > BBoxUp.X Then BBoxUp.X = Pts(cnt1).X
            If Pts(cnt1).Y > BBoxUp.Y Then BBoxUp.Y = Pts(cnt1).Y
        Next
        Dim width1, height1 As Double
        width1 = Math.Abs(BBoxDn.X - BBoxUp.X)
        height1 = Math.Abs(BBoxDn.Y - BBoxUp.Y)
        ' A degenerate extent is widened to 0.01. For example, if TextStyle is Nothing,
        ' BBoxupdate2 leaves Points untouched; when all four entries are still zero vectors, every
        ' corner lands on Origin and the box becomes 0.01 × 0.01.
        If width1 < 0.001 Then width1 = 0.01
        If height1 < 0.001 Then height1 = 0.01
        BOundingBox.X = BBoxDn.X
        BOundingBox.Y = BBoxDn.Y
        BOundingBox.Width = width1
        BOundingBox.Height = height1
    End Sub
    ''' <summary>
    ''' Updates the corner points of the text, relative to its origin.
    ''' </summary>
    ''' <remarks>lineweight is Completely Avoided.</remarks>
    Public Sub BBoxupdate2()
        ' Without a style there is no font table to measure, so Points keeps whatever it held
        ' before.
        If TextStyle Is Nothing Then Return
        Dim BBoxDn As Vector
        Dim BBoxUp As Vector
        BBoxDn.X = 1.0E+11
        BBoxDn.Y = 1.0E+11
        BBoxUp.X = -1.0E+11
        BBoxUp.Y = -1.0E+11
        Dim StringText() As String = {Me.textStr}
        Dim width1 As Double = 0
        Dim height1 As Double = 0
        Dim szoom As Double = FontSize
        ' Glyphs are looked up under xa & code, without the fontbold prefix that drawalt uses.
        ' Ef_2 adds 0.4 × FontSize, and a found glyph adds BBoxGen.X × FontSize. sT, codes up to
        ' 33 and missing glyphs add nothing. Example: FontSize 2.5 and two glyphs of BBoxGen.X 0.6
        ' and 0.5 give 1.5 + 1.25 = 2.75.
        For Lenghts As Integer = 1 To Len(Me.textStr) 'For Every single line in it, the definitions are being updated to the Font.
            Dim A2 As String = Mid(Me.textStr, Lenghts, 1)
            If A2 = Ef_2 Then width1 += 0.4 * szoom
            Dim swidth1 As Double = 0 'to Store a constant width for Space 
            If A2 <> Ef_2 And A2 <> sT And Asc(A2) > 33 Then 'If we do not use this Statement, our Program will try, to 'draw' every single 'space' in it. 
                Dim FontSymbol1 As Byte = Asc(A2) 'THis Create stores ASCII value of that symbol if it is available in our Library.
                If TextStyle.AlnoRenFont.Fontlar.Contains(xa & FontSymbol1) Then
                    Dim str As Fonts = TextStyle.AlnoRenFont.Fontlar.Item(xa & FontSymbol1) ' if it is , it will be available in the Text as shall be stored in  
                    If Not str Is Nothing Then
                        ' Writes into the glyph object held by the style's font table. Every text
                        ' that uses the same style shares these x and y values.
                        str.x = width1 ' We have to compare x cord. of that Symbol for our Different Defined  Points.
                        str.y = 0
                        height1 = str.BBoxGen.Y * FontSize
                        swidth1 = str.BBoxGen.X * FontSize ' Bboxgen.x is bcoz Every Coordinate and Definition used for Drawing Font is Stored in it .
                        width1 += swidth1
                    End If
                End If
            End If
            If BBoxUp.X < width1 Then
                BBoxUp.X = width1
            End If
            If BBoxUp.Y < height1 Then
                BBoxUp.Y = height1
            End If
            If BBoxDn.X > Me.Origin.X + width1 Then
                BBoxDn.X = Me.Origin.X + width1
            End If
            If BBoxDn.Y > Me.Origin.Y + height1 Then
                BBoxDn.Y = Me.Origin.Y + height1
            End If
        Next
        Dim MaxX As Double = BBoxUp.X
        Dim Maxy As Double = BBoxUp.Y
        ' An empty or unmeasured string leaves the top-right at the −1e11 sentinel or near zero.
        ' MaxX and Maxy then become 4.0, so even empty text has a 4 × 4 box.
        If MaxX < 0.001 Then MaxX = 4.0
        If Maxy < 0.001 Then Maxy = 4.0
        ' A width above 1e10 in magnitude is replaced by a fixed box 10 wide and 2.5 tall.
        If Math.Abs(MaxX) > 1.0E+10 Then
            BBoxDn = Me.Origin
            MaxX = 10.0
            Maxy = 2.5
        End If
        ' Corners are unrotated and relative to Origin. GetRealBoundingBox applies Rotation and
        ' Origin, so Points must be refreshed here first.
        Points(0) = New Vector(0, 0, 0)
        Points(1) = New Vector(MaxX, 0, 0)
        Points(2) = New Vector(MaxX, Maxy, 0)
        Points(3) = New Vector(0, Maxy, 0)
    End Sub
    ''' <summary>
    ''' Passes each stored corner to H.GetRotatedVector with axis (0,0,1) and Rotation converted
    ''' from degrees to radians (90 gives π/2). It then adds Origin's X and Y. Z is returned as
    ''' GetRotatedVector gives it, without Origin.Z.
    ''' </summary>
    Public Sub GetRealBoundingBox(ByRef Pt1 As Vector, ByRef Pt2 As Vector, ByRef Pt3 As Vector, ByRef Pt4 As Vector)
        Dim pts0 As Vector = Points(0), pts1 As Vector = Points(1), pts2 As Vector = Points(2), pts3 As Vector = Points(3)
        Dim BText As New Vector(0, 0, 0)
        Dim BTextEksen As New Vector(0, 0, 1)
        Dim BTextAci As Double = Me.Rotation * Math.PI / 180.0
        Pt1 = H.GetRotatedVector(pts0, BTextEksen, BTextAci)
        Pt2 = H.GetRotatedVector(pts1, BTextEksen, BTextAci)
        Pt3 = H.GetRotatedVector(pts2, BTextEksen, BTextAci)
        Pt4 = H.GetRotatedVector(pts3, BTextEksen, BTextAci)
        Pt1.X += Origin.X
        Pt1.Y += Origin.Y
        Pt2.X += Origin.X
        Pt2.Y += Origin.Y
        Pt3.X += Origin.X
        Pt3.Y += Origin.Y
        Pt4.X += Origin.X
        Pt4.Y += Origin.Y
    End Sub
    Public Overrides Sub regen()
        ' With no line type set, both the line type and the layer are read from ActiveDoc1 through
        ' late-bound CallByName chains.
        If MyLineType Is Nothing Then
            MyLineType = CType(CallByName(ActiveDoc1, CJ, CallType.Get, 1), CizgiTipi)
            _Layer = CType(CallByName(CallByName(CallByName(ActiveDoc1, Cg, CallType.Get), CH, CallType.Get), Dt, CallType.Get, Bt), Layers)
        End If
        ' Rebuilding the list always clears the selection flag.
        Selected = False
        ' FontStyle must match exactly. Bold, Italic and Bold Or Italic each get their own prefix,
        ' and any other combination, such as Bold with Underline, keeps BF. TextStyle must be set
        ' before regen runs.
        fontbold = BF
        Select Case TextStyle.FontStyle
            Case FontStyle.Bold
                fontbold = CP
            Case FontStyle.Italic
                fontbold = Xw
            Case FontStyle.Bold Or FontStyle.Italic
                fontbold = XX
        End Select
        ' The list under this ID is deleted and compiled again from drawalt, so each later Draw
        ' replays the current geometry.
        If ID <> 0 Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()
        End If
    End Sub
    ''' <summary>
    ''' Actual Code, which is being run or Displayed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub drawalt()
        Gl.glPushMatrix()
        ' Scaling X by a negative value flips the glyphs to the left of the origin. Starting
        ' BOundingBox.Width further right puts them back over Origin.X to Origin.X + width.
        If Scale.X < 0 Then
            Gl.glTranslatef(CSng(Origin.X + BOundingBox.Width), CSng(Origin.Y), CSng(Origin.Z))
        Else
            Gl.glTranslatef(CSng(Origin.X), CSng(Origin.Y), CSng(Origin.Z))
        End If
        ' On the matrix stack the last rotation, about Z, is the first one applied to the glyph
        ' vertices.
        Gl.glRotated(Angle.X, 1.0, 0.0, 0.0)
        Gl.glRotated(Angle.Y, 0.0, 1.0, 0.0)
        Gl.glRotated(Angle.Z, 0.0, 0.0, 1.0)
        ' A zero widthFactor counts as 1. isBackward negates it and isUpsideDown negates Y.
        ' Example: widthFactor 0.8 with isBackward and Scale.X 1 gives an X scale of −0.8. Unlike
        ' a negative Scale.X, these flips get no compensating translation.
        Dim widthf As Double = TextStyle.widthFactor
        If widthf = 0 Then widthf = 1.0
        Dim upside As Double = 1.0
        If TextStyle.isUpsideDown Then upside = -1.0
        If TextStyle.isBackward Then widthf *= -1.0
        Gl.glScalef(CSng(Scale.X * widthf), CSng(Scale.Y * upside), CSng(Scale.Z))
        ' Fill mode is set only when filled. Otherwise the polygon mode already in effect stays as
        ' it is.
        If _Filled = True Then
            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
        End If
        Dim cumle = Me.textStr
        Dim Total As Double = 0
        ' Same advance rule as BBoxupdate2, but with the fontbold-prefixed key. Total ends as the
        ' drawn width. Underline and strikeout use it, unless EditMode recomputes it in the loop
        ' below.
        For i As Integer = 1 To Len(cumle)
            Dim harf As String = Mid(cumle, i, 1)
            If harf = Ef_2 Then Total += 0.4 * FontSize
            If harf <> Ef_2 And harf <> sT And Asc(harf) > 33 Then
                Dim harfkod As Byte = Asc(harf)
                If TextStyle.AlnoRenFont.Fontlar.Contains(fontbold & xa & harfkod) Then

                    Dim str As Fonts = TextStyle.AlnoRenFont.Fontlar.Item(fontbold & xa & harfkod)
                    If Not str Is Nothing Then
                        ' Each glyph is placed by writing x, y, z and the style's oblique angle
                        ' into the shared glyph object before it is drawn.
                        str.x = Total
                        str.y = 0
                        str.ObliqAngle = TextStyle.obliqueAngle
                        str.z = 0
                        ' Single-line glyphs always use Draw. Other glyphs use Draw when filled
                        ' and DrawOutline when not, and get an extra outline pass when Outline is
                        ' True.
                        If str.SingleLine Then
                            str.Draw(0, FontSize, FontSize)
                        Else
                            If _Filled = True Then
                                str.Draw(0, FontSize, FontSize)
                            Else
                                str.DrawOutline(0, FontSize, FontSize)
                            End If
                            If Outline = True Then
                                str.DrawOutline(0, FontSize, FontSize)
                            End If
                        End If
                        Total += str.BBoxGen.X * FontSize
                    End If
                End If
            End If
        Next
        If EditMode Then
            Dim BPos1, BPos2 As Integer, aX, ayy, aW, aH As Double
            If EditMode = True Then
                ' The highlight covers characters BPos1 + 1 through BPos2, whichever end was set
                ' first. Example: BeamPos 5 and BeamPos2 2 highlight characters 3, 4 and 5.
                BPos1 = BeamPos
                BPos2 = BeamPos2
                If BPos1 > BPos2 Then
                    BPos1 = BeamPos2
                    BPos2 = BeamPos
                End If
            End If
            ' Total is rebuilt here together with aX and aW, the left edge and width of the
            ' current character, which the highlight and caret use.
            Total = 0.0
            ' osizX is 5 divided by a value read late-bound from ActiveDoc1. It sets the caret's
            ' offset from the character and the length of its end bars.
            Dim osizX As Double = 5 / CallByName(CallByName(CallByName(CallByName(ActiveDoc1, Cg, CallType.Get), iq, CallType.Get), iR, CallType.Get), [If], CallType.Get)
            Dim harf As String, sfont As Fonts = Nothing
            For i As Integer = 1 To Len(Me.textStr)  'For Every single line in it, the definitions are being updated to the Font.
                harf = Mid(Me.textStr, i, 1)
                If harf = Ef_2 Then
                    aX = Total
                    aW = 0.4 * FontSize
                    Total += 0.4 * Me.FontSize
                End If
                ' This loop looks up every character except Ef_2, including sT and codes up to 33.
                ' When no glyph is found, aX and aW keep the previous character's values.
                If harf <> Ef_2 Then
                    Dim harfkod1 As Byte = Asc(harf) 'THis Create stores ASCII value of that symbol if it is available in our Library.
                    If TextStyle.AlnoRenFont.Fontlar.Contains(fontbold & xa & harfkod1) Then
                        sfont = TextStyle.AlnoRenFont.Fontlar.Item(fontbold & xa & harfkod1)
                        If Not sfont Is Nothing Then
                            aX = Total
                            ayy = 0
                            aW = sfont.BBoxGen.X * FontSize
                            Total += sfont.BBoxGen.X * FontSize
                        End If
                    End If
                End If

                ' Each selected character gets a quad of RGBA (0.2, 0.2, 0.9, 0.6), FontSize tall
                ' from ayy, which stays 0.
                If BPos1 <> BPos2 Then
                    If i > BPos1 And i <= BPos2 Then
                        Gl.glColor4f(0.2F, 0.2F, 0.9F, 0.6F)
                        Dim W As Double = aW, Xc As Double = aX
                        '以实体方式 
                        Gl.glBegin(Gl.GL_POLYGON)
                        Gl.glVertex3f(CSng(Xc), CSng(ayy), 0.0F)
                        Gl.glVertex3f(CSng(Xc + W), CSng(ayy), 0.0F)
                        Gl.glVertex3f(CSng(Xc + W), CSng(ayy + Me.FontSize), 0.0F)
                        Gl.glVertex3f(CSng(Xc), CSng(ayy + Me.FontSize), 0.0F)
                        Gl.glEnd()
                    End If
                End If
                ' TimerFlashDurum works as a flag here: a nonzero value draws the caret and 0
                ' hides it. The caret sits osizX × 2 left of character BeamPos2 + 1. With BeamPos2
                ' equal to the text length the caret sits osizX × 2 left of the end of the text.
                If ((i = BeamPos2 + 1) Or (i = BeamPos2 And i = Len(Me.textStr))) And TimerFlashDurum Then
                    Gl.glColor3f(BeamColor.X, BeamColor.Y, BeamColor.Z)
                    ' When the caret goes after the last character, x comes from Total, the end of
                    ' the text, instead of aX. The caret is a vertical line from ayy − osizX to
                    ' ayy + FontSize + osizX, with bars 2 × osizX long at both ends. Example: with
                    ' length 4 and BeamPos2 4, it is drawn at i = 4, at Total − 2 × osizX.
                    Dim arrow1X = If(i = BeamPos2, Total, aX) - (osizX * 2.0), arrowY = ayy - osizX, arrowY2 = ayy + FontSize + osizX
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(CSng(arrow1X), CSng(arrowY), 0.0F)
                    Gl.glVertex3f(CSng(arrow1X), CSng(arrowY2), 0.0F)
                    Gl.glVertex3f(CSng(arrow1X - osizX), CSng(arrowY), 0.0F)
                    Gl.glVertex3f(CSng(arrow1X + osizX), CSng(arrowY), 0.0F)
                    Gl.glVertex3f(CSng(arrow1X - osizX), CSng(arrowY2), 0.0F)
                    Gl.glVertex3f(CSng(arrow1X + osizX), CSng(arrowY2), 0.0F)
                    Gl.glEnd()
                End If
            Next
        End If
        ' For non-single-stroke fonts the underline is a quad 0.1 × FontSize thick below the
        ' descent line, running from −0.2 × FontSize to Total. Example: FontSize 10, CellDescent
        ' 0.2 and Total 50 give corners (−2, −3) and (50, −2).
        If TextStyle.isUnderline Then
            If TextStyle.AlnoRenFont.isSingleStroke = False Then
                Dim linethick As Double = 0.1 * FontSize, gap2 As Double = 0.2 * FontSize
                Dim p3 As New Vector(-gap2, -TextStyle.AlnoRenFont.CellDescent * FontSize - linethick, 0)
                Dim p4 As Vector = p3 + New Vector(Total + gap2, 0, 0)
                Dim p5 As Vector = p4 + New Vector(0, linethick, 0)
                Dim p6 As Vector = p5 + New Vector(-Total - gap2, 0, 0)
                Gl.glBegin(Gl.GL_POLYGON)
                Gl.glVertex2f(CSng(p3.X), CSng(p3.Y))
                Gl.glVertex2f(CSng(p4.X), CSng(p4.Y))
                Gl.glVertex2f(CSng(p5.X), CSng(p5.Y))
                Gl.glVertex2f(CSng(p6.X), CSng(p6.Y))
                Gl.glEnd()
            Else
                ' Single-stroke fonts get one line at −CellDescent × FontSize instead of a quad,
                ' from −gap2 to Total + gap2.
                Dim gap2 As Double = 0.2 * FontSize
                Dim p3 As New Vector(0, -TextStyle.AlnoRenFont.CellDescent * FontSize, 0)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex2f(CSng(p3.X - gap2), CSng(p3.Y))
                Gl.glVertex2f(CSng(p3.X + Total + gap2), CSng(p3.Y))
                Gl.glEnd()
            End If
        End If
        ' The quad's bottom is at (EmHeight − CellDescent) × FontSize × 0.5 − linethick. The
        ' single-stroke line uses (EmHeight − 2 × CellDescent) × FontSize × 0.5. Example: EmHeight
        ' 1, CellDescent 0.2 and FontSize 10 give a quad from y = 3 to 4 and a line at 3.
        If TextStyle.isStrikeout Then
            If TextStyle.AlnoRenFont.isSingleStroke = False Then
                Dim linethick As Double = 0.1 * FontSize, gap2 As Double = 0.2 * FontSize
                Dim p3 As New Vector(-gap2, (TextStyle.AlnoRenFont.EmHeight - TextStyle.AlnoRenFont.CellDescent) * FontSize * 0.5 - linethick, 0)
                Dim p4 As Vector = p3 + New Vector(Total + gap2, 0, 0)
                Dim p5 As Vector = p4 + New Vector(0, linethick, 0)
                Dim p6 As Vector = p5 + New Vector(-Total - gap2, 0, 0)
                Gl.glBegin(Gl.GL_POLYGON)
                Gl.glVertex2f(CSng(p3.X), CSng(p3.Y))
                Gl.glVertex2f(CSng(p4.X), CSng(p4.Y))
                Gl.glVertex2f(CSng(p5.X), CSng(p5.Y))
                Gl.glVertex2f(CSng(p6.X), CSng(p6.Y))
                Gl.glEnd()
            Else
                Dim gap2 As Double = 0.2 * FontSize
                Dim p3 As New Vector(0, (TextStyle.AlnoRenFont.EmHeight - TextStyle.AlnoRenFont.CellDescent * 2) * FontSize * 0.5, 0)
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex2f(CSng(p3.X - gap2), CSng(p3.Y))
                Gl.glVertex2f(CSng(p3.X + Total + gap2), CSng(p3.Y))
                Gl.glEnd()
            End If
        End If
        Gl.glPopMatrix()
    End Sub
    ''' <summary>
    ''' Moves p1 into the text's frame by subtracting Origin and passing the result to
    ''' H.GetRotatedVector with angle −Rotation. It then advances through the characters until X
    ''' falls left of a character's midpoint. The index before that character goes into both beam
    ''' fields. Example: glyph widths 2 and 3 give 0 for X = 0.5, 1 for X = 1.5 and 2 for X = 4.
    ''' </summary>
    Public Function GetBeamPosition(ByVal p1 As Vector) As Integer
        Dim fHeight As Double = FontSize
        Dim pt As Vector = H.GetRotatedVector(p1 - Origin, New Vector(0, 0, 1), (-Rotation) * Math.PI / 180.0)
        Dim Total As Double = 0.0
        Dim harfwidth As Double = 0.0
        For i As Integer = 1 To Me.textStr.Length
            Dim harf As String = Mid(Me.textStr, i, 1)
            If harf = Ef_2 Then Total += 0.4 * fHeight
            harfwidth = 0.0
            If harf <> Ef_2 And harf <> sT And Asc(harf) > 33 Then
                Dim FontSymbol1 As Byte = Asc(harf)
                Dim str As Fonts = Nothing
                If TextStyle.AlnoRenFont.Fontlar.Contains(fontbold & xa & FontSymbol1) Then str = TextStyle.AlnoRenFont.Fontlar.Item(fontbold & xa & FontSymbol1)
                If Not str Is Nothing Then
                    str.x = Total
                    str.y = 0
                    harfwidth = str.BBoxGen.X * FontSize 'Bboxgen.x is bcoz Every Coordinate and Definition used for Drawing Font is Stored in it .
                    Total += harfwidth
                End If
            End If
            ' For an Ef_2 character harfwidth is still 0 at this test, so the threshold is the end
            ' of its 0.4 × FontSize advance. Y plays no part.
            If pt.X < (Total - harfwidth / 2.0) Then
                If harf = Ef_2 Then harfwidth = 0.4 * fHeight
                BeamPos = i - 1
                BeamPos2 = i - 1
                Return BeamPos
            End If
        Next
        ' A point past every midpoint, or empty text, puts the caret after the last character.
        BeamPos = Me.textStr.Length
        BeamPos2 = Me.textStr.Length
        Return BeamPos
    End Function
    ''' <summary>
    ''' Each GetBeamPosition call overwrites both beam fields. b1 is therefore saved from the first
    ''' call and written back afterwards, leaving BeamPos from p1 and BeamPos2 from p2.
    ''' </summary>
    Public Function GetBeamPositionSelected(ByVal p1 As Vector, p2 As Vector) As Vector
        GetBeamPosition(p1)
        Dim b1 As Integer = BeamPos
        GetBeamPosition(p2)
        Dim b2 As Integer = BeamPos2
        BeamPos = b1
        If BeamPos < 0 Then BeamPos = 0
    End Function
    ''' <summary>
    ''' Sets the field or fields chosen by beamm to no: 1 sets BeamPos, 2 sets BeamPos2 and 3 sets
    ''' both. It then returns BeamPos. The return depends only on no and beamm. Values from 1 to the
    ''' length are handled when i reaches no, and 0 or values past the length after the loop. A
    ''' negative no changes nothing and returns 0.
    ''' </summary>
    Public Function GetBeamPositionFromInt(ByVal no As Integer, ByVal beamm As Integer) As Integer
        Dim fHeight As Double = FontSize
        Dim Total As Double = 0.0
        Dim harfwidth As Double = 0.0
        Dim Fon1 As Fonts = Nothing
        For i As Integer = 1 To Me.textStr.Length
            Dim harf As String = Mid(Me.textStr, i, 1)
            If harf = Ef_2 Then Total += 0.4 * fHeight
            harfwidth = 0.0
            If harf <> Ef_2 And harf <> sT And Asc(harf) > 33 Then
                Dim FontSymbol1 As Byte = Asc(harf)
                If TextStyle.AlnoRenFont.Fontlar.Contains(xa & FontSymbol1) Then
                    Fon1 = TextStyle.AlnoRenFont.Fontlar.Item(xa & FontSymbol1)
                Else
                    ' A character missing from the table is measured with the glyph stored under
                    ' xa & 39.
                    Fon1 = TextStyle.AlnoRenFont.Fontlar.Item(xa & 39)
                End If
                If Not Fon1 Is Nothing Then
                    Fon1.x = Total
                    Fon1.y = 0
                    If harf <> Ef_2 Then
                        harfwidth = Fon1.BBoxGen.X * FontSize 'Bboxgen.x is bcoz Every Coordinate and Definition used for Drawing Font is Stored in it .
                        Total += harfwidth
                    End If
                End If
            End If
            If i = no Then
                If beamm = 1 Then BeamPos = no
                If beamm = 2 Then BeamPos2 = no
                If beamm = 3 Then BeamPos = no : BeamPos2 = no
                Return BeamPos
            End If
        Next
        If no = 0 Then
            If beamm = 1 Then BeamPos = no
            If beamm = 2 Then BeamPos2 = no
            If beamm = 3 Then BeamPos = no : BeamPos2 = no
            Return Me.BeamPos
        ElseIf no > Me.textStr.Length Then
            If beamm = 1 Then BeamPos = no
            If beamm = 2 Then BeamPos2 = no
            If beamm = 3 Then BeamPos = no : BeamPos2 = no
            Return Me.BeamPos
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Preview only. It shifts Origin, draws once with Outline forced True, then restores Outline
    ''' and Origin. No field keeps the change and the display list is not rebuilt.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim Pt3 = Me.Origin
        Origin.X += dx
        Origin.Y += dy
        Origin.Z += dz
        Dim outlineX = Outline
        Outline = True
        drawalt()
        Outline = outlineX
        Origin = Pt3
    End Sub
    ''' <summary>
    ''' Builds a one-line description from fixed pieces, the layer name and the string.
    ''' </summary>
    Public Overrides Function GetList() As String
        Return aCX & abc & _Layer.Name & ss & aCx_2 & textStr & ss
    End Function
    ''' <summary>
    ''' Commits the shift to Origin only. MoveGripEnd follows it with BBoxupdate and regen to
    ''' refresh the box and the list.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Origin.X += dx
        Origin.Y += dy
        Origin.Z += dz
    End Sub
    ''' <summary>
    ''' Preview only. It passes Origin's offset from p1 to H.GetRotatedVector with axis EksenPt2 and
    ''' angle Aci, then adds p1 back. It draws through Draw and restores Origin and Angle.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim pt3 As Vector = Me.Origin - p1
        pt3 = H.GetRotatedVector(pt3, EksenPt2, Aci) + p1
        Dim PtLoc, AngleLoc As Vector
        PtLoc = New Vector(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        Origin = pt3
        AngleLoc = New Vector(Angle.X, Angle.Y, Angle.Z)
        ' Aci is in radians and Angle.Z is in degrees. Example: Aci = π/2 adds 90.
        Angle.Z += Aci * 180.0 / Math.PI

        Draw()
        Origin = PtLoc
        Angle = AngleLoc
    End Sub
    ''' <summary>
    ''' Same placement as Rotate, but kept. BBoxupdate then regen rebuild the corners, box and list.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim ScalePointV = New Vector(1.0, 0, 0)
        Dim pt3 As Vector = Me.Origin - p1
        pt3 = H.GetRotatedVector(pt3, EksenPt2, Aci) + p1
        Origin = pt3
        Angle.Z += (Aci * 180.0 / Math.PI)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' Preview of a mirror across the line through p1 and p2. Origin and Angle are changed, Draw
    ''' runs, and then Origin, Angle and Scale.Y are restored. p1 and p2 must differ, or the
    ''' denominator of lamda is zero.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim PtLoc As Vector = New Vector(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        Dim AngleLoc As Vector = New Vector(Angle.X, Angle.Y, Angle.Z)
        Dim scaleY As Double = Scale.Y
        Dim pt3 As Vector
        ' lamda is the dot product of (Origin − p1) with (p2 − p1), divided by the squared length
        ' of p2 − p1. pinter is therefore the foot of the perpendicular from Origin to the line.
        Dim lamda = ((Origin.X - p1.X) * (p2.X - p1.X) + (Origin.Y - p1.Y) * (p2.Y - p1.Y) + (Origin.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim pinter As New Vector(p1.X + lamda * (p2.X - p1.X), p1.Y + lamda * (p2.Y - p1.Y), p1.Z + lamda * (p2.Z - p1.Z))
        Dim dist As Double
        Dim vect1 As Vector
        Dim vect2 As Vector
        Dim pt4 As Vector
        ' The new origin starts from pinter and steps along pinter − Origin by (Origin −
        ' pinter).norm2().
        dist = (Origin - pinter).norm2()
        vect1 = (pinter - Origin).norm()
        pt4 = pinter + vect1 * dist
        pt3 = pt4
        ' A second point one unit along +X is carried across the line the same way. H.GetAngle
        ' gives calfa, the angle from +X to the direction between the two carried points. Angle.Z
        ' then becomes calfa − Angle.Z.
        Dim Point1 = Me.Origin + New Vector(1.0, 0.0, 0.0)
        lamda = ((Point1.X - p1.X) * (p2.X - p1.X) + (Point1.Y - p1.Y) * (p2.Y - p1.Y) + (Point1.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        pinter = New Vector(p1.X + lamda * (p2.X - p1.X), p1.Y + lamda * (p2.Y - p1.Y), p1.Z + lamda * (p2.Z - p1.Z))
        dist = (Point1 - pinter).norm2()
        vect1 = (pinter - Point1).norm()
        vect2 = pinter + vect1 * dist
        p1 = New Vector(1.0, 0.0, 0.0)
        p2 = (vect2 - pt3).norm()
        Dim calfa As Double = H.GetAngle(p1, p2)
        Angle.Z = calfa - Angle.Z
        Origin = pt3
        ' Only one 360-degree step is taken. For example, −400 becomes −40 and 400 becomes 40,
        ' while exactly ±360 stays as it is.
        If Math.Abs(Angle.Z) > 360.0 Then
            If Angle.Z < 0.0 Then
                Angle.Z += 360.0
            Else
                Angle.Z -= 360.0
            End If
        End If
        ' An angle whose magnitude is between 90 and 270 is turned by 180, and Origin is pulled
        ' back by the box width along the new direction. Example: Angle.Z 180 becomes 360, vect11
        ' is (1, 0), and Origin moves left by the width.
        If Math.Abs(Angle.Z) > 90.0 And Math.Abs(Angle.Z) < 270.0 Then
            Angle.Z += 180.0
            Dim vect11 As New Vector(Math.Cos(Angle.Z * Math.PI / 180),
                                         Math.Sin(Angle.Z * Math.PI / 180),
                                         0.0)
            Origin -= vect11 * Me.BOundingBox.Width
        End If
        Draw()
        Origin = PtLoc
        Angle = AngleLoc
        Scale.Y = scaleY
    End Sub
    ''' <summary>
    ''' Same computation as Mirror, but the result is kept.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim PtLoc As Vector = New Vector(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        Dim AngleLoc As Vector = New Vector(Me.Angle.X, Me.Angle.Y, Me.Angle.Z)
        Dim SP As Vector = Me.Scale
        Dim lamda = ((Origin.X - p1.X) * (p2.X - p1.X) + (Origin.Y - p1.Y) * (p2.Y - p1.Y) + (Origin.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim pinter As New Vector(p1.X + lamda * (p2.X - p1.X), p1.Y + lamda * (p2.Y - p1.Y), p1.Z + lamda * (p2.Z - p1.Z))
        Dim dist As Double

        Dim vect1 As Vector
        Dim vect2 As Vector
        Dim pt4 As Vector
        Dim pt3 As Vector
        dist = (Origin - pinter).norm2()
        vect1 = (pinter - Origin).norm()
        pt4 = pinter + vect1 * dist
        pt3 = pt4
        Dim Point1 = Me.Origin + New Vector(1.0, 0.0, 0.0)
        lamda = ((Point1.X - p1.X) * (p2.X - p1.X) + (Point1.Y - p1.Y) * (p2.Y - p1.Y) + (Point1.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        pinter = New Vector(p1.X + lamda * (p2.X - p1.X), p1.Y + lamda * (p2.Y - p1.Y), p1.Z + lamda * (p2.Z - p1.Z))
        dist = (Point1 - pinter).norm2()
        vect1 = (pinter - Point1).norm()
        vect2 = pinter + vect1 * dist
        p1 = New Vector(1.0, 0.0, 0.0)
        p2 = (vect2 - pt3).norm()
        Dim calfa As Double = H.GetAngle(p1, p2)
        Me.Angle.Z = calfa - Angle.Z
        Origin = pt3

        If Math.Abs(Angle.Z) > 360.0 Then
            If Angle.Z < 0.0 Then
                Angle.Z += 360.0
            Else
                Angle.Z -= 360.0
            End If
        End If
        If Math.Abs(Angle.Z) > 90.0 And Math.Abs(Angle.Z) < 270.0 Then
            Angle.Z += 180.0
            Dim vect11 As New Vector(Math.Cos(Angle.Z * Math.PI / 180),
                                         Math.Sin(Angle.Z * Math.PI / 180),
                                         0.0)
            Origin -= vect11 * Me.BOundingBox.Width
        End If
        ' regen runs before BBoxupdate, so the list is compiled before the corners and box are
        ' recomputed.
        regen()
        BBoxupdate()
    End Sub
    ''' <summary>
    ''' Moves Origin away from p1 by the per-axis factors and multiplies Scale by sFactor.X only.
    ''' FontSize is unchanged, so the drawn size grows while BBoxupdate2 still measures at the old
    ''' FontSize.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim pt4 As Vector = Origin
        Dim vec As Vector = (pt4 - p1).norm()
        Dim d As Vector = (pt4 - p1).norm2() * New Vector(vec.X * sFactor.X, vec.Y * sFactor.Y, vec.Z * sFactor.Z)
        Origin = p1 + d
        Dim newAngle As Vector = New Vector(Me.Angle.X, Me.Angle.Y, Me.Angle.Z)
        Scale *= sFactor.X
        regen()
        BBoxupdate()
    End Sub
    ''' <summary>
    ''' A grip drag previews a Move by rawcoord − Pt. GripNo is ignored, so every grip moves the
    ''' whole text.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Me.Move(rawcoord.X - Pt.X, rawcoord.Y - Pt.Y, rawcoord.Z - Pt.Z)
    End Sub
    ''' <summary>
    ''' Commits the move and rebuilds. It then passes this object, the same offset and
    ''' UndoRedoEvent.Tasi to a late-bound method on ActiveDoc1.
    ''' </summary>
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal pt As Vector, ByVal rawcoord As Vector)
        Me.MoveEnd(rawcoord.X - pt.X, rawcoord.Y - pt.Y, rawcoord.Z - pt.Z)
        BBoxupdate()
        regen()
        CallByName(CallByName(ActiveDoc1, mz, CallType.Get), NF, CallType.Method, Me, New Vector(rawcoord.X - pt.X, rawcoord.Y - pt.Y, rawcoord.Z - pt.Z), Nothing, UndoRedoEvent.Tasi, CallByName(CallByName(ActiveDoc1, mz, CallType.Get), NA, CallType.Get))
    End Sub
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly. TextStyle, the Points array and _Layer are shared
    ''' with the copy. ID is copied too, so both objects replay the same display list until one of
    ''' them is given a new ID.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim obj1 As New TextObj
        obj1 = Me.MemberwiseClone()
        Obj = obj1
    End Sub
    ''' <summary>
    ''' Does nothing for text.
    ''' </summary>
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, newMousePt As Vector)
    End Sub
    ''' <summary>
    ''' Does nothing, because lineweight plays no part in text geometry.
    ''' </summary>
    Public Overrides Sub LineWeightUpdate()
    End Sub
    ''' <summary>
    ''' Prints through each glyph's DrawPrint into a GDI+ Graphics. Any exception in the glyph loop
    ''' is caught and discarded. The rotation and translation are undone in reverse order after the
    ''' Try, so they are undone even when drawing fails.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If Me.textStr <> BF Then
            Dim x, y As Single
            Try
                ' Same negative-Scale.X start shift as drawalt. Y is negated in the translation,
                ' so world Y up becomes GDI+ Y down.
                If Me.Scale.X < 0 Then
                    x = (Origin.X + BOundingBox.Width) * scale1.X - Panpt.X
                    y = Origin.Y * scale1.Y - Panpt.Y
                Else
                    x = Origin.X * scale1.X - Panpt.X
                    y = Origin.Y * scale1.Y - Panpt.Y
                End If
                Gr.TranslateTransform(x, -y)
                Gr.RotateTransform(-Angle.Z)
                Dim hfactor As Double = TextStyle.widthFactor
                If hfactor = 0 Then hfactor = 1.0
                Dim upside = 1.0
                If TextStyle.isUpsideDown Then upside = -1.0
                If TextStyle.isBackward Then hfactor *= -1.0
                Dim Total As Double = 0
                For i As Integer = 1 To Len(Me.textStr)
                    Dim harf As String = Mid(Me.textStr, i, 1)
                    If harf = Ef_2 Then Total += 0.4 * FontSize
                    If harf <> Ef_2 And harf <> sT And Asc(harf) > 33 Then
                        Dim harfkod As Byte = Asc(harf)

                        If TextStyle.AlnoRenFont.Fontlar.Contains(fontbold & xa & harfkod) Then

                            Dim str1 As Fonts = TextStyle.AlnoRenFont.Fontlar.Item(fontbold & xa & harfkod)
                            If Not str1 Is Nothing Then
                                str1.x = Total
                                str1.y = 0
                                str1.ObliqAngle = TextStyle.obliqueAngle
                                str1.z = 0
                                If str1.SingleLine Then
                                    str1.DrawPrint(0, FontSize, FontSize, scale1, New Vector(0, 0, 0), Gr, pen1)
                                Else
                                    ' Non-single-line glyphs print only when filled. There is no
                                    ' outline pass on this path.
                                    If _Filled = True Then
                                        str1.DrawPrint(0, FontSize, FontSize, scale1, New Vector(0, 0, 0), Gr, pen1)
                                    End If
                                End If
                                Total += str1.BBoxGen.X * FontSize
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
            ' Undoes the rotation first and then the translation, the reverse of how they were
            ' applied.
            Gr.RotateTransform(Angle.Z)
            Gr.TranslateTransform(-x, y)
        End If
    End Sub

    ''' <summary>
    ''' Prints the string with a system font named by the style instead of the glyph table. It
    ''' resets the transform both before and after, so any transform already on Gr is discarded.
    ''' </summary>
    Public Sub Print2(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Originpt As Vector, ByVal RotationPt As Vector, ByVal Panpt As Vector, ByVal scale1 As Vector, ByVal insertScale As Vector)
        Dim x, y As Single
        x = CSng(Origin.X * scale1.X * insertScale.X - Panpt.X)
        y = CSng(Origin.Y * scale1.Y * insertScale.Y - Panpt.Y)
        ' Example: FontSize 2.5 with both scales 1 gives a lift of 4.5 and a font size of about
        ' 9.45.
        Dim ytranslate As Double = Me.FontSize * Math.Abs(scale1.X * insertScale.Y) * 1.8
        Dim fsize As Single = Me.FontSize * Math.Abs(scale1.X * insertScale.Y) * 3.7795
        Dim Font1 As New Font(Me.TextStyle.FontName, fsize, FontStyle.Regular)
        ' The rotation is −(Rotation + RotationPt.Z) degrees, applied before the upward lift.
        Gr.ResetTransform()
        Gr.TranslateTransform(x, -y)
        Gr.RotateTransform(CSng(-(Me.Rotation + RotationPt.Z)))
        Gr.TranslateTransform(0.0F, CSng(-ytranslate))
        Gr.DrawString(Me.textStr, Font1, System.Drawing.Brushes.Black, 0.0F, 0.0F)
        Font1.Dispose()
        Gr.ResetTransform()
    End Sub
#Region "Properties"

    ''' <summary>
    ''' Returns five entries: the colour index, the layer, then three EF entries. SetProperties
    ''' reads only the first two.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim Temp As New ArrayList
        Temp.Add(_Color.Index)
        Temp.Add(Layer)
        Temp.Add(EF)
        Temp.Add(EF) ' Scale
        Temp.Add(EF)
        Prop = Temp
    End Sub
    ''' <summary>
    ''' Index 0 is cast to Short for the colour and index 1 to String for the layer. An entry whose
    ''' string form equals EF leaves that value unchanged.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        If Prop.Item(0).ToString <> EF Then
            _Color.Index = CType(Prop.Item(0), Short)
        End If
        If Prop.Item(1).ToString <> EF Then
            Me.Layer = CType(Prop.Item(1), String)
        End If
    End Sub
    ''' <summary>
    ''' The setter calls regen before BBoxupdate. drawalt reads BOundingBox.Width only when Scale.X
    ''' is negative, so in that case the list uses the width from before the change.
    ''' </summary>
    <Category("General")> _
<DefaultValue("")> _
<[ReadOnly](False)> _
    Public Property Text As String
        Get
            Return textStr
        End Get
        Set(ByVal value As String)
            Me.textStr = value
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' The getter requires TextStyle to be set. The setter finds the style by name through
    ''' late-bound ActiveDoc1 members.
    ''' </summary>
    <DisplayName("Text Style"), TypeConverter(GetType(UITypeEditor_TextStyles))> <Category("Styles")> <DefaultValue("")> <[ReadOnly](False)> _
    Public Property Style As String
        Get
            Return TextStyle.Name
        End Get
        Set(ByVal value As String)
            Me.TextStyle = CType(CallByName(CallByName(ActiveDoc1, bu, CallType.Get), BJ, CallType.Get, value), TextStylesInfo)
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' A rebuild is needed because the fill mode and glyph path are compiled into the display list.
    ''' </summary>
    <DisplayName("Filled")> _
    <Category("General")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> _
    Public Property Filled As Boolean
        Get
            Return _Filled
        End Get
        Set(ByVal value As Boolean)
            _Filled = value
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' The getter rounds to 4 decimals (for example, 1.23456 shows as 1.2346), while the setter
    ''' stores the exact value.
    ''' </summary>
    <DisplayName("Position X")> _
    <Category("Geometry")> _
<DefaultValue("1.0")> _
<[ReadOnly](False)> _
    Public Property PosX As Double
        Get
            Return Math.Round(Origin.X, 4)
        End Get
        Set(ByVal value As Double)
            Origin.X = value
            regen()
            BBoxupdate()
        End Set
    End Property
    <DisplayName("Position Y")> _
    <Category("Geometry")> _
<DefaultValue("1.0")> _
<[ReadOnly](False)> _
    Public Property PosY As Double
        Get
            Return Math.Round(Origin.Y, 4)
        End Get
        Set(ByVal value As Double)
            Origin.Y = value
            regen()
            BBoxupdate()
        End Set
    End Property
    <DisplayName("Position Z")> _
    <Category("Geometry")> _
<DefaultValue("1.0")> _
<[ReadOnly](False)> _
    Public Property PosZ As Double
        Get
            Return Math.Round(Origin.Z, 4)
        End Get
        Set(ByVal value As Double)
            ' The display list is rebuilt with the new Z.
            Origin.Z = value
            regen()
            ' BBoxupdate reads only X and Y, so a change in Z leaves the box unchanged.
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' GetRealBoundingBox and GetBeamPosition read this getter, so they see Angle.Z rounded to 4
    ''' decimals.
    ''' </summary>
    <DisplayName("Rotation")> _
    <Category("Geometry")> _
<DefaultValue("1.0")> _
<[ReadOnly](False)> _
    Public Property Rotation As Double
        Get
            Return Math.Round(Angle.Z, 4)
        End Get
        Set(ByVal value As Double)
            Angle.Z = value
            regen()
            BBoxupdate()
        End Set
    End Property
    ''' <summary>
    ''' Maps to FontSize, which scales every glyph advance and height. The Double value is narrowed
    ''' to Single when stored.
    ''' </summary>
    <DisplayName("Height")> _
    <Category("Geometry")> _
<DefaultValue("1.0")> _
<[ReadOnly](False)> _
    Public Property Height As Double
        Get
            Return Math.Round(FontSize, 4)
        End Get
        Set(ByVal value As Double)
            Me.FontSize = value
            regen()
            BBoxupdate()
        End Set
    End Property
#End Region
End Class
