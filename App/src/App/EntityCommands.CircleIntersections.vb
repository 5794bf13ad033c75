Option Compare Text

#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports ObjLib
Imports App.Resources


#End Region

Namespace App
Partial Module EntityCommands

    ''' <summary>
    ''' Adds the intersection points of ob1 and ob2 to SelectionOps.ScratchCollection as EntityPoint
    ''' items tagged with sol, skipping any point the collection already holds for the same sol.
    ''' </summary>
    Sub AddIntersectionPoints(ByVal ob1 As Object, ByVal ob2 As Object, ByVal sol As Object)

        Try

            Dim pt1 As New Vector, pt2 As New Vector
            ' The helper fills pt1 and pt2 and returns whether the circles meet; when it returns
            ' False, nothing is added.
            If GeometryHelpers.intersection_circle_circle(ob1, ob2, pt1, pt2) Then

                Dim bo As Boolean = False
                For Each item As Object In SelectionOps.ScratchCollection
                    ' An existing item counts as a duplicate when its nested property equals sol's
                    ' property and its stored point lies within 0.0001 of pt1 by norm2.
                    If ((CallByName(CallByName(item, StringTable.StringAt2643(), CallType.Get), StringTable.CachedString549(), CallType.Get) = CallByName(sol, StringTable.GetString1162(), CallType.Get)) And (CType(CallByName(item, StringTable.GetString1137(), CallType.Get), Vector) - pt1).norm2 < 0.0001) Then
                        bo = True
                        Exit For
                    End If

                Next
                If Not bo Then
                    Dim tts As New EntityPoint
                    tts.Pt = pt1
                    tts.Obje = sol

                    SelectionOps.ScratchCollection.Add(tts)
                End If

                ' The flag must be reset here, or a match found for pt1 would also suppress adding
                ' pt2.
                bo = False
                For Each item As Object In SelectionOps.ScratchCollection
                    If ((CallByName(CallByName(item, StringTable.StringAt2643(), CallType.Get), StringTable.CachedString549(), CallType.Get) = CallByName(sol, StringTable.GetString1162(), CallType.Get)) And (CType(CallByName(item, StringTable.GetString1137(), CallType.Get), Vector) - pt2).norm2 < 0.0001) Then
                        bo = True
                        Exit For
                    End If

                Next
                If Not bo Then
                    Dim tts As New EntityPoint
                    tts.Pt = pt2
                    tts.Obje = sol

                    SelectionOps.ScratchCollection.Add(tts)
                End If
            End If
            pt1 = New Vector
            pt2 = New Vector

        Catch ex As Exception
            ' Errors are only shown to the user, so pt1 may already be added when a later step
            ' fails.
            MsgBox(ex.Message)
        End Try

    End Sub


End Module
End Namespace
