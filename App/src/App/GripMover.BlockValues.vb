Option Compare Text

Imports App.Resources
Imports OpenTK.GLControl
Imports OpenTK


Imports Tao.OpenGl
Imports WeifenLuo.WinFormsUI.Docking
Imports ObjLib
Imports System.Runtime.InteropServices

Namespace App
Partial Module GripMover

#Region "Bloc Toolbox buttons"


    ''' <summary>
    ''' Scans the active document's visible, unfrozen layers and returns the first block insert
    ''' whose name contains one of four substrings and whose GetString868 attribute's DefaultValue
    ''' equals ar.
    ''' </summary>
    Private Function FindBlockWithValue(ByVal ar As String) As BlockInsert
        ' A value equal to BJ never matches anything, so it returns Nothing without scanning.
        If ar = StringTable.BJ() Then Return Nothing
        ' The layer list is reached through three late-bound property reads on ActiveDoc1, so a
        ' missing member fails only at run time.
        For Each lay1 As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
            If lay1.IsVisible And Not lay1.isFrozen Then
                For Each ptr As IntPtr In lay1.CollectionEntities
                    ' The handle is not freed here. The layer's collection still holds it.
                    Dim handle As GCHandle = GCHandle.FromIntPtr(ptr)
                    ' The GCHandle stored in the layer must still be allocated, or Target cannot
                    ' be read.
                    Dim ent As Entity = CType(handle.Target, Entity)
                    ' The cast on the next line depends on this check, because only Type 9 with
                    ' TypeAlt 761 is treated as a BlockInsert.
                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                        Dim objbt As BlockInsert = CType(ent, BlockInsert)
                        ' Contains is case-sensitive, but the = comparisons are not, because of
                        ' Option Compare Text.
                        If (objbt.blok1.Name.Contains(StringTable.Du()) Or objbt.blok1.Name.Contains(StringTable.GetString1179()) Or objbt.blok1.Name.Contains(StringTable.GetString1183()) Or objbt.blok1.Name.Contains(StringTable.GetString1184())) AndAlso objbt.Attributes.ContainsKey(StringTable.GetString868()) AndAlso ar = objbt.Attributes(StringTable.GetString868()).DefaultValue Then
                            ' Only the first match, in layer order, is returned.
                            Return objbt
                        End If
                    End If
                Next
            End If
        Next
        ' Reached when nothing matches, including when there are no visible layers.
        Return Nothing
    End Function

    ''' <summary>
    ''' Resets to 0 the GetString1071 attribute of every matching block insert and polyline on
    ''' visible, unfrozen layers. Unlike FindBlockWithValue, it keeps scanning after a match.
    ''' </summary>
    Private Sub ClearMatchingAttributeValues(ByVal ar As String)
        ' BJ is mapped to "0" here and for block values at the later check, so the two count as
        ' the same value. For example, ar = BJ also clears blocks holding "0".
        If ar = StringTable.BJ() Then ar = CStr(0)


        For Each lay1 As Layers In CallByName(CallByName(CallByName(GeometryHelpers.ActiveDoc1, StringTable.GetString865(), CallType.Get), StringTable.GetString866(), CallType.Get), StringTable.GetString1072(), CallType.Get)
            If lay1.IsVisible And Not lay1.isFrozen Then
                For Each ptr As IntPtr In lay1.CollectionEntities
                    Dim handle As GCHandle = GCHandle.FromIntPtr(ptr)
                    Dim ent As Entity = CType(handle.Target, Entity)

                    If ent.Type = 9 AndAlso ent.TypeAlt = 761 Then
                        Dim objbt As BlockInsert = CType(ent, BlockInsert)
                        ' Blocks whose name contains GetString1179 are skipped here, although
                        ' FindBlockWithValue accepts them.
                        If Not objbt.blok1.Name.Contains(StringTable.GetString1179()) AndAlso objbt.Attributes.ContainsKey(StringTable.GetString1071()) Then
                            Dim bt As String = objbt.Attributes(StringTable.GetString1071()).DefaultValue
                            If bt = StringTable.BJ() Then bt = CStr(0)
                            ' Under Option Compare Text this comparison ignores case.
                            If ar = bt Then
                                ' The entry is copied out, changed and stored back under the same
                                ' key, so the reset reaches the dictionary even if the attribute
                                ' type is a value type.
                                Dim objshort As ObjLib.AttributeStructureShort = objbt.Attributes(StringTable.GetString1071())
                                ' Once set to 0, the entry matches again on a later call with "0"
                                ' or BJ.
                                objshort.DefaultValue = 0
                                objbt.Attributes(StringTable.GetString1071()) = objshort
                            End If
                        End If
                    End If

                    ' This test is separate from the block test, so an entity is checked against
                    ' both. An entity that fits neither is left unchanged.
                    If ent.Type = 3 AndAlso ent.TypeAlt = 756 Then
                        ' Polylines have no name filter. Only the attribute key and its value
                        ' decide the reset.
                        Dim po As PolyLineObj = CType(ent, PolyLineObj)
                        ' Polyline values are not converted to "0" first.
                        If po.Attributes.ContainsKey(StringTable.GetString1071()) AndAlso ar = po.Attributes(StringTable.GetString1071()).DefaultValue Then
                            Dim objshort As ObjLib.AttributeStructureShort = po.Attributes(StringTable.GetString1071())
                            objshort.DefaultValue = 0
                            po.Attributes(StringTable.GetString1071()) = objshort
                        End If
                    End If
                Next

            End If
        Next
    End Sub


#End Region


End Module
End Namespace
