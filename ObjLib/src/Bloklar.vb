' Groups drawing entities into reusable blocks and renders them into OpenGL display lists. Block
' keeps GCHandle pointers to entities that AddEntity has shifted so the base point becomes the
' origin; Draw compiles them into list ID, and Print and bboxupdate walk the same pointers.
' BlockPrev keeps entity objects directly, together with attribute definitions. Its Clone builds a
' Block by cloning each entity, giving the clone a GCHandle and passing it through Block.AddEntity
' with BlockPrev's Origin. Both drawing paths read and temporarily change the global ColorDrawing
' flag.
Imports System.Runtime.InteropServices
Imports Tao.OpenGl

''' <summary>
''' Block whose members are held only as GCHandle pointers, so each entity must have a live handle
''' before it is added.
''' </summary>
Public Class Block
    Public Name As String
    Public ID As Integer
    ''' <summary>
    ''' Entries are IntPtr values taken from each entity's Handle; Print, bboxupdate and drawalt all
    ''' turn them back into entities with GCHandle.FromIntPtr.
    ''' </summary>
    Public Objects As New Collection
    ''' <summary>
    ''' Lower-left corner of the members' extents relative to Origin, written by bboxupdate; only X
    ''' and Y are set.
    ''' </summary>
    Public BBox1 As New Vector
    ''' <summary>
    ''' Width and height of the extents, written by bboxupdate and never below 0.01.
    ''' </summary>
    Public BBoxGen As New Vector
    Public Fixscale As Boolean
    Public Scale As Vector
    Public FixsHeight As Double
    Public Origin As New Vector
    Public Cathegory As String = ada.adp.BF
    Public Handledxf As String
    ''' <summary>
    ''' Fill color drawn for filled polylines in drawalt when ColorDrawing is off.
    ''' </summary>
    Public colorfilled As AciColor


    ''' <summary>
    ''' Moves the entity by minus BasePt so the base point becomes (0,0,0); a point at (12,7) with
    ''' BasePt (10,5) ends at (2,2). The entity is then regenerated and its bounding box refreshed
    ''' before its handle is stored.
    ''' </summary>
    Sub AddEntity(ByVal Object1 As Entity, ByVal BasePt As Vector)
        Object1.Selected = False
        Object1.MoveEnd(-BasePt.X, -BasePt.Y, -BasePt.Z)
        Object1.regen()
        Object1.BBoxupdate()
        Objects.Add(Object1.Handle) ' yes ADD.Handle !!!!!!!!!!!!
    End Sub
    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the same Objects collection and every
    ''' reference-typed field; adding an entity to one adds it to both.
    ''' </summary>
    Function Clone() As Block
        Return MemberwiseClone()
    End Function
    ''' <summary>
    ''' The old list with this ID is deleted first so the compile replaces it; in GL_COMPILE mode
    ''' the calls made by drawalt are recorded into the list rather than executed.
    ''' </summary>
    Public Sub Draw()
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        Gl.glPushMatrix()
        drawalt(0)
        Gl.glPopMatrix()
        Gl.glEndList()
    End Sub

    ''' <summary>
    ''' Emits the GL commands for every member, choosing a color and a transform per entity type.
    ''' </summary>
    Sub drawalt(ByVal colorVar As Integer)
        For Each ptr1 In Objects
            Dim gch As GCHandle
            gch = GCHandle.FromIntPtr(ptr1)
            Dim ent As Entity = gch.Target
            ' Each member's ID is reset to 0 before it draws; nested inserts below raise it to 1
            ' only for the duration of their own drawing.
            ent.ID = 0
            ' Index 256 takes the layer color and true-color entities take their own color; index
            ' 0 and other indexed colors leave the current GL color as it is, so they inherit the
            ' last color set.
            If Not ColorDrawing Then
                If Not ent._Color.Index = 0 Then
                    If ent._Color.Index = 256 Then ' the Entity Color is Bylayer
                        Gl.glColor3f(ent._Layer.color.gl_r, ent._Layer.color.gl_g, ent._Layer.color.gl_b)
                    ElseIf ent._Color.UseTrueColor = True Then ' the Entity has truecolor
                        Gl.glColor3f(ent.Color.gl_r, ent.Color.gl_g, ent.Color.gl_b)
                    End If
                End If
            End If


            Select Case ent.Type
                ' Images are placed by translating to their origin and rotating about Z, with
                ' alpha testing on so transparent texels are dropped.
                Case ObjectType.img
                    Dim image1 As Images = ent
                    Gl.glPushMatrix()
                    Gl.glTranslated(image1._origin.X, image1._origin.Y, 0)
                    Gl.glRotated(image1._Rotation, 0, 0, 1)
                    Gl.glEnable(Gl.GL_ALPHA_TEST)
                    ' An image with no name, or one missing from InstalledImages, draws nothing,
                    ' but alpha test and the matrix are still restored afterwards.
                    If image1._ImageName Is Nothing = False Then
                        If InstalledImages.Contains(image1._ImageName) Then
                            Dim row As InstalledImageStructure = InstalledImages(image1._ImageName)

                            ' Map images are drawn white with the global alpha, so the texture
                            ' shows unchanged apart from that transparency.
                            If row.MapImage = True And ColorDrawing = False Then
                                Gl.glColor4f(1, 1, 1, mapcoloralpha)
                            End If

                            Gl.glEnable(Gl.GL_TEXTURE_2D)
                            Gl.glBindTexture(Gl.GL_TEXTURE_2D, row.ID)

                            Gl.glBegin(Gl.GL_POLYGON)
                            For i = 0 To image1.Points.Count - 1
                                ' Texture coordinates are scaled per axis by the image's scale
                                ' factors, and vertices are flattened to Z = 0.
                                Gl.glTexCoord2f(image1.TextCoordinate(i).X * image1.ImageScaleX, image1.TextCoordinate(i).Y * image1.ImageScaley)
                                Gl.glVertex3f(CType(image1.Points(i).X, Single), CType(image1.Points(i).Y, Single), 0)
                            Next
                            Gl.glEnd()
                            Gl.glDisable(Gl.GL_TEXTURE_2D)
                        End If
                    End If
                    Gl.glDisable(Gl.GL_ALPHA_TEST)
                    Gl.glPopMatrix()
                Case ObjectType.TextObject
                    Dim text1 As TextObj = ent
                    ' Only texts whose AttributeName equals ada.adp.BF are drawn here; other texts
                    ' are skipped.
                    If text1.AttributeName = ada.adp.BF Then
                        Gl.glPushMatrix()
                        text1.drawalt()
                        Gl.glPopMatrix()
                    End If
                Case ObjectType.Polyline
                    Dim poly1 As PolyLineObj = ent
                    Gl.glPushMatrix()
                    ' An unfilled polyline draws its outline only; a filled one draws the fill in
                    ' colorfilled and then, if _Border is set, its outline in its own color.
                    If Not poly1._Filled Then
                        poly1.drawalt()
                    Else
                        If Not ColorDrawing Then
                            Gl.glColor3f(colorfilled.gl_r, colorfilled.gl_g, colorfilled.gl_b) ''change the color to the fill color
                        End If
                        poly1.Drawaltfilled()
                        If poly1._Border = True Then
                            If Not ColorDrawing Then
                                ' Unlike the check at the top of the loop, any index other than
                                ' 256 here takes the entity's own color.
                                If ent._Color.Index = 256 Then ' the Entity COlor is Bylayer
                                    Gl.glColor3f(ent._Layer.color.gl_r, ent._Layer.color.gl_g, ent._Layer.color.gl_b)
                                Else ' the Entity has truecolor
                                    Gl.glColor3f(ent._Color.gl_r, ent._Color.gl_g, ent._Color.gl_b)
                                End If
                            End If

                            poly1.drawalt()
                        End If
                    End If
                    Gl.glPopMatrix()
                Case ObjectType.Blok
                    Dim blockinsert1 As BlockInsert = ent
                    ' ID is 1 only while the nested insert draws and is set back to 0 after the
                    ' matrix is popped.
                    blockinsert1.ID = 1
                    Gl.glPushMatrix()
                    Gl.glTranslated(blockinsert1.Origin.X, blockinsert1.Origin.Y, blockinsert1.Origin.Z)
                    ' Rotation about Z is applied only when the angle is nonzero; Z scale stays 1,
                    ' so nested inserts are scaled in X and Y only.
                    If Not (blockinsert1.Angle.Z = 0) Then
                        Gl.glRotated(blockinsert1.Angle.Z, 0, 0, 1)
                    End If
                    Gl.glScalef(CType(blockinsert1.Scale.X, Single), CType(blockinsert1.Scale.Y, Single), 1)
                    blockinsert1.drawalt()
                    Gl.glPopMatrix()
                    blockinsert1.ID = 0
                Case Else
                    ' The global ColorDrawing is saved, forced True while the entity draws itself,
                    ' and restored, so later members see the caller's setting again.
                    Dim BV1 As Boolean = ColorDrawing

                    ColorDrawing = True

                    Gl.glPushMatrix()
                    ent.drawalt()
                    Gl.glPopMatrix()

                    ColorDrawing = BV1


            End Select
        Next

    End Sub
    ''' <summary>
    ''' Each member prints itself with the given graphics, pen and scale at a zero pan offset.
    ''' </summary>
    Sub Print(ByVal Gr As System.Drawing.Graphics, ByVal pen1 As System.Drawing.Pen, ByVal Panpt As ObjLib.Vector, ByVal scale1 As ObjLib.Vector)
        For Each ptr1 In Objects
            Dim gch As GCHandle
            gch = GCHandle.FromIntPtr(ptr1)
            Dim ent As Entity = gch.Target
            ent.Print(Gr, pen1, New Vector(0, 0, 0), scale1)
        Next
    End Sub

    ''' <summary>
    ''' Nothing changes when Objects is empty. Otherwise each member's bounding box corners, taken
    ''' relative to Origin, are folded into a running minimum (BBox1) and maximum (bbox2).
    ''' </summary>
    Public Sub bboxupdate()
        If Objects.Count > 0 Then
            ' Start values of plus and minus 1e11 make the first member's corners replace both
            ' extremes.
            BBox1.X = 100000000000
            BBox1.Y = 100000000000

            Dim bbox2 As New Vector
            bbox2.X = -100000000000
            bbox2.Y = -100000000000
            ' Any exception ends the scan silently; the extents gathered up to that member are
            ' kept.
            Try
                For Each ptr1 In Objects
                    Dim gch As GCHandle
                    gch = GCHandle.FromIntPtr(ptr1)
                    Dim ent As Entity = gch.Target
                    Dim pt1 As Vector = New Vector(ent.BOundingBox.X, ent.BOundingBox.Y, 0) - Origin
                    Dim pt2 As New Vector
                    pt2.X = ent.BOundingBox.X + ent.BOundingBox.Width - Origin.X
                    pt2.Y = ent.BOundingBox.Y + ent.BOundingBox.Height - Origin.Y

                    If pt1.X < BBox1.X Then BBox1.X = pt1.X
                    If pt1.Y < BBox1.Y Then BBox1.Y = pt1.Y
                    If pt1.X > bbox2.X Then bbox2.X = pt1.X
                    If pt1.Y > bbox2.Y Then bbox2.Y = pt1.Y

                    If pt2.X < BBox1.X Then BBox1.X = pt2.X
                    If pt2.Y < BBox1.Y Then BBox1.Y = pt2.Y

                    If pt2.X > bbox2.X Then bbox2.X = pt2.X
                    If pt2.Y > bbox2.Y Then bbox2.Y = pt2.Y

                Next

            Catch ex As Exception
            End Try
            ' Sizes under 0.001 become 0.01. A single member box at X=10, Y=5, Width=4, Height=0
            ' with Origin (10,5) gives corners (0,0) and (4,0), so BBoxGen becomes (4, 0.01).
            Dim xdim As Double = Math.Abs(BBox1.X - bbox2.X)
            Dim ydim As Double = Math.Abs(BBox1.Y - bbox2.Y)
            If xdim < 0.001 Then
                xdim = 0.01
            End If
            If ydim < 0.001 Then
                ydim = 0.01
            End If
            BBoxGen.X = xdim
            BBoxGen.Y = ydim
        End If
    End Sub

End Class
''' <summary>
''' Block definition that keeps its entities directly, plus attribute definitions; Clone produces
''' the handle-based Block.
''' </summary>
Public Class BlockPrev
    ''' <summary>
    ''' Unlike Block.Objects, entries here are Entity objects, not GCHandle pointers.
    ''' </summary>
    Public Objects As New Collection 'the collection holds the objects
    Public ID As Integer
    Public Layer As String
    Public Color As Integer
    Public BBox1 As New Vector
    Public BBoxGen As New Vector
    Public CizgiTipi As String
    Dim Aciklamalar(0) As String
    Public Name As String
    Public Fixscale As Boolean
    Public Scale As Vector
    Public FixsHeight As Double
    ''' <summary>
    ''' Starts with one empty slot at index 0; AddAttribute appends after it.
    ''' </summary>
    Public Attributes(0) As AttributeStructureShort
    Public Origin As New Vector
    Public Cathegory As String = ada.adp.BF

    ''' <summary>
    ''' Only lines, polylines, multilines, splines, circles, arcs, points, hatches, texts and images
    ''' are stored; every other type leaves Objects unchanged.
    ''' </summary>
    Sub AddEntity(ByVal Object1 As Entity, ByVal BasePt As Vector)
        Object1.Selected = False

        Select Case Object1.Type
            Case ObjectType.cizgi
                Dim line1 As Line = Object1
                Dim ent1 As New Line With {.StartPt = line1.StartPt, .EndPt = line1.EndPt, .Type = line1.Type, .TypeAlt = line1.TypeAlt, ._Layer = line1._Layer, .Color = line1.Color, .MyLineType = line1.MyLineType, ._LineWeight = line1._LineWeight, ._LineTypeScale = line1.LinetypeScale, .Handle = Object1.Handle}
                ent1.BBoxupdate()
                ' Object1 itself, not a copy, is stored, so the block shares that entity instance
                ' with the caller.
                Objects.Add(Object1) ' yes add.Object !!!!!!!!
            Case ObjectType.Polyline
                Dim poly1 As PolyLineObj = Object1
                ' poly2 refers to the same object as Object1, so these assignments, regenVertex
                ' and BBoxupdate act on the stored entity itself.
                Dim poly2 As PolyLineObj = Object1
                poly2._Layer = Object1._Layer
                poly2.Color = Object1.Color
                poly2.MyLineType = Object1.MyLineType
                poly2._LineTypeScale = Object1.LinetypeScale
                poly2._LineWeight = Object1._LineWeight
                poly2.Handle = Object1.Handle
                poly2.regenVertex()

                poly2.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object !!!!!!!!
            Case ObjectType.MultiLine
                Dim poly1 As MultiLine = Object1
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim poly2 As MultiLine = copy1
                poly2._Layer = Object1._Layer
                poly2.Color = Object1.Color
                poly2._LineWeight = poly1._LineWeight
                poly2.Handle = Object1.Handle
                poly2.regenVertex()

                poly2.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object !!!!!!!!

            Case ObjectType.Spline
                Dim poly1 As Spline = Object1
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim poly2 As Spline = copy1
                poly2._Layer = Object1._Layer
                poly2.Color = Object1.Color
                poly2.MyLineType = poly1.MyLineType
                poly2._LineTypeScale = poly1.LinetypeScale
                poly2._LineWeight = poly1._LineWeight
                poly2.Handle = Object1.Handle
                poly2.regenVertex()
                poly2.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object !!!!!!!!

            Case ObjectType.Circle
                Dim ent1 As Circle = Object1
                Dim ent2 As New Circle With {.Type = ent1.Type, .TypeAlt = ent1.TypeAlt, .Center = ent1.Center, ._radius = ent1._radius, ._Layer = ent1._Layer, .Color = ent1.Color, .MyLineType = ent1.MyLineType, ._LineTypeScale = ent1.LinetypeScale, ._LineWeight = ent1._LineWeight, .Handle = Object1.Handle}

                ent2.MoveEnd(0, 0, 0)
                Objects.Add(Object1) ' yes add.Object !!!!!!!!!!!
            Case ObjectType.Arc
                Dim ent1 As Arc = Object1
                Dim ent2 As New Arc With {.Type = ent1.Type, .TypeAlt = ent1.TypeAlt, .Center = ent1.Center, ._Radius = ent1._Radius, ._Layer = ent1._Layer, .Color = ent1.Color, .MyLineType = ent1.MyLineType, ._LineTypeScale = ent1.LinetypeScale, ._LineWeight = ent1._LineWeight}
                ent2._StartAngle = ent1._StartAngle
                ent2._EndAngle = ent1._EndAngle
                ent2.Handle = Object1.Handle
                Objects.Add(Object1) ' yes add.Object !!!!!!!!!!!

            Case ObjectType.Point
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim p1 As PointEnt = copy1
                p1._Layer = Object1._Layer
                p1.Color = Object1.Color
                p1.Handle = Object1.Handle
                p1.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object!!!!!!!!
            Case ObjectType.Hatch
                Dim p1 As Hatch = Object1
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim p2 As Hatch = copy1
                p2._Layer = Object1._Layer
                p2.Color = Object1.Color
                p2.MyLineType = Object1.MyLineType
                p2._LineTypeScale = p1.LinetypeScale
                p2._LineWeight = p1._LineWeight
                p2.Handle = Object1.Handle
                p2.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object !!!!!!!!
            Case ObjectType.TextObject
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim p1 As TextObj = copy1
                p1._Layer = Object1._Layer
                p1.Color = Object1.Color
                p1.Handle = Object1.Handle
                p1.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object !!!!!!!!!!!!!!
            Case ObjectType.img
                Dim copy1 As Object = Nothing
                Object1.Clone(copy1)
                Dim p1 As Images = copy1
                p1._Layer = Object1._Layer
                p1.Color = Object1.Color
                p1.Handle = Object1.Handle
                p1.BBoxupdate()
                Objects.Add(Object1) ' yes add.Object!!!!!!!!!
            ' These types fall through with no action and are never added to the block.
            Case ObjectType.Sayfa
            Case ObjectType.Nokta
            Case ObjectType.Blok
            Case ObjectType.DirectionalDimension
            Case ObjectType.CoordDimensionRight, ObjectType.CoordDimensionTop
            Case ObjectType.RadiusDimension
        End Select

        ' Object1 is passed ByVal, so this clears only the local parameter; the caller's reference
        ' and the stored entity are untouched.
        Object1 = Nothing
    End Sub
    ''' <summary>
    ''' Grows the array by one and stores at the new last index. Starting from length 1, the first
    ''' call gets sayi = 1, resizes to indices 0..1 and fills index 1, so index 0 stays empty.
    ''' </summary>
    Sub AddAttribute(ByVal Object1 As AttributeStructureShort)
        Dim sayi = Attributes.Count
        ReDim Preserve Attributes(sayi)
        Attributes(sayi) = Object1
    End Sub
    ''' <summary>
    ''' Each entity is cloned and registered in a new Block; the Block fields are copied only after
    ''' all entities have been added.
    ''' </summary>
    Function Clone() As Block
        Dim bl1 As New Block

        With bl1
            For Each ob In Objects
                Dim ent_src As Entity = ob
                Dim copy1 As Object = Nothing
                ent_src.Clone(copy1)
                Dim ent_clone As Entity = copy1
                ent_clone._Layer = ent_src._Layer
                ent_clone.Color = ent_src.Color
                Dim gch As New GCHandle
                ' GCHandle.Alloc keeps the clone reachable until the handle is freed; its IntPtr
                ' becomes the entity's Handle, which Block.AddEntity stores and Block resolves
                ' later.
                gch = GCHandle.Alloc(ent_clone)
                ent_clone.Handle = GCHandle.ToIntPtr(gch)
                ' This resets only the local variable; the allocation stays live through
                ' ent_clone.Handle.
                gch = Nothing
                ' Handle must be set before this call, since AddEntity stores it. Passing Origin
                ' shifts every clone so BlockPrev's Origin becomes (0,0,0) in the new Block.
                bl1.AddEntity(ent_clone, Origin)
            Next
            ' Scale and Origin are assigned directly, not copied component by component.
            .Name = Name
            .Fixscale = Fixscale
            .Scale = Scale
            .FixsHeight = FixsHeight
            .Origin = Origin
            .Cathegory = Cathegory
        End With
        Return bl1
    End Function
    Sub Draw()
        ' An ID of 0 means no display list number, so nothing is compiled.
        If ID = 0 Then Exit Sub
        Gl.glDeleteLists(ID, 1)
        Gl.glNewList(ID, Gl.GL_COMPILE)
        Gl.glPushMatrix()
        Dim scale1 As Vector = New Vector(1, 1, 1)
        If Fixscale = True Then scale1 = Scale * FixsHeight
        For Each ptr1 In Objects
            Dim ent As Entity = ptr1
            Select Case ent.Type
                Case ObjectType.cizgi
                Case ObjectType.cizgi3d
                Case ObjectType.Polyline
                    Dim pol1 As PolyLineObj = ent
                    Gl.glPushMatrix()
                    ' Move changes the entity's stored coordinates; it is not a GL command, so the
                    ' push/pop pair around it leaves only an empty matrix pair in the list.
                    ent.Move(-Origin.X, -Origin.Y, -Origin.Z)
                    Gl.glPopMatrix()
                Case ObjectType.Rectangle, ObjectType.elips
                Case ObjectType.yay, ObjectType.Spline
                Case ObjectType.TextObject
                    Dim text1 As TextObj = ent
                    If text1.AttributeName = ada.adp.BF Then
                        Gl.glPushMatrix()
                        ent.Move(-Origin.X, -Origin.Y, -Origin.Z)
                        Gl.glPopMatrix()
                    Else
                        ' Attribute texts are handled only when ActiveDoc1 reports a value for
                        ' that attribute name; their rotation and height come from the document's
                        ' attribute insert data.
                        Dim attval = ActiveDoc1.B_GetAttributeValue(text1.AttributeName).Value
                        If attval Then
                            Dim val1 = ActiveDoc1.BlockPrevAttIns(text1.AttributeName)
                            Dim rotat1 As Double = 0
                            ' An Angle of 90 gives rotat1 = 90 and text rotation 0. An Angle of 0
                            ' or 200 gives rotat1 = 0, so the text takes TextRotation.
                            If val1.Angle < 180 Then rotat1 = val1.Angle
                            If rotat1 = 0 Then
                                text1.Rotation = val1.TextRotation
                            Else
                                text1.Rotation = 0
                            End If
                            text1.FontSize = CType(val1.TextHeight, Single)
                            Gl.glPushMatrix()
                            ent.Move(-Origin.X, -Origin.Y, -Origin.Z)
                            Gl.glPopMatrix()
                        End If
                    End If
                Case ObjectType.ListTextObject
                Case ObjectType.Hatch
                Case ObjectType.Nokta
                Case ObjectType.Blok
                    Dim ent1 As BlockInsert = ent
                    Gl.glPushMatrix()
                    Gl.glTranslated(ent1.Origin.X, ent1.Origin.Y, ent1.Origin.Z)
                    ' A fixscale of 0 uses the insert's own scale. Otherwise fixscale is divided
                    ' by the active viewport's X scale factor on all three axes, so fixscale 2
                    ' with a factor of 4 gives 0.5.
                    If ent1.fixscale = 0 Then
                        Gl.glScalef(CType(ent1.Scale.X, Single), CType(ent1.Scale.Y, Single), CType(ent1.Scale.Z, Single))
                    Else
                        Gl.glScalef(ent1.fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, ent1.fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X, ent1.fixscale / ActiveDoc1.activePage.activeViewPort.ScaleFactor.X)
                    End If

                    ' Rotations are recorded about X, then Y, then Z.
                    Gl.glRotated(ent1.Angle.X, 1, 0, 0)
                    Gl.glRotated(ent1.Angle.Y, 0, 1, 0)
                    Gl.glRotated(ent1.Angle.Z, 0, 0, 1)
                    ' Only a call to list ent.ID is recorded here; that list must exist when this
                    ' list is executed for the insert to appear.
                    Gl.glCallList(ent.ID)
                    Gl.glPopMatrix()
            End Select

        Next
        Gl.glPopMatrix()
        Gl.glEndList()
    End Sub

    ''' <summary>
    ''' Same extent calculation as Block.bboxupdate, but without a Try, so an exception from any
    ''' entity propagates to the caller.
    ''' </summary>
    Public Sub bboxupdate()

        If Objects.Count > 0 Then
            BBox1.X = 100000000000
            BBox1.Y = 100000000000

            Dim bbox2 As New Vector
            bbox2.X = -100000000000
            bbox2.Y = -100000000000
            For Each ptr1 In Objects
                Dim ent As Entity = ptr1
                Dim pt1 As Vector = New Vector(ent.BOundingBox.X, ent.BOundingBox.Y, 0) - Origin
                Dim pt2 As New Vector
                pt2.X = ent.BOundingBox.X + ent.BOundingBox.Width - Origin.X
                pt2.Y = ent.BOundingBox.Y + ent.BOundingBox.Height - Origin.Y

                If pt1.X < BBox1.X Then BBox1.X = pt1.X
                If pt1.Y < BBox1.Y Then BBox1.Y = pt1.Y
                If pt1.X > bbox2.X Then bbox2.X = pt1.X
                If pt1.Y > bbox2.Y Then bbox2.Y = pt1.Y

                If pt2.X < BBox1.X Then BBox1.X = pt2.X
                If pt2.Y < BBox1.Y Then BBox1.Y = pt2.Y

                If pt2.X > bbox2.X Then bbox2.X = pt2.X
                If pt2.Y > bbox2.Y Then bbox2.Y = pt2.Y

            Next


            Dim xdim As Double = Math.Abs(BBox1.X - bbox2.X)
            Dim ydim As Double = Math.Abs(BBox1.Y - bbox2.Y)
            If xdim < 0.001 Then
                xdim = 0.01
            End If
            If ydim < 0.001 Then
                ydim = 0.01
            End If
            BBoxGen.X = xdim
            BBoxGen.Y = ydim
        End If
    End Sub

End Class
