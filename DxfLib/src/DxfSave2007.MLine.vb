Imports ObjLib

Partial Public Class DxfSave2007

    ''' <summary>
    ''' Writes a multiline as an MLINE entity. Its style is referenced by the handle dxfsaveEntities gave the
    ''' document's styles before the entities were written. Each vertex gets the direction of the segment
    ''' starting there and its miter; each style element gets its distance from the vertex along the miter.
    ''' </summary>
    Public Sub dxfsaveEntities_MLINE(ByVal file As IO.StreamWriter, ByVal Ent1 As Entity)
        dxfSaveEntities_common(file, Ent1, "MLINE")
        Dim ml As MultiLine = Ent1
        Dim st As MultilineStructure = ml.mlStyle
        Dim basePt As New Vector
        ' basePt is only replaced when IsDirty is False. Then the property named BasePointName is
        ' read from the active document, and its X, Y and Z are added to every coordinate written
        ' below.
        If Me.IsDirty = False Then basePt = CType(CallByName(DocumentContext.ActiveDoc1, BasePointName, CallType.Get), Vector)
        Dim n As Integer = ml.Points.Length
        ' Justification 0 (top) and 2 (bottom) put the path on the outermost element, 1 on offset 0.
        Dim refOffset As Double = 0
        ' For example, offsets 0.5 and -0.5 with justification 0 give refOffset 0.5, so the
        ' elements are written at 0 and -1 from the path.
        If st.Justification = 0 Then refOffset = st.Elements.Max(Function(el) el.offset)
        If st.Justification = 2 Then refOffset = st.Elements.Min(Function(el) el.offset)
        ' ToString follows the current culture, so the local decimal separator is swapped for
        ' DxfDecimalSeparator in every real value written.
        Dim num = Function(d As Double) Replace(d.ToString, LocalDecimalSeparator, DxfDecimalSeparator)

        file.WriteLine(code_Class)
        file.WriteLine("AcDbMline")
        file.WriteLine("  2")
        file.WriteLine(UCase(st.Name))
        file.WriteLine("340")
        file.WriteLine(st.handle)
        file.WriteLine(c40)
        file.WriteLine(num(st.Scale))
        file.WriteLine(c70)
        file.WriteLine(st.Justification)
        file.WriteLine(" 71")
        ' Bit 1 is set when there is any vertex and bit 2 when the line is closed: three points
        ' closed give 3, no points give 0.
        file.WriteLine(If(n > 0, 1, 0) Or If(ml.Closed, 2, 0))
        file.WriteLine(" 72")
        file.WriteLine(n)
        file.WriteLine(" 73")
        file.WriteLine(st.Elements.Length)
        ' With no vertices the entity ends after the element count, and no start point or vertex
        ' groups are written.
        If n = 0 Then Exit Sub
        file.WriteLine(c10)
        file.WriteLine(num(ml.Points(0).Location.X + basePt.X))
        file.WriteLine(c20)
        file.WriteLine(num(ml.Points(0).Location.Y + basePt.Y))
        file.WriteLine(c30)
        file.WriteLine(num(ml.Points(0).Location.Z + basePt.Z))
        file.WriteLine(ExtrusionXCode)
        file.WriteLine(ZeroValue)
        file.WriteLine(ExtrusionYCode)
        file.WriteLine(ZeroValue)
        file.WriteLine(ExtrusionZCode)
        file.WriteLine(c1)

        ' Unit direction of the segment from vertex i to vertex j, in the XY plane.
        Dim dirOf = Function(i As Integer, j As Integer) As Double()
                        Dim dx As Double = ml.Points(j).Location.X - ml.Points(i).Location.X
                        Dim dy As Double = ml.Points(j).Location.Y - ml.Points(i).Location.Y
                        Dim len As Double = Math.Sqrt(dx * dx + dy * dy)
                        ' A repeated point gives a zero-length segment, which gets direction (1,
                        ' 0) instead of a division by zero.
                        If len = 0 Then Return New Double() {1, 0}
                        Return New Double() {dx / len, dy / len}
                    End Function
        For i As Integer = 0 To n - 1
            Dim dOut() As Double
            Dim dIn() As Double = Nothing
            ' The last vertex of an open line reuses its incoming direction, a closed line wraps
            ' to vertex 0, and a single vertex uses (1, 0).
            If i < n - 1 Then
                dOut = dirOf(i, i + 1)
            ElseIf ml.Closed AndAlso n > 1 Then
                dOut = dirOf(i, 0)
            Else
                dOut = If(n > 1, dirOf(i - 1, i), New Double() {1, 0})
            End If
            ' The first vertex of an open line has no incoming segment, so its miter is just the
            ' left normal of the outgoing segment.
            If i > 0 Then
                dIn = dirOf(i - 1, i)
            ElseIf ml.Closed AndAlso n > 1 Then
                dIn = dirOf(n - 1, 0)
            End If
            ' The miter halves the angle between the left normals of the incoming and outgoing segments.
            Dim ux As Double = -dOut(1)
            Dim uy As Double = dOut(0)
            If dIn IsNot Nothing Then
                ux -= dIn(1)
                uy += dIn(0)
                Dim ulen As Double = Math.Sqrt(ux * ux + uy * uy)
                ' The normals cancel when the line turns back on itself, so the outgoing normal is
                ' used instead.
                If ulen = 0 Then
                    ux = -dOut(1)
                    uy = dOut(0)
                Else
                    ux /= ulen
                    uy /= ulen
                End If
            End If
            ' cosA is the dot product of the miter with the outgoing left normal. For a left turn
            ' from (1, 0) to (0, 1), the miter is (-0.707, 0.707) and cosA is 0.707, so offset 1
            ' at scale 1 is written as 1.414.
            Dim cosA As Double = -ux * dOut(1) + uy * dOut(0)
            ' A zero is replaced by 1 so the division below stays finite.
            If cosA = 0 Then cosA = 1

            file.WriteLine(c11)
            file.WriteLine(num(ml.Points(i).Location.X + basePt.X))
            file.WriteLine(c21)
            file.WriteLine(num(ml.Points(i).Location.Y + basePt.Y))
            file.WriteLine(c31)
            file.WriteLine(num(ml.Points(i).Location.Z + basePt.Z))
            file.WriteLine(" 12")
            file.WriteLine(num(dOut(0)))
            file.WriteLine(" 22")
            file.WriteLine(num(dOut(1)))
            file.WriteLine(" 32")
            file.WriteLine(ZeroValue)
            file.WriteLine(" 13")
            file.WriteLine(num(ux))
            file.WriteLine(" 23")
            file.WriteLine(num(uy))
            file.WriteLine(" 33")
            file.WriteLine(ZeroValue)
            ' Each element writes two parameters, its distance along the miter and then zero, and
            ' a fill parameter count of 0.
            For Each el As MultiLineElement In st.Elements
                file.WriteLine(" 74")
                file.WriteLine(2)
                file.WriteLine(c41)
                file.WriteLine(num((el.offset - refOffset) * st.Scale / cosA))
                file.WriteLine(c41)
                file.WriteLine(ZeroValue)
                file.WriteLine(" 75")
                file.WriteLine(0)
            Next
        Next
    End Sub

End Class
