Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Sending (WysylkaPotwierdzenia): one group of rows becomes one message. The SMTP server is
''' Debian's aiosmtpd, started per test on a free port of 127.0.0.1, writing to a maildir.
''' </summary>
Public Class SendTests
    Implements IDisposable

    ''' <summary>
    ''' A folder in the temp directory with a new GUID in its name, so each test object gets its own
    ''' maildir. The server's Mailbox handler writes into it, Wiadomosci reads it and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly Skrzynka As String = Path.Combine(Path.GetTempPath, "obvirio_send_" & Guid.NewGuid.ToString("N"))
    ''' <summary>
    ''' The SMTP server process that UruchomSmtp starts. It stays Nothing in tests that never start
    ''' one, and Dispose kills it only when it is set and still running.
    ''' </summary>
    Private Serwer As Process
    ''' <summary>
    ''' Set by UruchomSmtp. PrzygotujWysylke writes it into the SMTP account, and
    ''' TestMail_OneMessagePerGroupWithNumbersAndFiles passes it to WyslijTest, so the program's
    ''' SMTP client reaches this test's server.
    ''' </summary>
    Private Port As Integer

    ''' <summary>The test mail reads no configuration set, but the tag filling reads konfNal (its
    ''' bank account option), which the program loads at start; an empty set stands in.</summary>
    Public Sub New()
        Dim Pole = GetType(Form1).GetField("konfNal", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' The field is non-public and static, so it is read and written through reflection. It is
        ' filled only while it is Nothing, so a set already loaded in this process stays.
        ' GetUninitializedObject builds the object without running any constructor, so every field
        ' holds its type's default value.
        If Pole.GetValue(Nothing) Is Nothing Then Pole.SetValue(Nothing, Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Konfiguracja_RALSAZA)))
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the operating system pick a free port, which is read back before the
    ''' listener stops. The refusal tests also use the result as a port on which nothing listens.
    ''' </summary>
    Private Shared Function WolnyPort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>
    ''' Starts python3 with aiosmtpd listening on the loopback at Port and a Mailbox handler writing
    ''' into Skrzynka. It then waits until the port accepts a connection. It tries up to 100 times,
    ''' 100 ms apart, about ten seconds in all, and gives up without raising. A server that never
    ''' came up shows only as a failing send later on.
    ''' </summary>
    Private Sub UruchomSmtp()
        Port = WolnyPort()
        ' With UseShellExecute off, the interpreter is started directly with these arguments
        ' rather than through the shell.
        Serwer = Process.Start(New ProcessStartInfo("/usr/bin/python3", "-m aiosmtpd -n -l 127.0.0.1:" & Port.ToString & " -c aiosmtpd.handlers.Mailbox " & Skrzynka) With {.UseShellExecute = False})
        For i As Integer = 1 To 100
            Try
                ' A connection that succeeds proves the server is listening. Exit Sub inside Using
                ' still disposes the client. A refused connection throws and falls to the Catch,
                ' which waits before the next attempt.
                Using c As New TcpClient("127.0.0.1", Port)
                    Exit Sub
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The Mailbox handler writes each delivered message as one file in the maildir's "new" folder.
    ''' The raw texts, headers included, let tests match "Subject:" and "To:" lines. While that
    ''' folder does not exist, the result is an empty array.
    ''' </summary>
    Private Function Wiadomosci() As String()
        Dim Nowe As String = Path.Combine(Skrzynka, "new")
        Return If(Directory.Exists(Nowe), Directory.GetFiles(Nowe).Select(Function(f) File.ReadAllText(f)).ToArray, New String() {})
    End Function

    ''' <summary>Rows of one payer as the send list holds them.</summary>
    Private Shared Function Wiersze(Email As String, ParamArray Numery As String()) As DataRow()
        ' The table has only the columns the send path reads from its rows. dok_id and PlatnikId
        ' are Integer and the rest are String.
        Dim DT As New DataTable
        For Each k As String In {"dok_id", "PlatnikId", "Dokum", "Symbol", "Nazwa", "Email", "eml_Pliki", "eml_Opis"}
            DT.Columns.Add(k, If(k = "dok_id" OrElse k = "PlatnikId", GetType(Integer), GetType(String)))
        Next
        ' Every number becomes one row with the same PlatnikId 7, symbol, name and Email, so all
        ' rows form a single payer group. For example, Wiersze("", "A", "B") gives rows with
        ' dok_id 1 and 2. eml_Pliki and eml_Opis start empty.
        For i As Integer = 0 To Numery.Length - 1
            DT.Rows.Add(i + 1, 7, Numery(i), "KH7", "Firma Testowa", Email, "", "")
        Next
        ' Select() with no filter returns all rows in insertion order, as the DataRow array that
        ' WysylkaPotwierdzenia takes.
        Return DT.Select()
    End Function

    ''' <summary>
    ''' Drives WysylkaPotwierdzenia with a fixed sender, the loopback host, no login and no
    ''' encryption. Only the rows, subject, body, target address and port vary. The tests read the
    ''' result as "" on success and as an error text otherwise.
    ''' </summary>
    Private Function WyslijTest(Rows As DataRow(), Temat As String, Tresc As String, Adres As String, SmtpPort As Integer) As String
        Return Form1.WysylkaPotwierdzenia(True, "", Rows, Form1.IdWiadomosciEnum.Mailing, Date.Now, Tresc, Temat, "biuro@firma.test", "127.0.0.1", "", "", SmtpPort,
                                          Adres, True, "", KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, -1, False, -2, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Two rows of one payer share the same extra file. The send must give one message, with
    ''' {DokNr} replaced by both numbers joined by ", ", and the file attached only once.
    ''' </summary>
    <Fact>
    Public Sub TestMail_OneMessagePerGroupWithNumbersAndFiles()
        UruchomSmtp()
        Dim Plik As String = Path.Combine(Path.GetTempPath, "zal_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Plik, "regulamin")
        Dim Rows = Wiersze("", "FS 1/2026", "FS 2/2026")
        Rows(0)("eml_Pliki") = Plik : Rows(1)("eml_Pliki") = Plik
        Assert.Equal("", WyslijTest(Rows, "Dokumenty {DokNr}", "<p>Data {AktualnaData}</p>", "alert@firma.test", Port))
        Dim M = Wiadomosci()
        Assert.Single(M)
        Assert.Contains("Subject: Dokumenty FS 1/2026, FS 2/2026", M(0))
        Assert.Contains("To: alert@firma.test", M(0))
        ' Splitting on "filename=<name>" yields one more piece than there are occurrences. One
        ' attachment gives two pieces, so 2 - 1 = 1.
        Assert.Equal(1, M(0).Split(New String() {"filename=" & Path.GetFileName(Plik)}, StringSplitOptions.None).Length - 1)
        File.Delete(Plik)
    End Sub

    <Fact>
    Public Sub Send_NoAddress_GivesErrorText()
        ' The Email " ; " holds only a separator and spaces, so no address is left. No server is
        ' started and the host is empty, yet the asserted result is the missing-address text.
        Dim Wynik As String = Form1.WysylkaPotwierdzenia(True, "", Wiersze(" ; ", "FS 3/2026"), Form1.IdWiadomosciEnum.InfoFS, Date.Now, "", "", "", "", "", "", -1, "", False, "",
                                                         KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, 5, False, 100, Nothing, Nothing)
        Assert.StartsWith("Brak adresu E-mail odbiorcy", Wynik)
    End Sub

    <Fact>
    Public Sub TestMail_SmtpRefused_GivesErrorText()
        ' The port from WolnyPort was just released and nothing listens on it, so the connection
        ' is refused and the send returns its error text instead of throwing.
        Assert.StartsWith("Błąd wysłania Emaila", WyslijTest(Wiersze("", "FS 4/2026"), "T", "B", "alert@firma.test", WolnyPort()))
    End Sub

    <Fact>
    Public Sub TestMail_MissingExtraFile_GivesErrorText()
        Dim Rows = Wiersze("", "FS 5/2026")
        Rows(0)("eml_Pliki") = "/nie/ma/takiego.pdf"
        ' The port is also free here, yet the asserted text is the missing-file one. The file
        ' check is therefore reached before, or instead of, any SMTP failure.
        Assert.StartsWith("Brak pliku do wysyłki", WyslijTest(Rows, "T", "B", "alert@firma.test", WolnyPort()))
    End Sub


    ' ---- The sending jobs against the database stand-in, driven as the unattended mode does ----

    Private Const F As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
    ''' <summary>
    ''' The program's default Form1 instance, set by PrepareWysylke. Kontrolka and Wywolaj read and
    ''' call members on it.
    ''' </summary>
    Private Okno As Form1
    ''' <summary>
    ''' Installed as Form1's static LogFL, so the program's own log entries of this test land here.
    ''' </summary>
    Private Log As GTLogFile

    ''' <summary>The program's log entries of this test, for the failure messages.</summary>
    Private Function Bledy() As String
        ' Joins the descriptions of error entries with " | ", and gives "" when there are none.
        ' Tests pass it as the message of Assert.True, so a failing step shows the program's
        ' errors.
        Return String.Join(" | ", Log.LLogInfo.Where(Function(w) w.IsError).Select(Function(w) w.Opis))
    End Function

    ''' <summary>
    ''' Prepares the database as the program's start does, an SMTP account (the default one) on the
    ''' test's SMTP server, and the main window's state that Form1_Start sets before the automatic
    ''' block: the log file, the send session, the temp folder and pSynchAutomat.
    ''' </summary>
    Private Sub PrzygotujWysylke(Optional Automat As Boolean = True)
        ' Runs first, because every later step here works through Form1.Myconn.SqlConn.
        TestDb.Przygotuj()
        UruchomSmtp()
        ' Empties the send log and the templates, so the log counts and the MAX(htm_Id) in Wzorzec
        ' see only this test's rows.
        Sql("DELETE FROM dbo.ralsaza_LogWysylkiEmailNal")
        Sql("DELETE FROM dbo.ralsaza_EmailHTMLNal")
        ' this class's contractors, documents and receivables have ids 500..999
        Sql("DELETE FROM dbo.nz__Finanse WHERE nzf_Id BETWEEN 500 AND 999")
        Sql("DELETE FROM dbo.dok__Dokument WHERE dok_Id BETWEEN 500 AND 999")
        ' konf is a static set that survives between tests.
        ' Przerwanie_ZatrzymujeWysylkePoBiezacejGrupie sets this option to 0, so it is set back to
        ' 3 for each test.
        Ustawienia("konf").VInt9 = 3
        ' Removes program 42's configuration rows with ids above 99, left by earlier tests, before
        ' the account is added again.
        Sql("DELETE FROM dbo.ralsaza_konfiguracja WHERE konf_konfId>99 AND konf_prgId=42")
        Dim Konto As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, Nothing)
        ' Adds the account as the default one, pointing at the loopback host and this test's Port
        ' with no encryption. UruchomSmtp must have run first, because Port is set there.
        Assert.True(Konto.DodajPowrawKonfiguracjeEmail(-1, True, "biuro@firma.test", "127.0.0.1", "", "", Port, KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, False, ""))
        ' The program's default instance (My.Forms.Form1), which the send path itself uses.
        Dim Formy As Object = GetType(Form1).Assembly.GetType("ObviRio.My.MyProject").GetProperty("Forms", F).GetValue(Nothing)
        ' The same instance the send path uses, so fields set on Okno below are the ones the
        ' program reads.
        Okno = CType(Formy.GetType.GetProperty("Form1", F).GetValue(Formy), Form1)
        Dim f1 As Type = GetType(Form1)
        Log = New GTLogFile(False, Path.GetTempPath, False)
        f1.GetField("LogFL", F).SetValue(Nothing, Log)
        ' pSesjaId is an instance field, so it is set on Okno. LogFL, TempDir and pSynchAutomat
        ' are static and take Nothing as the target.
        f1.GetField("pSesjaId", F).SetValue(Okno, New SesjaProgramu(Form1.Myconn.SqlConn, 42, Form1.Myconn.GTUserId, -1))
        f1.GetField("TempDir", F).SetValue(Nothing, Path.GetTempPath)
        f1.GetField("pSynchAutomat", F).SetValue(Nothing, Automat)
        ' DTDok is static and shared by every test, so rows left from an earlier test are removed
        ' here; Clear keeps its columns.
        DTDok.Clear()
    End Sub

    ''' <summary>
    ''' Reads the static field on each access, so it always returns the table the program currently
    ''' holds.
    ''' </summary>
    Private Shared ReadOnly Property DTDok As DataTable
        Get
            Return CType(GetType(Form1).GetField("DTDok", F).GetValue(Nothing), DataTable)
        End Get
    End Property

    ''' <summary>
    ''' Saves a template of the given kind through UpdateTrescWiadomosci, passing the optional PDF
    ''' body, name, level (Poziom) and days (Dni). Init_Form then re-reads the window's template
    ''' list. Since the table was emptied in PrzygotujWysylke, the highest htm_Id is the template
    ''' just saved, as long as ids grow with each insert.
    ''' </summary>
    Private Shared Function Wzorzec(Rodzaj As Form1.IdWiadomosciEnum, Temat As String, Tresc As String, Optional TrescPDF As String = "", Optional Nazwa As String = "Wzorzec testowy", Optional Poziom As Integer = -1, Optional Dni As Integer = 0) As Integer
        Assert.True(CBool(GetType(Form1).GetMethod("UpdateTrescWiadomosci", F).Invoke(Nothing, {Rodzaj, Temat, Tresc, TrescPDF, True, Nazwa, -1, True, Poziom, Dni, -1, 0, 0, 0, -1})))
        Assert.True(CBool(GetType(Form1).GetMethod("Init_Form", F).Invoke(Nothing, Nothing))) ' the window's template list, read anew
        Return CInt(Wartosc("SELECT MAX(htm_Id) FROM dbo.ralsaza_EmailHTMLNal"))
    End Function

    Private Shared Function Sql(Polecenie As String, ParamArray Wartosci As Object()) As Integer
        Using Cmd As New SqlCommand(Polecenie, Form1.Myconn.SqlConn)
            For i As Integer = 0 To Wartosci.Length - 1
                Cmd.Parameters.AddWithValue("@P" & (i + 1).ToString, Wartosci(i))
            Next
            Return Cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Binds values as Sql does. ExecuteScalar gives the first column of the first row, Nothing
    ''' when no row comes back, and DBNull.Value for a NULL, so callers convert with CInt or assign
    ''' the value directly.
    ''' </summary>
    Private Shared Function Wartosc(Polecenie As String, ParamArray Wartosci As Object()) As Object
        Using Cmd As New SqlCommand(Polecenie, Form1.Myconn.SqlConn)
            For i As Integer = 0 To Wartosci.Length - 1
                Cmd.Parameters.AddWithValue("@P" & (i + 1).ToString, Wartosci(i))
            Next
            Return Cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>A contractor with its address row (type 1); Email may be "" (none).</summary>
    Private Shared Sub Kontrahent(Id As Integer, Symbol As String, Email As String, Optional ZgodaEmail As Boolean = True)
        ' Deletes before inserting, so the same id can be set up again in any test. The address
        ' row and its history row both get id 1000 + Id; for example, contractor 501 gets address
        ' 1501.
        Sql("DELETE FROM dbo.kh__Kontrahent WHERE kh_Id=@P1", Id)
        Sql("DELETE FROM dbo.adr__Ewid WHERE adr_TypAdresu=1 AND adr_IdObiektu=@P1", Id)
        Sql("INSERT INTO dbo.kh__Kontrahent (kh_Id, kh_Symbol, kh_Rodzaj, kh_Email, kh_ZgodaEMail, kh_EFakturyZgoda, kh_EFakturyData) VALUES (@P1, @P2, 0, @P3, @P4, 1, @P5)", Id, Symbol, Email, If(ZgodaEmail, 1, 0), New Date(2020, 1, 1))
        Sql("INSERT INTO dbo.adr__Ewid (adr_Id, adr_IdObiektu, adr_TypAdresu, adr_Symbol, adr_Nazwa, adr_NazwaPelna, adr_Adres, adr_Kod, adr_Miejscowosc, adr_NIP) VALUES (@P1, @P2, 1, @P3, @P4, @P5, 'ul. Testowa 5', '00-950', 'Kraków', '')",
            1000 + Id, Id, Symbol, "Firma " & Symbol, "Firma " & Symbol & " Sp. z o.o.")
        ' the address as the host keeps it in its history (documents and collection events point at it)
        Sql("DELETE FROM dbo.adr_Historia WHERE adrh_Id=@P1", 1000 + Id)
        ' @P1 fills both adrh_Id and adrh_IdAdresu, so the history row's id equals the address
        ' row's id. That is the 1000 + KhId that Naleznosc writes into nzf_IdAdresu.
        Sql("INSERT INTO dbo.adr_Historia (adrh_Id, adrh_IdAdresu, adrh_Symbol, adrh_Nazwa, adrh_NazwaPelna, adrh_Adres, adrh_Kod, adrh_Miejscowosc, adrh_Nip) VALUES (@P1, @P1, @P2, @P3, @P3, 'ul. Testowa 5', '00-950', 'Kraków', '')",
            1000 + Id, Symbol, "Firma " & Symbol)
    End Sub

    ''' <summary>A sales document of the contractor, issued on the given day.</summary>
    Private Shared Sub Dokument(Id As Integer, Typ As Integer, Numer As String, KhId As Integer, Data As Date, Brutto As Decimal)
        Sql("DELETE FROM dbo.dok__Dokument WHERE dok_Id=@P1", Id)
        ' dok_Nr takes the id, and the payer and recipient are both KhId. The net value is the
        ' gross divided by 1.23, rounded to two places, so 123 gives 100.00 and 246 gives 200.00.
        ' Data.Date drops the time of day.
        Sql("INSERT INTO dbo.dok__Dokument (dok_Id, dok_Typ, dok_Podtyp, dok_Status, dok_Nr, dok_NrPelny, dok_DataWyst, dok_MagId, dok_PlatnikId, dok_OdbiorcaId, dok_WartNetto, dok_WartBrutto, dok_Waluta, dok_WalutaKurs, dok_WalutaLiczbaJednostek) " &
            "VALUES (@P1, @P2, 0, 1, @P1, @P3, @P4, 1, @P5, @P5, @P6, @P7, 'PLN', 1, 1)", Id, Typ, Numer, Data.Date, KhId, Math.Round(Brutto / 1.23D, 2), Brutto)
    End Sub

    ''' <summary>A settings set of the program (konf, konfFS, konfNal, konfMailing) as Form1_Start loaded it.</summary>
    Private Shared Function Ustawienia(Nazwa As String) As Konfiguracja_RALSAZA
        ' Returns the live static object, not a copy, so any change made by a test stays for later
        ' tests unless it is restored.
        Return CType(GetType(Form1).GetField(Nazwa, F).GetValue(Nothing), Konfiguracja_RALSAZA)
    End Function

    ''' <summary>A member of the window: a field, or a control (WithEvents members are properties).</summary>
    Private Function Kontrolka(Nazwa As String) As Object
        Dim Pole As FieldInfo = GetType(Form1).GetField(Nazwa, F)
        ' Fields are tried first; WithEvents controls compile to properties and are found as such.
        ' A name that is neither gives Nothing from GetProperty, and the call on it throws.
        Return If(Pole IsNot Nothing, Pole.GetValue(Okno), GetType(Form1).GetProperty(Nazwa, F).GetValue(Okno))
    End Function

    Private Function Wywolaj(Metoda As String, ParamArray Argumenty As Object()) As Object
        ' For static methods the target Okno is ignored. An exception inside the method reaches
        ' the test wrapped in a TargetInvocationException.
        Return GetType(Form1).GetMethod(Metoda, F).Invoke(Okno, Argumenty)
    End Function

    <Fact, Trait("Baza", "Tak")>
    Public Sub AutomatFS_WysylaFakturyDniaZPdfIZapisujeLog()
        PrzygotujWysylke()
        Ustawienia("konf").VBool1 = True ' only contractors with the e-mail consent
        Wzorzec(Form1.IdWiadomosciEnum.InfoFS, "Faktury {DokNr}", "<p>W załączeniu dokumenty {DokNr}.</p>")
        Kontrahent(501, "KH501", "jan@klient.test")
        Kontrahent(502, "KH502", "ewa@klient.test", ZgodaEmail:=False)
        Dokument(601, 2, "FS 1/2026", 501, Date.Today, 123D)
        Dokument(602, 2, "FS 2/2026", 501, Date.Today, 246D)
        Dokument(603, 2, "FS 3/2026", 502, Date.Today, 100D)
        Dokument(604, 2, "FS 4/2026", 501, Date.Today.AddDays(-1), 100D)
        Assert.True(CBool(Wywolaj("DodajFakturyAutomatem", Date.Now)))
        ' Only documents 601 and 602 qualify: 603's contractor has no e-mail consent, and 604 is
        ' dated yesterday.
        Assert.Equal(2, DTDok.Rows.Count)
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", True, Form1.IdWiadomosciEnum.InfoFS, Date.Now, -1)), Bledy())
        Dim M = Wiadomosci()
        ' Both invoices of contractor 501 form one group, so one message carries both numbers and
        ' the PDF files.
        Assert.Single(M)
        Assert.Contains("Subject: Faktury FS 1/2026, FS 2/2026", M(0))
        Assert.Contains("To: jan@klient.test", M(0))
        Assert.Contains("application/pdf", M(0))
        ' The log keeps one row per document, so one message leaves two rows.
        Assert.Equal(2, CInt(Wartosc("SELECT COUNT(*) FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Status=1 AND eml_Rodzaj=1")))
        ' Sent rows leave the list.
        Assert.Equal(0, DTDok.Rows.Count)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub AutomatFS_PoleEmailBrakujaceWBazie_DodajeZEmailemKontrahenta()
        PrzygotujWysylke()
        Kontrahent(506, "KH506", "jola@klient.test")
        Dokument(606, 2, "FS 6/2026", 506, Date.Today, 60D)
        Dim KonfFS As Konfiguracja_RALSAZA = Ustawienia("konfFS")
        ' KonfFS is shared static state, so both values are kept here and put back in the Finally
        ' below even when the assert fails.
        Dim Pole As Integer = KonfFS.VInt6, ZKontrahenta As Boolean = KonfFS.VBool1
        ' a custom field that the settings name and the database no longer has
        KonfFS.VInt6 = 999 : KonfFS.VBool1 = True
        Try
            Assert.True(CBool(Wywolaj("DodajFakturyAutomatem", Date.Now)), Bledy())
        Finally
            KonfFS.VInt6 = Pole : KonfFS.VBool1 = ZKontrahenta
        End Try
        ' Single also checks that exactly one row was added even though the custom field cannot be
        ' read.
        Assert.Equal("jola@klient.test", DTDok.Rows.Cast(Of DataRow).Single()("Email"))
    End Sub

    ''' <summary>An open receivable (nzf_Typ 39) of the contractor, due on the given day.</summary>
    Private Shared Sub Naleznosc(Id As Integer, KhId As Integer, Numer As String, Termin As Date, Kwota As Decimal)
        Sql("DELETE FROM dbo.nz__Finanse WHERE nzf_Id=@P1", Id)
        ' The receivable is fully open, with the original and current value both equal to Kwota.
        ' Its issue date is 14 days before the due date, so a due date of today-5 gives an issue
        ' date of today-19. nzf_IdAdresu points at the history row that Kontrahent creates.
        Sql("INSERT INTO dbo.nz__Finanse (nzf_Id, nzf_Typ, nzf_TypObiektu, nzf_IdObiektu, nzf_IdAdresu, nzf_IdDokumentAuto, nzf_Data, nzf_TerminPlatnosci, nzf_NumerPelny, nzf_IdWaluty, nzf_Kurs, nzf_Status, nzf_WartoscPierwotna, nzf_Wartosc, nzf_WartoscPierwotnaWaluta, nzf_WartoscWaluta) " &
            "VALUES (@P1, 39, 1, @P2, @P3, NULL, @P4, @P5, @P6, 'PLN', 1, 1, @P7, @P7, @P7, @P7)", Id, KhId, 1000 + KhId, Termin.Date.AddDays(-14), Termin.Date, Numer, Kwota)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub AutomatNL_D3_WysylaNaleznosciDoDniaIPrzeterminowanePoJednejNaKontrahenta()
        PrzygotujWysylke()
        Wzorzec(Form1.IdWiadomosciEnum.InfoNal, "Należności {FirmaNazwa}", "<p>Stan na dziś:</p>{TabelaNaleznosci}")
        Kontrahent(511, "KH511", "anna@klient.test")
        Kontrahent(512, "KH512", "piotr@klient.test")
        Naleznosc(701, 511, "FS 11/2026", Date.Today.AddDays(-5), 100D)
        Naleznosc(702, 511, "FS 12/2026", Date.Today.AddDays(2), 200D)
        Naleznosc(703, 511, "FS 13/2026", Date.Today.AddDays(10), 300D)
        Naleznosc(704, 512, "FS 14/2026", Date.Today.AddDays(-1), 400D)
        ' /NL /D 3: due by today + 3 days and everything overdue
        Assert.True(CBool(Wywolaj("DodajNaleznosciAutomatem", Date.Now.AddDays(3), True)), Bledy())
        ' With the limit at today+3, the list holds 701 (overdue), 702 (due at +2) and 704
        ' (overdue). 703, due at +10, is left out.
        Assert.Equal(3, DTDok.Rows.Count)
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", True, Form1.IdWiadomosciEnum.InfoNal, Date.Now.AddDays(3), -1)), Bledy())
        Dim M = Wiadomosci()
        ' One message per contractor: 701 and 702 go to KH511, and 704 goes to KH512.
        Assert.Equal(2, M.Length)
        Dim DoAnny As String = M.Single(Function(x) x.Contains("To: anna@klient.test"))
        Assert.Contains("FS 11/2026", DoAnny)
        Assert.Contains("FS 12/2026", DoAnny)
        Assert.DoesNotContain("FS 13/2026", DoAnny)
        Assert.Contains("Firma KH511", DoAnny)
        ' Three log rows, one per receivable, although only two messages went out.
        Assert.Equal(3, CInt(Wartosc("SELECT COUNT(*) FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Status=1 AND eml_Rodzaj=2")))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub AutomatWZ_WysylaWezwanieZPdfPoTerminieWzorca()
        PrzygotujWysylke()
        ' The template's level is 1 and its days are 7, and its PDF body holds the receivables
        ' table.
        Dim IdWz As Integer = Wzorzec(Form1.IdWiadomosciEnum.WezwanieEmail, "Wezwanie do zapłaty {FirmaNazwa}", "<p>W załączeniu wezwanie.</p>",
                                      "<h1>Wezwanie do zapłaty</h1><p>Prosimy o zapłatę:</p>{TabelaNaleznosci}", "Wezwanie 7 dni", 1, 7)
        Kontrahent(521, "KH521", "marek@klient.test")
        Naleznosc(711, 521, "FS 21/2026", Date.Today.AddDays(-7), 500D)
        Naleznosc(712, 521, "FS 22/2026", Date.Today.AddDays(-3), 600D)
        Assert.True(CBool(Wywolaj("DodajWezwaniaAutomatem", Date.Now, -1)), Bledy())
        ' Both receivables belong to one contractor, yet the list holds one row.
        Assert.Equal(1, DTDok.Rows.Count)
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", True, Form1.IdWiadomosciEnum.WezwanieEmail, Date.Now, -1)), Bledy())
        Dim M = Wiadomosci()
        Assert.Single(M)
        Assert.Contains("To: marek@klient.test", M(0))
        Assert.Contains("application/pdf", M(0))
        ' The log row of receivable 711, overdue by the template's 7 days, carries the template's
        ' id.
        Assert.Equal(IdWz, CInt(Wartosc("SELECT eml_htmId FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Status=1 AND eml_Rodzaj=3 AND eml_DokId=711")))
        Assert.Equal("", Bledy())
        ' Sending also left exactly one row in zw_Rozrachunek for receivable 711.
        Assert.Equal(1, CInt(Wartosc("SELECT COUNT(*) FROM dbo.zw_Rozrachunek WHERE zwr_IdRoz=711")))
        ' sent once: the next run finds nothing
        Assert.True(CBool(Wywolaj("DodajWezwaniaAutomatem", Date.Now, -1)), Bledy())
        Assert.Equal(0, DTDok.Rows.Count)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Reczne_InnySzablonOpisIPliki_TrafiajaDoWiadomosci()
        PrzygotujWysylke()
        ' Saved first, so its id is lower. Only contractor 532's row is pointed at it below.
        Dim Inny As Integer = Wzorzec(Form1.IdWiadomosciEnum.InfoFS, "Inny {DokNr}", "<p>Inna treść</p>", Nazwa:="Inny szablon")
        Wzorzec(Form1.IdWiadomosciEnum.InfoFS, "Faktury {DokNr}", "<p>Dokumenty {DokNr}</p>") ' the default one
        Kontrahent(531, "KH531", "ola@klient.test")
        Kontrahent(532, "KH532", "tom@klient.test")
        Dokument(631, 2, "FS 31/2026", 531, Date.Today, 10D)
        Dokument(632, 2, "FS 32/2026", 531, Date.Today, 20D)
        Dokument(633, 2, "FS 33/2026", 532, Date.Today, 30D)
        Assert.True(CBool(Wywolaj("DodajFakturyAutomatem", Date.Now)), Bledy())
        Dim Plik As String = Path.Combine(Path.GetTempPath, "cennik_" & Guid.NewGuid.ToString("N") & ".txt")
        File.WriteAllText(Plik, "cennik")
        ' Rows are edited in DTDok the way the window's editing sets them: each value with its
        ' "Jest" flag.
        For Each Rw As DataRow In DTDok.Rows
            Select Case CInt(Rw("dok_id"))
                Case 631, 632 ' description of the payer, a file on one row
                    Rw("eml_Opis") = "<p>Opis indywidualny dla KH531</p>" : Rw("eml_OpisJest") = True
                    If CInt(Rw("dok_id")) = 631 Then Rw("eml_Pliki") = Plik : Rw("eml_PlikiJest") = True
                Case 633 ' another template
                    Rw("eml_WzorzecId") = Inny : Rw("eml_WzorzecNazwa") = "Inny szablon"
            End Select
        Next
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", True, Form1.IdWiadomosciEnum.InfoFS, Date.Now, -1)), Bledy())
        ' Deleted right after the send; the asserts below read the delivered copy in the maildir.
        File.Delete(Plik)
        Dim M = Wiadomosci()
        ' Two payers give two messages. KH531's two documents share one message, with the
        ' description and the one file.
        Assert.Equal(2, M.Length)
        Dim DoOli As String = M.Single(Function(x) x.Contains("To: ola@klient.test"))
        Assert.Contains("Subject: Faktury FS 31/2026, FS 32/2026", DoOli)
        Assert.Contains("Opis indywidualny dla KH531", DoOli)
        Assert.Contains("filename=" & Path.GetFileName(Plik), DoOli)
        Assert.Contains("Subject: Inny FS 33/2026", M.Single(Function(x) x.Contains("To: tom@klient.test")))
        ' The log row of document 633 records the other template's id.
        Assert.Equal(Inny, CInt(Wartosc("SELECT eml_htmId FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_DokId=633")))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Mailing_JednaWiadomoscNaKontrahenta()
        PrzygotujWysylke()
        Dim Id As Integer = Wzorzec(Form1.IdWiadomosciEnum.Mailing, "Informacja dla {FirmaNazwa}", "<p>Nowy cennik od {PodmiotNazwa}</p>", Nazwa:="Cennik")
        Kontrahent(541, "KH541", "adam@klient.test")
        Kontrahent(542, "KH542", "beata@klient.test;biuro@klient.test")
        ' the rows that DodajKontrahentow adds: the contractor's id as dok_id, the town as Dokum
        Assert.True(CBool(Wywolaj("DodajFakturyAutomatem", New Date(2000, 1, 1))), Bledy())
        For Each Kh As Integer In {541, 542}
            Dim Rw As DataRow = DTDok.NewRow
            ' In this mode the row stands for a contractor: dok_id, PlatnikId and
            ' nzf_IdDokumentAuto all hold the contractor id.
            Rw("dok_id") = Kh : Rw("PlatnikId") = Kh : Rw("nzf_IdDokumentAuto") = Kh : Rw("Dokum") = "Kraków" : Rw("Symbol") = "KH" & Kh : Rw("Nazwa") = "Firma KH" & Kh
            ' The e-mail value comes straight from the database, so KH542's two addresses stay in
            ' one value separated by ";".
            Rw("Email") = Wartosc("SELECT kh_Email FROM dbo.kh__Kontrahent WHERE kh_Id=@P1", Kh) : Rw("eml_WzorzecId") = Id : Rw("eml_Opis") = "" : Rw("eml_Pliki") = ""
            DTDok.Rows.Add(Rw)
        Next
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", True, Form1.IdWiadomosciEnum.Mailing, Date.Now, Id)), Bledy())
        Dim M = Wiadomosci()
        Assert.Equal(2, M.Length)
        Dim DoBeaty As String = M.Single(Function(x) x.Contains("beata@klient.test"))
        ' Both of KH542's addresses receive the one message, and {FirmaNazwa} is filled from the
        ' row.
        Assert.Contains("biuro@klient.test", DoBeaty)
        Assert.Contains("Subject: Informacja dla Firma KH542", DoBeaty)
        ' Two log rows of kind 5, one per contractor.
        Assert.Equal(2, CInt(Wartosc("SELECT COUNT(*) FROM dbo.ralsaza_LogWysylkiEmailNal WHERE eml_Status=1 AND eml_Rodzaj=5")))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Przerwanie_ZatrzymujeWysylkePoBiezacejGrupie()
        PrzygotujWysylke(Automat:=False)
        Ustawienia("konf").VInt9 = 0 ' one message at a time, as the abort is checked between groups
        Wzorzec(Form1.IdWiadomosciEnum.InfoNal, "Należności", "<p>{TabelaNaleznosci}</p>")
        For i As Integer = 0 To 2
            ' For i = 0 this gives contractor 551 with symbol KH551 and receivable 751, due two
            ' days ago.
            Kontrahent(551 + i, "KH55" & (1 + i).ToString, "k" & i.ToString & "@klient.test")
            Naleznosc(751 + i, 551 + i, "FS 5" & i.ToString & "/2026", Date.Today.AddDays(-2), 50D)
        Next
        ' pSynchAutomat is True only while the rows are added, and False again for the send, which
        ' gets False as its first argument too.
        GetType(Form1).GetField("pSynchAutomat", F).SetValue(Nothing, True)
        Assert.True(CBool(Wywolaj("DodajNaleznosciAutomatem", Date.Now, True)), Bledy())
        GetType(Form1).GetField("pSynchAutomat", F).SetValue(Nothing, False)
        ' the user confirms "Przerwij wysyłkę E-mail" once the first message is sent (its row leaves the list)
        Dim Przerwij As New DataRowChangeEventHandler(Sub() Okno.PrzerwijWysylke = True)
        AddHandler DTDok.RowDeleted, Przerwij
        Try
            Assert.True(CBool(Wywolaj("WysylkaPowiadomien", False, Form1.IdWiadomosciEnum.InfoNal, Date.Now, -1)), Bledy())
        Finally
            ' DTDok is static, so the handler is removed even on failure; otherwise it would set
            ' the flag in later tests.
            RemoveHandler DTDok.RowDeleted, Przerwij
        End Try
        Assert.Single(Wiadomosci())
        ' The first group was sent and its row deleted; the two other rows stay unsent.
        Assert.Equal(2, DTDok.Rows.Count)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub LogWysylki_FiltryOkresuStatusuRodzajuIF8_OrazOpis()
        PrzygotujWysylke()
        Kontrahent(561, "KH561", "x@klient.test")
        Kontrahent(562, "KH562", "y@klient.test")
        ' Writes one log row, with the contact e-mail picked by contractor and Opis either
        ' compressed bytes or DBNull.
        Dim Wpis = Sub(Dok As Integer, Rodzaj As Integer, Kiedy As Date, Stan As Integer, Kh As Integer, Opis As Object)
                       Sql("INSERT INTO dbo.ralsaza_LogWysylkiEmailNal (eml_DokId, eml_Rodzaj, eml_DateTime, eml_Status, eml_Info, eml_dokNrPelny, eml_dokPlatnikId, eml_htmId, eml_Email, eml_Opis) VALUES (@P1, @P2, @P3, @P4, '', @P5, @P6, NULL, @P7, @P8)",
                           Dok, Rodzaj, Kiedy, Stan, "DOK " & Dok.ToString, Kh, If(Kh = 561, "x@klient.test", "y@klient.test"), Opis)
                   End Sub
        ' The bytes go into eml_Opis, and PobierzOpisEmail must give the same text back.
        Dim Spakowany As Byte() = Form1.CompressOpisEmail("<p>Opis zapisany w logu</p>")
        Wpis(661, 1, Date.Now, 1, 561, Spakowany)
        Wpis(662, 2, Date.Now.AddDays(-1), 0, 562, DBNull.Value)
        Wpis(663, 3, Date.Now.AddDays(-2), 1, 562, DBNull.Value)
        ' 40 days back, so the 30-day period leaves this row out.
        Wpis(664, 1, Date.Now.AddDays(-40), 1, 561, DBNull.Value)
        ' the window's filters as Form1_Load and Form1_Start set them up
        Dim Pole = Function(Nazwa As String) Kontrolka(Nazwa)
        Dim StanC As ComboMenuBox = Pole("CmbM_LogStatus"), RodzajC As ComboMenuBox = Pole("CmbM_RodzajWysylki"), Okres As GT_WyborDaty = Pole("GT_Okres")
        ' The window is the shared default instance, so its combos are set up only once per
        ' process.
        If Not StanC.Zainicjowany Then
            StanC.Init(CType(Pole("lk_LogStatus"), LinkLabel), True, "wszystkie", False, "", False)
            ' Option ids start at 1 in list order, so option 1 is the first status text and
            ' matches eml_Status 0.
            StanC.Dodaj(New String() {"wysłane błednie", "wysłane poprawnie"}, 1, -2)
            RodzajC.Init(CType(Pole("lk_LogRodzajWysylki"), LinkLabel), True, "wszystkie", False, "", False)
            RodzajC.Dodaj(New String() {"Dokumenty sprzedaży", "Informacje o należnościach", "Wezwania do zapłaty"}, 1, -2)
            Okres.Init(CType(Pole("lk_Okres"), LinkLabel), enumWyborDatyOkresy.Ostatnie30Dni)
        End If
        StanC.WybierzDowolny() : RodzajC.WybierzDowolny()
        GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, True)
        Try
            Dim Log As DataTable = CType(GetType(Form1).GetField("DTLog", F).GetValue(Nothing), DataTable)
            Wywolaj("reload_log")
            ' Rows 661, 662 and 663 fall within the period; 664 does not.
            Assert.Equal(3, Log.Rows.Count) ' period: the last 30 days
            StanC.WybierzOpcjeID(1) : Wywolaj("reload_log")
            ' Status option 1 leaves only 662, the one row with eml_Status 0.
            Assert.Equal("DOK 662", Log.Rows.Cast(Of DataRow).Single()("eml_dokNrPelny"))
            StanC.WybierzDowolny() : RodzajC.WybierzOpcjeID(3) : Wywolaj("reload_log")
            ' Kind option 3 is the third text, matching eml_Rodzaj 3, which leaves only 663.
            Assert.Equal("DOK 663", Log.Rows.Cast(Of DataRow).Single()("eml_dokNrPelny"))
            RodzajC.WybierzDowolny() : Wywolaj("reload_log")
            CType(Pole("tx_F8"), TextBox).Text = "KH561"
            Wywolaj("bt_F8_OK_Click", Nothing, EventArgs.Empty)
            ' The F8 search filters the table's DefaultView and not its Rows. Of KH561's rows,
            ' only 661 is within the period.
            Assert.Equal(1, Log.DefaultView.Count)
            ' the description stored with the row
            Dim Siatka As DataGridView = Pole("dgv_log")
            ' First throws if the grid bound to the log lacks that row.
            Dim Wiersz As DataGridViewRow = Siatka.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("eml_dokNrPelny").Value) = "DOK 661")
            Assert.Equal("<p>Opis zapisany w logu</p>", CStr(Wywolaj("PobierzOpisEmail", Wiersz)))
            ' a long one, whose two-byte Polish letters cross the chunks it is read in
            Dim Dlugi As String = String.Concat(Enumerable.Repeat("łódź ", 2000))
            ' The new bytes go only into the grid cell, not the database, and PobierzOpisEmail
            ' reads from the row it is given.
            Wiersz.Cells("eml_Opis").Value = Form1.CompressOpisEmail(Dlugi)
            Assert.Equal(Dlugi, CStr(Wywolaj("PobierzOpisEmail", Wiersz)))
            ' Clears the F8 filter, so the shared window is left unfiltered for later tests.
            Wywolaj("bt_F8_Czysc_Click", Nothing, EventArgs.Empty)
        Finally
            GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, False)
        End Try
    End Sub

    ' ---- Adding by hand in the main window ("Dodaj") and the individual description ----

    ''' <summary>The window's mode as the user picks it (its radio button), with the template
    ''' combo set up as Form1_Start does; PrgInit stays on until the test ends.</summary>
    Private Sub Tryb(Przycisk As String)
        ' The combo is set up once, before the radio button is checked, as Form1_Start orders it.
        ' Callers reset PrgInit in their Finally blocks.
        Dim Wzorce As ComboMenuBox = Kontrolka("CmbMFS_Wys")
        If Not Wzorce.Zainicjowany Then Wzorce.Init(CType(Kontrolka("lk_wzorzec_wysylki"), LinkLabel), True, "Wzorzec domyślny dla wysyłki", False, "(brak)", False)
        GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, True)
        CType(Kontrolka(Przycisk), RadioButton).Checked = True
    End Sub

    ''' <summary>In the list window T, once shown: the rows whose column Kolumna holds one of
    ''' Wartosci are selected and ticked through its menu, then OK.</summary>
    Private Shared Sub ZaznaczWOknie(Of T As Form)(Kolumna As String, ParamArray Wartosci As String())
        ' The action is registered before the click that opens window T. It selects rows by the
        ' exact text of the column, then runs the window's select command and presses OK.
        ConfigTests.GdyOtwarty(Of T)(Sub(w)
                                         Dim Siatka As DataGridView = CType(w.Controls.Find("dgv_dok", True)(0), DataGridView)
                                         Siatka.ClearSelection()
                                         For Each r As DataGridViewRow In Siatka.Rows
                                             ' Every row is set, so only matching rows end up
                                             ' selected.
                                             r.Selected = Wartosci.Contains(CStr(r.Cells(Kolumna).Value))
                                         Next
                                         GetType(T).GetMethod("WybierzZaznaczoneToolStripMenuItem_Click", F).Invoke(w, {Nothing, EventArgs.Empty})
                                         CType(w.Controls.Find("bt_Ok", True)(0), Button).PerformClick()
                                     End Sub)
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Dodaj_OknoWyboruDodajeDwaZaznaczoneDokumenty()
        PrzygotujWysylke(Automat:=False)
        Kontrahent(571, "KH571", "ala@klient.test")
        Kontrahent(572, "KH572", "ela@klient.test")
        Dokument(671, 2, "FS 71/2026", 571, Date.Today, 123D)
        Dokument(672, 2, "FS 72/2026", 572, Date.Today, 246D)
        Dokument(673, 2, "FS 73/2026", 571, Date.Today, 10D)
        Try
            Tryb("rb_fs_kfs")
            ' FS 73/2026 (the highest number) is the first row, current when the window opens.
            ZaznaczWOknie(Of fm_WyborPozycjiDodanie)("Dokum", "FS 73/2026", "FS 72/2026")
            Wywolaj("bt_dodaj_dok_Click", Nothing, EventArgs.Empty)
        Finally
            GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, False)
        End Try
        ' OrderBy makes the comparison independent of the order in which rows were added.
        Assert.Equal({"FS 72/2026", "FS 73/2026"}, DTDok.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Dokum"))).OrderBy(Function(s) s))
        Dim Wiersz As DataRow = DTDok.Select("dok_id=672")(0)
        Assert.Equal("Firma KH572", Wiersz("Nazwa"))
        ' The gross value comes across as given to Dokument.
        Assert.Equal(246D, CDec(Wiersz("WartB")))
        Assert.Equal("ela@klient.test", Wiersz("Email"))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub Dodaj_MailingListaKontrahentowDodajeDwochKontrahentow()
        PrzygotujWysylke(Automat:=False)
        Dim Id As Integer = Wzorzec(Form1.IdWiadomosciEnum.Mailing, "Cennik", "<p>Nowy cennik</p>", Nazwa:="Cennik")
        Kontrahent(581, "KH581", "jan@klient.test")
        Kontrahent(582, "KH582", "iza@klient.test")
        ' two addresses, the second one the end of the first
        Kontrahent(583, "KH583", "ewa.nowak@klient.test;nowak@klient.test")
        Try
            Tryb("rb_Mailing")
            ' The template picked in the combo becomes each added row's eml_WzorzecId.
            CType(Kontrolka("CmbMFS_Wys"), ComboMenuBox).WybierzOpcjeID(Id)
            ZaznaczWOknie(Of fm_KhList)("Symbol", "KH581", "KH582", "KH583")
            Wywolaj("bt_dodaj_dok_Click", Nothing, EventArgs.Empty)
        Finally
            GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, False)
        End Try
        Assert.Equal({581, 582, 583}, DTDok.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("dok_id"))).OrderBy(Function(i) i))
        Assert.Equal("iza@klient.test", DTDok.Select("dok_id=582")(0)("Email"))
        Assert.Equal("ewa.nowak@klient.test;nowak@klient.test", DTDok.Select("dok_id=583")(0)("Email"))
        Assert.Equal(Id, CInt(DTDok.Select("dok_id=582")(0)("eml_WzorzecId")))
    End Sub

    <Fact, Trait("Baza", "Tak")>
    Public Sub OpisIndywidualny_WpisanyWEdytorzeDochodziZWiadomoscia()
        PrzygotujWysylke(Automat:=False)
        Wzorzec(Form1.IdWiadomosciEnum.InfoFS, "Faktury {DokNr}", "<p>Dokumenty {DokNr}</p>")
        Kontrahent(591, "KH591", "olek@klient.test")
        Dokument(691, 2, "FS 91/2026", 591, Date.Today, 50D)
        Try
            Tryb("rb_fs_kfs")
            Assert.True(CBool(Wywolaj("DodajFakturyAutomatem", Date.Now)), Bledy())
            Dim Siatka As DataGridView = Kontrolka("dgv_dok")
            Siatka.ClearSelection()
            ' Single throws unless exactly one row has that id, and this leaves it as the only
            ' selected row.
            Siatka.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells("dok_id").Value) = 691).Selected = True
            ConfigTests.GdyOtwarty(Of fm_PodgladHTML)(Sub(p)
                                                        ' txOpis is reached through reflection; the text
                                                        ' includes Polish letters that the message must
                                                        ' keep.
                                                        CType(GetType(fm_PodgladHTML).GetField("txOpis", F).GetValue(p), TextBox).Text = "<p>Opis dla Olka: zażółć</p>"
                                                        CType(p.Controls.Find("bt_OK", True)(0), Button).PerformClick()
                                                    End Sub)
            Wywolaj("mnu_dgv_dok_UstawOpis_Click", Nothing, EventArgs.Empty)
        Finally
            GetType(Form1).GetField("PrgInit", F).SetValue(Nothing, False)
        End Try
        ' The flag is set once the editor's OK is pressed.
        Assert.True(CBool(DTDok.Select("dok_id=691")(0)("eml_OpisJest")))
        Assert.True(CBool(Wywolaj("WysylkaPowiadomien", False, Form1.IdWiadomosciEnum.InfoFS, Date.Now, -1)), Bledy())
        Dim M = Wiadomosci()
        Assert.Single(M)
        ' The individual description reaches the sent message with its Polish letters intact.
        Assert.Contains("Opis dla Olka: zażółć", M(0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls this after each test. The server is killed only when it was started and is
        ' still running.
        If Serwer IsNot Nothing AndAlso Not Serwer.HasExited Then Serwer.Kill()
        Try
            ' Errors are swallowed, for instance when no message ever created the folder.
            Directory.Delete(Skrzynka, True)
        Catch
        End Try
    End Sub
End Class
