' The ModBusTCP windows, opened by Form1 for the area's devices, against both stand-ins.
<Collection("Stand-ins")>
Public Class ModBusTcpTests
    Inherits WindowTest

    Dim main As Form1

    Public Sub New()
        UseSqlServer()
        UsePlc()
    End Sub

    ''' <summary>Starts Form1 for area and gives the ModBusTCP window of machine once it is connected.</summary>
    Function OpenDevice(area As String, machine As String) As ModBusTCP
        ' Assigns main so that RowColour can read its grid, and so OpenDevice has to run before
        ' RowColour. Single fails if no window, or more than one, has this machineMES.
        main = MainWindow(ConfigFolder(area))
        main.Show()
        Dim window As ModBusTCP = OpenWindows(Of ModBusTCP)().Single(Function(w) w.machineMES = machine)
        ' The window title holds "Connected (" only once the device has connected. Waiting for it
        ' here keeps later checks from racing the first connect.
        Assert.True(WaitFor(Function() window.Text.Contains("Connected (")))
        Return window
    End Function

    Function RowColour() As Color
        ' Row 0 is read because each test puts only one device in its area, so that device's row
        ' is the first grid row.
        Return main.DataGridView1.Rows(0).DefaultCellStyle.BackColor
    End Function

    ''' <summary>The PLC clock rows (yy, MM, dd, HH, mm, ss) set to now.</summary>
    Shared Function SetClockToNow() As String
        Dim clock As DateTime = Now
        ' The year goes in as two digits, so 2026 is written as 26. The returned text uses en-US
        ' so that month names match lbRTC whatever the machine's culture is.
        SetRows(0, clock.Year - 2000, clock.Month, clock.Day, clock.Hour, clock.Minute, clock.Second)
        Return clock.ToString("dd MMM yyyy HH:mm:ss", New Globalization.CultureInfo("en-US"))
    End Function

    <Fact>
    Public Sub ConnectsToThePlcAndReconnectsWhenItIsBack()
        Dim area As String = NewArea()
        Device(area, "MJ201", "127.0.0.1")
        Dim window As ModBusTCP = OpenDevice(area, "MJ201")
        Assert.Equal("MJ201 Connected ( 127.0.0.1 )", window.Text)

        StopPlc()
        Assert.True(WaitFor(Function() window.Text = "MJ201 Disconnected " AndAlso RowColour() = Color.Pink))
        UsePlc()
        Assert.True(WaitFor(Function() window.Text = "MJ201 Connected ( 127.0.0.1 )", 15))
    End Sub

    <Fact>
    Public Sub EachCycleReadsThenWritesTheFirstValueThatDiffers()
        Dim area As String = NewArea()
        Device(area, "MJ21", "127.0.0.1")
        Device(area, "MJ22", "127.0.0.1", versi:=2)
        Sql("update machine set machinepacker='PJ23' where description='MJ21'")
        ' PlcPrinted looks only at output after skip, so lines logged before this point cannot
        ' satisfy the waits below.
        Dim skip As Integer = PlcOutput.Count
        Dim window As ModBusTCP = OpenDevice(area, "MJ21")

        Assert.True(WaitFor(Function() PlcPrinted("04 read 0000 x64", skip) AndAlso PlcPrinted("10 write 0017: 4D00", skip)))
        ' The second read/write pair uses function 03 and a 4000 base instead of 04 and 0000.
        Assert.True(WaitFor(Function() PlcPrinted("03 read 4000 x64", skip) AndAlso PlcPrinted("10 write 4417: 004D", skip)))
        ' Tipe, packer no, machine no, then the packer brand: the stand-in has one plain bank, so the
        ' write at 1F lands in the rows that the window reads as the packer brand.
        For Each [step] In {({55, 77}, "10 write 001F: 1700"), ({80, 23}, "10 write 0016: 1500"), ({56, 21}, "10 write 0000: 0000 0000 0000 0000 0000")}
            SetRows([step].Item1(0), [step].Item1(1))
            ' skip is reset before each step so a write from the previous step cannot count. The
            ' step's expected line is passed as the failure message.
            skip = PlcOutput.Count
            Assert.True(WaitFor(Function() PlcPrinted([step].Item2, skip)), [step].Item2)
        Next
        ' A database value the step cannot take is shown in the Step box.
        Sql("update machine set batchid=null where description='MJ21'")
        Assert.True(WaitFor(Function() window.txStep.Text.Contains("DBNull")))
    End Sub

    <Fact>
    Public Sub ARisingReadyStoresTheTagRecordAsAHistoryRow()
        Dim area As String = NewArea()
        Device(area, "MJ31", "127.0.0.1")
        Sql("insert into brand (brandid,code) select 9301,'AB' update machine set brandid=9301,batchid=1234 where description='MJ31'")
        SetRows(55, 77, 31)
        SetRows(80, 31)
        SetRows(71, Asc("A"), Asc("B"))
        SetRows(106, 0, 0, 4, 210)
        Dim clock As String = SetClockToNow()
        Dim window As ModBusTCP = OpenDevice(area, "MJ31")
        Assert.True(WaitFor(Function() window.lbRTC.Text = clock AndAlso window.txBrandMakerPLC.Text = "AB" AndAlso window.txBatchMakerPLC.Text = "1234"))

        SetRows(10, Asc("7"), Asc("A"), Asc("F"), Asc("T"), Asc("A"))
        SetRows(18, 4)
        SetRows(20, 26, 3, 1, 8, 3, 0)
        SetRows(27, 4)
        SetRows(29, 26, 3, 1, 8, 4, 0)
        SetRows(52, 31)
        SetClockToNow()
        ' Ready at row 6 is raised last, after every record row is in place. Expecting exactly one
        ' row shows the record is stored once, not on every cycle while ready stays 1.
        SetRows(6, 1)
        Assert.True(WaitFor(Function() Sql("select * from historynew where brand='7AFTA' and machineno=31").Rows.Count = 1))

        Dim stored As DataRow = Sql("select * from historynew where brand='7AFTA' and machineno=31").Rows(0)
        Assert.Equal({4, 77, 4}, {stored("IDMachine"), stored("TipeMachine"), stored("SrcMachineNo")})
        Assert.Equal({New DateTime(2026, 3, 1, 8, 4, 0), New DateTime(2026, 3, 1, 8, 3, 0)}, {stored("RTC"), stored("SrcRTC")})

        ' While rows 58 and 60 differ, the handshake word at 10h is toggled once for the read, then
        ' again only after more than five cycles.
        Dim skip As Integer = PlcOutput.Count
        SetRows(60, 1)
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0010: 0100", skip)))
        skip = PlcOutput.Count
        ' WaitFor with a predicate that is never true acts as a three-second pause, during which
        ' no handshake write may appear.
        WaitFor(Function() False, 3)
        Assert.False(PlcPrinted("10 write 0010:", skip))
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0010: 0000", skip), 15))
    End Sub

    <Fact>
    Public Sub TheRowShowsTheDeviceStateAndTheRuntimesAreWritten()
        Dim area As String = NewArea()
        Device(area, "MJ41", "127.0.0.1", iphmi:="127.0.0.1")
        Device(NewArea(), "MJ43", "")
        Sql("update ipaddressnew set reseterror=1 where machine in ('MJ41','MJ43')")
        SetRows(115, 7)
        ' The clock rows start at year 2020 and the row is expected to be yellow. Once
        ' SetClockToNow writes the current time it must turn sky blue, with the runtime stamped
        ' within two seconds of now.
        SetRows(0, 20, 1, 1, 0, 0, 0)
        Dim skip As Integer = PlcOutput.Count
        OpenDevice(area, "MJ41")

        Assert.True(WaitFor(Function() RowColour() = Color.Yellow))
        SetClockToNow()
        Dim runtime = Function() Sql("select r.* from machineruntime r join machine m on r.machineid=m.machineid where m.description='MJ41'")
        Assert.True(WaitFor(Function() RowColour() = Color.SkyBlue AndAlso runtime().Rows.Count = 1 AndAlso Math.Abs((Now - CDate(runtime().Rows(0)("RunTime"))).TotalSeconds) < 2))
        Assert.True(WaitFor(Function() main.DataGridView1.Rows(0).Cells("IPHMI").Style.BackColor = Color.SkyBlue AndAlso Not IsDBNull(runtime().Rows(0)("HMI")), 8))
        ' The 7 seeded at row 115 must be stored as errorhmi.
        Assert.Equal(7, Sql("select errorhmi from ipaddressnew where machine='MJ41'").Rows(0)(0))
        Assert.True(PlcPrinted("10 write 001D: 0100", skip))
        ' A cleared error clears this device's reset flag alone.
        SetRows(115, 0)
        Assert.True(WaitFor(Function() Sql("select reseterror from ipaddressnew where machine='MJ41'").Rows(0)(0) = 0))
        Assert.Equal(1, Sql("select reseterror from ipaddressnew where machine='MJ43'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub TheRowTurnsOrangeWhenThePlcNeverAnswers()
        ' The listener accepts the TCP connection but never reads or answers. The device therefore
        ' stays unanswered, and the Finally block frees port 502 even when the assert fails.
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.2"), 502)
        silent.Start()
        Try
            Dim area As String = NewArea()
            Device(area, "MJ42", "127.0.0.2")
            OpenDevice(area, "MJ42")
            Assert.True(WaitFor(Function() RowColour() = Color.Orange, 20))
        Finally
            silent.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub GetDataSetMachineAndSetBatchSendTheirFrames()
        Dim area As String = NewArea()
        Device(area, "MJ51", "127.0.0.1")
        Dim window As ModBusTCP = OpenDevice(area, "MJ51")
        Dim skip As Integer = PlcOutput.Count

        ' Button4 toggles: the first click writes 0100 at 0010 and turns sky blue, and the second
        ' writes 0000.
        window.Button4.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0010: 0100", skip)))
        Assert.Equal(Color.SkyBlue, window.Button4.BackColor)
        window.Button4.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0010: 0000", skip)))
        window.Button5.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0016: 3300", skip) AndAlso PlcPrinted("10 write 0017: 4D00", skip)))
        window.Button2.PerformClick()
        Assert.True(WaitFor(Function() PlcPrinted("10 write 0019: 0000 D204", skip)))
    End Sub

    <Fact>
    Public Sub AMachineNameThatIsNotANumberClosesTheWindow()
        Dim area As String = NewArea()
        Device(area, "MJ5X", "127.0.0.1")
        MainWindow(ConfigFolder(area)).Show()
        ' Single without a predicate works because this area holds only one device. The part after
        ' "MJ", "5X", is not a number, so the window must show the error naming it and dispose
        ' itself.
        Dim window As ModBusTCP = OpenWindows(Of ModBusTCP)().Single()
        Answer(Sub() Assert.True(WaitFor(Function() window.IsDisposed)), Message("Machine Name Error 5X"))
    End Sub
End Class
