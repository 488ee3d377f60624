' Stand-in for a PLC (stubs/ModbusPlc), not a real one: these machines have no PLCs. A plain Modbus TCP
' server holding one bank of 65536 registers: functions 03 and 04 read it, 06 and 16 write it, any other
' function gets an exception reply. It has none of a real PLC's program. It prints each request.
' Usage: mono ModbusPlc.exe [address]   (127.0.0.1 unless told; port 502, so it runs as root)
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    ReadOnly Bank(65535) As UShort

    Sub Main(args() As String)
        Dim listener As New TcpListener(IPAddress.Parse(If(args.Length > 0, args(0), "127.0.0.1")), 502)
        listener.Start()
        Console.WriteLine("PLC stand-in listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ''' <summary>One client: each request (MBAP header, then the PDU) answered with the same header.</summary>
    Sub Serve(client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Try
            Do
                Dim header As Byte() = ReadExactly(stream, 7)
                If header Is Nothing Then Exit Do
                Dim pdu As Byte() = ReadExactly(stream, Math.Max(header(4) * 256 + header(5) - 1, 0))
                If pdu Is Nothing Then Exit Do
                Dim answer As Byte() = Handle(pdu)
                Dim reply(6 + answer.Length) As Byte
                Array.Copy(header, reply, 4)
                reply(4) = CByte((answer.Length + 1) \ 256)
                reply(5) = CByte((answer.Length + 1) Mod 256)
                reply(6) = header(6)
                answer.CopyTo(reply, 7)
                stream.Write(reply, 0, reply.Length)
            Loop
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub

    Function ReadExactly(stream As Stream, count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim done As Integer = 0
        While done < count
            Dim n As Integer = stream.Read(data, done, count - done)
            If n <= 0 Then Return Nothing
            done += n
        End While
        Return data
    End Function

    Function Word(data As Byte(), at As Integer) As Integer
        Return data(at) * 256 + data(at + 1)
    End Function

    ''' <summary>The answer PDU for a request PDU.</summary>
    Function Handle(pdu As Byte()) As Byte()
        If pdu.Length = 0 Then Return {&H80, 1}
        Dim code As Byte = pdu(0)
        If code <> 3 AndAlso code <> 4 AndAlso code <> 6 AndAlso code <> 16 Then
            Console.WriteLine("{0:X2} not supported", code)
            Return {CByte(code Or &H80), 1}
        End If
        If pdu.Length < 5 Then Return {CByte(code Or &H80), 3}
        Dim address As Integer = Word(pdu, 1)
        Dim count As Integer = Word(pdu, 3)
        SyncLock Bank
            Select Case code
                Case 3, 4
                    Console.WriteLine("{0:X2} read {1:X4} x{2}", code, address, count)
                    If count < 1 OrElse count > 125 Then Return {CByte(code Or &H80), 3}
                    If address + count > Bank.Length Then Return {CByte(code Or &H80), 2}
                    Dim answer(1 + count * 2) As Byte
                    answer(0) = code
                    answer(1) = CByte(count * 2)
                    For i As Integer = 0 To count - 1
                        answer(2 + i * 2) = CByte(Bank(address + i) >> 8)
                        answer(3 + i * 2) = CByte(Bank(address + i) And &HFF)
                    Next
                    Return answer
                Case 6
                    Console.WriteLine("06 write {0:X4}: {1:X4}", address, count)
                    Bank(address) = CUShort(count)
                    Return pdu
                Case Else
                    ' Function 16 takes up to 127 registers here, as many as its one-byte count
                    ' can describe, while the Modbus specification allows 1 to 123 and answers
                    ' exception 03 above that.
                    If pdu.Length < 6 OrElse count < 1 OrElse pdu(5) <> count * 2 OrElse pdu.Length < 6 + count * 2 Then Return {CByte(code Or &H80), 3}
                    If address + count > Bank.Length Then Return {CByte(code Or &H80), 2}
                    For i As Integer = 0 To count - 1
                        Bank(address + i) = CUShort(Word(pdu, 6 + i * 2))
                    Next
                    Console.WriteLine("10 write {0:X4}: {1}", address, String.Join(" ", Enumerable.Range(0, count).Select(Function(i) Bank(address + i).ToString("X4"))))
                    Return {code, pdu(1), pdu(2), pdu(3), pdu(4)}
            End Select
        End SyncLock
    End Function
End Module
