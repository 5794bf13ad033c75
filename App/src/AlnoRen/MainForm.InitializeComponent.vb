Imports WeifenLuo.WinFormsUI.Docking
Imports App
Imports App.Resources

Namespace AlnoRen
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.File4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "File4ToolStripMenuItem", .Text = "", .Tag = ""}
        Me.File5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "File5ToolStripMenuItem", .Text = "", .Tag = ""}
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator24"}
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripMenuItem34", .Text = "Recent Files"}
        Me.ContextAddVertex = New System.Windows.Forms.ContextMenuStrip() With {.Name = "ContextAddVertex"}
        Me.ToolOSNAP = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolOSNAP", .Text = "OSNAP", .Image = My.Resources.GetBitmap77()}
        Me.SnapOverrideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverrideToolStripMenuItem", .Text = "Snap Overrides"}
        Me.SnapOverTemporaryTrackPoint = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverTemporaryTrackPoint", .Text = "Temporary Track Point"}
        Me.SnapOverFrom = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverFrom", .Text = "From"}
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem43"}
        Me.SnapOverOsnapSetting = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverOsnapSetting", .Text = "Osnap Settings..."}
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem48"}
        Me.PanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PanToolStripMenuItem", .Text = "Pan"}
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator5"}
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator2"}
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator3"}
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator4"}
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator6"}
        Me.TabView = New System.Windows.Forms.TabPage() With {.Name = StringTable.CachedString1588(), .Text = "View"}
        Me.InsertionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "InsertionToolStripMenuItem", .Text = "Insertion", .Tag = StringTable.LoadString1885()}
        Me.TangentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TangentToolStripMenuItem", .Text = "Tangent", .Tag = StringTable.LoadString1890()}
        Me.SnapOverEndPoint = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverEndPoint", .Text = "Endpoint"}
        Me.SnapOverMidPoint = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverMidPoint", .Text = "Midpoint"}
        Me.SnapOverIntersection = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverIntersection", .Text = "Intersection"}
        Me.SnapOverAppIntersection = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverAppIntersection", .Text = "Apparent Intersection"}
        Me.SnapOverExtention = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverExtention", .Text = "Extension"}
        Me.ToolStripMenuItem54 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem54"}
        Me.SnapOverCenter = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverCenter", .Text = "Center"}
        Me.SnapOverQuadrant = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverQuadrant", .Text = "Quadrant"}
        Me.SnapOverTangent = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverTangent", .Text = "Tangent"}
        Me.ToolStripMenuItem56 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem56"}
        Me.SnapOverPerpendicular = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverPerpendicular", .Text = "Perpendicular"}
        Me.SnapOverNode = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverNode", .Text = "Node"}
        Me.SnapOverInsertion = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverInsertion", .Text = "Insertion"}
        Me.SnapOverNearest = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverNearest", .Text = "Nearest"}
        Me.SnapOverNone = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SnapOverNone", .Text = "None"}
        Me.ToolStripMenuItem55 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem55"}
        Me.ToolStripMenuItem57 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem57"}
        Me.ToolStripDrawing = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripDrawing"}
        Me.ToolDrawLine = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawLine", .Text = "Line", .Tag = StringTable.GetString150()}
        Me.ToolDrawPline = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawPline", .Text = "Polyline", .Tag = StringTable.GetString167()}
        Me.ToolDrawCircle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawCircle", .Text = "Circle", .Tag = StringTable.GetString240()}
        Me.ToolDrawCircleMore = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolDrawCircleMore", .Text = "", .Tag = StringTable.NoCommandTag()}
        Me.TanTanTanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TanTanTanToolStripMenuItem", .Text = "Tan, Tan, Tan", .Tag = StringTable.GetString236()}
        Me.RichNewsTextBox = New System.Windows.Forms.RichTextBox() With {.Name = "RichNewsTextBox", .Text = "", .Location = New Point(590, 60), .Size = New Size(320, 200), .ReadOnly = True}
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton8", .Text = "Plug-ins"}
        Me.EkleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "EkleToolStripMenuItem", .Text = "Add"}
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.PanelCommand = New System.Windows.Forms.Panel() With {.Name = "PanelCommand", .Dock = DockStyle.Bottom, .Height = 28, .BackColor = Color.White}
        Me.TextBoxKomutGirisi = New System.Windows.Forms.TextBox() With {.Name = "TextBoxKomutGirisi", .Location = New Point(122, 4), .Size = New Size(600, 20), .BorderStyle = BorderStyle.None}
        Me.CommandLine = New System.Windows.Forms.RichTextBox() With {.Name = "CommandLine", .Text = "Command:", .Location = New Point(2, 4), .Size = New Size(120, 20), .Multiline = False, .BorderStyle = BorderStyle.None, .ScrollBars = RichTextBoxScrollBars.None, .WordWrap = False, .DetectUrls = False}
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel() With {.Name = "ToolStripLabel2", .Text = "Command"}
        Me.ToolCommandButton = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolCommandButton", .Text = "Command line"}
        Me.CommandHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CommandHistoryToolStripMenuItem", .Text = "Command History"}
        Me.ToolStripPlugins = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripPlugins"}
        Me.ToolStripButtonPlugin = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonPlugin", .Text = "Plug-in"}
        Me.LenghthenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "LenghthenToolStripMenuItem", .Text = "Lengthen"}
        Me.AddVertexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "AddVertexToolStripMenuItem", .Text = "Add Vertex"}
        Me.RemoveVertexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "RemoveVertexToolStripMenuItem", .Text = "Remove Vertex"}
        Me.StretcVertexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "StretcVertexToolStripMenuItem", .Text = "Stretch Vertex"}
        Me.MainProgressBar = New System.Windows.Forms.ProgressBar() With {.Name = "MainProgressBar", .Dock = DockStyle.Fill}
        Me.PanelProgressBar = New System.Windows.Forms.Panel() With {.Name = "PanelProgressBar", .Location = New Point(2, 676), .Size = New Size(216, 16), .Visible = False}
        Me.ToolAnnotationDimLinear = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimLinear", .Text = "Linear", .Tag = StringTable.GetString221()}
        Me.ToolAnnotationDimAligned = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimAligned", .Text = "Aligned", .Tag = StringTable.GetString223()}
        Me.ToolAnnotationDimLeader = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationLeader", .Text = "Leader", .Tag = StringTable.GetString173()}
        Me.ToolAnnotationDimAngular = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimAngular", .Text = "Angular", .Tag = StringTable.GetString230()}
        Me.ToolDrawRectangle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawRectangle", .Text = "Rectangle", .Tag = StringTable.GetString156()}
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawPolygon", .Text = "Polygon", .Tag = StringTable.GetString158()}
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawEllipse", .Text = "Ellipse", .Tag = StringTable.GetString161()}
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawSpline", .Text = "Spline", .Tag = StringTable.GetString213()}
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton16", .Text = "Multiline", .Tag = StringTable.GetString212()}
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton17", .Text = "Ray", .Tag = StringTable.GetString153()}
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton18", .Text = "Construction Line", .Tag = StringTable.GetString154()}
        Me.ToolClipboardPaste = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolClipboardPaste", .Text = "Paste"}
        Me.PasteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PasteToolStripMenuItem1", .Text = "Paste"}
        Me.PasteToOriginalCoordinatesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PasteToOriginalCoordinatesToolStripMenuItem1", .Text = "Paste to Original Coordinates"}
        Me.TextDialogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TextDialogToolStripMenuItem", .Text = "Text Dialog", .Tag = StringTable.GetString198()}
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem25"}
        Me.SelectSimilarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SelectSimilarToolStripMenuItem", .Text = "Select Similar", .Tag = StringTable.SelectSimilarText()}
        Me.ToolStripDeactivate = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripDeactivate", .Text = "Deactivate"}
        Me.SaveAsSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SaveAsSelectedToolStripMenuItem", .Text = "Save Selection As"}
        Me.ToolStripTaslakLine = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripTaslakLine"}
        Me.ToolStripTaslakLineDraw = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripTaslakLineDraw", .Text = "Draft Line"}
        Me.DirekTipiHesaplaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "DirekTipiHesaplaToolStripMenuItem", .Text = "Pole Type"}
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem27"}
        Me.ImportDwgDxfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ImportDwgDxfToolStripMenuItem", .Text = "External Reference (DXF)"}
        Me.TrafoEnerjilendirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TrafoEnerjilendirToolStripMenuItem", .Text = "Energize Transformer"}
        Me.MainTabControl = New ObjLib.Controls.Vs2010TabControl() With {.Name = "MainTabControl", .Dock = DockStyle.Top, .Height = 124}
        Me.ToolOutputButton = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolOutputButton", .Text = "Print Preview"}
        Me.dockPanel = New WeifenLuo.WinFormsUI.Docking.DockPanel() With {.Name = "dockPanel", .Dock = DockStyle.Fill}
        Me.ToolStripPropLType = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripPropLType", .Text = "Linetype", .AutoSize = False, .Width = 150, .DisplayStyle = ToolStripItemDisplayStyle.Image}
        Me.ToolLayerLayerCombo = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerLayerCombo", .Text = "Layer", .AutoSize = False, .Width = 200, .DisplayStyle = ToolStripItemDisplayStyle.Image}
        Me.ToolStripPropColor = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripPropColor", .Text = "Color", .AutoSize = False, .Width = 120, .DisplayStyle = ToolStripItemDisplayStyle.Image}
        Me.ToolStripPropLWeight = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripPropLWeight", .Text = "Lineweight", .AutoSize = False, .Width = 150, .DisplayStyle = ToolStripItemDisplayStyle.Image}
        Me.TabDrawingForms = New ObjLib.Controls.Vs2010TabControl() With {.Name = "TabDrawingForms", .Dock = DockStyle.Top, .Height = 24}
        Me.toolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem1", .Text = "Menu 1"}
        Me.toolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem2", .Text = "Menu 2"}
        Me.toolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem3", .Text = "Menu 3"}
        Me.toolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem4", .Text = "Menu 4"}
        Me.toolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem5", .Text = "Menu 5"}
        Me.toolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem6", .Text = "Menu 6"}
        Me.toolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem7", .Text = "Menu 7"}
        Me.toolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem8", .Text = "Menu 8"}
        Me.toolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem9", .Text = "Menu 9"}
        Me.toolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem10", .Text = "Menu 10"}
        Me.toolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "toolStripMenuItem11", .Text = "Menu 11"}
        Me.timer1 = New System.Windows.Forms.Timer(Me._components) With {.Interval = 100}
        Me.tabHome = New System.Windows.Forms.TabPage() With {.Name = StringTable.CachedString1402(), .Text = "Home"}
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me._components)
        Me.toolStrip2 = New System.Windows.Forms.ToolStrip() With {.Name = "toolStrip2"}
        Me.contextMenuNoSelected = New System.Windows.Forms.ContextMenuStrip() With {.Name = "contextMenuNoSelected"}
        Me.repeatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "repeatToolStripMenuItem", .Text = "Repeat", .Tag = StringTable.GetString1286()}
        Me.toolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "toolStripMenuItem19"}
        Me.zoomExtentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "zoomExtentToolStripMenuItem", .Text = "Zoom Extents", .Tag = StringTable.CachedString1606()}
        Me.zoomWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "zoomWindowToolStripMenuItem", .Text = "Zoom Window"}
        Me.zoomPreviousToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "zoomPreviousToolStripMenuItem", .Text = "Zoom Previous", .Tag = StringTable.CachedString1614()}
        Me.toolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "toolStripMenuItem20"}
        Me.undoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "undoToolStripMenuItem", .Text = "Undo", .Tag = StringTable.UndoText()}
        Me.redoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "redoToolStripMenuItem", .Text = "Redo", .Tag = StringTable.RedoText()}
        Me.toolStripMenuItem23 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "toolStripMenuItem23"}
        Me.propertiesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "propertiesToolStripMenuItem1", .Text = "Properties"}
        Me.drawingAidsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "drawingAidsToolStripMenuItem", .Text = "Drafting Settings", .Tag = StringTable.CachedString1642()}
        Me.optionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "optionsToolStripMenuItem", .Text = "Options", .Tag = StringTable.CachedString1646()}
        Me.contextMenuSelected = New System.Windows.Forms.ContextMenuStrip() With {.Name = "contextMenuSelected"}
        Me.rotateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "rotateToolStripMenuItem", .Text = "Rotate", .Tag = StringTable.CachedString416()}
        Me.scaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "scaleToolStripMenuItem", .Text = "Scale", .Tag = StringTable.CachedString420()}
        Me.moveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "moveToolStripMenuItem", .Text = "Move", .Tag = StringTable.CachedString417()}
        Me.copySelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "copySelectionToolStripMenuItem", .Text = "Copy Selection", .Tag = StringTable.CachedString415()}
        Me.sepDirekTipiHesapla = New System.Windows.Forms.ToolStripSeparator() With {.Name = "sepDirekTipiHesapla"}
        Me.propertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "propertiesToolStripMenuItem", .Text = "Properties"}
        Me.deselectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "deselectAllToolStripMenuItem", .Text = "Deselect All", .Tag = StringTable.CachedString1649()}
        Me.contextMenuPolyline = New System.Windows.Forms.ContextMenuStrip() With {.Name = "contextMenuPolyline"}
        Me.enterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "enterToolStripMenuItem", .Text = "Enter", .Tag = StringTable.LoadString1749()}
        Me.enterClosedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "enterClosedToolStripMenuItem", .Text = "Close", .Tag = StringTable.LoadString1764()}
        Me.toolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "toolStripMenuItem14"}
        Me.lineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "lineToolStripMenuItem", .Text = "Line", .Tag = StringTable.PolylineLineTag()}
        Me.arcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "arcToolStripMenuItem", .Text = "Arc", .Tag = StringTable.PolylineArcTag()}
        Me.undoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "undoToolStripMenuItem1", .Text = "Undo", .Tag = StringTable.CloseTubeTag()}
        Me.toolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "toolStripMenuItem16"}
        Me.cancelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "cancelToolStripMenuItem", .Text = "Cancel", .Tag = StringTable.LoadString1753()}
        Me.imageList2 = New System.Windows.Forms.ImageList(Me._components)
        Me.importDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "importDataToolStripMenuItem", .Text = "Planning Data"}
        Me.openToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "openToolStripMenuItem1", .Text = "Open"}
        Me.dsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "dsToolStripMenuItem", .Text = "Save DXF"}
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "exitToolStripMenuItem", .Text = "Exit"}
        Me.contextMenuPolar = New System.Windows.Forms.ContextMenuStrip() With {.Name = "contextMenuPolar"}
        Me.contexPolarMenu90 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "contexPolarMenu90", .Text = StringTable.LoadString1841()}
        Me.contexPolarMenu45 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "contexPolarMenu45", .Text = StringTable.LoadString1843()}
        Me.contexPolarMenu30 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "contexPolarMenu30", .Text = StringTable.LoadString1845()}
        Me.ContexPolarMenu22 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenu22", .Text = StringTable.LoadString1847()}
        Me.ContexPolarMenu18 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenu18", .Text = StringTable.LoadString1849()}
        Me.ContexPolarMenu15 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenu15", .Text = StringTable.LoadString1851()}
        Me.ContexPolarMenu10 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenu10", .Text = StringTable.LoadString1853()}
        Me.ContexPolarMenu5 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenu5", .Text = StringTable.GetString1243()}
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem31"}
        Me.ContexPolarMenuSettings = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ContexPolarMenuSettings", .Text = StringTable.LoadString1857()}
        Me.MenuStrip2 = New System.Windows.Forms.MenuStrip() With {.Name = "MenuStrip2", .Text = "MenuStrip", .Visible = False}
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolStripStatusLabel4", .Text = "Draw Order"}
        Me.SendBackButton1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SendBackButton1", .Text = "Send to Back"}
        Me.SendBackButton2 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SendBackButton2", .Text = "Send Backward"}
        Me.SendBackButton3 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SendBackButton3", .Text = "Send under Objects"}
        Me.BringFrontButton1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "BringFrontButton1", .Text = "Bring to Front"}
        Me.BringFrontButton2 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "BringFrontButton2", .Text = "Bring Forward"}
        Me.BringFrontButton3 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "BringFrontButton3", .Text = "Bring above Objects"}
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem18"}
        Me.ContextCoordinat = New System.Windows.Forms.ContextMenuStrip() With {.Name = "ContextCoordinat"}
        Me.CoordinateRelative = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CoordinateRelative", .Text = "Relative"}
        Me.CoordinateAbsolute = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CoordinateAbsolute", .Text = "Absolute"}
        Me.CoordinateGeografic = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CoordinateGeografic", .Text = "Geographic"}
        Me.CoordinateOff = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CoordinateOff", .Text = "Off"}
        Me.ClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ClipboardToolStripMenuItem", .Text = "Clipboard"}
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CutToolStripMenuItem", .Text = "Cut"}
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CopyToolStripMenuItem", .Text = "Copy"}
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PasteToolStripMenuItem", .Text = "Paste"}
        Me.PasteAsBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PasteAsBlockToolStripMenuItem", .Text = "Paste as Block"}
        Me.PasteToOriginalCoordinatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PasteToOriginalCoordinatesToolStripMenuItem", .Text = "Paste to Original Coordinates"}
        Me.Label7 = New System.Windows.Forms.Label() With {.Name = "Label7", .Text = "", .Location = New Point(30, 330), .AutoSize = True}
        Me.Label6 = New System.Windows.Forms.Label() With {.Name = "Label6", .Text = "", .Location = New Point(30, 310), .AutoSize = True}
        Me.Label1 = New System.Windows.Forms.Label() With {.Name = "Label1", .Text = "", .Location = New Point(30, 290), .AutoSize = True}
        Me.Label8 = New System.Windows.Forms.Label() With {.Name = "Label8", .Text = "", .Location = New Point(30, 350), .AutoSize = True}
        Me.TimerAnimation = New System.Windows.Forms.Timer(Me._components)
        Me.ToolStripButton22 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton22", .Text = "Tool 22"}
        Me.ToolStripButton35 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton35", .Text = "Tool 35"}
        Me.ToolStripButton36 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton36", .Text = "Tool 36"}
        Me.ToolStripButton37 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton37", .Text = "Tool 37"}
        Me.ToolStripComboRender = New System.Windows.Forms.ToolStripComboBox() With {.Name = "ToolStripComboRender"}
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator12"}
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton13", .Text = "Distance"}
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton14", .Text = "ID Point"}
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton() With {.Name = "ToolStripSplitButton1", .Text = "View"}
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripMenuItem28", .Text = "Orbit"}
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripMenuItem30", .Text = "Pan"}
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator7"}
        Me.MenuObjectEditSep1 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "MenuObjectEditSep1"}
        Me.ViewportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ViewportToolStripMenuItem", .Text = "Viewport"}
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem21"}
        Me.TopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TopToolStripMenuItem", .Text = "Top"}
        Me.LeftToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "LeftToolStripMenuItem", .Text = "Left"}
        Me.RightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "RightToolStripMenuItem", .Text = "Right"}
        Me.FrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "FrontToolStripMenuItem", .Text = "Front"}
        Me.BottomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "BottomToolStripMenuItem", .Text = "Bottom"}
        Me.PerfpectiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PerfpectiveToolStripMenuItem", .Text = "Perspective"}
        Me.ContextMenuOsnap = New System.Windows.Forms.ContextMenuStrip() With {.Name = "ContextMenuOsnap"}
        Me.EndPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "EndPointToolStripMenuItem", .Text = "Endpoint", .Tag = StringTable.LoadString1779()}
        Me.MidpointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "MidpointToolStripMenuItem", .Text = "Midpoint", .Tag = StringTable.LoadString1783()}
        Me.CenterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "CenterToolStripMenuItem", .Text = "Center", .Tag = StringTable.GetString1168()}
        Me.NodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "NodeToolStripMenuItem", .Text = "Node", .Tag = StringTable.GetString1023()}
        Me.QuadrantToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "QuadrantToolStripMenuItem", .Text = "Quadrant", .Tag = StringTable.LoadString1801()}
        Me.IntersectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "IntersectionToolStripMenuItem", .Text = "Intersection", .Tag = StringTable.LoadString1787()}
        Me.ExtentionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ExtentionToolStripMenuItem", .Text = "Extension", .Tag = StringTable.LoadString1794()}
        Me.PerpendicularToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PerpendicularToolStripMenuItem", .Text = "Perpendicular", .Tag = StringTable.LoadString1809()}
        Me.NearestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "NearestToolStripMenuItem", .Text = "Nearest", .Tag = StringTable.LoadString1819()}
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem24"}
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SettingsToolStripMenuItem", .Text = "Object Snap Settings...", .Tag = StringTable.LoadString1895()}
        Me.StatusStrip1 = New System.Windows.Forms.ToolStrip() With {.Name = "StatusStrip1", .Text = "StatusStrip", .Dock = DockStyle.Bottom, .GripStyle = ToolStripGripStyle.Hidden}
        Me.ToolStripKoordinat = New System.Windows.Forms.ToolStripLabel() With {.Name = "ToolStripKoordinat", .Text = "0.0000, 0.0000, 0.0000", .AutoSize = False, .Width = 220, .TextAlign = ContentAlignment.MiddleLeft}
        Me.ToolSnap = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolSnap", .Text = "SNAP", .Image = My.Resources.GetBitmap108()}
        Me.ToolGRID = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolGRID", .Text = "GRID", .Image = My.Resources.GetBitmap37()}
        Me.ToolORTHO = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolORTHO", .Text = "ORTHO", .Image = My.Resources.GetBitmap75()}
        Me.ToolPOLAR = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolPOLAR", .Text = "POLAR", .Image = My.Resources.GetBitmap88()}
        Me.ToolOTRACK = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolOTRACK", .Text = "OTRACK", .Image = My.Resources.GetBitmap79()}
        Me.ToolDYN = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDYN", .Text = "DYN", .Image = My.Resources.GetBitmap26()}
        Me.TabInsert = New System.Windows.Forms.TabPage() With {.Name = StringTable.CachedString1586(), .Text = "Insert"}
        Me.TabFile = New System.Windows.Forms.TabPage() With {.Name = "TabFile", .Text = "File"}
        Me.ContextMainFile = New System.Windows.Forms.ContextMenuStrip() With {.Name = "ContextMainFile"}
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripMenuItem26", .Text = "New"}
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "OpenToolStripMenuItem", .Text = "Open"}
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SaveToolStripMenuItem", .Text = "Save"}
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "SaveAsToolStripMenuItem", .Text = "Save As"}
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator19"}
        Me.OpenCADFileDXFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "OpenCADFileDXFToolStripMenuItem", .Text = "Open DXF"}
        Me.ExpoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ExpoToolStripMenuItem", .Text = "Export"}
        Me.İmportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "İmportToolStripMenuItem", .Text = "Import"}
        Me.ObjFileFormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ObjFileFormatToolStripMenuItem", .Text = "OBJ File"}
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator20"}
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "PrintPreviewToolStripMenuItem", .Text = "Print Preview"}
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator22"}
        Me.File1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "File1ToolStripMenuItem", .Text = "", .Tag = ""}
        Me.File2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "File2ToolStripMenuItem", .Text = "", .Tag = ""}
        Me.File3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "File3ToolStripMenuItem", .Text = "", .Tag = ""}
        Me.ToolDrawCircleCR = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawCircleCR", .Text = "Center, Radius", .Tag = StringTable.GetString240()}
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem12"}
        Me.ToolDrawCircleCD = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawCircleCD", .Text = "Center, Diameter", .Tag = StringTable.GetString247()}
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem13"}
        Me.ToolDrawCircle2P = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawCircle2P", .Text = "2-Point", .Tag = StringTable.GetString248()}
        Me.ToolDrawCircle3P = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawCircle3P", .Text = "3-Point", .Tag = StringTable.GetString244()}
        Me.ToolDrawArc = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawArc", .Text = "Arc", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcMore = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolDrawArcMore", .Text = "", .Tag = StringTable.NoCommandTag()}
        Me.ToolDrawArc3P = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArc3P", .Text = "3-Point", .Tag = StringTable.GetString128()}
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem49"}
        Me.ToolDrawArcSCE = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSCE", .Text = "Start, Center, End", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcSCA = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSCA", .Text = "Start, Center, Angle", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcSCL = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSCL", .Text = "Start, Center, Length", .Tag = StringTable.GetString126()}
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem50"}
        Me.ToolDrawArcSEA = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSEA", .Text = "Start, End, Angle", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcSED = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSED", .Text = "Start, End, Direction", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcSER = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcSER", .Text = "Start, End, Radius", .Tag = StringTable.GetString126()}
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem51"}
        Me.ToolDrawArcCSE = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcCSE", .Text = "Center, Start, End", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcCSA = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcCSA", .Text = "Center, Start, Angle", .Tag = StringTable.GetString126()}
        Me.ToolDrawArcCSL = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolDrawArcCSL", .Text = "Center, Start, Length", .Tag = StringTable.GetString126()}
        Me.ToolDrawHatch = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawHatch", .Text = "Hatch", .Tag = StringTable.GetString205()}
        Me.ToolDrawPoint = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolDrawPoint", .Text = "Point", .Tag = StringTable.GetString249()}
        Me.ToolStripModify = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripModify"}
        Me.ToolModifyMove = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyMove", .Text = "Move", .Tag = StringTable.CachedString417()}
        Me.ToolModifyCopy = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyCopy", .Text = "Copy", .Tag = StringTable.CachedString415()}
        Me.ToolModifyRotate = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyRotate", .Text = "Rotate", .Tag = StringTable.CachedString416()}
        Me.ToolModifyMirror = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyMirror", .Text = "Mirror", .Tag = "MIRROR"}
        Me.ToolModifyScale = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyScale", .Text = "Scale", .Tag = StringTable.CachedString420()}
        Me.ToolModifyTrim = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyTrim", .Text = "Trim", .Tag = "TRIM"}
        Me.ToolModifyChamfer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyChamfer", .Text = "Chamfer", .Tag = "CHAMFER"}
        Me.ToolModifyFillet = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyFillet", .Text = "Fillet", .Tag = "FILLET"}
        Me.ToolModifyArray = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyArray", .Text = "Array", .Tag = "ARRAY"}
        Me.ToolModifyErase = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyErase", .Text = "Erase", .Tag = StringTable.CachedString441()}
        Me.ToolModifyExplode = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyExplode", .Text = "Explode", .Tag = "EXPLODE"}
        Me.ToolModifyOffset = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyOffset", .Text = "Offset", .Tag = "OFFSET"}
        Me.ToolStripLayer = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripLayer"}
        Me.ToolLayer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayer", .Text = "Layer Properties"}
        Me.ToolLayerHideSelectedLayer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerHideSelectedLayer", .Text = "Off", .Tag = StringTable.LayerOffCommand()}
        Me.ToolLayerHideAllExceptSelected = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerHideAllExceptSelected", .Text = "Isolate", .Tag = StringTable.LayerIsolateCommand()}
        Me.ToolLayerLockSelected = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerLockSelected", .Text = "Lock", .Tag = StringTable.LayerLockCommand()}
        Me.ToolLayerChangetoCurrentLayer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerChangetoCurrentLayer", .Text = "Make Current", .Tag = StringTable.LayerCurrentCommand()}
        Me.ToolLayerShowAll = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerShowAll", .Text = "All On", .Tag = StringTable.cH()}
        Me.ToolLayerRestoreAfterLayISO = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerRestoreAfterLayISO", .Text = "Unisolate", .Tag = StringTable.LayerUnisolateCommand()}
        Me.ToolLayerUnlockSelected = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerUnlockSelected", .Text = "Unlock", .Tag = StringTable.LayerUnlockCommand()}
        Me.ToolLayerMatch = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLayerMatch", .Text = "Change to Layer", .Tag = StringTable.LayerMoveCommand()}
        Me.ToolStripClipboard = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripClipboard"}
        Me.ToolClipboardCut = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolClipboardCut", .Text = "Cut"}
        Me.ToolClipboardCopy = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolClipboardCopy", .Text = "Copy"}
        Me.ToolClipboardMatch = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolClipboardMatch", .Text = "Match Properties", .Tag = "MATCHPROP"}
        Me.ToolStripProperties = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripProperties"}
        Me.ToolStripInsert = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripInsert"}
        Me.ToolBlockInsert = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolBlockInsert", .Text = "Insert", .Tag = StringTable.GetString188()}
        Me.ToolBlockCreate = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolBlockCreate", .Text = "Create", .Tag = StringTable.GetString178()}
        Me.ToolBlockEdit = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolBlockEdit", .Text = "Edit", .Tag = StringTable.GetString181()}
        Me.ToolBlockAttribute = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolBlockAttribute", .Text = "Attribute", .Tag = StringTable.GetString187()}
        Me.ToolStripAnnotation = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripAnnotation"}
        Me.ToolAnnotationText = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationText", .Text = "Text", .Tag = StringTable.GetString194()}
        Me.ToolStripInsertBlock = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripInsertBlock"}
        Me.ToolStripInsertInsert = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertInsert", .Text = "Insert Block", .Tag = StringTable.GetString188()}
        Me.ToolStripInsertEditAttribute = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertEditAttribute", .Text = "Edit Attribute", .Tag = StringTable.GetString185()}
        Me.ToolStripBlockDefinition = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripBlockDefinition"}
        Me.ToolStripInsertCreateBlock = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertCreateBlock", .Text = "Create Block", .Tag = StringTable.GetString178()}
        Me.ToolStripInsertDefineAttributes = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertDefineAttributes", .Text = "Define Attributes", .Tag = StringTable.GetString187()}
        Me.ToolStripInsertBlockEditor = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertBlockEditor", .Text = "Block Editor", .Tag = StringTable.GetString181()}
        Me.ToolStripDesignCenter = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripDesignCenter"}
        Me.ToolStripButtonDesignCenter = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButtonDesignCenter", .Text = "Design Center", .Tag = "ADCENTER"}
        Me.TabOutput = New System.Windows.Forms.TabPage() With {.Name = StringTable.CachedString1594(), .Text = "Output"}
        Me.TabFormat = New System.Windows.Forms.TabPage() With {.Name = StringTable.CachedString1591(), .Text = "Format"}
        Me.ToolStripViewPalettes = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripViewPalettes"}
        Me.ToolStripViewProperty = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripViewProperty", .Text = "Properties"}
        Me.ToolStripFormat = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripFormat"}
        Me.ToolFormatLayer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatLayer", .Text = "Layer", .Tag = StringTable.GetString2309()}
        Me.ToolFormatColor = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatColor", .Text = "Color", .Tag = StringTable.GetString2312()}
        Me.ToolFormatLType = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatLType", .Text = "Linetype", .Tag = StringTable.GetString2316()}
        Me.ToolFormatLWeight = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatLWeight", .Text = "Lineweight", .Tag = StringTable.StringAt2551()}
        Me.ToolFormatTextStyle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatTextStyle", .Text = "Text Style", .Tag = StringTable.GetString2323()}
        Me.ToolFormatDimStyle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatDimStyle", .Text = "Dimension Style", .Tag = StringTable.GetString2327()}
        Me.ToolFormatPointStyle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatPointStyle", .Text = "Point Style", .Tag = StringTable.GetString2331()}
        Me.ToolFormatMlineStyle = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolFormatMlineStyle", .Text = "Multiline Style", .Tag = StringTable.GetString2335()}
        Me.ToolStripOutputPrint = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripOutputPrint"}
        Me.ToolStripOutputPrinter = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripOutputPrinter", .Text = "Plot"}
        Me.ToolStripOutputExport = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripOutputExport"}
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton19", .Text = "PDF"}
        Me.TabPage1 = New System.Windows.Forms.TabPage() With {.Name = StringTable.GetString2367(), .Text = "Map"}
        Me.LabelRibbonResize = New System.Windows.Forms.Label() With {.Name = "LabelRibbonResize", .Text = "", .Location = New Point(930, 0), .Size = New Size(24, 22), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.PanelStarting = New System.Windows.Forms.Panel() With {.Name = "PanelStarting", .Location = New Point(0, 150), .Size = New Size(960, 400), .BackColor = Color.White}
        Me.StartButtonStarDrawing = New System.Windows.Forms.Button() With {.Name = "StartButtonStarDrawing", .Text = "Start Drawing", .Location = New Point(30, 60), .Size = New Size(160, 40)}
        Me.StartButtonOpen = New System.Windows.Forms.Button() With {.Name = "StartButtonOpen", .Text = "Open", .Location = New Point(30, 110), .Size = New Size(160, 40)}
        Me.StartLabelRecentProject = New System.Windows.Forms.Label() With {.Name = "StartLabelRecentProject", .Text = "Recent Projects", .Location = New Point(230, 30), .AutoSize = True}
        Me.StartLabelNews = New System.Windows.Forms.Label() With {.Name = "StartLabelNews", .Text = "News", .Location = New Point(590, 30), .AutoSize = True}
        Me.TabPageStarting = New System.Windows.Forms.TabPage() With {.Name = "TabPageStarting", .Text = "Start"}
        Me.ToolLWT = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolLWT", .Text = "LWT", .Image = My.Resources.GetBitmap58()}
        Me.ToolStripColor = New System.Windows.Forms.ToolStripLabel() With {.Name = "ToolStripColor"}
        Me.ToolStripLineWeight = New System.Windows.Forms.ToolStripLabel() With {.Name = "ToolStripLineWeight"}
        Me.ToolStripLineTypes = New System.Windows.Forms.ToolStripLabel() With {.Name = "ToolStripLineTypes"}
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton4", .Text = "Help"}
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton7", .Text = "Options"}
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem22"}
        Me.ToolAnnotationTextMore = New System.Windows.Forms.ToolStripDropDownButton() With {.Name = "ToolAnnotationTextMore", .Text = "", .Tag = StringTable.NoCommandTag()}
        Me.TextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TextToolStripMenuItem", .Text = "Single Line Text", .Tag = StringTable.GetString194()}
        Me.MultilineTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "MultilineTextToolStripMenuItem", .Text = "Multiline Text", .Tag = StringTable.GetString201()}
        Me.ToolAnnotationDimDiameter = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimDiameter", .Text = "Diameter", .Tag = StringTable.GetString228()}
        Me.ScaleRasterimageRaster = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ScaleRasterimageRaster", .Text = "Scale Raster Image"}
        Me.ToolAnnotationDimRadius = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimRadius", .Text = "Radius", .Tag = StringTable.GetString225()}
        Me.ToolModifyStretch = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyStretch", .Text = "Stretch", .Tag = "STRETCH"}
        Me.ToolModifyExtent = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyExtent", .Text = "Extend", .Tag = "EXTEND"}
        Me.ToolModifyJoin = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolModifyJoin", .Text = "Join", .Tag = "JOIN"}
        Me.ToolStripInsertReferance = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripInsertReferance"}
        Me.ToolStripInsertImage = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripInsertImage", .Text = "Image", .Tag = StringTable.GetString216()}
        Me.RecentInputsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "RecentInputsToolStripMenuItem", .Text = "Recent Input"}
        Me.RecentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "RecentToolStripMenuItem", .Text = "Recent Commands"}
        Me.LastCommandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "LastCommandToolStripMenuItem", .Text = "Last Command"}
        Me.RecentinputToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "RecentinputToolStripMenuItem", .Text = "Recent Points"}
        Me.ToolStripMenuItem45 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem45"}
        Me.ToolStripMenuItem46 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem46"}
        Me.ToolStripMenuItemErase = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripMenuItemErase", .Text = "Erase", .Tag = StringTable.CachedString441()}
        Me.StartLabelNew = New System.Windows.Forms.Label() With {.Name = "StartLabelNew", .Text = "New", .Location = New Point(30, 30), .AutoSize = True}
        Me.ToolStripViewBlocks = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripViewBlocks", .Text = "Blocks"}
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox() With {.Name = "ComboBoxLanguage", .Location = New Point(30, 200), .Size = New Size(160, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
        Me.LabelChangeLanguage = New System.Windows.Forms.Label() With {.Name = "LabelChangeLanguage", .Text = "Language", .Location = New Point(30, 180), .AutoSize = True}
        Me.TabHelp = New System.Windows.Forms.TabPage() With {.Name = "TabHelp", .Text = "Help"}
        Me.ToolStripHelp = New System.Windows.Forms.ToolStrip() With {.Name = "ToolStripHelp", .Dock = DockStyle.Top}
        Me.ToolStripHelpActivate = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripHelpActivate", .Text = "Activate"}
        Me.ToolStripHelpAbout = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripHelpAbout", .Text = "About"}
        Me.ListBoxFileRecent = New System.Windows.Forms.ListBox() With {.Name = "ListBoxFileRecent", .Location = New Point(230, 60), .Size = New Size(320, 200), .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 36}
        Me.Button2 = New System.Windows.Forms.Button() With {.Name = "Button2", .Text = "Plug-ins", .Location = New Point(30, 240), .Size = New Size(160, 30)}
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripMenuItem32"}
        Me.TanTanRadiusToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "TanTanRadiusToolStripMenuItem", .Text = "Tan, Tan, Radius", .Tag = StringTable.GetString238()}
        Me.ToolAnnotationDimLineer = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolAnnotationDimLineer", .Text = "Linear", .Tag = StringTable.GetString222()}
        Me.EskiVersiyonAçToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "EskiVersiyonAçToolStripMenuItem", .Text = "Open Drawing"}
        Me.ToolStripEcwimport = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripEcwimport", .Text = "Attach Image", .Tag = StringTable.GetString217()}
        Me.MalzemeListesiHesaplaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "MalzemeListesiHesaplaToolStripMenuItem", .Text = "Bill of Materials"}
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator1"}
        Me.ToolStripViewportTop = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripViewportTop", .Text = "Top", .Checked = True}
        Me.ToolStripViewportPers = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripViewportPers", .Text = "Perspective"}
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator8"}
        Me.ToolStripMove3D = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripMove3D", .Text = "Move", .Checked = True}
        Me.ToolStripRotate3D = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripRotate3D", .Text = "Rotate"}
        Me.ToolStripScale3D = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripScale3D", .Text = "Scale"}
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator9"}
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox() With {.Name = "ToolStripComboBox1"}
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator10"}
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton() With {.Name = "ToolStripButton1", .Text = "3D"}
        Me.ToolStripComboBox2 = New System.Windows.Forms.ToolStripComboBox() With {.Name = "ToolStripComboBox2", .DropDownStyle = ComboBoxStyle.DropDownList}
        Me.ToolStripGrup = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "ToolStripGrup", .Text = "Group"}
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripSeparator11"}
        Me.GruplandırToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "GruplandırToolStripMenuItem1", .Text = "Group"}
        Me.GrubuÇözToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem() With {.Name = "GrubuÇözToolStripMenuItem1", .Text = "Ungroup"}
        Me.ToolStripGrupSep = New System.Windows.Forms.ToolStripSeparator() With {.Name = "ToolStripGrupSep"}
        Me.Button1 = New System.Windows.Forms.Button() With {.Name = "Button1", .Text = "...", .Dock = DockStyle.Left, .Width = 24}
        ' Second names that the code uses for the same controls.
        Me.RightMenuItem = Me.RightToolStripMenuItem
        Me.FrontMenuItem = Me.FrontToolStripMenuItem
        Me.BottomMenuItem = Me.BottomToolStripMenuItem
        Me.PerspectiveMenuItem = Me.PerfpectiveToolStripMenuItem
        Me.OsnapContextMenu = Me.ContextMenuOsnap
        Me.EndPointMenuItem = Me.EndPointToolStripMenuItem
        Me.MidpointMenuItem = Me.MidpointToolStripMenuItem
        Me.CenterMenuItem = Me.CenterToolStripMenuItem
        Me.NodeMenuItem = Me.NodeToolStripMenuItem
        Me.QuadrantMenuItem = Me.QuadrantToolStripMenuItem
        Me.IntersectionMenuItem = Me.IntersectionToolStripMenuItem
        Me.ExtensionMenuItem = Me.ExtentionToolStripMenuItem
        Me.PerpendicularMenuItem = Me.PerpendicularToolStripMenuItem
        Me.NearestMenuItem = Me.NearestToolStripMenuItem
        Me.SettingsSeparator = Me.ToolStripMenuItem24
        Me.SettingsMenuItem = Me.SettingsToolStripMenuItem
        Me.StatusStrip = Me.StatusStrip1
        Me.CoordinateLabel = Me.ToolStripKoordinat
        Me.SnapButton = Me.ToolSnap
        Me.GridButton = Me.ToolGRID
        Me.OrthoButton = Me.ToolORTHO
        Me.PolarButton = Me.ToolPOLAR
        Me.OtrackButton = Me.ToolOTRACK
        Me.DynButton = Me.ToolDYN
        Me.InsertTabPage = Me.TabInsert
        Me.FileTabPage = Me.TabFile
        Me.MainFileContextMenu = Me.ContextMainFile
        Me.FileHeaderMenuItem = Me.ToolStripMenuItem26
        Me.OpenMenuItem = Me.OpenToolStripMenuItem
        Me.SaveMenuItem = Me.SaveToolStripMenuItem
        Me.SaveAsMenuItem = Me.SaveAsToolStripMenuItem
        Me.OpenSaveSeparator = Me.ToolStripSeparator19
        Me.OpenDxfMenuItem = Me.OpenCADFileDXFToolStripMenuItem
        Me.ExportMenuItem = Me.ExpoToolStripMenuItem
        Me.ImportMenuItem = Me.İmportToolStripMenuItem
        Me.ObjFormatMenuItem = Me.ObjFileFormatToolStripMenuItem
        Me.ImportSeparator = Me.ToolStripSeparator20
        Me.PrintPreviewMenuItem = Me.PrintPreviewToolStripMenuItem
        Me.PrintSeparator = Me.ToolStripSeparator22
        Me.RecentFile1MenuItem = Me.File1ToolStripMenuItem
        Me.RecentFile2MenuItem = Me.File2ToolStripMenuItem
        Me.RecentFile3MenuItem = Me.File3ToolStripMenuItem
        Me.StartingTabPage = Me.TabPageStarting
        Me.ColorLabel = Me.ToolStripColor
        Me.LineWeightLabel = Me.ToolStripLineWeight
        Me.LineTypesLabel = Me.ToolStripLineTypes
        Me.AnnotationTextMoreButton = Me.ToolAnnotationTextMore
        Me.TextMenuItem = Me.TextToolStripMenuItem
        Me.MultilineTextMenuItem = Me.MultilineTextToolStripMenuItem
        Me.DimDiameterButton = Me.ToolAnnotationDimDiameter
        Me.RasterImageScaleMenuItem = Me.ScaleRasterimageRaster
        Me.DimRadiusButton = Me.ToolAnnotationDimRadius
        Me.StretchButton = Me.ToolModifyStretch
        Me.ExtentButton = Me.ToolModifyExtent
        Me.JoinButton = Me.ToolModifyJoin
        Me.InsertReferenceToolStrip = Me.ToolStripInsertReferance
        Me.InsertImageButton = Me.ToolStripInsertImage
        Me.RecentInputsMenuItem = Me.RecentInputsToolStripMenuItem
        Me.RecentMenuItem = Me.RecentToolStripMenuItem
        Me.LastCommandMenuItem = Me.LastCommandToolStripMenuItem
        Me.RecentInputMenuItem = Me.RecentinputToolStripMenuItem
        Me.SeparatorFortyFive = Me.ToolStripMenuItem45
        Me.SeparatorFortySix = Me.ToolStripMenuItem46
        Me.EraseMenuItem = Me.ToolStripMenuItemErase
        Me.ChangeLanguageLabel = Me.LabelChangeLanguage
        Me.HelpTabPage = Me.TabHelp
        Me.HelpToolStrip = Me.ToolStripHelp
        Me.HelpActivateButton = Me.ToolStripHelpActivate
        Me.HelpAboutButton = Me.ToolStripHelpAbout
        Me.SeparatorThirtyTwo = Me.ToolStripMenuItem32
        Me.BomMenuItem = Me.MalzemeListesiHesaplaToolStripMenuItem
        Me.FirstSeparator = Me.ToolStripSeparator1
        Me.Move3DButton = Me.ToolStripMove3D
        Me.Rotate3DButton = Me.ToolStripRotate3D
        Me.Scale3DButton = Me.ToolStripScale3D
        Me.FirstComboBox = Me.ToolStripComboBox1
        Me.FirstToolButton = Me.ToolStripButton1
        Me.SecondComboBox = Me.ToolStripComboBox2
        Me.GroupToolItem = Me.ToolStripGrup
        Me.GroupingSeparator = Me.ToolStripSeparator11
        Me.GroupMenuItem = Me.GruplandırToolStripMenuItem1
        Me.UngroupMenuItem = Me.GrubuÇözToolStripMenuItem1
        Me.GroupSeparator = Me.ToolStripGrupSep
        Me.ActionButton = Me.Button1
        Me.TanTanRadiusMenuItem = Me.TanTanRadiusToolStripMenuItem
        Me.EskiVersiyonAcToolStripMenuItem = Me.EskiVersiyonAçToolStripMenuItem
        Me.ContextAddVertex.SuspendLayout()
        Me.TabView.SuspendLayout()
        Me.ToolStripDrawing.SuspendLayout()
        Me.PanelCommand.SuspendLayout()
        Me.ToolStripPlugins.SuspendLayout()
        Me.PanelProgressBar.SuspendLayout()
        Me.MainTabControl.SuspendLayout()
        Me.TabDrawingForms.SuspendLayout()
        Me.tabHome.SuspendLayout()
        Me.toolStrip2.SuspendLayout()
        Me.contextMenuNoSelected.SuspendLayout()
        Me.contextMenuSelected.SuspendLayout()
        Me.contextMenuPolyline.SuspendLayout()
        Me.contextMenuPolar.SuspendLayout()
        Me.MenuStrip2.SuspendLayout()
        Me.ContextCoordinat.SuspendLayout()
        Me.ContextMenuOsnap.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.TabInsert.SuspendLayout()
        Me.TabFile.SuspendLayout()
        Me.ContextMainFile.SuspendLayout()
        Me.ToolStripModify.SuspendLayout()
        Me.ToolStripLayer.SuspendLayout()
        Me.ToolStripClipboard.SuspendLayout()
        Me.ToolStripProperties.SuspendLayout()
        Me.ToolStripInsert.SuspendLayout()
        Me.ToolStripAnnotation.SuspendLayout()
        Me.ToolStripInsertBlock.SuspendLayout()
        Me.ToolStripBlockDefinition.SuspendLayout()
        Me.ToolStripDesignCenter.SuspendLayout()
        Me.TabOutput.SuspendLayout()
        Me.TabFormat.SuspendLayout()
        Me.ToolStripViewPalettes.SuspendLayout()
        Me.ToolStripFormat.SuspendLayout()
        Me.ToolStripOutputPrint.SuspendLayout()
        Me.ToolStripOutputExport.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.PanelStarting.SuspendLayout()
        Me.TabPageStarting.SuspendLayout()
        Me.ToolStripInsertReferance.SuspendLayout()
        Me.TabHelp.SuspendLayout()
        Me.ToolStripHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripDrawing
        '
        Me.ToolStripDrawing.Items.AddRange(New ToolStripItem() {Me.ToolDrawLine, Me.ToolDrawPline, Me.ToolDrawCircle, Me.ToolDrawCircleMore, Me.ToolDrawArc, Me.ToolDrawArcMore, Me.ToolDrawRectangle, Me.ToolStripButton10, Me.ToolStripButton11, Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripButton17, Me.ToolStripButton18, Me.ToolDrawHatch, Me.ToolDrawPoint})
        '
        'ToolDrawCircleMore
        '
        Me.ToolDrawCircleMore.DropDownItems.AddRange(New ToolStripItem() {Me.ToolDrawCircleCR, Me.ToolStripMenuItem12, Me.ToolDrawCircleCD, Me.ToolStripMenuItem13, Me.ToolDrawCircle2P, Me.ToolDrawCircle3P, Me.ToolStripSeparator5, Me.TanTanRadiusToolStripMenuItem, Me.TanTanTanToolStripMenuItem})
        '
        'ToolDrawArcMore
        '
        Me.ToolDrawArcMore.DropDownItems.AddRange(New ToolStripItem() {Me.ToolDrawArc3P, Me.ToolStripMenuItem49, Me.ToolDrawArcSCE, Me.ToolDrawArcSCA, Me.ToolDrawArcSCL, Me.ToolStripMenuItem50, Me.ToolDrawArcSEA, Me.ToolDrawArcSED, Me.ToolDrawArcSER, Me.ToolStripMenuItem51, Me.ToolDrawArcCSE, Me.ToolDrawArcCSA, Me.ToolDrawArcCSL})
        '
        'ToolStripModify
        '
        Me.ToolStripModify.Items.AddRange(New ToolStripItem() {Me.ToolModifyMove, Me.ToolModifyCopy, Me.ToolModifyRotate, Me.ToolModifyMirror, Me.ToolModifyScale, Me.ToolModifyStretch, Me.ToolModifyTrim, Me.ToolModifyExtent, Me.ToolModifyChamfer, Me.ToolModifyFillet, Me.ToolModifyArray, Me.ToolModifyOffset, Me.ToolModifyExplode, Me.ToolModifyJoin, Me.ToolModifyErase})
        '
        'ToolStripLayer
        '
        Me.ToolStripLayer.Items.AddRange(New ToolStripItem() {Me.ToolLayer, Me.ToolLayerLayerCombo, Me.ToolLayerHideSelectedLayer, Me.ToolLayerHideAllExceptSelected, Me.ToolLayerLockSelected, Me.ToolLayerUnlockSelected, Me.ToolLayerChangetoCurrentLayer, Me.ToolLayerMatch, Me.ToolLayerShowAll, Me.ToolLayerRestoreAfterLayISO,
            New ToolStripButton("Freeze") With {.Name = "ToolLayerFreeze", .Tag = StringTable.LayerFreezeCommand()}, New ToolStripButton("Thaw All") With {.Name = "ToolLayerThawAll", .Tag = StringTable.LayerThawAllCommand()}, New ToolStripButton("Delete") With {.Name = "ToolLayerDelete", .Tag = StringTable.LayerDeleteCommand()}})
        '
        'ToolStripProperties
        '
        Me.ToolStripProperties.Items.AddRange(New ToolStripItem() {Me.ToolStripColor, Me.ToolStripPropColor, Me.ToolStripLineWeight, Me.ToolStripPropLWeight, Me.ToolStripLineTypes, Me.ToolStripPropLType})
        '
        'ToolStripAnnotation
        '
        Me.ToolStripAnnotation.Items.AddRange(New ToolStripItem() {Me.ToolAnnotationText, Me.ToolAnnotationTextMore, Me.ToolAnnotationDimLinear, Me.ToolAnnotationDimLineer, Me.ToolAnnotationDimAligned, Me.ToolAnnotationDimAngular, Me.ToolAnnotationDimRadius, Me.ToolAnnotationDimDiameter, Me.ToolAnnotationDimLeader})
        '
        'ToolAnnotationTextMore
        '
        Me.ToolAnnotationTextMore.DropDownItems.AddRange(New ToolStripItem() {Me.TextToolStripMenuItem, Me.MultilineTextToolStripMenuItem, Me.ToolStripMenuItem22, Me.TextDialogToolStripMenuItem})
        '
        'ToolStripInsert
        '
        Me.ToolStripInsert.Items.AddRange(New ToolStripItem() {Me.ToolBlockInsert, Me.ToolBlockCreate, Me.ToolBlockEdit, Me.ToolBlockAttribute})
        '
        'ToolStripClipboard
        '
        Me.ToolStripClipboard.Items.AddRange(New ToolStripItem() {Me.ToolClipboardCut, Me.ToolClipboardCopy, Me.ToolClipboardPaste, Me.ToolClipboardMatch})
        '
        'ToolClipboardPaste
        '
        Me.ToolClipboardPaste.DropDownItems.AddRange(New ToolStripItem() {Me.PasteToolStripMenuItem1, Me.PasteToOriginalCoordinatesToolStripMenuItem1})
        '
        'ToolStripInsertBlock
        '
        Me.ToolStripInsertBlock.Items.AddRange(New ToolStripItem() {Me.ToolStripInsertInsert, Me.ToolStripInsertEditAttribute})
        '
        'ToolStripBlockDefinition
        '
        Me.ToolStripBlockDefinition.Items.AddRange(New ToolStripItem() {Me.ToolStripInsertCreateBlock, Me.ToolStripInsertDefineAttributes, Me.ToolStripInsertBlockEditor})
        '
        'ToolStripInsertReferance
        '
        Me.ToolStripInsertReferance.Items.AddRange(New ToolStripItem() {Me.ToolStripInsertImage, Me.ToolStripEcwimport})
        '
        'ToolStripDesignCenter
        '
        Me.ToolStripDesignCenter.Items.AddRange(New ToolStripItem() {Me.ToolStripButtonDesignCenter})
        '
        'ToolStripPlugins
        '
        Me.ToolStripPlugins.Items.AddRange(New ToolStripItem() {Me.ToolStripButtonPlugin, Me.ToolStripButton8})
        '
        'ToolStripViewPalettes
        '
        Me.ToolStripViewPalettes.Items.AddRange(New ToolStripItem() {Me.ToolStripViewProperty, Me.ToolStripViewBlocks})
        '
        'ToolStripFormat
        '
        Me.ToolStripFormat.Items.AddRange(New ToolStripItem() {Me.ToolFormatLayer, Me.ToolFormatColor, New ToolStripButton() With {.Name = "ToolFormatUnits", .Text = "Units", .Tag = StringTable.DirectCommandTag()}, Me.ToolFormatLType, Me.ToolFormatLWeight, Me.ToolFormatTextStyle, Me.ToolFormatDimStyle, Me.ToolFormatPointStyle, Me.ToolFormatMlineStyle})
        '
        'ToolStripOutputPrint
        '
        Me.ToolStripOutputPrint.Items.AddRange(New ToolStripItem() {Me.ToolStripOutputPrinter, Me.ToolOutputButton})
        '
        'ToolStripOutputExport
        '
        Me.ToolStripOutputExport.Items.AddRange(New ToolStripItem() {Me.ToolStripButton19})
        '
        'ToolStripHelp
        '
        Me.ToolStripHelp.Items.AddRange(New ToolStripItem() {Me.ToolStripHelpActivate, Me.ToolStripHelpAbout, Me.ToolStripMenuItem32, Me.ToolStripDeactivate, Me.ToolStripButton4, Me.ToolStripButton7})
        '
        'toolStrip2
        '
        Me.toolStrip2.Items.AddRange(New ToolStripItem() {Me.ToolStripViewportTop, Me.ToolStripViewportPers, Me.ToolStripSeparator8, Me.ToolStripMove3D, Me.ToolStripRotate3D, Me.ToolStripScale3D, Me.ToolStripSeparator9, Me.ToolStripComboBox1, Me.ToolStripSeparator10, Me.ToolStripButton1, Me.ToolStripComboBox2, Me.ToolStripSeparator12, Me.ToolStripButton22, Me.ToolStripButton35, Me.ToolStripButton36, Me.ToolStripButton37, Me.ToolStripComboRender, Me.ToolStripButton13, Me.ToolStripButton14, Me.ToolStripSplitButton1})
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New ToolStripItem() {Me.ToolStripMenuItem28, Me.ToolStripMenuItem30, Me.ToolStripSeparator7, Me.ViewportToolStripMenuItem})
        '
        'ViewportToolStripMenuItem
        '
        Me.ViewportToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.TopToolStripMenuItem, Me.ToolStripMenuItem21, Me.LeftToolStripMenuItem, Me.RightToolStripMenuItem, Me.FrontToolStripMenuItem, Me.BottomToolStripMenuItem, Me.PerfpectiveToolStripMenuItem})
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.ToolStripLabel2, Me.ToolCommandButton, Me.ToolStripKoordinat, Me.ToolStripSeparator2, Me.ToolSnap, Me.ToolGRID, Me.ToolORTHO, Me.ToolPOLAR, Me.ToolOSNAP, Me.ToolOTRACK, Me.ToolDYN, Me.ToolLWT, Me.ToolStripSeparator3, Me.ToolStripStatusLabel4, Me.ToolStripSeparator4})
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.DropDownItems.AddRange(New ToolStripItem() {Me.SendBackButton1, Me.SendBackButton2, Me.SendBackButton3, Me.ToolStripMenuItem18, Me.BringFrontButton1, Me.BringFrontButton2, Me.BringFrontButton3})
        '
        'ToolCommandButton
        '
        Me.ToolCommandButton.DropDownItems.AddRange(New ToolStripItem() {Me.CommandHistoryToolStripMenuItem, Me.ToolStripMenuItem45, Me.RecentInputsToolStripMenuItem, Me.ToolStripMenuItem46})
        '
        'RecentInputsToolStripMenuItem
        '
        Me.RecentInputsToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.RecentToolStripMenuItem, Me.LastCommandToolStripMenuItem, Me.RecentinputToolStripMenuItem})
        '
        'MenuStrip2
        '
        Me.MenuStrip2.Items.AddRange(New ToolStripItem() {Me.toolStripMenuItem1, Me.toolStripMenuItem2, Me.toolStripMenuItem3, Me.toolStripMenuItem4, Me.toolStripMenuItem5, Me.toolStripMenuItem6, Me.toolStripMenuItem7, Me.toolStripMenuItem8, Me.toolStripMenuItem9, Me.toolStripMenuItem10, Me.toolStripMenuItem11})
        '
        'ContextMainFile
        '
        Me.ContextMainFile.Items.AddRange(New ToolStripItem() {Me.ToolStripMenuItem26, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.SaveAsSelectedToolStripMenuItem, Me.ToolStripSeparator19, Me.OpenCADFileDXFToolStripMenuItem, Me.ExpoToolStripMenuItem, Me.İmportToolStripMenuItem, Me.ToolStripSeparator20, Me.PrintPreviewToolStripMenuItem, Me.ToolStripSeparator22, Me.ToolStripMenuItem34, Me.ToolStripSeparator24, Me.exitToolStripMenuItem})
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.DropDownItems.AddRange(New ToolStripItem() {Me.File1ToolStripMenuItem, Me.File2ToolStripMenuItem, Me.File3ToolStripMenuItem, Me.File4ToolStripMenuItem, Me.File5ToolStripMenuItem})
        '
        'ExpoToolStripMenuItem
        '
        Me.ExpoToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.dsToolStripMenuItem})
        '
        'İmportToolStripMenuItem
        '
        Me.İmportToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.openToolStripMenuItem1, Me.ObjFileFormatToolStripMenuItem, Me.importDataToolStripMenuItem, Me.ImportDwgDxfToolStripMenuItem, Me.EskiVersiyonAçToolStripMenuItem, Me.EkleToolStripMenuItem})
        '
        'contextMenuNoSelected
        '
        Me.contextMenuNoSelected.Items.AddRange(New ToolStripItem() {Me.repeatToolStripMenuItem, Me.toolStripMenuItem19, Me.PanToolStripMenuItem, Me.zoomExtentToolStripMenuItem, Me.zoomWindowToolStripMenuItem, Me.zoomPreviousToolStripMenuItem, Me.toolStripMenuItem20, Me.undoToolStripMenuItem, Me.redoToolStripMenuItem, Me.toolStripMenuItem23, Me.SnapOverrideToolStripMenuItem, Me.ToolStripMenuItem48, Me.propertiesToolStripMenuItem1, Me.drawingAidsToolStripMenuItem, Me.optionsToolStripMenuItem})
        '
        'SnapOverrideToolStripMenuItem
        '
        Me.SnapOverrideToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.SnapOverTemporaryTrackPoint, Me.SnapOverFrom, Me.ToolStripMenuItem43, Me.SnapOverEndPoint, Me.SnapOverMidPoint, Me.SnapOverIntersection, Me.SnapOverAppIntersection, Me.SnapOverExtention, Me.ToolStripMenuItem54, Me.SnapOverCenter, Me.SnapOverQuadrant, Me.SnapOverTangent, Me.ToolStripMenuItem56, Me.SnapOverPerpendicular, Me.SnapOverNode, Me.SnapOverInsertion, Me.SnapOverNearest, Me.ToolStripMenuItem55, Me.SnapOverNone, Me.ToolStripMenuItem57, Me.SnapOverOsnapSetting})
        '
        'contextMenuSelected
        '
        Me.contextMenuSelected.Items.AddRange(New ToolStripItem() {Me.rotateToolStripMenuItem, Me.scaleToolStripMenuItem, Me.moveToolStripMenuItem, Me.copySelectionToolStripMenuItem, Me.ToolStripMenuItemErase, Me.MenuObjectEditSep1, Me.ClipboardToolStripMenuItem, Me.ToolStripGrup, Me.ToolStripGrupSep, Me.ScaleRasterimageRaster, Me.ToolStripMenuItem25, Me.SelectSimilarToolStripMenuItem, Me.deselectAllToolStripMenuItem, Me.sepDirekTipiHesapla, Me.DirekTipiHesaplaToolStripMenuItem, Me.MalzemeListesiHesaplaToolStripMenuItem, Me.TrafoEnerjilendirToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripTaslakLine, Me.ToolStripTaslakLineDraw, Me.ToolStripMenuItem27, Me.propertiesToolStripMenuItem})
        '
        'ClipboardToolStripMenuItem
        '
        Me.ClipboardToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.PasteAsBlockToolStripMenuItem, Me.PasteToOriginalCoordinatesToolStripMenuItem})
        '
        'ToolStripGrup
        '
        Me.ToolStripGrup.DropDownItems.AddRange(New ToolStripItem() {Me.GruplandırToolStripMenuItem1, Me.ToolStripSeparator11, Me.GrubuÇözToolStripMenuItem1})
        '
        'contextMenuPolyline
        '
        Me.contextMenuPolyline.Items.AddRange(New ToolStripItem() {Me.enterToolStripMenuItem, Me.enterClosedToolStripMenuItem, Me.toolStripMenuItem14, Me.lineToolStripMenuItem, Me.arcToolStripMenuItem, Me.undoToolStripMenuItem1, Me.toolStripMenuItem16, Me.cancelToolStripMenuItem})
        '
        'contextMenuPolar
        '
        Me.contextMenuPolar.Items.AddRange(New ToolStripItem() {Me.contexPolarMenu90, Me.contexPolarMenu45, Me.contexPolarMenu30, Me.ContexPolarMenu22, Me.ContexPolarMenu18, Me.ContexPolarMenu15, Me.ContexPolarMenu10, Me.ContexPolarMenu5, Me.ToolStripMenuItem31, Me.ContexPolarMenuSettings})
        '
        'ContextMenuOsnap
        '
        Me.ContextMenuOsnap.Items.AddRange(New ToolStripItem() {Me.EndPointToolStripMenuItem, Me.MidpointToolStripMenuItem, Me.CenterToolStripMenuItem, Me.NodeToolStripMenuItem, Me.QuadrantToolStripMenuItem, Me.IntersectionToolStripMenuItem, Me.ExtentionToolStripMenuItem, Me.InsertionToolStripMenuItem, Me.PerpendicularToolStripMenuItem, Me.TangentToolStripMenuItem, Me.NearestToolStripMenuItem, Me.ToolStripMenuItem24, Me.SettingsToolStripMenuItem})
        '
        'ContextCoordinat
        '
        Me.ContextCoordinat.Items.AddRange(New ToolStripItem() {Me.CoordinateRelative, Me.CoordinateAbsolute, Me.CoordinateGeografic, Me.CoordinateOff})
        '
        'ContextAddVertex
        '
        Me.ContextAddVertex.Items.AddRange(New ToolStripItem() {Me.StretcVertexToolStripMenuItem, Me.AddVertexToolStripMenuItem, Me.RemoveVertexToolStripMenuItem, Me.ToolStripSeparator6, Me.LenghthenToolStripMenuItem})
        '
        'combo boxes
        '
        Me.ToolStripComboBox2.Items.AddRange(New Object() {StringTable.SoftShadingText(), StringTable.GetString2299(), StringTable.GetString2300()})
        Me.ComboBoxLanguage.Items.AddRange(New Object() {"English", "Deutsch"})
        '
        'PanelStarting
        '
        Me.PanelStarting.Controls.Add(Me.StartLabelNew)
        Me.PanelStarting.Controls.Add(Me.StartButtonStarDrawing)
        Me.PanelStarting.Controls.Add(Me.StartButtonOpen)
        Me.PanelStarting.Controls.Add(Me.LabelChangeLanguage)
        Me.PanelStarting.Controls.Add(Me.ComboBoxLanguage)
        Me.PanelStarting.Controls.Add(Me.Button2)
        Me.PanelStarting.Controls.Add(Me.StartLabelRecentProject)
        Me.PanelStarting.Controls.Add(Me.ListBoxFileRecent)
        Me.PanelStarting.Controls.Add(Me.StartLabelNews)
        Me.PanelStarting.Controls.Add(Me.RichNewsTextBox)
        Me.PanelStarting.Controls.Add(Me.Label1)
        Me.PanelStarting.Controls.Add(Me.Label6)
        Me.PanelStarting.Controls.Add(Me.Label7)
        Me.PanelStarting.Controls.Add(Me.Label8)
        '
        'PanelProgressBar
        '
        Me.PanelProgressBar.Controls.Add(Me.MainProgressBar)
        '
        'PanelCommand
        '
        ' The prompt and the input sit in a box beside the "..." button (docked left), so that the button is not under them.
        Dim commandInputBox As New System.Windows.Forms.Panel() With {.Name = "PanelCommandInput", .Dock = DockStyle.Fill}
        commandInputBox.Controls.Add(Me.TextBoxKomutGirisi)
        commandInputBox.Controls.Add(Me.CommandLine)
        Me.PanelCommand.Controls.Add(commandInputBox)
        Me.PanelCommand.Controls.Add(Me.Button1)
        '
        'TabHelp
        '
        Me.TabHelp.Controls.Add(Me.ToolStripHelp)
        '
        'MainTabControl, TabDrawingForms
        '
        Me.MainTabControl.TabPages.AddRange(New TabPage() {Me.TabFile, Me.tabHome, Me.TabInsert, Me.TabView, Me.TabFormat, Me.TabOutput, Me.TabPage1, Me.TabHelp})
        Me.TabDrawingForms.TabPages.AddRange(New TabPage() {Me.TabPageStarting})
        Me.PanelForms.Controls.Add(Me.toolStrip2)
        '
        'dockPanel
        '
        Me.dockPanel.Theme = New Global.DockTheme.MonoDockTheme()
        '
        'MainForm
        '
        ' The window first: Mono never moves a child whose window was made before its parent's into it (ArrangeControls and the DockPanel layout make some below).
        Me.CreateHandle()
        Me.AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(960, 700)
        Me.Controls.Add(Me.PanelProgressBar)
        Me.Controls.Add(Me.PanelStarting)
        Me.Controls.Add(Me.dockPanel)
        Me.Controls.Add(Me.TabDrawingForms)
        Me.Controls.Add(Me.LabelRibbonResize)
        Me.Controls.Add(Me.MainTabControl)
        Me.Controls.Add(Me.MenuStrip2)
        Me.Controls.Add(Me.PanelCommand)
        Me.Controls.Add(Me.StatusStrip1)
        Me.IsMdiContainer = True
        Me.dockPanel.DocumentStyle = DocumentStyle.SystemMdi
        Me.Name = "MainForm"
        Me.Text = "MainForm"
        '
        'Event handlers that no Handles clause wires
        '
        AddHandler Me.timer1.Tick, AddressOf Me.HandleOsnapTick
        AddHandler Me.contextMenuSelected.ItemClicked, AddressOf Me.HandleDrawingMenuClick
        AddHandler Me.contextMenuNoSelected.ItemClicked, AddressOf Me.HandleToolsMenuClick
        AddHandler Me.zoomWindowToolStripMenuItem.Click, Sub() CadCommandHelper.HandleKeyDown(New KeyEventArgs(Keys.Z))
        AddHandler Me.contextMenuPolyline.ItemClicked, AddressOf Me.OnDrawToolClicked
        AddHandler Me.contextMenuPolar.ItemClicked, AddressOf Me.SetPolarIncrementAngle
        AddHandler Me.ContextMenuOsnap.ItemClicked, AddressOf Me.ToggleOsnapMode
        AddHandler Me.ContextMenuOsnap.Closing, AddressOf Me.CancelCloseNearButton
        AddHandler Me.SizeChanged, AddressOf Me.AlignRightPanel
        AddHandler Me.Paint, AddressOf Me.PaintFormBackground
        AddHandler Me.SendBackButton1.Click, AddressOf Me.SendEntitiesToBack
        AddHandler Me.SendBackButton2.Click, AddressOf Me.MoveEntitiesBackward
        AddHandler Me.BringFrontButton1.Click, AddressOf Me.BringEntitiesToFront
        AddHandler Me.BringFrontButton2.Click, AddressOf Me.MoveEntitiesForward
        AddHandler Me.SendBackButton3.Click, AddressOf Me.MoveEntitiesBackward
        AddHandler Me.BringFrontButton3.Click, AddressOf Me.MoveEntitiesForward
        AddHandler Me.CoordinateRelative.Click, AddressOf Me.SetCoordinateStyleSecond
        AddHandler Me.CoordinateAbsolute.Click, AddressOf Me.SetCoordinateStyleNone
        AddHandler Me.CoordinateGeografic.Click, AddressOf Me.SetCoordinateStyleThird
        AddHandler Me.CoordinateOff.Click, AddressOf Me.ToggleCoordinateStyleOff
        AddHandler Me.ToolStripKoordinat.MouseDown, Sub(s, e) If e.Button = MouseButtons.Right Then Me.ContextCoordinat.Show(Cursor.Position)
        AddHandler Me.ToolStripMenuItem28.Click, AddressOf Me.EnableOrbit
        AddHandler Me.ToolSnap.Click, AddressOf Me.ToggleSnap
        AddHandler Me.ToolSnap.MouseDown, AddressOf Me.OnRightClickDrawingAids
        AddHandler Me.ToolGRID.Click, AddressOf Me.ToggleGrid
        AddHandler Me.ToolGRID.MouseDown, AddressOf Me.OnDrawingAidsMouseDown
        AddHandler Me.ToolORTHO.Click, AddressOf Me.OnOrthoToggleClick
        AddHandler Me.ToolPOLAR.Click, AddressOf Me.OnPolarToggleClick
        AddHandler Me.ToolPOLAR.MouseDown, AddressOf Me.OnPolarMenuMouseDown
        AddHandler Me.ToolOSNAP.Click, AddressOf Me.OnOsnapToggleClick
        AddHandler Me.ToolOSNAP.MouseDown, AddressOf Me.OnOsnapMenuMouseDown
        AddHandler Me.ToolOTRACK.Click, AddressOf Me.OnOtrackToggleClick
        AddHandler Me.ToolDYN.Click, AddressOf Me.OnDynToggleClick
        AddHandler Me.ToolLWT.Click, AddressOf Me.ToggleLineWeight
        AddHandler Me.ToolStripKoordinat.Click, AddressOf Me.ToolStripKoordinat_Click
        AddHandler Me.ContexPolarMenuSettings.Click, AddressOf Me.OnDrawingAidsShowClick
        AddHandler Me.ToolGRID.MouseHover, AddressOf Me.ShowGridBalloon
        AddHandler Me.ToolSnap.MouseHover, AddressOf Me.ShowSnapBalloon
        AddHandler Me.ToolDYN.MouseHover, AddressOf Me.ShowDynBalloon
        AddHandler Me.ToolORTHO.MouseHover, AddressOf Me.ShowOrthoBalloon
        AddHandler Me.ToolPOLAR.MouseHover, AddressOf Me.ShowPolarTooltip
        AddHandler Me.ToolOTRACK.MouseHover, AddressOf Me.ShowOTrackTooltip
        AddHandler Me.ToolOSNAP.MouseHover, AddressOf Me.ShowOSnapTooltip
        AddHandler Me.ToolLWT.MouseHover, AddressOf Me.ShowLineWeightTooltip
        AddHandler Me.ToolPOLAR.MouseLeave, AddressOf Me.HidePolarTooltip
        AddHandler Me.ToolOTRACK.MouseLeave, AddressOf Me.HideOTrackTooltip
        AddHandler Me.ToolOSNAP.MouseLeave, AddressOf Me.HideOSnapTooltip
        AddHandler Me.ToolLWT.MouseLeave, AddressOf Me.HideLineWeightTooltip
        AddHandler Me.ToolGRID.MouseLeave, AddressOf Me.HideTooltipFirst
        AddHandler Me.ToolSnap.MouseLeave, AddressOf Me.HideTooltipSecond
        AddHandler Me.ToolDYN.MouseLeave, AddressOf Me.HideTooltipThird
        AddHandler Me.ToolORTHO.MouseLeave, AddressOf Me.HideTooltipFourth
        AddHandler Me.StatusStrip1.MouseEnter, AddressOf Me.OnFocusPanelClick
        AddHandler Me.ToolStripHelp.MouseEnter, AddressOf Me.OnFocusDrawingClick
        AddHandler Me.ToolStripMenuItem26.Click, AddressOf Me.OnOpenTemplateClick
        AddHandler Me.OpenToolStripMenuItem.Click, AddressOf Me.OnRecentListClick
        AddHandler Me.SaveToolStripMenuItem.Click, AddressOf Me.OnSaveClick
        AddHandler Me.SaveAsToolStripMenuItem.Click, AddressOf Me.OnSaveAsClick
        AddHandler Me.dsToolStripMenuItem.Click, AddressOf Me.OnSaveAsClick
        AddHandler Me.SaveAsSelectedToolStripMenuItem.Click, AddressOf Me.OnSaveAsClick2
        AddHandler Me.OpenCADFileDXFToolStripMenuItem.Click, AddressOf Me.OnRecentListRefreshClick
        AddHandler Me.PrintPreviewToolStripMenuItem.Click, AddressOf Me.OnPrintPreviewClick
        AddHandler Me.File1ToolStripMenuItem.Click, AddressOf Me.OnRecentFile1Click
        AddHandler Me.File2ToolStripMenuItem.Click, AddressOf Me.OnRecentFile2Click
        AddHandler Me.File3ToolStripMenuItem.Click, AddressOf Me.OnRecentFile3Click
        AddHandler Me.File4ToolStripMenuItem.Click, AddressOf Me.OnRecentFile4Click
        AddHandler Me.File5ToolStripMenuItem.Click, AddressOf Me.OnRecentFile5Click
        AddHandler Me.exitToolStripMenuItem.Click, AddressOf Me.OnExitClick
        AddHandler Me.openToolStripMenuItem1.Click, AddressOf Me.OnRecentListClick
        AddHandler Me.ObjFileFormatToolStripMenuItem.Click, AddressOf Me.OnOpenFilesClick
        AddHandler Me.importDataToolStripMenuItem.Click, AddressOf Me.OnImportFilesClick
        AddHandler Me.ImportDwgDxfToolStripMenuItem.Click, AddressOf Me.OnSecondaryActionClick
        AddHandler Me.EskiVersiyonAçToolStripMenuItem.Click, AddressOf Me.OnPrimaryActionClick
        AddHandler Me.MalzemeListesiHesaplaToolStripMenuItem.Click, AddressOf Me.OnApplyMaterialClick
        AddHandler Me.ToolClipboardCut.Click, AddressOf Me.OnZoomAllClick
        AddHandler Me.ToolClipboardCopy.Click, AddressOf Me.OnZoomWindowClick
        AddHandler Me.PasteToolStripMenuItem1.Click, AddressOf Me.OnCenterViewClick
        AddHandler Me.PasteToOriginalCoordinatesToolStripMenuItem1.Click, AddressOf Me.OnZoomPreviousClick
        AddHandler Me.CutToolStripMenuItem.Click, AddressOf Me.OnZoomAllClick
        AddHandler Me.CopyToolStripMenuItem.Click, AddressOf Me.OnZoomWindowClick
        AddHandler Me.PasteToolStripMenuItem.Click, AddressOf Me.OnZoomOneClick
        AddHandler Me.PasteAsBlockToolStripMenuItem.Click, AddressOf Me.OnZoomExtentsClick
        AddHandler Me.PasteToOriginalCoordinatesToolStripMenuItem.Click, AddressOf Me.OnZoomPreviousClick
        AddHandler Me.PanToolStripMenuItem.Click, AddressOf Me.OnPanControlClick
        AddHandler Me.ToolCommandButton.Click, AddressOf Me.OnToolCommandClick
        AddHandler Me.CommandHistoryToolStripMenuItem.Click, AddressOf Me.ResetCommandState
        AddHandler Me.Button1.Click, AddressOf Me.ResetCommandState
        AddHandler Me.ToolDrawCircleCR.Click, AddressOf Me.ApplyFirstTabCommand
        AddHandler Me.ToolDrawCircleCD.Click, AddressOf Me.ApplySecondTabCommand
        AddHandler Me.ToolDrawCircle2P.Click, AddressOf Me.ApplyThirdTabCommand
        AddHandler Me.ToolDrawCircle3P.Click, AddressOf Me.ApplyFourthTabCommand
        AddHandler Me.TanTanRadiusToolStripMenuItem.Click, AddressOf Me.OpenPrimaryToolButton
        AddHandler Me.TanTanTanToolStripMenuItem.Click, AddressOf Me.OpenSecondaryToolButton
        AddHandler Me.ToolDrawArc3P.Click, AddressOf Me.ApplyFifthTabCommand
        AddHandler Me.ToolDrawArcSCE.Click, AddressOf Me.ApplySixthTabCommand
        AddHandler Me.ToolDrawArcSCA.Click, AddressOf Me.ApplySeventhTabCommand
        AddHandler Me.ToolDrawArcSCL.Click, AddressOf Me.ApplyEighthTabCommand
        AddHandler Me.ToolDrawArcSEA.Click, AddressOf Me.ApplyNinthTabCommand
        AddHandler Me.ToolDrawArcSED.Click, AddressOf Me.ApplyTenthTabCommand
        AddHandler Me.ToolDrawArcSER.Click, AddressOf Me.ApplyEleventhTabCommand
        AddHandler Me.ToolDrawArcCSE.Click, AddressOf Me.ApplyTwelfthTabCommand
        AddHandler Me.ToolDrawArcCSA.Click, AddressOf Me.ApplyThirteenthTabCommand
        AddHandler Me.ToolDrawArcCSL.Click, AddressOf Me.ApplyFourteenthTabCommand
        AddHandler Me.ToolDrawCircleMore.Paint, AddressOf Me.PaintHighlightFirst
        AddHandler Me.ToolDrawCircle.Paint, AddressOf Me.PaintHighlightSecond
        AddHandler Me.ToolDrawCircle.MouseEnter, AddressOf Me.EnableHighlightOne
        AddHandler Me.ToolDrawCircleMore.MouseEnter, AddressOf Me.EnableHighlightTwo
        AddHandler Me.ToolDrawCircle.MouseLeave, AddressOf Me.DisableHighlightOne
        AddHandler Me.ToolDrawCircleMore.MouseLeave, AddressOf Me.DisableHighlightTwo
        AddHandler Me.ToolDrawArc.MouseEnter, AddressOf Me.EnableHighlightThree
        AddHandler Me.ToolDrawArcMore.MouseEnter, AddressOf Me.EnableHighlightFour
        AddHandler Me.ToolDrawArcMore.Paint, AddressOf Me.PaintHighlightThird
        AddHandler Me.ToolDrawArc.Paint, AddressOf Me.PaintHighlightFourth
        AddHandler Me.ToolDrawArc.MouseLeave, AddressOf Me.DisableHighlightThree
        AddHandler Me.ToolDrawArcMore.MouseLeave, AddressOf Me.DisableHighlightFour
        AddHandler Me.ToolAnnotationText.MouseEnter, AddressOf Me.EnableHighlightFive
        AddHandler Me.ToolAnnotationText.MouseLeave, AddressOf Me.DisableHighlightFive
        AddHandler Me.ToolAnnotationText.Paint, AddressOf Me.PaintHighlightFifth
        AddHandler Me.ToolAnnotationTextMore.MouseEnter, AddressOf Me.EnableHighlightSix
        AddHandler Me.ToolAnnotationTextMore.MouseLeave, AddressOf Me.DisableHighlightSix
        AddHandler Me.ToolAnnotationTextMore.Paint, AddressOf Me.PaintHighlightSixth
        AddHandler Me.ToolStripDrawing.MouseEnter, AddressOf Me.FocusToolbarOne
        AddHandler Me.ToolStripModify.MouseEnter, AddressOf Me.FocusToolbarTwo
        AddHandler Me.ToolStripLayer.MouseEnter, AddressOf Me.FocusToolbarThree
        AddHandler Me.ToolStripProperties.MouseEnter, AddressOf Me.FocusPaletteOne
        AddHandler Me.ToolStripAnnotation.MouseEnter, AddressOf Me.FocusPaletteTwo
        AddHandler Me.ToolStripInsert.MouseEnter, AddressOf Me.FocusPaletteThree
        AddHandler Me.ToolStripClipboard.MouseEnter, AddressOf Me.FocusPaletteFour
        AddHandler Me.ToolStripDrawing.ItemClicked, AddressOf Me.HandleDrawingToolClick
        AddHandler Me.ToolStripModify.ItemClicked, AddressOf Me.HandleLayerToolClick
        AddHandler Me.ToolStripLayer.ItemClicked, AddressOf Me.HandleSnapToolClick
        AddHandler Me.ToolLayer.Click, Sub() ObjLib.GeometryHelpers.ShowLayer()
        AddHandler Me.ToolStripAnnotation.ItemClicked, AddressOf Me.HandleSplitMenuClick
        AddHandler Me.ToolStripInsert.ItemClicked, AddressOf Me.HandleOptionToolClick
        AddHandler Me.ToolStripClipboard.ItemClicked, AddressOf Me.HandleViewToolClick
        AddHandler Me.ToolAnnotationTextMore.DropDownItemClicked, AddressOf Me.OnToolStripMenuItemClick
        AddHandler Me.ToolStripFormat.ItemClicked, AddressOf Me.HandleToolbarMenuAction
        ' Under Mono a click on a button that the strip shows on its overflow raises the overflow's ItemClicked only.
        ' Mono leaves the overflow open (and holding the keys) when the button opens a dialog: it is closed first.
        For Each ts As ToolStrip In {ToolStripDrawing, ToolStripModify, ToolStripLayer, ToolStripAnnotation, ToolStripInsert, ToolStripClipboard, ToolStripFormat}
            AddHandler ts.OverflowButton.DropDown.ItemClicked, Sub(s, e) CType(s, ToolStripDropDown).Close()
        Next
        AddHandler Me.ToolStripDrawing.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleDrawingToolClick
        AddHandler Me.ToolStripModify.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleLayerToolClick
        AddHandler Me.ToolStripLayer.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleSnapToolClick
        AddHandler Me.ToolStripAnnotation.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleSplitMenuClick
        AddHandler Me.ToolStripInsert.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleOptionToolClick
        AddHandler Me.ToolStripClipboard.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleViewToolClick
        AddHandler Me.ToolStripFormat.OverflowButton.DropDown.ItemClicked, AddressOf Me.HandleToolbarMenuAction
        AddHandler Me.tabHome.MouseUp, AddressOf Me.ShowContextMenuForActiveTab
        AddHandler Me.TabInsert.MouseUp, AddressOf Me.ShowContextMenuForLeftTab
        AddHandler Me.TabView.MouseUp, AddressOf Me.ShowContextMenuForRightTab
        AddHandler Me.TabFormat.MouseUp, AddressOf Me.ShowContextMenuForFirstTab
        AddHandler Me.TabOutput.MouseUp, AddressOf Me.ShowContextMenuForSecondTab
        AddHandler Me.ToolStripButtonDesignCenter.Click, AddressOf Me.RunTaggedCommand
        AddHandler Me.ToolStripInsertInsert.Click, AddressOf Me.OpenToolButtonOneTarget
        AddHandler Me.ToolStripInsertEditAttribute.Click, AddressOf Me.OpenToolButtonTwoTarget
        AddHandler Me.ToolStripInsertCreateBlock.Click, AddressOf Me.OpenToolButtonThreeTarget
        AddHandler Me.ToolStripInsertDefineAttributes.Click, AddressOf Me.OpenToolButtonFourTarget
        AddHandler Me.ToolStripInsertBlockEditor.Click, AddressOf Me.OpenToolButtonFiveTarget
        AddHandler Me.ToolStripInsertImage.Click, AddressOf Me.OpenToolButtonSixTarget
        AddHandler Me.ToolStripOutputPrinter.Click, AddressOf Me.ShowPrintPreview
        AddHandler Me.ToolStripButton19.Click, AddressOf Me.ShowSupportPage
        AddHandler Me.ToolStripButtonPlugin.Click, AddressOf Me.OnLoadPluginClick
        AddHandler Me.ToolOutputButton.Click, AddressOf Me.ShowPrintPreviewAlternate
        AddHandler Me.ToolStripButton13.Click, AddressOf Me.RunFirstToolCommand
        AddHandler Me.ToolStripButton14.Click, AddressOf Me.RunSecondToolCommand
        AddHandler Me.ToolStripButton4.Click, AddressOf Me.OnHelpClick
        AddHandler Me.ToolStripButton7.Click, AddressOf Me.OpenSettingsDocument
        AddHandler Me.SnapOverTemporaryTrackPoint.Click, AddressOf Me.EnableTemporarySnapModes
        AddHandler Me.SnapOverFrom.Click, AddressOf Me.EnableAllSnapsAndTracking
        AddHandler Me.SnapOverEndPoint.Click, AddressOf Me.EnableEndpointSnap
        AddHandler Me.SnapOverMidPoint.Click, AddressOf Me.EnableMidpointSnap
        AddHandler Me.SnapOverIntersection.Click, AddressOf Me.EnableIntersectionSnap
        AddHandler Me.SnapOverAppIntersection.Click, AddressOf Me.EnableApparentIntersectionSnap
        AddHandler Me.SnapOverExtention.Click, AddressOf Me.EnableExtensionSnap
        AddHandler Me.SnapOverCenter.Click, AddressOf Me.EnableCenterSnap
        AddHandler Me.SnapOverQuadrant.Click, AddressOf Me.EnableQuadrantSnap
        AddHandler Me.SnapOverTangent.Click, AddressOf Me.EnableTangentSnap
        AddHandler Me.SnapOverPerpendicular.Click, AddressOf Me.EnablePerpendicularSnap
        AddHandler Me.SnapOverNode.Click, AddressOf Me.EnableNodeSnap
        AddHandler Me.SnapOverInsertion.Click, AddressOf Me.EnableIntersectionSnapAlt
        AddHandler Me.SnapOverNearest.Click, AddressOf Me.EnableNearestSnap
        AddHandler Me.SnapOverNone.Click, AddressOf Me.ClearSnapModes
        AddHandler Me.SnapOverOsnapSetting.Click, AddressOf Me.ShowSnapAidsOverlay
        AddHandler Me.LabelRibbonResize.Paint, AddressOf Me.PaintTabHeader
        AddHandler Me.LabelRibbonResize.MouseEnter, AddressOf Me.SetHeaderStateOn
        AddHandler Me.LabelRibbonResize.MouseLeave, AddressOf Me.SetHeaderStateOff
        AddHandler Me.StartButtonStarDrawing.Click, AddressOf Me.RunGuardedCommandC
        AddHandler Me.StartButtonOpen.Click, AddressOf Me.RunGuardedCommandA
        AddHandler Me.RichNewsTextBox.LinkClicked, AddressOf Me.OpenClickedLink
        AddHandler Me.ToolStripViewBlocks.Click, AddressOf Me.ShowSymbolDockContent
        AddHandler Me.ToolStripViewProperty.Click, AddressOf Me.ShowPropertyDockContent
        AddHandler Me.propertiesToolStripMenuItem.Click, AddressOf Me.ShowPropertyDockContent
        AddHandler Me.propertiesToolStripMenuItem1.Click, AddressOf Me.ShowPropertyDockContent
        AddHandler Me.ComboBoxLanguage.SelectedIndexChanged, AddressOf Me.ApplyLanguageSelection
        AddHandler Me.ToolStripHelpActivate.Click, AddressOf Me.ShowRegisterDialog
        AddHandler Me.ToolStripHelpAbout.Click, AddressOf Me.ShowAboutBox
        AddHandler Me.ToolStripDeactivate.Click, AddressOf Me.ShowRegisterForm
        AddHandler Me.ListBoxFileRecent.DrawItem, AddressOf Me.DrawFileItem
        AddHandler Me.ListBoxFileRecent.MouseDoubleClick, AddressOf Me.OpenSelectedItem
        AddHandler Me.ListBoxFileRecent.MouseMove, AddressOf Me.UpdateHoverItem
        AddHandler Me.TextBoxKomutGirisi.KeyDown, AddressOf Me.TextBoxKomutGirisi_KeyDown
        AddHandler Me.TextBoxKomutGirisi.TextChanged, AddressOf Me.UppercaseCommandText
        ' Mono's TextBox undo (Ctrl+Z) throws on this box, whose text the program sets, and the exception ends the program.
        AddHandler Me.TextBoxKomutGirisi.KeyDown, Sub(s, e) If e.KeyData = (Keys.Control Or Keys.Z) Then e.Handled = True
        AddHandler Me.ContextAddVertex.MouseLeave, AddressOf Me.CloseWhenCursorLeaves
        AddHandler Me.ToolStripViewportPers.Click, AddressOf Me.OnToggleViewClick
        AddHandler Me.ToolStripViewportTop.Click, AddressOf Me.OnSwapViewClick
        AddHandler Me.ToolStripMove3D.Click, AddressOf Me.OnSetCoordModeZeroClick
        AddHandler Me.ToolStripRotate3D.Click, AddressOf Me.OnSetCoordModeOneClick
        AddHandler Me.ToolStripScale3D.Click, AddressOf Me.OnSetCoordModeTwoClick
        AddHandler Me.ToolStripComboBox1.SelectedIndexChanged, AddressOf Me.OnStoreSelectedIndexChanged
        AddHandler Me.ToolStripComboBox2.SelectedIndexChanged, AddressOf Me.ApplyGlStateForView
        AddHandler Me.ToolClipboardPaste.Click, AddressOf Me.OnCenterViewIdleClick
        AddHandler Me.ToolClipboardPaste.MouseEnter, AddressOf Me.OnPointerEnterPanel
        AddHandler Me.ToolClipboardPaste.MouseLeave, AddressOf Me.OnPointerLeavePanel
        AddHandler Me.ToolClipboardPaste.MouseMove, AddressOf Me.OnPanelMouseMove
        AddHandler Me.ToolStripProperties.ItemClicked, AddressOf Me.HandleModeToolClick
        AddHandler Me.ToolStripMenuItem34.Click, AddressOf Me.OpenRecentDocument
        Me.ToolStripHelp.ResumeLayout(False)
        Me.TabHelp.ResumeLayout(False)
        Me.ToolStripInsertReferance.ResumeLayout(False)
        Me.TabPageStarting.ResumeLayout(False)
        Me.PanelStarting.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ToolStripOutputExport.ResumeLayout(False)
        Me.ToolStripOutputPrint.ResumeLayout(False)
        Me.ToolStripFormat.ResumeLayout(False)
        Me.ToolStripViewPalettes.ResumeLayout(False)
        Me.TabFormat.ResumeLayout(False)
        Me.TabOutput.ResumeLayout(False)
        Me.ToolStripDesignCenter.ResumeLayout(False)
        Me.ToolStripBlockDefinition.ResumeLayout(False)
        Me.ToolStripInsertBlock.ResumeLayout(False)
        Me.ToolStripAnnotation.ResumeLayout(False)
        Me.ToolStripInsert.ResumeLayout(False)
        Me.ToolStripProperties.ResumeLayout(False)
        Me.ToolStripClipboard.ResumeLayout(False)
        Me.ToolStripLayer.ResumeLayout(False)
        Me.ToolStripModify.ResumeLayout(False)
        Me.ContextMainFile.ResumeLayout(False)
        Me.TabFile.ResumeLayout(False)
        Me.TabInsert.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.ContextMenuOsnap.ResumeLayout(False)
        Me.ContextCoordinat.ResumeLayout(False)
        Me.MenuStrip2.ResumeLayout(False)
        Me.contextMenuPolar.ResumeLayout(False)
        Me.contextMenuPolyline.ResumeLayout(False)
        Me.contextMenuSelected.ResumeLayout(False)
        Me.contextMenuNoSelected.ResumeLayout(False)
        Me.toolStrip2.ResumeLayout(False)
        Me.tabHome.ResumeLayout(False)
        Me.TabDrawingForms.ResumeLayout(False)
        Me.MainTabControl.ResumeLayout(False)
        Me.PanelProgressBar.ResumeLayout(False)
        Me.ToolStripPlugins.ResumeLayout(False)
        Me.PanelCommand.ResumeLayout(False)
        Me.ToolStripDrawing.ResumeLayout(False)
        Me.TabView.ResumeLayout(False)
        Me.ContextAddVertex.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
