' Turns points the user has picked into finished drawing entities: attribute definitions, raster
' images, a 50×50 image mesh and several kinds of arc. Every command reads the picked points from
' RibbonSetup.MainForm.CadPolylinePoints, starting at index 1. It takes layer, color, line type
' and weight from ReadActiveLayerStyle and an ID from GetGlID, which is replaced by 0 while
' BlockEditBaslandi is set. It then hands the result to AddEntity. Several arc commands also write
' center, radius and angles into the shared RubberBandPreview.CadEleman before reading them back.
' Every command ends by setting DrawingMode to 0 and replacing CadPolylinePoints with a one-slot
' array, so the next command collects fresh points from index 1.
Namespace App
Partial Module DrawingCommands


    ''' <summary>
    ''' Builds or refreshes the attribute definition named in ObjLib.AttributeForm and stores it in
    ''' MainForm.AttributeCollection under that name. A name not yet in the collection gets a new
    ''' structure copied field by field from the form. An existing name reuses the stored structure
    ''' with its old settings. Either way it gets a new insertion point and a new ID, is stored
    ''' back, and is returned.
    ''' </summary>
    Function CreateAttributeDefinition() As ObjLib.AttributeStructure
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim At As New ObjLib.AttributeStructure
        At.Type = ObjLib.CadObjTypes.ATTDEF
        ' The collection is keyed by attribute name, so this lookup decides between making a new
        ' definition and reusing the stored one.
        If RibbonSetup.MainForm.AttributeCollection.Contains(ObjLib.AttributeForm.AttributeName) = False Then
            At = New ObjLib.AttributeStructure
            At.Type = ObjLib.CadObjTypes.ATTDEF
            At.Name = ObjLib.AttributeForm.AttributeName
            At.DefaultValue = ObjLib.AttributeForm.DefaultValue
            At.Promt = ObjLib.AttributeForm.Promt
            At.TextStyle = ObjLib.AttributeForm.TextStyle
            At.TextJustification = ObjLib.AttributeForm.TextJustification
            At.TextHeight = ObjLib.AttributeForm.TextHeight
            At.TextRotation = ObjLib.AttributeForm.TextRotation
            At.Invisible = ObjLib.AttributeForm.Invisible
            At.Verify = ObjLib.AttributeForm.Verify
            At.Lock = ObjLib.AttributeForm.LockPosition
            At.Constant = ObjLib.AttributeForm.Constant
            At.InsertPt.X = ObjLib.AttributeForm.InsertPt.X
            At.InsertPt.Y = ObjLib.AttributeForm.InsertPt.Y
            At.InsertPt.Z = ObjLib.AttributeForm.InsertPt.Z
            ' Whatever this branch sets for InsertPt is replaced a few lines down, where both
            ' branches receive their final insertion point.
            If ObjLib.AttributeForm.SpecifyOnScreen Then
                At.InsertPt = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            End If
        Else
            At = RibbonSetup.MainForm.AttributeCollection.Item(ObjLib.AttributeForm.AttributeName)
        End If
        ' With on-screen placement the point is the current mouse position; otherwise it is the
        ' point typed on the form, even for a reused definition.
        If ObjLib.AttributeForm.SpecifyOnScreen Then
            At.InsertPt = RibbonSetup.MainForm.newMousePt
        Else
            At.InsertPt = ObjLib.AttributeForm.InsertPt
        End If
        ' A fresh ID is issued on every call, including when an existing definition is reused.
        At.ID = ObjLib.GeometryHelpers.GetGlID()
        ' Removing before adding keeps a single entry per name; adding a duplicate key to the
        ' collection would otherwise fail.
        If RibbonSetup.MainForm.AttributeCollection.Contains(At.Name) Then RibbonSetup.MainForm.AttributeCollection.Remove(At.Name)
        RibbonSetup.MainForm.AttributeCollection.Add(At, At.Name)
        ' Puts the status bar text back to its idle value once the command has finished.
        RibbonSetup.EmptySetting = App.Resources.StringTable.GetStatusText()
        RibbonSetup.MainForm.DrawingMode = 0
        ' Leaves a one-slot array, so index 0 stays unused and the next pick lands at index 1.
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
        Return At

    End Function

    ''' <summary>
    ''' Places the active installed image as a four-corner quad and returns the new entity's Handle.
    ''' With a fixed scale, point 1 (or the fixed origin) is the lower-left corner and the size is
    ''' the pixel size times ImageScale. Otherwise points 1 and 2 are opposite corners and are put
    ''' into min/max order first. The stored corner points are relative to the quad's center, which
    ''' becomes the entity origin.
    ''' </summary>
    Function InsertImage() As IntPtr
        Dim level As ObjLib.Layers = Nothing
        Dim color As ObjLib.AciColor = Nothing
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        ' While a block is being edited the entity gets ID 0 instead of a new global ID; every
        ' command in this module follows the same rule.
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        Dim P1 As New ObjLib.Vector
        Dim P2 As New ObjLib.Vector
        Dim P3 As New ObjLib.Vector
        Dim P4 As New ObjLib.Vector
        ' Pixel width and height of the active image drive both the fixed-scale size and the
        ' aspect correction below.
        Dim imSTC As ObjLib.InstalledImageStructure = RibbonSetup.MainForm.InstalledImages(ObjLib.GeometryHelpers.activeImage)
        P1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        ' The fixed origin only takes effect on the fixed-scale path, because the other path
        ' reloads P1 from the picked point.
        If ObjLib.GeometryHelpers.ImageOriginFix Then
            P1 = ObjLib.GeometryHelpers.ImageOrigin
        End If
        If ObjLib.GeometryHelpers.ImageScaleFix Then
            ' Corners run counterclockwise from lower-left. Example: a 400×200 image at scale 0.5
            ' from (10,10) gives (10,10), (210,10), (210,110), (10,110).
            P2 = P1 + New ObjLib.Vector(imSTC.image.Width * ObjLib.GeometryHelpers.ImageScale, 0, 0)
            P3 = P2 + New ObjLib.Vector(0, imSTC.image.Height * ObjLib.GeometryHelpers.ImageScale, 0)
            P4 = P3 - New ObjLib.Vector(imSTC.image.Width * ObjLib.GeometryHelpers.ImageScale, 0, 0)
        Else
            P1 = RibbonSetup.MainForm.CadPolylinePoints(1).Location
            P2 = RibbonSetup.MainForm.CadPolylinePoints(2).Location
            Dim r As Double = 1
            ' With ImageRatio on, the picked Y extent is multiplied by the X extent divided by
            ' imageWidt_Height before the box is built.
            If ObjLib.GeometryHelpers.ImageRatio Then
                r = (P2.X - P1.X) / ObjLib.GeometryHelpers.imageWidt_Height
            End If
            Dim lenght As ObjLib.Vector = P2 - P1
            P2 = P1 + New ObjLib.Vector(lenght.X, lenght.Y * r)
            ' The ±1e10 starting values are passed by any real coordinate, so the four comparisons
            ' leave the true min and max of P1 and P2 whichever way the user dragged.
            Dim xMin As Double = 1.0E+10
            Dim yMin As Double = 1.0E+10
            Dim xMax As Double = -1.0E+10
            Dim yMax As Double = -1.0E+10
            If P1.X < xMin Then xMin = P1.X
            If P2.X < xMin Then xMin = P2.X
            If P1.Y < yMin Then yMin = P1.Y
            If P2.Y < yMin Then yMin = P2.Y
            If P1.X > xMax Then xMax = P1.X
            If P2.X > xMax Then xMax = P2.X
            If P1.Y > yMax Then yMax = P1.Y
            If P2.Y > yMax Then yMax = P2.Y
            ' Keeping the aspect ratio replaces the picked height with width × pixelHeight /
            ' pixelWidth. Example: corners (0,0) and (200,50) with a 400×200 image give height
            ' 200×200/400 = 100, so yMax becomes 100.
            If ObjLib.GeometryHelpers.ImageRatio Then
                Dim heiht As Double = (xMax - xMin) * imSTC.image.Height / imSTC.image.Width
                yMax = yMin + heiht
            End If
            P1 = New ObjLib.Vector(xMin, yMin)
            P2 = New ObjLib.Vector(xMax, yMin)
            P3 = New ObjLib.Vector(xMax, yMax)
            P4 = New ObjLib.Vector(xMin, yMax)

        End If
        ' The average of the four corners is the rectangle's center; the corner points below are
        ' stored as offsets from it.
        Dim origin As ObjLib.Vector = (P1 + P2 + P3 + P4) / 4
        Dim points(3) As ObjLib.Vector
        points(0) = New ObjLib.Vector(P1.X, P1.Y, P1.Z) - origin
        points(1) = New ObjLib.Vector(P2.X, P2.Y, P2.Z) - origin
        points(2) = New ObjLib.Vector(P3.X, P3.Y, P3.Z) - origin
        points(3) = New ObjLib.Vector(P4.X, P4.Y, P4.Z) - origin

        ' Texture coordinates (0,0), (1,0), (1,1), (0,1) pair with P1..P4 in the same
        ' counterclockwise order, so the whole image stretches across the quad.
        Dim TextCoordinate(3) As ObjLib.Vector
        TextCoordinate(0) = New ObjLib.Vector(0, 0)
        TextCoordinate(1) = New ObjLib.Vector(1, 0)
        TextCoordinate(2) = New ObjLib.Vector(1, 1)
        TextCoordinate(3) = New ObjLib.Vector(0, 1)
        Dim ratio As Double = imSTC.image.Width / imSTC.image.Height
        Dim newIM As New ObjLib.Images(ID, origin, points, TextCoordinate, level, ratio, ObjLib.GeometryHelpers.activeImage, color, lineType, weight)
        ' FixSize follows the ImageRatio setting that was in force when the image was placed.
        If ObjLib.GeometryHelpers.ImageRatio Then
            newIM.FixSize = True
        Else
            newIM.FixSize = False
        End If
        AddEntity(newIM)
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
        RibbonSetup.MainForm.glControlPaint()
        Dim et As ObjLib.Entity = newIM
        ' The return value is the Handle read through the Entity view of the new image.
        Return et.Handle
    End Function


    ''' <summary>
    ''' Builds a test image surface. It overwrites the picked points with a fixed rectangle, samples
    ''' it as a 50×50 grid with random heights and splits each grid cell into two triangles. Texture
    ''' coordinates run from 0 to 1 across the rectangle. The entity is registered in the current
    ''' layer through a GCHandle pointer before it goes to AddEntity.
    ''' </summary>
    Sub CreateImageMesh()
        ' Slots 1–4 are filled with fixed corners, replacing whatever the user picked; slot 1 is
        ' the base corner, slot 2 sets the X extent and slot 4 the Y extent.
        ReDim RibbonSetup.MainForm.CadPolylinePoints(4)
        RibbonSetup.MainForm.CadPolylinePoints(1) = New ObjLib.PolylineVertex()
        RibbonSetup.MainForm.CadPolylinePoints(1).Location = New ObjLib.Vector(4467.41, 286.08, 0.0)
        RibbonSetup.MainForm.CadPolylinePoints(2) = New ObjLib.PolylineVertex()
        RibbonSetup.MainForm.CadPolylinePoints(2).Location = New ObjLib.Vector(7790.49, 286.08, 0.0)
        RibbonSetup.MainForm.CadPolylinePoints(3) = New ObjLib.PolylineVertex()
        RibbonSetup.MainForm.CadPolylinePoints(3).Location = New ObjLib.Vector(7790.49, 2356.67, 0.0)
        RibbonSetup.MainForm.CadPolylinePoints(4) = New ObjLib.PolylineVertex()
        RibbonSetup.MainForm.CadPolylinePoints(4).Location = New ObjLib.Vector(4467.41, 2356.67, 0.0)

        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim currentLayer As ObjLib.Layers = level
        Dim IM As New ObjLib.Images
        Dim leftBottom As New ObjLib.Vector
        ' There are 50 samples per side, giving 2,500 points and 49×49 cells.
        Dim DivCountForLine As Integer = 50
        Dim Count As Integer = 0
        ' Side lengths come from norm2 of the corner differences; the grid step along each side is
        ' that length divided by 49, so the last sample lands at the full length.
        Dim lenght As Double = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm2
        Dim Width As Double = (RibbonSetup.MainForm.CadPolylinePoints(4).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm2
        With IM
            ReDim .Points(DivCountForLine * DivCountForLine - 1)
            For i = 0 To DivCountForLine - 1
                For o = 0 To DivCountForLine - 1
                    ' Points are stored row by row: index = i×50 + o, with o stepping along X and
                    ' i along Y.
                    .Points(Count) = RibbonSetup.MainForm.CadPolylinePoints(1).Location + New ObjLib.Vector(o * lenght / (DivCountForLine - 1), i * Width / (DivCountForLine - 1), 0)
                    ' The height of each point is random, from Rnd scaled to the range 0 up to
                    ' (but not including) 100.
                    .Points(Count).Z = Rnd() * 100
                    leftBottom += .Points(Count)
                    Count += 1
                Next
            Next
            ' Dividing the running sum by 2,500 gives the average of all grid points, so
            ' leftBottom ends up as the grid's centroid rather than a corner.
            leftBottom = leftBottom / (DivCountForLine * DivCountForLine)
            ' Shifting every point by the centroid makes the stored points relative to _origin,
            ' the same layout InsertImage uses.
            For Count = 0 To DivCountForLine * DivCountForLine - 1
                .Points(Count) -= leftBottom
            Next
            ._origin = leftBottom
            .FixSize = False
            .Type = ObjLib.CadObjTypes.IMAGE
            .Ratio = 1.0!
            ._ImageName = ObjLib.GeometryHelpers.activeImage
            .ID = ID
            ._Layer = currentLayer
            .BBoxupdate()
        End With

        ' The triangle array is reset before the loop appends triangles through addTriangles.
        ReDim IM.Triangles(0)
        For i = 0 To DivCountForLine - 2
            For o = 0 To DivCountForLine - 2
                Dim Trg As New ObjLib.TriangleEski
                ' Each cell (i,o) gives two triangles that share the diagonal from its lower-left
                ' to its upper-right corner. Example: cell (0,0) gives (0,1,51) and (51,50,0).
                Trg.P1 = i * DivCountForLine + o
                Trg.P2 = i * DivCountForLine + o + 1
                Trg.P3 = (i + 1) * DivCountForLine + o + 1
                IM.addTriangles(Trg)
                Dim Trg2 As New ObjLib.TriangleEski
                Trg2 = New ObjLib.TriangleEski
                Trg2.P1 = (i + 1) * DivCountForLine + o + 1
                Trg2.P2 = (i + 1) * DivCountForLine + o
                Trg2.P3 = i * DivCountForLine + o
                IM.addTriangles(Trg2)
                Trg2 = New ObjLib.TriangleEski
            Next
        Next
        ' Texture coordinates use differences from Points(0), the grid corner where i and o are
        ' both 0, so the centroid shift cancels out. Dividing by the side lengths maps the grid
        ' onto 0..1 in both directions.
        ReDim IM.TextCoordinate(IM.Points.Count - 1)
        For Count = 0 To IM.Points.Count - 1
            IM.TextCoordinate(Count) = New ObjLib.Vector
            IM.TextCoordinate(Count).X = (IM.Points(Count).X - IM.Points(0).X) / lenght
            IM.TextCoordinate(Count).Y = (IM.Points(Count).Y - IM.Points(0).Y) / Width
        Next
        ' The GCHandle keeps IM reachable from unmanaged memory; its IntPtr serves both as the
        ' layer's entity reference and as the entity's Handle.
        Dim imageHandle As New System.Runtime.InteropServices.GCHandle()
        imageHandle = System.Runtime.InteropServices.GCHandle.Alloc(IM)
        currentLayer.CollectionEntities.Add(System.Runtime.InteropServices.GCHandle.ToIntPtr(imageHandle))
        CType(IM, ObjLib.Entity).Handle = System.Runtime.InteropServices.GCHandle.ToIntPtr(imageHandle)
        ' Clearing the local structure does not free the handle, so the allocation stays live
        ' behind the stored pointer.
        imageHandle = Nothing
        AddEntity(IM)
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
        RibbonSetup.MainForm.glControlPaint()
    End Sub

    ''' <summary>
    ''' Commits a circle or arc whose geometry was already computed into
    ''' RubberBandPreview.CadEleman; no picked points are read here.
    ''' </summary>
    Sub DrawCircle()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        ' Center, radius and start/end angles are copied unchanged from the preview entity.
        AddEntity(New ObjLib.Arc(2, ID, RubberBandPreview.CadEleman.Center, RubberBandPreview.CadEleman._Radius, RubberBandPreview.CadEleman._StartAngle, RubberBandPreview.CadEleman._EndAngle, level, color, lineType, weight))
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub
    ''' <summary>
    ''' Point 2 is the center. Point 1 sets the radius and the start direction, and point 3 sets
    ''' only the end direction, whatever its distance. Both angles come from GetAngle against the +X
    ''' axis and are turned from degrees into radians.
    ''' </summary>
    Sub DrawArcFromPointAngles()

        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim center As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        Dim vectorIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - center
        Dim VectorBitis As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(3).Location - center
        Dim uzunluk As Double = vectorIlk.Lenght
        Dim angleIlk As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), vectorIlk.norm) * Math.PI / 180)
        Dim angleBit As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), VectorBitis.norm) * Math.PI / 180)
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        ' The arc is placed on the Z = 0 plane, whatever the picked Z of the center.
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), uzunluk, angleIlk, angleBit, level, color, lineType, weight))

        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

    ''' <summary>
    ''' Same as DrawArcFromPointAngles, except that the direction of point 3 from the center is
    ''' added to the start angle as a sweep.
    ''' </summary>
    Sub DrawArcFromPointSweep()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim center As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        Dim vectorIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - center
        Dim VectorBitis As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(3).Location - center
        Dim uzunluk As Double = vectorIlk.Lenght
        Dim angleIlk As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), vectorIlk.norm) * Math.PI / 180)
        ' Example: with point 1 at 90° and point 3 at 45° from the center, start is π/2 and end is
        ' π/2 + π/4 = 3π/4.
        Dim angleBit As Double = angleIlk + (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), VectorBitis.norm) * Math.PI / 180)
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), uzunluk, angleIlk, angleBit, level, color, lineType, weight))
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

    ''' <summary>
    ''' Point 2 is the center and point 1 the start on the circle. The distance from point 1 to
    ''' point 3 is treated as a chord, and the chord's subtended angle becomes the sweep. Ctrl
    ''' (ctrltBasili) swaps start and end.
    ''' </summary>
    Sub DrawArcByBulge()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim center As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location
        Dim vectorIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - center
        Dim uzunluk As Double = vectorIlk.Lenght
        Dim angleIlk As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), vectorIlk.norm) * Math.PI / 180)
        ' Chord over diameter is the sine of half the subtended angle. Example: radius 10, chord
        ' 10 gives 0.5, Asin gives π/6 and the sweep is π/3.
        Dim sinus As Double = (RibbonSetup.MainForm.CadPolylinePoints(1).Location - RibbonSetup.MainForm.CadPolylinePoints(3).Location).Lenght / (2 * uzunluk)
        ' A chord longer than the diameter has no arc; nothing is added, but the drawing state is
        ' still reset below.
        If sinus <= 1.0! Then
            Dim angleBit As Double = angleIlk + (Math.Asin(sinus) * 2)
            If RibbonSetup.MainForm.ctrltBasili Then
                Dim dum As Double = angleBit
                angleBit = angleIlk
                angleIlk = dum
            End If
            ReadActiveLayerStyle(level, color, lineType, weight)
            Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
            If RibbonSetup.MainForm.BlockEditBaslandi = True Then
                ID = 0
            End If
            AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), uzunluk, angleIlk, angleBit, level, color, lineType, weight))
        End If
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

    ''' <summary>
    ''' Arc from point 1 to point 2 whose center lies on the perpendicular bisector of that chord.
    ''' Point 3's direction from point 1, measured against the chord, sets how far along the
    ''' bisector the center sits. The results pass through RubberBandPreview.CadEleman before the
    ''' arc is created from them.
    ''' </summary>
    Sub DrawFilletArc()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim MD As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim orta As ObjLib.Vector = (RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2
        ' Crossing the chord direction with +Z and negating gives a unit vector perpendicular to
        ' the chord in the XY plane.
        Dim normal As ObjLib.Vector = MD.crossProduct(MD.norm, New ObjLib.Vector(0, 0, 1)) * -1
        Dim angle As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), MD.norm) * Math.PI / 180)
        ' angle2 is the angle of point 3 seen from point 1, minus the chord's angle, both in
        ' radians.
        Dim angle2 As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm) * Math.PI / 180) - angle

        ' Distance from the chord midpoint to the center is half the chord divided by
        ' tan(angle2/2). When angle2 is 0, Tan returns 0 and the Double division gives an infinite
        ' distance.
        Dim mesafe As Double = (MD.Lenght / 2) / Math.Tan(angle2 / 2)
        RubberBandPreview.CadEleman.Center = orta + (normal * mesafe)
        ' Start and end angles are measured from the new center to point 1 and point 2; the radius
        ' uses the distance to point 2.
        RubberBandPreview.CadEleman._StartAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), RibbonSetup.MainForm.CadPolylinePoints(1).Location - RubberBandPreview.CadEleman.Center) * Math.PI / 180)
        RubberBandPreview.CadEleman._EndAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.CadEleman.Center) * Math.PI / 180)
        RubberBandPreview.CadEleman._Radius = (RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.CadEleman.Center).Lenght
        Dim center As ObjLib.Vector = RubberBandPreview.CadEleman.Center
        Dim r As Double = RubberBandPreview.CadEleman._Radius
        Dim start As Double = RubberBandPreview.CadEleman._StartAngle
        Dim [end] As Double = RubberBandPreview.CadEleman._EndAngle

        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), r, start, [end], level, color, lineType, weight))
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub
    ''' <summary>
    ''' Arc through points 1 and 2, bowed toward the side set by point 3's direction from point 1.
    ''' The method builds a third point on the chord's perpendicular bisector and passes all three
    ''' to FindCircleFrom3p. It then reads center, radius and angles back from the preview entity.
    ''' </summary>
    Sub DrawArcThroughThreePoints()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim MD As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim MD2 As ObjLib.Vector = (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location).norm
        Dim angle As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), MD.norm) * Math.PI / 180)
        Dim angle2 As Double = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), MD2) * Math.PI / 180) - angle
        Dim orta As ObjLib.Vector = (RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2
        ' The offset from the chord midpoint is half the chord times tan(angle2/2), so a larger
        ' angle between the chord and point 3 pushes the middle point further out.
        Dim mesafe As Double = (MD.Lenght / 2) * Math.Tan(angle2 / 2)
        Dim outerC As New ObjLib.Vector(0, 0, -1)
        Dim basis As New ObjLib.Vector
        basis = MD.norm
        Dim normal As New ObjLib.Vector
        ' Crossing the chord direction with −Z gives the in-plane perpendicular along which the
        ' middle point is moved.
        normal = normal.crossProduct(basis, outerC)
        Dim orta2 As New ObjLib.Vector
        orta2.X = orta.X + mesafe * normal.X
        orta2.Y = orta.Y + mesafe * normal.Y
        ' orta2 keeps Z = 0, since only its X and Y are set; FindCircleFrom3p fills Center,
        ' _Radius, _StartAngle and _EndAngle on the preview entity.
        RubberBandPreview.CadEleman.FindCircleFrom3p(RibbonSetup.MainForm.CadPolylinePoints(1).Location, orta2, RibbonSetup.MainForm.CadPolylinePoints(2).Location)
        Dim center As ObjLib.Vector = RubberBandPreview.CadEleman.Center
        Dim r As Double = RubberBandPreview.CadEleman._Radius
        Dim start As Double = RubberBandPreview.CadEleman._StartAngle
        Dim [end] As Double = RubberBandPreview.CadEleman._EndAngle


        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), r, start, [end], level, color, lineType, weight))
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub
    ''' <summary>
    ''' Arc through points 1 and 2 with its radius taken from the distance between points 2 and 3.
    ''' The center lies on the chord's perpendicular bisector. Ctrl (ctrltBasili) moves the center
    ''' to the other side and swaps the angles.
    ''' </summary>
    Sub DrawArcByRadiusThroughPoints()

        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        Dim orta As ObjLib.Vector = (RibbonSetup.MainForm.CadPolylinePoints(2).Location + RibbonSetup.MainForm.CadPolylinePoints(1).Location) / 2

        Dim MD As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RibbonSetup.MainForm.CadPolylinePoints(1).Location

        Dim yariCap As Double = (RibbonSetup.MainForm.CadPolylinePoints(3).Location - RibbonSetup.MainForm.CadPolylinePoints(2).Location).Lenght
        Dim normal As ObjLib.Vector
        ' A radius shorter than half the chord cannot reach both ends; then nothing is added,
        ' though the drawing state is still reset.
        If yariCap >= (MD.Lenght / 2) Then
            normal = normal.crossProduct(MD.norm, New ObjLib.Vector(0, 0, -1))
            Dim lenght2 As Double = (MD.Lenght / 2)
            ' The center's distance from the midpoint follows Pythagoras. Example: chord 6 and
            ' radius 5 give sqrt(25 − 9) = 4.
            Dim target As Double = Math.Sqrt((yariCap * yariCap) - (lenght2 * lenght2))

            RubberBandPreview.CadEleman._Radius = yariCap
            RubberBandPreview.CadEleman.Center = orta + (target * normal)
            ' With Ctrl held the center is mirrored across the chord, which picks the other of the
            ' two circles through both points.
            If (RibbonSetup.MainForm.ctrltBasili = True) Then
                RubberBandPreview.CadEleman.Center = orta - (target * normal)
            End If
            Dim angleIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(1).Location - RubberBandPreview.CadEleman.Center
            Dim angleBit As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.CadEleman.Center
            RubberBandPreview.CadEleman._StartAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleIlk.norm) * Math.PI / 180)
            RubberBandPreview.CadEleman._EndAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleBit.norm) * Math.PI / 180)
            ' After mirroring, start and end are swapped as well.
            If (RibbonSetup.MainForm.ctrltBasili = True) Then
                Dim dum As Double = RubberBandPreview.CadEleman._EndAngle
                RubberBandPreview.CadEleman._EndAngle = RubberBandPreview.CadEleman._StartAngle
                RubberBandPreview.CadEleman._StartAngle = dum
            End If
            Dim center As ObjLib.Vector = RubberBandPreview.CadEleman.Center
            Dim r As Double = RubberBandPreview.CadEleman._Radius
            Dim start As Double = RubberBandPreview.CadEleman._StartAngle
            Dim [end] As Double = RubberBandPreview.CadEleman._EndAngle

            ReadActiveLayerStyle(level, color, lineType, weight)
            Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
            If RibbonSetup.MainForm.BlockEditBaslandi = True Then
                ID = 0
            End If
            AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), r, start, [end], level, color, lineType, weight))
        End If
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

    ''' <summary>
    ''' Point 1 is the center. Point 2 sets the radius and the start direction, and point 3 sets
    ''' only the end direction. The values go through the preview entity before the arc is created.
    ''' </summary>
    Sub DrawArcCenterThroughPoints()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        RubberBandPreview.CadEleman.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim angleIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.CadEleman.Center
        Dim angleBit As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(3).Location - RubberBandPreview.CadEleman.Center
        ' Only point 2's distance sets the radius; point 3 may lie at any distance.
        RubberBandPreview.CadEleman._Radius = angleIlk.Lenght
        RubberBandPreview.CadEleman._StartAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleIlk.norm) * Math.PI / 180)
        RubberBandPreview.CadEleman._EndAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleBit.norm) * Math.PI / 180)

        Dim center As ObjLib.Vector = RubberBandPreview.CadEleman.Center
        Dim r As Double = RubberBandPreview.CadEleman._Radius
        Dim start As Double = RubberBandPreview.CadEleman._StartAngle
        Dim [end] As Double = RubberBandPreview.CadEleman._EndAngle

        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), r, start, [end], level, color, lineType, weight))

        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

    ''' <summary>
    ''' Like DrawArcCenterThroughPoints, except that point 3's direction from the center is added to
    ''' the start angle as a sweep rather than used as the end angle.
    ''' </summary>
    Sub DrawArcCenterSweepAngle()
        Dim level As ObjLib.Layers = Nothing
        Dim color As New ObjLib.AciColor
        Dim lineType As ObjLib.CizgiTipi = Nothing
        Dim weight As ObjLib.LineWeight = ObjLib.LineWeight.LwUnDefined
        RubberBandPreview.CadEleman.Center = RibbonSetup.MainForm.CadPolylinePoints(1).Location
        Dim angleIlk As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(2).Location - RubberBandPreview.CadEleman.Center
        Dim angleBit As ObjLib.Vector = RibbonSetup.MainForm.CadPolylinePoints(3).Location - RubberBandPreview.CadEleman.Center
        RubberBandPreview.CadEleman._Radius = angleIlk.Lenght
        RubberBandPreview.CadEleman._StartAngle = (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleIlk.norm) * Math.PI / 180)
        ' Example: start at π/4 and point 3 at π/2 from +X give an end angle of 3π/4.
        RubberBandPreview.CadEleman._EndAngle = RubberBandPreview.CadEleman._StartAngle + (ObjLib.GeometryHelpers.GetAngle(New ObjLib.Vector(1, 0, 0), angleBit.norm) * Math.PI / 180)
        Dim center As ObjLib.Vector = RubberBandPreview.CadEleman.Center
        Dim r As Double = RubberBandPreview.CadEleman._Radius
        Dim start As Double = RubberBandPreview.CadEleman._StartAngle
        Dim [end] As Double = RubberBandPreview.CadEleman._EndAngle
        ReadActiveLayerStyle(level, color, lineType, weight)
        Dim ID As Integer = ObjLib.GeometryHelpers.GetGlID
        If RibbonSetup.MainForm.BlockEditBaslandi = True Then
            ID = 0
        End If
        AddEntity(New ObjLib.Arc(2, ID, New ObjLib.Vector(center.X, center.Y, 0), r, start, [end], level, color, lineType, weight))

        ' DrawingMode_alt is cleared together with DrawingMode, just as in the other arc commands.
        RibbonSetup.MainForm.DrawingMode = 0
        RibbonSetup.MainForm.DrawingMode_alt = 0
        RibbonSetup.MainForm.CadPolylinePoints = New ObjLib.PolylineVertex(0) {}
    End Sub

End Module
End Namespace
