''' <summary>The entity helpers of module A.H under the names other entity files call them by.</summary>
Public Class Helpers
    Public Shared Sub AddEntity(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Function AngleOf(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Shared Function RotateVector(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Shared Sub SetLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    Public NotInheritable Class EntityTools
        Public Shared Sub NotifyEntityAdded(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        Public Shared Function RotateAroundAxis(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        Public Shared Sub ApplyLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
            A.H.updateLinewieghtALL(ent, layer1, lw)
        End Sub
    End Class
End Class

''' <summary>The same helpers as Hatch and the dimension files reach them through CadTools.</summary>
Public NotInheritable Class CadTools
    Public Class Helpers
        Inherits Global.ObjLib.Helpers
    End Class
    Public Shared Sub DrawingEntityAdds(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Function GetAngle(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Shared Function GetvectorRotation(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Shared Sub LineWeightBasildimi(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    ''' <summary>Where the infinite line through p1 and p2 meets the circle or arc (Class1.intersection_line_circle).</summary>
    Public Shared Function KenarKesisimi(ByVal p1 As Vector, ByVal p2 As Vector, ByVal circle1 As Object, ByRef out1 As Vector, ByRef out2 As Vector) As Boolean
        Return Class1.intersection_line_circle(p1, p2, circle1, out1, out2)
    End Function
End Class

''' <summary>The same helpers under the names the entity classes call unqualified.</summary>
Public Module EntityGeometry
    Public Function acilaracı(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function angbetween2Vec(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function RadtoDegree(ByVal p1 As Vector, ByVal p2 As Vector) As Double
        Return A.H.GetAngle(p1, p2)
    End Function
    Public Function rotateVector(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Function RotatePoint(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Function doRotation(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
    Public Sub LayerLineWeightUpdate(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
End Module

''' <summary>Registration, line weight and grip helpers under the names the entity files call them by (module A.H does the work).</summary>
Public Module EntityBookkeeping
    ''' <summary>Registers a new entity with its layer (A.H.AddObjToCollection).</summary>
    Public Sub AddEntity(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Sub wrlddn(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    ''' <summary>Screen line width of ent from its weight, ByLayer taking the layer's (A.H.updateLinewieghtALL).</summary>
    Public Sub getLineWeigtByLayer(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    Public Sub Ltypemakepolyline(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
    ''' <summary>An installation block has one grip, its insertion point.</summary>
    Public Sub SetGripPoints(ByVal ins As BlockInsert)
        If ins.GripPoints Is Nothing OrElse ins.GripPoints.Length = 0 Then ReDim ins.GripPoints(0)
        ins.GripPoints(0) = ins.Origin
    End Sub
    ''' <summary>Grips again after the box changed (SetGripPoints).</summary>
    Public Sub DrawGripPoints(ByVal ins As BlockInsert)
        SetGripPoints(ins)
    End Sub
    Public Sub BBGuncelle(ByVal ent As Entity)
        ent.BBoxupdate()
    End Sub
    ''' <summary>RealBoundingPts from the bounding box just computed, relative to the insertion point.</summary>
    Public Sub BBTanimla(ByVal ins As BlockInsert)
        Dim b As RectangleF = ins.BOundingBox
        ins.RealBoundingPts(0) = New Vector(b.Left, b.Top, 0) - ins.Origin
        ins.RealBoundingPts(1) = New Vector(b.Right, b.Top, 0) - ins.Origin
        ins.RealBoundingPts(2) = New Vector(b.Right, b.Bottom, 0) - ins.Origin
        ins.RealBoundingPts(3) = New Vector(b.Left, b.Bottom, 0) - ins.Origin
    End Sub
    ''' <summary>Gives the insert one attribute per attribute text of its block, holding the definition's default
    ''' as its value (the text where the drawing holds no definition of that name).</summary>
    Public Sub UpdateAttributs(ByVal ins As BlockInsert)
        If ins.blok1 Is Nothing Then Exit Sub
        ins.Attributes = Nothing
        For Each p As IntPtr In ins.blok1.Objects
            Dim t As TextObj = TryCast(Runtime.InteropServices.GCHandle.FromIntPtr(p).Target, TextObj)
            If t Is Nothing OrElse String.IsNullOrEmpty(t.AttributeName) Then Continue For
            Dim att As New AttributeStructureShort
            att.Name = t.AttributeName
            att.DefaultValue = If(ActiveDoc1.GetAttribute().Contains(t.AttributeName), ActiveDoc1.GetAttribute()(t.AttributeName).DefaultValue, t.textStr)
            att.InsertPt = t.Origin
            ins.AddAttribute(att)
        Next
    End Sub
End Module

''' <summary>The same registration and line weight helpers as the other entity files reach them.</summary>
Public NotInheritable Class drawOrderArr
    Public Shared Sub newEntityAddUpdate(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
End Class
Public NotInheritable Class EntityRegistry
    Public Shared Sub Register(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
End Class
Public NotInheritable Class LayerTools
    Public Shared Sub AddObjecttoLayerNEW(ByVal ent As Entity)
        A.H.AddObjToCollection(ent)
    End Sub
    Public Shared Sub UpdateLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
        A.H.updateLinewieghtALL(ent, layer1, lw)
    End Sub
End Class
Public NotInheritable Class intersectionFunctions
    ''' <summary>Direction angle of v2 measured from v1, in degrees 0 to 360 (Class1.GetAngle).</summary>
    Public Shared Function Angle(ByVal v1 As Vector, ByVal v2 As Vector) As Double
        Return Class1.GetAngle(v1, v2)
    End Function
End Class
Public NotInheritable Class Functions
    ''' <summary>v turned by angle radians about axis (A.H.GetRotatedVector).</summary>
    Public Shared Function RotatebyZ(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
        Return A.H.GetRotatedVector(v, axis, angle)
    End Function
End Class
Partial Public Class DimentionLinear
    ''' <summary>The helpers DimentionLinear calls through the name MainForm.</summary>
    Private NotInheritable Class MainForm
        Public Shared Sub AddEntityToModelSpace(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        Public Shared Function Rotation2D(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        Public Shared Sub SetLineWeight(ByVal ent As Entity, ByVal layer1 As Layers, ByVal lw As LineWeight)
            A.H.updateLinewieghtALL(ent, layer1, lw)
        End Sub
    End Class
End Class

Namespace Common
    ''' <summary>Helpers Images reaches as Common.Helper: registration, rotation, angle and the shared dash state of Entity.</summary>
    Public NotInheritable Class Helper
        Public Shared Sub AddInstance(ByVal ent As Entity)
            A.H.AddObjToCollection(ent)
        End Sub
        Public Shared Function RotateAroundAxis(ByVal v As Vector, ByVal axis As Vector, ByVal angle As Double) As Vector
            Return A.H.GetRotatedVector(v, axis, angle)
        End Function
        ''' <summary>Direction angle of v2 measured from v1, in degrees 0 to 360 (Class1.GetAngle).</summary>
        Public Shared Function AngleBetween(ByVal v1 As Vector, ByVal v2 As Vector) As Double
            Return Class1.GetAngle(v1, v2)
        End Function
        ''' <summary>1-based line type element the dash pattern is at (Entity.bwk).</summary>
        Public Shared Property kesikliCizgipattern As Integer
            Get
                Return Entity.bwk
            End Get
            Set(ByVal value As Integer)
                Entity.bwk = value
            End Set
        End Property
        ''' <summary>Length of that element already drawn (Entity.bwl).</summary>
        Public Shared Property kesikliCizgipatCount As Double
            Get
                Return Entity.bwl
            End Get
            Set(ByVal value As Double)
                Entity.bwl = value
            End Set
        End Property
    End Class
End Namespace

''' <summary>Opens the text style editor of the FontImport plug-in that the build puts beside the program.</summary>
Public NotInheritable Class TextStyleEditor
    Public Shared Sub ShowEditor()
        Dim editor As Object = Activator.CreateInstance(Reflection.Assembly.LoadFrom(IO.Path.Combine(Application.StartupPath, "FontImport.dll")).GetType("FontImport.FontImportClass"))
        editor.ObjeAta(ActiveDoc1)
        editor.showFontImport(New Point(Cursor.Position.X - 100, Cursor.Position.Y - 50))
    End Sub
End Class

Partial Public Class HatchTabForm
    Public Function ControlHatchPattern() As ToolStripComboBox
        Return ToolHatchHatchPattern
    End Function
    Public Function ControlFHattchAngle() As ToolStripComboBox
        Return ToolHatchHatchAngle
    End Function
    Public Function ControlHatcScale() As ToolStripComboBox
        Return ToolHatchHatchScale
    End Function
End Class

''' <summary>The child index Hatch gives a hole ring (0 for an outline); the triangulator copies it into P*_child_Obj.</summary>
Partial Public Class reginfo
    Public tehditli As Integer
    ''' <summary>The outline's points, under the name the hatch preview reads.</summary>
    Public ReadOnly Property Points As Vector()
        Get
            Return SegmentPtler
        End Get
    End Property
End Class

''' <summary>
''' Ear-clipping triangulation of one outline with holes. The first reginfo of the collection is the outline, the others
''' are holes inside it; each hole is joined to the outline by a bridge to the nearest vertex it can see, then ears are cut.
''' A triangle corner gives its ring's SegmentPtler index (P1..P3), RegionNo (P*_Obj) and tehditli (P*_child_Obj).
''' The rings are projected on the plane of the outline, so 3D faces work too, and the triangles keep the outline's winding.
''' A closing point equal to the first and repeated points are left out.
''' </summary>
Public NotInheritable Class TriangulateEarClipping
    Private Structure Kose
        Public U As Double, V As Double
        Public Halka As reginfo
        Public No As Integer
    End Structure

    Public Shared Function Triangulate(ByVal regions As Collection) As List(Of TriangleEski)
        Dim sonuc As New List(Of TriangleEski)
        If regions Is Nothing OrElse regions.Count = 0 Then Return sonuc
        Dim dis As reginfo = regions(1)
        If dis Is Nothing OrElse dis.SegmentPtler Is Nothing OrElse dis.SegmentPtler.Length < 3 Then Return sonuc
        Dim n As Vector = Vector.CalcNormalPolygon(dis.SegmentPtler)
        If n.norm2 = 0 Then Return sonuc
        Dim eksen As Integer = 2
        If Math.Abs(n.X) >= Math.Abs(n.Y) AndAlso Math.Abs(n.X) > Math.Abs(n.Z) Then
            eksen = 0
        ElseIf Math.Abs(n.Y) > Math.Abs(n.Z) Then
            eksen = 1
        End If
        Dim olcek As Double = 0
        For Each p As Vector In dis.SegmentPtler
            olcek = Math.Max(olcek, Math.Max(Math.Abs(p.X), Math.Max(Math.Abs(p.Y), Math.Abs(p.Z))))
        Next
        If olcek = 0 Then Return sonuc
        Dim tol As Double = olcek * 0.000000001
        Dim halkalar As New List(Of List(Of Kose))
        For k As Integer = 1 To regions.Count
            Dim r As reginfo = regions(k)
            If r Is Nothing OrElse r.SegmentPtler Is Nothing Then Continue For
            Dim h As New List(Of Kose)
            For i As Integer = 0 To r.SegmentPtler.Length - 1
                Dim p As Vector = r.SegmentPtler(i)
                Dim c As New Kose With {.Halka = r, .No = i}
                Select Case eksen
                    Case 0 : c.U = p.Y : c.V = p.Z
                    Case 1 : c.U = p.Z : c.V = p.X
                    Case Else : c.U = p.X : c.V = p.Y
                End Select
                If h.Count > 0 AndAlso Ayni(h(h.Count - 1), c, tol) Then Continue For
                h.Add(c)
            Next
            Do While h.Count > 1 AndAlso Ayni(h(0), h(h.Count - 1), tol)
                h.RemoveAt(h.Count - 1)
            Loop
            If h.Count >= 3 Then halkalar.Add(h)
            If k = 1 AndAlso h.Count < 3 Then Return sonuc
        Next
        ' Outline counter-clockwise in the working plane (mirrored if need be, which keeps the outline's winding in the
        ' triangles), holes clockwise.
        Dim ters As Boolean = Alan(halkalar(0)) < 0
        If ters Then
            For Each h As List(Of Kose) In halkalar
                For i As Integer = 0 To h.Count - 1
                    Dim c As Kose = h(i) : c.U = -c.U : h(i) = c
                Next
            Next
        End If
        For i As Integer = 1 To halkalar.Count - 1
            If Alan(halkalar(i)) > 0 Then halkalar(i).Reverse()
        Next
        Dim poli As List(Of Kose) = halkalar(0)
        Dim delikler As List(Of List(Of Kose)) = halkalar.GetRange(1, halkalar.Count - 1)
        delikler.Sort(Function(a, b) EnSag(b).CompareTo(EnSag(a)))
        Do While delikler.Count > 0
            Dim h As List(Of Kose) = delikler(0)
            delikler.RemoveAt(0)
            poli = KopruKur(poli, h, delikler, tol)
        Loop
        KulakKes(poli, sonuc, olcek * olcek * 0.000000000001)
        Return sonuc
    End Function

    Private Shared Function Ayni(ByVal a As Kose, ByVal b As Kose, ByVal tol As Double) As Boolean
        Return Math.Abs(a.U - b.U) <= tol AndAlso Math.Abs(a.V - b.V) <= tol
    End Function
    Private Shared Function Alan(ByVal h As List(Of Kose)) As Double
        Dim s As Double = 0
        For i As Integer = 0 To h.Count - 1
            Dim a As Kose = h(i), b As Kose = h((i + 1) Mod h.Count)
            s += a.U * b.V - b.U * a.V
        Next
        Return s / 2
    End Function
    Private Shared Function EnSag(ByVal h As List(Of Kose)) As Double
        Dim m As Double = Double.MinValue
        For Each c As Kose In h
            If c.U > m Then m = c.U
        Next
        Return m
    End Function
    Private Shared Function Capraz(ByVal a As Kose, ByVal b As Kose, ByVal c As Kose) As Double
        Return (b.U - a.U) * (c.V - a.V) - (b.V - a.V) * (c.U - a.U)
    End Function

    ''' <summary>True when the open segments p1-p2 and q1-q2 cross (touching at an end does not count).</summary>
    Private Shared Function Kesisir(ByVal p1 As Kose, ByVal p2 As Kose, ByVal q1 As Kose, ByVal q2 As Kose, ByVal tol As Double) As Boolean
        If Ayni(p1, q1, tol) OrElse Ayni(p1, q2, tol) OrElse Ayni(p2, q1, tol) OrElse Ayni(p2, q2, tol) Then Return False
        Dim d1 As Double = Capraz(p1, p2, q1), d2 As Double = Capraz(p1, p2, q2)
        Dim d3 As Double = Capraz(q1, q2, p1), d4 As Double = Capraz(q1, q2, p2)
        If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
        ' A vertex lying on the other segment blocks the bridge too.
        If d1 = 0 AndAlso Uzerinde(p1, p2, q1) Then Return True
        If d2 = 0 AndAlso Uzerinde(p1, p2, q2) Then Return True
        If d3 = 0 AndAlso Uzerinde(q1, q2, p1) Then Return True
        If d4 = 0 AndAlso Uzerinde(q1, q2, p2) Then Return True
        Return False
    End Function
    Private Shared Function Uzerinde(ByVal a As Kose, ByVal b As Kose, ByVal p As Kose) As Boolean
        Return p.U >= Math.Min(a.U, b.U) AndAlso p.U <= Math.Max(a.U, b.U) AndAlso p.V >= Math.Min(a.V, b.V) AndAlso p.V <= Math.Max(a.V, b.V)
    End Function
    ''' <summary>True when p lies inside the corner prev-v-next of a counter-clockwise ring.</summary>
    Private Shared Function KoseIcinde(ByVal onceki As Kose, ByVal v As Kose, ByVal sonraki As Kose, ByVal p As Kose) As Boolean
        If Capraz(onceki, v, sonraki) >= 0 Then Return Capraz(v, p, onceki) > 0 AndAlso Capraz(p, v, sonraki) > 0
        Return Not (Capraz(v, p, sonraki) >= 0 AndAlso Capraz(p, v, onceki) >= 0)
    End Function

    ''' <summary>Joins hole h to poli at the nearest poli vertex its right-most vertex sees: poli ... V, M, hole ..., M, V ...</summary>
    Private Shared Function KopruKur(ByVal poli As List(Of Kose), ByVal h As List(Of Kose), ByVal kalan As List(Of List(Of Kose)), ByVal tol As Double) As List(Of Kose)
        Dim mi As Integer = 0
        For i As Integer = 1 To h.Count - 1
            If h(i).U > h(mi).U OrElse (h(i).U = h(mi).U AndAlso h(i).V < h(mi).V) Then mi = i
        Next
        Dim m As Kose = h(mi)
        Dim sira As New List(Of Integer)(Enumerable.Range(0, poli.Count))
        sira.Sort(Function(a, b) ((poli(a).U - m.U) ^ 2 + (poli(a).V - m.V) ^ 2).CompareTo((poli(b).U - m.U) ^ 2 + (poli(b).V - m.V) ^ 2))
        Dim secilen As Integer = -1
        For Each j As Integer In sira
            Dim v As Kose = poli(j)
            If Not KoseIcinde(poli((j - 1 + poli.Count) Mod poli.Count), v, poli((j + 1) Mod poli.Count), m) Then Continue For
            If Gorur(m, v, poli, tol) AndAlso Gorur(m, v, h, tol) AndAlso kalan.TrueForAll(Function(d) Gorur(m, v, d, tol)) Then
                secilen = j
                Exit For
            End If
        Next
        If secilen < 0 Then secilen = sira(0)
        Dim yeni As New List(Of Kose)(poli.Count + h.Count + 2)
        yeni.AddRange(poli.GetRange(0, secilen + 1))
        For i As Integer = 0 To h.Count
            yeni.Add(h((mi + i) Mod h.Count))
        Next
        yeni.AddRange(poli.GetRange(secilen, poli.Count - secilen))
        Return yeni
    End Function
    Private Shared Function Gorur(ByVal m As Kose, ByVal v As Kose, ByVal halka As List(Of Kose), ByVal tol As Double) As Boolean
        For i As Integer = 0 To halka.Count - 1
            If Kesisir(m, v, halka(i), halka((i + 1) Mod halka.Count), tol) Then Return False
        Next
        Return True
    End Function

    ''' <summary>Cuts ears off the counter-clockwise ring; a ring left without an ear drops its flattest corner.</summary>
    Private Shared Sub KulakKes(ByVal poli As List(Of Kose), ByVal sonuc As List(Of TriangleEski), ByVal eps As Double)
        Dim say As Integer = poli.Count
        Dim onc(say - 1) As Integer, son(say - 1) As Integer
        For i As Integer = 0 To say - 1
            onc(i) = (i - 1 + say) Mod say
            son(i) = (i + 1) Mod say
        Next
        Dim i0 As Integer = 0
        Do While say > 3
            Dim bulundu As Boolean = False
            Dim i As Integer = i0
            For adim As Integer = 1 To say
                If Kulak(poli, onc, son, i, eps) Then
                    Ekle(sonuc, poli(onc(i)), poli(i), poli(son(i)))
                    Cikar(onc, son, i)
                    say -= 1
                    i0 = onc(i)
                    bulundu = True
                    Exit For
                End If
                i = son(i)
            Next
            If bulundu Then Continue Do
            ' No ear: the ring is degenerate here. Drop the corner with the smallest turn (collinear or spike).
            Dim enk As Integer = i0, enkDeger As Double = Double.MaxValue
            i = i0
            For adim As Integer = 1 To say
                Dim c As Double = Math.Abs(Capraz(poli(onc(i)), poli(i), poli(son(i))))
                If c < enkDeger Then enkDeger = c : enk = i
                i = son(i)
            Next
            If Capraz(poli(onc(enk)), poli(enk), poli(son(enk))) > eps Then Ekle(sonuc, poli(onc(enk)), poli(enk), poli(son(enk)))
            Cikar(onc, son, enk)
            say -= 1
            i0 = onc(enk)
        Loop
        If Capraz(poli(onc(i0)), poli(i0), poli(son(i0))) > eps Then Ekle(sonuc, poli(onc(i0)), poli(i0), poli(son(i0)))
    End Sub
    Private Shared Sub Cikar(ByVal onc() As Integer, ByVal son() As Integer, ByVal i As Integer)
        son(onc(i)) = son(i)
        onc(son(i)) = onc(i)
    End Sub
    Private Shared Function Kulak(ByVal poli As List(Of Kose), ByVal onc() As Integer, ByVal son() As Integer, ByVal i As Integer, ByVal eps As Double) As Boolean
        Dim a As Kose = poli(onc(i)), b As Kose = poli(i), c As Kose = poli(son(i))
        If Capraz(a, b, c) <= eps Then Return False
        Dim j As Integer = son(son(i))
        Do While j <> onc(i)
            Dim p As Kose = poli(j)
            If Not (SamePos(p, a) OrElse SamePos(p, b) OrElse SamePos(p, c)) Then
                If Capraz(poli(onc(j)), p, poli(son(j))) <= eps Then
                    If Capraz(a, b, p) >= 0 AndAlso Capraz(b, c, p) >= 0 AndAlso Capraz(c, a, p) >= 0 Then Return False
                End If
            End If
            j = son(j)
        Loop
        Return True
    End Function
    Private Shared Function SamePos(ByVal a As Kose, ByVal b As Kose) As Boolean
        Return a.U = b.U AndAlso a.V = b.V
    End Function
    Private Shared Sub Ekle(ByVal sonuc As List(Of TriangleEski), ByVal a As Kose, ByVal b As Kose, ByVal c As Kose)
        Dim tr As New TriangleEski
        tr.P1 = a.No : tr.P1_Obj = a.Halka.RegionNo : tr.P1_child_Obj = a.Halka.tehditli
        tr.P2 = b.No : tr.P2_Obj = b.Halka.RegionNo : tr.P2_child_Obj = b.Halka.tehditli
        tr.P3 = c.No : tr.P3_Obj = c.Halka.RegionNo : tr.P3_child_Obj = c.Halka.tehditli
        sonuc.Add(tr)
    End Sub
End Class

Partial Public Class SaveFileClass1
    Private Sub CreateDimArrows(ByVal dimName As String)
        DimentionModule.CreateDimArrows(dimName)
    End Sub

    ''' <summary>
    ''' Insert record as open_entities_insert reads it: code 9, the upper bound of the block name bytes, the Ver1Insert
    ''' record, the attribute count, then per attribute its insert point, name upper bound and bytes, value upper bound
    ''' and bytes, and type. The block name ends as save_blocks ends block names, so that the two match when read back.
    ''' </summary>
    Public Sub save_entities_insert(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
        Dim ins As BlockInsert = objee1
        Dim MF As New Vector
        If bxj = False Then MF = Class1.ActiveDoc1.MyMatrix
        Dim yaz As New Ver1Insert
        yaz.BlockName = System.Text.Encoding.UTF8.GetBytes(ins.BlockName & Chr(34) & "0")
        yaz.Origin = ins.Origin + MF
        yaz.Scale = ins.Scale
        yaz.Angle = ins.Angle
        yaz.fixscale = ins.fixscale
        yaz.Layer = ins._Layer.GlID
        yaz.LineType = ins.MyLineType.id
        With yaz.Color
            .R = ins._Color.R : .G = ins._Color.G : .B = ins._Color.B : .i = ins._Color.Index : .T = ins._Color.UseTrueColor
        End With
        yaz.LineWeight = ins._LineWeight
        yaz.TypeAlt = ins.TypeAlt
        yaz.owner = ownerid
        yaz.LineTypeScale = ins._LineTypeScale
        yaz.kalinlik = ins.kalinlik
        FilePut(Fileno, 9)
        FilePut(Fileno, yaz.BlockName.Length - 1)
        FilePut(Fileno, yaz)
        Dim atts As New List(Of AttributeStructureShort)
        If ins.Attributes IsNot Nothing Then atts.AddRange(ins.Attributes.Values)
        FilePut(Fileno, atts.Count)
        For Each att As AttributeStructureShort In atts
            FilePut(Fileno, att.InsertPt)
            Dim ad As Byte() = System.Text.Encoding.UTF8.GetBytes(att.Name & ClassActiveDoc1.pp)
            FilePut(Fileno, ad.Length - 1)
            FilePut(Fileno, ad)
            Dim deger As Byte() = System.Text.Encoding.UTF8.GetBytes(att.DefaultValue & ClassActiveDoc1.pp)
            FilePut(Fileno, deger.Length - 1)
            FilePut(Fileno, deger)
            FilePut(Fileno, att.Type)
        Next
    End Sub

    ''' <summary>
    ''' Writes nothing, like save_entities_Solid3d for the object it belongs to: open_entities has no code for a light
    ''' record (open_entities_Light would need the solid, which the format does not store), so one would put the reader
    ''' out of step with the records after it.
    ''' </summary>
    Public Sub save_entities_Light(ByVal objee1 As Entity, ByVal ownerid As Integer, ByVal Fileno As Integer)
    End Sub
End Class

' Property grid lists: each converter offers the names the property can take, from the active document or Class1.
''' <summary>The names of the active document's dimension styles.</summary>
Public Class UITypeEditor_DimStyles
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each ad As String In ActiveDoc1.DimentionStyles.Keys
                l.Add(ad)
            Next
        End If
        Return l
    End Function
End Class
''' <summary>The names of the active document's text styles.</summary>
Public Class UITypeEditor_TextStyles
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each ad As String In ActiveDoc1.TextStyles.Keys
                l.Add(ad)
            Next
        End If
        Return l
    End Function
End Class
''' <summary>The names of the active document's blocks.</summary>
Public Class UITypeEditor_BlockList
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        If ActiveDoc1 IsNot Nothing Then
            For Each b As Block In ActiveDoc1.BlokCollection
                l.Add(b.Name)
            Next
        End If
        Return l
    End Function
End Class
''' <summary>The loaded hatch pattern names.</summary>
Public Class HatchPatternNameConverter
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each p As HatcDefinitionStructure In HatchPatternsCollection
            l.Add(p.PatternName)
        Next
        Return l
    End Function
End Class
''' <summary>The material names (SurfacesMats).</summary>
Public Class MatTypeConverter
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each s As Surface In SurfacesMats
            l.Add(s.Name)
        Next
        Return l
    End Function
End Class
''' <summary>The names of the installed images.</summary>
Public Class CizimImageList
    Inherits ListeConverter
    Protected Overrides Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
        Dim l As New List(Of String)
        For Each im As InstalledImageStructure In InstalledImages
            l.Add(im.imageName)
        Next
        Return l
    End Function
End Class
''' <summary>A string property the grid edits by choosing one of the names Adlar gives.</summary>
Public MustInherit Class ListeConverter
    Inherits System.ComponentModel.StringConverter
    Protected MustOverride Function Adlar(ByVal context As System.ComponentModel.ITypeDescriptorContext) As IEnumerable
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(New ArrayList(Adlar(context).Cast(Of Object)().ToArray()))
    End Function
End Class
''' <summary>The vertex numbers of the polyline being edited, 1 to its number of points.</summary>
Public Class UITypeEditor_PolyLineVertex
    Inherits System.ComponentModel.Int32Converter
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As StandardValuesCollection
        Dim l As New ArrayList
        Dim pl As PolyLineObj = If(context Is Nothing, Nothing, TryCast(context.Instance, PolyLineObj))
        If pl IsNot Nothing AndAlso pl.Points IsNot Nothing Then
            For i As Integer = 1 To pl.Points.Length
                l.Add(i)
            Next
        End If
        Return New StandardValuesCollection(l)
    End Function
End Class

''' <summary>
''' The line weight picker: the 27 weights (row 0 ByLayer, 1 ByBlock, 2 Default, then 0.00 to 2.11 mm) with a line of
''' each width; OK or a double click makes the chosen one the active page's current line weight, shown on the properties panel.
''' The Shared members give the list to the other forms.
''' </summary>
Public Class LineWeightForm
    Inherits Form
    Private Shared ReadOnly Agirliklar As LineWeight() = {LineWeight.ByLayer, LineWeight.ByBlock, LineWeight.Default, LineWeight.Lw000,
        LineWeight.Lw005, LineWeight.Lw009, LineWeight.Lw013, LineWeight.Lw015, LineWeight.Lw018, LineWeight.Lw020, LineWeight.Lw025,
        LineWeight.Lw030, LineWeight.Lw035, LineWeight.Lw040, LineWeight.Lw050, LineWeight.Lw053, LineWeight.Lw060, LineWeight.Lw070,
        LineWeight.Lw080, LineWeight.Lw090, LineWeight.Lw100, LineWeight.Lw106, LineWeight.Lw120, LineWeight.Lw140, LineWeight.Lw158,
        LineWeight.Lw200, LineWeight.Lw211}
    Private ReadOnly Liste As New ListBox With {.Dock = DockStyle.Fill, .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 18, .IntegralHeight = False}

    ''' <summary>Label and width in mm of row index; ByLayer, ByBlock and Default draw 0.25 mm. Another index leaves both.</summary>
    Public Shared Sub CizgiKalinlikCiz(ByVal index As Integer, ByRef name As String, ByRef width As Single)
        If index < 0 OrElse index >= Agirliklar.Length Then Exit Sub
        Select Case Agirliklar(index)
            Case LineWeight.ByLayer : name = "ByLayer"
            Case LineWeight.ByBlock : name = "ByBlock"
            Case LineWeight.Default : name = "Default"
            Case Else : name = (Agirliklar(index) / 100).ToString("0.00") & " mm"
        End Select
        width = CSng(getWeightfromType(Agirliklar(index)))
    End Sub
    Public Shared Function WeightOfRow(ByVal index As Integer) As LineWeight
        Return Agirliklar(Math.Max(0, Math.Min(Agirliklar.Length - 1, index)))
    End Function
    ''' <summary>Row index of a line weight (0 for a value not in the list, ByLayer).</summary>
    Public Shared Function getindexfromType(ByVal lw As LineWeight) As Integer
        Return Math.Max(0, Array.IndexOf(Agirliklar, lw))
    End Function
    ''' <summary>Width in mm; ByLayer, ByBlock and Default give the default 0.25 mm.</summary>
    Public Shared Function getWeightfromType(ByVal lw As LineWeight) As Double
        If lw < 0 Then Return 0.25
        Return lw / 100
    End Function

    Public Sub New()
        Text = "Lineweight"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        ClientSize = New Size(200, 300)
        Dim alt As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim iptal As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim tamam As New Button With {.Text = "OK"}
        alt.Controls.Add(iptal)
        alt.Controls.Add(tamam)
        Controls.Add(Liste)
        Controls.Add(alt)
        AcceptButton = tamam
        CancelButton = iptal
        For i As Integer = 0 To Agirliklar.Length - 1
            Liste.Items.Add(Agirliklar(i))
        Next
        AddHandler Liste.DrawItem, AddressOf SatirCiz
        AddHandler tamam.Click, AddressOf Uygula
        AddHandler Liste.DoubleClick, AddressOf Uygula
        AddHandler iptal.Click, Sub() Close()
        Try
            Liste.SelectedIndex = getindexfromType(ActiveDoc1.activePage.ActiveLineWeight)
        Catch ex As Exception
            Liste.SelectedIndex = 0
        End Try
    End Sub

    Private Sub SatirCiz(ByVal sender As Object, ByVal e As DrawItemEventArgs)
        If e.Index < 0 Then Exit Sub
        e.DrawBackground()
        Dim ad As String = "", mm As Single = 0.25
        CizgiKalinlikCiz(e.Index, ad, mm)
        Using kalem As New Pen(e.ForeColor, Math.Max(1.0F, CSng(mm * EkranKalinlikAyari * 1.68 / 2.645833333)))
            e.Graphics.DrawLine(kalem, e.Bounds.Left + 4, e.Bounds.Top + e.Bounds.Height \ 2, e.Bounds.Left + 50, e.Bounds.Top + e.Bounds.Height \ 2)
        End Using
        TextRenderer.DrawText(e.Graphics, ad, e.Font, New Point(e.Bounds.Left + 58, e.Bounds.Top + 2), e.ForeColor)
    End Sub

    ''' <summary>The chosen weight becomes the current one, with its screen width, and the drawing is redrawn.</summary>
    Private Sub Uygula(ByVal sender As Object, ByVal e As EventArgs)
        If Liste.SelectedIndex >= 0 AndAlso ActiveDoc1 IsNot Nothing Then
            Dim lw As LineWeight = Agirliklar(Liste.SelectedIndex)
            ActiveDoc1.activePage.ActiveLineWeight = lw
            ActiveDoc1.activePage.ActiveLineWeightKalinlik = GetLayerLineKalinlik(ActiveDoc1.activePage.ActiveLayerIndex, lw)
            If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLWeight, 2, Nothing, Nothing, lw, Nothing)
            ActiveDoc1.glControlPaint()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class

''' <summary>
''' The line type list of the active document: choose the current line type, or load line types from a .lin file.
''' CizgiTipiStringSegmentEkle reads the pattern text that the native file and .lin files hold.
''' </summary>
Public Class LineTypeForm
    Inherits Form
    Private ReadOnly Liste As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}

    ''' <summary>
    ''' Adds to segments the elements of a line type pattern read from position start (1-based): numbers separated by
    ''' "," (a dash, a gap when negative, a dot when 0) and text elements ["text",STYLE,S=height,R=rotation,X=x,Y=y].
    ''' </summary>
    Public Shared Sub CizgiTipiStringSegmentEkle(ByVal pattern As String, ByVal start As Integer, ByVal segments As Collection)
        Dim s As String = Mid(pattern, Math.Max(1, start)).Trim
        Dim i As Integer = 0
        Do While i < s.Length
            If s(i) = "["c Then
                Dim son As Integer = s.IndexOf("]"c, i)
                If son < 0 Then son = s.Length
                segments.Add(YaziElemani(s.Substring(i + 1, son - i - 1)))
                i = son + 1
            Else
                Dim son As Integer = s.IndexOf(","c, i)
                If son < 0 Then son = s.Length
                Dim sayi As String = s.Substring(i, son - i).Trim
                If sayi <> "" Then
                    Dim seg As New CizgiTipiSegType
                    seg.type = 0
                    seg.Deger = Val(sayi)
                    segments.Add(seg)
                End If
                i = son
            End If
            Do While i < s.Length AndAlso (s(i) = ","c OrElse s(i) = " "c)
                i += 1
            Loop
        Loop
    End Sub
    Private Shared Function YaziElemani(ByVal icerik As String) As CizgiTipiSegType
        Dim seg As New CizgiTipiSegType
        seg.type = 1
        seg.TextHeight = 1
        Dim q1 As Integer = icerik.IndexOf(""""c), q2 As Integer = If(q1 >= 0, icerik.IndexOf(""""c, q1 + 1), -1)
        Dim kalan As String = icerik
        If q2 > q1 Then
            seg.degerStr = icerik.Substring(q1 + 1, q2 - q1 - 1)
            kalan = icerik.Substring(q2 + 1)
        End If
        Dim alanlar As String() = kalan.Split(","c)
        For k As Integer = 0 To alanlar.Length - 1
            Dim a As String = alanlar(k).Trim
            If a = "" Then Continue For
            Dim esit As Integer = a.IndexOf("="c)
            If esit < 0 Then
                seg.TextStyle = YaziStili(a)
                Continue For
            End If
            Dim deger As Double = Val(a.Substring(esit + 1))
            Select Case a.Substring(0, esit).Trim.ToUpperInvariant
                Case "S" : seg.TextHeight = deger
                Case "R", "A" : seg.TextRotation = deger
                Case "X" : seg.TextOffsetX = deger
                Case "Y" : seg.TextOffsetY = deger
            End Select
        Next
        If seg.TextStyle Is Nothing Then seg.TextStyle = YaziStili(Class1.StandartString)
        Return seg
    End Function
    ''' <summary>The active document's text style of that name, or a style that only carries the name.</summary>
    Private Shared Function YaziStili(ByVal ad As String) As TextStylesInfo
        Try
            If ActiveDoc1 IsNot Nothing AndAlso ActiveDoc1.TextStyles.ContainsKey(ad) Then Return ActiveDoc1.TextStyles(ad)
        Catch ex As Exception
        End Try
        Dim st As New TextStylesInfo
        st.Name = ad
        Return st
    End Function

    Public Sub New()
        Text = "Linetype"
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        ClientSize = New Size(420, 300)
        Liste.Columns.Add("Name", 120)
        Liste.Columns.Add("Description", 150)
        Liste.Columns.Add("Pattern", 140)
        Dim alt As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim iptal As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        Dim tamam As New Button With {.Text = "OK"}
        Dim yukleDugme As New Button With {.Text = "Load..."}
        alt.Controls.AddRange(New Control() {iptal, tamam, yukleDugme})
        Controls.Add(Liste)
        Controls.Add(alt)
        AcceptButton = tamam
        CancelButton = iptal
        AddHandler tamam.Click, AddressOf Uygula
        AddHandler Liste.DoubleClick, AddressOf Uygula
        AddHandler iptal.Click, Sub() Close()
        AddHandler yukleDugme.Click, AddressOf Yukle
        Doldur()
    End Sub

    Private Sub Doldur()
        Liste.Items.Clear()
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim etkin As Object = Nothing
        Try
            etkin = ActiveDoc1.activePage.ActiveLineType
        Catch ex As Exception
        End Try
        For Each lt As CizgiTipi In ActiveDoc1.LineTypesCollection
            Dim desen As New List(Of String)
            For Each seg As CizgiTipiSegType In lt.segments
                desen.Add(If(seg.type = 0, seg.Deger.ToString("0.###", Globalization.CultureInfo.InvariantCulture), """" & seg.degerStr & """"))
            Next
            Dim oge As New ListViewItem(New String() {lt.name, lt.description, String.Join(", ", desen)}) With {.Tag = lt}
            Liste.Items.Add(oge)
            If lt Is etkin Then oge.Selected = True
        Next
    End Sub

    ''' <summary>Reads a .lin file ("*NAME,description" then the pattern line "A,...") and adds the line types the document lacks.</summary>
    Private Sub Yukle(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "Linetype files (*.lin)|*.lin|All files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Dim tipler As Collection = ActiveDoc1.LineTypesCollection
            Dim satirlar As String() = IO.File.ReadAllLines(dlg.FileName)
            For i As Integer = 0 To satirlar.Length - 2
                Dim baslik As String = satirlar(i).Trim
                If Not baslik.StartsWith("*") Then Continue For
                Dim virgul As Integer = baslik.IndexOf(","c)
                Dim ad As String = If(virgul < 0, baslik.Substring(1), baslik.Substring(1, virgul - 1)).Trim
                If ad = "" OrElse tipler.Contains(ad) Then Continue For
                Dim lt As New CizgiTipi
                lt.name = ad
                lt.description = If(virgul < 0, "", baslik.Substring(virgul + 1).Trim)
                lt.LineTypeScale = 1
                Dim desen As String = satirlar(i + 1).Trim
                If desen.StartsWith("A,", StringComparison.OrdinalIgnoreCase) Then desen = desen.Substring(2)
                CizgiTipiStringSegmentEkle(desen, 1, lt.segments)
                For Each seg As CizgiTipiSegType In lt.segments
                    lt.Lenght += Math.Abs(seg.Deger)
                Next
                lt.id = tipler.Count + 1
                tipler.Add(lt, ad)
            Next
        End Using
        Doldur()
    End Sub

    ''' <summary>The chosen line type becomes the active page's current one, shown on the properties panel.</summary>
    Private Sub Uygula(ByVal sender As Object, ByVal e As EventArgs)
        If Liste.SelectedItems.Count > 0 AndAlso ActiveDoc1 IsNot Nothing Then
            ActiveDoc1.activePage.ActiveLineType = DirectCast(Liste.SelectedItems(0).Tag, CizgiTipi)
            If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLType, 3, Nothing, Nothing, Nothing, ActiveDoc1.activePage.ActiveLineType)
            ActiveDoc1.glControlPaint()
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class

''' <summary>
''' The colour popup of the properties panel: ByLayer, ByBlock, the index colours (1 to 9, the 240 hues and the greys),
''' the recent colours (Class1.ColorDictionaryCustom) and "True color..." for any colour. A click records the choice
''' (activecolor, ByLayerBit, UseTrueColor, RacentRenkEkleme, RenkSecildi) and closes ExternalForm, whose FormClosing
''' custoncolorform_closing makes the choice the current colour and gives it to the selected entities.
''' </summary>
Public Class ThemeColorPicker
    Inherits UserControl
    Public ExternalForm As Form
    Public activecolor As Color = Color.White
    ''' <summary>0 a colour, 1 ByLayer, 2 ByBlock.</summary>
    Public ByLayerBit As Integer
    Public UseTrueColor As Boolean
    ''' <summary>True when the colour was taken from the recent colours, which then are not added to again.</summary>
    Public RacentRenkEkleme As Boolean
    Public RenkSecildi As Boolean
    Private ReadOnly Hucreler As New List(Of KeyValuePair(Of Rectangle, Object))
    Private Uzerinde As Integer = -1

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.FromArgb(110, 110, 110)
        Font = New Font(FontFamily.GenericSansSerif, 8)
        Size = New Size(205, 305)
    End Sub

    ''' <summary>The cells: each rectangle with what a click on it chooses (a Short index, "L", "B", "T" or a recent Color).</summary>
    Private Sub HucreleriKur()
        Hucreler.Clear()
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4, 4, 96, 20), "L"))
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(104, 4, 96, 20), "B"))
        For i As Short = 1 To 9
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (i - 1) * 21, 30, 19, 19), i))
        Next
        For i As Short = 10 To 249
            Dim k As Integer = i - 10
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (k \ 10) * 8, 56 + (k Mod 10) * 8, 8, 8), i))
        Next
        For i As Short = 250 To 255
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + (i - 250) * 21, 142, 19, 19), i))
        Next
        Dim son As New List(Of Color)
        For Each c As Object In ColorDictionaryCustom
            son.Add(CType(c, Color))
        Next
        For j As Integer = 0 To Math.Min(9, son.Count - 1)
            Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4 + j * 19, 186, 17, 17), son(son.Count - 1 - j)))
        Next
        Hucreler.Add(New KeyValuePair(Of Rectangle, Object)(New Rectangle(4, 212, 196, 22), "T"))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Hucreler.Count = 0 Then HucreleriKur()
        TextRenderer.DrawText(e.Graphics, "Recent colors", Font, New Point(4, 168), Color.White)
        For n As Integer = 0 To Hucreler.Count - 1
            Dim r As Rectangle = Hucreler(n).Key, v As Object = Hucreler(n).Value
            If TypeOf v Is String Then
                e.Graphics.FillRectangle(If(n = Uzerinde, Brushes.Gainsboro, Brushes.Silver), r)
                Dim yazi As String = If(CStr(v) = "L", "ByLayer", If(CStr(v) = "B", "ByBlock", "True color..."))
                TextRenderer.DrawText(e.Graphics, yazi, Font, r, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Else
                Using f As New SolidBrush(If(TypeOf v Is Color, CType(v, Color), New AciColor(CShort(v)).ToColor))
                    e.Graphics.FillRectangle(f, r)
                End Using
            End If
            e.Graphics.DrawRectangle(If(n = Uzerinde, Pens.White, Pens.Black), r)
        Next
        If Uzerinde >= 0 AndAlso TypeOf Hucreler(Uzerinde).Value Is Short Then
            TextRenderer.DrawText(e.Graphics, "Index color: " & CShort(Hucreler(Uzerinde).Value), Font, New Point(4, 240), Color.White)
        End If
    End Sub

    Private Function Bul(ByVal p As Point) As Integer
        If Hucreler.Count = 0 Then HucreleriKur()
        For n As Integer = 0 To Hucreler.Count - 1
            If Hucreler(n).Key.Contains(p) Then Return n
        Next
        Return -1
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim n As Integer = Bul(e.Location)
        If n <> Uzerinde Then Uzerinde = n : Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim n As Integer = Bul(e.Location)
        If n < 0 Then Exit Sub
        Dim v As Object = Hucreler(n).Value
        ByLayerBit = 0 : UseTrueColor = False : RacentRenkEkleme = False
        If TypeOf v Is Short Then
            activecolor = New AciColor(CShort(v)).ToColor
        ElseIf TypeOf v Is Color Then
            activecolor = CType(v, Color)
            RacentRenkEkleme = True
        ElseIf CStr(v) = "L" Then
            ByLayerBit = 1
        ElseIf CStr(v) = "B" Then
            ByLayerBit = 2
        Else
            Using dlg As New ColorDialog With {.FullOpen = True, .Color = activecolor}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                activecolor = dlg.Color
                UseTrueColor = True
            End Using
        End If
        RenkSecildi = True
        If ExternalForm IsNot Nothing Then ExternalForm.Close()
    End Sub

    ''' <summary>
    ''' On the popup's closing: a chosen colour becomes the active page's current colour (ByLayer 256, ByBlock 0, an index
    ''' colour by its index unless a true colour was asked for), a new one joins the recent colours, the properties
    ''' panel's colour button is redrawn and the selected entities on visible, thawed layers take the colour.
    ''' activecolor's alpha tells the button which: 255 a colour, 1 ByLayer, 2 ByBlock.
    ''' </summary>
    Public Sub custoncolorform_closing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If Not RenkSecildi OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Dim sayfa As Object = ActiveDoc1.activePage
        Dim aci As AciColor
        Select Case ByLayerBit
            Case 1
                aci = New AciColor(CShort(256))
                Dim katman As Layers = sayfa.ActiveLayerIndex
                activecolor = Color.FromArgb(1, katman.color.R, katman.color.G, katman.color.B)
            Case 2
                aci = New AciColor(CShort(0))
                activecolor = Color.FromArgb(2, activecolor.R, activecolor.G, activecolor.B)
            Case Else
                activecolor = Color.FromArgb(255, activecolor.R, activecolor.G, activecolor.B)
                Dim indeks As Byte = If(UseTrueColor, CByte(0), New AciColor().RgbToAci(activecolor.R, activecolor.G, activecolor.B))
                aci = If(indeks > 0, New AciColor(CShort(indeks)), New AciColor(activecolor.R, activecolor.G, activecolor.B))
                If Not RacentRenkEkleme Then ColorDictionaryCustom.Add(activecolor, activecolor.R & "," & activecolor.G & "," & activecolor.B & "_" & ColorDictionaryCustom.Count)
        End Select
        sayfa.ActiveColorIndex = aci
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropColor, 1, Nothing, activecolor, Nothing, Nothing)
        For Each katman As Layers In sayfa.LayerCollection.Values
            If Not katman.IsVisible OrElse katman.isFrozen Then Continue For
            For Each h As IntPtr In katman.CollectionEntities
                Dim ent As Entity = DirectCast(Runtime.InteropServices.GCHandle.FromIntPtr(h).Target, Entity)
                If ent.Selected Then
                    ent._Color = aci.Clone
                    ent.regen()
                End If
            Next
        Next
        ActiveDoc1.glControlPaint()
    End Sub
End Class

''' <summary>
''' The list of a popup under the properties panel, 18 pixels a row: the active page's layers (MyStyle 0: visible,
''' frozen and locked switches, colour and name; a click on the name moves the selected objects to the layer, or with
''' none selected makes it current), the 27 line weights (MyStyle 1: the OK strip or closing makes the chosen one
''' current) or the document's line types (MyStyle 2: a click chooses, selecteditem, and closes the popup). The popup
''' scrolls it by moving Top (ScrollControl, CustomPanelScrool).
''' </summary>
Public Class CustomPanelControl
    Inherits UserControl
    Private ReadOnly Popup As Form
    Public MyStyle As Integer
    Public itemCount As Integer
    ''' <summary>Row chosen: the line weight value (MyStyle 1) or the line type's 0-based row (MyStyle 2); -5 none.</summary>
    Public selecteditem As Integer = -5
    ''' <summary>Set while a message box is open, so that the popup's deactivation does not close it.</summary>
    Public MessageBoxVar As Boolean
    ''' <summary>Layer names in row order (MyStyle 0).</summary>
    Public resultDic As New List(Of String)
    Private Uzerinde As Integer = -1
    Private OkDurum As Integer

    Public Sub New(ByVal popup As Form)
        Me.Popup = popup
        DoubleBuffered = True
        BackColor = Color.FromArgb(110, 110, 110)
        ForeColor = Color.White
        Font = New Font(FontFamily.GenericSansSerif, 8)
    End Sub

    ''' <summary>Fills the rows and sizes the list: itemCount rows, as wide as the popup less a scroll bar.</summary>
    Public Sub drawme()
        resultDic.Clear()
        If MyStyle = 0 AndAlso ActiveDoc1 IsNot Nothing Then
            For Each k As Layers In ActiveDoc1.activePage.LayerCollection.Values
                resultDic.Add(k.Name)
            Next
        End If
        If MyStyle = 1 AndAlso ActiveDoc1 IsNot Nothing Then selecteditem = CInt(ActiveDoc1.activePage.ActiveLineWeight)
        Location = New Point(0, 0)
        Size = New Size(Math.Max(40, If(Popup Is Nothing, 150, Popup.ClientSize.Width) - 18), Math.Max(18, itemCount * 18 + 5))
        Invalidate()
    End Sub

    Private Function Katman(ByVal satir As Integer) As Layers
        If satir < 0 OrElse satir >= resultDic.Count Then Return Nothing
        Return ActiveDoc1.activePage.LayerCollection.Item(resultDic(satir))
    End Function
    Private Function Tip(ByVal satir As Integer) As CizgiTipi
        If ActiveDoc1 Is Nothing OrElse satir < 0 OrElse satir >= ActiveDoc1.LineTypesCollection.Count Then Return Nothing
        Return ActiveDoc1.LineTypesCollection(satir + 1)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        For satir As Integer = 0 To itemCount - 1
            Dim y As Integer = satir * 18
            Dim secili As Boolean
            Dim ad As String = ""
            Select Case MyStyle
                Case 0
                    Dim k As Layers = Katman(satir)
                    If k Is Nothing Then Continue For
                    ad = k.Name
                    secili = ActiveDoc1.activePage.ActiveLayerIndex Is k
                Case 1
                    Dim mm As Single = 0.25
                    LineWeightForm.CizgiKalinlikCiz(satir, ad, mm)
                    Dim lw As Integer = LineWeightForm.getindexfromType(selecteditem)
                    secili = selecteditem <> -5 AndAlso lw = satir
                Case 2
                    Dim t As CizgiTipi = Tip(satir)
                    If t Is Nothing Then Continue For
                    ad = t.name
                    secili = satir = selecteditem
            End Select
            If secili OrElse satir = Uzerinde Then g.FillRectangle(If(secili, Brushes.SteelBlue, Brushes.DimGray), 0, y, Width, 18)
            Select Case MyStyle
                Case 0
                    Dim k As Layers = Katman(satir)
                    Isaret(g, 3, y, k.IsVisible, Brushes.Gold)
                    Isaret(g, 23, y, Not k.isFrozen, Brushes.Orange)
                    Isaret(g, 43, y, k.IsLocked, Brushes.LightGray)
                    Using f As New SolidBrush(k.color.ToColor)
                        g.FillRectangle(f, 66, y + 3, 12, 12)
                    End Using
                    g.DrawRectangle(Pens.Black, 66, y + 3, 12, 12)
                    TextRenderer.DrawText(g, ad, Font, New Point(90, y + 2), ForeColor)
                Case 1
                    Dim mm As Single = 0.25
                    LineWeightForm.CizgiKalinlikCiz(satir, ad, mm)
                    Using kalem As New Pen(ForeColor, Math.Max(1.0F, CSng(mm * EkranKalinlikAyari * 1.68 / 2.645833333)))
                        g.DrawLine(kalem, 4, y + 9, 44, y + 9)
                    End Using
                    TextRenderer.DrawText(g, ad, Font, New Point(50, y + 2), ForeColor)
                Case 2
                    Dim t As CizgiTipi = Tip(satir)
                    DesenCiz(g, t, 4, y + 9, 60)
                    TextRenderer.DrawText(g, ad, Font, New Point(70, y + 2), ForeColor)
            End Select
        Next
    End Sub
    Private Shared Sub Isaret(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal acik As Boolean, ByVal renk As Brush)
        If acik Then g.FillEllipse(renk, x + 2, y + 3, 12, 12)
        g.DrawEllipse(Pens.Black, x + 2, y + 3, 12, 12)
    End Sub
    ''' <summary>A sample of the line type over w pixels: dashes and dots, the pattern scaled to fill the width once.</summary>
    Private Sub DesenCiz(ByVal g As Graphics, ByVal t As CizgiTipi, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)
        If t Is Nothing OrElse t.segments Is Nothing OrElse t.segments.Count = 0 OrElse t.Lenght <= 0 Then
            g.DrawLine(Pens.White, x, y, x + w, y)
            Exit Sub
        End If
        Dim olcek As Double = w / t.Lenght / 2, konum As Double = x
        Do While konum < x + w
            For Each seg As CizgiTipiSegType In t.segments
                Dim boy As Double = Math.Abs(seg.Deger) * olcek
                If seg.type = 0 AndAlso seg.Deger > 0 Then g.DrawLine(Pens.White, CSng(konum), y, CSng(Math.Min(x + w, konum + boy)), y)
                If seg.type = 0 AndAlso seg.Deger = 0 Then g.FillRectangle(Brushes.White, CSng(konum), y, 1, 1)
                konum += boy
                If konum >= x + w Then Exit For
            Next
        Loop
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim satir As Integer = e.Y \ 18
        If satir <> Uzerinde Then Uzerinde = satir : Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim satir As Integer = e.Y \ 18
        If satir < 0 OrElse satir >= itemCount OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Select Case MyStyle
            Case 0
                Dim k As Layers = Katman(satir)
                If k Is Nothing Then Exit Sub
                Dim etkin As Boolean = ActiveDoc1.activePage.ActiveLayerIndex Is k
                If e.X < 20 Then
                    k.IsVisible = Not k.IsVisible
                ElseIf e.X < 40 Then
                    If etkin AndAlso Not k.isFrozen Then
                        MessageBoxVar = True
                        MessageBox.Show("The current layer cannot be frozen.")
                        MessageBoxVar = False
                    Else
                        k.isFrozen = Not k.isFrozen
                    End If
                ElseIf e.X < 60 Then
                    k.IsLocked = Not k.IsLocked
                ElseIf ActiveDoc1.activePage.SecilenCizgiler.Count > 0 Then
                    ActiveDoc1.MoveSelectedToLayer(k)
                    If Popup IsNot Nothing Then Popup.Close()
                    Exit Sub
                Else
                    ActiveDoc1.activePage.ActiveLayerIndex = k
                    Invalidate()
                    ActiveDoc1.glControlPaint()
                    If Popup IsNot Nothing Then Popup.Close()
                    Exit Sub
                End If
                Invalidate()
                ActiveDoc1.glControlPaint()
            Case 1
                selecteditem = CInt(LineWeightForm.WeightOfRow(satir))
                Invalidate()
            Case 2
                selecteditem = satir
                Invalidate()
                If Popup IsNot Nothing Then Popup.Close()
        End Select
    End Sub

    Public Sub ScrollControl(ByVal sender As Object, ByVal e As ScrollEventArgs)
        Top = -e.NewValue
    End Sub
    ''' <summary>The mouse wheel moves the popup's scroll bar a step and the list with it.</summary>
    Public Sub CustomPanelScrool(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Parent Is Nothing Then Exit Sub
        For Each c As Control In Parent.Controls
            Dim sb As VScrollBar = TryCast(c, VScrollBar)
            If sb Is Nothing Then Continue For
            sb.Value = Math.Max(sb.Minimum, Math.Min(sb.Maximum, sb.Value - Math.Sign(e.Delta) * sb.SmallChange))
            Top = -sb.Value
            Exit For
        Next
    End Sub
    Public Sub customcolorform_deact(ByVal sender As Object, ByVal e As EventArgs)
        If Not MessageBoxVar AndAlso Popup IsNot Nothing Then Popup.Close()
    End Sub
    ''' <summary>Closing the line weight popup with a weight chosen makes it the current one, with its screen width.</summary>
    Public Sub custoncolorpanel_formclosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        If MyStyle <> 1 OrElse selecteditem = -5 OrElse ActiveDoc1 Is Nothing Then Exit Sub
        Dim sayfa As Object = ActiveDoc1.activePage
        If CInt(sayfa.ActiveLineWeight) = selecteditem Then Exit Sub
        sayfa.ActiveLineWeight = CType(selecteditem, LineWeight)
        sayfa.ActiveLineWeightKalinlik = GetLayerLineKalinlik(sayfa.ActiveLayerIndex, selecteditem)
        If ActiveMainform1 IsNot Nothing Then ActiveMainform1.ToolstripLayerLayerUpdateCurrent(ActiveMainform1.ToolStripPropLWeight, 2, Nothing, Nothing, sayfa.ActiveLineWeight, Nothing)
        For Each katman As Layers In sayfa.LayerCollection.Values
            If Not katman.IsVisible OrElse katman.isFrozen Then Continue For
            For Each h As IntPtr In katman.CollectionEntities
                Dim ent As Entity = DirectCast(Runtime.InteropServices.GCHandle.FromIntPtr(h).Target, Entity)
                If ent.Selected Then
                    ent._LineWeight = CType(selecteditem, LineWeight)
                    ent.LineWeightUpdate()
                    ent.regen()
                End If
            Next
        Next
        ActiveDoc1.glControlPaint()
    End Sub

    ' The OK strip under the line weight list: hover and press show on it; releasing closes the popup.
    Public Sub OkPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim p As Control = DirectCast(sender, Control)
        If OkDurum > 0 Then e.Graphics.FillRectangle(If(OkDurum = 2, Brushes.DimGray, Brushes.Gray), p.ClientRectangle)
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, p.Width - 1, p.Height - 1)
        TextRenderer.DrawText(e.Graphics, "OK", Font, p.ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub
    Public Sub OKMouseHover(ByVal sender As Object, ByVal e As EventArgs)
        OkDurum = 1 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        OkDurum = 0 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        OkDurum = 2 : DirectCast(sender, Control).Invalidate()
    End Sub
    Public Sub OKMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        OkDurum = 0
        If Popup IsNot Nothing Then Popup.Close()
    End Sub
End Class
