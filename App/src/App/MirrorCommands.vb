' Mirrors the selected objects across a line through two picked points and draws a preview of that
' line while it is being chosen. DrawMirrorPreview uses CadPolylinePoints(1) and the current mouse
' point. MirrorSelection needs CadPolylinePoints(1) and (2) to hold the mirror line. It adds
' mirrored copies, makes them the new selection, records them as one undo step, and then clears
' the point list.
Option Compare Text

Imports Tao.OpenGl
Imports App.Resources

Namespace App
Module MirrorCommands
    Public Sub DrawMirrorPreview()


        ' Each IntPtr in the selection list is a GCHandle that points back to its entity object.
        ' The entity's members are reached by name at run time.
        For Each ptr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler


            Dim handle As System.Runtime.InteropServices.GCHandle
            handle = System.Runtime.InteropServices.GCHandle.FromIntPtr(ptr)
            Dim entity As Object
            entity = handle.Target
            If CallByName(entity, StringTable.GetString1158(), CallType.Get) And CallByName(CallByName(entity, StringTable.GetString1159(), CallType.Get), StringTable.GetString1160(), CallType.Get) = False Then
                Dim args As Object() = New Object() {RibbonSetup.MainForm.CadPolylinePoints(1).Location, RibbonSetup.MainForm.newMousePt}
                CallByName(entity, StringTable.GetString1161(), CallType.Method, args)
                ' The argument array is read back after the call, so any change the called method
                ' makes to its arguments reaches the stored points.
                RibbonSetup.MainForm.CadPolylinePoints(1).Location = CType(args(0), ObjLib.Vector)
                RibbonSetup.MainForm.newMousePt = CType(args(1), ObjLib.Vector)
            End If


        Next

        Gl.glEnable(Gl.GL_LINE_STIPPLE)
        ' The factor of 10 with the alternating bit pattern gives a dashed line of 10 pixels on
        ' and 10 pixels off.
        Gl.glLineStipple(10, &HAAAA)
        Gl.glColor3f(1, 1, 0)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(RibbonSetup.MainForm.newMousePt.X, RibbonSetup.MainForm.newMousePt.Y, RibbonSetup.MainForm.newMousePt.Z)
        Gl.glVertex3f(RibbonSetup.MainForm.CadPolylinePoints(1).Location.X, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Y, RibbonSetup.MainForm.CadPolylinePoints(1).Location.Z)
        Gl.glEnd()

        Gl.glDisable(Gl.GL_LINE_STIPPLE)
    End Sub
    Public Sub MirrorSelection()

        RibbonSetup.MainForm.SecimGrips.Clear()
        ' Every clone in this pass gets the same sequence number, so one undo removes them all
        ' together.
        RibbonSetup.MainForm.UndoClass.SiraNo += 1
        Dim secilenler As New List(Of IntPtr)
        For Each ptr As IntPtr In RibbonSetup.MainForm.activePage.SecilenCizgiler


            Dim handle As System.Runtime.InteropServices.GCHandle
            handle = System.Runtime.InteropServices.GCHandle.FromIntPtr(ptr)
            Dim ent As ObjLib.Entity
            ent = handle.Target
            ' Entities on locked layers are skipped and stay selected.
            If ent.Selected And ent._Layer.IsLocked = False Then
                Dim yeniEntity As ObjLib.Entity = Nothing
                ' The original entity stays in place, so the mirror adds a copy.
                ent.Clone(yeniEntity)
                Dim glid As Integer = ObjLib.GeometryHelpers.GetGlID()
                yeniEntity.ID = glid
                Dim gch As New System.Runtime.InteropServices.GCHandle
                gch = System.Runtime.InteropServices.GCHandle.Alloc(yeniEntity)
                yeniEntity.Handle = System.Runtime.InteropServices.GCHandle.ToIntPtr(gch)
                yeniEntity._Layer.CollectionEntities.Add(System.Runtime.InteropServices.GCHandle.ToIntPtr(gch))
                ' Only the local variable is reset. The handle stays allocated, because the layer
                ' and the selection list still use its IntPtr.
                gch = Nothing

                yeniEntity.MirrorEnd(RibbonSetup.MainForm.CadPolylinePoints(1).Location, RibbonSetup.MainForm.CadPolylinePoints(2).Location)
                yeniEntity.regen()
                yeniEntity.BBoxupdate()
                yeniEntity.Selected = True


                ent.Selected = False
                secilenler.Add(yeniEntity.Handle)
                RibbonSetup.MainForm.UndoClass.Ekle(yeniEntity, yeniEntity, Nothing, ObjLib.UndoRedoEvent.Add, RibbonSetup.MainForm.UndoClass.SiraNo)
            End If
        Next
        RibbonSetup.MainForm.activePage.SecilenCizgiler.Clear()
        ' After the swap, only the mirrored clones are selected.
        RibbonSetup.MainForm.activePage.SecilenCizgiler = secilenler
        Call GripMover.RebuildSelectionList(New ObjLib.Vector(0, 0, 0))


        If CBool(GetSetting(StringTable.GetString953(), StringTable.GetString954(), StringTable.GetString955(), False)) Then
            RibbonSetup.MainForm.SecimKaresiCizilebilir = False
            RibbonSetup.MainForm.secimiptal()
        End If
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()

        RibbonSetup.MainForm.DrawingMode = DrawingEnum.None
        ' Only index 0 is left, which drops both picked mirror points.
        ReDim RibbonSetup.MainForm.CadPolylinePoints(0)

    End Sub
End Module
End Namespace
