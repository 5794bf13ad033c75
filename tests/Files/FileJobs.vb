Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ObjLib

Namespace Files
    ''' <summary>What the file and plug-in tests share: the App's folder and string holders, the entities of a drawing
    ''' written as short geometry lines, and a modal window answered while the App's code waits on it.</summary>
    Friend Module FileJobs
        ''' <summary>The folder the build puts App.exe and its plug-ins in (the App takes it from Application.StartupPath).</summary>
        Friend ReadOnly AppFolder As String = IO.Path.GetDirectoryName(New Uri(AppFixture.Asm.CodeBase).LocalPath)
        Friend ReadOnly DataFolder As String = IO.Path.GetFullPath(IO.Path.Combine(AppFolder, "..", "..", "data"))

        ''' <summary>A value of the App's string holder App.Resources.StringTable.</summary>
        Friend Function Str(ByVal name As String) As String
            Return CStr(AppFixture.Asm.GetType("App.Resources.StringTable", True).GetProperty(name).GetValue(Nothing))
        End Function

        ''' <summary>A new file name in a folder of its own under the system's temporary folder.</summary>
        Friend Function TempFile(ByVal name As String) As String
            Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "files-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(d)
            Return IO.Path.Combine(d, name)
        End Function

        Private Function P(ByVal v As Vector) As String
            Return FormattableString.Invariant($"{v.X:0.###},{v.Y:0.###}")
        End Function
        ''' <summary>An entity as one line: kind, layer and geometry (angles in degrees).</summary>
        Friend Function Sig(ByVal e As Entity) As String
            Dim g As String
            Select Case True
                Case TypeOf e Is Line : g = "LINE " & P(CType(e, Line).StartPt) & " " & P(CType(e, Line).EndPt)
                Case TypeOf e Is Circle : g = FormattableString.Invariant($"CIRCLE {P(CType(e, Circle).Center)} r{CType(e, Circle)._radius:0.###}")
                Case TypeOf e Is Arc
                    Dim a As Arc = CType(e, Arc)
                    g = FormattableString.Invariant($"ARC {P(a.Center)} r{a._Radius:0.###} {a._StartAngle * 180 / Math.PI:0.#}-{a._EndAngle * 180 / Math.PI:0.#}")
                Case TypeOf e Is PolyLineObj
                    Dim pl As PolyLineObj = CType(e, PolyLineObj)
                    g = "PLINE" & If(pl._Closed, " closed", "") & String.Concat(pl.Points.Select(Function(v) " " & P(v.Location)))
                Case TypeOf e Is TextObj
                    Dim t As TextObj = CType(e, TextObj)
                    g = FormattableString.Invariant($"TEXT {P(t.Origin)} h{t.FontSize:0.###} {t.textStr}")
                Case TypeOf e Is BlockInsert : g = "INSERT " & CType(e, BlockInsert).BlockName & " " & P(CType(e, BlockInsert).Origin)
                Case Else : g = e.GetType().Name
            End Select
            Return e._Layer.Name & ": " & g
        End Function
        ''' <summary>The entities of the drawing's active page, as <see cref="Sig"/> lines in order.</summary>
        Friend Function Sigs(ByVal doc As AlnoRen.Form1) As List(Of String)
            Return Ents(doc).Select(AddressOf Sig).OrderBy(Function(s) s, StringComparer.Ordinal).ToList()
        End Function
        Friend Function Ents(ByVal doc As AlnoRen.Form1) As List(Of Entity)
            Return doc.activePage.LayerCollection.Values.SelectMany(Function(l) l.CollectionEntities.Cast(Of IntPtr)()) _
                .Select(Function(h) TryCast(GCHandle.FromIntPtr(h).Target, Entity)).Where(Function(e) e IsNot Nothing).ToList()
        End Function

        ''' <summary>
        ''' On the App's thread: a drawing added to the current document as the drawing commands add one: each entity takes
        ''' the active layer's style (DrawingCommands.ReadActiveLayerStyle) and a GL list (GetGlID) and goes in through
        ''' DrawingCommands.AddEntity. A line, a circle, an arc, a closed polyline and a text; with full, also a hatch
        ''' (ANSI31 in the polyline's square, from boundary lines as the DXF reader builds one) and a linear dimension (as
        ''' CreateDimension makes it with the current dimension style).
        ''' </summary>
        Friend Sub DrawSample(ByVal doc As AlnoRen.Form1, ByVal full As Boolean)
            Dim style As Object() = {Nothing, New AciColor, Nothing, LineWeight.ByLayer}
            AppFixture.CallApp("App.DrawingCommands", "ReadActiveLayerStyle", style)
            Dim L As Layers = style(0), C As AciColor = style(1), LT As CizgiTipi = style(2), LW As LineWeight = style(3)
            Dim add = Sub(e As Entity) AppFixture.CallApp("App.DrawingCommands", "AddEntity", e)
            add(New Line(New Vector(0, 0, 0), New Vector(100, 50, 0), 1, Class1.GetGlID, L, C, LT, LW))
            add(New Circle(1, Class1.GetGlID, New Vector(50, 30, 0), 12.5, L, C, LT, LW))
            add(New Arc(2, Class1.GetGlID, New Vector(20, 40, 0), 8, 0, Math.PI / 2, L, C, LT, LW))
            Dim corners = {New Vector(60, 5, 0), New Vector(80, 5, 0), New Vector(80, 25, 0), New Vector(60, 25, 0)}
            Dim pts(3) As PolylineVertex
            For i As Integer = 0 To 3 : pts(i).Location = corners(i) : Next
            add(New PolyLineObj(3, Class1.GetGlID, pts, True, L, C, False, LT, LW))
            add(New TextObj(New Vector(5, 55, 0), 1, Class1.GetGlID, L, C, LT, LW, doc.TextStyles.Values.First(), 2.5, "Sample text", New Vector(0, 0, 0), False))
            If Not full Then Exit Sub
            Dim h As New Hatch(10, Class1.GetGlID, New Vector(0, 0, 0), New PolylineVertex(0) {}, L, C, LT, "ANSI31", 0, 1, LW)
            For i As Integer = 0 To 3
                Dim edge As New Line With {.Type = ObjectType.Nesne_Line, .StartPt = corners(i), .EndPt = corners((i + 1) Mod 4)}
                Dim seg As New SegmentlerStr With {.Obje = edge, .SecimID = i + 1, .points = New Collection From {edge.StartPt, edge.EndPt}}
                h.Segments.Add(seg, seg.SecimID.ToString)
            Next
            h.HatchRegionBul(False) : h.HatchRegionSirala() : h.BBoxupdate()
            add(h)
            add(New DimentionLinear(New Vector(0, 0, 0), New Vector(100, 0, 0), 0, New Vector(50, -10, 0), 0, doc.CurrentDimStyle.name, Class1.GetGlID, L, C, LT, LW) With {.MyDimStyle = doc.DimentionStyles(doc.CurrentDimStyle.name)})
        End Sub

        ''' <summary>
        ''' Runs open, which shows modal windows and waits on them; each new modal window is handed to reply, which must close
        ''' it. Returns the texts of the windows answered (a message box's message, else the window's name). What reply throws is
        ''' thrown here once open has returned.
        ''' </summary>
        Friend Function Answer(ByVal open As Action, ByVal reply As Action(Of Form)) As List(Of String)
            Dim before As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
            Dim seen As New List(Of String)
            Dim err As Exception = Nothing
            Dim t As New Timer With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso Not before.Contains(x))
                                   If f Is Nothing Then Exit Sub
                                   t.Stop()
                                   Dim msg As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                   seen.Add(If(msg IsNot Nothing, CStr(msg.GetValue(f)), f.Name))
                                   Try
                                       reply(f)
                                   Catch ex As Exception
                                       If err Is Nothing Then err = ex
                                       f.Close()
                                   End Try
                                   t.Start()
                               End Sub
            t.Start()
            Try
                open()
            Finally
                t.Dispose()
            End Try
            If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
            Return seen
        End Function
        ''' <summary>An item of the main window's menus (the File menu's Open, Save As, Import > OBJ File, ...).</summary>
        Friend Function MainItem(ByVal name As String) As ToolStripItem
            Return CType(GetType(AlnoRen.MainForm).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Application.OpenForms.OfType(Of AlnoRen.MainForm)().First()), ToolStripItem)
        End Function
        ''' <summary>Answers an open or save file dialog as a user does: the file name typed in its name box, then its
        ''' Open/Save button; any other window (a message box) is closed.</summary>
        Friend Function Choose(ByVal path As String) As Action(Of Form)
            Return Sub(f As Form)
                       Dim box As ComboBox = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                       If box Is Nothing OrElse f.AcceptButton Is Nothing Then f.Close() : Exit Sub
                       box.Text = path
                       CType(f.AcceptButton, Button).PerformClick()
                   End Sub
        End Function
        ''' <summary>Closes a message box (or any window) with its first button or, without one, by closing it.</summary>
        Friend Sub Dismiss(ByVal f As Form)
            f.Close()
        End Sub
    End Module
End Namespace
