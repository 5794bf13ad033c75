Imports System.Runtime.InteropServices
Imports ObjLib
Imports CadTools.StringTable

Partial Public Class DxfSave2007


    Public Sub dxfsaveEntities(ByVal file As IO.StreamWriter)

        ' All entities of model space, stepped through layer by layer.
        ' Each entity type has its own sub; the items common to all entities are written by dxfSaveEntities_common.

        file.WriteLine(SectionMarkerCode)
        ' Everything written until the section end belongs to this entities section.
        file.WriteLine(SectionStart)
        file.WriteLine(SectionNameCode)
        file.WriteLine(EntitiesSectionName)
        ' Footer takes its handle before the style loop, so its handle comes before every
        ' multiline style handle.
        Footer = NextHandle()

        'give each multiline style a new handle
        Dim LCol As New Collection
        ' The style collection is read as 1-based, from 1 to its Count.
        For styleIndex As Object = 1 To CallByName(CallByName(_document, MLineStylesName, CallType.Get), CountName, CallType.Get)
            Dim ltype As MultilineStructure = CType(CallByName(_document, MLineStylesName, CallType.Get, styleIndex), MultilineStructure)
            ltype.handle = NextHandle()

            ' The Visual Basic Collection is keyed by style name, so two styles with the same name
            ' raise an error on Add.
            LCol.Add(ltype, ltype.Name)
        Next
        ' Replaces the document's style collection with the rebuilt one, so the new handles stay
        ' with the document after saving.
        CallByName(_document, MLineStylesName, CallType.Set, LCol)
        '
        ' Modelspace entities
        '
        For Each LayerGroup As ObjLib.Layers In CallByName(CallByName(_document, ModelSpaceName, CallType.Get), LayersName, CallType.Get)        'Loops through each layer and its contents

            ' The list holds GCHandle pointers. This loop only reads Target and does not free the
            ' handles.
            For Each entityPtr As IntPtr In LayerGroup.CollectionEntities
                Dim Ent1 As GCHandle = GCHandle.FromIntPtr(entityPtr)
                Dim Ent As Entity = DirectCast(Ent1.Target, Entity)
                Select Case Ent.Type
                    Case 1 : dxfsaveEntities_LINE(file, Ent)
                    Case 3 : dxfsaveEntities_LWPOLYLINE(file, Ent)
                    Case 44 : dxfsaveEntities_ARC(file, Ent)
                    Case 4 : dxfsaveEntities_CIRCLE(file, Ent)
                    Case 45 : dxfsaveEntities_ELLIPSE(file, Ent)
                    Case 2 : dxfsaveEntities_POINT(file, Ent)
                    Case 14 : dxfsaveEntities_SPLINE(file, Ent)
                    Case 13 : dxfsaveEntities_MLINE(file, Ent)
                    Case 7 : dxfsaveEntities_TEXT(file, Ent)
                    Case 8 : dxfsaveEntities_MTEXT(file, Ent)
                    Case 41 : dxfsaveEntities_RAY(file, Ent)
                    Case 42 : dxfsaveEntities_XLINE(file, Ent)
                    Case 9 : dxfsaveEntities_INSERT(file, Ent)
                    Case 10 : dxfsaveEntities_HATCH(file, Ent)
                    Case 18
                        ' Target is cast to Leader, so every type 18 entity must be a Leader.
                        ' TypeAlt 0 writes a leader, and any other value writes a dimension.
                        If (DirectCast(Ent1.Target, Leader).TypeAlt = 0) Then
                            dxfsaveEntities_LEADER(file, Ent)
                        Else
                            dxfsaveEntities_DIMENSION(file, Ent)
                        End If
                    Case 19, 190, 191, 192, 193
                        dxfsaveEntities_DIMENSION(file, Ent)
                    ' These types write nothing. Any type not listed in this Select also writes
                    ' nothing.
                    Case 5, 6, 11, 12, 15, 16, 17, 43

                End Select


            Next            ' save entities in each layer
        Next

        ' Closes the section opened at the top. It must come after the last layer.
        file.WriteLine(SectionMarkerCode)
        file.WriteLine(SectionEnd)
    End Sub

    Public Sub dxfsaveEntities_LINE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)

        ' The common header must come first, and the class marker below must follow it directly.
        dxfSaveEntities_common(file, Ent1, ent_Line)


        Dim temp1 As Line = Ent1
        Dim temp1pt1 As Vector = temp1.StartPt  ' pick up the start point of line and end point
        Dim temp1pt2 As Vector = temp1.EndPt
        ' The base point is added only while IsDirty is False. Otherwise the points are written
        ' exactly as stored.
        If Me.IsDirty = False Then
            temp1pt1 += CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)
            temp1pt2 += CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)
        End If

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Line)
        file.WriteLine(c10) ' Start X
        ' Swaps the local decimal separator for the DXF one in the culture-formatted number. With
        ' "," and "." this turns 1,5 into 1.5.
        file.WriteLine(Replace(temp1pt1.X.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c20) ' start Y
        file.WriteLine(Replace(temp1pt1.Y.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c30) 'start Z
        file.WriteLine(Replace(temp1pt1.Z.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c11) ' End X
        file.WriteLine(Replace(temp1pt2.X.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c21) ' End Y
        file.WriteLine(Replace(temp1pt2.Y.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c31) ' Z
        file.WriteLine(Replace(temp1pt2.Z.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

    End Sub

    Public Sub dxfsaveEntities_ARC(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)

        dxfSaveEntities_common(file, Ent1, ent_Arc)

        ' Dim As Arc converts the passed Entity, so the caller must pass an Arc.
        Dim temp1 As Arc = Ent1    ' typecast get the pointer into native entity
        Dim temp1pt1 As Vector = temp1.Center   ' pick up the center point
        If Me.IsDirty = False Then
            temp1pt1 += CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)
        End If

        ' An arc is written as circle data first (center, radius, extrusion), then the arc class
        ' with its angles. This follows the DXF arc layout.
        file.WriteLine(code_Class) '  Class Name 

        file.WriteLine(class_Circle)

        file.WriteLine(ThicknessCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(PointXCode) ' center X
        file.WriteLine(Replace(temp1pt1.X.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(PointYCode) ' center Y
        file.WriteLine(Replace(temp1pt1.Y.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(PointZCode)
        file.WriteLine(Replace(temp1pt1.Z.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(c40) ' radius
        file.WriteLine(Replace(temp1._Radius.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        ' A fixed extrusion direction is written for every arc, whatever the entity holds.
        file.WriteLine(ExtrusionXCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionYCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionZCode)
        file.WriteLine(c1)

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Arc)
        file.WriteLine(c50)
        ' Radians to degrees, with one wrap past 360. For example, 7π/3 gives 420, written as 60.
        ' Exactly 360 stays 360. A value of 720 or more is reduced only once, and negative angles
        ' pass unchanged.
        Dim tempang As Double = (temp1._StartAngle * 180) / Math.PI
        If tempang > 360 Then tempang -= 360
        file.WriteLine(Replace(tempang.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c51)
        tempang = (temp1._EndAngle * 180) / Math.PI
        If tempang > 360 Then tempang -= 360
        file.WriteLine(Replace(tempang.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
    End Sub

    Public Sub dxfsaveEntities_CIRCLE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)


        dxfSaveEntities_common(file, Ent1, ent_Circle)

        Dim temp1 As Circle = Ent1

        Dim temp1pt1 As Vector = temp1.Center  ' pick up the center point into temp vector object
        If Me.IsDirty = False Then
            temp1pt1 += CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)    ' adjust any offset there may be .
        End If


        ' code output per item
        file.WriteLine(code_Class) '  Class Name 

        file.WriteLine(class_Circle)

        file.WriteLine(ThicknessCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(PointXCode) ' Save X
        file.WriteLine(Replace(temp1pt1.X.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(PointYCode) ' Save Y
        file.WriteLine(Replace(temp1pt1.Y.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(PointZCode) ' save z 
        file.WriteLine(Replace(temp1pt1.Z.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(c40) ' radius
        file.WriteLine(Replace(temp1._radius.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        ' A fixed extrusion direction is written for every circle, whatever the entity holds.
        file.WriteLine(ExtrusionXCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionYCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionZCode)
        file.WriteLine(c1)

    End Sub

    Public Sub dxfsaveEntities_ELLIPSE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)


        dxfSaveEntities_common(file, Ent1, ent_Ellipse)

        Dim temp1 As Ellipse = Ent1  ' typecast get the pointer into native entity
        Dim temp1pt1 As Vector = Nothing ' offset added to the center point
        If Me.IsDirty = False Then
            ' The base point is kept apart here and added to each center coordinate as it is
            ' written.
            temp1pt1 = CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)    ' adjust any offset there may be .
        End If

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Ellipse)


        file.WriteLine(PointXCode)
        file.WriteLine(Replace((temp1.m_center.X + temp1pt1.X).ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(PointYCode)
        file.WriteLine(Replace((temp1.m_center.Y + temp1pt1.Y).ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(PointZCode)
        file.WriteLine(Replace((temp1.m_center.Z + temp1pt1.Z).ToString, LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(SecondXCode)
        ' The major axis endpoint is written as half of m_MajorAxisPt. For example, (10,0,0) is
        ' written as (5,0,0).
        file.WriteLine(Replace(temp1.m_MajorAxisPt.X * CDbl(0.5.ToString), LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(SecondYCode)
        file.WriteLine(Replace(temp1.m_MajorAxisPt.Y * CDbl(0.5.ToString), LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(SecondZCode)
        file.WriteLine(Replace(temp1.m_MajorAxisPt.Z * CDbl(0.5.ToString), LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(ExtrusionXCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionYCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ExtrusionZCode)
        file.WriteLine(c1)

        file.WriteLine(c40)
        ' Code 40 receives Ratio doubled. For example, 0.25 is written as 0.5.
        file.WriteLine(Replace(temp1.Ratio * CDbl(2.ToString), LocalDecimalSeparator, DxfDecimalSeparator))

        file.WriteLine(c41)
        ' Unlike the arc angles, these parameters are written as stored, with no degree
        ' conversion.
        file.WriteLine(Replace(temp1.m_startAngle.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        file.WriteLine(c42)
        file.WriteLine(Replace(temp1.m_endAngle.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
    End Sub

    Public Sub dxfsaveEntities_LWPOLYLINE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)

        '  From Spec:   This entity type is an optimized 2D polyline entity having planar orientation.
        'And supports vertex bulges.It is intended to supplant the DXF heavyweight
        'POLYLINE entity(which tends to consume a lot of disk space) for most purposes.
        'LWPOLYLINE entities define the following structure:
        'LWPOLYLINE Bulges

        'A vertex can have an associated bulge used to form an arc segment between the
        'vertex and the next vertex. The bulge is the tangent of one fourth the included
        'angle for an arc segment, made negative if the arc goes clockwise from the start
        'point to the end point; a bulge of 0 indicates a straight segment, and a bulge of 1 is
        'a semicircle.Group code 42 indicates bulge


        dxfSaveEntities_common(file, Ent1, ent_LWpolyline)

        Dim temp1 As PolyLineObj = Ent1  ' typecast get the pointer into native entity
        Dim temp1pt1 As Vector  ' offset added to each vertex
        If Me.IsDirty = False Then
            ' The base point is kept apart here and added to each vertex as it is written.
            temp1pt1 = CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)    ' adjust any offset there may be .
        End If

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(code_LwPoly)  'polyline entity

        file.WriteLine(c90) ' VertexCount	Number of vertices
        ' The vertex count must equal the number of code 10/20 pairs written by the loop below.
        file.WriteLine(temp1.Points.Count) ' number of points

        file.WriteLine(c70)
        ' group codes will vary depending on closed or not and also bulge 

        ' 'One is added to this value if the lightweight polyline is closed.'

        If temp1.Closed = True Then
            ' Under code 70, ClosedFlag marks a closed polyline and c0 an open one.
            file.WriteLine(ClosedFlag)   ' closed
        Else
            file.WriteLine(c0)  ' open
        End If

        ' Constant width (optional;default = 0); not present if a variable width
        '      'Code 43 is used. Some CAD products write this value as a tiny
        '     ' negative number, as small as -1.0e-38. Should read such
        'values as zero.
        'Variable length whether global width is present

        Dim BW As Double = temp1.Points(0).StartWidth
        Dim vary As Boolean = False
        ' Compares both StartWidth and EndWidth. If every start and end width matches the first
        ' start width, one global width is written and the per-vertex widths are left out. For
        ' example, widths 0.5, 0.5, 0.5 give a single global 0.5.
        For i As Integer = 0 To temp1.Points.Count - 1
            If temp1.Points(i).StartWidth <> BW OrElse temp1.Points(i).EndWidth <> BW Then vary = True : Exit For
        Next
        If vary = False Then
            file.WriteLine(code_LwPoly_GLBWidth)  '  Global width
            file.WriteLine(Replace(BW.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
        End If

        ' Vertex data; one or more repetitions, one per vertex

        ' Vertex location (in OCS when 210 is non-0, otherwise WCS)
        '210/220/230 Extrusion direction(optional; default = 0,0,1)
        'DWG: 3BD (10) 3BD (210)
        ' DXF: X/Y value on code 10/20 (East/North), in OCS
        'if group code 38 is present

        For i As Integer = 0 To temp1.Points.Count - 1
            file.WriteLine(c10)
            ' Only X and Y are written, so the Z of each vertex location is not saved.
            file.WriteLine(Replace((temp1.Points(i).Location.X + temp1pt1.X).ToString, LocalDecimalSeparator, DxfDecimalSeparator))

            file.WriteLine(c20)
            file.WriteLine(Replace((temp1.Points(i).Location.Y + temp1pt1.Y).ToString, LocalDecimalSeparator, DxfDecimalSeparator))

            ' A zero bulge is a straight segment, so the code is written only for arc segments.
            If temp1.Points(i).Bulge <> 0 Then
                file.WriteLine(code_LwPoly_Bulge) ' bulge
                file.WriteLine(Replace(temp1.Points(i).Bulge.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
            End If
            ' Start and end widths go out per vertex only when no global width was written, so a
            ' width is never written twice.
            If vary = True Then

                file.WriteLine(code_LwPoly_SW) ' start width code
                file.WriteLine(Replace(temp1.Points(i).StartWidth.ToString, LocalDecimalSeparator, DxfDecimalSeparator))
                file.WriteLine(code_LwPoly_EW) ' end width code
                file.WriteLine(Replace(temp1.Points(i).EndWidth.ToString, LocalDecimalSeparator, DxfDecimalSeparator))

            End If
        Next

    End Sub

    Public Sub dxfsaveEntities_3DFACE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)

        ' The face writes its own header from constants instead of calling dxfSaveEntities_common,
        ' so its handle and owner never come from the entity.
        file.WriteLine(c0)
        file.WriteLine(Ent_3dface)
        file.WriteLine(HandleCode)
        file.WriteLine(Face3dHandle)
        file.WriteLine(OwnerCode)
        file.WriteLine(OwnerHandle)
        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Entity)
        file.WriteLine(LayerCode)
        file.WriteLine(c0)
        file.WriteLine(PropertyCode)
        file.WriteLine(Face3dProperty)
        file.WriteLine(LinetypeCode)
        file.WriteLine(LinetypeValue)
        file.WriteLine(c370) 'lineweight
        file.WriteLine(LineweightDefault)
        file.WriteLine(ScaleCode)
        file.WriteLine(ScaleValue)
        file.WriteLine(OptionCode1)
        file.WriteLine(c1)
        file.WriteLine(OptionCode2)
        file.WriteLine(c0)

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_3dFace)

        ' first corner x,y,z
        file.WriteLine(PointXCode)
        file.WriteLine(Face3dX)
        file.WriteLine(PointYCode)
        file.WriteLine(Face3dY1)
        file.WriteLine(PointZCode)
        file.WriteLine(ZeroValue)

        ' second corner x,y,z
        file.WriteLine(SecondXCode)
        file.WriteLine(Face3dX2)
        file.WriteLine(SecondYCode)
        file.WriteLine(Face3dY2)
        file.WriteLine(SecondZCode)
        file.WriteLine(ZeroValue)

        ' third corner x,y,z
        file.WriteLine(ThirdXCode)
        file.WriteLine(Face3dX3)
        file.WriteLine(ThirdYCode)
        file.WriteLine(Face3dY3)
        file.WriteLine(ThirdZCode)
        file.WriteLine(ZeroValue)

        ' fourth corner x,y,z
        file.WriteLine(FourthXCode)
        ' The fourth corner X repeats the first corner's X constant.
        file.WriteLine(Face3dX)
        file.WriteLine(FourthYCode)
        file.WriteLine(Face3dY4)
        file.WriteLine(FourthZCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(EdgeFlagCode)
        file.WriteLine(c0)

    End Sub

    Public Sub dxfsaveEntities_SOLID2D(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)

        ' The solid writes its own header from constants, like the 3D face, and none of its
        ' corners come from the entity.
        file.WriteLine(c0)
        file.WriteLine(Ent_Solid)
        file.WriteLine(HandleCode)
        file.WriteLine(SolidHandle)
        file.WriteLine(OwnerCode)
        file.WriteLine(OwnerHandle)
        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Entity)
        file.WriteLine(LayerCode)
        file.WriteLine(c0)
        file.WriteLine(PropertyCode)
        file.WriteLine(SolidProperty)
        file.WriteLine(LinetypeCode)
        file.WriteLine(LinetypeValue)
        file.WriteLine(SolidExtraCode)
        file.WriteLine(SolidExtraValue)
        file.WriteLine(c370) 'lineweight
        file.WriteLine(LineweightDefault)
        file.WriteLine(ScaleCode)
        file.WriteLine(ScaleValue)
        file.WriteLine(OptionCode1)
        file.WriteLine(c1)
        file.WriteLine(OptionCode2)
        file.WriteLine(c0)

        file.WriteLine(code_Class) '  Class Name 
        file.WriteLine(class_Solid)

        ' first corner x,y,z
        file.WriteLine(PointXCode)
        file.WriteLine(SolidX1)
        file.WriteLine(PointYCode)
        file.WriteLine(SolidY1)
        file.WriteLine(PointZCode)
        file.WriteLine(ZeroValue)

        ' second corner x,y,z
        file.WriteLine(SecondXCode)
        file.WriteLine(SolidX2)
        file.WriteLine(SecondYCode)
        file.WriteLine(SolidY2)
        file.WriteLine(SecondZCode)
        file.WriteLine(ZeroValue)

        ' third corner x,y,z
        file.WriteLine(ThirdXCode)
        file.WriteLine(SolidX3)
        file.WriteLine(ThirdYCode)
        file.WriteLine(SolidY3)
        file.WriteLine(ThirdZCode)
        file.WriteLine(ZeroValue)

        ' fourth corner x,y,z
        file.WriteLine(FourthXCode)
        file.WriteLine(SolidX4)
        file.WriteLine(FourthYCode)
        file.WriteLine(SolidY4)
        file.WriteLine(FourthZCode)
        file.WriteLine(ZeroValue)

        file.WriteLine(ThicknessCode)
        file.WriteLine(ZeroValue)

        ' A fixed extrusion direction is written for every solid.
        file.WriteLine(ExtrusionXCode)
        file.WriteLine(ZeroValue)
        file.WriteLine(ExtrusionYCode)
        file.WriteLine(ZeroValue)
        file.WriteLine(ExtrusionZCode)
        file.WriteLine(c1)

    End Sub

End Class
