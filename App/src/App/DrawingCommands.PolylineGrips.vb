' Edits polyline entities through their selection grips and prepares the form for interactive
' polyline drawing. One path takes a selected grip, inserts a midpoint vertex beside that grip's
' vertex, reselects the grip nearest the new point and leaves the form in drawing mode 15001
' anchored there. The other path removes the vertex behind each selected grip. Both paths reach
' entity members by name through CallByName. Both rebuild RibbonSetup.MainForm.SecimGrips by
' dropping the edited entity's grips and calling EntityCommands.AddGrips, and they index that list
' through SelectedGlListNo.
Option Compare Text

Imports App.Resources

Namespace App
Partial Module DrawingCommands
    ''' <summary>
    ''' Inserts one vertex into the polyline behind the first selected grip and then starts drawing
    ''' from the inserted point.
    ''' </summary>
    Public Sub BeginPolylineGripEdit()
        Dim GripGoster As ObjLib.Vector
        Dim PolylineNo As Integer
        Try
            ' Only one selected grip is handled, because the Exit For at the end of the body
            ' leaves after the first pass. The loop also leaves early if the index lies past the
            ' end of SecimGrips.
            For i As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1
                If RibbonSetup.MainForm.SelectedGlListNo(i) > RibbonSetup.MainForm.SecimGrips.Count - 1 Then
                    Exit For
                End If

                ' The grip stores an IntPtr made from a GCHandle, and FromIntPtr rebuilds the
                ' handle so Target yields the entity object the grip belongs to.
                Dim gc As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(CType(CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)), StringTable.GetString843(), CallType.Get), IntPtr))

                Dim pl As ObjLib.Entity = gc.Target
                Dim KesilecekVertexNo As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)), StringTable.GetString846(), CallType.Get)
                Dim V1 As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)), StringTable.GetString845(), CallType.Get)
                Dim V2 As Integer = CallByName(RibbonSetup.MainForm.SecimGrips(RibbonSetup.MainForm.SelectedGlListNo(i)), StringTable.CachedString542(), CallType.Get)
                ' Only entities whose Type is 3 are edited. Any other type passes with no change,
                ' and GripGoster stays unset for the code after the Try.
                Select Case pl.Type
                    Case 3
                        Dim plObje As Object = pl
                        ' Both values are read from the vertex at the grip's position before V2
                        ' can move that position, and they become StartWidth and EndWidth of the
                        ' inserted vertex.
                        Dim ilkKalinlik As Object = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, KesilecekVertexNo - 1), StringTable.GetString1131(), CallType.Get)
                        Dim sonKalinlik As Object = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, KesilecekVertexNo - 1), StringTable.GetString1132(), CallType.Get)
                        ' When V2 is 1, the position comes from V1 instead: it is V1 + 1, wrapping
                        ' to 1 when that passes the vertex count. For example, with 5 vertices and
                        ' V1 = 5 the position becomes 1.
                        If V2 = 1 Then
                            KesilecekVertexNo = V1 + 1
                            If KesilecekVertexNo > CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) Then
                                KesilecekVertexNo = 1
                            End If
                        End If

                        ' The array bound is the old vertex count, so the array holds count + 1
                        ' elements, which is room for exactly one inserted vertex.
                        Dim V12 As ObjLib.PolylineVertex() = New ObjLib.PolylineVertex(CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get)) {}

                        Dim yenivn As Integer = 0
                        ' Vertices are copied in order, and at index KesilecekVertexNo - 1 a
                        ' midpoint vertex is added, with PolylineNo taking its new index and
                        ' GripGoster its location. For 4 vertices and KesilecekVertexNo = 3 the
                        ' result is v0, v1, mid(v1,v2), v2, v3 with PolylineNo = 2.
                        For nVertex As Object = 0 To CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1
                            If Not nVertex = KesilecekVertexNo - 1 Then
                                V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                                yenivn += 1
                            Else
                                Dim pt As ObjLib.Vector = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex), StringTable.GetString1133(), CallType.Get)
                                ' Away from index 0, the midpoint with the previous vertex goes in
                                ' front of the current vertex.
                                If Not nVertex = 0 Then
                                    Dim kiris As ObjLib.Vector = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex - 1), StringTable.GetString1133(), CallType.Get)
                                    V12(yenivn) = New ObjLib.PolylineVertex()
                                    V12(yenivn).Location = (kiris + pt) / 2
                                    V12(yenivn).StartWidth = ilkKalinlik
                                    V12(yenivn).EndWidth = sonKalinlik
                                    PolylineNo = yenivn
                                    yenivn += 1
                                    V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                                    yenivn += 1
                                    GripGoster = (kiris + pt) / 2
                                ElseIf CallByName(plObje, StringTable.GetString1134(), CallType.Get) Then
                                    Dim kiris As ObjLib.Vector = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1), StringTable.GetString1133(), CallType.Get)
                                    V12(yenivn) = New ObjLib.PolylineVertex()
                                    V12(yenivn).Location = (kiris + pt) / 2
                                    V12(yenivn).StartWidth = ilkKalinlik
                                    V12(yenivn).EndWidth = sonKalinlik
                                    PolylineNo = yenivn
                                    yenivn += 1
                                    V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                                    yenivn += 1
                                    GripGoster = (kiris + pt) / 2
                                ElseIf nVertex <> CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1 Then
                                    V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                                    yenivn += 1
                                    Dim kiris As ObjLib.Vector = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex + 1), StringTable.GetString1133(), CallType.Get)
                                    V12(yenivn) = New ObjLib.PolylineVertex()
                                    V12(yenivn).Location = (kiris + pt) / 2
                                    V12(yenivn).StartWidth = ilkKalinlik
                                    V12(yenivn).EndWidth = sonKalinlik
                                    PolylineNo = yenivn
                                    yenivn += 1
                                    GripGoster = (kiris + pt) / 2
                                Else
                                    Dim kiris As ObjLib.Vector = CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex - 1), StringTable.GetString1133(), CallType.Get)
                                    V12(yenivn) = New ObjLib.PolylineVertex()
                                    V12(yenivn).Location = (kiris + pt) / 2
                                    V12(yenivn).StartWidth = ilkKalinlik
                                    V12(yenivn).EndWidth = sonKalinlik
                                    PolylineNo = yenivn
                                    yenivn += 1
                                    V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                                    yenivn += 1
                                    GripGoster = (kiris + pt) / 2
                                End If
                            End If
                        Next
                        ' The new array replaces the vertex list as a whole through the property
                        ' setter, and then three methods are called on the entity by name in this
                        ' order.
                        CallByName(plObje, StringTable.GetString1130(), CallType.Set, New Object() {V12})
                        CallByName(plObje, StringTable.GetString822(), CallType.Method)
                        CallByName(plObje, StringTable.GetString1135(), CallType.Method)
                        CallByName(plObje, StringTable.GetString824(), CallType.Method)

                        ' A SecimInfo for the inserted vertex is appended to SecimGrips, located
                        ' at GripGoster and carrying PolylineNo as its GripNo.
                        Dim sec As New ObjLib.SecimInfo
                        sec.Pt = New ObjLib.Vector
                        sec.ObjeNo = CallByName(plObje, StringTable.GetString1136(), CallType.Get)
                        sec.GripNo = PolylineNo
                        sec.Pt = New ObjLib.Vector
                        sec.Pt = GripGoster
                        RibbonSetup.MainForm.SecimGrips.Add(sec)

                        sec = New ObjLib.SecimInfo()
                        Dim yenisec As ArrayList = New ArrayList()
                        ' Every grip whose ObjeNo equals the entity's IntPtr-valued property is
                        ' left out of a fresh ArrayList. AddGrips then regenerates this entity's
                        ' grips from its new vertex list, so the grip numbering follows the edited
                        ' geometry.
                        For j As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
                            Dim gr As ObjLib.SecimInfo = RibbonSetup.MainForm.SecimGrips(j)
                            If Not gr.ObjeNo = CType(CallByName(plObje, StringTable.GetString820(), CallType.Get), IntPtr) Then
                                yenisec.Add(gr)
                            End If
                        Next
                        RibbonSetup.MainForm.SecimGrips = yenisec
                        EntityCommands.AddGrips(CType(plObje, ObjLib.Entity))
                End Select

                Exit For
            Next
        Catch ex As Exception
        End Try
        ' This part runs whether or not the edit succeeded, because the empty Catch discards any
        ' exception raised above.
        RibbonSetup.MainForm.SelectedGlListNo.Clear()
        ' Selects only the first grip whose point lies within RibbonSetup.CursorX of GripGoster,
        ' measured with norm2.
        For i As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
            Dim Dis As ObjLib.Vector = GripGoster - CType(CallByName(RibbonSetup.MainForm.SecimGrips(i), StringTable.GetString1137(), CallType.Get), ObjLib.Vector)
            If Dis.norm2 < RibbonSetup.CursorX _
                AndAlso Not RibbonSetup.MainForm.SelectedGlListNo.Contains(i) Then
                RibbonSetup.MainForm.SelectedGlListNo.Add(i)
                Exit For
            End If
        Next
        ' Puts the form in drawing mode 15001 with a two-element CadPolylinePoints whose element 1
        ' sits at the inserted point, and then repaints. BeginPolylineDrawing makes the same setup
        ' from the mouse point.
        RibbonSetup.MainForm.DrawingMode = 15001
        CadCommandHelper.SetCommandLineText(StringTable.CommandLinePrefix(), System.Windows.Forms.Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString555()) & StringTable.LineBreakText())
        RibbonSetup.EmptySetting = StringTable.CachedString556()
        RibbonSetup.MainForm.SecimKaresiCizilebilir = False
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {}
        RibbonSetup.MainForm.CadPolylinePoints(1).Location = GripGoster
        RibbonSetup.MainForm.glControlPaint()

    End Sub


    ''' <summary>
    ''' Removes the vertex behind each selected grip, skipping polylines that would fall to two
    ''' vertices or fewer, and then refreshes and repaints the drawing.
    ''' </summary>
    Public Sub CommitPolylineGripEdit()
        ' Holds the list as it was on entry. SecimGrips is replaced by a new ArrayList after each
        ' removal, so SelectedGlListNo indices keep pointing into this original list on every
        ' pass.
        Dim eskiGrips As Object = RibbonSetup.MainForm.SecimGrips
        Dim silinenler As New List(Of ObjLib.SecimInfo)
        ' Every selected grip is handled here, and the loop stops only at the first index past the
        ' end of the original list.
        For i As Integer = 0 To RibbonSetup.MainForm.SelectedGlListNo.Count - 1
            If RibbonSetup.MainForm.SelectedGlListNo(i) > eskiGrips.Count - 1 Then
                Exit For
            End If
            Dim secilen As ObjLib.SecimInfo = eskiGrips(RibbonSetup.MainForm.SelectedGlListNo(i))
            Dim gc As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(CType(CallByName(secilen, StringTable.GetString843(), CallType.Get), IntPtr))

            Dim pl As ObjLib.Entity = gc.Target
            Dim KesilecekVertexNo As Integer = CallByName(secilen, StringTable.GetString846(), CallType.Get)
            ' Vertices already removed before this one from the same entity move it down.
            KesilecekVertexNo -= silinenler.Where(Function(s) s.ObjeNo = secilen.ObjeNo AndAlso s.GripNo < secilen.GripNo).Count()
            Dim V1 As Integer = CallByName(secilen, StringTable.GetString845(), CallType.Get)
            Dim V2 As Integer = CallByName(secilen, StringTable.CachedString542(), CallType.Get)
            ' Only Type 3 entities with a position greater than zero are changed.
            If pl.Type = 3 AndAlso KesilecekVertexNo > 0 Then
                Dim plObje As Object = pl
                ' A vertex is removed only while the entity has more than two. With exactly two,
                ' the grip is skipped and is not added to silinenler.
                If CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) > 2 Then
                    ' The array bound is two below the count read through this property.
                    Dim V12 As ObjLib.PolylineVertex() = New ObjLib.PolylineVertex(CallByName(CallByName(plObje, StringTable.GetString1138(), CallType.Get), StringTable.GetString983(), CallType.Get) - 2) {}
                    Dim yenivn As Integer = 0
                    ' Copies every vertex except the one at index KesilecekVertexNo - 1. With 4
                    ' vertices and KesilecekVertexNo = 2, the kept order is v0, v2, v3.
                    For nVertex As Object = 0 To CallByName(CallByName(plObje, StringTable.GetString1130(), CallType.Get), StringTable.GetString983(), CallType.Get) - 1
                        If Not nVertex = KesilecekVertexNo - 1 Then
                            V12(yenivn) = CallByName(plObje, StringTable.GetString1130(), CallType.Get, nVertex)
                            yenivn += 1
                        End If
                    Next
                    ' The same three entity methods as in BeginPolylineGripEdit run after the
                    ' setter, but in a different order.
                    CallByName(plObje, StringTable.GetString1130(), CallType.Set, New Object() {V12})
                    CallByName(plObje, StringTable.GetString1135(), CallType.Method)
                    CallByName(plObje, StringTable.GetString824(), CallType.Method)
                    CallByName(plObje, StringTable.GetString822(), CallType.Method)

                    ' The grip list is rebuilt the same way as in BeginPolylineGripEdit: this
                    ' entity's grips are dropped and regenerated from the shortened vertex list.
                    Dim yenisec As ArrayList = New ArrayList()
                    For j As Integer = 0 To RibbonSetup.MainForm.SecimGrips.Count - 1
                        Dim gr As ObjLib.SecimInfo = RibbonSetup.MainForm.SecimGrips(j)
                        If Not gr.ObjeNo = CType(CallByName(plObje, StringTable.GetString820(), CallType.Get), IntPtr) Then
                            yenisec.Add(gr)
                        End If
                    Next
                    RibbonSetup.MainForm.SecimGrips = yenisec
                    EntityCommands.AddGrips(CType(plObje, ObjLib.Entity))
                    ' Recording the grip lets later grips of the same entity with a higher GripNo
                    ' shift their position down by one.
                    silinenler.Add(secilen)
                End If
            End If
        Next
        ' After all removals, the drawing list is refreshed, the view repainted and the background
        ' image saved. The selection is then cleared, since its indices refer to the old grip
        ' list.
        RibbonSetup.MainForm.CizimListUpdate(0)
        RibbonSetup.MainForm.glControlPaint()
        RibbonSetup.MainForm.savebackgroundimage()
        RibbonSetup.MainForm.SelectedGlListNo.Clear()
    End Sub

    ''' <summary>
    ''' Starts polyline drawing in mode 15001 at the current mouse point, with the same command line
    ''' text and settings as the grip edit but without a repaint.
    ''' </summary>
    Public Sub BeginPolylineDrawing()
        RibbonSetup.MainForm.DrawingMode = 15001
        CadCommandHelper.SetCommandLineText(StringTable.CommandLinePrefix(), System.Windows.Forms.Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString555()) & StringTable.LineBreakText())
        RibbonSetup.EmptySetting = StringTable.CachedString556()
        RibbonSetup.MainForm.SecimKaresiCizilebilir = False
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {}
        RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.newMousePt

    End Sub

    ''' <summary>
    ''' Makes the same setup as BeginPolylineDrawing, but in drawing mode 1500123.
    ''' </summary>
    Public Sub BeginAltPolylineDrawing()

        RibbonSetup.MainForm.DrawingMode = 1500123
        CadCommandHelper.SetCommandLineText(StringTable.CommandLinePrefix(), System.Windows.Forms.Keys.None, ObjLib.GeometryHelpers.GetStr(StringTable.CachedString555()) & StringTable.LineBreakText())
        RibbonSetup.EmptySetting = StringTable.CachedString556()
        RibbonSetup.MainForm.SecimKaresiCizilebilir = False
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(1) {}
        RibbonSetup.MainForm.CadPolylinePoints(1).Location = RibbonSetup.MainForm.newMousePt
    End Sub


End Module
End Namespace
