Imports System.Reflection

' The tests share Form1's static connection and settings, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Connection to the database stand-in that stubs/start-all.sh starts (a TDS listener over
''' PostgreSQL with the Subiekt GT schema subset). The settings come from the same variables.
''' </summary>
Public Module TestDb
    Public ReadOnly Property Serwer As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLSRV"), "127.0.0.1,14330")
    Public ReadOnly Property Login As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLLOGIN"), "sa")
    Public ReadOnly Property Haslo As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLPASS"), "Sa_12345")
    Public ReadOnly Property Baza As String = If(Environment.GetEnvironmentVariable("OBVIRIO_SQLDB"), "subiekt_test")

    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>Opens Form1.Myconn on the test database the way the program does (UstawSQL).</summary>
    Public Function Polacz() As Wspolne_RALSAZA.StructBazaSQL_NonCOM
        With Form1.Myconn
            .SqlSrv = Serwer : .SqlLogin = Login : .SqlHaslo = Haslo : .WinAuth = False : .SqlBaza = Baza
        End With
        Assert.True(Wspolne_RALSAZA.UstawSQL(Form1.Myconn, "ObviRioTests"))
        Return Form1.Myconn
    End Function

    ''' <summary>
    ''' Connects and prepares the database the way Form1_Start does after login: the settings sets
    ''' (which create ralsaza_konfiguracja), the session table, the program's own tables
    ''' (TworzTabele), the settings of a new database, the user list and the dictionaries of
    ''' Init_Form. The settings are read anew at each call.
    ''' </summary>
    Public Function Przygotuj() As Wspolne_RALSAZA.StructBazaSQL_NonCOM
        Polacz()
        Dim f1 As Type = GetType(Form1)
        Dim Nazwy() As String = {"konf", "konfFS", "konfNal", "konfMailing", "konfKsef"}
        For i As Integer = 0 To 4
            Dim k As New Konfiguracja_RALSAZA(Form1.Myconn.SqlConn, i, 42, Nothing)
            Assert.True(CBool(GetType(Konfiguracja_RALSAZA).GetField("Pinitialized", F).GetValue(k)))
            f1.GetField(Nazwy(i), F).SetValue(Nothing, k)
        Next
        Assert.True(New SesjaProgramu(Form1.Myconn.SqlConn, 42, Form1.Myconn.GTUserId, -1).SesjaInited)
        f1.GetMethod("TworzTabele", F).Invoke(Runtime.Serialization.FormatterServices.GetUninitializedObject(f1), Nothing)
        f1.GetMethod("UstawUstawieniaDomyslne", F).Invoke(Nothing, Nothing)
        Dim Personel As DataTable = f1.GetField("DTPersonel", F).GetValue(Nothing)
        Assert.True(Wspolne_RALSAZA.sql_Select(Form1.Myconn.SqlConn, True, Personel, "SELECT uz_id, uz_Imie, uz_Nazwisko, LTRIM (RTRIM (uz_Nazwisko+' '+uz_Imie)) as uz_Login, uz_Haslo, adr_Id FROM dbo.pd_Uzytkownik U LEFT JOIN dbo.adr__Ewid A ON (A.adr_TypAdresu=15 AND A.adr_IdObiektu=U.uz_Id) WHERE uz_Status=1 ORDER BY uz_Nazwisko, uz_Imie"))
        Assert.True(CBool(f1.GetMethod("Init_Form", F).Invoke(Nothing, Nothing)))
        Return Form1.Myconn
    End Function
End Module
