Imports System.Net.Http
Imports System.Windows.Forms

''' <summary>
''' OAuth2Helper against the sign-in stand-in (stubs/OAuthStandIn), started in-process. No browser:
''' the page is followed with HttpClient, whose redirect reaches the helper's loopback listener.
''' </summary>
Public Class OAuthTests
    Implements IDisposable

    Private ReadOnly Serwer As New OAuthStandIn.SerwerOAuth

    Public Sub New()
        Dim wolny As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        wolny.Start()
        Dim port As Integer = CType(wolny.LocalEndpoint, Net.IPEndPoint).Port
        wolny.Stop()
        Serwer.Start(port)
        Dim adres As String = "http://127.0.0.1:" & port
        Environment.SetEnvironmentVariable("OBVIRIO_OAUTH_GOOGLE_AUTH_URL", adres & "/o/oauth2/v2/auth")
        Environment.SetEnvironmentVariable("OBVIRIO_OAUTH_GOOGLE_TOKEN_URL", adres & "/token")
        Environment.SetEnvironmentVariable("OBVIRIO_OAUTH_GOOGLE_USERINFO_URL", adres & "/v1/userinfo")
        Environment.SetEnvironmentVariable("OBVIRIO_OAUTH_M365_AUTHORITY", adres & "/common")
        OAuth2Helper.OtworzPrzegladarke = Sub(Url) Task.Run(Function() New HttpClient().GetAsync(Url))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Serwer.Stop()
    End Sub

    <Fact>
    Public Sub Google_LogowanieDajeTokenyIAdres()
        Dim oa As New OAuth2Helper(Nothing, -1)
        Assert.True(oa.StartGoogleoAuth2(), oa.ErrorFunctionResult)
        Assert.Equal("uzytkownik@example.com", oa.Email)
        Assert.Equal("Użytkownik Testowy", oa.UserName)
        Assert.True(oa.TokenValidUntil > Date.Now.AddMinutes(50))
        Assert.True(oa.GTokenRefreshValidUntil > Date.Now.AddDays(6))
        Assert.NotEqual("", oa.RefreshToken)
        ' A valid token is handed out as it is.
        Assert.Equal(oa.AccessToken, oa.GetCurrentAccessToken())
    End Sub

    <Fact>
    Public Async Function M365_LogowanieZwyklymPrzeplywem() As Task
        Dim oa As New OAuth2Helper(Nothing, -1)
        Await oa.O365LoginAsync(IntPtr.Zero)
        Assert.Equal("", oa.ErrorFunctionResult)
        Assert.Equal("uzytkownik@example.com", oa.Email)
        Assert.NotEqual("", oa.AccessToken)
    End Function

    <Fact>
    Public Sub WygaslyToken_OdswiezanyTokenemOdswiezania()
        Dim oa As New OAuth2Helper(Nothing, -1)
        Assert.True(oa.StartGoogleoAuth2(), oa.ErrorFunctionResult)
        Dim stary As String = oa.AccessToken
        oa.SetTokens(1, stary, oa.RefreshToken, Date.Now.AddMinutes(-5), oa.GTokenRefreshValidUntil, -1, Nothing, 0, 0)
        Dim nowy As String = oa.GetCurrentAccessToken()
        Assert.Equal("", oa.ErrorFunctionResult)
        Assert.NotEqual("", nowy)
        Assert.NotEqual(stary, nowy)
        Assert.True(oa.TokenValidUntil > Date.Now.AddMinutes(50))
    End Sub

    <Fact>
    Public Sub OdrzuconeOdswiezenie_DajeBladIPustyToken()
        Dim oa As New OAuth2Helper(Nothing, -1)
        oa.SetTokens(1, "stary", "nieznany-token", Date.Now.AddMinutes(-5), Date.Now.AddDays(1), -1, Nothing, 0, 0)
        Assert.Equal("", oa.GetCurrentAccessToken())
        Assert.Contains("invalid_grant", oa.ErrorFunctionResult)
    End Sub

    <Fact>
    Public Sub OdrzuconeLogowanie_GdySerwerTokenowNieOdpowiada()
        Environment.SetEnvironmentVariable("OBVIRIO_OAUTH_GOOGLE_TOKEN_URL", "http://127.0.0.1:1/token")
        Dim oa As New OAuth2Helper(Nothing, -1)
        Assert.False(oa.StartGoogleoAuth2())
        Assert.NotEqual("", oa.ErrorFunctionResult)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Tokeny_ZapisaneIOdczytaneZKonta()
        TestDb.Polacz()
        Dim oa As New OAuth2Helper(Nothing, -1)
        Assert.True(oa.StartGoogleoAuth2(), oa.ErrorFunctionResult)
        Dim ke As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 1, oa)
        Assert.True(ke.DodajPowrawKonfiguracjeEmail(-1, False, oa.Email, "127.0.0.1", oa.Email, "", 2525, KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, True, "", Nothing, 1))
        Dim id As Integer = ke.EmailIdKonfiguracji

        ' The expired token read back is refreshed and the new one saved to the same row.
        Dim oa2 As New OAuth2Helper(Nothing, -1)
        Dim ke2 As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, oa2)
        Assert.True(ke2.ZaladujKonfiguracjeEmail(id))
        Assert.Equal(1, ke2.oAuth2Rodzaj)
        Assert.Equal(oa.AccessToken, ke2.oAuth2TokenAccess)
        Assert.Equal(oa.RefreshToken, ke2.oAuth2TokenRefresh)
        oa2.SetTokens(1, oa2.AccessToken, oa2.RefreshToken, Date.Now.AddMinutes(-5), oa2.GTokenRefreshValidUntil, ke2.EmailKonfId, Form1.Myconn.SqlConn, 0, 0)
        Dim nowy As String = oa2.GetCurrentAccessToken()
        Assert.Equal("", oa2.ErrorFunctionResult)
        Dim ke3 As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)
        Assert.True(ke3.ZaladujKonfiguracjeEmail(id))
        Assert.Equal(nowy, ke3.oAuth2TokenAccess)
        Assert.True(ke3.oAuth2TokenWaznosc > Date.Now.AddMinutes(50))
        Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_konfiguracja WHERE konf_id=@id", Nothing, Nothing, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@id", ke3.EmailKonfId)})
    End Sub
    Private Shared Function Kontrolka(Of T As Control)(fm As Form, Nazwa As String) As T
        Return CType(fm.Controls.Find(Nazwa, True)(0), T)
    End Function

    <Fact>
    Public Sub OknoKonta_PrzyciskGoogleUstawiaKontoOAuth()
        Using fm As New fm_KonfigEmail
            fm.Show()
            Kontrolka(Of Button)(fm, "bt_GoogleOAuth2").PerformClick()
            Assert.Equal("Użytkownik Testowy <uzytkownik@example.com>", Kontrolka(Of TextBox)(fm, "tx_email_od").Text)
            Assert.Equal("uzytkownik@example.com", Kontrolka(Of TextBox)(fm, "tx_smtp_login").Text)
            Assert.Equal("smtp.gmail.com", Kontrolka(Of TextBox)(fm, "tx_smtp_server").Text)
            Assert.StartsWith("oAuth2: GMAIL/Google, Ważność autoryzacji do: ", Kontrolka(Of Label)(fm, "lb_oAuth2").Text)
            fm.Close()
        End Using
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub OknoKonta_KontoGoogleZapisaneIOtwarteDoPoprawy()
        TestDb.Polacz()
        Dim ke As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42)
        Dim przed As Integer = ke.LiczbaSkonfigurowanychKontEmail()
        Using fm As New fm_KonfigEmail
            fm.Show()
            Kontrolka(Of Button)(fm, "bt_GoogleOAuth2").PerformClick()
            Kontrolka(Of TextBox)(fm, "tx_smtp_server").Text = "127.0.0.1"
            Kontrolka(Of Button)(fm, "bt_OK").PerformClick()
            Assert.Equal(1, fm.WynikDodawaniaKonta)
        End Using
        Assert.Equal(przed + 1, ke.LiczbaSkonfigurowanychKontEmail())
        Dim id As Integer = -1
        Wspolne_RALSAZA.sql_Select_Value(Form1.Myconn.SqlConn, True, id, "SELECT max(konf_konfId) AS M FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=42 AND konf_int1=1974", "M", Nothing, Nothing, 1500, Nothing)
        Using fm As New fm_KonfigEmail
            fm.KonfiguracjaId = id
            fm.Show()
            Assert.Equal("127.0.0.1", Kontrolka(Of TextBox)(fm, "tx_smtp_server").Text)
            Assert.StartsWith("oAuth2: GMAIL/Google, Ważność autoryzacji do: ", Kontrolka(Of Label)(fm, "lb_oAuth2").Text)
            fm.Close()
        End Using
        Wspolne_RALSAZA.sql_Exec(Form1.Myconn.SqlConn, True, "DELETE FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=42 AND konf_konfId=@id", Nothing, Nothing, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@id", id)})
    End Sub
End Class
