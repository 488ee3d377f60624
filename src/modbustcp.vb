' Polls a PLC over Modbus TCP from a form and copies 128 response bytes into a table. It also
' keeps the PLC's machine number, type, brands, batch numbers and clock in line with values held
' in SQL Server. ConnectPLC opens the socket and starts Timer1, which drains the stream into
' dtView and then calls GetBuff; GetBuff logs a history record on each rising edge of the ready
' byte and refreshes the PLC-side fields. tmCekStatus cycles through a read request, at most one
' corrective write and a handshake toggle, and every write is built as hex text by SetWord,
' SetDWord or SetString and sent by WriteCommand. A lost link goes through StopPLC and Timer3 to
' reconnect, while Timer4, tmPing and Timer5 report link, HMI and error state to the database and
' the main grid.
Imports System.Net.Sockets
Public Class ModBusTCP
    Dim TCPStream As NetworkStream
    Dim TCPClient As TcpClient
    ''' <summary>
    ''' Send buffer reused by WriteCommand for every request, grown with ReDim Preserve as hex
    ''' tokens are parsed.
    ''' </summary>
    Dim pcbuf(0) As Byte
    Dim cntItem As Integer
    ''' <summary>
    ''' Set by GetBuff on a ready edge, or after six unanswered handshake visits; cleared once step
    ''' 3 of tmCekStatus toggles register 16.
    ''' </summary>
    Dim request As Boolean = False
    ''' <summary>
    ''' Ready byte (row 6) as seen on the previous GetBuff call, used to detect its 0-to-1 edge.
    ''' </summary>
    Dim oldready As Int16
    ''' <summary>
    ''' Counts step-3 visits where rows 58 and 60 differ but no request is pending.
    ''' </summary>
    Dim cntreq As Int16
    Dim PLCDate As Date
    ''' <summary>
    ''' True until GetBuff first finds data, so oldready is seeded from the current value and a
    ''' ready byte already at 1 is not taken as an edge.
    ''' </summary>
    Dim start As Boolean = True
    Dim batchPacker As Integer = 0
    Dim oldBatchPacker As Integer = 0
    Dim batchMaker As Integer = 0
    Dim oldBatchMaker As Integer = 0
    Dim machineNoPLC As Int16
    Dim machineNoPackerPLC As Int16
    Dim tipePLC As Int16
    Dim BrandMakerPLC As String = ""
    Dim BrandPackerPLC As String = ""
    Dim BrandMaker As String = ""
    Dim BrandPacker As String = ""
    Dim BatchMakerPLC As Integer
    Dim BatchPackerPLC As Integer
    ''' <summary>
    ''' Ticks on which row 6 is still empty, capped at 100; Timer4 colours the grid row orange at
    ''' that cap.
    ''' </summary>
    Dim timeoutcnt As Int16
    ''' <summary>
    ''' Selects read function 04 at address 0 instead of 03 at 0x4000, write addresses with high
    ''' byte 00 instead of 44, and low-byte-first order inside each register.
    ''' </summary>
    Public ver3mode As Boolean = True

    ''' <summary>
    ''' Decimal text of the bytes of the current matching response, separated by spaces; it is
    ''' filled here but not read.
    ''' </summary>
    Dim buff As String = ""
    ''' <summary>
    ''' Position of the next byte within the current burst; position 0 is the first byte of the MBAP
    ''' header.
    ''' </summary>
    Dim cntInput As Int16 = 0

    ''' <summary>
    ''' One row per response data byte, with Pos 0 to 127, Value as the number and Karakter as the
    ''' character. Rows hold DBNull until the first response, so ToString gives "", which the code
    ''' uses as its "no data yet" test.
    ''' </summary>
    Dim dtView As New DataTable
    Dim connect As Boolean = False


    Dim IP As String = "10.234.164.152"
    Public IPAddressNewID As Int32 = 0
    Public machineMES As String = ""
    Public machinepackerMES As String = ""

    Dim machine As String = ""
    Dim machinepacker As String = ""
    Dim IPHMI As String = ""
    Dim oldBrandMaker As String = ""
    Dim oldBrandPacker As String = ""
    ''' <summary>
    ''' Step of the three-tick tmCekStatus cycle: 1 read, 2 sync write, 3 handshake.
    ''' </summary>
    Dim commandID As Int16 = 1
    Dim runCnt As Int16 = 0
    ''' <summary>
    ''' Transaction ID for SetWord when ver3mode is off; it is never changed here.
    ''' </summary>
    Dim IDSend As Int32 = 1
    ''' <summary>
    ''' Transaction ID for read requests. SendRead increments it before use, so requests cycle 111
    ''' to 115 and then 110, and Timer1 stores only responses whose ID byte falls in 110 to 115.
    ''' </summary>
    Dim IDRead As Int16 = 110
    ''' <summary>
    ''' Left-pads with "0" up to cnt characters and returns longer input unchanged, e.g. "7" with
    ''' cnt 2 gives "07".
    ''' </summary>
    Function AddZero(ByVal input As String, ByVal cnt As Int16) As String
        While input.Length < cnt
            input = "0" + input
        End While
        Return input
    End Function
    Dim cnt As Int32 = 0
    ''' <summary>
    ''' Interprets dtView after each Timer1 drain, even when no new bytes arrived. It logs a history
    ''' row on a ready edge, then rebuilds the PLC brand and batch fields that tmCekStatus compares
    ''' against.
    ''' </summary>
    Sub GetBuff()

        ' An empty row 6 means no response has been stored yet.
        If dtView.Rows(6)("Value").ToString = "" Then
            timeoutcnt += 1
            If timeoutcnt >= 100 Then
                timeoutcnt = 100
            End If
        Else
            timeoutcnt = 0
            Try
                ' Conversion fails while the row holds DBNull; exiting leaves oldready and start
                ' untouched.
                machineNoPLC = dtView.Rows(56)("Value")
            Catch ex As Exception
                Exit Sub
            End Try
            Dim tipeMachine As Int16 = dtView.Rows(55)("Value")
            If start Then
                oldready = dtView.Rows(6)("Value")
            End If
            'GetRFID 

            'IF READY TOGGLE from 0 to 1 then get RFID value
            If dtView.Rows(6)("Value") = 1 And dtView.Rows(6)("Value") <> oldready Then
                ' Fires once per 0-to-1 transition, because oldready is updated at the end of
                ' every call that reaches data.
                request = True
                Dim brand As String = ""
                Dim srcMachineNo As Integer = 0
                Dim srcTipeMachine As Integer = 0
                Dim idMachine As Int16 = 0
                Dim srcIdMachine As Int16 = 0
                Dim srcBrand As String = ""
                Dim srcRTC As String = "20"
                Dim RTC As String = "20"
                Dim tagCount As Int16 = 0
                Dim machineNo As Int16 = 0
                Dim batchID As Int32 = 0
                Dim srcBatchID As Int32 = 0
                ' Offset v maps to row v+9, so the record spans rows 10 to 52. Offsets 32 to 34
                ' (rows 41 to 43) and 44 to 80 match no case and are skipped.
                For v As Int32 = 1 To 80
                    Select Case v
                        Case 1 To 8

                            ' Zero bytes are dropped rather than ending the text, so padding
                            ' anywhere in the eight bytes disappears.
                            If dtView.Rows(v + 9)("Value") > 0 Then
                                brand = brand & Chr(dtView.Rows(v + 9)("Value"))
                            End If

                        Case 9
                            srcMachineNo = dtView.Rows(v + 9)("Value")
                        Case 10
                            srcTipeMachine = dtView.Rows(v + 9)("Value")
                        ' Built from rows 20 to 25 as "20" plus yy/MM/dd hh:mm:ss, each part
                        ' padded to two digits; it is stored as text and not parsed.
                        Case 11 To 13
                            srcRTC = srcRTC + AddZero(dtView.Rows(v + 9)("Value").ToString, 2)
                            If v < 13 Then
                                srcRTC = srcRTC + "/"
                            Else
                                srcRTC = srcRTC + " "
                            End If
                        Case 14 To 16
                            srcRTC = srcRTC + AddZero(dtView.Rows(v + 9)("Value").ToString, 2)
                            If v < 16 Then
                                srcRTC = srcRTC + ":"
                            End If
                        Case 17
                            srcIdMachine = dtView.Rows(v + 9)("Value")
                        Case 18
                            idMachine = dtView.Rows(v + 9)("Value")
                        Case 19
                            tagCount = dtView.Rows(v + 9)("Value")
                        Case 20 To 22
                            RTC = RTC + AddZero(dtView.Rows(v + 9)("Value").ToString, 2)
                            If v < 22 Then
                                RTC = RTC + "/"
                            Else
                                RTC = RTC + " "
                            End If
                        Case 23 To 25
                            RTC = RTC + AddZero(dtView.Rows(v + 9)("Value").ToString, 2)
                            If v < 25 Then
                                RTC = RTC + ":"
                            End If
                        Case 26 To 31
                            If dtView.Rows(v + 9)("Value") > 0 Then
                                srcBrand = srcBrand & Chr(dtView.Rows(v + 9)("Value"))
                            End If
                        Case 35 To 38
                            ' Big-endian accumulation of four bytes: rows holding 0, 0, 4, 210
                            ' give ((0*256+0)*256+4)*256+210 = 1234.
                            srcBatchID = srcBatchID * 256 + dtView.Rows(v + 9)("Value")
                        Case 39 To 42
                            batchID = batchID * 256 + dtView.Rows(v + 9)("Value")
                        Case 43
                            machineNo = dtView.Rows(v + 9)("Value")
                    End Select
                Next
                ' Values are bound by position in the select list, not by name; each variable is
                ' named after its column (cnt takes tagCount). Only integers are concatenated, and
                ' text goes through parameters.
                Dim da As New SqlClient.SqlDataAdapter("insert into historynew (brand,defbrand,batchid,srcbatchid,machineno,srcmachineno,idmachine,srcidmachine,tipemachine,srctipemachine,rtc,srcrtc,cnt) select @brand,@defbrand," & batchID.ToString & "," & srcBatchID.ToString & "," & machineNo.ToString & "," & srcMachineNo.ToString & "," & idMachine.ToString & "," & srcIdMachine.ToString & "," & tipeMachine.ToString & "," & srcTipeMachine.ToString & ",@rtc,@srcrtc," & tagCount.ToString, Form1.sql_conn)
                da.SelectCommand.Parameters.AddWithValue("@brand", brand)
                da.SelectCommand.Parameters.AddWithValue("@defbrand", srcBrand)
                da.SelectCommand.Parameters.AddWithValue("@rtc", RTC)
                da.SelectCommand.Parameters.AddWithValue("@srcrtc", srcRTC)
                Debug.WriteLine(da.SelectCommand.CommandText)
                ' Only records with idMachine 4 update the read-back boxes: srcBatchID goes to the
                ' maker box and batchID to the packer box.
                If idMachine = 4 Then
                    txBatchReadM.Text = srcBatchID
                    txBatchReadP.Text = batchID
                End If
                ' Insert errors are swallowed so polling continues; the edge is not retried, since
                ' oldready still advances below.
                Try
                    da.Fill(New DataSet)
                Catch ex As Exception
                End Try
            End If
            ' Reset before the loop so each call reflects only the latest stored response.
            BrandMakerPLC = ""
            BrandPackerPLC = ""
            BatchMakerPLC = 0
            BatchPackerPLC = 0
            For V As Int32 = 1 To 125
                Select Case V
                    Case 61 To 68 ' Brand

                        If dtView.Rows(V)("Value") > 0 Then
                            BrandPackerPLC = BrandPackerPLC & Chr(dtView.Rows(V)("Value"))
                        End If

                    Case 71 To 78 ' Brand

                        If dtView.Rows(V)("Value") > 0 Then
                            BrandMakerPLC = BrandMakerPLC & Chr(dtView.Rows(V)("Value"))
                        End If
                    ' Batch numbers use the same big-endian accumulation, over rows 106 to 109 and
                    ' 110 to 113.
                    Case 106 To 109
                        BatchMakerPLC = BatchMakerPLC * 256 + dtView.Rows(V)("Value")
                    Case 110 To 113
                        BatchPackerPLC = BatchPackerPLC * 256 + dtView.Rows(V)("Value")
                End Select
            Next
            txBatchMakerPLC.Text = BatchMakerPLC
            txBatchPackerPLC.Text = BatchPackerPLC
            txBrandMakerPLC.Text = BrandMakerPLC

            txBrandPackerPLC.Text = BrandPackerPLC
            ' Recording the ready byte after processing is what limits the history insert to one
            ' per edge.
            oldready = dtView.Rows(6)("Value")
            start = False
        End If


    End Sub


    ''' <summary>
    ''' Drains every byte currently available and stores the data part of read responses into
    ''' dtView. The timer is re-enabled only after GetBuff returns.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped during the tick so that no other tick starts reading the stream
        ' before this one ends.
        Timer1.Enabled = False
        Dim reset As Boolean = False
        Dim hitrx As Boolean = False


        ' Each tick's burst is treated as one frame: positions count from the first byte drained
        ' and go back to zero afterwards, but only if something was read.
        Do While TCPStream.DataAvailable
            reset = True
            Dim rxByte As Byte = TCPStream.ReadByte
            If hitrx = True Then
                buff = buff & rxByte.ToString & " "
            End If

            ' Byte 1 is the low byte of the transaction ID. Only the IDs SendRead uses (110 to
            ' 115) mark a read response, so echoes of writes (ID 9 or 1) are not stored, and the
            ' flag holds for the rest of the burst.
            If cntInput = 1 Then
                buff = ""
                If rxByte >= 110 And rxByte <= 115 Then hitrx = True
            End If


            ' The first nine bytes are the 7-byte MBAP header, the function code and the byte
            ' count, so data byte n sits at position 9+n. The guard keeps the row index inside the
            ' 128 rows.
            If cntInput >= 9 AndAlso cntInput - 9 < dtview.rows.count Then
                If hitrx Then
                    If ver3mode Then
                        ' Swaps each byte pair: position 9 (high byte of register 0) goes to row 1
                        ' and position 10 to row 0, so row 2k holds the low byte and row 2k+1 the
                        ' high byte of register k.
                        If cntInput Mod 2 = 1 Then

                            dtView.Rows(cntInput - 9 + 1)("Value") = rxByte
                            dtView.Rows(cntInput - 9 + 1)("Karakter") = Chr(rxByte)

                        Else
                            dtView.Rows(cntInput - 9 - 1)("Value") = rxByte
                            dtView.Rows(cntInput - 9 - 1)("Karakter") = Chr(rxByte)

                        End If
                    Else
                        dtView.Rows(cntInput - 9)("Value") = rxByte
                        dtView.Rows(cntInput - 9)("Karakter") = Chr(rxByte)

                    End If

                End If
            End If
            cntInput += 1
        Loop
        If reset Then
            cntInput = 0
        End If
        ' Runs on every tick, so GetBuff re-reads the last stored values when nothing new arrived.
        GetBuff()
        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Halts polling and status timers and closes the socket and stream, ignoring close errors. The
    ''' "Disconnected" title is what Timer4 looks for, and Timer3 is armed to attempt a reconnect.
    ''' </summary>
    Sub StopPLC()
        Timer1.Enabled = False
        tmCekStatus.Enabled = False
        Try
            TCPClient.Close()
        Catch ex As Exception
        End Try
        Try
            TCPStream.Close()
        Catch ex As Exception
        End Try
        Text = machineMES & " Disconnected "
        Timer3.Enabled = True


    End Sub
    Sub ConnectPLC()
        Try
            ' A 500 ms ping fails fast on an unreachable host instead of waiting on the TCP
            ' connect. Every failure goes through StopPLC, which re-arms Timer3, so ConnectPLC and
            ' Timer3 retry until a connect succeeds.
            If Not My.Computer.Network.Ping(IP, 500) Then
                StopPLC()
                Exit Sub
            End If

        Catch ex As Exception
            StopPLC()
            Exit Sub
        End Try
        Try

            Dim PortNo As Int16 = 502

            ' Port 502 is the standard Modbus TCP port.
            TCPClient = New TcpClient(IP, PortNo)

            ' Only a send timeout is set; reads never block because Timer1 reads only while
            ' DataAvailable is true.
            TCPClient.SendTimeout = 2000

            TCPStream = TCPClient.GetStream
            connect = True
            Text = machineMES & " Connected ( " & IP & " )"
            Timer1.Enabled = True
            tmCekStatus.Enabled = True
        Catch ex As Exception
            StopPLC()
        End Try


    End Sub

    Private Sub ModBusTCP_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If ver3mode Then
            Label10.Text = "Versi 3"
        Else
            Label10.Text = "Versi 2"
        End If
        ' Strips the listed prefixes to leave the bare machine number; tmCekStatus closes the form
        ' if txMachine is not an integer.
        machine = machineMES.Replace("KRW_M", "").Replace("KFM", "").Replace("IFM", "").Replace("PI", "").Replace("PJ", "").Replace("MJ", "")
        machinepacker = machinepackerMES.Replace("KRW_M", "").Replace("KFM", "").Replace("IFM", "").Replace("PI", "").Replace("PJ", "").Replace("MJ", "")
        Dim adapter As New SqlClient.SqlDataAdapter("select * from ipaddressnew where IPAddressNewID='" & IPAddressNewID.ToString & "'", Form1.sql_conn)
        Dim table As New DataTable
        adapter.Fill(table)
        ' Appending a space and cutting at the first space keeps only the text before any space in
        ' the stored address; an empty result closes the form.
        IP = table.Rows(0)("IPAddress") + " "
        IP = IP.Substring(0, IP.IndexOf(" ")).Replace(" ", "")
        If IP = "" Then
            Me.Close()
            Exit Sub
        End If
        If table.Columns.Contains("IPHMI") Then IPHMI = table.Rows(0)("IPHMI").ToString.Trim
        dtView.Columns.Add("Pos")
        dtView.Columns.Add("Value")
        dtView.Columns.Add("Karakter")

        ' 128 rows match the 64 registers (128 bytes) that SendRead asks for.
        Dim v As Int16 = 1

        Do While v <= 128

            Dim dtRow As DataRow = dtView.NewRow()
            dtRow("Pos") = v - 1
            dtView.Rows.Add(dtRow)
            v += 1
        Loop
        DataGridView1.DataSource = dtView
        txMachine.Text = machine
        ' The connection is attempted before the HMI ping and error-sync timers start.
        ConnectPLC()
        tmPing.Enabled = True
        Timer5.Enabled = True
    End Sub
    ''' <summary>
    ''' Refreshes target values from the database and runs one step of the read, sync and handshake
    ''' cycle per tick.
    ''' </summary>
    Private Sub tmCekStatus_Tick(sender As System.Object, e As System.EventArgs) Handles tmCekStatus.Tick

        Try
            ' Int raises on non-numeric text, which closes the form.
            Int(txMachine.Text)
        Catch ex As Exception
            tmCekStatus.Enabled = False
            MsgBox("Machine Name Error " & txMachine.Text)
            Me.Close()
            Exit Sub
        End Try

        Try

            Dim adapter As New SqlClient.SqlDataAdapter("select * from _Machine_ViewAll where machine=@machine", Form1.sql_conn)
            adapter.SelectCommand.Parameters.AddWithValue("@machine", machineMES)
            Dim table As New DataTable
            adapter.Fill(table)
            If table.Rows.Count = 0 Then
                Me.Close()


                Exit Sub
            End If


            Dim MachineID As Integer = table.Rows(0)("MachineID")

            ' Makes sure a machineruntime row exists, because Timer4 and tmPing only update
            ' existing rows.
            adapter = New SqlClient.SqlDataAdapter("select * from machineruntime where machineid=" & MachineID.ToString, Form1.sql_conn)
            Dim ds As New DataSet
            adapter.Fill(ds)
            If ds.Tables(0).Rows.Count = 0 Then
                adapter = New SqlClient.SqlDataAdapter("insert into machineruntime (machineid,runtime) select " & MachineID.ToString & ",getdate()", Form1.sql_conn)

                adapter.Fill(New DataSet)
            End If

            ' Removes "FA", "FG" and dots from the database brand codes so they can be compared
            ' with the brand bytes read from the PLC.
            BrandPacker = table.Rows(0)("BrandPacker").ToString.Replace("FA", "").Replace("FG", "").Replace(".", "")
            BrandMaker = table.Rows(0)("Brand").ToString.Replace("FA", "").Replace("FG", "").Replace(".", "")

            batchMaker = table.Rows(0)("BatchID")
            txBatchMaker.Text = batchMaker

            batchPacker = table.Rows(0)("BatchPackerID")
            txBatchPacker.Text = batchPacker

            ' The PLC clock comes from rows 0 to 5. If CDate fails, PLCDate keeps its previous
            ' value, which the clock check below and Timer4 then use.
            Dim RTC As String = "20"
            For V As Int32 = 1 To 6
                Select Case V
                    Case 1 To 3
                        RTC = RTC + AddZero(dtView.Rows(V - 1)("Value").ToString, 2)
                        If V < 3 Then
                            RTC = RTC + "/"
                        Else
                            RTC = RTC + " "
                        End If
                    Case 4 To 6
                        RTC = RTC + AddZero(dtView.Rows(V - 1)("Value").ToString, 2)
                        If V < 6 Then
                            RTC = RTC + ":"
                        End If
                End Select
            Next
            txStep.Text = RTC
            Try
                PLCDate = CDate(RTC)
                lbRTC.Text = PLCDate.ToString("dd MMM yyyy HH:mm:ss")
            Catch

            End Try

            ' One step per tick, so a full cycle takes three ticks. Step 2 sends at most one write
            ' because of the ElseIf chain, in this order: type, packer number (ver3 only), machine
            ' number, maker brand, packer brand, maker batch, packer batch, clock. Any later
            ' mismatch waits for a following cycle, after the next read has refreshed the rows.
            Select Case commandID
                Case 1
                    SendRead()
                    commandID += 1
                Case 2
                    'reset data clock PLC
                    If dtView.Rows(56)("Value").ToString <> "" Then
                        ' An empty packer number becomes "0" so that Int below succeeds.
                        If machinepacker = "" Then machinepacker = 0
                        machineNoPackerPLC = 0
                        Try
                            machineNoPackerPLC = dtView.Rows(80)("Value")


                        Catch ex As Exception
                        End Try
                        machineNoPLC = dtView.Rows(56)("Value")
                        tipePLC = dtView.Rows(55)("Value")
                        ' The machine type is compared as the character code of the first
                        ' character of txTipe.
                        If tipePLC <> Asc(txTipe.Text) Then
                            If ver3mode Then
                                SetWord(Asc(txTipe.Text), "00 " & Hex(23))
                            Else
                                SetWord(Asc(txTipe.Text), "44 " & Hex(23))
                            End If

                        ElseIf machineNoPackerPLC <> Int(machinepacker) And ver3mode Then
                            SetWord(Int(machinepacker), "00 " & Hex(31))
                        ElseIf machineNoPLC <> Int(txMachine.Text) Then
                            If ver3mode Then
                                SetWord(Int(txMachine.Text), "00 " & Hex(22))
                            Else
                                SetWord(Int(txMachine.Text), "44 " & Hex(22))
                            End If

                        ElseIf BrandMaker <> BrandMakerPLC Then
                            If ver3mode Then
                                SetString(BrandMaker, 10, "00 " & Hex(17))
                            Else
                                SetString(BrandMaker, 10, "44 " & Hex(17))
                            End If

                            oldBrandMaker = BrandMaker
                        ElseIf BrandPacker <> BrandPackerPLC Then
                            If ver3mode Then
                                SetString(BrandPacker, 10, "00 " & Hex(0))
                            Else
                                SetString(BrandPacker, 10, "44 " & Hex(0))

                            End If
                            oldBrandPacker = BrandPacker
                        ElseIf batchMaker <> BatchMakerPLC Then
                            If ver3mode Then
                                SetDWord(batchMaker, "00 " & Hex(25))
                            Else
                                SetDWord(batchMaker, "44 " & Hex(25))
                            End If
                            oldBatchMaker = batchMaker
                        ElseIf batchPacker <> BatchPackerPLC Then
                            If ver3mode Then
                                SetDWord(batchPacker, "00 " & Hex(27))
                            Else
                                SetDWord(batchPacker, "44 " & Hex(27))

                            End If
                            oldBatchPacker = batchPacker
                        ElseIf Math.Abs(DateDiff(DateInterval.Second, PLCDate, Now)) > 10 Then 'NOW - PLC TIME > 10 SECOND 
                            If ver3mode Then
                                SetString(Now.ToString("dd MMM yyyy HH:mm:ss"), 22, "00 " & Hex(5))
                            Else
                                SetString(Now.ToString("dd MMM yyyy HH:mm:ss"), 22, "44 " & Hex(5))
                            End If

                        Else
                            SendRead()

                        End If

                    End If
                    commandID += 1
                Case 3
                    ' Handshake: when rows 58 and 60 differ and a ready edge was seen, register 16
                    ' is toggled between 1 and 0. The Button4 colour is the only record of which
                    ' value was last sent.
                    If dtView.Rows(58)("Value").ToString <> "" Then
                        If dtView.Rows(58)("Value") <> dtView.Rows(60)("Value") Then
                            If request Then
                                If Button4.BackColor <> Color.SkyBlue Then
                                    If ver3mode Then
                                        SetWord(1, "00 " & Hex(16))
                                    Else
                                        SetWord(1, "44 " & Hex(16))
                                    End If
                                    Button4.BackColor = Color.SkyBlue

                                Else
                                    If ver3mode Then
                                        SetWord(0, "00 " & Hex(16))
                                    Else
                                        SetWord(0, "44 " & Hex(16))
                                    End If

                                    Button4.BackColor = Color.White
                                End If

                                cntreq = 0
                                request = False
                            Else
                                cntreq += 1

                            End If
                        End If

                        ' After six visits with a mismatch and no request, a request is forced so
                        ' the toggle is sent again.
                        If cntreq > 5 Then
                            request = True
                        End If

                    End If
                    commandID = 1
            End Select

        Catch ex As Exception
            ' Any error is shown in txStep and the cycle continues on the next tick.
            txStep.Text = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' Manual version of the handshake toggle; it shares the Button4 colour state with step 3 of
    ''' tmCekStatus.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click

        If Button4.BackColor <> Color.SkyBlue Then

            If ver3mode Then
                SetWord(1, "00 " & Hex(16))
            Else
                SetWord(1, "44 " & Hex(16))
            End If
            Button4.BackColor = Color.SkyBlue
        Else
            If ver3mode Then
                SetWord(0, "00 " & Hex(16))
            Else
                SetWord(0, "44 " & Hex(16))
            End If

            Button4.BackColor = Color.White
        End If

    End Sub

    ''' <summary>
    ''' Writes the machine number and the type at once, without comparing them to the PLC values.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If ver3mode Then

            SetWord(Int(txMachine.Text), "00 " & Hex(22))
            SetWord(Asc(txTipe.Text), "00 " & Hex(23))
        Else
            SetWord(Int(txMachine.Text), "44 " & Hex(22))
            SetWord(Asc(txTipe.Text), "44 " & Hex(23))

        End If

    End Sub

    ''' <summary>
    ''' Writes a fixed 1234 to the maker batch address; in ver3mode the data bytes sent are 0 0 D2
    ''' 4.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If ver3mode Then
            SetDWord(1234, "00 " & Hex(25))
        Else
            SetDWord(1234, "44 " & Hex(25))
        End If
    End Sub

    Private Sub ModBusTCP_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If TCPClient IsNot Nothing Then TCPClient.Close()
    End Sub

    ''' <summary>
    ''' One-shot: the timer disables itself, and StopPLC re-arms it if this attempt fails.
    ''' </summary>
    Private Sub Timer3_Tick(sender As System.Object, e As System.EventArgs) Handles Timer3.Tick
        Timer3.Enabled = False
        ConnectPLC()
    End Sub

    ''' <summary>
    ''' Colours this PLC's row in the main grid, checked in this order: disconnected pink, 100 empty
    ''' ticks orange, clock drift yellow, otherwise it records the runtime and shows sky blue. Only
    ''' the first row with a matching ID is touched.
    ''' </summary>
    Private Sub Timer4_Tick(sender As System.Object, e As System.EventArgs) Handles Timer4.Tick
        Dim cnt As Int16
        For cnt = 1 To Form1.DataGridView1.RowCount
            If CDbl(Form1.DataGridView1("IPAddressNewID", cnt - 1).Value.ToString) = IPAddressNewID Then
                If Me.Text.ToLower.Contains("disconnected") Then
                    Form1.DataGridView1.Rows(cnt - 1).DefaultCellStyle.BackColor = Color.Pink
                ElseIf timeoutcnt >= 100 Then
                    Form1.DataGridView1.Rows(cnt - 1).DefaultCellStyle.BackColor = Color.Orange
                ElseIf Math.Abs(DateDiff(DateInterval.Second, PLCDate, Now)) > 10 Then 'NOW - PLC TIME > 10 SECOND 
                    Form1.DataGridView1.Rows(cnt - 1).DefaultCellStyle.BackColor = Color.Yellow
                Else
                    Dim adapter As New SqlClient.SqlDataAdapter("update machineruntime set runtime=getdate() where machineid=@machineid", Form1.sql_conn)
                    adapter.SelectCommand.Parameters.AddWithValue("@machineid", Form1.DataGridView1("MachineID", cnt - 1).Value.ToString)
                    Try

                        adapter.Fill(New DataSet)
                    Catch ex As Exception

                    End Try


                    Form1.DataGridView1.Rows(cnt - 1).DefaultCellStyle.BackColor = Color.SkyBlue

                End If
                Form1.DataGridView1.InvalidateRow(cnt - 1)
                Exit For
            End If

        Next

    End Sub
    ''' <summary>
    ''' Read request for 0x40 registers: transaction ID, protocol 0, length 6, unit 1, then function
    ''' 04 from address 0 in ver3mode, otherwise 03 from 0x4000.
    ''' </summary>
    Sub SendRead()
        IDRead += 1
        If IDRead > 115 Then IDRead = 110

        Dim command As String = "00  " & Hex(IDRead) & "  00  00  00  06  01  03  40  00  00  40"
        If ver3mode Then
            command = "00  " & Hex(IDRead) & "  00  00  00  06  01  04  00  00  00  40"
        End If
        WriteCommand(command)
    End Sub

    ''' <summary>
    ''' Turns space-separated hex text into bytes, e.g. "00  09  01" becomes 0, 9, 1. Double spaces
    ''' are collapsed first so each separator splits once, and the token left after the loop is
    ''' added too. A write failure drops the connection through StopPLC.
    ''' </summary>
    Sub WriteCommand(ByVal command As String)
        Dim v As Int16
        Dim cmd As String = ""
        command = command.Replace("  ", " ")
        Dim idx As Short = 0
        For v = 1 To command.Length
            If command.Substring(v - 1, 1) = " " Then
                ReDim Preserve pcbuf(idx)
                pcbuf(idx) = System.Convert.ToInt16(cmd, 16)
                idx += 1
                cmd = ""
            Else
                cmd = cmd + command.Substring(v - 1, 1)
            End If


        Next

        If cmd <> "" Then
            ReDim Preserve pcbuf(idx)
            pcbuf(idx) = System.Convert.ToInt16(cmd, 16)
            idx += 1
        End If

        If idx > 0 Then


            Try
                TCPStream.Write(pcbuf, 0, pcbuf.Length)
            Catch ex As Exception
                StopPLC()
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Function 16 write of text as len bytes, with len rounded up to even, padded with Chr(0) and
    ''' cut off at len. Length field = len + 7 (unit, function, address, quantity, byte count),
    ''' quantity = len/2 registers. E.g. "AB" with len 10 gives quantity 5, byte count A, length 11,
    ''' and in ver3mode each pair is swapped, sending 42 41 then zeros.
    ''' </summary>
    Sub SetString(ByVal input As String, ByVal len As Int16, ByVal alamat As String)
        If len Mod 2 > 0 Then len += 1
        Do While input.Length < len
            input += Chr(0)
        Loop
        Dim dataHex As String = ""
        Dim v As Int16
        If ver3mode Then
            For v = 1 To len
                If v Mod 2 = 0 Then
                    dataHex = dataHex & " "
                    dataHex = dataHex & Hex(Asc(input.Substring(v - 1, 1)))
                    dataHex = dataHex & " "
                    dataHex = dataHex & Hex(Asc(input.Substring(v - 2, 1)))
                End If
            Next
        Else
            For v = 1 To len
                dataHex = dataHex & " "
                dataHex = dataHex & Hex(Asc(input.Substring(v - 1, 1)))
            Next
        End If


        Dim command As String = "00  09  00  00  00  " & Hex(len + 7) & "  01  10  " + alamat + "  00  " + Hex(len / 2) + " " + Hex(len) + dataHex
        WriteCommand(command)
    End Sub
    ''' <summary>
    ''' Single-register write: length 9, quantity 1, byte count 2. A value of 258 is sent as 1 2, or
    ''' as 2 1 in ver3mode, which matches the swapped layout Timer1 stores; ver3mode also uses
    ''' transaction ID 9.
    ''' </summary>
    Sub SetWord(ByVal input As Int32, ByVal alamat As String)


        Dim command As String = "00  " & Hex(IDSend) & "  00  00  00  09  01  10  " + alamat + "  00  1 2 " + Hex(input \ 256) + " " + Hex(input Mod 256)
        If ver3mode Then
            command = "00  09  00  00  00  09  01  10  " + alamat + "  00  1 2 " + Hex(input Mod 256) + " " + Hex(input \ 256)
        End If
        WriteCommand(command)
    End Sub
    ''' <summary>
    ''' Two-register write: length 0B, quantity 2, byte count 4. Without ver3mode the bytes are
    ''' big-endian; with it, the high word goes first and each word is low byte first. So 1234
    ''' (0x04D2) is sent as 0 0 4 D2 or as 0 0 D2 4.
    ''' </summary>
    Sub SetDWord(ByVal input As Int64, ByVal alamat As String)
        Dim dataHex As String = ""

        If ver3mode Then
            dataHex = Hex(input Mod 256)
            input = input \ 256
            dataHex = dataHex & " " & Hex(input Mod 256)
            input = input \ 256
            Dim highWordHex As String = ""
            highWordHex = Hex(input Mod 256)
            input = input \ 256
            highWordHex = highWordHex & " " & Hex(input Mod 256)
            dataHex = highWordHex & " " & dataHex
        Else
            dataHex = Hex(input Mod 256)
            input = input \ 256
            dataHex = Hex(input Mod 256) & " " & dataHex
            input = input \ 256
            dataHex = Hex(input Mod 256) & " " & dataHex
            input = input \ 256
            dataHex = Hex(input Mod 256) & " " & dataHex
        End If
        Dim command As String = "00  09  00  00  00  B  01  10  " + alamat + "  00  2 4 " + dataHex
        WriteCommand(command)
    End Sub

    ''' <summary>
    ''' When an HMI address is configured, pings it and colours this machine's HMI cell. On success
    ''' it also records the time in machineruntime.hmi; ping and database errors are ignored.
    ''' </summary>
    Private Sub tmPing_Tick(sender As System.Object, e As System.EventArgs) Handles tmPing.Tick
        If IPHMI <> "" Then


            Dim cnt As Int16
            For cnt = 1 To Form1.DataGridView1.RowCount
                If Form1.DataGridView1("Machine", cnt - 1).Value.ToString = machineMES Then
                    Try
                        If Not My.Computer.Network.Ping(IPHMI, 500) Then
                            Form1.DataGridView1("IPHMI", cnt - 1).Style.BackColor = Color.Yellow
                        Else
                            Form1.DataGridView1("IPHMI", cnt - 1).Style.BackColor = Color.SkyBlue
                            Dim adapter As New SqlClient.SqlDataAdapter("update machineruntime set hmi=getdate() where machineid=@machineid", Form1.sql_conn)
                            adapter.SelectCommand.Parameters.AddWithValue("@machineid", Form1.DataGridView1("MachineID", cnt - 1).Value.ToString)
                            Try

                                adapter.Fill(New DataSet)
                            Catch ex As Exception

                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies the error byte in row 115 to errorhmi and clears reseterror when that byte is "0". It
    ''' then writes the ResetError flag to register 29 on every tick, with the 00 address prefix in
    ''' both modes; all errors are ignored.
    ''' </summary>
    Private Sub Timer5_Tick(sender As System.Object, e As System.EventArgs) Handles Timer5.Tick

        Try
            Dim adapter As New SqlClient.SqlDataAdapter("update ipaddressnew set errorhmi=@errorhmi where machine=@machine", Form1.sql_conn)
            adapter.SelectCommand.Parameters.AddWithValue("@errorhmi", dtView.Rows(115)("Value").ToString)
            adapter.SelectCommand.Parameters.AddWithValue("@machine", machineMES)

            adapter.Fill(New DataTable)
            If dtView.Rows(115)("Value").ToString = "0" Then
                adapter = New SqlClient.SqlDataAdapter("update ipaddressnew set reseterror=0 where machine=@machine", Form1.sql_conn)
                adapter.SelectCommand.Parameters.AddWithValue("@machine", machineMES)
                adapter.Fill(New DataTable)

            End If
        Catch ex As Exception
        End Try
        Try

            Dim adapter As New SqlClient.SqlDataAdapter("select * from ipaddressnew where machine=@machine", Form1.sql_conn)
            adapter.SelectCommand.Parameters.AddWithValue("@machine", machineMES)
            Dim table As New DataTable


            adapter.Fill(table)
            If table.Rows(0)("ResetError").ToString = "1" Then
                SetWord(1, "00 " & Hex(29))
            Else
                SetWord(0, "00 " & Hex(29))

            End If


        Catch ex As Exception
        End Try
    End Sub


End Class
