' SQL Server stand-in: not SQL Server. A small TDS 7.4 server on this machine that speaks enough
' of the protocol for Mono's SqlClient (PRELOGIN without encryption, LOGIN7, SQL batches) and hands
' each login and batch to PostgreSQL through Npgsql. Usage: SqlServer.exe [port] [PostgreSQL host]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Npgsql

Module SqlServer

    Private PgHost As String = "localhost"

    Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then PgHost = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in on port " & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim pg As NpgsqlConnection = Nothing
        Try
            Using client
                Dim s As NetworkStream = client.GetStream()
                Dim type As Byte
                Dim data() As Byte = ReadMessage(s, type)
                Do While data IsNot Nothing
                    Dim reply As New MemoryStream
                    Select Case type
                        Case &H12                                   ' PRELOGIN: version, encryption not supported
                            reply.Write({0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 4, 4, 0, 38, 0, 1, &HFF,
                                         15, 0, 7, &HD0, 0, 0, 2, 0, 0, 0, 0, 0, 0}, 0, 39)
                        Case &H10                                   ' LOGIN7
                            pg = Login(data, reply)
                        Case &H1                                    ' SQL batch
                            Dim skip As Integer = BitConverter.ToInt32(data, 0)
                            ' The batch text goes to PostgreSQL unchanged, so it runs under
                            ' PostgreSQL's syntax and rules, unlike SQL Server, which runs T-SQL.
                            RunBatch(pg, Encoding.Unicode.GetString(data, skip, data.Length - skip), reply)
                        Case &H6                                    ' attention
                            Done(reply, &H20, 0, 0)
                        Case Else
                            SendError(reply, 50000, "unsupported TDS packet type " & type)
                    End Select
                    WriteMessage(s, reply.ToArray())
                    data = ReadMessage(s, type)
                Loop
            End Using
        Catch ex As IOException
        Finally
            If pg IsNot Nothing Then pg.Dispose()
        End Try
    End Sub

    Private Function Login(ByVal d() As Byte, ByVal reply As MemoryStream) As NpgsqlConnection
        Dim user As String = Field(d, 40), db As String = Field(d, 68)
        Dim raw(BitConverter.ToUInt16(d, 46) * 2 - 1) As Byte
        Array.Copy(d, BitConverter.ToUInt16(d, 44), raw, 0, raw.Length)
        For i As Integer = 0 To raw.Length - 1
            Dim b As Integer = raw(i) Xor &HA5
            raw(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim cs As New NpgsqlConnectionStringBuilder With {.Host = PgHost, .Username = user, .Password = Encoding.Unicode.GetString(raw), .Database = db}
        Dim pg As New NpgsqlConnection(cs.ToString)
        Try
            pg.Open()
        Catch ex As Exception
            SendError(reply, 18456, "Login failed for user '" & user & "'. " & ex.Message, 14)
            pg.Dispose()
            Return Nothing
        End Try
        Dim w As New BinaryWriter(reply, Encoding.Unicode)
        EnvChange(w, 1, BVarChar(db), BVarChar("master"))               ' database
        EnvChange(w, 7, {5, &H11, 4, &H10, 0, 0}, {0})                  ' collation: Japanese_CI_AS
        Dim prog() As Byte = BVarChar("Microsoft SQL Server")
        w.Write(CByte(&HAD)) : w.Write(CUShort(1 + 4 + prog.Length + 4))
        w.Write({1, &H74, 0, 0, 4}) : w.Write(prog) : w.Write({11, 0, 0, 0})
        Done(reply, 0, 0, 0)
        Return pg
    End Function

    Private Sub RunBatch(ByVal pg As NpgsqlConnection, ByVal sql As String, ByVal reply As MemoryStream)
        Try
            Using cmd As New NpgsqlCommand(sql, pg), rdr As NpgsqlDataReader = cmd.ExecuteReader()
                If rdr.FieldCount = 0 Then
                    rdr.Close()
                    Done(reply, &H10, &HC3, Math.Max(rdr.RecordsAffected, 0))
                    Return
                End If
                Dim w As New BinaryWriter(reply, Encoding.Unicode)
                w.Write(CByte(&H81)) : w.Write(CUShort(rdr.FieldCount))
                ' Every column is described as nullable NVARCHAR(4000), and each value is sent as
                ' text cut at 4000 characters, with dates as yyyy-MM-dd HH:mm:ss. SQL Server
                ' instead sends each column in its own type.
                For i As Integer = 0 To rdr.FieldCount - 1               ' NVARCHAR(4000), nullable
                    w.Write(0) : w.Write(CUShort(1)) : w.Write(CByte(&HE7)) : w.Write(CUShort(8000))
                    w.Write({&H11, 4, &H10, 0, 0}) : w.Write(BVarChar(rdr.GetName(i)))
                Next
                Dim rows As Long = 0
                Do While rdr.Read()
                    w.Write(CByte(&HD1))
                    For i As Integer = 0 To rdr.FieldCount - 1
                        Dim v As Object = rdr.GetValue(i)
                        If IsDBNull(v) Then w.Write(CUShort(&HFFFF)) : Continue For
                        Dim text As String = If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm:ss"), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        Dim b() As Byte = Encoding.Unicode.GetBytes(Left(text, 4000))
                        w.Write(CUShort(b.Length)) : w.Write(b)
                    Next
                    rows += 1
                Loop
                Done(reply, &H10, &HC1, rows)
            End Using
        Catch ex As PostgresException
            reply.SetLength(0)
            ' Only PostgreSQL's unique violation 23505 is reported as 2627. Every other failure
            ' becomes number 50000, unlike SQL Server's own error numbers.
            SendError(reply, If(ex.SqlState = "23505", 2627, 50000), ex.MessageText)
        Catch ex As Exception
            reply.SetLength(0)
            SendError(reply, 50000, ex.Message)
        End Try
    End Sub

    Private Sub SendError(ByVal reply As MemoryStream, ByVal number As Integer, ByVal msg As String, Optional ByVal cls As Byte = 16)
        Dim w As New BinaryWriter(reply, Encoding.Unicode)
        Dim text() As Byte = Encoding.Unicode.GetBytes(Left(msg, 2000))
        Dim server() As Byte = BVarChar("localhost")
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + text.Length + server.Length + 1 + 4))
        w.Write(number) : w.Write(CByte(1)) : w.Write(cls)
        w.Write(CUShort(text.Length \ 2)) : w.Write(text) : w.Write(server) : w.Write(CByte(0)) : w.Write(1)
        Done(reply, 2, 0, 0)
    End Sub

    Private Sub EnvChange(ByVal w As BinaryWriter, ByVal type As Byte, ByVal newValue() As Byte, ByVal oldValue() As Byte)
        w.Write(CByte(&HE3)) : w.Write(CUShort(1 + newValue.Length + oldValue.Length))
        w.Write(type) : w.Write(newValue) : w.Write(oldValue)
    End Sub

    Private Sub Done(ByVal reply As MemoryStream, ByVal status As UShort, ByVal command As UShort, ByVal count As Long)
        Dim w As New BinaryWriter(reply)
        w.Write(CByte(&HFD)) : w.Write(status) : w.Write(command) : w.Write(count)
    End Sub

    Private Function BVarChar(ByVal s As String) As Byte()
        Dim b() As Byte = Encoding.Unicode.GetBytes(s)
        Dim r(b.Length) As Byte
        r(0) = CByte(s.Length) : b.CopyTo(r, 1)
        Return r
    End Function

    ' A LOGIN7 string: offset and length in characters at pos.
    Private Function Field(ByVal d() As Byte, ByVal pos As Integer) As String
        Return Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, pos), BitConverter.ToUInt16(d, pos + 2) * 2)
    End Function

    Private Function ReadMessage(ByVal s As Stream, ByRef type As Byte) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim head() As Byte = ReadExact(s, 8)
            If head Is Nothing Then Return Nothing
            type = head(0)
            Dim body() As Byte = ReadExact(s, head(2) * 256 + head(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (head(1) And 1) = 1 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(ByVal s As Stream, ByVal n As Integer) As Byte()
        Dim buf(n - 1) As Byte, got As Integer = 0
        Do While got < n
            Dim k As Integer = s.Read(buf, got, n - got)
            If k <= 0 Then Return Nothing
            got += k
        Loop
        Return buf
    End Function

    ' Tabular result packets of at most 4096 bytes.
    Private Sub WriteMessage(ByVal s As Stream, ByVal data() As Byte)
        Dim pos As Integer = 0, id As Byte = 1
        Do
            Dim n As Integer = Math.Min(4088, data.Length - pos)
            Dim last As Boolean = pos + n = data.Length
            s.Write({4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, id, 0}, 0, 8)
            s.Write(data, pos, n)
            pos += n : id = CByte((id + 1) Mod 256)
            If last Then Exit Do
        Loop
        s.Flush()
    End Sub

End Module
