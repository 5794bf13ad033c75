''' <summary>Members of Hatch (Hatch.vb) that the App uses.</summary>
Partial Public Class Hatch
    ''' <summary>Opacity the hatch is drawn with, 0 to 1.</summary>
    Public _alpha As Double = 1
    ''' <summary>The hatch was made with the picture option of the main window (Form1.HatchImage) on.</summary>
    Public HatchImage As Boolean
End Class
