Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Microsoft.Identity.Client

''' <summary>
''' OAuth2 sign-in and tokens of an e-mail account (Rodzaj 1 = Google, 2 = Microsoft 365), used for
''' SMTP XOAUTH2. Google: authorization-code flow with PKCE, the system browser and a loopback
''' listener on http://127.0.0.1:port/. Microsoft 365: MSAL, whose authority must be https; an
''' http authority (a sign-in service on this machine) gets the same plain code flow as Google.
''' The endpoints come from the settings below (environment variables); the defaults are the
''' providers' public endpoints. The client ids and secrets of Form1 are sent as they are kept.
''' </summary>
Public Class OAuth2Helper
    Private Const GoogleZakres As String = "https://mail.google.com/ openid email profile"
    Private Shared ReadOnly M365Zakresy As String() = {"https://outlook.office.com/SMTP.Send"}
    Private Const CzasOczekiwaniaSek As Integer = 180

    ''' <summary>Opens the sign-in page; the system browser unless replaced (xdg-open where the shell can't open a URL, as under Mono).</summary>
    Public Shared OtworzPrzegladarke As Action(Of String) = Sub(Url)
                                                                Try
                                                                    Process.Start(New ProcessStartInfo(Url) With {.UseShellExecute = True})
                                                                Catch ex As ComponentModel.Win32Exception
                                                                    Process.Start("xdg-open", """" & Url & """")
                                                                End Try
                                                            End Sub

    Private LSqlConn As SqlConnection = Nothing
    Private LKonfId As Integer = -1
    Private LRodzaj As Integer = 0

    Public ReadOnly Property AccessToken As String = ""
    ''' <summary>Google: the refresh token. MSAL: its serialized token cache (Base64).</summary>
    Public ReadOnly Property RefreshToken As String = ""
    Public ReadOnly Property TokenValidUntil As Date = #1/1/1900#
    ''' <summary>Valid-until of the refresh token, when the provider tells it; else 1900-01-01.</summary>
    Public ReadOnly Property GTokenRefreshValidUntil As Date = #1/1/1900#
    Public ReadOnly Property Email As String = ""
    Public ReadOnly Property UserName As String = ""
    ''' <summary>Empty after a successful call, otherwise the error of the last call.</summary>
    Public ReadOnly Property ErrorFunctionResult As String = ""

    Public Sub New(SqlConn As SqlConnection, KonfId As Integer)
        InitSQL(SqlConn, KonfId)
    End Sub

    Private Shared Function Ustawienie(Nazwa As String, Domyslna As String) As String
        Dim v As String = Environment.GetEnvironmentVariable(Nazwa)
        Return If(String.IsNullOrEmpty(v), Domyslna, v)
    End Function
    Private Shared ReadOnly Property GoogleAuthUrl As String
        Get
            Return Ustawienie("OBVIRIO_OAUTH_GOOGLE_AUTH_URL", "https://accounts.google.com/o/oauth2/v2/auth")
        End Get
    End Property
    Private Shared ReadOnly Property GoogleTokenUrl As String
        Get
            Return Ustawienie("OBVIRIO_OAUTH_GOOGLE_TOKEN_URL", "https://oauth2.googleapis.com/token")
        End Get
    End Property
    Private Shared ReadOnly Property GoogleUserInfoUrl As String
        Get
            Return Ustawienie("OBVIRIO_OAUTH_GOOGLE_USERINFO_URL", "https://openidconnect.googleapis.com/v1/userinfo")
        End Get
    End Property
    Private Shared ReadOnly Property M365Authority As String
        Get
            Return Ustawienie("OBVIRIO_OAUTH_M365_AUTHORITY", "https://login.microsoftonline.com/common").TrimEnd("/"c)
        End Get
    End Property
    Private Shared ReadOnly Property M365Msal As Boolean
        Get
            Return M365Authority.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Returns a valid access token, refreshing it (and saving the new one to the bound row) when
    ''' it expires within a minute. Returns "" with ErrorFunctionResult set on failure.
    ''' </summary>
    Public Function GetCurrentAccessToken() As String
        _ErrorFunctionResult = ""
        If AccessToken.Length > 0 AndAlso TokenValidUntil > Date.Now.AddMinutes(1) Then Return AccessToken
        If RefreshToken.Length = 0 Then
            _ErrorFunctionResult = "Brak tokenu odświeżania oAuth2 - wymagana ponowna autoryzacja konta."
            Return ""
        End If
        Dim ok As Boolean
        If LRodzaj = 2 AndAlso M365Msal Then
            ok = OdswiezMsal()
        ElseIf LRodzaj = 2 Then
            ok = ZadanieTokenu(M365Authority & "/oauth2/v2.0/token", Form1.ApiO365ClientId, "",
                               "grant_type=refresh_token&refresh_token=" & Uri.EscapeDataString(RefreshToken))
        Else
            ok = ZadanieTokenu(GoogleTokenUrl, Form1.ApiGoogleClientId, Form1.ApiGoogleSck,
                               "grant_type=refresh_token&refresh_token=" & Uri.EscapeDataString(RefreshToken))
        End If
        If Not ok Then Return ""
        If LSqlConn IsNot Nothing AndAlso LKonfId > 0 Then
            Dim blad As String = ""
            If Not UpdateSQLConfig(Nothing) Then blad = ErrorFunctionResult
            _ErrorFunctionResult = blad
        End If
        Return AccessToken
    End Function

    ''' <summary>Binds the helper to the settings row (konf_id) that UpdateSQLConfig writes.</summary>
    Public Sub InitSQL(SqlConn As SqlConnection, KonfId As Integer)
        LSqlConn = SqlConn
        LKonfId = KonfId
    End Sub

    ''' <summary>
    ''' Writes the tokens and their expiries to the bound row, encrypted as KontoEmailKonfiguracja
    ''' reads them (konf_strSL11/12, konf_date4/5).
    ''' </summary>
    Public Function UpdateSQLConfig(Trans As SqlTransaction) As Boolean
        _ErrorFunctionResult = ""
        If LSqlConn Is Nothing OrElse LKonfId <= 0 Then
            _ErrorFunctionResult = "Brak konfiguracji konta do zapisu tokenów oAuth2."
            Return False
        End If
        Try
            Using cmd As New SqlCommand("UPDATE dbo.ralsaza_konfiguracja SET konf_strSL11=@at, konf_strSL12=@rt, konf_date4=@d4, konf_date5=@d5 WHERE konf_id=@id", LSqlConn, Trans)
                cmd.Parameters.Add("@at", SqlDbType.NVarChar, -1).Value = EncryptAES(AccessToken, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                cmd.Parameters.Add("@rt", SqlDbType.NVarChar, -1).Value = EncryptAES(RefreshToken, PassDeCode("<TOKEN_ENCRYPTION_KEY>"))
                cmd.Parameters.Add("@d4", SqlDbType.DateTime).Value = TokenValidUntil
                cmd.Parameters.Add("@d5", SqlDbType.DateTime).Value = GTokenRefreshValidUntil
                cmd.Parameters.Add("@id", SqlDbType.Int).Value = LKonfId
                If cmd.ExecuteNonQuery() > 0 Then Return True
            End Using
            _ErrorFunctionResult = "Nie znaleziono konfiguracji konta (" & LKonfId & ") do zapisu tokenów oAuth2."
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd zapisu tokenów oAuth2: " & ex.Message
        End Try
        Return False
    End Function

    ''' <summary>Takes the tokens of a saved account (p8, p9: passed as 0, not used).</summary>
    Public Sub SetTokens(Rodzaj As Integer, AccessToken As String, RefreshToken As String, AccessValidUntil As Date, RefreshValidUntil As Date,
                         KonfId As Integer, SqlConn As SqlConnection, p8 As Integer, p9 As Integer)
        LRodzaj = Rodzaj
        _AccessToken = If(AccessToken, "")
        _RefreshToken = If(RefreshToken, "")
        _TokenValidUntil = AccessValidUntil
        _GTokenRefreshValidUntil = RefreshValidUntil
        InitSQL(SqlConn, KonfId)
    End Sub

    ''' <summary>Interactive Google sign-in in the system browser. Sets the tokens, Email and UserName.</summary>
    Public Function StartGoogleoAuth2() As Boolean
        If Not ZalogujKodem(GoogleAuthUrl, GoogleTokenUrl, GoogleUserInfoUrl, Form1.ApiGoogleClientId, Form1.ApiGoogleSck, GoogleZakres, "&access_type=offline&prompt=consent") Then Return False
        LRodzaj = 1
        Return True
    End Function

    ''' <summary>Interactive Microsoft 365 sign-in; success is an empty ErrorFunctionResult.</summary>
    Public Async Function O365LoginAsync(OwnerHandle As IntPtr) As Task
        _ErrorFunctionResult = ""
        If Not M365Msal Then
            If ZalogujKodem(M365Authority & "/oauth2/v2.0/authorize", M365Authority & "/oauth2/v2.0/token", M365Authority & "/oidc/userinfo",
                            Form1.ApiO365ClientId, "", String.Join(" ", M365Zakresy) & " offline_access openid email profile", "") Then LRodzaj = 2
            Return
        End If
        Try
            LCacheMsal = Nothing
            Dim app = AplikacjaMsal()
            Dim r As AuthenticationResult = Await app.AcquireTokenInteractive(M365Zakresy).WithParentActivityOrWindow(OwnerHandle).WithUseEmbeddedWebView(False).ExecuteAsync()
            _AccessToken = r.AccessToken
            _TokenValidUntil = r.ExpiresOn.LocalDateTime
            _Email = r.Account.Username
            _UserName = If(r.ClaimsPrincipal?.FindFirst("name")?.Value, "")
            _RefreshToken = If(LCacheMsal Is Nothing, "", Convert.ToBase64String(LCacheMsal))
            LRodzaj = 2
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd autoryzacji Microsoft 365: " & ex.Message
        End Try
    End Function

    ''' <summary>MSAL client whose token cache is kept in LCacheMsal (and so in RefreshToken).</summary>
    Private LCacheMsal As Byte() = Nothing
    Private Function AplikacjaMsal() As IPublicClientApplication
        Dim app = PublicClientApplicationBuilder.Create(Form1.ApiO365ClientId).WithAuthority(M365Authority).WithRedirectUri("http://localhost").Build()
        app.UserTokenCache.SetBeforeAccess(Sub(a) If LCacheMsal IsNot Nothing Then a.TokenCache.DeserializeMsalV3(LCacheMsal))
        app.UserTokenCache.SetAfterAccess(Sub(a) If a.HasStateChanged Then LCacheMsal = a.TokenCache.SerializeMsalV3())
        Return app
    End Function

    Private Function OdswiezMsal() As Boolean
        Try
            LCacheMsal = Convert.FromBase64String(RefreshToken)
            Dim app = AplikacjaMsal()
            Dim r As AuthenticationResult = Task.Run(Async Function()
                                                         Dim konta = Await app.GetAccountsAsync()
                                                         Return Await app.AcquireTokenSilent(M365Zakresy, konta.FirstOrDefault).ExecuteAsync()
                                                     End Function).Result
            _AccessToken = r.AccessToken
            _TokenValidUntil = r.ExpiresOn.LocalDateTime
            _RefreshToken = Convert.ToBase64String(LCacheMsal)
            Return True
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd odświeżenia tokenu Microsoft 365: " & If(ex.InnerException, ex).Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Authorization-code flow with PKCE: opens AuthUrl, receives the code on a loopback listener,
    ''' exchanges it at TokenUrl and reads the e-mail and name from UserInfoUrl.
    ''' </summary>
    Private Function ZalogujKodem(AuthUrl As String, TokenUrl As String, UserInfoUrl As String, ClientId As String, Secret As String, Zakres As String, Dodatkowe As String) As Boolean
        _ErrorFunctionResult = ""
        Dim kod As String = ""
        Dim weryfikator As String = Losowy(32)
        Dim stan As String = Losowy(16)
        Dim redirect As String
        Try
            Dim wolny As New Sockets.TcpListener(IPAddress.Loopback, 0)
            wolny.Start()
            redirect = "http://127.0.0.1:" & CType(wolny.LocalEndpoint, IPEndPoint).Port & "/"
            wolny.Stop()
            Using nasluch As New HttpListener
                nasluch.Prefixes.Add(redirect)
                nasluch.Start()
                Dim zadanie = nasluch.GetContextAsync()
                Dim challenge As String
                Using sha = System.Security.Cryptography.SHA256.Create
                    challenge = Base64Url(sha.ComputeHash(Encoding.ASCII.GetBytes(weryfikator)))
                End Using
                OtworzPrzegladarke(AuthUrl & If(AuthUrl.Contains("?"), "&", "?") & "response_type=code&client_id=" & Uri.EscapeDataString(ClientId) &
                                   "&redirect_uri=" & Uri.EscapeDataString(redirect) & "&scope=" & Uri.EscapeDataString(Zakres) & "&state=" & stan &
                                   "&code_challenge=" & challenge & "&code_challenge_method=S256" & Dodatkowe)
                ' The window stays responsive while the browser signs in.
                Dim koniec As Date = Date.Now.AddSeconds(CzasOczekiwaniaSek)
                Do Until zadanie.Wait(100) OrElse Date.Now > koniec
                    If Application.MessageLoop Then Application.DoEvents()
                Loop
                If Not zadanie.IsCompleted Then
                    _ErrorFunctionResult = "Przekroczono czas oczekiwania na autoryzację oAuth2."
                    Return False
                End If
                Dim ctx = zadanie.Result
                Dim q = ctx.Request.QueryString
                Dim strona As Byte() = Encoding.UTF8.GetBytes("<html><head><meta charset=""utf-8""></head><body>" & If(q("code") IsNot Nothing, "Autoryzacja zakończona. Możesz zamknąć to okno.", "Autoryzacja nieudana.") & "</body></html>")
                ctx.Response.ContentType = "text/html; charset=utf-8"
                ctx.Response.OutputStream.Write(strona, 0, strona.Length)
                ctx.Response.Close()
                If q("error") IsNot Nothing Then
                    _ErrorFunctionResult = "Autoryzacja oAuth2 odrzucona: " & q("error") & " " & q("error_description")
                    Return False
                End If
                If q("state") <> stan OrElse String.IsNullOrEmpty(q("code")) Then
                    _ErrorFunctionResult = "Nieprawidłowa odpowiedź autoryzacji oAuth2."
                    Return False
                End If
                kod = q("code")
            End Using
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd autoryzacji oAuth2: " & ex.Message
            Return False
        End Try

        _RefreshToken = ""
        _GTokenRefreshValidUntil = #1/1/1900#
        If Not ZadanieTokenu(TokenUrl, ClientId, Secret, "grant_type=authorization_code&code=" & Uri.EscapeDataString(kod) & "&redirect_uri=" & Uri.EscapeDataString(redirect) & "&code_verifier=" & weryfikator) Then Return False

        Try
            Using http As New HttpClient
                http.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", AccessToken)
                Dim odp = Task.Run(Function() http.GetAsync(UserInfoUrl)).Result
                Dim pola = JsonPola(odp.Content.ReadAsStringAsync().Result)
                If Not odp.IsSuccessStatusCode OrElse Not pola.ContainsKey("email") Then
                    _ErrorFunctionResult = "Błąd pobrania danych użytkownika oAuth2: " & CInt(odp.StatusCode)
                    Return False
                End If
                _Email = pola("email")
                _UserName = If(pola.ContainsKey("name"), pola("name"), "")
            End Using
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd pobrania danych użytkownika oAuth2: " & If(ex.InnerException, ex).Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>POST to the token endpoint; takes the tokens of the answer or sets ErrorFunctionResult.</summary>
    Private Function ZadanieTokenu(TokenUrl As String, ClientId As String, Secret As String, Pola As String) As Boolean
        _ErrorFunctionResult = ""
        Try
            Dim tresc As String = Pola & "&client_id=" & Uri.EscapeDataString(ClientId) & If(String.IsNullOrEmpty(Secret), "", "&client_secret=" & Uri.EscapeDataString(Secret))
            Using http As New HttpClient
                Dim odp = Task.Run(Function() http.PostAsync(TokenUrl, New StringContent(tresc, Encoding.UTF8, "application/x-www-form-urlencoded"))).Result
                Dim w = JsonPola(odp.Content.ReadAsStringAsync().Result)
                If Not odp.IsSuccessStatusCode OrElse Not w.ContainsKey("access_token") Then
                    _ErrorFunctionResult = "Serwer autoryzacji odrzucił żądanie tokenu oAuth2 (" & CInt(odp.StatusCode) & "): " &
                        If(w.ContainsKey("error"), w("error"), "") & If(w.ContainsKey("error_description"), " " & w("error_description"), "")
                    Return False
                End If
                _AccessToken = w("access_token")
                _TokenValidUntil = Date.Now.AddSeconds(If(w.ContainsKey("expires_in"), CDbl(w("expires_in")), 3600))
                ' A refresh answer may carry no new refresh token; the old one stays.
                If w.ContainsKey("refresh_token") Then _RefreshToken = w("refresh_token")
                If w.ContainsKey("refresh_token_expires_in") Then _GTokenRefreshValidUntil = Date.Now.AddSeconds(CDbl(w("refresh_token_expires_in")))
                Return True
            End Using
        Catch ex As Exception
            _ErrorFunctionResult = "Błąd połączenia z serwerem autoryzacji oAuth2: " & If(ex.InnerException, ex).Message
            Return False
        End Try
    End Function

    Private Shared Function JsonPola(Tekst As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        Try
            Using doc = System.Text.Json.JsonDocument.Parse(Tekst)
                For Each p In doc.RootElement.EnumerateObject()
                    d(p.Name) = p.Value.ToString()
                Next
            End Using
        Catch
        End Try
        Return d
    End Function

    Private Shared Function Losowy(Bajty As Integer) As String
        Dim b(Bajty - 1) As Byte
        Using rng = System.Security.Cryptography.RandomNumberGenerator.Create
            rng.GetBytes(b)
        End Using
        Return Base64Url(b)
    End Function

    Private Shared Function Base64Url(b As Byte()) As String
        Return Convert.ToBase64String(b).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function
End Class
