' Helpers on the main form for the sending workflow: emailing the error log, filling placeholder
' tokens in message templates, picking print and email templates, rendering an HTML payment demand
' to PDF, and small registry, file and text utilities. PodmienPodmiot and PodmienFirma fill tokens
' from data rows, and PodmienFirma calls WyliczPozostalyKredyt only when the text asks for
' remaining credit. Most methods report failures the same way: a dialog via blad, shown only when
' pSynchAutomat is False, plus an error entry in LogFL. UI refreshes are likewise skipped when
' pSynchAutomat is set.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports TaskScheduler
Imports MimeKit
Imports MailKit.Net.Smtp
Imports MailKit
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Joins every collected log entry into one timestamped text, one line per entry, and emails it
    ''' only if at least one entry is flagged as an error. With no error entries nothing is sent and
    ''' no email configuration is loaded. The recipient comes from konf.VStr1, and the stored SMTP
    ''' password is passed through PassDeCode before use.
    ''' </summary>
    Public Sub WyslijLogEmail()
        Dim czyError As Boolean = False
        Dim sTresc As String = ""
        Dim sError As String = ""
        Dim LMsg As MimeMessage
        Dim LemailKnf As New KontoEmailKonfiguracja(Myconn.SqlConn, 42, 0, Nothing)
        For Each ZapLog In LogFL.LLogInfo
            If ZapLog.IsError Then czyError = True
            ' The body is built from all entries, not only the failing ones, so the email shows
            ' the context around each error.
            sTresc += dt2str(ZapLog.DT, Daty2StrEnum.Dt2StrPolska) & " " & ZapLog.Opis & Environment.NewLine
        Next
        If czyError Then
            If LemailKnf.ZaladujKonfiguracjeEmail(-1, Nothing) Then
                LMsg = SendEmailMK(sError, LemailKnf.EmailOd, konf.VStr1, LemailKnf.SMTPLogin, PassDeCode(LemailKnf.SMTPHaslo), LemailKnf.SMTPServer, "Błąd w wysyłce " & Reg_Proj & ". Firma: " & Myconn.GTNazwaPodmiotu, sTresc, LemailKnf.SMTPPort, Nothing, False, LemailKnf.SMTPSSL, "", "", "", False, False, "", "")
                ' A send counts as failed when an error text came back or no message object was
                ' returned.
                If sError.Length > 0 OrElse LMsg Is Nothing Then
                    If Not pSynchAutomat Then blad("Błąd wysyłki emaila z logiem błędów: " & sError, Nothing, Nothing, Nothing)
                    LogFL.ZapiszLog("Błąd wysyłki emaila z logiem błędów:  " & sError, True)
                End If
            Else
                If Not pSynchAutomat Then blad("Błąd pobrania danych Email konta domyślnego", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd pobrania danych Email konta domyślnego", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches the application into database-change mode and reruns the start routine. The licence
    ''' connection is closed before Form1_Start runs again, so startup begins from a closed licence
    ''' state.
    ''' </summary>
    Private Sub ZmianaBazyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZmianaBazyToolStripMenuItem.Click
        TrybStartu = fm_konfiguracja_bazy.RodzajUzyciaEnum.ZmianaBazy
        Poprzedni_Rb_Co = 99
        LicInfo.CloseDBChange()
        Form1_Start()
    End Sub

    ''' <summary>
    ''' Replaces subject and date tokens such as {PodmiotNazwa} or {DataWysylkiDD} in the template
    ''' text with values from rw and the two dates. When KodujHTML is True, only data-derived text
    ''' goes through KodujZnakiTekstuHTML; formatted dates are inserted as they are. Null columns
    ''' become empty strings. Tokens are matched case-sensitively, and tokens absent from the text
    ''' are left alone.
    ''' </summary>
    Friend Shared Function PodmienPodmiot(ByVal rw As DataRow, ByVal Tresc As String, ByVal DataWysylki As DateTime, ByVal DataWystawienia As DateTime, Optional ByVal KodujHTML As Boolean = False) As String
        Dim sClearStr = Function(SS As String) As String
                            If KodujHTML Then
                                Return KodujZnakiTekstuHTML(SS)
                            Else
                                Return SS
                            End If
                        End Function

        Dim sTresc As String = Tresc
        Dim sNrRach As String = ""
        Dim sABnak As String = ""

        ' A positive konfNal.VInt7 selects a configured bank account from DTRachBank by rb_id. If
        ' several rows share that id, the last one wins, and if none matches, both account fields
        ' stay empty. Otherwise the account comes from the row itself.
        If konfNal.VInt7 > 0 Then
            Dim IdRach As Integer = konfNal.VInt7
            For Each rw2 As DataRow In DTRachBank.Rows
                If rw2("rb_id") = IdRach Then
                    sNrRach = rw2("rb_Numer").ToString.Trim
                    sABnak = rw2("rb_Bank").ToString.Trim
                End If
            Next
        Else
            If Not IsDBNull(rw("rb_Numer")) Then sNrRach = rw("rb_Numer").ToString.Trim
            If Not IsDBNull(rw("rb_Bank")) Then sABnak = rw("rb_Bank").ToString.Trim
        End If

        sTresc = sTresc.Replace("{PodmiotNazwa}", sClearStr(If(IsDBNull(rw("adr_NazwaPelna")), "", rw("adr_NazwaPelna").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotAdres}", sClearStr(If(IsDBNull(rw("adr_Adres")), "", rw("adr_Adres").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotMiasto}", sClearStr(If(IsDBNull(rw("adr_Miejscowosc")), "", rw("adr_Miejscowosc").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotKodP}", sClearStr(If(IsDBNull(rw("Adr_kod")), "", rw("Adr_kod").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotNIP}", sClearStr(If(IsDBNull(rw("adr_NIP")), "", rw("adr_NIP").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotREGON}", sClearStr(If(IsDBNull(rw("pd_Regon")), "", rw("pd_Regon").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotTel}", sClearStr(If(IsDBNull(rw("adr_Telefon")), "", rw("adr_Telefon").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotEmail}", sClearStr(If(IsDBNull(rw("pd_Email")), "", rw("pd_Email").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotWWW}", sClearStr(If(IsDBNull(rw("pd_WWW")), "", rw("pd_WWW").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotNumerRejestrowy}", sClearStr(If(IsDBNull(rw("KRS")), "", rw("KRS").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotOrganRejestrowy}", sClearStr(If(IsDBNull(rw("KRSRej")), "", rw("KRSRej").ToString.Trim)))
        sTresc = sTresc.Replace("{PodmiotNrRachunku}", sClearStr(sNrRach.Trim))
        sTresc = sTresc.Replace("{PodmiotBank}", sClearStr(sABnak.Trim))

        sTresc = sTresc.Replace("{DataWysylki}", dt2str(DataWysylki, Daty2StrEnum.Dt2StrPolska))
        sTresc = sTresc.Replace("{AktualnaData}", dt2str(DateTime.Now, Daty2StrEnum.Dt2StrPolska))


        ' The "00" format pads to at least two digits, so day 5 becomes "05". The year has four
        ' digits and is printed in full.
        sTresc = sTresc.Replace("{DataWysylkiDD}", DataWysylki.Day.ToString("00"))
        sTresc = sTresc.Replace("{DataWysylkiMM}", DataWysylki.Month.ToString("00"))
        sTresc = sTresc.Replace("{DataWysylkiYYYY}", DataWysylki.Year.ToString("00"))

        sTresc = sTresc.Replace("{DataWystawienia}", dt2str(DataWystawienia, Daty2StrEnum.Dt2StrPolska))

        sTresc = sTresc.Replace("{DataWystawieniaDD}", DataWystawienia.Day.ToString("00"))
        sTresc = sTresc.Replace("{DataWystawieniaMM}", DataWystawienia.Month.ToString("00"))
        sTresc = sTresc.Replace("{DataWystawieniaYYYY}", DataWystawienia.Year.ToString("00"))

        sTresc = sTresc.Replace("{OsobaZalogowana}", sClearStr(Myconn.GTUserNazwiskoImie))

        Return sTresc
    End Function

    ''' <summary>
    ''' Replaces company tokens in the template with values from rw, and the credit tokens with data
    ''' from the first row of Arw. Credit data is used only when Arw has a row and both MaxKredyt
    ''' and PlatnikId are non-null. Otherwise the payer id stays -1 and the limit stays 0.
    ''' </summary>
    Private Function PodmienFirma(ByVal rw As DataRow, ByVal Tresc As String, ByVal Arw() As DataRow, Optional ByVal KodujHTML As Boolean = False) As String
        Dim sClearStr = Function(SS As String) As String
                            If KodujHTML Then
                                Return KodujZnakiTekstuHTML(SS)
                            Else
                                Return SS
                            End If
                        End Function
        Dim sTresc As String
        Dim LPlatnikId As Integer = -1
        Dim LPlatnikMaxKredyt As Decimal = 0

        ' Arw must not be Nothing, because its Length is read. An empty array is fine and leaves
        ' the credit values at their defaults.
        If Arw.Length > 0 AndAlso Not IsDBNull(Arw(0)("MaxKredyt")) AndAlso Not IsDBNull(Arw(0)("PlatnikId")) Then
            LPlatnikId = CInt(Arw(0)("PlatnikId"))
            LPlatnikMaxKredyt = CDec(Arw(0)("MaxKredyt"))
        End If

        sTresc = Tresc
        sTresc = sTresc.Replace("{FirmaNazwa}", sClearStr(If(IsDBNull(rw("adr_Nazwa")), "", rw("adr_Nazwa").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaNazwaPełna}", sClearStr(If(IsDBNull(rw("adr_NazwaPelna")), "", rw("adr_NazwaPelna").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaAdres}", sClearStr(If(IsDBNull(rw("adr_Adres")), "", rw("adr_Adres").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaMiasto}", sClearStr(If(IsDBNull(rw("adr_Miejscowosc")), "", rw("adr_Miejscowosc").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaKodP}", sClearStr(If(IsDBNull(rw("Adr_kod")), "", rw("Adr_kod").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaNIP}", sClearStr(If(IsDBNull(rw("adr_NIP")), "", rw("adr_NIP").ToString.Trim)))
        sTresc = sTresc.Replace("{FirmaPowitanie}", sClearStr(If(IsDBNull(rw("kh_Powitanie")), "", rw("kh_Powitanie").ToString.Trim)))
        ' A limit of zero or less is shown as "Bez limitu". The spaces in the format pattern are
        ' literals, so digits appear in groups of three separated by spaces, with two decimals
        ' always present.
        sTresc = sTresc.Replace("{FirmaKredyt}", If(LPlatnikMaxKredyt > 0, LPlatnikMaxKredyt.ToString("### ### ### ### ##0.00"), "Bez limitu"))

        ' The database query for remaining credit runs only when the token is really in the text
        ' and a positive payer and limit exist. Otherwise {FirmaPozostalyKredyt} is left
        ' unreplaced.
        If LPlatnikId > 0 AndAlso LPlatnikMaxKredyt > 0 AndAlso sTresc.Contains("{FirmaPozostalyKredyt}") Then
            sTresc = sTresc.Replace("{FirmaPozostalyKredyt}", WyliczPozostalyKredyt(LPlatnikId, LPlatnikMaxKredyt))
        End If

        Return sTresc
    End Function

    ''' <summary>
    ''' Sums the outstanding repayment amounts for the contractor from the settlements view and
    ''' subtracts that sum from the credit limit. For example, a limit of 10000 with 2500.50
    ''' outstanding yields 7499.50, formatted like {FirmaKredyt}. If the query fails, the error is
    ''' reported and the text "{Błąd sprawdzania}" is returned in place of a number.
    ''' </summary>
    Private Function WyliczPozostalyKredyt(ByVal KhId As Integer, ByVal Kredyt As Decimal) As String
        Dim sKwotaPozostala As Decimal = 0
        ' KhId is an Integer concatenated into the SQL, so only a number can reach the query text.
        Dim sSQLStr As String = "SELECT SUM (naleznoscSplaty) as Pozostalo " & _
                                "FROM dbo.vwFinanseRozrachunkiWgDokumentow " & _
                                "WHERE nzf_IdObiektu=" & KhId.ToString & " AND nzf_TypObiektu=1 AND Rozliczenie IN (0, 1) " & _
                                "AND nzf_Typ IN (39 ,40) AND ISNULL (naleznoscSplaty,0)<>0"

        If Not sql_Select_Value(Myconn.SqlConn, True, sKwotaPozostala, sSQLStr, "Pozostalo", Nothing, Nothing, 60, Nothing) Then
            If Not pSynchAutomat Then blad("Błąd sprawdzania dostępnego limit płatniczego dla firmy ID: " & KhId.ToString, Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd sprawdzania dostępnego limitu płatniczego dla firmy ID: " & KhId.ToString, True)
            Return "{Błąd sprawdzania}"
        Else
            sKwotaPozostala = Kredyt - sKwotaPozostala
            Return sKwotaPozostala.ToString("### ### ### ### ##0.00")
        End If
    End Function

    ''' <summary>
    ''' Reports whether a path lies on a network location. UNC paths are recognised by a root
    ''' starting with two backslashes; for example, \\srv\share\a.txt has root \\srv\share. Any
    ''' other root is checked through DriveInfo for a Network drive type. Any exception, such as
    ''' from a malformed path, yields False.
    ''' </summary>
    Friend Shared Function CheckNetworkDrive(ByVal pth As String) As Boolean
        Try
            Dim pathRoot As String = System.IO.Path.GetPathRoot(System.IO.Path.GetFullPath(pth))
            If pathRoot.Length >= 2 AndAlso Strings.Left(pathRoot, 2).Equals("\\") Then
                Return True
            Else
                Dim di As New DriveInfo(pathRoot)
                Return di.DriveType = DriveType.Network
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads an integer setting from the project's registry configuration, handing in -1999999999
    ''' as the fallback value so callers can tell it apart from real values.
    ''' </summary>
    Friend Shared Function GetRegData(ByVal RegName As String) As Integer
        Dim LRegSet As New RegistryConfiguration(Reg_Proj_XML, False)
        GetRegData = LRegSet.ReadRegConfigKey(RegName, -1999999999)
    End Function

    Friend Shared Function GetRegDataStr(ByVal RegName As String) As String
        Dim LRegSet As New RegistryConfiguration(Reg_Proj_XML, False)
        Return LRegSet.ReadRegConfigKey(RegName, "")
    End Function

    ''' <summary>
    ''' The result is set to True before the write, and nothing in this method changes it
    ''' afterwards. The string overload below works the same way.
    ''' </summary>
    Friend Shared Function SetRegData(ByVal RegName As String, ByVal Value As Integer) As Boolean
        SetRegData = True
        Dim LRegSet As New RegistryConfiguration(Reg_Proj_XML, False)
        LRegSet.WriteRegConfigKey(RegName, Value)
    End Function

    Friend Shared Function SetRegData(ByVal RegName As String, ByVal Value As String) As Boolean
        SetRegData = True
        Dim LRegSet As New RegistryConfiguration(Reg_Proj_XML, False)
        LRegSet.WriteRegConfigKey(RegName, Value)
    End Function

    ''' <summary>
    ''' Renders the HTML demand to an A4 portrait PDF in LTempDir, appends the saved path to ListaFs
    ''' and returns that list. The name comes from NazwaPliku, with spaces turned into underscores,
    ''' characters replaced by ReplaceCharFileName and ".pdf" added, then made unique in the folder.
    ''' On any failure the method returns Nothing rather than the list, so callers must check for
    ''' Nothing. The status bar text is saved first and restored afterwards.
    ''' </summary>
    Private Function WezDokGen(ByVal WezHTML As String, ByVal LTempDir As String, ByVal NazwaPliku As String, ByVal ListaFs As List(Of String)) As List(Of String)
        If ListaFs Is Nothing Then ListaFs = New List(Of String)
        If Not pSynchAutomat Then System.Windows.Forms.Application.DoEvents()
        Dim sStatus As String = lb_Status.Text
        ' The name is cleaned before UnikalnaNazwaPliku runs, so the uniqueness check applies to
        ' the final file name.
        Dim LNazwaPliku As String = ReplaceCharFileName(NazwaPliku.Replace(" ", "_")) & ".pdf"
        LNazwaPliku = UnikalnaNazwaPliku(Path.Combine(LTempDir, LNazwaPliku))

        If Not String.IsNullOrEmpty(LNazwaPliku) Then
            Try
                If Not pSynchAutomat Then
                    lb_Status.Text = sStatus & " -> Generowanie PDF " & "Wezwanie do zapłaty"
                    SS1.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                End If

                Dim LSelPDF As SelectPdf.PdfDocument
                Dim LConv As New SelectPdf.HtmlToPdf()

                LConv.Options.PdfPageSize = SelectPdf.PdfPageSize.A4
                LConv.Options.PdfPageOrientation = SelectPdf.PdfPageOrientation.Portrait

                LConv.Options.MarginLeft = 30
                LConv.Options.MarginRight = 30
                LConv.Options.MarginTop = 40
                LConv.Options.MarginBottom = 40

                LConv.Options.MaxPageLoadTime = 120 '' 120 sekund max

                LConv.Options.SecurityOptions.CanEditContent = False
                LConv.Options.SecurityOptions.CanEditAnnotations = False
                LConv.Options.SecurityOptions.CanAssembleDocument = False

                LConv.Options.PdfDocumentInformation.Author = "Wysyłka Faktur Należności Wezwań dla Subiekta GT. Softdom 2026, http://www.softdom.example"
                LConv.Options.PdfDocumentInformation.Subject = "Wezwanie do zapłaty"
                LConv.Options.PdfDocumentInformation.Title = "Wezwanie do zapłaty"

                ' ConvertHtmlString waits for the page up to the MaxPageLoadTime set above.
                LSelPDF = LConv.ConvertHtmlString(WezHTML)

                ' A conversion with zero pages is treated as an error, so no empty PDF is ever
                ' saved. The thrown exception is caught by the outer handler, which logs it and
                ' returns Nothing.
                If LConv.ConversionResult.PdfPageCount > 0 Then
                    Try
                        LSelPDF.Save(LNazwaPliku)
                        ListaFs.Add(LNazwaPliku)
                    Catch
                        ' The document is closed before the save error is rethrown, so the outer
                        ' handler reports the failure without leaving the document open.
                        LSelPDF.Close()
                        Throw
                    End Try
                Else
                    Try
                        If LSelPDF IsNot Nothing Then LSelPDF.Close()
                    Catch ex As Exception
                    End Try
                    Throw New Exception("Wygenerowano pusty plik PDF. Nie został zapisany")
                End If

                LSelPDF.Close()

            Catch ex As Exception
                If Not pSynchAutomat Then blad("Błąd generowania pliku PDF wezwania do zapłaty", ex, Nothing, Nothing)
                LogFL.ZapiszLog("Błąd generowania pliku PDF wezwania do zapłaty" & Environment.NewLine & "      Opis błędu:  " & ex.Message, True)
                ListaFs = Nothing
            End Try
            If Not pSynchAutomat Then
                lb_Status.Text = sStatus
                SS1.Refresh()
                System.Windows.Forms.Application.DoEvents()
            End If
        Else
            If Not pSynchAutomat Then blad("Błąd ustalenia unikalnej nazwy pliku", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Błąd ustalenia unikalnej nazwy pliku", True)
            ListaFs = Nothing
        End If
        Return ListaFs
    End Function

    ''' <summary>
    ''' Chooses the print template and the email HTML template for a document. A fixed mapping from
    ''' document type and subtype gives a default print template id and a template group (Idtw). The
    ''' first matching row from the template rules is then used. Anything still unset falls back to
    ''' the default print id or to the default send template for RodzajWysylki. For example, DokTyp
    ''' 2 with DokPodTyp 3 uses konfFS.VInt3 and group 117.
    ''' </summary>
    Private Function WzorzecIdWydrHtmlWysylki(ByVal DokTyp As Integer, ByVal DokPodTyp As Integer, ByVal PlatnikId As Integer, ByVal Waluta As String,
                                                 ByVal KategoriaId As Integer, ByVal MagazynId As Integer, ByVal DokumentDefiniowalny As Integer,
                                                 ByVal RodzajWysylki As IdWiadomosciEnum, ByVal CoPotrzeba As PotrzebnyRezultatEnum,
                                                 ByVal EmailAdr As String, ByVal DokId As Integer) As cWzorzecWybrany
        Dim cResult As New cWzorzecWybrany
        Dim Idtw As Integer = -1
        Dim IdDomyslny As Integer = -1
        Dim cResultDomyl As cWzorzecWybrany
        Dim Sql_Str As String
        Dim DTR As New DataTable

        ' These assignments are not chained with Else, but their conditions never overlap, so at
        ' most one of them applies. An unmapped type keeps Idtw at -1 and IdDomyslny at -1.
        If DokTyp = 2 AndAlso (DokPodTyp = 0 Or DokPodTyp = 1 Or DokPodTyp = 2) Then IdDomyslny = konfFS.VInt1 : Idtw = 101
        If DokTyp = 6 Then IdDomyslny = konfFS.VInt2 : Idtw = 107
        If DokTyp = 2 AndAlso DokPodTyp = 3 Then IdDomyslny = konfFS.VInt3 : Idtw = 117
        If DokTyp = 2 AndAlso (DokPodTyp = 4 Or DokPodTyp = 5) Then IdDomyslny = konfFS.VInt4 : Idtw = 118
        If DokTyp = 21 AndAlso DokPodTyp = 2 Then IdDomyslny = konfFS.VInt10 : Idtw = 104
        If DokTyp = 11 AndAlso (DokPodTyp = 0 Or DokPodTyp = 1) Then IdDomyslny = konfMailing.VInt3 : Idtw = 121
        If DokTyp = 11 AndAlso DokPodTyp = 2 Then IdDomyslny = konfMailing.VInt4 : Idtw = 122
        If DokTyp = 44 Then IdDomyslny = konfMailing.VInt5 : Idtw = 143

        cResultDomyl = DomyslnyWzorzecWysylki(RodzajWysylki)
        ' When only the HTML template is wanted for the two listed message kinds, the group
        ' becomes the negated enum value, which overrides the group from the type mapping.
        If CoPotrzeba = PotrzebnyRezultatEnum.IdWzorcaHtmlWysylki AndAlso (RodzajWysylki = IdWiadomosciEnum.InfoNal OrElse RodzajWysylki = IdWiadomosciEnum.WezwanieEmail) Then Idtw = -1 * CInt(RodzajWysylki)


        Sql_Str = "SELECT W.wze_IdWz, ISNULL (W.wze_htmId,-1) as wze_htmId, E.htm_Nazwa " & _
                  "FROM dbo.ralsaza_EmailFSWzr W " & _
                  "LEFT JOIN dbo.adr__Ewid A ON (A.adr_TypAdresu=1 AND A.adr_IdObiektu=" & PlatnikId.ToString & ") " & NewLine(1) & _
                  "LEFT JOIN dbo.ralsaza_EmailHTMLNal E ON E.htm_Id=W.wze_htmId " & NewLine(1)

        If DokTyp = 44 Then
            ' Type 44 has no document row, so a one-row derived table with empty subtitle and
            ' notes stands in for it. The subtitle and notes conditions below then match only when
            ' the rule's text is empty.
            Sql_Str += "LEFT JOIN (SELECT '' as dok_Podtytul, '' as dok_Uwagi) as D ON 1=1" & NewLine(1)
        Else
            Sql_Str += "LEFT JOIN dbo.dok__dokument D ON D.dok_id=" & DokId.ToString & NewLine(1)
        End If

        ' The country filter works as follows. A rule's KrajId of -1 or null matches any country.
        ' A value of 0 matches only foreign addresses, where a missing country counts as 1. A
        ' positive value must equal the payer's country.
        Sql_Str += "WHERE W.wze_TypW=" & Idtw.ToString & " AND (ISNULL (W.wze_KrajId,-1)=-1 OR (ISNULL (W.wze_KrajId,-1)=0 AND ISNULL (adr_IdPanstwo,1)<>1) OR (ISNULL (W.wze_KrajId,-1)>0 AND ISNULL (adr_IdPanstwo,1)=ISNULL (W.wze_KrajId,-1))) " & NewLine(1)
        If Not (DokTyp = 44) Then Sql_Str += "AND (ISNULL (W.wze_MagId,-1)=-1 OR ISNULL (W.wze_MagId,-1)=" & MagazynId.ToString & ") " & NewLine(1)
        ' Each remaining filter is skipped when the rule's field is empty or -1. wze_iPar1 chooses
        ' the text test: 1 and 3 check that the subtitle or notes contain sPar1, 2 and 4 check
        ' that they start with it, and 5 checks that the email address contains it, all
        ' case-insensitive.
        Sql_Str += "AND (ISNULL (W.wze_KatId,-1)=-1 OR ISNULL (W.wze_KatId,-1)=" & KategoriaId.ToString & ") " & NewLine(1) &
                   "AND (ISNULL (W.wze_KhCecha,-1)=-1 OR (" & PlatnikId.ToString & " IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh C WHERE C.ck_IdCecha=ISNULL (W.wze_KhCecha,-1))) ) " & NewLine(1) &
                   "AND (ISNULL (W.wze_Waluta,'')='' OR " & str2sqlQuot(Waluta, False) & "=ISNULL (W.wze_Waluta,'')) " & NewLine(1) &
                   "AND ( (ISNULL (W.wze_iPar1,0)=0) OR (W.wze_iPar1=1 AND UPPER (D.dok_Podtytul) LIKE '%'+UPPER (ISNULL (W.wze_sPar1,''))+'%') OR (W.wze_iPar1=2 AND UPPER (D.dok_Podtytul) LIKE UPPER (ISNULL (W.wze_sPar1,''))+'%') OR " & NewLine(1) &
                   "      (W.wze_iPar1=3 AND UPPER (D.dok_Uwagi) LIKE '%'+UPPER (ISNULL (W.wze_sPar1,''))+'%') OR (W.wze_iPar1=4 AND UPPER (D.dok_Uwagi) LIKE UPPER (ISNULL (W.wze_sPar1,''))+'%') OR " & NewLine(1) &
                   "      (W.wze_iPar1=5 AND UPPER (" & str2sqlQuot(EmailAdr, False) & ") LIKE '%'+UPPER (ISNULL (W.wze_sPar1,''))+'%') ) " & NewLine(1) &
                   "ORDER BY W.wze_TypW, W.wze_Kolejnosc"
        If sql_Select(Myconn.SqlConn, True, DTR, Sql_Str, Nothing, Nothing, 1500, Nothing) Then
            If DTR.Rows.Count > 0 Then
                ' Only the first row counts, and rows come ordered by wze_Kolejnosc, so the rule
                ' with the lowest order wins. Non-positive ids are ignored, so the fallback below
                ' still applies.
                If Not IsDBNull(DTR.Rows(0)("wze_IdWz")) AndAlso DTR.Rows(0)("wze_IdWz") > 0 Then cResult.IdWzorcaWydruku = DTR.Rows(0)("wze_IdWz")
                If Not IsDBNull(DTR.Rows(0)("wze_htmId")) AndAlso DTR.Rows(0)("wze_htmId") > 0 Then
                    cResult.IdWzorcaWysylki = DTR.Rows(0)("wze_htmId")
                    cResult.NazwaWzorcaWysylki = If(IsDBNull(DTR.Rows(0)("htm_Nazwa")), "", DTR.Rows(0)("htm_Nazwa"))
                End If
            End If
        End If


        If cResult.IdWzorcaWydruku < 0 Then cResult.IdWzorcaWydruku = IdDomyslny
        If cResult.IdWzorcaWysylki < 0 Then
            cResult.IdWzorcaWysylki = cResultDomyl.IdWzorcaWysylki
            cResult.NazwaWzorcaWysylki = cResultDomyl.NazwaWzorcaWysylki
        End If

        WzorzecIdWydrHtmlWysylki = cResult

    End Function

    ''' <summary>
    ''' Returns the file length in bytes, or -1 when the file does not exist or cannot be read.
    ''' </summary>
    Private Function FileSize(ByVal Pth As String) As Long
        FileSize = -1
        Try
            If File.Exists(Pth) Then
                Dim LFInfo As New FileInfo(Pth)
                FileSize = LFInfo.Length
            End If
        Catch ex As Exception
            FileSize = -1
        End Try

    End Function

    ''' <summary>
    ''' Maps a stored colour index from 0 to 8 to a watermark colour. Any other value falls back to
    ''' gray.
    ''' </summary>
    Private Function PDFWaterMarkColor(ByVal IdColor As Integer) As BaseColor
        PDFWaterMarkColor = BaseColor.GRAY
        Select Case IdColor
            Case 0
                PDFWaterMarkColor = BaseColor.GRAY
            Case 1
                PDFWaterMarkColor = BaseColor.LightGray
            Case 2
                PDFWaterMarkColor = BaseColor.DarkGray
            Case 3
                PDFWaterMarkColor = BaseColor.BLACK
            Case 4
                PDFWaterMarkColor = BaseColor.YELLOW
            Case 5
                PDFWaterMarkColor = BaseColor.ORANGE
            Case 6
                PDFWaterMarkColor = BaseColor.RED
            Case 7
                PDFWaterMarkColor = BaseColor.GREEN
            Case 8
                PDFWaterMarkColor = BaseColor.BLUE
        End Select
    End Function

    ''' <summary>
    ''' Splits a multi-line name into two output lines. Carriage returns are dropped and the text is
    ''' split on line feeds. The first two lines are joined into sNazwa1, and the third becomes
    ''' sNazwa2 with a leading space; any further lines are discarded. For example, "A", "B", "C" on
    ''' separate lines give "A B" and " C".
    ''' </summary>
    Private Sub PodzielNazweTORVADOR(ByRef sNazwa1 As String, ByRef sNazwa2 As String, sPelnaNazwa As String)
        Dim mliniarz() As String
        Dim s1, s2 As String
        mliniarz = sPelnaNazwa.Replace(Chr(13), "").Split(Chr(10))
        sNazwa1 = mliniarz(0) & If(mliniarz.Length > 1, " " & mliniarz(1), "")
        sNazwa2 = If(mliniarz.Length > 2, " " & mliniarz(2), "")
        ' When the first part is longer than 110 characters, it is split at a word boundary. The
        ' overflow goes in front of the existing sNazwa2, so the third line follows the overflow.
        If sNazwa1.Length > 110 Then
            s1 = "" : s2 = ""
            PodzielStringSlowazTrim(sNazwa1, s1, s2, 110)
            sNazwa1 = s1 : sNazwa2 = s2 & sNazwa2
        End If
    End Sub

End Class
