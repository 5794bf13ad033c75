' Draws an elevation profile of the KotPtler points, with curves between consecutive Direkler
' entries, a table beneath it and a plan view, all into one OpenGL display list whose name is ID.
' regen compiles the list by running drawalt, which calls sablonegrisi. sablonegrisi calls KotCiz
' first, because KotCiz rebuilds KotPtlerUTM and BastanMesafeler, and DirekCiz and BigiTablosu
' index both arrays afterwards. Draw then replays the compiled list, or draws immediately when ID
' is 0. Of the editing overrides, only Move/MoveEnd and the property methods act; the grip, scale,
' rotate and mirror overrides have empty bodies.
Imports Tao.OpenGl
Public Class ENH_profil
    Inherits Entity

    Public xDatanew As Dictionary(Of String, String)

    Dim Katman As Layers = Nothing

    Public Origin As Vector = New Vector()
    Public Direkler As New ArrayList
    Public Someler As Integer() = New Integer() {}
    Public Poligonlar As Integer() = New Integer() {}
    ''' <summary>
    ''' Seventeen default points. KotNoktalariniUTMyeCevir passes each X as latitude and each Y as
    ''' longitude to DotNetCoords.LatLng, and keeps Z as the elevation.
    ''' </summary>
    Public KotPtler As Vector() = New Vector() {New Vector(40.8423204921972, 31.2009143829346, 157.610092163086), _
                                                New Vector(40.8427425495735, 31.2016439391408, 158.555023193359), _
                                                New Vector(40.8431646023537, 31.2023735046387, 158.546936035156), _
                                                New Vector(40.8436191214023, 31.203360550787, 161.850723266602), _
                                                New Vector(40.844073632038, 31.2043476104736, 163.362091064453), _
                                                New Vector(40.844495681749, 31.2055063173891, 161.966186523438), _
                                                New Vector(40.8449177198664, 31.2066650390625, 160.277160644531), _
                                                New Vector(40.8457293348266, 31.2079524836223, 161.017959594727), _
                                                New Vector(40.8465409354738, 31.2092399597168, 160.978302001953), _
                                                New Vector(40.847320062561, 31.2099695119912, 161.632522583008), _
                                                New Vector(40.848099185052, 31.2106990814209, 162.231185913086), _
                                                New Vector(40.849754787585, 31.2130164521074, 162.959091186523), _
                                                New Vector(40.8514103437428, 31.2153339385986, 165.691909790039), _
                                                New Vector(40.8521894266735, 31.2172221915418, 167), _
                                                New Vector(40.8529684788141, 31.2191104888916, 168.516647338867), _
                                                New Vector(40.8530983531836, 31.22181415028, 169.993560791016), _
                                                New Vector(40.8532281644302, 31.2245178222656, 173.862)}
    ''' <summary>
    ''' These three arrays start with one empty slot. KotCiz reallocates all three to KotPtler's
    ''' length before any of them is read.
    ''' </summary>
    Public KotPtlerUTM As Vector() = New Vector(0) {}
    Public BastanMesafeler As Double() = New Double(0) {}
    Public GercekNoktalar As Vector() = New Vector(0) {}

    Public IletkenTipi As IletkenType
    Public Bolge As Integer
    Public ProjeName As String

    ''' <summary>
    ''' Multiplier applied to every horizontal profile coordinate in the drawing methods. Offsets
    ''' such as the flag and table sizes are added after scaling, so they do not change with this
    ''' value.
    ''' </summary>
    Public YatayOlcek As Double = 1
    ''' <summary>
    ''' Multiplier applied to every vertical profile coordinate. It is applied to elevations after
    ''' KotNoktalariniUTMyeCevir has already shifted them.
    ''' </summary>
    Public DikeyOlcek As Double = 1

    ''' <summary>
    ''' DirekCiz reads tmax, MyParam.pn and MaxParabol from this object, so it must be set before
    ''' any regen that runs while Direkler holds two or more entries. The parameterless constructor
    ''' leaves it Nothing.
    ''' </summary>
    Public MyEnhIletken As Enhsablon


    Public Sub New()

    End Sub

    ''' <summary>
    ''' ID doubles as the OpenGL display-list name used by Draw and regen. Non-zero IDs get a
    ''' compiled list; 0 means immediate drawing.
    ''' </summary>
    Public Sub New(ID As Integer, Origin As Vector, LayerName As Layers, colors As AciColor, lineweight1 As LineWeight)
        MyBase.New()
        Type = ObjectType.Profil
        Me.ID = ID
        Me._Layer = LayerName
        Me._Color = colors
        Me._LineTypeScale = ActiveDoc1.activePage.ActiveLineTypeScale

        Me._LineWeight = lineweight1

        ' Created before regen runs, so the first compile can already reach the DirekCiz
        ' parameters.
        MyEnhIletken = New Enhsablon(0, New Vector(0, 0, 0), LayerName, colors, lineweight1, ada.adp.aBU, 3, 150.0, 1, 1)

        LayerTools.AddObjecttoLayerNEW(Me)

        ' Compiles the display list at once, which also runs KotCiz on the default KotPtler
        ' points.
        regen()
    End Sub
    ''' <summary>
    ''' A non-zero ID replays the list compiled by regen, so later changes to fields appear only
    ''' after the next regen. With ID 0, drawalt runs on every call, and so do the text additions it
    ''' makes.
    ''' </summary>
    Public Overrides Sub Draw()
        If ID <> 0 Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub

    Public Overrides Sub drawalt()
        sablonegrisi(Me)
    End Sub

    ''' <summary>
    ''' Drag preview only. It draws a 20-unit cross at Origin shifted by the offset and leaves
    ''' Origin unchanged; MoveEnd commits the shift.
    ''' </summary>
    Public Overrides Sub Move(dx As Double, dy As Double, dz As Double)
        Dim Pt As Vector = Origin + New Vector(dx, dy, dz)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(Pt.X - 10, Pt.Y, Pt.Z)
        Gl.glVertex3f(Pt.X + 10, Pt.Y, Pt.Z)
        Gl.glVertex3f(Pt.X, Pt.Y - 10, Pt.Z)
        Gl.glVertex3f(Pt.X, Pt.Y + 10, Pt.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Function GetList() As String
        Return ada.adp.BF
    End Function
    Public Overrides Sub MoveEnd(dx As Double, dy As Double, dz As Double)
        Origin += New Vector(dx, dy, dz)
    End Sub
    Public Overrides Sub MoveGrip(GripNo As Integer, Pt As Vector, rawcoord As Vector)

    End Sub
    Public Overrides Sub MoveGripEnd(GripNo As Integer, Pt As Vector, rawcoord As Vector)

    End Sub
    Public Overrides Sub ScaleEnd(p1 As Vector, sFactor As Vector)

    End Sub
    Public Overrides Sub Rotate(p1 As Vector, EksenPt2 As Vector, Aci As Double)

    End Sub
    Public Overrides Sub RotateEnd(p1 As Vector, EksenPt2 As Vector, Aci As Double)

    End Sub
    ''' <summary>
    ''' The new instance is replaced at once by MemberwiseClone, which makes a shallow copy. The
    ''' clone therefore shares arrays and lists such as Direkler, KotPtler and MyEnhIletken with the
    ''' source.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Dim nesne As New ENH_profil()
        nesne = MemberwiseClone()
        Obj = nesne
    End Sub
    Public Overrides Sub Mirror(p1 As Vector, p2 As Vector)

    End Sub
    Public Overrides Sub MirrorEnd(p1 As Vector, p2 As Vector)

    End Sub
    ''' <summary>
    ''' Produces [color index, layer]. SetProperties reads the entries back by the same positions.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim Liste As New ArrayList
        Liste.Add(Me._Color.Index)

        Liste.Add(Me.Layer)

        Prop = Liste

    End Sub
    ''' <summary>
    ''' Each entry whose text equals ada.adp.EF is skipped, which leaves the matching property as it
    ''' was.
    ''' </summary>
    Public Overrides Sub SetProperties(Prop As ArrayList)
        If Prop(0).ToString <> ada.adp.EF Then Me._Color.Index = Prop(0)

        If Prop(1).ToString <> ada.adp.EF Then Me.Layer = CStr(Prop(1))

    End Sub

#Region "ENH_PROFIL"
    ''' <summary>
    ''' Called with Me from drawalt, so the Origin assignment copies the entity's own value. The
    ''' loop starts at 1 because DirekCiz draws the span between entries i-1 and i; with fewer than
    ''' two entries, no spans are drawn.
    ''' </summary>
    Public Sub sablonegrisi(Obj As ENH_profil)
        Origin = Obj.Origin
        KotCiz()

        For i As Integer = 1 To Direkler.Count - 1
            DirekCiz(i)
        Next

        If Obj.Selected = False Then
            ' Color index 256 takes the layer's color, and selection overrides both with red.
            ' BigiTablosu sets no color of its own, so its table lines use the color chosen here.
            If Obj._Color.Index = 256 Then
                Gl.glColor3f(Obj._Layer.color.gl_r, Obj._Layer.color.gl_g, Obj._Layer.color.gl_b)
            Else
                Gl.glColor3f(Obj._Color.gl_r, Obj._Color.gl_g, Obj._Color.gl_b)
            End If
        Else
            Gl.glColor3f(1, 0, 0)
        End If

        BigiTablosu()

        ' Marks Origin with a 2-pixel red point after the table is drawn.
        Gl.glPointSize(2)
        Gl.glColor3f(1, 0, 0)

        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(Origin.X, Origin.Y, Origin.Z)
        Gl.glEnd()
    End Sub

    ''' <summary>
    ''' Draws one span, ending at pole DirekNo, and expects DirekNo &gt;= 1. Pole heights are added
    ''' to the shifted ground elevations from KotPtlerUTM. The horizontal positions come from
    ''' BastanMesafeler, so KotCiz must have run earlier in the same pass.
    ''' </summary>
    Public Sub DirekCiz(DirekNo As Integer)
        Dim OncekiDirek As Direk = Direkler(DirekNo - 1)
        Dim h1 As Double = OncekiDirek.DirekBoyu
        Dim Pi1 As Integer = OncekiDirek.PolygonNo
        Dim Pt1 As Vector = KotPtlerUTM(Pi1)
        Dim YeniDirek As Direk = Direkler(DirekNo)
        Dim h2 As Double = YeniDirek.DirekBoyu
        Dim Pi2 As Integer = YeniDirek.PolygonNo
        Dim Pt2 As Vector = KotPtlerUTM(Pi2)


        Dim ZDirek1 As Double = Pt1.Z + h1
        Dim ZDirek2 As Double = Pt2.Z + h2
        ' Horizontal length of the span along the profile, and the height difference between the
        ' two pole tops.
        Dim Bastan2Mesafe As Double = BastanMesafeler(Pi2) - BastanMesafeler(Pi1)
        Dim Dz As Double = ZDirek2 - ZDirek1

        ' dx1 and dx2 always sum to the span. Dz shifts the split away from the midpoint by
        ' tmax*Dz/(pn*span). Example: span 100, Dz 0 gives 50 and 50. With tmax/pn = 1000 and Dz
        ' 5, the shift is 1000*5/100 = 50, so dx1 = 0 and dx2 = 100.
        Dim dx1 As Double = Bastan2Mesafe / 2 - MyEnhIletken.tmax * Dz / (MyEnhIletken.MyParam.pn * Bastan2Mesafe)
        Dim dx2 As Double = Bastan2Mesafe / 2 + MyEnhIletken.tmax * Dz / (MyEnhIletken.MyParam.pn * Bastan2Mesafe)


        'Direk Ciz

        If DirekNo = 1 Then
            Gl.glColor3f(0, 0, 1)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(BastanMesafeler(Pi1) * YatayOlcek, Pt1.Z * DikeyOlcek, 0)
            Gl.glVertex3f(BastanMesafeler(Pi1) * YatayOlcek, ZDirek1 * DikeyOlcek, 0)
            Gl.glEnd()

        End If


        Gl.glColor3f(0, 0, 1)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(BastanMesafeler(Pi2) * YatayOlcek, Pt2.Z * DikeyOlcek, 0)
        Gl.glVertex3f(BastanMesafeler(Pi2) * YatayOlcek, ZDirek2 * DikeyOlcek, 0)

        Gl.glEnd()

        Dim lst As New ArrayList

        Gl.glBegin(Gl.GL_LINE_STRIP)


        ' q is the drop from pole 1's top to the curve's vertex over the distance dx1, computed
        ' with pn/(2*tmax). Subtracting it places the vertex height ka below pole 1's top.
        Dim q As Double = MyEnhIletken.MyParam.pn * (-dx1) ^ 2 / (2 * MyEnhIletken.tmax)
        Dim ka As Double = ZDirek1 - q
        ' Horizontal screen offset of pole 1. The curve's local x is measured from its vertex, and
        ' each vertex is drawn at (x + dx1) scaled plus h, so x = 0 lands dx1 to the right of pole
        ' 1.
        Dim h As Double = BastanMesafeler(Pi1) * YatayOlcek

        ' Runs in unit steps and extends 5 units beyond both poles. The vertex x = 0 falls in the
        ' span only when dx1 is between 0 and the span.
        For x As Double = -dx1 - 5 To Bastan2Mesafe - dx1 + 5

            Dim Y As Double = (MyEnhIletken.MaxParabol * 1000) * x ^ 2 + ka

            ' At most one sample lands strictly inside (-1, 1), and it emits two red vertices
            ' around the vertex. Setting x to 1 makes Next resume at 2, so the white series
            ' continues past that window.
            If x > -1 And x < 1 Then 'en min noktadan bir birim atla
                Gl.glColor3f(1, 0, 0)
                Gl.glVertex3f((dx1) * YatayOlcek + h, (Y - 1) * DikeyOlcek, 0)
                Gl.glVertex3f((dx1 + 1) * YatayOlcek + h, (Y) * DikeyOlcek, 0)
                x = 1
            Else 'Yoksa boyle seri ciz
                Gl.glColor3f(1, 1, 1)
                Gl.glVertex3f((x + dx1) * YatayOlcek + h, (Y) * DikeyOlcek, 0)
            End If

        Next
        Gl.glEnd()

        ' These three values are computed from the same span parameters, and this method draws
        ' nothing with them.
        Dim dx1_3 As Double = dx1 ^ 3
        Dim dx2_3 As Double = dx2 ^ 3
        Dim pn_sqr_div_6_TmaxSqr As Double = MyEnhIletken.MyParam.pn ^ 2 / (6 * MyEnhIletken.tmax ^ 2)

        Gl.glColor3f(1, 1, 0)

        ' Saves the enable state, so the stipple switched on below cannot leak into later drawing
        ' in the list.
        Gl.glPushAttrib(Gl.GL_ENABLE_BIT)


        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        ' Factor 3 with the alternating bit pattern 0xAAAA gives dashes of 3 pixels on and 3 off.
        Gl.glLineStipple(3, &HAAAAUS)

        Gl.glBegin(Gl.GL_LINE_STRIP)

        ' Same parabola lowered by 6 units, dashed in yellow, and limited to the stretch between
        ' the two poles with no 5-unit overhang.
        For x As Double = -dx1 To Bastan2Mesafe - dx1

            Dim Y As Double = (MyEnhIletken.MaxParabol * 1000) * x ^ 2 + ka - 6
            Gl.glVertex3f((x + dx1) * YatayOlcek + h, (Y) * DikeyOlcek, 0)
        Next
        Gl.glEnd()

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        Gl.glPopAttrib()


    End Sub

    ''' <summary>
    ''' Draws a flag marker above the scaled level. A staff rises from +15 to +33, a filled triangle
    ''' 7 units wide spans +30 to +33, and a slanted line runs from +27 up to the triangle's tip.
    ''' Any OpenGL error is shown in a message box instead of being raised.
    ''' </summary>
    Public Sub BayrakCiz(YatayX As Double, DirekTepeSeviye As Double)

        Try

            Gl.glColor3f(1, 1, 1)
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(YatayX * YatayOlcek, DirekTepeSeviye * DikeyOlcek + 15, 0)
            Gl.glVertex3f(YatayX * YatayOlcek, DirekTepeSeviye * DikeyOlcek + 33, 0)
            Gl.glEnd()

            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
            Gl.glBegin(Gl.GL_POLYGON)
            Gl.glVertex3f(YatayX * YatayOlcek, DirekTepeSeviye * DikeyOlcek + 30, 0)
            Gl.glVertex3f(YatayX * YatayOlcek + 7, DirekTepeSeviye * DikeyOlcek + 30, 0)
            Gl.glVertex3f(YatayX * YatayOlcek, DirekTepeSeviye * DikeyOlcek + 33, 0)
            Gl.glEnd()

            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3f(YatayX * YatayOlcek, DirekTepeSeviye * DikeyOlcek + 27, 0)
            Gl.glVertex3f(YatayX * YatayOlcek + 7, DirekTepeSeviye * DikeyOlcek + 30, 0)
            Gl.glEnd()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds KotPtlerUTM, BastanMesafeler and GercekNoktalar before any drawing, and needs at
    ''' least one point, since index 0 is read unguarded. BastanMesafeler(0) keeps the zero set by
    ''' ReDim; each later entry adds norm2 of the planar difference to the previous point, with Z
    ''' ignored.
    ''' </summary>
    Public Sub KotCiz()

        KotNoktalariniUTMyeCevir()

        Dim x As Double = 0
        ReDim BastanMesafeler(KotPtlerUTM.Count - 1)
        'CIZGI CIZ
        Gl.glColor3f(1, 0, 1)
        Gl.glBegin(Gl.GL_LINE_STRIP)

        ' The strip starts at the first point's elevation at x = 0.
        Gl.glVertex3f(0, KotPtlerUTM(0).Z * DikeyOlcek, 0)

        ReDim GercekNoktalar(KotPtlerUTM.Count - 1)

        GercekNoktalar(0) = New Vector(0, KotPtlerUTM(0).Z * DikeyOlcek, 0)
        For i As Integer = 1 To KotPtlerUTM.Count - 1

            Dim Pt1 As Vector = KotPtlerUTM(i - 1)


            Dim Pt2 As Vector = KotPtlerUTM(i)
            Dim dx As Vector = New Vector(Pt1.X, Pt1.Y, 0) - New Vector(Pt2.X, Pt2.Y, 0)
            x += dx.norm2
            BastanMesafeler(i) = x
            ' For each point, the strip goes to the elevation, drops to the baseline and returns,
            ' so every point gets a vertical tick.
            Gl.glVertex3f(x * YatayOlcek, KotPtlerUTM(i).Z * DikeyOlcek, 0)
            Gl.glVertex3f(x * YatayOlcek, KotPtlerUTM(i).Z * DikeyOlcek, 0)
            Gl.glVertex3f(x * YatayOlcek, 0, 0)
            Gl.glVertex3f(x * YatayOlcek, KotPtlerUTM(i).Z * DikeyOlcek, 0)

            ' Stores the scaled on-screen position of each profile point.
            GercekNoktalar(i) = New Vector(x * YatayOlcek, KotPtlerUTM(i).Z * DikeyOlcek, 0)
        Next

        ' Closes the outline along the baseline back to x = 0.
        Gl.glVertex3f(x * YatayOlcek, 0, 0)
        Gl.glVertex3f(0, 0, 0)
        Gl.glEnd()

        ' Recomputes the same cumulative sums to place flags. The first point always gets a flag
        ' 10 units above its elevation, and each index listed in Someler gets one 4 units above.
        x = 0
        BayrakCiz(x, KotPtlerUTM(0).Z + 10)
        For i As Integer = 1 To KotPtlerUTM.Count - 1

            Dim Pt1 As Vector = KotPtlerUTM(i - 1)


            Dim Pt2 As Vector = KotPtlerUTM(i)
            Dim dx As Vector = New Vector(Pt1.X, Pt1.Y, 0) - New Vector(Pt2.X, Pt2.Y, 0)
            x += dx.norm2

            If Someler.Contains(i) Then
                BayrakCiz(x, KotPtlerUTM(i).Z + 4)
            End If

        Next


        Gl.glColor3f(0, 1, 0)

        ' Writes each point's index 2 units below its profile vertex. The position is set through
        ' the property named in ada.adp.abG.
        For i As Integer = 0 To KotPtlerUTM.Count - 1
            Dim Yazi As Object = ActiveDoc1.AddText
            CallByName(Yazi, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(i) * YatayOlcek, KotPtlerUTM(i).Z * DikeyOlcek - 2, 0))
            Yazi.AlignmentPoint = 3
            Yazi.Text = i
            Yazi.Add()
            Yazi = Nothing
        Next

        ' Plan view. Each point is converted to UTM again, and this fixed easting/northing is
        ' subtracted. These coordinates are not shifted by the minima, so the plan view sits apart
        ' from the profile in the same list.
        Dim OrijinPt As Vector = New Vector(345306.0, 4523266.0, 0)

        Dim YeniPt As New ArrayList
        If KotPtler.Count - 1 >= 0 Then
            For i As Integer = 0 To KotPtler.Count - 1
                Dim YeniPt2 As Vector = KotPtler(i)
                Dim Utm As DotNetCoords.UTMRef = New DotNetCoords.LatLng(YeniPt2.X, YeniPt2.Y).ToUtmRef
                YeniPt2 = New Vector(Utm.Easting, Utm.Northing, 0)
                YeniPt2 = New Vector(YeniPt2.X, YeniPt2.Y, 0) - OrijinPt
                YeniPt.Add(New Vector(YeniPt2.X, YeniPt2.Y, 0))
            Next

            ' Draws the plan route as a 2-pixel blue strip, then 8-pixel magenta points, then
            ' green index labels.
            Gl.glLineWidth(2)


            Gl.glColor3f(0, 0, 1)

            Gl.glBegin(Gl.GL_LINE_STRIP)

            For i As Integer = 0 To YeniPt.Count - 1

                Dim tpt As Object = YeniPt(i)
                Gl.glVertex3f(tpt.X, tpt.Y, 0)

            Next

            Gl.glEnd()

            Gl.glColor3f(1, 0, 1)
            Gl.glPointSize(8)
            Gl.glBegin(Gl.GL_POINTS)

            For i As Integer = 0 To YeniPt.Count - 1

                Dim tpt As Object = YeniPt(i)
                Gl.glVertex3f(tpt.X, tpt.Y, 0)

            Next

            Gl.glEnd()


            Gl.glColor3f(0, 1, 0)

            For i As Integer = 0 To YeniPt.Count - 1

                Dim Yazi As Object = ActiveDoc1.AddText
                ' Each label is shifted right in X by a vector component read from activePage
                ' through two nested CallByName lookups, whose property names come from ada.adp.
                CallByName(Yazi, ada.adp.abG, CallType.Let, New Vector(YeniPt(i).X + 1 * CallByName(CallByName(ActiveDoc1.activePage, ada.adp.BK, CallType.Get), ada.adp.Bk_2, CallType.Get).X, YeniPt(i).Y, 0))
                Yazi.AlignmentPoint = 7
                Yazi.Text = i
                Yazi.Add()
                Yazi = Nothing

            Next
        End If

        ' Restores the line width and color, so the code drawn after this in sablonegrisi starts
        ' from defaults.
        Gl.glLineWidth(1)
        Gl.glColor3f(1, 1, 1)

        YeniPt = Nothing

    End Sub

    ''' <summary>
    ''' Shifts the UTM eastings, northings and elevations so that the smallest value on each axis
    ''' becomes 0. The 1e14 start values act as upper sentinels for the minimum search. With the
    ''' default points, the minimum Z is the first point's 157.610092, so the last point's 173.862
    ''' becomes about 16.2519.
    ''' </summary>
    Public Sub KotNoktalariniUTMyeCevir()
        Dim xmin As Double = 100000000000000
        Dim ymin As Double = 100000000000000
        Dim zmin As Double = 100000000000000
        ReDim KotPtlerUTM(KotPtler.Count - 1)
        For i As Integer = 0 To KotPtler.Count - 1

            Dim Pt As DotNetCoords.UTMRef = New DotNetCoords.LatLng(KotPtler(i).X, KotPtler(i).Y).ToUtmRef
            KotPtlerUTM(i) = New Vector(Pt.Easting, Pt.Northing, 0)
            ' Elevation is copied unchanged from the source point; only X and Y go through the UTM
            ' conversion.
            KotPtlerUTM(i).Z = KotPtler(i).Z
            If KotPtlerUTM(i).X < xmin Then xmin = KotPtlerUTM(i).X
            If KotPtlerUTM(i).Y < ymin Then ymin = KotPtlerUTM(i).Y
            If KotPtlerUTM(i).Z < zmin Then zmin = KotPtlerUTM(i).Z
        Next

        For i As Integer = 0 To KotPtler.Count - 1
            KotPtlerUTM(i).X -= xmin
            KotPtlerUTM(i).Y -= ymin
            KotPtlerUTM(i).Z -= zmin
        Next
    End Sub
    ''' <summary>
    ''' Draws a ten-row grid from y = -10 down to -100 under the profile, with one column per span
    ''' between consecutive Direkler entries. Entries are accessed late-bound through Polygonindex.
    ''' Any exception ends the table silently, leaving whatever was already drawn.
    ''' </summary>
    Public Sub BigiTablosu()

        Try

            For i As Integer = 1 To Direkler.Count - 1

                Dim pindex As Object = Direkler(i - 1).Polygonindex
                Dim pindex2 As Object = Direkler(i).Polygonindex

                Gl.glBegin(Gl.GL_LINES)
                ' Only the first pole's divider starts at the baseline 0; every later divider
                ' starts at -10.
                If i = 1 Then
                    Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek, 0, 0)
                    Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek, -100, 0)
                End If
                Gl.glVertex3f(BastanMesafeler(pindex2) * YatayOlcek, -10, 0)
                Gl.glVertex3f(BastanMesafeler(pindex2) * YatayOlcek, -100, 0)
                Gl.glEnd()


                Dim Tablo As Object

                For j As Integer = 1 To 10
                    ' On the first span only, the method draws a 75-unit header column to the left
                    ' of pole 0. It adds eight caption texts above the baseline at y = 49 down to
                    ' 7 in steps of 6, and one row label per row.
                    If i = 1 Then
                        If j = 1 Then
                            Gl.glBegin(Gl.GL_LINES)
                            Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek - 75, 0, 0)
                            Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek, 0, 0)
                            Gl.glEnd()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 49, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abI
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 43, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abi_2
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 37, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abJ
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 31, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abj_2
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 25, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abK_2
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 19, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abk
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 13, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abk
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()

                            Tablo = ActiveDoc1.AddText
                            CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 60, 7, 0))
                            Tablo.AlignmentPoint = 3
                            Tablo.Text = ada.adp.abL
                            Tablo = Nothing
                            ActiveDoc1.AddText.Add()
                        End If


                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek - 75, 0, 0)
                        Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek - 75, -100, 0)
                        Gl.glEnd()

                        Gl.glBegin(Gl.GL_LINES)
                        Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek - 75, -j * 10, 0)
                        Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek, -j * 10, 0)
                        Gl.glEnd()

                        Tablo = ActiveDoc1.AddText
                        ' Row labels sit 3.75 above each row line, inside the band between -10j
                        ' and -10(j-1).
                        CallByName(Tablo, ada.adp.abG, CallType.Let, New Vector(BastanMesafeler(pindex) * YatayOlcek - 70, -j * 10 + 3.75, 0))
                        Tablo.AlignmentPoint = 3
                        Select Case j
                            Case 1
                                Tablo.Text = ada.adp.abl_2
                                Tablo.Add()
                            Case 2
                                Tablo.Text = ada.adp.abM
                                Tablo.Add()
                            Case 3
                                Tablo.Text = ada.adp.abm_2
                                Tablo.Add()
                            Case 4
                                Tablo.Text = ada.adp.abN
                                Tablo.Add()
                            Case 5
                                Tablo.Text = ada.adp.abn_2
                                Tablo.Add()
                            Case 6
                                Tablo.Text = ada.adp.abO
                                Tablo.Add()
                            Case 7
                                Tablo.Text = ada.adp.abo_2
                                Tablo.Add()
                            Case 8
                                Tablo.Text = ada.adp.abP
                                Tablo.Add()
                            Case 9
                                Tablo.Text = ada.adp.abp_2
                                Tablo.Add()
                            Case 10
                                Tablo.Text = ada.adp.abQ
                                Tablo.Add()
                        End Select

                        Tablo = Nothing

                    End If
                    ' Draws each row line across the current span, from the left pole to the right
                    ' pole.
                    Gl.glBegin(Gl.GL_LINES)
                    Gl.glVertex3f(BastanMesafeler(pindex) * YatayOlcek, -j * 10, 0)
                    Gl.glVertex3f(BastanMesafeler(pindex2) * YatayOlcek, -j * 10, 0)
                    Gl.glEnd()
                Next

                ' Only j = 1 produces text. Each span labels its right pole with ada.adp.abR
                ' followed by the span number. On the first span, ada.adp.abr_2 is placed 2 units
                ' right of pole 0 instead.
                For j As Integer = 1 To 10
                    Tablo = ActiveDoc1.AddText
                    Tablo.AlignmentPoint = 3
                    If j = 1 Then
                        Tablo.Position = New Vector(BastanMesafeler(pindex2) * YatayOlcek, -j * 10 + 3.75, 0)
                        Tablo.Text = ada.adp.abR & i
                        If i = 1 Then
                            Tablo.Text = ada.adp.abr_2
                            Tablo.Position = New Vector(BastanMesafeler(pindex) * YatayOlcek + 2, -j * 10 + 3.75, 0)
                        End If
                        If Tablo.Text <> ada.adp.BF Then Tablo.Add()
                    End If
                    Tablo = Nothing
                Next

            Next
        Catch ex As Exception

        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Fixed 140000-unit square. It starts 40000 below and to the left of Origin, so it reaches
    ''' 100000 past Origin on the other two sides, whatever the point data.
    ''' </summary>
    Public Overrides Sub BBoxupdate()

        BOundingBox.X = Origin.X - 40000
        BOundingBox.Y = Origin.Y - 40000
        BOundingBox.Width = 140000
        BOundingBox.Height = 140000

    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, newMousePt As Vector)

    End Sub
    Public Overrides Sub LineWeightUpdate()

        LayerTools.UpdateLineWeight(Me, _Layer, _LineWeight)
    End Sub

    Public Overrides Sub Print(Gr As System.Drawing.Graphics, pen1 As System.Drawing.Pen, Panpt As Vector, scale1 As Vector)

    End Sub

    ''' <summary>
    ''' The old list is deleted before the new one is compiled under the same name. Compiling
    ''' executes drawalt once, so text objects are added through ActiveDoc1 on each regen, not on
    ''' each replay by Draw.
    ''' </summary>
    Public Overrides Sub regen()
        If ID <> 0 Then
            Gl.glDeleteLists(ID, 1) ' sil
            Gl.glNewList(ID, Gl.GL_COMPILE)
            drawalt()
            Gl.glEndList()

        End If
    End Sub


End Class
