''' <summary>
''' Hooks the toolbar and menu of a physics panel to the shared BulletPhysics engine held by
''' ActiveMainform1, acting on solids from ActiveDoc1. One group of handlers gives every object in
''' ActiveDoc1.ObjDoc11 a physics body, or strips bodies again by clearing the world, setting
''' ObjPhysics to Nothing on solids of visible layers and calling GlueObject. Another group starts,
''' pauses, stops and saves the simulation by setting the engine's PhysicsRunning and
''' SimulationActive flags together with ActiveMainform1.GlRenderTimer1. Most constraint handlers
''' pair the first object in ObjDoc11 with the solid whose Name equals ComboBox1.Text; a few pass
''' single objects instead. Each of them then calls the matching Add...Constraint method, and any
''' engine call is skipped while BulletPhysics is Nothing.
''' </summary>
Public Class PhysicsForm

    ''' <summary>
    ''' Gives every object in ActiveDoc1.ObjDoc11 a physics body with the same fixed material
    ''' values; only the static/dynamic choice and the collision shape come from the form. The empty
    ''' Catch ends the handler silently on any exception, so objects handled before the failure keep
    ''' their new bodies.
    ''' </summary>
    Private Sub AddPhysicsAdd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolAddPhysicsBox.Click
        'Add physics to body
        Try

            ' GlueObject runs before any new bodies are added, but only while no layout xref is
            ' active; with one active this step is skipped.
            If ActiveDoc1.ActiveLayoutXref Is Nothing AndAlso Not ActiveMainform1.BulletPhysics Is Nothing Then  'Add Bullet body creation code run at start to be able to run bullet many times
                ActiveMainform1.BulletPhysics.GlueObject()
            End If
            If ActiveDoc1 Is Nothing Then Exit Sub
            ' With no objects there is nothing to register, so the user is told and the handler
            ' returns before the engine is touched.
            If ActiveDoc1.ObjDoc11.Count = 0 Then MsgBox("Please add a solid object to run physics!") : Exit Sub

            ' issta becomes the last argument of AddObjectPhysics; RadioDynamic is never read, so
            ' any state other than RadioStatic checked registers bodies as non-static.
            Dim issta = False
            If RadioStatic.Checked Then issta = True
            Dim TCT As New ObjShapeCollisionType

            ' Fixed values passed unchanged to every object: friction 0.4, no restitution, linear
            ' damping 0.5 and no angular damping; the two ccd values that follow are whole
            ' numbers, 4 and 30.
            Dim TFriction As Single = 0.4
            Dim TRestitution As Single = 0
            Dim TLinDamping As Single = 0.5
            Dim TAngDamping As Single = 0
            Dim TccdMotionThreshold As Integer = 4
            Dim TccdSweptSphereRadius As Integer = 30
            ' Index 0, which PhysicsForm_Load selects, picks ConvexHullShape; any other index, for
            ' example 1, picks ConvexTriangleMeshShape.
            If ComboHull.SelectedIndex = 0 Then
                TCT = ObjShapeCollisionType.ConvexHullShape
            Else
                TCT = ObjShapeCollisionType.ConvexTriangleMeshShape
            End If
            '************************************************************************************************************************
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ' The loop variable is typed ObjeYeni, so each item of ObjDoc11 is converted to it
                ' as it is read; all objects share the same TCT, issta and values, and the Vector
                ' argument is always zero.
                For Each OBJDRAWN As ObjeYeni In ActiveDoc1.ObjDoc11
                    ActiveMainform1.BulletPhysics.AddObjectPhysics(OBJDRAWN, TCT, New Vector(0, 0, 0), TFriction, TRestitution, TLinDamping, TAngDamping, TccdMotionThreshold, TccdSweptSphereRadius, issta)
                Next
            End If
            '************************************************************************************************************************


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes physics only from solids that are both selected and on a visible layer, after
    ''' emptying the engine's world, then calls GlueObject; unlike ResetPhysicsRun, unselected
    ''' solids keep their ObjPhysics. Nothing is cleared while no layout xref is active, but
    ''' GlueObject still runs.
    ''' </summary>
    Private Sub RunPhysicsRun(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolAddPhysicsRemove.Click
        Try
            If Not ActiveDoc1.ActiveLayoutXref Is Nothing Then
                If Not ActiveMainform1.BulletPhysics Is Nothing Then
                    ' ClearWorld runs before the ObjPhysics references are set to Nothing, so the
                    ' engine drops its bodies while the entities still point at them.
                    ActiveMainform1.BulletPhysics.ClearWorld()
                End If
                ' MyLayer is typed Object, so Visible and CollectionEntities are resolved by late
                ' binding at run time.
                For Each MyLayer As Object In ActiveDoc1.Layers1.Items
                    If MyLayer.Visible Then

                        ' Each IntPtr is a GCHandle kept by the layer; FromIntPtr turns it back
                        ' into the managed entity it refers to, which is then cast to Entity.
                        For Each OBJDRAWN2 As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                            Dim MyEntity As Entity = (CType(Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN2).Target, Entity))
                            ' And evaluates both sides here, and only solids that are also
                            ' selected qualify; the DirectCast below relies on every Solid entity
                            ' being an ObjeYeni.
                            If MyEntity.Type = EntityType.Solid And MyEntity.Selected Then
                                Dim MySolidObject As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                                If Not MySolidObject.ObjPhysics Is Nothing Then
                                    MySolidObject.ObjPhysics = Nothing
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Runs even when the block above was skipped, so GlueObject follows the removal
            ' attempt whenever the engine exists.
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.GlueObject()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles SimulationActive, false to true and true to false, leaving PhysicsRunning and the
    ''' render timer untouched, so it pauses and resumes without reinitialising the engine.
    ''' </summary>
    Private Sub StopPhysicsStop(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click
        If Not ActiveMainform1.BulletPhysics Is Nothing Then
            If ActiveMainform1.BulletPhysics.SimulationActive = False Then
                ActiveMainform1.BulletPhysics.SimulationActive = True
            Else
                ActiveMainform1.BulletPhysics.SimulationActive = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts a run only when a document with an active layout xref exists; the other two branches
    ''' just switch the render timer off.
    ''' </summary>
    Private Sub PhysicsStartRun(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        If ActiveDoc1 Is Nothing Then
            ' With no document the timer is stopped and SimulationActive cleared, while
            ' PhysicsRunning keeps its value.
            ActiveMainform1.GlRenderTimer1.Enabled = False
            If Not ActiveMainform1.BulletPhysics Is Nothing Then    'Simulation Modu Kapatiyor
                ActiveMainform1.BulletPhysics.SimulationActive = False
            End If
        ElseIf ActiveDoc1.ActiveLayoutXref Is Nothing Then
            ' Without an active layout xref only the timer is stopped; both engine flags keep
            ' their values.
            ActiveMainform1.GlRenderTimer1.Enabled = False
        Else
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ' InitPhysics comes first and both flags are set only after it returns; there is
                ' no Try here, so an exception from it reaches the caller with the flags and timer
                ' unchanged.
                ActiveMainform1.BulletPhysics.InitPhysics() 'Physics Engine Başlatılıyor
                ActiveMainform1.BulletPhysics.PhysicsRunning = True
                ActiveMainform1.BulletPhysics.SimulationActive = True  'Simulation Modu Açılıyor
            End If
            ' An Interval of 1 asks the timer to tick as often as it can, so rendering runs at the
            ' timer's fastest rate while the run lasts.
            ActiveMainform1.GlRenderTimer1.Interval = 1
            ActiveMainform1.GlRenderTimer1.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' A full stop, unlike the toggle in StopPhysicsStop: both engine flags go false, and the timer
    ''' is disabled even when no engine exists.
    ''' </summary>
    Private Sub StopPhysicsRun(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.Click
        'Physics Stop
        If Not ActiveMainform1.BulletPhysics Is Nothing Then    'Simulation Modu Kapatiyor
            ActiveMainform1.BulletPhysics.PhysicsRunning = False
            ActiveMainform1.BulletPhysics.SimulationActive = False
        End If
        ActiveMainform1.GlRenderTimer1.Enabled = False
    End Sub
    ''' <summary>
    ''' Halts the run the same way StopPhysicsRun does before SaveJointData is called, so joint data
    ''' is saved while the engine is stopped; any exception is swallowed by the empty Catch.
    ''' </summary>
    Private Sub SavePhysicsJoints(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolAddPhysicsSave.Click
        Try
            If Not ActiveMainform1.BulletPhysics Is Nothing Then    'Simulation Modu Kapatiyor
                ActiveMainform1.BulletPhysics.PhysicsRunning = False
                ActiveMainform1.BulletPhysics.SimulationActive = False
                ActiveMainform1.BulletPhysics.SaveJointData()
            End If
            ActiveMainform1.GlRenderTimer1.Enabled = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as RunPhysicsRun, but every solid on a visible layer loses its ObjPhysics,
    ''' selected or not.
    ''' </summary>
    Private Sub ResetPhysicsRun(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton21.Click
        Try
            If Not ActiveDoc1.ActiveLayoutXref Is Nothing Then
                If Not ActiveMainform1.BulletPhysics Is Nothing Then
                    ActiveMainform1.BulletPhysics.ClearWorld()
                End If
                For Each MyLayer As Object In ActiveDoc1.Layers1.Items
                    If MyLayer.Visible Then
                        For Each OBJDRAWN2 As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                            Dim MyEntity As Entity = (CType(Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN2).Target, Entity))
                            ' Only Type is checked, so the DirectCast below assumes every Solid
                            ' entity is an ObjeYeni; a failing cast ends the loops in the empty
                            ' Catch with earlier solids already cleared and GlueObject not called.
                            If MyEntity.Type = EntityType.Solid Then
                                Dim MySolidObject As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                                If Not MySolidObject.ObjPhysics Is Nothing Then
                                    MySolidObject.ObjPhysics = Nothing
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.GlueObject()

            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The first body is the first item of ObjDoc11 and the second is a solid found by comparing
    ''' Name with ComboBox1.Text across all layers; the hinge is added only when both were found.
    ''' Both can be the same object when that first item's Name equals the combo text.
    ''' </summary>
    Private Sub AddHinge(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HingeToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        ' Only the first element is taken; an empty ObjDoc11 leaves MyObj1 as Nothing, and then no
        ' constraint is added.
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            ' Exit For leaves only the inner entity loop, so the outer loop keeps scanning layers:
            ' the first match on each layer is taken, and a match on a later layer replaces one
            ' from an earlier layer.
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    ' MyEntity is Object, so Type is read through late binding; layer visibility
                    ' is not checked here, unlike the removal handlers.
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        ' And evaluates both null tests, and both references must be set; for example, combo text
        ' that matches no Name leaves MyObj2 Nothing and nothing happens.
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddHingeConstraint(MyObj1, MyObj2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, with first ObjDoc11 item and the combo-named solid handed to
    ''' AddGearConstraint.
    ''' </summary>
    Private Sub AddGear(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GearToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddGearConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the paired handlers, AddMotorConstraint is called once for each object in ObjDoc11,
    ''' not just the first, and ComboBox1 is not read.
    ''' </summary>
    Private Sub AddMotor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotorToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddMotorConstraint(OBJDRAWN7)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddSliderConstraint.
    ''' </summary>
    Private Sub AddSlider(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SliderToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddSliderConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddUniversalConstraint.
    ''' </summary>
    Private Sub AddUniversal(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UniversalToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddUniversalConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddHinge2Constraint.
    ''' </summary>
    Private Sub AddHinge2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Hinge2ToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddHinge2Constraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddP2pConstraint.
    ''' </summary>
    Private Sub AddP2p(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointToPointToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddP2pConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddConeTwistConstraint.
    ''' </summary>
    Private Sub AddConeTwist(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConeTwistToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddConeTwistConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exit For stops after the first object, so AddG6dofConstraint receives only the first item of
    ''' ObjDoc11; an empty collection makes no call.
    ''' </summary>
    Private Sub AddG6dof(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Generic6DofToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddG6dofConstraint(OBJDRAWN7)
            End If
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Same pairing as AddHinge, handed to AddG6dofLimitedConstraint.
    ''' </summary>
    Private Sub AddG6doflimited(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FixedToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        Dim MyObj1 As ObjeYeni = Nothing
        Dim MyObj2 As ObjeYeni = Nothing
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            MyObj1 = OBJDRAWN7
            Exit For
        Next
        If Not (ActiveDoc1 Is Nothing) Then
            For Each MyLayer As Layers In ActiveDoc1.Layers1.Items
                For Each OBJDRAWN As IntPtr In MyLayer.CollectionEntities 'Get Pointer of Entities
                    Dim MyEntity As Object = Runtime.InteropServices.GCHandle.FromIntPtr(OBJDRAWN).Target
                    If MyEntity.Type = EntityType.Solid Then
                        Dim MyObj As ObjeYeni = DirectCast(MyEntity, ObjeYeni)
                        If MyObj.Name = ComboBox1.Text Then
                            MyObj2 = MyObj
                            Exit For
                        End If
                    End If
                Next
            Next
        End If
        If Not MyObj1 Is Nothing And Not MyObj2 Is Nothing Then
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddG6dofLimitedConstraint(MyObj1, MyObj2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like AddMotor, calls AddMotorHingeConstraint once for each object in ObjDoc11 with no second
    ''' body.
    ''' </summary>
    Private Sub AddMotorHinge(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotorHingeToolStripMenuItem.Click
        If ActiveDoc1 Is Nothing Then Exit Sub
        For Each OBJDRAWN7 As ObjeYeni In ActiveDoc1.ObjDoc11
            If Not ActiveMainform1.BulletPhysics Is Nothing Then
                ActiveMainform1.BulletPhysics.AddMotorHingeConstraint(OBJDRAWN7)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Index 0 makes ConvexHullShape the default that AddPhysicsAdd reads when the user has not
    ''' changed the combo.
    ''' </summary>
    Private Sub PhysicsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboHull.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Public so other code can relabel the form; each text is looked up by GetStr with the
    ''' control's own name as key, and only these five controls are relabelled.
    ''' </summary>
    Public Sub languageupdate()
        RadioDynamic.Text = GetStr("RadioDynamic")
        RadioStatic.Text = GetStr("RadioStatic")
        ToolAddPhysicsBox.Text = GetStr("ToolAddPhysicsBox")
        ToolAddPhysicsRemove.Text = GetStr("ToolAddPhysicsRemove")
        ToolAddPhysicsSave.Text = GetStr("ToolAddPhysicsSave")
    End Sub
End Class
