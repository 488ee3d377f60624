' Config.xml's password: Form1's Encrypt/Decrypt and the Password dialog that guards List's Delete.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class SecurityTests
    <Fact>
    Public Sub EncryptThenDecryptGivesTheTextBack()
        Dim frm As New Form1
        Dim cipher As String = frm.Encrypt("rfid2017", "<passphrase>", "<salt>")
        ' The cipher must differ from the plain text, and Decrypt with the same passphrase and
        ' salt must return it.
        Assert.NotEqual("rfid2017", cipher)
        Assert.Equal("rfid2017", frm.Decrypt(cipher, "<passphrase>", "<salt>"))
    End Sub

    <Fact>
    Public Sub PasswordDialogAcceptsOnlyTheConfigPassword()
        ' A fresh GUID folder keeps the rewritten Config.xml apart from the app's own. strpath on
        ' the default Form1 points the Password dialog at it.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim config As New DataSet
        config.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.xml"))
        config.Tables(0).Rows(0)("Password") = Global.RFIDServer2017.My.MyProject.Forms.Form1.Encrypt("secret", "<passphrase>", "<salt>")
        config.WriteXml(Path.Combine(folder, "Config.xml"))
        Global.RFIDServer2017.My.MyProject.Forms.Form1.strpath = folder

        ' Empty, wrong and correct entries are tried, and OK must be true only for "secret".
        For Each typed In {"", "wrong", "secret"}
            Dim pass As New Password
            pass.Show()
            pass.txPassword.Text = typed
            pass.Button1.PerformClick()
            Assert.Equal(typed = "secret", pass.OK)
        Next
    End Sub
End Class
