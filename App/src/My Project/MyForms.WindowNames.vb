Namespace My
    Partial Friend Module MyProject
        ''' <summary>Other names of the main window's and the navigator's default instances.</summary>
        Partial Friend NotInheritable Class MyForms
            ''' <summary>
            ''' MainWindow, MainFrame, DocumentWindow and EditorForm each return the MainForm
            ''' property, so all four give the same form object and none of them creates a second
            ''' main window.
            ''' </summary>
            Public ReadOnly Property MainWindow As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            Public ReadOnly Property MainFrame As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            Public ReadOnly Property DocumentWindow As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            Public ReadOnly Property EditorForm As Global.AlnoRen.MainForm
                Get
                    Return MainForm
                End Get
            End Property
            ''' <summary>
            ''' NavigatorForm returns NavigateForm, the same instance that ViewToolbar returns in
            ''' the other partial part of MyForms.
            ''' </summary>
            Public ReadOnly Property NavigatorForm As Global.AlnoRen.NavigateForm
                Get
                    Return NavigateForm
                End Get
            End Property
        End Class
    End Module
End Namespace
