' Loads receivables or invoices for automatic email or KSeF sending into the form's DTDok table,
' and gives each email row an HTML message template. Each Dodaj…Automatem method gets a query from
' a builder, runs it into DTDok, and on success for email kinds calls
' UstalWzorzecEmailWysylkiHTML. That method fills the eml_WzorzecId and eml_WzorzecNazwa columns,
' which the query creates empty. While pSynchAutomat is set, the run is unattended: errors skip
' the blad call and the grid refresh, but they are still logged.
Imports OutlookMailMsg = System.Net.Mail.MailMessage
Imports OutlookMailAttach = System.Net.Mail.Attachment
Imports System.Net.Mime
Imports System.Threading.Tasks
Imports MimeKit
Imports MailKit
Imports MailKit.Search
Imports MailKit.Net.Imap
Imports MailKit.Net.Smtp
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports [Select].HtmlToPdf
Imports System.Security.Cryptography
Imports DnsClient
Imports TaskScheduler
Imports Wspolne_RALSAZA.Wspolne_RALSAZA
Imports System.Text.RegularExpressions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Dodawanie automatem dokumentów rozrachunków"
#Region "Wezwania"
    'Dodawanie wezwań na daną datę wezwania wg ustawień konfiguracji
    Private Function DodajWezwaniaAutomatem(DataWezGen As Date, WzorzecId As Integer) As Boolean
        Dim Zapytanie As String
        Dim OK As Boolean

        ' A negative WzorzecId is resolved inside the builder to the default summons template.
        ' DTDok is the target table here and is also the table the template step walks.
        Zapytanie = DodajWezwaniaAutomatSQL(DataWezGen, WzorzecId).ZapytanieSQL
        OK = sql_Select(Myconn.SqlConn, True, DTDok, Zapytanie, , , 1500)

        ' The template step runs only after a successful load, because it writes into the
        ' placeholder template columns of the rows just read.
        If OK = True Then UstalWzorzecEmailWysylkiHTML(IdWiadomosciEnum.WezwanieEmail)

        If OK = False Then
            ' When unattended, only the log entry (flagged as an error) records the failure.
            ' Interactive runs also get the blad message.
            If pSynchAutomat = False Then blad("Błąd odczytu należności do wezwań do wysyłki na dzień: " + dt2str(DataWezGen))
            LogFL.ZapiszLog("Błąd odczytu należności do dodania do wezwań na dzień: " + dt2str(DataWezGen), True)
        End If
        ' The grid is refreshed after both success and failure, but only in interactive mode.
        If pSynchAutomat = False Then UstawDGV(False, False)
        Return OK
    End Function

#End Region

    'Dodawanie wszystkich nowych faktur i korekt do wysyłki Email'
    Private Function DodajFakturyAutomatem(DataFSgen As Date) As Boolean
        Dim Zapytanie As String
        Dim OK As Boolean

        ' The False flag selects the email-invoice variant of the shared query builder. The KSeF
        ' method below passes True.
        Zapytanie = DodajFakturyAutomatSQL(DataFSgen, False).ZapytanieSQL
        OK = sql_Select(Myconn.SqlConn, True, DTDok, Zapytanie, , , 1500)

        If OK = True Then UstalWzorzecEmailWysylkiHTML(IdWiadomosciEnum.InfoFS)

        If OK = False Then
            If pSynchAutomat = False Then blad("Błąd odczytu dokumentów do dodania faktur/korekt do wysyłki na dzień: " + dt2str(DataFSgen))
            LogFL.ZapiszLog("Błąd odczytu dokumentów do dodania faktur/korekt do wysyłki na dzień: " + dt2str(DataFSgen), True)
        End If
        If pSynchAutomat = False Then UstawDGV(False, False)
        Return OK
    End Function

    'Dodawanie wszystkich nowych faktur i korekt do wysyłki KSEF'
    Private Function DodajKSeFAutomatem(DataFSgen As Date) As Boolean
        Dim Zapytanie As String
        Dim OK As Boolean

        'Odczyt dokumentów które nie miały nadanego klucza KSEF na dzień dodania
        Zapytanie = DodajFakturyAutomatSQL(DataFSgen, True).ZapytanieSQL
        ' Unlike the email variants, KSeF rows get no email template, so the template columns keep
        ' their query defaults.
        OK = sql_Select(Myconn.SqlConn, True, DTDok, Zapytanie, , , 1500)

        If OK = False Then
            If pSynchAutomat = False Then blad("Błąd odczytu dokumentów do dodania faktur/korekt do wysyłki KSEF na dzień: " + dt2str(DataFSgen))
            LogFL.ZapiszLog("Błąd odczytu dokumentów do dodania faktur/korekt do wysyłki KSEF na dzień: " + dt2str(DataFSgen), True)
        End If
        If pSynchAutomat = False Then UstawDGV(False, False)
        Return OK
    End Function

#End Region

    'Ustalanie jaki ma być wzorzec dla każdego wiersza wysyłki Email w tabeli stanowiącej źródło danych
    Private Sub UstalWzorzecEmailWysylkiHTML(RodzajWysylki As IdWiadomosciEnum)
        Dim Cnt As Integer
        Dim TypDok As Integer
        Dim PTyp As Integer

        Dim MagID As Integer
        Dim KatDokID As Integer
        Dim DefID As Integer
        Dim KrajId As Integer
        Dim Waluta As String
        Dim EmailBaza As String
        Dim Rezultat As cWzorzecWybrany
        Dim _paraOpts = New ParallelOptions() With {.MaxDegreeOfParallelism = Environment.ProcessorCount}
        ' The status text, the refresh and DoEvents let the window repaint before the row loop,
        ' which can be long.
        lb_Status.Text = "Ustalnie wzorca Email wysyłki dla dokumentu"
        SS1.Refresh()
        Application.DoEvents()
        ' Null columns fall back to defaults: -1 for most ids, 0 for PlatnikId and dok_Def, PLN
        ' for currency and an empty email. The template lookup therefore never receives DBNull.
        For Each row As DataRow In DTDok.Rows
            KrajId = If(IsDBNull(row("PlatnikId")), 0, CInt(row("PlatnikId")))
            Cnt = If(IsDBNull(row("nzf_IdDokumentAuto")), -1, CInt(row("nzf_IdDokumentAuto")))
            MagID = If(IsDBNull(row("MagId")), -1, CInt(row("MagId")))
            KatDokID = If(IsDBNull(row("KatId")), -1, CInt(row("KatId")))
            TypDok = If(IsDBNull(row("dok_Typ")), -1, CInt(row("dok_Typ")))
            PTyp = If(IsDBNull(row("dok_PTyp")), -1, CInt(row("dok_PTyp")))
            DefID = If(IsDBNull(row("dok_Def")), 0, CInt(row("dok_Def")))
            Waluta = If(IsDBNull(row("Waluta")), "PLN", CStr(row("Waluta")))
            EmailBaza = If(IsDBNull(row("Email")), "", CStr(row("Email")))
            ' The lookup asks for the HTML sending-template id. Its id and name are written back
            ' into the same row, so each document can end up with a different template.
            Rezultat = WzorzecIdWydrHtmlWysylki(TypDok, PTyp, KrajId, Waluta, KatDokID, MagID, DefID, RodzajWysylki, PotrzebnyRezultatEnum.IdWzorcaHtmlWysylki, EmailBaza, Cnt)
            row("eml_WzorzecId") = Rezultat.IdWzorcaWysylki
            row("eml_WzorzecNazwa") = Rezultat.NazwaWzorcaWysylki

        Next
    End Sub

#Region "Dodawanie Automatyczne"

    'Tworzenie zapytania w celu dodania automatycznego wezwania'
    Friend Shared Function DodajWezwaniaAutomatSQL(DataWezGen As Date, WzorzecId As Integer) As cZapytanieSQL
        Dim Zapytanie As New cZapytanieSQL
        Dim PoleRozni As PolaWlasne
        Dim OdDaty As DateTime
        Dim DoDaty As DateTime
        Dim Wzorzec As Integer

        'powstaje pobrać wzorzec wezwania  i weźnięc z niego ilość dni
        Wzorzec = PodajTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, pSynchAutomat).IdWzorca
        If WzorzecId < 0 Then WzorzecId = Wzorzec
        ' The day offset comes from the chosen template, not always the default. Two templates can
        ' therefore produce different due-date windows.
        Dim IloscDni As Integer = PodajTrescWiadomosci(IdWiadomosciEnum.WezwanieEmail, pSynchAutomat, WzorzecId).IloscDniWez
        'aby nie dodać dokumentu przenaloznego do wezwania na kilka dni przed uzyskaniem widoczności
        DoDaty = DataWezGen.AddDays(-IloscDni)
        ' The lower bound is the configured start date shifted by the same offset. It is only used
        ' when konfNal.VBool3 asks for a range instead of one exact day.
        OdDaty = PodajDateWezStart.AddDays(-IloscDni)

        Zapytanie.sSelect = "SELECT V.nzf_Id as dok_Id, K.kh_id as PlatnikId, V.nzf_Data as Data, ISNULL (V.dok_MagId,0) as MagId, ISNULL (D.dok_Typ,0) as dok_Typ, " &
            "CAST (0 as int) as Nr, V.nzf_NumerPelny as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, A.adr_NIP as NIP, " & NewLine(1) &
            "V.nalPierwotnaWaluta as WartN, V.NalWaluta as WartB, V.nzf_idWaluty as Waluta, V.nzf_TerminPlatnosci as Termin, " &
            "dbo.fnDniSpoznienia(V.nzf_terminPlatnosci, " & dt2str(DataWezGen, Daty2StrEnum.Dt2StrSQLCast) & ") as DniSp, " &
            "Naleznosc as PozostaloPLN, nalPierwotna as NalPierwPLN, "

        ' Builds the Email column. A configured custom field wins when non-empty; otherwise
        ' kh_Email is used if konfNal.VBool2 allows it, else an empty string.
        If konfNal.VBool2 Or konfNal.VInt2 > -1000 Then
            'Adres Email alternatywny określony na podstawie pola Zgody MP
            If konfNal.VInt2 > -1000 Then
                PoleRozni = PodajNazwePola(konfNal.VInt2)
                ' Values of -1000 or less mean no field. This applies both to the configured id
                ' and to a lookup that found nothing.
                If PoleRozni.IDPola > -1000 Then
                    Zapytanie.sSelect &= "CASE WHEN LEN (ISNULL (" & PoleRozni.PoleSQL & ",''))>0 THEN ISNULL (" & PoleRozni.PoleSQL & ",'') ELSE " & If(konfNal.VBool2, "ISNULL (K.kh_Email,'')", "''") & " END"
                Else
                    Zapytanie.sSelect &= If(konfNal.VBool2, "ISNULL (K.kh_Email,'')", "''")
                End If
            Else
                Zapytanie.sSelect &= "ISNULL (K.kh_Email,'')"
            End If
        Else
            Zapytanie.sSelect &= "''"
        End If


        ' Columns such as eml_WzorzecId (-1), eml_WzorzecNazwa, the eml_ flags and the null image
        ' columns are placeholders. They give DTDok the shape later steps write into.
        Zapytanie.sSelect &= " as Email, ISNULL (O.Ilosc,0) as Ilosc, DataOstWys, V.nzf_IdDokumentAuto, CAST ('' as nvarchar) As eml_Opis, " &
            "ISNULL (kh_MaxWartKred, 0) as MaxKredyt, CAST (0 As bit) As eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " & NewLine(1) &
            "CAST (0 as bit) As eml_PlikiJest, CAST ('' as nvarchar) As eml_Pliki, CAST (-1 as int) as eml_WzorzecId, " &
            "CAST ('' as nvarchar) as eml_WzorzecNazwa, ISNULL (D.dok_PodTyp,0) as dok_PTyp, D.dok_KatId as KatId, D.dok_DefiniowalnyId as dok_Def, " &
            "ISNULL (V.nzf_Typ,0) as nzf_Typ, " & NewLine(1) &
            "KS.ksefnr_NumerKSeF as KSeF_Nr, KS.ksefnr_DataNadania as KSeF_Dt, CAST (ISNULL (D.dok_StatusKSeF,0) as int) as KseFStatus, " &
            "ISNULL (D.dok_FormaDokumentowania,0) as KSeFFormat, D.dok_TerminWysylkiDoKSeF as KSeFTermin, " &
            "CAST (null as image) as flw, CAST (null as image) as ksST, CAST (null as image) as ksFD"

        ' This flag picks how the counterparty and address are joined. One shape prefers the
        ' document recipient with adr_TypAdresu=1; the other uses the settlement's own object and
        ' address ids.
        If konfFS.VBool9 Then
            'wersja 534
            Zapytanie.sFrom &= "FROM dbo.vwFinanseRozrachunkiWgDokumentow As V With (NOLOCK) " &
                "LEFT JOIN dbo.dok__Dokument D With (NOLOCK) On (D.dok_id=V.nzf_IdDokumentAuto And V.nzf_TypObiektu=1) " &
                "LEFT JOIN dbo.kh__Kontrahent K With (NOLOCK) On K.kh_id=ISNULL (D.dok_OdbiorcaId,V.nzf_IdObiektu) " &
                "LEFT JOIN dbo.adr__Ewid As A With (NOLOCK) On (K.kh_Id=A.adr_IdObiektu And A.adr_TypAdresu=1) " & NewLine(1)
        Else
            'wersja od 535
            Zapytanie.sFrom &= "FROM dbo.vwFinanseRozrachunkiWgDokumentow As V With (NOLOCK) " &
                "LEFT JOIN dbo.dok__Dokument D With (NOLOCK) On (D.dok_id=V.nzf_IdDokumentAuto And V.nzf_TypObiektu=1) " &
                "LEFT JOIN dbo.kh__Kontrahent K With (NOLOCK) On K.kh_id=V.nzf_IdObiektu " &
                "LEFT JOIN dbo.adr__Ewid As A With (NOLOCK) On V.nzf_IdAdresu=A.adr_Id " & NewLine(1)
        End If
        Zapytanie.sFrom &= "LEFT JOIN dbo.pw_Dane P WITH (NOLOCK) ON (P.pwd_IdObiektu=K.kh_id And P.pwd_TypObiektu=-12) " & NewLine(1) &
            "LEFT JOIN [dbo].[ksef_NumerKSeF] KS WITH (NOLOCK) On KS.ksefnr_Id=D.dok_NumerKSeFId " & NewLine(1)

        ' G counts log entries with eml_Rodzaj=3 and eml_Status=0 per document. It exists only in
        ' per-document mode, where it feeds the limit added near the end.
        If konfNal.VInt4 = 1 Then Zapytanie.sFrom &= "LEFT JOIN (Select eml_DokId, Count (*) As Ilosc FROM dbo.ralsaza_LogWysylkiEmailNal " &
            "WHERE eml_Rodzaj=3 And eml_Status=0 GROUP by eml_DokId) G On G.eml_DokId=V.nzf_Id " & NewLine(1)

        ' O counts successful sends (status 1) made with the chosen template, with a null
        ' eml_htmId counted as the default template. The WHERE clause keeps only documents with no
        ' such send.
        Zapytanie.sFrom &= "LEFT JOIN (Select eml_DokId, Count (*) As Ilosc, MAX (eml_DateTime) As DataOstWys FROM dbo.ralsaza_LogWysylkiEmailNal " &
            "WHERE eml_Rodzaj=3 And eml_Status=1 And ISNULL (eml_htmId," & Wzorzec.ToString & ")=" & WzorzecId.ToString &
            " GROUP by eml_DokId) O ON O.eml_DokId=V.nzf_Id"

        ' The base filter keeps settlement type 39 documents with Rozliczenie 0 or 1. Optionally
        ' only status 1 is kept, and documents already summoned with this template are dropped.
        Zapytanie.sWhere &= "WHERE V.nzf_TypObiektu=1 And V.Rozliczenie In (0, 1) And V.nzf_Typ = 39" & If(konfNal.VBool5, " And V.nzf_Status=1", "") & " And O.Ilosc Is NULL " & NewLine(1)

        ' Per-document mode: a receivable qualifies only if its own due date falls in the window,
        ' or exactly on DoDaty.
        If konfNal.VInt4 = 1 Then
            Zapytanie.sWhere &= "  AND V.nzf_TerminPlatnosci" & If(konfNal.VBool3, " BETWEEN " & dt2str(OdDaty, Daty2StrEnum.Dt2StrSQLCast) & " And " & dt2str(DoDaty, Daty2StrEnum.Dt2StrSQLCast), "=" & dt2str(DoDaty, Daty2StrEnum.Dt2StrSQLCast))
        Else
            ' Per-counterparty mode: a counterparty qualifies if at least one of its receivables
            ' meets the same filters inside the window. The two branches match counterparties the
            ' same way the FROM variants above do.
            If konfFS.VBool9 Then
                Zapytanie.sWhere &= "  AND K.kh_id In (Select ISNULL (D2.dok_OdbiorcaId,V2.nzf_IdObiektu) FROM dbo.vwFinanseRozrachunkiWgDokumentow As V2 With (NOLOCK) " &
            "LEFT JOIN dbo.dok__Dokument D2 On (D2.dok_id=V2.nzf_IdDokumentAuto And V2.nzf_TypObiektu=1) " &
            "LEFT JOIN (Select eml_DokId, Count (*) As Ilosc FROM dbo.ralsaza_LogWysylkiEmailNal " &
          "WHERE eml_Rodzaj=3 And eml_Status=0 GROUP by eml_DokId) G2 On G2.eml_DokId=V2.nzf_Id " & Environment.NewLine

            Else
                Zapytanie.sWhere &= "  AND V.nzf_IdObiektu In (Select nzf_IdObiektu FROM dbo.vwFinanseRozrachunkiWgDokumentow As V2 With (NOLOCK) " &
            " LEFT JOIN (Select eml_DokId, Count (*) As Ilosc FROM dbo.ralsaza_LogWysylkiEmailNal " &
          "WHERE eml_Rodzaj=3 And eml_Status=0 GROUP by eml_DokId) G2 On G2.eml_DokId=V2.nzf_Id " & Environment.NewLine

            End If
            ' O2 counts successful sends regardless of template, so the subquery's test is
            ' stricter than the O test.
            Zapytanie.sWhere &= "              LEFT JOIN (Select eml_DokId, Count (*) As Ilosc FROM dbo.ralsaza_LogWysylkiEmailNal " &
                    "WHERE eml_Rodzaj=3 And eml_Status=1 GROUP by eml_DokId) O2 On O2.eml_DokId=V2.nzf_Id " & NewLine(1)
            Zapytanie.sWhere &= "              WHERE V2.nzf_TypObiektu=1 And V2.Rozliczenie In (0, 1) And V2.nzf_Typ = 39" & If(konfNal.VBool5, " And V2.nzf_Status=1", "") & " AND O2.Ilosc IS NULL " & NewLine(1)
            Zapytanie.sWhere &= "              " & WybraneMagazyny("V2.dok_MagId", IdWiadomosciEnum.WezwanieEmail, False) & " " & NewLine(1)
            ' The first closing parenthesis ends the date condition, and the second ends the IN
            ' subquery opened above.
            Zapytanie.sWhere &= "              AND (V2.nzf_TerminPlatnosci" & If(konfNal.VBool3, " BETWEEN " & dt2str(OdDaty, Daty2StrEnum.Dt2StrSQLCast) & "              AND " & dt2str(DoDaty, Daty2StrEnum.Dt2StrSQLCast), "=" & dt2str(DoDaty, Daty2StrEnum.Dt2StrSQLCast)) & " )) " & NewLine(1)
            ' Once the counterparty qualifies, all of its open receivables due on or before
            ' D−IloscDni are included, even ones outside the window.
            Zapytanie.sWhere &= "  AND v.nzf_TerminPlatnosci<=" & dt2str(DataWezGen.AddDays(-IloscDni), Daty2StrEnum.Dt2StrSQLCast) & " " & NewLine(1)
        End If
        If konfNal.VInt10 > 0 Then
            ' Restricts rows to documents that carry the configured flag id.
            Zapytanie.sWhere &= " AND V.nzf_Id In (Select flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdFlagi=" & konfNal.VInt10.ToString & ") " & NewLine(1)
        End If
        If konf.VBool1 Then
            ' Requires the counterparty's email consent flag.
            Zapytanie.sWhere &= "  AND K.kh_ZgodaEMail=1 " & NewLine(1)
        End If
        If konfNal.VMoney5 > 0 Then
            ' The amount is converted with nzf_Kurs, so the threshold is compared in PLN. The
            ' comma is replaced because ToString follows the current culture: 150 becomes "150.00"
            ' even where "150,00" would appear.
            Zapytanie.sWhere &= " AND (V.nzf_Kurs*V.NalWaluta)>=" & konfNal.VMoney5.ToString("0.00").Replace(",", ".") & NewLine(1)
        End If
        Zapytanie.sWhere &= WybraneMagazyny("V.dok_MagId", IdWiadomosciEnum.WezwanieEmail, False) & " " & NewLine(1)
        ' An optional custom field excludes counterparties. With VInt3=0 the field must be empty.
        ' A type-7 field must be 0 or null. Any other field must not be 'NIE' or '1', compared
        ' after UPPER.
        If konf.VInt2 > -1000 Then
            PoleRozni = PodajNazwePola(konf.VInt2)
            If PoleRozni.IDPola > -1000 Then
                If konf.VInt3 = 0 Then
                    Zapytanie.sWhere &= "  And LEN (ISNULL (CAST (" & PoleRozni.PoleSQL & " As varchar),''))=0"
                Else
                    If PoleRozni.TypPola = 7 Then
                        Zapytanie.sWhere &= "   AND ISNULL (" & PoleRozni.PoleSQL & ",0)=0" 'wartość logiczna
                    Else
                        Zapytanie.sWhere &= "   AND UPPER (ISNULL (CAST (" & PoleRozni.PoleSQL & " as varchar),'')) NOT IN ('NIE','1')"
                    End If
                End If
            End If
        End If
        If konfNal.VInt1 > 0 Then
            ' Filters on a counterparty feature: konfNal.VInt9=1 keeps counterparties that have
            ' it, any other value keeps those that lack it.
            Zapytanie.sWhere &= " AND K.kh_id " & If(konfNal.VInt9 = 1, "", "NOT ") & "IN (SELECT ck_IdKhnt FROM dbo.kh_CechaKh WHERE ck_idCecha=" & konfNal.VInt1.ToString & ")" & Environment.NewLine
        End If
        If konfNal.VInt4 = 1 Then
            ' Limits documents by their count of status-0 log entries, using konf.VInt4 as the
            ' upper bound.
            Zapytanie.sWhere &= " AND ISNULL (G.Ilosc,0)<" & konf.VInt4.ToString & Environment.NewLine
        End If

        ' Mirrors the Email column logic, so that a row must have at least one usable address
        ' source.
        If konfNal.VBool2 Or konfNal.VInt2 > -1000 Then
            Zapytanie.sWhere &= " AND ("
            If konfNal.VBool2 Then
                Zapytanie.sWhere &= "LEN (ISNULL (kh_EMail,''))>0"
            End If

            If konfNal.VInt2 > -1000 Then
                PoleRozni = PodajNazwePola(konfNal.VInt2)
                If PoleRozni.IDPola > -1000 Then
                    Zapytanie.sWhere &= If(konfNal.VBool2, " OR ", "") & "LEN (ISNULL (" & PoleRozni.PoleSQL & ",''))>0"
                ElseIf Not konfNal.VBool2 Then
                    ' The custom field is configured but cannot be resolved, and kh_Email is not
                    ' allowed. The condition becomes AND (1=0), so the query returns no rows.
                    Zapytanie.sWhere &= "1=0"
                End If
            End If
            Zapytanie.sWhere &= ")" & Environment.NewLine
        End If
        ' Sorting by counterparty name and symbol, then due date, keeps each counterparty's
        ' summonses together.
        Zapytanie.sOrder = "ORDER BY A.adr_Nazwa, A.adr_Symbol, V.nzf_TerminPlatnosci"
        Return Zapytanie
    End Function
#End Region

End Class
