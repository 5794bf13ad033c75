' Zooms and pans the active viewport. Every zoom first pushes the current scale and pan onto
' MainForm.ZoomCollection, keyed by the incremented ZoomSay, and RestoreZoom pops the newest entry
' back. ZoomToLayer fits the view to the bounding boxes of one layer's entities, or of all layers.
' ZoomToExtents fits the view to two corner points. Both hand the viewport to
' SceneRenderer.ApplyViewport and then redraw. When the pan passes a million units,
' ApplyVirtualPan moves every entity near the origin and records the offset in VirtualPan, which
' ZoomToLayer then takes into account. CloneBlockEntities makes world-placed copies of a block
' insert's entities.
Option Compare Text
Imports ObjLib
Namespace App
Module ZoomHelper
    ''' <summary>
    ''' The loop counts items so that only the last one added, the newest, is acted on. That entry
    ''' is removed by its ZoomIndex key, its scale and pan are put back, and the drawing is
    ''' refreshed. An empty collection does nothing, and any exception is caught and ignored.
    ''' </summary>
    Public Sub RestoreZoom()
        Try
            Dim ZoomCount2 As Integer = RibbonSetup.MainForm.ZoomCollection.Count
            Dim Sayac As Integer = 0
            For Each Eleman1 In RibbonSetup.MainForm.ZoomCollection
                Sayac = Sayac + 1
                If Sayac = ZoomCount2 Then
                    RibbonSetup.MainForm.ZoomCollection.Remove(Eleman1.ZoomIndex.ToString)
                    RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor = Eleman1.SavedScale
                    RibbonSetup.MainForm.activePage.activeViewPort.PanPt = Eleman1.SavedPan
                    RibbonSetup.MainForm.CizimListUpdate(0)
                    RibbonSetup.MainForm.glControlPaint()
                    RibbonSetup.MainForm.savebackgroundimage()
                End If
            Next Eleman1
        Catch ex As Exception
        End Try
    End Sub

#Region "      ZOOM"

    Dim zoompt1 As ObjLib.Vector
    Dim zoompt2 As ObjLib.Vector
    ''' <summary>
    ''' One undo entry: copies of the viewport's scale and pan taken before a zoom, plus the ZoomSay
    ''' number whose string form is its key in ZoomCollection.
    ''' </summary>
    Private Structure ZoomState
        Public SavedScale As ObjLib.Vector
        Public SavedPan As ObjLib.Vector
        Public ZoomIndex As Integer
    End Structure
    Dim zoomcountervar As Integer = 0
    ''' <summary>
    ''' L is a layer name or the all-layers key, and frozen layers are never measured. The order of
    ''' steps is: save the view, collect the box, adjust it for the virtual shift, set pan and
    ''' scale, apply and redraw, then point ActiveDoc1 and ViewPort(0) at the active viewport.
    ''' </summary>
    Public Sub ZoomToLayer(L As String)
        zoompt1 = New ObjLib.Vector
        zoompt2 = New ObjLib.Vector


        Dim VirtualShift = RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan

        ObjLib.GeometryHelpers.ActiveDoc1.activePage = RibbonSetup.MainForm.activePage
        zoomcountervar = zoomcountervar + 1
        Dim ctrl_down As Boolean = False
        ' ctrl_down depends only on the selected tab's name. It chooses which entity types are
        ' measured below and whether the fitted pan and scale are written back after
        ' ApplyViewport.
        If My.Forms.MainWindow.Vs2010TabControl1.SelectedTab.Name = Resources.StringTable.GetString989() Then
            ctrl_down = True
        End If

        Try
            ' Each component is copied into new vectors, so the saved entry is separate from the
            ' viewport's own ScaleFactor and PanPt, which are changed later.
            Dim newpt As New ZoomState
            RibbonSetup.MainForm.ZoomSay += 1
            Dim Say1 As Integer = RibbonSetup.MainForm.ZoomSay
            newpt.SavedScale = New ObjLib.Vector(RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Z)
            newpt.SavedPan = New ObjLib.Vector(RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Z)
            newpt.ZoomIndex = Say1
            RibbonSetup.MainForm.ZoomCollection.Add(newpt, Say1.ToString)

            Dim GCH As System.Runtime.InteropServices.GCHandle
            Dim ent1 As ObjLib.Entity = Nothing

            ' Sentinels of plus and minus 10^12 mark an empty box. Any measured entity moves them
            ' inward, and the checks after the loop test whether they moved.
            Dim Xmin As Double = 10 ^ 12
            Dim YMin As Double = 10 ^ 12
            Dim XMax As Double = -10 ^ 12
            Dim YMax As Double = -10 ^ 12
            Dim allLayers As Boolean = L = Resources.StringTable.GetAllLayersKey()
            For Each layer1 As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                ' With the all-layers key, L takes each layer's name in turn, so the name test
                ' below passes for every unfrozen layer.
                If L = Resources.StringTable.GetAllLayersKey() Then
                    L = layer1.Name
                End If
                If Not layer1.IsFrozen And layer1.Name = L Then
                    For Each ehandle In layer1.CollectionEntities
                        ' Each entry is an IntPtr made by GCHandle.ToIntPtr; FromIntPtr recovers
                        ' the handle and Target gives the entity. Entities with ID 0 are skipped.
                        GCH = System.Runtime.InteropServices.GCHandle.FromIntPtr(ehandle)
                        ent1 = GCH.Target
                        If Not ent1.ID = 0 Then
                            ' Types 7 and 8 never count. Types 46 and 48 to 52 count only when
                            ' ctrl_down is set, and every other type counts only when it is not.
                            Select Case ent1.Type
                                Case 7, 8

                                Case 46, 48 To 52

                                    If ctrl_down = True Then
                                        ' Both X and X + Width are compared with each bound, as
                                        ' are Y and Y + Height. This way a box with a negative
                                        ' width or height still widens the bounds correctly.
                                        If ent1.BOundingBox.X < Xmin Then
                                            Xmin = ent1.BOundingBox.X
                                        End If
                                        If ent1.BOundingBox.Y < YMin Then
                                            YMin = ent1.BOundingBox.Y
                                        End If
                                        If ent1.BOundingBox.X > XMax Then
                                            XMax = ent1.BOundingBox.X
                                        End If
                                        If ent1.BOundingBox.Y > YMax Then
                                            YMax = ent1.BOundingBox.Y
                                        End If

                                        If ent1.BOundingBox.X + ent1.BOundingBox.Width > XMax Then
                                            XMax = ent1.BOundingBox.X + ent1.BOundingBox.Width
                                        End If
                                        If ent1.BOundingBox.Y + ent1.BOundingBox.Height > YMax Then
                                            YMax = ent1.BOundingBox.Y + ent1.BOundingBox.Height
                                        End If

                                        If ent1.BOundingBox.X + ent1.BOundingBox.Width < Xmin Then
                                            Xmin = ent1.BOundingBox.X + ent1.BOundingBox.Width
                                        End If
                                        If ent1.BOundingBox.Y + ent1.BOundingBox.Height < YMin Then
                                            YMin = ent1.BOundingBox.Y + ent1.BOundingBox.Height
                                        End If
                                    End If


                                Case Else
                                    If ctrl_down = False Then
                                        If ent1.BOundingBox.X < Xmin Then
                                            Xmin = ent1.BOundingBox.X
                                        End If
                                        If ent1.BOundingBox.Y < YMin Then
                                            YMin = ent1.BOundingBox.Y
                                        End If
                                        If ent1.BOundingBox.X > XMax Then
                                            XMax = ent1.BOundingBox.X
                                        End If
                                        If ent1.BOundingBox.Y > YMax Then
                                            YMax = ent1.BOundingBox.Y
                                        End If

                                        If ent1.BOundingBox.X + ent1.BOundingBox.Width > XMax Then
                                            XMax = ent1.BOundingBox.X + ent1.BOundingBox.Width
                                        End If
                                        If ent1.BOundingBox.Y + ent1.BOundingBox.Height > YMax Then
                                            YMax = ent1.BOundingBox.Y + ent1.BOundingBox.Height
                                        End If

                                        If ent1.BOundingBox.X + ent1.BOundingBox.Width < Xmin Then
                                            Xmin = ent1.BOundingBox.X + ent1.BOundingBox.Width
                                        End If
                                        If ent1.BOundingBox.Y + ent1.BOundingBox.Height < YMin Then
                                            YMin = ent1.BOundingBox.Y + ent1.BOundingBox.Height
                                        End If
                                        If XMax > 8999999242.0 Then
                                            MsgBox(Resources.StringTable.GetAllLayersKey())
                                        End If
                                    End If
                            End Select
                        End If
                    Next ehandle
                End If
                ' With the all-layers key, L goes back to the key here so the next layer passes the
                ' name test too; a named layer keeps its name.
                If allLayers Then L = Resources.StringTable.GetAllLayersKey()
            Next layer1

            ' If nothing was measured (a bound is still at its sentinel) or a minimum is below
            ' -10^11, the zoom ends with the view untouched. The snapshot pushed above stays in
            ' ZoomCollection.
            If Xmin = 10 ^ 12 Or YMin = 10 ^ 12 Then Exit Sub
            If Xmin < -10 ^ 11 Or YMin < -10 ^ 11 Then Exit Sub


            ' With a virtual shift in place, a minimum whose magnitude exceeds the shift's X is
            ' replaced by the shift itself. For a shift X of 1000 and Xmin = -3000, 1500 > 500, so
            ' Xmin and YMin become the shift's X and Y.
            If VirtualShift.X <> 0 Then
                If Math.Abs(Xmin) / 2 > VirtualShift.X / 2 Then
                    Xmin = VirtualShift.X
                    YMin = VirtualShift.Y
                End If
            End If

            ' Maxima within 10000 of 10^11 are replaced by 500.
            If XMax > (10 ^ 11) - 10000 Then XMax = 500
            If YMax > (10 ^ 11) - 10000 Then YMax = 500

            ' w and h are taken before the shift is added. The shift moves all four bounds
            ' equally, so CX and CY below equal XMax - Xmin and YMax - YMin, without Abs.
            Dim w As Double = Math.Abs(XMax - Xmin)
            Dim h As Double = Math.Abs(YMax - YMin)


            Xmin = Xmin + VirtualShift.X
            YMin = YMin + VirtualShift.Y
            XMax = XMax + VirtualShift.X
            YMax = YMax + VirtualShift.Y

            zoompt1 = New ObjLib.Vector(Xmin, YMax, 0)
            zoompt2 = New ObjLib.Vector(XMax, YMin, 0)

            Dim CX = XMax - Xmin
            Dim CY = YMax - YMin

            Dim vp = RibbonSetup.MainForm.activePage.activeViewPort
            If VirtualShift.X = 0 Then


                ' The pan is the negative centre of the box. For a box of 0..100 by 0..50 with no
                ' shift, PanPt becomes (-50, -25, 0); the side that fills the view first sets the
                ' scale: ScaleFactor.X = vp.width / 50 in a view less than twice as wide as high.
                vp.PanPt = -1 * New ObjLib.Vector(Xmin + CX / 2, YMin + CY / 2, 0) + VirtualShift


                If Math.Abs(CX) * vp.Height > Math.Abs(CY) * vp.width Then
                    vp.ScaleFactor.X = vp.width / Math.Abs(CX / 2)
                Else
                    vp.ScaleFactor.X = vp.Height / Math.Abs(CY / 2)
                End If

            Else
                ' Adding the shift back cancels the shift added to the bounds. For a shift of
                ' (1000, 2000) and a box of 10..30 by 20..60, the bounds become 1010..1030 by
                ' 2020..2060. PanPt is then -(1020, 2040) + (1000, 2000) = (-20, -40), the
                ' negative centre in the moved coordinates.
                vp.PanPt = New ObjLib.Vector(Xmin + w / 2, YMin + h / 2, 0) * -1 + VirtualShift

                ' Comparing w * Height with h * width is a cross-multiplied aspect test. The side
                ' that is larger relative to the view sets the scale.
                If w * vp.Height > h * vp.width Then
                    vp.ScaleFactor.X = vp.width / Math.Abs(w / 2)
                Else
                    vp.ScaleFactor.X = vp.Height / Math.Abs(h / 2)
                End If
            End If
            ' A scale under 0.0003 is raised to 0.01. Y is then set equal to X so the view keeps
            ' square units, and Z is left as it was.
            If vp.ScaleFactor.X < 0.0003 Then
                vp.ScaleFactor.X = 0.01
            End If

            vp.ScaleFactor.Y = vp.ScaleFactor.X
            Dim factor = vp.ScaleFactor.X

            ' A Y pan beyond 10^6, on a drawing with epsg_code 0 and no virtual pan yet, triggers
            ' ApplyVirtualPan. That moves the entities and zeroes the active viewport's PanPt
            ' before ApplyViewport is called.
            If Math.Abs(vp.PanPt.Y) > 10 ^ 6 Then
                If RibbonSetup.MainForm.epsg_code = 0 And vp.VirtualPan.X = 0 Then
                    Call ApplyVirtualPan()
                End If
            End If

            ' With ctrl_down, pan and scale are stored on MainForm before ApplyViewport and
            ' written back after it. Whatever ApplyViewport leaves in vp's pan and scale is
            ' therefore replaced by the fitted values.
            If ctrl_down = True Then
                RibbonSetup.MainForm.EnhTabActive_panpt = RibbonSetup.MainForm.activePage.activeViewPort.PanPt
                RibbonSetup.MainForm.EnhTabActive_scalefac = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor
            End If

            SceneRenderer.ApplyViewport(vp)

            If ctrl_down = True Then
                vp.PanPt = RibbonSetup.MainForm.EnhTabActive_panpt
                vp.ScaleFactor = RibbonSetup.MainForm.EnhTabActive_scalefac
            End If


            ' Redraw order is CizimListUpdate(0), glControlPaint, then savebackgroundimage, the
            ' same sequence RestoreZoom and ZoomToExtents use.
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()


            ' ActiveDoc1 and its page and viewport are pointed back at MainForm's, and ViewPort(0)
            ' is set to the active viewport. Code that reads through GeometryHelpers or
            ' ViewPort(0) then gets the viewport changed here.
            ObjLib.GeometryHelpers.ActiveDoc1 = RibbonSetup.MainForm
            ObjLib.GeometryHelpers.ActiveDoc1.activePage = RibbonSetup.MainForm.activePage
            ObjLib.GeometryHelpers.ActiveDoc1.activePage.activeViewPort = RibbonSetup.MainForm.activePage.activeViewPort
            RibbonSetup.MainForm.activePage.ViewPort(0) = RibbonSetup.MainForm.activePage.activeViewPort
        Catch ex As Exception
        End Try
        zoomcountervar = 0
    End Sub
    Public Sub ZoomToExtents(ByVal minPt As ObjLib.Vector, ByVal MaxPt As ObjLib.Vector)


        Try
            Dim newpt As New ZoomState
            RibbonSetup.MainForm.ZoomSay += 1
            Dim gecici = RibbonSetup.MainForm.ZoomSay
            newpt.SavedScale = New ObjLib.Vector(RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y, RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Z)
            newpt.SavedPan = New ObjLib.Vector(RibbonSetup.MainForm.activePage.activeViewPort.PanPt.X, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Y, RibbonSetup.MainForm.activePage.activeViewPort.PanPt.Z)
            newpt.ZoomIndex = gecici
            RibbonSetup.MainForm.ZoomCollection.Add(newpt, gecici.ToString)

            Dim ZoomMinPt As New ObjLib.Vector(10000000000.0, 10000000000.0, 0)
            Dim ZoomMaxPt As New ObjLib.Vector(-10000000000.0, -10000000000.0, 0)

            ' The two corners may come in either order, since each bound takes the lesser or
            ' greater of the two points' coordinates.
            If minPt.X < ZoomMinPt.X Then ZoomMinPt.X = minPt.X
            If minPt.Y < ZoomMinPt.Y Then ZoomMinPt.Y = minPt.Y
            If MaxPt.X < ZoomMinPt.X Then ZoomMinPt.X = MaxPt.X
            If MaxPt.Y < ZoomMinPt.Y Then ZoomMinPt.Y = MaxPt.Y

            If minPt.X > ZoomMaxPt.X Then ZoomMaxPt.X = minPt.X
            If minPt.Y > ZoomMaxPt.Y Then ZoomMaxPt.Y = minPt.Y
            If MaxPt.X > ZoomMaxPt.X Then ZoomMaxPt.X = MaxPt.X
            If MaxPt.Y > ZoomMaxPt.Y Then ZoomMaxPt.Y = MaxPt.Y

            ' Only X values at or above 10^10 on both points leave the sentinel in place. That
            ' ends the call after the snapshot has been pushed.
            If ZoomMinPt.X = 10000000000.0 Then Exit Sub
            Dim scale1 As Double
            Dim scale2 As Double


            ' The scale fits the tighter of the two axes and is doubled. For minPt (0, 0), MaxPt
            ' (200, 100) and an 800 by 600 viewport, scale1 = 4 and scale2 = 6. The scale is then
            ' 2 * 800 / 200 = 8 on all axes, and PanPt becomes (-100, -50, 0).
            scale1 = RibbonSetup.MainForm.activePage.activeViewPort.width / Math.Abs(ZoomMaxPt.X - ZoomMinPt.X)
            scale2 = RibbonSetup.MainForm.activePage.activeViewPort.Height / Math.Abs(ZoomMaxPt.Y - ZoomMinPt.Y)
            If scale1 < scale2 Then
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 2 * RibbonSetup.MainForm.activePage.activeViewPort.width / Math.Abs(ZoomMaxPt.X - ZoomMinPt.X)
            Else
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 2 * RibbonSetup.MainForm.activePage.activeViewPort.Height / Math.Abs(ZoomMaxPt.Y - ZoomMinPt.Y)
            End If
            RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
            RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Z = RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X
            ' The scale is clamped to 0.01..100 on all three axes. A single-point extent makes
            ' both ratios infinite for a positive viewport size. The Else branch then gives an
            ' infinite scale, which the clamp turns into 100.
            If RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X < 0.01 Then
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 0.01
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y = 0.01
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Z = 0.01
            End If
            If RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X > 100 Then
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.X = 100
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Y = 100
                RibbonSetup.MainForm.activePage.activeViewPort.ScaleFactor.Z = 100
            End If

            ' The pan is the negative centre of the extent, with no virtual shift added.
            RibbonSetup.MainForm.activePage.activeViewPort.PanPt = New ObjLib.Vector(-ZoomMinPt.X - (Math.Abs(ZoomMaxPt.X - ZoomMinPt.X)) / 2, _
                                                         -ZoomMinPt.Y - (Math.Abs(ZoomMaxPt.Y - ZoomMinPt.Y)) / 2, 0)

            SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)
            RibbonSetup.MainForm.CizimListUpdate(0)
            RibbonSetup.MainForm.glControlPaint()
            RibbonSetup.MainForm.savebackgroundimage()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' VirtualPan must be set first, because the loop moves each entity by its negation, which
    ''' equals the old PanPt. PanPt is then reset to zero, so the view centre stays on the same
    ''' entities while coordinates sit near the origin. For PanPt (-500000, -4000000, 0), VirtualPan
    ''' becomes (500000, 4000000, 0) and each entity moves by (-500000, -4000000, 0). Z is never
    ''' moved.
    ''' </summary>
    Public Sub ApplyVirtualPan()


        RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan = RibbonSetup.MainForm.activePage.activeViewPort.PanPt * -1

        For Each layer1 As ObjLib.Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
            For Each ehandle In layer1.CollectionEntities

                Dim gch1 As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(ehandle)
                Dim ent1 As ObjLib.Entity = gch1.Target

                Try
                    ent1.MoveEnd(-RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.X, -RibbonSetup.MainForm.activePage.activeViewPort.VirtualPan.Y, 0)
                    ent1.BBoxupdate()
                    ent1.regen()

                    ' For a block insert, the child objects are not moved; only their boxes and
                    ' geometry are rebuilt, and the insert's own box and geometry are rebuilt
                    ' after them. An exception on one entity shows its message, and the loop goes
                    ' on to the next.
                    If ent1.Type = ENTTYPEENUM.BLKREF Then
                        Dim ent2 As ObjLib.BlockInsert = ent1
                        If ent2.blok1 IsNot Nothing Then
                            For Each ohandle In ent2.blok1.Objects
                                gch1 = System.Runtime.InteropServices.GCHandle.FromIntPtr(ohandle)
                                Dim ent3 As ObjLib.Entity = gch1.Target
                                ent3.BBoxupdate()
                                ent3.regen()
                            Next ohandle
                            ent2.BBoxupdate()
                            ent2.regen()
                        End If
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try

            Next ehandle
        Next layer1
        RibbonSetup.MainForm.activePage.activeViewPort.PanPt = New ObjLib.Vector(0, 0, 0)

    End Sub

#End Region

    ''' <summary>
    ''' Appends to yeniBlok one clone of each entity in the block definition, placed in world space,
    ''' in the definition's order. Each clone gets a new GL ID and a Normal GCHandle whose IntPtr is
    ''' stored in Handle, the form the FromIntPtr lookups in this module expect. That handle keeps
    ''' the clone alive until it is freed.
    ''' </summary>
    Public Sub CloneBlockEntities(blok1 As ObjLib.BlockInsert, ByRef yeniBlok As Microsoft.VisualBasic.Collection, ByRef ForRemove As Microsoft.VisualBasic.Collection)
        Dim gch As System.Runtime.InteropServices.GCHandle
        For Each GL In blok1.blok1.Objects
            gch = System.Runtime.InteropServices.GCHandle.FromIntPtr(GL)
            Dim ent1 As ObjLib.Entity = gch.Target
            Dim newEnt As ObjLib.Entity = Nothing
            ent1.Clone(newEnt)
            Dim GL0 As Integer = ObjLib.GeometryHelpers.GetGlID()
            newEnt.ID = GL0
            gch = New System.Runtime.InteropServices.GCHandle
            gch = System.Runtime.InteropServices.GCHandle.Alloc(newEnt)
            newEnt.Handle = System.Runtime.InteropServices.GCHandle.ToIntPtr(gch)
            gch = New System.Runtime.InteropServices.GCHandle
            yeniBlok.Add(newEnt)

            ' Moving by the origin first turns definition coordinates into world ones; scale and
            ' rotation then act about the insertion point. Angle.Z is in degrees: for 90 degrees
            ' and origin (10, 5), ignoring scale, a point at (1, 0) moves to (11, 5) and then
            ' turns π/2 radians about (10, 5).
            Dim Ang = blok1.Angle
            newEnt.MoveEnd(blok1.origin.X, blok1.origin.Y, blok1.origin.Z)
            newEnt.ScaleEnd(blok1.origin, blok1.Scale)
            newEnt.RotateEnd(blok1.origin, New ObjLib.Vector(0, 0, 1), blok1.Angle.Z * Math.PI / 180)
            newEnt.BBoxupdate()
            newEnt.regen()

        Next GL
    End Sub
End Module
End Namespace
