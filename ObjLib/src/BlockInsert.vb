' Places a copy of a named block in the drawing: an origin, a per-axis scale and a rotation are
' applied to the block's child entities, which are reached through GCHandle pointers in
' blok1.Objects. Construction resolves the block, compiles an OpenGL display list under the entity
' ID through regen, and computes the bounding box. Editing works in pairs: Move, Rotate and Mirror
' change Origin, Angle or Scale, draw once inside a pushed GL matrix, then restore the saved
' values, while MoveEnd, RotateEnd, MirrorEnd and ScaleEnd keep the change. Attribute values
' stored by tag replace matching text children when drawing and printing, and Print renders the
' block through GDI+ with the Y axis flipped.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Tao.OpenGl


''' <summary>
''' Block Inserted as entity-block class
''' </summary>
''' <remarks></remarks>
Public Class BlockInsert
    Inherits Entity
    ''' <summary>
    ''' Insertion point in world coordinates; every GL draw translates to it first, and BBoxupdate
    ''' offsets the final box by it.
    ''' </summary>
    Public Origin As Vector
    ''' <summary>
    ''' Per-axis scale. A negative X marks a mirrored insert: it reverses the angle sign in the
    ''' Rotate preview and flips attribute text angles in drawalt, and Mirror toggles it.
    ''' </summary>
    Public Scale As Vector
    ''' <summary>
    ''' Rotation in degrees. Draw, Move, the bounding box and printing use only Z; X and Y are
    ''' applied only by the Rotate and Mirror previews.
    ''' </summary>
    Public Angle As Vector
    Public BlockName As String
    ''' <summary>
    ''' When non-zero, the Rotate and Mirror previews and printing scale by fixscale divided by the
    ''' active viewport's ScaleFactor.X instead of by Scale. Move and Draw's main path test
    ''' blok1.Fixscale instead.
    ''' </summary>
    Public fixscale As Double
    Private refPoint1 As Vector
    Private refPoint2 As Vector
    ''' <summary>
    ''' Block resolved from BlockName by the constructor and the Style setter; its Objects hold the
    ''' GCHandle pointers that every draw, print and box pass walks.
    ''' </summary>
    Public blok1 As Block
    ''' <summary>
    ''' Corners of the scaled box after rotation by Angle.Z, still relative to Origin; filled by
    ''' BBoxupdate.
    ''' </summary>
    Public RealBoundingPts(3) As Vector
    Private drawnFlag As Boolean
    ''' <summary>
    ''' Backing value of the Attribute property, returned only while Attributes exists.
    ''' </summary>
    Private customAttributes As CustomClass

    ''' <summary>
    ''' Leaves Origin, Scale, Angle and blok1 unset; they must be assigned before BBoxupdate,
    ''' drawalt or Draw, which read them without checks.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Block Inserted as entity-block class
    ''' </summary>
    ''' <param name="Origin">Insertion Origin point</param>
    ''' <param name="Scale">Scale factor</param>
    ''' <param name="Rotate">Rotation angle (degree)</param>
    ''' <param name="BlockName1">Name of reference block</param>
    ''' <param name="ID">ID of entity. It is suggested to use GetNextid()</param>
    ''' <param name="LayerName">Updated layer</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Origin As Vector, ByVal Scale As Vector, ByVal Rotate As Vector, ByVal BlockName1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Me.Type = EntTypes.blkInsert
        Me.Origin = Origin
        Me.Scale = Scale
        Me.Angle = Rotate
        Me.BlockName = BlockName1
        ' The block must be resolved before regen and BBoxupdate below, since both walk
        ' blok1.Objects.
        Me.blok1 = ActiveDoc1.GetBlock(BlockName)
        Me._Layer = LayerName
        Me._Color = colors
        MyLineType = CizgiTip
        ' The line type scale comes from the active page rather than from a parameter.
        _LineTypeScale = ActiveDoc1.activePage.ActiveLineTypeScale
        Me._LineWeight = lineweight1
        Me.ID = ID
        ' regen needs the colour and line type set above; the entity is handed to
        ' A.H.AddEntitytoLayer only after its list and box exist.
        regen()
        BBoxupdate()
        A.H.AddEntitytoLayer(Me)
    End Sub

    ''' <summary>
    ''' Attributes is created on first use and keyed by the tag (Name); a second attribute with
    ''' the same tag is not added, so the first one stays.
    ''' </summary>
    Public Sub AddAttribute(ByVal Object1 As AttributeStructureShort)
        If Attributes Is Nothing Then
            Attributes = New Dictionary(Of String, AttributeStructureShort)
        End If
        If Not Attributes.ContainsKey(Object1.Name) Then Attributes.Add(Object1.Name, Object1)
    End Sub

    ''' <summary>
    ''' Two passes. First the children's boxes, in block coordinates, are merged into one min/max
    ''' box and scaled by Scale; then GetRealBoundingBox rotates that box's corners by Angle.Z, the
    ''' rotated corners are merged again, and the result is offset by Origin. Scaling, then
    ''' rotating, then translating matches the GL order used in Draw.
    ''' </summary>
    Public Overrides Sub BBoxupdate()
        Dim A As Vector

        Dim MaxA As Vector
        Dim MinA As Vector
        MaxA = New Vector
        MinA = New Vector
        ' Sentinels of ±1e11, so the first child sets both min and max.
        MinA.X = 1.0E+11
        MinA.Y = 1.0E+11
        MaxA.X = -1.0E+11
        MaxA.Y = -1.0E+11
        Dim w As Double
        Dim h As Double
        For Each bufferobj As IntPtr In blok1.Objects
            Dim HandleObj As Runtime.InteropServices.GCHandle
            HandleObj = Runtime.InteropServices.GCHandle.FromIntPtr(bufferobj)
            Dim Obj As Entity
            Obj = HandleObj.Target()
            Dim Pt As New Vector(Obj.BOundingBox.X, Obj.BOundingBox.Y, 0)
            Dim wid As Single = Obj.BOundingBox.Width
            Dim hei As Single = Obj.BOundingBox.Height
            A = Pt
            ' Each child adds both its corner and its far corner (X+width, Y+height), so a
            ' negative width or height still widens the box correctly.
            If A.X < MinA.X Then MinA.X = A.X
            If A.Y < MinA.Y Then MinA.Y = A.Y
            If A.X > MaxA.X Then MaxA.X = A.X
            If A.Y > MaxA.Y Then MaxA.Y = A.Y
            If A.X + wid < MinA.X Then MinA.X = A.X + wid
            If A.Y + hei < MinA.Y Then MinA.Y = A.Y + hei
            If A.X + wid > MaxA.X Then MaxA.X = A.X + wid
            If A.Y + hei > MaxA.Y Then MaxA.Y = A.Y + hei
        Next
        ' Example: children spanning X 1..5 with Scale.X 2 give w = 4*2 = 8 and a box X of 1*2 =
        ' 2.
        w = Math.Abs(MinA.X - MaxA.X) * Math.Abs(Scale.X)
        h = Math.Abs(MinA.Y - MaxA.Y) * Math.Abs(Scale.Y)
        ' Spans under 0.001 are widened to 0.01 so the box never has zero size; a lone vertical
        ' line still gets width 0.01.
        If w < 0.001 Then w = 0.01
        If h < 0.001 Then h = 0.01
        Me.BOundingBox.X = MinA.X * Me.Scale.X
        Me.BOundingBox.Y = MinA.Y * Me.Scale.Y
        Me.BOundingBox.Width = w
        Me.BOundingBox.Height = h
        'fix direction
        If Scale.X < 0 Then BOundingBox.X -= w
        If Scale.Y < 0 Then BOundingBox.Y -= h
        ' GetRealBoundingBox reads the box just set, so the first pass must finish before this
        ' call.
        GetRealBoundingBox(RealBoundingPts(0), RealBoundingPts(1), RealBoundingPts(2), RealBoundingPts(3))
        MinA.X = 1.0E+11
        MinA.Y = 1.0E+11
        MaxA.X = -1.0E+11
        MaxA.Y = -1.0E+11
        For i = 0 To 3
            If RealBoundingPts(i).X < MinA.X Then MinA.X = RealBoundingPts(i).X
            If RealBoundingPts(i).Y < MinA.Y Then MinA.Y = RealBoundingPts(i).Y
            If RealBoundingPts(i).X > MaxA.X Then MaxA.X = RealBoundingPts(i).X
            If RealBoundingPts(i).Y > MaxA.Y Then MaxA.Y = RealBoundingPts(i).Y
        Next
        w = Math.Abs(MinA.X - MaxA.X)
        h = Math.Abs(MinA.Y - MaxA.Y)
        If w < 0.001 Then w = 0.01
        If h < 0.001 Then h = 0.01
        ' The final box is axis-aligned around the rotated corners, so at 45° it is larger than
        ' the scaled block itself.
        Me.BOundingBox.X = MinA.X + Me.Origin.X
        Me.BOundingBox.Y = MinA.Y + Me.Origin.Y
        Me.BOundingBox.Width = w
        Me.BOundingBox.Height = h
    End Sub
    ''' <summary>
    ''' Takes the corners of the current BOundingBox in the order lower-left, lower-right,
    ''' upper-right, upper-left. Each corner is passed to A.H.Rotate3Dpoint with the Z axis vector
    ''' and Angle.Z in radians, and the results are returned through the ByRef parameters.
    ''' BBoxupdate calls it between its passes, while the box is still scaled but neither rotated
    ''' nor offset.
    ''' </summary>
    Public Sub GetRealBoundingBox(ByRef Pt1 As Vector, ByRef Pt2 As Vector, ByRef Pt3 As Vector, ByRef Pt4 As Vector)
        Dim p1, p2, p3, p4 As Vector
        p1 = New Vector(BOundingBox.X, BOundingBox.Y, 0)
        p2 = New Vector(BOundingBox.X + BOundingBox.Width, BOundingBox.Y, 0)
        p3 = New Vector(BOundingBox.X + BOundingBox.Width, BOundingBox.Y + BOundingBox.Height, 0)
        p4 = New Vector(BOundingBox.X, BOundingBox.Y + BOundingBox.Height, 0)
        Dim EP1 As Vector = New Vector(0, 0, 0)
        Dim EP2 As Vector = New Vector(0, 0, 1)
        Dim ACI As Double
        ' Degrees to radians: 90 becomes π/2 ≈ 1.5708.
        ACI = Angle.Z * Math.PI / 180
        Pt1 = A.H.Rotate3Dpoint(p1, EP2, ACI)
        Pt2 = A.H.Rotate3Dpoint(p2, EP2, ACI)
        Pt3 = A.H.Rotate3Dpoint(p3, EP2, ACI)
        Pt4 = A.H.Rotate3Dpoint(p4, EP2, ACI)
    End Sub

    ''' <summary>
    ''' Preview only. It shifts Origin by the offset, draws the block once with translate, rotate,
    ''' then scale inside a pushed matrix, and restores Origin from t. MoveEnd is what keeps the
    ''' offset.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim t As New Vector(Origin.X, Origin.Y, Origin.Z)
        Me.Origin.X += dx
        Me.Origin.Y += dy
        Origin.Z += dz
        Gl.glPushMatrix()
        Gl.glTranslated(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        If Me.Angle.Z <> 0 Then Gl.glRotated(Me.Angle.Z, 0, 0, 1)
        ' A fixed-scale block uses its FixsHeight divided by the viewport's ScaleFactor.X for X
        ' and Y, so the drawn size follows that factor rather than Scale; Z stays 1.
        If blok1.Fixscale Then
            Dim scale1 As Double = blok1.FixsHeight
            Gl.glScalef(scale1 / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, scale1 / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, 1)
        Else
            Gl.glScalef(Me.Scale.X, Me.Scale.Y, 1)
        End If
        drawalt()
        Gl.glPopMatrix()
        Me.Origin = t
    End Sub
    Public Overrides Function GetList() As String
        Return "Insert"
    End Function

    ''' <summary>
    ''' Commits the offset but rebuilds neither the box nor the list; the property setters below
    ''' call BBoxupdate and regen themselves.
    ''' </summary>
    Public Overrides Sub MoveEnd(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Me.Origin.X += dx
        Me.Origin.Y += dy
        Origin.Z += dz
    End Sub

    ''' <summary>
    ''' Grip 0 is the insertion point and previews Move by the difference between rawcoord and
    ''' Origin. Grip n from 1 upward maps to entry n-1 of Attributes in enumeration order. It draws
    ''' a temporary text at rawcoord using that attribute definition's style, height and rotation
    ''' plus the insert's angle; nothing is stored.
    ''' </summary>
    Public Overrides Sub MoveGrip(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
        Select Case GripNo
            Case 0
                Me.Move(rawcoord.X - Origin.X, rawcoord.Y - Origin.Y, rawcoord.Z - Origin.Z)
            Case Else
                Dim t1 As New TextObj
                ' For any GripNo above 0, Attributes must already exist.
                For i As Integer = 0 To Attributes.Count - 1
                    If i = GripNo - 1 Then
                        Dim AttrObj As AttributeStructureShort = Attributes.Values.ElementAt(i)
                        Dim attrO As AttributeStructure = ActiveDoc1.GetAttribute(AttrObj.Name)
                        t1.textStr = AttrObj.DefaultValue
                        t1.TextStyle = attrO.TextStyle
                        Dim insertpt As Vector = AttrObj.InsertPt
                        t1.Angle = New Vector(0, 0, attrO.TextRotation) + Me.Angle
                        t1.Height = attrO.TextHeight
                        t1.Origin = rawcoord
                        ' Absolute values keep a mirrored insert from flipping the preview text.
                        t1.Scale = New Vector(Math.Abs(Me.Scale.X), Math.Abs(Me.Scale.Y), 1)
                        t1.drawalt()
                        t1.Origin = insertpt
                        Exit For
                    End If
                Next
                t1 = Nothing
        End Select
    End Sub

    Public Overrides Sub MoveGripEnd(ByVal GripNo As Integer, ByVal Pt As Vector, ByVal rawcoord As Vector)
    End Sub

    ''' <summary>
    ''' Preview. Origin is rotated about p1 by shifting p1 to zero, rotating by Aci radians about
    ''' EksenPt2, then shifting back. After drawing once, Origin and Angle are restored from t1 and
    ''' t2.
    ''' </summary>
    Public Overrides Sub Rotate(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim t1 As New Vector(Origin.X, Origin.Y, Origin.Z)
        Dim t2 As New Vector(Angle.X, Angle.Y, Angle.Z)
        Dim EP1 As Vector = New Vector(1, 0, 0)
        Dim resultpt As Vector
        resultpt = Origin - p1
        resultpt = A.H.Rotate3Dpoint(resultpt, EksenPt2, Aci)
        resultpt = resultpt + p1
        ' Angle.Z gains Aci in degrees, or loses it when Scale.X is not positive, because a
        ' mirrored insert turns the other way; Aci = π/6 adds or subtracts 30.
        If Me.Scale.X > 0 Then
            Me.Angle = New Vector(Angle.X, Angle.Y, Angle.Z + Aci * 180 / Math.PI)
        Else
            Me.Angle = New Vector(Angle.X, Angle.Y, Angle.Z - Aci * 180 / Math.PI)
        End If
        Origin = resultpt
        Gl.glPushMatrix()
        Gl.glTranslated(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        ' In this preview the order is translate, scale, then rotate about X, Y and Z.
        If fixscale <> 0 Then
            Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
        Else
            Gl.glScalef(Me.Scale.X, Me.Scale.Y, Me.Scale.Z)
        End If
        Gl.glRotated(Me.Angle.X, 1, 0, 0)
        Gl.glRotated(Me.Angle.Y, 0, 1, 0)
        Gl.glRotated(Me.Angle.Z, 0, 0, 1)
        drawalt()
        Gl.glPopMatrix()
        Origin = t1
        Angle = t2
    End Sub
    ''' <summary>
    ''' Commits the rotation. Here Angle.Z always gains the angle, whatever the sign of Scale.X, and
    ''' the box is rebuilt before the list.
    ''' </summary>
    Public Overrides Sub RotateEnd(ByVal p1 As Vector, ByVal EksenPt2 As Vector, ByVal Aci As Double)
        Dim EP1 As Vector = New Vector(1, 0, 0)
        Dim resultpt As Vector
        resultpt = Origin - p1
        resultpt = A.H.Rotate3Dpoint(resultpt, EksenPt2, Aci)
        resultpt = resultpt + p1
        Origin = resultpt
        Angle.Z += Aci * 180 / Math.PI
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' Preview. UsunPt is the parameter of Origin projected onto line p1–p2 (dot product over
    ''' squared length), and PtonLine is the foot of that projection. Example: p1 (0,0,0), p2
    ''' (2,0,0), Origin (1,3,0) give UsunPt = 2/4 = 0.5 and foot (1,0,0). When p1 equals p2 the
    ''' divisor is zero.
    ''' </summary>
    Public Overrides Sub Mirror(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim t1 As New Vector(Origin.X, Origin.Y, Origin.Z)
        Dim pt2t As Vector = t1
        Dim UsunPt As Double = ((pt2t.X - p1.X) * (p2.X - p1.X) + (pt2t.Y - p1.Y) * (p2.Y - p1.Y) + (pt2t.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim PtonLine As New Vector(p1.X + UsunPt * (p2.X - p1.X), p1.Y + UsunPt * (p2.Y - p1.Y), p1.Z + UsunPt * (p2.Z - p1.Z))
        Dim Alpha As Double = (t1 - PtonLine).norm2
        Dim Vt As Vector = (PtonLine - t1).norm
        Dim resultpt As Vector = PtonLine + Vt * Alpha

        ' A second point one unit up along Y is handled the same way. The direction between the
        ' two results is measured against +X by A.H.AcadeAngle to set the new angle.
        t1 = t1 + New Vector(0, 1, 0)
        pt2t = t1
        UsunPt = ((pt2t.X - p1.X) * (p2.X - p1.X) + (pt2t.Y - p1.Y) * (p2.Y - p1.Y) + (pt2t.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        PtonLine = New Vector(p1.X + UsunPt * (p2.X - p1.X), p1.Y + UsunPt * (p2.Y - p1.Y), p1.Z + UsunPt * (p2.Z - p1.Z))
        Alpha = (t1 - PtonLine).norm2
        Vt = (PtonLine - t1).norm
        Dim resultpt2 As Vector = PtonLine + Vt * Alpha
        Dim EP As Vector = New Vector(1, 0, 0)
        Dim BaseDiris As Vector = (resultpt2 - resultpt).norm
        Dim ActDir As Double = A.H.AcadeAngle(EP, BaseDiris)
        Dim SavedOrg As New Vector(Origin.X, Origin.Y, Origin.Z)
        Dim SavedAng As New Vector(Angle.X, Angle.Y, Angle.Z)
        Dim SavedScale As New Vector(Scale.X, Scale.Y, Scale.Z)
        Origin = resultpt
        ' Scale.X is negated to mirror the block. Angle.Z becomes ActDir minus 90 plus the old
        ' angle, or 180 minus ActDir minus 90 plus the old angle when the new Scale.X is negative.
        Scale.X = SavedScale.X * -1
        If Scale.X < 0 Then
            Angle.Z = 180 - ActDir - 90 + Angle.Z
        Else
            Angle.Z = ActDir - 90 + Angle.Z
        End If
        Gl.glPushMatrix()
        Gl.glTranslated(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        If fixscale <> 0 Then
            Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
        Else
            Gl.glScalef(Me.Scale.X, Me.Scale.Y, Me.Scale.Z)
        End If
        Gl.glRotated(Me.Angle.X, 1, 0, 0)
        Gl.glRotated(Me.Angle.Y, 0, 1, 0)
        Gl.glRotated(Me.Angle.Z, 0, 0, 1)
        drawalt()
        Gl.glPopMatrix()
        ' The saved origin, angle and scale are restored, since this was only a preview.
        Origin = SavedOrg
        Angle = SavedAng
        Scale = SavedScale
    End Sub

    ''' <summary>
    ''' Commits the same reflection as Mirror. Origin is overwritten with the reflected point,
    ''' Angle.Z above 360 is reduced by 360 once, and the list is rebuilt before the box.
    ''' </summary>
    Public Overrides Sub MirrorEnd(ByVal p1 As Vector, ByVal p2 As Vector)
        Dim t1 As New Vector(Origin.X, Origin.Y, Origin.Z)
        Dim t1a As Vector = t1 + New Vector(0, 1, 0)
        Dim pt2t As Vector = t1
        Dim UsunPt As Double = ((pt2t.X - p1.X) * (p2.X - p1.X) + (pt2t.Y - p1.Y) * (p2.Y - p1.Y) + (pt2t.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        Dim PtonLine As New Vector(p1.X + UsunPt * (p2.X - p1.X), p1.Y + UsunPt * (p2.Y - p1.Y), p1.Z + UsunPt * (p2.Z - p1.Z))
        Dim Alpha As Double = (t1 - PtonLine).norm2
        Dim Vt As Vector = (PtonLine - t1).norm
        Origin = PtonLine + Vt * Alpha

        ' Origin already holds the reflected point, so the second point uses t1a, which was taken
        ' from the original origin.
        pt2t = t1a
        UsunPt = ((pt2t.X - p1.X) * (p2.X - p1.X) + (pt2t.Y - p1.Y) * (p2.Y - p1.Y) + (pt2t.Z - p1.Z) * (p2.Z - p1.Z)) / ((p2.X - p1.X) * (p2.X - p1.X) + (p2.Y - p1.Y) * (p2.Y - p1.Y) + (p2.Z - p1.Z) * (p2.Z - p1.Z))
        PtonLine = New Vector(p1.X + UsunPt * (p2.X - p1.X), p1.Y + UsunPt * (p2.Y - p1.Y), p1.Z + UsunPt * (p2.Z - p1.Z))
        Alpha = (t1a - PtonLine).norm2
        Vt = (PtonLine - t1a).norm
        Dim resultpt2 As Vector = PtonLine + Vt * Alpha
        Dim EP As Vector = New Vector(1, 0, 0)
        Dim BaseDiris As Vector = (resultpt2 - Me.Origin).norm
        Dim ActDir As Double = A.H.AcadeAngle(EP, BaseDiris)
        Scale.X *= -1
        If Scale.X < 0 Then
            Angle.Z = 180 - ActDir - 90 + Angle.Z
        Else
            Angle.Z = ActDir - 90 + Angle.Z
        End If
        If Angle.Z > 360 Then Angle.Z -= 360
        regen()
        BBoxupdate()
    End Sub

    ''' <summary>
    ''' Moves Origin away from p1 along its direction, with each component multiplied by the
    ''' matching sFactor component. The insert's own Scale is multiplied by sFactor.X alone. The box
    ''' is then rebuilt before the list.
    ''' </summary>
    Public Overrides Sub ScaleEnd(ByVal p1 As Vector, ByVal sFactor As Vector)
        Dim t1 As New Vector(Origin.X, Origin.Y, Origin.Z)
        Dim vektor As Vector
        vektor = (t1 - p1).norm
        Dim UsunPt As Vector = p1 + (t1 - p1).Lenght * New Vector(vektor.X * sFactor.X, vektor.Y * sFactor.Y, vektor.Z * sFactor.Z)
        Me.Origin = UsunPt
        Me.Scale = Me.Scale * sFactor.X
        BBoxupdate()
        regen()
    End Sub

    ''' <summary>
    ''' MemberwiseClone copies every field one for one, so reference-type members such as the
    ''' Attributes dictionary start out shared with the original; both objects are then passed to
    ''' A.H.copyentity.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)

        Obj = MemberwiseClone()
        A.H.copyentity(Me, Obj)
    End Sub

    Public Overrides Sub EkrandaCizim(ByVal PolyPoints() As PolylineVertex, ByVal newMousePt As Vector)
    End Sub

    ''' <summary>
    ''' With no line type, falls back to the first entry of LineTypesCollection and resets the layer
    ''' to CurrentLayer. When ID is zero (Nothing for an Integer) nothing is compiled. Otherwise the
    ''' old list under ID is deleted and recompiled from drawalt.
    ''' </summary>
    Public Overrides Sub regen()

        If Me.MyLineType Is Nothing Then
            Me.MyLineType = ActiveDoc1.LineTypesCollection(1)
            Me._Layer = ActiveDoc1.activePage.LayerCollection(CurrentLayer)
        End If
        If ID <> Nothing Then
            Gl.glDeleteLists(ID, 1)
            Gl.glNewList(ID, Gl.GL_COMPILE)
            ' No colour is compiled when the index is negative without true colour, or when it is
            ' 256. Otherwise the insert's colour opens the list and ColorDrawing is set, so
            ' drawalt leaves the children's colours alone. Example: index 1 compiles that colour;
            ' index 256 lets each child pick its own.
            If Me._Color.UseTrueColor <> True And Me._Color.Index < 0 Then
            ElseIf Me._Color.Index <> 256 Then
                ColorDrawing = True
                Gl.glColor3f(Me._Color.gl_r, Me._Color.gl_g, Me._Color.gl_b)
            End If
            drawalt()
            Gl.glEndList()
            ' Cleared after compiling so later drawing starts without the flag.
            ColorDrawing = False
        End If
    End Sub

    ''' <summary>
    ''' Pushes a matrix and applies translate, rotate about Z, then scale, so scaling happens in the
    ''' block's own frame. With ColorDrawing set it calls the block's list (blok1.ID); otherwise it
    ''' calls the insert's own list from regen.
    ''' </summary>
    Public Overrides Sub Draw()
        If ID = Nothing Then
            Gl.glTranslated(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
            If Me.Angle.Z <> 0 Then Gl.glRotated(Me.Angle.Z, 0, 0, 1)
            If fixscale <> 0 Then
                Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
            Else
                Gl.glScalef(Me.Scale.X, Me.Scale.Y, 1)
            End If
        End If
        Gl.glPushMatrix()
        Gl.glTranslated(Me.Origin.X, Me.Origin.Y, Me.Origin.Z)
        If Me.Angle.Z <> 0 Then Gl.glRotated(Me.Angle.Z, 0, 0, 1)
        If blok1.Fixscale Then
            Dim scale1 As Double = blok1.FixsHeight
            Gl.glScalef(scale1 / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, scale1 / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, 1)
        Else
            Gl.glScalef(Me.Scale.X, Me.Scale.Y, 1)
        End If
        drawnFlag = False
        If ColorDrawing Then
            Gl.glCallList(blok1.ID)
        Else
            ' When the index is not 256, the layer colour is set before the list runs, ahead of
            ' any colour the list sets itself.
            If _Color.Index <> 256 Then
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                Gl.glCallList(ID)
            Else
                Gl.glCallList(ID)
            End If
        End If
        Gl.glPopMatrix()
    End Sub

    ''' <summary>
    ''' Draws each child of blok1 into the current GL matrix. ColorDrawing is saved in c1 and
    ''' restored after each child so that one child's toggles do not carry to the next. Each child's
    ''' ID is zeroed before it is drawn.
    ''' </summary>
    Public Overrides Sub drawalt()
        Dim c1 As Boolean
        Dim c2 As Integer
        c2 = 0
        c1 = ColorDrawing
        For Each Bufferobj As IntPtr In blok1.Objects
            Dim HandleObj As Runtime.InteropServices.GCHandle
            HandleObj = Runtime.InteropServices.GCHandle.FromIntPtr(Bufferobj)
            Dim Obj As Entity
            Obj = HandleObj.Target()
            Obj.ID = 0
            c2 = 0
            ' Unless ColorDrawing is set, colours are chosen per child. Index 0 without true
            ' colour takes the insert's layer colour when the insert is 256, otherwise the
            ' insert's own colour. Index 256 takes the child's layer colour, and anything else
            ' takes the child's own colour.
            If ColorDrawing <> True Then
                If Obj._Color.Index = 0 And Not Obj._Color.UseTrueColor = True Then
                    If _Color.Index = 256 Then
                        Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                    ElseIf _Color.Index > 0 And _Color.UseTrueColor = False Then
                        Gl.glColor3f(Me.Color.gl_r, Me.Color.gl_g, Me.Color.gl_b)
                    ElseIf _Color.UseTrueColor = True Then
                        Gl.glColor3f(Me.Color.gl_r, Me.Color.gl_g, Me.Color.gl_b)
                    End If
                Else
                    If Obj._Color.Index = 256 Then
                        Gl.glColor3f(Obj._Layer.color.gl_r, Obj._Layer.color.gl_g, Obj._Layer.color.gl_b)
                    ElseIf Obj._Color.Index > 0 And Obj._Color.UseTrueColor = False Then
                        Gl.glColor3f(Obj.Color.gl_r, Obj.Color.gl_g, Obj.Color.gl_b)
                    ElseIf Obj._Color.UseTrueColor = True Then

                        Gl.glColor3f(Obj.Color.gl_r, Obj.Color.gl_g, Obj.Color.gl_b)
                    End If
                End If
                ' c2 records that this pass chose the colour; ColorDrawing is cleared so nested
                ' children choose their own.
                c2 = 1
                ColorDrawing = False
            End If


            Select Case Obj.Type
                Case Entity.EntTypes.Text
                    Dim TxtObj As TextObj
                    TxtObj = Obj
                    If TxtObj.AttributeName <> "Insert" Then
                        ' Attribute text is drawn only when the insert has Attributes; without
                        ' them such text is skipped.
                        If Attributes Is Nothing = False Then
                            Dim AttrObj As AttributeStructure = ActiveDoc1.GetAttribute(TxtObj.AttributeName)
                            For Each att As AttributeStructureShort In Attributes.Values
                                ' Name holds the tag compared here and DefaultValue the value. The
                                ' first match wins, and an Invisible definition ends the search.
                                ' Text with no match is not drawn.
                                If att.Name = TxtObj.AttributeName Then
                                    If AttrObj.Invisible = True Then
                                        Exit For
                                    End If
                                    TxtObj.textStr = att.DefaultValue
                                    ' drawalt runs inside the insert's glScalef, so the text scale
                                    ' is set to 1/Scale to cancel it, and the font size is
                                    ' multiplied by |Scale.X| instead. With Scale 2, the text
                                    ' scale is 0.5 and a height of 3 becomes a font size of 6.
                                    TxtObj.FontSize = AttrObj.TextHeight * Math.Abs(Scale.X)
                                    TxtObj.Angle.X = 0
                                    TxtObj.Angle.Y = 0
                                    TxtObj.Angle.Z = AttrObj.TextRotation
                                    TxtObj.Origin = att.InsertPt
                                    TxtObj.Scale = New Vector(1 / Scale.X, 1 / Scale.Y, 1)
                                    TxtObj.BBoxupdate()
                                    ' Justification shifts the origin by fractions of the measured
                                    ' box, divided by the absolute scale. Example: width 10 with
                                    ' |Scale.X| 2 moves the text left by 2.5 for case 2 and by 5
                                    ' for case 3; cases 4 to 9 also move it down by half or all of
                                    ' the height.
                                    Select Case Val(AttrObj.TextJustification)
                                        Case 2
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / 2 / Math.Abs(Scale.X), 0, 0)
                                        Case 3
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / Math.Abs(Scale.X), 0, 0)
                                        Case 4
                                            TxtObj.Origin -= New Vector(0, TxtObj.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 5
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / 2 / Math.Abs(Scale.X), TxtObj.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 6
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / Math.Abs(Scale.X), TxtObj.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 7
                                            TxtObj.Origin -= New Vector(0, TxtObj.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                        Case 8
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / 2 / Math.Abs(Scale.X), TxtObj.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                        Case 9
                                            TxtObj.Origin -= New Vector(TxtObj.BOundingBox.Width / Math.Abs(Scale.X), TxtObj.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                    End Select
                                    ' With a mirrored insert the text angles are changed to
                                    ' counter the negative X scale that is still in effect.
                                    If Scale.X < 0 Then
                                        TxtObj.Angle.Z += -180
                                        TxtObj.Angle.Y = 180
                                        TxtObj.Angle.X = -180
                                    End If

                                    Gl.glPushMatrix()
                                    TxtObj.drawalt()
                                    Gl.glPopMatrix()
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' Text whose AttributeName is "Insert" is plain block text and is drawn
                        ' through its own Move with zero offset.
                        Dim TxtObj2 As TextObj
                        TxtObj2 = Obj
                        Gl.glPushMatrix()
                        TxtObj2.Move(0, 0, 0)
                        Gl.glPopMatrix()
                    End If

                ' A nested insert applies its own translate (X and Y only), rotate and scale, then
                ' recurses into its drawalt. Its ID is 1 during that call and reset to 0
                ' afterwards.
                Case Entity.EntTypes.blkInsert
                    Dim insertobject As BlockInsert
                    insertobject = Obj
                    insertobject.ID = 1
                    Gl.glPushMatrix()
                    Gl.glTranslated(insertobject.Origin.X, insertobject.Origin.Y, 0)
                    If insertobject.Angle.Z <> 0 Then Gl.glRotated(insertobject.Angle.Z, 0, 0, 1)
                    Gl.glScalef(insertobject.Scale.X, insertobject.Scale.Y, 1)
                    insertobject.drawalt()
                    Gl.glPopMatrix()
                    insertobject.ID = 0
                ' A hatch is drawn through Draw rather than drawalt.
                Case Entity.EntTypes.Hatch
                    If c2 = 1 Then ColorDrawing = False
                    Gl.glPushMatrix()
                    Obj.Draw()
                    Gl.glPopMatrix()
                    If c2 = 1 Then ColorDrawing = True
                ' An image is drawn as a polygon with texture coordinates scaled by ImageScaleX
                ' and ImageScaley. The texture is bound only when the image is mapped and
                ' ColorDrawing is false. Without an ImageName nothing is drawn, but alpha testing
                ' is still switched on and off.
                Case Entity.EntTypes.image
                    Dim MyImage As Images
                    MyImage = Obj
                    Gl.glPushMatrix()
                    Gl.glTranslated(MyImage._origin.X, MyImage._origin.Y, 0)
                    Gl.glRotated(MyImage._Rotation, 0, 0, 1)
                    Dim Texture1 As InstalledImageStructure
                    Gl.glEnable(Gl.GL_ALPHA_TEST)
                    If MyImage._ImageName Is Nothing = False Then
                        Texture1 = InstalledImages(MyImage._ImageName)
                        If c2 = 1 Then
                            ColorDrawing = False
                            Texture1.MapImage = True
                        End If
                        If Texture1.MapImage = True And ColorDrawing = False Then
                            Gl.glColor3f(1.0F, 1.0F, 1.0F)
                            Gl.glEnable(Gl.GL_TEXTURE_2D)
                            Gl.glBindTexture(Gl.GL_TEXTURE_2D, Texture1.ID)
                        End If
                        If c2 = 1 Then
                            ColorDrawing = True
                            Texture1.MapImage = False
                        End If
                        Gl.glBegin(Gl.GL_POLYGON)
                        For j As Integer = 0 To MyImage.Points.Count - 1
                            Gl.glTexCoord2f(MyImage.TextCoordinate(j).X * MyImage.ImageScaleX, MyImage.TextCoordinate(j).Y * MyImage.ImageScaley)
                            Gl.glVertex3f(MyImage.Points(j).X, MyImage.Points(j).Y, 0)
                        Next
                        Gl.glEnd()
                        Gl.glDisable(Gl.GL_TEXTURE_2D)
                    End If
                    Gl.glDisable(Gl.GL_ALPHA_TEST)
                    Gl.glPopMatrix()
                Case Else
                    If c2 = 1 Then ColorDrawing = False
                    Gl.glPushMatrix()
                    Obj.drawalt()
                    Gl.glPopMatrix()
                    If c2 = 1 Then ColorDrawing = True
            End Select
            ColorDrawing = c1
        Next
        ' After the loop the flag is cleared when the last child's pass chose the colour.
        If c2 = 1 Then ColorDrawing = False

    End Sub

    ''' <summary>
    ''' GDI+ has Y pointing down, so the translated Y and the angle are negated, and the pan is
    ''' subtracted after scaling by scale1. Example: Origin (10,5), scale1 (2,2), Panpt (4,0)
    ''' translate by (16,-10). The geometry goes through printinsertalt, then the attribute texts
    ''' are printed here.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector)
        Gr.ResetTransform()
        Dim x As Single = CSng(Me.Origin.X * scale1.X - Panpt.X)
        Dim y As Single = CSng(Me.Origin.Y * scale1.Y - Panpt.Y)
        Gr.TranslateTransform(x, -y)
        Gr.RotateTransform(-Angle.Z)
        printinsertalt(Gr, pen1, Panpt, scale1, Me)
        For Each Bufferobj As IntPtr In blok1.Objects
            Dim HandleObj As Runtime.InteropServices.GCHandle
            HandleObj = Runtime.InteropServices.GCHandle.FromIntPtr(Bufferobj)
            Dim Obj As Entity
            Obj = HandleObj.Target()
            If Obj.Type = EntTypes.Text Then
                Dim TxtObj As TextObj
                TxtObj = Obj
                If TxtObj.AttributeName <> "Insert" Then
                    Dim AttrObj As AttributeStructure = ActiveDoc1.GetAttribute(TxtObj.AttributeName)
                    If Attributes Is Nothing = False Then
                        For Each att As AttributeStructureShort In Attributes.Values
                            If att.Name = TxtObj.AttributeName Then
                                ' The value is written into the block's own child text object, so
                                ' it stays there after printing.
                                TxtObj.textStr = att.DefaultValue
                                TxtObj.Height = AttrObj.TextHeight
                                Exit For
                            End If
                        Next
                    End If
                    Dim scale2 As Vector
                    ' scale2 is fixscale over the viewport's ScaleFactor.X on every axis, or the
                    ' insert's Scale.
                    If Me.fixscale <> 0 Then
                        Dim s1 As Double = Me.fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X
                        scale2 = New Vector(s1, s1, s1)
                    Else
                        scale2 = Scale
                    End If
                    Dim font1 As Font
                    ' The font size follows the combined Y scale. The position adds Height to
                    ' Origin.Y, which puts DrawString's top-left anchor at the text's top edge.
                    Dim newsize As Single = TxtObj.FontSize * Math.Abs(scale1.Y * scale2.Y) * 3.87
                    Dim X1 As Double = TxtObj.Origin.X * scale1.X * scale2.X
                    Dim y1 As Double = (TxtObj.Origin.Y + TxtObj.Height) * scale1.Y * scale2.Y
                    Gr.TranslateTransform(CSng(X1), CSng(-y1))
                    font1 = New Font(TxtObj.TextStyle.FontName, newsize, FontStyle.Regular)
                    Gr.DrawString(TxtObj.textStr, font1, Brushes.Black, 0, 0)
                    font1.Dispose()
                    ' The translation is undone so the next attribute starts from the insert's
                    ' frame again.
                    Gr.TranslateTransform(CSng(-X1), CSng(y1))
                End If
            End If
        Next
        Gr.ResetTransform()
    End Sub
    ''' <summary>
    ''' The frame comes from this object's Origin and Angle, while the children and scale come from
    ''' insert1. Print passes Me, and the deeper-insert branch passes the composed clone, which also
    ''' calls the method on itself. The transform is reset and rebuilt for every child, so each
    ''' child starts from the insert's frame whatever the previous child left.
    ''' </summary>
    Public Sub printinsertalt(ByVal Gr As Graphics, ByVal pen1 As Pen, ByVal Panpt As Vector, ByVal scale1 As Vector, ByVal insert1 As BlockInsert)
        Dim scale2 As Vector
        If insert1.fixscale <> 0 Then
            Dim s1 As Double = insert1.fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X
            scale2 = New Vector(s1, s1, s1)
        Else
            scale2 = insert1.Scale
        End If
        For Each Bufferobj As IntPtr In insert1.blok1.Objects
            Dim HandleObj As Runtime.InteropServices.GCHandle
            HandleObj = Runtime.InteropServices.GCHandle.FromIntPtr(Bufferobj)
            Dim Obj As Entity
            Obj = HandleObj.Target()
            Gr.ResetTransform()
            Dim x As Double = Origin.X * scale1.X - Panpt.X
            Dim y As Double = Origin.Y * scale1.Y - Panpt.Y
            Gr.TranslateTransform(CSng(x), CSng(-y))
            Gr.RotateTransform(-Angle.Z)
            If Obj.Type <> EntTypes.blkInsert Then
                Dim color1 As Drawing.Color
                ' With getwhiteasblack, everything prints black. Otherwise the same colour rules
                ' as drawalt apply, and pure white is turned to black so white lines are not
                ' printed white.
                If ActiveDoc1.getwhiteasblack Then
                    color1 = Drawing.Color.Black
                Else
                    Select Case Obj._Color.Index
                        Case 0
                            If _Color.Index = 256 Then

                                color1 = Drawing.Color.FromArgb(_Layer.color.R, _Layer.color.G, _Layer.color.B)
                            Else
                                color1 = Drawing.Color.FromArgb(_Color.R, _Color.G, _Color.B)
                            End If
                        Case 256
                            color1 = Drawing.Color.FromArgb(Obj._Layer.color.R, Obj._Layer.color.G, Obj._Layer.color.B)
                        Case Else
                            color1 = Drawing.Color.FromArgb(Obj._Color.R, Obj._Color.G, Obj._Color.B)
                    End Select
                    If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
                End If

                Dim pen2 As New Pen(color1, pen1.Width)
                ' Attribute text is left to Print; only plain "Insert" text is printed here.
                If Obj.Type <> EntTypes.Text Then
                    Obj.Print(Gr, pen2, New Vector(0, 0, 0), New Vector(scale1.X * scale2.X, scale1.Y * scale2.Y, 1 * scale2.Z))
                Else
                    If CType(Obj, TextObj).AttributeName = "Insert" Then
                        Obj.Print(Gr, pen2, New Vector(0, 0, 0), New Vector(scale1.X * scale2.X, scale1.Y * scale2.Y, 1 * scale2.Z))
                    End If
                End If
                pen2.Dispose()
            Else
                ' For an insert one level down, each child is cloned and carried through that
                ' insert's rotate, scale and move. The clone is printed with scale1 times scale2
                ' and then dropped, so the End calls act on the clones rather than the block's
                ' children.
                Dim insertobject1 As BlockInsert = Obj
                For Each Bufferobj2 As IntPtr In insertobject1.blok1.Objects
                    HandleObj = Runtime.InteropServices.GCHandle.FromIntPtr(Bufferobj2)
                    Dim Obj9 As Entity
                    Obj9 = HandleObj.Target()
                    If Obj9.Type <> EntTypes.blkInsert Then
                        Dim C1 As Entity = Nothing
                        Obj9.Clone(C1)
                        C1.RotateEnd(New Vector(0, 0, 0), New Vector(0, 0, 1), insertobject1.Angle.Z * Math.PI / 180)
                        C1.ScaleEnd(New Vector(0, 0, 0), insertobject1.Scale)
                        C1.MoveEnd(insertobject1.Origin.X, insertobject1.Origin.Y, insertobject1.Origin.Z)
                        Dim color1 As Drawing.Color
                        If ActiveDoc1.getwhiteasblack Then
                            color1 = Drawing.Color.Black
                        Else
                            Select Case C1._Color.Index
                                ' Here both Byblock and Bylayer take the clone's layer colour.
                                Case CizgiRengi.Byblock, CizgiRengi.Bylayer
                                    color1 = Drawing.Color.FromArgb(C1._Layer.color.R, C1._Layer.color.G, C1._Layer.color.B)
                                Case Else
                                    color1 = Drawing.Color.FromArgb(C1._Color.R, C1._Color.G, C1._Color.B)
                            End Select
                            If color1.R = 255 And color1.G = 255 And color1.B = 255 Then color1 = Drawing.Color.Black
                        End If

                        Dim pen3 As New Pen(color1, pen1.Width)
                        C1.Print(Gr, pen3, New Vector(0, 0, 0), New Vector(scale1.X * scale2.X, scale1.Y * scale2.Y, 1 * scale2.Z))
                        pen3.Dispose()
                        C1 = Nothing
                    Else
                        ' An insert a level deeper is cloned and carried through insertobject1's
                        ' transform, then this insert's, as drawalt composes them on screen; the
                        ' clone then prints its own block from that composed place.
                        Dim C2 As Entity = Nothing
                        Obj9.Clone(C2)
                        C2.RotateEnd(New Vector(0, 0, 0), New Vector(0, 0, 1), insertobject1.Angle.Z * Math.PI / 180)
                        C2.ScaleEnd(New Vector(0, 0, 0), insertobject1.Scale)
                        C2.MoveEnd(insertobject1.Origin.X, insertobject1.Origin.Y, insertobject1.Origin.Z)
                        C2.RotateEnd(New Vector(0, 0, 0), New Vector(0, 0, 1), Angle.Z * Math.PI / 180)
                        C2.ScaleEnd(New Vector(0, 0, 0), scale2)
                        C2.MoveEnd(Origin.X, Origin.Y, Origin.Z)
                        Dim insertobject2 As BlockInsert
                        insertobject2 = C2
                        insertobject2.printinsertalt(Gr, pen1, Panpt, scale1, insertobject2)
                    End If
                Next
            End If
        Next
    End Sub
    Public Overrides Sub LineWeightUpdate()
        A.H.upddateLineWeight(Me, _Layer, _LineWeight)


    End Sub
    ''' <summary>
    ''' The order is colour index, layer, line type, line type scale and line weight. SetProperties
    ''' reads the same positions, so the two orders must stay in step.
    ''' </summary>
    Public Overrides Sub GetProperties(ByRef Prop As ArrayList)
        Dim myArray As New ArrayList
        myArray.Add(_Color.Index)
        myArray.Add(Layer)
        myArray.Add(MyLineType)
        myArray.Add(LinetypeScale)
        myArray.Add(_LineWeight)
        Prop = myArray
    End Sub

    Public Overrides Sub SetProperties(ByVal Prop As ArrayList)
        ' An entry whose ToString equals Karisik leaves that property unchanged. Nothing is
        ' rebuilt here.
        If Prop(0).ToString <> Karisik Then _Color.Index = Prop(0)
        If Prop(1).ToString <> Karisik Then Layer = Prop(1)
        If Prop(2).ToString <> Karisik Then MyLineType = Prop(2)
        If Prop(3).ToString <> Karisik Then LinetypeScale = Prop(3)
        If Prop(4).ToString <> Karisik Then _LineWeight = Prop(4)

    End Sub
    ''' <summary>
    ''' The getter reads blok1.Name, not BlockName. The setter resolves the block again, then
    ''' rebuilds the box before the list.
    ''' </summary>
    <DisplayName("Block Name")> _
<TypeConverter(GetType(UITypeEditor_BlockList))> _
    <Category("Block")> _
    <DefaultValue("")> _
    <[ReadOnly](False)> Public Property Style() As String

        Get

            Return blok1.Name
        End Get
        Set(ByVal value As String)
            blok1 = ActiveDoc1.GetBlock(value)
            BlockName = value
            BBoxupdate()


            Me.regen()
        End Set
    End Property
    <DisplayName("Insert X")> _
    <Category("Reference Point")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property origx() As Double
        Get
            ' The getters round to 4 decimals for display (1.234567 shows as 1.2346), but the
            ' setters store the full value.
            Return Math.Round(Origin.X, 4)
        End Get
        Set(ByVal value As Double)
            Origin.X = value
            MoveEnd(0, 0, 0)
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Insert Y")> _
    <Category("Reference Point")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property origY() As Double

        Get
            Return Math.Round(Origin.Y, 4)
        End Get
        Set(ByVal value As Double)
            Origin.Y = value
            MoveEnd(0, 0, 0)
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Insert Z")> _
    <Category("Reference Point")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property origZ() As Double
        Get
            Return Math.Round(Origin.Z, 4)
        End Get
        Set(ByVal value As Double)
            ' BBoxupdate uses only X and Y, so changing Z leaves the box as it was, and no regen
            ' follows.
            Origin.Z = value
            BBoxupdate()
        End Set
    End Property
    <DisplayName("Scale X")> _
    <Category("Scale")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property Scalex() As Double
        Get
            Return Math.Round(Scale.X, 4)
        End Get
        Set(ByVal value As Double)
            Scale.X = value
            BBoxupdate()
            regen()
        End Set
    End Property
    <DisplayName("Scale Y")> _
    <Category("Scale")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property ScaleY() As Double

        Get
            Return Math.Round(Scale.Y, 4)
        End Get
        Set(ByVal value As Double)

            Scale.Y = value
            BBoxupdate()
            regen()

        End Set
    End Property
    <DisplayName("Scale Z")> _
    <Category("Scale")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property ScaleZ() As Double

        Get
            Return Math.Round(Scale.Z, 4)
        End Get
        Set(ByVal value As Double)

            ' Draw's main path scales Z by 1, so Scale.Z matters only in the Rotate and Mirror
            ' previews and in printing.
            Scale.Z = value
            BBoxupdate()

        End Set
    End Property
    <DisplayName("Angle")> _
    <Category("Rotation angle")> _
    <DefaultValue("1.0")> _
    <[ReadOnly](False)> Public Property RotAngg() As Double

        Get
            Return Math.Round(Angle.Z, 4)
        End Get
        Set(ByVal value As Double)

            ' The value is in degrees, like everywhere Angle.Z is used.
            Angle.Z = value
            BBoxupdate()
            regen()
        End Set
    End Property

    <TypeConverter(GetType(ExpandableObjectConverter)) _
    , Editor(GetType(CustomPropertyDescriptor), GetType(CustomProperty))> _
  Public Property Attribute() As CustomClass
        Get
            ' Returns customAttributes only while the Attributes dictionary exists; otherwise it
            ' returns Nothing, even when a value was set.
            If Attributes Is Nothing = False Then
                Return customAttributes
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As CustomClass)
            customAttributes = value
        End Set
    End Property
End Class
