' Draws the live measurement feedback shown while a drawing command runs: distances, angles, arcs
' and a dimension line between the last picked point and the cursor. DrawDynamicDimension reads
' the pending points, cursor and tracking state from RibbonSetup.MainForm, picks a branch by
' DrawingMode (and, for parallel lines, by DrawingMode_alt) and passes the numbers to
' DrawCoordinateLabels, DrawPromptText, DrawAngleDimension, DrawLinearDimension, DrawArc or
' DrawDimensionLine. DrawDimensionLine also constrains input: it rewrites MainForm.newMousePt from
' the typed length and angle, stores DimStartPoint and DimEndPoint, and may move and focus the
' TextDegerGirisi edit box. Both methods make immediate-mode OpenGL calls, so they need a current
' GL context.
Option Compare Text
Imports Tao.OpenGl
Imports System.Math
Imports ObjLib
Imports App.Resources

Namespace App
Partial Module CanvasDrawing
    ''' <summary>
    ''' Called once per redraw. It leaves line width 1 and the dynamic-dimension colour set for
    ''' whatever it draws. Every branch measures between sonpt (the reference point) and cizpt (the
    ''' cursor), unless tracking overrides them.
    ''' </summary>
    Public Sub DrawDynamicDimension()
        ' While panning or while dynCizimGeciciiptal is set, nothing is drawn and no GL state is
        ' changed.
        If (RibbonSetup.MainForm.pan) Then Exit Sub
        If (RibbonSetup.MainForm.dynCizimGeciciiptal) Then Exit Sub
        Gl.glLineWidth(1)
        Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)
        Dim sonpt As Vector, cizpt As Vector, inputDist As Double, ptSayisi As Integer
        ' By default the cursor is the moving end. sonpt is the last picked point, and it stays
        ' unassigned when no points exist yet.
        cizpt = RibbonSetup.MainForm.newMousePt
        ptSayisi = RibbonSetup.MainForm.CadPolylinePoints.Count
        If ptSayisi > 0 Then
            sonpt = (RibbonSetup.MainForm.CadPolylinePoints(ptSayisi - 1).Location)
        End If
        ' Object tracking takes priority: the first tracked entry supplies both ends of the
        ' measurement, replacing the picked point and the cursor.
        If RibbonSetup.MainForm.OTrackPtler.Count > 0 Then
            sonpt = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(0)).Pt
            cizpt = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(0)).Pt2
            Gl.glEnable(GL.GL_LINE_STIPPLE)
            ' Stipple factor 3 with the alternating bit pattern gives dashed tracking lines. The
            ' stipple is switched off again after the loop so later geometry is solid.
            Gl.glLineStipple(3, &HAAAA)
            ' Each tracked entry gets its own dashed line from Pt to Pt2, not only the first one
            ' used for measuring.
            For i As Integer = 0 To RibbonSetup.MainForm.OTrackPtler.Count - 1
                Dim secilenPT As Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(i)).Pt
                Dim secilenPT2 As Vector = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(i)).Pt2
                If RibbonSetup.MainForm.OsnapType = Osnap.parallel Then
                    secilenPT2 = RibbonSetup.MainForm.SecimOTracks(RibbonSetup.MainForm.OTrackPtler(i)).Pt2

                End If
                Gl.glLineWidth(1)
                Gl.glBegin(GL.GL_LINES)
                Gl.glVertex3d(secilenPT.X, secilenPT.Y, secilenPT.Z)
                Gl.glVertex3d(secilenPT2.X, secilenPT2.Y, secilenPT2.Z)
                Gl.glEnd()
            Next
            Gl.glDisable(GL.GL_LINE_STIPPLE)
        End If
        'section dynamic dimensions (cases)
        If RibbonSetup.MainForm.polarVar Then RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.Bk()
        Select Case RibbonSetup.MainForm.DrawingMode
            Case DrawingMode.BasitCizgi
                ' ptSayisi is the number of picked points read at the top of this method. With one
                ' point, only the cursor coordinates are shown.
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                ElseIf ptSayisi = 2 Then
                    ' A typed length is shown only when PrimaryInput is locked and its text
                    ' differs from StringTable.BJ(). Otherwise the live cursor distance is shown.
                    ' Val returns 0 for non-numeric text.
                    If StringTable.BJ() <> CadCommandHelper.PrimaryInput.Text And CadCommandHelper.PrimaryInput.Lock Then
                        inputDist = Val(CadCommandHelper.PrimaryInput.Text)
                    Else
                        inputDist = (sonpt - cizpt).Lenght
                    End If
                    Dim girdi As String = Math.Round(inputDist, 2) & StringTable.CachedString647()
                    DrawPromptText(cizpt, girdi)
                Else
                    ' The angle is drawn against CadPolylinePoints(1) and is suppressed while
                    ' polar mode or tracking is active. Tag is replaced so DrawDimensionLine will
                    ' not treat this as the polar case.
                    If (RibbonSetup.MainForm.polarVar = False And RibbonSetup.MainForm.OTrackPtler.Count = 0) Then

                        RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.GetString1079()
                        sonpt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
                        DrawAngleDimension(cizpt, sonpt, 0)
                    End If
                    Exit Sub
                End If
            Case DrawingMode.Circle1Center, DrawingMode.Daire2Nokta, DrawingMode.Daire3Nokta, DrawingMode.Ellipse2P, DrawingMode.Ellipse3P
                ' When Flag_Polyline is in 90..94, the raw distance is shown unrounded and nothing
                ' else is drawn for this mode.
                If RibbonSetup.MainForm.Flag_Polyline >= 90 And RibbonSetup.MainForm.Flag_Polyline <= 94 Then
                    inputDist = (cizpt - sonpt).Lenght
                    DrawPromptText(cizpt, inputDist & StringTable.CachedString647())
                    Exit Sub
                End If
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                    Exit Sub
                End If
                ' DrawingMode_alt below 2, or exactly 756, gets a full dimension line. Any other
                ' sub-mode only has its Tag replaced.
                If RibbonSetup.MainForm.DrawingMode_alt < 2 Or RibbonSetup.MainForm.DrawingMode_alt = 756 Then
                    DrawDimensionLine(cizpt, sonpt)
                Else
                    RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.GetString1079()
                End If
                If (RibbonSetup.MainForm.polarVar = False And RibbonSetup.MainForm.OTrackPtler.Count = 0) Then
                    DrawAngleDimension(cizpt, sonpt, 0)
                End If

                Exit Sub
            Case DrawingMode.Daire_Diameter
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                Else
                    If RibbonSetup.MainForm.CadPolylinePoints.Count() = 3 Then
                        ' With three points, the reference becomes the midpoint of points 1 and 2,
                        ' so the label is the distance from that midpoint. Example: points (0,0)
                        ' and (10,0) give (5,0), and a cursor at (5,4) shows 4.
                        sonpt = (RibbonSetup.MainForm.CadPolylinePoints(1).Location + RibbonSetup.MainForm.CadPolylinePoints(2).Location) / 2
                    End If
                    Dim cevap As String = Math.Round((cizpt - sonpt).Lenght, 2) & StringTable.CachedString647()
                    DrawPromptText(cizpt, cevap)
                End If
            Case DrawingMode.Polyline
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                Else
                    DrawLinearDimension(cizpt, sonpt)
                End If
            Case DrawingMode.ParalelCizgi
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                    Exit Sub
                End If


                ' DrawingMode_alt picks which parallel-line sub-step is being measured. Values
                ' outside 1..10 draw nothing beyond the tracking lines.
                Select Case RibbonSetup.MainForm.DrawingMode_alt
                    Case 1
                        DrawDimensionLine(cizpt, sonpt)
                    Case 2
                        ' Once three points exist, the angle is measured at point 2 from the edge
                        ' running toward point 1. Before that, a plain dimension line is drawn
                        ' from the last point.
                        If RibbonSetup.MainForm.CadPolylinePoints.Count = 3 Then
                            sonpt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            Dim xekseni As New Vector(1, 0, 0)
                            Dim ilkKenar As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            ' GetAngle results are passed straight to DrawArc and wrapped by
                            ' adding 360, so they are handled as degrees here.
                            Dim ilkKenarAci As Double = GeometryHelpers.GetAngle(xekseni, ilkKenar.norm)
                            Dim cizilcekKenar As Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            ' Int floors the relative angle, and one +360 brings a negative result
                            ' into range. Example: edge at 300 and cursor at 30 give 30-300 =
                            ' -270, which becomes 90.
                            Dim cizilcekKenarAci As Double = Int(GeometryHelpers.GetAngle(xekseni, cizilcekKenar.norm) - ilkKenarAci)
                            If cizilcekKenarAci < 0 Then
                                cizilcekKenarAci = cizilcekKenarAci + 360
                            End If
                            Dim adim As String = cizilcekKenarAci & StringTable.CachedString1479()
                            DrawPromptText(cizpt, adim)
                            ' The arc is centred on point 2 with the cursor distance as radius. It
                            ' starts at the first edge's angle and sweeps by the shown relative
                            ' angle.
                            DrawArc(RibbonSetup.MainForm.CadPolylinePoints(2).Location, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght, ilkKenarAci, cizilcekKenarAci)
                            Exit Sub
                        Else
                            DrawDimensionLine(cizpt, sonpt)
                        End If
                    Case 3
                        If RibbonSetup.MainForm.CadPolylinePoints.Count = 3 Then
                            sonpt = RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            Dim xekseni As New Vector(1, 0, 0)
                            Dim ilkKenar As Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            Dim ilkKenarAci As Double = GeometryHelpers.GetAngle(xekseni, ilkKenar.norm)
                            Dim cizilcekKenar As Vector = RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location
                            ' Unlike case 2, this angle is absolute from the x axis, so the arc
                            ' starts at 0.
                            Dim cizilcekKenarAci As Double = Int(GeometryHelpers.GetAngle(xekseni, cizilcekKenar.norm))
                            If cizilcekKenarAci < 0 Then
                                cizilcekKenarAci = cizilcekKenarAci + 360
                            End If
                            DrawPromptText(cizpt, cizilcekKenarAci & StringTable.CachedString1479())
                            DrawArc(RibbonSetup.MainForm.CadPolylinePoints(2).Location, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght, 0, cizilcekKenarAci)
                            Exit Sub
                        Else
                            DrawDimensionLine(cizpt, sonpt)

                        End If

                    Case 4
                        ' Distance from point 1 to the cursor. This case does not check the point
                        ' count.
                        Dim cevap As Double = Math.Round((cizpt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght, 2)

                        DrawPromptText(cizpt, cevap & StringTable.CachedString647)
                    Case 5
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 3 Then
                            DrawCoordinateLabels(cizpt)

                            Exit Sub
                        End If
                        ' The signed angle between the point1→point2 direction and the
                        ' point1→cursor direction. It is rounded but not wrapped, so it can be
                        ' negative.
                        Dim ilkcizgiAcisi As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                        Dim agac = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm) - ilkcizgiAcisi
                        DrawPromptText(cizpt, Math.Round(agac, 2) & StringTable.CachedString1479)

                        Gl.glEnable(GL.GL_LINE_STIPPLE)
                        ' The preview arc from RubberBandPreview.age is drawn at half its radius.
                        ' Its start and end angles are converted from radians to degrees because
                        ' DrawArc takes degrees.
                        DrawArc(RubberBandPreview.age.Center, RubberBandPreview.age._Radius / 2, RubberBandPreview.age._StartAngle * 180 / Math.PI, (RubberBandPreview.age._EndAngle - RubberBandPreview.age._StartAngle) * 180 / Math.PI)
                        ' Two dashed radii from the arc centre to points 1 and 2 frame the angle
                        ' being shown.
                        Gl.glBegin(GL.GL_LINES)
                        Gl.glVertex3f(RubberBandPreview.age.Center.X, RubberBandPreview.age.Center.Y, 0)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)

                        Gl.glVertex3f(RubberBandPreview.age.Center.X, RubberBandPreview.age.Center.Y, 0)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)

                        Gl.glEnd()
                        Gl.glDisable(GL.GL_LINE_STIPPLE)
                    Case 6
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 3 Then
                            DrawCoordinateLabels(cizpt)
                            Exit Sub
                        End If
                        ' Absolute direction of the cursor as seen from point 1, drawn as an arc
                        ' from 0 with the cursor distance as radius.
                        Dim ilkcizgiAcisi As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                        Dim cizilcekAci As String = Math.Round(ilkcizgiAcisi, 2) & StringTable.CachedString1479
                        DrawPromptText(cizpt, cizilcekAci)
                        DrawArc(RibbonSetup.MainForm.CadPolylinePoints(1).Location, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght, 0, ilkcizgiAcisi)
                    Case 7
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 3 Then
                            DrawCoordinateLabels(cizpt)
                            Exit Sub
                        End If
                        ' Shows the length from point 2 to the cursor.
                        Dim ikinciCizgiAcidaOlmayanKenar As Double = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght
                        Dim cizilcekKenar As String = Math.Round(ikinciCizgiAcidaOlmayanKenar, 2) & StringTable.CachedString647
                        DrawPromptText(cizpt, cizilcekKenar)
                    Case 8
                        ' Same display as case 5, but it needs four picked points before the angle
                        ' appears.
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 4 Then
                            DrawCoordinateLabels(cizpt)
                            Exit Sub
                        End If
                        Dim ilkcizgiAcisi As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                        Dim agac = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm) - ilkcizgiAcisi
                        DrawPromptText(cizpt, Math.Round(agac, 2) & StringTable.CachedString1479)

                        Gl.glEnable(GL.GL_LINE_STIPPLE)
                        DrawArc(RubberBandPreview.age.Center, RubberBandPreview.age._Radius / 2, RubberBandPreview.age._StartAngle * 180 / Math.PI, (RubberBandPreview.age._EndAngle - RubberBandPreview.age._StartAngle) * 180 / Math.PI)
                        Gl.glBegin(GL.GL_LINES)
                        Gl.glVertex3f(RubberBandPreview.age.Center.X, RubberBandPreview.age.Center.Y, 0)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, 0)

                        Gl.glVertex3f(RubberBandPreview.age.Center.X, RubberBandPreview.age.Center.Y, 0)
                        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(2).Location.X, RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y, 0)

                        Gl.glEnd()
                        Gl.glDisable(GL.GL_LINE_STIPPLE)
                    Case 9
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 3 Then
                            DrawCoordinateLabels(cizpt)
                            Exit Sub
                        End If
                        Dim ilkcizgiAcisi As Double = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                        DrawPromptText(cizpt, Math.Round(ilkcizgiAcisi, 2) & StringTable.CachedString1479)
                        DrawArc(RibbonSetup.MainForm.CadPolylinePoints(1).Location, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght, 0, ilkcizgiAcisi)
                    Case 10
                        If RibbonSetup.MainForm.CadPolylinePoints.Count() < 3 Then
                            DrawCoordinateLabels(cizpt)
                            Exit Sub
                        End If
                        Dim ikinciCizgiAcidaOlmayanKenar As Double = (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght
                        DrawPromptText(cizpt, Math.Round(ikinciCizgiAcidaOlmayanKenar, 2) & StringTable.CachedString647)

                End Select


            ' These modes share the length logic of the two-point simple-line case. They show a
            ' length for any point count other than one.
            Case DrawingMode.BasitCizgi_Normal, DrawingMode.Dik_Cizgi, DrawingMode.Dik_Cizgi1, DrawingMode.DikCizgiNoktadan, DrawingMode.KonumCizgi
                If ptSayisi = 1 Then
                    DrawCoordinateLabels(cizpt)
                Else
                    If StringTable.BJ() <> CadCommandHelper.PrimaryInput.Text And CadCommandHelper.PrimaryInput.Lock Then
                        inputDist = Val(CadCommandHelper.PrimaryInput.Text)
                    Else
                        inputDist = (sonpt - cizpt).Lenght
                    End If
                    DrawPromptText(cizpt, Math.Round(inputDist, 2) & StringTable.CachedString647())
                End If
            Case DrawingMode.Kutu, DrawingMode.Ayna
                'noktalar sonpt veya CadPolyLinePoints 4 nokta kutu icin
                Dim xekseni As Vector = New Vector(1, 0, 0)
                ' For box and mirror, the absolute angle from point 1 to the cursor is truncated
                ' with Int and drawn as an arc from 0. With exactly one point, this mode draws
                ' nothing.
                If (ptSayisi <> 1) Then
                    Dim cizgiAcisi As Double = GeometryHelpers.GetAngle(xekseni, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm)
                    DrawPromptText(cizpt, Int(cizgiAcisi) & StringTable.CachedString1479())
                    DrawArc(RibbonSetup.MainForm.CadPolylinePoints(1).Location, (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).Lenght, 0, cizgiAcisi)
                    Exit Sub
                End If
            Case DrawingMode.Image_on
                If ptSayisi <> 1 Then
                    Dim ayniDegilmidir As Boolean = (CadCommandHelper.PrimaryInput.Text <> StringTable.BJ() And CadCommandHelper.PrimaryInput.Lock)

                    Dim Widthhh As Double
                    If ayniDegilmidir Then
                        Widthhh = Val(CadCommandHelper.PrimaryInput.Text)
                    Else
                        ' Without typed input, the width is 5 times norm2 of the point1→cursor
                        ' offset, divided by the viewport's screen width. Example: norm2 200 on a
                        ' 1000-pixel-wide view gives 1.
                        Dim width As Double = 5
                        Widthhh = width * (RibbonSetup.MainForm.newMousePt - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm2 / RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect.Width
                    End If
                    Dim cevap As String = Math.Round(Widthhh, 2) & StringTable.CachedString647()
                    DrawPromptText(cizpt, cevap)
                    Exit Sub
                End If
            Case DrawingMode.Daire, DrawingMode.RevisionCloud
                If ptSayisi <> 1 Then
                    ' For circles and revision clouds, the value shown is the radius: typed when
                    ' locked, otherwise the last-point-to-cursor distance.
                    Dim ayniDegilmidir As Boolean = (CadCommandHelper.PrimaryInput.Text <> StringTable.BJ() And CadCommandHelper.PrimaryInput.Lock)
                    Dim radius As Double
                    If ayniDegilmidir Then
                        radius = Val(CadCommandHelper.PrimaryInput.Text)

                    Else

                        radius = (sonpt - cizpt).Lenght

                    End If
                    DrawPromptText(cizpt, Math.Round(radius, 2) & StringTable.CachedString647())
                    Exit Sub
                End If

            Case DrawingMode.Tasi
                Dim ayniDegilmidir As Boolean
                ' Moving shows a distance only when EmptySetting equals CachedString428 and more
                ' than one point has been picked. A value equal to StringTable.Br() always exits.
                If RibbonSetup.EmptySetting = StringTable.Br() OrElse Not (RibbonSetup.EmptySetting = StringTable.CachedString428() And RibbonSetup.MainForm.CadPolylinePoints.Count > 1) Then
                    Exit Sub
                End If
                ayniDegilmidir = (CadCommandHelper.PrimaryInput.Text <> StringTable.BJ() And CadCommandHelper.PrimaryInput.Lock)
                Dim mesafe As Double
                If ayniDegilmidir Then
                    mesafe = Val(CadCommandHelper.PrimaryInput.Text)
                Else
                    mesafe = (sonpt - cizpt).Lenght
                End If

                DrawPromptText(cizpt, Math.Round(mesafe, 2) & StringTable.CachedString647())


        End Select
    End Sub
    ''' <summary>
    ''' Draws an aligned dimension from base point x toward cursor w. The length comes from
    ''' PrimaryInput when locked and non-default, otherwise |x-w|. The angle comes from
    ''' SecondaryInput when locked, otherwise the direction of w from x. It moves newMousePt to the
    ''' constrained end, so later drawing follows typed values.
    ''' </summary>
    Public Sub DrawDimensionLine(ByVal w As Vector, ByVal x As Vector)
        Gl.glColor3f(RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.X, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Y, RibbonSetup.GlobalSettings.Window_2D_Model_Space.DynamicDimLines.Z)
        Dim aci As Double, yaricap As Double
        If CadCommandHelper.PrimaryInput.Lock And (CadCommandHelper.PrimaryInput.Text <> StringTable.BJ()) Then
            yaricap = Val(CadCommandHelper.PrimaryInput.Text)
        Else
            yaricap = (x - w).Lenght
        End If
        ' A zero length gives no direction to draw along. The edit box is moved far off-screen so
        ' a stale value is not left visible.
        If yaricap = 0 Then
            RibbonSetup.MainForm.TextDegerGirisi.Left = -10000

            Exit Sub
        End If
        Dim yeniY As Vector
        If CadCommandHelper.SecondaryInput.Lock Then
            aci = Val(CadCommandHelper.SecondaryInput.Text)
        Else

            aci = GeometryHelpers.GetAngle(New Vector(1, 0, 0), (w - x).norm)
        End If
        Dim yeni As Vector
        ' The constrained end is x plus the length along the angle. Example: x=(0,0), length 10,
        ' angle 90 gives (0,10).
        yeni.X = x.X + yaricap * Cos(aci * Math.PI / 180)
        yeni.Y = x.Y + yaricap * Sin(aci * Math.PI / 180)
        ' Writing the constrained point back makes the cursor used by the rest of the frame obey
        ' the typed length and angle.
        RibbonSetup.MainForm.newMousePt = yeni
        Dim ilkkenarDikVector As Vector = (yeni - x).norm
        Dim dikVector1 As Vector
        ' Crossing the edge direction with +Z gives an in-plane perpendicular. It is negated, then
        ' flipped again for angles above 180, so which side the dimension sits on depends on the
        ' edge angle.
        dikVector1 = yeniY.crossProduct(ilkkenarDikVector, New Vector(0, 0, 1))
        yeniY = (dikVector1).norm * -1
        If aci > 180 Then yeniY = yeniY * -1
        ' The 100-unit offset is divided by ScaleFactor.X, so the extension lines' length tracks
        ' the viewport scale. DimStartPoint and DimEndPoint keep these values after the call.
        DimStartPoint = x + yeniY * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        DimEndPoint = yeni + yeniY * 100 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        ' The label defaults to the formatted norm2 of the drawn edge. Any PrimaryInput text other
        ' than StringTable.BJ() replaces it, even when not locked.
        Dim acıText As String = Format((yeni - x).norm2, StringTable.CachedString424())
        If CadCommandHelper.PrimaryInput.Text <> StringTable.BJ Then
            acıText = CadCommandHelper.PrimaryInput.Text
        End If
        Dim Distance As Double = 2 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
        ' The pixel width of the label is converted to drawing units through 2/ScaleFactor.X. This
        ' is used to centre the text on the dimension line.
        Dim TextLen As Double = TextRenderer.MeasureText(acıText, RibbonSetup.MainForm.TextDegerGirisi.Font).Width * Distance

        Gl.glEnable(GL.GL_LINE_STIPPLE)
        Gl.glLineStipple(2, &HAAAA)
        ' Marks both dimension-line ends and the constrained end with 4-pixel points.
        Gl.glPointSize(2 * 2)
        Gl.glBegin(GL.GL_POINTS)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)
        Gl.glVertex3f(yeni.X, yeni.Y, yeni.Z)
        Gl.glEnd()

        ' Draws two extension lines (from x and from the constrained end) plus the dimension line
        ' between their offset ends. All are dashed with stipple factor 2.
        Gl.glBegin(GL.GL_LINES)
        Gl.glVertex3f(x.X, x.Y, x.Z)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glVertex3f(yeni.X, yeni.Y, yeni.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)
        Gl.glVertex3f(DimStartPoint.X, DimStartPoint.Y, DimStartPoint.Z)
        Gl.glVertex3f(DimEndPoint.X, DimEndPoint.Y, DimEndPoint.Z)


        Gl.glEnd()
        Dim baslangic As Vector = (DimStartPoint + DimEndPoint) / 2

        Dim dim_parametre As Vector
        baslangic.X = baslangic.X - TextLen / 2
        ' When IsSnapEnabled is true, no label is drawn: only the stipple is switched off.
        Dim litConversion As Boolean = IsSnapEnabled


        If litConversion = False Then
            dim_parametre = ProjectToWindow(baslangic.X, baslangic.Y, 0)

            ' In the polar-tagged case the live value goes into the TextDegerGirisi box, placed 10
            ' pixels up-left of the projected label point. This happens only until
            ' TextDegerGirisiIslemYapildi is set, so the user's own typing is not overwritten.
            If RibbonSetup.MainForm.TextDegerGirisi.Tag = StringTable.Bk() Then


                If RibbonSetup.MainForm.TextDegerGirisiIslemYapildi = False Then
                    RibbonSetup.MainForm.TextDegerGirisi.Text = acıText
                    RibbonSetup.MainForm.TextDegerGirisi.Width = TextRenderer.MeasureText(acıText, RibbonSetup.MainForm.TextDegerGirisi.Font).Width
                    RibbonSetup.MainForm.TextDegerGirisi.Location = New Drawing.Point(CInt(dim_parametre.X - 10), CInt(dim_parametre.Y - 10))

                    ' Focusing and selecting the whole text lets the next keystroke replace the
                    ' suggested value.
                    RibbonSetup.MainForm.TextDegerGirisi.Focus()
                    RibbonSetup.MainForm.TextDegerGirisi.SelectionStart = 0
                    RibbonSetup.MainForm.TextDegerGirisi.SelectionLength = Len(RibbonSetup.MainForm.TextDegerGirisi.Text)
                End If

            Else
                ' Outside the polar case, the label is drawn in GL only when ORTHO is off, offset
                ' by (10,-10) screen-scaled units. StringAt2608 is appended when the length is
                ' locked.
                If RibbonSetup.MainForm.ORTHO = False Then
                    Dim BasLoc As Vector = baslangic + New Vector(10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -10 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                    If CadCommandHelper.PrimaryInput.Lock Then
                        DrawTextBox(acıText & StringTable.StringAt2608, BasLoc, 18, 1)
                    Else
                        DrawTextBox(acıText, BasLoc, 18, 1)
                    End If

                End If


            End If
            Gl.glDisable(GL.GL_LINE_STIPPLE)
            ' When not in polar mode, the command line text before its first '[' is drawn as a
            ' prompt near the cursor, offset by (30,-50) screen-scaled units.
            If RibbonSetup.MainForm.polarVar = False Then
                Dim commandlineLoc As Vector = w + New Vector(30 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, -50 / RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, 0)
                DrawTextBox(My.Forms.MainForm.CommandLine.Text.Split("["c)(0), commandlineLoc, 18, 1)
            End If

        Else
            Gl.glDisable(GL.GL_LINE_STIPPLE)
        End If
    End Sub



End Module
End Namespace
