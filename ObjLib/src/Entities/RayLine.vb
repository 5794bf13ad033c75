''' <summary>
''' A ray, Type 41: from StartPt through EndPt onward. It is drawn, printed and boxed up to Uzanti
''' units past EndPt. Grip 0 is StartPt and grip 1 EndPt.
''' </summary>
Public Class RayLine
    Inherits Line
    ''' <summary>
    ''' How far past its defining points a ray or construction line is drawn, as the PDF export does.
    ''' </summary>
    Public Const Uzanti As Double = 10000

    Public Sub New()
    End Sub
    Public Sub New(ByVal StartPt As Vector, ByVal EndPt As Vector, ByVal TypeAlt As Integer, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = EntityType.RayLine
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

    ''' <summary>
    ''' The drawn ends: StartPt and the far point; a construction line reaches out both ways.
    ''' </summary>
    Protected Overridable Sub Uclar(ByRef p1 As Vector, ByRef p2 As Vector)
        Dim yon As Vector = (EndPt - StartPt).norm
        p1 = StartPt
        p2 = EndPt + yon * Uzanti
    End Sub
    Public Overrides Sub BBoxupdate()
        Dim p1, p2 As Vector
        Uclar(p1, p2)
        BOundingBox.X = Math.Min(p1.X, p2.X)
        BOundingBox.Y = Math.Min(p1.Y, p2.Y)
        BOundingBox.Width = Math.Max(Math.Abs(p2.X - p1.X), 0.01)
        BOundingBox.Height = Math.Max(Math.Abs(p2.Y - p1.Y), 0.01)
    End Sub
    Public Overrides Sub drawalt()
        Dim p1, p2 As Vector
        Uclar(p1, p2)
        DrawSegment(p1, p2)
    End Sub
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim p1, p2 As Vector
        Uclar(p1, p2)
        Tao.OpenGl.Gl.glBegin(Tao.OpenGl.Gl.GL_LINES)
        Tao.OpenGl.Gl.glVertex3d(p1.X + dx, p1.Y + dy, p1.Z + dz)
        Tao.OpenGl.Gl.glVertex3d(p2.X + dx, p2.Y + dy, p2.Z + dz)
        Tao.OpenGl.Gl.glEnd()
    End Sub
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Dim p1, p2 As Vector
        Uclar(p1, p2)
        PrintSegment(p1, p2, Gr, pen1, Panpt, scale1)
    End Sub
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        MyBase.MoveGrip(GripNo + 1, Pt, rawcoord)
    End Sub
    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        MyBase.MoveGripEnd(GripNo + 1, Pt, rawcoord)
    End Sub
    Public Overrides Sub gripDraw(ByVal gripno As Integer)
        MyBase.gripDraw(gripno + 1)
    End Sub
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = DirectCast(Me.MemberwiseClone, Line)
    End Sub
    Public Overrides Function GetList() As String
        Return ListeBasligi() & "Base point: " & StartPt.ToString & Chr(9) & "Second point: " & EndPt.ToString & Chr(9) &
            "Angle: " & Angle & Chr(9)
    End Function
End Class
