' Stand-in for Microsoft SQL Server (TDS 7.4 over SQLite): one session per client connection, speaking the
' TDS that Mono's System.Data.SqlClient uses and running the statements on its own SqliteConnection.
Imports System.Globalization
Imports System.Net.Sockets

''' <summary>
''' Each client connection gets its own SqliteConnection on the shared file. The session answers
''' prelogin, login, SQL batches, RPCs and transaction requests, and turns SQLite results into TDS
''' tokens typed only as int, bigint, float, datetime or nvarchar.
''' </summary>
Public Class TdsSession
    Private Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private ReadOnly _client As TcpClient, _net As NetworkStream, _db As SqliteConnection
    Private _tranId As Long
    ' SET XACT_ABORT ON: any error rolls back the open transaction and ends the batch.
    Private _xactAbort As Boolean

    Public Sub New(client As TcpClient, dbPath As String)
        _client = client : _net = client.GetStream() : _db = OpenDb(dbPath)
    End Sub

    ''' <summary>Opens the database with the SQLSERVER collation (case-insensitive, trailing spaces ignored).</summary>
    Public Shared Function OpenDb(path As String) As SqliteConnection
        Dim db As New SqliteConnection("Data Source=" & path & ";Pooling=False;Default Timeout=30")
        db.Open()
        db.CreateCollation("SQLSERVER", Function(a, b) String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), Inv, CompareOptions.IgnoreCase))
        db.CreateCollation("SQLDATE", AddressOf CompareDates)
        Exec(db, "PRAGMA journal_mode=WAL; PRAGMA busy_timeout=30000;")
        Return db
    End Function

    ''' <summary>Compares as dates when both texts read as dates (month before day, as under us_english), else as text.</summary>
    Private Shared Function CompareDates(a As String, b As String) As Integer
        Dim x, y As DateTime
        ' Texts that do not both read as dates are compared ordinally as text, where SQL Server
        ' would raise a conversion error.
        If DateTime.TryParse(a, Inv, DateTimeStyles.None, x) AndAlso DateTime.TryParse(b, Inv, DateTimeStyles.None, y) Then Return x.CompareTo(y)
        Return String.CompareOrdinal(a, b)
    End Function

    Public Shared Sub Exec(db As SqliteConnection, sql As String)
        Using cmd = db.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private ReadOnly Property InTransaction As Boolean
        Get
            Return SQLitePCL.raw.sqlite3_get_autocommit(_db.Handle) = 0
        End Get
    End Property

    Public Sub Run()
        Try
            Do
                Dim type As Byte, status As Byte
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                ' Reset-connection bit on a pooled connection's first request: drop the session's open transaction
                ' and its SET options.
                If (status And &H8) <> 0 Then
                    _xactAbort = False
                    If InTransaction Then Exec(_db, "ROLLBACK")
                End If
                Dim w As New BinaryWriter(New MemoryStream(), Encoding.Unicode)
                Select Case type
                    Case &H12 ' PRELOGIN: version 15.0.2000, encryption not supported
                        w.Write(New Byte() {0, 0, 11, 0, 6, 1, 0, 17, 0, 1, &HFF, 15, 0, 7, &HD0, 0, 0, 2})
                    Case &H10 ' LOGIN7: accepted as is
                        w.Write(New Byte() {&HE3, 8, 0, 7, 5}) : w.Write(Collation) : w.Write(CByte(0))
                        Dim prog = "Microsoft SQL Server"
                        w.Write(CByte(&HAD)) : w.Write(CUShort(10 + prog.Length * 2))
                        w.Write(New Byte() {1, &H74, 0, 0, 4}) : WriteB(w, prog) : w.Write(New Byte() {15, 0, 7, &HD0})
                        Done(w, &HFD, 0, 0, 0)
                    Case &H1 ' SQL batch: ALL_HEADERS, then the text
                        Dim skip = BitConverter.ToInt32(msg, 0)
                        Run(w, Encoding.Unicode.GetString(msg, skip, msg.Length - skip), Nothing, False)
                    Case &H3
                        Rpc(w, msg)
                    Case &HE
                        TransactionRequest(w, msg)
                End Select
                Send(CType(w.BaseStream, MemoryStream).ToArray())
            Loop
        Catch ex As IOException
        Catch ex As SocketException
        Finally
            _db.Dispose()
            _client.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim ms As New MemoryStream()
        Dim first = True
        Do
            Dim h = ReadExact(8)
            If h Is Nothing Then Return Nothing
            If first Then type = h(0) : status = h(1) : first = False
            Dim body = ReadExact(h(2) * 256 + h(3) - 8)
            If body Is Nothing Then Return Nothing
            ms.Write(body, 0, body.Length)
            If (h(1) And 1) <> 0 Then Return ms.ToArray()
        Loop
    End Function

    Private Function ReadExact(n As Integer) As Byte()
        Dim buf(n - 1) As Byte, got = 0
        While got < n
            Dim r = _net.Read(buf, got, n - got)
            If r = 0 Then Return Nothing
            got += r
        End While
        Return buf
    End Function

    Private Sub Send(payload As Byte())
        Dim pos = 0, id As Byte = 1
        Do
            ' Packets are cut at a fixed size whatever the login asked for, where SQL Server uses
            ' the negotiated size.
            Dim n = Math.Min(4088, payload.Length - pos)
            Dim last = pos + n = payload.Length
            Dim pkt(n + 7) As Byte
            pkt(0) = 4 : pkt(1) = If(last, 1, 0) : pkt(2) = CByte((n + 8) >> 8) : pkt(3) = CByte((n + 8) And &HFF) : pkt(6) = id
            Buffer.BlockCopy(payload, pos, pkt, 8, n)
            _net.Write(pkt, 0, pkt.Length)
            pos += n : id = CByte((id + 1) And &HFF)
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>sp_executesql (proc id 10): statement, declarations, then the values bound by @name.</summary>
    Private Sub Rpc(w As BinaryWriter, msg As Byte())
        Dim r As New BinaryReader(New MemoryStream(msg), Encoding.Unicode)
        r.BaseStream.Position = r.ReadInt32()
        Dim nameLen = r.ReadUInt16()
        ' The procedure name or id is discarded, so every RPC runs as sp_executesql, with its
        ' first value as the statement.
        If nameLen = &HFFFF Then r.ReadUInt16() Else r.ReadBytes(nameLen * 2)
        r.ReadUInt16()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While r.BaseStream.Position < msg.Length
            Dim name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            values.Add(New KeyValuePair(Of String, Object)(name, ReadValue(r)))
        End While
        Dim prms As New List(Of KeyValuePair(Of String, Object))
        ' The declarations are skipped, and OUTPUT parameters get no value back, unlike SQL
        ' Server.
        For k = 2 To values.Count - 1 : prms.Add(values(k)) : Next
        Run(w, CStr(values(0).Value), prms, True)
        w.Write(CByte(&H79)) : w.Write(0)
        Done(w, &HFE, 0, 0, 0)
    End Sub

    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim t = r.ReadByte()
        Select Case t
            Case &H26, &H6D, &H6F, &H68 ' INTN, FLTN, DATETIMN, BITN
                r.ReadByte()
                Dim len = r.ReadByte()
                If len = 0 Then Return Nothing
                Dim b = r.ReadBytes(len)
                Select Case t
                    Case &H26 : Return If(len = 1, CLng(b(0)), If(len = 2, CLng(BitConverter.ToInt16(b, 0)), If(len = 4, CLng(BitConverter.ToInt32(b, 0)), BitConverter.ToInt64(b, 0))))
                    Case &H6D : Return If(len = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H68 : Return CLng(b(0))
                    Case Else
                        ' Datetime parameters are bound as this text and decimal ones as Double,
                        ' not as the exact types SQL Server keeps.
                        Dim d = New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", Inv)
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                r.ReadByte() : r.ReadByte()
                Dim scale = r.ReadByte(), len = r.ReadByte()
                If len = 0 Then Return Nothing
                Dim sign = r.ReadByte()
                Dim mag(15) As Byte
                r.ReadBytes(len - 1).CopyTo(mag, 0)
                Dim v As New Decimal(BitConverter.ToInt32(mag, 0), BitConverter.ToInt32(mag, 4), BitConverter.ToInt32(mag, 8), sign = 0, scale)
                Return CDbl(v)
            Case &HE7 ' NVARCHAR, PLP when the max length is FFFF
                Dim max = r.ReadUInt16()
                r.ReadBytes(5)
                If max <> &HFFFF Then
                    Dim len = r.ReadUInt16()
                    Return If(len = &HFFFF, Nothing, Encoding.Unicode.GetString(r.ReadBytes(len)))
                End If
                If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
                Dim sb As New StringBuilder()
                Do
                    Dim chunk = r.ReadInt32()
                    If chunk = 0 Then Return sb.ToString()
                    sb.Append(Encoding.Unicode.GetString(r.ReadBytes(chunk)))
                Loop
            Case &H63 ' NTEXT
                r.ReadInt32() : r.ReadBytes(5)
                Dim len = r.ReadInt32()
                Return If(len = -1, Nothing, Encoding.Unicode.GetString(r.ReadBytes(len)))
        End Select
        Throw New NotSupportedException("parameter type 0x" & t.ToString("X2") & " is not supported")
    End Function

    ''' <summary>Transaction manager request: 5 begin, 7 commit, 8 rollback.</summary>
    Private Sub TransactionRequest(w As BinaryWriter, msg As Byte())
        Dim req = BitConverter.ToUInt16(msg, BitConverter.ToInt32(msg, 0))
        Try
            ' The isolation level and name in a begin request are ignored, and a begin inside an
            ' open transaction fails in SQLite instead of nesting as in SQL Server.
            If req = 5 Then
                Exec(_db, "BEGIN")
                _tranId += 1
                w.Write(New Byte() {&HE3, 11, 0, 8, 8}) : w.Write(_tranId) : w.Write(CByte(0))
            ElseIf req = 7 OrElse req = 8 Then
                If req = 7 Then
                    Exec(_db, "COMMIT")
                ElseIf InTransaction Then
                    Exec(_db, "ROLLBACK")
                End If
                w.Write(New Byte() {&HE3, 11, 0, CByte(If(req = 7, 9, 10)), 0, 8}) : w.Write(_tranId)
            End If
            Done(w, &HFD, 0, 0, 0)
        Catch ex As Exception
            ErrorToken(w, ex.Message)
            Done(w, &HFD, 2, 0, 0)
        End Try
    End Sub

    ''' <summary>Runs the statements of a batch, one result set or row count each. A constraint violation
    ''' ends only its statement, as in SQL Server; any other error, or any error under XACT_ABORT, ends the
    ''' batch and rolls back a transaction that the batch opened (under XACT_ABORT, any open transaction).</summary>
    Private Sub Run(w As BinaryWriter, sql As String, prms As List(Of KeyValuePair(Of String, Object)), inProc As Boolean)
        Dim doneToken As Byte = If(inProc, &HFF, &HFD)
        Dim wasInTransaction = InTransaction
        Dim stmts As List(Of String)
        Try
            stmts = TSql.Translate(sql)
        Catch ex As Exception
            ErrorToken(w, ex.Message) : Done(w, doneToken, 2, 0, 0)
            Return
        End Try
        If stmts.Count = 0 Then Done(w, doneToken, 0, 0, 0)
        For k = 0 To stmts.Count - 1
            Dim more As UShort = If(inProc OrElse k < stmts.Count - 1, 1US, 0US)
            Dim part As New BinaryWriter(New MemoryStream(), Encoding.Unicode)
            ' Other SET statements go to SQLite, which has no SET statement, so they fail and end
            ' the batch.
            Dim setting = Regex.Match(stmts(k), "^SET\s+XACT_ABORT\s+(ON|OFF)$", RegexOptions.IgnoreCase)
            If setting.Success Then
                _xactAbort = setting.Groups(1).Value.ToUpperInvariant() = "ON"
                Done(w, doneToken, more, 0, 0)
                Continue For
            End If
            Try
                Using cmd = _db.CreateCommand()
                    cmd.CommandText = stmts(k)
                    If prms IsNot Nothing Then
                        For Each p In prms : cmd.Parameters.AddWithValue(p.Key, If(p.Value, DBNull.Value)) : Next
                    End If
                    Using rd = cmd.ExecuteReader()
                        If rd.FieldCount > 0 Then
                            Dim n = ResultSet(part, rd)
                            Done(part, doneToken, &H10US Or more, &HC1, n)
                        Else
                            Dim verb = Array.IndexOf({"INSERT", "DELETE", "UPDATE"}, Regex.Match(stmts(k), "^\w+").Value.ToUpperInvariant())
                            If verb >= 0 Then Done(part, doneToken, &H10US Or more, CUShort(&HC3 + verb), rd.RecordsAffected) Else Done(part, doneToken, more, 0, 0)
                        End If
                    End Using
                End Using
                w.Write(CType(part.BaseStream, MemoryStream).ToArray())
            Catch ex As Exception
                Dim statementOnly = Not _xactAbort AndAlso TypeOf ex Is SqliteException AndAlso CType(ex, SqliteException).SqliteErrorCode = 19
                If Not statementOnly AndAlso (_xactAbort OrElse Not wasInTransaction) AndAlso InTransaction Then Exec(_db, "ROLLBACK")
                ErrorToken(w, ex.Message)
                Done(w, doneToken, If(statementOnly, 2US Or more, 2US), 0, 0)
                If Not statementOnly Then Exit For
            End Try
        Next
    End Sub

    ''' <summary>COLMETADATA and ROWs of a result; columns typed from the declared types, or from the values
    ''' for expression columns. Returns the row count.</summary>
    Private Shared Function ResultSet(w As BinaryWriter, rd As SqliteDataReader) As Integer
        Dim n = rd.FieldCount
        Dim kinds(n - 1) As String
        For i = 0 To n - 1
            Dim decl = rd.GetDataTypeName(i)
            ' Only the broad declared type is kept, so decimal and money columns come back as
            ' float and bit columns as int.
            kinds(i) = If(Array.IndexOf({"INTEGER", "REAL", "TEXT", "BLOB"}, decl) >= 0, "", Kind(decl.ToLowerInvariant()))
        Next
        Dim rows As New List(Of Object())
        While rd.Read()
            Dim v(n - 1) As Object
            rd.GetValues(v)
            rows.Add(v)
        End While
        w.Write(CByte(&H81)) : w.Write(CUShort(n))
        For i = 0 To n - 1
            Dim col = i
            If kinds(i) = "" Then
                Dim vals = rows.Select(Function(x) x(col)).Where(Function(x) x IsNot DBNull.Value).ToList()
                ' Expression columns are typed from the returned values, and an all-null one as
                ' nvarchar, where SQL Server types them from the query alone.
                kinds(i) = If(vals.Count = 0 OrElse vals.Any(Function(x) TypeOf x IsNot Long AndAlso TypeOf x IsNot Double), "nvarchar",
                              If(vals.Any(Function(x) TypeOf x Is Double), "float",
                              If(vals.All(Function(x) CLng(x) >= Integer.MinValue AndAlso CLng(x) <= Integer.MaxValue), "int", "bigint")))
            End If
            If kinds(i) = "nvarchar" AndAlso rows.Any(Function(x) x(col) IsNot DBNull.Value AndAlso Convert.ToString(x(col), Inv).Length > 4000) Then kinds(i) = "max"
            w.Write(0) : w.Write(CUShort(1))
            Select Case kinds(i)
                Case "int" : w.Write(New Byte() {&H26, 4})
                Case "bigint" : w.Write(New Byte() {&H26, 8})
                Case "float" : w.Write(New Byte() {&H6D, 8})
                Case "datetime" : w.Write(New Byte() {&H6F, 8})
                Case "max" : w.Write(New Byte() {&HE7, &HFF, &HFF}) : w.Write(Collation)
                Case Else : w.Write(New Byte() {&HE7, &H40, &H1F}) : w.Write(Collation)
            End Select
            WriteB(w, rd.GetName(i))
        Next
        For Each row In rows
            w.Write(CByte(&HD1))
            For i = 0 To n - 1
                Dim v = row(i)
                If v Is DBNull.Value Then
                    Select Case kinds(i)
                        Case "max" : w.Write(ULong.MaxValue)
                        Case "nvarchar" : w.Write(UShort.MaxValue)
                        Case Else : w.Write(CByte(0))
                    End Select
                    Continue For
                End If
                Select Case kinds(i)
                    Case "int" : w.Write(CByte(4)) : w.Write(Convert.ToInt32(v, Inv))
                    Case "bigint" : w.Write(CByte(8)) : w.Write(Convert.ToInt64(v, Inv))
                    Case "float" : w.Write(CByte(8)) : w.Write(Convert.ToDouble(v, Inv))
                    Case "datetime"
                        Dim d = DateTime.Parse(Convert.ToString(v, Inv), Inv)
                        Dim ticks = CLng(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                        w.Write(CByte(8)) : w.Write(CInt((d.Date - New DateTime(1900, 1, 1)).TotalDays + ticks \ 25920000)) : w.Write(CUInt(ticks Mod 25920000))
                    Case "max"
                        Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, Inv))
                        w.Write(CULng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0)
                    Case Else
                        Dim b = Encoding.Unicode.GetBytes(Convert.ToString(v, Inv))
                        w.Write(CUShort(b.Length)) : w.Write(b)
                End Select
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>The TDS type for a declared column type.</summary>
    Private Shared Function Kind(decl As String) As String
        If decl.Contains("bigint") Then Return "bigint"
        If decl.Contains("int") OrElse decl.Contains("bit") Then Return "int"
        If Regex.IsMatch(decl, "float|real|decimal|numeric|money|double") Then Return "float"
        If decl.Contains("date") OrElse decl.Contains("time") Then Return "datetime"
        Return "nvarchar"
    End Function

    Private Shared Sub Done(w As BinaryWriter, token As Byte, status As UShort, curCmd As UShort, count As Long)
        w.Write(token) : w.Write(status) : w.Write(curCmd) : w.Write(count)
    End Sub

    Private Shared Sub ErrorToken(w As BinaryWriter, message As String)
        Dim server = "SqlServerStandIn"
        w.Write(CByte(&HAA)) : w.Write(CUShort(4 + 1 + 1 + 2 + message.Length * 2 + 1 + server.Length * 2 + 1 + 4))
        w.Write(50000) : w.Write(CByte(1)) : w.Write(CByte(16))
        w.Write(CUShort(message.Length)) : w.Write(Encoding.Unicode.GetBytes(message))
        WriteB(w, server) : WriteB(w, "") : w.Write(1)
    End Sub

    Private Shared Sub WriteB(w As BinaryWriter, s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
End Class
