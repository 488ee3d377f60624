''' <summary>
''' Message dialog whose Button1 sets OK and closes it, with RichTextBox1 following the form's width
''' on resize.
''' </summary>
Public Class ErrorMessage
    Public OK As Boolean = False

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        OK = True
        Me.Close()

    End Sub

    Private Sub ErrorMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    Private Sub ErrorMessage_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        ' A form 500 wide gives a box 460 wide.
        RichTextBox1.Width = Me.Width - 40
    End Sub



End Class
