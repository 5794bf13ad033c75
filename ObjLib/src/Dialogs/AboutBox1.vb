''' <summary>About box: the program's title, version, copyright and company as its assembly declares them.</summary>
Public Class AboutBox1

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AboutBox1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim asm As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetExecutingAssembly())
        Dim title As String = Application.ProductName
        Dim copyright As String = ""
        Dim a As Object() = asm.GetCustomAttributes(GetType(Reflection.AssemblyTitleAttribute), False)
        If a.Length > 0 AndAlso DirectCast(a(0), Reflection.AssemblyTitleAttribute).Title <> "" Then title = DirectCast(a(0), Reflection.AssemblyTitleAttribute).Title
        a = asm.GetCustomAttributes(GetType(Reflection.AssemblyCopyrightAttribute), False)
        If a.Length > 0 Then copyright = DirectCast(a(0), Reflection.AssemblyCopyrightAttribute).Copyright
        Text = "About " & title
        LabelProductName.Text = title
        LabelVersion.Text = "Version " & asm.GetName().Version.ToString
        LabelCopyright.Text = copyright
        LabelCompanyName.Text = Application.CompanyName
    End Sub
End Class
