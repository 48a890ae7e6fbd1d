' Finds the current time from outside the local clock, trying NTP servers in turn, then an HTTPS
' address, then a SQL Server query, and keeps the outcome in one immutable snapshot. Constructing
' the object starts a background fetch, and EnsureFetchStarted and Refresh start another only when
' none is running, so callers share one task. Every step replaces the whole snapshot, and readers
' copy the reference once so that time, source, error and attempt count belong together. InitSql
' supplies the SQL connection, which then serves both as the last fallback of a fetch and as a
' direct check that can wait for a running fetch.
Imports System
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Imports System.Windows.Forms


Public Class cDateTimeProvider
    Private Const NtpPort As Integer = 123
    Private Const NtpTimeout As Integer = 3000
    Private Const HttpTimeout As Integer = 4000

    ' The setting OBVIRIO_NTP_SERVERS (comma-separated hosts) replaces the list, e.g. to point
    ' tries and tests at this machine.
    Private Shared ReadOnly NtpServers() As String = If(Environment.GetEnvironmentVariable("OBVIRIO_NTP_SERVERS")?.Split(","c), New String() {
        "time.windows.com",     ' Microsoft
        "ntp.task.gda.pl",      ' Polska (Task.gda.pl)
        "time.google.com",      ' Google
        "time.cloudflare.com"   ' Cloudflare
    })

    ''' <summary>
    ''' Set by InitSql only when a connection with a connection string is given; while Nothing, no
    ''' SQL step runs.
    ''' </summary>
    Private lSQLConn As SqlClient.SqlConnection = Nothing
    Private lSQLDbName As String = ""

    ''' <summary>
    ''' Starting state is the local clock at construction, not loaded, with no source and zero
    ''' attempts, so CurrentDateTime returns that local time until some source succeeds.
    ''' </summary>
    Private _state As cTimeStateSnapshot = New cTimeStateSnapshot(DateTime.Now, False, "", "", "", 0)

    Private currentFetch As Task = Nothing
    Private ReadOnly fetchStartLock As Object = New Object()

    ''' <summary>
    ''' Default fallback address, decoded by _DekStr; the constructor replaces it when an address or
    ''' OBVIRIO_TIME_URL is given.
    ''' </summary>
    Private ReadOnly _httpFallbackUrl As String = _DekStr("MrdrB/2IbwYahn+SNkP0EHSzc1jp1zRdBJxtkiFf7Q==")



    Private Shared ReadOnly _kDek As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0,
                                                &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' Base64-decodes the text, XORs byte i with key byte i Mod 16, and reads the result as UTF-8.
    ''' </summary>
    Private Shared Function _DekStr(ByVal s As String) As String
        Dim a = Convert.FromBase64String(s)
        For i = 0 To a.Length - 1 : a(i) = CByte(a(i) Xor _kDek(i Mod _kDek.Length)) : Next
        Return Encoding.UTF8.GetString(a)
    End Function

    ''' <summary>
    ''' Carries the query as a hex literal: the text becomes UTF-16LE bytes written as two hex
    ''' digits each, so "A" gives 4100, and the server converts that back to NVARCHAR and runs it
    ''' with EXEC. The builder is sized for the hex plus room for the fixed wrapper.
    ''' </summary>
    Private Shared Function SqlObfusc(ByVal sql As String) As String
        Dim b = Encoding.Unicode.GetBytes(sql)
        Dim sb As New Text.StringBuilder("DECLARE @s NVARCHAR(MAX)=CONVERT(NVARCHAR(MAX),0x", b.Length * 2 + 64)
        For Each x In b
            sb.Append(x.ToString("X2"))
        Next
        sb.Append(");EXEC(@s);")
        Return sb.ToString()
    End Function

    Public ReadOnly Property CurrentDateTime() As DateTime
        Get
            Return _state.DateTime
        End Get
    End Property

    ''' <summary>
    ''' Drops the time of day, so 14:35 on any day becomes midnight of that day.
    ''' </summary>
    Public ReadOnly Property CurrentDate() As DateTime
        Get
            Dim dt As DateTime = _state.DateTime
            Return New DateTime(dt.Year, dt.Month, dt.Day)
        End Get
    End Property

    Public ReadOnly Property IsTimeLoaded() As Boolean
        Get
            Return _state.IsLoaded
        End Get
    End Property

    ''' <summary>
    ''' Only NTP and HTTPS count; a time from SQL makes IsTimeLoaded true but this false.
    ''' </summary>
    Public ReadOnly Property IsTimeLoadedOnline() As Boolean
        Get
            Dim snap = _state
            Return snap.IsLoaded AndAlso (snap.Source = "NTP" OrElse snap.Source = "HTTPS")
        End Get
    End Property

    Public ReadOnly Property LastError() As String
        Get
            Return _state.LastError
        End Get
    End Property

    Public ReadOnly Property Source() As String
        Get
            Return _state.Source
        End Get
    End Property

    ''' <summary>
    ''' Holds the name of the last server tried, not a time value.
    ''' </summary>
    Public ReadOnly Property ServerTime() As String
        Get
            Return _state.ServerTime
        End Get
    End Property

    Public ReadOnly Property AttemptsCount() As Integer
        Get
            Return _state.AttemptsCount
        End Get
    End Property

    ''' <summary>
    ''' An address given here wins over OBVIRIO_TIME_URL, which wins over the built-in default.
    ''' Because the fetch starts at once, it uses SQL only if InitSql sets a connection before the
    ''' NTP and HTTPS steps fail.
    ''' </summary>
    Public Sub New(Optional ByVal httpFallbackUrl As String = "")
        ' The setting OBVIRIO_TIME_URL replaces the HTTPS fallback when no address is given.
        If String.IsNullOrEmpty(httpFallbackUrl) Then httpFallbackUrl = Environment.GetEnvironmentVariable("OBVIRIO_TIME_URL")
        If Not String.IsNullOrEmpty(httpFallbackUrl) Then _httpFallbackUrl = httpFallbackUrl
        EnsureFetchStarted()
    End Sub

    ''' <summary>
    ''' The lock makes check-and-start atomic, so simultaneous callers never start two fetches; a
    ''' faulted task also counts as completed and is replaced.
    ''' </summary>
    Public Function EnsureFetchStarted() As Task
        SyncLock fetchStartLock
            If currentFetch Is Nothing OrElse currentFetch.IsCompleted Then
                currentFetch = Task.Run(AddressOf FetchTimeAsyncInternal)
            End If
            Return currentFetch
        End SyncLock
    End Function

    Public ReadOnly Property IsSQLInited As Boolean = False
    ''' <summary>
    ''' The database name is stored even when the connection is rejected. The result comes from
    ''' CheckSQLDate waiting for a running fetch, so this call can block for about 20 seconds plus
    ''' the query.
    ''' </summary>
    Public Function InitSql(ByVal mySqlConn As System.Data.SqlClient.SqlConnection, Optional sqlDBName As String = "") As Boolean
        If mySqlConn IsNot Nothing AndAlso Not String.IsNullOrEmpty(mySqlConn.ConnectionString) Then
            lSQLConn = mySqlConn
            _IsSQLInited = True
        End If
        lSQLDbName = sqlDBName
        Return CheckSQLDate(True)
    End Function

    ''' <summary>
    ''' Returns True at once when the time already came from NTP or HTTPS, and False without a
    ''' connection. With WaitForFinishPoolingTime it first polls the current fetch every 200 ms for
    ''' up to 20 seconds and returns True if that fetch got an online time. Otherwise it reads
    ''' GETDATE() and takes it only above the fixed lower bound; a rejected value keeps the old time
    ''' and records an error, and an exception returns False with the snapshot untouched.
    ''' </summary>
    Private Function CheckSQLDate(Optional WaitForFinishPoolingTime As Boolean = False) As Boolean
        Dim chkSQLDate_ret As Boolean = True
        Dim SQLCasyFabryki As DateTime

        Dim snap = _state

        Dim chkIsTimeLoadedOnline As Boolean = (snap.IsLoaded AndAlso (snap.Source = "NTP" OrElse snap.Source = "HTTPS"))
        If chkIsTimeLoadedOnline = False Then
            If lSQLConn Is Nothing Then
                chkSQLDate_ret = False
            Else
                If WaitForFinishPoolingTime = True Then  ' wait za początkiem dla chkSql
                    Dim fetchLocal As Task
                    SyncLock fetchStartLock
                        fetchLocal = currentFetch
                    End SyncLock
                    Dim deadline As DateTime = DateTime.Now.AddSeconds(20.0)
                    While fetchLocal IsNot Nothing AndAlso Not fetchLocal.IsCompleted AndAlso DateTime.Now < deadline
                        Thread.Sleep(200)
                    End While
                    snap = _state
                    If snap.IsLoaded AndAlso (snap.Source = "NTP" OrElse snap.Source = "HTTPS") Then
                        Return True
                    End If
                End If

                Dim s As String = SqlObfusc("SELECT GETDATE() as Wyn")
                Try
                    If lSQLConn.State <> ConnectionState.Open Then lSQLConn.Open()
                    chkSQLDate_ret = Wspolne_RALSAZA.sql_Select_Value(lSQLConn, True, SQLCasyFabryki, s, "Wyn", "Błąd odczytu czasu z SQL", Nothing, 1500, Nothing)

                    ' Re-read because the background fetch may have replaced the snapshot during
                    ' the query.
                    snap = _state
                    If chkSQLDate_ret AndAlso SQLCasyFabryki > New Date(2020, 1, 1) Then
                        _state = New cTimeStateSnapshot(SQLCasyFabryki, True, "SQL", "", snap.ServerTime, snap.AttemptsCount)
                    Else
                        _state = New cTimeStateSnapshot(snap.DateTime, snap.IsLoaded, snap.Source, "Nie udało się pobrać czasu z SQL", snap.ServerTime, snap.AttemptsCount)
                    End If
                Catch ex As Exception
                    chkSQLDate_ret = False
                End Try
            End If

        End If
        Return chkSQLDate_ret
    End Function


    ''' <summary>
    ''' Sends one 48-byte NTP client request over UDP to the host's first IPv4 address and turns the
    ''' reply's transmit timestamp into local time. Any failure, including a host without IPv4 or a
    ''' timeout, returns Nothing.
    ''' </summary>
    Private Function QueryNtpServer(ntpServer As String) As DateTime?
        Dim socket As Socket = Nothing
        Try
            Dim ntpData = New Byte(47) {}
            ' 0x1B sets leap indicator 0, version 3 and mode 3 (client) in the first header byte.
            ntpData(0) = &H1B
            socket = New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)
            socket.ReceiveTimeout = NtpTimeout
            socket.SendTimeout = NtpTimeout
            Dim serverEndPoint = New IPEndPoint(Dns.GetHostAddresses(ntpServer).First(Function(ip) ip.AddressFamily = AddressFamily.InterNetwork), NtpPort)
            socket.Connect(serverEndPoint)
            socket.Send(ntpData)
            Dim rb = New Byte(47) {}
            Dim recv = socket.Receive(rb)
            If recv < 48 Then Return Nothing
            ' Bytes 40-43 are big-endian whole seconds since 1900, bytes 44-47 the fraction in
            ' units of 1/2^32 second; a fraction of 0x80000000 adds 500 ms. Decimal keeps the sum
            ' exact before conversion.
            Dim intPartRaw = CULng(CULng(rb(40)) << 24 Or CULng(rb(41)) << 16 Or CULng(rb(42)) << 8 Or rb(43))
            Dim fracPartRaw = CULng(CULng(rb(44)) << 24 Or CULng(rb(45)) << 16 Or CULng(rb(46)) << 8 Or rb(47))
            Dim milliseconds = Convert.ToUInt64(CDec(intPartRaw) * 1000D + (CDec(fracPartRaw) * 1000D) / CDec(&H100000000L))
            Return New DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(milliseconds).ToLocalTime()
        Catch
            Return Nothing
        Finally
            If socket IsNot Nothing Then
                Try : socket.Close() : socket.Dispose() : Catch : End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Records the HTTPS label in ServerTime first, then reads the trimmed body as date text in the
    ''' invariant culture, keeping its time zone, and only if that fails as whole seconds since the
    ''' Unix epoch; either becomes local time. Any other body or failure returns Nothing.
    ''' </summary>
    Private Function GetTimeFromHttps(url As String, ByRef lastServer As String) As DateTime?
        lastServer = _DekStr("LbRoWenGKV1DgWQ=")
        Dim snap = _state
        _state = New cTimeStateSnapshot(snap.DateTime, snap.IsLoaded, snap.Source, snap.LastError, lastServer, snap.AttemptsCount)
        Try
            Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            req.Timeout = HttpTimeout
            req.Method = "GET"
            Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                Using sr As New StreamReader(resp.GetResponseStream())
                    Dim txt = sr.ReadToEnd().Trim()
                    Dim dt As DateTime
                    If DateTime.TryParse(txt, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, dt) Then
                        Return dt.ToLocalTime()
                    End If
                    Dim unix As Long
                    If Long.TryParse(txt, unix) Then
                        Return New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(unix).ToLocalTime()
                    End If
                    Return Nothing
                End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    Public Sub Refresh()
        EnsureFetchStarted()
    End Sub

    Public ReadOnly Property TimeDifference() As TimeSpan?
        Get
            Dim snap = _state
            If snap.IsLoaded Then Return snap.DateTime - DateTime.Now
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Within 1500 seconds either way counts as synchronized: -30 s gives True, exactly 1500 s
    ''' gives False, and no loaded time gives False.
    ''' </summary>
    Public ReadOnly Property IsSystemClockSynchronized() As Boolean
        Get
            Dim diff = TimeDifference
            If diff.HasValue Then Return Math.Abs(diff.Value.TotalSeconds) < 1500
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Never changed after construction; every update builds a new instance, so one held reference
    ''' gives fields from the same moment.
    ''' </summary>
    Private Class cTimeStateSnapshot
        Public ReadOnly DateTime As DateTime
        Public ReadOnly IsLoaded As Boolean
        Public ReadOnly Source As String
        Public ReadOnly LastError As String
        Public ReadOnly ServerTime As String
        Public ReadOnly AttemptsCount As Integer
        Public Sub New(dt As DateTime, loaded As Boolean, src As String, err As String, srv As String, attempts As Integer)
            DateTime = dt : IsLoaded = loaded : Source = src : LastError = err : ServerTime = srv : AttemptsCount = attempts
        End Sub
    End Class

    ''' <summary>
    ''' Async functions can't take ByRef parameters, so the NTP step returns time, attempts and last
    ''' server in this object.
    ''' </summary>
    Private Class cNtpResult
        Public Time As DateTime?
        Public Attempts As Integer
        Public LastServer As String
    End Class

    ''' <summary>
    ''' Stops at the first source that succeeds, and that success records its source name and clears
    ''' the error. If all fail, the old time and source stay and only the error changes. Exceptions
    ''' become LastError instead of faulting the task.
    ''' </summary>
    Private Async Function FetchTimeAsyncInternal() As Task
        Dim attempts As Integer = _state.AttemptsCount
        Dim server As String = _state.ServerTime

        Try
            Dim ntpResult = Await GetTimeFromNtpAsync(attempts, server)
            attempts = ntpResult.Attempts
            server = ntpResult.LastServer

            If ntpResult.Time.HasValue Then
                _state = New cTimeStateSnapshot(ntpResult.Time.Value, True, "NTP", "", server, attempts)
                Return
            End If

            If Not String.IsNullOrEmpty(_httpFallbackUrl) Then
                Dim httpsTime = GetTimeFromHttps(_httpFallbackUrl, server)
                If httpsTime.HasValue Then
                    _state = New cTimeStateSnapshot(httpsTime.Value, True, "HTTPS", "", server, attempts)
                    Return
                End If
            End If

            If lSQLConn IsNot Nothing Then
                Dim snap = _state
                _state = New cTimeStateSnapshot(snap.DateTime, snap.IsLoaded, snap.Source, snap.LastError, server, attempts)
                ' Called without waiting, because with True it would poll this very task until the
                ' 20-second deadline.
                CheckSQLDate()
                If _state.IsLoaded Then Return
            End If

            Dim sn = _state
            _state = New cTimeStateSnapshot(sn.DateTime, sn.IsLoaded, sn.Source, "Nie udało się pobrać czasu z żadnego źródła", server, attempts)

        Catch ex As Exception
            Dim sn = _state
            _state = New cTimeStateSnapshot(sn.DateTime, sn.IsLoaded, sn.Source, ex.Message, server, attempts)
        End Try
    End Function

    ''' <summary>
    ''' Tries servers in list order with 50 ms between tries, counting each try and naming it in the
    ''' snapshot first; the first reply ends the loop, and otherwise Time stays Nothing.
    ''' </summary>
    Private Async Function GetTimeFromNtpAsync(startAttempts As Integer, startLastServer As String) As Task(Of cNtpResult)
        Dim r As New cNtpResult With {.Time = Nothing, .Attempts = startAttempts, .LastServer = startLastServer}
        For Each s As String In NtpServers
            r.LastServer = s

            Dim snap = _state
            _state = New cTimeStateSnapshot(snap.DateTime, snap.IsLoaded, snap.Source, snap.LastError, s, r.Attempts)
            Try
                r.Attempts += 1
                Dim t = QueryNtpServer(s)
                If t.HasValue Then
                    r.Time = t
                    Return r
                End If
            Catch
            End Try
            Await Task.Delay(50)
        Next
        Return r
    End Function

End Class
