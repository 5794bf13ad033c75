' Draws a block insert whose block geometry and attribute texts are joined by a row of short
' parallel line stubs beside the symbol and two text labels placed around its bounding box. Print
' outputs the insert through GDI+. Move draws it through OpenGL and refreshes GripPoints 1 to n
' with the outer stub ends. Draw and regen snap Angle.Z to a quarter turn, call Move(0, 0, 0),
' then lay out and draw the labels. Block member entities are reached through GCHandle pointers in
' blok1.Objects, which comes from the document's block collection. GripPoints must hold
' LinyeSayisi + 1 entries, sized by the constructor and the LinyeSayisi setter.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Tao.OpenGl
Public Class TesisatPano
    Inherits BlockInsert
    ''' <summary>
    ''' Distance from Origin, along the insert's rotated X axis, to the base of the stub row; with
    ''' Angle.Z = 0 the row sits at Origin + (15, 0, 0).
    ''' </summary>
    Private _siraOfset As Double = 15
    Private _siraBoyu As Double = 50
    ''' <summary>
    ''' Power value shown in the lower label, concatenated in front of aEnerji.
    ''' </summary>
    Public _power As Double
    ''' <summary>
    ''' Stub count, kept as Double so the drawing loops can run a Double counter; normally set
    ''' through the Integer LinyeSayisi property, which also resizes GripPoints.
    ''' </summary>
    Public _LinyeSayisi As Double
    ''' <summary>
    ''' Backing field for Enerjili; when False and ColorDrawing is False, the OpenGL paths set
    ''' colour (0.5, 0.5, 0) before drawing.
    ''' </summary>
    Public _enerjili As Boolean
    ''' <summary>
    ''' sembol objesine ulaşmak için olan yol,
    ''' ilk eleman zincirin en dış sembolü
    ''' </summary>
    ''' <remarks></remarks>
    Public SembolYolu As New ArrayList
    ''' <summary>
    ''' Label texts owned by this insert; Draw and regen rebuild their string, size, style, layer
    ''' and position on every call. bxt carries aSemboator and bxu carries the power.
    ''' </summary>
    Dim bxt As New TextObj, bxu As New TextObj
    Public _PanoNameLocation As Vector
    Public _PanoName As String
    Public _PanoGucLocation As Vector
    Public _PanoGuc As String
    ''' <summary>
    ''' Gap between neighbouring stubs and also each stub's length, since a stub runs from its base
    ''' point one spacing along the row's outward direction.
    ''' </summary>
    Public _izgaraAraligi As Double = 5

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sets the entity kind to 502 with Tp as sub-type, binds blok1 to the named block in the
    ''' active document, and starts with 4 stubs. Origin must be assigned before GripPoints(0)
    ''' copies it.
    ''' </summary>
    Public Sub New(ByVal Origin1 As Vector, ByVal Tp As Integer, ByVal BlockName1 As String, ByVal ID As Integer, ByVal LayerName As Layers, ByVal colors As AciColor, ByVal CizgiTip As CizgiTipi, ByVal lineweight1 As LineWeight)
        Type = 502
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
        blok1 = ActiveDoc1.BlokCollection(BlockName)
        bxt.MyLineType = ActiveDoc1.LineTypesCollection(1)
        bxu.MyLineType = ActiveDoc1.LineTypesCollection(1)
        _LinyeSayisi = 4
        ' Five slots: index 0 for Origin and 1 to 4 for the ends of the 4 default stubs that Move
        ' fills.
        ReDim GripPoints(4)
        GripPoints(0) = Origin
        UpdateAttributs(Me)
    End Sub
    ''' <summary>
    ''' GDI+ output in three passes: non-text block entities under a translate/rotate transform,
    ''' then the stub row in plain screen coordinates, then block texts with attribute values
    ''' swapped in.
    ''' </summary>
    Public Overrides Sub Print(ByVal Gr As System.Drawing.Graphics,
                        ByVal pen1 As System.Drawing.Pen,
                        ByVal Panpt As Vector,
                        ByVal scale1 As Vector)
#Region "SCALE HATALARINI DUZELT"
        Dim ScaleF As Vector
        ' A nonzero fixscale keeps a constant on-screen size by dividing it by the viewport zoom,
        ' e.g. fixscale 2 at ScaleFactor.X 4 gives a uniform 0.5; otherwise the insert's own Scale
        ' is used.
        If fixscale <> 0 Then
            Dim newscale As Double = fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X
            ScaleF = New Vector(newscale, newscale, newscale)
        Else
            ScaleF = Scale
        End If
#End Region
        ' World to screen: multiply by the view scale and subtract the pan. Y is negated in
        ' TranslateTransform because GDI+ Y grows downward.
        Dim xp As Single = Origin.X * scale1.X - Panpt.X
        Dim yp As Single = Origin.Y * scale1.Y - Panpt.Y
        Gr.TranslateTransform(xp, -yp)
        ' With a mirrored scale the rotation is -(360 - Angle.Z), which equals +Angle.Z, so the
        ' turn runs the other way; e.g. 30 gives -330, the same as +30 instead of -30.
        If Scale.X < 0 Or Scale.Y < 0 Then
            Gr.RotateTransform(-(360 - Angle.Z))
        Else
            Gr.RotateTransform(-Angle.Z)
        End If
        For Each p As IntPtr In blok1.Objects
            Dim HObj As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(p)
            Dim MyObj As Entity = HObj.Target
            ' Texts are skipped here because the last loop prints them after any attribute
            ' substitution.
            If MyObj.Type <> TipTextObj Then
                MyObj.Print(Gr, pen1, New Vector(0, 0, 0), New Vector(scale1.X * ScaleF.X, scale1.Y * ScaleF.Y, 1 * ScaleF.Z))
            End If
        Next
        ' The transform is cleared so the stub row, computed in world coordinates, is converted by
        ' hand and not rotated twice.
        Gr.ResetTransform()
        Dim SiraEnd As Vector
        SiraEnd = New Vector(_siraOfset, 0, 0)
        SiraEnd = Origin + RotateVector(SiraEnd, New Vector(0, 0, 1), (Angle.Z * Math.PI / (180)))
        Dim izgaraCizgi, izgaraDik, IzgaraStartPT As Vector
        ' izgaraDik is the unit vector from Origin toward the row base, and izgaraCizgi is taken
        ' as the cross product of Z with it, pointing along the row. For Angle.Z 0, Origin (0,0),
        ' 4 stubs and spacing 5, the start is (15,10) and the stubs run from y = 10, 5, 0, -5,
        ' each from x 15 to 20.
        izgaraDik = ((SiraEnd - Origin).norm)
        izgaraCizgi = izgaraCizgi.crossProduct(New Vector(0, 0, 1), izgaraDik)
        IzgaraStartPT = SiraEnd + izgaraCizgi * _LinyeSayisi * _izgaraAraligi / 2
        Dim izgaraLastPt As Vector

        ' With a count of 0 or less the loop body never runs and no stubs are drawn.
        For ix As Double = 0 To _LinyeSayisi - 1
            izgaraLastPt = IzgaraStartPT - ix * _izgaraAraligi * izgaraCizgi
            Dim izgaraLastPtEsas As Vector = izgaraLastPt + izgaraDik * _izgaraAraligi
            Dim xdik As Single = izgaraLastPt.X * scale1.X - Panpt.X
            Dim ydik As Single = izgaraLastPt.Y * scale1.Y - Panpt.Y
            Dim xdiklast As Single = izgaraLastPtEsas.X * scale1.X - Panpt.X
            Dim ydiklast As Single = izgaraLastPtEsas.Y * scale1.Y - Panpt.Y
            Gr.DrawLine(pen1, xdik, -ydik, xdiklast, -ydiklast)
        Next
        For Each item As IntPtr In blok1.Objects
            Dim H As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(item)
            Dim MyObj As Entity = H.Target
            If MyObj.Type = TipTextObj Then
                Dim texto As TextObj = MyObj
                ' The text entity belongs to the block definition, so its state is saved here and
                ' restored after printing; the other prints of that definition then keep its own
                ' values.
                Dim eskiStr = texto.textStr
                Dim eskiOrigin = texto.Origin
                Dim eskiHeight = texto.Height
                Dim eskiAciZ = texto.Angle.Z
                If texto.AttributeName <> "" Then
                    ' Height and rotation come from the document-level attribute definition, while
                    ' the string and insert point come from this insert's Attributes entry of the
                    ' same name. Texts without a match keep their own values.
                    Dim bul As AttributeStructure = CType(ActiveDoc1.getatt(texto.AttributeName), AttributeStructure)
                    Dim k As Integer = Attributes.Count - 1
                    For Each att As AttributeStructureShort In Attributes.Values
                        If att.Name = texto.AttributeName Then
                            texto.textStr = att.DefaultValue
                            texto.Origin = att.InsertPt
                            texto.Height = bul.TextHeight
                            texto.Angle.Z = bul.TextRotation
                            Exit For
                        End If
                    Next
                End If

                ' Print2 receives the insert's Origin, Angle and the effective scale so the text
                ' is placed relative to this insert.
                texto.Print2(Gr, pen1, Origin, Angle, Panpt, New Vector(scale1.X, scale1.Y, 1), ScaleF)
                texto.textStr = eskiStr
                texto.Origin = eskiOrigin
                texto.Height = eskiHeight
                texto.Angle.Z = eskiAciZ
            End If
        Next
    End Sub
    ''' <summary>
    ''' OpenGL display path. It normalises Angle.Z, sets the colour, draws geometry and stubs
    ''' through Move(0, 0, 0), and draws the stubs again here before placing the two labels.
    ''' </summary>
    Public Overrides Sub Draw()
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        ' Angle.Z is overwritten with its quarter-turn floor: 135 becomes 90 and 360 becomes 0.
        ' Anything else not in the listed ranges, such as -10 or 400, lands in Case Else and
        ' becomes 270.
        Select Case Angle.Z
            Case 0 To 89.99999, 360
                Angle.Z = 0
                Gl.glScalef(1, Scale.Y, 1)
            Case 90 To 179.999999
                Angle.Z = 90
                Gl.glScalef(Scale.X, 1, 1)
            Case 180 To 269.999999
                Angle.Z = 180
                Gl.glScalef(1, Scale.Y, 1)
            Case Else
                Angle.Z = 270
                Gl.glScalef(Scale.X, 1, 1)
        End Select
        ' Colour is GL state, not matrix state, so it survives the glPopMatrix below and tints the
        ' following drawing.
        If ColorDrawing = False Then
            If Enerjili = False Then
                Gl.glColor3f(0.5, 0.5, 0)
            End If
        End If
        If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
        ' The pop discards the translate, scale and rotate just pushed; what lasts from this block
        ' is the snapped Angle.Z and the colour.
        Gl.glPopMatrix()
        ' Move with zero offsets only draws the block geometry and stubs at the current Origin and
        ' refreshes the stub grip points.
        Move(0, 0, 0)
        Dim SiraEnd As Vector
        SiraEnd = New Vector(_siraOfset, 0, 0)
        SiraEnd = Origin + RotateVector(SiraEnd, New Vector(0, 0, 1), (Angle.Z * Math.PI / (180)))
        Dim izgaraCizgi, izgaraDik, IzgaraStartPT As Vector
        izgaraDik = ((SiraEnd - Origin).norm)
        izgaraCizgi = izgaraCizgi.crossProduct(New Vector(0, 0, 1), izgaraDik)
        IzgaraStartPT = SiraEnd + izgaraCizgi * _LinyeSayisi * _izgaraAraligi / 2
        Dim izgaraLastPt As Vector
        Gl.glBegin(Gl.GL_LINES)
        For ix As Double = 0 To _LinyeSayisi - 1
            izgaraLastPt = IzgaraStartPT - ix * _izgaraAraligi * izgaraCizgi
            Dim QIzgaraLast As Vector = izgaraLastPt + izgaraDik * _izgaraAraligi
            Gl.glVertex3f(izgaraLastPt.X, izgaraLastPt.Y, izgaraLastPt.Z)
            Gl.glVertex3f(QIzgaraLast.X, QIzgaraLast.Y, QIzgaraLast.Z)
        Next
        Gl.glEnd()
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        ' Labels are laid out unrotated (Angle.Z 0). BBoxupdate runs before placement because the
        ' offsets use each label's box width.
        bxt.textStr = aSemboator
        bxt.FontSize = 5
        bxt.TextStyle = ActiveDoc1.TextStyles(getfontName)
        bxt._Layer = _Layer
        bxt._Color = New AciColor(256)
        bxt.Angle.Z = 0
        bxt.BBoxupdate()
        bxu.textStr = _power & aEnerji
        bxu.FontSize = 4
        bxu.TextStyle = ActiveDoc1.TextStyles(getfontName)
        bxu._Layer = _Layer
        bxu._Color = New AciColor(256)
        bxu.Angle.Z = 0
        bxu.BBoxupdate()
        If (Angle.Z >= 360) Then Angle.Z -= 360
        Select Case Angle.Z
            Case 0 To 89.99999
                ' For Angle.Z 0 each label is centred on x = half the insert's box width. bxt sits
                ' at half the box height + 10 (2 × font size 5), and bxu sits 7.5 below that (1.5
                ' × bxt's size), at H/2 + 2.5.
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - bxt.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize - (bxt.FontSize * 1.5), 0)
            Case 90 To 179.999999
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width / 2, BOundingBox.Height / 2, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 - (bxt.FontSize * 1.5), 0)
            Case 180 To 269.999999
                bxt.Origin = Origin + New Vector(-BOundingBox.Width / 2 - bxt.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize, 0)
                bxu.Origin = Origin + New Vector(-BOundingBox.Width / 2 - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize - (bxt.FontSize * 1.5), 0)
            Case Else
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width / 2, -BOundingBox.Height / 2, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width - bxu.BOundingBox.Width / 2, -BOundingBox.Height / 2 - (bxt.FontSize * 1.5), 0)
        End Select

        ' Both labels are regenerated after their origins change and before they are drawn.
        bxt.regen()
        bxu.regen()
        bxt.Draw()
        bxu.Draw()
    End Sub
    ''' <summary>
    ''' Same steps as Draw, except the labels are finished with drawalt and not with regen plus
    ''' Draw.
    ''' </summary>
    Public Overrides Sub regen()
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        Select Case Angle.Z
            Case 0 To 89.99999, 360
                Angle.Z = 0
                Gl.glScalef(1, Scale.Y, 1)
            Case 90 To 179.999999
                Angle.Z = 90
                Gl.glScalef(Scale.X, 1, 1)
            Case 180 To 269.999999
                Angle.Z = 180
                Gl.glScalef(1, Scale.Y, 1)
            Case Else
                Angle.Z = 270
                Gl.glScalef(Scale.X, 1, 1)
        End Select
        If ColorDrawing = False Then
            If Enerjili = False Then
                Gl.glColor3f(0.5, 0.5, 0)
            End If
        End If
        If Angle.Z <> 0 Then Gl.glRotated(Angle.Z, 0, 0, 1)
        Gl.glPopMatrix()
        Move(0, 0, 0)
        Dim SiraEnd As Vector
        SiraEnd = New Vector(_siraOfset, 0, 0)
        SiraEnd = Origin + RotateVector(SiraEnd, New Vector(0, 0, 1), (Angle.Z * Math.PI / (180)))
        Dim izgaraCizgi, izgaraDik, IzgaraStartPT As Vector
        izgaraDik = ((SiraEnd - Origin).norm)
        izgaraCizgi = izgaraCizgi.crossProduct(New Vector(0, 0, 1), izgaraDik)
        IzgaraStartPT = SiraEnd + izgaraCizgi * _LinyeSayisi * _izgaraAraligi / 2
        Dim izgaraLastPt As Vector
        Gl.glBegin(Gl.GL_LINES)
        For ix As Double = 0 To _LinyeSayisi - 1
            izgaraLastPt = IzgaraStartPT - ix * _izgaraAraligi * izgaraCizgi
            Dim QIzgaraLast As Vector = izgaraLastPt + izgaraDik * _izgaraAraligi
            Gl.glVertex3f(izgaraLastPt.X, izgaraLastPt.Y, izgaraLastPt.Z)
            Gl.glVertex3f(QIzgaraLast.X, QIzgaraLast.Y, QIzgaraLast.Z)
        Next
        Gl.glEnd()
        Gl.glDisable(Gl.GL_LINE_STIPPLE)
        bxt.textStr = aSemboator
        bxt.FontSize = 5
        bxt.TextStyle = ActiveDoc1.TextStyles(getfontName)
        bxt._Layer = _Layer
        bxt._Color = New AciColor(256)
        bxt.Angle.Z = 0
        bxt.BBoxupdate()
        bxu.textStr = _power & aEnerji
        bxu.FontSize = 4
        bxu.TextStyle = ActiveDoc1.TextStyles(getfontName)
        bxu._Layer = _Layer
        bxu._Color = New AciColor(256)
        bxu.Angle.Z = 0
        bxu.BBoxupdate()
        If (Angle.Z >= 360) Then Angle.Z -= 360
        Select Case Angle.Z
            Case 0 To 89.99999
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - bxt.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize - (bxt.FontSize * 1.5), 0)
            Case 90 To 179.999999
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width / 2, BOundingBox.Height / 2, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 - (bxt.FontSize * 1.5), 0)
            Case 180 To 269.999999
                bxt.Origin = Origin + New Vector(-BOundingBox.Width / 2 - bxt.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize, 0)
                bxu.Origin = Origin + New Vector(-BOundingBox.Width / 2 - bxu.BOundingBox.Width / 2, BOundingBox.Height / 2 + 2 * bxt.FontSize - (bxt.FontSize * 1.5), 0)
            Case Else
                bxt.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width / 2, -BOundingBox.Height / 2, 0)
                bxu.Origin = Origin + New Vector(BOundingBox.Width / 2 - 10 + bxt.BOundingBox.Width - bxu.BOundingBox.Width / 2, -BOundingBox.Height / 2 - (bxt.FontSize * 1.5), 0)
        End Select
        bxt.drawalt()
        bxu.drawalt()
    End Sub
    ''' <summary>
    ''' The offsets apply only to this drawing. Origin is copied first and put back at the end, so
    ''' the stored position never changes, and Move(0, 0, 0) is a plain redraw.
    ''' </summary>
    Public Overrides Sub Move(ByVal dx As Double, ByVal dy As Double, ByVal dz As Double)
        Dim org As New Vector(Origin.X, Origin.Y, Origin.Z)
        Origin.X += dx
        Origin.Y += dy
        Origin.Z += dz
        Gl.glPushMatrix()
        Gl.glTranslated(Origin.X, Origin.Y, Origin.Z)
        Gl.glRotated(Angle.X, 1, 0, 0)
        Gl.glRotated(Angle.Y, 0, 1, 0)
        Gl.glRotated(Angle.Z, 0, 0, 1)
        If ColorDrawing = False Then
            If Enerjili = False Then
                Gl.glColor3f(0.5, 0.5, 0)
            End If
        End If
        ' Each block entity draws itself through its own Move(0, 0, 0) inside this insert's
        ' translate/rotate matrix, wrapped in its own push/pop.
        For Each item As IntPtr In blok1.Objects
            Dim H As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(item)
            Dim MyObj As Entity = H.Target
            Gl.glPushMatrix()
            Select Case MyObj.Type
                Case TipPolyLine
                    Dim pl As PolyLineObj = MyObj
                    ' Filled polylines are drawn as outline by clearing _Filled around their Move,
                    ' then restoring it. Unless ColorDrawing is on, a white polygon is painted
                    ' over vertices from index 1 onward and line polygon mode is restored.
                    If pl._Filled Then
                        pl._Filled = False
                        pl.Move(0, 0, 0)
                        pl._Filled = True
                        If ColorDrawing = False Then
                            Gl.glColor3f(1.0F, 1.0F, 1.0F)
                            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_FILL)
                            Gl.glBegin(Gl.GL_POLYGON)
                            For ix As Integer = 1 To pl.vertexler.Count - 1
                                Gl.glVertex3f(pl.vertexler(ix).Location.X, pl.vertexler(ix).Location.Y, pl.vertexler(ix).Location.Z)
                            Next
                            Gl.glEnd()
                            Gl.glPolygonMode(Gl.GL_FRONT_AND_BACK, Gl.GL_LINE)
                        End If
                    Else
                        pl.Move(0, 0, 0)
                    End If
                Case TipArc
                    Dim ArcObj As Arc = MyObj
                    ' Filled arcs get the same outline-only treatment, without the white fill.
                    If ArcObj._Filled Then
                        ArcObj._Filled = False
                        ArcObj.Move(0, 0, 0)
                        ArcObj._Filled = True
                    Else
                        ArcObj.Move(0, 0, 0)
                    End If
                Case Else
                    MyObj.Move(0, 0, 0)
            End Select
            Gl.glPopMatrix()
        Next
        Gl.glPopMatrix()
        ' The stubs are drawn after the pop, directly in world coordinates using the offset
        ' Origin.
        Dim SiraEnd As Vector
        SiraEnd = New Vector(_siraOfset, 0, 0)
        SiraEnd = Origin + RotateVector(SiraEnd, New Vector(0, 0, 1), (Angle.Z * Math.PI / (180)))
        Dim izgaraCizgi, izgaraDik, IzgaraStartPT As Vector
        izgaraDik = ((SiraEnd - Origin).norm)
        izgaraCizgi = izgaraCizgi.crossProduct(New Vector(0, 0, 1), izgaraDik)
        IzgaraStartPT = SiraEnd + izgaraCizgi * _LinyeSayisi * _izgaraAraligi / 2
        Dim izgaraLastPt As Vector
        Gl.glBegin(Gl.GL_LINES)
        For ix As Double = 0 To _LinyeSayisi - 1
            izgaraLastPt = IzgaraStartPT - ix * _izgaraAraligi * izgaraCizgi
            Dim QIzgaraLast As Vector = izgaraLastPt + izgaraDik * _izgaraAraligi
            ' Stub i's outer end goes to GripPoints(i + 1), which requires the array to hold at
            ' least _LinyeSayisi + 1 entries.
            GripPoints((ix + 1)) = QIzgaraLast
            Gl.glVertex3f(izgaraLastPt.X, izgaraLastPt.Y, izgaraLastPt.Z)
            Gl.glVertex3f(QIzgaraLast.X, QIzgaraLast.Y, QIzgaraLast.Z)
        Next
        Gl.glEnd()
        Origin = org
    End Sub
    ''' <summary>
    ''' Maps TypeAlt to a symbol string: 0, 1 and 2 each have their own, and any other value falls
    ''' back to the value used for 1.
    ''' </summary>
    Public Function getSymbolName() As String
        Dim sey As String = ""
        Select Case TypeAlt
            Case 0
                sey = aTesisatPano
            Case 1
                sey = aProjektorper
            Case 2
                sey = aExima
            Case Else
                sey = aProjektorper
        End Select
        Return sey
    End Function
    ''' <summary>
    ''' MemberwiseClone copies fields shallowly, so reference fields such as SembolYolu, bxt and bxu
    ''' stay shared with the source. Only GripPoints is given a fresh array with copied entries, so
    ''' grips can be edited independently.
    ''' </summary>
    Public Overrides Sub Clone(ByRef Obj As Entity)
        Obj = Me.MemberwiseClone
        ReDim Obj.GripPoints(GripPoints.Count - 1)
        For ix As Integer = 0 To GripPoints.Count - 1
            Obj.GripPoints(ix) = GripPoints(ix)
        Next
    End Sub
    <DisplayName("Pano Gücü (W)"), Category("Other"), DefaultValue(""), [ReadOnly](False)>
    Public Property Power As Double
        Get
            Return _power
        End Get
        Set(ByVal value As Double)
            _power = value
        End Set
    End Property
    ''' <summary>
    ''' Shown in the property grid as an Integer over the Double field. A positive value resizes
    ''' GripPoints to value + 1, keeps the existing entries and refreshes slot 0 from Origin. Zero
    ''' or negative is stored without touching the array.
    ''' </summary>
    <DisplayName("Linye Sayısı"), Category("Other"), DefaultValue(""), [ReadOnly](False)>
    Public Property LinyeSayisi As Integer
        Get
            Return _LinyeSayisi
        End Get
        Set(ByVal value As Integer)
            _LinyeSayisi = value
            If value > 0 Then
                ReDim Preserve GripPoints(_LinyeSayisi)
                GripPoints(0) = Origin
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposed as an Integer, so the grid only sets whole units, and a fractional field value is
    ''' converted by VB's Double-to-Integer rounding when read.
    ''' </summary>
    <DisplayName("Linye ara mesafesi"), Category("Other"), DefaultValue(""), [ReadOnly](False)>
    Public Property izgaraAraligi As Integer
        Get
            Return _izgaraAraligi
        End Get
        Set(ByVal value As Integer)
            _izgaraAraligi = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only in the grid but settable from code; it picks the default colour in Draw, regen and
    ''' Move.
    ''' </summary>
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
    ''' Read-only text listing the entities in SembolYolu, outermost first, each ID preceded by a
    ''' tab; entries are GCHandle pointers. IDs 7 and 12 give Chr(9) &amp; "7" &amp; Chr(9) &amp;
    ''' "12". Assignments are ignored.
    ''' </summary>
    <DisplayName("Sembol Yolu"), Category("Other"), DefaultValue(""), [ReadOnly](True)> _
    Public Property semby As String
        Get
            Dim yol = ""
            For ix As Integer = 0 To SembolYolu.Count - 1
                Dim HandleObj As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(CInt(SembolYolu(ix)))
                Dim MyObj As Entity = HandleObj.Target
                yol += Chr(9) & MyObj.ID
            Next
            Return yol
        End Get
        Set(ByVal value As String)

        End Set
    End Property
End Class
