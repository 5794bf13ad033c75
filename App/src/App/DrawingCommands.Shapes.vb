' Turns the points a user has picked, held in MainForm.CadPolylinePoints from index 1 upward, into
' drawing entities (line segments, rays, construction lines, ellipses, dimensions, hatches,
' circles, a 3D box and points) or into area and length readouts. Most entity builders follow the
' same sequence. ReadActiveLayerStyle supplies the layer, color, line type and weight.
' GeometryHelpers.GetGlID supplies an id, which is forced to 0 while MainForm.BlockEditBaslandi is
' set. AddEntity receives the new object, and then CadPolylinePoints is shrunk and
' MainForm.DrawingMode changed to end or continue the command. State is shared through MainForm,
' CadCommandHelper, RubberBandPreview and HatchTabForm, so callers must fill the point slots each
' routine indexes before calling it.
Imports ObjLib
Imports App.Resources

Namespace App
Partial Module DrawingCommands

    ''' <summary>
    ''' Ends a line-family command. DrawingMode_alt 1 adds one Line per consecutive pair of picked
    ''' points, 2 adds a RayLine and 3 adds a ConstLine, both from points 1 and 2. Points 1 and 2
    ''' must exist before the call.
    ''' </summary>
    Public Sub DrawPolylineSegments()
        ' For Flag_Polyline values 30 and 70, the location of the first pick is passed to
        ' CadPolyPtEkle before the flag is cleared to 0.
        If MainForm.Flag_Polyline = 30 Or MainForm.Flag_Polyline = 70 Then
            MainForm.CadPolyPtEkle(MainForm.CadPolylinePoints(1).Location)
        End If


        MainForm.Flag_Polyline = 0

        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = Nothing
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        ' The four locals start as Nothing or -1 and are handed to ReadActiveLayerStyle; every
        ' entity created below is given them.
        ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

        _drawingBusy = True

        _drawingBusy = False

        MainForm.glControlPaint()

        Dim CID As Integer
        CID = GeometryHelpers.GetGlID()
        ' During block editing the id is 0 instead of a fresh GL id; the loop in case 1 repeats
        ' the same override for each segment.
        If MainForm.BlockEditBaslandi Then CID = 0

        ' In LinyeMod the second point is replaced by LinyeMod_PickPt before any entity is built.
        If MainForm.LinyeMod = True Then
            MainForm.CadPolylinePoints(2).Location = MainForm.LinyeMod_PickPt
        End If

        ' Keeps the distance from point 1 to point 2 but re-aims point 2 at an angle of
        ' CadCommandHelper.ZoomFactor degrees from the X axis, then clears the flag so this
        ' happens once. Example: points (0,0) and (3,4) give deltax 5, and with ZoomFactor 90
        ' point 2 becomes about (0,5). Z is left unchanged.
        If CadCommandHelper.IsCommandActive Then
            Dim deltax As Double = 0
            deltax = (MainForm.CadPolylinePoints(1).Location - MainForm.CadPolylinePoints(2).Location).norm2
            MainForm.CadPolylinePoints(2).Location.X = MainForm.CadPolylinePoints(1).Location.X + deltax * Math.Cos(CadCommandHelper.ZoomFactor * Math.PI / 180)
            MainForm.CadPolylinePoints(2).Location.Y = MainForm.CadPolylinePoints(1).Location.Y + deltax * Math.Sin(CadCommandHelper.ZoomFactor * Math.PI / 180)
            CadCommandHelper.IsCommandActive = False
        End If

        Select Case MainForm.DrawingMode_alt
            Case 1
                ' Incremented once for the whole batch of segments, not once per segment.
                MainForm.UndoClass.SiraNo += 1
                ' Picks occupy indices 1 to Count-1, so the loop pairs i with i+1 up to the last
                ' pick. Example: four picks give Count 5 and i = 1, 2, 3, which makes three lines.
                ' With fewer than two picks the loop adds no lines.
                For i As Integer = 1 To MainForm.CadPolylinePoints.Count - 2
                    If MainForm.BlockEditBaslandi Then CID = 0
                    Dim pt0 As Vector = MainForm.CadPolylinePoints(i).Location
                    Dim pt1 As Vector = MainForm.CadPolylinePoints(i + 1).Location
                    AddEntity(New Line(pt0, pt1, MainForm.DrawingMode_alt, CID, layer, AciColor, cizgitipi, LWeight))
                    ' The first segment uses the id taken before the Select; each later segment
                    ' gets a new id here, which the check at the top of the loop still turns into
                    ' 0 during block editing.
                    CID = GeometryHelpers.GetGlID()
                Next

                ' Enables the StatusBut.CK control if needed, returns to DrawingMode 0 and
                ' rebuilds the display list before repainting, so the new lines are drawn.
                If Not StatusBut.CK.Enabled Then StatusBut.CK.Enabled = True
                MainForm.DrawingMode = 0
                MainForm.SecimKaresiCizilebilir = False
                EntityCommands.BuildDisplayList()
                MainForm.glControlPaint()
            Case 2
                AddEntity(New RayLine(New Vector(MainForm.CadPolylinePoints(1).Location.X, MainForm.CadPolylinePoints(1).Location.Y, MainForm.CadPolylinePoints(1).Location.Z), New Vector(MainForm.CadPolylinePoints(2).Location.X, MainForm.CadPolylinePoints(2).Location.Y, MainForm.CadPolylinePoints(2).Location.Z), MainForm.DrawingMode_alt, CID, layer, AciColor, cizgitipi, LWeight))
                ' ReDim Preserve keeps slots 0 and 1 and drops the second pick. DrawingMode 1 with
                ' the same DrawingMode_alt lets the next pick create another ray from the same
                ' base point.
                ReDim Preserve MainForm.CadPolylinePoints(1)
                MainForm.DrawingMode = 1
                MainForm.DrawingMode_alt = 2
            Case 3
                AddEntity(New ConstLine(New Vector(MainForm.CadPolylinePoints(1).Location.X, MainForm.CadPolylinePoints(1).Location.Y, MainForm.CadPolylinePoints(1).Location.Z), New Vector(MainForm.CadPolylinePoints(2).Location.X, MainForm.CadPolylinePoints(2).Location.Y, MainForm.CadPolylinePoints(2).Location.Z), MainForm.DrawingMode_alt, CID, layer, AciColor, cizgitipi, LWeight))
                ' Same continuation as the ray case: the base point survives, and construction
                ' lines keep being added from it.
                ReDim Preserve MainForm.CadPolylinePoints(1)
                MainForm.DrawingMode = 1
                MainForm.DrawingMode_alt = 3
        End Select

        CadCommandHelper.ShowCommandTooltips()
    End Sub

    ''' <summary>
    ''' Builds a full ellipse (0 to 2π) from three picks. Points 1 and 2 are the ends of one axis,
    ''' and point 3 sets the other axis by its distance from their midpoint.
    ''' </summary>
    Public Sub DrawEllipseFromPoints()
        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = Nothing
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

        Dim CID As Integer
        CID = GeometryHelpers.GetGlID()
        If MainForm.BlockEditBaslandi Then CID = 0

        Dim Mtr As Vector = (MainForm.CadPolylinePoints(1).Location + MainForm.CadPolylinePoints(2).Location) / 2
        Dim EksenVektor As Vector = MainForm.CadPolylinePoints(2).Location - MainForm.CadPolylinePoints(1).Location

        Dim a As Double = EksenVektor.norm2

        Dim dy As Double = (MainForm.CadPolylinePoints(3).Location - Mtr).norm2

        ' Coincident axis ends would make a zero; it is replaced by 1 so the ratio stays finite,
        ' and the ratio then equals dy.
        If a = 0 Then a = 1

        ' Example: picks (0,0), (10,0) and (5,3) give center (5,0), axis vector (10,0), a = 10 and
        ' dy = 3, so the ratio is 0.3.
        Dim ratio As Double = dy / a
        AddEntity(New Ellipse(Mtr, 0, 2 * Math.PI, EksenVektor, ratio, 0, CID, layer, AciColor, cizgitipi, LWeight))


        ' Shrinking the array to one slot discards all picks, which start at index 1.
        ReDim MainForm.CadPolylinePoints(0)
        ReDim MainForm.CadPolylinePoints(0)
        MainForm.DrawingMode = 0

        ' Both values are formatted with a cached pattern, and then one cached substring is
        ' replaced by another, case-insensitively. The log shows a/2 and ratio*2, which is dy over
        ' the half axis. With the example above these are 5 and 0.6, while the entity received
        ' 0.3.
        Dim edt1 As String = Replace(Format(a / 2, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)
        Dim ell As String = Replace(Format(ratio * 2, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)
        ' Adds the command-line text plus both values to KomutCollection, then resets the
        ' command-line prompt.
        MainForm.KomutCollection.Add(CadCommandHelper.GetCommandLineText() & StringTable.GetString1080() & edt1 & StringTable.GetString1081() & ell, Nothing)
        CadCommandHelper.SetCommandLineText(StringTable.CommandPrefix(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandKey()) & StringTable.CommandSuffix())
    End Sub

    ''' <summary>
    ''' Places a dimension between points 1 and 2, choosing the class by DrawingMode_alt. The text
    ''' point and rotation come from the matching RubberBandPreview object, so that preview must
    ''' already reflect the current picks.
    ''' </summary>
    Public Sub CreateDimension()
        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = New AciColor
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

        Dim CID As Integer = GeometryHelpers.GetGlID()
        If MainForm.BlockEditBaslandi Then CID = 0

        Dim style As DimensionStyle = MainForm.CurrentDimStyle
        Dim means As Integer = 0

        ' The means value is fixed per case: 1→0 linear, 2→1 aligned, 3→4 radius, 4→3 diameter,
        ' 5→2 angular. Any other DrawingMode_alt adds nothing, but the picks and mode are still
        ' reset.
        Select Case MainForm.DrawingMode_alt
            Case 1
                means = 0
                ' MyDimStyle is looked up in DimentionStyles by the current style's name, so that
                ' name must resolve there.
                AddEntity(New DimentionLinear(MainForm.CadPolylinePoints(1).Location, MainForm.CadPolylinePoints(2).Location, means, RubberBandPreview.LinearDimPreview.midTextPoint, RubberBandPreview.LinearDimPreview.Rotation, style.name, CID, layer, AciColor, cizgitipi, LWeight) With {.MyDimStyle = MainForm.DimentionStyles(MainForm.CurrentDimStyle.name)})
            Case 2
                means = 1
                AddEntity(New DimentionAligned(MainForm.CadPolylinePoints(1).Location, MainForm.CadPolylinePoints(2).Location, means, RubberBandPreview.AlignedDimPreview.midTextPoint, RubberBandPreview.AlignedDimPreview.Rotation, style.name, CID, layer, AciColor, cizgitipi, LWeight) With {.MyDimStyle = MainForm.DimentionStyles(MainForm.CurrentDimStyle.name)})
            Case 3
                means = 4
                AddEntity(New DimentionRadius(MainForm.CadPolylinePoints(1).Location, MainForm.CadPolylinePoints(2).Location, means, RubberBandPreview.RadiusDimPreview.midTextPoint, RubberBandPreview.RadiusDimPreview.Rotation, style.name, CID, layer, AciColor, cizgitipi, LWeight) With {.MyDimStyle = MainForm.DimentionStyles(MainForm.CurrentDimStyle.name)})
            Case 4
                means = 3
                AddEntity(New DimentionDiameter(MainForm.CadPolylinePoints(1).Location, MainForm.CadPolylinePoints(2).Location, means, RubberBandPreview.DiameterDimPreview.midTextPoint, RubberBandPreview.DiameterDimPreview.Rotation, style.name, CID, layer, AciColor, cizgitipi, LWeight) With {.MyDimStyle = MainForm.DimentionStyles(MainForm.CurrentDimStyle.name)})
            Case 5
                means = 2
                Dim andim As New DimentionAngular(MainForm.CadPolylinePoints(1).Location, MainForm.CadPolylinePoints(2).Location, means, RubberBandPreview.AngularDimPreview.midTextPoint, RubberBandPreview.AngularDimPreview.Rotation, style.name, CID, layer, AciColor, cizgitipi, LWeight) With {.MyDimStyle = MainForm.DimentionStyles(MainForm.CurrentDimStyle.name)}


                ' After AddEntity, the reference point, both line ends and the offset are copied
                ' from the angular preview. DimDataUpdate and then regen recompute the dimension
                ' from them, since the constructor gets only the two picks, the text point and the
                ' rotation.
                AddEntity(andim)
                andim.midTextPoint = RubberBandPreview.AngularDimPreview.midTextPoint
                andim.firstreferencepoint = RubberBandPreview.AngularDimPreview.firstreferencepoint
                andim.FirstLineStrtPt = RubberBandPreview.AngularDimPreview.FirstLineStrtPt
                andim.FirstLineEndPt = RubberBandPreview.AngularDimPreview.FirstLineEndPt
                andim.SecondLineStrtPt = RubberBandPreview.AngularDimPreview.SecondLineStrtPt
                andim.SecondLineEndPt = RubberBandPreview.AngularDimPreview.SecondLineEndPt
                andim.offset = RubberBandPreview.AngularDimPreview.offset
                andim.DimDataUpdate()
                andim.regen()
        End Select

        MainForm.glControlPaint()

        ReDim MainForm.CadPolylinePoints(0)
        ReDim MainForm.CadPolylinePoints(0)
        MainForm.DrawingMode = 0

        CadCommandHelper.SetCommandLineText(StringTable.CommandPrefix(), Keys.None, GeometryHelpers.GetStr(StringTable.CommandKey()) & StringTable.CommandSuffix())

    End Sub

    ''' <summary>
    ''' Commits the draft hatch held in HatchTabForm.TaslakHatch. When there is none, the routine
    ''' does nothing, and it does not even reset the picks.
    ''' </summary>
    Public Sub CreateHatch()
        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = New AciColor
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        If ObjLib.HatchTabForm.TaslakHatch IsNot Nothing Then

            MainForm.activePage.SecilenCizgiler.Clear()

            Dim worldOriginPoint As Vector = ObjLib.HatchTabForm.TaslakHatch.Origin

            ' A one-element vertex array is given to the constructor; the hatch's boundary comes
            ' from the Regions and Segments assigned afterward.
            Dim orthragonal As PolylineVertex() = New PolylineVertex(0) {}

            ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

            Dim CID As Integer
            CID = GeometryHelpers.GetGlID()
            If MainForm.BlockEditBaslandi Then CID = 0


            ' An empty region list creates no hatch and leaves the draft in place, but the picks
            ' and the drawing mode are still reset below.
            If Not ObjLib.HatchTabForm.TaslakHatch.Regions.Count = 0 Then
                Dim hatchent As New Hatch(10,
                                      CID,
                                      worldOriginPoint,
                                      orthragonal,
                                      layer,
                                      AciColor,
                                      cizgitipi,
                                      MainForm.Default_HatchPattern,
                                      MainForm.Default_HatchAngle,
                                      MainForm.Default_HatchScale, LWeight)

                hatchent.Regions = ObjLib.HatchTabForm.TaslakHatch.Regions
                hatchent.Segments = ObjLib.HatchTabForm.TaslakHatch.Segments

                ' Scale and angle come from the draft and override the defaults passed to the
                ' constructor, while the pattern name stays the default.
                hatchent.HatchScale = ObjLib.HatchTabForm.TaslakHatch.HatchScale
                hatchent.HatchAngle = ObjLib.HatchTabForm.TaslakHatch.HatchAngle
                ' BBoxupdate runs after the regions are assigned, so the box reflects them; regen
                ' comes last, after the image flag is set.
                hatchent.BBoxupdate()

                If MainForm.HatchImage Then
                    hatchent.HatchImage = True
                    hatchent._PatternName = MainForm.Default_HatchPattern
                End If

                hatchent.regen()
                AddEntity(hatchent)
                ' Clearing the draft after AddEntity keeps a second call from committing the same
                ' hatch again.
                ObjLib.HatchTabForm.TaslakHatch = Nothing
            End If

            ReDim MainForm.CadPolylinePoints(0) : ReDim MainForm.CadPolylinePoints(0) : MainForm.DrawingMode = 0
        End If
    End Sub

    ''' <summary>
    ''' Applies the current default pattern, angle, scale and image flag to an already selected
    ''' hatch. HatchSecimID must hold a pointer made by GCHandle.ToIntPtr, and FromIntPtr throws for
    ''' a zero pointer. A Nothing target skips the update; the selection and picks are reset either
    ''' way.
    ''' </summary>
    Public Sub UpdateSelectedHatch()

        Dim CntHatchObj As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(GeometryHelpers.HatchSecimID)
        Dim obj As ObjLib.Hatch = CntHatchObj.Target
        MainForm.activePage.SecilenCizgiler.Clear()

        If obj IsNot Nothing Then
            obj._PatternName = MainForm.Default_HatchPattern
            obj.HatchAngle = MainForm.Default_HatchAngle
            obj.HatchScale = MainForm.Default_HatchScale
            If MainForm.HatchImage Then
                obj.HatchImage = True
            Else
                obj.HatchImage = False
            End If
            obj.regen()
        End If

        ReDim MainForm.CadPolylinePoints(0) : ReDim MainForm.CadPolylinePoints(0) : MainForm.DrawingMode = 0

    End Sub

    ''' <summary>
    ''' Reports the area and length of the closed polygon through picks 1 to Count-1, with each
    ''' pick's bulge carried over, and then ends the command.
    ''' </summary>
    Public Sub AddPolylineArea()


        Dim Poly1 As New PolyLineObj
        ' An upper bound of Count-2 gives one vertex per pick, because slot 0 of CadPolylinePoints
        ' is skipped.
        Dim polivertex1(MainForm.CadPolylinePoints.Count - 2) As PolylineVertex
        For i As Integer = 1 To MainForm.CadPolylinePoints.Count - 1
            polivertex1(i - 1).Location = MainForm.CadPolylinePoints(i).Location
            polivertex1(i - 1).Bulge = MainForm.CadPolylinePoints(i).Bulge
        Next
        Poly1._Closed = True
        Poly1.Points = polivertex1

        ' regenVertex runs before CalcAreaNowell and Lenght are read, so both see the vertices
        ' just assigned.
        Poly1.regenVertex()

        Dim newArea As Double = Poly1.CalcAreaNowell

        ' Both figures are rounded to four decimals; for example, 12.345678 shows as 12.3457.
        MainForm.KomutCollection.Add(StringTable.GetString1082() & Math.Round(newArea, 4) & StringTable.GetString1083() & Math.Round(Poly1.Lenght, 4))

        MainForm.DrawingMode = 0

        ReDim MainForm.CadPolylinePoints(0)
        Poly1 = Nothing


        CadCommandHelper.ShowCommandTooltips()

    End Sub

    ''' <summary>
    ''' Gives the same readout as AddPolylineArea, but only with at least three picks (Count &gt; 3
    ''' includes slot 0). It does not end the command: DrawingMode and the picks are left as they
    ''' are.
    ''' </summary>
    Public Sub AddPolylineAreaIfValid()

        If MainForm.CadPolylinePoints.Count > 3 Then

            Dim Poly1 As New PolyLineObj
            Dim polivertex1(MainForm.CadPolylinePoints.Count - 2) As PolylineVertex
            For i As Integer = 1 To MainForm.CadPolylinePoints.Count - 1
                polivertex1(i - 1).Location = MainForm.CadPolylinePoints(i).Location
                polivertex1(i - 1).Bulge = MainForm.CadPolylinePoints(i).Bulge
            Next
            Poly1._Closed = True
            Poly1.Points = polivertex1

            Poly1.regenVertex()

            Dim newArea As Double = Poly1.CalcAreaNowell

            MainForm.KomutCollection.Add(StringTable.GetString1082() & Math.Round(newArea, 4) & StringTable.GetString1083() & Math.Round(Poly1.Lenght, 4))

            Poly1 = Nothing

            CadCommandHelper.ShowCommandTooltips()

        End If


    End Sub

    ''' <summary>
    ''' Creates a circle from two picks, and DrawingMode selects how the picks are read.
    ''' </summary>
    Public Sub DrawCircleByCenterRadius()
        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = New AciColor
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

        Dim Mtr As Vector = MainForm.CadPolylinePoints(1).Location
        Dim R As Double = (MainForm.CadPolylinePoints(1).Location - MainForm.CadPolylinePoints(2).Location).Lenght
        Dim p1 As Vector = MainForm.CadPolylinePoints(1).Location
        Dim p2 As Vector = MainForm.CadPolylinePoints(2).Location

        ' By default point 1 is the center and the distance between the picks is the radius. Mode
        ' 41 halves the radius around the same center, and mode 42 treats the picks as the ends of
        ' a diameter. Example: picks (0,0) and (6,8) give radius 10 by default, 5 about (0,0) for
        ' 41, and 5 about (3,4) for 42.
        Select Case MainForm.DrawingMode
            Case 41
                R = R / 2
            Case 42
                R = R / 2
                Mtr.X = (p1.X + p2.X) / 2
                Mtr.Y = (p1.Y + p2.Y) / 2
        End Select

        Dim CID As Integer
        CID = GeometryHelpers.GetGlID()
        If MainForm.BlockEditBaslandi Then CID = 0

        ' The center's Z is set to 0 whatever the picks hold.
        AddEntity(New Circle(1, CID, New Vector(Mtr.X, Mtr.Y, 0), R, layer, AciColor, cizgitipi, LWeight))

        Dim edt1 As String = Replace(Format(R, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)
        MainForm.KomutCollection.Add(CadCommandHelper.GetCommandLineText() & StringTable.GetString1080() & edt1)
        ' The radius is kept in LastDistance.X after the log entry.
        LastDistance.X = R
        MainForm.DrawingMode = 0
        ReDim MainForm.CadPolylinePoints(0)
    End Sub

    ''' <summary>
    ''' Fits a circle through picks 1 to 3. When FindCircle_3Point reports failure, nothing is
    ''' added, and DrawingMode and the picks are left as they were.
    ''' </summary>
    Public Sub DrawCircleThreePoint()
        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = New AciColor
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        Dim CenterPt As New Vector
        Dim R As Double
        Dim p1 As Vector = MainForm.CadPolylinePoints(1).Location
        Dim p2 As Vector = MainForm.CadPolylinePoints(2).Location
        Dim p3 As Vector = MainForm.CadPolylinePoints(3).Location

        If GeometryHelpers.FindCircle_3Point(p1, p2, p3, CenterPt, R) Then
            ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

            Dim CID As Integer

            CID = GeometryHelpers.GetGlID()
            If MainForm.BlockEditBaslandi Then CID = 0

            ' As in the center-radius case, the center's Z is set to 0.
            AddEntity(New Circle(1, CID, New Vector(CenterPt.X, CenterPt.Y, 0), R, layer, AciColor, cizgitipi, LWeight))

            MainForm.DrawingMode = 0
            ReDim MainForm.CadPolylinePoints(0)
        End If

    End Sub
    ''' <summary>
    ''' Builds an axis-aligned box solid. Its footprint is the rectangle spanned by picks 1 and 2,
    ''' and its height comes from the mouse Z or from CadCommandHelper.
    ''' </summary>
    Public Sub CreateBox3D()

        Dim layer As Layers = Nothing
        Dim AciColor As AciColor = New AciColor
        Dim cizgitipi As CizgiTipi = Nothing
        Dim LWeight As LineWeight = -1

        MainForm.Nesne3DVar = True
        ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

        ' The starting bounds of ±1e9 give way to the first comparisons, so min and max end up as
        ' the smaller and larger coordinate of the two picks.
        Dim Xmin As Double = 1.0E+09
        Dim Ymin As Double = 1.0E+09
        Dim Xmax As Double = -1.0E+09
        Dim Ymax As Double = -1.0E+09

        If MainForm.CadPolylinePoints(1).Location.X < Xmin Then Xmin = MainForm.CadPolylinePoints(1).Location.X
        If MainForm.CadPolylinePoints(1).Location.X > Xmax Then Xmax = MainForm.CadPolylinePoints(1).Location.X
        If MainForm.CadPolylinePoints(2).Location.X < Xmin Then Xmin = MainForm.CadPolylinePoints(2).Location.X
        If MainForm.CadPolylinePoints(2).Location.X > Xmax Then Xmax = MainForm.CadPolylinePoints(2).Location.X

        If MainForm.CadPolylinePoints(1).Location.Y < Ymin Then Ymin = MainForm.CadPolylinePoints(1).Location.Y
        If MainForm.CadPolylinePoints(1).Location.Y > Ymax Then Ymax = MainForm.CadPolylinePoints(1).Location.Y
        If MainForm.CadPolylinePoints(2).Location.Y < Ymin Then Ymin = MainForm.CadPolylinePoints(2).Location.Y
        If MainForm.CadPolylinePoints(2).Location.Y > Ymax Then Ymax = MainForm.CadPolylinePoints(2).Location.Y

        ' Height is the mouse Z unless CadCommandHelper.IsDrawingActive is set; then it is point
        ' 1's Z plus the earlier ScaleY, and ScaleY is overwritten with the result just below.
        Dim Height As Double = MainForm.newMousePt.Z
        If CadCommandHelper.IsDrawingActive Then
            Height = MainForm.CadPolylinePoints(1).Location.Z + CadCommandHelper.ScaleY
        End If

        ' The X extent, Y extent and height are stored in OffsetZ, ScaleX and ScaleY, and each
        ' zero becomes 1. The vertex heights use the guarded ScaleY, while the footprint uses the
        ' bounds directly.
        CadCommandHelper.OffsetZ = Xmax - Xmin
        CadCommandHelper.ScaleX = Ymax - Ymin
        CadCommandHelper.ScaleY = Height

        If CadCommandHelper.OffsetZ = 0 Then CadCommandHelper.OffsetZ = 1
        If CadCommandHelper.ScaleX = 0 Then CadCommandHelper.ScaleX = 1
        If CadCommandHelper.ScaleY = 0 Then CadCommandHelper.ScaleY = 1

        ' Eight corners as X,Y,Z triples: 0-3 on the base at Z 0 and 4-7 on top at ScaleY, in the
        ' same order around the rectangle.
        Dim verticescoord() As Double = {
                     Xmin, Ymin, 0.0, 'point 0'
                     Xmax, Ymin, 0.0, 'point 1'
                     Xmax, Ymax, 0.0, 'point 2'
                     Xmin, Ymax, 0.0, 'point 3'
                     Xmin, Ymin, CadCommandHelper.ScaleY, 'point 4'
                     Xmax, Ymin, CadCommandHelper.ScaleY, 'point 5'
                     Xmax, Ymax, CadCommandHelper.ScaleY, 'point 6'
                     Xmin, Ymax, CadCommandHelper.ScaleY 'point 7'
        }

        ' Six unit normals of three values each: +Z, -Z, -X, +X, -Y, +Y.
        Dim normalcoord() As Double = {
                  0, 0, 1,
                  0, 0, -1,
                  -1, 0, 0,
                  1, 0, 0,
                  0, -1, 0,
                  0, 1, 0}

        Dim texturecoord() As Double = {
            0.0, 0.0,
            1.0, 0.0,
            1.0, 1.0,
            0.0, 1.0}

        ' 36 rows of three integers, with six consecutive rows for each middle value 0-5. First
        ' values stay within 0-7 and last values within 0-3, matching the counts of corners,
        ' normals and texture coordinates above.
        Dim elementsdata() As Integer = {
            5, 0, 0, 'yuzey elemani
            6, 0, 1,
            7, 0, 2,
            7, 0, 2,
            4, 0, 3,
            5, 0, 0,
            0, 1, 0,
            3, 1, 1,
            2, 1, 2,
            2, 1, 2,
            1, 1, 3,
            0, 1, 0,
            3, 2, 0,
            0, 2, 1,
            4, 2, 2,
            4, 2, 2,
            7, 2, 3,
            3, 2, 0,
            1, 3, 0,
            2, 3, 1,
            6, 3, 2,
            6, 3, 2,
            5, 3, 3,
            1, 3, 0,
            0, 4, 0,
            1, 4, 1,
            5, 4, 2,
            5, 4, 2,
            4, 4, 3,
            0, 4, 0,
            2, 5, 0,
            3, 5, 1,
            7, 5, 2,
            7, 5, 2,
            6, 5, 3,
            2, 5, 0}

        ' Six arrays of 17 integers, one for each middle value, which are gathered into the jagged
        ' array given to Solid3d.
        Dim surfaceelems() As Integer = {4, 0, 0, 0, 0, 0, 0, 0, 0, 5, 0, 6, 0, 7, 0, 4, 0}
        Dim surfaceelems1() As Integer = {4, 1, 1, 0, 0, 0, 0, 0, 0, 0, 0, 3, 0, 2, 0, 1, 0}
        Dim surfaceelems2() As Integer = {4, 2, 2, 0, 0, 0, 0, 0, 0, 3, 0, 0, 0, 4, 0, 7, 0}
        Dim surfaceelems3() As Integer = {4, 3, 3, 0, 0, 0, 0, 0, 0, 1, 0, 2, 0, 6, 0, 5, 0}
        Dim surfaceelems4() As Integer = {4, 4, 4, 0, 0, 0, 0, 0, 0, 0, 0, 1, 1, 5, 2, 4, 3}
        Dim surfaceelems5() As Integer = {4, 5, 5, 0, 0, 0, 0, 0, 0, 2, 0, 3, 0, 7, 0, 6, 0}

        Dim surfaceelemstotal()() As Integer =
            {surfaceelems,
            surfaceelems1,
            surfaceelems2,
            surfaceelems3,
            surfaceelems4,
            surfaceelems5}

        ' DrawPt is the box center at half height. Example: picks (0,0) and (4,2) with height 6
        ' give DrawPt (2,1,3), and corner 0 becomes (-2,-1,-3) after the loop.
        Dim DrawPt As New Vector((Xmin + Xmax) / 2, (Ymin + Ymax) / 2, CadCommandHelper.ScaleY / 2)

        'agidaki kod posizyonu verilen 3d objeyi drawpt posizyonuna alır.
        For i = 0 To verticescoord.Count - 1 Step 3
            verticescoord(i) -= DrawPt.X
            verticescoord(i + 1) -= DrawPt.Y
            verticescoord(i + 2) -= DrawPt.Z
        Next

        ' GetGlID is called directly here, so unlike the other entities the box does not get id 0
        ' during block editing.
        Dim newSolid3d As New Solid3d(verticescoord, surfaceelemstotal, DrawPt, GeometryHelpers.GetGlID(), layer, AciColor, LWeight) With {
            .tri = elementsdata,
            .n = normalcoord,
            .tx = texturecoord,
            .TextureName = StringTable.BoxTextureName()}

        ' BBoxupdate and regen both run before AddEntity receives the solid.
        newSolid3d.BBoxupdate()
        newSolid3d.regen()
        AddEntity(newSolid3d)

        MainForm.glControlPaint()

        MainForm.Nesne3DVar = True

        ReDim MainForm.CadPolylinePoints(0)

        ' EmptySetting receives the box texture name. Then the selection is cancelled, the 3D
        ' selection list is cleared, the view is repainted and savebackgroundimage is called.
        EmptySetting = StringTable.BoxTextureName()
        MainForm.secimiptal()
        MainForm.secilen3dObjeler.Clear()

        MainForm.glControlPaint()
        MainForm.savebackgroundimage()
    End Sub


    ''' <summary>
    ''' With DrawingMode_alt 780, a PointEnt is added and the command ends. Otherwise point 1 is
    ''' passed to etiket_ekle_point and its coordinates are logged.
    ''' </summary>
    Public Sub CreatePointEntity()
        Dim Orta As Vector = MainForm.CadPolylinePoints(1).Location

        Dim sX, sY, sZ As String
        If MainForm.DrawingMode_alt = 780 Then
            Dim layer As Layers = Nothing
            Dim AciColor As AciColor = New AciColor
            Dim cizgitipi As CizgiTipi = Nothing
            ' LWeight starts at 1 here, not -1 as elsewhere, before ReadActiveLayerStyle is
            ' called.
            Dim LWeight As LineWeight = 1
            ReadActiveLayerStyle(layer, AciColor, cizgitipi, LWeight)

            Dim PtNew As New PointEnt(MainForm.CadPolylinePoints(1).Location, 0, GeometryHelpers.GetGlID, layer, AciColor, LWeight)
            PtNew.TypeAlt = 780
            PtNew.BBoxupdate()
            PtNew.regen()
            AddEntity(PtNew)


            MainForm.DrawingMode = 0
            MainForm.DrawingMode_alt = 0


            ReDim MainForm.CadPolylinePoints(0)
        Else
            MainForm.etiket_ekle_point(Orta)

            ' X, Y and Z use the same cached formatting as the other readouts and are joined with
            ' CachedString658 between them.
            sX = Replace(Format(MainForm.CadPolylinePoints(1).Location.X, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)
            sY = Replace(Format(MainForm.CadPolylinePoints(1).Location.Y, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)
            sZ = Replace(Format(MainForm.CadPolylinePoints(1).Location.Z, StringTable.CachedString424()), StringTable.CachedString425(), StringTable.CachedString426(), , , vbTextCompare)

            MainForm.KomutCollection.Add(CadCommandHelper.GetCommandLineText() & StringTable.CommandPrefix() & sX & StringTable.CachedString658() & sY & StringTable.CachedString658() & sZ)
            CadCommandHelper.ShowCommandTooltips()

            MainForm.savebackgroundimage()
            ' DrawingMode becomes 5 rather than 0 as in the 780 branch, while the picks are
            ' cleared as there.
            MainForm.DrawingMode = 5
            ReDim MainForm.CadPolylinePoints(0)
        End If

    End Sub

End Module
End Namespace
