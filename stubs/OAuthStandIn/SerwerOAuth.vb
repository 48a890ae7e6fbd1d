' Stand-in for the Google and Microsoft 365 OAuth2 sign-in services (not rebuilt): a plain
' HttpListener that lets OAuth2Helper's authorization-code flow run on this machine.
' There is no user check: the authorization endpoint redirects at once with a code.
'   GET  .../auth or .../authorize  -> 302 to redirect_uri?code=...&state=...
'   POST .../token                  -> authorization_code (PKCE S256 checked) or refresh_token grant
'   GET  .../userinfo               -> {"email","name"} for a valid Bearer access token
' Any client_id is accepted. Tokens are random and kept in memory only.
Imports System.Net
Imports System.Text
Imports System.Web

Public Class SerwerOAuth
    ''' <summary>The signed-in identity that userinfo reports.</summary>
    Public Property Email As String = "uzytkownik@example.com"
    Public Property Nazwa As String = "Użytkownik Testowy"
    ''' <summary>Lifetimes in seconds of the access and refresh tokens issued.</summary>
    Public Property WaznoscTokenu As Integer = 3600
    Public Property WaznoscOdswiezania As Integer = 7 * 24 * 3600

    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Kody As New Dictionary(Of String, String())   ' code -> {challenge, redirect_uri}
    Private ReadOnly Dostepy As New Dictionary(Of String, Date)     ' access token -> valid until
    Private ReadOnly Odswiezenia As New Dictionary(Of String, Date) ' refresh token -> valid until
    Private ReadOnly Rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create

    ''' <summary>Starts listening on http://127.0.0.1:port/ (any path below it).</summary>
    Public Sub Start(Port As Integer)
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Listener.Start()
        Listener.BeginGetContext(AddressOf Obsluz, Nothing)
    End Sub

    Public Sub [Stop]()
        Try
            Listener.Close()
        Catch
        End Try
    End Sub

    Private Sub Obsluz(ar As IAsyncResult)
        Dim ctx As HttpListenerContext
        Try
            ctx = Listener.EndGetContext(ar)
            Listener.BeginGetContext(AddressOf Obsluz, Nothing)
        Catch
            Exit Sub ' stopped
        End Try
        Try
            SyncLock Kody
                Dim sciezka As String = ctx.Request.Url.AbsolutePath.TrimEnd("/"c).ToLowerInvariant
                If sciezka.EndsWith("/auth") OrElse sciezka.EndsWith("/authorize") Then
                    Autoryzuj(ctx)
                ElseIf sciezka.EndsWith("/token") AndAlso ctx.Request.HttpMethod = "POST" Then
                    Dim dane As String
                    Using r As New IO.StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                        dane = r.ReadToEnd
                    End Using
                    Token(ctx, HttpUtility.ParseQueryString(dane))
                ElseIf sciezka.EndsWith("/userinfo") Then
                    Dim auth As String = If(ctx.Request.Headers("Authorization"), "")
                    Dim tok As String = If(auth.StartsWith("Bearer "), auth.Substring(7), "")
                    If Dostepy.ContainsKey(tok) AndAlso Dostepy(tok) > Date.Now Then
                        Odpowiedz(ctx, 200, "{""email"":""" & Json(Email) & """,""name"":""" & Json(Nazwa) & """}")
                    Else
                        Odpowiedz(ctx, 401, "{""error"":""invalid_token""}")
                    End If
                Else
                    Odpowiedz(ctx, 404, "{""error"":""not_found""}")
                End If
            End SyncLock
        Catch ex As Exception
            Try : Odpowiedz(ctx, 500, "{""error"":""server_error""}") : Catch : End Try
        End Try
    End Sub

    Private Sub Autoryzuj(ctx As HttpListenerContext)
        Dim q = ctx.Request.QueryString
        Dim redirect As String = q("redirect_uri")
        If String.IsNullOrEmpty(redirect) OrElse q("response_type") <> "code" Then
            Odpowiedz(ctx, 400, "{""error"":""invalid_request""}")
            Exit Sub
        End If
        Dim kod As String = Losowy()
        Kody(kod) = {If(q("code_challenge"), ""), redirect}
        ctx.Response.StatusCode = 302
        ctx.Response.RedirectLocation = redirect & If(redirect.Contains("?"), "&", "?") & "code=" & Uri.EscapeDataString(kod) & "&state=" & Uri.EscapeDataString(If(q("state"), ""))
        ctx.Response.Close()
    End Sub

    Private Sub Token(ctx As HttpListenerContext, f As Specialized.NameValueCollection)
        Select Case f("grant_type")
            Case "authorization_code"
                Dim kod As String = If(f("code"), "")
                If Not Kody.ContainsKey(kod) Then Odpowiedz(ctx, 400, "{""error"":""invalid_grant""}") : Exit Sub
                Dim k = Kody(kod)
                Kody.Remove(kod) ' a code is good once
                ' The code_challenge_method parameter is never read, so a stored challenge is
                ' always compared as S256 of the verifier. A real service that honours PKCE
                ' compares a challenge sent with method plain directly against the verifier. The
                ' scope is ignored as well, so no id_token is ever returned, even where the real
                ' services would return one for an openid scope.
                If k(1) <> f("redirect_uri") OrElse (k(0).Length > 0 AndAlso k(0) <> S256(If(f("code_verifier"), ""))) Then
                    Odpowiedz(ctx, 400, "{""error"":""invalid_grant""}")
                    Exit Sub
                End If
                Wydaj(ctx, True)
            Case "refresh_token"
                Dim rt As String = If(f("refresh_token"), "")
                If Not Odswiezenia.ContainsKey(rt) OrElse Odswiezenia(rt) < Date.Now Then
                    Odpowiedz(ctx, 400, "{""error"":""invalid_grant"",""error_description"":""Token has been expired or revoked.""}")
                    Exit Sub
                End If
                ' A refresh returns only a new access token, and the old refresh token stays valid
                ' until its own expiry. Microsoft's identity platform returns a new refresh token
                ' with each refresh.
                Wydaj(ctx, False)
            Case Else
                Odpowiedz(ctx, 400, "{""error"":""unsupported_grant_type""}")
        End Select
    End Sub

    ''' <summary>Issues a new access token, and a refresh token after a code exchange.</summary>
    Private Sub Wydaj(ctx As HttpListenerContext, ZOdswiezeniem As Boolean)
        Dim at As String = Losowy()
        Dostepy(at) = Date.Now.AddSeconds(WaznoscTokenu)
        Dim sb As New StringBuilder("{""access_token"":""" & at & """,""token_type"":""Bearer"",""expires_in"":" & WaznoscTokenu)
        If ZOdswiezeniem Then
            Dim rt As String = Losowy()
            Odswiezenia(rt) = Date.Now.AddSeconds(WaznoscOdswiezania)
            sb.Append(",""refresh_token"":""" & rt & """,""refresh_token_expires_in"":" & WaznoscOdswiezania)
        End If
        Odpowiedz(ctx, 200, sb.Append("}").ToString)
    End Sub

    Private Function Losowy() As String
        Dim b(23) As Byte
        Rng.GetBytes(b)
        Return Base64Url(b)
    End Function

    Private Shared Function S256(Weryfikator As String) As String
        Using sha = System.Security.Cryptography.SHA256.Create
            Return Base64Url(sha.ComputeHash(Encoding.ASCII.GetBytes(Weryfikator)))
        End Using
    End Function

    Private Shared Function Base64Url(b As Byte()) As String
        Return Convert.ToBase64String(b).TrimEnd("="c).Replace("+"c, "-"c).Replace("/"c, "_"c)
    End Function

    Private Shared Function Json(s As String) As String
        Return s.Replace("\", "\\").Replace("""", "\""")
    End Function

    Private Shared Sub Odpowiedz(ctx As HttpListenerContext, Status As Integer, Tresc As String)
        Dim b As Byte() = Encoding.UTF8.GetBytes(Tresc)
        ctx.Response.StatusCode = Status
        ctx.Response.ContentType = "application/json; charset=utf-8"
        ctx.Response.ContentLength64 = b.Length
        ctx.Response.OutputStream.Write(b, 0, b.Length)
        ctx.Response.Close()
    End Sub
End Class
