''' <summary>
''' OK turns True only when the typed text is the Password of Config.xml, decrypted as Form1_Load
''' decrypts it; anything else, or closing the window, leaves it False.
''' </summary>
Public Class Password
    Public OK As Boolean = False

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tmp As New DataSet
        tmp.ReadXml(Form1.strpath & "\Config.xml")
        Try
            OK = txPassword.Text = Form1.Decrypt(tmp.Tables(0).Rows(0)("Password"), "<passphrase>", "<salt>")
        Catch ex As Exception
        End Try
        Me.Close()

    End Sub
End Class
