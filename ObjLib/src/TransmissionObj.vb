' Draws and maintains OpenGL schematic symbols built on a polyline, with TypeAlt choosing the
' symbol: 10 draws a filled bar with input and output stubs, and 5 to 9 draw connecting lines with
' end dots, arrow or plate marks, circles and text labels. Points hold the editable geometry.
' regenVertex copies them into the 1-based vertexler array and, for TypeAlt 10, places GripPoints
' at the stub ends; BBoxupdate then measures both, so every edit path calls regenVertex before
' BBoxupdate. Per-object attributes live in the xDataNew string dictionary, which supplies lengths
' and label text to the drawing code. OtomasyonBaglantiContontrol rewrites that dictionary after
' testing whether the line ends fall inside a bar of the BarGrup collection. When a bar moves,
' OtomasyonBagliNesneleriGuncelle shifts the ends of objects in OtomasyonBaglanti whose stored bar
' numbers match this bar's BilesenAdı value.
Imports System.Math
Imports Tao.OpenGl

''' <summary>
''' Points are the only geometry edited directly; vertexler and GripPoints are derived from them and
''' must be rebuilt after every change to Points.
''' </summary>
Public Class TransmissionObj
    Inherits PolyLineObj 'entityden turemis polyline objectlerinden

    Private okSize As Double
    Private baglantiUcuSize As Double
    Private bulunanLayer As Layers = Nothing
    Private bulunanNokta As Vector

    Private oran As Double = 0.2
    ''' <summary>
    ''' String-keyed attribute store indexed by the Class1 key constants. Values are compared and
    ''' assigned as numbers through Visual Basic implicit conversion. Drawing types 5 to 9 read it
    ''' without a Nothing check, so it has to be filled before those objects are drawn; TypeAlt 10
    ''' skips its labels when it is Nothing.
    ''' </summary>
    Public xDataNew As Dictionary(Of String, String)
    ''' <summary>
    ''' One text object is reused for every label. Properties such as FontSize or Outline stay set
    ''' from one drawalt call to the next unless they are overwritten.
    ''' </summary>
    Public TaslakTextObj As TextObj
    ''' <summary>
    ''' Number of input stubs drawn below a TypeAlt 10 bar and turned into grip points by
    ''' regenVertex.
    ''' </summary>
    Public _girisNo As Integer 'busbar generic
    ''' <summary>
    ''' Number of output stubs drawn on the opposite side of the bar from the inputs.
    ''' </summary>
    Public _cikisNo As Integer 'busbar generic
    ''' <summary>
    ''' Spacing between neighbouring stubs along the bar, in drawing units; it is not multiplied by
    ''' the view scale.
    ''' </summary>
    Public _baragirismes As Double 'busbar generic
    ''' <summary>
    ''' Length of each stub away from the bar, in drawing units; it is not multiplied by the view
    ''' scale.
    ''' </summary>
    Public _fiderUzunluk As Double 'busbar generic
    ''' <summary>
    ''' Leaves every field at its default and does not register the object with AddEntity; Clone
    ''' creates its copy through this constructor.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' The entity type is always set to EnhHat, whatever the Type argument holds. TypeAlt is not
    ''' set here, so the caller decides which symbol DrawOtomasyon draws.
    ''' </summary>
    Sub New(ByVal Type As Integer, ByVal ID As Integer, ByVal Points() As PolylineVertex, ByVal Closed As Boolean, _
       ByVal LayerName As Layers, ByVal colors As AciColor, _
       ByVal PolygonMode As Boolean, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As Integer)

        Me.Type = EntityType.EnhHat
        Me.ID = ID
        Me._Closed = Closed

        Me.Points = Points
        Me._Layer = LayerName
        Me._Color = colors
        ' The line type scale is captured once, from the page that is active when the object is
        ' created.
        Me._LineTypeScale = Class1.ActiveDoc1.activePage.ActiveLineTypeScale

        Me._LineWeight = lineweight1
        Me.MyLineType = CizgiTip
        Me._Filled = False
        ' Colour index 256 is the value the drawing code treats as "use the layer colour"; there
        ' it checks Index <> 256 before applying the object's own colour.
        Me._Fillcolor = New AciColor(256)

        Me._Border = True
        'Busbar generic variables
        Me._girisNo = 1
        ' With these defaults a bar starts with one input stub and two output stubs, spaced 1
        ' apart and 2 long.
        Me._cikisNo = 2
        Me._baragirismes = 1
        Me._fiderUzunluk = 2

        '' yazi degiskenleri
        Me.TaslakTextObj = New TextObj
        ' Labels use text style 1 of the active document.
        Me.TaslakTextObj.TextStyle = Class1.ActiveDoc1.GetTextStyle(1)

        ' The object registers itself with AddEntity during construction, so every object built
        ' through this constructor is added as soon as it exists.
        Call AddEntity(Me)

    End Sub

    ''' <summary>
    ''' vertexler is regenerated when it is missing or has only one element. regenVertex sizes it to
    ''' Points.Count + 1 and leaves slot 0 empty, so a single element means no points were copied.
    ''' </summary>
    Public Overrides Sub Draw()

        If vertexler Is Nothing = True Then

            regenVertex()

        Else
            If vertexler.Count = 1 Then
                regenVertex()

            End If

        End If

        Me.DrawOtomasyon()


    End Sub


    ''' <summary>
    ''' The box covers vertexler from index 1 plus any GripPoints. Each side gets at least 0.01, the
    ''' box becomes square whenever TypeAlt is non-zero, and 0.01 of padding is added on every side.
    ''' Example: vertices (0,0) and (4,1) with TypeAlt 10 give dx 4 and dy 1, dy is raised to 4, and
    ''' the box is X -0.01, Y -0.01, width 4.02, height 4.02.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim maxpt, minpt As Vector
        Dim dx, dy As Double
        If Points Is Nothing = False Then
            If Me.vertexler Is Nothing = True Then
                Me.regenVertex()
            End If
            ' The sentinels start at ±1e11, so coordinates beyond that magnitude would not widen
            ' the box.
            minpt.X = 1.0E+11
            minpt.Y = 1.0E+11

            maxpt.X = -1.0E+11

            maxpt.Y = -1.0E+11
            ' The loop starts at 1 because regenVertex stores the points from index 1 and leaves
            ' slot 0 unset.
            For i As Integer = 1 To Me.vertexler.Count - 1
                If Me.vertexler(i).Location.X < minpt.X Then
                    minpt.X = vertexler(i).Location.X
                End If
                If Me.vertexler(i).Location.Y < minpt.Y Then
                    minpt.Y = vertexler(i).Location.Y
                End If

                If Me.vertexler(i).Location.X > maxpt.X Then
                    maxpt.X = vertexler(i).Location.X
                End If
                If vertexler(i).Location.Y > maxpt.Y Then
                    maxpt.Y = vertexler(i).Location.Y
                End If
            Next

            ' Grip points are included so the stub ends of a TypeAlt 10 bar, which lie off the
            ' bar's own two points, fall inside the box.
            If Me.GripPoints Is Nothing = False Then
                For i As Integer = 0 To Me.GripPoints.Count - 1
                    If Me.GripPoints(i).X < minpt.X Then
                        minpt.X = Me.GripPoints(i).X
                    End If

                    If Me.GripPoints(i).Y < minpt.Y Then
                        minpt.Y = Me.GripPoints(i).Y
                    End If

                    If Me.GripPoints(i).X > maxpt.X Then
                        maxpt.X = Me.GripPoints(i).X
                    End If

                    If Me.GripPoints(i).Y > maxpt.Y Then
                        maxpt.Y = Me.GripPoints(i).Y
                    End If
                Next

            End If

            dx = Math.Abs(minpt.X - maxpt.X)
            dy = Math.Abs(minpt.Y - maxpt.Y)

            ' A perfectly horizontal or vertical line would give a zero-width or zero-height box;
            ' it is widened to 0.01.
            If dx < 0.001 Then
                dx = 0.01
            End If

            If dy < 0.001 Then
                dy = 0.01
            End If
            ' Any non-zero TypeAlt copies the larger extent into the smaller one.
            If Me.TypeAlt <> 0 Then
                If dx > dy Then
                    dy = dx
                Else
                    dx = dy
                End If
            End If
            BOundingBox.X = CSng(minpt.X - 0.01)
            BOundingBox.Y = CSng(minpt.Y - 0.01)
            BOundingBox.Width = CSng(dx + 0.02)
            BOundingBox.Height = CSng(dy + 0.02)


        End If
    End Sub

    ''' <summary>
    ''' Renders the symbol chosen by TypeAlt; values other than 5 to 10 draw nothing. Sizes
    ''' multiplied by scale1 are divided by the viewport's X scale factor, so they stay the same
    ''' size on screen while zooming. Example: at a scale factor of 2, scale1 is 0.5 and a bar
    ''' half-width of 10 becomes 5 drawing units. The fallback to 1 applies only when the division
    ''' yields exactly zero.
    ''' </summary>
    Public Sub DrawOtomasyon()
        Dim i As Integer
        Dim LayerInfo1 As Layers = Me._Layer  ''layer info
        Dim scale1 As Double = (1 / Class1.ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
        If scale1 = 0 Then scale1 = 1
        Dim linindex As Integer = Me.TypeAlt
        Select Case linindex
            ' Bar: a filled rectangle along Points(0) to Points(1), then stubs from its midpoint,
            ' then optional labels beside its end.
            Case 10 '' Bus bar Generic
                Dim StartP As Vector = Me.Points(0).Location
                Dim EndP As Vector = Me.Points(1).Location
                Dim Birimvec As Vector = (EndP - StartP).norm
                ' The cross product with the Z axis gives a unit vector perpendicular to the bar
                ' in the XY plane; it sets the bar's width direction and the side each stub leaves
                ' from.
                Dim toPerp As Vector = Birimvec.crossProduct(Birimvec, New Vector(0, 0, 1))
                'busbar kalınlıgı icin 
                Dim kalinlik As Double = 10
                ' The half-width is 10 screen-scaled units normally and 25 when ColorDrawing is
                ' on.
                If Class1.ColorDrawing = True Then
                    kalinlik = 25
                End If

                ' ilki busbar
                Dim CL As Vector = StartP - toPerp * kalinlik * scale1
                ' Example: Points (0,0) and (100,0) with scale1 1 give corners 10 units either
                ' side of each end point.
                Dim CL2 As Vector = StartP + toPerp * kalinlik * scale1
                Dim CL3 As Vector = EndP - toPerp * kalinlik * scale1
                Dim CL4 As Vector = EndP + toPerp * kalinlik * scale1

                ' The fill mode is left set after this call, so it stays in effect for later GL
                ' drawing.
                Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
                Gl.glBegin(Gl.GL_POLYGON)
                ' The corners are sent in CL2, CL4, CL3, CL order, which walks around the
                ' rectangle so the polygon does not cross itself.
                Gl.glVertex3f(CSng(CL2.X), CSng(CL2.Y), 0)
                Gl.glVertex3f(CSng(CL4.X), CSng(CL4.Y), 0)
                Gl.glVertex3f(CSng(CL3.X), CSng(CL3.Y), 0)
                Gl.glVertex3f(CSng(CL.X), CSng(CL.Y), 0)

                Gl.glEnd()

                'baragirislerin oldugu nokta
                Dim barpoint As Vector = (StartP + EndP) / 2

                Dim pushcount As Integer = 0
                'BUSBAR GRUPLAMA BAGLANTI
                ' grup baglantı cizgileri

                Gl.glBegin(Gl.GL_LINES)

                'girişler cizgisi icin
                For i = 1 To _girisNo
                    pushcount += 1
                    ' StartP and EndP are overwritten from here on, so they no longer hold the bar
                    ' ends; the label position uses CL4, which was computed before.
                    StartP = barpoint - Birimvec * _baragirismes * CDbl((_girisNo + 1)) / 2 + Birimvec * _baragirismes * i
                    EndP = StartP - toPerp * _fiderUzunluk
                    Gl.glVertex3f(CSng(StartP.X), CSng(StartP.Y), 0)
                    Gl.glVertex3f(CSng(EndP.X), CSng(EndP.Y), 0)
                Next

                'cıkıslar  cizgisi icin
                For i = 1 To _cikisNo
                    pushcount += 1
                    StartP = barpoint - Birimvec * _baragirismes * CDbl((_cikisNo + 1)) / 2 + Birimvec * _baragirismes * i
                    EndP = StartP + toPerp * _fiderUzunluk
                    Gl.glVertex3f(CSng(StartP.X), CSng(StartP.Y), 0)
                    Gl.glVertex3f(CSng(EndP.X), CSng(EndP.Y), 0)
                Next

                Gl.glEnd()

                ' Labels are drawn only when attribute data exists. The first label is placed 10
                ' screen units to the right of corner CL4, and the second 30 units below that. A
                ' BilesenNiteligi value of 3 selects the longer, suffixed text.
                If Me.xDataNew Is Nothing = False Then
                    With TaslakTextObj
                        If Me.xDataNew(Class1.BilesenNiteligi) = 3 Then
                            .textStr = Me.xDataNew(Class1.BilesenAdı) & Class1.sonek
                        Else
                            .textStr = Me.xDataNew(Class1.BilesenAdı)
                        End If
                        ' FontSize is set only for the first label; the second label reuses it
                        ' through the shared text object.
                        .FontSize = CSng(16 * scale1)
                        .Origin = CL4 + New Vector(10 * scale1, 0, 0)
                        .Outline = False
                    End With
                    TaslakTextObj.drawalt()

                    With TaslakTextObj
                        If Me.xDataNew(Class1.BilesenNiteligi) = 3 Then
                            .textStr = "Gerilim:" & Me.xDataNew(Class1.Gerilim) & Class1.kVsonek & Me.xDataNew(Class1.cnf) & Chr(210)
                        Else
                            .textStr = "Gerilim:" & Me.xDataNew(Class1.Gerilim)
                        End If

                        .Origin = CL4 + New Vector(10 * scale1, -30 * scale1, 0)
                        .Outline = False
                    End With
                    TaslakTextObj.drawalt()

                    TaslakTextObj.Outline = False
                End If

            ' Line ending in an arrow-like mark at Points(1), with two labels placed beyond the
            ' end. All sizes come from Uzunluk * 20 * scale1.
            Case 8 '' Uzatma 
                Dim StartP As Vector = Me.Points(0).Location
                Dim EndP As Vector = Me.Points(1).Location

                Dim uzatmaPlakasiLength As Double = (Me.xDataNew(Class1.Uzunluk) * 20 * scale1)
                Dim Birimvec As Vector = (EndP - StartP).norm
                ' Reference point lying one mark length past Points(1) along the line; the label
                ' positions are measured from it.
                Dim uzatmaPlakaCizgisi As Vector = Me.Points(1).Location + uzatmaPlakasiLength * Birimvec

                ' Colour precedence: layer colour first, then the object's own colour unless its
                ' index is 256, then grey when the connection state is not set. A selected object
                ' is red. With ColorDrawing on, no colour is set here and the current GL colour
                ' stays.
                If Class1.ColorDrawing = False Then
                    If Me.Selected = False Then
                        Gl.glColor3f(CSng(LayerInfo1.color.gl_r), CSng(LayerInfo1.color.gl_g), CSng(LayerInfo1.color.gl_b))
                        If Me._Color.Index <> 256 Then
                            Gl.glColor3f(CSng(Me._Color.gl_r), CSng(Me._Color.gl_g), CSng(Me._Color.gl_b))
                        End If
                        If Me.TypeAlt = 8 Then
                            ' UzatmaCekmeDurum is written as 0 or 1 by
                            ' OtomasyonBaglantiContontrol. A stored 0 compares equal to False and
                            ' draws the line grey.
                            If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                                Gl.glColor3f(0.3F, 0.3F, 0.3F)
                            End If
                        End If
                    Else
                        Gl.glColor3f(1.0F, 0.0F, 0.0F)
                    End If
                End If

                Gl.glBegin(Gl.GL_LINE_STRIP)
                ' The polyline is drawn from vertexler starting at 1, so regenVertex must have run
                ' after the last change to Points.
                For i = 1 To vertexler.Count - 1 
                    Gl.glVertex3f(CSng(vertexler(i).Location.X), CSng(vertexler(i).Location.Y), CSng(vertexler(i).Location.Z))
                Next
                Gl.glEnd()

                Dim toPerp, toPerplkucP1, toPerplkucP2 As Vector
                toPerp = Birimvec.crossProduct(Birimvec, New Vector(0, 0, 1)) ' aracı 

                ' Two points half a mark length back from EndP and a quarter length to each side;
                ' lines from EndP to each form a V. Example: Uzunluk 1 at scale1 1 gives a length
                ' of 20, so the points are 10 back and 5 to either side.
                toPerplkucP1 = EndP - Birimvec * uzatmaPlakasiLength / 2 + toPerp * uzatmaPlakasiLength / 4
                toPerplkucP2 = EndP - Birimvec * uzatmaPlakasiLength / 2 - toPerp * uzatmaPlakasiLength / 4
                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(CSng(EndP.X), CSng(EndP.Y), 0)
                Gl.glVertex3f(CSng(toPerplkucP1.X), CSng(toPerplkucP1.Y), 0)

                Gl.glVertex3f(CSng(EndP.X), CSng(EndP.Y), 0)
                Gl.glVertex3f(CSng(toPerplkucP2.X), CSng(toPerplkucP2.Y), 0)
                Gl.glEnd()

                ' The direction's angle to the X axis, compared in degrees. Within 45 degrees of
                ' 90 or 270 the line counts as vertical and the labels go to its right; otherwise
                ' they go right or left depending on the sign of X.
                Dim angel1 As Double = RadtoDegree(New Vector(1, 0, 0), Birimvec)
                Dim startKesitP, EndKesitP As Vector
                If Abs(angel1 - 90) < 45 Or Abs(angel1 - 270) < 45 Then
                    If Birimvec.Y > 0 Then
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.3 * uzatmaPlakasiLength * 1.5, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.3 * uzatmaPlakasiLength * 1.5, -50 * scale1, 0)
                    Else
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.3 * uzatmaPlakasiLength * 1.5, 36 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.3 * uzatmaPlakasiLength * 1.5, 10 * scale1, 0)
                    End If
                Else
                    If Birimvec.X > 0 Then
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.2 * uzatmaPlakasiLength * 1.5, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.2 * uzatmaPlakasiLength * 1.5, 6 * scale1, 0)
                    Else
                        ' For a line pointing left, the labels are pushed a further 80 screen
                        ' units left so the text, which extends rightward from its origin, stays
                        ' clear of the line.
                        startKesitP = uzatmaPlakaCizgisi + New Vector(-0.2 * uzatmaPlakasiLength * 1.5 - 80 * scale1, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(-0.2 * uzatmaPlakasiLength * 1.5 - 80 * scale1, 6 * scale1, 0)
                    End If

                End If

                ' Both labels use the shared text object with Outline on; the second inherits
                ' FontSize from the first.
                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.UzatmaAdı) & Class1.sonek3
                    .FontSize = CSng(16 * scale1)
                    .Origin = startKesitP
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.BilesenNo) & Class1.sonek2
                    .Origin = EndKesitP
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

            ' Same line, colour rules and label layout as the previous case, but the end mark is
            ' two parallel bars across the line instead of a V, and the label offsets use 0.8 and
            ' 0.5 in place of 0.3 and 0.2.
            Case 9 '' reaktor Yatay 
                Dim StartP As Vector = Me.Points(0).Location
                Dim EndP As Vector = Me.Points(1).Location

                Dim uzatmaPlakasiLength As Double = (Me.xDataNew(Class1.Uzunluk) * 20 * scale1)
                Dim Birimvec As Vector = (EndP - StartP).norm
                Dim uzatmaPlakaCizgisi As Vector = Me.Points(1).Location + uzatmaPlakasiLength * Birimvec

                If Class1.ColorDrawing = False Then
                    If Me.Selected = False Then
                        Gl.glColor3f(CSng(LayerInfo1.color.gl_r), CSng(LayerInfo1.color.gl_g), CSng(LayerInfo1.color.gl_b))
                        If Me._Color.Index <> 256 Then
                            Gl.glColor3f(CSng(Me._Color.gl_r), CSng(Me._Color.gl_g), CSng(Me._Color.gl_b))
                        End If
                        If Me.TypeAlt = 9 Then
                            If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                                Gl.glColor3f(0.3F, 0.3F, 0.3F)
                            End If
                        End If
                    Else
                        Gl.glColor3f(1.0F, 0.0F, 0.0F)
                    End If
                End If

                Gl.glBegin(Gl.GL_LINE_STRIP)
                For i = 1 To vertexler.Count - 1
                    Gl.glVertex3f(CSng(vertexler(i).Location.X), CSng(vertexler(i).Location.Y), CSng(vertexler(i).Location.Z))
                Next
                Gl.glEnd()

                Dim toPerp, toPerplkucP1, toPerplkucP2 As Vector
                toPerp = Birimvec.crossProduct(Birimvec, New Vector(0, 0, 1)) ' aracı 

                ' The first cross bar is centred on EndP and spans one mark length.
                toPerplkucP1 = EndP + toPerp * uzatmaPlakasiLength / 2
                toPerplkucP2 = EndP - toPerp * uzatmaPlakasiLength / 2

                Dim toPerpReaktor1, toPerpReaktor2 As Vector
                ' The second cross bar lies 0.6 * 20 * scale1 further along the line. Example:
                ' Uzunluk 1 at scale1 1 gives bars 20 long and 12 apart.
                toPerpReaktor1 = EndP + Birimvec * 0.6 * 20 * scale1 + toPerp * uzatmaPlakasiLength / 2
                toPerpReaktor2 = EndP + Birimvec * 0.6 * 20 * scale1 - toPerp * uzatmaPlakasiLength / 2

                Gl.glBegin(Gl.GL_LINES)
                Gl.glVertex3f(CSng(toPerplkucP1.X), CSng(toPerplkucP1.Y), 0)
                Gl.glVertex3f(CSng(toPerplkucP2.X), CSng(toPerplkucP2.Y), 0)
                Gl.glVertex3f(CSng(toPerpReaktor1.X), CSng(toPerpReaktor1.Y), 0)
                Gl.glVertex3f(CSng(toPerpReaktor2.X), CSng(toPerpReaktor2.Y), 0)

                Gl.glEnd()

                Dim angel1 As Double = RadtoDegree(New Vector(1, 0, 0), Birimvec)
                Dim startKesitP, EndKesitP As Vector
                If Abs(angel1 - 90) < 45 Or Abs(angel1 - 270) < 45 Then
                    If Birimvec.Y > 0 Then
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.8 * uzatmaPlakasiLength * 1.5, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.8 * uzatmaPlakasiLength * 1.5, -50 * scale1, 0)
                    Else
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.8 * uzatmaPlakasiLength * 1.5, 36 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.8 * uzatmaPlakasiLength * 1.5, 10 * scale1, 0)
                    End If
                Else
                    If Birimvec.X > 0 Then
                        startKesitP = uzatmaPlakaCizgisi + New Vector(0.5 * uzatmaPlakasiLength * 1.5, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(0.5 * uzatmaPlakasiLength * 1.5, 6 * scale1, 0)
                    Else
                        startKesitP = uzatmaPlakaCizgisi + New Vector(-0.5 * uzatmaPlakasiLength * 1.5 - 80 * scale1, -24 * scale1, 0)
                        EndKesitP = uzatmaPlakaCizgisi + New Vector(-0.5 * uzatmaPlakasiLength * 1.5 - 80 * scale1, 6 * scale1, 0)
                    End If

                End If

                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.ReaktorAdı) & Class1.sonek2
                    .FontSize = CSng(16 * scale1)
                    .Origin = startKesitP
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.ReaktorNo) & Class1.sonek2
                    .Origin = EndKesitP
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

            ' Line ending in a circle whose radius is Uzunluk * 20 * scale1. The centre lies one
            ' radius past Points(1) along the line, so the circle's edge touches the line end. A
            ' text is drawn inside the circle, two labels beside it, and a dot near the start.
            Case 7 '' Otobus
                Dim StartP As Vector = Me.Points(0).Location
                Dim EndP As Vector = Me.Points(1).Location
                Dim otobusLength As Double = (Me.xDataNew(Class1.Uzunluk) * 20 * scale1)
                Dim Birimvec As Vector = (EndP - StartP).norm
                ' Dot position: PenSymbScale * 20 * scale1 along the line from Points(0).
                Dim pointBus As Vector = StartP + Birimvec * (Class1.ActiveDoc1.PenSymbScale) * 20 * scale1
                Dim otobusbaglantikalem As Vector = Me.Points(1).Location + otobusLength * Birimvec
                If Class1.ColorDrawing = False Then
                    If Me.Selected = False Then
                        Gl.glColor3f(CSng(LayerInfo1.color.gl_r), CSng(LayerInfo1.color.gl_g), CSng(LayerInfo1.color.gl_b))
                        If Me._Color.Index <> 256 Then
                            Gl.glColor3f(CSng(Me._Color.gl_r), CSng(Me._Color.gl_g), CSng(Me._Color.gl_b))
                        End If
                        If Me.TypeAlt = 7 Then
                            If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                                Gl.glColor3f(0.3F, 0.3F, 0.3F)
                            End If
                        End If
                    Else
                        Gl.glColor3f(1.0F, 0.0F, 0.0F)
                    End If
                End If

                Gl.glBegin(Gl.GL_LINE_STRIP)
                For i = 1 To vertexler.Count - 1
                    Gl.glVertex3f(CSng(vertexler(i).Location.X), CSng(vertexler(i).Location.Y), CSng(vertexler(i).Location.Z))
                Next
                Gl.glEnd()

                Gl.glBegin(Gl.GL_LINES)

                ' The circle is drawn as chords of 2π / segmentsayisi radians; each pass draws one
                ' chord from CAngle to CAngle + NewAngle. Z is never assigned in these loops.
                Dim NewAngle As Double = 2 * PI / Class1.segmentsayisi
                Dim centerP1, CenterP2 As Vector

                For CAngle As Double = 0 To 6.28 Step NewAngle
                    centerP1.X = otobusbaglantikalem.X + otobusLength * Cos(CAngle)
                    centerP1.Y = otobusbaglantikalem.Y + otobusLength * Sin(CAngle)
                    CenterP2.X = otobusbaglantikalem.X + otobusLength * Cos(CAngle + NewAngle)
                    CenterP2.Y = otobusbaglantikalem.Y + otobusLength * Sin(CAngle + NewAngle)
                    Gl.glVertex3f(CSng(centerP1.X), CSng(centerP1.Y), CSng(centerP1.Z))
                    Gl.glVertex3f(CSng(CenterP2.X), CSng(CenterP2.Y), CSng(CenterP2.Z))
                Next

                Gl.glEnd()
                Dim angel1 As Double = RadtoDegree(New Vector(1, 0, 0), Birimvec)
                Dim startKesitP1, EndKesitP1 As Vector
                ' The circle text starts 15 screen units left of and below the circle centre.
                Dim offsetText As Vector = otobusbaglantikalem + New Vector(-30 * scale1 / 2, -30 * scale1 / 2, 0)
                ' Vertical lines and right-pointing lines share the same label offsets; only
                ' left-pointing lines move the labels to the left side.
                If Abs(angel1 - 90) < 45 Or Abs(angel1 - 270) < 45 Then
                    startKesitP1 = otobusbaglantikalem + New Vector(otobusLength * 1.5, -24 * scale1, 0)
                    EndKesitP1 = otobusbaglantikalem + New Vector(otobusLength * 1.5, 6 * scale1, 0)
                Else
                    If Birimvec.X > 0 Then
                        startKesitP1 = otobusbaglantikalem + New Vector(otobusLength * 1.5, -24 * scale1, 0)
                        EndKesitP1 = otobusbaglantikalem + New Vector(otobusLength * 1.5, 6 * scale1, 0)
                    Else
                        startKesitP1 = otobusbaglantikalem + New Vector(-otobusLength * 1.5 - 80 * scale1, -24 * scale1, 0)
                        EndKesitP1 = otobusbaglantikalem + New Vector(-otobusLength * 1.5 - 80 * scale1, 6 * scale1, 0)
                    End If
                End If

                With TaslakTextObj
                    .textStr = "Bara BiO"
                    ' The circle text uses size 30. The next label sets 16, and the third inherits
                    ' it.
                    .FontSize = CSng(30 * scale1)
                    .Origin = offsetText
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.OtobusGerilim) & Class1.kVsonek2
                    .FontSize = CSng(16 * scale1)
                    .Origin = startKesitP1
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

                With TaslakTextObj
                    .textStr = Me.xDataNew(Class1.OtobusNo) & Class1.sonek3
                    .Origin = EndKesitP1
                    .Outline = True
                End With
                TaslakTextObj.drawalt()

                ' The dot colour depends only on the connection state: grey for 0, red otherwise.
                ' The point size is not set in this case, so it comes from earlier GL state.
                If Class1.ColorDrawing = False Then
                    If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                        Gl.glColor3f(0.3F, 0.3F, 0.3F)
                    Else
                        Gl.glColor3f(1.0F, 0.0F, 0.0F)
                    End If
                    Gl.glBegin(Gl.GL_POINTS)
                    Gl.glVertex3f(CSng(pointBus.X), CSng(pointBus.Y), CSng(pointBus.Z))
                    Gl.glEnd()
                End If

            ' TypeAlt 5 draws a plain polyline and TypeAlt 6 draws two circles with stubs from the
            ' ends. Both get connection dots near each end.
            Case 5, 6
                If Class1.ColorDrawing = False Then
                    If Me.Selected = False Then
                        Gl.glColor3f(CSng(LayerInfo1.color.gl_r), CSng(LayerInfo1.color.gl_g), CSng(LayerInfo1.color.gl_b))
                        If Me._Color.Index <> 256 Then
                            Gl.glColor3f(CSng(Me._Color.gl_r), CSng(Me._Color.gl_g), CSng(Me._Color.gl_b))
                        End If
                        ' Inside this case the check is always true; it applies the grey colour
                        ' for an unconnected line.
                        If (Me.TypeAlt = 5 Or Me.TypeAlt = 6) Then
                            If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                                Gl.glColor3f(0.3F, 0.3F, 0.3F)
                            End If
                        End If
                    Else
                        Gl.glColor3f(1.0F, 0.0F, 0.0F)
                    End If
                End If

                If Me.TypeAlt = 5 Then
                    Gl.glBegin(Gl.GL_LINE_STRIP)
                    For i = 1 To vertexler.Count - 1
                        Gl.glVertex3f(CSng(vertexler(i).Location.X), CSng(vertexler(i).Location.Y), CSng(vertexler(i).Location.Z))
                    Next
                    Gl.glEnd()

                End If


                If Me.TypeAlt = 6 Then

                    ' Circle radius for TypeAlt 6.
                    Dim lengthreaktor As Double = Me.xDataNew(Class1.Uzunluk) * (scale1) * 20
                    Dim StartP As Vector = Me.Points(0).Location
                    Dim EndP As Vector = Me.Points(1).Location
                    Dim Birimvec As Vector = (EndP - StartP).norm
                    Dim EndP1 As Vector = (StartP + EndP) / 2
                    ' The stubs start 1.5 radii (times BlkScaleX) either side of the midpoint and
                    ' run to Points(1) and Points(0). Example: with BlkScaleX 1 and a radius of
                    ' 20, they start 30 from the midpoint, which is the outer edge of each circle.
                    Dim EndPLine As Vector = EndP1 + Class1.InsertForm.BlkScaleX * 1.5 * lengthreaktor * Birimvec
                    Dim endp10 As Vector = EndP1 - Class1.InsertForm.BlkScaleX * 1.5 * lengthreaktor * Birimvec

                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(CSng(EndPLine.X), CSng(EndPLine.Y), CSng(EndPLine.Z))
                    Gl.glVertex3f(CSng(EndP.X), CSng(EndP.Y), CSng(EndP.Z))
                    Gl.glVertex3f(CSng(endp10.X), CSng(endp10.Y), CSng(endp10.Z))
                    Gl.glVertex3f(CSng(StartP.X), CSng(StartP.Y), CSng(StartP.Z))
                    Gl.glEnd()

                End If

                If (Me.TypeAlt = 5 Or Me.TypeAlt = 6) Then

                    Dim StartP As Vector = Me.Points(0).Location
                    Dim birimVec As Vector = (Me.Points(1).Location - StartP).norm
                    Dim uzatmaplakaP As Vector = StartP + birimVec * Class1.ActiveDoc1.PenSymbScale * (scale1) * 20
                    ' The second dot is placed from the last two Points, so on a multi-vertex
                    ' polyline it sits on the final segment, one pen-symbol distance back from the
                    ' last vertex.
                    Dim uzatmaplakaP2 As Vector = Me.Points(Me.Points.Count() - 2).Location
                    Dim uzatmaplakaP1 As Vector = Me.Points(Me.Points.Count() - 1).Location
                    Dim birimVec2 As Vector = (uzatmaplakaP2 - uzatmaplakaP1).norm
                    Dim uzatmaplakaP44 As Vector = uzatmaplakaP1 + birimVec2 * Class1.ActiveDoc1.PenSymbScale * (scale1) * 20
                    If Class1.ColorDrawing = False Then


                        ' A point size of 7 stays in effect for later point drawing.
                        Gl.glPointSize(7)

                        If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                            Gl.glColor3f(0.3F, 0.3F, 0.3F)
                        Else
                            Gl.glColor3f(1.0F, 0.0F, 0.0F)
                        End If

                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(CSng(uzatmaplakaP.X), CSng(uzatmaplakaP.Y), CSng(uzatmaplakaP.Z))
                        Gl.glEnd()
                        Gl.glBegin(Gl.GL_POINTS)
                        Gl.glVertex3f(CSng(uzatmaplakaP44.X), CSng(uzatmaplakaP44.Y), CSng(uzatmaplakaP44.Z))
                        Gl.glEnd()
                    End If

                End If

                ' The colour is recomputed because the dot step above may have left grey or red
                ' set.
                If Me.TypeAlt = 6 Then
                    Dim StartP As Vector = Me.Points(0).Location
                    Dim EndP As Vector = Me.Points(1).Location
                    Dim Birimvec As Vector = (EndP - StartP).norm
                    Dim MidP As Vector = (StartP + EndP) / 2
                    Dim trafoLength As Double = Me.xDataNew(Class1.Uzunluk) * (scale1) * 20
                    ' The circle centres are half a radius (times BlkScaleX) either side of the
                    ' midpoint, while the radius itself is not scaled by BlkScaleX. Example:
                    ' BlkScaleX 1 and a radius of 20 give centres ±10 apart from the midpoint, so
                    ' the circles overlap.
                    Dim CircleCenter1 As Vector = MidP + 0.5 * trafoLength * Class1.InsertForm.BlkScaleX * Birimvec
                    Dim CircleCenter2 As Vector = MidP - 0.5 * trafoLength * Class1.InsertForm.BlkScaleX * Birimvec

                    If Class1.ColorDrawing = False Then
                        If Me.Selected = False Then
                            Gl.glColor3f(CSng(LayerInfo1.color.gl_r), CSng(LayerInfo1.color.gl_g), CSng(LayerInfo1.color.gl_b))
                            If Me._Color.Index <> 256 Then
                                Gl.glColor3f(CSng(Me._Color.gl_r), CSng(Me._Color.gl_g), CSng(Me._Color.gl_b))
                            End If
                            If (Me.TypeAlt = 5 Or Me.TypeAlt = 6) Then
                                If Me.xDataNew(Class1.UzatmaCekmeDurum) = False Then
                                    Gl.glColor3f(0.3F, 0.3F, 0.3F)
                                End If
                            End If
                        Else
                            Gl.glColor3f(1.0F, 0.0F, 0.0F)
                        End If
                    End If

                    Gl.glBegin(Gl.GL_LINES)

                    Dim NewAngle As Double = 2 * PI / Class1.segmentsayisi
                    Dim centerP1, CenterP2 As Vector

                    For CAngle As Double = 0 To 6.28 Step NewAngle
                        centerP1.X = CircleCenter1.X + trafoLength * Cos(CAngle)
                        centerP1.Y = CircleCenter1.Y + trafoLength * Sin(CAngle)
                        CenterP2.X = CircleCenter1.X + trafoLength * Cos(CAngle + NewAngle)
                        CenterP2.Y = CircleCenter1.Y + trafoLength * Sin(CAngle + NewAngle)
                        Gl.glVertex3f(CSng(centerP1.X), CSng(centerP1.Y), CSng(centerP1.Z))
                        Gl.glVertex3f(CSng(CenterP2.X), CSng(CenterP2.Y), CSng(CenterP2.Z))
                    Next

                    For CAngle As Double = 0 To 6.28 Step NewAngle
                        centerP1.X = CircleCenter2.X + trafoLength * Cos(CAngle)
                        centerP1.Y = CircleCenter2.Y + trafoLength * Sin(CAngle)
                        CenterP2.X = CircleCenter2.X + trafoLength * Cos(CAngle + NewAngle)
                        CenterP2.Y = CircleCenter2.Y + trafoLength * Sin(CAngle + NewAngle)
                        Gl.glVertex3f(CSng(centerP1.X), CSng(centerP1.Y), CSng(centerP1.Z))
                        Gl.glVertex3f(CSng(CenterP2.X), CSng(CenterP2.Y), CSng(CenterP2.Z))
                    Next

                    Gl.glEnd()

                    Dim angel1 As Double = RadtoDegree(New Vector(1, 0, 0), Birimvec)
                    Dim textP1, textP2, textP3 As Vector
                    ' Vertical lines get three stacked labels to the right of the circles;
                    ' otherwise the labels stack below them. Each row is about 1.3 * 20 * scale1
                    ' apart.
                    If Abs(angel1 - 90) < 45 Or Abs(angel1 - 270) < 45 Then
                        textP1 = MidP + New Vector(trafoLength + 1 * scale1 * 20, 0.5 * scale1 * 20, 0)
                        textP2 = MidP + New Vector(trafoLength + 1 * scale1 * 20, -0.8 * scale1 * 20, 0)
                        textP3 = MidP + New Vector(trafoLength + 1 * scale1 * 20, -2.1 * scale1 * 20, 0)
                    Else
                        textP1 = MidP + New Vector(-1.8 * scale1 * 20, -trafoLength - 1 * scale1 * 20 - 0.5 * scale1 * 20, 0)
                        textP2 = MidP + New Vector(-1.8 * scale1 * 20, -trafoLength - 1 * scale1 * 20 - 1.8 * scale1 * 20, 0)
                        textP3 = MidP + New Vector(-1.8 * scale1 * 20, -trafoLength - 1 * scale1 * 20 - 3.1 * scale1 * 20, 0)
                    End If

                    With TaslakTextObj
                        ' Rotation is reset to 0 so the labels stay horizontal whatever angle an
                        ' earlier use left in the shared text object.
                        .Angle.Z = 0
                        .textStr = Me.xDataNew(Class1.TrafoGuc) & Class1.kVAsonek
                        ' 0.8 * 20 * scale1 equals the 16 * scale1 size used by the other cases;
                        ' the following two labels inherit it.
                        .FontSize = CSng(0.8 * scale1 * 20)
                        .Origin = textP1
                    End With
                    TaslakTextObj.drawalt()

                    With TaslakTextObj
                        .textStr = Me.xDataNew(Class1.PrimerGerilim) & Class1.ayrac & Me.xDataNew(Class1.SekonderGerilim) & Class1.kVsonek2
                        .Origin = textP2
                    End With
                    TaslakTextObj.drawalt()

                    With TaslakTextObj
                        .textStr = Me.xDataNew(Class1.TrafoNo) & Class1.sonek5
                        .Origin = textP3
                    End With
                    TaslakTextObj.drawalt()

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Drag preview: the symbol is drawn shifted by a temporary GL translation without touching
    ''' Points. The push and pop restore the previous matrix.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glPushMatrix()
        Gl.glTranslated(dx, dy, dz)
        Call DrawOtomasyon()
        Gl.glPopMatrix()
    End Sub

    ''' <summary>
    ''' Returns the type tag for this entity kind.
    ''' </summary>
    Public Overrides Function GetList() As String
        GetList = ObjectType.strTransmissionObj
    End Function
    ''' <summary>
    ''' Commits a move by shifting every point. It then rebuilds vertexler before BBoxupdate,
    ''' because the box is measured from the rebuilt vertices and grip points.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        For i As Integer = 0 To Me.Points.Count - 1
            Me.Points(i).Location.X = Me.Points(i).Location.X + dx
            Me.Points(i).Location.Y = Me.Points(i).Location.Y + dy
            Me.Points(i).Location.Z = Me.Points(i).Location.Z + dz
        Next

        Call regenVertex()
        Call BBoxupdate()
        Call regen()
    End Sub

    ''' <summary>
    ''' Grip dragging has no live preview; the body is empty.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    ''' <summary>
    ''' GripNo, Pt and rawcoord are not read here; the derived data is rebuilt from whatever Points
    ''' currently hold.
    ''' </summary>
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)

        Call regenVertex()
        Call BBoxupdate()
        Call regen()

    End Sub

    ''' <summary>
    ''' Each point is moved relative to p1, rotated by Aci about EksenPt2 through RotateVector, and
    ''' moved back. The derived data is then rebuilt in the same order as MoveEnd.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim Dv As Vector
        For i As Integer = 0 To Me.Points.Count - 1
            Dv = New Vector()
            Dv = Me.Points(i).Location - p1
            Dv = RotateVector(Dv, EksenPt2, Aci)
            Dv = Dv + p1
            Me.Points(i).Location = Dv
            Dv = New Vector()
        Next

        Call regenVertex()
        Call BBoxupdate()
        Call regen()
    End Sub


#Region "AlganBagAktifPasifYapılsınBaglantiKontrolu"
    ''' <summary>
    ''' For line types 5 to 9, finds the bar rectangle containing each end point and records the bar
    ''' numbers and a connection state in xDataNew. Drawing reads that state to choose between grey
    ''' and red.
    ''' </summary>
    Public Sub OtomasyonBaglantiContontrol()
        If xDataNew Is Nothing = False Then
            Select Case Me.TypeAlt
                Case 5, 6, 7, 8, 9
                    Dim cnt1 As TransmissionObj = Me
                    Dim p1count As Integer = cnt1.Points.Count() - 1
                    Dim StartPoint, EndPoint As System.Drawing.PointF
                    ' The points and the rectangle corners are both multiplied by 1000, so the
                    ' region hit test compares values in the same scaled space.
                    StartPoint = New System.Drawing.PointF(cnt1.Points(0).Location.X * 1000, cnt1.Points(0).Location.Y * 1000)
                    EndPoint = New System.Drawing.PointF(cnt1.Points(p1count).Location.X * 1000, cnt1.Points(p1count).Location.Y * 1000)
                    Dim startpointcontrol, endpointcontrol As Integer
                    startpointcontrol = 0
                    endpointcontrol = 0
                    Dim scale1 As Double = (1 / Class1.ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
                    If scale1 = 0 Then scale1 = 1

                    ' Every bar in BarGrup is tested, so each entry needs at least two points and
                    ' a filled xDataNew. When rectangles overlap, the last matching bar wins.
                    For Each newcnt As TransmissionObj In Class1.ActiveDoc1.PenselDrawing.BarGrup
                        Dim CL, CL2, CL3, CL4 As Vector
                        Dim toPerp As Vector

                        Dim p1 As Vector = (newcnt.Points(0).Location)
                        Dim p2 As Vector = newcnt.Points(1).Location
                        Dim Rvector As Vector = p2 - p1
                        Dim Bir As Vector = Rvector.norm
                        toPerp = Bir.crossProduct(Bir, New Vector(0, 0, 1))
                        ' The hit rectangle uses a half-width of 20 screen units, wider than the
                        ' 10 or 25 used to draw the bar.
                        CL = (p1 - toPerp * 20 * scale1) * 1000
                        CL2 = (p1 + toPerp * 20 * scale1) * 1000
                        CL3 = (p2 - toPerp * 20 * scale1) * 1000
                        CL4 = (p2 + toPerp * 20 * scale1) * 1000
                        Dim point1, point2, point3, point4 As System.Drawing.PointF
                        point1 = New System.Drawing.PointF(CL2.X, CL2.Y)
                        point2 = New System.Drawing.PointF(CL4.X, CL4.Y)
                        point3 = New System.Drawing.PointF(CL3.X, CL3.Y)
                        point4 = New System.Drawing.PointF(CL.X, CL.Y)
                        Dim Pth As New System.Drawing.Drawing2D.GraphicsPath
                        Pth.AddPolygon({point1, point2, point3, point4})
                        Dim RG As New System.Drawing.Region(Pth)
                        If RG.IsVisible(StartPoint) Then
                            ' BilesenAdı is converted to an Integer here; 0 is kept to mean "no
                            ' bar found".
                            startpointcontrol = newcnt.xDataNew(Class1.BilesenAdı)
                        End If
                        If RG.IsVisible(EndPoint) Then
                            endpointcontrol = newcnt.xDataNew(Class1.BilesenAdı)
                        End If

                        ' The region and path hold GDI+ resources and are released on every pass.
                        RG.Dispose()
                        Pth.Dispose()
                        Pth = Nothing
                    Next

                    Select Case Me.TypeAlt
                        Case 5, 6
                            ' Types 5 and 6 count as connected only when both ends lie on bars
                            ' with different numbers. Example: start on bar 3 and end on bar 5
                            ' store 3, 5 and state 1; start and end on the same bar reset all
                            ' three values to 0.
                            If startpointcontrol = 0 Or endpointcontrol = 0 Or startpointcontrol = endpointcontrol Then
                                Me.xDataNew(Class1.UzatmaBaglantiNo) = 0
                                Me.xDataNew(Class1.BaglantiBilesenNo) = 0
                                Me.xDataNew(Class1.UzatmaCekmeDurum) = 0

                            Else
                                Me.xDataNew(Class1.UzatmaBaglantiNo) = startpointcontrol

                                Me.xDataNew(Class1.BaglantiBilesenNo) = endpointcontrol

                                Me.xDataNew(Class1.UzatmaCekmeDurum) = 1
                            End If
                            Exit Select

                        ' Types 7, 8 and 9 depend on the start point alone; BaglantiBilesenNo is
                        ' left untouched.
                        Case 7, 8, 9
                            If startpointcontrol = 0 Then
                                Me.xDataNew(Class1.UzatmaBaglantiNo) = 0
                                Me.xDataNew(Class1.UzatmaCekmeDurum) = 0
                            Else
                                Me.xDataNew(Class1.UzatmaBaglantiNo) = startpointcontrol

                                Me.xDataNew(Class1.UzatmaCekmeDurum) = 1
                            End If

                    End Select

            End Select

        End If
    End Sub

#End Region

#Region "OtomasyonBagliNesneleriGuncelle"
    ''' <summary>
    ''' Called with the offset of this bar's move. It shifts the matching ends of the connection
    ''' objects in OtomasyonBaglanti so they follow the bar. UzatmaBaglantiNo marks the start end
    ''' and BaglantiBilesenNo marks the far end.
    ''' </summary>
    Public Sub OtomasyonBagliNesneleriGuncelle(ByVal dx As Double, ByVal dy As Double)

        If xDataNew Is Nothing = False Then
            Dim currentBilesenadı As String = Me.xDataNew(Class1.BilesenAdı)
            Dim baglantiguncellemevar As Integer

            For Each newcnt As TransmissionObj In Class1.ActiveDoc1.PenselDrawing.OtomasyonBaglanti
                Dim p1count As Integer = newcnt.Points.Count() - 1
                Dim StartPoint, EndPoint As System.Drawing.PointF
                StartPoint = New System.Drawing.PointF(newcnt.Points(0).Location.X, newcnt.Points(0).Location.Y)
                EndPoint = New System.Drawing.PointF(newcnt.Points(p1count).Location.X, newcnt.Points(p1count).Location.Y)
                baglantiguncellemevar = newcnt.xDataNew(Class1.UzatmaBaglantiNo)


                Select Case newcnt.TypeAlt
                    Case Is = 5
                        ' Type 5, far end attached: the last point moves by (dx, dy) and the point
                        ' before it moves by dx only, unless that point is the first one. Example:
                        ' points (0,0),(0,50),(100,50) with offset (10,5) become
                        ' (0,0),(10,50),(110,55).
                        If CInt(newcnt.xDataNew(Class1.BaglantiBilesenNo)) = currentBilesenadı Then 'arasındaki baglantıyı tasi

                            newcnt.Points(p1count).Location += New Vector(dx, dy, 0)



                            If p1count - 1 <> 0 Then

                                newcnt.Points(p1count - 1).Location += New Vector(dx, 0, 0)
                            End If

                            newcnt.BBoxupdate()

                        End If

                        ' Type 5, start attached: point 0 moves fully and point 1 moves
                        ' horizontally, except on a two-point line, where point 1 is the far end.
                        If baglantiguncellemevar = currentBilesenadı Then
                            newcnt.Points(0).Location += New Vector(dx, dy, 0)
                            If newcnt.Points.Count <> 2 Then
                                newcnt.Points(1).Location += New Vector(dx, 0, 0)
                            End If
                            newcnt.BBoxupdate()
                        End If

                    ' Types 7, 8 and 9: the first two points move together, so the first segment
                    ' keeps its shape.
                    Case Is = 7, 8, 9
                        If baglantiguncellemevar = currentBilesenadı Then

                            newcnt.Points(0).Location += New Vector(dx, dy, 0)
                            newcnt.Points(1).Location += New Vector(dx, dy, 0)


                            newcnt.BBoxupdate()
                        End If
                    ' Type 6: each end moves on its own, point 0 for a start match and point 1 for
                    ' a far-end match. A line attached at both ends to this bar would move
                    ' entirely.
                    Case Is = 6
                        Dim baglantiguncellemevar1 As Integer = newcnt.xDataNew(Class1.BaglantiBilesenNo)
                        If baglantiguncellemevar = currentBilesenadı Then


                            newcnt.Points(0).Location += New Vector(dx, dy, 0)


                            newcnt.BBoxupdate()
                        End If

                        If baglantiguncellemevar1 = currentBilesenadı Then


                            newcnt.Points(1).Location += New Vector(dx, dy, 0)

                            newcnt.BBoxupdate()

                        End If

                End Select

                
            Next

        End If
    End Sub

#End Region


    ''' <summary>
    ''' vertexler has Points.Count + 1 slots and is filled from index 1, and every reader loops from
    ''' 1. For TypeAlt 10, GripPoints gets one slot for the midpoint plus one per stub end, using
    ''' the same formulas as the drawing so the grips sit on the drawn stub ends.
    ''' </summary>
    Public Sub regenVertex()
        ReDim vertexler(Me.Points.Count())

        For i As Integer = 1 To Me.Points.Count()
            vertexler(i).Location = Me.Points(i - 1).Location
        Next

        If Me.TypeAlt = 10 Then

            Dim BagPts, BagPte As Vector
            Dim barpoint As Vector
            BagPts = Me.Points(0).Location
            BagPte = Me.Points(1).Location
            barpoint = (BagPts + BagPte) / 2
            'baragirislerin oldugu nokta

            Dim BirimBagVec As Vector = (BagPte - BagPts).norm
            Dim toPerp2 As Vector = BirimBagVec.crossProduct(BirimBagVec, New Vector(0, 0, 1))
            ' Example with the default values and a bar from (0,0) to (10,0): grip 0 is at (5,0).
            ' The input stub end is at x 5, and the output stub ends are at x 4.5 and 5.5. Each
            ' lies 2 units off the bar on its side.
            ReDim GripPoints(Me._girisNo + Me._cikisNo)
            GripPoints(0) = (BagPts + BagPte) / 2
            Dim CistartPoint As Vector
            Dim pushcount As Integer = 0
            For i As Integer = 1 To _girisNo
                pushcount += 1
                CistartPoint = barpoint - BirimBagVec * _baragirismes * CDbl((_girisNo + 1)) / 2 + BirimBagVec * _baragirismes * i
                CistartPoint -= toPerp2 * _fiderUzunluk
                GripPoints(pushcount) = CistartPoint

            Next

            For i As Integer = 1 To _cikisNo
                pushcount += 1
                CistartPoint = barpoint - BirimBagVec * _baragirismes * CDbl((_cikisNo + 1)) / 2 + BirimBagVec * _baragirismes * i
                CistartPoint += toPerp2 * _fiderUzunluk
                GripPoints(pushcount) = CistartPoint

            Next

        End If

    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field shallowly. Points and xDataNew are then rebuilt as new
    ''' objects, so editing the copy's geometry or attributes leaves the original unchanged.
    ''' TaslakTextObj, vertexler and GripPoints stay shared until they are reassigned. Me.xDataNew
    ''' must not be Nothing for the copy loop.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As ObjLib.Entity)
        Dim normdia As New TransmissionObj
        normdia = Me.MemberwiseClone
        ReDim normdia.Points(Me.Points.Count - 1)
        For i As Integer = 0 To Me.Points.Count - 1
            normdia.Points(i).Location = New Vector
            normdia.Points(i).Location.X = Me.Points(i).Location.X
            normdia.Points(i).Location.Y = Me.Points(i).Location.Y
            normdia.Points(i).Location.Z = Me.Points(i).Location.Z
            normdia.Points(i).Bulge = Me.Points(i).Bulge
        Next
        normdia.xDataNew = New Dictionary(Of String, String)
        For Each cnt In Me.xDataNew
            normdia.xDataNew.Add(cnt.Key, cnt.Value)
        Next
        Select Case Me.TypeAlt

            ' A copied bar gets BilesenAdı set to NewBilesenNo + 1 and joins the bar group. Every
            ' other type joins the connection list instead.
            Case Is = 10
                Dim newbusbarnumber As Object
                newbusbarnumber = Class1.ActiveDoc1.RootDataForm.BarGrup.NewBilesenNo
                normdia.xDataNew(Class1.BilesenAdı) = newbusbarnumber + 1
                Class1.ActiveDoc1.RootDataForm.BarGrup.addNewBBSDataCon(normdia)
            Case Else

                Class1.ActiveDoc1.RootDataForm.OtomasyonBaglanti.addNewBBSDataCon(normdia)

        End Select

        Obj = normdia
    End Sub

    ''' <summary>
    ''' Nothing is drawn while points are being entered with the mouse.
    ''' </summary>
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)

    End Sub
    ''' <summary>
    ''' Prints only the raw polyline through GDI+, not the symbols, labels or dots. Each point is
    ''' scaled, shifted by Panpt, and has its Y negated, because screen Y grows downward. Example:
    ''' point (10,20) with scale (2,2) and pan (5,5) becomes (15,35) and is drawn at (15,-35).
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)

        For i As Integer = 0 To Points.Count - 2
            Dim p1x, p1y, p2x, p2y As Single
            p1x = Points(i).Location.X * scale1.X - Panpt.X
            p1y = Points(i).Location.Y * scale1.Y - Panpt.Y
            p2x = Points(i + 1).Location.X * scale1.X - Panpt.X
            p2y = Points(i + 1).Location.Y * scale1.Y - Panpt.Y

            Gr.DrawLine(pen1, p1x, -p1y, p2x, -p2y)
        Next
        ' A closed polyline gets one extra segment from the last point back to the first.
        If Closed = True Then
            Dim p1x, p1y, p2x, p2y As Single
            p1x = Points(Points.Count - 1).Location.X * scale1.X - Panpt.X
            p1y = Points(Points.Count - 1).Location.Y * scale1.Y - Panpt.Y
            p2x = Points(0).Location.X * scale1.X - Panpt.X
            p2y = Points(0).Location.Y * scale1.Y - Panpt.Y

            Gr.DrawLine(pen1, p1x, -p1y, p2x, -p2y)
        End If
    End Sub
    ''' <summary>
    ''' The order of the list is colour index, layer, line type, line type scale, then line weight;
    ''' SetProperties reads the same positions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As System.Collections.ArrayList)
        Dim prop1 As New ArrayList
        prop1.Add(_Color.Index)
        prop1.Add(Layer)
        prop1.Add(MyLineType)
        prop1.Add(LinetypeScale)
        prop1.Add(_LineWeight)

        Prop = prop1
    End Sub

    Public Overrides Sub SetProperties(ByVal Prop As System.Collections.ArrayList)
        ' An entry whose text equals strIgnore leaves that property unchanged, so a caller can
        ' change only some of the properties.
        If Prop(0).ToString <> strIgnore Then _Color.Index = Prop(0)
        If Prop(1).ToString <> strIgnore Then Layer = Prop(1)
        If Prop(2).ToString <> strIgnore Then MyLineType = Prop(2)
        If Prop(3).ToString <> strIgnore Then LinetypeScale = Prop(3)
        If Prop(4).ToString <> strIgnore Then _LineWeight = Prop(4)

    End Sub

End Class
