' The App's other names for its floating tool windows: StandardToolbar, TrackBarForm, ToolbarForm and
' MainScreen = quickaccessform (New, Open, Save, Print preview, Undo, Redo); ViewToolbar = NavigateForm (Pan,
' Zoom previous, Zoom extents, Zoom window); MenuForm = the main window's own menus.

Namespace My
    Partial Friend Module MyProject
        Partial Friend NotInheritable Class MyForms
            Public ReadOnly Property MenuForm As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            Public ReadOnly Property StandardToolbar As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property TrackBarForm As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property ToolbarForm As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property MainScreen As Global.AlnoRen.quickaccessform
                Get
                    Return quickaccessform
                End Get
            End Property
            Public ReadOnly Property ViewToolbar As Global.AlnoRen.NavigateForm
                Get
                    Return NavigateForm
                End Get
            End Property
        End Class
    End Module
End Namespace
