' Form1's jobs against the SQL Server stand-in: start, refresh, the device buttons, List and Report.
<Collection("Stand-ins")>
Public Class MainWindowTests
    Inherits WindowTest

    Public Sub New()
        UseSqlServer()
    End Sub

    Shared Function NewArea() As String
        Return "A" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A device as Add LU leaves it: its machine row (MJ number) and its ipaddressnew row.</summary>
    Shared Sub Device(area As String, number As Integer, ip As String)
        Sql("insert into machine (machineid,description,machinepacker,area,versi) select coalesce(max(machineid),0)+1,@p0,@p1,@p2,3 from machine " &
            "insert into ipaddressnew (machine,ipaddress,iphmi) select @p0,@p3,''", "MJ" & number, "PJ" & number, area, ip)
    End Sub

    <Fact>
    Public Sub StartEncryptsThePasswordAndOpensTheAreasDevices()
        Dim area As String = NewArea()
        Device(area, 101, "127.0.0.1")
        Device(area, 102, "127.0.0.1")
        Device(NewArea(), 103, "127.0.0.1")
        Dim folder As String = ConfigFolder(area)
        Dim window As Form1 = MainWindow(folder)
        window.Show()

        Assert.Equal({"MJ101", "MJ102"}, GridValues(window.DataGridView1, "Machine"))
        Assert.Equal({"MJ101", "MJ102"}, OpenWindows(Of ModBusTCP)().Select(Function(w) w.machineMES).OrderBy(Function(m) m))
        Assert.Equal("RFID Server 2017 SKJ (Example Corp)", window.Text)
        Assert.Equal("Ver 1.0", window.lbVersi.Text)
        Dim config As New DataSet
        config.ReadXml(Path.Combine(folder, "Config.xml"))
        Dim stored As String = config.Tables(0).Rows(0)("Password")
        Assert.NotEqual(Secret, stored)
        Assert.Equal(Secret, window.Decrypt(stored, "<passphrase>", "<salt>"))
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAtLogin()
        Dim window As Form1 = MainWindow(ConfigFolder(NewArea(), password:="wrong"))
        Dim failure As Exception = Nothing
        Dim handler As Threading.ThreadExceptionEventHandler = Sub(sender, e) failure = e.Exception
        AddHandler Application.ThreadException, handler
        window.Show()
        RemoveHandler Application.ThreadException, handler
        Assert.Equal(18456, Assert.IsType(Of SqlException)(failure).Number)
    End Sub

    <Fact>
    Public Sub AMachineTableWithoutMachinePackerGetsTheColumnAndTheWindowCloses()
        Dim schema As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".sql")
        File.WriteAllLines(schema, File.ReadAllLines(Path.Combine(Here, "Schema.sql")).Where(Function(line) Not line.Contains("MachinePacker varchar")))
        StartSqlServer(1434, schema)
        Dim window As Form1 = MainWindow(ConfigFolder(NewArea(), server:="127.0.0.1,1434"))
        window.Show()

        Assert.True(window.IsDisposed)
        Dim machine As New DataTable
        Dim adapter As New SqlDataAdapter("select top 1 * from machine", "Server=127.0.0.1,1434;uid=" & User & ";pwd=" & Secret & ";database=RFID")
        adapter.Fill(machine)
        Assert.True(machine.Columns.Contains("MachinePacker"))
    End Sub
End Class
