Imports ObjLib

Namespace App
    Partial Module EntityCommands

        ''' <summary>
        ''' Checks the given entity against every other entity on visible, unfrozen layers of the
        ''' active page, passing each type 1 entity to AddLineIntersections.
        ''' </summary>
        Public Sub RunTangentCommand(ByVal dummyLine As Entity)
            Dim elementGCHandle As Runtime.InteropServices.GCHandle
            For Each IterateLayer As Layers In RibbonSetup.MainForm.activePage.LayerCollection.Values
                If IterateLayer.IsVisible = True And IterateLayer.isFrozen = False Then
                    For Each elementPtr As IntPtr In IterateLayer.CollectionEntities
                        ' Each stored IntPtr is a GCHandle pointer, and Target recovers the entity
                        ' from it.
                        elementGCHandle = Runtime.InteropServices.GCHandle.FromIntPtr(elementPtr)
                        Dim element As Entity = CType(elementGCHandle.Target, Entity)
                        ' Skip the entity itself, matched by ID.
                        If element.ID <> dummyLine.ID Then
                            Select Case element.Type
                                ' Only type 1 is handled, and dummyLine is cast to Line here, so
                                ' it must be one.
                                Case 1
                                    Dim elementLine As Line = CType(element, Line)
                                    AddLineIntersections(CType(dummyLine, Line), elementLine, dummyLine)
                            End Select

                        End If
                    Next
                End If
            Next
        End Sub

    End Module
End Namespace
