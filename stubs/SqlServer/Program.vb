' SqlServer stub: a stand-in for Microsoft SQL Server, used only on this machine.
' It speaks the server side of TDS 7.4 to the program's System.Data.SqlClient (Mono) and runs every
' statement on PostgreSQL through Npgsql. It is not a database: the SQL text is passed on as it is,
' except that "datediff(day," (and month/year/...) becomes "datediff('day',".
'
' Settings (environment):
'   SQLSTUB_LISTEN  address:port to listen on      (default 127.0.0.1:14330)
'   SQLSTUB_PG      Npgsql connection string        (default Host=127.0.0.1;Port=54330;Database=reports;Username=postgres)
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Npgsql
Imports NpgsqlTypes

Module Program
    Private nextSpid As Integer = 50

    Function Main() As Integer
        Dim listen = If(Environment.GetEnvironmentVariable("SQLSTUB_LISTEN"), "127.0.0.1:14330")
        Dim pg = If(Environment.GetEnvironmentVariable("SQLSTUB_PG"), "Host=127.0.0.1;Port=54330;Database=reports;Username=postgres")
        Dim colon = listen.LastIndexOf(":"c)
        Dim host = listen.Substring(0, colon).Trim("["c, "]"c)
        Dim address As IPAddress = Nothing
        If Not IPAddress.TryParse(host, address) Then address = Dns.GetHostAddresses(host)(0)
        Dim listener As New TcpListener(address, Integer.Parse(listen.Substring(colon + 1)))
        listener.Start()
        Console.WriteLine("SQL Server stub listening on " & listen & ", running SQL on PostgreSQL")
        Do
            Try
                Dim client = listener.AcceptTcpClient()
                Dim session As New Session(client, pg, Interlocked.Increment(nextSpid))
                Dim t As New Thread(AddressOf session.Run)
                t.IsBackground = True
                t.Start()
            Catch ex As SocketException
                Console.Error.WriteLine("accept: " & ex.Message)
            End Try
        Loop
    End Function
End Module

''' <summary>Builds a TDS token stream (little-endian).</summary>
Class TokenWriter
    Public ReadOnly Mem As New MemoryStream()
    Public ReadOnly W As New BinaryWriter(Mem, Encoding.Unicode)

    Sub U8(v As Integer)
        W.Write(CByte(v And &HFF))
    End Sub
    Sub U16(v As Integer)
        W.Write(CUShort(v And &HFFFF))
    End Sub
    Sub I32(v As Integer)
        W.Write(v)
    End Sub
    Sub I64(v As Long)
        W.Write(v)
    End Sub
    Sub Bytes(b As Byte())
        W.Write(b)
    End Sub
    ''' <summary>B_VARCHAR: length in characters (1 byte) and UTF-16 text.</summary>
    Sub BVarChar(s As String)
        s = If(s, "")
        If s.Length > 255 Then s = s.Substring(0, 255)
        U8(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    ''' <summary>US_VARCHAR: length in characters (2 bytes) and UTF-16 text.</summary>
    Sub UsVarChar(s As String)
        s = If(s, "")
        If s.Length > 32000 Then s = s.Substring(0, 32000)
        U16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    ''' <summary>A token with a 2-byte length before its body.</summary>
    Sub Token(type As Integer, body As TokenWriter)
        U8(type)
        U16(CInt(body.Mem.Length))
        Bytes(body.ToArray())
    End Sub
    Function ToArray() As Byte()
        W.Flush()
        Return Mem.ToArray()
    End Function
End Class

''' <summary>Reads TDS data of a received message.</summary>
Class TokenReader
    Public ReadOnly Buf As Byte()
    Public Pos As Integer
    Sub New(b As Byte(), start As Integer)
        Buf = b : Pos = start
    End Sub
    ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Buf.Length
        End Get
    End Property
    Function U8() As Integer
        Pos += 1 : Return Buf(Pos - 1)
    End Function
    Function U16() As Integer
        Pos += 2 : Return BitConverter.ToUInt16(Buf, Pos - 2)
    End Function
    Function I16() As Integer
        Pos += 2 : Return BitConverter.ToInt16(Buf, Pos - 2)
    End Function
    Function I32() As Integer
        Pos += 4 : Return BitConverter.ToInt32(Buf, Pos - 4)
    End Function
    Function U32() As UInteger
        Pos += 4 : Return BitConverter.ToUInt32(Buf, Pos - 4)
    End Function
    Function I64() As Long
        Pos += 8 : Return BitConverter.ToInt64(Buf, Pos - 8)
    End Function
    Function Take(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(Buf, Pos, b, 0, n)
        Pos += n
        Return b
    End Function
    ''' <summary>Unsigned little-endian integer of n bytes (n up to 8).</summary>
    Function UN(n As Integer) As Long
        Dim v As Long = 0
        For i = n - 1 To 0 Step -1
            v = (v << 8) Or Buf(Pos + i)
        Next
        Pos += n
        Return v
    End Function
    Function BVarChar() As String
        Dim n = U8()
        Return Encoding.Unicode.GetString(Take(n * 2))
    End Function
    ''' <summary>PLP body: total length, then chunks until a zero-length one. Nothing for PLP NULL.</summary>
    Function Plp() As Byte()
        Dim total = I64()
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream()
        Do
            Dim n = CInt(U32())
            If n = 0 Then Exit Do
            ms.Write(Buf, Pos, n)
            Pos += n
        Loop
        Return ms.ToArray()
    End Function
End Class

''' <summary>One client TCP connection, with its own PostgreSQL connection.</summary>
Class Session
    Private Const DoneMore = &H1, DoneError = &H2, DoneCount = &H10, DoneAttn = &H20
    Private Const TokDone = &HFD, TokDoneProc = &HFE, TokDoneInProc = &HFF
    ' Latin1_General_CI_AS style collation: LCID 0x0409, ignore case/kana/width, sort id 52.
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly DateDiffPart As New Regex("datediff\s*\(\s*(year|quarter|month|week|day|hour|minute|second)\s*,", RegexOptions.IgnoreCase)

    Private ReadOnly client As TcpClient
    Private ReadOnly pgConnString As String
    Private ReadOnly spid As Integer
    Private stream As NetworkStream
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096

    Sub New(client As TcpClient, pgConnString As String, spid As Integer)
        Me.client = client : Me.pgConnString = pgConnString : Me.spid = spid
    End Sub

    Sub Run()
        Try
            stream = client.GetStream()
            Do
                Dim type As Integer
                Dim msg = ReadMessage(type)
                If msg Is Nothing Then Exit Do
                Select Case type
                    Case &H12 : Prelogin()
                    Case &H10 : Login(msg)
                    Case &H1 : SqlBatch(msg)
                    Case &H3 : Rpc(msg)
                    ' Attention is read only after the previous request has finished, so it
                    ' cancels nothing and is just acknowledged, unlike SQL Server, which stops the
                    ' running batch.
                    Case &H6
                        Dim w As New TokenWriter()
                        WriteDone(w, TokDone, DoneAttn, 0)
                        Send(w)
                    Case Else
                        Dim w As New TokenWriter()
                        WriteError(w, "The SQL Server stub does not support TDS message type " & type & ".")
                        WriteDone(w, TokDone, DoneError, 0)
                        Send(w)
                End Select
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
            ' the client went away
        Catch ex As Exception
            Console.Error.WriteLine("session " & spid & ": " & ex.ToString())
        Finally
            Try
                If pg IsNot Nothing Then pg.Dispose()
            Catch
            End Try
            client.Close()
        End Try
    End Sub

    ' ---- packets ----

    ''' <summary>Reads packets until one has the EOM bit; Nothing when the client closed the connection.</summary>
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim payload As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(header, payload.Length = 0) Then Return Nothing
            type = header(0)
            Dim length = (CInt(header(2)) << 8) Or header(3)
            If length < 8 Then Throw New IOException("bad TDS packet length")
            Dim body(length - 9) As Byte
            If Not ReadFully(body, False) Then Return Nothing
            payload.Write(body, 0, body.Length)
            ' status 0x08/0x10 (reset connection) needs nothing from us
            If (header(1) And &H1) <> 0 Then Return payload.ToArray()
        Loop
    End Function

    Private Function ReadFully(buf As Byte(), eofOk As Boolean) As Boolean
        Dim got = 0
        While got < buf.Length
            Dim n = stream.Read(buf, got, buf.Length - got)
            If n = 0 Then
                If got = 0 AndAlso eofOk Then Return False
                Throw New IOException("connection closed in the middle of a packet")
            End If
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends a message of type 0x04 (tabular result) in packets of the negotiated size.</summary>
    Private Sub Send(w As TokenWriter)
        Dim data = w.ToArray()
        Dim room = packetSize - 8
        Dim offset = 0, id = 1
        Do
            Dim n = Math.Min(room, data.Length - offset)
            Dim last = offset + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = &H4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And &HFF)
            packet(4) = CByte((spid >> 8) And &HFF) : packet(5) = CByte(spid And &HFF)
            packet(6) = CByte(id And &HFF) : packet(7) = 0
            Array.Copy(data, offset, packet, 8, n)
            stream.Write(packet, 0, packet.Length)
            offset += n : id += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ' ---- login ----

    Private Sub Prelogin()
        ' options: VERSION, ENCRYPTION, INSTOPT, THREADID, MARS, then TERMINATOR; each is token, offset, length (big-endian)
        Dim data As Byte()() = {
            New Byte() {11, 0, &H8, &H34, 0, 0},
            New Byte() {&H2},
            New Byte() {0},
            BitConverter.GetBytes(spid),
            New Byte() {0}}
        ' The ENCRYPTION option is fixed at 0x02, not supported, so the whole session, login
        ' included, is sent unencrypted, where SQL Server encrypts at least the login packet.
        Dim w As New TokenWriter()
        Dim offset = data.Length * 5 + 1
        For i = 0 To data.Length - 1
            w.U8(i)
            w.U8(offset >> 8) : w.U8(offset)
            w.U8(data(i).Length >> 8) : w.U8(data(i).Length)
            offset += data(i).Length
        Next
        w.U8(&HFF)
        For Each d In data
            w.Bytes(d)
        Next
        Send(w)
    End Sub

    ''' <summary>
    ''' User name and password are never read from the login message, so any login succeeds as long
    ''' as PostgreSQL opens, where SQL Server checks the credentials.
    ''' </summary>
    Private Sub Login(msg As Byte())
        Dim size = BitConverter.ToInt32(msg, 8)
        Dim wantsFeatures = (msg(27) And &H10) <> 0
        Dim dbOffset = BitConverter.ToUInt16(msg, 68), dbLength = BitConverter.ToUInt16(msg, 70)
        Dim database = Encoding.Unicode.GetString(msg, dbOffset, dbLength * 2)
        If database = "" Then database = New NpgsqlConnectionStringBuilder(pgConnString).Database

        Dim w As New TokenWriter()
        Try
            OpenPostgres()
        Catch ex As Exception
            WriteError(w, "Cannot open PostgreSQL: " & MessageOf(ex))
            WriteDone(w, TokDone, DoneError, 0)
            Send(w)
            Return
        End Try

        Dim oldSize = packetSize
        If size >= 512 AndAlso size <= 32767 Then packetSize = size

        Dim env As New TokenWriter()            ' database
        ' The database the client asked for is only echoed back; the PostgreSQL connection always
        ' uses the database in SQLSTUB_PG, unlike SQL Server, which switches to the requested
        ' database.
        env.U8(1) : env.BVarChar(database) : env.BVarChar("master")
        w.Token(&HE3, env)
        env = New TokenWriter()                 ' SQL collation
        env.U8(7) : env.U8(Collation.Length) : env.Bytes(Collation) : env.U8(0)
        w.Token(&HE3, env)
        env = New TokenWriter()                 ' packet size
        env.U8(4) : env.BVarChar(packetSize.ToString()) : env.BVarChar(oldSize.ToString())
        w.Token(&HE3, env)

        Dim ack As New TokenWriter()
        ack.U8(1)                               ' interface: SQL_TSQL
        ack.Bytes(New Byte() {&H74, 0, 0, &H4}) ' TDS 7.4
        ack.BVarChar("Microsoft SQL Server")
        ack.Bytes(New Byte() {11, 0, &H8, &H34}) ' 11.0.2100
        w.Token(&HAD, ack)

        If wantsFeatures Then
            w.U8(&HAE) : w.U8(&HFF)             ' FEATUREEXTACK with no features
        End If
        WriteDone(w, TokDone, 0, 0)
        Send(w)
    End Sub

    Private Sub OpenPostgres()
        If pg IsNot Nothing Then
            If pg.State = ConnectionState.Open Then Return
            Try
                pg.Dispose()
            Catch
            End Try
        End If
        pg = New NpgsqlConnection(pgConnString)
        pg.Open()
    End Sub

    ' ---- requests ----

    Private Shared Function AfterAllHeaders(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        If total < 4 OrElse total > msg.Length Then Return 0
        Return total
    End Function

    Private Sub SqlBatch(msg As Byte())
        Dim start = AfterAllHeaders(msg)
        Dim sql = Encoding.Unicode.GetString(msg, start, msg.Length - start)
        Dim w As New TokenWriter()
        Dim ok = Execute(w, sql, New List(Of NpgsqlParameter)(), False)
        If Not ok Then WriteDone(w, TokDone, DoneError, 0)
        Send(w)
    End Sub

    Private Sub Rpc(msg As Byte())
        Dim r As New TokenReader(msg, AfterAllHeaders(msg))
        Dim w As New TokenWriter()
        Do
            Dim name As String = Nothing, procId = 0
            Dim prms As New List(Of NpgsqlParameter)()
            Dim ok As Boolean
            Try
                Dim nameLength = r.U16()
                If nameLength = &HFFFF Then
                    procId = r.U16()
                Else
                    name = Encoding.Unicode.GetString(r.Take(nameLength * 2))
                End If
                r.U16()                                     ' option flags
                While Not r.AtEnd AndAlso r.Buf(r.Pos) <> &HFF AndAlso r.Buf(r.Pos) <> &HFE AndAlso r.Buf(r.Pos) <> &H80
                    prms.Add(ReadParameter(r))
                End While
            Catch ex As Exception
                WriteError(w, "The SQL Server stub could not read the RPC request: " & ex.Message)
                WriteDone(w, TokDoneProc, DoneError, 0)
                Send(w)
                Return
            End Try

            Dim plainName = If(name, "").Replace("[", "").Replace("]", "")
            ' Any other procedure id gets an error here, though SQL Server accepts its other
            ' built-in procedure ids.
            If procId = 10 OrElse plainName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                If prms.Count = 0 Then
                    WriteError(w, "sp_executesql needs a statement") : ok = False
                Else
                    Dim sql = Convert.ToString(prms(0).Value)
                    ' The second parameter, the declaration list, is skipped, so parameter types
                    ' come only from each value's TDS type and are not checked against the
                    ' declarations as SQL Server does.
                    ok = Execute(w, sql, prms.Skip(2).ToList(), True)
                End If
            ElseIf name IsNot Nothing Then
                Dim args = prms.Select(Function(p) p.ParameterName.TrimStart("@"c) & " => @" & p.ParameterName.TrimStart("@"c))
                ' A named procedure becomes a PostgreSQL function call with named arguments;
                ' output parameters are never sent back and RETURNSTATUS is always 0, whereas SQL
                ' Server returns output values and the procedure's own return code.
                ok = Execute(w, "SELECT * FROM " & plainName & "(" & String.Join(", ", args) & ")", prms, True)
            Else
                WriteError(w, "The SQL Server stub does not support RPC procedure id " & procId & ".") : ok = False
            End If

            Dim more = Not r.AtEnd
            If more Then r.U8()                             ' batch flag
            more = more AndAlso Not r.AtEnd
            If ok Then
                w.U8(&H79) : w.I32(0)                       ' RETURNSTATUS 0
                WriteDone(w, TokDoneProc, If(more, DoneMore, 0), 0)
            Else
                WriteDone(w, TokDoneProc, DoneError Or If(more, DoneMore, 0), 0)
            End If
            If Not more Then Exit Do
        Loop
        Send(w)
    End Sub

    ''' <summary>
    ''' Runs the SQL on PostgreSQL and writes the result sets. In a batch the last DONE is final; in an RPC every
    ''' DONE is a DONEINPROC with MORE, the caller adds RETURNSTATUS and DONEPROC. On failure an ERROR token is
    ''' written and False returned: the caller writes the DONE with the error bit.
    ''' </summary>
    Private Function Execute(w As TokenWriter, sql As String, prms As List(Of NpgsqlParameter), inProc As Boolean) As Boolean
        sql = DateDiffPart.Replace(sql, "datediff('$1',")
        w.W.Flush()
        Dim start = w.Mem.Length
        Dim ex = RunOnce(w, sql, prms, inProc, False)
        Dim pgEx = TryCast(ex, PostgresException)
        If pgEx IsNot Nothing AndAlso (pgEx.SqlState = "42P18" OrElse pgEx.SqlState = "42P08") AndAlso
                prms.Any(Function(p) p.NpgsqlDbType = NpgsqlDbType.Unknown) Then
            ' "could not determine data type of parameter" (e.g. "@s IS NULL"): the statement was not run, so
            ' try once more with the untyped string parameters sent as text.
            w.Mem.SetLength(start)
            ex = RunOnce(w, sql, prms, inProc, True)
        End If
        If ex Is Nothing Then Return True
        WriteError(w, MessageOf(ex))
        Return False
    End Function

    Private Function RunOnce(w As TokenWriter, sql As String, prms As List(Of NpgsqlParameter), inProc As Boolean, stringsAsText As Boolean) As Exception
        Dim doneToken = If(inProc, TokDoneInProc, TokDone)
        Dim pendingRows As Long = -1                        ' row count of a result set whose DONE is not yet written
        Try
            OpenPostgres()
            Using cmd As New NpgsqlCommand(sql, pg)
                cmd.CommandTimeout = 0
                For Each p In prms
                    Dim copy = p.Clone()
                    If stringsAsText AndAlso copy.NpgsqlDbType = NpgsqlDbType.Unknown Then copy.NpgsqlDbType = NpgsqlDbType.Text
                    cmd.Parameters.Add(copy)
                Next
                Using reader = cmd.ExecuteReader()
                    Do
                        If reader.FieldCount > 0 Then
                            If pendingRows >= 0 Then WriteDone(w, doneToken, DoneMore Or DoneCount, pendingRows)
                            pendingRows = -1                ' stays -1 if the rows fail half way
                            pendingRows = WriteResultSet(w, reader)
                        End If
                    Loop While reader.NextResult()
                    If pendingRows >= 0 Then
                        WriteDone(w, doneToken, DoneCount Or If(inProc, DoneMore, 0), pendingRows)
                    ElseIf reader.RecordsAffected >= 0 Then
                        WriteDone(w, doneToken, DoneCount Or If(inProc, DoneMore, 0), reader.RecordsAffected)
                    Else
                        WriteDone(w, doneToken, If(inProc, DoneMore, 0), 0)
                    End If
                End Using
            End Using
            Return Nothing
        Catch ex As Exception
            If pendingRows >= 0 Then WriteDone(w, doneToken, DoneMore Or DoneCount, pendingRows)
            Return ex
        End Try
    End Function

    Private Shared Function MessageOf(ex As Exception) As String
        Dim pgEx = TryCast(ex, PostgresException)
        If pgEx IsNot Nothing Then Return pgEx.MessageText
        Return ex.Message
    End Function

    ' ---- result sets ----

    Private Enum Kind
        Text
        Int4
        Int8
        Bit
        Float
        DateTime
    End Enum

    Private Shared Function KindOf(reader As NpgsqlDataReader, i As Integer) As Kind
        Dim t As Type
        Try
            t = reader.GetFieldType(i)
        Catch
            Return Kind.Text
        End Try
        ' Short and Byte columns are sent as int, so the client reads Int32 where SQL Server would
        ' give Int16 or Byte.
        If t Is GetType(Short) OrElse t Is GetType(Integer) OrElse t Is GetType(Byte) Then Return Kind.Int4
        If t Is GetType(Long) Then Return Kind.Int8
        If t Is GetType(Boolean) Then Return Kind.Bit
        ' Decimal columns are sent as float, so the client gets a rounded Double where a SQL
        ' Server decimal column would give Decimal.
        If t Is GetType(Single) OrElse t Is GetType(Double) OrElse t Is GetType(Decimal) Then Return Kind.Float
        If t Is GetType(Date) OrElse t Is GetType(DateTimeOffset) OrElse t Is GetType(DateOnly) Then Return Kind.DateTime
        Return Kind.Text
    End Function

    ''' <summary>COLMETADATA and ROW tokens; returns the number of rows.</summary>
    Private Shared Function WriteResultSet(w As TokenWriter, reader As NpgsqlDataReader) As Long
        Dim n = reader.FieldCount
        Dim kinds(n - 1) As Kind
        w.U8(&H81) : w.U16(n)
        For i = 0 To n - 1
            kinds(i) = KindOf(reader, i)
            w.I32(0)                                        ' user type
            w.U16(&H1)                                      ' flags: nullable
            Select Case kinds(i)
                ' Every text column is announced as nvarchar(4000) with one fixed collation,
                ' whatever its real type.
                Case Kind.Text : w.U8(&HE7) : w.U16(8000) : w.Bytes(Collation)
                Case Kind.Int4 : w.U8(&H26) : w.U8(4)
                Case Kind.Int8 : w.U8(&H26) : w.U8(8)
                Case Kind.Bit : w.U8(&H68) : w.U8(1)
                Case Kind.Float : w.U8(&H6D) : w.U8(8)
                ' All date and time columns are sent as the legacy datetime type, so a date column
                ' carries a midnight time and finer time parts are rounded to 1/300 second.
                Case Kind.DateTime : w.U8(&H6F) : w.U8(8)
            End Select
            Dim name = reader.GetName(i)
            w.BVarChar(If(name.Length > 128, name.Substring(0, 128), name))
        Next
        Dim rows As Long = 0
        Dim values(n - 1) As Object
        While reader.Read()
            ' read the whole row first, so that a failure never leaves half a ROW token behind
            For i = 0 To n - 1
                Try
                    values(i) = reader.GetValue(i)
                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is NotSupportedException OrElse
                        TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is OverflowException
                    ' a numeric too big for Decimal, or a type Npgsql cannot map (sent as its text form)
                    values(i) = If(kinds(i) = Kind.Float, CDbl(reader.GetFieldValue(Of BigInteger)(i)), CObj(reader.GetFieldValue(Of String)(i)))
                End Try
            Next
            w.U8(&HD1)
            For i = 0 To n - 1
                WriteValue(w, kinds(i), values(i))
            Next
            rows += 1
        End While
        Return rows
    End Function

    Private Shared Sub WriteValue(w As TokenWriter, kind As Kind, v As Object)
        If v Is Nothing OrElse TypeOf v Is DBNull Then
            If kind = Kind.Text Then w.U16(&HFFFF) Else w.U8(0)
            Return
        End If
        Select Case kind
            Case Kind.Text
                Dim s = TextOf(v)
                ' Longer text is cut to 4000 characters, where SQL Server would return an
                ' nvarchar(max) value in full.
                If s.Length > 4000 Then s = s.Substring(0, 4000)
                w.U16(s.Length * 2) : w.Bytes(Encoding.Unicode.GetBytes(s))
            Case Kind.Int4 : w.U8(4) : w.I32(Convert.ToInt32(v))
            Case Kind.Int8 : w.U8(8) : w.I64(Convert.ToInt64(v))
            Case Kind.Bit : w.U8(1) : w.U8(If(CBool(v), 1, 0))
            Case Kind.Float : w.U8(8) : w.W.Write(Convert.ToDouble(v, CultureInfo.InvariantCulture))
            Case Kind.DateTime
                Dim d As Date
                If TypeOf v Is DateTimeOffset Then
                    d = CType(v, DateTimeOffset).LocalDateTime
                ElseIf TypeOf v Is DateOnly Then
                    d = CType(v, DateOnly).ToDateTime(TimeOnly.MinValue)
                Else
                    d = CDate(v)
                    ' A UTC value is turned into local time and the type carries no offset, so the
                    ' zone of a timestamptz or DateTimeOffset value is lost.
                    If d.Kind = DateTimeKind.Utc Then d = d.ToLocalTime()
                End If
                ' SQL Server's datetime holds 1753-01-01 to 9999-12-31 (PostgreSQL's infinity comes as Min/MaxValue)
                If d < New Date(1753, 1, 1) Then d = New Date(1753, 1, 1)
                If d > New Date(9999, 12, 31, 23, 59, 59, 997) Then d = New Date(9999, 12, 31, 23, 59, 59, 997)
                Dim days = CInt((d.Date - New Date(1900, 1, 1)).TotalDays)
                Dim ticks = CLng(Math.Floor(d.TimeOfDay.Ticks / TimeSpan.TicksPerMillisecond * 0.3 + 0.5))
                If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                w.U8(8) : w.I32(days) : w.I32(CInt(ticks))
        End Select
    End Sub

    Private Shared Function TextOf(v As Object) As String
        If TypeOf v Is Byte() Then Return "0x" & Convert.ToHexString(CType(v, Byte()))
        If TypeOf v Is Array Then
            Dim parts As New List(Of String)()
            For Each x In CType(v, Array)
                parts.Add(If(x Is Nothing OrElse TypeOf x Is DBNull, "NULL", TextOf(x)))
            Next
            Return "{" & String.Join(",", parts) & "}"
        End If
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    ' ---- tokens ----

    Private Shared Sub WriteDone(w As TokenWriter, token As Integer, status As Integer, rows As Long)
        w.U8(token) : w.U16(status) : w.U16(0) : w.I64(rows)
    End Sub

    Private Sub WriteError(w As TokenWriter, message As String)
        Dim e As New TokenWriter()
        e.I32(50000) : e.U8(1) : e.U8(16)                   ' number, state, class
        e.UsVarChar(message)
        e.BVarChar("SqlServerStub") : e.BVarChar("")        ' server, procedure
        e.I32(1)                                            ' line
        w.Token(&HAA, e)
    End Sub

    ' ---- RPC parameters ----

    ''' <summary>Reads one RPC parameter (name, status flags, TYPE_INFO, value) into an Npgsql parameter.</summary>
    Private Shared Function ReadParameter(r As TokenReader) As NpgsqlParameter
        Dim name = r.BVarChar()
        r.U8()                                              ' status flags (by-ref, default value, ...)
        Dim type = r.U8()
        Dim length = 0, scale = 0, hasCollation = False
        Select Case type
            Case &H1F, &H30, &H32, &H34, &H38, &H3A, &H3B, &H3C, &H3D, &H3E, &H7A, &H7F    ' fixed length
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F, &H25, &H2D, &H27, &H2F                ' 1-byte max length
                length = r.U8()
            Case &H37, &H3F, &H6A, &H6C                                                    ' decimal/numeric
                length = r.U8() : r.U8() : scale = r.U8()
            Case &H28                                                                      ' date
            Case &H29, &H2A, &H2B                                                          ' time, datetime2, datetimeoffset
                scale = r.U8()
            Case &HA5, &HAD                                                                ' varbinary, binary
                length = r.U16()
            Case &HA7, &HAF, &HE7, &HEF                                                    ' varchar, char, nvarchar, nchar
                length = r.U16() : r.Take(5) : hasCollation = True
            Case &H22                                                                      ' image
                r.U32()
            Case &H23, &H63                                                                ' text, ntext
                r.U32() : r.Take(5)
            Case &HF1                                                                      ' xml
                If r.U8() <> 0 Then r.BVarChar() : r.BVarChar() : r.Take(r.U16() * 2)
            Case Else
                Throw New NotSupportedException("parameter " & name & " has TDS type 0x" & type.ToString("X2"))
        End Select

        Dim p As New NpgsqlParameter() With {.ParameterName = name}
        Dim value As Object = DBNull.Value
        Select Case type
            Case &H1F : p.NpgsqlDbType = NpgsqlDbType.Unknown
            Case &H30 : p.NpgsqlDbType = NpgsqlDbType.Integer : value = r.U8()
            Case &H34 : p.NpgsqlDbType = NpgsqlDbType.Integer : value = r.I16()
            Case &H38 : p.NpgsqlDbType = NpgsqlDbType.Integer : value = r.I32()
            Case &H7F : p.NpgsqlDbType = NpgsqlDbType.Bigint : value = r.I64()
            Case &H32 : p.NpgsqlDbType = NpgsqlDbType.Boolean : value = r.U8() <> 0
            Case &H3B : p.NpgsqlDbType = NpgsqlDbType.Double : value = CDbl(BitConverter.ToSingle(r.Take(4), 0))
            Case &H3E : p.NpgsqlDbType = NpgsqlDbType.Double : value = BitConverter.ToDouble(r.Take(8), 0)
            Case &H3A : p.NpgsqlDbType = NpgsqlDbType.Timestamp : value = SmallDateTime(r)
            Case &H3D : p.NpgsqlDbType = NpgsqlDbType.Timestamp : value = LegacyDateTime(r)
            Case &H3C : p.NpgsqlDbType = NpgsqlDbType.Numeric : value = Money(r, 8)
            Case &H7A : p.NpgsqlDbType = NpgsqlDbType.Numeric : value = Money(r, 4)
            Case &H26
                Dim n = r.U8()
                p.NpgsqlDbType = If(length = 8, NpgsqlDbType.Bigint, NpgsqlDbType.Integer)
                If n = 8 Then value = r.I64() Else If n > 0 Then value = CInt(If(n = 1, r.U8(), If(n = 2, r.I16(), r.I32())))
            Case &H68
                p.NpgsqlDbType = NpgsqlDbType.Boolean
                If r.U8() > 0 Then value = r.U8() <> 0
            Case &H6D
                Dim n = r.U8()
                p.NpgsqlDbType = NpgsqlDbType.Double
                If n = 4 Then value = CDbl(BitConverter.ToSingle(r.Take(4), 0)) Else If n = 8 Then value = BitConverter.ToDouble(r.Take(8), 0)
            Case &H6E
                Dim n = r.U8()
                p.NpgsqlDbType = NpgsqlDbType.Numeric
                If n > 0 Then value = Money(r, n)
            Case &H6F
                Dim n = r.U8()
                p.NpgsqlDbType = NpgsqlDbType.Timestamp
                If n = 4 Then value = SmallDateTime(r) Else If n = 8 Then value = LegacyDateTime(r)
            Case &H24
                p.NpgsqlDbType = NpgsqlDbType.Uuid
                If r.U8() = 16 Then value = New Guid(r.Take(16))
            Case &H37, &H3F, &H6A, &H6C
                Dim n = r.U8()
                p.NpgsqlDbType = NpgsqlDbType.Numeric
                If n > 0 Then value = DecimalValue(r, n, scale)
            Case &H28
                p.NpgsqlDbType = NpgsqlDbType.Date
                If r.U8() > 0 Then value = New Date(1, 1, 1).AddDays(r.UN(3))
            Case &H29
                p.NpgsqlDbType = NpgsqlDbType.Time
                Dim n = r.U8()
                If n > 0 Then value = New TimeSpan(TimeTicks(r, n, scale))
            Case &H2A
                p.NpgsqlDbType = NpgsqlDbType.Timestamp
                Dim n = r.U8()
                If n > 0 Then
                    Dim t = TimeTicks(r, n - 3, scale)
                    value = New Date(1, 1, 1).AddDays(r.UN(3)).AddTicks(t)
                End If
            Case &H2B
                p.NpgsqlDbType = NpgsqlDbType.TimestampTz
                Dim n = r.U8()
                If n > 0 Then
                    Dim t = TimeTicks(r, n - 5, scale)
                    Dim utc = New Date(1, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddDays(r.UN(3)).AddTicks(t)
                    r.I16()                                 ' offset in minutes: the value is in UTC already
                    value = utc
                End If
            Case &H25, &H2D, &H27, &H2F                     ' legacy 1-byte length types
                Dim n = r.U8()
                If type = &H25 OrElse type = &H2D Then p.NpgsqlDbType = NpgsqlDbType.Bytea Else p.NpgsqlDbType = NpgsqlDbType.Unknown
                If n <> 0 AndAlso n <> &HFF Then
                    Dim b = r.Take(n)
                    value = If(p.NpgsqlDbType = NpgsqlDbType.Bytea, CObj(b), Encoding.Latin1.GetString(b))
                End If
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF, &H22, &H23, &H63, &HF1
                Dim b As Byte()
                If length = &HFFFF OrElse type = &HF1 Then
                    b = r.Plp()
                ElseIf type = &H22 OrElse type = &H23 OrElse type = &H63 Then
                    Dim n = r.I32()
                    b = If(n = -1, Nothing, r.Take(n))
                Else
                    Dim n = r.U16()
                    b = If(n = &HFFFF, Nothing, r.Take(n))
                End If
                If type = &HA5 OrElse type = &HAD OrElse type = &H22 Then
                    p.NpgsqlDbType = NpgsqlDbType.Bytea
                    If b IsNot Nothing Then value = b
                Else
                    ' strings go untyped, so PostgreSQL infers the type from the context ('12' = int_column works)
                    p.NpgsqlDbType = NpgsqlDbType.Unknown
                    If b IsNot Nothing Then
                        Dim unicode = type = &HE7 OrElse type = &HEF OrElse type = &H63 OrElse type = &HF1
                        ' Varchar, char and text values are decoded as Latin-1 and their collation
                        ' bytes are ignored, where SQL Server uses the collation's code page.
                        value = If(unicode, Encoding.Unicode.GetString(b), Encoding.Latin1.GetString(b))
                    End If
                End If
        End Select
        p.Value = value
        Return p
    End Function

    Private Shared Function LegacyDateTime(r As TokenReader) As Date
        Dim days = r.I32()
        Dim ticks = r.U32()
        Return New Date(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Floor(ticks / 0.3 + 0.5))
    End Function

    Private Shared Function SmallDateTime(r As TokenReader) As Date
        Dim days = r.U16()
        Dim minutes = r.U16()
        Return New Date(1900, 1, 1).AddDays(days).AddMinutes(minutes)
    End Function

    Private Shared Function Money(r As TokenReader, n As Integer) As Decimal
        If n = 4 Then Return r.I32() / 10000D
        Dim high = CLng(r.I32())
        Dim low = CLng(r.U32())
        Return ((high << 32) Or low) / 10000D
    End Function

    Private Shared Function DecimalValue(r As TokenReader, n As Integer, scale As Integer) As Decimal
        Dim positive = r.U8() = 1
        Dim magnitude As New BigInteger(r.Take(n - 1), isUnsigned:=True, isBigEndian:=False)
        Dim digits = magnitude.ToString().PadLeft(scale + 1, "0"c)
        If scale > 0 Then digits = digits.Insert(digits.Length - scale, ".")
        ' A value beyond the range of .NET Decimal throws here, though SQL Server allows 38
        ' digits, and the whole RPC then fails with an error.
        Dim d = Decimal.Parse(digits, CultureInfo.InvariantCulture)
        Return If(positive, d, -d)
    End Function

    ''' <summary>Time of day in 10^-scale seconds, n bytes, as 100 ns ticks.</summary>
    Private Shared Function TimeTicks(r As TokenReader, n As Integer, scale As Integer) As Long
        Dim v = r.UN(n)
        For i = scale To 6
            v *= 10
        Next
        Return v
    End Function
End Class
