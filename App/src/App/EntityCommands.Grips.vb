' Builds the grip handles for one selected drawing entity and appends them to the shared
' RibbonSetup.MainForm.SecimGrips list. AddGrips branches on the entity's numeric Type, casts it
' to its concrete class, and adds one SecimInfo per grip carrying the entity handle (ObjeNo), a
' grip number and a position. Polyline and image edge midpoints are marked Type 1 and also carry a
' second index (Gripno2) naming the vertex or corner at the other end of the edge. Types 51 and 48
' also clear and replace the current selection, and Insert also hands data to the Edsobj and
' planlamaobj objects of the main window. Option Compare Text makes the string equality tests in
' the Insert branch case-insensitive.
Option Compare Text

Namespace App
Partial Module EntityCommands
    ''' <summary>
    ''' Appends grips for w to the shared grip list, or adds nothing when the list is already over
    ''' the cap or the type is excluded or unlisted.
    ''' </summary>
    Public Sub AddGrips(ByVal w As ObjLib.Entity)
        ' The cap is checked once, before any grip is added. A list holding 100 grips still
        ' passes, and one polyline can then push it well past 100.
        Dim SecimGripMax As Integer = 100
        If Not RibbonSetup.MainForm.SecimGrips.Count > SecimGripMax Then
            ' Every grip created below is tagged with this handle, so grips from several entities
            ' can share the list and still be traced back.
            Dim Objeki = w.Handle

            Select Case w.Type
                ' These types get no grips at all; the empty Case stops them from reaching the
                ' inner Select.
                Case 12, 120, 121, 123
                Case Else
                    Select Case w.Type
                        ' A point gets a single grip, numbered 0, at its stored coordinates.
                        Case 2 ' Point
                            Dim Secim As ObjLib.PointEnt = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt.X = Secim._x
                            GripNoktasi.Pt.Y = Secim._y
                            GripNoktasi.Pt.Z = Secim._z
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)

                        ' A line gets grips 1 and 2 at its ends and grip 3 at its midpoint. For
                        ' example, ends (0,0,0) and (4,2,0) give grip 3 at (2,1,0).
                        Case 1 ' Line
                            Dim Secim As ObjLib.Line = w
                            For i = 1 To 3
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                Select Case i
                                    Case 1
                                        GripNoktasi.Pt = Secim.StartPt
                                    Case 2
                                        GripNoktasi.Pt = Secim.EndPt
                                    Case 3
                                        GripNoktasi.Pt = New ObjLib.Vector((Secim.StartPt.X + Secim.EndPt.X) / 2, (Secim.StartPt.Y + Secim.EndPt.Y) / 2, (Secim.StartPt.Z + Secim.EndPt.Z) / 2)
                                End Select
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        ' Unlike Line, this type numbers its grips from 0 and has no midpoint
                        ' grip: 0 is StartPt and 1 is EndPt.
                        Case 41 ' RayLine
                            Dim Secim As ObjLib.RayLine = w
                            For i = 0 To 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                Select Case i
                                    Case 0
                                        GripNoktasi.Pt = Secim.StartPt
                                    Case 1
                                        GripNoktasi.Pt = Secim.EndPt
                                End Select
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        ' Same layout as RayLine: grip 0 on StartPt and grip 1 on EndPt.
                        Case 42 ' ConstLine
                            Dim Secim As ObjLib.ConstLine = w
                            For i = 0 To 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                Select Case i
                                    Case 0
                                        GripNoktasi.Pt = Secim.StartPt
                                    Case 1
                                        GripNoktasi.Pt = Secim.EndPt
                                End Select
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        Case 3, 47, 51, 501, 760, 765 ' PolyLine
                            Dim Secim As ObjLib.PolyLineObj = w
                            ' For sub-type 780 only the first vertex gets a grip, numbered 1 and
                            ' with Type 0. Exit Select then skips the perimeter, selection and
                            ' vertex/midpoint steps below.
                            If w.TypeAlt = 780 Then
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = 1
                                GripNoktasi.Pt = Secim.Points(0).Location
                                GripNoktasi.Type = 0
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                                Exit Select
                            End If
                            ' Sums the segment lengths in vertex order and adds the closing
                            ' segment only when Closed is set. For a closed unit square this gives
                            ' 4; open, it gives 3.
                            Dim perimeter As Double = 0
                            For i = 0 To Secim.Points.Count - 1
                                If Not i = Secim.Points.Count - 1 Then
                                    perimeter += (Secim.Points(i).Location - Secim.Points(i + 1).Location).Lenght
                                Else
                                    If Secim.Closed Then
                                        perimeter += (Secim.Points(i).Location - Secim.Points(0).Location).Lenght
                                    End If
                                End If
                            Next

                            ' Type 51 gets no grips. Instead it clears the current selection and
                            ' makes this polyline the single selected line, both through ENHObj
                            ' and through the page's SecilenCizgiler handle list.
                            If w.Type = 51 Then
                                RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                                RibbonSetup.MainForm.secimiptal()
                                My.Forms.MainWindow.ENHObj.ChangeDirekClosedPolySeleceted = Nothing
                                My.Forms.MainWindow.ENHObj.ChangeDirekPoliSelected = Nothing
                                My.Forms.MainWindow.ENHObj.ChangeDirekPoliSelected = w
                                w.Selected = True
                                RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(w.Handle)
                            End If
                            If w.Type = 51 Then Exit Select

                            ' Vertex grips are 1-based: vertex i gets GripNo i+1 and the default
                            ' Type.
                            Dim Cent As New ObjLib.Vector
                            For i = 0 To Secim.Points.Count - 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i + 1 'noktalar için
                                GripNoktasi.Pt = Secim.Points(i).Location
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                                Cent += Secim.Points(i).Location
                            Next

                            ' Midpoint grips have Type 1, GripNo i and Gripno2 set to the next
                            ' vertex index, both 0-based. A closed 3-vertex polyline gets pairs
                            ' (0,1), (1,2) and (2,0).
                            For i = 0 To Secim.Points.Count - 1
                                Dim sInt As Integer = i + 1
                                'Orta Noktalar için
                                If i = Secim.Points.Count - 1 Then
                                    sInt = 0
                                    If Not Secim._Closed Then Exit Select
                                End If
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i

                                GripNoktasi.Gripno2 = sInt
                                GripNoktasi.Type = 1


                                ' A straight segment (Bulge 0) uses the plain average of its two
                                ' vertices. An arc segment asks getBulgeMidPoint, which is given
                                ' the same two vertex indices.
                                If Secim.Points(i).Bulge = 0 Then
                                    GripNoktasi.Pt = (Secim.Points(i).Location + Secim.Points(sInt).Location) / 2
                                Else
                                    GripNoktasi.Pt = Secim.getBulgeMidPoint(GripNoktasi.GripNo, GripNoktasi.Gripno2)
                                End If
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        ' A Direk clears the existing selection and becomes the only selected
                        ' line. It gets one grip, numbered 0, at StartPt with Z forced to 0.
                        Case 48 ' Direk
                            Dim Secim As ObjLib.Direk = w
                            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
                            RibbonSetup.MainForm.secimiptal()
                            ' ENHObj may be absent here, so its fields are only reset when it
                            ' exists. The grip and selection steps still run either way.
                            If My.Forms.MainWindow.ENHObj IsNot Nothing Then
                                My.Forms.MainWindow.ENHObj.ChangeDirekClosedPolySeleceted = Nothing
                                My.Forms.MainWindow.ENHObj.ChangeDirekPoliSelected = Nothing
                            End If
                            Secim.Selected = True
                            Dim handl = Secim.Handle
                            RibbonSetup.MainForm.activePage.SecilenCizgiler.Add(handl)
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt.X = Secim.StartPt.X
                            GripNoktasi.Pt.Y = Secim.StartPt.Y
                            GripNoktasi.Pt.Z = 0
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            ' Everything past this point needs ENHObj. Each Exit Select leaves
                            ' after the grip has already been added, so only the highlighting is
                            ' skipped.
                            If My.Forms.MainWindow.ENHObj Is Nothing Then Exit Select
                            My.Forms.MainWindow.ENHObj.ChangeDirekClosedPolySeleceted = Secim
                            ' DirekSablonSecildi picks which inner collection receives the
                            ' highlight. Only the highlighted collection is also given the
                            ' entity's SablonEgrisi.
                            If Not Secim.DirekSablonSecildi Then
                                If My.Forms.MainWindow.ENHObj.Getinnercollection Is Nothing Then Exit Select
                                My.Forms.MainWindow.ENHObj.Getinnercollection.ChangeHighlightSablonLines = Secim
                            Else
                                If My.Forms.MainWindow.ENHObj.GetHighlightedInnerCollection Is Nothing Then Exit Select
                                My.Forms.MainWindow.ENHObj.GetHighlightedInnerCollection.ChangeHighlightSablonLines = Secim
                                My.Forms.MainWindow.ENHObj.GetHighlightedInnerCollection.ChangeSablonEgrisi = Secim.SablonEgrisi
                            End If
                        ' Only vertex grips (GripNo 1 to Count) are made; unlike polylines there
                        ' are no midpoint grips.
                        Case 13 ' MultiLine
                            Dim Secim As ObjLib.MultiLine = w
                            Dim Cent As New ObjLib.Vector
                            For i = 0 To Secim.Points.Count - 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i + 1 'noktalar için
                                GripNoktasi.Pt = Secim.Points(i).Location
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                                Cent += Secim.Points(i).Location
                            Next
                        ' Same 1-based vertex-grip numbering as MultiLine, taken from the spline's
                        ' Points list.
                        Case 14 ' Spline
                            Dim Secim As ObjLib.Spline = w
                            Dim Cent As New ObjLib.Vector
                            For i = 0 To Secim.Points.Count - 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i + 1 'noktalar için
                                GripNoktasi.Pt = Secim.Points(i).Location
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                                Cent += Secim.Points(i).Location
                            Next
                        ' The four axis-end grips are 1 to 4 and the centre is grip 0. nx is the
                        ' unit direction of m_MajorAxisPt, and ny comes from crossProduct with the
                        ' Z axis, which the original comment calls building the normal.
                        Case 45 ' Ellipse
                            Dim prm As ObjLib.Ellipse = w
                            Dim nx As ObjLib.Vector = prm.m_MajorAxisPt.norm
                            Dim ny As ObjLib.Vector
                            ny = nx.crossProduct(New ObjLib.Vector(0, 0, 1), nx) ' normal olusturuyoruz
                            Dim MajorRadius As Double = prm.m_MajorAxisPt.norm2 / 2.0
                            ' For example, MajorRadius 5 and Ratio 0.5 give MinorRadius 5 * 0.5 *
                            ' 2 = 5.
                            Dim MinorRadius As Double = MajorRadius * prm.Ratio * 2.0
                            Dim pt(3) As ObjLib.Vector
                            ' Grips 1 and 2 lie at the two ends of the major axis and grips 3 and
                            ' 4 at the two ends of the minor axis, each measured from m_center.
                            pt(0) = prm.m_center + MajorRadius * nx
                            pt(1) = prm.m_center - MajorRadius * nx
                            pt(2) = prm.m_center + MinorRadius * ny
                            pt(3) = prm.m_center - MinorRadius * ny
                            For i = 0 To 3
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i + 1 'noktalar için
                                GripNoktasi.Pt = pt(i)
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                            Dim Cent As ObjLib.Vector = prm.m_center
                            Dim GripNoktasi1 As New ObjLib.SecimInfo
                            GripNoktasi1.ObjeNo = Objeki
                            GripNoktasi1.GripNo = 0
                            GripNoktasi1.Pt = Cent
                            ' The centre grip is flattened to Z = 0, while the axis grips keep
                            ' whatever Z m_center carries.
                            GripNoktasi1.Pt.Z = 0
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi1)
                        ' A hatch gets a single grip, numbered 0, at its Origin.
                        Case 10 ' Hatch
                            Dim Secim As ObjLib.Hatch = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt = Secim.Origin
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        Case 11 ' TableObject
                            ' Declared as Object, so Origin is resolved by late binding at run
                            ' time; a missing member raises an exception here instead of a compile
                            ' error.
                            Dim Secim As Object = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt = Secim.Origin
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        Case 40 ' Image
                            Dim Secim As ObjLib.Images = w
                            Dim cent1 As New ObjLib.Vector(Secim.BOundingBox.X, Secim.BOundingBox.Y, 0)
                            Dim basla As ObjLib.Vector = Secim._origin
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            ' GetRealBoundingBox is given the four array slots to receive the
                            ' image's corners. Those corners become grips 1 to 4, in order.
                            Dim pointss() As ObjLib.Vector = New ObjLib.Vector(3) {}
                            Secim.GetRealBoundingBox(pointss(0), pointss(1), pointss(2), pointss(3))
                            ' The loop runs 1 to 4, so grip i takes corner i-1 with only X and Y
                            ' copied, and the origin branch is not reached.
                            For i = 1 To 4
                                GripNoktasi = New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                If (i = 0) Then
                                    GripNoktasi.Pt = basla
                                Else
                                    GripNoktasi.Pt.X = pointss(i - 1).X
                                    GripNoktasi.Pt.Y = pointss(i - 1).Y
                                End If
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                            ' Edge midpoints have Type 1 and GripNo 5 to 8, each paired through
                            ' Gripno2 with the next edge grip. The last one wraps back to 5.
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.Type = 1
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 5
                            GripNoktasi.Gripno2 = 6
                            GripNoktasi.Pt.X = (pointss(0).X + pointss(1).X) / 2
                            GripNoktasi.Pt.Y = (pointss(0).Y + pointss(1).Y) / 2
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)

                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.Type = 1
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 6
                            GripNoktasi.Gripno2 = 7
                            GripNoktasi.Pt.X = (pointss(1).X + pointss(2).X) / 2
                            GripNoktasi.Pt.Y = (pointss(1).Y + pointss(2).Y) / 2
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)

                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.Type = 1
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 7
                            GripNoktasi.Gripno2 = 8
                            GripNoktasi.Pt.X = (pointss(2).X + pointss(3).X) / 2
                            GripNoktasi.Pt.Y = (pointss(2).Y + pointss(3).Y) / 2
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)

                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.Type = 1
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 8
                            GripNoktasi.Gripno2 = 5
                            GripNoktasi.Pt.X = (pointss(0).X + pointss(3).X) / 2
                            GripNoktasi.Pt.Y = (pointss(0).Y + pointss(3).Y) / 2
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)

                        ' Grip 0 is the centre, and grips 1 to 4 are the left, right, bottom and
                        ' top quadrant points. For example, centre (10,0) and radius 2 give (8,0),
                        ' (12,0), (10,-2) and (10,2).
                        Case 4 ' Circle
                            Dim Secim As ObjLib.Circle = w
                            For i = 0 To 4
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                Select Case i
                                    Case 0
                                        GripNoktasi.Pt = Secim.Center
                                    Case 1
                                        GripNoktasi.Pt.X = Secim.Center.X - Secim._radius
                                        GripNoktasi.Pt.Y = Secim.Center.Y
                                    Case 2
                                        GripNoktasi.Pt.X = Secim.Center.X + Secim._radius
                                        GripNoktasi.Pt.Y = Secim.Center.Y
                                    Case 3
                                        GripNoktasi.Pt.X = Secim.Center.X
                                        GripNoktasi.Pt.Y = Secim.Center.Y - Secim._radius
                                    Case 4
                                        GripNoktasi.Pt.X = Secim.Center.X
                                        GripNoktasi.Pt.Y = Secim.Center.Y + Secim._radius
                                End Select
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        ' Grips are 0 centre, 1 start, 2 angular midpoint and 3 end. The angles go
                        ' through Math.Cos/Sin and are therefore in radians.
                        Case 44 ' Arc
                            Dim Secim As ObjLib.Arc = w
                            Dim StartPt As New ObjLib.Vector
                            Dim MidPt As New ObjLib.Vector
                            Dim EndPt As New ObjLib.Vector
                            StartPt.X = Secim.Center.X + Secim._Radius * Math.Cos(Secim._StartAngle)
                            StartPt.Y = Secim.Center.Y + Secim._Radius * Math.Sin(Secim._StartAngle)
                            ' When the start angle is below the end angle, the arc does not pass
                            ' angle 0, and the midpoint angle is the plain average of the two.
                            If Secim._StartAngle < Secim._EndAngle Then ' if arc is not crossing th x-axis
                                MidPt.X = Secim.Center.X + Secim._Radius * Math.Cos((Secim._StartAngle + Secim._EndAngle) / 2)
                                MidPt.Y = Secim.Center.Y + Secim._Radius * Math.Sin((Secim._StartAngle + Secim._EndAngle) / 2)
                            Else
                                ' Otherwise act = start + (2π − start + end)/2, the middle of the
                                ' span that wraps through 0. For example, start 3π/2 and end π/2
                                ' give act = 2π, which is the point at angle 0.
                                Dim diff As Double = (Math.PI * 2 - Secim._StartAngle) / 2.0
                                Dim act As Double = Secim._StartAngle + diff + Secim._EndAngle / 2.0
                                MidPt.X = Secim.Center.X + Secim._Radius * Math.Cos(act)
                                MidPt.Y = Secim.Center.Y + Secim._Radius * Math.Sin(act)

                            End If
                            ' The start and end points get only X and Y; their Z stays at the new
                            ' Vector's default.
                            EndPt.X = Secim.Center.X + Secim._Radius * Math.Cos(Secim._EndAngle)
                            EndPt.Y = Secim.Center.Y + Secim._Radius * Math.Sin(Secim._EndAngle)
                            For i = 0 To 3
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i
                                Select Case i
                                    Case 0
                                        GripNoktasi.Pt = Secim.Center
                                    Case 1
                                        GripNoktasi.Pt = StartPt
                                    Case 2
                                        GripNoktasi.Pt = MidPt
                                    Case 3
                                        GripNoktasi.Pt = EndPt
                                End Select
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            Next
                        ' A single-line text gets one grip, numbered 0, at its Origin.
                        Case 7 ' Text
                            Dim Secim As ObjLib.TextObj = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt = Secim.Origin
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        ' An MText gets grip 0 at its Origin and grip 2 at the midpoint of corners
                        ' 1 and 2 from GetRealBoundingBox. This branch also clears
                        ' RibbonSetup.UiFont.
                        Case 8 ' MText
                            Dim Secim As ObjLib.TextObj = w
                            Dim destination As Drawing.RectangleF = Secim.BOundingBox
                            RibbonSetup.UiFont = Nothing
                            Dim width As Double = destination.Width
                            Dim height As Double = destination.Height
                            Dim cent1 As New ObjLib.Vector(Secim.BOundingBox.X, Secim.BOundingBox.Y, 0)
                            Dim basla As ObjLib.Vector = Secim.Origin
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            Dim pointss() As ObjLib.Vector = New ObjLib.Vector(3) {}
                            Secim.GetRealBoundingBox(pointss(0), pointss(1), pointss(2), pointss(3))
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt = basla
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 2
                            GripNoktasi.Pt = (pointss(1) + pointss(2)) / 2
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        ' A block insert gets one grip, numbered 0, at its Origin, and then its
                        ' data is offered to the Edsobj and planlamaobj objects when they exist.
                        Case 9 ' Insert
                            Dim Secim As ObjLib.BlockInsert = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 0
                            GripNoktasi.Pt = Secim.Origin
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            If My.Forms.MainWindow.Edsobj IsNot Nothing Then My.Forms.MainWindow.Edsobj.checkXdataBlock(Secim)
                            If My.Forms.MainWindow.planlamaobj IsNot Nothing Then
                                ' Only sub-type 761 inserts are checked. The InsertTip attribute's
                                ' default value is compared, case-insensitively, against the
                                ' listed names.
                                If (Secim.TypeAlt = 761) Then
                                    Dim Name As String = Secim.Attributes(InsertTip).DefaultValue
                                    If Name = Direkler OrElse Name = TrafoDirek OrElse Name = TrafoMerkezi OrElse Name = Pano OrElse Name = TrafoAyak Then
                                        ' Any exception from reading InsertTuru or from the two
                                        ' planlamaobj assignments is discarded, so the grip added
                                        ' above stays in place.
                                        Try
                                            My.Forms.MainWindow.planlamaobj.Set_BlokTipi = Secim.Attributes(InsertTuru).DefaultValue
                                            My.Forms.MainWindow.planlamaobj.Set_NoktaLoc = Secim.Origin
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If
                            End If
                        ' A leader gets 1-based vertex grips in point order.
                        Case 18 ' Leader
                            Dim Secim As ObjLib.Leader = w
                            Dim Cent As New ObjLib.Vector
                            For i = 0 To Secim.points.Count - 1
                                Dim GripNoktasi As New ObjLib.SecimInfo
                                GripNoktasi.ObjeNo = Objeki
                                GripNoktasi.GripNo = i + 1 'noktalar için
                                GripNoktasi.Pt = Secim.points(i).Location
                                RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                                Cent += Secim.points(i).Location
                                ' When the leader's TypeAlt is 1 or 2, the loop stops after the
                                ' second point, so such leaders show at most two grips (1 and 2).
                                If (Secim.TypeAlt = 1 Or Secim.TypeAlt = 2) AndAlso (w.TypeAlt <> 0 And i = 1) Then
                                    Exit For
                                End If
                            Next
                        ' These types are handled late-bound. Grip 1 is placed at ParcaMerkezi,
                        ' grip 2 at Normal and grip 3 at Location, each read from the object at
                        ' run time.
                        Case 19, 190
                            Dim Secim As Object = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 1
                            GripNoktasi.Pt = Secim.ParcaMerkezi()

                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 2
                            GripNoktasi.Pt = Secim.Normal()
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                            GripNoktasi = New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 3
                            GripNoktasi.Pt = Secim.Location()
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        ' Only the Location grip is made, and it keeps number 3, matching the
                        ' Location grip of types 19 and 190.
                        Case 191, 192
                            Dim Secim As Object = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 3
                            GripNoktasi.Pt = Secim.Location()
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                        ' Same single Location grip, numbered 3, as types 191 and 192.
                        Case 193
                            Dim Secim As Object = w
                            Dim GripNoktasi As New ObjLib.SecimInfo
                            GripNoktasi.ObjeNo = Objeki
                            GripNoktasi.GripNo = 3
                            GripNoktasi.Pt = Secim.Location()
                            RibbonSetup.MainForm.SecimGrips.Add(GripNoktasi)
                    End Select
            End Select
        End If ' Grips overflow
    End Sub
End Module
End Namespace
