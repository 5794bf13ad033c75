' Drives a 3D toolbar: it sets the button captions from localized strings and switches the active
' document between whole-object selection and face-level editing. EditObjectTool flips the
' document's selection type and restyles the mode buttons. It then walks the children of each
' selected group that is not itself in edit mode, turning selected ObjeYeni entities in or out of
' edit mode. Afterwards it refreshes the selection, the 3D view and the paint. The InteropServices
' import supplies GCHandle, which turns the stored child pointers back into entities.
Imports System.Runtime.InteropServices

Public Class Ribbon3Dtool

    Private Sub Ribbon3Dtool_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Each caption is looked up with a GetStr key spelled the same as the control's name, so a
    ''' renamed control needs a matching string key.
    ''' </summary>
    Sub LanguageUpdate()
        SolidtoolCamera.Text = GetStr("SolidtoolCamera")
        SolidToolCube.Text = GetStr("SolidToolCube")
        SolidtoolDevide.Text = GetStr("SolidtoolDevide")
        SolidToolDrawLine.Text = GetStr("SolidToolDrawLine")
        SolidtoolLight.Text = GetStr("SolidtoolLight")
        SolidtoolLightArea.Text = GetStr("SolidtoolLightArea")
        SolidtoolLightPoint.Text = GetStr("SolidtoolLightPoint")
        SolidtoolLightSpot.Text = GetStr("SolidtoolLightSpot")
        SolidtoolLightSun.Text = GetStr("SolidtoolLightSun")
        SolidtoolModeMove.Text = GetStr("SolidtoolModeMove")
        SolidtoolModeRender.Text = GetStr("SolidtoolModeRender")
        SolidtoolModeRotate.Text = GetStr("SolidtoolModeRotate")
        SolidtoolModeScale.Text = GetStr("SolidtoolModeScale")
        SolidtoolObject.Text = GetStr("SolidtoolObject")
        SolidtoolSmooth.Text = GetStr("SolidtoolSmooth")
        SolidtoolSmoothSubdivision.Text = GetStr("SolidtoolSmoothSubdivision")
        SolidtoolEditEdge.Text = GetStr("SolidtoolEditEdge")
        SolidtoolEditFace.Text = GetStr("SolidtoolEditFace")
        SolidtoolEditPoint.Text = GetStr("SolidtoolEditPoint")
    End Sub
    Private Sub Ribbon3Dtool_MouseEnter(sender As Object, e As EventArgs) Handles ToolStrip3d.MouseEnter
        ' Gives the tool strip input focus as soon as the pointer enters it, without a prior
        ' click.
        ToolStrip3d.Focus()
    End Sub

    Public Sub EditObjectTool()
        Try


            ' This is a two-way toggle: Obje becomes Face, and any other type, not only Face, goes
            ' back to Obje.
            If ActiveDoc1.Selecttype = secimTip.Obje Then
                ActiveDoc1.Selecttype = secimTip.Face
                SolidtoolObject.BackColor = Color.OrangeRed
                SolidtoolObject.Image = My.Resources.BasicEye
            Else
                ActiveDoc1.Selecttype = secimTip.Obje
                SolidtoolObject.BackColor = Color.White
                SolidtoolObject.Image = My.Resources.Line
            End If


            ' The type is tested again after the flip, so this branch means edit mode was just
            ' left.
            If ActiveDoc1.Selecttype = secimTip.Obje Then
                SolidtoolEditFace.Enabled = False
                SolidtoolEditEdge.Enabled = False
                SolidtoolEditPoint.Enabled = False

                SolidtoolEditFace.Image = My.Resources.ModeFaceBasic
                SolidtoolEditEdge.Image = My.Resources.ModeEdgeBasic
                SolidtoolEditPoint.Image = My.Resources.MotorBasic
                ' Only groups that are selected and not already in EditMode are visited, in both
                ' branches.
                For Each item In ActiveDoc1.CmMdManager.CmObjeGroupList
                    If item.Selected And item.EditMode = False Then
                        For Each chl As IntPtr In item.ChildList
                            ' ChildList holds GCHandle pointers, so each handle must still be
                            ' allocated for Target to resolve to a live Entity.
                            Dim ll As Entity = DirectCast(GCHandle.FromIntPtr(chl).Target, Entity)
                            If ll.Selected Then
                                If ll.Type = ObjectType.ObjeYeni Then
                                    DirectCast(ll, ObjeYeni).EditMode = False
                                    ' A zero-offset MoveEnd is called after the mode change, so
                                    ' the entity's position does not change.
                                    ll.MoveEnd(0, 0, 0)
                                    ' Leaving edit mode also deselects the entity, whereas
                                    ' entering edit mode leaves it selected.
                                    ll.Selected = False
                                End If

                            End If
                        Next
                    End If
                Next
                ' Selection state is updated before the 3D refresh and the repaint that follow it.
                ActiveDoc1.UpdateSelection()
                ActiveDoc1.Refresh3D(False)
                ActiveDoc1.RePaintAll()
            Else
                SolidtoolEditFace.Enabled = True
                SolidtoolEditEdge.Enabled = True
                SolidtoolEditPoint.Enabled = True
                ' Face is shown as the active sub-mode on entry, and edge and point are greyed.
                SolidtoolEditFace.ForeColor = Color.Black
                SolidtoolEditEdge.ForeColor = Color.LightGray
                SolidtoolEditPoint.ForeColor = Color.LightGray


                SolidtoolEditFace.Image = My.Resources.modeface
                SolidtoolEditEdge.Image = My.Resources.ModeEdgeBasic
                SolidtoolEditPoint.Image = My.Resources.MotorBasic


                ' selobject is given a fixed far-off vector each time edit mode is entered.
                ActiveDoc1.selobject = New Vector(-10000000, -100000000, -100000000)
                For Each item In ActiveDoc1.CmMdManager.CmObjeGroupList
                    If item.Selected And item.EditMode = False Then
                        For Each chl As IntPtr In item.ChildList
                            Dim tt As GCHandle = GCHandle.FromIntPtr(chl)
                            Dim ll As Entity = tt.Target
                            If ll.Selected Then
                                If ll.Type = ObjectType.ObjeYeni Then
                                    ' Only selected ObjeYeni children switch into edit mode; other
                                    ' entity types are left unchanged.
                                    DirectCast(ll, ObjeYeni).EditMode = True
                                    ll.MoveEnd(0, 0, 0)
                                End If

                            End If
                        Next
                    End If
                Next
                ActiveDoc1.UpdateSelection()
                ActiveDoc1.Refresh3D(False)
                ActiveDoc1.RePaintAll()
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
