' Form1 against the SQL Server stand-in: start, refresh, the device buttons, List and Report.
<Collection("Stand-ins")>
Public Class MainWindowTests
    Inherits WindowTest

    Public Sub New()
        UseSqlServer()
    End Sub

    <Fact>
    Public Sub StartEncryptsThePasswordAndOpensTheAreasDevices()
        Dim area As String = NewArea()
        Device(area, "MJ101", "127.0.0.1")
        Device(area, "MJ102", "127.0.0.1")
        ' A device in another area must appear neither in the grid nor as a ModBusTCP window,
        ' which shows the filter on SKMArea.
        Device(NewArea(), "MJ103", "127.0.0.1")
        Dim folder As String = ConfigFolder(area)
        Dim window As Form1 = MainWindow(folder)
        window.Show()

        Assert.Equal({"MJ101", "MJ102"}, GridValues(window.DataGridView1, "Machine"))
        ' Show opens one ModBusTCP window per device of the area, and the names are sorted because
        ' the test does not assert the order in which the windows open.
        Assert.Equal({"MJ101", "MJ102"}, OpenWindows(Of ModBusTCP)().Select(Function(w) w.machineMES).OrderBy(Function(m) m))
        Assert.Equal("RFID Server 2017 SKJ (Example Corp)", window.Text)
        Assert.Equal("Ver 1.0", window.lbVersi.Text)
        Dim config As New DataSet
        config.ReadXml(Path.Combine(folder, "Config.xml"))
        ' Show rewrites Config.xml with the password encrypted, so the stored text differs from
        ' the plain one but decrypts back with the same passphrase and salt.
        Dim stored As String = config.Tables(0).Rows(0)("Password")
        Assert.NotEqual(Secret, stored)
        Assert.Equal(Secret, window.Decrypt(stored, "<passphrase>", "<salt>"))
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAtLogin()
        Dim window As Form1 = MainWindow(ConfigFolder(NewArea(), password:="wrong"))
        Dim failure As Exception = Nothing
        ' The failed login is expected to reach Application.ThreadException while Show runs rather
        ' than leave Show, and the handler is removed straight after so that later tests don't
        ' catch each other's errors.
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
        AddHandler Application.ThreadException, handler
        window.Show()
        RemoveHandler Application.ThreadException, handler
        ' 18456 is SQL Server's error number for a failed login.
        Assert.Equal(18456, Assert.IsType(Of SqlException)(failure).Number)
    End Sub

    <Fact>
    Public Sub AMachineTableWithoutMachinePackerGetsTheColumnAndTheWindowCloses()
        Dim schema As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".sql")
        File.WriteAllLines(schema, File.ReadAllLines(Path.Combine(Here, "Schema.sql")).Where(Function(line) Not line.Contains("MachinePacker varchar")))
        StartSqlServer(1434, schema)
        Dim window As Form1 = MainWindow(ConfigFolder(NewArea(), server:="127.0.0.1,1434"))
        window.Show()

        ' Form1 adds the missing column and disposes itself while still inside Show.
        Assert.True(window.IsDisposed)
        Dim machine As New DataTable
        Dim adapter As New SqlDataAdapter("select top 1 * from machine", "Server=127.0.0.1,1434;uid=" & User & ";pwd=" & Secret & ";database=RFID")
        adapter.Fill(machine)
        Assert.True(machine.Columns.Contains("MachinePacker"))
    End Sub

    <Fact>
    Public Sub EveryTwoSecondsTheRowsAreColouredAndTheHeartbeatWritten()
        Dim area As String = NewArea()
        Device(area, "MJ111", "")
        Device(area, "MJ112", "")
        ' One device gets a runtime of now and the other a long-past one, so they should come out
        ' in different colours.
        Sql("insert into machineruntime (machineid,runtime) select machineid,getdate() from machine where description=@p0 " &
            "insert into machineruntime (machineid,runtime) select machineid,'1 Jan 2020 00:00:00' from machine where description=@p1", "MJ111", "MJ112")
        ' The runtime table holds one heartbeat row, and its value is read first so a later write
        ' can be recognised by comparison.
        Dim before As DateTime = Sql("select runtime from runtime").Rows(0)(0)
        Dim folder As String = ConfigFolder(area)
        Dim run As New DataSet
        ' ConfigRun.xml is written with its password in plain text, as it would be before the
        ' program has run on it.
        run.Tables.Add("Config").Columns.AddRange({New DataColumn("Username"), New DataColumn("Password"), New DataColumn("Domain")})
        run.Tables(0).Rows.Add("rfidrun", "runpass", "SITE")
        run.WriteXml(Path.Combine(folder, "ConfigRun.xml"))
        Dim window As Form1 = MainWindow(folder)
        window.Show()

        ' A heartbeat every two seconds means five seconds allow for at least two ticks.
        Assert.True(WaitFor(Function() CDate(Sql("select runtime from runtime").Rows(0)(0)) > before, 5))
        ' The colours follow the grid's row order, MJ111 (recent runtime) then MJ112 (stale
        ' runtime).
        Assert.Equal({Color.SkyBlue, Color.Pink}, window.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.DefaultCellStyle.BackColor))
        ' The run-as account of RFIDMES_App.exe is read, its plain password encrypted and written back.
        run = New DataSet
        run.ReadXml(Path.Combine(folder, "ConfigRun.xml"))
        Assert.Equal("runpass", window.Decrypt(run.Tables(0).Rows(0)("Password"), "<passphrase>", "<salt>"))
    End Sub

    <Fact>
    Public Sub AddLUAddsTheDeviceAndItsNewBrandAndBatch()
        Dim area As String = NewArea()
        Dim window As Form1 = MainWindow(ConfigFolder(area))
        window.Show()
        ' refused records whether the name box rejected a letter, and it is checked only after
        ' both dialogs have been answered.
        Dim refused As Boolean = False
        For Each number In {"121", "122"}
            Answer(Sub() window.Button2.PerformClick(),
                   Sub(dialog)
                       Dim device As AddDevice = dialog
                       Dim letter As New KeyPressEventArgs("a"c)
                       ' OnKeyPress is protected, so it is reached through reflection, and Handled
                       ' set to true means the box swallowed the key.
                       GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(device.txNama, {letter})
                       refused = letter.Handled
                       ' Only the digits are typed, and the expected rows show the dialog adding
                       ' the prefixes, giving MJ121 from "121" and PJ7 from "7".
                       device.txNama.Text = number
                       device.txPacker.Text = "7"
                       device.txIPAddress.Text = "127.0.0.1"
                       device.txIPHMI.Text = "127.0.0.1"
                       device.txBrandMaker.Text = area
                       device.txBrandPacker.Text = area & "P"
                       device.txBatchMaker.Text = area & number
                       device.txBatchPacker.Text = area & "P"
                       device.txVersi.Text = "2"
                       Press(device, "OK")
                   End Sub,
                   Message("Done"))
        Next

        Assert.True(refused)
        Assert.Equal({"MJ121", "MJ122"}, GridValues(window.DataGridView1, "Machine"))
        Dim added As DataTable = Sql("select * from _Machine_ViewAll where area=@p0", area)
        Assert.Equal({"PJ7", "PJ7"}, added.Rows.Cast(Of DataRow)().Select(Function(r) r("MachinePacker")))
        Assert.Equal({area & "121", area & "122"}, added.Rows.Cast(Of DataRow)().Select(Function(r) r("Batch")))
        ' Both devices name the same BrandMaker code, yet only one brand row exists, so the second
        ' Add LU reuses it.
        Assert.Equal(1, Sql("select * from brand where code=@p0", area).Rows.Count)
        ' iphmi is stored with a trailing space, the same form Device writes.
        Assert.Equal("127.0.0.1 ", Sql("select iphmi from ipaddressnew where machine=@p0", "MJ121").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AddKDFAsksOnlyTheKDFNoAndAddsThePacker()
        Dim area As String = NewArea()
        Dim window As Form1 = MainWindow(ConfigFolder(area))
        window.Show()
        Dim shown As String = ""
        Answer(Sub() window.Button7.PerformClick(),
               Sub(dialog)
                   Dim device As AddDevice = dialog
                   ' The visible non-button controls' texts are sorted and joined, so ",KDF No"
                   ' means exactly one empty text box (sorted first) and one label reading "KDF
                   ' No".
                   shown = String.Join(",", device.Controls.Cast(Of Control)().Where(Function(c) c.Visible AndAlso Not TypeOf c Is Button).Select(Function(c) c.Text).OrderBy(Function(t) t))
                   device.txPacker.Text = "KDF" & area
                   Press(device, "OK")
               End Sub,
               Message("Done"))

        Assert.Equal(",KDF No", shown)
        Assert.Equal(1, Sql("select * from ipaddressnew where machine=@p0", "KDF" & area).Rows.Count)
        ' For a KDF device the typed KDF No serves as both the machine's description and its
        ' machinepacker.
        Assert.Equal("KDF" & area, Sql("select machinepacker from machine where description=@p0 and area=@p1", "KDF" & area, area).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub DeleteDeviceRemovesItsIPAddressRowAfterConfirmation()
        Dim area As String = NewArea()
        Device(area, "MJ131", "")
        Device(area, "MJ132", "")
        Dim window As Form1 = MainWindow(ConfigFolder(area))
        window.Show()
        ' CurrentCell picks which device Button3 deletes, and row 0 is MJ131.
        window.DataGridView1.CurrentCell = window.DataGridView1.Rows(0).Cells("Machine")
        ' Answers go in order: the confirmation is answered Yes, then the Done box is closed.
        Answer(Sub() window.Button3.PerformClick(), Message("Are You sure to delete MJ131", "Yes"), Message("Done"))

        Assert.Equal({"MJ132"}, GridValues(window.DataGridView1, "Machine"))
        Assert.Equal(0, Sql("select * from ipaddressnew where machine=@p0", "MJ131").Rows.Count)
    End Sub

    <Fact>
    Public Sub EditDeviceFillsTheDialogAndUpdatesTheMachine()
        Dim area As String = NewArea()
        Device(area, "MJ141", "")
        Dim window As Form1 = MainWindow(ConfigFolder(area))
        window.Show()
        window.DataGridView1.CurrentCell = window.DataGridView1.Rows(0).Cells("Machine")
        Dim filled As String = ""
        Answer(Sub() window.Button4.PerformClick(),
               Sub(dialog)
                   Dim device As AddDevice = dialog
                   filled = device.txNama.Text & "/" & device.txPacker.Text & "/" & device.txVersi.Text
                   device.txBrandMaker.Text = area
                   Press(device, "OK")
               End Sub,
               Message("Done"))

        ' Device stored MJ141 with packer PJ141 and versi 3, and the dialog shows them without
        ' prefixes, as "141/141/3".
        Assert.Equal("141/141/3", filled)
        Assert.Equal({"MJ141"}, GridValues(window.DataGridView1, "Machine"))
        Assert.Equal({area}, GridValues(window.DataGridView1, "BrandMaker"))

        ' An update that fails is said, not "Done": the database refuses writes (SQLite's
        ' query_only through the stand-in), as a read-only SQL Server database would.
        window.DataGridView1.CurrentCell = window.DataGridView1.Rows(0).Cells("Machine")
        Dim shown As String = ""
        Sql("pragma query_only=1")
        Try
            Answer(Sub() window.Button4.PerformClick(),
                   Sub(dialog) Press(dialog, "OK"),
                   Sub(box)
                       shown = MessageText(box)
                       Press(box, "OK")
                   End Sub)
        Finally
            Sql("pragma query_only=0")
        End Try
        Assert.Contains("read-only", shown)
    End Sub

    <Fact>
    Public Sub ListDeletesARowOnlyBehindThePassword()
        Dim area As String = NewArea()
        Device(area, "MJ151", "")
        Dim window As Form1 = MainWindow(ConfigFolder(area))
        window.Show()
        window.Button5.PerformClick()
        Dim list As List = OpenWindows(Of List)().Single()
        ' List shows rows from other tests as well, so the row is located by its machine name.
        Dim row As Integer = GridValues(list.DataGridView1, "Machine").IndexOf("MJ151")
        list.DataGridView1.CurrentCell = list.DataGridView1.Rows(row).Cells("Machine")

        ' With the wrong password Answer expects only the password dialog, and the row still being
        ' there proves nothing was deleted.
        Answer(Sub() list.Button1.PerformClick(),
               Sub(dialog)
                   CType(dialog, Password).txPassword.Text = "wrong"
                   Press(dialog, "OK")
               End Sub)
        Assert.Equal(1, Sql("select * from ipaddressnew where machine=@p0", "MJ151").Rows.Count)
        Answer(Sub() list.Button1.PerformClick(),
               Sub(dialog)
                   CType(dialog, Password).txPassword.Text = Secret
                   Press(dialog, "OK")
               End Sub,
               Message("Apakah anda yakin menghapus?", "Yes"))

        Assert.Equal("IPAddressNew", list.Text)
        Assert.Equal(0, Sql("select * from ipaddressnew where machine=@p0", "MJ151").Rows.Count)
        Assert.DoesNotContain("MJ151", GridValues(list.DataGridView1, "Machine"))
        ' Button6 opens the Machine list, where MJ151 remains because only its ipaddressnew row
        ' was deleted.
        window.Button6.PerformClick()
        Dim machines As List = OpenWindows(Of List)().Single(Function(w) w.Text = "Machine")
        Assert.Contains("MJ151", GridValues(machines.DataGridView1, "Description"))
    End Sub

    ''' <summary>A tag record as ModBusTCP stores it.</summary>
    Shared Sub History(brand As String, machineNo As Integer, idMachine As Integer, rtc As String)
        ' The same brand fills both brand and defbrand.
        Sql("insert into historynew (brand,defbrand,machineno,idmachine,rtc) select @p0,@p0,@p1,@p2,@p3", brand, machineNo, idMachine, rtc)
    End Sub

    ''' <summary>
    ''' Each report opens from a new empty area, and dtDari and dtHingga span exactly one hour,
    ''' which the History rows in the tests below straddle.
    ''' </summary>
    Shared Function OpenReport() As Report
        Dim window As Form1 = MainWindow(ConfigFolder(NewArea()))
        window.Show()
        window.Button1.PerformClick()
        Dim report As Report = OpenWindows(Of Report)().Single()
        report.dtDari.Value = New DateTime(2026, 3, 1, 8, 0, 0)
        report.dtHingga.Value = New DateTime(2026, 3, 1, 9, 0, 0)
        Return report
    End Function

    <Fact>
    Public Sub ReportFiltersByTipeBrandMachineAndDateRange()
        Dim brand As String = NewArea()
        ' Of six rows only the first should remain: the second has idmachine 0, the third another
        ' brand, the fourth machine 9102, the fifth falls exactly at dtHingga and the sixth one
        ' second before dtDari, so the range includes its start and excludes its end.
        History(brand, 9101, 4, "2026/03/01 08:00:00")
        History(brand, 9101, 0, "2026/03/01 08:10:00")
        History(brand & "X", 9101, 4, "2026/03/01 08:20:00")
        History(brand, 9102, 4, "2026/03/01 08:30:00")
        History(brand, 9101, 4, "2026/03/01 09:00:00")
        History(brand, 9101, 4, "2026/03/01 07:59:59")
        Dim report As Report = OpenReport()
        report.cbTipe.Text = "Packer In"
        report.txBrand.Text = brand
        ' The filter "1" keeps machine 9101 and drops 9102.
        report.txMachineNo.Text = "1"
        report.btRefresh.PerformClick()

        Assert.Equal({New DateTime(2026, 3, 1, 8, 0, 0)}, report.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells("RTC").Value))
        Assert.Equal("Packer In", report.DataGridView1.Rows(0).Cells("Tipe").Value)
    End Sub

    <Fact>
    Public Sub SummaryCountsPackerInAndPreRFIDPerMakerRun()
        ' Two typeid 4 rows and one typeid 8 row for the same machines give counts of 2 and 1, and
        ' a def_brandid that differs from brandid is expected to make the status "Brand Error".
        Sql("insert into brand (brandid,code) select 9001,'SUMP' insert into brand (brandid,code) select 9002,'SUMM' " &
            "insert into history (typeid,rtcsource,machineid,src_machineid,brandid,def_brandid,batchid,rtc) select 4,'2026/03/01 07:00:00',1,2,9001,9002,0,'2026/03/01 08:05:00' " &
            "insert into history (typeid,rtcsource,machineid,src_machineid,brandid,def_brandid,batchid,rtc) select 4,'2026/03/01 07:00:00',1,2,9001,9002,0,'2026/03/01 08:06:00' " &
            "insert into history (typeid,rtcsource,machineid,src_machineid,brandid,def_brandid,batchid,rtc) select 8,'2026/03/01 07:00:00',1,2,9001,9002,0,'2026/03/01 08:01:00'")
        Dim report As Report = OpenReport()
        report.cbTipe.Text = "Summary"
        report.btRefresh.PerformClick()

        Dim row As DataGridViewRow = report.DataGridView1.Rows(0)
        Assert.Equal(1, report.DataGridView1.Rows.Count)
        Assert.Equal({2, 1}, {row.Cells("PackerInQty").Value, row.Cells("PreRfidQty").Value})
        ' PackerIn is the later of the two typeid 4 rows.
        Assert.Equal(New DateTime(2026, 3, 1, 8, 6, 0), row.Cells("PackerIn").Value)
        Assert.Equal("Brand Error", row.Cells("Status").Value)
        Assert.Equal({"SUMP", "SUMM"}, {row.Cells("BrandPacker").Value, row.Cells("BrandMaker").Value})
    End Sub

    <Fact>
    Public Sub SaveCSVWritesTheShownColumnsOrSaysTheTableIsEmpty()
        Dim brand As String = NewArea()
        History(brand, 9201, 6, "2026/03/01 08:15:00")
        Dim report As Report = OpenReport()
        report.cbTipe.Text = "%"
        ' The brand with "none" appended matches nothing, so Save CSV reports an empty table, and
        ' no other modal window is answered.
        report.txBrand.Text = brand & "none"
        Answer(Sub() report.btSaveCSV.PerformClick(), Message("Tabel kosong"))

        report.txBrand.Text = brand
        report.btRefresh.PerformClick()
        Dim file As String = Path.GetTempFileName()
        ' save_csv is called directly to write the grid into a temporary file without a save
        ' dialog.
        report.save_csv(file, report.DataGridView1, FileMode.Create, 0)
        Dim lines() As String = IO.File.ReadAllLines(file)
        ' The first line is the header of the shown columns, followed by one line per grid row.
        Assert.StartsWith("Brand,DefBrand,Machine To,Machine From,RTC,", lines(0))
        Assert.StartsWith(brand & "," & brand & ",9201,", lines(1))
    End Sub

    <Fact>
    Public Sub AFailingStatementComesBackAsSqlException()
        Dim failed = Assert.Throws(Of SqlException)(Function() Sql("select * from NoSuchTable"))
        Assert.Contains("NoSuchTable", failed.Message)
        Assert.Equal(1, Sql("select 1 one").Rows(0)("one"))
    End Sub

    <Fact>
    Public Sub StartedWithNoArgumentItHandsItselfToTheLauncherAndCloses()
        Dim folder As String = ConfigFolder(NewArea())
        File.Copy(Path.Combine(Here, "RFIDServer2017.exe"), Path.Combine(folder, "RFIDServer2017.exe"))
        File.WriteAllText(Path.Combine(folder, "HMSRun.exe"), "#!/bin/sh" & vbLf & "echo ""$@"" > handed.txt" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(folder, "HMSRun.exe")).WaitForExit()
        Using program As Process = Process.Start(New ProcessStartInfo("mono", "RFIDServer2017.exe") With {.WorkingDirectory = folder, .UseShellExecute = False})
            ' Started with no argument, the program is expected to run HMSRun.exe from its own
            ' folder and exit within thirty seconds.
            Assert.True(program.WaitForExit(30000))
        End Using
        ' handed.txt existing shows that the launcher was run.
        Assert.True(File.Exists(Path.Combine(folder, "handed.txt")))
    End Sub
End Class
