Imports System.ComponentModel
Imports Tao.OpenGl

''' <summary>
''' The parts of Entity that reach the active document (layer lookup by name, the global line type
''' scale): the Layer property and the dashed-line drawing every entity uses.
''' </summary>
Partial Public MustInherit Class Entity
    ''' <summary>The type number (Type, also as EK), the identity (the display list ID) and, as eYapi, 1 for a cutting edge (a
    ''' selected entity) that the trim code asks late-bound.</summary>
    Public Function enttype() As Integer
        Return Type
    End Function
    Public Function EK() As Integer
        Return Type
    End Function
    <Browsable(False)>
    Public ReadOnly Property eid As Integer
        Get
            Return ID
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property eYapi As Integer
        Get
            Return If(Selected, 1, 0)
        End Get
    End Property
    ''' <summary>Selected and Type under the names the editor's deselect loop (Form1.secimiptal) reads late-bound.</summary>
    <Browsable(False)>
    Public ReadOnly Property SplineUnittteEditted As Boolean
        Get
            Return Selected
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property Dimension_Type As Integer
        Get
            Return Type
        End Get
    End Property
    ''' <summary>Type and the layer name under the names the grip edit (GripMover.ApplyGripEdit) reads late-bound, the flag
    ''' it sets on each entity it edits, and the mark a window selection (EntityCommands.SelectInRegion) sets on each hit.</summary>
    <Browsable(False)>
    Public ReadOnly Property nesneSM As Integer
        Get
            Return Type
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property LayerName As String
        Get
            Return Layer
        End Get
    End Property
    <Browsable(False)>
    Public Property Modified As Boolean
    <Browsable(False)>
    Public Property sirasirala As Integer
    ''' <summary>
    ''' Name of the entity's layer. Setting it looks the layer up in the active page and moves the
    ''' entity's handle from the old layer's list to the new one.
    ''' </summary>
    <DisplayName("Layer"), Category("General")>
    Public Property Layer As String
        Get
            If _Layer Is Nothing Then Return Nothing
            Return _Layer.Name
        End Get
        Set(value As String)
            Dim yeni As Layers = ActiveDoc1.activePage.LayerCollection(value)
            If yeni Is Nothing OrElse yeni Is _Layer Then Exit Property
            If Handle <> IntPtr.Zero AndAlso _Layer IsNot Nothing AndAlso _Layer.CollectionEntities.Contains(Handle) Then
                _Layer.CollectionEntities.Remove(Handle)
                yeni.CollectionEntities.Add(Handle)
            End If
            _Layer = yeni
        End Set
    End Property

    ''' <summary>
    ''' Writes the list GetProperties made from another entity onto this one: colour index, layer
    ''' name, line type, line type scale, line weight. An entry of another kind is skipped.
    ''' </summary>
    Protected Sub GenelOzellikleriAta(ByVal Prop As ArrayList)
        If IsNumeric(Prop(0)) Then _Color = New AciColor(CShort(Prop(0)))
        If TypeOf Prop(1) Is String Then Layer = Prop(1)
        If TypeOf Prop(2) Is CizgiTipi Then MyLineType = Prop(2)
        If IsNumeric(Prop(3)) Then _LineTypeScale = CDbl(Prop(3))
        If TypeOf Prop(4) Is LineWeight OrElse TypeOf Prop(4) Is Integer Then _LineWeight = Prop(4)
        regen()
    End Sub

    ''' <summary>
    ''' Sets the GL colour back to the entity's (index 256: its layer's) after a fill, except while
    ''' the selection pass draws in its own colour.
    ''' </summary>
    Protected Sub CizgiRengiAyarla()
        If ColorDrawing Then Exit Sub
        If _Color.Index = 256 AndAlso Not _Color.UseTrueColor Then
            Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
        Else
            Gl.glColor3f(_Color.gl_r, _Color.gl_g, _Color.gl_b)
        End If
    End Sub
    ''' <summary>
    ''' Draws a closed or open outline through pts: a line strip, or the dash pattern running on
    ''' from one point to the next.
    ''' </summary>
    Protected Sub CizgiDiziCiz(ByVal pts As IList(Of Vector), ByVal kapali As Boolean)
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub
        If kesikliCizgi Then
            bwk = 1
            bwl = 0
            Dim sf As Double = OlcekliCizgiTipi()
            For i As Integer = 0 To pts.Count - 2
                lineCok1(Me, pts(i), pts(i + 1), MyLineType, sf)
            Next
            If kapali Then lineCok1(Me, pts(pts.Count - 1), pts(0), MyLineType, sf)
        Else
            Gl.glBegin(If(kapali, Gl.GL_LINE_LOOP, Gl.GL_LINE_STRIP))
            For Each v As Vector In pts
                Gl.glVertex3d(v.X, v.Y, v.Z)
            Next
            Gl.glEnd()
        End If
    End Sub
    ''' <summary>
    ''' The same outline on a page.
    ''' </summary>
    Protected Sub CizgiDiziYaz(ByVal pts As IList(Of Vector), ByVal kapali As Boolean, ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If pts Is Nothing OrElse pts.Count < 2 Then Exit Sub
        If kesikliCizgi Then
            bwk = 1
            bwl = 0
            Dim sf As Double = OlcekliCizgiTipi()
            For i As Integer = 0 To pts.Count - 2
                drawEntityKesikliLinet1t1(pts(i), pts(i + 1), MyLineType, sf, Gr, pen1, Panpt, scale1)
            Next
            If kapali Then drawEntityKesikliLinet1t1(pts(pts.Count - 1), pts(0), MyLineType, sf, Gr, pen1, Panpt, scale1)
        Else
            Dim sayfa As New List(Of PointF)
            For Each v As Vector In pts
                sayfa.Add(EkranNoktasi(v, Panpt, scale1))
            Next
            If kapali Then sayfa.Add(sayfa(0))
            Gr.DrawLines(pen1, sayfa.ToArray)
        End If
    End Sub
    ''' <summary>
    ''' Fills the polygon pts with the fill colour (the selection pass keeps its own colour) and
    ''' draws the outline over it when border is set; an unfilled outline is drawn alone.
    ''' </summary>
    Protected Sub DolguluCiz(ByVal pts As IList(Of Vector), ByVal dolu As Boolean, ByVal kenar As Boolean, ByVal fill As AciColor, ByVal kapali As Boolean)
        If Not dolu Then
            CizgiDiziCiz(pts, kapali)
            Exit Sub
        End If
        If Not ColorDrawing Then
            Dim c As AciColor = DolguRengi(fill)
            Gl.glColor3f(c.gl_r, c.gl_g, c.gl_b)
        End If
        Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
        Gl.glBegin(Gl.GL_POLYGON)
        For Each v As Vector In pts
            Gl.glVertex3d(v.X, v.Y, v.Z)
        Next
        Gl.glEnd()
        CizgiRengiAyarla()
        If kenar Then CizgiDiziCiz(pts, True)
    End Sub
    Protected Sub DolguluYaz(ByVal pts As IList(Of Vector), ByVal dolu As Boolean, ByVal kenar As Boolean, ByVal fill As AciColor, ByVal kapali As Boolean, ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If dolu AndAlso pts IsNot Nothing AndAlso pts.Count > 2 Then
            Dim sayfa As New List(Of PointF)
            For Each v As Vector In pts
                sayfa.Add(EkranNoktasi(v, Panpt, scale1))
            Next
            Gr.FillPolygon(New SolidBrush(DolguRengi(fill).ToColor), sayfa.ToArray)
            If Not kenar Then Exit Sub
        End If
        CizgiDiziYaz(pts, kapali OrElse dolu, Gr, pen1, Panpt, scale1)
    End Sub

#Region "Line type"
    ''' <summary>
    ''' Dash state carried from one segment to the next: bwk is the 1-based element of the line
    ''' type being drawn, bwl the length of it already drawn. Callers set 1 and 0 before the first
    ''' segment of an outline so that the pattern runs on around corners.
    ''' </summary>
    Public Shared bwk As Integer = 1
    Public Shared bwl As Double
    Public Shared Property DrawingCounter As Integer
        Get
            Return bwk
        End Get
        Set(value As Integer)
            bwk = value
        End Set
    End Property
    Public Shared Property alreadyStroked As Double
        Get
            Return bwl
        End Get
        Set(value As Double)
            bwl = value
        End Set
    End Property

    ''' <summary>
    ''' Draws p1–p2 with the dash pattern of CizgiTip through OpenGL: dashes as GL_LINES, dots as
    ''' GL_POINTS. ltscale is the entity's own scale; the drawing's global scale is applied here.
    ''' </summary>
    Public Shared Sub lineCok1(ByVal ent As Entity, ByVal p1 As Vector, ByVal p2 As Vector, ByVal CizgiTip As CizgiTipi, ByVal ltscale As Double)
        Dim cizgiler As New List(Of Vector)
        Dim noktalar As New List(Of Vector)
        KesikliYurut(p1, p2, CizgiTip, ltscale, cizgiler, noktalar)
        If cizgiler.Count > 0 Then
            Gl.glBegin(Gl.GL_LINES)
            For Each v As Vector In cizgiler
                Gl.glVertex3d(v.X, v.Y, v.Z)
            Next
            Gl.glEnd()
        End If
        If noktalar.Count > 0 Then
            Gl.glBegin(Gl.GL_POINTS)
            For Each v As Vector In noktalar
                Gl.glVertex3d(v.X, v.Y, v.Z)
            Next
            Gl.glEnd()
        End If
    End Sub
    Public Shared Sub DrawLineSegment(ByVal ent As Entity, ByVal p1 As Vector, ByVal p2 As Vector, ByVal CizgiTip As CizgiTipi, ByVal sf As Double)
        lineCok1(ent, p1, p2, CizgiTip, sf)
    End Sub
    ''' <summary>
    ''' The same pattern drawn on a page: model X and Y are scaled, the pan is subtracted and Y is
    ''' negated. Dots become squares as wide as the pen.
    ''' </summary>
    Public Shared Sub drawEntityKesikliLinet1t1(ByVal p1 As Vector, ByVal p2 As Vector, ByVal CizgiTip As CizgiTipi, ByVal ltscale As Double, ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim cizgiler As New List(Of Vector)
        Dim noktalar As New List(Of Vector)
        KesikliYurut(p1, p2, CizgiTip, ltscale, cizgiler, noktalar)
        For i As Integer = 0 To cizgiler.Count - 2 Step 2
            Gr.DrawLine(pen1, EkranNoktasi(cizgiler(i), Panpt, scale1), EkranNoktasi(cizgiler(i + 1), Panpt, scale1))
        Next
        Dim pw As Single = pen1.Width
        For Each v As Vector In noktalar
            Dim p As PointF = EkranNoktasi(v, Panpt, scale1)
            Gr.FillRectangle(New SolidBrush(pen1.Color), p.X - pw / 2, p.Y - pw / 2, pw, pw)
        Next
    End Sub
    Public Shared Sub DrawLineSegment(ByVal p1 As Vector, ByVal p2 As Vector, ByVal CizgiTip As CizgiTipi, ByVal sf As Double, ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        drawEntityKesikliLinet1t1(p1, p2, CizgiTip, sf, Gr, pen1, Panpt, scale1)
    End Sub

    ''' <summary>
    ''' Walks p1–p2 through the pattern from element bwk with bwl of it used, adding dash end pairs
    ''' to cizgiler and dot positions to noktalar, and leaves bwk and bwl where the segment ends.
    ''' A positive element is a dash, a negative one a gap, 0 a dot; a text element (type 1) takes
    ''' its width as a gap. A pattern without length, or one that would repeat more than 5000
    ''' times on the segment, is drawn solid.
    ''' </summary>
    Private Shared Sub KesikliYurut(ByVal p1 As Vector, ByVal p2 As Vector, ByVal CizgiTip As CizgiTipi, ByVal ltscale As Double, ByVal cizgiler As List(Of Vector), ByVal noktalar As List(Of Vector))
        Dim boy As Double = (p2 - p1).norm2
        If boy = 0 Then Exit Sub
        Dim olcek As Double = ltscale
        If globalltscale > 0 Then olcek *= globalltscale
        If olcek <= 0 Then olcek = 1
        Dim n As Integer = 0
        If CizgiTip IsNot Nothing AndAlso CizgiTip.segments IsNot Nothing Then n = CizgiTip.segments.Count
        Dim desen As Double = 0
        For i As Integer = 1 To n
            desen += ElemanBoyu(CizgiTip.segments(i), olcek)
        Next
        If desen = 0 OrElse boy / desen > 5000 Then
            cizgiler.Add(p1)
            cizgiler.Add(p2)
            Exit Sub
        End If
        If bwk < 1 OrElse bwk > n Then
            bwk = 1
            bwl = 0
        End If
        Dim yon As Vector = (p2 - p1).norm
        Dim konum As Double = 0
        Do
            Dim seg As CizgiTipiSegType = CizgiTip.segments(bwk)
            Dim kalan As Double = ElemanBoyu(seg, olcek) - bwl
            If kalan < 0 Then kalan = 0
            Dim bitis As Double = Math.Min(boy, konum + kalan)
            If seg.type = 0 Then
                If seg.Deger > 0 Then
                    cizgiler.Add(p1 + yon * konum)
                    cizgiler.Add(p1 + yon * bitis)
                ElseIf seg.Deger = 0 AndAlso bwl = 0 Then
                    noktalar.Add(p1 + yon * konum)
                End If
            End If
            If konum + kalan > boy Then
                bwl += boy - konum
                Exit Do
            End If
            konum += kalan
            bwl = 0
            bwk += 1
            If bwk > n Then bwk = 1
            If konum >= boy Then Exit Do
        Loop
    End Sub
    Private Shared Function ElemanBoyu(ByVal seg As CizgiTipiSegType, ByVal olcek As Double) As Double
        If seg.type = 1 Then Return Math.Abs(seg.TextWidth) * olcek
        Return Math.Abs(seg.Deger) * olcek
    End Function
#End Region
End Class
