' Implements colour picking: each candidate entity, or each triangle of a solid, is drawn in a
' flat colour that encodes a running counter. The counter is also stored as the key for the entity
' handle in CanvasDrawing.HandlesByColor, or for the handle-and-triangle key in LayerCollection.
' SelectInRectangle resets both counters and both maps before colouring. BuildDisplayList instead
' continues numbering from the current map size. FaceCount, PointCount and the
' GeometryHelpers.ColorDrawing flags are shared module state. Option Strict Off lets the code
' assign GCHandle.Target, which is an Object, straight to Entity, BlockInsert and Solid3d
' variables.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports System.Xml.Serialization
Imports OpenTK.Audio
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Input
Imports ObjLib
Imports Tao.OpenGl
Imports App.Resources


Namespace App
Partial Module EntityCommands


    ''' <summary>
    ''' Rebuilds the selection from the active page's selected pointers, then runs IntersectAll and
    ''' ConvertEntities on the resulting object list. It also empties the pick maps, so any earlier
    ''' colour ids are gone.
    ''' </summary>
    Sub CollectSelectedEntities()

        Blocks.Clear()
        Groups.Clear()
        SelectedHandles.Clear()
        SelectionOps.ScratchCollection.Clear()

        Cameras.Clear()

        CanvasDrawing.HandlesByColor.Clear()
        CanvasDrawing.LayerCollection.Clear()

        ' Each entry is a GCHandle pointer, and Target recovers the entity. CubeNo is reset on
        ' every selected entity, including those on locked layers.
        For Each cizgi As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim GCH As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(cizgi)

            Dim cizgiNesnesi As Entity = GCH.Target
            cizgiNesnesi.CubeNo = 0

            ' Entities on locked layers are dropped here. Each pointer is keyed by its own text.
            If cizgiNesnesi._Layer.IsLocked = False Then

                SelectedHandles.Add(cizgi, cizgi.ToString)
            End If

        Next
        Materials.Clear()
        ' Second pass: turns the surviving pointers back into objects, so Materials holds only
        ' entities from unlocked layers.
        For Each cizgi As Object In SelectedHandles
            Dim cizgiPt As IntPtr = CType(cizgi, IntPtr)
            Dim GCH As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(cizgiPt)
            Dim cizgiNesnesi As Object = GCH.Target
            Materials.Add(cizgiNesnesi)
        Next

        IntersectAll(Materials)
        ConvertEntities(Materials)

    End Sub

    Sub SelectInRectangle(ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByVal aktifKutu As Boolean, ByVal sadeceBlok As Boolean)


        ' While panning, no picking is done.
        If RibbonSetup.MainForm.pan = True Then Exit Sub

        Dim selectedbodybackup, newMousePtbackup As Vector

        ' These mouse values are restored at the end, so the picking pass leaves the form's
        ' pointer state unchanged.
        newMousePtbackup = RibbonSetup.MainForm.newMousePt
        selectedbodybackup = RibbonSetup.MainForm.RawCoord

        Dim screenrect = RibbonSetup.MainForm.activePage.activeViewPort.ScreenRect

        SceneRenderer.ApplyViewport(RibbonSetup.MainForm.activePage.activeViewPort)


        Dim p1 As Vector = CanvasDrawing.PickWorldPoint(X, Y, RibbonSetup.MainForm.activePage.activeViewPort)
        Dim p2 As Vector = CanvasDrawing.PickWorldPoint(X + W, Y + H, RibbonSetup.MainForm.activePage.activeViewPort)

        GeometryHelpers.ColorDrawing = True
        GeometryHelpers.ColorDrawingYapiliyor = True

        ' Ids restart at 1 for every rectangle pick, because both counters and both maps are
        ' emptied together.
        FaceCount = 0
        PointCount = 0

        CanvasDrawing.HandlesByColor.Clear()
        CanvasDrawing.LayerCollection.Clear()

        ' Width and height are named the other way round. Each is clamped to at least 8. Example:
        ' p1=(10,50) and p2=(13,20) give width 3→8 and height 30, so the rectangle is
        ' (10,20,8,30).
        Dim yy As Double = Math.Abs(p2.X - p1.X)
        Dim xx As Double = Math.Abs(p2.Y - p1.Y)

        If yy < 8 Then
            yy = 8
        End If
        If xx < 8 Then
            xx = 8
        End If

        SelectionRect = New System.Drawing.RectangleF(p1.X, p2.Y, yy, xx)


        ' In block edit mode, every object of the edited block gets a colour without any rectangle
        ' test.
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then

            Dim excludeBlock As Block = RibbonSetup.MainForm.BlokCollection(RibbonSetup.MainForm.selectedBlockName)
            For Each hnd As IntPtr In excludeBlock.Objects


                Dim GCH As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(hnd)
                Dim ent1 As ObjLib.Entity = CType(GCH.Target, Entity)

                AssignPickColor(ent1)
            Next
        Else
            For Each SingleObject As ObjLib.Entity In Entities
                ' A late-bound property of the active document, read by name, can let locked-layer
                ' entities through.
                If SingleObject._Layer.IsLocked = False Or CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString1165(), CallType.Get) Then
                    Dim kutuKatilsinMi As Boolean = True
                    ' Block inserts (type 9) qualify only when their block has fewer than 100
                    ' objects. When GripMover.CurrentIndex is 756, they also need TypeAlt 761.
                    If SingleObject.Type = 9 Then
                        kutuKatilsinMi = False

                        Dim ent1 As BlockInsert = SingleObject
                        If ent1.blok1 IsNot Nothing Then
                            If ent1.blok1.Objects.Count < 100 Then
                                kutuKatilsinMi = True

                            End If
                        End If
                        If GripMover.CurrentIndex = 756 Then
                            If ent1.TypeAlt <> 761 Then kutuKatilsinMi = False
                        End If

                    End If

                    ' ForceInclude overrides the block-insert filter above.
                    If kutuKatilsinMi = True Or ForceInclude Then
                        Dim Box1Bound As System.Drawing.RectangleF = SingleObject.BOundingBox
                        ' Only a type 12 entity under an exactly 8 by 8 pick goes to
                        ' DrawSolidPickColors, which colours it per triangle. Every other case
                        ' colours the whole entity.
                        If SingleObject.Type <> 12 Or W <> 8 Or H <> 8 Then


                            ' Crossing mode: any containment or overlap in either direction
                            ' qualifies. Type 12 entities qualify even with no overlap at all.
                            If aktifKutu = True Then
                                If SelectionRect.Contains(Box1Bound) = True Then
                                    AssignPickColor(SingleObject)
                                ElseIf SelectionRect.IntersectsWith(Box1Bound) = True Then
                                    AssignPickColor(SingleObject)
                                ElseIf Box1Bound.Contains(SelectionRect) = True Then
                                    AssignPickColor(SingleObject)
                                ElseIf Box1Bound.IntersectsWith(SelectionRect) = True Then
                                    AssignPickColor(SingleObject)
                                ElseIf SingleObject.Type = 12 Then
                                    AssignPickColor(SingleObject)
                                End If
                            Else
                                ' Window mode: only full containment counts, either the entity box
                                ' inside the rectangle or the rectangle inside the box.
                                If SelectionRect.Contains(Box1Bound) = True Then
                                    AssignPickColor(SingleObject)
                                ElseIf Box1Bound.Contains(SelectionRect) = True Then
                                    AssignPickColor(SingleObject)

                                End If
                            End If


                        Else
                            If aktifKutu = True Then
                                If SelectionRect.Contains(Box1Bound) = True Then
                                    DrawSolidPickColors(SingleObject)
                                ElseIf SelectionRect.IntersectsWith(Box1Bound) = True Then
                                    DrawSolidPickColors(SingleObject)
                                ElseIf Box1Bound.Contains(SelectionRect) = True Then
                                    DrawSolidPickColors(SingleObject)
                                ElseIf Box1Bound.IntersectsWith(SelectionRect) = True Then
                                    DrawSolidPickColors(SingleObject)
                                ElseIf SingleObject.Type = 12 Then
                                    DrawSolidPickColors(SingleObject)
                                End If
                            Else
                                If SelectionRect.Contains(Box1Bound) = True Then
                                    DrawSolidPickColors(SingleObject)
                                ElseIf Box1Bound.Contains(SelectionRect) = True Then
                                    DrawSolidPickColors(SingleObject)

                                End If
                            End If


                        End If


                    End If

                End If
            Next
        End If
        ' Clears both drawing flags and puts back the saved mouse values.
        GeometryHelpers.ColorDrawing = False
        GeometryHelpers.ColorDrawingYapiliyor = False
        RibbonSetup.MainForm.newMousePt = newMousePtbackup
        RibbonSetup.MainForm.RawCoord = selectedbodybackup

    End Sub

    ''' <summary>
    ''' Recompiles the display list named by RibbonSetup.ErrorCodeLocked with pick colours for
    ''' EntitiesToDraw. Handles already in HandlesByColor keep their old ids.
    ''' </summary>
    Sub BuildDisplayList()

        GeometryHelpers.ColorDrawing = True


        ' Numbering resumes after the existing entries, so new ids never collide with ones from an
        ' earlier pass.
        FaceCount = CanvasDrawing.HandlesByColor.Count
        Gl.glDeleteLists(RibbonSetup.ErrorCodeLocked, 1)
        ' Because of GL_COMPILE, the calls below are recorded into the list, not executed
        ' immediately.
        Gl.glNewList(RibbonSetup.ErrorCodeLocked, Gl.GL_COMPILE)

        Gl.glEnable(Gl.GL_DEPTH_TEST)

        Gl.glLineWidth(1)
        ' An exception ends the loop early, but control still reaches glEndList, so the list is
        ' always closed.
        Try
            For Each Ent1 As Object In EntitiesToDraw
                Dim ptr As IntPtr = CType(Ent1, IntPtr)
                Dim GCH As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.FromIntPtr(ptr)
                AssignPickColor(GCH.Target)

            Next


        Catch ex As Exception

        End Try


        GeometryHelpers.ColorDrawing = False

        Gl.glEndList()

    End Sub

    ''' <summary>
    ''' Colours one entity with the next id. Every shown caller sets ColorDrawing to True before
    ''' calling it.
    ''' </summary>
    Sub AssignPickColor(ByVal SingleObject As ObjLib.Entity)

        ' Type 46 entities and entities with a negative GroupNo get no colour. A handle already in
        ' the map is also skipped, so duplicates keep their first id.
        If SingleObject.Type <> 46 AndAlso SingleObject.GroupNo >= 0 Then

            ' The counter rises only when a colour is assigned, so the keys stay 1 to Count.
            If CanvasDrawing.HandlesByColor.Cast(Of Object)().Contains(SingleObject.Handle) = False Then
                FaceCount += 1
                CanvasDrawing.HandlesByColor.Add(SingleObject.Handle, FaceCount.ToString)

                ' The id is offset by 1000000 and split into bytes, low to high, for red, green
                ' and blue. FaceCount 1 gives 1000001 = &HF4241, so red 65, green 66, blue 15.
                ' Above a FaceCount of 15,777,215, bits past 23 are dropped.
                Dim makeTopKatsayi As Integer = (1000000 + FaceCount)
                Dim red As Byte = makeTopKatsayi And &HFF
                Dim green As Byte = (makeTopKatsayi And &HFF00) >> 8
                Dim blue As Byte = (makeTopKatsayi And &HFF0000) >> 16

                GeometryHelpers.colordrawingcolor.X = red / 255
                GeometryHelpers.colordrawingcolor.Y = green / 255
                GeometryHelpers.colordrawingcolor.Z = blue / 255

                Gl.glColor3f(GeometryHelpers.colordrawingcolor.X, GeometryHelpers.colordrawingcolor.Y, GeometryHelpers.colordrawingcolor.Z)
                ' Move(0,0,0) is called right after the colour is set. Type 3 entities with
                ' TypeAlt 756 or 765 also get a random shift of up to 0.1 in X and Y.
                SingleObject.Move(0, 0, 0)
                If SingleObject.Type = 3 AndAlso (SingleObject.TypeAlt = 756 Or SingleObject.TypeAlt = 765) Then SingleObject.Move(Rnd() * 0.1, Rnd() * 0.1, 0)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws each triangle of a solid in its own pick colour. It sets depth, back-face culling and
    ''' fill state, and places the triangles with the solid's matrix followed by a translation to
    ''' its Center.
    ''' </summary>
    Sub DrawSolidPickColors(ByVal SingleObject As ObjLib.Entity)
        Dim ActiveSolid As Solid3d = SingleObject
        Gl.glEnable(Gl.GL_DEPTH_TEST)

        Gl.glEnable(Gl.GL_CULL_FACE)
        ' Häufig vergessene OpenGL- Befehle

        Gl.glCullFace(Gl.GL_BACK)
        ' Blendet die dem Betrachter abgewandten Polygonseiten aus


        Gl.glPolygonMode(Gl.GL_FRONT, Gl.GL_FILL)
        Gl.glPushMatrix()
        Gl.glMultMatrixf(ActiveSolid.matrix)


        Gl.glTranslatef(ActiveSolid.Center.X, ActiveSolid.Center.Y, ActiveSolid.Center.Z)

        Gl.glBegin(Gl.GL_TRIANGLES)

        Dim ix1, ix2, ix3 As Integer

        ' Each triangle spans 9 entries of tri. Its vertex indices sit at offsets 0, 3 and 6, and
        ' each index is multiplied by 3 to reach x, y, z in the flat pt list.
        For i As Integer = 0 To ActiveSolid.tri.Count - 1 Step 9

            ' The counter advances before the duplicate check, so a skipped triangle still uses up
            ' an id.
            PointCount += 1


            ' The key is the handle, a fixed separator string and the tri offset. A key that is
            ' already present skips that triangle.
            If CanvasDrawing.LayerCollection.Contains(SingleObject.Handle.ToString & StringTable.CachedString646() & i) = True Then GoTo devam2
            CanvasDrawing.LayerCollection.Add(SingleObject.Handle.ToString & StringTable.CachedString646() & i, PointCount.ToString)

            Dim makeTopKatsayi As Integer = (1000000 + PointCount)
            Dim red As Byte = makeTopKatsayi And &HFF
            Dim green As Byte = (makeTopKatsayi And &HFF00) >> 8
            Dim blue As Byte = (makeTopKatsayi And &HFF0000) >> 16
            Gl.glColor3f(red / 255, green / 255, blue / 255)

            ' Example: at i=9, tri(9)=4 gives ix1=12, so that vertex reads pt(12), pt(13) and
            ' pt(14).
            ix1 = ActiveSolid.tri(i) * 3
            ix2 = ActiveSolid.tri(i + 3) * 3
            ix3 = ActiveSolid.tri(i + 6) * 3

            ' Only the third index is bounds-checked. Exiting here, before any glVertex call,
            ' leaves glBegin and glEnd balanced.
            If ix3 > ActiveSolid.pt.Count - 1 Then Exit For

            Dim X1 As Double = ActiveSolid.pt(ix1 + 0)
            Dim Y1 As Double = ActiveSolid.pt(ix1 + 1)
            Dim Z1 As Double = ActiveSolid.pt(ix1 + 2)
            Gl.glVertex3f(X1, Y1, Z1)
            Dim Y2 As Double
            Dim X2 As Double = ActiveSolid.pt(ix2 + 0)
            Y2 = ActiveSolid.pt(ix2 + 1)
            Dim Z2 As Double = ActiveSolid.pt(ix2 + 2)
            Gl.glVertex3f(X2, Y2, Z2)
            Dim X3 As Double = ActiveSolid.pt(ix3 + 0)
            Dim Y3 As Double
            Y3 = ActiveSolid.pt(ix3 + 1)
            Dim Z3 As Double = ActiveSolid.pt(ix3 + 2)
            Gl.glVertex3f(X3, Y3, Z3)

devam2:
        Next

        Gl.glEnd()
        Gl.glPopMatrix()
        Gl.glEnable(Gl.GL_DEPTH_TEST)


    End Sub

    ''' <summary>
    ''' Records the grips into the display list named by RibbonSetup.ErrorCodeClosed, one 8-pixel
    ''' point each. Each point's colour encodes its zero-based index, with no offset.
    ''' </summary>
    Sub DrawGripPoints()

        ' With one grip or none, nothing is recompiled and the previous list stays.
        If RibbonSetup.MainForm.SecimGrips.Count > 1 Then
            Dim blue As Double = 0
            Dim green As Double = 0
            Gl.glDeleteLists(RibbonSetup.ErrorCodeClosed, 1)
            Gl.glNewList(RibbonSetup.ErrorCodeClosed, Gl.GL_COMPILE)

            Gl.glPushMatrix()
            For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1

                ' The index is split base 256 into blue, green and red, each then divided by 256.
                ' Example: i=300 gives blue 0, green 1, red 44. Index 0 is drawn black.
                blue = (i \ 65536)
                green = ((i - blue * 65536) \ 256)
                Gl.glColor3f(((i - blue * 65536 - green * 256) / 256), green / 256, blue / 256)
                Gl.glPointSize(8)

                Gl.glBegin(Gl.GL_POINTS)
                ' The point position comes from a nested property read by late-bound name, and
                ' then three properties of that value, all converted to Single.
                Gl.glVertex3f(CSng(CallByName(CallByName(RibbonSetup.MainForm.SecimGrips(i), StringTable.GetString1137(), CallType.Get), StringTable.GetString847(), CallType.Get)), CSng(CallByName(CallByName(RibbonSetup.MainForm.SecimGrips(i), StringTable.GetString1137(), CallType.Get), StringTable.GetString756(), CallType.Get)), CSng(CallByName(CallByName(RibbonSetup.MainForm.SecimGrips(i), StringTable.GetString1137(), CallType.Get), StringTable.GetString848(), CallType.Get)))
                Gl.glEnd()
            Next
            Gl.glPopMatrix()
            Gl.glEndList()


        End If


    End Sub


End Module

End Namespace
