' Stand-in for Microsoft SQL Server, for 014_RalmeRel (README: "Stand-ins in stubs/").
' Listens on 127.0.0.1 and speaks the part of the TDS protocol (7.4) that System.Data.SqlClient
' uses: pre-login without encryption, login (any SQL login is accepted), SQL batches, RPC calls
' (sp_executesql with parameters, stored procedures), transactions, result sets, row counts, messages and errors.
' Each batch runs on a SQLite database through TSqlEngine.
'
'   mono SqlServer.exe <port> <database file> [seed script]
'
' The seed script runs once when the database file does not exist yet. The stand-in ends when its
' standard input closes, so whoever starts it holds that open and it ends with them.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: SqlServer.exe <port> <database file> [seed script]")
            Environment.Exit(2)
        End If
        Dim dbFile As String = Path.GetFullPath(args(1))
        If Not File.Exists(dbFile) AndAlso args.Length > 2 Then
            Dim seed As New TSqlEngine(dbFile, Path.GetFileNameWithoutExtension(dbFile))
            For Each batch As String In RegularExpressions.Regex.Split(File.ReadAllText(args(2)), "^\s*GO\s*$", RegularExpressions.RegexOptions.Multiline)
                For Each result As SqlResult In seed.Run(batch, Nothing)
                    If result.IsError Then Console.Error.WriteLine("seed: " & result.Message)
                Next
            Next
            seed.Close()
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," & args(0) & " (" & dbFile & ")")
        Dim watch As New Thread(Sub()
                                    Console.In.ReadToEnd()
                                    Environment.Exit(0)
                                End Sub)
        watch.IsBackground = True
        watch.Start()
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Call New TdsSession(client, dbFile).Run())
            t.IsBackground = True
            t.Start()
        End While
    End Sub

End Module

''' <summary>One client connection: reads TDS messages and answers them.</summary>
Friend Class TdsSession
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly dbFile As String
    Private engine As TSqlEngine
    Private packetSize As Integer = 4096
    Private ReadOnly Shared Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New(c As TcpClient, db As String)
        client = c
        stream = c.GetStream()
        dbFile = db
    End Sub

    Public Sub Run()
        Try
            While True
                Dim type As Integer
                Dim data() As Byte = ReadMessage(type)
                If data Is Nothing Then Exit While
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : Login(data)
                    Case &H1 : Batch(data)
                    Case &H3 : Rpc(data)
                    Case &HE : Transaction(data)
                    Case &H6
                        Dim w As New TdsWriter
                        w.Done(&HFD, &H20, 0)
                        Send(w)
                    ' Message types not handled above, such as bulk load, get error 40000 here
                    ' instead of being processed as SQL Server would.
                    Case Else
                        Dim w As New TdsWriter
                        w.ErrorToken(40000, "The SQL Server stand-in does not handle TDS message type " & type)
                        w.Done(&HFD, 2, 0)
                        Send(w)
                End Select
            End While
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            If engine IsNot Nothing Then engine.Close()
            client.Close()
        End Try
    End Sub

    ''' <summary>Reads packets up to the end of one message; Nothing when the client has gone.</summary>
    Private Function ReadMessage(ByRef type As Integer) As Byte()
        Dim ms As New MemoryStream
        Do
            Dim header(7) As Byte
            If Not ReadFull(header, 8) Then Return Nothing
            type = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim body(length - 9) As Byte
            If Not ReadFull(body, length - 8) Then Return Nothing
            ms.Write(body, 0, length - 8)
            If (header(1) And 1) = 1 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Function ReadFull(buf() As Byte, count As Integer) As Boolean
        Dim got As Integer = 0
        While got < count
            Dim n As Integer = stream.Read(buf, got, count - got)
            If n <= 0 Then Return False
            got += n
        End While
        Return True
    End Function

    ''' <summary>Sends a tabular-result message, split into packets.</summary>
    Private Sub Send(w As TdsWriter)
        Dim data() As Byte = w.ToArray()
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n As Integer = Math.Min(packetSize - 8, data.Length - pos)
            Dim last As Boolean = pos + n >= data.Length
            ' The SPID field of every packet is 0, whereas SQL Server puts the session's ID there.
            Dim header() As Byte = {4, CByte(If(last, 1, 0)), CByte((n + 8) >> 8), CByte((n + 8) And 255), 0, 0, CByte(id And 255), 0}
            stream.Write(header, 0, 8)
            stream.Write(data, pos, n)
            pos += n
            id += 1
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    Private Sub PreLogin()
        ' Options: VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS.
        Dim opts() As Byte = {0, 1, 2, 3, 4}
        Dim values()() As Byte = {New Byte() {12, 0, 0, 0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0, 0, 0, 0}, New Byte() {0}}
        Dim w As New TdsWriter
        Dim offset As Integer = opts.Length * 5 + 1
        For i As Integer = 0 To opts.Length - 1
            w.Byte1(opts(i))
            w.Byte1(offset >> 8) : w.Byte1(offset And 255)
            w.Byte1(values(i).Length >> 8) : w.Byte1(values(i).Length And 255)
            offset += values(i).Length
        Next
        w.Byte1(&HFF)
        For Each v As Byte() In values
            w.Bytes(v)
        Next
        Send(w)
    End Sub

    Private Sub Login(data() As Byte)
        packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(data, 8)))
        Dim dbOffset As Integer = BitConverter.ToUInt16(data, 68)
        Dim dbLength As Integer = BitConverter.ToUInt16(data, 70)
        Dim database As String = Encoding.Unicode.GetString(data, dbOffset, dbLength * 2)
        ' An empty database name falls back to the database file's name, not to the login's
        ' default database as on SQL Server.
        If database = "" Then database = Path.GetFileNameWithoutExtension(dbFile)
        engine = New TSqlEngine(dbFile, database)
        Dim w As New TdsWriter
        w.EnvChange(1, database, "master")
        w.EnvChangeBytes(7, Collation)
        w.LoginAck()
        w.EnvChange(4, packetSize.ToString, "4096")
        w.Done(&HFD, 0, 0)
        Send(w)
    End Sub

    Private Sub Batch(data() As Byte)
        Dim pos As Integer = BitConverter.ToInt32(data, 0)     'skip ALL_HEADERS
        Dim sql As String = Encoding.Unicode.GetString(data, pos, data.Length - pos)
        Dim w As New TdsWriter
        WriteResults(w, engine.Run(sql, Nothing), &HFD)
        w.Done(&HFD, 0, 0)
        Send(w)
    End Sub

    ''' <summary>Transaction manager request: begin (5), commit (7) or roll back (8) the session's transaction.</summary>
    Private Sub Transaction(data() As Byte)
        Dim request As Integer = BitConverter.ToUInt16(data, BitConverter.ToInt32(data, 0))     'after ALL_HEADERS
        Dim w As New TdsWriter
        Try
            Select Case request
                Case 5
                    engine.Execute("BEGIN")
                    ' Every transaction gets the same descriptor 1, unlike SQL Server, which gives
                    ' each transaction its own.
                    w.EnvChangeBytes(8, BitConverter.GetBytes(1L))                                'the transaction descriptor
                Case 7
                    engine.Execute("COMMIT")
                    w.EnvChangeBytes(9, New Byte() {})
                Case 8
                    engine.Execute("ROLLBACK")
                    w.EnvChangeBytes(10, New Byte() {})
                Case Else
                    Throw New NotSupportedException("The SQL Server stand-in does not handle transaction request " & request)
            End Select
            w.Done(&HFD, 0, 0)
        Catch ex As Exception
            w.ErrorToken(50000, ex.Message)
            w.Done(&HFD, 2, 0)
        End Try
        Send(w)
    End Sub

    ''' <summary>RPC: sp_executesql (id 10 or by name) or a stored procedure by name.</summary>
    Private Sub Rpc(data() As Byte)
        Dim r As New TdsReader(data)
        r.Pos = BitConverter.ToInt32(data, 0)
        Dim w As New TdsWriter
        While r.Pos < data.Length
            Dim nameLength As Integer = r.ReadUShort()
            Dim procName As String
            If nameLength = &HFFFF Then
                ' Special procedure IDs other than 10 become the name ?, which then goes to
                ' CallProcedure, whereas SQL Server knows a set of such IDs, such as sp_prepare
                ' and sp_execute.
                procName = If(r.ReadUShort() = 10, "sp_executesql", "?")
            Else
                procName = r.UnicodeString(nameLength)
            End If
            r.ReadUShort()                                          'option flags
            Dim params As New List(Of KeyValuePair(Of String, Object))
            While r.Pos < data.Length AndAlso data(r.Pos) <> &H80 AndAlso data(r.Pos) <> &HFF
                Dim name As String = r.UnicodeString(r.Byte1())
                r.Byte1()                                       'status flags
                params.Add(New KeyValuePair(Of String, Object)(name, r.TypedValue()))
            End While
            If r.Pos < data.Length Then r.Pos += 1              'batch separator
            Dim results As List(Of SqlResult)
            If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                ' For sp_executesql the second parameter, the declaration list, is skipped, so
                ' declared types and OUTPUT markers are ignored, and no output parameter values
                ' are sent back as SQL Server would send them.
                For Each p In params.Skip(2)
                    vars(p.Key) = p.Value
                Next
                results = engine.Run(CStr(params(0).Value), vars)
            Else
                results = engine.CallProcedure(procName, params)
            End If
            WriteResults(w, results, &HFF)
            w.Byte1(&H79) : w.Int4(If(results.Any(Function(x) x.IsError), -6, 0))
            w.Done(&HFE, If(results.Any(Function(x) x.IsError), 2, 0), 0)
        End While
        Send(w)
    End Sub

    Private Sub WriteResults(w As TdsWriter, results As List(Of SqlResult), doneToken As Integer)
        For Each result As SqlResult In results
            If result.IsError Then
                w.ErrorToken(result.Number, result.Message)
                w.Done(doneToken, &H2 Or &H1, 0)
            ElseIf result.Message IsNot Nothing Then
                w.InfoToken(result.Message)
                w.Done(doneToken, &H1, 0)
            ElseIf result.Columns IsNot Nothing Then
                w.Table(result)
                w.Done(doneToken, &H10 Or &H1, result.Rows.Count, &HC1)
            Else
                w.Done(doneToken, &H10 Or &H1, result.RowCount)
            End If
        Next
    End Sub

End Class

''' <summary>Builds the tokens of a tabular-result message.</summary>
Friend Class TdsWriter
    Private ReadOnly ms As New MemoryStream
    Private Shared ReadOnly Collation() As Byte = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Public Function ToArray() As Byte()
        Return ms.ToArray()
    End Function
    Public Sub Byte1(b As Integer)
        ms.WriteByte(CByte(b And 255))
    End Sub
    Public Sub Bytes(b() As Byte)
        ms.Write(b, 0, b.Length)
    End Sub
    Public Sub UShort2(v As Integer)
        Bytes(BitConverter.GetBytes(CUShort(v And &HFFFF)))
    End Sub
    Public Sub Int4(v As Integer)
        Bytes(BitConverter.GetBytes(v))
    End Sub
    Public Sub BVarChar(s As String)
        Byte1(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    Public Sub USVarChar(s As String)
        UShort2(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>A token with a USHORT length before its body.</summary>
    Private Sub Token(type As Integer, body As TdsWriter)
        Byte1(type)
        Dim b() As Byte = body.ToArray()
        UShort2(b.Length)
        Bytes(b)
    End Sub

    Public Sub EnvChange(type As Integer, newValue As String, oldValue As String)
        Dim b As New TdsWriter
        b.Byte1(type) : b.BVarChar(newValue) : b.BVarChar(oldValue)
        Token(&HE3, b)
    End Sub
    Public Sub EnvChangeBytes(type As Integer, newValue() As Byte)
        Dim b As New TdsWriter
        b.Byte1(type) : b.Byte1(newValue.Length) : b.Bytes(newValue) : b.Byte1(0)
        Token(&HE3, b)
    End Sub
    Public Sub LoginAck()
        Dim b As New TdsWriter
        b.Byte1(1)
        b.Bytes(New Byte() {&H74, 0, 0, 4})
        b.BVarChar("SQL Server stand-in")
        b.Bytes(New Byte() {12, 0, 0, 0})
        Token(&HAD, b)
    End Sub
    Private Sub Message(type As Integer, number As Integer, cls As Integer, text As String)
        Dim b As New TdsWriter
        b.Int4(number) : b.Byte1(1) : b.Byte1(cls)
        b.USVarChar(text) : b.BVarChar("SqlServerStandIn") : b.BVarChar("") : b.Int4(1)
        Token(type, b)
    End Sub
    Public Sub ErrorToken(number As Integer, text As String)
        Message(&HAA, number, 16, text)
    End Sub
    Public Sub InfoToken(text As String)
        Message(&HAB, 0, 0, text)
    End Sub
    ''' <summary>DONE, DONEPROC or DONEINPROC; the client counts rows only after a command other than SELECT (0xC1).</summary>
    Public Sub Done(token As Integer, status As Integer, count As Long, Optional command As Integer = &HC3)
        Byte1(token) : UShort2(status) : UShort2(command) : Bytes(BitConverter.GetBytes(count))
    End Sub

    ''' <summary>COLMETADATA and the ROW tokens of one result set.</summary>
    Public Sub Table(result As SqlResult)
        Byte1(&H81)
        UShort2(result.Columns.Count)
        For Each col As SqlColumn In result.Columns
            Int4(0) : UShort2(1)
            Select Case col.Kind
                Case ColumnKind.Int : Byte1(&H26) : Byte1(col.Size)
                Case ColumnKind.Bit : Byte1(&H68) : Byte1(1)
                Case ColumnKind.Float : Byte1(&H6D) : Byte1(8)
                Case ColumnKind.DateTime : Byte1(&H6F) : Byte1(8)
                Case Else
                    ' Only four column kinds get their own TDS type, and every other kind goes out
                    ' as NVARCHAR text, where SQL Server would send the column's own type.
                    Byte1(&HE7) : UShort2(If(col.Size > 4000, &HFFFF, 8000)) : Bytes(Collation)
            End Select
            BVarChar(col.Name)
        Next
        For Each row As Object() In result.Rows
            Byte1(&HD1)
            For i As Integer = 0 To result.Columns.Count - 1
                Value(result.Columns(i), row(i))
            Next
        Next
    End Sub

    Private Sub Value(col As SqlColumn, v As Object)
        Dim isNull As Boolean = v Is Nothing OrElse IsDBNull(v)
        Select Case col.Kind
            Case ColumnKind.Int
                If isNull Then Byte1(0) : Return
                Byte1(col.Size)
                If col.Size = 8 Then Bytes(BitConverter.GetBytes(Convert.ToInt64(v))) Else Int4(Convert.ToInt32(v))
            Case ColumnKind.Bit
                If isNull Then Byte1(0) : Return
                Byte1(1) : Byte1(If(Convert.ToInt64(v) <> 0, 1, 0))
            Case ColumnKind.Float
                If isNull Then Byte1(0) : Return
                Byte1(8) : Bytes(BitConverter.GetBytes(Convert.ToDouble(v)))
            Case ColumnKind.DateTime
                If isNull Then Byte1(0) : Return
                Dim d As DateTime = TSqlEngine.ToDate(v)
                Byte1(8)
                Int4(CInt((d.Date - Epoch).TotalDays))
                Bytes(BitConverter.GetBytes(CUInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))))
            Case Else
                If col.Size > 4000 Then
                    If isNull Then Bytes(BitConverter.GetBytes(ULong.MaxValue)) : Return
                    Dim b() As Byte = Encoding.Unicode.GetBytes(TSqlEngine.ToText(v))
                    Bytes(BitConverter.GetBytes(CULng(b.Length)))
                    If b.Length > 0 Then Int4(b.Length) : Bytes(b)
                    Int4(0)
                Else
                    If isNull Then UShort2(&HFFFF) : Return
                    Dim b() As Byte = Encoding.Unicode.GetBytes(TSqlEngine.ToText(v))
                    UShort2(b.Length) : Bytes(b)
                End If
        End Select
    End Sub

End Class

''' <summary>Reads the parameters of an RPC request.</summary>
Friend Class TdsReader
    Private ReadOnly data() As Byte
    Public Pos As Integer
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1)

    Public Sub New(d() As Byte)
        data = d
    End Sub
    Public Function Byte1() As Integer
        Pos += 1
        Return data(Pos - 1)
    End Function
    Public Function ReadUShort() As Integer
        Pos += 2
        Return BitConverter.ToUInt16(data, Pos - 2)
    End Function
    Private Function Take(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Array.Copy(data, Pos, b, 0, n)
        Pos += n
        Return b
    End Function
    Public Function UnicodeString(chars As Integer) As String
        Return Encoding.Unicode.GetString(Take(chars * 2))
    End Function

    ''' <summary>TYPE_INFO followed by the value; NULL gives DBNull.</summary>
    Public Function TypedValue() As Object
        Dim type As Integer = Byte1()
        Select Case type
            Case &H26, &H68, &H6D, &H6F, &H24, &H6E         'INTN, BITN, FLTN, DATETIMN, GUID, MONEYN
                Byte1()
                Dim n As Integer = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim b() As Byte = Take(n)
                Select Case type
                    Case &H26 : Return If(n = 1, CLng(b(0)), If(n = 2, CLng(BitConverter.ToInt16(b, 0)), If(n = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H68 : Return CLng(b(0))
                    Case &H6D : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H24 : Return New Guid(b).ToString
                    Case &H6E
                        ' MONEY parameters come back as Double rather than as an exact decimal
                        ' value.
                        If n = 4 Then Return BitConverter.ToInt32(b, 0) / 10000.0
                        Return ((CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)) / 10000.0
                    Case Else
                        If n = 4 Then Return Epoch.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return Epoch.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) / 0.3)
                End Select
            Case &H30, &H34, &H38, &H7F, &H32, &H3E, &H3B   'fixed INT1/2/4/8, BIT, FLT8, FLT4
                Dim n As Integer = If(type = &H30 Or type = &H32, 1, If(type = &H34, 2, If(type = &H38 Or type = &H3B, 4, 8)))
                Dim b() As Byte = Take(n)
                If type = &H3E Then Return BitConverter.ToDouble(b, 0)
                If type = &H3B Then Return CDbl(BitConverter.ToSingle(b, 0))
                Return If(n = 1, CLng(b(0)), If(n = 2, CLng(BitConverter.ToInt16(b, 0)), If(n = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
            Case &H6A, &H6C                                 'DECIMALN, NUMERICN
                Byte1()
                Byte1()
                Dim scale As Integer = Byte1()
                Dim n As Integer = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim sign As Integer = Byte1()
                Dim b() As Byte = Take(n - 1)
                Dim mag As New System.Numerics.BigInteger(b.Concat(New Byte() {0}).ToArray())
                ' DECIMAL and NUMERIC parameters come back as Double, so digits beyond Double's
                ' precision are lost, whereas SQL Server keeps the exact value.
                Dim d As Double = CDbl(mag) / Math.Pow(10, scale)
                Return If(sign = 1, d, -d)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD         'NVARCHAR, VARCHAR, NCHAR, CHAR, VARBINARY, BINARY
                Dim maxLength As Integer = ReadUShort()
                If type <> &HA5 And type <> &HAD Then Take(5)
                Dim b() As Byte
                If maxLength = &HFFFF Then
                    Dim total As ULong = BitConverter.ToUInt64(Take(8), 0)
                    If total = ULong.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
                        If chunk = 0 Then Exit Do
                        ms.Write(Take(chunk), 0, chunk)
                    Loop
                    b = ms.ToArray()
                Else
                    Dim n As Integer = ReadUShort()
                    If n = &HFFFF Then Return DBNull.Value
                    b = Take(n)
                End If
                If type = &HE7 Or type = &HEF Then Return Encoding.Unicode.GetString(b)
                If type = &HA5 Or type = &HAD Then Return b
                ' Non-Unicode strings are decoded as Latin-1 (code page 28591) whatever the
                ' collation, whereas SQL Server uses the collation's code page.
                Return Encoding.GetEncoding(28591).GetString(b)
            Case &H2A, &H28, &H29                           'DATETIME2N, DATEN, TIMEN
                Dim scale As Integer = If(type = &H28, 0, Byte1())
                Dim n As Integer = Byte1()
                If n = 0 Then Return DBNull.Value
                Dim b() As Byte = Take(n)
                Dim timeLength As Integer = If(type = &H28, 0, If(type = &H29, n, n - 3))
                Dim ticks As Long = 0
                For i As Integer = timeLength - 1 To 0 Step -1
                    ticks = ticks * 256 + b(i)
                Next
                Dim time As TimeSpan = TimeSpan.FromTicks(CLng(ticks * Math.Pow(10, 7 - scale)))
                If type = &H29 Then Return time
                Dim days As Integer = b(timeLength) Or (CInt(b(timeLength + 1)) << 8) Or (CInt(b(timeLength + 2)) << 16)
                Return New DateTime(1, 1, 1).AddDays(days).Add(time)
            Case Else
                ' Parameter types not listed above, such as XML, SQL_VARIANT or table-valued
                ' parameters, raise NotSupportedException, although SQL Server accepts them.
                Throw New NotSupportedException("parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

End Class
