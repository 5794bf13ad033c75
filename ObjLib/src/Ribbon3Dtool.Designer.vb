<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ribbon3Dtool
    Inherits System.Windows.Forms.Form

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

    'Windows Form Designer için gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Windows Form Tasarımcısı için gereklidir
    'Windows Form Tasarımcısı kullanılarak değiştirilebilir.  
    'Kod düzenleyicisini kullanarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon3Dtool))
        Me.ToolStrip3d = New System.Windows.Forms.ToolStrip()
        Me.SolidToolSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolidToolSep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolidToolSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolidToolSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolidToolShade = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SolidToolShadeEdge = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolShadeShade = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolShadeWireframe = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolRender = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SolidToolRenderSolid = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolRenderMaterial = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolRenderTexture = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.SolidToolDrawLine = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolDrawRectangle = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolDrawCircle = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolCube = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolPlane = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolSphere = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolCone = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolTorus = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolCylinder = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolWedge = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolGrid = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolPyramid = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolHelix = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolCamera = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolLight = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SolidtoolLightPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolLightArea = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolLightSpot = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolLightSun = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolDevide = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolSmooth = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolSmoothSubdivision = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolViewport1 = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolViewport2 = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolViewport3 = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolViewport4 = New System.Windows.Forms.ToolStripButton()
        Me.SolidToolView3d = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SolidToolView3dTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dBottom = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dFront = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dSW = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dSE = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dNE = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolView3dNW = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolUCS = New System.Windows.Forms.ToolStripSplitButton()
        Me.SolidtoolUCSWorld = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolFace = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolUCSLocal = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidToolUSCView = New System.Windows.Forms.ToolStripMenuItem()
        Me.SolidtoolModeMove = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolModeRotate = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolModeScale = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolObject = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolEditFace = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolEditEdge = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolEditPoint = New System.Windows.Forms.ToolStripButton()
        Me.SolidtoolModeRender = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip3d.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip3d
        '
        Me.ToolStrip3d.AutoSize = False
        Me.ToolStrip3d.BackColor = System.Drawing.Color.White
        Me.ToolStrip3d.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip3d.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidToolDrawLine, Me.SolidToolDrawRectangle, Me.SolidToolDrawCircle, Me.SolidToolSep1, Me.SolidToolCube, Me.SolidToolPlane, Me.SolidToolSphere, Me.SolidToolCone, Me.SolidToolTorus, Me.SolidToolCylinder, Me.SolidToolWedge, Me.SolidToolGrid, Me.SolidToolPyramid, Me.SolidToolHelix, Me.SolidToolSep6, Me.SolidtoolCamera, Me.SolidtoolLight, Me.SolidToolSep3, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripSeparator17, Me.SolidtoolDevide, Me.SolidtoolSmooth, Me.SolidtoolSmoothSubdivision, Me.ToolStripSeparator9, Me.SolidToolViewport1, Me.SolidToolViewport2, Me.SolidToolViewport3, Me.SolidToolViewport4, Me.SolidToolSep4, Me.SolidToolView3d, Me.SolidToolShade, Me.SolidToolRender, Me.ToolStripSeparator10, Me.SolidtoolUCS, Me.ToolStripSeparator8, Me.SolidtoolModeMove, Me.SolidtoolModeRotate, Me.SolidtoolModeScale, Me.ToolStripSeparator6, Me.SolidtoolObject, Me.SolidtoolEditFace, Me.SolidtoolEditEdge, Me.SolidtoolEditPoint, Me.ToolStripSeparator15, Me.SolidtoolModeRender, Me.ToolStripSeparator13})
        Me.ToolStrip3d.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip3d.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip3d.Name = "ToolStrip3d"
        Me.ToolStrip3d.Size = New System.Drawing.Size(1024, 178)
        Me.ToolStrip3d.Stretch = True
        Me.ToolStrip3d.TabIndex = 19
        Me.ToolStrip3d.Text = "UCS"
        '
        'SolidToolSep1
        '
        Me.SolidToolSep1.AutoSize = False
        Me.SolidToolSep1.Name = "SolidToolSep1"
        Me.SolidToolSep1.Size = New System.Drawing.Size(5, 50)
        '
        'SolidToolSep6
        '
        Me.SolidToolSep6.AutoSize = False
        Me.SolidToolSep6.Name = "SolidToolSep6"
        Me.SolidToolSep6.Size = New System.Drawing.Size(5, 50)
        '
        'SolidToolSep3
        '
        Me.SolidToolSep3.AutoSize = False
        Me.SolidToolSep3.Margin = New System.Windows.Forms.Padding(5, 0, 0, 0)
        Me.SolidToolSep3.Name = "SolidToolSep3"
        Me.SolidToolSep3.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.AutoSize = False
        Me.ToolStripSeparator17.Margin = New System.Windows.Forms.Padding(7, 0, 0, 0)
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(5, 50)
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.AutoSize = False
        Me.ToolStripSeparator9.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(5, 80)
        '
        'SolidToolSep4
        '
        Me.SolidToolSep4.AutoSize = False
        Me.SolidToolSep4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.SolidToolSep4.Name = "SolidToolSep4"
        Me.SolidToolSep4.Size = New System.Drawing.Size(5, 50)
        '
        'SolidToolShade
        '
        Me.SolidToolShade.AutoSize = False
        Me.SolidToolShade.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidToolShadeEdge, Me.SolidToolShadeShade, Me.SolidToolShadeWireframe})
        Me.SolidToolShade.Image = Global.ObjLib.My.Resources.Resources.Arcrot
        Me.SolidToolShade.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SolidToolShade.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolShade.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolShade.Margin = New System.Windows.Forms.Padding(-85, 22, 0, 2)
        Me.SolidToolShade.Name = "SolidToolShade"
        Me.SolidToolShade.Size = New System.Drawing.Size(85, 20)
        Me.SolidToolShade.Text = "Arc"
        Me.SolidToolShade.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolShade.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidToolShadeEdge
        '
        Me.SolidToolShadeEdge.Image = Global.ObjLib.My.Resources.Resources.Arcrot
        Me.SolidToolShadeEdge.Name = "SolidToolShadeEdge"
        Me.SolidToolShadeEdge.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolShadeEdge.Tag = "Arc_3_Edge"
        Me.SolidToolShadeEdge.Text = "Arc"
        '
        'SolidToolShadeShade
        '
        Me.SolidToolShadeShade.Image = Global.ObjLib.My.Resources.Resources.StartMirror
        Me.SolidToolShadeShade.Name = "SolidToolShadeShade"
        Me.SolidToolShadeShade.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolShadeShade.Tag = "Arc_Mirror"
        Me.SolidToolShadeShade.Text = "Arc Mirror"
        '
        'SolidToolShadeWireframe
        '
        Me.SolidToolShadeWireframe.Image = Global.ObjLib.My.Resources.Resources.ArcMenuItem3
        Me.SolidToolShadeWireframe.Name = "SolidToolShadeWireframe"
        Me.SolidToolShadeWireframe.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolShadeWireframe.Tag = ""
        Me.SolidToolShadeWireframe.Text = ""
        '
        'SolidToolRender
        '
        Me.SolidToolRender.AutoSize = False
        Me.SolidToolRender.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidToolRenderSolid, Me.SolidToolRenderMaterial, Me.SolidToolRenderTexture})
        Me.SolidToolRender.Image = Global.ObjLib.My.Resources.Resources.shape_line_start_stop
        Me.SolidToolRender.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SolidToolRender.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolRender.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolRender.Margin = New System.Windows.Forms.Padding(-85, 44, 0, 2)
        Me.SolidToolRender.Name = "SolidToolRender"
        Me.SolidToolRender.Size = New System.Drawing.Size(85, 20)
        Me.SolidToolRender.Text = "Line"
        Me.SolidToolRender.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolRender.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidToolRenderSolid
        '
        Me.SolidToolRenderSolid.Image = Global.ObjLib.My.Resources.Resources.shape_line_start_stop
        Me.SolidToolRenderSolid.Name = "SolidToolRenderSolid"
        Me.SolidToolRenderSolid.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolRenderSolid.Tag = "Line_Edge"
        Me.SolidToolRenderSolid.Text = "Line"
        '
        'SolidToolRenderMaterial
        '
        Me.SolidToolRenderMaterial.Image = Global.ObjLib.My.Resources.Resources.element_rectangle
        Me.SolidToolRenderMaterial.Name = "SolidToolRenderMaterial"
        Me.SolidToolRenderMaterial.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolRenderMaterial.Tag = "Line_Parallel"
        Me.SolidToolRenderMaterial.Text = "Line Parallel"
        '
        'SolidToolRenderTexture
        '
        Me.SolidToolRenderTexture.Image = Global.ObjLib.My.Resources.Resources.LineMenuItem3
        Me.SolidToolRenderTexture.Name = "SolidToolRenderTexture"
        Me.SolidToolRenderTexture.Size = New System.Drawing.Size(152, 22)
        Me.SolidToolRenderTexture.Tag = ""
        Me.SolidToolRenderTexture.Text = ""
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.AutoSize = False
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.AutoSize = False
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(5, 50)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.AutoSize = False
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.AutoSize = False
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(5, 80)
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.AutoSize = False
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(5, 80)
        '
        'SolidToolDrawLine
        '
        Me.SolidToolDrawLine.Image = CType(resources.GetObject("SolidToolDrawLine.Image"), System.Drawing.Image)
        Me.SolidToolDrawLine.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolDrawLine.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolDrawLine.Name = "SolidToolDrawLine"
        Me.SolidToolDrawLine.Size = New System.Drawing.Size(55, 51)
        Me.SolidToolDrawLine.Tag = "Plan_Mirror"
        Me.SolidToolDrawLine.Text = "Plan"
        Me.SolidToolDrawLine.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidToolDrawRectangle
        '
        Me.SolidToolDrawRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolDrawRectangle.Image = CType(resources.GetObject("SolidToolDrawRectangle.Image"), System.Drawing.Image)
        Me.SolidToolDrawRectangle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolDrawRectangle.Name = "SolidToolDrawRectangle"
        Me.SolidToolDrawRectangle.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolDrawRectangle.Tag = "LINEPL_Manuel"
        Me.SolidToolDrawRectangle.Text = "Line"
        '
        'SolidToolDrawCircle
        '
        Me.SolidToolDrawCircle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolDrawCircle.Image = CType(resources.GetObject("SolidToolDrawCircle.Image"), System.Drawing.Image)
        Me.SolidToolDrawCircle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolDrawCircle.Margin = New System.Windows.Forms.Padding(-23, 22, 0, 2)
        Me.SolidToolDrawCircle.Name = "SolidToolDrawCircle"
        Me.SolidToolDrawCircle.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolDrawCircle.Tag = "DrawRectangle"
        Me.SolidToolDrawCircle.Text = "Rectangle"
        '
        'SolidToolCube
        '
        Me.SolidToolCube.Image = CType(resources.GetObject("SolidToolCube.Image"), System.Drawing.Image)
        Me.SolidToolCube.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolCube.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolCube.Name = "SolidToolCube"
        Me.SolidToolCube.Size = New System.Drawing.Size(39, 50)
        Me.SolidToolCube.Tag = "Circle_Radius"
        Me.SolidToolCube.Text = "Circle"
        Me.SolidToolCube.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidToolPlane
        '
        Me.SolidToolPlane.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolPlane.Image = CType(resources.GetObject("SolidToolPlane.Image"), System.Drawing.Image)
        Me.SolidToolPlane.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolPlane.Name = "SolidToolPlane"
        Me.SolidToolPlane.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolPlane.Tag = "Plane_Dim"
        Me.SolidToolPlane.Text = "Plane"
        '
        'SolidToolSphere
        '
        Me.SolidToolSphere.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolSphere.Image = CType(resources.GetObject("SolidToolSphere.Image"), System.Drawing.Image)
        Me.SolidToolSphere.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolSphere.Name = "SolidToolSphere"
        Me.SolidToolSphere.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolSphere.Tag = "Solid_Sphere_3P"
        Me.SolidToolSphere.Text = "Sphere"
        '
        'SolidToolCone
        '
        Me.SolidToolCone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolCone.Image = CType(resources.GetObject("SolidToolCone.Image"), System.Drawing.Image)
        Me.SolidToolCone.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolCone.Name = "SolidToolCone"
        Me.SolidToolCone.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolCone.Tag = "Solid_Cone_3P"
        Me.SolidToolCone.Text = "Cone"
        '
        'SolidToolTorus
        '
        Me.SolidToolTorus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolTorus.Image = CType(resources.GetObject("SolidToolTorus.Image"), System.Drawing.Image)
        Me.SolidToolTorus.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolTorus.Margin = New System.Windows.Forms.Padding(-69, 20, 0, 2)
        Me.SolidToolTorus.Name = "SolidToolTorus"
        Me.SolidToolTorus.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolTorus.Tag = "SOLID_Torus_Center"
        Me.SolidToolTorus.Text = "Torus"
        '
        'SolidToolCylinder
        '
        Me.SolidToolCylinder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolCylinder.Image = CType(resources.GetObject("SolidToolCylinder.Image"), System.Drawing.Image)
        Me.SolidToolCylinder.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolCylinder.Margin = New System.Windows.Forms.Padding(0, 20, 0, 2)
        Me.SolidToolCylinder.Name = "SolidToolCylinder"
        Me.SolidToolCylinder.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolCylinder.Tag = "Solid_Cylinder_Dim"
        Me.SolidToolCylinder.Text = "Cylinder"
        '
        'SolidToolWedge
        '
        Me.SolidToolWedge.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolWedge.Image = CType(resources.GetObject("SolidToolWedge.Image"), System.Drawing.Image)
        Me.SolidToolWedge.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolWedge.Margin = New System.Windows.Forms.Padding(0, 20, 0, 2)
        Me.SolidToolWedge.Name = "SolidToolWedge"
        Me.SolidToolWedge.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolWedge.Tag = "Solid_Wedge_Dim2"
        Me.SolidToolWedge.Text = "Wedge"
        '
        'SolidToolGrid
        '
        Me.SolidToolGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolGrid.Image = CType(resources.GetObject("SolidToolGrid.Image"), System.Drawing.Image)
        Me.SolidToolGrid.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolGrid.Margin = New System.Windows.Forms.Padding(-69, 40, 0, 2)
        Me.SolidToolGrid.Name = "SolidToolGrid"
        Me.SolidToolGrid.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolGrid.Tag = "Obje_Grid"
        Me.SolidToolGrid.Text = "Grid"
        '
        'SolidToolPyramid
        '
        Me.SolidToolPyramid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolPyramid.Image = CType(resources.GetObject("SolidToolPyramid.Image"), System.Drawing.Image)
        Me.SolidToolPyramid.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolPyramid.Margin = New System.Windows.Forms.Padding(0, 40, 0, 2)
        Me.SolidToolPyramid.Name = "SolidToolPyramid"
        Me.SolidToolPyramid.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolPyramid.Tag = "SOLID_Pyramid_3p_Parallel"
        Me.SolidToolPyramid.Text = "Pyramid"
        '
        'SolidToolHelix
        '
        Me.SolidToolHelix.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolHelix.Image = CType(resources.GetObject("SolidToolHelix.Image"), System.Drawing.Image)
        Me.SolidToolHelix.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolHelix.Margin = New System.Windows.Forms.Padding(0, 40, 0, 2)
        Me.SolidToolHelix.Name = "SolidToolHelix"
        Me.SolidToolHelix.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolHelix.Tag = "Solid_Cylinder_Dim4"
        Me.SolidToolHelix.Text = "Tube"
        '
        'SolidtoolCamera
        '
        Me.SolidtoolCamera.AutoSize = False
        Me.SolidtoolCamera.Image = CType(resources.GetObject("SolidtoolCamera.Image"), System.Drawing.Image)
        Me.SolidtoolCamera.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolCamera.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolCamera.Name = "SolidtoolCamera"
        Me.SolidtoolCamera.Size = New System.Drawing.Size(65, 35)
        Me.SolidtoolCamera.Tag = "Helix2"
        Me.SolidtoolCamera.Text = "Helix"
        Me.SolidtoolCamera.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolLight
        '
        Me.SolidtoolLight.AutoSize = False
        Me.SolidtoolLight.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidtoolLightPoint, Me.SolidtoolLightArea, Me.SolidtoolLightSpot, Me.SolidtoolLightSun, Me.ToolStripSeparator18})
        Me.SolidtoolLight.Image = CType(resources.GetObject("SolidtoolLight.Image"), System.Drawing.Image)
        Me.SolidtoolLight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolLight.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolLight.Margin = New System.Windows.Forms.Padding(-65, 35, 0, 2)
        Me.SolidtoolLight.Name = "SolidtoolLight"
        Me.SolidtoolLight.Size = New System.Drawing.Size(65, 35)
        Me.SolidtoolLight.Text = "Light"
        Me.SolidtoolLight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolLightPoint
        '
        Me.SolidtoolLightPoint.Image = CType(resources.GetObject("SolidtoolLightPoint.Image"), System.Drawing.Image)
        Me.SolidtoolLightPoint.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolLightPoint.Name = "SolidtoolLightPoint"
        Me.SolidtoolLightPoint.Size = New System.Drawing.Size(132, 22)
        Me.SolidtoolLightPoint.Tag = "Solid_Light_Nength"
        Me.SolidtoolLightPoint.Text = "Nokta Işığı"
        '
        'SolidtoolLightArea
        '
        Me.SolidtoolLightArea.Image = CType(resources.GetObject("SolidtoolLightArea.Image"), System.Drawing.Image)
        Me.SolidtoolLightArea.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolLightArea.Name = "SolidtoolLightArea"
        Me.SolidtoolLightArea.Size = New System.Drawing.Size(132, 22)
        Me.SolidtoolLightArea.Tag = "Solid_Light_Sun"
        Me.SolidtoolLightArea.Text = "Alan Işığı"
        '
        'SolidtoolLightSpot
        '
        Me.SolidtoolLightSpot.Image = CType(resources.GetObject("SolidtoolLightSpot.Image"), System.Drawing.Image)
        Me.SolidtoolLightSpot.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolLightSpot.Name = "SolidtoolLightSpot"
        Me.SolidtoolLightSpot.Size = New System.Drawing.Size(132, 22)
        Me.SolidtoolLightSpot.Tag = "Solid_Light_Projector"
        Me.SolidtoolLightSpot.Text = "Projektör"
        '
        'SolidtoolLightSun
        '
        Me.SolidtoolLightSun.Image = CType(resources.GetObject("SolidtoolLightSun.Image"), System.Drawing.Image)
        Me.SolidtoolLightSun.Name = "SolidtoolLightSun"
        Me.SolidtoolLightSun.Size = New System.Drawing.Size(132, 22)
        Me.SolidtoolLightSun.Tag = "Solid_Light_Sun"
        Me.SolidtoolLightSun.Text = "Güneş"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(129, 6)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(52, 35)
        Me.ToolStripButton8.Tag = "ZoomTool"
        Me.ToolStripButton8.Text = "Zoom"
        Me.ToolStripButton8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton9.Margin = New System.Windows.Forms.Padding(-52, 36, 0, 2)
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(45, 35)
        Me.ToolStripButton9.Tag = "MoveToZeroPoint"
        Me.ToolStripButton9.Text = "Center"
        Me.ToolStripButton9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolDevide
        '
        Me.SolidtoolDevide.AutoSize = False
        Me.SolidtoolDevide.Image = CType(resources.GetObject("SolidtoolDevide.Image"), System.Drawing.Image)
        Me.SolidtoolDevide.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidtoolDevide.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolDevide.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolDevide.Name = "SolidtoolDevide"
        Me.SolidtoolDevide.Size = New System.Drawing.Size(92, 20)
        Me.SolidtoolDevide.Tag = "Light_Intensity"
        Me.SolidtoolDevide.Text = "Intensity"
        '
        'SolidtoolSmooth
        '
        Me.SolidtoolSmooth.AutoSize = False
        Me.SolidtoolSmooth.Image = CType(resources.GetObject("SolidtoolSmooth.Image"), System.Drawing.Image)
        Me.SolidtoolSmooth.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidtoolSmooth.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolSmooth.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolSmooth.Margin = New System.Windows.Forms.Padding(-92, 22, 0, 2)
        Me.SolidtoolSmooth.Name = "SolidtoolSmooth"
        Me.SolidtoolSmooth.Size = New System.Drawing.Size(92, 20)
        Me.SolidtoolSmooth.Tag = "Light_Shadow"
        Me.SolidtoolSmooth.Text = "Shadow"
        '
        'SolidtoolSmoothSubdivision
        '
        Me.SolidtoolSmoothSubdivision.AutoSize = False
        Me.SolidtoolSmoothSubdivision.Image = CType(resources.GetObject("SolidtoolSmoothSubdivision.Image"), System.Drawing.Image)
        Me.SolidtoolSmoothSubdivision.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidtoolSmoothSubdivision.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolSmoothSubdivision.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolSmoothSubdivision.Margin = New System.Windows.Forms.Padding(-92, 44, 0, 2)
        Me.SolidtoolSmoothSubdivision.Name = "SolidtoolSmoothSubdivision"
        Me.SolidtoolSmoothSubdivision.Size = New System.Drawing.Size(92, 20)
        Me.SolidtoolSmoothSubdivision.Tag = "Solid_Enter_Mirror"
        Me.SolidtoolSmoothSubdivision.Text = "Smoothing"
        '
        'SolidToolViewport1
        '
        Me.SolidToolViewport1.Checked = True
        Me.SolidToolViewport1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SolidToolViewport1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolViewport1.ForeColor = System.Drawing.Color.Black
        Me.SolidToolViewport1.Image = CType(resources.GetObject("SolidToolViewport1.Image"), System.Drawing.Image)
        Me.SolidToolViewport1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolViewport1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolViewport1.Margin = New System.Windows.Forms.Padding(3, 10, 0, 2)
        Me.SolidToolViewport1.Name = "SolidToolViewport1"
        Me.SolidToolViewport1.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolViewport1.Tag = "SOLIDEDIT_Smooth"
        Me.SolidToolViewport1.Text = "Smooth"
        '
        'SolidToolViewport2
        '
        Me.SolidToolViewport2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolViewport2.ForeColor = System.Drawing.Color.LightGray
        Me.SolidToolViewport2.Image = CType(resources.GetObject("SolidToolViewport2.Image"), System.Drawing.Image)
        Me.SolidToolViewport2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolViewport2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolViewport2.Margin = New System.Windows.Forms.Padding(5, 10, 0, 2)
        Me.SolidToolViewport2.Name = "SolidToolViewport2"
        Me.SolidToolViewport2.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolViewport2.Tag = "SOLIDEDIT_MergeEdges"
        Me.SolidToolViewport2.Text = "Smooth Subdivision"
        '
        'SolidToolViewport3
        '
        Me.SolidToolViewport3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolViewport3.ForeColor = System.Drawing.Color.LightGray
        Me.SolidToolViewport3.Image = CType(resources.GetObject("SolidToolViewport3.Image"), System.Drawing.Image)
        Me.SolidToolViewport3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolViewport3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolViewport3.Margin = New System.Windows.Forms.Padding(-52, 36, 0, 2)
        Me.SolidToolViewport3.Name = "SolidToolViewport3"
        Me.SolidToolViewport3.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolViewport3.Tag = "SOLIDEDIT_Hexa"
        Me.SolidToolViewport3.Text = "Bevel"
        '
        'SolidToolViewport4
        '
        Me.SolidToolViewport4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SolidToolViewport4.ForeColor = System.Drawing.Color.LightGray
        Me.SolidToolViewport4.Image = CType(resources.GetObject("SolidToolViewport4.Image"), System.Drawing.Image)
        Me.SolidToolViewport4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SolidToolViewport4.Margin = New System.Windows.Forms.Padding(5, 36, 0, 2)
        Me.SolidToolViewport4.Name = "SolidToolViewport4"
        Me.SolidToolViewport4.Size = New System.Drawing.Size(23, 20)
        Me.SolidToolViewport4.Tag = "_PerspectiveToggle"
        Me.SolidToolViewport4.Text = "Convert Surface"
        '
        'SolidToolView3d
        '
        Me.SolidToolView3d.AutoSize = False
        Me.SolidToolView3d.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidToolView3dTop, Me.SolidToolView3dBottom, Me.SolidToolView3dLeft, Me.SolidToolView3dRight, Me.SolidToolView3dFront, Me.SolidToolView3dBack, Me.SolidToolView3dSW, Me.SolidToolView3dSE, Me.SolidToolView3dNE, Me.SolidToolView3dNW})
        Me.SolidToolView3d.Image = Global.ObjLib.My.Resources.Resources.ViewportRight
        Me.SolidToolView3d.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SolidToolView3d.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolView3d.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolView3d.Name = "SolidToolView3d"
        Me.SolidToolView3d.Size = New System.Drawing.Size(85, 20)
        Me.SolidToolView3d.Text = "Viewport"
        Me.SolidToolView3d.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SolidToolView3d.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidToolView3dTop
        '
        Me.SolidToolView3dTop.Image = Global.ObjLib.My.Resources.Resources.ViewportRight
        Me.SolidToolView3dTop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolView3dTop.Name = "SolidToolView3dTop"
        Me.SolidToolView3dTop.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dTop.Tag = "_Top"
        Me.SolidToolView3dTop.Text = "Viewport"
        '
        'SolidToolView3dBottom
        '
        Me.SolidToolView3dBottom.Image = Global.ObjLib.My.Resources.Resources.ViewBottom
        Me.SolidToolView3dBottom.Name = "SolidToolView3dBottom"
        Me.SolidToolView3dBottom.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dBottom.Tag = "_Bottom"
        Me.SolidToolView3dBottom.Text = "Bottom"
        '
        'SolidToolView3dLeft
        '
        Me.SolidToolView3dLeft.Image = Global.ObjLib.My.Resources.Resources.ViewLeft
        Me.SolidToolView3dLeft.Name = "SolidToolView3dLeft"
        Me.SolidToolView3dLeft.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dLeft.Tag = "_Left"
        Me.SolidToolView3dLeft.Text = "Left"
        '
        'SolidToolView3dRight
        '
        Me.SolidToolView3dRight.Image = Global.ObjLib.My.Resources.Resources.ViewRight
        Me.SolidToolView3dRight.Name = "SolidToolView3dRight"
        Me.SolidToolView3dRight.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dRight.Tag = "_Right"
        Me.SolidToolView3dRight.Text = "Right"
        '
        'SolidToolView3dFront
        '
        Me.SolidToolView3dFront.Image = Global.ObjLib.My.Resources.Resources.ViewFront
        Me.SolidToolView3dFront.Name = "SolidToolView3dFront"
        Me.SolidToolView3dFront.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dFront.Tag = "_Front"
        Me.SolidToolView3dFront.Text = "Front"
        '
        'SolidToolView3dBack
        '
        Me.SolidToolView3dBack.Image = Global.ObjLib.My.Resources.Resources.ViewBack
        Me.SolidToolView3dBack.Name = "SolidToolView3dBack"
        Me.SolidToolView3dBack.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dBack.Tag = "_Back"
        Me.SolidToolView3dBack.Text = "Back"
        '
        'SolidToolView3dSW
        '
        Me.SolidToolView3dSW.Image = Global.ObjLib.My.Resources.Resources.ViewSW
        Me.SolidToolView3dSW.Name = "SolidToolView3dSW"
        Me.SolidToolView3dSW.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dSW.Tag = "_SW_Isometric"
        Me.SolidToolView3dSW.Text = "SW Isometric"
        '
        'SolidToolView3dSE
        '
        Me.SolidToolView3dSE.Image = Global.ObjLib.My.Resources.Resources.ViewSE
        Me.SolidToolView3dSE.Name = "SolidToolView3dSE"
        Me.SolidToolView3dSE.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dSE.Tag = "_SE_Isometric"
        Me.SolidToolView3dSE.Text = "SE Isometric"
        '
        'SolidToolView3dNE
        '
        Me.SolidToolView3dNE.Image = Global.ObjLib.My.Resources.Resources.ViewNE
        Me.SolidToolView3dNE.Name = "SolidToolView3dNE"
        Me.SolidToolView3dNE.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dNE.Tag = "_NE_Isometric"
        Me.SolidToolView3dNE.Text = "NE Isometric"
        '
        'SolidToolView3dNW
        '
        Me.SolidToolView3dNW.Image = Global.ObjLib.My.Resources.Resources.ViewNW
        Me.SolidToolView3dNW.Name = "SolidToolView3dNW"
        Me.SolidToolView3dNW.Size = New System.Drawing.Size(114, 22)
        Me.SolidToolView3dNW.Tag = "_NW_Isometric"
        Me.SolidToolView3dNW.Text = "NW Isometric"
        '
        'SolidtoolUCS
        '
        Me.SolidtoolUCS.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidtoolUCSWorld, Me.SolidtoolFace, Me.SolidtoolUCSLocal, Me.SolidToolUSCView})
        Me.SolidtoolUCS.Image = Global.ObjLib.My.Resources.Resources.ColorMix
        Me.SolidtoolUCS.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolUCS.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolUCS.Name = "SolidtoolUCS"
        Me.SolidtoolUCS.Size = New System.Drawing.Size(55, 51)
        Me.SolidtoolUCS.Text = "Shade"
        Me.SolidtoolUCS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolUCSWorld
        '
        Me.SolidtoolUCSWorld.Image = Global.ObjLib.My.Resources.Resources.ColorMix
        Me.SolidtoolUCSWorld.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolUCSWorld.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolUCSWorld.Name = "SolidtoolUCSWorld"
        Me.SolidtoolUCSWorld.Size = New System.Drawing.Size(168, 38)
        Me.SolidtoolUCSWorld.Tag = "_Shade"
        Me.SolidtoolUCSWorld.Text = "Shade"
        '
        'SolidtoolFace
        '
        Me.SolidtoolFace.Image = Global.ObjLib.My.Resources.Resources.ViewportMixTheme
        Me.SolidtoolFace.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolFace.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolFace.Name = "SolidtoolFace"
        Me.SolidtoolFace.Size = New System.Drawing.Size(168, 38)
        Me.SolidtoolFace.Tag = "_Shade_Edged"
        Me.SolidtoolFace.Text = "Shade Edged"
        '
        'SolidtoolUCSLocal
        '
        Me.SolidtoolUCSLocal.Image = Global.ObjLib.My.Resources.Resources.Line_Copy
        Me.SolidtoolUCSLocal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolUCSLocal.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolUCSLocal.Name = "SolidtoolUCSLocal"
        Me.SolidtoolUCSLocal.Size = New System.Drawing.Size(168, 38)
        Me.SolidtoolUCSLocal.Tag = "_Hide"
        Me.SolidtoolUCSLocal.Text = "Wireframe"
        '
        'SolidToolUSCView
        '
        Me.SolidToolUSCView.Image = Global.ObjLib.My.Resources.Resources.ShadeMenuItem4
        Me.SolidToolUSCView.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidToolUSCView.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidToolUSCView.Name = "SolidToolUSCView"
        Me.SolidToolUSCView.Size = New System.Drawing.Size(168, 38)
        Me.SolidToolUSCView.Tag = ""
        Me.SolidToolUSCView.Text = ""
        '
        'SolidtoolModeMove
        '
        Me.SolidtoolModeMove.AutoSize = False
        Me.SolidtoolModeMove.BackColor = System.Drawing.Color.White
        Me.SolidtoolModeMove.Image = CType(resources.GetObject("SolidtoolModeMove.Image"), System.Drawing.Image)
        Me.SolidtoolModeMove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolModeMove.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolModeMove.Name = "SolidtoolModeMove"
        Me.SolidtoolModeMove.Size = New System.Drawing.Size(80, 20)
        Me.SolidtoolModeMove.Tag = "_Render_Render"
        Me.SolidtoolModeMove.Text = "Render"
        Me.SolidtoolModeMove.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidtoolModeRotate
        '
        Me.SolidtoolModeRotate.AutoSize = False
        Me.SolidtoolModeRotate.Image = CType(resources.GetObject("SolidtoolModeRotate.Image"), System.Drawing.Image)
        Me.SolidtoolModeRotate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolModeRotate.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolModeRotate.Margin = New System.Windows.Forms.Padding(-80, 24, 0, 2)
        Me.SolidtoolModeRotate.Name = "SolidtoolModeRotate"
        Me.SolidtoolModeRotate.Size = New System.Drawing.Size(80, 20)
        Me.SolidtoolModeRotate.Tag = ""
        Me.SolidtoolModeRotate.Text = "3d View"
        Me.SolidtoolModeRotate.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidtoolModeScale
        '
        Me.SolidtoolModeScale.AutoSize = False
        Me.SolidtoolModeScale.Image = CType(resources.GetObject("SolidtoolModeScale.Image"), System.Drawing.Image)
        Me.SolidtoolModeScale.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolModeScale.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolModeScale.Margin = New System.Windows.Forms.Padding(-80, 44, 0, 2)
        Me.SolidtoolModeScale.Name = "SolidtoolModeScale"
        Me.SolidtoolModeScale.Size = New System.Drawing.Size(80, 20)
        Me.SolidtoolModeScale.Tag = "Obje_Copying"
        Me.SolidtoolModeScale.Text = "Material"
        Me.SolidtoolModeScale.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'SolidtoolObject
        '
        Me.SolidtoolObject.BackColor = System.Drawing.Color.White
        Me.SolidtoolObject.ForeColor = System.Drawing.Color.Black
        Me.SolidtoolObject.Image = Global.ObjLib.My.Resources.Resources.Line
        Me.SolidtoolObject.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolObject.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolObject.Name = "SolidtoolObject"
        Me.SolidtoolObject.Size = New System.Drawing.Size(99, 33)
        Me.SolidtoolObject.Text = "Render Box"
        '
        'SolidtoolEditFace
        '
        Me.SolidtoolEditFace.Enabled = False
        Me.SolidtoolEditFace.Image = Global.ObjLib.My.Resources.Resources.ModeFaceBasic
        Me.SolidtoolEditFace.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolEditFace.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolEditFace.Margin = New System.Windows.Forms.Padding(-99, 38, 0, 2)
        Me.SolidtoolEditFace.Name = "SolidtoolEditFace"
        Me.SolidtoolEditFace.Size = New System.Drawing.Size(35, 35)
        Me.SolidtoolEditFace.Text = "Render"
        Me.SolidtoolEditFace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SolidtoolEditFace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolEditEdge
        '
        Me.SolidtoolEditEdge.Enabled = False
        Me.SolidtoolEditEdge.Image = CType(resources.GetObject("SolidtoolEditEdge.Image"), System.Drawing.Image)
        Me.SolidtoolEditEdge.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolEditEdge.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolEditEdge.Margin = New System.Windows.Forms.Padding(0, 38, 0, 2)
        Me.SolidtoolEditEdge.Name = "SolidtoolEditEdge"
        Me.SolidtoolEditEdge.Size = New System.Drawing.Size(37, 35)
        Me.SolidtoolEditEdge.Text = "Arc"
        Me.SolidtoolEditEdge.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SolidtoolEditEdge.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolEditPoint
        '
        Me.SolidtoolEditPoint.Enabled = False
        Me.SolidtoolEditPoint.Image = CType(resources.GetObject("SolidtoolEditPoint.Image"), System.Drawing.Image)
        Me.SolidtoolEditPoint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolEditPoint.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolEditPoint.Margin = New System.Windows.Forms.Padding(0, 38, 0, 2)
        Me.SolidtoolEditPoint.Name = "SolidtoolEditPoint"
        Me.SolidtoolEditPoint.Size = New System.Drawing.Size(39, 35)
        Me.SolidtoolEditPoint.Text = "UCS"
        Me.SolidtoolEditPoint.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SolidtoolEditPoint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'SolidtoolModeRender
        '
        Me.SolidtoolModeRender.Image = CType(resources.GetObject("SolidtoolModeRender.Image"), System.Drawing.Image)
        Me.SolidtoolModeRender.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SolidtoolModeRender.ImageTransparentColor = System.Drawing.Color.White
        Me.SolidtoolModeRender.Name = "SolidtoolModeRender"
        Me.SolidtoolModeRender.Size = New System.Drawing.Size(48, 43)
        Me.SolidtoolModeRender.Text = "Copy"
        Me.SolidtoolModeRender.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'Ribbon3Dtool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 178)
        Me.Controls.Add(Me.ToolStrip3d)
        Me.Name = "Ribbon3Dtool"
        Me.Text = "Ribbon3Dtool"
        Me.ToolStrip3d.ResumeLayout(False)
        Me.ToolStrip3d.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip3d As System.Windows.Forms.ToolStrip
    Friend WithEvents SolidToolDrawLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolDrawRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolDrawCircle As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidToolCube As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolPlane As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolSphere As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolCone As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolTorus As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolCylinder As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolWedge As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolPyramid As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolHelix As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolSep6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolCamera As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolLight As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SolidtoolLightPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidtoolLightArea As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidtoolLightSpot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidtoolLightSun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidToolSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolDevide As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolSmooth As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolSmoothSubdivision As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidToolViewport1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolViewport2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolViewport3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolViewport4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidToolSep4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidToolView3d As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SolidToolView3dTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dBottom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dLeft As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dRight As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dFront As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dSW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dSE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dNE As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolView3dNW As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolShade As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SolidToolShadeEdge As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolShadeShade As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolShadeWireframe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolRender As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents SolidToolRenderSolid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolRenderMaterial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolRenderTexture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolUCS As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SolidtoolUCSWorld As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidtoolFace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidtoolUCSLocal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SolidToolUSCView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolModeMove As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolModeRotate As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolModeScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolObject As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolEditFace As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolEditEdge As System.Windows.Forms.ToolStripButton
    Friend WithEvents SolidtoolEditPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SolidtoolModeRender As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
End Class
