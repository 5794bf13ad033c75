''' <summary>
''' A dialog that lists the names in Class1.SurfacesMats and, when one is clicked, shows that
''' entry's properties in a property grid; OK and Cancel close it with the matching DialogResult.
''' </summary>
Public Class MaterialForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub MaterialForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ListBox1.Items.Clear()
        For Each ob In Class1.SurfacesMats
            ListBox1.Items.Add(ob.name)
        Next

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
    End Sub

    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click

        ' The selected name is used as the key into SurfacesMats, so this lookup depends on each
        ' item's name matching its collection key.
        PropertyGrid1.SelectedObject = Class1.SurfacesMats(ListBox1.Text)
        PropertyGrid1.Refresh()

    End Sub
End Class
