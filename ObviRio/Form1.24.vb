Imports System.Data.SqlClient
Imports System.IO

Partial Public Class Form1

    ''' <summary>
    ''' Turns one group of rows (one payer, one template, one account) into one e-mail with its
    ''' attachments and hands it to cWyslijEmail. Returns "" when the group was sent (or handed to a
    ''' sender thread), otherwise the error text.
    ''' WysylkaTestowa is the configuration's test mail: subject, body, SMTP data and the address
    ''' come from the parameters, Sfera prints and the side effects (log, flags, copies) are skipped,
    ''' and the message goes out at once through SendEmailMK.
    ''' ObrazkiOsadzone is used only by the test mail; a real send takes it from the account.
    ''' </summary>
    Public Shared Function WysylkaPotwierdzenia(CzyAutomat As Boolean, OpisRodzaju As String, Dokumenty As DataRow(), Rodzaj As IdWiadomosciEnum, DataWysylki As Date,
                                                Tresc As String, Temat As String, EmailOd As String, SMTPServer As String, SMTPLogin As String, SMTPHaslo As String,
                                                SMTPPort As Integer, EmailDo As String, WysylkaTestowa As Boolean, Dane2 As String,
                                                SMTPSSL As KontoEmailKonfiguracja.RodzajSzyfrowania, WzorzecHtmlId As Integer, ObrazkiOsadzone As Boolean,
                                                KontoEmailId As Integer, Watki As List(Of Threading.Thread), OAuth2 As OAuth2Helper) As String

        If Dokumenty Is Nothing OrElse Dokumenty.Length = 0 Then Return "Brak dokumentów do wysyłki"
        Dim Rw0 As DataRow = Dokumenty(0)
        Dim KhNazwa As String = PoleTekst(Rw0, "Nazwa")

        ' The addresses of the group: the test address, or every address of the rows (the rows of
        ' one payer may carry several, separated by ; or ,), each once.
        If Not WysylkaTestowa Then
            Dim Adresy As New List(Of String)
            For Each Rw As DataRow In Dokumenty
                For Each Adr As String In PoleTekst(Rw, "Email").Replace(",", ";").Split(";"c)
                    If Adr.Trim.Contains("@") AndAlso Not Adresy.Contains(Adr.Trim, StringComparer.OrdinalIgnoreCase) Then Adresy.Add(Adr.Trim)
                Next
            Next
            EmailDo = String.Join(";", Adresy)
        End If
        If String.IsNullOrEmpty(EmailDo) OrElse Not EmailDo.Contains("@") Then
            Return "Brak adresu E-mail odbiorcy. Firma: " & KhNazwa
        End If

        ' Template: the test passes its texts; a send reads the group's template (or the default
        ' one of the kind).
        Dim Wzorzec As EmailWzorzecStruct
        If WysylkaTestowa Then
            Wzorzec = New EmailWzorzecStruct With {.EmailTemat = Temat, .EmailTresc = Tresc, .PDFTresc = Dane2, .IdWzorca = WzorzecHtmlId}
        Else
            Wzorzec = PodajTrescWiadomosci(Rodzaj, CzyAutomat, WzorzecHtmlId)
            If Wzorzec.IdWzorca < 0 Then Return "Brak wzorca wiadomości E-mail (Id: " & WzorzecHtmlId.ToString & ")"
        End If

        ' Account: a send loads the group's account; the password is stored encoded.
        Dim EmailDoPotwierdzen As String = ""
        If Not WysylkaTestowa Then
            Dim Konto As New KontoEmailKonfiguracja(Myconn.SqlConn, 42, 0, OAuth2)
            If Not Konto.ZaladujKonfiguracjeEmail(KontoEmailId, Nothing) Then Return "Błąd ładowania konfiguracji konta E-mail (Id: " & KontoEmailId.ToString & ")"
            EmailOd = Konto.EmailOd : SMTPServer = Konto.SMTPServer : SMTPLogin = Konto.SMTPLogin : SMTPHaslo = PassDeCode(Konto.SMTPHaslo)
            SMTPPort = Konto.SMTPPort : SMTPSSL = Konto.SMTPSSL : ObrazkiOsadzone = Konto.ObrazkiOsadzone
            EmailDoPotwierdzen = Konto.EmailDoPotwierdzen
            OAuth2 = Konto.OAuth2
        End If
        Dim Token As String = If(OAuth2 IsNot Nothing AndAlso Not String.IsNullOrEmpty(OAuth2.AccessToken), OAuth2.GetCurrentAccessToken, "")

        ' Settings of the kind (not for the test mail): copy address, read confirmation, priority, copy folder and its form.
        Dim EmailBCC As String = "", Potwierdzenie As Boolean = False, Priorytet As Boolean = False
        Dim KatalogZapisu As String = "", RodzajZapisu As Decimal = 1
        If Not WysylkaTestowa Then
          Select Case Rodzaj
            Case IdWiadomosciEnum.InfoFS
                EmailBCC = konfFS.VStr2 : Potwierdzenie = konfFS.VBool4 : KatalogZapisu = konfFS.VStr3 : RodzajZapisu = konf.VMoney1
            Case IdWiadomosciEnum.InfoNal
                EmailBCC = konfNal.VStr2 : Potwierdzenie = konfNal.VBool8 : KatalogZapisu = konfNal.VStr3 : RodzajZapisu = konf.VMoney2
            Case IdWiadomosciEnum.WezwanieEmail
                EmailBCC = konfNal.VStr6 : Potwierdzenie = konfNal.VBool9 : Priorytet = konfNal.VBool10 : KatalogZapisu = konfNal.VStr5 : RodzajZapisu = konf.VMoney3
            Case IdWiadomosciEnum.Mailing
                EmailBCC = konfMailing.VStr1 : KatalogZapisu = konfMailing.VStr6 : RodzajZapisu = konf.VMoney4
          End Select
        End If

        ' Texts with the tags filled in: subject plain, bodies HTML-encoded.
        Dim DataWystawienia As Date = If(Rw0.Table.Columns.Contains("Data") AndAlso Not IsDBNull(Rw0("Data")), CDate(Rw0("Data")), DataWysylki)
        Dim sTemat As String, sTresc As String, sPDF As String
        Try
            Dim Wszystko As String = Wzorzec.EmailTemat & Wzorzec.EmailTresc & Wzorzec.PDFTresc
            Dim RwPodmiot As DataRow = DanePodmiotu(Wszystko.Contains("{Podmiot"))
            If RwPodmiot Is Nothing Then Return "Błąd odczytu danych podmiotu"
            Dim RwFirma As DataRow = Nothing
            ' The test mail's sample rows have no payer on a database without contractors; the Firma tags then stay.
            If Wszystko.Contains("{Firma") AndAlso Not IsDBNull(Rw0("PlatnikId")) Then
                RwFirma = DaneFirmy(CInt(Rw0("PlatnikId")))
                If RwFirma Is Nothing Then Return "Błąd odczytu danych kontrahenta. Firma: " & KhNazwa
            End If
            Dim Opis As String = If(WysylkaTestowa, "", OpisIndywidualny(Dokumenty))
            sTemat = PodmienTagi(Wzorzec.EmailTemat, Dokumenty, RwPodmiot, RwFirma, DataWysylki, DataWystawienia, False, "")
            sTresc = PodmienTagi(Wzorzec.EmailTresc, Dokumenty, RwPodmiot, RwFirma, DataWysylki, DataWystawienia, True, Opis)
            sPDF = PodmienTagi(Wzorzec.PDFTresc, Dokumenty, RwPodmiot, RwFirma, DataWysylki, DataWystawienia, True, "")
        Catch ex As Exception
            Return "Błąd przygotowania treści wiadomości: " & ex.Message
        End Try

        ' A copy folder on a network drive that is not there now must not be created locally.
        If Not WysylkaTestowa AndAlso Not String.IsNullOrEmpty(KatalogZapisu) AndAlso Not Directory.Exists(KatalogZapisu) AndAlso CheckNetworkDrive(KatalogZapisu) Then
            Return "Niedostępny katalog sieciowy kopii wiadomości: " & KatalogZapisu
        End If

        ' Attachments go to a folder of this message only; the sender deletes it after the send.
        Dim LTempDir As String = Path.Combine(If(String.IsNullOrEmpty(TempDir), Path.GetTempPath, TempDir), "ObviRio_" & Guid.NewGuid.ToString("N"))
        Dim Zalaczniki As New List(Of String)
        Dim NumeryFaktur As String = ""
        Try
            Directory.CreateDirectory(LTempDir)
            ' Prints of the documents through Sfera (not for the test mail, which starts no Sfera).
            If Not WysylkaTestowa AndAlso (Rodzaj = IdWiadomosciEnum.InfoFS OrElse
                                          (Rodzaj = IdWiadomosciEnum.InfoNal AndAlso konf.VBool6) OrElse
                                          (Rodzaj = IdWiadomosciEnum.WezwanieEmail AndAlso konf.VBool7)) Then
                ' The e-invoice XML of the TORVADOR customer replaces the PDF unless its PDF option is on.
                If Not (Rodzaj = IdWiadomosciEnum.InfoFS AndAlso IsGarlara AndAlso Not konfMailing.VBool3) Then
                    Zalaczniki = My.Forms.Form1.FSFakturyGen(Dokumenty, LTempDir, Rodzaj, CzyAutomat, Zalaczniki, NumeryFaktur)
                    If Zalaczniki Is Nothing Then Throw New Exception("Błąd generowania plików PDF dokumentów")
                End If
                If Rodzaj = IdWiadomosciEnum.InfoFS AndAlso IsGarlara Then
                    Zalaczniki = My.Forms.Form1.FSFakturyXML(Dokumenty, LTempDir, Rodzaj, CzyAutomat, Zalaczniki)
                    If Zalaczniki Is Nothing Then Throw New Exception("Błąd generowania plików XML dokumentów")
                End If
            End If
            ' The payment demand itself: the template's second text printed to PDF.
            If Rodzaj = IdWiadomosciEnum.WezwanieEmail AndAlso Wzorzec.NieWysylajZalacznikaDane = 0 AndAlso Not String.IsNullOrEmpty(sPDF.Trim) Then
                Zalaczniki = My.Forms.Form1.WezDokGen(sPDF, LTempDir, "Wezwanie_" & PoleTekst(Rw0, "Symbol"), Zalaczniki)
                If Zalaczniki Is Nothing Then Throw New Exception("Błąd generowania pliku PDF wezwania do zapłaty")
            End If
            ' Files added by hand to the rows, each once.
            For Each Rw As DataRow In Dokumenty
                For Each Plik As String In PoleTekst(Rw, "eml_Pliki").Split(Chr(253))
                    If Plik.Trim.Length = 0 OrElse Zalaczniki.Contains(Plik.Trim) Then Continue For
                    If Not FileExists(Plik.Trim) Then Throw New Exception("Brak pliku do wysyłki: " & Plik.Trim)
                    Zalaczniki.Add(Plik.Trim)
                Next
            Next
        Catch ex As Exception
            Try
                Directory.Delete(LTempDir, True)
            Catch
            End Try
            Return ex.Message
        End Try

        If WysylkaTestowa Then
            Dim Blad As String = ""
            SendEmailMK(Blad, EmailOd, EmailDo, SMTPLogin, SMTPHaslo, SMTPServer, sTemat, sTresc, SMTPPort, Zalaczniki, True, CInt(SMTPSSL), "", "", "", ObrazkiOsadzone, False, "RALSAZA Wysylka Faktur Naleznosci Wezwan do Subiekta GT", Token)
            Try
                Directory.Delete(LTempDir, True)
            Catch
            End Try
            Return Blad
        End If

        Dim Wys As New cWyslijEmail With {
            .Arw = Dokumenty, .RodzajWysylki = Rodzaj, .EmailBody = sTresc, .EmailTemat = sTemat, .EmailOd = EmailOd, .EmailDo = EmailDo,
            .EmailBCC = EmailBCC, .EmailDoPotwierdzen = If(Potwierdzenie, EmailDoPotwierdzen, ""), .EmailGraphicsEmbedded = ObrazkiOsadzone,
            .emailOsadzajObrazy = ObrazkiOsadzone, .EmailHighPriority = Priorytet, .EmailLAttchFile = Zalaczniki, .EmailoAuth2AccessToken = Token,
            .smtpServer = SMTPServer, .smtpLogin = SMTPLogin, .smtpHaslo = SMTPHaslo, .smtpPort = SMTPPort, .smtpSSL = SMTPSSL,
            .WzorzecIdEmail = Wzorzec.IdWzorca, .WzorzecEmail = Wzorzec, .KontoEmailId = KontoEmailId, .DataWysylki = DataWysylki,
            .OpisEmail = OpisIndywidualny(Dokumenty), .KontrahentId = CInt(Rw0("PlatnikId")), .KatalogZapisu = If(KatalogZapisu, ""), .LTempDir = LTempDir,
            .NazwaPlikuKopii = If(konfMailing.VBool7 AndAlso NumeryFaktur.Length > 0, NumeryFaktur, Rodzaj.ToString),
            .KhSymbol = PoleTekst(Rw0, "Symbol"), .KhNazwa = KhNazwa, .RodzajZapisuKataloguId = My.Forms.Form1.RodzajZapisuMoneyToEnum(RodzajZapisu),
            .CzyAutomat = CzyAutomat, .InfoBlad = OpisRodzaju}

        ' Parallel sending (konf.VInt9 threads at most): the thread reports its errors itself.
        If Watki IsNot Nothing AndAlso konf.VInt9 > 0 Then
            Do While Watki.Where(Function(t) t.IsAlive).Count >= konf.VInt9
                Threading.Thread.Sleep(100)
                If Not CzyAutomat Then Application.DoEvents()
            Loop
            Dim Watek As New Threading.Thread(AddressOf Wys.WyslijEmail) With {.IsBackground = True}
            Watki.Add(Watek)
            Watek.Start()
            Return ""
        End If

        ' The sender logs each row and reports through the shared error flag, so the flag is read
        ' around this one send.
        Dim BledyPrzed As Boolean = bWysylkaWystapilyBledy
        bWysylkaWystapilyBledy = False
        Wys.WyslijEmail()
        Dim BladWysylki As Boolean = bWysylkaWystapilyBledy
        bWysylkaWystapilyBledy = BledyPrzed Or BladWysylki
        Return If(BladWysylki, "Błąd wysyłki E-mail do: " & EmailDo & ". Firma: " & KhNazwa & ". Szczegóły w logu wysyłki", "")
    End Function

    ''' <summary>Text of a row's column; "" when the column is missing or NULL.</summary>
    Private Shared Function PoleTekst(Rw As DataRow, Kolumna As String) As String
        If Not Rw.Table.Columns.Contains(Kolumna) OrElse IsDBNull(Rw(Kolumna)) Then Return ""
        Return Rw(Kolumna).ToString
    End Function

    ''' <summary>The payer's individual description; the same for every row of the payer.</summary>
    Private Shared Function OpisIndywidualny(Dokumenty As DataRow()) As String
        For Each Rw As DataRow In Dokumenty
            If PoleTekst(Rw, "eml_Opis").Trim.Length > 0 Then Return PoleTekst(Rw, "eml_Opis")
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The own company's data for the {Podmiot…} tags (the query of the template preview). Without
    ''' such tags an empty row is enough for the date tags.
    ''' </summary>
    Private Shared Function DanePodmiotu(Potrzebne As Boolean) As DataRow
        Dim DT As New DataTable
        If Potrzebne Then
            If Not sql_Select(Myconn.SqlConn, True, DT, "SELECT adr_NazwaPelna, adr_Telefon, adr_Adres, Adr_kod, adr_Miejscowosc, adr_NIP, pd_Regon, pd_Email, pd_WWW, pd_NumerRejestru As KRS, pd_OrganRejestrowy As KRSRej, rb_Numer, rb_Bank FROM dbo.adr__Ewid A INNER JOIN dbo.pd__Podmiot P ON P.pd_id=1 LEFT JOIN dbo.rb__RachBankowy R ON R.rb_TypObiektu=0 AND R.rb_podstawowy=1 WHERE A.adr_TypAdresu=8", Nothing, Nothing, 1500, Nothing) OrElse DT.Rows.Count = 0 Then Return Nothing
            Return DT.Rows(0)
        End If
        For Each Kol As String In {"adr_NazwaPelna", "adr_Telefon", "adr_Adres", "Adr_kod", "adr_Miejscowosc", "adr_NIP", "pd_Regon", "pd_Email", "pd_WWW", "KRS", "KRSRej", "rb_Numer", "rb_Bank"}
            DT.Columns.Add(Kol, GetType(String))
        Next
        Return DT.Rows.Add()
    End Function

    ''' <summary>The payer's data for the {Firma…} tags.</summary>
    Private Shared Function DaneFirmy(PlatnikId As Integer) As DataRow
        Dim DT As New DataTable
        If sql_Select(Myconn.SqlConn, True, DT, "SELECT A.adr_Nazwa, A.adr_NazwaPelna, A.adr_Adres, A.adr_Miejscowosc, A.adr_Kod as Adr_kod, A.adr_NIP, K.kh_Powitanie FROM dbo.adr__Ewid A LEFT JOIN dbo.kh__Kontrahent K ON K.kh_Id=A.adr_IdObiektu WHERE A.adr_TypAdresu=1 AND A.adr_IdObiektu=@KH", Nothing, Nothing, 1500,
                      {New SqlParameter("@KH", SqlDbType.Int) With {.Value = PlatnikId}}) AndAlso DT.Rows.Count > 0 Then Return DT.Rows(0)
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the tags of a template text: {Podmiot…}/dates (PodmienPodmiot), {Firma…}
    ''' (PodmienFirma), {DokNr} and {DokNrZK} (the group's numbers), {OpisIndywidualny} and the
    ''' receivables tables {TabelaNaleznosci[Podzielone][EN|DE]} (NalTabela). A description with no
    ''' tag for it goes before the text.
    ''' </summary>
    Private Shared Function PodmienTagi(Tekst As String, Dokumenty As DataRow(), RwPodmiot As DataRow, RwFirma As DataRow, DataWysylki As Date, DataWystawienia As Date, KodujHTML As Boolean, Opis As String) As String
        If String.IsNullOrEmpty(Tekst) Then Return ""
        Dim Okno As Form1 = Nothing
        If Tekst.Contains("{Tabela") OrElse (RwFirma IsNot Nothing AndAlso Tekst.Contains("{Firma")) Then Okno = My.Forms.Form1
        Dim s As String = PodmienPodmiot(RwPodmiot, Tekst, DataWysylki, DataWystawienia, KodujHTML)
        If RwFirma IsNot Nothing AndAlso Tekst.Contains("{Firma") Then s = Okno.PodmienFirma(RwFirma, s, Dokumenty, KodujHTML)
        Dim Numery As New List(Of String), NumeryZK As New List(Of String)
        For Each Rw As DataRow In Dokumenty
            If PoleTekst(Rw, "Dokum").Trim.Length > 0 AndAlso Not Numery.Contains(PoleTekst(Rw, "Dokum").Trim) Then Numery.Add(PoleTekst(Rw, "Dokum").Trim)
            If PoleTekst(Rw, "DokumZK").Trim.Length > 0 AndAlso Not NumeryZK.Contains(PoleTekst(Rw, "DokumZK").Trim) Then NumeryZK.Add(PoleTekst(Rw, "DokumZK").Trim)
        Next
        s = s.Replace("{DokNr}", If(KodujHTML, KodujZnakiTekstuHTML(String.Join(", ", Numery)), String.Join(", ", Numery)))
        s = s.Replace("{DokNrZK}", If(KodujHTML, KodujZnakiTekstuHTML(String.Join(", ", NumeryZK)), String.Join(", ", NumeryZK)))
        If s.Contains("{Tabela") Then
            For Each Podz As Boolean In {True, False}
                For Each J As KeyValuePair(Of String, IdTabelkiJezyk) In {New KeyValuePair(Of String, IdTabelkiJezyk)("EN", IdTabelkiJezyk.Angielski), New KeyValuePair(Of String, IdTabelkiJezyk)("DE", IdTabelkiJezyk.Niemiecki), New KeyValuePair(Of String, IdTabelkiJezyk)("", IdTabelkiJezyk.Polski)}
                    Dim Tag As String = "{TabelaNaleznosci" & If(Podz, "Podzielone", "") & J.Key & "}"
                    If s.Contains(Tag) Then s = s.Replace(Tag, Okno.NalTabela(Dokumenty, J.Value, Podz))
                Next
            Next
        End If
        If Not String.IsNullOrEmpty(Opis) Then
            If s.Contains("{OpisIndywidualny}") Then s = s.Replace("{OpisIndywidualny}", Opis) Else s = Opis & s
        End If
        Return s.Replace("{OpisIndywidualny}", "")
    End Function

End Class
