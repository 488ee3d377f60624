' Stand-in for SQL Server (stubs/SqlServer), not the real server: these machines have no SQL Server.
' It listens on 127.0.0.1 for the TDS protocol that SqlClient speaks (MS-TDS 7.4: PRELOGIN without
' encryption, LOGIN7 for one user, SQL batches and sp_executesql calls) and hands every statement to
' SQLite in one database file, made from the T-SQL schema when the file is new.
' Usage: mono SqlServerStub.exe <database file> <schema file> <user> <password> [port]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Dim Database As SqliteConnection
    Dim User As String
    Dim Password As String

    Function Main(args() As String) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: SqlServerStub.exe <database file> <schema file> <user> <password> [port]")
            Return 2
        End If
        Dim isNew As Boolean = Not File.Exists(args(0))
        Database = TSql.Open(args(0))
        If isNew Then TSql.RunScript(Database, File.ReadAllText(args(1)))
        User = args(2)
        Password = args(3)
        Dim listener As New TcpListener(IPAddress.Loopback, If(args.Length > 4, CInt(args(4)), 1433))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on " & listener.LocalEndpoint.ToString())
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Function

    ''' <summary>One client connection: a request message, its answer, until the client leaves.</summary>
    Sub Serve(client As TcpClient)
        Dim stream As NetworkStream = client.GetStream()
        Dim packetSize As Integer = 4096
        Try
            Do
                Dim type As Byte
                Dim message As Byte() = ReadMessage(stream, type)
                If message Is Nothing Then Exit Do
                Dim reply As New BinaryWriter(New MemoryStream())
                ' Other message types, such as the transaction manager request SqlClient sends for
                ' BeginTransaction, get an empty reply here, while SQL Server carries them out and
                ' answers with ENVCHANGE and DONE tokens.
                Select Case type
                    Case &H12
                        WritePrelogin(reply)
                    Case &H10
                        packetSize = BitConverter.ToInt32(message, 8)
                        If Not Login(message, packetSize, reply) Then
                            Send(stream, reply, packetSize)
                            Exit Do
                        End If
                    Case &H1
                        Run(Encoding.Unicode.GetString(message, AllHeaders(message), message.Length - AllHeaders(message)), New Dictionary(Of String, Object), False, reply)
                    Case &H3
                        Rpc(message, reply)
                    Case &H6
                        WriteDone(reply, &HFD, &H20, 0)
                End Select
                Send(stream, reply, packetSize)
            Loop
        Catch ex As IOException
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>The payload of one TDS message, its packets joined; Nothing when the client is gone.</summary>
    Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim payload As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            type = header(0)
            Dim body As Byte() = ReadExactly(stream, (header(2) * 256 + header(3)) - 8)
            If body Is Nothing Then Return Nothing
            payload.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return payload.ToArray()
        Loop
    End Function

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

    ''' <summary>Sends the tokens written into reply as tabular-result packets of the agreed size.</summary>
    Sub Send(stream As Stream, reply As BinaryWriter, packetSize As Integer)
        Dim data As Byte() = CType(reply.BaseStream, MemoryStream).ToArray()
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim length As Integer = size + 8
            stream.Write({&H4, CByte(If(last, 1, 0)), CByte(length \ 256), CByte(length Mod 256), 0, 0, packetId, 0}, 0, 8)
            stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) Mod 256)
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    Sub WritePrelogin(reply As BinaryWriter)
        ' VERSION, ENCRYPTION (2: not supported), INSTOPT, THREADID, MARS; then their data.
        Dim lengths() As Integer = {6, 1, 1, 4, 1}
        Dim offset As Integer = lengths.Length * 5 + 1
        For item As Integer = 0 To lengths.Length - 1
            reply.Write(CByte(item))
            reply.Write(CByte(offset \ 256)) : reply.Write(CByte(offset Mod 256))
            reply.Write(CByte(0)) : reply.Write(CByte(lengths(item)))
            offset += lengths(item)
        Next
        reply.Write(CByte(&HFF))
        reply.Write(New Byte() {15, 0, 7, &HD0, 0, 0, 2, 0, 0, 0, 0, 0, 0})
    End Sub

    ''' <summary>LOGIN7: accepted for the one user and password only, as SQL Server answers it.</summary>
    Function Login(message As Byte(), packetSize As Integer, reply As BinaryWriter) As Boolean
        Dim userName As String = LoginText(message, 40)
        Dim raw As Byte() = New Byte(BitConverter.ToUInt16(message, 46) * 2 - 1) {}
        Array.Copy(message, BitConverter.ToUInt16(message, 44), raw, 0, raw.Length)
        For i As Integer = 0 To raw.Length - 1
            Dim b As Integer = raw(i) Xor &HA5
            raw(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        If userName <> User OrElse Encoding.Unicode.GetString(raw) <> Password Then
            WriteError(reply, 18456, 1, 14, "Login failed for user '" & userName & "'.")
            WriteDone(reply, &HFD, 2, 0)
            Return False
        End If
        Dim databaseName As String = LoginText(message, 68)
        ' The database named in LOGIN7 becomes current unchecked, and empty when none is named,
        ' while SQL Server fails the login with error 4060 if it can't open it and otherwise uses
        ' the login's default database.
        WriteEnvChange(reply, 1, TextBytes(databaseName), TextBytes("master"))
        WriteEnvChange(reply, 7, New Byte() {5, 9, 4, &HD0, 0, &H34}, New Byte() {0})
        WriteEnvChange(reply, 4, TextBytes(packetSize.ToString()), TextBytes(packetSize.ToString()))
        Dim program As Byte() = TextBytes("Microsoft SQL Server")
        reply.Write(CByte(&HAD))
        reply.Write(CShort(1 + 4 + program.Length + 4))
        reply.Write(CByte(1))
        reply.Write(New Byte() {&H74, 0, 0, 4})
        reply.Write(program)
        reply.Write(New Byte() {15, 0, 7, &HD0})
        ' SQL Server also sends a language ENVCHANGE and INFO messages here, which
        ' SqlConnection.InfoMessage would see, but this sends neither.
        WriteDone(reply, &HFD, 0, 0)
        Return True
    End Function

    Function LoginText(message As Byte(), at As Integer) As String
        Return Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, at), BitConverter.ToUInt16(message, at + 2) * 2)
    End Function

    ''' <summary>B_VARCHAR: a count of characters, then UTF-16.</summary>
    Function TextBytes(text As String) As Byte()
        Dim data As Byte() = Encoding.Unicode.GetBytes(text)
        Dim result(data.Length) As Byte
        result(0) = CByte(text.Length)
        data.CopyTo(result, 1)
        Return result
    End Function

    Sub WriteEnvChange(reply As BinaryWriter, type As Byte, newValue As Byte(), oldValue As Byte())
        reply.Write(CByte(&HE3))
        reply.Write(CShort(1 + newValue.Length + oldValue.Length))
        reply.Write(type)
        reply.Write(newValue)
        reply.Write(oldValue)
    End Sub

    Sub WriteError(reply As BinaryWriter, number As Integer, state As Byte, severity As Byte, text As String)
        Dim message As Byte() = Encoding.Unicode.GetBytes(text)
        Dim server As Byte() = TextBytes("127.0.0.1")
        reply.Write(CByte(&HAA))
        reply.Write(CShort(4 + 1 + 1 + 2 + message.Length + server.Length + 1 + 4))
        reply.Write(number)
        reply.Write(state)
        reply.Write(severity)
        reply.Write(CShort(text.Length))
        reply.Write(message)
        reply.Write(server)
        reply.Write(CByte(0))
        ' Line number 1, an empty procedure name and a fixed server name go out with every error,
        ' unlike SQL Server, which reports the real ones.
        reply.Write(1)
    End Sub

    Sub WriteDone(reply As BinaryWriter, token As Byte, status As Integer, count As Long)
        reply.Write(token)
        reply.Write(CShort(status))
        reply.Write(CShort(&HC1))
        reply.Write(count)
    End Sub

    ''' <summary>Where the text of a request starts, after its ALL_HEADERS.</summary>
    Function AllHeaders(message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    ''' <summary>An RPC request: sp_executesql (statement, declarations, then the parameters).</summary>
    Sub Rpc(message As Byte(), reply As BinaryWriter)
        Dim reader As New BinaryReader(New MemoryStream(message))
        reader.BaseStream.Position = AllHeaders(message)
        Dim nameLength As Integer = reader.ReadUInt16()
        Dim procedure As String = If(nameLength = &HFFFF, reader.ReadUInt16().ToString(), Encoding.Unicode.GetString(reader.ReadBytes(nameLength * 2)))
        reader.ReadUInt16()
        Dim values As New List(Of Object)
        Dim parameters As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        While reader.BaseStream.Position < message.Length
            Dim name As String = Encoding.Unicode.GetString(reader.ReadBytes(reader.ReadByte() * 2))
            ' The status byte is skipped, so output parameters never get the RETURNVALUE token
            ' that SQL Server sends back.
            reader.ReadByte()
            Dim value As Object = ReadValue(reader)
            values.Add(value)
            If values.Count > 2 Then parameters(name) = value
        End While
        If (procedure = "10" OrElse procedure.ToLowerInvariant() = "sp_executesql") AndAlso values.Count >= 1 Then
            Run(values(0).ToString(), parameters, True, reply)
        Else
            ' Only sp_executesql runs, so StoredProcedure commands and calls such as sp_prepare
            ' get error 2812, even where SQL Server would find the procedure.
            WriteError(reply, 2812, 62, 16, "Could not find stored procedure '" & procedure & "'.")
            WriteDone(reply, &HFE, 2, 0)
        End If
    End Sub

    ''' <summary>One parameter's TYPE_INFO and value, as the .NET value it carries.</summary>
    Function ReadValue(reader As BinaryReader) As Object
        Dim type As Byte = reader.ReadByte()
        Select Case type
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim maxLength As Integer = reader.ReadUInt16()
                If type <> &HA5 AndAlso type <> &HAD Then reader.ReadBytes(5)
                Dim data As Byte()
                If maxLength = &HFFFF Then
                    data = ReadPlp(reader)
                Else
                    Dim length As Integer = reader.ReadUInt16()
                    data = If(length = &HFFFF, Nothing, reader.ReadBytes(length))
                End If
                If data Is Nothing Then Return DBNull.Value
                If type = &HE7 OrElse type = &HEF Then Return Encoding.Unicode.GetString(data)
                If type = &HA7 OrElse type = &HAF Then Return Encoding.Default.GetString(data)
                Return data
            Case &H63, &H23
                reader.ReadInt32()
                reader.ReadBytes(5)
                Dim length As Integer = reader.ReadInt32()
                If length < 0 Then Return DBNull.Value
                Dim data As Byte() = reader.ReadBytes(length)
                Return If(type = &H63, Encoding.Unicode.GetString(data), Encoding.Default.GetString(data))
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                reader.ReadByte()
                Dim length As Integer = reader.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim data As Byte() = reader.ReadBytes(length)
                Select Case type
                    Case &H26
                        Select Case length
                            Case 1 : Return CInt(data(0))
                            Case 2 : Return CInt(BitConverter.ToInt16(data, 0))
                            Case 4 : Return BitConverter.ToInt32(data, 0)
                            Case Else : Return BitConverter.ToInt64(data, 0)
                        End Select
                    Case &H68 : Return CInt(data(0))
                    Case &H6D : Return If(length = 4, CDbl(BitConverter.ToSingle(data, 0)), BitConverter.ToDouble(data, 0))
                    Case &H6E
                        Return If(length = 4, BitConverter.ToInt32(data, 0), (CLng(BitConverter.ToInt32(data, 0)) << 32) Or BitConverter.ToUInt32(data, 4)) / 10000D
                    Case &H6F
                        If length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(data, 0)).AddMinutes(BitConverter.ToUInt16(data, 2))
                        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(data, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(data, 4) * 10 / 3.0))
                    Case Else : Return New Guid(data).ToString()
                End Select
            Case &H6A, &H6C
                reader.ReadBytes(2)
                Dim scale As Integer = reader.ReadByte()
                Dim length As Integer = reader.ReadByte()
                If length = 0 Then Return DBNull.Value
                Dim positive As Boolean = reader.ReadByte() = 1
                Dim magnitude As Decimal = 0
                Dim data As Byte() = reader.ReadBytes(length - 1)
                For i As Integer = data.Length - 1 To 0 Step -1
                    magnitude = magnitude * 256 + data(i)
                Next
                magnitude /= CDec(Math.Pow(10, scale))
                ' Decimal and numeric parameters end as Double, losing digits that SQL Server's
                ' exact decimal keeps.
                Return CDbl(If(positive, magnitude, -magnitude))
            Case Else
                ' Date, time, datetime2 and datetimeoffset parameters, which SQL Server accepts,
                ' end here like any other type not listed.
                Throw New NotSupportedException("TDS parameter type " & type.ToString("X2"))
        End Select
    End Function

    ''' <summary>A partly-length-prefixed value: its chunks joined; Nothing for NULL.</summary>
    Function ReadPlp(reader As BinaryReader) As Byte()
        If reader.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim data As New MemoryStream()
        Do
            Dim chunk As Integer = reader.ReadInt32()
            If chunk = 0 Then Return data.ToArray()
            data.Write(reader.ReadBytes(chunk), 0, chunk)
        Loop
    End Function

    ''' <summary>
    ''' Runs a batch statement by statement: a result set or a row count for each, an ERROR token
    ''' for the first that fails (the rest are not run).
    ''' </summary>
    Sub Run(batch As String, parameters As Dictionary(Of String, Object), inProcedure As Boolean, reply As BinaryWriter)
        Dim done As Byte = If(inProcedure, &HFF, &HFD)
        Dim failed As Boolean = False
        SyncLock Database
            Try
                Dim statements As List(Of String) = TSql.Statements(batch)
                For n As Integer = 0 To statements.Count - 1
                    Console.WriteLine(statements(n))
                    Dim result As StatementResult = TSql.Execute(Database, statements(n), parameters)
                    Dim more As Integer = If(n < statements.Count - 1 OrElse inProcedure, 1, 0)
                    If result.Columns.Count > 0 Then
                        WriteResult(reply, result)
                        WriteDone(reply, done, &H10 Or more, result.Rows.Count)
                    Else
                        WriteDone(reply, done, &H10 Or more, Math.Max(result.RecordsAffected, 0))
                    End If
                Next
                If statements.Count = 0 AndAlso Not inProcedure Then WriteDone(reply, done, 0, 0)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
                ' Every failure reaches the client as number 50000, never SQL Server's own number
                ' (2627 for a duplicate key, say), and the batch stops here, where SQL Server goes
                ' on after a statement-terminating error such as a constraint violation.
                WriteError(reply, 50000, 1, 16, ex.Message)
                failed = True
                If Not inProcedure Then WriteDone(reply, done, 2, 0)
            End Try
        End SyncLock
        If inProcedure Then
            reply.Write(CByte(&H79))
            reply.Write(If(failed, -6, 0))
            WriteDone(reply, &HFE, If(failed, 2, 0), 0)
        End If
    End Sub

    ''' <summary>The SQL Server type a column goes out as: int, bigint, float, datetime or nvarchar.</summary>
    Function ColumnType(result As StatementResult, column As Integer) As Type
        ' The type follows this result set's values, not the schema: a column holding 5 and
        ' 3000000000 goes out as bigint, and the same column holding only 5 goes out as int, while
        ' SQL Server sends the declared type each time.
        Dim found As New List(Of Object)
        For Each row In result.Rows
            If Not IsDBNull(row(column)) AndAlso row(column) IsNot Nothing Then found.Add(row(column))
        Next
        If found.Count = 0 Then
            Dim declared As Type = result.FieldTypes(column)
            If declared Is GetType(Int16) OrElse declared Is GetType(Int32) OrElse declared Is GetType(Boolean) Then Return GetType(Int32)
            If declared Is GetType(Int64) OrElse declared Is GetType(Double) OrElse declared Is GetType(DateTime) Then Return declared
            Return GetType(String)
        End If
        Dim d As DateTime
        If found.All(Function(v) TypeOf v Is DateTime OrElse (TypeOf v Is String AndAlso TSql.ParseDate(v, d))) Then Return GetType(DateTime)
        ' Boolean values go out as int, so SqlDataReader.GetBoolean throws on bit columns here but
        ' not against SQL Server.
        If found.All(Function(v) TypeOf v Is Int16 OrElse TypeOf v Is Int32 OrElse TypeOf v Is Int64 OrElse TypeOf v Is Boolean OrElse TypeOf v Is Byte) Then
            Return If(found.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), GetType(Int32), GetType(Int64))
        End If
        If found.All(Function(v) IsNumeric(v) AndAlso Not TypeOf v Is String) Then Return GetType(Double)
        Return GetType(String)
    End Function

    ''' <summary>COLMETADATA, then a ROW token for each row.</summary>
    Sub WriteResult(reply As BinaryWriter, result As StatementResult)
        Dim types As New List(Of Type)
        reply.Write(CByte(&H81))
        reply.Write(CShort(result.Columns.Count))
        For i As Integer = 0 To result.Columns.Count - 1
            Dim type As Type = ColumnType(result, i)
            types.Add(type)
            reply.Write(0)
            ' Every column is flagged nullable, so GetSchemaTable reports AllowDBNull true even
            ' for NOT NULL columns, unlike SQL Server.
            reply.Write(CShort(1))
            If type Is GetType(Int32) Then
                reply.Write(New Byte() {&H26, 4})
            ElseIf type Is GetType(Int64) Then
                reply.Write(New Byte() {&H26, 8})
            ElseIf type Is GetType(Double) Then
                reply.Write(New Byte() {&H6D, 8})
            ElseIf type Is GetType(DateTime) Then
                reply.Write(New Byte() {&H6F, 8})
            Else
                reply.Write(New Byte() {&HE7, &H40, &H1F, 9, 4, &HD0, 0, &H34})
            End If
            Dim name As String = result.Columns(i)
            reply.Write(TextBytes(If(name.Length > 128, "", name)))
        Next
        For Each row In result.Rows
            reply.Write(CByte(&HD1))
            For i As Integer = 0 To row.Length - 1
                Dim value As Object = row(i)
                Dim isNull As Boolean = value Is Nothing OrElse IsDBNull(value)
                If types(i) Is GetType(Int32) Then
                    If isNull Then reply.Write(CByte(0)) Else reply.Write(CByte(4)) : reply.Write(CInt(value))
                ElseIf types(i) Is GetType(Int64) Then
                    If isNull Then reply.Write(CByte(0)) Else reply.Write(CByte(8)) : reply.Write(CLng(value))
                ElseIf types(i) Is GetType(Double) Then
                    If isNull Then reply.Write(CByte(0)) Else reply.Write(CByte(8)) : reply.Write(CDbl(value))
                ElseIf types(i) Is GetType(DateTime) Then
                    If isNull Then
                        reply.Write(CByte(0))
                    Else
                        Dim d As DateTime
                        If TypeOf value Is DateTime Then d = value Else TSql.ParseDate(value, d)
                        reply.Write(CByte(8))
                        reply.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays))
                        reply.Write(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 3 / 10)))
                    End If
                ElseIf isNull Then
                    reply.Write(CUShort(&HFFFF))
                Else
                    Dim text As String = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
                    ' SQL Server sends a long nvarchar(max) value whole, but here the text is cut
                    ' to 4000 characters.
                    If text.Length > 4000 Then text = text.Substring(0, 4000)
                    reply.Write(CUShort(text.Length * 2))
                    reply.Write(Encoding.Unicode.GetBytes(text))
                End If
            Next
        Next
    End Sub
End Module
