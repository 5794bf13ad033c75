Public Class Class1
    Public Shared ActiveGlobalSettings As GlobalSettingsStructure

    ''' <summary>
    ''' Tick handler that SaveFileStart attaches to TimerSave. It saves ActiveDoc1 through the main
    ''' form's FileSave, and any exception from that call is shown in a message box instead of
    ''' leaving the Tick event.
    ''' </summary>
    Public Shared Sub SaveFileAutomaticly()
        Try
            ActiveMainform1.FileSave(ActiveDoc1)
        Catch Ex As Exception
            MsgBox(Ex.Message)
        End Try
        Return
    End Sub
    Public Shared DefaultPdfSetting As Drawing.Printing.PageSettings = Nothing
    ''' <summary>
    ''' A Windows Forms timer, so its Tick runs on the UI thread between messages; SaveFileStart
    ''' sets its interval and enables it.
    ''' </summary>
    Public Shared TimerSave As New System.Windows.Forms.Timer
    Public Shared EvaluationStructureCollection As New Collection
    ''' <summary>
    ''' Name of the most recent OpenGL display list reserved by GetGlID; every call overwrites it.
    ''' </summary>
    Public Shared LastID As Integer
    Public Shared globalltscale As Double
    ''' <summary>
    ''' Scratch list of the CustomPanel controls on one tab page. getPanelCollection clears and
    ''' refills it, and panellerResize and panelLocationUpdate work from whatever it holds at that
    ''' moment.
    ''' </summary>
    Public Shared geciciPanelCollection As New ArrayList
    Public Shared FontCollections As New Collection
    Public Shared GlobalSettingsCollection As Collection
    Public Shared EkranKalinlikAyari As Double = 10.583333332
    Public Shared thresholdFac As Double
    Public Shared mapcoloralpha As Double
    Public Shared SphereObj As ObjeYeni
    Public Shared KdTreeCubes As New Collection
    Public Shared SurfacesMats As New Collection
    Public Shared SurfacesTextures As New Collection
    Public Shared SecilenLayerColor As AciColor
    ''' <summary>
    ''' ActiveDoc1, ActiveMainform1 and ActiveviewPort are typed Object, so the members called on
    ''' them throughout this class are bound at run time, and a missing member shows up only as an
    ''' exception when that line runs. DegerAta assigns them.
    ''' </summary>
    Public Shared ActiveDoc1 As Object
    Public Shared ActiveMainform1 As Object
    Public Shared ActiveviewPort As Object
    ''' <summary>
    ''' Color rengi için kullanıldı
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ColorDrawing As Boolean
    Public Shared ColorDrawingYapiliyor As Boolean
    Public Shared colordrawingcolor As New Vector
    Public Shared colorActivedrawingcolor As New AciColor
    Public Shared colorActivedrawingcoloralpha As Double

    '''Polyline drawing for vertex start
    Public Shared PolylineVertexPreview As Boolean = False
    Public Shared ActiveVertex As Integer = 1
    Public Shared PolylineVertexPreviewPoint As New Vector

    Public Shared SolidPivotVertexPreviewPoint As Vector
    Public Shared SolidPivotVertexPreview As Boolean = False
    Public Shared SolidPivotSelectedObj As Object
    '''Polyline drawing for vertex end
    ''' <summary>
    ''' Çokgen ve Poligonlar için gereken değişkenler
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared PolylinePointsCount As Integer

    Public Shared MyKomutClass As New System.Object()
    Public Shared HatchPatternsCollection As New Collection
    ''' <summary>
    ''' Declared with upper bound 26, so it has 27 slots; LineWeightListGuncelle fills indices 0 to
    ''' 26.
    ''' </summary>
    Public Shared _lweight(26) As String
    Public Shared InstalledImages As New Collection
    ''' <summary>
    ''' Created when the class is first used; ShowLayer replaces it with a new LayerForm whenever
    ''' the current one is not visible.
    ''' </summary>
    Public Shared formag As New LayerForm
    Public Shared SnapGridSettingForm As SnapGridSetting
    Public Shared BlockDefinitionForm As BlockDefinition
    Public Shared BlockManagerForm As BlocksManager
    Public Shared UnitForm As UnitForm
    Public Shared PolygonForm As PolygonForm
    Public Shared ImageForm As ImageForm
    Public Shared FontEdit1 As FontEdit
    Public Shared AboutBox1 As AboutBox1
    Public Shared PointStylesForm As PointStylesForm
    Public Shared QuickSearchForm As QuickSearchForm
    Public Shared AttributeForm As AttributeForm
    ''' <summary>
    ''' Created when the class is first used, like formag. ShowInsertForm swaps in a new instance
    ''' when this one is hidden and carries its scale and rotation values over.
    ''' </summary>
    Public Shared InsertForm As New BlockInsertForm
    Public Shared SembollerForm As Semboller
    Public Shared PropertyForm As PropForm
    Public Shared FormDesignCenter As FormDesignCenter 'DesignCenter
    Public Shared RegisterForm As New RegisterForm
    Public Shared MTextForm As MTextEdit
    Public Shared BlockCathegories As New Collection

    ''' <summary>
    ''' Ribbon 3d toolbar form variable
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Ribbon3DtoolForm As New Ribbon3Dtool

    ''' <summary>
    ''' Hatch form and variables
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared HatchSecimID As IntPtr = Nothing
    ''' <summary>
    ''' HatchSecimID above must hold a pointer made by GCHandle.ToIntPtr before HatchSecimisle runs;
    ''' its starting zero is not a handle. hatcform is created on the first HatchTabPageAdd and then
    ''' kept, and its TabHatch page is the one moved into the main tab control.
    ''' </summary>
    Public Shared hatcform As HatchTabForm

    ''' <summary>
    ''' Array Tab form variables
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Arrayform As ArrayTabForm

    'Polygon variables
    ''' <summary>
    ''' Çokgen ve Poligonlar için gereken değişkenler
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared PolygonSide As Integer = 5
    Public Shared PolygonCenterScreenON As Boolean = True
    Public Shared PolygonCenter As New Vector
    Public Shared PolygonRadiusScreenON As Boolean = True
    Public Shared PolygonRadius As Double = 1.0F
    Public Shared PolygonAngleScreenON As Boolean = True
    Public Shared PolygonAngle As Double = 0
    Public Shared ChamferLenght1 As Double = 10
    Public Shared ChamferLenght2 As Double = 10
    Public Shared ChamferMode As Integer = 0
    Public Shared ChamferMultiple As Boolean = False
    Public Shared FilletRadius As Double = 10
    Public Shared FilletMode As Integer = 0
    Public Shared FilletMultiple As Boolean = False

    'Image variables
    ''' <summary>
    ''' Resim için gereken değişkenler
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared activeImage As String
    Public Shared ImageOrigin As New Vector(0, 0, 0)
    Public Shared ImageOriginFix As Boolean = False
    Public Shared ImageScale As Double = 1
    Public Shared ImageScaleFix As Boolean = False
    Public Shared imageWidt_Height As Double = 1
    Public Shared ImageRatio As Boolean = True

    'unit and scale settings variables
    ''' <summary>
    ''' Birim ve scale ayarları için gerekli değişkenler
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared displayMilimeter As Boolean = True

    'MText için gerekenler
    Public Shared TextObj As New TextObj

    'display
    Public Shared segmentsayisi As Integer = 32
    Public Shared segmentsayisiPoly As Integer = 8

    'mtext 
    Public Shared mTEXTdata()() As Object
    Public Shared lastattributeLocation As System.Drawing.Point
    'Text için gerekenler
    Private Shared LastMainTab As Object
    Public Shared rm As System.Resources.ResourceManager
    Public Shared culture As System.Globalization.CultureInfo
    ''' <summary>
    ''' Renk dictionary için kullanıldı
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ColorDictionaryCustom As New Collection

    Private Shared DefaultFontFamily As New System.Drawing.FontFamily("Segoe UI")
    Private Shared DefaultFont As Object = New Font(DefaultFontFamily, 8.0F, FontStyle.Regular)
    Private PanelBitmap As Bitmap = Nothing
    Public PanelGraphic As Drawing.Graphics = Nothing

    ''' <summary>
    ''' Renderer that draws a tool strip the way ToolStripProfessionalRenderer does but leaves out
    ''' the outline; assign it to a ToolStrip's Renderer to use it.
    ''' </summary>
    Public Class ToolStripOverride
        Inherits ToolStripProfessionalRenderer

        Protected Overrides Sub OnRenderToolStripBorder(
                  ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
            ' do nothing here, so no outline border is drawn
        End Sub

    End Class

    ''' <summary>
    ''' Re-resolves the line type of every entity on the active page whose current line type has the
    ''' given name, so those entities pick up a changed definition. Each entry of a layer's
    ''' CollectionEntities is an IntPtr from GCHandle.ToIntPtr and is turned back into the Entity it
    ''' keeps alive. After the line type is replaced, regen and BBoxupdate rebuild the entity's
    ''' geometry and bounds.
    ''' </summary>
    Public Shared Sub NesneCizgiTipiGuncelle(cizgitipiname As String)
        For Each layer1 In ActiveDoc1.activePage.LayerCollection.Values
            For Each CHandle In layer1.CollectionEntities
                ' FromIntPtr needs a pointer from a GCHandle that is still allocated; the handle
                ' is only read here and not freed.
                Dim handl As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(CType(CHandle, IntPtr))
                Dim ent1 As Entity = CType(handl.Target, Entity)
                If ent1.MyLineType.name = cizgitipiname Then

                    ' The name is examined again to decide where the fresh definition comes from;
                    ' only entities whose name matched cizgitipiname reach this point.
                    Select Case ent1.MyLineType.name
                        ' Continuous needs no lookup; the entity keeps its object but is still
                        ' regenerated below.
                        Case My.Resources.Strings.continuous
                        ' Bylayer and ByBlock take the line type of the entity's own layer, so the
                        ' entity follows its layer's current definition.
                        Case My.Resources.Strings.Bylayer, My.Resources.Strings.ByBlock
                            ent1.MyLineType = ent1._Layer.LineType
                        Case Else
                            ' Any other name is looked up again in the document's LineTypes by
                            ' name, replacing the entity's object with the document's current one.
                            ent1.MyLineType = ActiveDoc1.LineTypes.find1(ent1.MyLineType.name)
                    End Select
                    ent1.regen()
                    ent1.BBoxupdate()
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Reserves one new OpenGL display-list name with glGenLists(1), records it in LastID and
    ''' returns it. A current OpenGL rendering context is needed; glGenLists returns 0 when no list
    ''' can be reserved. Some callers below call it only for this reservation and drop the result.
    ''' </summary>
    Public Shared Function GetGlID() As Integer
        LastID = Tao.OpenGl.Gl.glGenLists(1)
        Return LastID
    End Function
    ''' <summary>
    ''' Angle in degrees from direction p1 to direction p2, between 0 and 360. Acos of the dot
    ''' product of the two unit vectors gives 0 to 180, and when p2 points below the X axis the
    ''' result is mirrored to 360 minus it. Example: p1 (1,0) and p2 (0,-1) give acos(0) = 90, and
    ''' since p2.Y &lt; 0 the result is 270.
    ''' </summary>
    Public Shared Function GetAngle(p1 As Vector, p2 As Vector) As Double
        Dim angle1 As Double = Math.Acos(p1.dot_product(p1.norm, p2.norm)) * 180 / Math.PI
        ' This line and the next together cover every p2 with Y below zero, whatever the sign of
        ' X; a p2 on or above the X axis keeps the 0 to 180 value. The half is read from p2 alone,
        ' not from p2 relative to p1.
        If (p2.Y < 0 And p2.X <= 0) Then angle1 = 360 - angle1
        If (p2.Y < 0 And p2.X > 0) Then angle1 = 360 - angle1

        Return angle1
    End Function
    ''' <summary>
    ''' Turns on automatic saving: sets the profile's flag, starts TimerSave and hooks
    ''' SaveFileAutomaticly to its Tick.
    ''' </summary>
    Public Shared Sub SaveFileStart(selectedProfile As GlobalSettingsStructure)
        selectedProfile.File_Safety_AutomaticSave = True
        TimerSave.Enabled = True
        ' Interval is in milliseconds, so the minutes are multiplied by 60 * 1000; the 15 minutes
        ' of GetDefaultProfileData give 900000. The profile value must be at least 1 minute,
        ' because Timer.Interval throws for a value below 1.
        TimerSave.Interval = selectedProfile.File_Safety_EverMinutes * 60 * 1000
        AddHandler TimerSave.Tick, AddressOf SaveFileAutomaticly
    End Sub


    ''' <summary>
    ''' Üç noktadan geçen çemberi bulur
    ''' </summary>
    ''' <param name="a">1. Nokta</param>
    ''' <param name="b">2. Nokta</param>
    ''' <param name="c">3. Nokta</param>
    ''' <param name="Center">Çemberin merkezi</param>
    ''' <param name="radius">Yarıçap</param>
    ''' <returns>İşlem gerçekleştirildi ise true diğer durumda false</returns>
    ''' <remarks></remarks>
    Public Shared Function FindCircle_3Point(ByVal a As Vector, ByVal b As Vector, ByVal c As Vector, ByRef Center As Vector, ByRef radius As Single) As Boolean
        ' The centre is where the perpendicular bisectors of ab and bc meet. towhat and towhat1
        ' are the midpoint of ab, and (Slope2, Slope1) equals (-(b.Y - a.Y), b.X - a.X), the
        ' direction of ab turned by 90 degrees, so the midpoint plus that vector is a second point
        ' on the bisector. Only X and Y are used; Z of the inputs is ignored.
        Dim towhat As Double = (b.X + a.X) / 2
        Dim towhat1 As Double = (b.Y + a.Y) / 2

        Dim Slope1 As Double = (b.X - a.X)
        Dim Slope2 As Double = -(b.Y - a.Y)

        ' The same construction for bc: midpoint in ToWhat2 and ToWhat3, turned direction in
        ' (Slope22, Slope21).
        Dim ToWhat2 = (c.X + b.X) / 2
        Dim ToWhat3 = (c.Y + b.Y) / 2

        Dim Slope21 = (c.X - b.X)
        Dim Slope22 = -(c.Y - b.Y)

        Dim intersectionPt As New Vector(0, 0, 0)
        Dim pointontheLine As Boolean
        ' The bisectors are intersected as infinite lines, so pointontheLine is not needed.
        ' Collinear points give parallel bisectors; the call then returns False and Center and
        ' radius are left as they were. Example: a (0,0), b (2,0), c (0,2) give the bisector x = 1
        ' and the line through (1,1) along (-2,-2), which meet at (1,1); the radius is the
        ' distance to a, about 1.414.
        If intersection_line_line_no_bbox(New Vector(towhat, towhat1, 0), New Vector(towhat + Slope2, towhat1 + Slope1, 0), New Vector(ToWhat2, ToWhat3, 0), New Vector(ToWhat2 + Slope22, ToWhat3 + Slope21, 0), intersectionPt, pointontheLine) Then
            Center = intersectionPt
            Dim dx As Double = Center.X - a.X
            Dim dy As Double = Center.Y - a.Y
            ' radius is Single, so the Double from Sqrt is narrowed on assignment.
            radius = Math.Sqrt(dx * dx + dy * dy)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Intersects the infinite line through p1 and p2 with Circle1, whose getCenter and getOneratio
    ''' are called late-bound and serve as centre and radius. Writing the line as p1 + t(p2 - p1)
    ''' and putting it into the circle equation gives magv t^2 + b t + c = 0, and the two roots give
    ''' Out1 and Out2. Roots outside 0 to 1 are kept, so the points can lie beyond the segment. Only
    ''' X and Y of the outputs are written.
    ''' </summary>
    Public Shared Function intersection_line_circle(
           ByVal p1 As Vector, ByVal p2 As Vector,
           ByVal Circle1 As Object, ByRef Out1 As Vector, ByRef Out2 As Vector) As Boolean
        Dim cx = p1.X
        Dim cy = p1.Y
        Dim px = p2.X
        Dim py = p2.Y

        Dim vx As Double = px - cx
        Dim vy As Double = py - cy
        Dim magv As Double = vx * vx + vy * vy
        ' b is the linear term 2 v·(p1 - centre) and c the constant term |p1 - centre|^2 - r^2.
        ' Example: p1 (-2,0), p2 (2,0), centre (0,0), radius 1 give magv 16, b -16, c 3, disc 64,
        ' roots 0.75 and 0.25, so Out1 (1,0) and Out2 (-1,0).
        Dim b As Double = 2 * (vx * (cx - Circle1.getCenter.X) + vy * (cy - Circle1.getCenter.Y))
        Dim c As Double = (cx - Circle1.getCenter.X) * (cx - Circle1.getCenter.X) + (cy - Circle1.getCenter.Y) * (cy - Circle1.getCenter.Y) - (Circle1.getOneratio * Circle1.getOneratio)
        Dim disc As Double = b * b - 4 * magv * c
        Dim t1 As Double
        Dim Detec As Double
        ' magv near zero means p1 and p2 coincide and there is no direction. Only a discriminant
        ' of -1 or below is rejected; one between -1 and 0 is made positive by the Abs below, so a
        ' line passing just outside the circle still returns two points, one either side of the
        ' point of the line nearest the centre.
        If (magv <= 0.0000001 Or disc <= -1) Then
            Return False
        Else
            disc = Math.Abs(disc)
            ' Exactly zero only: the single touching point goes into both outputs.
            If (disc = 0) Then
                Detec = -b / (2 * magv)
                Out1.X = cx + Detec * vx
                Out1.Y = cy + Detec * vy
                Out2.X = cx + Detec * vx
                Out2.Y = cy + Detec * vy
                Return True
            Else
                t1 = (-b + Math.Sqrt(disc)) / (2 * magv)
                Out1.X = cx + t1 * vx
                Out1.Y = cy + t1 * vy

                t1 = (-b - Math.Sqrt(disc)) / (2 * magv)
                Out2.X = cx + t1 * vx
                Out2.Y = cy + t1 * vy
                Return True
            End If

        End If
    End Function
    ''' <summary>
    ''' Intersects two circles given as late-bound objects with getCenter and getOneratio (radius),
    ''' using X and Y only. a is the distance from Circle1's centre along the centre line to the
    ''' chord joining the two points, and h is half that chord's length. Example: centres (0,0) and
    ''' (8,0), both radius 5: d 8, a (25 - 25 + 64) / 16 = 4, so (x1, y1) = (4,0), h = 3, Out1
    ''' (4,-3) and Out2 (4,3).
    ''' </summary>
    Public Shared Function intersection_circle_circle(
          ByVal Circle1 As Object, ByVal Circle2 As Object,
          ByRef Out1 As Vector, ByRef Out2 As Vector) As Boolean
        Dim p1 As Vector = CType(Circle1.getCenter, Vector)
        Dim p2 As Vector = CType(Circle2.getCenter, Vector)
        Dim d As Double = Math.Sqrt(((p1.X - p2.X) ^ 2) + ((p1.Y - p2.Y) ^ 2))

        ' Verify that we have to do a calculation
        If (d - 0.000001 > (Circle1.getOneratio + Circle2.getOneratio)) Then Return False 'didn't intersect
        ' Together with the next check this guarantees d > 0 before the divisions by d below: d =
        ' 0 with unequal radii fails here, and d = 0 with equal radii fails on the next line.
        If (d < Math.Abs(Circle1.getOneratio - Circle2.getOneratio)) Then Return False 'one contains the other
        If (d = 0 AndAlso Circle1.getOneratio = Circle2.getOneratio) Then Return False 'same circle
        Dim a As Double = ((Circle1.getOneratio * Circle1.getOneratio) - (Circle2.getOneratio * Circle2.getOneratio) + (d * d)) / (2 * d)
        Dim x1 As Double = p1.X + a * (p2.X - p1.X) / d
        Dim y1 As Double = p1.Y + a * (p2.Y - p1.Y) / d
        ' When r1^2 - a^2 is below 0.0000001 the circles are treated as touching at one point,
        ' returned in both outputs; this also keeps Sqrt away from small negative values produced
        ' by rounding.
        If (((Circle1.getOneratio * Circle1.getOneratio) - (a * a)) < 0.0000001) Then
            Out1 = New Vector(x1, y1, 0)
            Out2 = New Vector(x1, y1, 0)
            Return True
        Else
            Dim h As Double = Math.Sqrt((Circle1.getOneratio * Circle1.getOneratio) - (a * a))
            ' Out1 is (x1, y1) moved by h to one side of the centre line and Out2 by h to the
            ' other; the offset (dy, -dx) / d is the unit centre-line direction turned by 90
            ' degrees.
            Dim x2 As Double = x1 + h * (p2.Y - p1.Y) / d
            Dim y2 As Double = y1 - h * (p2.X - p1.X) / d

            Dim x3 As Double = x1 - h * (p2.Y - p1.Y) / d
            Dim y3 As Double = y1 + h * (p2.X - p1.X) / d

            Out1 = New Vector(x2, y2, 0)
            Out2 = New Vector(x3, y3, 0)
            Return True
        End If

    End Function
    ''' <summary>
    ''' Maps a colour index from 0 to 255 to RGB components from 0 to 255. 0 is black, 1 to 7 run
    ''' red, yellow, green, cyan, blue, magenta and white, and 8 and 9 are greys. From 10 to 249
    ''' each block of ten shares a hue: even indices hold the full colour and odd ones a paler
    ''' version, and brightness steps down 255, 189, 129, 104, 79 across the five pairs. 250 to 255
    ''' are greys. Any other index leaves r, g and b as they were passed in.
    ''' </summary>
    Public Shared Sub getColor(ByVal ColorIndex As Integer, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer)
        Select Case ColorIndex
            Case 0
                r = 0
                g = 0
                b = 0
            Case 1
                r = 255
                g = 0
                b = 0
            Case 2
                r = 255
                g = 255
                b = 0
            Case 3
                r = 0
                g = 255
                b = 0
            Case 4
                r = 0
                g = 255
                b = 255
            Case 5
                r = 0
                g = 0
                b = 255
            Case 6
                r = 255
                g = 0
                b = 255
            Case 7
                r = 255
                g = 255
                b = 255
            Case 8
                r = 65
                g = 65
                b = 65
            Case 9
                r = 128
                g = 128
                b = 128
            ' Index 10 starts the red block: 10 (255,0,0), 11 (255,170,170), 12 (189,0,0), and so
            ' on down to 19 (79,53,53).
            Case 10
                r = 255
                g = 0
                b = 0
            Case 11
                r = 255
                g = 170
                b = 170
            Case 12
                r = 189
                g = 0
                b = 0
            Case 13
                r = 189
                g = 126
                b = 126
            Case 14
                r = 129
                g = 0
                b = 0
            Case 15
                r = 129
                g = 86
                b = 86
            Case 16
                r = 104
                g = 0
                b = 0
            Case 17
                r = 104
                g = 69
                b = 69
            Case 18
                r = 79
                g = 0
                b = 0
            Case 19
                r = 79
                g = 53
                b = 53
            Case 20
                r = 255
                g = 63
                b = 0
            Case 21
                r = 255
                g = 191
                b = 170
            Case 22
                r = 189
                g = 46
                b = 0
            Case 23
                r = 189
                g = 141
                b = 126
            Case 24
                r = 129
                g = 31
                b = 0
            Case 25
                r = 129
                g = 96
                b = 86
            Case 26
                r = 104
                g = 25
                b = 0
            Case 27
                r = 104
                g = 78
                b = 69
            Case 28
                r = 79
                g = 19
                b = 0
            Case 29
                r = 79
                g = 59
                b = 53
            Case 30
                r = 255
                g = 127
                b = 0
            Case 31
                r = 255
                g = 212
                b = 170
            Case 32
                r = 189
                g = 94
                b = 0
            Case 33
                r = 189
                g = 157
                b = 126
            Case 34
                r = 129
                g = 64
                b = 0
            Case 35
                r = 129
                g = 107
                b = 86
            Case 36
                r = 104
                g = 52
                b = 0
            Case 37
                r = 104
                g = 86
                b = 69
            Case 38
                r = 79
                g = 39
                b = 0
            Case 39
                r = 79
                g = 66
                b = 53
            Case 40
                r = 255
                g = 191
                b = 0
            Case 41
                r = 255
                g = 234
                b = 170
            Case 42
                r = 189
                g = 141
                b = 0
            Case 43
                r = 189
                g = 173
                b = 126
            Case 44
                r = 129
                g = 96
                b = 0
            Case 45
                r = 129
                g = 118
                b = 86
            Case 46
                r = 104
                g = 78
                b = 0
            Case 47
                r = 104
                g = 95
                b = 69
            Case 48
                r = 79
                g = 59
                b = 0
            Case 49
                r = 79
                g = 73
                b = 53
            Case 50
                r = 255
                g = 255
                b = 0
            Case 51
                r = 255
                g = 255
                b = 170
            Case 52
                r = 189
                g = 189
                b = 0
            Case 53
                r = 189
                g = 189
                b = 126
            Case 54
                r = 129
                g = 129
                b = 0
            Case 55
                r = 129
                g = 129
                b = 86
            Case 56
                r = 104
                g = 104
                b = 0
            Case 57
                r = 104
                g = 104
                b = 69
            Case 58
                r = 79
                g = 79
                b = 0
            Case 59
                r = 79
                g = 79
                b = 53
            Case 60
                r = 191
                g = 255
                b = 0
            Case 61
                r = 234
                g = 255
                b = 170
            Case 62
                r = 141
                g = 189
                b = 0
            Case 63
                r = 173
                g = 189
                b = 126
            Case 64
                r = 96
                g = 129
                b = 0
            Case 65
                r = 118
                g = 129
                b = 86
            Case 66
                r = 78
                g = 104
                b = 0
            Case 67
                r = 95
                g = 104
                b = 69
            Case 68
                r = 59
                g = 79
                b = 0
            Case 69
                r = 73
                g = 79
                b = 53
            Case 70
                r = 127
                g = 255
                b = 0
            Case 71
                r = 212
                g = 255
                b = 170
            Case 72
                r = 94
                g = 189
                b = 0
            Case 73
                r = 157
                g = 189
                b = 126
            Case 74
                r = 64
                g = 129
                b = 0
            Case 75
                r = 107
                g = 129
                b = 86
            Case 76
                r = 52
                g = 104
                b = 0
            Case 77
                r = 86
                g = 104
                b = 69
            Case 78
                r = 39
                g = 79
                b = 0
            Case 79
                r = 66
                g = 79
                b = 53
            Case 80
                r = 63
                g = 255
                b = 0
            Case 81
                r = 191
                g = 255
                b = 170
            Case 82
                r = 46
                g = 189
                b = 0
            Case 83
                r = 141
                g = 189
                b = 126
            Case 84
                r = 31
                g = 129
                b = 0
            Case 85
                r = 96
                g = 129
                b = 86
            Case 86
                r = 25
                g = 104
                b = 0
            Case 87
                r = 78
                g = 104
                b = 69
            Case 88
                r = 19
                g = 79
                b = 0
            Case 89
                r = 59
                g = 79
                b = 53
            Case 90
                r = 0
                g = 255
                b = 0
            Case 91
                r = 170
                g = 255
                b = 170
            Case 92
                r = 0
                g = 189
                b = 0
            Case 93
                r = 126
                g = 189
                b = 126
            Case 94
                r = 0
                g = 129
                b = 0
            Case 95
                r = 86
                g = 129
                b = 86
            Case 96
                r = 0
                g = 104
                b = 0
            Case 97
                r = 69
                g = 104
                b = 69
            Case 98
                r = 0
                g = 79
                b = 0
            Case 99
                r = 53
                g = 79
                b = 53
            Case 100
                r = 0
                g = 255
                b = 63
            Case 101
                r = 170
                g = 255
                b = 191
            Case 102
                r = 0
                g = 189
                b = 46
            Case 103
                r = 126
                g = 189
                b = 141
            Case 104
                r = 0
                g = 129
                b = 31
            Case 105
                r = 86
                g = 129
                b = 96
            Case 106
                r = 0
                g = 104
                b = 25
            Case 107
                r = 69
                g = 104
                b = 78
            Case 108
                r = 0
                g = 79
                b = 19
            Case 109
                r = 53
                g = 79
                b = 59
            Case 110
                r = 0
                g = 255
                b = 127
            Case 111
                r = 170
                g = 255
                b = 212
            Case 112
                r = 0
                g = 189
                b = 94
            Case 113
                r = 126
                g = 189
                b = 157
            Case 114
                r = 0
                g = 129
                b = 64
            Case 115
                r = 86
                g = 129
                b = 107
            Case 116
                r = 0
                g = 104
                b = 52
            Case 117
                r = 69
                g = 104
                b = 86
            Case 118
                r = 0
                g = 79
                b = 39
            Case 119
                r = 53
                g = 79
                b = 66
            Case 120
                r = 0
                g = 255
                b = 191
            Case 121
                r = 170
                g = 255
                b = 234
            Case 122
                r = 0
                g = 189
                b = 141
            Case 123
                r = 126
                g = 189
                b = 173
            Case 124
                r = 0
                g = 129
                b = 96
            Case 125
                r = 86
                g = 129
                b = 118
            Case 126
                r = 0
                g = 104
                b = 78
            Case 127
                r = 69
                g = 104
                b = 95
            Case 128
                r = 0
                g = 79
                b = 59
            Case 129
                r = 53
                g = 79
                b = 73
            Case 130
                r = 0
                g = 255
                b = 255
            Case 131
                r = 170
                g = 255
                b = 255
            Case 132
                r = 0
                g = 189
                b = 189
            Case 133
                r = 126
                g = 189
                b = 189
            Case 134
                r = 0
                g = 129
                b = 129
            Case 135
                r = 86
                g = 129
                b = 129
            Case 136
                r = 0
                g = 104
                b = 104
            Case 137
                r = 69
                g = 104
                b = 104
            Case 138
                r = 0
                g = 79
                b = 79
            Case 139
                r = 53
                g = 79
                b = 79
            Case 140
                r = 0
                g = 191
                b = 255
            Case 141
                r = 170
                g = 234
                b = 255
            Case 142
                r = 0
                g = 141
                b = 189
            Case 143
                r = 126
                g = 173
                b = 189
            Case 144
                r = 0
                g = 96
                b = 129
            Case 145
                r = 86
                g = 118
                b = 129
            Case 146
                r = 0
                g = 78
                b = 104
            Case 147
                r = 69
                g = 95
                b = 104
            Case 148
                r = 0
                g = 59
                b = 79
            Case 149
                r = 53
                g = 73
                b = 79
            Case 150
                r = 0
                g = 127
                b = 255
            Case 151
                r = 170
                g = 212
                b = 255
            Case 152
                r = 0
                g = 94
                b = 189
            Case 153
                r = 126
                g = 157
                b = 189
            Case 154
                r = 0
                g = 64
                b = 129
            Case 155
                r = 86
                g = 107
                b = 129
            Case 156
                r = 0
                g = 52
                b = 104
            Case 157
                r = 69
                g = 86
                b = 104
            Case 158
                r = 0
                g = 39
                b = 79
            Case 159
                r = 53
                g = 66
                b = 79
            Case 160
                r = 0
                g = 63
                b = 255
            Case 161
                r = 170
                g = 191
                b = 255
            Case 162
                r = 0
                g = 46
                b = 189
            Case 163
                r = 126
                g = 141
                b = 189
            Case 164
                r = 0
                g = 31
                b = 129
            Case 165
                r = 86
                g = 96
                b = 129
            Case 166
                r = 0
                g = 25
                b = 104
            Case 167
                r = 69
                g = 78
                b = 104
            Case 168
                r = 0
                g = 19
                b = 79
            Case 169
                r = 53
                g = 59
                b = 79
            Case 170
                r = 0
                g = 0
                b = 255
            Case 171
                r = 170
                g = 170
                b = 255
            Case 172
                r = 0
                g = 0
                b = 189
            Case 173
                r = 126
                g = 126
                b = 189
            Case 174
                r = 0
                g = 0
                b = 129
            Case 175
                r = 86
                g = 86
                b = 129
            Case 176
                r = 0
                g = 0
                b = 104
            Case 177
                r = 69
                g = 69
                b = 104
            Case 178
                r = 0
                g = 0
                b = 79
            Case 179
                r = 53
                g = 53
                b = 79
            Case 180
                r = 63
                g = 0
                b = 255
            Case 181
                r = 191
                g = 170
                b = 255
            Case 182
                r = 46
                g = 0
                b = 189
            Case 183
                r = 141
                g = 126
                b = 189
            Case 184
                r = 31
                g = 0
                b = 129
            Case 185
                r = 96
                g = 86
                b = 129
            Case 186
                r = 25
                g = 0
                b = 104
            Case 187
                r = 78
                g = 69
                b = 104
            Case 188
                r = 19
                g = 0
                b = 79
            Case 189
                r = 59
                g = 53
                b = 79
            Case 190
                r = 127
                g = 0
                b = 255
            Case 191
                r = 212
                g = 170
                b = 255
            Case 192
                r = 94
                g = 0
                b = 189
            Case 193
                r = 157
                g = 126
                b = 189
            Case 194
                r = 64
                g = 0
                b = 129
            Case 195
                r = 107
                g = 86
                b = 129
            Case 196
                r = 52
                g = 0
                b = 104
            Case 197
                r = 86
                g = 69
                b = 104
            Case 198
                r = 39
                g = 0
                b = 79
            Case 199
                r = 66
                g = 53
                b = 79
            Case 200
                r = 191
                g = 0
                b = 255
            Case 201
                r = 234
                g = 170
                b = 255
            Case 202
                r = 141
                g = 0
                b = 189
            Case 203
                r = 173
                g = 126
                b = 189
            Case 204
                r = 96
                g = 0
                b = 129
            Case 205
                r = 118
                g = 86
                b = 129
            Case 206
                r = 78
                g = 0
                b = 104
            Case 207
                r = 95
                g = 69
                b = 104
            Case 208
                r = 59
                g = 0
                b = 79
            Case 209
                r = 73
                g = 53
                b = 79
            Case 210
                r = 255
                g = 0
                b = 255
            Case 211
                r = 255
                g = 170
                b = 255
            Case 212
                r = 189
                g = 0
                b = 189
            Case 213
                r = 189
                g = 126
                b = 189
            Case 214
                r = 129
                g = 0
                b = 129
            Case 215
                r = 129
                g = 86
                b = 129
            Case 216
                r = 104
                g = 0
                b = 104
            Case 217
                r = 104
                g = 69
                b = 104
            Case 218
                r = 79
                g = 0
                b = 79
            Case 219
                r = 79
                g = 53
                b = 79
            Case 220
                r = 255
                g = 0
                b = 191
            Case 221
                r = 255
                g = 170
                b = 234
            Case 222
                r = 189
                g = 0
                b = 141
            Case 223
                r = 189
                g = 126
                b = 173
            Case 224
                r = 129
                g = 0
                b = 96
            Case 225
                r = 129
                g = 86
                b = 118
            Case 226
                r = 104
                g = 0
                b = 78
            Case 227
                r = 104
                g = 69
                b = 95
            Case 228
                r = 79
                g = 0
                b = 59
            Case 229
                r = 79
                g = 53
                b = 73
            Case 230
                r = 255
                g = 0
                b = 127
            Case 231
                r = 255
                g = 170
                b = 212
            Case 232
                r = 189
                g = 0
                b = 94
            Case 233
                r = 189
                g = 126
                b = 157
            Case 234
                r = 129
                g = 0
                b = 64
            Case 235
                r = 129
                g = 86
                b = 107
            Case 236
                r = 104
                g = 0
                b = 52
            Case 237
                r = 104
                g = 69
                b = 86
            Case 238
                r = 79
                g = 0
                b = 39
            Case 239
                r = 79
                g = 53
                b = 66
            Case 240
                r = 255
                g = 0
                b = 63
            Case 241
                r = 255
                g = 170
                b = 191
            Case 242
                r = 189
                g = 0
                b = 46
            Case 243
                r = 189
                g = 126
                b = 141
            Case 244
                r = 129
                g = 0
                b = 31
            Case 245
                r = 129
                g = 86
                b = 96
            Case 246
                r = 104
                g = 0
                b = 25
            Case 247
                r = 104
                g = 69
                b = 78
            Case 248
                r = 79
                g = 0
                b = 19
            Case 249
                r = 79
                g = 53
                b = 59
            ' The last six indices are greys rising from 51 to 255.
            Case 250
                r = 51
                g = 51
                b = 51
            Case 251
                r = 80
                g = 80
                b = 80
            Case 252
                r = 105
                g = 105
                b = 105
            Case 253
                r = 130
                g = 130
                b = 130
            Case 254
                r = 190
                g = 190
                b = 190
            Case 255
                r = 255
                g = 255
                b = 255
        End Select
    End Sub
    ''' <summary>
    ''' Splits a colour packed as R + 256 * G + 65536 * B. Example: 66051 = 65536 * 1 + 256 * 2 + 3
    ''' gives b 1, g 2, R 3. The value is expected between 0 and 16777215; a larger one leaves the
    ''' excess in b, and a negative one can give negative parts because \ truncates toward zero.
    ''' </summary>
    Public Shared Sub ConvertLongToRGB(ByVal Color As Long, ByRef R As Integer, ByRef g As Integer, ByRef b As Integer)
        b = Color \ 65536
        g = (Color - b * 65536) \ 256
        R = Color - b * 65536 - g * 256
    End Sub
    ''' <summary>
    ''' Builds the built-in default settings profile. Colours are written as 0 to 255 triples and
    ''' divided by 255, so every stored colour component lies between 0 and 1; apart from resource
    ''' strings, nothing outside this method is read.
    ''' </summary>
    Public Shared Function GetDefaultProfileData() As GlobalSettingsStructure
        Dim StandartProfil As New GlobalSettingsStructure
        StandartProfil.Name = My.Resources.Strings.Standart
        StandartProfil.Window_ColorScheme = 0
        StandartProfil.Window_2D_Model_Space = New GlobalSettingColors
        With StandartProfil.Window_2D_Model_Space
            ' Dividing a Vector by 255 scales each component: (72, 78, 104) / 255 is about (0.282,
            ' 0.306, 0.408).
            .background = New Vector(0, 0, 0) / 255
            .crosshair = New Vector(255, 255, 255) / 255
            .GridMajorLine = New Vector(72, 78, 104) / 255
            .GridMinorLine = New Vector(50, 54, 71) / 255
            .GridAxisLine = New Vector(70, 76, 93) / 255
            .AutoTrackVector = New Vector(0, 152, 0) / 255
            .SnapMarker = New Vector(0, 152, 0) / 255
            .DynamicDimLines = New Vector(149, 155, 154) / 255
            .DraftingTooltip = New Vector(0, 0, 0) / 255
            .DraftingTooltipBackground = New Vector(152, 152, 152) / 255
        End With
        StandartProfil.Window_Layout = New GlobalSettingColors()
        With StandartProfil.Window_Layout
            .background = New Vector(255, 255, 255) / 255
            .Paperbackground = New Vector(137, 137, 137) / 255
            .crosshair = New Vector(0, 0, 0) / 255
            .GridMajorLine = New Vector(156, 174, 233) / 255
            .GridMinorLine = New Vector(156, 174, 233) / 255
            .GridAxisLine = New Vector(156, 174, 233) / 255
            .AutoTrackVector = New Vector(0, 203, 0) / 255
            .SnapMarker = New Vector(0, 203, 0) / 255
            .DynamicDimLines = New Vector(203, 203, 203) / 255
            .DraftingTooltip = New Vector(126, 126, 126) / 255
            .DraftingTooltipBackground = New Vector(188, 93, 0) / 255
        End With
        StandartProfil.Window_BlockEditor = New GlobalSettingColors
        With StandartProfil.Window_BlockEditor
            .background = New Vector(157, 157, 157) / 255
            .crosshair = New Vector(0, 0, 0) / 255
            .GridMajorLine = New Vector(126, 143, 199) / 255
            .GridMinorLine = New Vector(126, 143, 199) / 255
            .GridAxisLine = New Vector(139, 140, 139) / 255
            .AutoTrackVector = New Vector(0, 203, 0) / 255
            .SnapMarker = New Vector(0, 203, 0) / 255
            .DynamicDimLines = New Vector(183, 183, 183) / 255
            .DraftingTooltip = New Vector(126, 126, 126) / 255
            .DraftingTooltipBackground = New Vector(255, 255, 255) / 255
        End With
        StandartProfil.Window_CommandLine = New GlobalSettingColorsCommand()
        With StandartProfil.Window_CommandLine
            .Historybackground = New Vector(199, 198, 199) / 255
            .HistoryText = New Vector(0, 0, 0) / 255
            .ActiveTextBackground = New Vector(255, 255, 255) / 255
            .ActiveText = New Vector(0, 0, 0) / 255
            .TemporaryInfoBackground = New Vector(100, 100, 100) / 255
            .TemporaryInfoText = New Vector(255, 255, 255) / 255
            .CommandOptionKeyword = New Vector(0, 0, 255) / 255
            .CommandOptionBackground = New Vector(209, 209, 208) / 255
            .CommandOptionHighlight = New Vector(178, 178, 179) / 255
        End With
        StandartProfil.Window_PrinterPreview = New Vector(255, 255, 255) / 255
        StandartProfil.Window_LayoutDisplayPageTab = True
        StandartProfil.Window_LayoutDisplayPrintableArea = True
        StandartProfil.Window_LayoutDisplayPaperBackground = True
        StandartProfil.Window_Cursor_CrosshairSize = 5
        StandartProfil.Window_DisplayResArcSegment = 32
        StandartProfil.Window_DisplayResPolyCurveSegment = 32
        StandartProfil.Window_DisplayResAppearanceThreshold = 0
        StandartProfil.Window_DisplayPerformPanZoomRaster = 0
        StandartProfil.Window_DisplayPerformHighlightRasterFrame = True
        StandartProfil.Window_DisplayPerformApplySolidFill = True
        StandartProfil.Window_DisplayShowTextBoundary = 0

        StandartProfil.Selection_PickboxSize = 8
        StandartProfil.Selection_Modes_SelectAfterCommand = True
        StandartProfil.Selection_Modes_UseShiftToAdd = 0
        StandartProfil.Selection_Modes_ObjectGroup = True
        StandartProfil.Selection_Modes_SelectOnlyCurrentLayer = 0
        StandartProfil.Selection_Modes_UnselectEntityAfterEdit = True
        StandartProfil.Selection_Modes_ObjectLimitPropPalette = 20000
        StandartProfil.Selection_Modes_SelectionColor = New Vector(0, 126, 255) / 255
        StandartProfil.Selection_GripSize = 10
        StandartProfil.Selection_Grips_showGrip = True
        StandartProfil.Selection_Grips_showTips = True
        StandartProfil.Selection_Grips_showSingleGripOnGroup = True
        StandartProfil.Selection_Grips_showBoundaryboxOnGroup = True
        StandartProfil.Selection_Grips_ObjectSelectionLimitofGrip = 100
        StandartProfil.Selection_GripUnselectedColor = New Vector(0, 126, 255) / 255
        StandartProfil.Selection_GripSelectedColor = New Vector(188, 0, 0) / 255
        StandartProfil.Selection_GripHoverColor = New Vector(255, 169, 169) / 255
        StandartProfil.Selection_GripBorderColor = New Vector(81, 81, 81) / 255
        StandartProfil.Selection_Window_SelectionColor = New Vector(0, 126, 255) / 255
        StandartProfil.Selection_Window_CrossingSelectionColor = New Vector(0, 255, 61) / 255
        ' This opacity is kept as 75, not divided by 255 like the colours.
        StandartProfil.Selection_Window_SelectionAreaOpacity = 75

        StandartProfil.File_AlnorenSaveAs = 0
        StandartProfil.File_ExportSaveAs = 4
        StandartProfil.File_ExportExplodeBlock = 0
        StandartProfil.File_ExplodeDimention = 0
        StandartProfil.File_NumberOfRecentlyOpenFile = 5
        StandartProfil.File_Safety_AutomaticSave = 0
        ' SaveFileStart turns this into a timer interval of 15 * 60 * 1000 = 900000 ms.
        StandartProfil.File_Safety_EverMinutes = 15
        StandartProfil.File_Safety_CreateBackupEverySave = True
        StandartProfil.File_Safety_BackupExtention = My.Resources.Strings.BackUpExt
        StandartProfil.File_Safety_BackupPath = My.Resources.Strings.EmptyString
        StandartProfil.File_ConverterPath = My.Resources.Strings.EmptyString

        StandartProfil.Drafting_SnapBoxSize = 16
        StandartProfil.Drafting_SnapSetting_Marker = True
        StandartProfil.Drafting_SnapSetting_Magnet = True
        StandartProfil.Drafting_SnapSetting_DisplaySnapAperture = 0
        StandartProfil.Drafting_SnapApertureSize = 8
        StandartProfil.Drafting_Autotrack_DispPolarTracVec = True
        StandartProfil.Drafting_Autotrack_DispFullScreenVec = True
        StandartProfil.Drafting_Autotrack_DispAutoTrackInfo = True
        Return StandartProfil
    End Function
    ''' <summary>
    ''' Returns the pen width used for printing a line weight. ByLayer and ByBlock, and any value
    ''' not listed, take the width of PenLayer; each named weight returns its number divided by 100,
    ''' for example W35 gives 0.35, and Default1 gives 0.25 like W25.
    ''' </summary>
    Public Shared Function GetPenWidthPrint(ByVal lw1 As LineWeight, ByVal PenLayer As Pen) As Double
        If (lw1 = LineWeight.ByLayer Or lw1 = LineWeight.ByBlock) Then
            Return PenLayer.Width
        Else
            Select Case lw1
                Case LineWeight.Default1
                    Return 0.25
                Case LineWeight.W0
                    ' W0 returns 0.01 instead of 0, so the width stays above zero.
                    Return 0.01
                Case LineWeight.W5
                    Return 0.05
                Case LineWeight.W9
                    Return 0.09
                Case LineWeight.W13
                    Return 0.13
                Case LineWeight.W15
                    Return 0.15
                Case LineWeight.W18
                    Return 0.18
                Case LineWeight.W20
                    Return 0.2
                Case LineWeight.W25
                    Return 0.25
                Case LineWeight.W30
                    Return 0.3
                Case LineWeight.W35
                    Return 0.35
                Case LineWeight.W40
                    Return 0.4
                Case LineWeight.W50
                    Return 0.5
                Case LineWeight.W53
                    Return 0.53
                Case LineWeight.W60
                    Return 0.6
                Case LineWeight.W70
                    Return 0.7
                Case LineWeight.W80
                    Return 0.8
                Case LineWeight.W90
                    Return 0.9
                Case LineWeight.W100
                    Return 1
                Case LineWeight.W106
                    Return 1.06
                Case LineWeight.W120
                    Return 1.2
                Case LineWeight.W140
                    Return 1.4
                Case LineWeight.W158
                    Return 1.58
                Case LineWeight.W200
                    Return 2
                Case LineWeight.W211
                    Return 2.11
                Case Else
                    Return PenLayer.Width
            End Select
        End If
    End Function

    ''' <summary>
    ''' Builds a new type at run time with 100 String properties, each stored in its own private
    ''' field, and returns a fresh instance of it as Object. Every call defines another dynamic
    ''' assembly, module and type in the current application domain; names come from resource
    ''' strings, with the loop number appended to the property name.
    ''' </summary>
    Public Shared Function CreateOurNewObject()
        ' Create an Assembly
        Dim myAsmName As New System.Reflection.AssemblyName()
        myAsmName.Name = My.Resources.Strings.NOb
        Dim myAsmBuilder As System.Reflection.Emit.AssemblyBuilder
        ' AssemblyBuilderAccess.Run keeps the assembly in memory only; it cannot be saved and
        ' stays loaded for the life of the domain.
        myAsmBuilder = System.Threading.Thread.GetDomain().DefineDynamicAssembly(myAsmName, System.Reflection.Emit.AssemblyBuilderAccess.Run)

        ' Create a dynamic module in the dynamic assembly
        Dim myModBuilder As System.Reflection.Emit.ModuleBuilder
        myModBuilder = myAsmBuilder.DefineDynamicModule(My.Resources.Strings.MyModule)

        ' Define a dynamic type in the dynamic module
        Dim myTypeBuilder As System.Reflection.Emit.TypeBuilder
        myTypeBuilder = myModBuilder.DefineType(My.Resources.Strings.MyDynamicType, System.Reflection.TypeAttributes.Public)

        'Loop of properties
        Dim i As Integer
        ' i runs from 1 to 100, so the property names end in 1 through 100, and each field name is
        ' the _Field resource string followed by its property name.
        For i = 1 To 100
            Dim myPropName As String
            myPropName = My.Resources.Strings.MyProperty & i
            Dim myFieldBuilder As System.Reflection.Emit.FieldBuilder = myTypeBuilder.DefineField(My.Resources.Strings._Field + myPropName, GetType(String), System.Reflection.FieldAttributes.Private)


            ' The accessor methods defined next combine FamANDAssem (2) and Family (4) in the
            ' access bits; together those make 6, the value of Public, with HideBySig added on
            ' top.
            Dim myPropertyBuilder As System.Reflection.Emit.PropertyBuilder = myTypeBuilder.DefineProperty(myPropName, System.Reflection.PropertyAttributes.None, GetType(String), New Type() {GetType(String)})


            'Define the Get accesser method for the property
            Dim myGetPropMthdBldr As System.Reflection.Emit.MethodBuilder = myTypeBuilder.DefineMethod(My.Resources.Strings.Get_, (System.Reflection.MethodAttributes.FamANDAssem Or (System.Reflection.MethodAttributes.Family Or System.Reflection.MethodAttributes.HideBySig)), GetType(String), Type.EmptyTypes)

            'Retrive the ILGenerator and generate the getter body
            Dim myGetIL As System.Reflection.Emit.ILGenerator = myGetPropMthdBldr.GetILGenerator()
            'The getter method loads the content of the field onto the "evaluation stack" so that it can be returned by the "ret" statement
            myGetIL.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
            ' Ldarg_0 pushes the instance, Ldfld replaces it with the field's value, and Ret
            ' returns that value.
            myGetIL.Emit(System.Reflection.Emit.OpCodes.Ldfld, myFieldBuilder)
            myGetIL.Emit(System.Reflection.Emit.OpCodes.Ret)

            'Define the set accesser for the property
            Dim mySetPropMthdBldr As System.Reflection.Emit.MethodBuilder = myTypeBuilder.DefineMethod(My.Resources.Strings.Set_, (System.Reflection.MethodAttributes.FamANDAssem Or (System.Reflection.MethodAttributes.Family Or System.Reflection.MethodAttributes.HideBySig)), Nothing, New Type() {GetType(String)})

            'Retrieve the ILGenerator and generate the setter body
            Dim mySetIL As System.Reflection.Emit.ILGenerator = mySetPropMthdBldr.GetILGenerator()
            'Store value to the field
            mySetIL.Emit(System.Reflection.Emit.OpCodes.Ldarg_0)
            ' The setter pushes the instance and then the incoming value, and Stfld stores the
            ' value into that instance's field.
            mySetIL.Emit(System.Reflection.Emit.OpCodes.Ldarg_1)
            mySetIL.Emit(System.Reflection.Emit.OpCodes.Stfld, myFieldBuilder)
            mySetIL.Emit(System.Reflection.Emit.OpCodes.Ret)

            'Finally, map the get/set method to the PropertyBuilder
            myPropertyBuilder.SetGetMethod(myGetPropMthdBldr)
            ' Without these two calls the property would exist in the type's metadata with no
            ' accessors.
            myPropertyBuilder.SetSetMethod(mySetPropMthdBldr)
        Next i


        'Once the type is completed, retrive it so we can create an instance of it
        Dim myFinishedType As System.Type = myTypeBuilder.CreateType()

        'Create an instance of MyDynamicType on the Default AppDomain
        Dim myDynObj As Object = System.Activator.CreateInstance(myFinishedType)

        myFinishedType.GetProperties()
        ' The instance's properties start as Nothing, since String fields are not initialised.
        Return myDynObj
    End Function
    ''' <summary>
    ''' Makes a document the active one for all shared helpers. Passing Nothing clears only
    ''' ActiveDoc1; the main form, viewport and line types keep their previous values. Otherwise all
    ''' four are stored and the line-weight names are rebuilt.
    ''' </summary>
    Public Shared Sub DegerAta(doc1 As Object, Anamainform As Object, ViewPortAct As Object, CizgiTips As CizgiTipi())
        If doc1 Is Nothing Then
            ActiveDoc1 = Nothing
        Else
            ActiveDoc1 = doc1
            ActiveMainform1 = Anamainform
            ActiveviewPort = ViewPortAct
            AktifCizgiTipleri = CizgiTips
            LineWeightListGuncelle()
        End If
    End Sub

    ''' <summary>
    ''' Fills _lweight with the display name for each of the 27 line-weight indices. The same
    ''' LineWeightName and Scale variables go to every call of LineWeightForm.CizgiKalinlikCiz, and
    ''' whatever LineWeightName holds afterwards is stored for that index.
    ''' </summary>
    Public Shared Sub LineWeightListGuncelle()
        Dim LineWeightName As String = My.Resources.Strings.EmptyString
        Dim Scale As Single = 1
        For i As Integer = 0 To 26
            LineWeightForm.CizgiKalinlikCiz(i, LineWeightName, Scale)
            _lweight(i) = LineWeightName
        Next i
    End Sub
#Region "Show Forms"

    ''' <summary>
    ''' The form is reused while visible; a hidden or closed one is replaced by a fresh instance, so
    ''' its fields start again from their defaults. The other Show routines below follow the same
    ''' rule unless noted.
    ''' </summary>
    Public Shared Sub ShowBlockForm()
        If BlockDefinitionForm Is Nothing Then BlockDefinitionForm = New BlockDefinition
        If BlockDefinitionForm.Visible = False Then BlockDefinitionForm = New BlockDefinition
        ' The name box is enabled for a new block; ShowBlockFormEdit disables it instead.
        BlockDefinitionForm.TextBox1().Enabled = True
        BlockDefinitionForm.Text = My.Resources.Strings.Blockdefinitionsetting
        ' ShowDialog is modal, so this call returns only after the user closes the form.
        BlockDefinitionForm.ShowDialog()

    End Sub
    ''' <summary>
    ''' Opens the same dialog for an existing block: the name is filled in and the box locked, so
    ''' the edit keeps the block's name.
    ''' </summary>
    Public Shared Sub ShowBlockFormEdit(BlkName As String)
        If BlockDefinitionForm Is Nothing Then BlockDefinitionForm = New BlockDefinition
        If BlockDefinitionForm.Visible = False Then BlockDefinitionForm = New BlockDefinition
        BlockDefinitionForm.Text = My.Resources.Strings.Edit__
        BlockDefinitionForm.TextBox1().Text = BlkName
        BlockDefinitionForm.TextBox1().Enabled = False
        BlockDefinitionForm.ShowDialog()
    End Sub
    Public Shared Sub ShowBlockManagerForm()
        If BlockManagerForm Is Nothing Then BlockManagerForm = New BlocksManager
        If BlockManagerForm.Visible = False Then BlockManagerForm = New BlocksManager
        BlockManagerForm.ShowDialog()
        BlockManagerForm.TreeView1().Focus()
    End Sub
    ''' <summary>
    ''' Shows the block-insert form modeless, owned by the main form.
    ''' </summary>
    Public Shared Sub ShowInsertForm()
        If InsertForm Is Nothing Then
            Dim tempscreen As Boolean = InsertForm.ScaleScreen
            Dim tempRotationScreen As Boolean = InsertForm.RotationScreen
            Dim tempScale As New Vector(InsertForm.BlkScaleX, InsertForm.BlkScaleY, InsertForm.BlkScaleZ)
            Dim tempAngle As Double = InsertForm.BlkAngle
            InsertForm = New BlockInsertForm
            InsertForm.ScaleScreen = tempscreen
            InsertForm.RotationScreen = tempRotationScreen
            InsertForm.BlkScaleX = tempScale.X
            InsertForm.BlkScaleY = tempScale.Y
            InsertForm.BlkScaleZ = tempScale.Z
            InsertForm.BlkAngle = tempAngle
        ElseIf InsertForm.Visible = False Then
            Dim tempscreen As Boolean = InsertForm.ScaleScreen
            Dim tempRotationScreen As Boolean = InsertForm.RotationScreen
            Dim tempScale As New Vector(InsertForm.BlkScaleX, InsertForm.BlkScaleY, InsertForm.BlkScaleZ)
            Dim tempAngle As Double = InsertForm.BlkAngle
            InsertForm = New BlockInsertForm
            InsertForm.ScaleScreen = tempscreen
            InsertForm.RotationScreen = tempRotationScreen
            InsertForm.BlkScaleX = tempScale.X
            InsertForm.BlkScaleY = tempScale.Y
            InsertForm.BlkScaleZ = tempScale.Z
            InsertForm.BlkAngle = tempAngle
        End If
        ' Language texts are applied on every call, whether the form is new or reused.
        InsertForm.LanguageSettings()
        ' Show with an owner keeps the form above the main form and minimises it with the owner,
        ' while the main form stays usable.
        InsertForm.Show(ActiveMainform1)
    End Sub

    ''' <summary>
    ''' The Location of a top-level form is in screen coordinates, so Pos must be given in screen
    ''' pixels.
    ''' </summary>
    Public Shared Sub ShowPointStylesForm(Pos As System.Drawing.Point)
        If PointStylesForm Is Nothing Then PointStylesForm = New PointStylesForm
        If PointStylesForm.Visible = False Then PointStylesForm = New PointStylesForm
        PointStylesForm.Location = Pos
        PointStylesForm.Show(ActiveMainform1)
    End Sub
    Public Shared Sub ShowQuickSearchForm(Pos As System.Drawing.Point)
        If QuickSearchForm Is Nothing Then QuickSearchForm = New QuickSearchForm
        If QuickSearchForm.Visible = False Then QuickSearchForm = New QuickSearchForm
        QuickSearchForm.Location = Pos
        QuickSearchForm.Show(ActiveMainform1)
    End Sub
    Public Shared Sub ShowAttributeForm()
        If AttributeForm Is Nothing Then AttributeForm = New AttributeForm
        If AttributeForm.Visible = False Then AttributeForm = New AttributeForm
        ' (0,0) is taken as no stored position, and the form is centred on the primary screen
        ' instead. Example: a 1920 x 1080 screen and a 400 x 300 form give (760, 390).
        If lastattributeLocation.X = 0 And lastattributeLocation.Y = 0 Then
            AttributeForm.Location = New System.Drawing.Point(CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2 - AttributeForm.Width / 2), CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2 - AttributeForm.Height / 2))
        Else
            AttributeForm.Location = lastattributeLocation
        End If
        AttributeForm.LanguageSettings()
        AttributeForm.Show(ActiveMainform1)
    End Sub

    Public Shared Sub showPolygonForm()
        If PolygonForm Is Nothing Then PolygonForm = New PolygonForm
        If PolygonForm.Visible = False Then PolygonForm = New PolygonForm
        PolygonForm.Visible = False
        PolygonForm.Show(ActiveMainform1)
    End Sub
    Public Shared Sub showImageForm()
        If ImageForm Is Nothing Then ImageForm = New ImageForm
        If ImageForm.Visible = False Then ImageForm = New ImageForm
        ImageForm.Show(ActiveMainform1)
    End Sub
    ''' <summary>
    ''' Unlike the routines above, a visible layer form is left alone and not brought forward; only
    ''' when it is not visible is a new one made and shown.
    ''' </summary>
    Public Shared Sub ShowLayer()
        If formag Is Nothing Then formag = New LayerForm()
        If formag.Visible = False Then
            formag = New LayerForm()
            formag.Show(ActiveMainform1)
        End If
    End Sub
    ''' <summary>
    ''' Same rule as ShowLayer: nothing happens while the form is visible.
    ''' </summary>
    Public Shared Sub ShowRegisterForm()
        If RegisterForm Is Nothing Then RegisterForm = New RegisterForm()
        If RegisterForm.Visible = False Then
            RegisterForm = New RegisterForm()
            RegisterForm.Show(ActiveMainform1)
        End If
    End Sub
#End Region

#Region "Grid Snap"
    ''' <summary>
    ''' Always builds a new snap and grid form. ActiveTab is set before Show so the form can open on
    ''' that tab.
    ''' </summary>
    Public Shared Sub ShowGridSnap(ByVal ActiveTab As Integer)
        SnapGridSettingForm = Nothing
        SnapGridSettingForm = New SnapGridSetting
        SnapGridSettingForm.ActiveTab = ActiveTab
        SnapGridSettingForm.Show(ActiveMainform1)
    End Sub
#End Region

#Region "Nesne Formlar"

#Region "Hatch Tab"
    ''' <summary>
    ''' Moves the TabHatch page of the kept hatch form into MainTab's pages. Adding a control to
    ''' another collection takes it off its former parent, so the page leaves the hatch form's own
    ''' tab control. MainTab is remembered in LastMainTab, which the remove routines search.
    ''' </summary>
    Public Shared Sub HatchTabPageAdd(MainTab As Object)
        If hatcform Is Nothing Then hatcform = New HatchTabForm
        ' islemyapma stays True while the form's language, image list and tab text are set up and
        ' goes back to False at the end; HatchSecimisle brackets its updates the same way.
        hatcform.islemyapma = True
        hatcform.LanguageSettings()
        hatcform.imageListGuncelle()
        Dim TabHatch1 As TabPage = hatcform.TabHatch
        ' The tab text comes from GetStr, so GetLanguageSetting must have run, or GetStr falls
        ' back to the EmptyString resource.
        TabHatch1.Text = GetStr(My.Resources.Strings.TabHatch)
        MainTab.TabPages.Add(TabHatch1)
        LastMainTab = MainTab
        hatcform.islemyapma = False
    End Sub
    ''' <summary>
    ''' Copies the pattern name, angle and scale of the hatch whose GCHandle pointer is in
    ''' HatchSecimID into the document's default hatch settings and into the hatch form's fields.
    ''' Nothing happens until HatchTabPageAdd has created the form.
    ''' </summary>
    Public Shared Sub HatchSecimisle()
        If Not hatcform Is Nothing Then
            hatcform.islemyapma = True
            ' HatchSecimID must come from GCHandle.ToIntPtr on a handle that is still allocated;
            ' the zero it starts with makes FromIntPtr throw.
            Dim handl As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(HatchSecimID)
            Dim Hatchobj As Hatch = DirectCast(handl.Target, Hatch)
            If Not Hatchobj Is Nothing Then
                ActiveDoc1.Default_HatchPattern = Hatchobj._PatternName
                ActiveDoc1.Default_HatchAngle = Hatchobj.HatchAngle
                ActiveDoc1.Default_HatchScale = Hatchobj.HatchScale
                hatcform.ControlHatchPattern().Text = Hatchobj._PatternName
                ' Numbers reach the Text properties through implicit conversion, which formats
                ' them with the current culture.
                hatcform.ControlFHattchAngle().Text = Hatchobj.HatchAngle
                hatcform.ControlHatcScale().Text = Hatchobj.HatchScale
            End If
            hatcform.islemyapma = False
        End If
    End Sub
    ''' <summary>
    ''' Takes a page back out of LastMainTab, the tab control the last Add routine used. The page
    ''' removed is the first whose Name equals MainTab.Name; afterwards the page at index 1 is
    ''' selected, so at least two pages must remain. MainTab's layout is suspended during the
    ''' change.
    ''' </summary>
    Public Shared Sub HatchTabPageRemove(MainTab As Object)
        MainTab.SuspendLayout()
        For Each tabelon As TabPage In LastMainTab.TabPages
            If tabelon.Name() = MainTab.Name Then
                LastMainTab.TabPages.Remove(tabelon)
                tabelon = Nothing
                Exit For
            End If
        Next
        LastMainTab.SelectedTab = LastMainTab.TabPages(1)
        MainTab.ResumeLayout()
    End Sub
#End Region

#Region "Fillet Tab"
    ''' <summary>
    ''' Builds a fresh fillet form, copies the shared fillet settings into its controls, gives its
    ''' tool strip the dark renderer and a gradient background, and moves its TabFillet page into
    ''' MainTab. The form object is not kept; only its page goes on living in MainTab, which is
    ''' remembered in LastMainTab.
    ''' </summary>
    Public Shared Sub FilletTabPageAdd(MainTab As Object)
        Dim FilletTabform = New FilletTabForm
        If FilletMultiple = True Then
            FilletTabform.CheckMultiple().Checked = True
        Else
            FilletTabform.CheckMultiple().Checked = False
        End If
        ' FilletMode 0 checks trim, 1 no trim and 2 polyline fillet; any other value leaves all
        ' three as the form built them.
        Select Case FilletMode
            Case 0
                FilletTabform.CheckTrim().Checked = True
            Case 1
                FilletTabform.CheckNoTrim().Checked = True
            Case 2
                FilletTabform.CheckPolyLineFillet().Checked = True
        End Select

        FilletTabform.TextRadius().Text = FilletRadius

        FilletTabform.LanguageSettings()

        Dim TabFillet1 As TabPage = FilletTabform.TabFillet
        TabFillet1.Text = GetStr(My.Resources.Strings.FilletTab)
        FilletTabform.ToolStrip1.Renderer = New MyBlackRenderer(New ColorTableBlack())

        ' The gradient bitmap is as wide as the primary screen and as tall as the page's client
        ' area, for example 1920 x 100; a client height of 0 makes the Bitmap constructor throw.
        ' It is filled once, from grey 80 at the top to grey 70 at the bottom, and the same bitmap
        ' backs both the tool strip and the page.
        Dim image1 As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, TabFillet1.ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim br As Drawing.Drawing2D.LinearGradientBrush = New Drawing.Drawing2D.LinearGradientBrush(image1.GetBounds(Drawing.GraphicsUnit.Pixel), Color.FromArgb(80, 80, 80), Color.FromArgb(70, 70, 70), Drawing.Drawing2D.LinearGradientMode.Vertical)

        Dim g1 = Drawing.Graphics.FromImage(image1)
        g1.FillRectangle(br, image1.GetBounds(Drawing.GraphicsUnit.Pixel))

        FilletTabform.ToolStrip1.BackgroundImage = image1
        TabFillet1.BackgroundImage = image1

        MainTab.TabPages.Add(TabFillet1)
        LastMainTab = MainTab
    End Sub
    ''' <summary>
    ''' Same search as HatchTabPageRemove without suspending layout; again index 1 is selected
    ''' afterwards, so two pages must remain.
    ''' </summary>
    Public Shared Sub FilletTabPageRemove(MainTab As Object)
        For Each tabelon As TabPage In LastMainTab.TabPages
            If tabelon.Name() = MainTab.Name Then
                LastMainTab.TabPages.Remove(tabelon)
                tabelon = Nothing
                Exit For
            End If
        Next
        LastMainTab.SelectedTab = LastMainTab.TabPages(1)
    End Sub
#End Region

#Region "BLockEditTab"
    ''' <summary>
    ''' Same steps as FilletTabPageAdd for the block-edit page, with no settings to copy.
    ''' </summary>
    Public Shared Sub BlockEditTabPageEkle(MainTab As Object)
        Dim BlcokEditTabform = New BlockEditTabForm

        Dim TabBlockEdit1 As TabPage = BlcokEditTabform.TabBlockEdit
        TabBlockEdit1.Text = GetStr(My.Resources.Strings.TabBlockEdit)
        BlcokEditTabform.ToolStrip1.Renderer = New MyBlackRenderer(New ColorTableBlack())

        Dim image1 As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, TabBlockEdit1.ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim br As Drawing.Drawing2D.LinearGradientBrush = New Drawing.Drawing2D.LinearGradientBrush(image1.GetBounds(Drawing.GraphicsUnit.Pixel), Color.FromArgb(80, 80, 80), Color.FromArgb(70, 70, 70), Drawing.Drawing2D.LinearGradientMode.Vertical)

        Dim g1 = Drawing.Graphics.FromImage(image1)
        g1.FillRectangle(br, image1.GetBounds(Drawing.GraphicsUnit.Pixel))

        BlcokEditTabform.ToolStrip1.BackgroundImage = image1
        TabBlockEdit1.BackgroundImage = image1

        MainTab.TabPages.Add(TabBlockEdit1)
        LastMainTab = MainTab
    End Sub
#End Region

#Region "Chamfer Tab"

    ''' <summary>
    ''' Chamfer Tab eklendi
    ''' </summary>
    ''' <param name="MainTab"></param>
    ''' <remarks></remarks>
    Public Shared Sub ChamferTabPageAdd(MainTab As Object)
        ' Chamfer counterpart of FilletTabPageAdd: a fresh form, shared chamfer settings copied
        ' in, dark renderer, gradient background, and the page moved into MainTab.
        Dim ChamferTabform = New ChamferTabForm
        ' ChamferMode 0 selects the distance option, 1 the multiple option and 2 no trim; other
        ' values leave the radios as built. The multiple checkbox is set separately from
        ' ChamferMultiple.
        Select Case ChamferMode
            Case 0
                ChamferTabform.RadioDistance().Checked = True
            Case 1
                ChamferTabform.RadioMultiple().Checked = True
            Case 2
                ChamferTabform.RadioNoTrim().Checked = True
        End Select
        ChamferTabform.TextLenght1().Text = ChamferLenght1
        ChamferTabform.TextLenght2().Text = ChamferLenght2
        If ChamferMultiple = True Then
            ChamferTabform.CheckMultiple().Checked = True
        Else
            ChamferTabform.CheckMultiple().Checked = False
        End If
        ChamferTabform.LanguageSettings()
        Dim TabChamfer1 As TabPage = ChamferTabform.TabChamfer()
        TabChamfer1.Text = GetStr(My.Resources.Strings.ChamferTab)
        ChamferTabform.ToolStrip1.Renderer = New MyBlackRenderer(New ColorTableBlack())

        Dim image1 As Bitmap = New Bitmap(Screen.PrimaryScreen.Bounds.Width, TabChamfer1.ClientSize.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim br As Drawing.Drawing2D.LinearGradientBrush = New Drawing.Drawing2D.LinearGradientBrush(image1.GetBounds(Drawing.GraphicsUnit.Pixel), Color.FromArgb(80, 80, 80), Color.FromArgb(70, 70, 70), Drawing.Drawing2D.LinearGradientMode.Vertical)

        Dim g1 = Drawing.Graphics.FromImage(image1)
        g1.FillRectangle(br, image1.GetBounds(Drawing.GraphicsUnit.Pixel))

        ChamferTabform.ToolStrip1.BackgroundImage = image1
        TabChamfer1.BackgroundImage = image1

        MainTab.TabPages.Add(TabChamfer1)
        LastMainTab = MainTab
    End Sub
    ''' <summary>
    ''' Same search and selection as FilletTabPageRemove.
    ''' </summary>
    Public Shared Sub ChamferTabPageRemove(MainTab As Object)
        For Each tabelon As TabPage In LastMainTab.TabPages
            If tabelon.Name() = MainTab.Name Then
                LastMainTab.TabPages.Remove(tabelon)
                tabelon = Nothing
                Exit For
            End If
        Next
        LastMainTab.SelectedTab = LastMainTab.TabPages(1)
    End Sub

#End Region

#End Region
    ''' <summary>
    ''' Scales an integer by 1.34, for example 10 gives 13.4.
    ''' </summary>
    Public Shared Function DenemeHesapla(Deger As Integer) As Double
        Return Deger * 1.34
    End Function
#Region "Show Windows"

    ''' <summary>
    ''' Creates the property form on the first call only; it is not shown here.
    ''' </summary>
    Public Shared Sub ShowPropertyForm()
        If PropertyForm Is Nothing Then PropertyForm = New PropForm()
    End Sub

    ''' <summary>
    ''' Like ShowPropertyForm, this only creates the design center form the first time.
    ''' </summary>
    Public Shared Sub ShowDesignCenter()
        If FormDesignCenter Is Nothing Then FormDesignCenter = New FormDesignCenter()
    End Sub

    ''' <summary>
    ''' Same for the symbols form: created once, not shown.
    ''' </summary>
    Public Shared Sub ShowSembolForm()
        If SembollerForm Is Nothing Then SembollerForm = New Semboller
    End Sub
#End Region

    ''' <summary>
    ''' Builds a machine string from the board serial and the processor id read through WMI, joined
    ''' by the AOUF resource string. Any failure, such as WMI being unavailable or a property being
    ''' empty, shows the message and returns the EmptyString resource.
    ''' </summary>
    Public Shared Function GetModherBoard() As String
        Try
            Dim MotherBord As String = My.Resources.Strings.EmptyString
            Dim ItenSet As System.Management.ManagementObjectCollection
            ' win32_baseboard is the WMI class for the main board; only its first instance is
            ' used.
            Dim [myClass] As New System.Management.ManagementClass("win32_baseboard")
            ItenSet = [myClass].GetInstances()
            If ItenSet.Count > 0 Then
                MotherBord = CStr(ItenSet(0)(My.Resources.Strings.SerialNumber))
                If MotherBord.Length > 0 Then
                    ' The first two characters of the serial are dropped; a one-character serial
                    ' makes Substring throw, which ends in the Catch below.
                    MotherBord = MotherBord.Substring(2)
                End If
            End If

            Dim serial = String.Empty

            ' The second query uses the class named by the working resource; only the first
            ' instance's ProcessorId is read.
            Dim classOne As New System.Management.ManagementClass(My.Resources.Strings.working)
            Dim instancesOne As System.Management.ManagementObjectCollection = classOne.GetInstances()

            For Each instanceone As System.Management.ManagementObject In instancesOne
                ' A null ProcessorId makes ToString throw and sends control to the Catch.
                serial = instanceone.Properties(My.Resources.Strings.ProcessorId).Value.ToString()
                Exit For
            Next

            MotherBord = MotherBord & My.Resources.Strings.AOUF & serial
            Return MotherBord
        Catch ex As Exception
            MsgBox(ex.Message)
            Return My.Resources.Strings.EmptyString
        End Try
    End Function


    ''' <summary>
    ''' Selects the language used by GetStr. CreateSpecificCulture turns a name such as en-US into a
    ''' culture, and the ResourceManager reads the resource set named by the name resource from this
    ''' assembly. It must run before GetStr.
    ''' </summary>
    Public Shared Sub GetLanguageSetting(ByVal LanguageType As String)
        culture = Globalization.CultureInfo.CreateSpecificCulture(LanguageType) 'ex. "en-US"
        rm = New System.Resources.ResourceManager(My.Resources.Strings.name, GetType(Class1).Assembly)
    End Sub
    ''' <summary>
    ''' Looks up a string in rm for the selected culture; ResourceManager falls back to parent
    ''' cultures and then the neutral resources. A key found nowhere returns Nothing rather than
    ''' text, while an exception, for example when GetLanguageSetting has not run and rm is Nothing,
    ''' gives the EmptyString resource.
    ''' </summary>
    Public Shared Function GetStr(ByVal Str1 As String) As String
        Dim MyString As String
        Try
            MyString = rm.GetString(Str1, culture)
            Return MyString
        Catch ex As Exception
            Return My.Resources.Strings.EmptyString
        End Try
    End Function
    ''' <summary>
    ''' Imports an OBJ mesh. First the MTL file with the same base name in the same folder, if
    ''' present, is read into the shared SurfacesMats and SurfacesTextures. Then the OBJ file is
    ''' read line by line: vertices, texture coordinates and normals are buffered for the whole
    ''' file, while faces, groups, smoothing and material choices build the current ObjeYeni, and
    ''' each useingmtl line and the end of file hand the part so far to YeniObjeYap and start a new
    ''' one. ActiveDoc1 must be set and SurfacesMats must hold the DefaultBlack entry.
    ''' </summary>
    Public Shared Function ReadObjFile(ByVal FileName As String, ByVal scal As Double, addDocument As Boolean) As ObjeYeni

        'vn vertex normal
        'vt vertex texture
        'v geometric vertices

        'sabit değerler
        Dim solidobj As New ObjeYeni
        ' Index 0 of pt, vt and vn is never filled, so file indices, which start at 1, can be used
        ' directly.
        ReDim solidobj.pt(0)
        ReDim solidobj.vt(0)
        ReDim solidobj.vn(0)
        ' Room for 1000000 faces in one part; the array is cut down to the real count when the
        ' part is flushed, and a part with more faces than that fails with an index error.
        ReDim solidobj.f(1000000)
        ReDim solidobj.Materials(0)
        ReDim solidobj.Groups(0)
        Dim ntler As New ArrayList
        Dim ttler As New ArrayList
        Dim vtler As New ArrayList

        ' A dummy first element keeps the buffers 1-based like OBJ indices: after three v lines,
        ' ntler(3) is the third vertex. The buffers cover the whole file; the BasHesaba counters
        ' mark where the current part begins in them.
        ntler.Add(0)
        ttler.Add(0)
        vtler.Add(0)

        ' Material slot 0 of each part is this entry. Collection's indexer throws when the key is
        ' missing, so MateryalEkle must have filled SurfacesMats first.
        solidobj.Materials(0) = DirectCast(Class1.SurfacesMats(My.Resources.Strings.DefaultBlack), Surface)

        'gecici degerler obj dosyasını açmak için 

        Dim j As Integer = 0
        Dim i As Integer = 0
        Dim c As Integer = 0
        Dim mtlcounter As Integer = 0
        '---------------
        Dim NokBasHesaba As Integer = 0
        Dim VTBasHesaba As Integer = 0
        Dim VNBasHesaba As Integer = 0
        Dim ToplamNok As Integer = 0
        Dim ToplamVT As Integer = 0
        Dim ToplamVN As Integer = 0
        Dim JNok As Integer = 0
        Dim JVT As Integer = 0
        Dim JVN As Integer = 0
        Dim FaceCount As Integer = 0
        Dim k As Integer = 0
        Dim llcounter As Long = 0
        '-------------
        Dim description1 As String
        Dim description2 As String
        ' Numbers are rewritten to the current culture's decimal separator before parsing: if it
        ' is a dot, commas become dots, otherwise dots become commas. Example: in a comma culture,
        ' 0.5 becomes 0,5 and parses as 0.5.
        If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = My.Resources.Strings.Dot Then
            description1 = My.Resources.Strings.Comma
            description2 = My.Resources.Strings.Dot
        Else
            description1 = My.Resources.Strings.Dot
            description2 = My.Resources.Strings.Comma
        End If
        'Yardımcı altprogramlar
        Dim smat() As String
        Dim SMaterialCollections As Collection = Class1.SurfacesMats
        Dim STextureCollections As Collection = Class1.SurfacesTextures
        Dim STextureCollectionsGecici As New Collection
        Dim SMaterialCollectionsGecici As New Collection
        ' fname and dir locate the material library: dir, a backslash, fname and the Mtl resource
        ' extension.
        Dim fname As String = System.IO.Path.GetFileNameWithoutExtension(FileName)
        Dim dir As String = System.IO.Path.GetDirectoryName(FileName)
        Dim matsurfacesindex As Integer
        Dim MtlFs As IO.FileStream
        Dim MtlSr As IO.StreamReader
        Dim mlibfilename As New IO.FileInfo(dir + My.Resources.Strings.Backslash + fname + My.Resources.Strings.Mtl)
        ' The material library is optional; without it, faces use materials created on demand by
        ' the useingmat case.
        If IO.File.Exists(dir + My.Resources.Strings.Backslash + fname + My.Resources.Strings.Mtl) Then
            MtlFs = New IO.FileStream(dir + My.Resources.Strings.Backslash + fname + My.Resources.Strings.Mtl, IO.FileMode.Open)
            ' Both files are read with code page 1254, which decides how material and file names
            ' with non-ASCII characters are decoded.
            MtlSr = New IO.StreamReader(MtlFs, System.Text.Encoding.GetEncoding(1254))
            Dim ilcounter As Integer = 0
            Dim bucket1 As Drawing.Color
            Dim specturedFile As String = My.Resources.Strings.EmptyString
            Dim Texturetype As Integer = 0
            Dim smalt1 As String
            Dim Diff_Col As Color3d = New Color3d(1, 1, 1)
            Dim spec_col As Color3d = New Color3d(1, 1, 1)
            Dim Amb_col As Color3d = New Color3d(1, 1, 1)
            Dim Em_col As Color3d = New Color3d(1, 1, 1)
            Dim Tras_col As Color3d = New Color3d(1, 1, 1)
            Dim sharpness1 As Double = 1
            Dim shininess1 As Double = 0
            Dim ntrans As Double = 1
            Texturetype = 0
            Dim tex1 As Texture = Nothing
            Dim bump1 As BumpMap = Nothing
            ' Each material's values build up in the locals above until the next newmtl line or
            ' the end of the file, and only then is the material created and stored under its
            ' name.
            Do While MtlSr.Peek >= 0
                ' Tabs become spaces, ch1 is removed and the line is split on single spaces; two
                ' spaces in a row leave an empty element, which shifts the fields that follow.
                smat = Split(Trim(Replace(Replace(Replace(Replace(MtlSr.ReadLine, vbTab, Space(1)), vbTab, Space(1)), vbTab, Space(1)), ch1, My.Resources.Strings.EmptyString)), Space(1))
                ' Keywords are compared in lower case, so the Case identifiers must hold
                ' lower-case text to match.
                smalt1 = LCase(Trim(smat(0)))
                Select Case smalt1
                    'Ka = Yansıma katsayısı				Kd = Yüzey özellikleri				Ks = Belirginlik, yüzey yansıtma katsayısı
                    'illum illum > 2 ise yansıma ray trace yapılır
                    Case newmtl
                        If Not smalt1 = My.Resources.Strings.EmptyString Then

                            ' The material that was open is stored only when it has a name and
                            ' SurfacesMats does not already hold that name, so a material loaded
                            ' earlier, from this file or another, keeps its first definition.
                            If Not specturedFile = My.Resources.Strings.EmptyString Then
                                If Not SMaterialCollections.Contains(specturedFile) Then
                                    ' Texturetype holds the illum value and picks the shader. 0
                                    ' uses only the Kd colour with black for the other two; 1 to 3
                                    ' and 5 build DiffuseShaders from differing mixes of the
                                    ' collected values; 4, 6 and 9 build a GlassShader. 7, 8 and
                                    ' any other number store nothing, so a face naming that
                                    ' material later gets the plain default the useingmat case
                                    ' creates.
                                    Select Case Texturetype
                                        Case 0 'Shiny diffuse
                                            Dim Shiny1 = New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, New Color3d(0, 0, 0), spec_col, New Color3d(0, 0, 0), 0, 0, 1, 1, tex1, bump1)
                                            SMaterialCollections.Add(Shiny1, specturedFile)
                                        Case 1 'Metaller Shiny diffuse
                                            Dim matal1 = New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, Diff_Col, spec_col, New Color3d(0, 0, 0), 0, 0, shininess1, 1, tex1, bump1)
                                            SMaterialCollections.Add(matal1, specturedFile)
                                        Case 2 'plastic
                                            Dim plastic1 As New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, Diff_Col, spec_col, Amb_col, sharpness1, 0, 1, 1, tex1, bump1)
                                            SMaterialCollections.Add(plastic1, specturedFile)
                                        Case 3 'mirror
                                            Dim mirror1 As New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, Diff_Col, spec_col, Amb_col, sharpness1, 1, 1, 1, tex1, bump1)
                                            SMaterialCollections.Add(mirror1, specturedFile)
                                        Case 4 'glass
                                            Dim Glass1 As New GlassShader(SurfaceType.Glass, specturedFile, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, Nothing)
                                            SMaterialCollections.Add(Glass1, specturedFile)
                                        Case 5 'diffuse
                                            Dim diffuse1 As New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, Diff_Col, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, tex1, bump1)
                                            SMaterialCollections.Add(diffuse1, specturedFile)
                                        Case 6 'Speture Glass
                                            Dim Spectglass As New GlassShader(SurfaceType.Glass, specturedFile, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, Nothing)
                                            SMaterialCollections.Add(Spectglass, specturedFile)
                                        Case 7 'Glossy
                                        Case 8

                                        Case 9
                                            Dim Glosy As New GlassShader(SurfaceType.Glass, specturedFile, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, Nothing)
                                            SMaterialCollections.Add(Glosy, specturedFile)


                                    End Select
                                End If
                            End If
                            ' The new material's name is the second field, and a newmtl line
                            ' without one fails with an index error here. The values below go back
                            ' to their defaults so nothing carries over from the previous
                            ' material.
                            specturedFile = Trim(smat(1))
                            Diff_Col = New Color3d(1, 1, 1)
                            spec_col = New Color3d(1, 1, 1)
                            Amb_col = New Color3d(1, 1, 1)
                            Em_col = New Color3d(1, 1, 1)
                            Tras_col = New Color3d(1, 1, 1)
                            sharpness1 = 1
                            shininess1 = 0
                            ntrans = 1
                            Texturetype = 0
                            tex1 = Nothing
                            bump1 = Nothing
                        End If
                    Case Ka
                        ' Diff_Col, spec_col and Amb_col are what the shaders above take as ambient,
                        ' diffuse and specular colour, so Ka, Kd and Ks fill them in that order.
                        smat(1) = Replace(smat(1), description1, description2)
                        Dim ı As Integer
                        For ı = 1 To smat.Count - 1
                            smat(ı) = Replace(smat(ı), description1, description2)
                        Next
                        ' Mat_Col2 takes field 3 and Mat_Col3 field 2, and the constructor
                        ' receives (Mat_Col1, Mat_Col3, Mat_Col2), so the colour keeps file order:
                        ' Ka 0.1 0.2 0.3 yields Color3d(0.1, 0.2, 0.3). Fewer than three values
                        ' make smat(3) fail.
                        Dim Mat_Col1 As Double = Double.Parse(smat(1))
                        Dim Mat_Col2 As Double = Double.Parse(smat(3))
                        Dim Mat_Col3 As Double = Double.Parse(smat(2))
                        Diff_Col = New Color3d(Mat_Col1, Mat_Col3, Mat_Col2)
                    Case Kd
                        Dim ı As Integer
                        For ı = 1 To smat.Count - 1
                            smat(ı) = Replace(smat(ı), description1, description2)
                        Next
                        Dim Mat_Col1 As Double = Double.Parse(smat(1))
                        Dim Mat_Col2 As Double = Double.Parse(smat(3))
                        Dim Mat_Col3 As Double = Double.Parse(smat(2))
                        spec_col = New Color3d(Mat_Col1, Mat_Col3, Mat_Col2)
                    Case Ks
                        Dim ı As Integer
                        For ı = 1 To smat.Count - 1
                            smat(ı) = Replace(smat(ı), description1, description2)
                        Next
                        Dim Mat_Col1 As Double = Double.Parse(smat(1))
                        Dim Mat_Col2 As Double = Double.Parse(smat(3))
                        Dim Mat_Col3 As Double = Double.Parse(smat(2))
                        Amb_col = New Color3d(Mat_Col1, Mat_Col3, Mat_Col2)
                    Case d
                        smat(1) = Replace(smat(1), description1, description2)
                        ' d goes into ntrans, the last number the shaders take; at the end of the
                        ' file a value other than 1 turns the final material into a GlassShader.
                        ntrans = Double.Parse(smat(1))
                    Case Tr
                        smat(1) = Replace(smat(1), description1, description2)
                        ' Tr is stored in shininess1 and Ns below in sharpness1; both reach the
                        ' shaders in those argument positions.
                        shininess1 = Double.Parse(smat(1))
                    Case Ns
                        smat(1) = Replace(smat(1), description1, description2)
                        sharpness1 = Double.Parse(smat(1))
                    Case Illum
                        ' CInt rounds a fractional illum value and throws on text that is not a
                        ' number.
                        Texturetype = CInt(smat(1))
                    Case map_kd
                        smat(1) = Trim(smat(1))
                        ' A file new to STextureCollections is loaded and added; a texture already
                        ' loaded, for example by an earlier material, is shared.
                        If Not STextureCollections.Contains(smat(1)) Then
                            Dim tex11 = New Texture(dir + My.Resources.Strings.Backslash + smat(1), smat(1), False, 1, True)
                            STextureCollections.Add(tex11, smat(1))
                        End If
                        ' tex1 is taken from the shared list whether the file was just loaded or
                        ' was already there.
                        tex1 = STextureCollections.Item(smat(1))
                    Case map_Bump, bump
                        smat(1) = Trim(smat(1))
                        ' The list keeps a Texture of the file, and bump1 a BumpMap read from the same
                        ' file; both are made only when the file is new to the list.
                        If Not STextureCollections.Contains(smat(1)) Then
                            Dim tex11 = New Texture(dir + My.Resources.Strings.Backslash + smat(1), smat(1), True, 1, True)
                            STextureCollections.Add(tex11, smat(1))
                            bump1 = New BumpMap(dir + My.Resources.Strings.Backslash + smat(1), smat(1), 1)
                        End If
                    Case Else
                End Select
                llcounter = llcounter + 1
            Loop
            ' The last material in the file has no newmtl after it, so it is stored here. The
            ' illum value is not consulted: d other than 1 gives a GlassShader, otherwise a
            ' DiffuseShader with the texture but without the bump map.
            If Not specturedFile = My.Resources.Strings.EmptyString Then
                If Not SMaterialCollections.Contains(specturedFile) Then
                    If Not ntrans = 1 Then
                        Dim Glass1 As New GlassShader(SurfaceType.Glass, specturedFile, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, Nothing)
                        SMaterialCollections.Add(Glass1, specturedFile)
                    Else
                        Dim diffuse1 As New DiffuseShader(SurfaceType.Shinydiffusemat, specturedFile, Diff_Col, spec_col, Amb_col, sharpness1, 0, shininess1, ntrans, tex1, Nothing)
                        SMaterialCollections.Add(diffuse1, specturedFile)
                    End If
                End If
            End If
            MtlFs.Close()
            MtlSr.Close()
        End If
        Class1.SurfacesTextures = STextureCollections
        matsurfacesindex = 0
        ' FileMode.Open throws if the OBJ file does not exist; nothing here catches it, and the
        ' MTL stream is already closed by then.
        Dim fs As New IO.FileStream(FileName, IO.FileMode.Open)
        Dim sr As New IO.StreamReader(fs, System.Text.Encoding.GetEncoding(1254))
        Dim flen As Long = (New IO.FileInfo(FileName)).Length
        Do Until sr.EndOfStream = True
            ' Tabs become spaces and the line is split on single spaces; the first field picks the
            ' case below.
            smat = Split(Trim(Replace(Replace(Replace(sr.ReadLine, vbTab, Space(1)), vbTab, Space(1)), vbTab, Space(1))), Space(1))
            llcounter = llcounter + 1
            Select Case LCase(Trim(smat(0)))
                ' A vertex is stored as (x, -z, y) of the file values: the file's y becomes Z and
                ' its z becomes -Y. Example: v 1 2 3 is stored as (1, -3, 2).
                Case V
                    Dim ı As Integer
                    For ı = 1 To smat.Count - 1
                        smat(ı) = Replace(smat(ı), description1, description2)
                    Next
                    Dim vetexx As Double = CDbl(smat(1))
                    Dim vertexy As Double = CDbl(smat(3)) * -1
                    Dim vertexz As Double = CDbl(smat(2))
                    ' ToplamNok counts v lines in the whole file and JNok those since the last
                    ' flush; relative face indices use the first, array sizes the second.
                    ToplamNok += 1
                    JNok += 1
                    ntler.Add(New Vector(vetexx, vertexy, vertexz))
                ' Texture coordinates keep their order; a third value on the line is ignored.
                Case vt
                    Dim ı As Integer
                    For ı = 1 To smat.Count - 1
                        smat(ı) = Replace(smat(ı), description1, description2)
                    Next
                    Dim vetexx As Double = CDbl(smat(1))
                    Dim vertexy As Double = CDbl(smat(2))
                    ToplamVT += 1
                    JVT += 1
                    ttler.Add(New Vector(vetexx, vertexy, 0))
                ' Normals get the same axis swap as vertices, for example vn 0 1 0 becomes (0, 0,
                ' 1).
                Case vn
                    Dim ı As Integer
                    For ı = 1 To smat.Count - 1
                        smat(ı) = Replace(smat(ı), description1, description2)
                    Next
                    Dim vetexx As Double = Replace(CDbl(smat(1)), description1, description2)
                    Dim vertexy As Double = Replace(CDbl(smat(3)) * -1, description1, description2)
                    Dim vertexz As Double = Replace(CDbl(smat(2)), description1, description2)
                    ToplamVN += 1
                    JVN += 1
                    vtler.Add(New Vector(vetexx, vertexy, vertexz))
                ' Each corner of a face gets an array of eight Integers: 0 vertex, 1 texture and 2
                ' normal index, all made local to the current part, 3 group, 4 smoothing value and
                ' 5 material slot; 6 and 7 are not set here.
                Case f
                    Dim Ftemp(), vd() As String
                    Dim ı As Integer
                    ' One entry per corner: a line with four corner fields gives indices 0 to 3.
                    ReDim solidobj.f(i)(smat.Count - 2)
                    For ı = 1 To smat.Count - 1 '1 to count
                        ' Corners are split on the slash: 5/2/7 gives vertex 5, texture 2 and
                        ' normal 7, and 5//7 leaves the texture field empty so slot 1 stays 0.
                        vd = Split(smat(ı), Chr(47))
                        ReDim solidobj.f(i)(ı - 1)(7)
                        ' Val reads the leading number and gives 0 for an empty field, which then
                        ' takes the relative branch below and points one past the last vertex
                        ' read.
                        Dim tempval As Double = Val(vd(0)) ' index
                        If tempval > 0 Then
                            ' Absolute indices are shifted past the vertices of earlier parts:
                            ' with 100 vertices already flushed, index 105 becomes 5 in this
                            ' part's pt array.
                            solidobj.f(i)(ı - 1)(0) = CInt(tempval) - NokBasHesaba 'vertex index
                        Else
                            ' Relative indices count back from ToplamNok, the number of v lines
                            ' read so far in the whole file, and are then made local the same
                            ' way. With 120 read and 100 used by earlier objects, -1 gives 20
                            ' and -3 gives 18.
                            solidobj.f(i)(ı - 1)(0) = CInt(ToplamNok + 1 + tempval) - NokBasHesaba
                        End If


                        If (vd.Count > 1) Then
                            If (Not vd(1) = My.Resources.Strings.EmptyString) Then
                                ' CInt throws on text that is not a number, unlike the Val used
                                ' for the vertex field. Texture and normal indices get the same
                                ' handling as vertices: a relative one counts back from the total
                                ' read so far, then the base is subtracted.
                                solidobj.f(i)(ı - 1)(1) = CInt(vd(1)) + If(CInt(vd(1)) < 0, ToplamVT + 1, 0) - VTBasHesaba 'vertex texture
                            End If
                            If ((vd.Count > 2)) Then
                                If (Not vd(2) = My.Resources.Strings.EmptyString) Then
                                    solidobj.f(i)(ı - 1)(2) = CInt(vd(2)) + If(CInt(vd(2)) < 0, ToplamVN + 1, 0) - VNBasHesaba 'vertex normal
                                End If
                            End If
                        End If
                        ' Slot 3 is the most recent group, j - 1; faces read before any group line
                        ' get -1.
                        solidobj.f(i)(ı - 1)(3) = j - 1

                        ' Slot 4 takes the running value kept by the s case.
                        solidobj.f(i)(ı - 1)(4) = mtlcounter

                        ' matsurfacesindex is the slot picked by the last material line. It
                        ' carries over into every following face until the next such line, and
                        ' across a flush as well, where the material moves with it to slot 1.
                        solidobj.f(i)(ı - 1)(5) = matsurfacesindex 'material surface index
                    Next
                    ' i and FaceCount both count the faces of the current part: i is the next free
                    ' row of f, and FaceCount sizes f at the flush.
                    i += 1
                    FaceCount += 1
                ' Each group line appends one entry to Groups; faces read after it refer to it
                ' through slot 3.
                Case Group
                    ' Only the first word after the keyword is kept, so a group name with spaces
                    ' is cut at the first space.
                    Dim groupname As String = Trim(smat(1))
                    ReDim Preserve solidobj.Groups(j)
                    solidobj.Groups(j).Name = groupname
                    solidobj.Groups(j).visible = True
                    j += 1
                ' When the value equals off the smoothing value goes back to 0; any other value is
                ' added to it rather than replacing it, so s 1 followed by s 2 leaves 3. A value
                ' that is neither off nor a number throws.
                Case s
                    If smat(1) = off Then
                        mtlcounter = 0
                    Else
                        mtlcounter += smat(1)
                    End If
                ' Flush point: the part collected since the last flush becomes an ObjeYeni of its
                ' own. It happens only once the file has produced at least one vertex; a flush
                ' with no faces since the last one leaves f and Groups empty.
                Case useingmtl
                    If ToplamNok > 0 Then
                        If Not solidobj Is Nothing Then
                            ' Reserves a display list; the returned name is not kept, only LastID
                            ' records it.
                            GetGlID()
                            ' Each array is sized to its count plus one because index 0 stays
                            ' empty.
                            ReDim Preserve solidobj.pt(JNok)
                            ReDim Preserve solidobj.vt(JVT)
                            ReDim Preserve solidobj.vn(JVN)
                            ReDim Preserve solidobj.f(FaceCount - 1)
                            ReDim Preserve solidobj.Groups(j - 1)
                            ' Without normals, vn is sized like pt so there is one empty slot per
                            ' vertex.
                            If JVN = 0 Then
                                ReDim Preserve solidobj.vn(JNok)
                            End If
                            ' Copies this part's entries out of the whole-file buffers, starting
                            ' after the entries of earlier parts.
                            For ı = 1 To JNok
                                ReDim Preserve solidobj.pt(ı)(3)
                                solidobj.pt(ı)(0) = ntler.Item(ı + NokBasHesaba).X
                                solidobj.pt(ı)(1) = ntler.Item(ı + NokBasHesaba).Y
                                solidobj.pt(ı)(2) = ntler.Item(ı + NokBasHesaba).Z
                            Next
                            For ı = 1 To JVT
                                ReDim Preserve solidobj.vt(ı)(1)
                                solidobj.vt(ı)(0) = ttler.Item(ı + VTBasHesaba).X
                                solidobj.vt(ı)(1) = ttler.Item(ı + VTBasHesaba).Y
                            Next
                            For ı = 1 To JVN
                                ReDim Preserve solidobj.vn(ı)(2)
                                solidobj.vn(ı)(0) = vtler.Item(ı + VNBasHesaba).X
                                solidobj.vn(ı)(1) = vtler.Item(ı + VNBasHesaba).Y
                                solidobj.vn(ı)(2) = vtler.Item(ı + VNBasHesaba).Z
                            Next

                            ' YeniObjeYap regenerates the object from the arrays as they stand
                            ' now; the slot 4 and group changes below are made to the same object
                            ' afterwards.
                            If JNok > 0 Then YeniObjeYap(solidobj, addDocument)
                            ' Without normals, slot 4 of each face's first corner is set to 0.
                            If JVN = 0 Then
                                For ı = 0 To solidobj.f.Count - 1
                                    solidobj.f(ı)(0)(4) = 0
                                Next ı

                            End If
                            ' No group lines in this part: one group per material slot is made,
                            ' named after the material, and every corner of a face gets the index
                            ' of the first group whose name matches the material of its first
                            ' corner, with slot 4 set to 0. Example: Materials {DefaultBlack,
                            ' wood} give groups DefaultBlack and wood, and a face on slot 1 joins
                            ' group 1.
                            If solidobj.Groups.Count = 0 Then
                                ReDim solidobj.Groups(solidobj.Materials.Count - 1)
                                For ıo = 0 To solidobj.Materials.Count - 1
                                    solidobj.Groups(ıo).Name = solidobj.Materials(ıo).Name
                                Next
                                For a As Integer = 0 To solidobj.f.Count - 1
                                    For k = 0 To solidobj.Groups.Count - 1
                                        If solidobj.Materials(solidobj.f(a)(0)(5)).Name = solidobj.Groups(k).Name Then
                                            For ı = 0 To solidobj.f(a).Count - 1
                                                solidobj.f(a)(ı)(3) = k
                                                solidobj.f(a)(ı)(4) = 0
                                            Next
                                            Exit For
                                        End If
                                    Next
                                Next
                            End If
                            ' The bases move past this part's entries so the next part's absolute
                            ' indices and copies start after them, and the per-part counters
                            ' restart at zero.
                            NokBasHesaba += JNok
                            VTBasHesaba += JVT
                            VNBasHesaba += JVN
                            JNok = 0
                            JVT = 0
                            JVN = 0
                            FaceCount = 0
                            j = 0
                            ' The next object starts, as the first, with DefaultBlack in slot 0.
                            ' The material picked last is still current for its faces, so it
                            ' comes along into slot 1.
                            Dim sonMalzeme As Surface = solidobj.Materials(matsurfacesindex)
                            solidobj = New ObjeYeni
                            solidobj.pt = New Double(0)() {}
                            solidobj.vt = New Double(0)() {}
                            solidobj.vn = New Double(0)() {}
                            solidobj.f = New Integer(1000000)()() {}
                            solidobj.Materials = New Surface() {DirectCast(Class1.SurfacesMats(My.Resources.Strings.DefaultBlack), Surface)}
                            If matsurfacesindex > 0 Then
                                solidobj.Materials = {solidobj.Materials(0), sonMalzeme}
                                matsurfacesindex = 1
                            End If
                            solidobj.Groups = New ObjGroupStr(0) {}
                            i = 0
                        End If
                    End If
                ' Selects a material for the faces that follow. A name not yet in SurfacesMats
                ' gets a white DiffuseShader with 30 in the position where MTL materials get Ns,
                ' added to the shared collection so later imports reuse it.
                Case useingmat
                    c = 0
                    Dim malname As String = Trim(smat(1))
                    If SMaterialCollections.Contains(Trim(smat(1))) = False Then
                        Dim newmat = New DiffuseShader(SurfaceType.Shinydiffusemat, malname, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 30, 0, 1, 1, Nothing, Nothing)
                        SMaterialCollections.Add(newmat, malname)
                    End If

                    ' The name is then looked up in this part's Materials; if found, that slot is
                    ' used, otherwise the material is appended. Example: with only DefaultBlack in
                    ' slot 0, wood is appended as slot 1 and later faces get 1 in slot 5.
                    Dim matvarmi As Boolean = False
                    For kı = 0 To solidobj.Materials.Count - 1
                        If solidobj.Materials(kı) Is Nothing Then Exit For
                        If solidobj.Materials(kı).Name = malname Then
                            matvarmi = True
                            matsurfacesindex = kı
                            Exit For
                        End If
                    Next
                    If matvarmi = False Then
                        Dim limatindx As Integer = solidobj.Materials.Count
                        ReDim Preserve solidobj.Materials(limatindx)
                        solidobj.Materials(limatindx) = DirectCast(SMaterialCollections(malname), Surface)
                        matsurfacesindex = limatindx
                    End If
                Case Else
            End Select
        Loop
        i = i + 1
        ' This is the same flush as at an o line, applied to the part still open at the
        ' end of the file.
        If Not solidobj Is Nothing And FaceCount > 0 Then
            GetGlID()
            ReDim Preserve solidobj.pt(JNok)
            ReDim Preserve solidobj.vt(JVT)
            ReDim Preserve solidobj.vn(JVN)
            ReDim Preserve solidobj.f(FaceCount - 1)
            ReDim Preserve solidobj.Groups(j - 1)
            If JVN = 0 Then
                ReDim Preserve solidobj.vn(JNok)
            End If
            For c = 1 To JNok

                ReDim Preserve solidobj.pt(c)(3)
                solidobj.pt(c)(0) = ntler.Item(c + NokBasHesaba).X
                solidobj.pt(c)(1) = ntler.Item(c + NokBasHesaba).Y
                solidobj.pt(c)(2) = ntler.Item(c + NokBasHesaba).Z
            Next
            For c = 1 To JVT
                ReDim Preserve solidobj.vt(c)(1)
                solidobj.vt(c)(0) = ttler.Item(c + VTBasHesaba).X
                solidobj.vt(c)(1) = ttler.Item(c + VTBasHesaba).Y
            Next
            For c = 1 To JVN
                ReDim Preserve solidobj.vn(c)(2)
                solidobj.vn(c)(0) = vtler.Item(c + VNBasHesaba).X
                solidobj.vn(c)(1) = vtler.Item(c + VNBasHesaba).Y
                solidobj.vn(c)(2) = vtler.Item(c + VNBasHesaba).Z
            Next

            If JNok > 0 Then YeniObjeYap(solidobj, addDocument)
            If JVN = 0 Then
                For c = 0 To solidobj.f.Count - 1
                    solidobj.f(c)(0)(4) = 0
                Next c

            End If

            If solidobj.Groups.Count = 0 Then
                ReDim solidobj.Groups(solidobj.Materials.Count - 1)
                For iı = 0 To solidobj.Materials.Count - 1
                    solidobj.Groups(iı).Name = solidobj.Materials(iı).Name
                Next
                For aı = 0 To solidobj.f.Count - 1
                    For k = 0 To solidobj.Groups.Count - 1
                        If solidobj.Materials(solidobj.f(aı)(0)(5)).Name = solidobj.Groups(k).Name Then
                            For a As Integer = 0 To solidobj.f(aı).Count - 1
                                solidobj.f(aı)(a)(3) = k
                                solidobj.f(aı)(a)(4) = 0
                            Next
                            Exit For
                        End If
                    Next
                Next
            End If

            NokBasHesaba += JNok
            VTBasHesaba += JVT
            VNBasHesaba += JVN
            JNok = 0
            JVT = 0
            JVN = 0
            FaceCount = 0
        Else
            ' When the last part has no faces, nothing is registered and Nothing is returned, even
            ' if earlier parts were registered at earlier flushes.
            ReDim solidobj.f(0)
            solidobj = Nothing
        End If
        ntler = Nothing
        ttler = Nothing
        vtler = Nothing
        fs.Close()
        sr.Close()
        ' ActiveDoc1 is used here even when addDocument is False, so a document must be active for
        ' every import.
        ActiveDoc1.Fillphong = True

        ' The returned object is the last part only; earlier parts went to YeniObjeYap at their
        ' flushes.
        Return solidobj
    End Function
    ''' <summary>
    ''' Registers an imported solid. It gives the solid OpenGL display lists and a GCHandle, moves
    ''' its points so the bounding-box centre sits at the origin, and writes an identity matrix
    ''' translated by Center. With addDocument, a Solid3d made from it goes into the layer; with
    ''' addDocument False, the solid gets a handle but no lists, layer or colour.
    ''' </summary>
    Public Shared Sub YeniObjeYap(ByVal solidobj As ObjeYeni, ByVal addDocument As Boolean)

        If addDocument Then
            Dim layeractive As Layers = Nothing
            Dim colorActive1 As New AciColor
            Dim Cizgitipii As CizgiTipi = Nothing
            Dim kalinlik1 As LineWeight = LineWeight.ByLayer
            ' With the document's bitbmp flag set, the solid display-list number becomes 0, though
            ' a list was still reserved; the wire list below is reserved either way.
            Dim Idreturn = GetGlID()
            If ActiveDoc1.bitbmp Then
                Idreturn = 0
            End If
            ' Fills the layer, colour, line type and weight from the active page; if the page has
            ' no layer collection they keep the values set just above.
            YeniNesneOzelikleriniAta(layeractive, colorActive1, Cizgitipii, kalinlik1)
            solidobj.ID = Idreturn
            solidobj.ID_wire = GetGlID()
            solidobj._Color = colorActive1
            solidobj._Layer = layeractive
            Dim handl As System.Runtime.InteropServices.GCHandle = New System.Runtime.InteropServices.GCHandle()
            ' Alloc makes a normal handle, which keeps the object from being collected until the
            ' handle is freed; the IntPtr from ToIntPtr is what code such as
            ' NesneCizgiTipiGuncelle turns back into the object with FromIntPtr.
            handl = System.Runtime.InteropServices.GCHandle.Alloc(solidobj)
            solidobj.Handle = System.Runtime.InteropServices.GCHandle.ToIntPtr(handl)
            ' Clearing the local does not free the handle; it stays allocated.
            handl = Nothing
        Else
            Dim handl As System.Runtime.InteropServices.GCHandle = New System.Runtime.InteropServices.GCHandle()
            handl = System.Runtime.InteropServices.GCHandle.Alloc(solidobj)
            solidobj.Handle = System.Runtime.InteropServices.GCHandle.ToIntPtr(handl)
            handl = Nothing
        End If

        solidobj.Type = EntityType.Solid
        ' Entry 1 of the document's LineTypes is used for every imported solid, whatever line type
        ' the active page holds.
        solidobj.MyLineType = ActiveDoc1.LineTypes(1)
        ' Sixteen Singles for a 4 x 4 matrix, filled below in the column-major layout that OpenGL
        ' matrix calls use, with the translation in elements 12 to 14.
        solidobj.matrix = New Single(15) {}
        solidobj.BBoxupdate()

        ' BBox1 plus half of BBoxGen is the box centre. Example: BBox1 (0,0,0) and BBoxGen
        ' (10,4,2) give (5,2,1), and a point at (10,4,2) becomes (5,2,1).
        Dim centerx As Vector = solidobj.BBox1 + (solidobj.BBoxGen / 2)
        Dim j1 As Integer = solidobj.pt.Count - 1
        ' Starts at 1 because pt(0) is the empty placeholder.
        For i1 As Integer = 1 To j1
            solidobj.pt(i1)(0) -= centerx.X
            solidobj.pt(i1)(1) -= centerx.Y
            solidobj.pt(i1)(2) -= centerx.Z
        Next i1
        ' The translation adds the centre back: local (5,2,1) plus centre (5,2,1) gives the
        ' original (10,4,2).
        solidobj.Center = centerx
        With solidobj
            .matrix(0) = 1
            .matrix(1) = 0
            .matrix(2) = 0
            .matrix(3) = 0
            .matrix(4) = 0
            .matrix(5) = 1
            .matrix(6) = 0
            .matrix(7) = 0
            .matrix(8) = 0
            .matrix(9) = 0
            .matrix(10) = 1
            .matrix(11) = 0
            .matrix(12) = solidobj.Center.X
            .matrix(13) = solidobj.Center.Y
            .matrix(14) = solidobj.Center.Z
            .matrix(15) = 1
        End With
        ' regen rebuilds from the moved points, and the bounding box is taken again, now around
        ' the origin.
        solidobj.regen()
        solidobj.BBoxupdate()

        ' With addDocument False the ID was not set here, so the name ends in whatever ID already
        ' holds.
        solidobj.Name = My.Resources.Strings.Solid & solidobj.ID
        If addDocument Then solidobj = New Solid3d(solidobj)
        solidobj = Nothing

    End Sub
    ''' <summary>
    ''' Reads the active layer, colour, line type and line weight of the active page into the four
    ''' ByRef arguments. The layer is looked up by the name of ActiveLayerIndex, so that name must
    ''' be a key of LayerCollection. When the page has no layer collection, the arguments are left
    ''' untouched.
    ''' </summary>
    Private Shared Sub YeniNesneOzelikleriniAta(ByRef Layer1 As Layers, ByRef Color1 As AciColor, ByRef cizgitipii As CizgiTipi, ByRef Widht1 As LineWeight)
        If Not ActiveDoc1.activePage.LayerCollection Is Nothing Then
            Layer1 = ActiveDoc1.activePage.LayerCollection.Item(ActiveDoc1.activePage.ActiveLayerIndex.Name)
            Color1 = ActiveDoc1.activePage.ActiveColorIndex
            cizgitipii = ActiveDoc1.activePage.ActiveLineType
            Widht1 = ActiveDoc1.activePage.ActiveLineWeight
        End If
    End Sub
    ''' <summary>
    ''' Registers the built-in materials and textures once, and material entries for installed
    ''' images on every call. The whole built-in block is skipped when SurfacesMats already holds
    ''' DefaultBlack, so a second call adds only images not yet registered.
    ''' </summary>
    Public Shared Sub MateryalEkle()
        If Not SurfacesMats.Contains(DefaultBlack) Then
            Dim shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, DefaultBlack, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(DefaultBlack) Then SurfacesMats.Add(shinvar, DefaultBlack)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Emr, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(Emr) Then SurfacesMats.Add(shinvar, Emr)
            shinvar = Nothing
            ' Brass and Steel share the numeric arguments 35, 0.88, 1 and 1.5; Steel differs only
            ' by Roughness 0.2.
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, BrassMRT, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 35, 0.88, 1, 1.5, Nothing, Nothing)
            If Not SurfacesMats.Contains(BrassMRT) Then SurfacesMats.Add(shinvar, BrassMRT)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Steel, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 35, 0.88, 1, 1.5, Nothing, Nothing)
            shinvar.Roughness = 0.2
            If Not SurfacesMats.Contains(Steel) Then SurfacesMats.Add(shinvar, Steel)
            shinvar = Nothing
            'Mirror malzemesi
            shinvar = New DiffuseShader(SurfaceType.Mirror, Mirror1, New Color3d(0, 0, 0), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 0, 1, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(Mirror1) Then SurfacesMats.Add(shinvar, Mirror1)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Redcol, New Color3d(1, 0.1, 0.1), New Color3d(1, 0.1, 0.1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)

            If Not SurfacesMats.Contains(Redcol) Then SurfacesMats.Add(shinvar, Redcol)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Greencol, New Color3d(0.1, 1, 0.1), New Color3d(0.1, 1, 0.1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(Greencol) Then SurfacesMats.Add(shinvar, Greencol)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Bluecol, New Color3d(0.1, 0.1, 1), New Color3d(0.1, 0.1, 1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(Bluecol) Then SurfacesMats.Add(shinvar, Bluecol)
            shinvar = Nothing
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, YellowCol, New Color3d(1, 1, 0.1), New Color3d(1, 1, 0.1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(YellowCol) Then SurfacesMats.Add(shinvar, YellowCol)
            shinvar = Nothing
            'Glass malzemesi
            Dim glassvar = New GlassShader(SurfaceType.Glass, GlassMat1, New Color3d(1, 1, 1), New Color3d(1, 1, 1), 128, 0.2, 0, 1.5, Nothing)
            ' The two glass materials share the same arguments; GlassBiLine differs only by
            ' Roughness 0.4.
            If Not SurfacesMats.Contains(GlassMat1) Then SurfacesMats.Add(glassvar, GlassMat1)
            shinvar = Nothing
            glassvar = New GlassShader(SurfaceType.Glass, GlassBiLine, New Color3d(1, 1, 1), New Color3d(1, 1, 1), 128, 0.2, 0, 1.5, Nothing)
            glassvar.Roughness = 0.4
            If Not SurfacesMats.Contains(GlassBiLine) Then SurfacesMats.Add(glassvar, GlassBiLine)
            shinvar = Nothing
            'Plastik malzemeler
            shinvar = New DiffuseShader(SurfaceType.Plastic, Strawberry, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 109, 0.05, 1, 1.46, Nothing, Nothing)
            shinvar.Roughness = 0.38
            shinvar.Freshnel = True
            If Not SurfacesMats.Contains(Strawberry) Then SurfacesMats.Add(shinvar, Strawberry)
            shinvar = Nothing
            'Metal malzemeler
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, YellowGold, New Color3d(0.859948, 0.841801, 0.185443), New Color3d(0.859948, 0.841801, 0.185443), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(YellowGold) Then SurfacesMats.Add(shinvar, YellowGold)
            shinvar = Nothing

            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, GoldOkside, New Color3d(0.83828, 0.0722165, 0.0187428), New Color3d(0.83828, 0.0722165, 0.0187428), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(GoldOkside) Then SurfacesMats.Add(shinvar, GoldOkside)
            shinvar = Nothing

            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, SteelGreen, New Color3d(0.143054, 0.711083, 0.147195), New Color3d(0.143054, 0.711083, 0.147195), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(SteelGreen) Then SurfacesMats.Add(shinvar, SteelGreen)
            shinvar = Nothing

            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, SteelBlue, New Color3d(0.0678124, 0.329362, 0.762696), New Color3d(0.0678124, 0.329362, 0.762696), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(SteelBlue) Then SurfacesMats.Add(shinvar, SteelBlue)
            shinvar = Nothing
            ' Wall uses the procedural shader type rather than DiffuseShader.
            Dim procedurevar = New ProseduralShader(SurfaceType.Prosedural, Wall, New Color3d(0.0678124, 0.329362, 0.762696), New Color3d(1, 1, 1), New Color3d(1, 1, 1), 0, 0, 1, 1, Nothing, Nothing)
            If Not SurfacesMats.Contains(Wall) Then SurfacesMats.Add(procedurevar, Wall)
            procedurevar = Nothing
            Dim texture1 As Texture
            ' The DefaultBlack texture is loaded from DefaultTextureFile once and used by the Vase
            ' material below.
            If Not SurfacesTextures.Contains(My.Resources.Strings.DefaultBlack) Then
                texture1 = New Texture(DefaultTextureFile, My.Resources.Strings.DefaultBlack, False, 1, False)
                SurfacesTextures.Add(texture1, My.Resources.Strings.DefaultBlack)
            End If
            shinvar = New DiffuseShader(SurfaceType.Shinydiffusemat, Vase, New Color3d(1, 1, 0.1), New Color3d(1, 1, 0.1), New Color3d(1, 1, 1), 0, 0, 1, 1, SurfacesTextures(My.Resources.Strings.DefaultBlack), Nothing)
            If Not SurfacesMats.Contains(Vase) Then SurfacesMats.Add(shinvar, Vase)
            shinvar = Nothing
            ' The sphere model is imported with addDocument False, so it gets a GCHandle but no
            ' display lists and is kept in SphereObj instead of going into a layer; the import
            ' needs ActiveDoc1 and the SurfacesMats entry ReadObjFile looks up.
            If System.IO.File.Exists(SphereObjectFile) Then SphereObj = ReadObjFile(SphereObjectFile, 7, False)
            System.IO.File.Exists(SphereObjectFile)
        End If
        ' Runs on every call: each installed image not yet in SurfacesTextures gets a texture
        ' under its image name and a material named MatDrawing followed by that name.
        For Each em1 As Object In InstalledImages
            Dim em2 As InstalledImageStructure = CType(em1, InstalledImageStructure)
            If Not SurfacesTextures.Contains(em2.imageName) Then
                Dim texture2 As New Texture(em2.image, em2.imageName, False, em2.ID, 1)
                SurfacesTextures.Add(texture2, em2.imageName)
                Dim shinvar1 = New DiffuseShader(SurfaceType.Shinydiffusemat, MatDrawing + em2.imageName, New Color3d(1, 1, 0.1), New Color3d(1, 1, 0.1), New Color3d(1, 1, 1), 0, 0, 1, 1, SurfacesTextures(em2.imageName), Nothing)
                SurfacesMats.Add(shinvar1, MatDrawing + em2.imageName)
                shinvar1 = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Adds five emissive light materials. There is no Contains check, so a second call throws when
    ''' Collection.Add meets a key already present.
    ''' </summary>
    Public Shared Sub LightMatEkle()
        Dim shinvarlight = New DiffuseShader(SurfaceType.Shinydiffusemat, LightWhu, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(0, 0, 0), 20, 0, 1, 1, Nothing, Nothing)

        SurfacesMats.Add(shinvarlight, LightWhu)
        shinvarlight.Emissive = -1
        shinvarlight = Nothing
        shinvarlight = New DiffuseShader(SurfaceType.Shinydiffusemat, LightRed, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(0, 0, 0), 20, 0, 1, 1, Nothing, Nothing)

        SurfacesMats.Add(shinvarlight, LightRed)
        shinvarlight.Emissive = -1
        shinvarlight = Nothing
        shinvarlight = New DiffuseShader(SurfaceType.Shinydiffusemat, LightGreen, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(0, 0, 0), 20, 0, 1, 1, Nothing, Nothing)
        SurfacesMats.Add(shinvarlight, LightGreen)
        shinvarlight.Emissive = -1

        shinvarlight = Nothing
        shinvarlight = New DiffuseShader(SurfaceType.Shinydiffusemat, LightBlue, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(0, 0, 0), 20, 0, 1, 1, Nothing, Nothing)
        SurfacesMats.Add(shinvarlight, LightBlue)
        shinvarlight.Emissive = -1

        shinvarlight = Nothing
        shinvarlight = New DiffuseShader(SurfaceType.Shinydiffusemat, LightCyan, New Color3d(1, 1, 1), New Color3d(1, 1, 1), New Color3d(0, 0, 0), 20, 0, 1, 1, Nothing, Nothing)

        SurfacesMats.Add(shinvarlight, LightCyan)
        shinvarlight.Emissive = -1

        shinvarlight = Nothing

    End Sub
    ''' <summary>
    ''' Refills geciciPanelCollection with the tab's controls whose type is exactly CustomPanel, in
    ''' the order of the tab's Controls collection; a subclass of CustomPanel does not match. An
    ''' exception leaves the list with whatever was added before it.
    ''' </summary>
    Public Shared Sub getPanelCollection(ActiveTab1 As TabPage)
        Try
            geciciPanelCollection.Clear()

            For Each eleman11 As Control In ActiveTab1.Controls
                If eleman11.GetType = GetType(CustomPanel) Then
                    Dim panl1 As CustomPanel = DirectCast(eleman11, CustomPanel)
                    geciciPanelCollection.Add(eleman11)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the CustomPanel strip of a tab page. A panel's settings are a ';'-separated string
    ''' from its ReferansForm's panelTag, or its own Tag without one: display flag, layout name,
    ''' row, production. Only panels with display 1 and row 1 are shown. Shown panels are reset to
    ''' their default width; if their total is wider than the main form, panels are narrowed from
    ''' the last one back to the widest caption width and their tool strips hidden. Finally panels
    ''' are placed left to right from x = 0.
    ''' </summary>
    Public Shared Sub panellerResize(Tab1 As TabPage)
        Dim PanelwidthMax As Integer = 0
        ' Nothing is done before DegerAta has set the main form, since its width is the limit.
        If Not ActiveMainform1 Is Nothing Then
            getPanelCollection(Tab1)
            Dim FontFamily1 As New FontFamily(ModellingFont)
            Dim GlobalModellingFont As Font = New Font(FontFamily1, 8, FontStyle.Regular)
            'locations update
            Tab1.SuspendLayout()
            Try
                Dim PanelLeftDefault As Integer = 0
                'ilk önce data sahibi olanları belirle

                For Each elem As Control In Tab1.Controls
                    If elem.GetType = GetType(CustomPanel) Then
                        Dim panel1 As CustomPanel = CType(elem, CustomPanel)
                        Dim PanRef As String = Emptstr
                        If panel1.ReferansForm Is Nothing Then
                            PanRef = panel1.Tag.ToString
                        Else
                            PanRef = panel1.ReferansForm.panelTag().ToString
                        End If

                        ' Fields are converted to Integer implicitly, so a setting string with
                        ' fewer than four fields or non-numeric values throws, and the Catch below
                        ' then skips the rest of the layout.
                        Dim DimPanAr = PanRef.Split(";"c)
                        Dim PanelDisplay As Integer = DimPanAr(0)
                        Dim PanelLayOut As String = DimPanAr(1)
                        Dim PanelLayoutRow As Integer = DimPanAr(2)
                        Dim produktion As Integer = DimPanAr(3)

                        ' This first pass only sets visibility; sizes are handled in the next loop
                        ' over geciciPanelCollection.
                        panel1.Visible = False
                        If PanelDisplay = 1 And PanelLayoutRow = 1 Then
                            panel1.Visible = True
                        End If
                    End If
                Next

                If geciciPanelCollection.Count = 0 Then Exit Sub
                For Each Panell As CustomPanel In geciciPanelCollection
                    Panell.Width = Panell.PanelDefaultWidth
                    Dim PanRef As String = Emptstr
                    If Panell.ReferansForm Is Nothing Then
                        PanRef = Panell.Tag
                    Else
                        PanRef = Panell.ReferansForm.panelTag()
                    End If
                    Dim DimPanAr = PanRef.Split(";"c)
                    Dim PanelDisplay As Integer = DimPanAr(0)
                    Dim PanelLayOut As String = DimPanAr(1)
                    Dim PanelLayoutRow As Integer = DimPanAr(2)
                    Dim produktion As Integer = DimPanAr(3)
                    Panell.Visible = False
                    If PanelDisplay = 1 And PanelLayoutRow = 1 Then
                        Panell.Visible = True
                        ' Only shown panels count toward the total width compared with the form
                        ' below.
                        PanelwidthMax += Panell.Width
                        ' The first ToolStrip inside a shown panel is made visible again, undoing
                        ' any hiding from an earlier narrow layout.
                        For Each elem As Control In Panell.Controls
                            If elem.GetType Is GetType(ToolStrip) Then
                                elem.Visible = True
                                Exit For
                            End If
                        Next
                    End If
                Next

                If PanelwidthMax > ActiveMainform1.Width Then
                    Dim ij As Integer = geciciPanelCollection.Count() - 1
                    Dim PanelWidth As Integer = 0
                    For ı = ij To 0 Step -1
                        ' Caption width: field 1 of the Tag split by AraCaracterWrite, measured in
                        ' the modelling font, plus 1 pixel; the widest over all panels, shown or
                        ' not, becomes the collapsed width.
                        Dim ComonTextSize1 As Integer = TextRenderer.MeasureText(CType(CType(geciciPanelCollection(ı), CustomPanel).Tag.Split(AraCaracterWrite), String())(1), GlobalModellingFont).Width + 1
                        If ComonTextSize1 > PanelWidth Then
                            PanelWidth = ComonTextSize1
                        End If
                    Next
                    Dim SumAdding As Integer = PanelwidthMax
                    Dim iterator As Integer = 0
                    ' Each pass walks from the last panel toward the first, narrowing panels to
                    ' PanelWidth and hiding their tool strips, and ends at the first panel whose
                    ' narrowing brings the total plus 5 under the form width. Example: form 1000
                    ' wide, three shown panels of 400 (total 1200), caption width 60: the last
                    ' panel gives 1200 - 400 + 60 + 5 = 865 < 1000, so it narrows to 60 and the
                    ' total becomes 860.
                    Do Until SumAdding < ActiveMainform1.Width
                        iterator += 1
                        ' At most ij + 3 passes, so the loop ends even when narrowing every panel
                        ' is still not enough.
                        If iterator > ij + 3 Then Exit Do
                        For ı = ij To 0 Step -1
                            Dim PanelL As CustomPanel = DirectCast(geciciPanelCollection(ı), CustomPanel)
                            If SumAdding - PanelL.Width + PanelWidth + 5 < ActiveMainform1.Width Then
                                SumAdding = SumAdding - PanelL.Width + PanelWidth
                                PanelL.Width = PanelWidth
                                For Each elem As Control In PanelL.Controls
                                    If elem.GetType Is GetType(ToolStrip) Then
                                        elem.Visible = False
                                        Exit For
                                    End If
                                Next
                                Exit For
                            Else
                                SumAdding = SumAdding - PanelL.Width + PanelWidth
                                PanelL.Width = PanelWidth
                                For Each elem As Control In PanelL.Controls
                                    If elem.GetType Is GetType(ToolStrip) Then
                                        elem.Visible = False
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    Loop
                End If
                'Now update left
                PanelLeftDefault = 0

                ' Panels are placed in collection order; hidden ones get a Left too but do not
                ' advance the position.
                For Each Panell As CustomPanel In geciciPanelCollection
                    Panell.Top = 0
                    Panell.Left = PanelLeftDefault

                    Dim PanRef As String = Emptstr
                    If Panell.ReferansForm Is Nothing Then
                        PanRef = Panell.Tag
                    Else
                        PanRef = Panell.ReferansForm.panelTag()
                    End If
                    Dim DimPanAr = PanRef.Split(";"c)
                    Dim PanelDisplay As Integer = DimPanAr(0)
                    Dim PanelLayOut As String = DimPanAr(1)
                    Dim PanelLayoutRow As Integer = DimPanAr(2)
                    Dim produktion As Integer = DimPanAr(3)
                    If PanelDisplay = 1 And PanelLayoutRow = 1 Then
                        ' Each shown panel moves the next one right by its width plus 2 pixels:
                        ' widths 200 and 150 put panels at 0, 202 and 354.
                        PanelLeftDefault += Panell.Width + 2
                    End If

                Next

            Catch Ex As Exception

            End Try

            Tab1.ResumeLayout()
            GlobalModellingFont = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Re-orders the panels on the selected tab from left to right by their current Left and lays
    ''' them out again. geciciPanelCollection must describe that tab, as left by the last
    ''' panellerResize or getPanelCollection.
    ''' </summary>
    Public Shared Sub panelLocationUpdate()
        If ActiveMainform1.MainTabControl.SelectedTab Is Nothing Then Exit Sub

        Dim PanelSortedNameToLeft As New Collection
        Dim PanellerCount As Integer = geciciPanelCollection.Count
        ' Selection sort: each pass takes the panel with the smallest Left whose Tag name, field
        ' 1, is not yet in the sorted collection. A second panel with the same Tag name, or one
        ' whose Left is 1000000 or more, is never picked, so the Controls.Clear below removes it
        ' from the tab.
        For panl = 1 To PanellerCount
            Dim PanalMinValue As Integer = 1000000
            Dim PanelOn As CustomPanel = Nothing
            For Each PanelLeft As CustomPanel In geciciPanelCollection
                Dim PanelName As String = PanelLeft.Tag.ToString.Split(";"c)(1)
                If PanelLeft.Left < PanalMinValue Then
                    If Not PanelSortedNameToLeft.Contains(PanelName) Then
                        PanalMinValue = PanelLeft.Left
                        PanelOn = PanelLeft
                    End If
                End If
            Next
            If Not PanelOn Is Nothing Then
                Dim PanelName As String = PanelOn.Tag.ToString.Split(";"c)(1)
                PanelSortedNameToLeft.Add(PanelOn, PanelName)
            End If
        Next

        ActiveMainform1.MainTabControl.SelectedTab.SuspendLayout()
        ' Clearing and re-adding makes the Controls order match left to right, which
        ' getPanelCollection, and through it panellerResize, follows when placing panels.
        ActiveMainform1.MainTabControl.SelectedTab.Controls.Clear()
        For Each PanelLeft As CustomPanel In PanelSortedNameToLeft
            Dim ObjectPan As Object = PanelLeft.Tag
            ActiveMainform1.MainTabControl.SelectedTab.Controls.Add(PanelLeft)
        Next
        PanelSortedNameToLeft = Nothing

        ' panellerResize refills geciciPanelCollection from the new order and recomputes widths
        ' and positions.
        panellerResize(ActiveMainform1.MainTabControl.SelectedTab)
        ActiveMainform1.MainTabControl.SelectedTab.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Saves each tab's panel layout with SaveSetting under application AndSystem and section
    ''' ModBarli, one key per tab page name, plus the main tab control's width under Tag_ziplama.
    ''' Any exception stops saving without a message, so some tabs may already be written and others
    ''' not.
    ''' </summary>
    Public Shared Sub PanellerSave()
        Try
            Dim panelwidthWindow As Integer
            Dim panelHeight As Integer
            For Each TabEl As TabPage In ActiveMainform1.MainTabControl.TabPages
                Dim registerString As String = My.Resources.Strings.EmptyString
                For Each eleman11 As Control In TabEl.Controls
                    Dim el1Tag = eleman11.Tag
                    If eleman11.GetType = GetType(CustomPanel) Then
                        Dim panl1 As CustomPanel = DirectCast(eleman11, CustomPanel)
                        Dim nextel1 As Integer = 0
                        Dim Content As String = My.Resources.Strings.EmptyString
                        ' The two sizes come from the panel's ReferansForm; a panel without one
                        ' reuses the values of the panel handled before it, or 0 for the first.
                        If Not panl1.ReferansForm Is Nothing Then
                            panelwidthWindow = CInt(panl1.ReferansForm.panelHeight())
                            panelHeight = CInt(panl1.ReferansForm.panelwidthWindow())

                            nextel1 = panl1.ReferansForm.panelTag().ToString.Split(";"c).Count
                            Content = panl1.ReferansForm.panelTag().ToString
                        Else
                            nextel1 = panl1.Tag.ToString.Split(";"c).Count
                            Content = panl1.Tag.ToString
                        End If

                        ' Setting strings with at least two ';' fields are written as display,
                        ' name, row, production and the two sizes, separated by AraCaracterWrite
                        ' and ended by Rai; this needs four fields, and with two or three the
                        ' indexing throws and the Catch ends the save. Other panels are written
                        ' between the tag_PanelIsnumberRef, Tag_content and tag_panelend markers.
                        If nextel1 > 1 Then
                            Dim DimPanAr = Content.Split(";"c)
                            Dim PanelDisplay As Integer = CInt(DimPanAr(0))
                            Dim PanelLayOut As String = DimPanAr(1)
                            Dim PanelLayoutRow As Integer = CInt(DimPanAr(2))
                            Dim produktion As Integer = CInt(DimPanAr(3))
                            registerString = registerString & CType(PanelDisplay, String) & AraCaracterWrite & panl1.Name & AraCaracterWrite & CType(PanelLayoutRow, String) & AraCaracterWrite & CType(produktion, String) & AraCaracterWrite & CType(panelwidthWindow, String) & AraCaracterWrite & CType(panelHeight, String) & Rai
                        Else
                            registerString = registerString & tag_PanelIsnumberRef & panl1.Name & Tag_content & CType(panelwidthWindow, String) & AraCaracterWrite & CType(panelHeight, String) & tag_panelend
                        End If
                    End If
                Next
                SaveSetting(AndSystem, ModBarli, TabEl.Name, registerString)
            Next
            SaveSetting(AndSystem, ModBarli, Tag_ziplama, CStr(ActiveMainform1.MainTabControl.Width))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' True when ControlPt lies inside both segments' axis-aligned bounding boxes, each widened by
    ''' 0.00001. For a point on both infinite lines this tells whether it lies on both segments. A
    ''' horizontal segment has a zero-height box, so the point's Y must be within 0.00001 of it.
    ''' </summary>
    Public Shared Function IntersectionBoundControl(ByVal p1 As Vector, ByVal p2 As Vector, ByVal OtherP1 As Vector, ByVal OtherP2 As Vector, ByVal ControlPt As Vector) As Boolean
        Dim MinX As Double = Math.Min(p1.X, p2.X)
        Dim MaxX As Double = Math.Max(p1.X, p2.X)
        Dim MaxY As Double = Math.Max(p1.Y, p2.Y)
        Dim MinY As Double = Math.Min(p1.Y, p2.Y)
        Dim Tolerans As Double = 0.00001
        Dim IlkKutuda As Boolean = False
        If ControlPt.X >= MinX - Tolerans AndAlso ControlPt.X <= MaxX + Tolerans AndAlso ControlPt.Y <= MaxY + Tolerans AndAlso ControlPt.Y >= MinY - Tolerans Then
            IlkKutuda = True
        End If
        If Not IlkKutuda Then
            Return False
        Else
            Dim OtherMinX As Double = Math.Min(OtherP1.X, OtherP2.X)
            Dim OtherMaxX As Double = Math.Max(OtherP1.X, OtherP2.X)
            Dim OtherMaxY As Double = Math.Max(OtherP1.Y, OtherP2.Y)
            Dim OtherMinY As Double = Math.Min(OtherP1.Y, OtherP2.Y)
            If ControlPt.X >= OtherMinX - Tolerans AndAlso ControlPt.X <= OtherMaxX + Tolerans AndAlso ControlPt.Y <= OtherMaxY + Tolerans AndAlso ControlPt.Y >= OtherMinY - Tolerans Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Intersects the infinite lines P1P2 and Q1Q2 in the XY plane by solving P1 + S(P2 - P1) = Q1
    ''' + t1(Q2 - Q1) with Cramer's rule. Out is the point on the infinite lines, and PointOnLine
    ''' tells whether it lies on both segments, with S and t1 between 0 and 1. Example: P
    ''' (0,0)-(2,2) and Q (0,2)-(2,0) give t 8, S 0.5, t1 0.5, so Out (1,1) and PointOnLine True.
    ''' </summary>
    Public Shared Function intersection_line_line_no_bbox(ByVal P1 As Vector, ByVal P2 As Vector, ByVal Q1 As Vector, ByVal Q2 As Vector, ByRef Out As Vector, ByRef PointOnLine As Boolean) As Boolean
        Dim A1 As Double = P2.X - P1.X
        Dim B1 As Double = P2.Y - P1.Y
        Dim A2 As Double = Q1.X - P1.X
        Dim B2 As Double = Q1.Y - P1.Y
        Dim A3 As Double = Q2.X - Q1.X
        Dim B3 As Double = Q2.Y - Q1.Y

        Dim t As Double
        t = A3 * B1 - A1 * B3
        ' t is the cross product of the two directions and is 0 only for parallel or collinear
        ' lines; then False is returned and Out and PointOnLine keep their previous values. The
        ' test is exact, so nearly parallel lines give a point very far away.
        If t = 0 Then
            Return False
        Else
            Dim S As Double = (A3 * B2 - A2 * B3) / t
            Dim t1 As Double = (A1 * B2 - A2 * B1) / t
            PointOnLine = (S >= 0) AndAlso (S <= 1) AndAlso (t1 >= 0) AndAlso (t1 <= 1)
            ' Out's Z is always 0.
            Out = New Vector(P1.X + (P2.X - P1.X) * S, P1.Y + (P2.Y - P1.Y) * S, 0)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Even-odd point-in-polygon test in XY. Each edge whose X range contains pnt.X flips the
    ''' result when the edge passes above the point, so an odd count means inside. Fewer than three
    ''' vertices, or a point within 1e-12 of a vertex, gives False. Example: square
    ''' (0,0),(2,0),(2,2),(0,2) and point (1,1): only the top edge passes above, so the result is
    ''' True.
    ''' </summary>
    Public Shared Function TestPtinPolygon(ByVal poly() As Vector, ByVal pnt As Vector) As Boolean
        Dim i As Integer
        Dim b As Boolean
        Dim MinVec As Vector
        Dim MaxVec As Vector
        b = False
        If poly.Length < 3 Then
            TestPtinPolygon = b
            Exit Function
        End If
        ' Starting with the last vertex as the previous one makes the closing edge from last to
        ' first part of the loop.
        Dim prevVec As Vector = poly(poly.Length - 1)
        For i = 0 To poly.Length - 1
            Dim currvec As Vector = poly(i)
            If (pnt - currvec).Lenght < 0.000000000001 Then
                Return False
            End If
            ' MinVec is the edge end with the smaller X; when both X are equal it is currvec.
            If currvec.X > prevVec.X Then
                MinVec = prevVec
                MaxVec = currvec
            Else
                MinVec = currvec
                MaxVec = prevVec
            End If
            ' True when pnt.X lies in (MinVec.X, MaxVec.X], open at the smaller X and closed at
            ' the larger, so a vertex shared by two edges is counted once and vertical edges never
            ' pass.
            If (currvec.X < pnt.X) = (pnt.X <= prevVec.X) Then
                ' Compares pnt with the edge line by cross-multiplying rather than dividing; since
                ' MaxVec.X - MinVec.X is positive here, the comparison holds exactly when the edge
                ' at pnt.X lies above pnt.Y.
                If (pnt.Y - MinVec.Y) * (MaxVec.X - MinVec.X) < (MaxVec.Y - MinVec.Y) * (pnt.X - MinVec.X) Then
                    b = Not b
                End If
            End If
            prevVec = currvec
        Next i
        Return b
    End Function

    ''' <summary>
    ''' Same crossing test as TestPtinPolygon without the check for a point on a vertex. The loop
    ''' starts at index 1 with the last vertex as the previous one, so the edges tested are last to
    ''' 1, 1 to 2, and so on, and poly(0) takes no part.
    ''' </summary>
    Public Shared Function TestPtinVertexPolygon(ByVal poly() As Vector, ByVal pnt As Vector) As Boolean
        Dim i As Integer
        Dim b As Boolean
        Dim MinVec As Vector
        Dim MaxVec As Vector
        b = False
        If poly.Length < 3 Then
            TestPtinVertexPolygon = b
            Exit Function
        End If
        Dim prevVec As Vector = poly(poly.Length - 1)
        For i = 1 To poly.Length - 1
            Dim currvec As Vector = poly(i)
            If currvec.X > prevVec.X Then
                MinVec = prevVec
                MaxVec = currvec
            Else
                MinVec = currvec
                MaxVec = prevVec
            End If
            If (currvec.X < pnt.X) = (pnt.X <= prevVec.X) Then
                If (pnt.Y - MinVec.Y) * (MaxVec.X - MinVec.X) < (MaxVec.Y - MinVec.Y) * (pnt.X - MinVec.X) Then
                    b = Not b
                End If
            End If
            prevVec = currvec
        Next i
        Return b
    End Function

    ''' <summary>
    ''' Ray-triangle test from the edge vectors, using a determinant and two barycentric weights u
    ''' and v. A det below 1e-9 returns False, which rejects rays parallel to the triangle and also
    ''' a negative det, the opposite winding as seen along the ray. No distance along the ray is
    ''' computed, so a triangle behind rayOrig also counts.
    ''' </summary>
    Public Shared Function TestinTriangle(rayOrig As Vector, rayDir As Vector, V0 As Vector, V1 As Vector, V2 As Vector) As Boolean
        Dim E1 As Vector = V1 - V0
        Dim E2 As Vector = V2 - V0
        Dim P As Vector = rayDir.crossProduct(rayDir, E2)
        Dim det As Double = E1.dot_product(E1, P)
        Dim inv_det As Double
        If (det < 0.000000001) Then
            Return False
        Else
            inv_det = 1 / det
        End If
        Dim T As Vector = rayOrig - V0
        Dim u As Double = T.dot_product(T, P) * inv_det
        ' u and v are the weights of the hit point along the two edges; the point is inside when
        ' both are at least 0 and their sum at most 1. Example: u 0.2 and v 0.2 (sum 0.4) pass, u
        ' 0.7 and v 0.5 (sum 1.2) fail.
        If (u < 0 Or u > 1) Then
            Return False
        End If
        Dim Q As Vector = T.crossProduct(T, E1)
        Dim v As Double = rayDir.dot_product(rayDir, Q) * inv_det
        If (v < 0 Or (u + v) > 1) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Signed polygon area from the sum of (x[i+1] + x[i]) * (y[i+1] - y[i]) / 2, wrapping the last
    ''' point to the first. The sign gives the winding: counter-clockwise with Y up is positive.
    ''' Example: (0,0),(1,0),(1,1),(0,1) give 0 + 2 + 0 + 0 = 2, halved to 1. An empty array gives
    ''' 0.
    ''' </summary>
    Public Shared Function GetAreaCalcAreaNowell(ByVal ptler() As Vector) As Double
        Dim area As Double = 0
        Dim nextindex As Integer = 0
        For ı = 0 To ptler.Count - 1
            nextindex = ı + 1
            If ı = ptler.Count - 1 Then nextindex = 0
            area = area + (ptler(nextindex).X + ptler(ı).X) * (ptler(nextindex).Y - ptler(ı).Y)
        Next
        area = area / 2
        Return area
    End Function

    ''' <summary>
    ''' Same sum for PointF input; in screen coordinates, where Y grows downward, an order that
    ''' looks clockwise gives a positive area.
    ''' </summary>
    Public Shared Function GetAreaCalcAreaNowell(ByVal ptler() As System.Drawing.PointF) As Double
        Dim area As Double = 0
        Dim nextindex As Integer = 0
        For ı = 0 To ptler.Count - 1
            nextindex = ı + 1
            If ı = ptler.Count - 1 Then nextindex = 0
            area = area + (ptler(nextindex).X + ptler(ı).X) * (ptler(nextindex).Y - ptler(ı).Y)
        Next
        area = area / 2
        Return area
    End Function

#Region "Hatch"


    ''' <summary>
    ''' Loads the hatch patterns from the ISO resource into HatchPatternsCollection, replacing its
    ''' contents. A line starting with EF opens a pattern, named by the text before the first comma
    ''' minus its first character; each following line that does not start with ';' and is longer
    ''' than three characters adds one pattern line. Lines before the first header are ignored.
    ''' </summary>
    Shared Sub OpenHatchTypesiso()
        HatchPatternsCollection.Clear()
        ' The resource bytes are wrapped in a MemoryStream and decoded with code page 1254.
        Dim _HatchPatternString As New System.IO.MemoryStream(My.Resources.ISO)
        Dim file1 As New System.IO.StreamReader(_HatchPatternString, System.Text.Encoding.GetEncoding(1254))
        Dim filedata As String
        Dim LayerDetailStr1 As HatcDefinitionDetailStructure = Nothing
        Dim HatchPatternStr1 As HatcDefinitionStructure = Nothing
        Dim MainStr As Boolean = False
        While file1.Peek >= 0
            filedata = Trim(file1.ReadLine)
            If Left(filedata, 1) = EF Then
                ' A new header closes the pattern being built, which is stored under its name; a
                ' second pattern with the same name makes Collection.Add throw.
                If MainStr = True Then
                    HatchPatternsCollection.Add(HatchPatternStr1, HatchPatternStr1.PatternName)
                    HatchPatternStr1 = Nothing
                End If
                MainStr = True
                HatchPatternStr1 = New HatcDefinitionStructure
                HatchPatternStr1.PatternItems = New Collection
                Dim PatternNameArr() As String = Split(filedata, Comma)
                HatchPatternStr1.PatternName = Right(PatternNameArr(0), Len(PatternNameArr(0)) - 1)
            ElseIf MainStr = True And Left(filedata, 1) <> ";" And Len(filedata) > 3 Then
                Dim PatternItems1() As String = Split(filedata, Comma)
                LayerDetailStr1 = New HatcDefinitionDetailStructure
                ' Val reads numbers with a dot as decimal separator whatever the culture and gives
                ' 0 for text that is not a number. Example: 0, 0,0, 0,6, 3,-2 gives angle 0, x 0,
                ' y 0, dx 0, dy 6 and dashes {3, -2}.
                LayerDetailStr1.angle = Val(PatternItems1(0)) 'Hatch in angle
                LayerDetailStr1.x = Val(PatternItems1(1)) 'pattern line x position
                LayerDetailStr1.y = Val(PatternItems1(2)) 'pattern linr y position
                LayerDetailStr1.dx = Val(PatternItems1(3)) 'pattern line x offset
                LayerDetailStr1.dy = Val(PatternItems1(4)) 'pattern line y offset
                ' Five leading fields, so dashes gets Count - 5 entries; a line with exactly five
                ' fields gets an empty array, which HatcPreview draws as a continuous line.
                ReDim LayerDetailStr1.dashes(PatternItems1.Count - 6) 'pattern line dash lenght with gap size
                For iı = 5 To PatternItems1.Count - 1
                    LayerDetailStr1.dashes(iı - 5) = Val(PatternItems1(iı))
                Next

                HatchPatternStr1.PatternItems.Add(LayerDetailStr1)
                LayerDetailStr1 = Nothing
            End If
        End While
        ' The last pattern has no header after it, so it is stored here.
        If MainStr = True Then HatchPatternsCollection.Add(HatchPatternStr1, HatchPatternStr1.PatternName)

        file1.Close()
        _HatchPatternString.Close()
    End Sub

    ''' <summary>
    ''' Same parser as OpenHatchTypesiso, reading the HatchesPatterns resource instead of ISO.
    ''' </summary>
    Shared Sub OpenHatchTypes()
        HatchPatternsCollection.Clear()
        Dim _HatchPatternString As New System.IO.MemoryStream(My.Resources.HatchesPatterns)
        Dim file1 As New System.IO.StreamReader(_HatchPatternString, System.Text.Encoding.GetEncoding(1254))
        Dim filedata As String
        Dim LayerDetailStr1 As HatcDefinitionDetailStructure = Nothing
        Dim HatchPatternStr1 As HatcDefinitionStructure = Nothing
        Dim MainStr As Boolean = False
        While file1.Peek >= 0
            filedata = Trim(file1.ReadLine)
            If Left(filedata, 1) = EF Then
                If MainStr = True Then
                    HatchPatternsCollection.Add(HatchPatternStr1, HatchPatternStr1.PatternName)
                    HatchPatternStr1 = Nothing
                End If
                MainStr = True
                HatchPatternStr1 = New HatcDefinitionStructure
                HatchPatternStr1.PatternItems = New Collection
                Dim PatternNameArr() As String = Split(filedata, Comma)
                HatchPatternStr1.PatternName = Right(PatternNameArr(0), Len(PatternNameArr(0)) - 1)
            ElseIf MainStr = True And Left(filedata, 1) <> ";" And Len(filedata) > 3 Then
                Dim PatternItems1() As String = Split(filedata, Comma)
                LayerDetailStr1 = New HatcDefinitionDetailStructure
                LayerDetailStr1.angle = Val(PatternItems1(0)) 'Hatch in angle
                LayerDetailStr1.x = Val(PatternItems1(1)) 'pattern line x position
                LayerDetailStr1.y = Val(PatternItems1(2)) 'pattern linr y position
                LayerDetailStr1.dx = Val(PatternItems1(3)) 'pattern line x offset
                LayerDetailStr1.dy = Val(PatternItems1(4)) 'pattern line y offset
                ReDim LayerDetailStr1.dashes(PatternItems1.Count - 6) 'pattern line dash lenght with gap size
                For iı = 5 To PatternItems1.Count - 1
                    LayerDetailStr1.dashes(iı - 5) = Val(PatternItems1(iı))
                Next

                HatchPatternStr1.PatternItems.Add(LayerDetailStr1)
                LayerDetailStr1 = Nothing
            End If
        End While
        If MainStr = True Then HatchPatternsCollection.Add(HatchPatternStr1, HatchPatternStr1.PatternName)

        file1.Close()
        _HatchPatternString.Close()
    End Sub
    ''' <summary>
    ''' Draws a 40 x 40 preview of a hatch pattern and adds it to the main form's Hatchos image list
    ''' under PatternName. The hatch is reset to angle 0 and scale 2, or 0.06 when the name's first
    ''' three characters equal UserTypeStr, and given a closed boundary from ptler when it has none.
    ''' For a named pattern, each pattern line is repeated in parallel rows and walked along its
    ''' dash list; the user type is drawn as a solid black square. HatchPatternsCollection must
    ''' contain any other PatternName.
    ''' </summary>
    Public Shared Sub HatcPreview(ByVal PatternName As String, ByVal Hatch1 As Hatch, ByVal ptler() As PolylineVertex)
        If Not ActiveMainform1 Is Nothing Then
            ' The bounding box is refreshed first; the row counts and drawing origin below are
            ' taken from it.
            Hatch1.BBoxupdate()
            Hatch1._PatternName = PatternName
            'Hatch oluştuğunda() olacak şekile getiriliyor
            Hatch1.HatchAngle = 0.0F
            'Hatch oluştuğunda() olacak şekile getiriliyor
            Hatch1.HatchScale = 2
            If Left(PatternName, 3) = UserTypeStr Then
                Hatch1.HatchScale = 0.06
            End If


            If Hatch1.Segments.Count = 0 Then
                Dim polyline1 As New PolyLineObj
                polyline1.Points = ptler
                ' Adding one more point at the first point's location closes the boundary.
                ReDim Preserve polyline1.Points(polyline1.Points.Count())
                polyline1.Points(polyline1.Points.Count - 1).Location = New Vector(ptler(0).Location.X, ptler(0).Location.Y, ptler(0).Location.Z)
                polyline1.Type = EntityType.PolyLine
                Dim segment1 = New SegmentlerStr
                segment1.Obje = polyline1
                Hatch1.Segments.Add(segment1, Xhatchkalınlık)
            End If
            ' Preview pixels are drawing coordinates: X is used as is and Y is flipped with 39 -
            ' y, so only geometry between 0 and 39 lands inside the image.
            Dim imgsize = New Bitmap(40, 40)
            Dim g3 As Graphics = Graphics.FromImage(imgsize)
            g3.Clear(Color.White)
            Dim pen1 = New Pen(Color.Black, 1)

            Dim position1 As Vector
            Dim position1_2 As Vector
            Dim dashlenght1 As Double
            Dim dashlenghtgermi As Double
            Dim dashlenghtgermi1 As Double
            Dim PosYeni As Vector


            'default patternname=user define
            If Not PatternName = UserTypeStr Then
                Dim HatchPatternStr1 As HatcDefinitionStructure = CType(HatchPatternsCollection(PatternName), HatcDefinitionStructure)

                ' Each pattern line's base point is offset from the centre of the hatch's bounding
                ' box.
                Dim CenterP1 As New Vector(CType(Hatch1.BOundingBox.X, Single) + CType(Hatch1.BOundingBox.Width, Single) / 2, CType(Hatch1.BOundingBox.Y, Single) + CType(Hatch1.BOundingBox.Height, Single) / 2, 0)
                Dim torad As Double = 3.1415926 / 180
                Dim angle1 As Double = 0
                Dim SCalHatch As Double = Hatch1.HatchScale
                For PatternItem = 1 To HatchPatternStr1.PatternItems.Count
                    Dim LayerDetaPatternItem As Object = HatchPatternStr1.PatternItems(PatternItem)
                    Dim LayerDetail1 As HatcDefinitionDetailStructure = CType(LayerDetaPatternItem, HatcDefinitionDetailStructure)
                    ' nv points 90 degrees past the pattern angle and is the direction the dashes
                    ' are walked along below; Dx1, built from nv and the Z axis, is perpendicular
                    ' to it and is used to step from row to row.
                    Dim newang As Double = angle1 + LayerDetail1.angle * torad + 3.1415926 / 2
                    Dim nv As New Vector(Math.Cos(newang), Math.Sin(newang), 0)
                    Dim nomnal1 As Vector = nv.norm
                    Dim Dx1 As Vector = nomnal1.crossProduct(nomnal1, New Vector(0, 0, 1)) * -1
                    Dim BasLine As Vector = New Vector(LayerDetail1.x, LayerDetail1.y, 0)
                    If Not angle1 = 0 Then BasLine = RotatePoint(BasLine, New Vector(0, 0, 1), angle1)
                    BasLine = BasLine + CenterP1
                    ' dashlenght1 becomes the sum of the absolute dash lengths, the length of one
                    ' full dash cycle; for {3, -2} that is 5. With no dashes it stays 0 and is
                    ' replaced below.
                    dashlenght1 = LayerDetail1.dashes.Length
                    If LayerDetail1.dashes.Length > 0 Then
                        dashlenghtgermi = LayerDetail1.dashes(0)
                        dashlenght1 = 0
                        For i = 0 To LayerDetail1.dashes.Length - 1
                            dashlenght1 += Math.Abs(LayerDetail1.dashes(i))
                        Next
                        If dashlenghtgermi1 < dashlenght1 Then
                            dashlenghtgermi1 = dashlenght1
                        End If
                    End If

                    position1.X = 0
                    position1.Y = 0
                    position1.Z = 0

                    position1_2.X = 0
                    position1_2.Y = 0
                    position1_2.Z = 0

                    Dim nv2 As New Vector(-nv.Y, nv.X, 0)
                    Dim enbuyuk As Double = Hatch1.BOundingBox.Width
                    If Hatch1.BOundingBox.Height > enbuyuk Then
                        enbuyuk = Hatch1.BOundingBox.Height
                    End If
                    Dim Boyut As Integer = 1
                    Dim Boyut2 As Integer = 1
                    ' Row count Boyut and repeat count Boyut2 grow with the larger box side and
                    ' shrink with spacing and scale; continuous lines use a segment length of box
                    ' width / (100 * scale). Example with dashes {3,-2}, box side 40, dy 6, scale
                    ' 2: Boyut = ceil(120 / 13) = 10 and Boyut2 = ceil(100 / 11) = 10.
                    If dashlenght1 = 0 Then
                        dashlenght1 = Hatch1.BOundingBox.Width / (100 * SCalHatch)
                        Boyut = Math.Ceiling((enbuyuk * 2) / (1 + Math.Abs(LayerDetail1.dy) * SCalHatch))
                        Boyut2 = Math.Ceiling((enbuyuk * 4) / SCalHatch)
                    Else
                        Boyut = Math.Ceiling((enbuyuk * 3) / (1 + Math.Abs(LayerDetail1.dy) * SCalHatch))
                        Boyut2 = Math.Ceiling((enbuyuk * 2.5) / (1 + dashlenght1 * SCalHatch))
                    End If

                    ' Both counts are capped at 200, so at most 401 rows and 401 starting points
                    ' per row are drawn for each pattern line.
                    If Boyut > 200 Then
                        Boyut = 200
                    End If
                    If Boyut2 > 200 Then
                        Boyut2 = 200
                    End If
                    ' From here the cycle length is in scaled units: 5 with scale 2 becomes 10.
                    dashlenght1 = dashlenght1 * SCalHatch
                    For h As Integer = -Boyut To Boyut

                        ' Row h is shifted from the base point by h * dy along Dx1 and h * dx
                        ' along nv, both scaled.
                        position1_2 = (LayerDetail1.dy * SCalHatch) * Dx1 * h
                        position1 = LayerDetail1.dx * SCalHatch * nv * h
                        Dim locationItem = position1 + position1_2 + BasLine

                        ' Without dashes the row is a chain of segments, each dashlenght1 long,
                        ' laid along nv for Boyut2 steps either side of the row point.
                        If LayerDetail1.dashes.Length = 0 Then
                            Dim b1 = -dashlenght1 * Boyut2
                            Dim boyut1 = dashlenght1 * Boyut2

                            Dim step1 = dashlenght1
                            For g = b1 To boyut1 Step step1
                                Dim newpos = locationItem - (g * nv)
                                PosYeni = newpos + (dashlenght1 * nv)
                                Dim position1ofnew = New PointF(CType(newpos.X, Single), 39.0F - CType(newpos.Y, Single))
                                Dim position1ofnew2 = New PointF(CType(PosYeni.X, Single), 39.0F - CType(PosYeni.Y, Single))
                                g3.DrawLine(pen1, position1ofnew, position1ofnew2)

                            Next
                        Else
                            Dim b1 = -dashlenght1 * Boyut2
                            Dim boyut1 = dashlenght1 * Boyut2
                            Dim step1 = dashlenght1
                            ' Each start point g is one full cycle further along nv; within it the
                            ' dashes are walked in order from newpos: a positive value draws a
                            ' line of that length, a negative one moves on without drawing, and 0
                            ' draws a mark 0.1 long.
                            For g = b1 To boyut1 Step step1
                                Dim newpos = locationItem + (g * nv)
                                For i = 0 To LayerDetail1.dashes.Length - 1
                                    Dim item1 = LayerDetail1.dashes(i) * SCalHatch
                                    If item1 > 0 Then
                                        PosYeni = (newpos + (item1 * nv))
                                    ElseIf item1 < 0 Then
                                        PosYeni = (newpos + (Math.Abs(item1) * nv))
                                    ElseIf item1 = 0 Then
                                        PosYeni = (newpos + (0.1 * nv))
                                    End If
                                    If item1 >= 0 Then
                                        Dim position1ofnew = New PointF(CType(newpos.X, Single), 39.0F - CType(newpos.Y, Single))
                                        Dim position1ofnew2 = New PointF(CType(PosYeni.X, Single), 39.0F - CType(PosYeni.Y, Single))
                                        g3.DrawLine(pen1, position1ofnew, position1ofnew2)
                                    End If
                                    ' Each dash starts where the previous one ended, so one cycle
                                    ' covers the sum of the dash lengths.
                                    newpos = PosYeni
                                Next
                            Next
                        End If

                    Next
                Next
                ' A one-pixel frame is drawn around the pattern; the user type gets a filled
                ' square instead.
                g3.DrawRectangle(Pens.Black, New Rectangle(0, 0, 39, 39))
            Else
                g3.FillRectangle(Brushes.Black, New Rectangle(1, 1, 38, 38))
            End If
            ' The image list's size is set to 40 x 40 to match the bitmap before it is added under
            ' PatternName.
            ActiveMainform1.Hatchos.ImageSize = New Drawing.Size(40, 40)
            ActiveMainform1.Hatchos.Images.Add(PatternName, imgsize)
            g3.Dispose()
        End If

    End Sub
#End Region
End Class
