' Copies every selected entity by the offset between the last two picked polyline points and moves
' the selection onto the copies. Each clone gets a new ID and a GCHandle whose pointer is
' registered in its layer's entity list. All copies made in one call are recorded for undo under
' one shared sequence number. Afterwards the pick list is reset to the current mouse point and the
' drawing is refreshed.
Imports System.Runtime.InteropServices
Imports App.Resources

Namespace App
Module CopyCommands

    Sub CreateSHPcurve()
        ' Incremented once before the loop, so every copy recorded below carries the same SiraNo
        ' value.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        ' The offset runs from point 1 to point 2. Points (10,5) then (13,9) give (3,4), which
        ' becomes (3,0) with ortho on, (0,4) with the grid shown, and (0,0) with snap on.
        Dim newMousePtXDiff As Double = RibbonSetup.MainForm.CadPolylinePoints(2).Location.X - RibbonSetup.MainForm.CadPolylinePoints(1).Location.X
        Dim newMousePtYDiff As Double = RibbonSetup.MainForm.CadPolylinePoints(2).Location.Y - RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y
        Dim makasmalip As ObjLib.PolylineVertex = RibbonSetup.MainForm.CadPolylinePoints(2)
        Dim o2 As ObjLib.PolylineVertex = RibbonSetup.MainForm.CadPolylinePoints(1)

        If RibbonSetup.SnapEnabled = True Then
            newMousePtXDiff = 0
            newMousePtYDiff = 0
        End If
        If RibbonSetup.OrthoEnabled = True Then
            newMousePtYDiff = 0
        End If
        If RibbonSetup.GridVisible = True Then
            newMousePtXDiff = 0
        End If
        '-----------------
        Dim demoCount As Integer = 0
        ' In demo mode, this counts block inserts of Type 9 with TypeAlt 761 across every layer of
        ' the active document; the count decides below whether such inserts may still be copied.
        If My.Forms.MainForm.demomode Then
            For Each lyr As ObjLib.Layers In CallByName(CallByName(CallByName(ObjLib.GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString867(), CallType.Get)
                If lyr.CollectionEntities.Count > 0 Then
                    For Each elemnt As IntPtr In lyr.CollectionEntities
                        Dim da_n1 As GCHandle = GCHandle.FromIntPtr(elemnt)
                        Dim gelen As ObjLib.Entity = CType(da_n1.Target, ObjLib.Entity)
                        Select Case gelen.Type
                            Case 9
                                Select Case CType(gelen, ObjLib.BlockInsert).TypeAlt
                                    Case 761
                                        demoCount += 1
                                End Select
                        End Select
                    Next
                End If
            Next
        End If
        Dim SecilenCizgiHandleList As New List(Of IntPtr)
        For Each cizgiHandle As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler
            Dim cizgiGch As GCHandle = GCHandle.FromIntPtr(cizgiHandle)
            Dim cizgi As ObjLib.Entity = CType(cizgiGch.Target, ObjLib.Entity)
            ' Once more than 10 of those inserts exist, selected ones with TypeAlt 761 are
            ' deselected so the next check skips them; with exactly 10 they are still copied.
            If My.Forms.MainForm.demomode AndAlso demoCount > 10 AndAlso cizgi.TypeAlt = 761 Then
                cizgi.Selected = False
            End If
            If cizgi.Selected = True Then

                Dim newline As ObjLib.Entity = Nothing
                cizgi.Clone(newline)
                Dim tempid As Integer = ObjLib.GeometryHelpers.GetGlID()
                newline.ID = tempid

                Dim gch As New GCHandle
                ' The handle keeps the clone reachable from its IntPtr. The same pointer is stored
                ' on the entity and in its layer's list, which is how this code resolves entities
                ' through GCHandle.FromIntPtr.
                gch = GCHandle.Alloc(newline)
                newline.Handle = GCHandle.ToIntPtr(gch)
                newline._Layer.CollectionEntities.Add(GCHandle.ToIntPtr(gch))
                gch = Nothing
                newline.MoveEnd(newMousePtXDiff, newMousePtYDiff, 0)
                newline.BBoxupdate()
                newline.regen()
                newline.BBoxupdate()
                ' Selection moves from the original to the copy, so the list built here holds only
                ' copies.
                newline.Selected = True
                cizgi.Selected = False
                SecilenCizgiHandleList.Add(CType(newline.Handle.ToString, Long))
                If newline.TypeAlt = 761 Then
                    If newline.Attributes.ContainsKey(StringTable.GetString868()) Then
                        Dim newgeo As ObjLib.BlockInsert = newline
                        newgeo.direk_etiket_ekle(newgeo)
                        newgeo.direk_ek_semboller_ekle(newgeo)
                    End If
                End If
                RibbonSetup.MainForm.UndoClass.Ekle(newline, newline, Nothing, ObjLib.UndoRedoEvent.Added, RibbonSetup.MainForm.UndoClass.SiraNo)

            End If

        Next
        ' Replacing the page's list drops the originals from it; their Selected flag was already
        ' cleared in the loop.
        RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
        RibbonSetup.MainForm.activePage.SecilenCizgiler = SecilenCizgiHandleList
        ' Shrinks the pick list to one element at the current mouse point; CadPolyPtEkle is then
        ' called with that same point.
        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(0)
        RibbonSetup.MainForm.CadPolylinePoints(0).Location = RibbonSetup.MainForm.newMousePt

        ReDim Preserve RibbonSetup.MainForm.CadPolylinePoints(0)

        RibbonSetup.MainForm.CadPolyPtEkle(RibbonSetup.MainForm.newMousePt)
        GripMover.RebuildSelectionList(New ObjLib.Vector(0, 0, 0))
        '
        SecilenCizgiHandleList = Nothing
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()

        RibbonSetup.MainForm.savebackgroundimage()
    End Sub
End Module

End Namespace
