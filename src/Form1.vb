Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

''' <summary>
''' Main window that reads its connection settings from Config.xml beside the working directory,
''' lists the devices and machines of one area in a grid, and keeps that grid current on a timer. It
''' also adds, edits and deletes device records, and starts a companion executable under stored
''' credentials. Field dsM holds the grid's table: RefreshDB replaces it, and RefreshDBIsi patches
''' it in place.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Replaced in Form1_Load by a connection built from Config.xml; every query in the class goes
    ''' through it.
    ''' </summary>
    Public sql_conn As New SqlClient.SqlConnection
    ''' <summary>
    ''' Captured when the form is constructed, so Config.xml, ConfigRun.xml and the started
    ''' executables are all resolved against the directory current at that moment, not the
    ''' executable's folder.
    ''' </summary>
    Public strpath As String = System.IO.Directory.GetCurrentDirectory()
    ''' <summary>
    ''' Form1_Load sets this to True unconditionally, so Button2_Click uses the "MJ" machine prefix.
    ''' </summary>
    Public HMSMode As Boolean = False
    ''' <summary>
    ''' When True, Load hides every button except "Report" and opens no ModBusTCP forms, and the
    ''' timer neither starts the companion process nor stamps the runtime table.
    ''' </summary>
    Public ClientMode As Boolean = False
    ''' <summary>
    ''' Shared by RefreshDB, which rebuilds it, and RefreshDBIsi, which copies fresh values into its
    ''' rows without rebinding the grid.
    ''' </summary>
    Private dsM As New DataSet
    Public SKMArea As String = ""

        ''' <summary>
        ''' Run-as credentials loaded once from ConfigRun.xml; an empty usernameRun is what makes
        ''' the timer load them.
        ''' </summary>
        Private usernameRun As String = ""
        Private passwordRun As String = ""
        Private domainRun As String = ""
    ''' <summary>
    ''' Reverses Encrypt with the same IV, iteration count and key size, so both must change
    ''' together. Non-Base64 input raises FormatException and a wrong key or padding raises
    ''' CryptographicException; Form1_Load and the timer catch those throws to detect a password
    ''' still stored as plain text.
    ''' </summary>
    Public Function Decrypt(cipherText As String, _
                            passPhrase As String, _
                            saltvalue As String) As String

        Dim hashAlgorithm As String = "SHA1"
        Dim passwordIterations As Integer = 2
        ' Must be exactly 16 bytes for Rijndael's default 128-bit block; this string is 16 ASCII
        ' characters, so it converts to 16 bytes.
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        ' In bits; divided by 8 later to request 32 key bytes from the derivation.
        Dim keySize As Integer = 256

        '' Convert strings defining encryption key characteristics.
        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte()
        ' The salt is ASCII-encoded, so non-ASCII characters collapse to '?' and change the
        ' derived key.
        saltValueBytes = Encoding.ASCII.GetBytes(saltvalue)
        '' Rfc2898DeriveBytes needs at least 8 salt bytes: a shorter salt is padded with zeros.
        If saltValueBytes.Length < 8 Then ReDim Preserve saltValueBytes(7)

        '' Convert our ciphertext into a byte array.
        Dim cipherTextBytes As Byte()
        ' Throws FormatException when the stored value is not Base64, which is the usual case for
        ' a plain-text password.
        cipherTextBytes = Convert.FromBase64String(cipherText)

        '' First, we must create a password, from which the key will be
        '' derived. This password will be generated from the specified
        '' passphrase and salt value. Password creation can be done in
        '' several iterations.
        Dim password As New Rfc2898DeriveBytes(passPhrase, _
                                               saltValueBytes, _
                                               passwordIterations)

        '' Use the password to generate pseudo-random bytes for the encryption
        '' key. Specify the size of the key in bytes (instead of bits).
        Dim keyBytes As Byte()
        ' The same passphrase and salt always yield the same 32 bytes, which is what lets Decrypt
        ' reproduce Encrypt's key.
        keyBytes = password.GetBytes(keySize \ 8)

        '' Create uninitialized Rijndael encryption object.
        Dim symmetricKey As New RijndaelManaged()

        '' It is reasonable to set encryption mode to Cipher Block Chaining
        '' (CBC). Use default options for other symmetric key parameters.
        symmetricKey.Mode = CipherMode.CBC

        '' Generate decryptor from the existing key bytes and initialization 
        '' vector. Key size will be defined based on the number of the key 
        '' bytes.
        Dim decryptor As ICryptoTransform
        ' The mode is CBC and the padding is the default PKCS7, so the final block's padding is
        ' checked and stripped during the read.
        decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

        '' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New IO.MemoryStream(cipherTextBytes)

        '' Define cryptographic stream over the memory stream.
        Dim cryptoStream As New CryptoStream(memoryStream, _
                                             decryptor, _
                                             CryptoStreamMode.Read)

        '' Since at this point we don't know what the size of decrypted data
        '' will be, allocate the buffer long enough to hold ciphertext;
        '' plaintext is never longer than ciphertext.
        Dim plainTextBytes(cipherTextBytes.Length - 1) As Byte

        '' Start decrypting.
        Dim decryptedByteCount As Integer
        ' One Read is enough because the whole ciphertext is already in memory. The count returned
        ' excludes the stripped padding: 32 ciphertext bytes from a 20-byte plaintext give 20.
        decryptedByteCount = cryptoStream.Read(plainTextBytes, _
                                               0, _
                                               plainTextBytes.Length)

        '' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        '' Convert decrypted data into a string. 
        '' Let us assume that the original plaintext string was UTF8-encoded.
        Dim plainText As String
        ' Only the first decryptedByteCount bytes are decoded, so the zero-filled tail of the
        ' buffer never reaches the string.
        plainText = Encoding.UTF8.GetString(plainTextBytes, _
                                            0, _
                                            decryptedByteCount)

        '' Return decrypted string.
        Return plainText
    End Function
    ''' <summary>
    ''' Encrypts with the fixed passphrase and salt and then drops the last two characters of the
    ''' Base64 text. For plaintext under 16 bytes the ciphertext is one 16-byte block, whose
    ''' 24-character Base64 form ends in "==", so those two pad characters are what is cut.
    ''' </summary>
    Function EncryptPassword(ByVal Password As String) As String
        EncryptPassword = Encrypt(Password, "<passphrase>", "<salt>")
        EncryptPassword = Mid(EncryptPassword, 1, EncryptPassword.Length - 2)
    End Function
    ''' <summary>
    ''' Output length grows in 16-byte steps because PKCS7 always adds padding: a 6-byte plaintext
    ''' gives 16 ciphertext bytes (24 Base64 characters), and a 16-byte one gives 32 bytes (44
    ''' characters).
    ''' </summary>
    Public Function Encrypt(ByVal plainText As String, ByVal PassPhrase As String, ByVal SaltValue As String, Optional ByVal ToInteger As Boolean = False) As String

        Dim hashAlgorithm As String = "SHA1"
        Dim passwordIterations As Integer = 2
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 256

        '' Convert strings defining encryption key characteristics.
        Dim initVectorBytes As Byte()
        initVectorBytes = Encoding.ASCII.GetBytes(initVector)

        Dim saltValueBytes As Byte()
        saltValueBytes = Encoding.ASCII.GetBytes(SaltValue)
        '' Rfc2898DeriveBytes needs at least 8 salt bytes: a shorter salt is padded with zeros.
        If saltValueBytes.Length < 8 Then ReDim Preserve saltValueBytes(7)

        '' Convert our plaintext into a byte array.
        '' Let us assume that plaintext contains UTF8-encoded characters.
        Dim plainTextBytes As Byte()
        ' UTF-8 here must match the UTF-8 decoding in Decrypt, or non-ASCII passwords round-trip
        ' wrongly.
        plainTextBytes = Encoding.UTF8.GetBytes(plainText)

        '' First, we must create a password, from which the key will be 
        '' derived. This password will be generated from the specified 
        '' passphrase and salt value. Password creation can be done in
        '' several iterations.
        Dim password As New Rfc2898DeriveBytes(PassPhrase, _
                                               saltValueBytes, _
                                               passwordIterations)

        '' Use the password to generate pseudo-random bytes for the encryption
        '' key. Specify the size of the key in bytes (instead of bits).
        Dim keyBytes As Byte()
        keyBytes = password.GetBytes(keySize \ 8)

        '' Create uninitialized Rijndael encryption object.
        Dim symmetricKey As New RijndaelManaged()

        '' It is reasonable to set encryption mode to Cipher Block Chaining
        '' (CBC). Use default options for other symmetric key parameters.
        symmetricKey.Mode = CipherMode.CBC

        '' Generate encryptor from the existing key bytes and initialization 
        '' vector. Key size will be defined based on the number of the key 
        '' bytes.
        Dim encryptor As ICryptoTransform
        encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)

        '' Define memory stream which will be used to hold encrypted data.
        Dim memoryStream As New IO.MemoryStream()

        '' Define cryptographic stream over the memory stream.
        Dim cryptoStream As New CryptoStream(memoryStream, _
                                             encryptor, _
                                             CryptoStreamMode.Write)

        '' Start encrypting.
        cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)

        '' Finish encrypting.
        cryptoStream.FlushFinalBlock()

        '' Convert our encrypted data from a memory stream into a byte array.
        Dim cipherTextBytes As Byte()
        ' ToArray has to come after FlushFinalBlock; before it, the padded last block has not been
        ' written to the memory stream.
        cipherTextBytes = memoryStream.ToArray()

        '' Close both streams.
        memoryStream.Close()
        cryptoStream.Close()

        '' Convert encrypted data into a base64-encoded string.
        Dim cipherText As String
        cipherText = Convert.ToBase64String(cipherTextBytes)
        '' Return encrypted string.
        Encrypt = cipherText
    End Function

    ''' <summary>
    ''' Startup path: fix the culture, read the config, relaunch through the launcher if no
    ''' arguments were given, otherwise connect, make sure the schema has MachinePacker, open one
    ''' ModBusTCP form per device, fill the grid and start the timer.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Forcing en-US keeps number and date formatting the same whatever the machine's regional
        ' settings.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")

        Dim tmp As New DataSet
        ' ReadXml throws if Config.xml is missing, and the form has no handler for that here; only
        ' the first row of the first table is read.
        tmp.ReadXml(strpath & "\Config.xml")

            lbVersi.Text = "Ver 1.0"
            HMSMode = True

        ' Only buttons that sit directly on the form are affected; buttons inside containers are
        ' not in Me.Controls and stay visible.
        If ClientMode Then
            Me.Text = Me.Text & " (Example Corp) CLIENT MODE"
            For Each obj As Control In Me.Controls
                If TypeOf obj Is Button Then
                    Dim btn As Button = DirectCast(obj, Button)
                    If btn.Text = "Report" Then
                    Else
                        btn.Visible = False
                    End If
                End If
            Next
        Else
            Me.Text = Me.Text & " (Example Corp)"
        End If

        ' Rebuilds the executable's file name by walking backwards from the end of the full path
        ' until the first backslash; for example "C:\app\Tool.vshost.exe" yields
        ' "Tool.vshost.exe".
        Dim strExeFilePath As String = System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName
        Dim i As Int16
        Dim strNameFile As String = ""

        For i = 1 To strExeFilePath.Length
            If strExeFilePath.Substring(strExeFilePath.Length - i, 1) = "\" Then
                Exit For
            Else
                strNameFile = strExeFilePath.Substring(strExeFilePath.Length - i, 1) & strNameFile
            End If
        Next
        ' Removing "vshost." turns the example into "Tool.exe", so the launcher gets the real
        ' program name even under the debugger host.
        strNameFile = strNameFile.Replace("vshost.", "")

        Dim args() As String
        args = Environment.GetCommandLineArgs

        ' GetCommandLineArgs always includes the program path, so a count of 1 means no user
        ' arguments. In that case, unless the computer has the one excluded name, the form hands
        ' off to the launcher, passes its own file name and closes.
        If args.Count = 1 And My.Computer.Name <> "DEVBOX-PC" Then
            Dim proses As String = strpath + "\HMSRun.exe"
            Process.Start(proses, strNameFile)
            Me.Close()
        Else

            ' Each field is cast straight to String, so a missing or empty column in Config.xml
            ' throws here rather than producing a blank value.
            SKMArea = tmp.Tables(0).Rows(0)("SKMArea")
            Dim Servername As String = tmp.Tables(0).Rows(0)("Servername")
            Dim Username As String = tmp.Tables(0).Rows(0)("Username")
            Dim Password As String = tmp.Tables(0).Rows(0)("Password")
            Dim Database As String = tmp.Tables(0).Rows(0)("Database")

            ' When decryption throws, the value is treated as plain text: it is encrypted and
            ' written back to Config.xml, and the plain-text value is still used for this
            ' connection.
            Try
                Password = Decrypt(Password, "<passphrase>", "<salt>")
            Catch ex As Exception
                tmp.Tables(0).Rows(0)("Password") = Encrypt(Password, "<passphrase>", "<salt>")
                tmp.WriteXml(strpath & "\Config.xml")
            End Try

            ' When Username is empty, the SQL login string is replaced with Windows integrated
            ' security.
            Dim strcon As String = "Server=" & Servername & ";uid=" & Username & ";pwd=" & Password & ";database=" & Database
            If Username = "" Then
                strcon = "Server=" & Servername & ";integrated security=SSPI;database=" & Database
            End If
            sql_conn = New SqlClient.SqlConnection(strcon)

            ' A single row is enough, because only the column list of machine is inspected.
            Dim dtM_A As New SqlClient.SqlDataAdapter("select top 1 * from machine", sql_conn)
            Dim dtM_T As New DataTable
            dtM_A.Fill(dtM_T)

            ' The ALTER is sent through Fill because the code runs every statement that way. The
            ' form then closes, so the new column is only used on the next start.
            If dtM_T.Columns.Contains("MachinePacker") = False Then
                dtM_A = New SqlClient.SqlDataAdapter("ALTER TABLE dbo.MACHINE ADD MachinePacker varchar(200) NULL", sql_conn)
                Dim dsM1 As New DataSet
                dtM_A.Fill(dsM1)
                Me.Close()
            Else
                dtM_A = New SqlClient.SqlDataAdapter("select top 1 * from _Machine_ViewAll", sql_conn)
                dtM_T = New DataTable
                dtM_A.Fill(dtM_T)
                ' Each device row gets its own ModBusTCP form. A Versi of exactly "2" turns
                ' ver3mode off, and any other value, including an empty one, turns it on.
                If ClientMode = False Then
                    dtM_A = New SqlClient.SqlDataAdapter("select p.*,m.MachinePacker,versi from ipaddressnew p left join machine m on p.machine=m.description where area=@area", sql_conn)
                    dtM_A.SelectCommand.Parameters.AddWithValue("@area", SKMArea)
                    Dim dsM As New DataSet
                    dtM_A.Fill(dsM)

                    For i = 1 To dsM.Tables(0).Rows.Count
                        Dim frmMB As New ModBusTCP
                        frmMB.machineMES = dsM.Tables(0).Rows(i - 1).Item("Machine")
                        If dsM.Tables(0).Rows(i - 1)("Versi").ToString = "2" Then
                            frmMB.ver3mode = False
                        Else
                            frmMB.ver3mode = True
                        End If
                        frmMB.machinepackerMES = dsM.Tables(0).Rows(i - 1)("MachinePacker").ToString
                        frmMB.IPAddressNewID = dsM.Tables(0).Rows(i - 1)("ipaddressnewID")
                        frmMB.Show()
                    Next
                End If
                ' RefreshDB must run before the grid is bound below, because the dsM used there is
                ' the class field that RefreshDB fills; the dsM declared inside the If block is
                ' out of scope at that point.
                RefreshDB()

                DataGridView1.DataSource = dsM.Tables(0)

                Timer1.Enabled = True
                ' These are the same 50 and 30 pixel margins that Form1_Resize keeps.
                DataGridView1.Height = Me.Height - DataGridView1.Top - 50
                DataGridView1.Width = Me.Width - DataGridView1.Left - 30

            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds dsM from scratch and rebinds the grid. The outer joins give one row per device
    ''' address, and RunTime is the number of seconds since the machine's last recorded run time.
    ''' </summary>
    Sub RefreshDB()

            ' The condition m.area=@area sits in the WHERE clause, so devices with no matching
            ' machine row, where m.area is null, are left out.
            Dim dtM_A As New SqlClient.SqlDataAdapter("select IPAddressNewID,m.MachineID,p.Machine,m.MachinePacker,p.IPAddress,p.IPHMI,m.Brand BrandMaker,m.Batch BatchMaker,m.BrandPacker,TowTarget,FilterTarget,m.BatchPacker,Versi,datediff(second,r.RunTime,getdate())RunTime from ipaddressnew p left join _machine_viewall m on p.machine=m.machine left join machineruntime r on m.machineid=r.machineid  where m.area=@area", sql_conn)
            dtM_A.SelectCommand.Parameters.AddWithValue("@area", SKMArea)
            ' A new DataSet is assigned rather than the old one cleared, so the grid only shows
            ' the new data after DataSource is set again below.
            dsM = New DataSet
            dtM_A.Fill(dsM)

            DataGridView1.DataSource = dsM.Tables(0)
            ' The ID columns must stay in the query because the edit, delete and refresh code read
            ' them from the grid by name; they are only hidden.
            DataGridView1.Columns("MachineID").Visible = False
            DataGridView1.Columns("IPAddressNewID").Visible = False

    End Sub
    ''' <summary>
    ''' Patches the current dsM in place instead of rebinding, so the grid keeps its selection and
    ''' scroll position on each tick, and colours each row by how recent its run time is.
    ''' </summary>
    Sub RefreshDBIsi()

            ' Here the area test sits in the join to machineruntime rather than in a WHERE clause,
            ' so rows from every area come back. Only those whose IPAddressNewID already appears
            ' in dsM are used below.
            Dim dtM_A As New SqlClient.SqlDataAdapter("select IPAddressNewID,m.MachineID,m.Machine,m.MachinePacker,p.IPAddress,m.Brand BrandMaker,m.Batch BatchMaker,m.BrandPacker,TowTarget,FilterTarget,m.BatchPacker,datediff(second,r.RunTime,getdate())RunTime from ipaddressnew p left join _machine_viewall m on p.machine=m.machine  left join machineruntime r on m.machineid=r.machineid and m.area=@area", sql_conn)
            dtM_A.SelectCommand.Parameters.AddWithValue("@area", SKMArea)
            Dim dsM1 As New DataSet
            dtM_A.Fill(dsM1)

            ' Nested scan with matching on the ID text. Grid row i-1 is assumed to line up with
            ' dsM row i-1, which holds while the grid shows dsM's table unsorted.
            For j As Int16 = 1 To dsM1.Tables(0).Rows.Count
                For i As Int16 = 1 To dsM.Tables(0).Rows.Count
                    If dsM1.Tables(0).Rows(j - 1)("IPAddressNewID").ToString = dsM.Tables(0).Rows(i - 1)("IPAddressNewID").ToString Then
                        dsM.Tables(0).Rows(i - 1)("IPAddress") = dsM1.Tables(0).Rows(j - 1)("IPAddress")
                        dsM.Tables(0).Rows(i - 1)("BrandMaker") = dsM1.Tables(0).Rows(j - 1)("BrandMaker")
                        dsM.Tables(0).Rows(i - 1)("BatchMaker") = dsM1.Tables(0).Rows(j - 1)("BatchMaker")
                        dsM.Tables(0).Rows(i - 1)("BrandPacker") = dsM1.Tables(0).Rows(j - 1)("BrandPacker")
                        dsM.Tables(0).Rows(i - 1)("BatchPacker") = dsM1.Tables(0).Rows(j - 1)("BatchPacker")
                        dsM.Tables(0).Rows(i - 1)("TowTarget") = dsM1.Tables(0).Rows(j - 1)("TowTarget")
                        dsM.Tables(0).Rows(i - 1)("FilterTarget") = dsM1.Tables(0).Rows(j - 1)("FilterTarget")
                        dsM.Tables(0).Rows(i - 1)("RunTime") = dsM1.Tables(0).Rows(j - 1)("RunTime")
                        Try
                            ' Five seconds or less since the last run time shows sky blue,
                            ' anything older shows pink; a comparison that throws also lands on
                            ' pink.
                            If dsM1.Tables(0).Rows(j - 1)("RunTime") <= 5 Then
                                DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.SkyBlue
                            Else
                                DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Pink
                            End If
                        Catch ex As Exception
                            DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Pink
                        End Try
                    End If
                Next
            Next

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frmReport As New Report
        frmReport.Show()
    End Sub

  
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshDB()
    End Sub

    ''' <summary>
    ''' Creates a device and its machine row in one SQL batch after AddDevice reports OK.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frmAddDevice As New AddDevice
            frmAddDevice.ShowDialog()
            If frmAddDevice.OK Then
                Dim prefix As String = "PI"
                ' Because Form1_Load always sets HMSMode, the address row is stored with the "MJ"
                ' prefix, which matches the machine description.
                If HMSMode Then prefix = "MJ"
                ' GetTableMaxID and the GetTableIDWithNew calls run while the string is being
                ' built, before the batch executes, so any new Brand or Batch rows already exist
                ' when the machine row is inserted. The batch deletes an existing machine with the
                ' same description before inserting, which replaces it rather than duplicating it.
                Dim dtM_A As New SqlClient.SqlDataAdapter("insert into ipaddressnew (machine,ipaddress,iphmi) select @machine,@ipaddress,@iphmi delete machine where description=@machine  " _
                                                          & " insert into machine (machineid,brandid,batchid,mtr_brandid,description,batchpackerid,brandpackerid,machinepacker,area,versi) select " & GetTableMaxID("Machine").ToString & "," & GetTableIDWithNew("Brand", frmAddDevice.txBrandMaker.Text, "Code").ToString & "," & GetTableIDWithNew("Batch", frmAddDevice.txBatchMaker.Text, "Description").ToString & ",0,@description," & GetTableIDWithNew("Batch", frmAddDevice.txBatchPacker.Text, "Description").ToString & "," & GetTableIDWithNew("Brand", frmAddDevice.txBrandPacker.Text, "Code").ToString & ",@machinepacker,@area,@versi", sql_conn)
                dtM_A.SelectCommand.Parameters.AddWithValue("@machine", prefix & frmAddDevice.txNama.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@ipaddress", frmAddDevice.txIPAddress.Text)
                ' A trailing space is always added to the HMI address before it is stored.
                dtM_A.SelectCommand.Parameters.AddWithValue("@iphmi", frmAddDevice.txIPHMI.Text & " ")
                dtM_A.SelectCommand.Parameters.AddWithValue("@description", "MJ" & frmAddDevice.txNama.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@machinepacker", "PJ" & frmAddDevice.txPacker.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@area", SKMArea)
                dtM_A.SelectCommand.Parameters.AddWithValue("@versi", frmAddDevice.txVersi.Text)
                Dim dsM As New DataSet
                dtM_A.Fill(dsM)
                RefreshDB()
                MsgBox("Done")
            End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Y is -1 when the grid has no current cell, and that is the only case the early exit
        ' catches.
        Dim ingridindex As Int16 = DataGridView1.CurrentCellAddress.Y
        If ingridindex = -1 Then Exit Sub
        With DataGridView1
            If MsgBox("Are You sure to delete " & .Item("Machine", ingridindex).Value.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Only the address row is deleted; the machine row it joins to stays in the
                    ' machine table.
                    Dim dtM_A As New SqlClient.SqlDataAdapter("delete ipaddressnew where ipaddressnewid=@id", sql_conn)
                    dtM_A.SelectCommand.Parameters.AddWithValue("@id", .Item("IPAddressNewID", ingridindex).Value.ToString)
                    Dim dsM As New DataSet
                    dtM_A.Fill(dsM)
                    RefreshDB()
                    MsgBox("Done")
            End If
        End With
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Fills AddDevice from the selected grid row, then updates the machine row identified by
        ' the hidden MachineID.
        Dim ingridindex As Int16 = DataGridView1.CurrentCellAddress.Y
        If ingridindex = -1 Then Exit Sub
        With DataGridView1
            Dim frmAddDevice As New AddDevice
            frmAddDevice.txBatchMaker.Text = .Item("BatchMaker", ingridindex).Value.ToString
            frmAddDevice.txBatchPacker.Text = .Item("BatchPacker", ingridindex).Value.ToString
            frmAddDevice.txBrandMaker.Text = .Item("BrandMaker", ingridindex).Value.ToString
            frmAddDevice.txBrandPacker.Text = .Item("BrandPacker", ingridindex).Value.ToString
            ' Replace removes every occurrence of "MJ" and "PJ", not only a leading prefix; the
            ' prefixes are added back when saving.
            frmAddDevice.txNama.Text = .Item("Machine", ingridindex).Value.ToString.Replace("MJ", "").Replace("PJ", "")
            frmAddDevice.txPacker.Text = .Item("MachinePacker", ingridindex).Value.ToString.Replace("MJ", "").ToString.Replace("PJ", "")
            frmAddDevice.txIPAddress.Text = .Item("IPAddress", ingridindex).Value.ToString
            frmAddDevice.txIPHMI.Text = .Item("IPHMI", ingridindex).Value.ToString
            frmAddDevice.txVersi.Text = .Item("Versi", ingridindex).Value.ToString
            frmAddDevice.ShowDialog()
            If frmAddDevice.OK Then
                ' Brand and batch names resolve to IDs through GetTableIDWithNew, which inserts a
                ' row for any name it cannot find. Only machine is updated, so edits to the IP
                ' fields shown in the dialog are not saved by this statement.
                Dim dtM_A As New SqlClient.SqlDataAdapter(" update machine set versi=@versi,brandid=" & GetTableIDWithNew("Brand", frmAddDevice.txBrandMaker.Text, "Code").ToString & ",batchid=" & GetTableIDWithNew("Batch", frmAddDevice.txBatchMaker.Text, "Description").ToString & ",brandpackerid=" & GetTableIDWithNew("Brand", frmAddDevice.txBrandPacker.Text, "Code").ToString & ",batchpackerid=" & GetTableIDWithNew("Batch", frmAddDevice.txBatchPacker.Text, "Description").ToString & ",description=@description,machinepacker=@machinepacker where machineid=@machineid", sql_conn)
                dtM_A.SelectCommand.Parameters.AddWithValue("@versi", frmAddDevice.txVersi.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@description", "MJ" & frmAddDevice.txNama.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@machinepacker", "PJ" & frmAddDevice.txPacker.Text)
                dtM_A.SelectCommand.Parameters.AddWithValue("@machineid", .Item("MachineID", ingridindex).Value.ToString)
                Dim dsM As New DataSet
                ' On an SQL error the message is shown and the method returns without refreshing
                ' the grid.
                Try
                    dtM_A.Fill(dsM)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Exit Sub
                End Try
                RefreshDB()
                MsgBox("Done")
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns the ID of the row in tablename whose kolom equals value, and inserts such a row if
    ''' none exists. The ID column name is always tablename followed by "ID". Example: with no "X"
    ''' row in Brand and a highest BrandID of 7, it inserts (8, "X") and returns 8.
    ''' </summary>
    Function GetTableIDWithNew(ByVal tablename As String, ByVal value As String, ByVal kolom As String) As Integer
        Dim dtM_A As New SqlClient.SqlDataAdapter("select * from " & tablename & " where " & kolom & "=@value", sql_conn)
        dtM_A.SelectCommand.Parameters.AddWithValue("@value", value)
        Dim ds As New DataSet
        dtM_A.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            GetTableIDWithNew = ds.Tables(0).Rows(0).Item(tablename & "ID")
        Else
            ' MAX over an empty table returns NULL, which reads back as an empty string, so the
            ' first ID becomes 1.
            dtM_A = New SqlClient.SqlDataAdapter("select max(" & tablename & "ID)+1 ID from " & tablename, sql_conn)
            ds = New DataSet
            dtM_A.Fill(ds)
            If ds.Tables(0).Rows.Count > 0 Then
                If ds.Tables(0).Rows(0).Item("ID").ToString <> "" Then
                    GetTableIDWithNew = ds.Tables(0).Rows(0).Item("ID")
                Else
                    GetTableIDWithNew = 1
                End If

            Else
                GetTableIDWithNew = 1
            End If
            ' The insert sets only the ID and the looked-up column, so any other columns of the
            ' new row take their database defaults.
            dtM_A = New SqlClient.SqlDataAdapter("insert into " & tablename & " (" & tablename & "ID," & kolom & ") select " & GetTableIDWithNew.ToString & ",@value", sql_conn)
            dtM_A.SelectCommand.Parameters.AddWithValue("@value", value)
            Dim dsDummy As New DataSet
            dtM_A.Fill(dsDummy)
        End If
    End Function
    ''' <summary>
    ''' Returns the highest ID in tablename plus one. On an empty table the NULL result cannot
    ''' convert to Integer, and the Catch turns that into 1.
    ''' </summary>
    Function GetTableMaxID(ByVal tablename As String) As Integer
        Dim dtM_A As New SqlClient.SqlDataAdapter("select max(" & tablename & "ID)+1 ID from " & tablename, sql_conn)
        Dim ds As New DataSet
        dtM_A.Fill(ds)
        If ds.Tables(0).Rows.Count > 0 Then
            Try
                GetTableMaxID = ds.Tables(0).Rows(0).Item("ID")
            Catch ex As Exception
                GetTableMaxID = 1
            End Try
        Else
            GetTableMaxID = 1
        End If
    End Function
    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        
    End Sub
         
    ''' <summary>
    ''' Has no declared return type, so it returns Object holding a SecureString; it is passed to
    ''' the Process.Start overload that takes credentials.
    ''' </summary>
    Function ConvertToSecureString(ByVal str As String)
        Dim ss As System.Security.SecureString = New System.Security.SecureString
        Dim chars As Char() = str.ToCharArray
        For Each c In chars
            ss.AppendChar(c)
        Next

        Return ss
    End Function


    ''' <summary>
    ''' Each tick: unless in client mode, make sure the companion executable is running under the
    ''' ConfigRun.xml credentials. Then patch the grid and stamp the runtime table; any exception is
    ''' swallowed so the timer keeps running.
    ''' </summary>
    Private Sub Timer1_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If ClientMode = False Then
                Dim myProcesses() As System.Diagnostics.Process
                ' Credentials are read only once, while usernameRun is still empty; if
                ' ConfigRun.xml is absent, the process start below gets empty credentials.
                If usernameRun = "" AndAlso System.IO.File.Exists(strpath & "\ConfigRun.xml") Then
                    Dim tmp As New DataSet
                    tmp.ReadXml(strpath & "\ConfigRun.xml")

                    usernameRun = tmp.Tables(0).Rows(0)("Username")
                    passwordRun = tmp.Tables(0).Rows(0)("Password")
                    domainRun = tmp.Tables(0).Rows(0)("Domain")

                    ' Same self-healing rule as the Load config: a value that fails to decrypt is
                    ' treated as plain text, encrypted and written back.
                    Try
                        passwordRun = Decrypt(passwordRun, "<passphrase>", "<salt>")
                    Catch ex As Exception
                        tmp.Tables(0).Rows(0)("Password") = Encrypt(passwordRun, "<passphrase>", "<salt>")
                        tmp.WriteXml(strpath & "\ConfigRun.xml")
                    End Try
                End If

                ' Looking the process up by name keeps a second copy from starting while one is
                ' already running.
                myProcesses = System.Diagnostics.Process.GetProcessesByName("RFIDMES_App")
                If myProcesses.Length = 0 Then
                    If System.IO.File.Exists(strpath & "\RFIDMES_App.exe") Then
                        System.Diagnostics.Process.Start(strpath & "\RFIDMES_App.exe", usernameRun, ConvertToSecureString(passwordRun), domainRun)
                    End If
                End If
            End If
            Try
                RefreshDBIsi()
            If ClientMode = False Then
                ' Sets runtime to the current time on every tick; the statement has no WHERE
                ' clause, so it touches every row of that table.
                Dim dtM_A As New SqlClient.SqlDataAdapter("update runtime set runtime=getdate()", sql_conn)
                Try
                    Dim dt As New DataSet
                    dtM_A.Fill(dt)
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

            End Try
    End Sub

    ''' <summary>
    ''' Opens the List form with the caption "IPAddressNew".
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim frmList As New List
        frmList.Text = "IPAddressNew"
        frmList.Show()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim frmList As New List
        frmList.Text = "Machine"
        frmList.Show()
    End Sub

    ''' <summary>
    ''' Adds a packer-only entry: the dialog is cut down to its packer field, and the packer text is
    ''' stored without a prefix as both the address machine and the machine description.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim frmAddDevice As New AddDevice
        ' The controls are late-bound through Object, so Visible is reached through the lowercase
        ' visible call.
        For Each ctrl In frmAddDevice.Controls
            If TypeOf ctrl Is Label Or TypeOf ctrl Is TextBox Then
                ctrl.visible = False
            End If
        Next
        frmAddDevice.Label8.Text = "KDF No"
        frmAddDevice.txPacker.Visible = True
        frmAddDevice.Label8.Visible = True
        frmAddDevice.ShowDialog()
        If frmAddDevice.OK Then
            ' Deletes and then re-inserts both the address row and the machine row for this
            ' packer, so saving the same name twice replaces the rows instead of duplicating them.
            Dim dtM_A As New SqlClient.SqlDataAdapter("delete ipaddressnew where machine=@packer insert into ipaddressnew (machine) select @packer delete machine where description=@packer  " _
                                                  & " insert into machine (machineid,description,machinepacker,area,versi) select " & GetTableMaxID("Machine").ToString & ",@packer,@packer,@area,@versi", sql_conn)
            dtM_A.SelectCommand.Parameters.AddWithValue("@packer", frmAddDevice.txPacker.Text)
            dtM_A.SelectCommand.Parameters.AddWithValue("@area", SKMArea)
            dtM_A.SelectCommand.Parameters.AddWithValue("@versi", frmAddDevice.txVersi.Text)
            Dim dsM As New DataSet
            dtM_A.Fill(dsM)
            RefreshDB()
            MsgBox("Done")
        End If
    End Sub

    ''' <summary>
    ''' Kills every process whose name contains the companion executable's name, compared in lower
    ''' case, so instances started by earlier runs are ended too.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim p() As Process
        p = Process.GetProcesses()
        For Each pItem In p
            If LCase(pItem.ProcessName).Contains("RFIDMES_App".ToLower) Then
                pItem.Kill()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the grid stretched to the form with fixed 50-pixel bottom and 30-pixel right margins.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        DataGridView1.Height = Me.Height - DataGridView1.Top - 50
        DataGridView1.Width = Me.Width - DataGridView1.Left - 30
    End Sub
End Class
