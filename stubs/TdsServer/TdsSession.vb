' Stand-in for SQL Server for this project's tries and tests: one client connection (login, batches, RPC, transactions).
Imports NpgsqlTypes
Imports Npgsql.PostgresTypes

Public Class TsqlError
    Inherits Exception
    Public Number As Integer
    Public Severity As Integer
    Public Sub New(number As Integer, msg As String, Optional severity As Integer = 16)
        MyBase.New(msg)
        Me.Number = number : Me.Severity = severity
    End Sub
End Class

Public Class PgVar
    Public Value As Object = DBNull.Value
    Public Type As NpgsqlDbType = NpgsqlDbType.Unknown
    Public PgType As String = "citext"
End Class

Public Class TdsSession
    Private ReadOnly client As TcpClient
    Private ns As NetworkStream
    Private pg As NpgsqlConnection
    Private packetSize As Integer = 4096
    Private tdsVersion As UInteger = &H74000004UI
    Private tranCount As Integer
    Private txId As Long
    Private rowCount As Long
    Private noCount As Boolean
    Private inRpc As Boolean
    Private batchText As String = ""
    Private dbName As String = ""
    Private ReadOnly out As New TdsOut
    Private Shared txCounter As Long
    Private Shared ReadOnly supported As New HashSet(Of String)

    Public Sub New(c As TcpClient)
        client = c
    End Sub

    Public Sub Run()
        Try
            client.NoDelay = True
            ns = client.GetStream()
            Do
                Dim m = TdsOut.ReadMessage(ns)
                If m Is Nothing Then Exit Do
                Select Case m.Type
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(m) Then Exit Do
                    Case &H1, &H3, &HE
                        ' Either reset-connection flag only rolls back an open transaction here.
                        ' SQL Server also resets SET options and other session state. With the
                        ' skip-transaction flag (0x10), SQL Server keeps the transaction, which
                        ' this code rolls back as well.
                        If (m.Status And &H18) <> 0 AndAlso tranCount > 0 Then RollbackAll()
                        If m.Type = &H1 Then Batch(m) Else If m.Type = &H3 Then Rpc(m) Else TransMgr(m)
                    Case &H6
                        out.Done(&HFD, &H20, 0, 0) : out.Send(ns, packetSize)
                    Case Else
                        Log("unknown packet type " & m.Type)
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Log("session error: " & ex.ToString())
        Finally
            Try
                If pg IsNot Nothing Then pg.Dispose()
            Catch
            End Try
            client.Close()
        End Try
    End Sub

    ' ------------------------------------------------------------------ login
    Private Sub PreLogin()
        Dim t As New TdsOut
        Dim opts = {(0, 6), (1, 1), (2, 1), (3, 4), (4, 1)}
        Dim off = opts.Length * 5 + 1
        For Each o In opts
            t.B(o.Item1) : t.B(off >> 8) : t.B(off And &HFF) : t.B(0) : t.B(o.Item2)
            off += o.Item2
        Next
        t.B(&HFF)
        t.Bytes({15, 0, &H7, &HD0, 0, 0}) ' version
        t.B(2)                              ' encryption not supported
        t.B(0)                              ' instance
        t.I32(0)                            ' thread id
        t.B(0)                              ' MARS off
        t.Send(ns, packetSize)
    End Sub

    Private Function Login(m As TdsMessage) As Boolean
        Dim d = New TdsIn(m.Data)
        d.P = 4 : tdsVersion = d.U32()
        Dim ps = CInt(d.U32())
        If ps >= 512 AndAlso ps <= 32767 Then packetSize = ps
        Dim field = Function(idx As Integer) As String
                        Dim off = BitConverter.ToUInt16(m.Data, 36 + idx * 4)
                        Dim len = BitConverter.ToUInt16(m.Data, 38 + idx * 4)
                        Return d.UnicodeAt(off, len)
                    End Function
        Dim host = field(0), user = field(1), app = field(3), db = field(8)
        Dim pwOff = BitConverter.ToUInt16(m.Data, 44), pwLen = BitConverter.ToUInt16(m.Data, 46)
        Dim pw(pwLen * 2 - 1) As Byte
        For k = 0 To pw.Length - 1
            Dim b = m.Data(pwOff + k) Xor &HA5
            pw(k) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim password = Encoding.Unicode.GetString(pw)
        dbName = If(String.IsNullOrEmpty(db), "master", db)
        ' The login name and any named database are lowercased and handed to PostgreSQL, which
        ' checks the login and password; no SQL Server login is involved. An empty database name
        ' or master opens DefaultDb.
        Dim pgDb = If(String.IsNullOrEmpty(db) OrElse db.Equals("master", StringComparison.OrdinalIgnoreCase), DefaultDb, db.ToLowerInvariant())
        Dim csb As New NpgsqlConnectionStringBuilder With {
            .Host = PgHost, .Port = PgPort, .Username = user.ToLowerInvariant(), .Password = password, .Database = pgDb,
            .ApplicationName = If(String.IsNullOrEmpty(app), "", app), .Pooling = False, .Timeout = 30, .CommandTimeout = 0}
        Try
            pg = New NpgsqlConnection(csb.ConnectionString)
            pg.Open()
            EnsureSupport(pgDb)
            Using c As New NpgsqlCommand("SET DateStyle = 'ISO, MDY'", pg)
                c.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Dim msg = $"Login failed for user '{user}'."
            Dim num = 18456
            Dim pe = TryCast(ex, PostgresException)
            If pe IsNot Nothing AndAlso pe.SqlState = "3D000" Then
                num = 4060 : msg = $"Cannot open database ""{db}"" requested by the login. The login failed."
            End If
            Log($"login failed ({user}, {db}): {ex.Message}")
            out.Message(True, num, 14, msg)
            out.Done(&HFD, 2, 0, 0)
            out.Send(ns, packetSize)
            Return False
        End Try
        Log($"login {user} db={pgDb} app={app} host={host} pid={pg.ProcessID}")
        out.EnvChange(1, dbName, "master")
        out.Message(False, 5701, 0, $"Changed database context to '{dbName}'.", 2)
        out.EnvChangeBytes(7, Program.Collation, New Byte() {})
        out.EnvChange(2, "us_english", "")
        out.Message(False, 5703, 0, "Changed language setting to us_english.")
        out.LoginAck(If(tdsVersion >= &H74000004UI, &H74000004UI, tdsVersion))
        out.EnvChange(4, packetSize.ToString(), "4096")
        out.Done(&HFD, 0, 0, 0)
        out.Send(ns, packetSize)
        Return True
    End Function

    Private Sub EnsureSupport(db As String)
        SyncLock supported
            If supported.Contains(db) Then Return
            Dim ok As Boolean
            Using c As New NpgsqlCommand("SELECT to_regclass('public.mssql_triggers') IS NOT NULL AND to_regclass('sys.sysprocesses') IS NOT NULL AND to_regtype('public.mssql_bit') IS NOT NULL", pg)
                ok = CBool(c.ExecuteScalar())
            End Using
            If Not ok Then
                Log("applying " & SupportSqlPath & " to " & db)
                Using c As New NpgsqlCommand(File.ReadAllText(SupportSqlPath), pg)
                    c.ExecuteNonQuery()
                End Using
                pg.ReloadTypes() ' citext and the domains are new to this connection's type cache
            End If
            supported.Add(db)
        End SyncLock
    End Sub

    ' ------------------------------------------------------------------ requests
    Private Shared Sub SkipAllHeaders(d As TdsIn)
        If d.D.Length >= 4 Then
            Dim total = BitConverter.ToInt32(d.D, 0)
            If total >= 4 AndAlso total <= d.D.Length AndAlso total < 1024 Then d.P = total
        End If
    End Sub

    Private Sub Batch(m As TdsMessage)
        Dim d As New TdsIn(m.Data)
        SkipAllHeaders(d)
        Dim text = Encoding.Unicode.GetString(m.Data, d.P, m.Data.Length - d.P)
        inRpc = False
        RunBatch(text, New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase))
        out.Send(ns, packetSize)
    End Sub

    Private Sub Rpc(m As TdsMessage)
        Dim d As New TdsIn(m.Data)
        SkipAllHeaders(d)
        Dim nameLen = d.U16()
        Dim name As String
        If nameLen = &HFFFF Then
            Dim id = d.U16()
            ' Of the numbered system procedures only id 10 (sp_executesql) is known. Any other id,
            ' such as sp_prepare, sp_execute or the cursor procedures, ends in error 2812, while
            ' SQL Server runs them.
            name = If(id = 10, "sp_executesql", "proc#" & id)
        Else
            name = d.UnicodeAt(d.P, nameLen) : d.P += nameLen * 2
        End If
        d.U16() ' option flags
        Dim pars As New List(Of KeyValuePair(Of String, PgVar))
        Try
            ' Reading stops at the first batch separator, so of several RPC requests in one
            ' message only the first is run; SQL Server runs each of them.
            While Not d.Eof AndAlso d.D(d.P) <> &HFF AndAlso d.D(d.P) <> &H80 AndAlso d.D(d.P) <> &HFE
                Dim pn = d.BVarchar()
                ' The status byte, which marks an OUTPUT parameter, is skipped, so no output value
                ' is ever sent back, unlike SQL Server.
                d.B() ' status flags
                pars.Add(New KeyValuePair(Of String, PgVar)(pn, ReadParam(d)))
            End While
        Catch ex As TsqlError
            out.Message(True, ex.Number, 16, ex.Message)
            out.Done(&HFE, 2, 0, 0) : out.Send(ns, packetSize) : Return
        End Try
        inRpc = True
        If name.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso pars.Count > 0 Then
            Dim vars As New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase)
            For k = 2 To pars.Count - 1
                vars(pars(k).Key) = pars(k).Value
            Next
            RunBatch(Convert.ToString(pars(0).Value.Value), vars)
        Else
            out.Message(True, 2812, 16, $"Could not find stored procedure '{name}'.")
            out.Done(&HFE, 2, 0, 0)
        End If
        out.Send(ns, packetSize)
    End Sub

    Private Function ReadParam(d As TdsIn) As PgVar
        Dim v As New PgVar
        Dim t = d.B()
        Select Case t
            Case &H26, &H30, &H34, &H38, &H7F ' INTN, INT1/2/4/8
                Dim len As Integer
                If t = &H26 Then d.B() : len = d.B() Else len = If(t = &H30, 1, If(t = &H34, 2, If(t = &H38, 4, 8)))
                v.Type = If(len = 8, NpgsqlDbType.Bigint, If(len <= 2, NpgsqlDbType.Smallint, NpgsqlDbType.Integer))
                v.PgType = If(len = 8, "bigint", If(len <= 2, "smallint", "integer"))
                If len = 0 Then Return v
                Select Case len
                    Case 1 : v.Value = CShort(d.B())
                    Case 2 : v.Value = CShort(BitConverter.ToInt16(d.Take(2), 0))
                    Case 4 : v.Value = d.I32()
                    Case 8 : v.Value = d.I64()
                End Select
            Case &H68, &H32 ' BITN, BIT
                If t = &H68 Then d.B()
                Dim len = If(t = &H68, d.B(), 1)
                v.Type = NpgsqlDbType.Smallint : v.PgType = "mssql_bit"
                If len > 0 Then v.Value = CShort(If(d.B() <> 0, 1, 0))
            Case &H6D, &H3E, &H3B ' FLTN, FLT8, FLT4
                If t = &H6D Then d.B()
                Dim len = If(t = &H6D, d.B(), If(t = &H3E, 8, 4))
                v.Type = NpgsqlDbType.Double : v.PgType = "double precision"
                If len = 8 Then v.Value = BitConverter.ToDouble(d.Take(8), 0)
                If len = 4 Then v.Value = CDbl(BitConverter.ToSingle(d.Take(4), 0))
            Case &H6E, &H3C, &H7A ' MONEYN, MONEY, MONEY4
                If t = &H6E Then d.B()
                Dim len = If(t = &H6E, d.B(), If(t = &H3C, 8, 4))
                v.Type = NpgsqlDbType.Numeric : v.PgType = "mssql_money"
                If len = 8 Then
                    Dim hi = d.I32(), lo = d.U32()
                    v.Value = CDec((CLng(hi) << 32) Or lo) / 10000D
                ElseIf len = 4 Then
                    v.Value = CDec(d.I32()) / 10000D
                End If
            Case &H6F, &H3D, &H3A ' DATETIMN, DATETIME, DATETIM4
                If t = &H6F Then d.B()
                Dim len = If(t = &H6F, d.B(), If(t = &H3D, 8, 4))
                v.Type = NpgsqlDbType.Timestamp : v.PgType = "timestamp"
                If len = 8 Then
                    Dim days = d.I32(), ticks = d.U32()
                    v.Value = New DateTime(1900, 1, 1).AddDays(days).AddMilliseconds(Math.Round(ticks * 10.0 / 3.0))
                ElseIf len = 4 Then
                    Dim days = d.U16(), mins = d.U16()
                    v.Value = New DateTime(1900, 1, 1).AddDays(days).AddMinutes(mins)
                End If
            Case &H28 ' DATEN
                Dim len = d.B()
                v.Type = NpgsqlDbType.Date : v.PgType = "date"
                If len = 3 Then
                    Dim b = d.Take(3)
                    v.Value = New DateTime(1, 1, 1).AddDays(b(0) Or (b(1) << 8) Or (b(2) << 16))
                End If
            Case &H2A ' DATETIME2N
                Dim scale = d.B(), len = d.B()
                v.Type = NpgsqlDbType.Timestamp : v.PgType = "timestamp"
                If len > 0 Then
                    Dim b = d.Take(len)
                    Dim tlen = len - 3
                    Dim tv As Long = 0
                    For k = tlen - 1 To 0 Step -1 : tv = (tv << 8) Or b(k) : Next
                    Dim days = b(tlen) Or (b(tlen + 1) << 8) Or (b(tlen + 2) << 16)
                    v.Value = New DateTime(1, 1, 1).AddDays(days).AddTicks(tv * CLng(Math.Pow(10, 7 - scale)))
                End If
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                d.B() : Dim prec = d.B(), scale = d.B()
                Dim len = d.B()
                v.Type = NpgsqlDbType.Numeric : v.PgType = "numeric"
                If len > 0 Then
                    Dim sign = d.B()
                    Dim mag = d.Take(len - 1)
                    Dim bi As New System.Numerics.BigInteger(mag.Concat({CByte(0)}).ToArray())
                    Dim dv = CDec(bi) / CDec(Math.Pow(10, scale))
                    v.Value = If(sign = 0, -dv, dv)
                End If
            Case &H24 ' GUID
                d.B() : Dim len = d.B()
                v.Type = NpgsqlDbType.Uuid : v.PgType = "uuid"
                If len = 16 Then v.Value = New Guid(d.Take(16))
            Case &HA7, &HAF, &HE7, &HEF, &HA5, &HAD ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim maxLen = d.U16()
                Dim isText = t <> &HA5 AndAlso t <> &HAD
                ' The collation sent with a text parameter is skipped, and varchar or char data
                ' are always decoded as code page 1250, while SQL Server decodes them by the
                ' collation sent.
                If isText Then d.Take(5)
                Dim raw As Byte()
                If maxLen = &HFFFF Then
                    raw = d.Plp()
                Else
                    Dim len = d.U16()
                    raw = If(len = &HFFFF, Nothing, d.Take(len))
                End If
                If isText Then
                    v.Type = NpgsqlDbType.Unknown : v.PgType = "citext"
                    If raw IsNot Nothing Then v.Value = If(t = &HE7 OrElse t = &HEF, Encoding.Unicode.GetString(raw), Program.Cp1250.GetString(raw))
                Else
                    v.Type = NpgsqlDbType.Bytea : v.PgType = "bytea"
                    If raw IsNot Nothing Then v.Value = raw
                End If
            Case &H22, &H23, &H63 ' IMAGE, TEXT, NTEXT
                d.I32()
                If t <> &H22 Then d.Take(5)
                Dim len = d.I32()
                Dim raw = If(len = -1, Nothing, d.Take(len))
                If t = &H22 Then
                    v.Type = NpgsqlDbType.Bytea : v.PgType = "bytea"
                    If raw IsNot Nothing Then v.Value = raw
                Else
                    v.Type = NpgsqlDbType.Unknown : v.PgType = "citext"
                    If raw IsNot Nothing Then v.Value = If(t = &H63, Encoding.Unicode.GetString(raw), Program.Cp1250.GetString(raw))
                End If
            Case &H1F ' NULL
            Case Else
                Throw New TsqlError(8009, $"The stand-in does not support RPC parameter type 0x{t:X2}.")
        End Select
        Return v
    End Function

    Private Sub TransMgr(m As TdsMessage)
        Dim d As New TdsIn(m.Data)
        SkipAllHeaders(d)
        Dim req = d.U16()
        Try
            Select Case req
                Case 5 : BeginTran()
                Case 7
                    Dim name = If(d.Eof, "", d.BVarchar())
                    If tranCount > 0 Then tranCount = 1 : CommitTran()
                Case 8
                    Dim name = If(d.Eof, "", d.BVarchar())
                    If name <> "" AndAlso tranCount > 0 Then
                        PgExec("ROLLBACK TO SAVEPOINT " & TsqlTranslator.RenderName("u_" & name))
                    ElseIf tranCount > 0 Then
                        RollbackAll()
                    End If
                Case 9
                    Dim name = If(d.Eof, "", d.BVarchar())
                    If tranCount > 0 Then PgExec("SAVEPOINT " & TsqlTranslator.RenderName("u_" & name))
                Case Else
                    Throw New TsqlError(8509, "The stand-in does not support this transaction manager request.")
            End Select
            out.Done(&HFD, 0, 0, 0)
        Catch ex As Exception
            out.Message(True, If(TypeOf ex Is TsqlError, CType(ex, TsqlError).Number, 50000), 16, ex.Message)
            out.Done(&HFD, 2, 0, 0)
        End Try
        out.Send(ns, packetSize)
    End Sub

    ' ------------------------------------------------------------------ transactions
    Private Sub PgExec(sql As String)
        Using c As New NpgsqlCommand(sql, pg)
            c.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub BeginTran()
        If tranCount = 0 Then
            PgExec("BEGIN")
            txId = Interlocked.Increment(txCounter)
            out.EnvChangeBytes(8, BitConverter.GetBytes(txId), New Byte() {})
        End If
        tranCount += 1
    End Sub

    Private Sub CommitTran()
        If tranCount = 0 Then Throw New TsqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        tranCount -= 1
        If tranCount = 0 Then
            PgExec("COMMIT")
            out.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(txId))
        End If
    End Sub

    Private Sub RollbackAll()
        If tranCount = 0 Then Throw New TsqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        tranCount = 0
        PgExec("ROLLBACK")
        out.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(txId))
    End Sub

    ' ------------------------------------------------------------------ batches
    Private Sub RunBatch(text As String, vars As Dictionary(Of String, PgVar))
        Dim doneTok = If(inRpc, &HFF, &HFD)
        Try
            batchText = text
            Dim stmts = TsqlParser.Parse(TsqlLexer.Lex(text))
            For Each s In stmts
                If Not Exec(s, vars) Then Exit For
            Next
            If inRpc Then
                ' The return status is always 0 here, whatever the batch did.
                out.B(&H79) : out.I32(0)
                out.Done(&HFE, 0, 0, 0)
            Else
                out.Done(&HFD, 0, 0, 0)
            End If
        Catch ex As Exception
            Dim num = 50000, sev = 16
            Dim msg = ex.Message
            If TypeOf ex Is TsqlError Then
                num = CType(ex, TsqlError).Number : sev = CType(ex, TsqlError).Severity
            ElseIf TypeOf ex Is PostgresException Then
                msg = PgMessage(CType(ex, PostgresException), num)
            Else
                Log("error: " & ex.ToString())
            End If
            Log($"error {num}: {msg} | batch: {Left1(text)}")
            out.Message(True, num, sev, msg)
            If inRpc Then out.B(&H79) : out.I32(0)
            out.Done(If(inRpc, &HFE, &HFD), 2, 0, 0)
        End Try
    End Sub

    Private Shared Function Left1(s As String) As String
        s = s.Replace(vbCr, " ").Replace(vbLf, " ")
        Return If(s.Length > 300, s.Substring(0, 300) & "...", s)
    End Function

    Private Shared Function PgMessage(pe As PostgresException, ByRef num As Integer) As String
        Select Case pe.SqlState
            Case "42P01" : num = 208
            Case "42703" : num = 207
            Case "23505" : num = 2627
            Case "42P07", "42710" : num = 2714
            Case "23502" : num = 515
            Case "23503" : num = 547
            Case "22012" : num = 8134
            Case "42883" : num = 195
            Case "42601" : num = 102
        End Select
        Return pe.MessageText & If(String.IsNullOrEmpty(pe.Detail), "", " " & pe.Detail)
    End Function

    Private Function Exec(s As Stmt, vars As Dictionary(Of String, PgVar)) As Boolean
        Select Case s.Kind
            Case StmtKind.Block
                For Each c In s.Children
                    If Not Exec(c, vars) Then Return False
                Next
            Case StmtKind.IfElse
                If EvalCond(s.Toks, vars) Then
                    Return Exec(s.Body, vars)
                ElseIf s.ElseBody IsNot Nothing Then
                    Return Exec(s.ElseBody, vars)
                End If
            Case StmtKind.WhileLoop
                Dim n = 0
                ' The loop ends silently after a million iterations even if its condition still
                ' holds; SQL Server sets no such limit.
                While EvalCond(s.Toks, vars) AndAlso n < 1000000
                    If Not Exec(s.Body, vars) Then Return False
                    n += 1
                End While
            Case Else
                If s.Toks.Count > 0 Then Return ExecSimple(s.Toks, vars)
        End Select
        Return True
    End Function

    Private Function NewTranslator() As TsqlTranslator
        Return New TsqlTranslator With {.RowCount = rowCount, .TranCount = tranCount}
    End Function

    Private Function EvalCond(cond As List(Of Tok), vars As Dictionary(Of String, PgVar)) As Boolean
        Dim l As New List(Of Tok) From {TsqlTranslator.Id("SELECT"), TsqlTranslator.Raw("CASE WHEN")}
        l.AddRange(cond) : l.Add(TsqlTranslator.Raw("THEN 1 ELSE 0 END"))
        Dim r = QueryRow(l, vars)
        Return r IsNot Nothing AndAlso Convert.ToInt32(r(0)) = 1
    End Function

    Private Function EvalScalar(expr As List(Of Tok), vars As Dictionary(Of String, PgVar), castTo As String) As Object
        Dim l As New List(Of Tok) From {TsqlTranslator.Id("SELECT"), TsqlTranslator.Raw("CAST((")}
        l.AddRange(expr) : l.Add(TsqlTranslator.Raw(") AS " & castTo & ")"))
        Dim r = QueryRow(l, vars)
        Return If(r Is Nothing, DBNull.Value, r(0))
    End Function

    ' runs a SELECT for the listener itself; returns the last row or Nothing
    Private Function QueryRow(l As List(Of Tok), vars As Dictionary(Of String, PgVar)) As Object()
        Dim tr = NewTranslator().Translate(l)
        Dim last As Object() = Nothing
        RunPg(tr, vars, Sub(rd)
                            While rd.Read()
                                Dim a(rd.FieldCount - 1) As Object
                                rd.GetValues(a)
                                last = a
                            End While
                        End Sub)
        Return last
    End Function

    Private Sub RunPg(tr As Translated, vars As Dictionary(Of String, PgVar), use As Action(Of NpgsqlDataReader))
        Dim typed = False
        Do
            Using cmd As New NpgsqlCommand(tr.Sql, pg)
                For Each vn In tr.Vars
                    Dim v As PgVar = Nothing
                    If Not vars.TryGetValue(vn, v) Then Throw New TsqlError(137, $"Must declare the scalar variable ""{vn}"".", 15)
                    Dim p As New NpgsqlParameter()
                    Dim val = v.Value
                    If v.Type = NpgsqlDbType.Unknown Then
                        p.NpgsqlDbType = If(typed, NpgsqlDbType.Citext, NpgsqlDbType.Unknown)
                        If val IsNot DBNull.Value Then val = Convert.ToString(val, Globalization.CultureInfo.InvariantCulture)
                    Else
                        p.NpgsqlDbType = v.Type
                        If TypeOf val Is DateTime Then val = DateTime.SpecifyKind(CDate(val), DateTimeKind.Unspecified)
                    End If
                    p.Value = If(val, DBNull.Value)
                    cmd.Parameters.Add(p)
                Next
                Dim inTx = tranCount > 0
                If inTx Then PgExec("SAVEPOINT tds_stmt")
                ' a client "attention" (cancel) arriving while PostgreSQL works cancels the query; it is acknowledged afterwards
                Dim watch As New Timer(Sub()
                                           Try
                                               Dim b(0) As Byte
                                               If client.Available > 0 AndAlso client.Client.Receive(b, 0, 1, SocketFlags.Peek) = 1 AndAlso b(0) = 6 Then cmd.Cancel()
                                           Catch
                                           End Try
                                       End Sub, Nothing, 250, 250)
                Try
                    Using rd = cmd.ExecuteReader()
                        use(rd)
                    End Using
                    watch.Dispose()
                    If inTx Then PgExec("RELEASE SAVEPOINT tds_stmt")
                    Return
                Catch ex As PostgresException
                    watch.Dispose()
                    If inTx Then PgExec("ROLLBACK TO SAVEPOINT tds_stmt") : PgExec("RELEASE SAVEPOINT tds_stmt")
                    If ex.SqlState = "42P18" AndAlso Not typed Then
                        typed = True
                        Continue Do
                    End If
                    Log("pg error: " & ex.MessageText & " | sql: " & Left1(tr.Sql))
                    Throw
                End Try
            End Using
        Loop
    End Sub

    Private Sub DoneStmt(curCmd As Integer, count As Long)
        Dim st = 1
        If count >= 0 AndAlso Not noCount Then st = st Or &H10
        out.Done(If(inRpc, &HFF, &HFD), st, curCmd, Math.Max(count, 0))
    End Sub

    Private Function ExecSimple(t As List(Of Tok), vars As Dictionary(Of String, PgVar)) As Boolean
        Dim head = t(0).Text.ToUpperInvariant()
        Dim at = Function(k As Integer) If(k < t.Count, t(k), New Tok(TokKind.Op, ""))
        Select Case head
            Case "DECLARE"
                For Each part In TsqlTranslator.SplitArgs(t.Skip(1).ToList())
                    If part.Count < 2 OrElse part(0).Kind <> TokKind.Var Then Continue For
                    Dim k = 1
                    If part(k).Kw("AS") Then k += 1
                    If k >= part.Count OrElse part(k).Kw("CURSOR") Then Continue For
                    If part(k).Kw("TABLE") Then Throw New TsqlError(50000, "The stand-in does not support table variables.")
                    Dim ti As TypeInfoPg = Nothing
                    Dim j = TsqlTranslator.MapType(part, k, ti)
                    Dim v As New PgVar With {.PgType = ti.Pg, .Type = PgDbType(ti.Pg)}
                    If v.Type = NpgsqlDbType.Unknown Then v.PgType = "citext"
                    If j < part.Count AndAlso part(j).IsOp("=") Then v.Value = EvalScalar(part.Skip(j + 1).ToList(), vars, v.PgType)
                    vars(part(0).Text) = v
                Next
            Case "SET"
                If at(1).Kind = TokKind.Var AndAlso (at(2).IsOp("=") OrElse at(2).IsOp("+=") OrElse at(2).IsOp("-=")) Then
                    Dim v As PgVar = Nothing
                    If Not vars.TryGetValue(at(1).Text, v) Then Throw New TsqlError(137, $"Must declare the scalar variable ""{at(1).Text}"".", 15)
                    Dim expr = t.Skip(3).ToList()
                    If Not at(2).IsOp("=") Then
                        expr.Insert(0, TsqlTranslator.Op("(")) : expr.Add(TsqlTranslator.Op(")"))
                        expr.Insert(0, TsqlTranslator.Op(at(2).Text.Substring(0, 1))) : expr.Insert(0, at(1))
                    End If
                    v.Value = EvalScalar(expr, vars, v.PgType)
                ElseIf at(1).Kw("NOCOUNT") Then
                    ' Only NOCOUNT has an effect here. Other SET options, XACT_ABORT ON among
                    ' them, change nothing, so an error never rolls back the whole transaction as
                    ' SQL Server does under XACT_ABORT ON.
                    noCount = at(2).Kw("ON")
                End If ' SET LANGUAGE / DATEFORMAT / ANSI_* / XACT_ABORT / TRANSACTION ISOLATION ...: accepted
            Case "BEGIN"
                BeginTran()
            Case "COMMIT"
                CommitTran()
            Case "ROLLBACK"
                If at(1).Kw("TRAN", "TRANSACTION", "WORK") AndAlso at(2).IsName AndAlso tranCount > 0 Then
                    Try
                        PgExec("ROLLBACK TO SAVEPOINT " & TsqlTranslator.RenderName("u_" & at(2).Text))
                        Return True
                    Catch ex As PostgresException
                    End Try
                End If
                ' A ROLLBACK naming a savepoint that PostgreSQL does not know falls through to
                ' rolling back everything, where SQL Server fails with error 6401 for an unknown
                ' name.
                RollbackAll()
            Case "SAVE"
                ' SAVE TRANSACTION outside a transaction is ignored here; SQL Server fails it with
                ' error 628.
                If tranCount > 0 AndAlso at(2).IsName Then PgExec("SAVEPOINT " & TsqlTranslator.RenderName("u_" & at(2).Text))
            Case "EXEC", "EXECUTE"
                ExecProc(t, vars)
            Case "RAISERROR"
                Dim args = TsqlTranslator.SplitArgs(t.Skip(2).Take(t.Count - 3).ToList())
                Dim msg = Convert.ToString(EvalScalar(args(0), vars, "text"))
                Dim sev = If(args.Count > 1, Convert.ToInt32(EvalScalar(args(1), vars, "integer")), 16)
                ' Substitution arguments and state are ignored, and the message is used as given.
                ' From severity 11 up, RAISERROR ends the whole batch here, while SQL Server
                ' formats the message and, outside TRY, goes on with the next statement.
                If sev > 10 Then Throw New TsqlError(50000, msg, sev)
                out.Message(False, 50000, sev, msg)
            Case "THROW"
                Dim args = TsqlTranslator.SplitArgs(t.Skip(1).ToList())
                If args.Count < 2 Then Throw New TsqlError(50000, "THROW")
                Throw New TsqlError(Convert.ToInt32(EvalScalar(args(0), vars, "integer")), Convert.ToString(EvalScalar(args(1), vars, "text")))
            Case "PRINT"
                out.Message(False, 0, 0, Convert.ToString(EvalScalar(t.Skip(1).ToList(), vars, "text")))
            Case "RETURN"
                Return False
            Case "USE"
                If Not at(1).Text.Equals(dbName, StringComparison.OrdinalIgnoreCase) Then Throw New TsqlError(911, $"The stand-in cannot switch to database '{at(1).Text}'.")
            ' These statements are accepted without effect. No cursor is opened, WAITFOR does not
            ' wait, and permissions do not change. BREAK and CONTINUE neither leave nor restart a
            ' WHILE loop, whose body runs on until its condition fails.
            Case "GRANT", "DENY", "REVOKE", "OPEN", "CLOSE", "FETCH", "DEALLOCATE", "WAITFOR", "BREAK", "CONTINUE", "ENABLE", "DISABLE"
            Case "CREATE", "ALTER"
                Dim k = 1
                If at(1).Kw("OR") Then k = 3
                ' A trigger is only recorded in mssql_triggers with its table and the text of the
                ' whole batch, and no PostgreSQL trigger is created by this code. ALTER of a
                ' trigger that does not exist updates no row and gives no error, where SQL Server
                ' fails.
                If t(k).Kw("TRIGGER") Then
                    RecordTrigger(t, k, head = "ALTER") : Return True
                ElseIf t(k).Kw("PROCEDURE", "PROC", "FUNCTION") Then
                    Throw New TsqlError(50000, "The stand-in does not support stored procedures or functions.")
                End If
                ExecPg(t, vars)
            Case "DROP"
                If at(1).Kw("TRIGGER") Then DropTrigger(t) : Return True
                ExecPg(t, vars)
            Case "SELECT"
                If at(1).Kind = TokKind.Var AndAlso at(2).IsOp("=") Then SelectAssign(t, vars) Else ExecPg(t, vars)
            Case Else
                ExecPg(t, vars)
        End Select
        Return True
    End Function

    Private Shared Function PgDbType(pgType As String) As NpgsqlDbType
        Select Case pgType
            Case "integer" : Return NpgsqlDbType.Integer
            Case "smallint", "mssql_bit" : Return NpgsqlDbType.Smallint
            Case "bigint" : Return NpgsqlDbType.Bigint
            Case "double precision" : Return NpgsqlDbType.Double
            Case "real" : Return NpgsqlDbType.Real
            Case "timestamp" : Return NpgsqlDbType.Timestamp
            Case "date" : Return NpgsqlDbType.Date
            Case "bytea" : Return NpgsqlDbType.Bytea
            Case "uuid" : Return NpgsqlDbType.Uuid
        End Select
        If pgType = "mssql_money" OrElse pgType.StartsWith("numeric") Then Return NpgsqlDbType.Numeric
        Return NpgsqlDbType.Unknown
    End Function

    Private Sub SelectAssign(t As List(Of Tok), vars As Dictionary(Of String, PgVar))
        Dim fromIdx = -1, d = 0
        For k = 1 To t.Count - 1
            If t(k).IsOp("(") Then d += 1
            If t(k).IsOp(")") Then d -= 1
            If d = 0 AndAlso t(k).Kw("FROM", "WHERE", "ORDER", "GROUP") Then fromIdx = k : Exit For
        Next
        If fromIdx < 0 Then fromIdx = t.Count
        Dim items = TsqlTranslator.SplitArgs(t.GetRange(1, fromIdx - 1))
        Dim names As New List(Of String)
        Dim l As New List(Of Tok) From {t(0)}
        For k = 0 To items.Count - 1
            If k > 0 Then l.Add(TsqlTranslator.Op(","))
            names.Add(items(k)(0).Text)
            l.AddRange(items(k).Skip(2))
        Next
        l.AddRange(t.Skip(fromIdx))
        ' Only the last row's values are assigned, and only once. SQL Server assigns for each row
        ' in turn, so an accumulating SELECT @s = @s + col over several rows keeps just the last
        ' row's part here.
        Dim r = QueryRow(l, vars)
        If r Is Nothing Then Return
        For k = 0 To names.Count - 1
            Dim v As PgVar = Nothing
            If Not vars.TryGetValue(names(k), v) Then Throw New TsqlError(137, $"Must declare the scalar variable ""{names(k)}"".", 15)
            v.Value = r(k)
        Next
    End Sub

    Private Shared Function ObjName(s As String) As String
        Dim x = s.Replace("[", "").Replace("]", "").Replace("""", "").Trim()
        Dim parts = x.Split("."c)
        Return parts(parts.Length - 1)
    End Function

    Private Sub ExecProc(t As List(Of Tok), vars As Dictionary(Of String, PgVar))
        If t.Count > 1 AndAlso t(1).IsOp("(") Then
            Dim sql = Convert.ToString(EvalScalar(t.Skip(2).Take(t.Count - 3).ToList(), vars, "text"))
            RunNested(sql, New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase))
            Return
        End If
        Dim k = 1
        ' The @ret variable of EXEC @ret = proc is never assigned here, while SQL Server stores
        ' the procedure's return status in it.
        If k + 1 < t.Count AndAlso t(k).Kind = TokKind.Var AndAlso t(k + 1).IsOp("=") Then k += 2 ' EXEC @ret = proc
        Dim nameEnd = k
        While nameEnd + 1 < t.Count AndAlso t(nameEnd + 1).IsOp(".") : nameEnd += 2 : End While
        Dim proc = t(Math.Min(nameEnd, t.Count - 1)).Text.ToLowerInvariant()
        Dim args = TsqlTranslator.SplitArgs(t.Skip(nameEnd + 1).ToList())
        If t.Count <= nameEnd + 1 Then args.Clear()
        Dim argVal = Function(i As Integer) As Object
                         Dim a = args(i)
                         If a.Count > 2 AndAlso a(0).Kind = TokKind.Var AndAlso a(1).IsOp("=") Then a = a.Skip(2).ToList()
                         Return EvalScalar(a, vars, "text")
                     End Function
        ' Only sp_rename and sp_executesql can be called by EXEC; every other procedure, system
        ' ones included, gives error 2812.
        Select Case proc
            Case "sp_rename"
                Dim oldName = Convert.ToString(argVal(0)), newName = ObjName(Convert.ToString(argVal(1)))
                Dim kind = If(args.Count > 2, Convert.ToString(argVal(2)), "").ToUpperInvariant()
                Dim sql As String
                If kind = "COLUMN" Then
                    Dim p = oldName.Replace("[", "").Replace("]", "").Split("."c)
                    sql = $"ALTER TABLE {TsqlTranslator.RenderName(p(p.Length - 2))} RENAME COLUMN {TsqlTranslator.RenderName(p(p.Length - 1))} TO {TsqlTranslator.RenderName(newName)}"
                ElseIf kind = "INDEX" Then
                    sql = $"ALTER INDEX {TsqlTranslator.RenderName(ObjName(oldName))} RENAME TO {TsqlTranslator.RenderName(newName)}"
                Else
                    sql = $"ALTER TABLE {TsqlTranslator.RenderName(ObjName(oldName))} RENAME TO {TsqlTranslator.RenderName(newName)}"
                End If
                RunPg(New Translated With {.Sql = sql}, vars, Sub(rd)
                                                             End Sub)
                out.Message(False, 15477, 10, "Caution: Changing any part of an object name could break scripts and stored procedures.")
                DoneStmt(0, -1)
            Case "sp_executesql"
                Dim inner As New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase)
                Dim defs = If(args.Count > 1, Convert.ToString(argVal(1)), "")
                Dim defToks = TsqlLexer.Lex(defs)
                For Each part In TsqlTranslator.SplitArgs(defToks)
                    If part.Count >= 2 AndAlso part(0).Kind = TokKind.Var Then
                        Dim ti As TypeInfoPg = Nothing
                        TsqlTranslator.MapType(part, If(part(1).Kw("AS"), 2, 1), ti)
                        inner(part(0).Text) = New PgVar With {.PgType = If(PgDbType(ti.Pg) = NpgsqlDbType.Unknown, "citext", ti.Pg), .Type = PgDbType(ti.Pg)}
                    End If
                Next
                Dim pos = 0
                For i = 2 To args.Count - 1
                    Dim a = args(i)
                    Dim target As String = Nothing
                    If a.Count > 2 AndAlso a(0).Kind = TokKind.Var AndAlso a(1).IsOp("=") Then target = a(0).Text : a = a.Skip(2).ToList()
                    If target Is Nothing Then target = inner.Keys.ElementAtOrDefault(pos)
                    pos += 1
                    If target Is Nothing Then Continue For
                    Dim pv As PgVar = Nothing
                    If Not inner.TryGetValue(target, pv) Then pv = New PgVar : inner(target) = pv
                    pv.Value = EvalScalar(a, vars, pv.PgType)
                Next
                ' The inner variables are new objects, so values set inside the statement never
                ' reach the caller's variables. An OUTPUT parameter of sp_executesql is therefore
                ' left unchanged, unlike SQL Server.
                RunNested(Convert.ToString(argVal(0)), inner)
            Case Else
                Throw New TsqlError(2812, $"Could not find stored procedure '{proc}'.")
        End Select
    End Sub

    Private Sub RunNested(sql As String, vars As Dictionary(Of String, PgVar))
        For Each s In TsqlParser.Parse(TsqlLexer.Lex(sql))
            If Not Exec(s, vars) Then Exit For
        Next
    End Sub

    Private Sub RecordTrigger(t As List(Of Tok), k As Integer, isAlter As Boolean)
        Dim onIdx = t.FindIndex(Function(x) x.Kw("ON"))
        Dim name = t(onIdx - 1).Text
        Dim tbl = ""
        For j = onIdx + 1 To t.Count - 1
            If t(j).Kw("FOR", "AFTER", "INSTEAD", "WITH", "AS") Then Exit For
            If t(j).IsName Then tbl = t(j).Text
        Next
        Dim sql = If(isAlter,
            "UPDATE mssql_triggers SET parent_table = $2, body = $3 WHERE name = $1",
            "INSERT INTO mssql_triggers (name, parent_table, body) VALUES ($1, $2, $3)")
        Dim vars As New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase) From {
            {"@n", New PgVar With {.Value = name}}, {"@t", New PgVar With {.Value = tbl}}, {"@b", New PgVar With {.Value = batchText}}}
        Try
            RunPg(New Translated With {.Sql = sql, .Vars = New List(Of String) From {"@n", "@t", "@b"}}, vars, Sub(rd)
                                                                                                            End Sub)
        Catch ex As PostgresException When ex.SqlState = "23505"
            Throw New TsqlError(2714, $"There is already an object named '{name}' in the database.")
        End Try
        DoneStmt(0, -1)
    End Sub

    Private Sub DropTrigger(t As List(Of Tok))
        Dim ifExists = t.Count > 3 AndAlso t(2).Kw("IF") AndAlso t(3).Kw("EXISTS")
        Dim rest = t.Skip(If(ifExists, 4, 2)).TakeWhile(Function(x) Not x.Kw("ON")).ToList()
        For Each part In TsqlTranslator.SplitArgs(rest)
            If part.Count = 0 Then Continue For
            Dim name = part(part.Count - 1).Text
            Dim n = 0L
            Dim vars As New Dictionary(Of String, PgVar)(StringComparer.OrdinalIgnoreCase) From {{"@n", New PgVar With {.Value = name}}}
            RunPg(New Translated With {.Sql = "DELETE FROM mssql_triggers WHERE name = $1", .Vars = New List(Of String) From {"@n"}}, vars,
                  Sub(rd) n = rd.RecordsAffected)
            If n = 0 AndAlso Not ifExists Then Throw New TsqlError(3701, $"Cannot drop the trigger '{name}', because it does not exist or you do not have permission.", 11)
        Next
        DoneStmt(0, -1)
    End Sub

    Private Sub ExecPg(t As List(Of Tok), vars As Dictionary(Of String, PgVar))
        Dim tr = NewTranslator().Translate(t)
        If String.IsNullOrWhiteSpace(tr.Sql) Then Return
        Dim head = t(0).Text.ToUpperInvariant()
        Dim result As ResultWriter = Nothing
        RunPg(tr, vars, Sub(rd)
                            If rd.FieldCount > 0 Then
                                result = ResultWriter.Read(rd)
                            Else
                                rowCount = Math.Max(rd.RecordsAffected, 0)
                                Select Case head
                                    Case "INSERT" : DoneStmt(&HC3, rowCount)
                                    Case "UPDATE" : DoneStmt(&HC5, rowCount)
                                    Case "DELETE" : DoneStmt(&HC4, rowCount)
                                    Case Else : rowCount = 0 : DoneStmt(0, -1)
                                End Select
                            End If
                        End Sub)
        If result IsNot Nothing Then
            result.MarkBits(Function(i) tr.BitNames.Contains(result.ColumnName(i).ToLowerInvariant()) OrElse IsBitColumn(result.Origins(i)))
            ' columns the statement does not spell (SELECT *) come back as their CREATE TABLE spelled them
            Dim names = tr.Names
            For i = 0 To result.Origins.Length - 1
                Dim nm = result.ColumnName(i).ToLowerInvariant()
                If names.ContainsKey(nm) Then Continue For
                Dim sp = ColumnSpelling(result.Origins(i))
                If sp IsNot Nothing AndAlso sp.ToLowerInvariant() = nm Then
                    If names Is tr.Names Then names = New Dictionary(Of String, String)(tr.Names)
                    names(nm) = sp
                End If
            Next
            rowCount = result.Write(out, names)
            DoneStmt(&HC1, rowCount)
        End If
    End Sub

    Private ReadOnly spellings As New Dictionary(Of (UInteger, Integer), String)

    ' the comment that CREATE TABLE / ALTER TABLE ADD left on a table column (see TsqlTranslator.Translate)
    Private Function ColumnSpelling(o As (Table As UInteger, Att As Integer)) As String
        If o.Table = 0 OrElse o.Att <= 0 Then Return Nothing
        Dim r As String = Nothing
        If spellings.TryGetValue((o.Table, o.Att), r) Then Return r
        Using c As New NpgsqlCommand("SELECT col_description($1, $2)", pg)
            c.Parameters.Add(New NpgsqlParameter With {.Value = o.Table, .NpgsqlDbType = NpgsqlDbType.Oid})
            c.Parameters.Add(New NpgsqlParameter With {.Value = o.Att, .NpgsqlDbType = NpgsqlDbType.Integer})
            Dim v = c.ExecuteScalar()
            r = If(TypeOf v Is String, CStr(v), Nothing)
        End Using
        spellings((o.Table, o.Att)) = r
        Return r
    End Function

    Private ReadOnly bitCols As New Dictionary(Of (UInteger, Integer), Boolean)

    Private Function IsBitColumn(o As (Table As UInteger, Att As Integer)) As Boolean
        If o.Table = 0 OrElse o.Att <= 0 Then Return False
        Dim r As Boolean
        If bitCols.TryGetValue((o.Table, o.Att), r) Then Return r
        Using c As New NpgsqlCommand("SELECT t.typname::text FROM pg_attribute a JOIN pg_type t ON t.oid = a.atttypid WHERE a.attrelid = $1 AND a.attnum = $2", pg)
            c.Parameters.Add(New NpgsqlParameter With {.Value = CLng(o.Table), .NpgsqlDbType = NpgsqlDbType.Oid})
            c.Parameters.Add(New NpgsqlParameter With {.Value = CShort(o.Att), .NpgsqlDbType = NpgsqlDbType.Smallint})
            c.Parameters(0).Value = o.Table
            r = String.Equals(Convert.ToString(c.ExecuteScalar()), "mssql_bit")
        End Using
        bitCols((o.Table, o.Att)) = r
        Return r
    End Function
End Class
