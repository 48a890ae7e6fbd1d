' Console host of the OAuth2 sign-in stand-in (see SerwerOAuth.vb).
' Usage: mono OAuthStandIn.exe [port]   (default: OBVIRIO_OAUTH_STANDIN_PORT or 14380)
Module Program
    Sub Main(args As String())
        Dim port As Integer = 14380
        If args.Length > 0 Then
            port = CInt(args(0))
        ElseIf Environment.GetEnvironmentVariable("OBVIRIO_OAUTH_STANDIN_PORT") IsNot Nothing Then
            port = CInt(Environment.GetEnvironmentVariable("OBVIRIO_OAUTH_STANDIN_PORT"))
        End If
        Dim s As New SerwerOAuth
        s.Start(port)
        Console.WriteLine("OAuth2 stand-in on http://127.0.0.1:" & port & "/ (Google: /auth /token /userinfo; M365 authority: http://127.0.0.1:" & port & "/common)")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
