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
