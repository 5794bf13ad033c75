<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhysicsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PhysicsForm))
        Me.ToolStripPhysics = New System.Windows.Forms.ToolStrip()
        Me.ComboHull = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolAddPhysicsBox = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HingeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MotorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SliderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UniversalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Hinge2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PointToPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConeTwistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Generic6DofToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MotorHingeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolAddPhysicsRemove = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolAddPhysicsSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton21 = New System.Windows.Forms.ToolStripButton()
        Me.RadioDynamic = New System.Windows.Forms.RadioButton()
        Me.RadioStatic = New System.Windows.Forms.RadioButton()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.ToolStripPhysics.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripPhysics
        '
        Me.ToolStripPhysics.AutoSize = False
        Me.ToolStripPhysics.BackColor = System.Drawing.Color.White
        Me.ToolStripPhysics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripPhysics.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComboHull, Me.ToolAddPhysicsBox, Me.ToolStripSeparator29, Me.ToolStripButton24, Me.ToolStripSeparator30, Me.ToolAddPhysicsRemove, Me.ToolStripSeparator25, Me.ToolStripButton17, Me.ToolStripButton18, Me.ToolStripButton19, Me.ToolStripSeparator26, Me.ToolAddPhysicsSave, Me.ToolStripSeparator27, Me.ToolStripButton21})
        Me.ToolStripPhysics.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStripPhysics.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPhysics.Name = "ToolStripPhysics"
        Me.ToolStripPhysics.Size = New System.Drawing.Size(777, 229)
        Me.ToolStripPhysics.Stretch = True
        Me.ToolStripPhysics.TabIndex = 3
        Me.ToolStripPhysics.Text = "ToolStrip17"
        '
        'ComboHull
        '
        Me.ComboHull.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboHull.Items.AddRange(New Object() {"Convex Hull", "StaticPlane"})
        Me.ComboHull.Name = "ComboHull"
        Me.ComboHull.Size = New System.Drawing.Size(150, 23)
        Me.ComboHull.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolAddPhysicsBox
        '
        Me.ToolAddPhysicsBox.Image = CType(resources.GetObject("ToolAddPhysicsBox.Image"), System.Drawing.Image)
        Me.ToolAddPhysicsBox.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolAddPhysicsBox.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolAddPhysicsBox.Name = "ToolAddPhysicsBox"
        Me.ToolAddPhysicsBox.Size = New System.Drawing.Size(81, 51)
        Me.ToolAddPhysicsBox.Text = "Add Object"
        Me.ToolAddPhysicsBox.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.AutoSize = False
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HingeToolStripMenuItem, Me.GearToolStripMenuItem, Me.MotorToolStripMenuItem, Me.SliderToolStripMenuItem, Me.UniversalToolStripMenuItem, Me.Hinge2ToolStripMenuItem, Me.PointToPointToolStripMenuItem, Me.ConeTwistToolStripMenuItem, Me.Generic6DofToolStripMenuItem, Me.FixedToolStripMenuItem, Me.MotorHingeToolStripMenuItem})
        Me.ToolStripButton24.Enabled = False
        Me.ToolStripButton24.Image = CType(resources.GetObject("ToolStripButton24.Image"), System.Drawing.Image)
        Me.ToolStripButton24.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton24.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton24.Name = "ToolStripButton24"
        Me.ToolStripButton24.Size = New System.Drawing.Size(80, 51)
        Me.ToolStripButton24.Text = "Constraint"
        Me.ToolStripButton24.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'HingeToolStripMenuItem
        '
        Me.HingeToolStripMenuItem.Name = "HingeToolStripMenuItem"
        Me.HingeToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.HingeToolStripMenuItem.Text = "Hinge"
        '
        'GearToolStripMenuItem
        '
        Me.GearToolStripMenuItem.Name = "GearToolStripMenuItem"
        Me.GearToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.GearToolStripMenuItem.Text = "Gear"
        '
        'MotorToolStripMenuItem
        '
        Me.MotorToolStripMenuItem.Name = "MotorToolStripMenuItem"
        Me.MotorToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.MotorToolStripMenuItem.Text = "Motor"
        '
        'SliderToolStripMenuItem
        '
        Me.SliderToolStripMenuItem.Name = "SliderToolStripMenuItem"
        Me.SliderToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.SliderToolStripMenuItem.Text = "Slider"
        '
        'UniversalToolStripMenuItem
        '
        Me.UniversalToolStripMenuItem.Name = "UniversalToolStripMenuItem"
        Me.UniversalToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.UniversalToolStripMenuItem.Text = "Universal"
        '
        'Hinge2ToolStripMenuItem
        '
        Me.Hinge2ToolStripMenuItem.Name = "Hinge2ToolStripMenuItem"
        Me.Hinge2ToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.Hinge2ToolStripMenuItem.Text = "Hinge2"
        '
        'PointToPointToolStripMenuItem
        '
        Me.PointToPointToolStripMenuItem.Name = "PointToPointToolStripMenuItem"
        Me.PointToPointToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.PointToPointToolStripMenuItem.Text = "Point to Point"
        '
        'ConeTwistToolStripMenuItem
        '
        Me.ConeTwistToolStripMenuItem.Name = "ConeTwistToolStripMenuItem"
        Me.ConeTwistToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ConeTwistToolStripMenuItem.Text = "ConeTwist"
        '
        'Generic6DofToolStripMenuItem
        '
        Me.Generic6DofToolStripMenuItem.Name = "Generic6DofToolStripMenuItem"
        Me.Generic6DofToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.Generic6DofToolStripMenuItem.Text = "Generic6Dof"
        '
        'FixedToolStripMenuItem
        '
        Me.FixedToolStripMenuItem.Name = "FixedToolStripMenuItem"
        Me.FixedToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.FixedToolStripMenuItem.Text = "Fixed"
        '
        'MotorHingeToolStripMenuItem
        '
        Me.MotorHingeToolStripMenuItem.Name = "MotorHingeToolStripMenuItem"
        Me.MotorHingeToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.MotorHingeToolStripMenuItem.Text = "Motor Hinge"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.AutoSize = False
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(5, 80)
        '
        'ToolAddPhysicsRemove
        '
        Me.ToolAddPhysicsRemove.Image = CType(resources.GetObject("ToolAddPhysicsRemove.Image"), System.Drawing.Image)
        Me.ToolAddPhysicsRemove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolAddPhysicsRemove.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolAddPhysicsRemove.Name = "ToolAddPhysicsRemove"
        Me.ToolAddPhysicsRemove.Size = New System.Drawing.Size(86, 51)
        Me.ToolAddPhysicsRemove.Text = "Remove Body"
        Me.ToolAddPhysicsRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.AutoSize = False
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.Image = CType(resources.GetObject("ToolStripButton17.Image"), System.Drawing.Image)
        Me.ToolStripButton17.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton17.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton17.Name = "ToolStripButton17"
        Me.ToolStripButton17.Size = New System.Drawing.Size(36, 51)
        Me.ToolStripButton17.Text = "Run"
        Me.ToolStripButton17.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.Image = CType(resources.GetObject("ToolStripButton18.Image"), System.Drawing.Image)
        Me.ToolStripButton18.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton18.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton18.Name = "ToolStripButton18"
        Me.ToolStripButton18.Size = New System.Drawing.Size(42, 51)
        Me.ToolStripButton18.Text = "Stop"
        Me.ToolStripButton18.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.Image = CType(resources.GetObject("ToolStripButton19.Image"), System.Drawing.Image)
        Me.ToolStripButton19.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton19.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton19.Name = "ToolStripButton19"
        Me.ToolStripButton19.Size = New System.Drawing.Size(36, 51)
        Me.ToolStripButton19.Text = "Reset"
        Me.ToolStripButton19.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.AutoSize = False
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(5, 80)
        '
        'ToolAddPhysicsSave
        '
        Me.ToolAddPhysicsSave.Image = CType(resources.GetObject("ToolAddPhysicsSave.Image"), System.Drawing.Image)
        Me.ToolAddPhysicsSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolAddPhysicsSave.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolAddPhysicsSave.Name = "ToolAddPhysicsSave"
        Me.ToolAddPhysicsSave.Size = New System.Drawing.Size(86, 51)
        Me.ToolAddPhysicsSave.Text = "Save Joint Data"
        Me.ToolAddPhysicsSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.AutoSize = False
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripButton21
        '
        Me.ToolStripButton21.Image = CType(resources.GetObject("ToolStripButton21.Image"), System.Drawing.Image)
        Me.ToolStripButton21.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton21.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton21.Name = "ToolStripButton21"
        Me.ToolStripButton21.Size = New System.Drawing.Size(39, 51)
        Me.ToolStripButton21.Text = "Glue"
        Me.ToolStripButton21.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'RadioDynamic
        '
        Me.RadioDynamic.Checked = True
        Me.RadioDynamic.Location = New System.Drawing.Point(143, 94)
        Me.RadioDynamic.Name = "RadioDynamic"
        Me.RadioDynamic.Size = New System.Drawing.Size(77, 18)
        Me.RadioDynamic.TabIndex = 245
        Me.RadioDynamic.TabStop = True
        Me.RadioDynamic.Text = "Dynamic"
        Me.RadioDynamic.UseVisualStyleBackColor = True
        '
        'RadioStatic
        '
        Me.RadioStatic.Location = New System.Drawing.Point(75, 94)
        Me.RadioStatic.Name = "RadioStatic"
        Me.RadioStatic.Size = New System.Drawing.Size(70, 18)
        Me.RadioStatic.TabIndex = 244
        Me.RadioStatic.Text = "Static"
        Me.RadioStatic.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownWidth = 100
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(296, 112)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(83, 21)
        Me.ComboBox1.TabIndex = 259
        Me.ComboBox1.Visible = False
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(296, 94)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(73, 17)
        Me.CheckBox3.TabIndex = 261
        Me.CheckBox3.Text = "Translate"
        Me.CheckBox3.UseVisualStyleBackColor = True
        Me.CheckBox3.Visible = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(395, 111)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(86, 23)
        Me.Button7.TabIndex = 260
        Me.Button7.Text = "Show"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'PhysicsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(777, 229)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.RadioDynamic)
        Me.Controls.Add(Me.RadioStatic)
        Me.Controls.Add(Me.ToolStripPhysics)
        Me.Name = "PhysicsForm"
        Me.Text = "PhysicsForm"
        Me.ToolStripPhysics.ResumeLayout(False)
        Me.ToolStripPhysics.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripPhysics As System.Windows.Forms.ToolStrip
    Friend WithEvents ComboHull As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolAddPhysicsBox As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton24 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents HingeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MotorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SliderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UniversalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Hinge2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointToPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConeTwistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Generic6DofToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FixedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MotorHingeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolAddPhysicsRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton17 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton18 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton19 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolAddPhysicsSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton21 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RadioDynamic As System.Windows.Forms.RadioButton
    Friend WithEvents RadioStatic As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
