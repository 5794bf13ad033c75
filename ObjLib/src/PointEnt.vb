' A point entity that stores one 3-D position, draws it in OpenGL as a marker chosen by the
' document's point display mode, and implements the Entity edit protocol. Edits come in pairs:
' Move, Rotate and Mirror draw only a preview, and the matching End method writes the new
' coordinates and refreshes the bounding box. Coordinates are read through X, Y and Z, which round
' to four decimals, so every calculation and committed edit works on rounded values. Marker size
' comes from the document's model unit scale, cached in ds at the start of each draw.
Imports System.Drawing
Imports Tao.OpenGl

Public Class PointEnt
    Inherits Entity
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigning through X and Y runs their setters, which call regen while MyLineType is still
    ''' Nothing; regen then sets line type 1 and the current layer, and the lines below overwrite
    ''' both with LayerName and the CONTINUOUS type, so this order is what makes the passed layer
    ''' win.
    ''' </summary>
    Public Sub New(Pt As Vector, Tp As Integer, ID As Integer, LayerName As Layers, colors As AciColor, lineweight1 As Integer)

        X = Pt.X
        Y = Pt.Y
        Z = Pt.Z
        Type = EntityType.Point
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        ' The same argument feeds both kalinlik and _LineWeight.
        kalinlik = lineweight1
        MyLineType = Class1.ActiveDoc1.GetLineTypeWithId.GetLayerWithName("CONTINUOUS")
        _LineTypeScale = 1
        _LineWeight = lineweight1
        ' Runs last so the notification sees a fully set entity.
        Helpers.EntityTools.NotifyEntityAdded(Me)

    End Sub
    ''' <summary>
    ''' Raw storage; writing these directly skips the bounding box update done by the property
    ''' setters.
    ''' </summary>
    Public _x As Double
    Public _y As Double
    Public _z As Double
    Public OzelRenk As Integer
    Public PointStyle As Integer

    <System.ComponentModel.Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property X As Double
        Get
            ' Rounded on read, so a stored 1.234567 returns 1.2346 to every caller, including the
            ' drawing and edit code in this class.
            Return Math.Round(_x, 4)
        End Get
        Set(value As Double)
            _x = value
            BBoxupdate()
            regen()
        End Set
    End Property

    <System.ComponentModel.Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property Y As Double
        Get
            Return Math.Round(_y, 4)
        End Get
        Set(value As Double)
            _y = value
            BBoxupdate()
            regen()
        End Set
    End Property

    <System.ComponentModel.Category("Geometry")>
    <System.ComponentModel.DefaultValue("0.0")>
    <System.ComponentModel.ReadOnly(False)>
    Public Property Z As Double
        Get
            Return Math.Round(_z, 4)
        End Get
        Set(value As Double)
            ' Unlike X and Y, this setter does not call regen.
            _z = value
            BBoxupdate()
        End Set
    End Property

    Public Overrides Sub BBoxupdate()

        ' A fixed 10 by 10 box centred on the point, whatever the zoom or model scale; X =
        ' 12.34567 gives a left edge of 7.3457.
        BOundingBox.X = X - 5
        BOundingBox.Y = Y - 5
        BOundingBox.Width = 10
        BOundingBox.Height = 10
    End Sub
    Public Overrides Sub Draw()
        drawalt()
    End Sub
    Dim ds As Double
    Public Overrides Sub drawalt()
        ' Must run before the marker helpers, which all size themselves from ds.
        ds = Class1.ActiveDoc1.ModelUnitScale
        Dim noktaType As Object = Class1.ActiveDoc1.PointDisplayMode
        ' The mode is compared as Object; a value matching no branch draws nothing, as NOKTA_YOK
        ' does.
        If noktaType = PointType.NOKTA Then
            NoktaCiz()
        ElseIf noktaType = PointType.NOKTA_YOK Then
        ElseIf noktaType = PointType.NOKTA_ARTI Then
            NoktaArtiCiz()
        ElseIf noktaType = PointType.NOKTA_CARPI Then
            NoktaCarpiCiz()
        ElseIf noktaType = PointType.NOKTA_CIZGI Then
            NoktaCizgiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE Then
            ' Composite modes draw the circle and/or square first, then the overlay; the ones that
            ' end with NoktaCiz also draw the centre dot.
            NoktaDaireCiz()
            NoktaCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_OK Then
            NoktaDaireCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_ARTI Then
            NoktaDaireCiz()
            NoktaArtiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_CARPI Then
            NoktaDaireCiz()
            NoktaCarpiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_CIZGI Then
            NoktaDaireCiz()
            NoktaCizgiCiz()
        ElseIf noktaType = PointType.NOKTA_KARE Then
            NoktaKareCiz()
            NoktaCiz()
        ElseIf noktaType = PointType.NOKTA_KARE_OK Then
            NoktaKareCiz()
        ElseIf noktaType = PointType.NOKTA_KARE_ARTI Then
            NoktaKareCiz()
            NoktaArtiCiz()
        ElseIf noktaType = PointType.NOKTA_KARE_CARPI Then
            NoktaKareCiz()
            NoktaCarpiCiz()
        ElseIf noktaType = PointType.NOKTA_KARE_CIZGI Then
            NoktaKareCiz()
            NoktaCizgiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_KARE Then
            NoktaDaireCiz()
            NoktaKareCiz()
            NoktaCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_KARE_OK Then
            NoktaDaireCiz()
            NoktaKareCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_KARE_ARTI Then
            NoktaDaireCiz()
            NoktaKareCiz()
            NoktaArtiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_KARE_CARPI Then
            NoktaDaireCiz()
            NoktaKareCiz()
            NoktaCarpiCiz()
        ElseIf noktaType = PointType.NOKTA_DAIRE_KARE_CIZGI Then
            NoktaDaireCiz()
            NoktaKareCiz()
            NoktaCizgiCiz()

        End If
    End Sub

    Public Sub NoktaCiz()
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(X, Y, Z)
        Gl.glEnd()
    End Sub
    Public Sub NoktaArtiCiz()

        Gl.glBegin(Gl.GL_LINES)
        ' Two axis-aligned segments, each 2*ds long, crossing at the point.
        Gl.glVertex3f(X - ds, Y, Z)
        Gl.glVertex3f(X + ds, Y, Z)
        Gl.glVertex3f(X, Y - ds, Z)
        Gl.glVertex3f(X, Y + ds, Z)
        Gl.glEnd()
    End Sub
    Public Sub NoktaCarpiCiz()

        ' Cos and sin of 45 degrees are about 0.7071, so each diagonal arm ends ds from the
        ' centre, the same reach as the plus arms; ds = 2 gives dsx about 1.414.
        Dim dsx As Double = ds * System.Math.Cos(45 * Math.PI / 180)
        Dim dsy As Double = ds * System.Math.Sin(45 * Math.PI / 180)
        Gl.glBegin(Gl.GL_LINES)
        Gl.glVertex3f(X - dsx, Y - dsy, Z)
        Gl.glVertex3f(X + dsx, Y + dsy, Z)
        Gl.glVertex3f(X + dsx, Y - dsy, Z)
        Gl.glVertex3f(X - dsx, Y + dsy, Z)
        Gl.glEnd()
    End Sub
    Public Sub NoktaCizgiCiz()
        Gl.glBegin(Gl.GL_LINES)
        ' One segment from the point upward by ds/2, with nothing drawn below it.
        Gl.glVertex3f(X, Y, Z)
        Gl.glVertex3f(X, Y + ds / 2, Z)
        Gl.glEnd()
    End Sub

    Public Sub NoktaKareCiz()
        ' A square of side ds centred on the point; GL_LINE_LOOP closes the fourth edge.
        Dim dsh As Double = ds / 2
        Gl.glBegin(Gl.GL_LINE_LOOP)
        Gl.glVertex3f(X - dsh, Y - dsh, Z)

        Gl.glVertex3f(X + dsh, Y - dsh, Z)
        Gl.glVertex3f(X + dsh, Y + dsh, Z)

        Gl.glVertex3f(X - dsh, Y + dsh, Z)
        Gl.glEnd()
    End Sub
    Public Sub NoktaDaireCiz()
        Dim dsh As Double = ds / 2

        Dim cevres As Double = 2 * Math.PI

        ' 16 steps of pi/8 each around the circle of radius ds/2.
        Dim debriCirc As Double = cevres / 16
        Gl.glBegin(Gl.GL_LINE_STRIP)
        Dim vx, vy As Double
        ' Adding a Double step can land just short of 2*pi, so the loop may skip its last vertex;
        ' the explicit vertex after the loop closes the strip either way.
        For i As Double = 0 To cevres Step debriCirc
            vx = dsh * Math.Cos(i)
            vy = dsh * Math.Sin(i)
            Gl.glVertex3f(X + vx, Y + vy, Z)
        Next
        vx = dsh * Math.Cos(cevres)
        vy = dsh * Math.Sin(cevres)
        Gl.glVertex3f(X + vx, Y + vy, Z)
        Gl.glEnd()
    End Sub

    ''' <summary>
    ''' Draws at the stored position; the offsets are applied only in MoveEnd.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Draw()
    End Sub


    Public Overrides Function GetList() As String
        Return My.Resources.resnokta
    End Function
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        ' X += dx reads the rounded X, so the committed position is rounded to four decimals
        ' before the offset is added.
        X += dx
        Y += dy
        Z += dz
        BBoxupdate()
    End Sub
    Public Overrides Sub MoveGrip(GripNo As Integer, Pt As Vector, rawcoord As Vector)
        ' Previews the grip at the raw cursor coordinate; the point size of 4 stays in OpenGL
        ' state for drawing that follows.
        Gl.glPointSize(4)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3d(rawcoord.X, rawcoord.Y, rawcoord.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub MoveGripEnd(GripNo As Integer, Pt As Vector, rawcoord As Vector)
    End Sub
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)

        ' Moves the point into a frame with p1 at the origin, rotates it about the axis EksenPt2
        ' by Aci, then shifts it back by p1.
        Dim pt1 As Vector = New Vector(X - p1.X, Y - p1.Y, Z - p1.Z)
        Dim OutPt As Vector = Helpers.EntityTools.RotateAroundAxis(pt1, EksenPt2, Aci) + p1
        Gl.glPointSize(1)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(OutPt.X, OutPt.Y, OutPt.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim pt1 As Vector = New Vector(X - p1.X, Y - p1.Y, Z - p1.Z)
        Dim OutPt As Vector = Helpers.EntityTools.RotateAroundAxis(pt1, EksenPt2, Aci) + p1
        X = OutPt.X
        Y = OutPt.Y
        Z = OutPt.Z
        BBoxupdate()
    End Sub
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim orjin As New Vector(X, Y, Z)
        ' u is where the point projects onto line p1-p2, as a fraction of p1->p2; if p1 equals p2
        ' the denominator is 0 and u becomes NaN or infinite.
        Dim u As Double = ((orjin.X - p1.X) * (p2.X - p1.X) + (orjin.Y - p1.Y) * (p2.Y - p1.Y) + (orjin.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))

        Dim Intersectionx As New Vector((p1.X + u * (p2.X - p1.X)), (p1.Y + u * (p2.Y - p1.Y)), (p1.Z + u * (p2.Z - p1.Z)))

        Dim NoktalarArasiUzaklik As Double = (orjin - Intersectionx).norm2()

        Dim NoktalarArasiBirimVector As Vector = (Intersectionx - orjin).norm

        ' Steps from the foot of the projection by the same distance, in the point-to-foot
        ' direction; with p1 (0,0,0), p2 (1,0,0) and the point (2,3,0), u = 2, the foot is (2,0,0)
        ' and the result is (2,-3,0).
        Dim Rx1 As Vector = Intersectionx + NoktalarArasiBirimVector * NoktalarArasiUzaklik
        Gl.glPointSize(1)
        Gl.glBegin(Gl.GL_POINTS)
        Gl.glVertex3f(Rx1.X, Rx1.Y, Rx1.Z)
        Gl.glEnd()
    End Sub
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim orjin As New Vector(X, Y, Z)
        Dim u As Double = ((orjin.X - p1.X) * (p2.X - p1.X) + (orjin.Y - p1.Y) * (p2.Y - p1.Y) + (orjin.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))

        Dim Intersectionx As New Vector((p1.X + u * (p2.X - p1.X)), (p1.Y + u * (p2.Y - p1.Y)), (p1.Z + u * (p2.Z - p1.Z)))

        Dim NoktalarArasiUzaklik As Double = (orjin - Intersectionx).norm2()

        Dim NoktalarArasiBirimVector As Vector = (Intersectionx - orjin).norm

        ' Same reflection as Mirror, but stored instead of drawn.
        Dim Rx1 As Vector = Intersectionx + NoktalarArasiBirimVector * NoktalarArasiUzaklik
        X = Rx1.X
        Y = Rx1.Y
        Z = Rx1.Z
        BBoxupdate()
    End Sub
    Public Overrides Sub ScaleEnd(p1 As Vector, sFactor As Vector)
        Dim dd As New Vector(X, Y, Z)

        Dim v1 As Vector = (dd - p1).norm

        ' Scales the unit direction from p1 component by component, then multiplies by the
        ' original distance; for a uniform factor 3 with p1 at the origin, (2,0,0) goes to
        ' (6,0,0).
        Dim z1 As Vector = (p1 + (dd - p1).norm2 * New Vector(v1.X * sFactor.X, v1.Y * sFactor.Y, v1.Z * sFactor.Z))
        X = z1.X
        Y = z1.Y
        Z = z1.Z
        BBoxupdate()
    End Sub

    Public Overrides Sub regen()
        ' Fills in defaults only when no line type is set, so entities that already have one keep
        ' their layer.
        If MyLineType Is Nothing Then
            MyLineType = Class1.ActiveDoc1.GetLineTypeWithId(1)
            _Layer = Class1.ActiveDoc1.LayerManager.Layers.GetLayerWithName(AciColor.CurrentLayerName)
        End If

    End Sub


    Public Overrides Sub Clone(ByRef Obj As Entity)
        ' MemberwiseClone is shallow, so reference-type fields such as the layer are shared with
        ' the original.
        Obj = MemberwiseClone()
    End Sub
    Public Overrides Sub EkrandaCizim(PolyPoints() As PolylineVertex, newMousePt As Vector)

    End Sub

    Public Overrides Sub LineWeightUpdate()
        Helpers.EntityTools.ApplyLineWeight(Me, _Layer, _LineWeight)
    End Sub


    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics, pen1 As Pen, Panpt As Vector, scale1 As Vector)
        Dim pk As Single = pen1.Width
        Dim i, j As Single
        ' Maps model to page units and shifts by half the pen width; X = 10, scale 2, pan 5 and
        ' width 2 give i = 14.
        i = (X * scale1.X - Panpt.X) - pk / 2
        j = (Y * scale1.Y - Panpt.Y) - pk / 2
        Using br As New SolidBrush(pen1.Color)
            ' The vertical coordinate is negated because Graphics y grows downward.
            Gr.FillRectangle(br, i, -j, pk, pk)
        End Using
    End Sub

    ''' <summary>
    ''' Five slots in a fixed order: colour index, layer, two None placeholders, line weight.
    ''' SetProperties reads the same order.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim arr As New ArrayList
        arr.Add(_Color.Index)
        arr.Add(MyBase.Layer)
        arr.Add(My.Resources.None)
        arr.Add(My.Resources.None)
        arr.Add(_LineWeight)

        Prop = arr
    End Sub
    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        ' Slots equal to None are left unchanged; slots 2 and 3 are never read.
        If Prop(0).ToString <> My.Resources.None Then
            _Color.Index = Prop(0)
        End If

        If Prop(1).ToString <> My.Resources.None Then
            MyBase.Layer() = Prop(1)
        End If

        If Prop(4).ToString <> My.Resources.None Then
            _LineWeight = Prop(4)
        End If
    End Sub
End Class
