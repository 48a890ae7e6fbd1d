' Sends one prepared email for a set of document rows and records what happened. WyslijEmail picks
' or opens a SQL connection, calls SendEmailMK, then for each row in Arw sets document or reminder
' flags through UstawFlage, writes a row to dbo.ralsaza_LogWysylkiEmailNal and marks the row as
' handled. After the loop, a message that went out can be saved as an .eml file or zip entry
' through ZapiszEmailKatalog. The values it reads (EmailDo, RodzajWysylki, WzorzecEmail, Arw and
' the smtp settings) must be set before it is called. IloscWatkowEmail is changed with
' Interlocked, and the shared table and copy files are touched only inside SyncLock blocks, so
' concurrent calls don't interleave those steps.
Imports System.IO
Imports MimeKit
Imports System.Net.Mail
Imports System.Threading
Imports ObviRio.Form1


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Partial Public Class cWyslijEmail


        ''' <summary>
        ''' The whole body sits in one Try whose Finally closes a private connection and decrements
        ''' IloscWatkowEmail. Every early Exit Sub and every unexpected exception therefore still
        ''' leaves the thread counter balanced. Errors are not thrown to the caller: they end up in
        ''' bWysylkaWystapilyBledy, in LogFL and, when CzyAutomat is False, in a blad message.
        ''' </summary>
        Public Sub WyslijEmail()
            ' LOpisBledu gathers every non-send problem found after the send, such as flagging,
            ' log insert and copy saving. Pieces after the first are joined with a new line and a
            ' timestamp.
            Dim LOpisBledu As String = ""
            Dim SendEmailBledyOpis As String = ""
            Dim EmailBladWysylki As Boolean
            Dim LInfo As String
            ' Flag ids for the correction, WZ, receipt and KM document types are read into lFlagi
            ' once per call by UzupelnijFlagi, before the per-row loop uses them.
            Dim lFlagi As cIdFlag = New cIdFlag()
            ' Incremented before the Try so the matching Decrement in Finally always pairs with
            ' it.
            Interlocked.Increment(IloscWatkowEmail)
            Try
                ' When konf.VInt9 is above zero, the call builds and owns its own connection from
                ' the Myconn settings, and Finally closes it. Otherwise it borrows Myconn.SqlConn,
                ' which is left open here.
                If konf.VInt9 > 0 Then
                    ' Chooses integrated Windows security when Myconn.WinAuth is set; otherwise it
                    ' puts the uid and pwd pair into the connection string.
                    LSQLConn = New SqlClient.SqlConnection("server=" & Myconn.SqlSrv & ";" & If(Myconn.WinAuth, "Integrated Security=SSPI", "uid=" & Myconn.SqlLogin & ";pwd=" & Myconn.SqlHaslo) & ";database=" & Myconn.SqlBaza)
                    If LSQLConn.State <> ConnectionState.Open Then
                        Try
                            LSQLConn.Open()
                        Catch ex As Exception
                            If Not CzyAutomat Then
                                blad("Wystąpił błąd podczas tworzenia połączenia do serwera SQL: " & ex.Message, Nothing, Nothing, Nothing)
                            End If
                            LogFL.ZapiszLog("Wystąpił błąd podczas tworzenia połączenia do serwera SQL: " & ex.Message, True)
                            bWysylkaWystapilyBledy = True
                            ' Exit Sub inside Try still runs the outer Finally, so the counter is
                            ' decremented and the failed connection is disposed.
                            Exit Sub
                        End Try
                    End If

                    ' SET LANGUAGE ENGLISH runs on the new connection before any other statement,
                    ' with a 15 second limit. If it fails, the connection is dropped and the call
                    ' ends without sending.
                    If Not sql_Exec(LSQLConn, True, "SET LANGUAGE ENGLISH", Nothing, Nothing, Nothing, 15) Then
                        ' Try/Finally with no Catch sets LInfo even if Close throws. Such an
                        ' exception still travels to the outer Catch and is reported there as an
                        ' unexpected error.
                        Try
                            LSQLConn.Close()
                            SqlClient.SqlConnection.ClearAllPools()
                        Finally
                            LInfo = "Wystąpił błąd podczas tworzenia zapytania do serwera SQL"
                        End Try
                        If Not CzyAutomat Then
                            blad(LInfo, Nothing, Nothing, Nothing)
                        End If
                        LogFL.ZapiszLog(LInfo, False)
                        bWysylkaWystapilyBledy = True
                        Exit Sub
                    End If
                Else
                    LSQLConn = Myconn.SqlConn
                End If

                ' Fills lFlagi from the database using konfFS.VInt7. This must come before the
                ' loop, which reads FlagaKFSId, FlagaWZId, FlagaPAiId and FlagaKMId.
                lFlagi.UzupelnijFlagi(LSQLConn, konfFS.VInt7, False)

                Dim EmailWiadomosc As MimeKit.MimeMessage = SendEmailMK(SendEmailBledyOpis, EmailOd, EmailDo, smtpLogin, smtpHaslo, smtpServer, EmailTemat, EmailBody, smtpPort, EmailLAttchFile, True, smtpSSL, "", EmailBCC, EmailDoPotwierdzen, EmailGraphicsEmbedded, EmailHighPriority, "RALSAZA Wysylka Faktur Naleznosci Wezwan do Subiekta GT", EmailoAuth2AccessToken)

                ' The send counts as successful only if SendEmailBledyOpis is blank after trimming
                ' and a message object was returned. Every later step that records success depends
                ' on EmailBladWysylki.
                If String.IsNullOrEmpty(SendEmailBledyOpis.Trim) AndAlso EmailWiadomosc IsNot Nothing Then
                    EmailBladWysylki = False
                Else
                    EmailBladWysylki = True
                End If

                ' A collection note is recorded only after a successful send of the InfoNal kind
                ' with konfNal.VBool6 on. Any text returned is treated as an error description and
                ' appended.
                If Not EmailBladWysylki AndAlso RodzajWysylki = IdWiadomosciEnum.InfoNal AndAlso konfNal.VBool6 Then
                    LInfo = DodajInfoWindykacjaEmail(Arw, EmailDo, WzorzecEmail.NazwaWzorca, LSQLConn)
                    If Not String.IsNullOrEmpty(LInfo) Then
                        LOpisBledu &= (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & LInfo
                    End If
                End If

                ' Same pattern for the WezwanieEmail kind under konfNal.VBool7. It also passes
                ' DataWysylki and the template's PonaglenieId.
                If Not EmailBladWysylki AndAlso RodzajWysylki = IdWiadomosciEnum.WezwanieEmail AndAlso konfNal.VBool7 Then
                    LInfo = DodajInfoWindykacjaWezwanie(Arw, EmailDo, DataWysylki, WzorzecEmail.PonaglenieId, WzorzecEmail.NazwaWzorca, LSQLConn)
                    If Not String.IsNullOrEmpty(LInfo) Then
                        LOpisBledu &= (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & LInfo
                    End If
                End If

                ' Starts True and is cleared after the first failed log insert, so the remaining
                ' rows of this call skip the insert. The error is appended only once.
                Dim NoInsertFl As Boolean = True

                ' Each row in Arw gets its own flag attempt, its own log row and its own handled
                ' mark. LInfo is reset per row so a message from one document doesn't reach the
                ' next one's log entry.
                For Each DokRow As DataRow In Arw
                    LInfo = ""
                    Dim DokID = CInt(DokRow("dok_id"))
                    ' Document flags are set only for a successful InfoFS send with konfFS.VInt7
                    ' above zero. Type 2 uses konfFS.VInt7 itself as the flag id; the other types
                    ' need the id loaded into lFlagi.
                    If Not EmailBladWysylki AndAlso RodzajWysylki = IdWiadomosciEnum.InfoFS AndAlso konfFS.VInt7 > 0 Then
                        Select Case DokRow("dok_Typ")
                            Case 2 'Faktura Sprzedaży
                                If Not UstawFlage(2, DokID, konfFS.VInt7, EmailDo, LSQLConn) Then
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej wysyłkę dokumentu"
                                End If
                            Case 6 'Korekta Sprzedaży
                                ' A zero flag id means no flag is set up for this type, so
                                ' UstawFlage isn't called and an error text is produced instead.
                                If lFlagi.FlagaKFSId > 0 Then
                                    If Not UstawFlage(6, DokID, lFlagi.FlagaKFSId, EmailDo, LSQLConn) Then
                                        LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej wysyłkę dokumentu"
                                    End If
                                Else
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine)) & "    BŁĄD. Brak flagi dla KFS oznaczającej wysyłkę dokumentu"
                                End If
                            Case 11 'WZ
                                If lFlagi.FlagaWZId > 0 Then
                                    If Not UstawFlage(11, DokID, lFlagi.FlagaWZId, EmailDo, LSQLConn) Then
                                        LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej wysyłkę dokumentu"
                                    End If
                                Else
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine)) & "    BŁĄD. Brak flagi dla WZ oznaczającej wysyłkę dokumentu"
                                End If
                            Case 21 'Paragon
                                If lFlagi.FlagaPAiId > 0 Then
                                    If Not UstawFlage(21, DokID, lFlagi.FlagaPAiId, EmailDo, LSQLConn) Then
                                        LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej wysyłkę dokumentu"
                                    End If
                                Else
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine)) & "    BŁĄD. Brak flagi dla PAi oznaczającej wysyłkę dokumentu"
                                End If
                            Case 44 'KM
                                If lFlagi.FlagaKMId > 0 Then
                                    If Not UstawFlage(44, DokID, lFlagi.FlagaKMId, EmailDo, LSQLConn) Then
                                        LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej wysyłkę dokumentu"
                                    End If
                                Else
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine)) & "    BŁĄD. Brak flagi dla KM oznaczającej wysyłkę dokumentu"
                                End If
                            ' Any dok_Typ other than 2, 6, 11, 21 or 44 only yields an error text;
                            ' nothing is written to the flag table.
                            Case Else
                                LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", Environment.NewLine)) & "    BŁĄD. Nieznany typ dokumentu do ustawienia flagi..."
                        End Select
                    End If

                    ' Reminder flags are set for each row after a successful WezwanieEmail send.
                    ' At most one of the three PonaglenieId branches matches, and a zero
                    ' konfMailing id skips it. All three pass DokTyp 1, which UstawFlage maps to
                    ' flag group 1.
                    If Not EmailBladWysylki AndAlso RodzajWysylki = IdWiadomosciEnum.WezwanieEmail Then
                        If WzorzecEmail.PonaglenieId = 1 Then
                            'Wysłano ponaglenie 1.
                            If konfMailing.VInt6 > 0 Then
                                If Not UstawFlage(1, DokID, konfMailing.VInt6, EmailDo, LSQLConn) Then
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", NewLine(1) & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej Wysyłkę ponaglenia 1"
                                End If
                            End If
                        End If

                        If WzorzecEmail.PonaglenieId = 2 Then
                            'Wysłano ponaglenie 2.
                            If konfMailing.VInt7 > 0 Then
                                If Not UstawFlage(1, DokID, konfMailing.VInt7, EmailDo, LSQLConn) Then
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", NewLine(1) & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej Wysyłkę ponaglenia 2"
                                End If
                            End If
                        End If

                        If WzorzecEmail.PonaglenieId = 3 Then
                            'Wysłano ponaglenie 3.
                            If konfMailing.VInt8 > 0 Then
                                If Not UstawFlage(1, DokID, konfMailing.VInt8, EmailDo, LSQLConn) Then
                                    LInfo = (If(String.IsNullOrEmpty(LOpisBledu), "", NewLine(1) & zapisz_log_dt())) & "    BŁĄD. Nie udało się ustawić flagi oznaczającej Wysyłkę ponaglenia 3"
                                End If
                            End If
                        End If
                    End If

                    If NoInsertFl Then
                        ' One log row is written per document. It carries the send status, the
                        ' template id, the recipients, the collected error texts and an optional
                        ' compressed description.
                        Dim LCmdText = "INSERT dbo.ralsaza_LogWysylkiEmailNal (eml_DokId, eml_Rodzaj, eml_DateTime, eml_Status, eml_Info, eml_dokNrPelny, eml_dokPlatnikId, eml_htmId, eml_Email, eml_Opis) VALUES (@ID,@RD,@DT,@ST,@INFO,@NR,@ADRH,@WZE,@EML,@EMOP)"
                        Dim sqlParams(9) As SqlClient.SqlParameter
                        ' Example: LOpisBledu "", SendEmailBledyOpis "", LInfo "x" gives " " & " "
                        ' & "x" → "  x", which trims to "x". The joined text is cut to 500
                        ' characters.
                        sqlParams(0) = New SqlClient.SqlParameter("@INFO", Strings.Left((LOpisBledu & " " & SendEmailBledyOpis & " " & LInfo).Trim(), 500)) With {.SqlDbType = SqlDbType.NVarChar}
                        sqlParams(1) = New SqlClient.SqlParameter("@DT", Date.Now) With {.SqlDbType = SqlDbType.DateTime}
                        sqlParams(2) = New SqlClient.SqlParameter("@ID", DokID) With {.SqlDbType = SqlDbType.Int}
                        sqlParams(3) = New SqlClient.SqlParameter("@RD", CInt(RodzajWysylki)) With {.SqlDbType = SqlDbType.Int}
                        ' Status 1 marks a successful send and 0 a failed one, taken straight from
                        ' EmailBladWysylki.
                        sqlParams(4) = New SqlClient.SqlParameter("@ST", If(EmailBladWysylki, 0, 1)) With {.SqlDbType = SqlDbType.Int}
                        sqlParams(5) = New SqlClient.SqlParameter("@ADRH", KontrahentId) With {.SqlDbType = SqlDbType.Int}
                        sqlParams(6) = New SqlClient.SqlParameter("@NR", DokRow("Dokum")) With {.SqlDbType = SqlDbType.NVarChar}
                        ' A negative template id is stored as NULL rather than as the number.
                        sqlParams(7) = New SqlClient.SqlParameter("@WZE", If(WzorzecEmail.IdWzorca < 0, DBNull.Value, WzorzecEmail.IdWzorca)) With {.SqlDbType = SqlDbType.Int}
                        ' Recipient text over 100 characters is shortened. For example, a
                        ' 130-character list keeps 92 characters plus "i inne", 98 in total;
                        ' shorter text is stored unchanged.
                        sqlParams(8) = New SqlClient.SqlParameter("@EML", If(EmailDo.Length > 100, Strings.Left(EmailDo, 92) & "i inne", Strings.Left(EmailDo, 100))) With {.SqlDbType = SqlDbType.NVarChar}
                        ' An empty OpisEmail is stored as NULL. Otherwise the bytes from
                        ' CompressOpisEmail go into an Image parameter.
                        sqlParams(9) = New SqlClient.SqlParameter("@EMOP", If(OpisEmail.Length > 0, CompressOpisEmail(OpisEmail), DBNull.Value)) With {.SqlDbType = SqlDbType.Image}

                        ' Zapisz informację o wysłaniu emaila z faktura.
                        If Not sql_Exec(LSQLConn, True, LCmdText, Nothing, Nothing, sqlParams, 1500) Then
                            LOpisBledu &= NewLine(1) & zapisz_log_dt() & "  Błąd zapisu do logu informacji o wysyłce Email"
                            NoInsertFl = False
                        End If
                    End If
                    ' Only successfully sent documents are marked as handled, and the lock keeps
                    ' concurrent calls from changing DTDok or LDokIdPoprawnaWysylka together.
                    If Not EmailBladWysylki Then
                        SyncLock DelRowDataTableLock
                            ' With konf.VInt9 at zero, the row is removed from the shared DTDok
                            ' table. Leaving the loop right after Remove means the enumeration
                            ' never continues over the changed collection. Otherwise the id is
                            ' only collected in LDokIdPoprawnaWysylka.
                            If konf.VInt9 = 0 Then
                                For Each Row As DataRow In DTDok.Rows
                                    If Row("dok_id") = DokID Then
                                        DTDok.Rows.Remove(Row)
                                        Application.DoEvents()
                                        Exit For
                                    End If
                                Next
                            Else
                                LDokIdPoprawnaWysylka.Add(DokID)
                            End If
                        End SyncLock
                    End If
                Next

                ' The copy is saved once per message, after all rows are handled, and only when
                ' the send succeeded and a folder is set. Any returned text is appended as an
                ' error.
                If Not EmailBladWysylki AndAlso Not String.IsNullOrEmpty(KatalogZapisu) Then
                    LInfo = ZapiszEmailKatalog(KatalogZapisu, EmailWiadomosc, EmailDo, NazwaPlikuKopii, KhSymbol, RodzajZapisuKataloguId)
                    If Not String.IsNullOrEmpty(LInfo) Then
                        LOpisBledu &= NewLine(1) & zapisz_log_dt() & LInfo
                    End If
                End If

                ' Removes LTempDir with all its contents. Any failure is ignored so it cannot turn
                ' a finished send into an error.
                Try
                    Directory.Delete(LTempDir, True)
                Catch ex As Exception
                End Try

                ' With konf.VBool2 on, a send error alone is enough to build the full description.
                ' Either way, the company name, the recipient and the send error are put in front
                ' of any collected errors. VB's And and Or evaluate both sides here.
                If (konf.VBool2 And SendEmailBledyOpis <> "") Or LOpisBledu <> "" Then
                    LOpisBledu = "Firma: " & KhNazwa & ", Email: " & EmailDo & " Opis błedu wysyłki E-mail: " & SendEmailBledyOpis.Trim() & If(String.IsNullOrEmpty(LOpisBledu.Trim), "", " " & LOpisBledu)
                End If

                ' Any send error or collected error sets the shared flag, even when konf.VBool2 is
                ' off and nothing is shown or logged below.
                If SendEmailBledyOpis <> "" OrElse LOpisBledu <> "" Then
                    bWysylkaWystapilyBledy = True
                End If

                If LOpisBledu <> "" Then
                    bWysylkaWystapilyBledy = True
                    If Not CzyAutomat Then
                        blad("Wystąpił błąd podczas wysyłki " & InfoBlad & NewLine(1) & LOpisBledu, Nothing, Nothing, Nothing)
                    End If
                    LogFL.ZapiszLog("Wystąpił błąd podczas wysyłki " & InfoBlad & ". Opis błędu: " & LOpisBledu, True)
                End If
            Catch ex As Exception
                If Not CzyAutomat Then
                    blad("Wystąpił nieprzewidziany bład podczas wysyłki emaili: " & ex.Message, Nothing, Nothing, Nothing)
                End If
                LogFL.ZapiszLog("Wystąpił nieprzewidziany bład podczas wysyłki emaili: " & ex.Message, True)
                bWysylkaWystapilyBledy = True
            Finally
                'Połączenie do SQLa dla automatu
                If konf.VInt9 > 0 Then
                    Try
                        LSQLConn.Close()
                        LSQLConn.Dispose()
                        SqlClient.SqlConnection.ClearAllPools()
                    Catch ex As Exception
                    End Try
                End If
                Interlocked.Decrement(IloscWatkowEmail)
            End Try

        End Sub

        ''' <summary>
        ''' Writes a copy of the sent message to disk and returns an error description, or "" on
        ''' success. The layout depends on RodzajZapisuKataloguId. KatalogMiesieczny puts a loose
        ''' .eml file in KatalogZapisu\yyyyMM. KatalogDzienny puts it in KatalogZapisu\yyyyMM\dd.
        ''' ZipMiesieczny uses an entry in KatalogZapisu\yyyyMM.zip. Any other value uses an entry
        ''' in KatalogZapisu\yyyyMM\yyyyMMdd.zip. Everything runs under ZapisEmailLock, and
        ''' exceptions are caught and turned into the returned text.
        ''' </summary>
        Private Function ZapiszEmailKatalog(KatalogZapisu As String, Email As MimeKit.MimeMessage, EmailDo As String, NazwaPlikuKopii As String, ByVal KhSymbol As String, RodzajZapisuKataloguId As IdRodzajuZapisuEnum) As String
            Dim LOpisBledu As String = ""
            SyncLock ZapisEmailLock
                Dim rnd As New Random()
                ' A random 0–99 ms is added to every wait in this call, so waiting writers don't
                ' all retry at the same moment.
                Dim sleepRndval As Integer = rnd.Next(100)

                ' When konf.VInt9 is above zero, the call also waits on the shared ZapisujeZipTrwa
                ' flag before writing. The flag is set just after and cleared at the end, a path
                ' every run reaches because the Catch handles all exceptions.
                Do While konf.VInt9 > 0 AndAlso ZapisujeZipTrwa
                    Thread.Sleep(100 + sleepRndval)
                Loop

                ZapisujeZipTrwa = True

                Dim LPlikDoZapisu As String = ""
                Dim LKatDoZapisu As String = ""
                Dim LFilename As String = ""
                Dim LZapisPlikNazwa As String = ""
                Dim LZipName As String = ""
                Dim LEmailKop As MemoryStream

                ' Recipient text over 60 characters becomes its first 60 characters plus
                ' "_i_inne", 67 in total, which keeps the file name bounded.
                If EmailDo.Length > 60 Then
                    EmailDo = Strings.Left(EmailDo, 60) & "_i_inne"
                End If

                Try
                    If RodzajZapisuKataloguId <> IdRodzajuZapisuEnum.ZipMiesieczny Then
                        LKatDoZapisu = Path.Combine(KatalogZapisu, Date.Now.ToString("yyyyMM"))
                        If Not Directory.Exists(LKatDoZapisu) Then
                            Directory.CreateDirectory(LKatDoZapisu)
                        End If
                    Else
                        LKatDoZapisu = KatalogZapisu
                    End If

                    If RodzajZapisuKataloguId = IdRodzajuZapisuEnum.KatalogDzienny Then
                        LKatDoZapisu = Path.Combine(LKatDoZapisu, Date.Now.ToString("dd"))
                        If Not Directory.Exists(LKatDoZapisu) Then
                            Directory.CreateDirectory(LKatDoZapisu)
                        End If
                    End If

                    ' The name is built from the current date, the contractor symbol with spaces
                    ' turned into underscores, the recipients and NazwaPlikuKopii. Each part is
                    ' passed through ReplaceCharFileName.
                    LZapisPlikNazwa = Date.Now.ToString("yyyyMMdd") & "_" & ReplaceCharFileName(KhSymbol.Replace(" ", "_")) & "_" & ReplaceCharFileName(EmailDo) & "_" & ReplaceCharFileName(NazwaPlikuKopii)
                    LZipName = Path.Combine(LKatDoZapisu, Date.Now.ToString(If(RodzajZapisuKataloguId <> IdRodzajuZapisuEnum.ZipMiesieczny, "yyyyMMdd", "yyyyMM")) & ".zip")

                    If RodzajZapisuKataloguId = IdRodzajuZapisuEnum.KatalogMiesieczny Or RodzajZapisuKataloguId = IdRodzajuZapisuEnum.KatalogDzienny Then
                        ' UnikalnaNazwaPliku returns the path to write, or an empty string when no
                        ' free name is found. The empty result is reported instead of writing.
                        LFilename = UnikalnaNazwaPliku(Path.Combine(LKatDoZapisu, LZapisPlikNazwa & ".eml"))

                        If Not String.IsNullOrEmpty(LFilename) Then
                            Email.WriteTo(MimeKit.FormatOptions.Default, LFilename) 'zapisuje treść wiadomości
                        Else
                            LOpisBledu = "Błąd ustalenia unikalnej nazwy pliku do zapisu treści wiadomości"
                        End If
                    Else
                        'plik spakowany ZIP
                        If File.Exists(LZipName) Then
                            ' Waits for an exclusive open of an existing zip for up to 50 tries of
                            ' 200–299 ms, about 10–15 s in total. Opening for Update follows even
                            ' if the file is still busy, and a failure there lands in the Catch.
                            Dim i As Integer = 0
                            Do While IsFileInUse(LZipName) AndAlso i < 50
                                Thread.Sleep(200 + sleepRndval)
                                i += 1
                            Loop

                            Using lZip As Compression.ZipArchive = System.IO.Compression.ZipFile.Open(LZipName, System.IO.Compression.ZipArchiveMode.Update)
                                ' An existing archive may already hold an entry with this name, so
                                ' UnikalnaNazwaPlikuZIP picks a free one. A newly created archive
                                ' uses the plain name.
                                LFilename = UnikalnaNazwaPlikuZIP(LZapisPlikNazwa & ".eml", lZip)
                                Dim lZipFile As Compression.ZipArchiveEntry = lZip.CreateEntry(LFilename, Compression.CompressionLevel.Optimal)

                                Using lZipZrodloStream As Stream = lZipFile.Open()
                                    LEmailKop = New MemoryStream()
                                    ' The message is first serialized to memory, then rewound to
                                    ' the start and copied into the entry stream. Without the
                                    ' Seek, CopyTo would start at the end and copy nothing.
                                    Email.WriteTo(MimeKit.FormatOptions.Default, LEmailKop)
                                    LEmailKop.Seek(0, SeekOrigin.Begin)
                                    LEmailKop.CopyTo(lZipZrodloStream)
                                    LEmailKop.Close()
                                    LEmailKop.Dispose()
                                End Using
                            End Using

                        Else
                            Using lZip As Compression.ZipArchive = System.IO.Compression.ZipFile.Open(LZipName, System.IO.Compression.ZipArchiveMode.Create)
                                LFilename = LZapisPlikNazwa & ".eml"
                                Dim lZipFile As Compression.ZipArchiveEntry = lZip.CreateEntry(LFilename, Compression.CompressionLevel.Optimal)

                                Using lZipZrodloStream As Stream = lZipFile.Open()
                                    LEmailKop = New MemoryStream()
                                    Email.WriteTo(MimeKit.FormatOptions.Default, LEmailKop)
                                    LEmailKop.Seek(0, SeekOrigin.Begin)
                                    LEmailKop.CopyTo(lZipZrodloStream)
                                    LEmailKop.Close()
                                    LEmailKop.Dispose()
                                End Using
                            End Using
                        End If
                    End If
                Catch ex As Exception
                    LOpisBledu = "Błąd kopiowania plików do " & If(RodzajZapisuKataloguId = IdRodzajuZapisuEnum.KatalogMiesieczny Or RodzajZapisuKataloguId = IdRodzajuZapisuEnum.KatalogDzienny, "katalogu kopii maili. Katalog: " & LKatDoZapisu, "Pliku ZIP: " & LZipName) & " Unikalna nazwa pliku: " & LFilename & " Nazwa pliku załącznika: " & LPlikDoZapisu & " Opis błędu: " & ex.Message
                End Try

                ZapisujeZipTrwa = False
            End SyncLock

            Return LOpisBledu
        End Function

        ''' <summary>
        ''' Records a flag for one document in dbo.fl_Wartosc and returns True if the final command
        ''' succeeds. It returns False for a DokTyp with no flag group. DokTyp picks the flag group,
        ''' and an existing row for that group and object is updated, otherwise a new one is
        ''' inserted. The UPDATE comment always contains the send time and address, while the INSERT
        ''' one does so only when konfFS.VBool3 is set.
        ''' </summary>
        Private Function UstawFlage(DokTyp As Integer, DokId As Integer, FlagaId As Integer, Email As String, LSqlConn As SqlClient.SqlConnection) As Boolean
            Dim LImport = 0
            Dim LFlagaGrupa = 0

            Select Case DokTyp
                Case 1
                    LFlagaGrupa = 1 'Towary
                Case 2
                    LFlagaGrupa = 4 'Dok.Sprzedaży
                Case 6
                    LFlagaGrupa = 5 'Korekta Sprzedaży
                Case 11
                    LFlagaGrupa = 12 'WZ w konfiguracji
                Case 21
                    LFlagaGrupa = 6 'Paragony w konfiguracji
                Case 44
                    LFlagaGrupa = 16 'Kompensata Kosztowa
                    ' For type 44 the object id is stored negated, so document 1234 is looked up
                    ' and written as -1234.
                    DokId *= -1
            End Select

            If LFlagaGrupa = 0 Then
                Return False
            End If

            ' If the lookup fails or finds no row, LImport stays 0 and the INSERT path is taken.
            If Not sql_Select_Value(LSqlConn, True, LImport, "SELECT flw_IdObiektu FROM dbo.fl_Wartosc WHERE flw_IdGrupyFlag=" & LFlagaGrupa.ToString & " AND flw_IdObiektu=" & DokId.ToString, "flw_IdObiektu", Nothing, Nothing, 1500, Nothing) Then
                LImport = 0
            End If

            Dim LCmdText As String
            Dim sqlParams(0) As SqlClient.SqlParameter
            ' A found row returns its own flw_IdObiektu, which is non-zero, so that result selects
            ' the UPDATE branch.
            If LImport <> 0 Then
                LCmdText = "UPDATE dbo.fl_Wartosc SET flw_IdFlagi=" & FlagaId.ToString & ", flw_IdUzytkownika=" & Myconn.GTUserId.ToString & ", flw_CzasOstatniejZmiany=GETDATE(), flw_Komentarz=@KOM"
                LCmdText &= " WHERE flw_IdGrupyFlag=" & LFlagaGrupa.ToString & " AND flw_IdObiektu=" & DokId.ToString
                sqlParams(0) = New SqlClient.SqlParameter("@KOM", "Wysłano: " & dt2str(Date.Now, Daty2StrEnum.DT2StrPolskaCzas) & " Email: " & Email) With {.SqlDbType = SqlDbType.NVarChar}
            Else
                LCmdText = "INSERT INTO dbo.fl_Wartosc (flw_IdGrupyFlag,flw_TypObiektu,flw_IdObiektu,flw_IdFlagi,flw_Komentarz,flw_IdUzytkownika,flw_CzasOstatniejZmiany) VALUES (" & LFlagaGrupa.ToString & ",0," & DokId.ToString & "," & FlagaId.ToString
                LCmdText &= ",@KOM," & Myconn.GTUserId.ToString & ",GETDATE())"
                sqlParams(0) = New SqlClient.SqlParameter("@KOM", If(konfFS.VBool3, "Wysłano: " & dt2str(Date.Now, Daty2StrEnum.DT2StrPolskaCzas) & " Email: " & Email, "")) With {.SqlDbType = SqlDbType.NVarChar}
            End If

            Return sql_Exec(LSqlConn, True, LCmdText, Nothing, Nothing, sqlParams, 1500)
        End Function

        ''' <summary>
        ''' Returns True only when an existing file cannot be opened for exclusive read and write,
        ''' which shows up as an IOException. A missing file counts as not in use, and other
        ''' exception types go to the caller.
        ''' </summary>
        Private Function IsFileInUse(filename As String) As Boolean
            Dim LInUse As Boolean = False
            Try
                If File.Exists(filename) Then
                    Dim stream As FileStream = File.Open(filename, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    stream.Close()
                End If
            Catch ex As IOException
                LInUse = True
            End Try
            Return LInUse
        End Function

    End Class
End Class
