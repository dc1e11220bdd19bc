'SQL Server stand-in, for a machine where no SQL Server can be had: it speaks the part of TDS that
'Mono's System.Data.SqlClient uses to log in and run a SQL batch, and hands each batch to SQLite.
'The database named in the login is the SQLite file <folder>/<database>.db.
'Start: dotnet run --project stubs/SqlServer -- <port> <folder>   (listens on 127.0.0.1:<port>)
Module Program
    Private pFolder As String

    Sub Main(args As String())
        pFolder = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & args(0))
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Private Sub Serve(client As TcpClient)
        Dim database As SqliteConnection = Nothing
        Try
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim type As Byte
                Dim payload As Byte() = ReadMessage(stream, type)
                Select Case type
                    Case &H12 : Send(stream, Prelogin())
                    Case &H10 : database = Login(payload) : Send(stream, LoginAck())
                    Case &H1 : Send(stream, Batch(database, payload))
                End Select
            Loop
        Catch ex As IOException
            'the client has gone
        Finally
            database?.Dispose()
            client.Dispose()
        End Try
    End Sub

    'A message is one or more packets, each behind an 8-byte header; status bit 1 marks the last.
    Private Function ReadMessage(stream As Stream, ByRef type As Byte) As Byte()
        Dim message As New MemoryStream
        Dim header(7) As Byte
        Do
            stream.ReadExactly(header)
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            stream.ReadExactly(body)
            message.Write(body)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Sub Send(stream As Stream, payload As Byte())
        Dim length As Integer = payload.Length + 8
        Dim packet As New List(Of Byte) From {4, 1, CByte(length \ 256), CByte(length Mod 256), 0, 0, 1, 0}
        packet.AddRange(payload)
        stream.Write(packet.ToArray())
    End Sub

    'Options VERSION, ENCRYPTION (2: not supported), INSTOPT, THREADID and MARS, then their data.
    Private Function Prelogin() As Byte()
        Dim data As Byte()() = {New Byte() {16, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim options As New List(Of Byte), values As New List(Of Byte)
        For i As Integer = 0 To data.Length - 1
            Dim offset As Integer = data.Length * 5 + 1 + values.Count
            options.AddRange({CByte(i), CByte(offset \ 256), CByte(offset Mod 256), 0, CByte(data(i).Length)})
            values.AddRange(data(i))
        Next
        options.Add(&HFF)
        options.AddRange(values)
        Return options.ToArray()
    End Function

    Private Function Login(payload As Byte()) As SqliteConnection
        Dim name As String = Encoding.Unicode.GetString(payload, BitConverter.ToUInt16(payload, 68), BitConverter.ToUInt16(payload, 70) * 2)
        Dim connection As New SqliteConnection("Data Source=" & Path.Combine(pFolder, name & ".db"))
        connection.Open()
        Return connection
    End Function

    Private Function LoginAck() As Byte()
        Dim token As New MemoryStream, writer As New BinaryWriter(token)
        Dim program As Byte() = Encoding.Unicode.GetBytes("SQL Server stand-in")
        writer.Write(CByte(&HAD)) : writer.Write(CUShort(10 + program.Length))
        writer.Write(New Byte() {1, &H74, 0, 0, 4, CByte(program.Length \ 2)})
        writer.Write(program) : writer.Write(New Byte() {1, 0, 0, 0})
        Done(writer, 0, 0)
        Return token.ToArray()
    End Function

    'A batch: ALL_HEADERS (its first 4 bytes are its own length), then the SQL in UTF-16.
    Private Function Batch(connection As SqliteConnection, payload As Byte()) As Byte()
        Dim headers As Integer = BitConverter.ToInt32(payload, 0)
        Dim token As New MemoryStream, writer As New BinaryWriter(token)
        Try
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = Encoding.Unicode.GetString(payload, headers, payload.Length - headers)
                Done(writer, &H10, command.ExecuteNonQuery())
            End Using
        Catch ex As SqliteException
            Dim message As Byte() = Encoding.Unicode.GetBytes(ex.Message)
            writer.Write(CByte(&HAA)) : writer.Write(CUShort(14 + message.Length))
            writer.Write(ex.SqliteErrorCode) : writer.Write(New Byte() {1, 16})
            writer.Write(CUShort(message.Length \ 2)) : writer.Write(message)
            writer.Write(New Byte() {0, 0}) : writer.Write(0)
            Done(writer, 2, 0)
        End Try
        Return token.ToArray()
    End Function

    Private Sub Done(writer As BinaryWriter, status As UShort, count As Long)
        writer.Write(CByte(&HFD)) : writer.Write(status) : writer.Write(CUShort(0)) : writer.Write(count)
    End Sub
End Module
