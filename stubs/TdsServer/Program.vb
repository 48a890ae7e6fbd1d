' Stand-in for SQL Server for this project's tries and tests: a TDS listener that hands the work to PostgreSQL.
' Settings: first argument or TDS_PORT (default 14330); PG_HOST (127.0.0.1), PG_PORT (5432),
' TDS_DEFAULT_DB (postgres: used for an empty database name or "master"), TDS_SUPPORT_SQL (path of mssql_support.sql).

Module Program
    Public PgHost As String = "127.0.0.1"
    Public PgPort As Integer = 5432
    Public DefaultDb As String = "postgres"
    Public SupportSqlPath As String
    ' the collation that the listener announces (Polish_CI_AS) and its code page for varchar data
    Public ReadOnly Collation As Byte() = {&H15, &H4, &HD0, &H0, &H0}
    Public ReadOnly Cp1250 As Encoding = CodePagesEncodingProvider.Instance.GetEncoding(1250)

    Sub Main(args As String())
        Dim port = 14330
        Dim env = Environment.GetEnvironmentVariable("TDS_PORT")
        If args.Length > 0 Then Integer.TryParse(args(0), port) Else If Not String.IsNullOrEmpty(env) Then Integer.TryParse(env, port)
        PgHost = If(Environment.GetEnvironmentVariable("PG_HOST"), PgHost)
        Integer.TryParse(If(Environment.GetEnvironmentVariable("PG_PORT"), "5432"), PgPort)
        DefaultDb = If(Environment.GetEnvironmentVariable("TDS_DEFAULT_DB"), DefaultDb)
        SupportSqlPath = Environment.GetEnvironmentVariable("TDS_SUPPORT_SQL")
        If String.IsNullOrEmpty(SupportSqlPath) Then
            SupportSqlPath = Path.Combine(AppContext.BaseDirectory, "mssql_support.sql")
            If Not File.Exists(SupportSqlPath) Then SupportSqlPath = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "mssql_support.sql"))
        End If
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine($"TdsServer listening on 127.0.0.1:{port}, PostgreSQL {PgHost}:{PgPort}")
        While True
            Dim c = listener.AcceptTcpClient()
            Dim th As New Thread(Sub() Call New TdsSession(c).Run()) With {.IsBackground = True}
            th.Start()
        End While
    End Sub

    Public Sub Log(s As String)
        SyncLock GetType(Program)
            Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & s)
        End SyncLock
    End Sub
End Module
