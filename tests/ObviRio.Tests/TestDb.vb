''' <summary>
''' Connection to the database stand-in that stubs/start-all.sh starts (a TDS listener over
''' PostgreSQL with the Subiekt GT schema subset). The settings come from the same variables.
''' </summary>
Public Module TestDb
    Public ReadOnly Property Serwer As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLSRV"), "127.0.0.1,14330")
    Public ReadOnly Property Login As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLLOGIN"), "sa")
    Public ReadOnly Property Haslo As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLPASS"), "Sa_12345")
    Public ReadOnly Property Baza As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLDB"), "subiekt_test")

    ''' <summary>Opens Form1.Myconn on the test database the way the program does (UstawSQL).</summary>
    Public Function Polacz() As Wspolne_RALSAZA.StructBazaSQL_NonCOM
        With Form1.Myconn
            .SqlSrv = Serwer : .SqlLogin = Login : .SqlHaslo = Haslo : .WinAuth = False : .SqlBaza = Baza
        End With
        Assert.True(Wspolne_RALSAZA.UstawSQL(Form1.Myconn, "ObviRioTests"))
        Return Form1.Myconn
    End Function
End Module
