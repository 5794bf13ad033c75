Imports System.ComponentModel
Imports Tao.OpenGl

''' <summary>
''' A straight segment from StartPt to EndPt, Type 1. Grip 1 is the start point, grip 2 the end
''' point; Select1 and select2 mark which ends a grip drag moves.
''' </summary>
Public Class Line
    Inherits Entity
    Public StartPt As Vector
    Public EndPt As Vector
    Public Select1 As Boolean
    Public select2 As Boolean
    ''' <summary>
    ''' Owner handle read from DXF group 330.
    ''' </summary>
    Public owner As String
    ''' <summary>StartPt and EndPt under the names the object snap reads.</summary>
    <Browsable(False)>
    Public ReadOnly Property StartPoint As Vector
        Get
            Return StartPt
        End Get
    End Property
    <Browsable(False)>
    Public ReadOnly Property EndPoint As Vector
        Get
            Return EndPt
        End Get
    End Property

#Region "PropGrid"
    <DisplayName("Start X"), Category("Geometry Start"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_X As Double
        Get
            Return Math.Round(StartPt.X, 4)
        End Get
        Set(value As Double)
            StartPt.X = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Start Y"), Category("Geometry Start"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_Y As Double
        Get
            Return Math.Round(StartPt.Y, 4)
        End Get
        Set(value As Double)
            StartPt.Y = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Start Z"), Category("Geometry Start"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property Start_Z As Double
        Get
            Return Math.Round(StartPt.Z, 4)
        End Get
        Set(value As Double)
            StartPt.Z = value
            regen()
        End Set
    End Property
    <DisplayName("End X"), Category("Geometry End"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_X As Double
        Get
            Return Math.Round(EndPt.X, 4)
        End Get
        Set(value As Double)
            EndPt.X = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("End Y"), Category("Geometry End"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_Y As Double
        Get
            Return Math.Round(EndPt.Y, 4)
        End Get
        Set(value As Double)
            EndPt.Y = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("End Z"), Category("Geometry End"), DefaultValue("1.0"), [ReadOnly](False)>
    Public Property End_Z As Double
        Get
            Return Math.Round(EndPt.Z, 4)
        End Get
        Set(value As Double)
            EndPt.Z = value
            regen()
        End Set
    End Property
    <DisplayName("Lenght"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](True)>
    Public ReadOnly Property Lenght As Double
        Get
            Return Math.Round((EndPt - StartPt).norm2, 4)
        End Get
    End Property
    ''' <summary>
    ''' Direction in the XY plane in degrees, 0 to 360, counter-clockwise from +X.
    ''' </summary>
    <DisplayName("Angle"), Category("Geometry Size"), DefaultValue("1.0"), [ReadOnly](True)>
    Public ReadOnly Property Angle As Double
        Get
            Dim a As Double = Math.Atan2(EndPt.Y - StartPt.Y, EndPt.X - StartPt.X) * 180 / Math.PI
            If a < 0 Then a += 360
            Return Math.Round(a, 4)
        End Get
    End Property
#End Region

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Callers pass the drawing sub-mode as TypeAlt. The line is registered with its layer after its
    ''' display list is compiled, so Handle is set when the constructor returns.
    ''' </summary>
    Public Sub New(ByVal StartPt As Vector, ByVal EndPt As Vector, ByVal TypeAlt As Integer, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = EntityType.Line
        Me.TypeAlt = TypeAlt
        Me.ID = ID
        Me.StartPt = StartPt
        Me.EndPt = EndPt
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineWeight = lineweight1
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        BBoxupdate()
        regen()
        A.H.AddObjToCollection(Me)
    End Sub

    Public Overrides Sub BBoxupdate()
        Dim w As Double = Math.Abs(EndPt.X - StartPt.X)
        Dim h As Double = Math.Abs(EndPt.Y - StartPt.Y)
        ' A horizontal or vertical line still gets a box 0.01 thick to pick.
        If w < 0.001 Then w = 0.01
        If h < 0.001 Then h = 0.01
        BOundingBox.X = Math.Min(StartPt.X, EndPt.X)
        BOundingBox.Y = Math.Min(StartPt.Y, EndPt.Y)
        BOundingBox.Width = w
        BOundingBox.Height = h
    End Sub
    Public Overrides Sub regen()
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        drawalt()
        Gl.glEndList()
    End Sub
    Public Overrides Sub Draw()
        If ID <> 0 Then
            Gl.glCallList(ID)
        Else
            drawalt()
        End If
    End Sub
    Public Overrides Sub drawalt()
        DrawSegment(StartPt, EndPt)
    End Sub
    ''' <summary>
    ''' Draws p1–p2 solid, or dashed with the line type, the pattern starting afresh.
    ''' </summary>
    Protected Sub DrawSegment(ByVal p1 As Vector, ByVal p2 As Vector)
        If kesikliCizgi Then
            bwk = 1
            bwl = 0
            lineCok1(Me, p1, p2, MyLineType, OlcekliCizgiTipi())
        Else
            Gl.glBegin(Gl.GL_LINES)
            Gl.glVertex3d(p1.X, p1.Y, p1.Z)
            Gl.glVertex3d(p2.X, p2.Y, p2.Z)
            Gl.glEnd()
        End If
    End Sub
    Protected Sub PrintSegment(ByVal p1 As Vector, ByVal p2 As Vector, ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        If kesikliCizgi Then
            bwk = 1
            bwl = 0
            drawEntityKesikliLinet1t1(p1, p2, MyLineType, OlcekliCizgiTipi(), Gr, pen1, Panpt, scale1)
        Else
            Gr.DrawLine(pen1, EkranNoktasi(p1, Panpt, scale1), EkranNoktasi(p2, Panpt, scale1))
        End If
    End Sub

    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3d(StartPt.X + dx, StartPt.Y + dy, StartPt.Z + dz)
        Gl.glVertex3d(EndPt.X + dx, EndPt.Y + dy, EndPt.Z + dz)
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        StartPt.X += dx
        StartPt.Y += dy
        StartPt.Z += dz
        EndPt.X += dx
        EndPt.Y += dy
        EndPt.Z += dz
    End Sub
    ''' <summary>
    ''' Preview of a grip drag: grip 1 puts the start, grip 2 the end at rawcoord; any other grip
    ''' moves the whole line by rawcoord − Pt.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Dim p1 As Vector = StartPt, p2 As Vector = EndPt
        GripUygula(GripNo, Pt, rawcoord, p1, p2)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3d(p1.X, p1.Y, p1.Z)
        Gl.glVertex3d(p2.X, p2.Y, p2.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        GripUygula(GripNo, Pt, rawcoord, StartPt, EndPt)
        BBoxupdate()
        regen()
    End Sub
    ''' <summary>
    ''' A grip put on a point (the grip edit): grip 1 the start, grip 2 the end, grip 3 the midpoint (the line moves with
    ''' it). Pt is the caller's zero vector and is not used.
    ''' </summary>
    Public Sub SetGripPointTo(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        MoveGripEnd(GripNo, (StartPt + EndPt) / 2, rawcoord)
    End Sub
    Private Shared Sub GripUygula(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector, ByRef p1 As Vector, ByRef p2 As Vector)
        Select Case GripNo
            Case 1
                p1 = rawcoord
            Case 2
                p2 = rawcoord
            Case Else
                p1 += rawcoord - Pt
                p2 += rawcoord - Pt
        End Select
    End Sub
    ''' <summary>
    ''' Red 5-pixel point on grip 1 (start) or grip 2 (end).
    ''' </summary>
    Public Overridable Sub gripDraw(ByVal gripno As Integer)
        Dim p As Vector = If(gripno = 2, EndPt, StartPt)
        Gl.glColor3f(1, 0, 0)
        Gl.glPointSize(5)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(p.X, p.Y, p.Z)
        Gl.glEnd()
    End Sub

    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim d1 As Vector = A.H.Rotate_vector3D(StartPt - p1, EksenPt2, Aci) + p1
        Dim d2 As Vector = A.H.Rotate_vector3D(EndPt - p1, EksenPt2, Aci) + p1
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3d(d1.X, d1.Y, d1.Z)
        Gl.glVertex3d(d2.X, d2.Y, d2.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        StartPt = A.H.Rotate_vector3D(StartPt - p1, EksenPt2, Aci) + p1
        EndPt = A.H.Rotate_vector3D(EndPt - p1, EksenPt2, Aci) + p1
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim d1 As Vector = AynaNokta(StartPt, p1, p2)
        Dim d2 As Vector = AynaNokta(EndPt, p1, p2)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3d(d1.X, d1.Y, d1.Z)
        Gl.glVertex3d(d2.X, d2.Y, d2.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        StartPt = AynaNokta(StartPt, p1, p2)
        EndPt = AynaNokta(EndPt, p1, p2)
        BBoxupdate()
        regen()
    End Sub
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        StartPt = OlcekNokta(StartPt, p1, sFactor)
        EndPt = OlcekNokta(EndPt, p1, sFactor)
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' Shallow copy: the clone shares layer, colour and line type but its points are its own.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = DirectCast(Me.MemberwiseClone, Line)
    End Sub
    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.updateLinewieghtALL(Me, _Layer, _LineWeight)
        regen()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        PrintSegment(StartPt, EndPt, Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Function GetList() As String
        Return ListeBasligi() & "From point: " & StartPt.ToString & Chr(9) & "To point: " & EndPt.ToString & Chr(9) &
            "Lenght: " & Lenght & Chr(9) & "Angle: " & Angle & Chr(9)
    End Function
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Prop = GenelOzellikler()
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        GenelOzellikleriAta(Prop)
    End Sub
    ''' <summary>Writes the line into vertex and colour arrays from position tt (six values each: start and end), as PolyLineObj.vboHazirlik; ttyeni is the next free position.</summary>
    Public Sub vboHazirlik(ByVal verticesArray() As Double, ByVal colorArray() As Double, ByVal tt As Integer, ByRef ttyeni As Integer)
        Dim c As AciColor = If(_Color.Index = 256, _Layer.color, Me._Color)
        Dim v() As Double = {StartPt.X, StartPt.Y, StartPt.Z, EndPt.X, EndPt.Y, EndPt.Z}
        For k As Integer = 0 To 5
            verticesArray(tt + k) = v(k)
        Next
        For k As Integer = 0 To 3 Step 3
            colorArray(tt + k) = c.gl_r : colorArray(tt + k + 1) = c.gl_g : colorArray(tt + k + 2) = c.gl_b
        Next
        ttyeni = tt + 6
    End Sub
End Class
