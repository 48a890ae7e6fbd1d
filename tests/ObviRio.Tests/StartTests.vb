Imports System.IO
Imports System.Windows.Forms

''' <summary>Start and login: database choice, the add-in's hand-over, update check, licence.</summary>
Public Class StartTests
    ''' <summary>The add-in's parameter as WysylkaFSWezNalClass.Wykonaj builds it.</summary>
    Private Shared Function ParametrDodatku(ParamArray pola As String()) As String
        ' Every field, including the last, is followed by Chr(&HFE), so the fields "3" and "7"
        ' give 3, separator, 7, separator. The joined text then goes through Str2Hex with 2, has
        ' "TzG3" appended and is wrapped in double quotes.
        Dim p As String = ""
        For Each s As String In pola
            p &= s & Chr(&HFE)
        Next
        Return Chr(34) & Str2Hex(p, 2) & "TzG3" & Chr(34)
    End Function

    Private Shared Function NowaLista() As String
        ' A new GUID in "N" format (32 hex digits, no hyphens) gives each test a database list
        ' file that does not exist yet, so no test sees another test's saved choice.
        Return Path.Combine(Path.GetTempPath(), "obvirio-bazy-" & Guid.NewGuid().ToString("N") & ".xml")
    End Function

    <Fact, Trait("Baza", "Tak")>
    Public Sub Init_ZParametremDodatku_LogujeBezOkna()
        Dim fm As New fm_konfiguracja_bazy With {.PlikXML = NowaLista()}
        ' The lambda builds the hand-over from fixed user fields plus the test database's name,
        ' server and login, with the password passed through PassCode. Because it is a lambda, the
        ' same fields can be rebuilt later with a wrong password.
        Dim Parametr = Function(Haslo As String) ParametrDodatku("3", "7", "Kowalski Jan", "004F005900200031", "0", TestDb.Baza, TestDb.Serwer, TestDb.Login, PassCode(Haslo))
        Dim par As String = Parametr(TestDb.Haslo)
        ' Given this parameter, Init logs in from the hand-over alone, so it returns True with
        ' com_dll and fmResult set and the window never shown.
        Assert.True(fm.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                            "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy, par))
        Assert.True(fm.com_dll)
        Assert.True(fm.fmResult)
        Assert.False(fm.Visible)
        Assert.Equal("subiekt_test", fm.SQLWybranaBaza)
        ' The second, third and fourth fields of the hand-over come back as the user id, the name
        ' and the password text.
        Assert.Equal(7, fm.com_GTUserID)
        Assert.Equal("Kowalski Jan", fm.com_GTUserNazwiskoImie)
        Assert.Equal("004F005900200031", fm.com_GTUserPasswd)
        ' Logging in through the hand-over does not write the database list file.
        Assert.False(File.Exists(fm.PlikXML))
        ' a password that the server refuses: the connection error alone, and the start ends
        Dim Teksty As New List(Of String)
        Dim tm = ConfigTests.Odpowiadaj("OK", Teksty)
        Dim fm2 As New fm_konfiguracja_bazy With {.PlikXML = NowaLista()}
        ' Teksty is passed to ConfigTests.Odpowiadaj with "OK" before Init runs, and it is checked
        ' after the Stop call.
        Assert.False(fm2.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                              "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy, Parametr("zle")))
        tm.Stop()
        Assert.False(fm2.fmResult)
        ' Assert.Single requires exactly one message, so after the connection error the start must
        ' show nothing else.
        Assert.Contains("Błąd połączenia z bazą danych", Assert.Single(Teksty))
    End Sub

    <Fact>
    Public Sub Init_BezBazyNaLiscie_ZostawiaWyborOknu()
        Dim fm As New fm_konfiguracja_bazy With {.PlikXML = NowaLista()}
        ' With no hand-over and an empty list, Init still returns True, but no database is chosen
        ' and com_dll and fmResult stay False.
        Assert.True(fm.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                            "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy, ""))
        Assert.False(fm.com_dll)
        Assert.False(fm.fmResult)
        Assert.Equal("", fm.SQLWybranaBaza)
    End Sub

    <Fact>
    Public Sub WybierzBaze_SerwerNieOdpowiada_NieWybieraINieZapisuje()
        Dim fm As New fm_konfiguracja_bazy With {.PlikXML = NowaLista()}
        fm.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.LogowanieDoBazyNawetJakJestJedna, "")
        ' The server is given in SqlClient's host,port form with port 1; WybierzBaze must return
        ' False and must not create the list file.
        Assert.False(fm.WybierzBaze("127.0.0.1,1", "sa", "x", False, "subiekt_test"))
        Assert.False(fm.fmResult)
        Assert.False(File.Exists(fm.PlikXML))
    End Sub

    <Fact>
    Public Sub UpdateInfoVersion_BezPolaczenia_MowiOTymWStatusie()
        Dim status As New ToolStripStatusLabel("Zalogowano")
        Dim menu As New ToolStripMenuItem("Pomoc")
        Dim obrazek As New PictureBox With {.Visible = False}
        Dim nw As New UpdateProgramVersion("", "", -1)
        ' The address uses port 1 on the local host, so fetching the version list fails.
        nw.Init("http://127.0.0.1:1/AktualneWersje.xml", "WysylkaFSWezNal", 7, False, menu, Nothing, obrazek, status, 100, 241, "Subiekt", Nothing)
        ' The failure only sets the status text; the picture stays hidden, and DownloadUpdateFiles
        ' also returns False.
        Assert.False(nw.UpdateInfoVersion())
        Assert.Contains("brak połączenia", status.Text)
        Assert.False(obrazek.Visible)
        Assert.False(nw.DownloadUpdateFiles(Path.GetTempPath(), "", Nothing))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub ZmianaBazy_ZapamietujeWybranaIWybieraJaPrzyStarcie()
        ' Polacz asserts that the test server answers before the window is driven.
        TestDb.Polacz()
        ' fm, fm2 and fm3 share one list file, so the later starts read the choice that fm saved.
        Dim lista As String = NowaLista()
        Dim fm As New fm_konfiguracja_bazy With {.PlikXML = lista}
        Assert.True(fm.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.ZmianaBazy, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                            TestDb.Serwer, TestDb.Login, TestDb.Haslo, False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBaze, ""))
        ' In ZmianaBazy mode with ZapiszWybranaBaze, a successful choice is written to the list
        ' file.
        Assert.True(fm.WybierzBaze(TestDb.Serwer, TestDb.Login, TestDb.Haslo, False, TestDb.Baza))
        Dim m As New StructBazaSQL_NonCOM
        ' UstawSQLDaneBaza copies the chosen connection into m. A version number and a non-empty
        ' company name show that it also read details from the database.
        fm.UstawSQLDaneBaza(m)
        Assert.Equal(TestDb.Baza, m.SqlBaza)
        Assert.True(m.GTWersja >= 8700)
        Assert.False(String.IsNullOrEmpty(m.GTNazwaPodmiotu))

        ' The next start without /Z takes the saved database without the window; with /Z it asks.
        Dim fm2 As New fm_konfiguracja_bazy With {.PlikXML = lista}
        fm2.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                 "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.ZapiszWybranaBazeIPokazKonfiguracjeJednejBazy, "")
        Assert.Equal(TestDb.Baza, fm2.SQLWybranaBaza)
        Dim fm3 As New fm_konfiguracja_bazy With {.PlikXML = lista}
        ' fm3 differs from fm2 only in the ZapiszWybranaBaze mode.
        fm3.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Logowanie, "ObviRio", "WysylkaFSWezNal", fm_konfiguracja_bazy.RodzajBazLoginEnum.SqlServerLoginWpisywany,
                 "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.LogowanieDoBazyNawetJakJestJedna, "")
        Assert.Equal("", fm3.SQLWybranaBaza)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub WczytanieLicencji_ZlyPlik_Odrzucone()
        Dim m = TestDb.Polacz()
        Dim plik As String = Path.Combine(Path.GetTempPath(), "obvirio-zla-" & Guid.NewGuid().ToString("N") & ".lic")
        ' The seven-line file has content that ReadLicenseDB must refuse.
        File.WriteAllLines(plik, {"TRGTv2004202410", "2099123100001", "000", "1111111111", "Firma", "x", "0000"})
        Dim lic As New RALSAZALicense(42, 240, Nothing, Nothing, -1, True, Nothing)
        ' A refused file makes ReadLicenseDB return False and leaves the licence in demo mode.
        Assert.False(lic.ReadLicenseDB(m.SqlConn, True, plik, True, 0))
        Assert.True(lic.WersjaDemo)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub PierwszyStart_WgrywaWzorceZPolskimiLiterami()
        Dim m = TestDb.Przygotuj()
        ' The type-1 template is deleted first, so WgrajPlikiWzorcowEmail has to load it again
        ' from the file.
        Call New SqlClient.SqlCommand("DELETE FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW=1", m.SqlConn).ExecuteNonQuery()
        ' StartowyDir is set to the test output directory, which holds
        ' WzoryEmaili\InformacjaFS.html, the file compared below.
        Form1.StartowyDir = AppDomain.CurrentDomain.BaseDirectory
        Dim f1 As Type = GetType(Form1)
        Const F As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Instance
        ' the later one-time blocks (and the rules question) count as done
        For Each Nazwa As String In {"konf", "konfFS", "konfMailing"}
            ' These are static fields, read with GetValue(Nothing), that Przygotuj has already
            ' filled, so the cast finds instances to change.
            CType(f1.GetField(Nazwa, F).GetValue(Nothing), Konfiguracja_RALSAZA).VBool5 = True
        Next
        ' The object comes from GetUninitializedObject, so the non-public instance method runs
        ' without Form1's constructor and without building a form.
        Assert.True(CBool(f1.GetMethod("WgrajPlikiWzorcowEmail", F).Invoke(Runtime.Serialization.FormatterServices.GetUninitializedObject(f1), Nothing)))
        Dim Tresc As String = ""
        Assert.True(sql_Select_Value(m.SqlConn, True, Tresc, "SELECT htm_Dane FROM dbo.ralsaza_EmailHTMLNal WHERE htm_TypW=1", "htm_Dane"))
        ' Comparing the whole file text shows the stored template is the file byte for byte after
        ' decoding, Polish letters included.
        Assert.Equal(File.ReadAllText(Path.Combine(Form1.StartowyDir, "WzoryEmaili", "InformacjaFS.html")), Tresc)
        Assert.Contains("Szanowni Państwo", Tresc)
    End Sub

    ''' <summary>
    ''' Runs Pokaz, which opens a modal window of type T; when the window is up, Czytaj reads it
    ''' and the window is closed by its button named Przycisk.
    ''' </summary>
    Private Shared Sub ZamknijOkno(Of T As Form)(Pokaz As Action, Przycisk As String, Czytaj As Action(Of T))
        ' Pokaz blocks while the modal window is open, and a Windows Forms timer still ticks
        ' through that window's message loop, so polling every 200 ms can reach the window.
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                Dim fm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                ' Stopping the timer before Czytaj and the click prevents a second
                                ' tick from acting on the same window.
                                If fm Is Nothing OrElse Not fm.Visible Then Exit Sub
                                tm.Stop()
                                Czytaj(fm)
                                ' Find with True also searches nested controls; indexing (0)
                                ' throws if no button has that name.
                                CType(fm.Controls.Find(Przycisk, True)(0), Button).PerformClick()
                            End Sub
        tm.Start()
        Pokaz()
        ' Pokaz has returned at this point, so the window is already closed.
        tm.Dispose()
    End Sub

    <Fact>
    Public Sub InformacjaDemo_PokazujePolskieLitery()
        Dim Tekst As String = ""
        ' The <c> and <b> tags are in the input but not in the expected text, so the window must
        ' drop the tags and keep the Polish letters.
        ZamknijOkno(Of RALSAZADemoInfo)(Sub() RALSAZADemoInfo.DemoInfoMsgBox(Nothing, 42, "<c>Aktywowano czasową wersję <b>próbną</b> żółć"), "bt_OK",
                                         Sub(fm) Tekst = fm.Controls.Find("tx_info", True)(0).Text.Trim())
        Assert.Equal("Aktywowano czasową wersję próbną żółć", Tekst)
    End Sub

    <Fact>
    Public Sub OProgramie_PokazujeLicencjeINip()
        Dim Nazwa As String = "", Nip As String = ""
        ' The about box's labels must show Form1.licNazwa and the NIP prefixed with "NIP: ".
        ZamknijOkno(Of fm_about)(Sub() Call New fm_about().init(False, True), "OK_Button",
                                  Sub(fm)
                                      Nazwa = fm.Controls.Find("lb_nazwa", True)(0).Text
                                      Nip = fm.Controls.Find("lb_nip", True)(0).Text
                                  End Sub)
        Assert.Equal(Form1.licNazwa, Nazwa)
        Assert.Equal("NIP: " & Form1.okNip, Nip)
    End Sub
End Class
