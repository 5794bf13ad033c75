Namespace AlnoRen
Partial Public Class MainForm
    Inherits Form

End Class

End Namespace
