Imports App.Resources

Namespace AlnoRen
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.SimpleOpenGlControl1 = New OpenTK.GLControl() With {.Name = StringTable.CachedString1399(), .Dock = DockStyle.Fill, .AllowDrop = True, .BackColor = Color.Black}
        Me.Splitter1 = New System.Windows.Forms.Splitter() With {.Name = "Splitter1", .Dock = DockStyle.Bottom}
        Me.PageTabs = New ObjLib.Controls.Vs2010TabControl() With {.Name = "PageTabs", .Dock = DockStyle.Bottom, .Height = 24}
        Me.TabPage4 = New System.Windows.Forms.TabPage() With {.Name = "TabPage4", .Text = "Model"}
        Me.TabPageFirst = New System.Windows.Forms.TabPage() With {.Name = "TabPageFirst", .Text = "Layout1"}
        Me.TabPage8 = New System.Windows.Forms.TabPage() With {.Name = "TabPage8", .Text = StringTable.CachedString661()}
        Me.PageTabs.SuspendLayout()
        Me.SuspendLayout()
        '
        'PageTabs
        '
        Me.PageTabs.TabPages.AddRange(New TabPage() {Me.TabPage4, Me.TabPageFirst, Me.TabPage8})
        '
        'Form1
        '
        Me.AutoScaleDimensions = New SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New Size(800, 560)
        Me.Controls.Add(Me.SimpleOpenGlControl1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PageTabs)
        Me.Name = "Form1"
        Me.Tag = StringTable.CachedString1421()
        Me.Text = "Form1"
        '
        'Event handlers that no Handles clause wires
        '
        AddHandler Me.SimpleOpenGlControl1.Load, AddressOf Me.RouteEvent
        AddHandler Me.SimpleOpenGlControl1.Paint, AddressOf Me.OnGlControlDoubleClick
        AddHandler Me.SimpleOpenGlControl1.Resize, AddressOf Me.OnGlControlClick
        AddHandler Me.SimpleOpenGlControl1.KeyDown, AddressOf Me.RouteKeyEvent
        AddHandler Me.SimpleOpenGlControl1.KeyUp, AddressOf Me.RouteKeyEvent2
        ' CanvasMouseDown zooms to the extents on the middle button: it answers a double click; a press (the middle one starts a pan) is the canvas's.
        AddHandler Me.SimpleOpenGlControl1.MouseDown, AddressOf Global.App.CanvasEventHandlers.OnMouseDown
        AddHandler Me.SimpleOpenGlControl1.MouseDoubleClick, AddressOf Me.CanvasMouseDown
        AddHandler Me.SimpleOpenGlControl1.MouseUp, AddressOf Me.RouteMouseAction
        AddHandler Me.SimpleOpenGlControl1.MouseClick, AddressOf Me.RouteMouseEvent
        AddHandler Me.SimpleOpenGlControl1.MouseMove, AddressOf Me.ActiveGlControl_MouseMove
        AddHandler Me.SimpleOpenGlControl1.MouseWheel, AddressOf Me.RouteMouseClick
        AddHandler Me.SimpleOpenGlControl1.MouseEnter, AddressOf Me.OnGlControlEnter
        AddHandler Me.SimpleOpenGlControl1.MouseEnter, AddressOf Me.RelayCursorChange
        AddHandler Me.SimpleOpenGlControl1.DragOver, AddressOf Me.ForwardDragOver
        AddHandler Me.SimpleOpenGlControl1.DragDrop, AddressOf Me.ForwardDragDrop
        AddHandler Me.PageTabs.Click, AddressOf Me.OnNewTabClicked
        AddHandler Me.PageTabs.SelectedIndexChanged, AddressOf Me.RefreshSelectedTab
        AddHandler Me.PageTabs.MouseDoubleClick, AddressOf Me.OnTabDoubleClick
        AddHandler Me.PageTabs.MouseDown, AddressOf Me.OnTabMouseDown
        AddHandler Me.PageTabs.MouseEnter, AddressOf Me.FocusTabAndArrowCursor
        Me.PageTabs.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
