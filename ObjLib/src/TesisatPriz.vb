' Defines a block-insert entity that carries a power value chosen by its subtype and a flag that
' changes how it is drawn. The constructor looks up its block by name in the active document and
' registers the entity. BBoxupdate measures the block's child entities to build a scaled box,
' replaces it with the box around the four real corner points, and sets the single grip at the
' origin. Draw renders a display list inside a pushed transform. drawalt walks the block's
' children through their GCHandles, lays out attribute text against the insert's scale and
' recurses into nested inserts.
Imports System.ComponentModel
Imports Tao.OpenGl

Public Class TesisatPriz
    Inherits BlockInsert

    ''' <summary>
    ''' Backing field for Power. It stays 0 for subtype 3 and for any subtype above 12, because the
    ''' constructor's Select assigns nothing in those cases.
    ''' </summary>
    Public _power As Double
    Public _enerjili As Boolean
    ''' <summary>
    ''' Each item holds a GCHandle value that converts to Long; semby turns these back into entities
    ''' to list their IDs.
    ''' </summary>
    Public SembolYolu As ArrayList

    ''' <summary>
    ''' The parameterless form only creates the list; type, block and registry entry stay unset.
    ''' </summary>
    Sub New()
        SembolYolu = New ArrayList
    End Sub

    ''' <summary>
    ''' All fields are set before the block lookup and registration, so the registry receives a
    ''' fully initialized entity. blok1 is taken from the active document's block table, keyed by
    ''' BlockName.
    ''' </summary>
    Sub New(ByVal Origin1 As Vector, ByVal Tp As Integer, ByVal BlockName1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        SembolYolu = New ArrayList
        Type = ObjectType.TESISAT_PRIZ
        TypeAlt = Tp
        Me.ID = ID
        _Layer = LayerName
        _Color = colors
        MyLineType = CizgiTip
        _LineTypeScale = 1
        _LineWeight = lineweight1
        Origin = Origin1
        Scale = New Vector(1, 1, 1)
        BlockName = BlockName1
        blok1 = ActiveDoc1.GetBlock.Item(BlockName)
        ' Power in watts per subtype; for example, subtype 7 gives 2000 and subtypes 9 and 10 give
        ' 2500.
        Select Case TypeAlt
            Case 0 : _power = 300
            Case 1 : _power = 300
            Case 2 : _power = 300
            Case 3
            Case 4 : _power = 600
            Case 5 : _power = 600
            Case 6 : _power = 600
            Case 7 : _power = 2000
            Case 8 : _power = 600
            Case 9 : _power = 2500
            Case 10 : _power = 2500
            Case 11 : _power = 300
            Case 12 : _power = 1200
        End Select
        ' Only one grip is kept; BBoxupdate places it at Origin.
        ReDim GripPoints(0)
        EntityRegistry.Register(Me)
    End Sub

    ''' <summary>
    ''' Works in two passes. First, the block-local extent of all child boxes is scaled and placed
    ''' at Origin. Then GetRealBoundingBox fills the four real corners, and the final box is their
    ''' axis-aligned extent.
    ''' </summary>
    Overrides Sub BBoxupdate()
        Dim Mt As New Vector
        Dim Mn As New Vector

        Dim BWidth As Double, BHeight As Double
        Mn.X = 100000000000.0#
        Mn.Y = 100000000000.0#
        Mt.X = -100000000000.0#
        Mt.Y = -100000000000.0#
        ' Each child's box contributes both its lower-left and its upper-right corner. Example:
        ' child boxes (0,0,w2,h1) and (3,-1,w1,h1) give Mn (0,-1) and Mt (4,1).
        For Each p As IntPtr In blok1.Objects
            Dim h As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(p)
            Dim varEnt As Entity = h.Target
            Dim p1 = New Vector(varEnt.BOundingBox.X, varEnt.BOundingBox.Y, 0)
            Dim w1 = varEnt.BOundingBox.Width
            Dim h1 = varEnt.BOundingBox.Height
            With p1
                If .X < Mn.X Then Mn.X = .X
                If .Y < Mn.Y Then Mn.Y = .Y
                If .X > Mt.X Then Mt.X = .X
                If .Y > Mt.Y Then Mt.Y = .Y
                If .X + w1 < Mn.X Then Mn.X = .X + w1
                If .Y + h1 < Mn.Y Then Mn.Y = .Y + h1
                If .X + w1 > Mt.X Then Mt.X = .X + w1
                If .Y + h1 > Mt.Y Then Mt.Y = .Y + h1
            End With

        Next
        ' With that extent and Scale (2,1), the box is 8 by 2; Origin (10,5) then places it at
        ' (10,4).
        BWidth = Math.Abs(Mn.X - Mt.X) * Math.Abs(Scale.X)
        BHeight = Math.Abs(Mn.Y - Mt.Y) * Math.Abs(Scale.Y)

        ' Near-zero sizes are raised to 0.01, so the box never collapses to a line or a point.
        If BWidth < 0.001 Then BWidth = 0.01
        If BHeight < 0.001 Then BHeight = 0.01
        BOundingBox.X = Mn.X * Scale.X + Origin.X
        BOundingBox.Y = Mn.Y * Scale.Y + Origin.Y
        BOundingBox.Width = BWidth
        BOundingBox.Height = BHeight
        ' A negative scale mirrors the block, so the scaled minimum is really the right or top
        ' edge. With Scale.X = -2, X becomes 0*-2+10-8 = 2.
        If Scale.X < 0 Then BOundingBox.X -= BWidth
        If Scale.Y < 0 Then BOundingBox.Y -= BHeight

        ' The first box is overwritten from here on; only the extent of the four real points is
        ' kept.
        GetRealBoundingBox(Me.RealBoundingPts(0), RealBoundingPts(1), RealBoundingPts(2), RealBoundingPts(3))
        Mn.X = 100000000000.0#
        Mn.Y = 100000000000.0#
        Mt.X = -100000000000.0#
        Mt.Y = -100000000000.0#
        For i As Integer = 0 To 3
            If RealBoundingPts(i).X < Mn.X Then Mn.X = RealBoundingPts(i).X
            If RealBoundingPts(i).Y < Mn.Y Then Mn.Y = RealBoundingPts(i).Y
            If RealBoundingPts(i).X > Mt.X Then Mt.X = RealBoundingPts(i).X
            If RealBoundingPts(i).Y > Mt.Y Then Mt.Y = RealBoundingPts(i).Y
        Next
        BWidth = Math.Abs(Mn.X - Mt.X)
        BHeight = Math.Abs(Mn.Y - Mt.Y)
        If BWidth < 0.001 Then BWidth = 0.01
        If BHeight < 0.001 Then BHeight = 0.01
        Me.BOundingBox.X = Mn.X
        BOundingBox.Y = Mn.Y
        BOundingBox.Width = BWidth
        BOundingBox.Height = BHeight
        ReDim GripPoints(0)
        GripPoints(0) = Origin
    End Sub
    Public Overrides Sub Draw()
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
        Gl.glScalef(CType(Scale.X, Single), CType(Scale.Y, Single), 1)

        ' When ID is 0, the transform is applied a second time. A non-zero fixscale replaces Scale
        ' with fixscale divided by the active viewport's X scale factor, on all three axes.
        If ID = 0 Then
            Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
            If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
            If fixscale <> 0 Then
                Gl.glScalef(fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
            Else
                Gl.glScalef(CType(Scale.X, Single), CType(Scale.Y, Single), 1)
            End If
        End If
        ' Outside color drawing, the line width is reset to 1; when Enerjili is false, the entity
        ' is drawn at width 3 in white instead.
        If Not ColorDrawing Then
            Gl.glLineWidth(1)
            If Not Enerjili Then
                Gl.glLineWidth(3)
                Gl.glColor3f(1, 1, 1)
            End If
        End If

        ' Color drawing uses the block's display list. Otherwise the entity's own list is used:
        ' index 256 (by layer) keeps the color already set, and any other index sets the layer
        ' color first.
        If ColorDrawing Then
            Gl.glCallList(blok1.ID)
        Else
            If _Color.Index = 256 Then
                Gl.glCallList(Me.ID)
            Else
                Gl.glColor3f(_Layer.color.gl_r, _Layer.color.gl_g, _Layer.color.gl_b)
                Gl.glCallList(Me.ID)
            End If
        End If
        Gl.glPopMatrix()
    End Sub

    Overrides Sub drawalt()
        For Each p As IntPtr In blok1.Objects
            Dim h As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(p)
            Dim varEnt As Entity = h.Target
            ' Children are reset to ID 0 before drawing; nested inserts get ID 1 only while their
            ' own drawalt runs.
            varEnt.ID = 0
            ' Outside color drawing, each child takes its layer color when its index is 256, and
            ' its own color otherwise.
            If Not ColorDrawing Then
                If varEnt._Color.Index = 256 Then
                    Gl.glColor3f(varEnt._Layer.color.gl_r, varEnt._Layer.color.gl_g, varEnt._Layer.color.gl_b)
                Else
                    Gl.glColor3f(varEnt._Color.gl_r, varEnt._Color.gl_g, varEnt._Color.gl_b)
                End If
            End If

            Select Case varEnt.Type
                Case ObjectType.TEXT_
                    Dim vartext As TextObj = varEnt
                    ' Attribute text is drawn only when Attributes exists; when it is Nothing,
                    ' Exit Select skips this child.
                    If vartext.AttributeName <> ATT_NONE Then
                        If Attributes Is Nothing Then
                            Exit Select
                        Else
                            Dim att As AttributeStructure = ActiveDoc1.GetAtt.Item(vartext.AttributeName)
                            ' The first matching value whose definition is not invisible supplies
                            ' the text, and Exit For stops the search there.
                            For Each a As AttributeStructureShort In Attributes.Values
                                If a.Name = vartext.AttributeName AndAlso Not att.Invisible Then
                                    vartext.textStr = a.DefaultValue
                                    ' Text height follows the insert's X scale. The inverse Scale
                                    ' set below cancels the insert's scaling of the text geometry.
                                    vartext.FontSize = att.TextHeight * Math.Abs(Scale.X)
                                    vartext.Angle.X = 0
                                    vartext.Angle.Y = 0
                                    vartext.Angle.Z = att.TextRotation
                                    vartext.Origin = a.InsertPt
                                    vartext.Scale = New Vector(1 / Scale.X, 1 / Scale.Y, 1)
                                    ' BBoxupdate measures the text so that justification can shift
                                    ' it by its width and height.
                                    vartext.BBoxupdate()
                                    ' Codes 2, 5 and 8 center horizontally, and 3, 6 and 9
                                    ' right-align. Codes 4 to 6 shift down by half the height, and
                                    ' 7 to 9 by the full height; other codes leave the origin
                                    ' alone. The box is in scaled units, so dividing by the scale
                                    ' converts back: a width of 10 with Scale.X 2 and code 3 moves
                                    ' the origin 5 units left.
                                    Select Case Val(att.TextJustification)
                                        Case 2 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / 2 / Math.Abs(Scale.X), 0, 0)
                                        Case 3 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / Math.Abs(Scale.X), 0, 0)
                                        Case 4 : vartext.Origin -= New Vector(0, vartext.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 5 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / 2 / Math.Abs(Scale.X), vartext.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 6 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / Math.Abs(Scale.X), vartext.BOundingBox.Height / 2 / Math.Abs(Scale.Y), 0)
                                        Case 7 : vartext.Origin -= New Vector(0, vartext.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                        Case 8 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / 2 / Math.Abs(Scale.X), vartext.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                        Case 9 : vartext.Origin -= New Vector(vartext.BOundingBox.Width / Math.Abs(Scale.X), vartext.BOundingBox.Height / Math.Abs(Scale.Y), 0)
                                    End Select
                                    ' Under a mirrored X scale, the text angles are flipped to
                                    ' counter the reflection.
                                    If Scale.X < 0 Then
                                        vartext.Angle.Z += -180
                                        vartext.Angle.Y = 180
                                        vartext.Angle.X = -180
                                    End If
                                    Gl.glPushMatrix()
                                    vartext.drawalt()
                                    Gl.glPopMatrix()
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' Plain text is drawn through Move(0,0,0) inside its own matrix.
                        Dim vartext1 As TextObj = varEnt
                        Gl.glPushMatrix()
                        vartext1.Move(0, 0, 0)
                        Gl.glPopMatrix()
                    End If
                Case ObjectType.MTEXT
                    Gl.glPushMatrix()
                    varEnt.Move(0, 0, 0)
                    Gl.glPopMatrix()
                ' Nested inserts apply their own origin, rotation and scale on top of this
                ' insert's transform, then recurse.
                Case ObjectType.BLOCK_INSERT
                    Dim varblok As BlockInsert = varEnt
                    varblok.ID = 1
                    Gl.glPushMatrix()
                    Gl.glTranslated(varblok.Origin.X, varblok.Origin.Y, 0.0#)
                    If varblok.Angle.Z <> 0 Then Gl.glRotated(varblok.Angle.Z, 0, 0, 1)
                    Gl.glScalef(CType(varblok.Scale.X, Single), CType(varblok.Scale.Y, Single), 1)

                    varblok.drawalt()
                    Gl.glPopMatrix()
                    varblok.ID = 0
                ' Ellipses draw nothing here.
                Case ObjectType.ELLIPSE
                ' Images draw as a textured polygon at their own origin and rotation, with alpha
                ' testing on.
                Case ObjectType.GoruntuDosyasi
                    Dim objImg As Images = varEnt
                    Gl.glPushMatrix()
                    Gl.glTranslated(objImg._origin.X, objImg._origin.Y, 0.0#)
                    Gl.glRotated(objImg._Rotation, 0.0#, 0.0#, 1.0#)
                    Gl.glEnable(Gl.GL_ALPHA_TEST)
                    If objImg._ImageName IsNot Nothing Then
                        Dim logo1 = CType(InstalledImages.Item(objImg._ImageName), InstalledImageStructure)
                        ' Map images get white with mapcoloralpha as alpha, unless color drawing
                        ' is on.
                        If logo1.MapImage And Not ColorDrawing Then Gl.glColor4f(1, 1, 1, mapcoloralpha)
                        Gl.glEnable(Gl.GL_TEXTURE_2D)
                        Gl.glBindTexture(Gl.GL_TEXTURE_2D, logo1.ID)
                        Gl.glBegin(Gl.GL_POLYGON)
                        ' Each polygon vertex is paired with its texture coordinate, scaled by the
                        ' image's X and Y scale.
                        For i As Integer = 0 To objImg.Points.Count - 1
                            Gl.glTexCoord2f(objImg.TextCoordinate(i).X * objImg.ImageScaleX, objImg.TextCoordinate(i).Y * objImg.ImageScaley)
                            Gl.glVertex3f(objImg.Points(i).X, objImg.Points(i).Y, 0)
                        Next
                        Gl.glEnd()
                        Gl.glDisable(Gl.GL_TEXTURE_2D)
                    End If
                    Gl.glDisable(Gl.GL_ALPHA_TEST)
                    Gl.glPopMatrix()
                Case Else
                    Gl.glPushMatrix()
                    varEnt.drawalt()
                    Gl.glPopMatrix()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Subtypes 0 to 2 map to their own constants; every other subtype falls back to the same
    ''' constant as subtype 1.
    ''' </summary>
    Function getSymbolName() As String
        Select Case TypeAlt
            Case 0 : getSymbolName = ARMATUR_PRIZ_064
            Case 1 : getSymbolName = ARMATUR_PRIZ_034
            Case 2 : getSymbolName = ARMATUR_PRIZ_044
            Case Else : getSymbolName = ARMATUR_PRIZ_034
        End Select
    End Function
    ''' <summary>
    ''' MemberwiseClone is shallow, so GripPoints is reallocated and copied element by element to
    ''' keep the grips separate. SembolYolu, blok1 and other reference fields stay shared with the
    ''' source.
    ''' </summary>
    Overrides Sub Clone(ByRef Obj As Entity)
        Obj = MemberwiseClone()
        ReDim Obj.GripPoints(GripPoints.Count - 1)
        For i = 0 To GripPoints.Count - 1
            Obj.GripPoints(i) = GripPoints(i)
        Next

    End Sub


    ''' <summary>
    ''' Editable in the property grid, unlike Enerjili and semby, which are shown read-only.
    ''' </summary>
    <DisplayName("Power (W)"), Category("Other"), DefaultValue(""), [ReadOnly](False)>
    Public Property Power As Double
        Get
            Return _power
        End Get
        Set(ByVal value As Double)
            _power = value
        End Set
    End Property
    <DisplayName("Enerjili"), Category("Other"), DefaultValue(""), [ReadOnly](True)>
    Public Property Enerjili As Boolean
        Get
            Return _enerjili
        End Get
        Set(ByVal value As Boolean)
            _enerjili = value
        End Set
    End Property


    ''' <summary>
    ''' The getter builds ATT_NONE followed by a tab and the ID of each entity referenced in
    ''' SembolYolu; the setter discards any value.
    ''' </summary>
    <DisplayName("Sembol Yolu"), Category("Other"), DefaultValue(""), [ReadOnly](True)>
    Public Property semby As String
        Get
            semby = ATT_NONE
            For i As Integer = 0 To SembolYolu.Count - 1
                Dim h As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(New IntPtr(CLng(SembolYolu.Item(i))))
                Dim varBlock As Entity = h.Target
                semby = semby & ControlChars.Tab & varBlock.ID
            Next
        End Get
        Set(ByVal value As String)

        End Set
    End Property
End Class
