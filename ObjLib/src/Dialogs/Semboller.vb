''' <summary>
''' Symbol palette docked beside the drawing: the active drawing's blocks; double-clicking one hands it to the insert
''' command through Form1.SEMBOLAL. Form1 refreshes it when a drawing becomes active and empties it when one closes.
''' </summary>
Public Class Semboller

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Semboller_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If ActiveDoc1 IsNot Nothing Then CheckSembolUpdate()
    End Sub

    ''' <summary>Fills the palette from the active drawing's blocks.</summary>
    Public Sub CheckSembolUpdate()
        ListSymbols.Items.Clear()
        For Each n As String In DialogDoc.BlockNames()
            ListSymbols.Items.Add(n)
        Next
    End Sub

    ''' <summary>Empties the palette (the drawing it showed is closing).</summary>
    Public Sub CheckSembolUpdateClear()
        ListSymbols.Items.Clear()
    End Sub

    ''' <summary>Makes the symbol the block to insert and starts inserting it.</summary>
    Public Sub InsertSymbol(ByVal name As String)
        BlockInsertForm.BlockName = name
        ActiveDoc1.SEMBOLAL()
    End Sub

    Private Sub ListSymbols_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListSymbols.DoubleClick
        If ListSymbols.SelectedItem IsNot Nothing Then InsertSymbol(CStr(ListSymbols.SelectedItem))
    End Sub
End Class
