' Names that the App's files use for one thing that another name holds (see the README's list of joins).

Namespace Global.ObjLib
    ''' <summary>The App's name for ObjLib.Class1 (shared state and helpers): reached as GeometryHelpers.X and ObjLib.GeometryHelpers.X.</summary>
    Public NotInheritable Class GeometryHelpers
        Inherits Class1
    End Class
End Namespace

Namespace My
    Partial Friend Module MyProject
        ''' <summary>Other names of the main window's and the navigator's default instances.</summary>
        Partial Friend NotInheritable Class MyForms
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
            Public ReadOnly Property NavigatorForm As Global.AlnoRen.NavigateForm
                Get
                    Return NavigateForm
                End Get
            End Property
        End Class
    End Module
End Namespace

Namespace App
    Partial Module RibbonSetup
        ''' <summary>The drawing document that commands work on (the same field as MainForm here).</summary>
        Public ReadOnly Property ActiveDrawing As AlnoRen.Form1
            Get
                Return MainForm
            End Get
        End Property
    End Module
End Namespace
