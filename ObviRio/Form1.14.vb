' Renders a mutual debt compensation document as a PDF, and separately picks the default sending
' template of a given kind. DrukujKompensatePDF first reads several things from SQL: the company's
' own data, the header text of the default print template or the standard header, and the
' compensation record with its items. It then builds an HTML page in one of three languages. It
' replaces some tokens itself and hands the markup to PodmienPodmiot and PodmienFirma before
' SelectPdf converts it to a permission-restricted A4 PDF. Failures come back as Polish message
' strings, and an empty string means success. DomyslnyWzorzecWysylki works only on rows already
' loaded into DTWzorceEmail.
Imports System.Net.Mail
Imports Wspolne_RALSAZA
Imports System.IO.Compression
Imports SelectPdf
Imports MimeKit
Imports MimeKit.Utils
Imports MailKit


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Pola prywatne"
#End Region

#Region "Drukowanie Kompensat"
    ''' <summary>
    ''' Returns an empty string when no error occurred, otherwise a message; the whole body sits in
    ''' one Try, so exceptions are turned into messages. DokId arrives negated: the queries use
    ''' DokId * -1, so DokId = -15 reads compensation 15. FNazwaPliku is the target path and
    ''' WzorzecWydrukuId chooses the language.
    ''' </summary>
    Private Function DrukujKompensatePDF(DokId As Integer, FNazwaPliku As String, WzorzecWydrukuId As Integer) As String
        Dim KomunikatBledu As String = ""
        Dim sqlTxt As String

        Dim dp As DataTable = New DataTable
        Dim dpodm As DataTable = New DataTable
        Dim dznaki As DataTable = New DataTable
        Dim dpozycja As DataTable = New DataTable
        Dim dWzD As DataTable = New DataTable  'tabela z domyślnym wzorcem wybranym w ustawieniach
        ' Empty array handed to PodmienFirma; nothing in this method fills it.
        Dim ZnakiFoot(-1) As DataRow
        ' Index into the three-element text arrays below, which hold Polish, English and German in
        ' that order; it stays 0 when WzorzecWydrukuId is -1.
        Dim JedenDruk As Integer = 0
        Dim dateTmp As Date
        Dim DataStr As String
        Dim SumaStr As String
        Dim Sumakw As Decimal
        Dim WalKod As String
        Dim NrPelny As String
        Dim nazwaRap As String
        Try
            ' -1 keeps the Polish default, the three accepted ids map in order to indices 0, 1 and
            ' 2, and any other id returns an error before any database work.
            If WzorzecWydrukuId <> -1 Then
                Select Case WzorzecWydrukuId
                    Case 2000000
                        JedenDruk = 0
                    Case 2000001
                        JedenDruk = 1
                    Case 2000002
                        JedenDruk = 2
                    Case Else
                        Return "Nie odnaleziono żadanego wzorca wydruku"
                End Select
            End If

            ' Every label array must keep exactly three entries in the same language order, or
            ' JedenDruk indexes out of range.
            Dim Miejsce = {"Miejsce wystawienia", "Place of issue", "Ausstellungsort"}
            Dim Title = {"Kompensata Nr", "Payment compesation", "Rechnungsausgleich"}
            Dim Dluznik = {"Dłużnik", "Debtor", "Debitor"}
            Dim Wystawca = {"Wystawca", "Drawer", "Ausstellender"}
            ' The braces tokens are replaced further down from the compensation row; Replace
            ' leaves a text unchanged when a token is absent, so each language may use any subset
            ' of them.
            Dim Tytul = {"W związku z wystąpieniem wzajemnych należności i zobowiązań oświadczamy, iż stosownie do postanowień art. 498, art. 499 kodeksu cywilnego w dniu: {nzk_DataRealizacji} została dokonana kompensata wzajemnych wierzytelności na kwotę: {nzk_WartoscWaluta} {nzk_Waluta}.",
                "Due to commen royalties and accounts payables we would like to inform you about the execution of the invoice compensation of mutual receivables. We bassed it on the Polish resolutions art. 498 and art 499 of the Polish civil code for the Amount of: {nzk_WartoscWaluta} {nzk_Waluta}.",
                "In Bezug auf gegenseitige Forderungen und Verpflichtungen erklären wir, dass gemäß den Bestimmungen Art. 498 und Art. 499 des polnischen Bürgerlichen Gesetzbuches, am {nzk_DataRealizacji} wurden die egenseitige Außenstände auf die Summe von {nzk_Waluta} {nzk_WartoscWaluta} kompensiert."}
            Dim WystawilTitle = {"Wystawił(a)", "Compensation issued by", "Rechnungsausgleich ausgestellt von"}
            Dim NalTitle = {"Należności", "Royalties", "Forderungen"}
            Dim ZobTitle = {"Zobowiązania", "Accounts payables", "Verpflichtungen"}
            Dim DokTytleTitle = {"Dokument źródłowy", "Source document", "Quelldokument"}
            Dim WystawionoTitle = {"Data wystawienia", "Isuue date", "Ausstellungsdatum"}
            Dim RealizacjaTitle = {"Wartość z dokumentu", "Document value", "Wert des Dokuments"}


            'Odczyt danych podmiotu
            If Not sql_Select(Myconn.SqlConn, True, dpodm, "SELECT adr_NazwaPelna, adr_Telefon, adr_Adres, Adr_kod, adr_Miejscowosc, adr_NIP, pd_Regon, pd_Email, pd_WWW, pd_NumerRejestru As KRS, pd_OrganRejestrowy As KRSRej, rb_Numer, 
                                                                rb_Bank FROM dbo.adr__Ewid A INNER JOIN pd__Podmiot P On P.pd_id=1 INNER JOIN dbo.rb__RachBankowy On rb_TypObiektu=0 And rb_podstawowy=1 WHERE adr_TypAdresu=8", Nothing, Nothing, 1500, Nothing) OrElse dpodm.Rows.Count = 0 Then Return "Błąd odczytu danych podmiotu"

            'Dane z treści wzorca 
            If Not sql_Select(Myconn.SqlConn, True, dWzD, "SELECT N.wngl_Tresc FROM dbo.wy_Wzorzec W LEFT JOIN dbo.wy_Naglowek N ON W.wzw_NaglowekRaportuId=N.wngl_id WHERE wzw_Typ=143 AND wzw_id IN (SELECT wzd_WzorzecId FROM dbo.wy_WzDomyslny WHERE wzd_Typ=143)", "Błąd odczytu danych z bazy SQL.", Nothing, 1500, Nothing) Then Return "Błąd odczytu danych nagłówka kompensaty"

            ' The standard header is only a fallback. An empty result here aborts only when the
            ' default template supplies no header either.
            If Not sql_Select(Myconn.SqlConn, True, dznaki, "SELECT wngl_Tresc FROM dbo.wy_Naglowek WHERE wngl_Standardowy=1 AND wngl_TypNaglowka=1 ORDER BY wngl_id", Nothing, Nothing, 1500, Nothing) OrElse (dznaki.Rows.Count = 0 AndAlso Not (dWzD.Rows.Count > 0 AndAlso Not IsDBNull(dWzD.Rows(0).Item("wngl_Tresc")))) Then Return "Błąd odczytu danych domyślnego nagłówka"

            'Odczyt danych Kompensata
            sqlTxt = "SELECT nzk_id*-1 as Id, nzk_DataWystawienia, ISNULL (nzk_DataRealizacji,nzk_DataWystawienia) as nzk_DataRealizacji, nzk_NrPelny, nzk_WartoscWaluta, nzk_Waluta, A.adrh_Nazwa as adr_Nazwa, A.adrh_NazwaPelna as adr_nazwaPelna, adrh_Adres as adr_Adres, adrh_Kod as adr_Kod, adrh_Miejscowosc as adr_Miejscowosc, " & NewLine(1)
            sqlTxt += "adrh_Nip as adr_Nip, LTrim(u.uz_imie +' '+U.uz_nazwisko) as nzk_Wystawil, '' as kh_Powitanie " & NewLine(1)
            ' The WHERE negates DokId back to the stored id, while the SELECT negates nzk_id
            ' again, so the returned Id keeps the caller's sign. Address fields come from the
            ' address history row linked to the compensation and are aliased to adr_ column names.
            sqlTxt += "FROM dbo.nz_Kompensata K LEFT JOIN dbo.adr_Historia A ON K.nzk_IdHistoriiAdresu=A.adrh_Id LEFT JOIN dbo.pd_Uzytkownik U ON K.nzk_IdPersonelu=U.uz_id WHERE nzk_id=" & (DokId * -1).ToString
            ' A missing compensation row aborts; a NULL realization date is already replaced by
            ' the issue date inside the SQL via ISNULL.
            If Not sql_Select(Myconn.SqlConn, True, dp, sqlTxt, Nothing, Nothing, 1500, Nothing) OrElse dp.Rows.Count = 0 Then Return "Błąd odczytu danych kompensaty"

            'Odczyt pozycji Kompensata
            sqlTxt = "SELECT nzf_Typ, nzf_Data, nzp_Kwota, nzf_NumerPelny FROM dbo.nz_KompensataPozycja K WITH (NOLOCK) INNER JOIN dbo.nz__Finanse N WITH (NOLOCK) ON K.nzp_IdRozrachunku=N.nzf_Id WHERE K.nzp_IdKompensaty=" & (DokId * -1).ToString

            ' A compensation with zero items aborts with the same message as a read failure.
            If Not sql_Select(Myconn.SqlConn, True, dpozycja, sqlTxt, Nothing, Nothing, 1500, Nothing) OrElse dpozycja.Rows.Count = 0 Then Return "Błąd odczytu danych pozycji kompensaty/Kompensata pusta"

            '**************HTML******************************
            Dim Naglowek As String = ""
            'Pobranie nagłówka z wzorca raportu jeżeli jest domyślnie wybrany w ustawieniach
            If dWzD.Rows.Count > 0 AndAlso Not IsDBNull(dWzD.Rows(0).Item("wngl_Tresc")) Then
                ' Header text from the default template wins over the standard header; if neither
                ' gives text, Naglowek stays empty and the page starts with the place and date
                ' lines.
                Naglowek = CType(dWzD.Rows(0).Item("wngl_Tresc"), String)
            Else
                If dznaki.Rows.Count > 0 AndAlso Not IsDBNull(dznaki.Rows(0).Item("wngl_Tresc")) Then
                    Naglowek = CType(dznaki.Rows(0).Item("wngl_Tresc"), String)
                End If
            End If
            ' Stored header line breaks become <br> so the text keeps its layout; replacing
            ' NewLine(1) first and then vbLf converts both kinds of break that may be stored.
            Naglowek = Naglowek.Replace(NewLine(1), "<br>")
            Naglowek = Naglowek.Replace(vbLf, "<br>")

            Naglowek &= NewLine(1)

            nazwaRap = ""
            Dim HTML As String = "<!DOCTYPE HTML PUBLIC "" -// W3C // DTD HTML 4.0 Transitional//EN"">"
            ' {nzk_NrPelny} stays a token here and in the heading until the number is read from
            ' the compensation row after the body is complete.
            HTML &= "<HTML>" & Environment.NewLine & "<HEAD>" & Environment.NewLine & "<TITLE>" & Title(JedenDruk) & " {nzk_NrPelny}</TITLE>" & Environment.NewLine
            HTML &= "<META content=""text/html; charset=utf-8"" http-equiv=Content-Type>" & Environment.NewLine
            HTML &= "<META name = GENERATOR content=""Wysyłka Faktur Wezwań Należności dla Insert GT (Navireo)(c) RALSAZA 2026""></HEAD>"

            HTML &= "<BODY>" & Environment.NewLine
            HTML &= "<STYLE>" & Environment.NewLine
            HTML &= "	.right {text-align: right;}" & Environment.NewLine
            HTML &= "	.center {text-align: center;}" & Environment.NewLine
            HTML &= "	.left {text-align: left;}" & Environment.NewLine
            HTML &= "</STYLE>" & Environment.NewLine
            HTML &= "<style type=""text/css"">" & Environment.NewLine
            HTML &= "<!--" & Environment.NewLine
            HTML &= ".Stil1 {" & Environment.NewLine
            HTML &= "	font-family: Verdana, Arial, Helvetica, sans-serif;" & Environment.NewLine
            HTML &= "	font-size: 12px;}" & Environment.NewLine
            HTML &= ".Stil2 {font-family: Verdana, Arial, Helvetica, sans-serif}" & Environment.NewLine
            HTML &= "-->" & Environment.NewLine
            HTML &= "</style>" & Environment.NewLine


            ' Outer 1024-pixel table holding the header, place, issue date and title.
            ' {PodmiotMiasto} and {DataWystawienia} are not replaced in this method; they travel
            ' with the markup into PodmienPodmiot.
            HTML &= "<TABLE width=1024><tr><td>" & NewLine(1) & Naglowek & NewLine(1)

            HTML &= "<DIV align=right><span style=""font-family:arial; font-size:11pt;"">" & Miejsce(JedenDruk) & ": {PodmiotMiasto}</span></DIV>" & NewLine(1)
            HTML &= "<DIV align=right><span style=""font-family:arial; font-size:11pt;"">" & WystawionoTitle(JedenDruk) & ": {DataWystawienia}</span></DIV><br><br><br>" & NewLine(1)
            HTML &= "<div align=""center""><span style=""font-family:Century; font-size:15pt;"">" & Title(JedenDruk) & " {nzk_NrPelny}</span></div><br><br>" & NewLine(1)
            HTML &= "</td></tr></TABLE><TABLE width=1024><TBODY><TR>" & NewLine(1)

            HTML &= "<TD style=""PADDING-BOTTOM: 10px; PADDING-TOP: 10px; PADDING-LEFT: 10px; PADDING-RIGHT: 10px""><div align=""center"">" & NewLine(1)
            HTML &= "<table width=""100%"" border=""0.5"" cellpadding=""2"" cellspacing=""2"" valign=""middle""><center>" & NewLine(1)
            ' Two-column block: the issuer column uses the Podmiot tokens, the debtor column the
            ' Firma tokens.
            HTML &= "<tr><td width=""50%""><B>" & Wystawca(JedenDruk) & ":</B></td><td width=""50%""><B>" & Dluznik(JedenDruk) & ":</B></td></tr>" & NewLine(1)
            HTML &= "<tr><td width=""50%""><span style=""font-family:Century; font-size:11pt;"">" & NewLine(1)
            HTML &= "{PodmiotNazwa}<BR/>{PodmiotAdres},<BR/>{PodmiotKodP} {PodmiotMiasto}<BR/>NIP: {PodmiotNIP}<BR/>tel. {PodmiotTel}<BR/>E-mail: {PodmiotEmail}</span></td>" & NewLine(1)
            HTML &= " <td width=""50%""><span style=""font-family:Century; font-size:11pt;"">" & NewLine(1)
            HTML &= "{FirmaNazwaPełna}<BR/>{FirmaAdres}<BR/>{FirmaKodP}&nbsp;{FirmaMiasto}<BR/>NIP: {FirmaNIP}<br><br><br></span></td></tr></center></table></div><br><br>" & NewLine(1)
            HTML &= "<div align=""justify""><span style=""font-family:arial; font-size:11pt;"">" & NewLine(1)

            'Przeliczenie wartości pola waluty i kwota dla przypadku wybrania przeliczania z kwoty kompensaty
            SumaStr = ""
            ' Defaults for the intro sentence: PLN when the currency is NULL, today's date, and an
            ' empty sum when the value is NULL. The same three variables are reused for every item
            ' row below.
            WalKod = "PLN"
            DataStr = dt2str(Date.Today, Daty2StrEnum.Dt2StrPolska)

            If Not IsDBNull(dp.Rows(0).Item("nzk_WartoscWaluta")) Then
                Sumakw = CDec(dp.Rows(0).Item("nzk_WartoscWaluta"))
                ' The custom format groups the integer part in threes separated by spaces and
                ' always shows two decimals; the decimal separator follows the current culture.
                SumaStr = Sumakw.ToString("### ### ### ### ### ##0.00")
            End If
            ' Dates on or before 1 January 1990 count as missing. Because SQL already fell back to
            ' the issue date, today's date remains only when both dates are NULL or that old.
            If Not IsDBNull(dp.Rows(0).Item("nzk_DataRealizacji")) AndAlso dp.Rows(0).Item("nzk_DataRealizacji") > New Date(1990, 1, 1) Then
                dateTmp = CDate(dp.Rows(0).Item("nzk_DataRealizacji"))
                DataStr = dt2str(dateTmp, Daty2StrEnum.Dt2StrPolska)
            End If
            If Not IsDBNull(dp.Rows(0).Item("nzk_Waluta")) Then WalKod = CStr(dp.Rows(0).Item("nzk_Waluta"))
            ' The date placed in the text comes from DataStr. DataStr keeps the default unless the
            ' date check above passes.
            HTML &= Tytul(JedenDruk).Replace("{nzk_WartoscWaluta}", SumaStr).Replace("{nzk_Waluta}", WalKod).Replace("{nzk_DataRealizacji}", DataStr) & "<br><br>" & NewLine(1)
            ' Three-column layout: receivables on the left at 45 %, a 10 % spacer, payables on the
            ' right at 45 %.
            HTML &= "<TABLE id=HTMLTable1 cellSpacing=1 cols=3 cellPadding=1 width=1024 border=0><TBODY>" & NewLine(1)
            HTML &= "<tr><th width=""45%""><B>" & NalTitle(JedenDruk) & ":</B></th><th width=""10%""></th><th width=""45%""><B>" & ZobTitle(JedenDruk) & ":</B></th></tr>" & NewLine(1)
            HTML &= "<tr><td width=""45%"" style=""vertical-align:top"">"

            'Należności
            HTML &= "<table id=HTMLTableN cellSpacing=1 cols=3 cellPadding=1 border=1 width=""100%""><tbody>" & NewLine(1)
            HTML &= "<tr  style=""background-color:#ECECEC""><th width=""40%"" align=center><FONT size=2 face=""Times New Roman""><B>" & DokTytleTitle(JedenDruk) & "</B></th><th width=""25%"" align=center><FONT size=2 face=""Times New Roman""><b>" & WystawionoTitle(JedenDruk) & "</b></th><th width=""35%"" align=center><FONT size=2 face=""Times New Roman""><b>" & RealizacjaTitle(JedenDruk) & "</b></th></tr>" & NewLine(1)


            ' Both loops walk every item. Type 39 rows go to the receivables table and type 40
            ' rows to the payables table, so a row of any other type appears in neither.
            For Each dRow As DataRow In dpozycja.Rows
                If Not IsDBNull(dRow.Item("nzf_typ")) AndAlso dRow.Item("nzf_typ") = 39 Then 'należności
                    ' Here WalKod holds the source document number, not a currency code. Resetting
                    ' all three values keeps a NULL field from printing the previous row's text.
                    WalKod = ""
                    DataStr = ""
                    SumaStr = ""

                    If Not IsDBNull(dRow.Item("nzf_Data")) AndAlso dRow.Item("nzf_Data") > New Date(1990, 1, 1) Then
                        dateTmp = CDate(dRow.Item("nzf_Data"))
                        DataStr = dt2str(dateTmp, Daty2StrEnum.Dt2StrPolska)
                    End If

                    If Not IsDBNull(dRow.Item("nzf_NumerPelny")) Then
                        WalKod = dRow.Item("nzf_NumerPelny").ToString.Trim
                    End If

                    If Not IsDBNull(dRow.Item("nzp_Kwota")) Then
                        Sumakw = CDec(dRow.Item("nzp_Kwota"))
                        ' Item amounts use a format with one digit group fewer than the total in
                        ' the intro; both show two decimals.
                        SumaStr = Sumakw.ToString("### ### ### ### ##0.00")
                    End If

                    HTML &= "<tr><td width=""40%"" align=center><FONT size=2 face=""Times New Roman"">" & WalKod & "</td><td width=""25%"" align=center><FONT size=2 face=""Times New Roman"">" & DataStr & "</td><td width=""35%"" align=right><FONT size=2 face=""Times New Roman"">" & SumaStr & "</td></tr>" & NewLine(1)
                End If
            Next
            HTML &= "</tbody></table></td><td width=""10%""></td>" & NewLine(1)



            'Zobowiązania
            HTML &= "<td width=""45%"" style=""vertical-align:top""><table id=HTMLTableZ cellSpacing=1 cols=3 cellPadding=1 border=1 width=""100%""><tbody>" & NewLine(1)
            HTML &= "<tr  style=""background-color:#ECECEC""><th width=""40%"" align=center><FONT size=2 face=""Times New Roman""><B>" & DokTytleTitle(JedenDruk) & "</B></th><th width=""25%"" align=center><FONT size=2 face=""Times New Roman""><b>" & WystawionoTitle(JedenDruk) & "</b></th><th width=""35%"" align=center><FONT size=2 face=""Times New Roman""><b>" & RealizacjaTitle(JedenDruk) & "</b></th></tr>" & NewLine(1)

            For Each dRow As DataRow In dpozycja.Rows
                ' Same handling as the receivables loop, applied to type 40 rows.
                If Not IsDBNull(dRow.Item("nzf_typ")) AndAlso dRow.Item("nzf_typ") = 40 Then 'zobowiązania
                    WalKod = ""
                    DataStr = ""
                    SumaStr = ""

                    If Not IsDBNull(dRow.Item("nzf_Data")) AndAlso dRow.Item("nzf_Data") > New Date(1990, 1, 1) Then
                        dateTmp = CDate(dRow.Item("nzf_Data"))
                        DataStr = dt2str(dateTmp, Daty2StrEnum.Dt2StrPolska)
                    End If

                    If Not IsDBNull(dRow.Item("nzf_NumerPelny")) Then
                        WalKod = dRow.Item("nzf_NumerPelny").ToString.Trim
                    End If

                    If Not IsDBNull(dRow.Item("nzp_Kwota")) Then
                        Sumakw = CDec(dRow.Item("nzp_Kwota"))
                        SumaStr = Sumakw.ToString("### ### ### ### ##0.00")
                    End If

                    HTML &= "<tr><td width=""40%"" align=center><FONT size=2 face=""Times New Roman"">" & WalKod & "</td><td width=""25%"" align=center><FONT size=2 face=""Times New Roman"">" & DataStr & "</td><td width=""35%"" align=right><FONT size=2 face=""Times New Roman"">" & SumaStr & "</td></tr>" & NewLine(1)
                End If
            Next
            ' Closes the payables table, the three-column layout and the outer table opened before
            ' the issuer block.
            HTML &= "</tbody></table></td></tr></tbody></table>" & NewLine(1)

            HTML &= "</span></div><br><br>" & NewLine(1)

            ' {OsobaZalogowana} is left as a token for the substitution calls; the nzk_Wystawil
            ' value read in SQL is not placed here directly.
            HTML &= "<br><br><div align=""Left""><span style=""font-family:Arial; font-size:11pt;"">" & WystawilTitle(JedenDruk) & ": {OsobaZalogowana}</div><br><br></td></tr></TBODY></TABLE>" & NewLine(1)

            HTML &= "</BODY></HTML>" & Environment.NewLine

            ' Replacing the number only now fills both the page title and the heading at once; a
            ' NULL number leaves an empty suffix after the title text.
            NrPelny = If(IsDBNull(dp.Rows(0).Item("nzk_NrPelny")), "", dp.Rows(0).Item("nzk_NrPelny").ToString)
            HTML = HTML.Replace("{nzk_NrPelny}", NrPelny)

            ' Becomes the PDF title and subject; with JedenDruk 0 and number KP 12 it reads
            ' "Kompensata Nr KP 12".
            nazwaRap = Title(JedenDruk) & " " & NrPelny

            'Podstawienie podmiotu
            HTML = PodmienPodmiot(dpodm.Rows(0), HTML, CDate(dp.Rows(0).Item("nzk_DataWystawienia")), CDate(dp.Rows(0).Item("nzk_DataWystawienia")), True)

            'Podstawienie danych kompensaty -> powinno być w wersji HTML kompensaty
            HTML = PodmienFirma(dp.Rows(0), HTML, ZnakiFoot, True)

            ' Page size, orientation and margins have to be set on Options before
            ' ConvertHtmlString for them to apply to the produced document.
            Dim HTMLConverter1 As New HtmlToPdf()

            ' set converter options
            HTMLConverter1.Options.PdfPageSize = PdfPageSize.A4
            HTMLConverter1.Options.PdfPageOrientation = PdfPageOrientation.Portrait
            HTMLConverter1.Options.MarginLeft = 30
            HTMLConverter1.Options.MarginRight = 30
            HTMLConverter1.Options.MarginTop = 40
            HTMLConverter1.Options.MarginBottom = 40

            'ustawienia dla dokumentu pdf
            HTMLConverter1.Options.SecurityOptions.CanEditContent = False
            ' These flags, together with the line above, deny content editing, annotation editing
            ' and page assembly in the PDF's permissions.
            HTMLConverter1.Options.SecurityOptions.CanEditAnnotations = False
            HTMLConverter1.Options.SecurityOptions.CanAssembleDocument = False
            HTMLConverter1.Options.PdfDocumentInformation.Author = "Wysyłka Faktur Należności Wezwań dla Subiekta GT. RALSAZA 2026, http://www.vendor.example"
            HTMLConverter1.Options.PdfDocumentInformation.Subject = nazwaRap
            HTMLConverter1.Options.PdfDocumentInformation.Title = nazwaRap

            ' create a new pdf document converting an entire html string
            Dim doc1 As PdfDocument = HTMLConverter1.ConvertHtmlString(HTML)

            ' save pdf document
            Try
                ' When conversion produced no pages, nothing is saved and the method still returns
                ' an empty string.
                If HTMLConverter1.ConversionResult.PdfPageCount > 0 Then
                    doc1.Save(FNazwaPliku)
                End If
            Finally
                ' Close runs even when Save throws; that exception then reaches the outer Catch
                ' and becomes the returned message.
                doc1.Close()
            End Try


        Catch ex As Exception
            ' Catches anything from the queries, from conversions such as CDate on the issue date,
            ' or from the PDF library, and returns it with its text.
            KomunikatBledu = "Błąd generowania PDF z kompensatą. " & ex.Message
        End Try

        ' Empty string on success, including the zero-page case above.
        Return KomunikatBledu
    End Function
#End Region

#Region "Wzorce wysyłki"
    ''' <summary>
    ''' Picks the sending template for RodzajWysylki from DTWzorceEmail, counting only rows of that
    ''' type whose id and name are both non-NULL. It prefers a row flagged htm_Domyslny and
    ''' otherwise takes the first matching row in table order.
    ''' </summary>
    Private Function DomyslnyWzorzecWysylki(RodzajWysylki As IdWiadomosciEnum) As cWzorzecWybrany
        Dim IdPierwszy As Integer = -1
        Dim IdDomyslny As Integer = -1
        Dim NazwaPierwszy As String = ""
        Dim NazwaDomyslny As String = ""
        Dim Wynik As cWzorzecWybrany = New cWzorzecWybrany

        For Each dRow As DataRow In DTWzorceEmail.Rows
            If Not IsDBNull(dRow.Item("htm_TypW")) AndAlso dRow.Item("htm_TypW") = CInt(RodzajWysylki) Then
                'pierwszy wzorzec danego typu
                If IdPierwszy < 0 AndAlso Not IsDBNull(dRow.Item("htm_id")) AndAlso Not IsDBNull(dRow.Item("htm_Nazwa")) Then
                    IdPierwszy = CInt(dRow.Item("htm_id"))
                    NazwaPierwszy = CStr(dRow.Item("htm_Nazwa"))
                End If
                'wzorzec oznaczony jako domyślny
                If Not IsDBNull(dRow.Item("htm_Domyslny")) AndAlso dRow.Item("htm_Domyslny") AndAlso Not IsDBNull(dRow.Item("htm_id")) AndAlso Not IsDBNull(dRow.Item("htm_Nazwa")) Then
                    IdDomyslny = CInt(dRow.Item("htm_id"))
                    NazwaDomyslny = CStr(dRow.Item("htm_Nazwa"))
                End If
            End If
        Next

        ' With no flagged row the first row is used. With no usable row at all, the result carries
        ' id -1 and an empty name. Example: rows 5 (not flagged), 7 (flagged) and 9 (flagged) give
        ' 9; rows 5 and 7 with no flag give 5.
        If IdDomyslny < 0 Then
            Wynik.IdWzorcaWysylki = IdPierwszy
            Wynik.NazwaWzorcaWysylki = NazwaPierwszy
        Else
            Wynik.IdWzorcaWysylki = IdDomyslny
            Wynik.NazwaWzorcaWysylki = NazwaDomyslny
        End If

        Return Wynik
    End Function
#End Region


End Class
