Public Class Form_check
    Private Sub Button_check_Click(sender As Object, e As EventArgs) Handles Button_check.Click
        ' Reads the teacher data, has validate_data.check_data turn that array into a report
        ' string, and replaces the TextOut contents with it on each click.
        Dim arr = validate_data.read_teacher_data()
        Dim str = validate_data.check_data(arr)
        TextOut.Text = str


    End Sub

    Private Sub Form_check_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Size = New Size(820, 600)
        ' The 780-pixel-wide output box leaves 40 pixels of the 820-pixel form for margins.
        TextOut.Size = New Size(780, 400)
        ' Clears the output and the three num fields each time the form loads.
        TextOut.Text = ""
        num1.Text = ""
        num2.Text = ""
        num3.Text = ""

    End Sub
End Class
