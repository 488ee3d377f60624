' Polls one Modbus TCP device from a Windows form and mirrors its data into a 128-row DataTable.
' Timer2 runs a three-step cycle: it sends a fixed read request, then writes at most one
' out-of-date setting, then runs a handshake. Timer1 drains the socket into dtView, one received
' byte per row, and GetBuff decodes brands, batch numbers and clock strings from fixed rows.
' SetWord, SetDWord and SetString build writes as space-separated hex text, which WriteCommand
' turns into bytes and sends. Any connect or send failure goes through StopPLC, which arms Timer3
' to retry through ConnectPLC, while Timer4 colours this machine's row in Form1's grid.
Imports System.Net.Sockets
Imports System.Net


Public Class ModBusTCPIndependent

    Dim TCPStream As NetworkStream
    Dim TCPClient As TcpClient
    ''' <summary>
    ''' Hex byte tokens separated by double spaces; WriteCommand collapses the spacing and parses
    ''' each token as base 16 before sending.
    ''' </summary>
    Dim CommandRead As String = "00  39  00  00  00  06  01  04  00  00  00  40"
    ''' <summary>
    ''' Send buffer shared by every write; WriteCommand resizes it with ReDim Preserve to exactly
    ''' the token count of the latest command, and its whole length is what gets sent.
    ''' </summary>
    Dim pcbuf(0) As Byte
    Dim cntItem As Integer
    ''' <summary>
    ''' Set by GetBuff when the ready row (row 6) changes to 1, and consumed by step 3 of Timer2;
    ''' cntreq counts step-3 cycles that see a difference while this is clear.
    ''' </summary>
    Dim request As Boolean = False
    ''' <summary>
    ''' Previous value of row 6, kept for edge detection in GetBuff.
    ''' </summary>
    Dim oldready As Int16
    Dim cntreq As Int16
    Dim PLCDate As DateTime

    Dim start As Boolean = True

    Dim oldBatchPacker As Integer = 0
    Dim oldBatchMaker As Integer = 0
    Dim machineNoPLC As Int16
    Dim tipePLC As Int16

    Dim BrandMakerPLC As String = ""
    Dim BrandPackerPLC As String = ""
    Dim BatchMakerPLC As Integer
    Dim BatchPackerPLC As Integer
    ''' <summary>
    ''' Counts GetBuff calls while row 6 is empty, capped at 100; Timer4 treats 100 as a timeout.
    ''' </summary>
    Dim timeoutcnt As Int16

    ''' <summary>
    ''' Index of the current byte within the data read in one Timer1 tick.
    ''' </summary>
    Dim cntInput As Int16 = 0
    ''' <summary>
    ''' Filled with 128 rows by ConnectAll; Value holds a received byte and Karakter its character.
    ''' </summary>
    Dim dtView As New DataTable
    Dim connect As Boolean = False
    Dim IP As String = "10.234.164.152"
    Public machineMES As String = "KRW_M14"
    Dim oldBrandMaker As String = ""
    Dim oldBrandPacker As String = ""

    ''' <summary>
    ''' Step of the Timer2 cycle: 1 reads, 2 writes or reads, 3 runs the handshake and returns to 1.
    ''' </summary>
    Dim commandID As Int16 = 1

    Dim runCnt As Int16 = 0
    ''' <summary>
    ''' Which value, 1 or 0, the step-3 handshake writes next.
    ''' </summary>
    Dim modeSend As Boolean = False
    ''' <summary>
    ''' Left-pads with zeros up to cnt characters, so ("7", 2) gives "07"; longer input comes back
    ''' unchanged.
    ''' </summary>
    Function AddZero(ByVal input As String, ByVal cnt As Int16) As String
        While input.Length < cnt
            input = "0" & input
        End While
        Return input

    End Function
    Sub GetBuff()
        ' Cells start as DBNull, whose ToString is empty, so until a response fills row 6 each
        ' call only advances timeoutcnt.
        If dtView.Rows(6).Item("Value").ToString = "" Then

            timeoutcnt += 1
            If timeoutcnt >= 100 Then
                timeoutcnt = 100
            End If
        Else
            timeoutcnt = 0
            machineNoPLC = dtView.Rows(56).Item("Value")
            tipePLC = dtView.Rows(55).Item("Value")

            ' On the first call with data, oldready takes the current value, so the edge test
            ' below cannot fire at startup.
            If start Then
                oldready = dtView.Rows(6).Item("Value")
            End If

            ' Only a change of row 6 to 1 sets request and parses rows 10 to 51.
            If dtView.Rows(6).Item("Value") = 1 And dtView.Rows(6).Item("Value") <> oldready Then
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

                Dim srcBatchID As Integer = 0
                Dim batchID As Integer = 0
                ' Each i reads row i+9; the cases stop at 42, so i from 43 to 80 does nothing.
                ' Zero bytes are skipped in the string fields, which drops null padding.
                For i = 1 To 80
                    Select Case i
                        Case 1 To 8
                            If dtView.Rows(i + 9).Item("Value") > 0 Then
                                brand += Chr(dtView.Rows(i + 9).Item("Value"))
                            End If
                        Case 9
                            srcMachineNo = dtView.Rows(i + 9).Item("Value")

                        Case 10
                            srcTipeMachine = dtView.Rows(i + 9).Item("Value")

                        Case 11 To 13
                            ' Each part is padded to two digits after the "20" prefix, giving the
                            ' shape "20yy/MM/dd HH:mm:ss".
                            srcRTC += AddZero(dtView.Rows(i + 9).Item("Value").ToString, 2)

                            If i < 13 Then
                                srcRTC += "/"
                            Else
                                srcRTC += " "
                            End If
                        Case 14 To 16
                            srcRTC += AddZero(dtView.Rows(i + 9).Item("Value").ToString, 2)
                            If i < 16 Then
                                srcRTC += ":"
                            End If
                        Case 17
                            srcIdMachine = dtView.Rows(i + 9).Item("Value")
                        Case 18
                            idMachine = dtView.Rows(i + 9).Item("Value")

                        Case 19
                            tagCount = dtView.Rows(i + 9).Item("Value")
                        Case 20 To 22
                            RTC += AddZero(dtView.Rows(i + 9).Item("Value").ToString, 2)

                            If i < 22 Then
                                RTC += "/"
                            Else
                                RTC += " "
                            End If
                        Case 23 To 25
                            RTC += AddZero(dtView.Rows(i + 9).Item("Value").ToString, 2)
                            If i < 25 Then
                                RTC += ":"
                            End If

                        Case 26 To 34
                            If dtView.Rows(i + 9).Item("Value") > 0 Then
                                srcBrand += Chr(dtView.Rows(i + 9).Item("Value"))
                            End If

                        Case 35 To 38
                            ' Four rows form one number, most significant first: rows holding 0,
                            ' 0, 4, 210 give ((0*256+0)*256+4)*256+210 = 1234.
                            srcBatchID = srcBatchID * 256 + dtView.Rows(i + 9).Item("Value")
                        Case 39 To 42
                            batchID = batchID * 256 + dtView.Rows(i + 9).Item("Value")
                    End Select

                Next

                ' Only RTC leaves this block, through the title; the other parsed values stay
                ' local.
                Me.Text = RTC
            End If
            ' Reset on each call because the loop below accumulates into these fields.
            BrandMakerPLC = ""
            BrandPackerPLC = ""
            BatchMakerPLC = 0
            BatchPackerPLC = 0
            ' Here i is the row index itself, with no offset, unlike the loop above.
            For i = 1 To 125
                Select Case i
                    Case 61 To 68

                        If dtView.Rows(i).Item("Value") > 0 Then
                            BrandPackerPLC += Chr(dtView.Rows(i).Item("Value"))
                        End If


                    Case 71 To 78
                        If dtView.Rows(i).Item("Value") > 0 Then
                            BrandMakerPLC += Chr(dtView.Rows(i).Item("Value"))
                        End If
                    Case 106 To 109
                        ' Same most-significant-first build as above, from rows 106 to 109 for the
                        ' maker and 110 to 113 for the packer.
                        BatchMakerPLC = BatchMakerPLC * 256 + dtView.Rows(i).Item("Value")

                    Case 110 To 113
                        BatchPackerPLC = BatchPackerPLC * 256 + dtView.Rows(i).Item("Value")
                End Select


            Next


            txBatchMakerPLC.Text = BatchMakerPLC
            txBatchPackerPLC.Text = BatchPackerPLC

            txBrandMakerPLC.Text = BrandMakerPLC
            txBrandPackerPLC.Text = BrandPackerPLC

            ' Saved after both loops so the next call compares against this cycle's ready value.
            oldready = dtView.Rows(6).Item("Value")
            start = False
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is stopped while the socket is drained and decoded and restarted at the end,
        ' so its interval counts from the end of this work.
        Timer1.Enabled = False
        Dim found As Boolean = False
        Dim contentMatch As Boolean = False
        Dim TCPDataRec As Byte
        While TCPStream.DataAvailable
            found = True
            TCPDataRec = TCPStream.ReadByte
            ' contentMatch is local, so bytes are stored only when the second byte read in this
            ' tick equals 57; otherwise this tick's data is read and discarded.
            If cntInput = 1 Then
                If TCPDataRec = 57 Then
                    contentMatch = True

                End If
            End If

            ' Bytes from index 9 on are stored with each pair swapped: byte 9 goes to row 1, byte
            ' 10 to row 0, byte 11 to row 3, and so on.
            If cntInput >= 9 Then
                If (cntInput - 9) < dtView.Rows.Count Then
                    If contentMatch Then
                        If cntInput Mod 2 = 1 Then
                            dtView.Rows(cntInput - 9 + 1).Item("Value") = TCPDataRec
                            dtView.Rows(cntInput - 9 + 1).Item("Karakter") = Chr(TCPDataRec)
                        Else
                            dtView.Rows(cntInput - 9 - 1).Item("Value") = TCPDataRec
                            dtView.Rows(cntInput - 9 - 1).Item("Karakter") = Chr(TCPDataRec)
                        End If
                    End If
                End If
            End If

            cntInput += 1
        End While

        ' The index resets only after a tick that read something, so every tick counts its bytes
        ' from 0.
        If found Then
            cntInput = 0
        End If
        GetBuff()



        ' Rows 0 to 5 give year, month, day, hour, minute and second, built into "20yy/MM/dd
        ' HH:mm:ss".
        Dim strTime As String = "20"
        For i = 1 To 6
            Select Case i
                Case 1 To 3
                    strTime += AddZero(dtView.Rows(i - 1).Item("Value").ToString, 2)

                    If i < 3 Then
                        strTime += "/"
                    Else
                        strTime += " "
                    End If
                Case 4 To 6
                    strTime += AddZero(dtView.Rows(i - 1).Item("Value").ToString, 2)
                    If i < 6 Then
                        strTime += ":"
                    End If
            End Select

        Next
        Try
            ' Implicit string-to-date conversion; if it fails, for example on empty rows before
            ' the first response, the error is swallowed and PLCDate keeps its previous value,
            ' which Timer2 and Timer4 compare with Now.
            PLCDate = strTime
            lbRTC.Text = PLCDate.ToString("dd MMM yyyy HH:mm:ss")

        Catch ex As Exception

        End Try

        Timer1.Enabled = True
    End Sub
    ''' <summary>
    ''' Stops both polling timers and closes the socket, ignoring close errors, then schedules a
    ''' reconnect.
    ''' </summary>
    Sub StopPLC()
        Timer1.Enabled = False
        Timer2.Enabled = False
        Try
            TCPClient.Close()
        Catch ex As Exception

        End Try
        Try
            TCPStream.Close()
        Catch ex As Exception

        End Try
        ' Timer4 detects disconnection only by finding "disconnected" in this title.
        Me.Text = machineMES & " Disconnected "
        ' Timer3 disables itself and calls ConnectPLC, so repeated failures form a retry loop back
        ' through here.
        Timer3.Enabled = True
    End Sub
    Sub ConnectPLC()


        Try
            ' A ping with a 1000 ms timeout runs before the socket is opened; a failed or throwing
            ' ping goes straight to StopPLC and its retry.
            If My.Computer.Network.Ping(IP, 1000) = False Then
                StopPLC()
                Exit Sub
            End If
        Catch ex As Exception
            StopPLC()
            Exit Sub
        End Try

        Try
            Dim Port As Int16 = 502
            ' 502 is the standard Modbus TCP port; this constructor connects at once and throws on
            ' failure, which also ends in StopPLC.
            TCPClient = New TcpClient(IP, Port)
            TCPClient.SendTimeout = 2000
            TCPStream = TCPClient.GetStream
            connect = True
            Me.Text = machineMES & " Connected ( " & IP & " )"
            ' The polling timers start only once the stream exists, since both use TCPStream.
            Timer1.Enabled = True
            Timer2.Enabled = True

        Catch ex As Exception
            StopPLC()
        End Try

    End Sub
    ''' <summary>
    ''' Saves the setting text boxes, which ModBusTCP_Load restores at the next start.
    ''' </summary>
    Private Sub ModBusTCPIndependent_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.IPAddress = txIPAddress.Text
        My.Settings.MachineNo = txMachine.Text
        My.Settings.MachineTipe = txTipe.Text

        My.Settings.BrandMaker = txBrandMaker.Text
        My.Settings.BrandPacker = txBrandPacker.Text

        My.Settings.BatchMaker = txBatchMaker.Text
        My.Settings.BatchPacker = txBatchPacker.Text
        If TCPClient IsNot Nothing Then TCPClient.Close()
    End Sub

    Private Sub ModBusTCP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txIPAddress.Text = My.Settings.IPAddress
        txMachine.Text = My.Settings.MachineNo
        txTipe.Text = My.Settings.MachineTipe

        txBrandMaker.Text = My.Settings.BrandMaker
        txBrandPacker.Text = My.Settings.BrandPacker

        txBatchMaker.Text = My.Settings.BatchMaker
        txBatchPacker.Text = My.Settings.BatchPacker
    End Sub


    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Dim strTime As String = "20"
        For i = 1 To 6
            Select Case i
                Case 1 To 3
                    strTime += AddZero(dtView.Rows(i - 1).Item("Value").ToString, 2)

                    If i < 3 Then
                        strTime += "/"
                    Else
                        strTime += " "
                    End If
                Case 4 To 6
                    strTime += AddZero(dtView.Rows(i - 1).Item("Value").ToString, 2)
                    If i < 6 Then
                        strTime += ":"
                    End If
            End Select

        Next
        Try
            PLCDate = strTime
            lbRTC.Text = PLCDate.ToString("dd MMM yyyy HH:mm:ss")

        Catch ex As Exception

        End Try
        ' Text that does not convert throws and leaves 0, and that 0 is what step 2 compares and
        ' may write.
        Dim BatchPackerTxt As Integer = 0
        Dim BatchMakerTxt As Integer = 0
        Try
            BatchPackerTxt = txBatchPacker.Text
        Catch ex As Exception

        End Try
        Try
            BatchMakerTxt = txBatchMaker.Text
        Catch ex As Exception

        End Try
        Select Case commandID
            Case 1
                ' The title becomes a number showing which branch ran; this also replaces
                ' "Disconnected", which Timer4 relies on.
                Me.Text = 1
                WriteCommand(CommandRead)
                commandID += 1
            Case 2
                Dim machineNo As Int16 = 0
                Try
                    machineNo = dtView.Rows(56).Item("Value")
                    txMachinePLC.Text = machineNo
                Catch ex As Exception
                End Try

                Dim Tipe As Int16 = 0
                Try
                    Tipe = dtView.Rows(55).Item("Value")
                    txTipePLC.Text = Tipe
                Catch ex As Exception
                End Try


                ' Only the first mismatch in this order is written per cycle: type, machine
                ' number, maker brand, packer brand, maker batch, packer batch, clock. The next
                ' read shows whether it took effect. An exception, such as Asc on an empty txTipe
                ' or Int on non-numeric text, skips the write, but commandID still advances.
                Try

                    ' The PLC type is compared with the character code of the first character of
                    ' txTipe.
                    If Tipe <> Asc(txTipe.Text) Then
                        Me.Text = 2
                        ' "00 " & Hex(23) gives the address bytes "00 17".
                        SetWord(Asc(txTipe.Text), "00 " & Hex(23))

                    Else
                        If machineNo <> Int(txMachine.Text) Then
                            Me.Text = 3
                            SetWord(Int(txMachine.Text), "00 " & Hex(22))

                        Else
                            If txBrandMaker.Text <> BrandMakerPLC Then
                                Me.Text = 4
                                SetString(txBrandMaker.Text, 10, "00 " & Hex(17))
                                oldBrandMaker = txBrandMaker.Text
                            Else
                                If txBrandPacker.Text <> BrandPackerPLC Then
                                    Me.Text = 5
                                    SetString(txBrandPacker.Text, 10, "00 " & Hex(0))
                                    oldBrandPacker = txBrandPacker.Text
                                Else
                                    If BatchMakerTxt <> BatchMakerPLC Then
                                        Me.Text = 6
                                        SetDWord(BatchMakerTxt, "00 " & Hex(25))
                                        oldBatchMaker = BatchMakerTxt
                                    Else
                                        If BatchPackerTxt <> BatchPackerPLC Then
                                            Me.Text = 7
                                            SetDWord(BatchPackerTxt, "00 " & Hex(27))
                                            oldBatchPacker = BatchPackerTxt
                                        Else
                                            ' When PLCDate and the PC clock differ by more than 10
                                            ' seconds, the current PC time is sent as 22
                                            ' characters of text to address 5.
                                            If Math.Abs(DateDiff(DateInterval.Second, PLCDate, Now)) > 10 Then
                                                Me.Text = 8
                                                SetString(Now.ToString("dd MMM yyyy HH:mm:ss"), 22, "00 " & Hex(5))
                                            Else
                                                Me.Text = 9
                                                WriteCommand(CommandRead)
                                            End If
                                        End If

                                    End If
                                End If

                            End If
                        End If
                    End If


                Catch ex As Exception

                End Try
                commandID += 1
            Case 3
                ' While rows 58 and 60 differ and request is set, the word at address 16 is
                ' toggled between 1 and 0 once and request is cleared. After more than five cycles
                ' of difference without request, request is forced on again.
                If dtView.Rows(58).Item("Value").ToString() <> "" Then
                    If dtView.Rows(58).Item("Value") <> dtView.Rows(60).Item("Value") Then
                        If request Then
                            Me.Text = 100
                            If modeSend = False Then
                                SetWord(1, "00 " & Hex(16))
                                modeSend = True
                            Else
                                SetWord(0, "00 " & Hex(16))
                                modeSend = False
                            End If

                            cntreq = 0
                            request = False
                        Else
                            cntreq += 1
                        End If
                    End If

                    If cntreq > 5 Then
                        request = True
                    End If
                End If

                ' Returning to 1 makes the next tick send a fresh read.
                commandID = 1
        End Select
    End Sub
    ''' <summary>
    ''' Parses a text of hex tokens into pcbuf and writes it to the stream. Any write failure
    ''' disconnects through StopPLC.
    ''' </summary>
    Sub WriteCommand(command As String)
        Dim cnt As Int16
        Dim bufhex As String = ""
        ' After this, tokens are single-space separated, so each space ends one token.
        command = command.Replace("  ", " ")
        TextBox4.Text = command
        Dim idx As Int16 = 0
        For cnt = 1 To command.Length
            If command.Substring(cnt - 1, 1) = " " Then
                ReDim Preserve pcbuf(idx)
                ' Each token is read as hex, for example "B" gives 11 and "1D" gives 29.
                pcbuf(idx) = Convert.ToInt16(bufhex, 16)
                idx += 1
                bufhex = ""
            Else
                bufhex &= command.Substring(cnt - 1, 1)
            End If
        Next
        ' The last token has no trailing space and is flushed here.
        If bufhex <> "" Then
            ReDim Preserve pcbuf(idx)
            pcbuf(idx) = Convert.ToInt16(bufhex, 16)
            idx += 1
        End If
        ' Nothing is sent when the command held no tokens.
        If idx > 0 Then

            Try
                TCPStream.Write(pcbuf, 0, pcbuf.Length)
            Catch ex As Exception
                StopPLC()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Sends text as a multiple-register write, two characters per register, padded with null
    ''' characters to len.
    ''' </summary>
    Sub SetString(ByVal input As String, ByVal len As Int16, ByVal alamat As String)
        Dim i As Int16
        ' An odd len is rounded up to even so every register gets two characters.
        If len Mod 2 > 0 Then
            len += 1
        End If
        While input.Length < len
            input &= vbNullChar
        End While


        Dim Bufhex As String = ""
        ' Characters go out in swapped pairs, so "AB" adds " 42 41".
        For i = 1 To len
            If i Mod 2 = 0 Then
                Bufhex &= " "
                Bufhex &= Hex(Asc(input.Substring(i - 1, 1)))
                Bufhex &= " "
                Bufhex &= Hex(Asc(input.Substring(i - 2, 1)))
            End If
        Next
        ' For len 10 the length field is Hex(17) = "11", the register count Hex(5) = "5" and the
        ' byte count Hex(10) = "A"; for len 22 they are "1D", "B" and "16".
        Dim command As String = "00  09  00  00  00  " & Hex(len + 7) & "  01  10  " & alamat & "  00  " & Hex(len / 2) & " " & Hex(len) & Bufhex
        WriteCommand(command)
    End Sub
    ''' <summary>
    ''' Writes one register: length 9, 1 register and 2 bytes, then the low byte before the high
    ''' byte, so 300 gives "2C 1".
    ''' </summary>
    Sub SetWord(ByVal input As Integer, ByVal alamat As String)
        Dim command As String = "00  09  00  00  00  09  01  10  " & alamat & "  00  1 2 " & Hex(input Mod 256) & " " & Hex(input \ 256)
        TextBox3.Text = command
        WriteCommand(command)

    End Sub
    ''' <summary>
    ''' Writes two registers, upper 16 bits first, each half low byte first: 1234 gives hexLow "D2
    ''' 4" and hexHigh "0 0", so the data is "0 0 D2 4", with length B (11) and 4 bytes.
    ''' </summary>
    Sub SetDWord(ByVal input As Int64, ByVal alamat As String)

        Dim hexLow As String = ""
        hexLow = Hex(input Mod 256)
        input = input \ 256
        hexLow &= " " & Hex(input Mod 256)
        input = input \ 256
        Dim hexHigh As String = ""
        hexHigh = Hex(input Mod 256)
        input = input \ 256
        hexHigh &= " " & Hex(input Mod 256)

        hexLow = hexHigh & " " & hexLow
        Dim command As String = "00  09  00  00  00  B  01  10  " & alamat & "  00  2 4 " & hexLow
        WriteCommand(command)

    End Sub


    ''' <summary>
    ''' Writes the machine number to address bytes "00 15" and the type code to "00 16".
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs)
        SetWord(Int(txMachine.Text), "00 " & Hex(21))
        SetWord(Asc(txTipe.Text), "00 " & Hex(22))


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        ' Sends the fixed value 1234 to address "00 19" through SetDWord.
        SetDWord(1234, "00 " & Hex(25))
    End Sub

    ''' <summary>
    ''' One reconnect attempt per arming; StopPLC re-arms the timer on each failure.
    ''' </summary>
    Private Sub Timer3_Tick(sender As Object, e As EventArgs) Handles Timer3.Tick
        Timer3.Enabled = False
        ConnectPLC()
    End Sub

    ''' <summary>
    ''' Colours this machine's row in Form1's grid by precedence: pink when disconnected, orange on
    ''' timeout, yellow when the PLC clock drifts more than 10 seconds, otherwise sky blue. Only the
    ''' first matching row is changed.
    ''' </summary>
    Private Sub Timer4_Tick(sender As Object, e As EventArgs) Handles Timer4.Tick
        Dim i As Int16
        For i = 1 To Form1.DataGridView1.RowCount
            If Form1.DataGridView1.Item("Machine", i - 1).Value.ToString = machineMES Then
                If Me.Text.ToLower.Contains("disconnected") Then
                    Form1.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Pink
                Else
                    If timeoutcnt >= 100 Then
                        Form1.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Orange
                    Else
                        If Math.Abs(DateDiff(DateInterval.Second, PLCDate, Now())) > 10 Then
                            Form1.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.Yellow
                        Else

                            Form1.DataGridView1.Rows(i - 1).DefaultCellStyle.BackColor = Color.SkyBlue
                        End If
                    End If

                End If


                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Must run before the timers, since they index dtView rows up to 127; the rows hold positions
    ''' 0 to 127 in Pos.
    ''' </summary>
    Sub ConnectAll()
        IP = txIPAddress.Text


        ' Columns are added on every call; Button1 is disabled at the end because DataTable
        ' rejects a second column with the same name.
        dtView.Columns.Add("Pos")
        dtView.Columns.Add("Value")
        dtView.Columns.Add("Karakter")
        Dim Data As System.Data.DataRow
        Dim i As Int16
        For i = 1 To 128
            Data = dtView.NewRow()
            Data("Pos") = i - 1
            dtView.Rows.Add(Data)
        Next
        DataGridView1.DataSource = dtView

        ConnectPLC()
        Button1.Enabled = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ConnectAll()
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        ' Sends the fixed read request once by hand, outside the Timer2 cycle.
        WriteCommand(CommandRead)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Uses "44" as the high address byte instead of the "00" used by Timer2.
        SetString(txBrandMaker.Text, 10, "44 " & Hex(17))
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' Sends whatever hex text is typed in TextBox1, parsed by WriteCommand's token rules.
        WriteCommand(TextBox1.Text)
    End Sub

    Private Sub Button5_Click_1(sender As Object, e As EventArgs) Handles Button5.Click
        ' Writes 0 and then 1 back to back to the same address.
        SetWord(0, "44 " & Hex(29))
        SetWord(1, "44 " & Hex(29))
    End Sub
End Class
