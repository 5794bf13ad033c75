Partial Public Class DxfMain

    ''' <summary>
    ''' The App's call (DrawingCommands2.LoadDrawingCore): reads FileName into the drawing MyActivedoc1 with the main
    ''' window's progress bar and gives the drawing back; progressValue gets the number of entities read. The App passes
    ''' isPartial False and ms_ps, cancel_count 0: the whole file is read.
    ''' </summary>
    Public Function okuprogress(ByVal FileName As String, ByVal myMainForm1 As Object, ByVal MyActivedoc1 As Object, ByVal ProgressBar1 As Object, ByRef progressValue As Integer, ByVal isPartial As Boolean, ByVal ms_ps As Integer, ByVal cancel_count As Integer) As Object
        opendxf(FileName, myMainForm1, MyActivedoc1, ProgressBar1, progressValue)
        Return MyActivedoc1
    End Function

End Class
