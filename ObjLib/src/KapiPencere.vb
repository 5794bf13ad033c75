''' <summary>
''' Two radio buttons each load a fixed triple of numbers into three editable text boxes; the button
''' hands that triple to ActiveDoc1.EklePC and closes the form.
''' </summary>
Public Class KapiPencere

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            TextBox1.Text = 3
            TextBox2.Text = 8
            TextBox3.Text = 5
        End If

    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            TextBox1.Text = 1
            TextBox2.Text = 3
            TextBox3.Text = 6
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Val reads only the leading number, so empty or non-numeric text reaches EklePC as 0.
        Class1.ActiveDoc1.EklePC(Val(TextBox1.Text), Val(TextBox2.Text), Val(TextBox3.Text))
        Me.Close()
    End Sub
End Class
