' Test helpers: start the stand-ins, give each test a folder with its own Config.xml (its own area),
' answer the modal windows that the program opens, and read the database the way the program does.
Imports System.Reflection

Public Module Harness
    Public Const User As String = "sa"
    Public Const Secret As String = "rfid2017"
    Public ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly Started As New List(Of Process)
    Dim sqlServerUp As Boolean

    ''' <summary>Starts one of the stand-ins under mono and waits until it listens on port; its output lines are collected in output.</summary>
    Public Function StartStub(exe As String, arguments As String, port As Integer, Optional output As List(Of String) = Nothing) As Process
        If Listening(port) Then Throw New InvalidOperationException("port " & port & " is taken: stop what listens there first")
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Here, exe) & """ " & arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Dim stub As Process = Process.Start(info)
        Dim reader As New Threading.Thread(Sub()
                                               Dim line As String = stub.StandardOutput.ReadLine()
                                               While line IsNot Nothing
                                                   If output IsNot Nothing Then SyncLock output : output.Add(line) : End SyncLock
                                                   line = stub.StandardOutput.ReadLine()
                                               End While
                                           End Sub)
        reader.IsBackground = True
        reader.Start()
        SyncLock Started
            Started.Add(stub)
        End SyncLock
        Dim until As DateTime = Now.AddSeconds(20)
        While Not Listening(port)
            If stub.HasExited OrElse Now > until Then Throw New InvalidOperationException(exe & " did not start")
            Threading.Thread.Sleep(100)
        End While
        Return stub
    End Function

    Function Listening(port As Integer) As Boolean
        Try
            Using client As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    ''' <summary>A SQL Server stand-in on port with a new database made from schema.</summary>
    Public Sub StartSqlServer(port As Integer, schema As String)
        Dim database As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".db")
        StartStub("SqlServerStub.exe", String.Format("""{0}"" ""{1}"" {2} {3} {4}", database, schema, User, Secret, port), port)
    End Sub

    ''' <summary>The run's SQL Server stand-in on 1433, started once.</summary>
    Public Sub UseSqlServer()
        If sqlServerUp Then Return
        StartSqlServer(1433, Path.Combine(Here, "Schema.sql"))
        sqlServerUp = True
    End Sub

    ''' <summary>What the PLC stand-in printed: one line for each request it was sent.</summary>
    Public ReadOnly PlcOutput As New List(Of String)
    Dim plc As Process

    ''' <summary>The run's PLC stand-in on 127.0.0.1:502, its registers cleared.</summary>
    Public Sub UsePlc()
        If plc Is Nothing OrElse plc.HasExited Then
            plc = StartStub("ModbusPlc.exe", "", 502, PlcOutput)
        End If
        SetRegisters(0, New Integer(63) {})
        SetRegisters(&H4000, New Integer(63) {})
    End Sub

    Public Sub StopPlc()
        plc.Kill()
        plc.WaitForExit()
    End Sub

    ''' <summary>Whether the PLC stand-in printed a line starting with line after the first skip lines.</summary>
    Public Function PlcPrinted(line As String, Optional skip As Integer = 0) As Boolean
        SyncLock PlcOutput
            Return PlcOutput.Skip(skip).Any(Function(printed) printed.StartsWith(line))
        End SyncLock
    End Function

    ''' <summary>Another Modbus client's request to the PLC stand-in, and its reply.</summary>
    Function Modbus(pdu As Byte(), replyLength As Integer) As Byte()
        Using client As New Net.Sockets.TcpClient("127.0.0.1", 502)
            Dim frame As Byte() = New Byte() {0, 1, 0, 0, 0, CByte(pdu.Length + 1), 1}.Concat(pdu).ToArray()
            client.GetStream().Write(frame, 0, frame.Length)
            Dim reply(replyLength - 1) As Byte
            Dim done As Integer = 0
            While done < replyLength
                done += client.GetStream().Read(reply, done, replyLength - done)
            End While
            Return reply
        End Using
    End Function

    ''' <summary>Writes registers from address (function 16).</summary>
    Public Sub SetRegisters(address As Integer, ParamArray values() As Integer)
        Dim pdu As New List(Of Byte) From {16, CByte(address \ 256), CByte(address Mod 256), 0, CByte(values.Length), CByte(values.Length * 2)}
        For Each value In values
            pdu.Add(CByte(value \ 256))
            pdu.Add(CByte(value Mod 256))
        Next
        Modbus(pdu.ToArray(), 12)
    End Sub

    ''' <summary>
    ''' Sets bytes of the table that a Versi 3 window reads (function 04 from 0): row 2r is the low
    ''' byte of register r and row 2r + 1 its high byte.
    ''' </summary>
    Public Sub SetRows(row As Integer, ParamArray values() As Integer)
        For Each value In values
            Dim reply As Byte() = Modbus(New Byte() {3, 0, CByte(row \ 2), 0, 1}, 11)
            Dim register As Integer = reply(9) * 256 + reply(10)
            register = If(row Mod 2 = 0, (register And &HFF00) Or value, (value << 8) Or (register And &HFF))
            SetRegisters(row \ 2, register)
            row += 1
        Next
    End Sub

    ''' <summary>A folder holding a Config.xml for area, its password plain, as a user first writes it.</summary>
    Public Function ConfigFolder(area As String, Optional server As String = "127.0.0.1", Optional password As String = Secret) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(folder)
        Dim config As New DataSet
        config.ReadXml(Path.Combine(Here, "Config.xml"))
        config.Tables(0).Rows(0)("SKMArea") = area
        config.Tables(0).Rows(0)("Servername") = server
        config.Tables(0).Rows(0)("Password") = password
        config.WriteXml(Path.Combine(folder, "Config.xml"))
        Return folder
    End Function

    ''' <summary>This thread's Form1 (the program's default instance), reading the Config.xml of folder.</summary>
    Public Function MainWindow(folder As String) As Form1
        Dim window As Form1 = Global.RFIDServer2017.My.MyProject.Forms.Form1
        window.strpath = folder
        Return window
    End Function

    Public Function NewArea() As String
        Return "A" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A device as Add LU leaves it: its machine row (packer PJ, batches 0) and its ipaddressnew row (IPHMI with a space after it).</summary>
    Public Sub Device(area As String, machine As String, ip As String, Optional versi As Integer = 3, Optional iphmi As String = "")
        Sql("insert into machine (machineid,batchid,batchpackerid,description,machinepacker,area,versi) select coalesce(max(machineid),0)+1,0,0,@p0,@p1,@p2,@p4 from machine " &
            "insert into ipaddressnew (machine,ipaddress,iphmi) select @p0,@p3,@p5", machine, machine.Replace("MJ", "PJ"), area, ip, versi, iphmi & " ")
    End Sub

    ''' <summary>A query on the run's database, values bound as @p0, @p1 ...</summary>
    Public Function Sql(query As String, ParamArray values() As Object) As DataTable
        Using connection As New SqlConnection("Server=127.0.0.1;uid=" & User & ";pwd=" & Secret & ";database=RFID")
            Dim adapter As New SqlDataAdapter(query, connection)
            For i As Integer = 0 To values.Length - 1
                adapter.SelectCommand.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim table As New DataTable
            adapter.Fill(table)
            Return table
        End Using
    End Function

    ''' <summary>
    ''' Runs action; each modal window that opens meanwhile gets the next answer, in order. Fails
    ''' when an answer is left over.
    ''' </summary>
    Public Sub Answer(action As Action, ParamArray answers() As Action(Of Form))
        Dim pending As New Queue(Of Action(Of Form))(answers)
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim failure As Exception = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If window.Modal AndAlso window.Visible AndAlso seen.Add(window) AndAlso pending.Count > 0 Then
                                           Try
                                               pending.Dequeue()(window)
                                           Catch ex As Exception
                                               If failure Is Nothing Then failure = ex
                                               window.Close()
                                           End Try
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw failure
        Assert.Empty(pending)
    End Sub

    ''' <summary>An answer for a message box: checks its text, then presses button.</summary>
    Public Function Message(text As String, Optional button As String = "OK") As Action(Of Form)
        Return Sub(box)
                   Dim shown As String = MessageText(box)
                   Press(box, button)
                   Assert.Equal(text, shown)
               End Sub
    End Function

    ''' <summary>The text of a message box that MsgBox opened (Mono keeps it in a private field).</summary>
    Public Function MessageText(box As Form) As String
        Return box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
    End Function

    ''' <summary>Clicks the button of window whose caption is text.</summary>
    Public Sub Press(window As Control, text As String)
        For Each child As Control In window.Controls
            If TypeOf child Is Button AndAlso child.Text.Replace("&", "") = text Then
                CType(child, Button).PerformClick()
                Return
            End If
        Next
        Throw New InvalidOperationException("no button " & text & " in " & window.Text)
    End Sub

    ''' <summary>Lets the windows' timers run until condition holds or seconds pass.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim until As DateTime = Now.AddSeconds(seconds)
        While Now < until
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Public Function OpenWindows(Of T As Form)() As List(Of T)
        Return Application.OpenForms.OfType(Of T)().ToList()
    End Function

    Public Function GridValues(grid As DataGridView, column As String) As List(Of String)
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(column).Value.ToString()).ToList()
    End Function
End Module

''' <summary>Closes every window a test left open, so that the next test starts from none.</summary>
Public MustInherit Class WindowTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Dispose()
        Next
    End Sub
End Class

''' <summary>The test classes that start stand-ins share them; they are ended when the run ends.</summary>
<CollectionDefinition("Stand-ins")>
Public Class StandIns
    Implements ICollectionFixture(Of StandIns), IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each stub In Started
            If Not stub.HasExited Then stub.Kill()
        Next
    End Sub
End Class
