' Sends batches of notification emails for the rows of the form's DTDok table, and provides
' helpers that stamp watermark text onto a PDF and send one message over SMTP with MailKit.
' WysylkaPowiadomien resolves the email accounts and sort order for the message kind, then groups
' rows into cDokumWysylka batches keyed by payer, HTML template and account. It then opens a
' sending session, logs into Sfera when needed, and hands each batch to WysylkaPotwierdzenia. In
' multithreaded mode it waits for the worker threads and drops the rows that were sent. Whenever a
' session was attempted, it is closed whether or not sending succeeded. PrzerwijWysylke, set by
' the abort button, and the thread counters and result bag are form-level state shared with the
' sending code.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MimeKit
Imports Wspolne_RALSAZA
Imports ObviRio.JR.Utils.GUI.Forms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Function WysylkaPowiadomien(CzyAutomat As Boolean, RodzajWysylki As IdWiadomosciEnum, DataWys As Date, WybranyWzorzecHTMLId As Integer) As Boolean

        ' Id of the default email account; it is the last fallback when neither the template nor
        ' the message kind names an account.
        Dim DefaultKontoEmailId As Integer
        ' Account configured for this message kind. A negative value means none is configured, and
        ' it is replaced by the default at the check after the Select.
        Dim DatPowiadImpl As Integer
        Dim WynikBool As Boolean = True

        Dim DTPom As New DataTable

        Dim EmailKontaKonf As New KontoEmailKonfiguracja(Myconn.SqlConn, 42, 0, Nothing)
        Dim LThRunSenEmailName As New List(Of Threading.Thread)

        ' A negative id means no default account exists, so the method stops before reading DTDok
        ' or opening a session.
        DefaultKontoEmailId = EmailKontaKonf.DomyslnyEmailKonfId(Nothing)
        If DefaultKontoEmailId < 0 Then
            ' CzyAutomat suppresses every dialog in this method, but the log entry is written in
            ' both modes.
            If Not CzyAutomat Then
                Wspolne_RALSAZA.blad("Nie ustalono domyślnego konta Email do wysyłki", Nothing, Nothing, Nothing)
            End If
            LogFL.ZapiszLog("Nie ustalono domyślnego konta Email do wysyłki", True)
            Return False
        End If

        ' Name of the column whose value is passed to ZkDoFS; the receivables kinds use the
        ' automatic document id instead of dok_id.
        Dim KolDok As String = "dok_id"

        Dim txt_m2 As String = ""
        Dim StrOrderBy As String = ""
        ' Set only for InfoFS from konfFS.VBool10. When True, it disables merging of several
        ' documents into one email for every template.
        Dim MoznaLaczycCzyNieOkreslone As Boolean = False

        Select Case RodzajWysylki

            ' 1- " Informacja o wysyłanym dokumencie Subiekt GT - FV/FVM/PAI/FVK
            Case IdWiadomosciEnum.InfoFS

                StrOrderBy = "Data,MagId,dok_Typ,Nr"
                txt_m2 = "dokumentów Sprzedaży FS/KFS/PAi/WZ"
                KolDok = "dok_id"
                DatPowiadImpl = konf.VInt1
                MoznaLaczycCzyNieOkreslone = konfFS.VBool10

            ' 2 - Informacja o swoich należnościach z Subiekt GT"
            Case IdWiadomosciEnum.InfoNal

                StrOrderBy = "Termin"
                txt_m2 = "informacji o należnościach"
                KolDok = "nzf_IdDokumentAuto"
                DatPowiadImpl = konfNal.VInt3

            ' 3 - Wezwanie do zapłaty
            Case IdWiadomosciEnum.WezwanieEmail

                StrOrderBy = "Termin"
                txt_m2 = "wezwań do zapłaty"
                KolDok = "nzf_IdDokumentAuto"
                DatPowiadImpl = konf.VInt6

            ' 4 - Informacyjne                    
            Case IdWiadomosciEnum.Mailing

                StrOrderBy = "Symbol"
                txt_m2 = "informacji do klientów/Mailing"
                KolDok = "dok_id"
                DatPowiadImpl = konfMailing.VInt1

            Case Else
                If Not CzyAutomat Then
                    Wspolne_RALSAZA.blad("Błedny rodzaj wysyłki", Nothing, Nothing, Nothing)
                End If
                LogFL.ZapiszLog("BŁĄD !! Błedny rodzaj wysyłki", True)
                Return False
        End Select

        ' Example: with konf.VInt1 = -1 and a default account 5, InfoFS messages without a
        ' template account go out from account 5.
        If DatPowiadImpl < 0 Then
            DatPowiadImpl = DefaultKontoEmailId
        End If

        Dim wzorzec_HtmlId As Integer
        Dim KontoEmailId As Integer
        Dim KH_Id As Integer
        Dim MoznaLaczycWzorzec As Boolean
        Dim Rw As DataRow

        Dim LstDokumentySpr As New List(Of cDokumWysylka)
        Dim DokSprWys As cDokumWysylka
        Dim Lista_rDoc As List(Of DataRow)
        Dim ArrDataRow() As DataRow
        Dim bLaczycDokument As Boolean
        Dim bNowy As Boolean

        ' An empty filter returns every row, sorted by StrOrderBy. Batches are built in this
        ' order, so the document ids inside each batch follow it too.
        For Each Rw In DTDok.Select("", StrOrderBy)
            KH_Id = Rw("PlatnikId")

            ' A template chosen by the caller (id > 0) overrides the per-row eml_WzorzecId for all
            ' rows.
            If WybranyWzorzecHTMLId > 0 Then
                wzorzec_HtmlId = WybranyWzorzecHTMLId
            Else
                wzorzec_HtmlId = Rw("eml_WzorzecId")
            End If

            ' The returned object only carries the template's account and merge flag. It is
            ' cleared right after, so the Nothing check below creates a fresh batch whenever
            ' merging is off.
            DokSprWys = KontoEmailWzorcaWysylki(wzorzec_HtmlId)
            KontoEmailId = DokSprWys.KontoEmailId
            MoznaLaczycWzorzec = DokSprWys.MoznaLaczyc
            DokSprWys = Nothing

            ' Brak przydzielonego konta, biorę domyślne dla wysyłki
            If KontoEmailId < 0 Then
                KontoEmailId = DatPowiadImpl
            End If

            ' For every kind except Mailing, a non-null key value gets a DokumZK text from ZkDoFS,
            ' written back into the DTDok row. Mailing rows and null keys get an empty string.
            If Not IsDBNull(Rw(KolDok)) AndAlso Not RodzajWysylki = IdWiadomosciEnum.Mailing Then
                Rw("DokumZK") = ZkDoFS(Rw(KolDok))
            Else
                Rw("DokumZK") = ""
            End If

            bNowy = False

            ' Merging happens only when the template allows it and the InfoFS flag is not set.
            ' Example: a template flag of True with konfFS.VBool10 = True gives False, so each
            ' document gets its own email.
            bLaczycDokument = (Not MoznaLaczycCzyNieOkreslone = True) AndAlso MoznaLaczycWzorzec

            If bLaczycDokument Then
                ' Only a batch with the same payer, template and account can take this row. A
                ' difference in any of the three starts a separate batch.
                DokSprWys = LstDokumentySpr.Find(Function(s) (s.KhId = KH_Id) AndAlso (s.WzorzecHtmlId = wzorzec_HtmlId) AndAlso (s.KontoEmailId = KontoEmailId))
            End If

            If DokSprWys Is Nothing Then
                DokSprWys = New cDokumWysylka

                bNowy = True
                DokSprWys.MoznaLaczyc = (Not MoznaLaczycCzyNieOkreslone = True) AndAlso MoznaLaczycWzorzec

                DokSprWys.KhId = KH_Id
                DokSprWys.KontoEmailId = KontoEmailId
                DokSprWys.WzorzecHtmlId = wzorzec_HtmlId

            End If

            ' The batch always stores dok_id, even when KolDok names another column, because the
            ' rows are found again later by dok_id.
            DokSprWys.DokumentId.Add(Rw("dok_id"))
            ' Only a new batch is appended; a batch found by Find is already in the list and was
            ' extended in place.
            If bNowy Then LstDokumentySpr.Add(DokSprWys)

        Next

        ' The abort flag is cleared before the abort button is shown, so an earlier abort does not
        ' stop this run.
        PrzerwijWysylke = False

        ' An empty DTDok yields no batches. The method then returns before any session is created,
        ' so no session close is needed.
        If LstDokumentySpr.Count = 0 Then
            If Not CzyAutomat Then
                Wspolne_RALSAZA.blad("Brak dokumentów do wysyłki", Nothing, Nothing, Nothing)
            End If
            LogFL.ZapiszLog("Brak dokumentów do wysyłki", False)
            Return False
        End If

        ' A True result here means a sending run of this kind is already in progress, and this
        ' call then does nothing more.
        If SprawdzCzyTrwaWysylka(CzyAutomat, RodzajWysylki) Then
            Return False
        End If

        ' A failed session does not return at once. WynikBool = False skips the Sfera login and
        ' the sending block, but the session close and UI reset below still run.
        If Not pSesjaId.UtworzSesje(RodzajWysylki, Myconn.GTUserId) Then
            If Not CzyAutomat Then
                Wspolne_RALSAZA.blad("Nie udało się utworzyć zapisu sesji wysyłki", Nothing, Nothing, Nothing)
            End If
            LogFL.ZapiszLog("Nie udało się utworzyć zapisu sesji wysyłki", True)
            WynikBool = False
        End If

        Dim SS_Txt As String = ""

        ' The progress bar counts batches, not documents: one step per email group.
        If Not CzyAutomat Then
            pg1.Value = 0
            pg1.Visible = True
            SS_Txt = lb_Status.Text
            bt_przerwij_wysylke.Visible = True
            Application.DoEvents()
            pg1.Maximum = LstDokumentySpr.Count
            pg1.Minimum = 0
            pg1.Step = 1
        End If

        ' AndAlso binds tighter than OrElse, so Sfera is needed always for InfoFS, for InfoNal
        ' only with konf.VBool6, for WezwanieEmail only with konf.VBool7, and never for Mailing.
        If RodzajWysylki = IdWiadomosciEnum.InfoFS _
            OrElse RodzajWysylki = IdWiadomosciEnum.InfoNal AndAlso konf.VBool6 _
            OrElse RodzajWysylki = IdWiadomosciEnum.WezwanieEmail AndAlso konf.VBool7 Then

            If Not CzyAutomat Then
                lb_Status.Text = "Logowanie do Sfera Subiekt GT"
                Refresh()
                Application.DoEvents()
            End If

            ' Sfera is started only if WynikBool is still True, and the sending block below runs only if both succeeded.
            WynikBool = WynikBool AndAlso SferaStart()

            If Not CzyAutomat Then
                Application.DoEvents()
            End If
        End If

        Dim WszystkoOK As String
        Dim strError As String = ""

        If WynikBool Then

            ' These form-level values are reset before sending, because the sending code reports
            ' into them. LDokIdPoprawnaWysylka is a concurrent bag, so several threads can add to
            ' it.
            IloscWatkowEmail = 0
            strError = ""
            ZapisujeZipTrwa = False
            bWysylkaWystapilyBledy = False
            LDokIdPoprawnaWysylka = New Concurrent.ConcurrentBag(Of Integer)

            For Each DokSprWys In LstDokumentySpr
                Lista_rDoc = New List(Of DataRow)

                For Each id As Integer In DokSprWys.DokumentId
                    ' Rows are looked up again by id; an id with no matching row is skipped, and a
                    ' batch whose rows are all gone is passed as an empty array.
                    ArrDataRow = DTDok.Select("dok_Id=" & id.ToString)
                    If ArrDataRow.Length > 0 Then
                        Lista_rDoc.Add(ArrDataRow(0))
                    End If
                Next

                ' A non-empty result is an error description. The first argument is True in
                ' automatic or multithreaded mode. LThRunSenEmailName collects the threads that
                ' the wait loop below polls.
                WszystkoOK = WysylkaPotwierdzenia(CzyAutomat Or konf.VInt9 > 0, txt_m2, Lista_rDoc.ToArray, RodzajWysylki, DataWys, "", "", "", "", "", "", -1, "", False, "", KontoEmailKonfiguracja.RodzajSzyfrowania.Brak, DokSprWys.WzorzecHtmlId, konfMailing.VBool4, DokSprWys.KontoEmailId, LThRunSenEmailName, Nothing)

                If Not String.IsNullOrEmpty(WszystkoOK) Then
                    ' In single-thread interactive mode each failure is shown at once. In
                    ' multithreaded interactive mode the errors are collected per document into
                    ' strError and shown once at the end. A failed batch sets WynikBool False, but
                    ' the loop continues with the next batch.
                    If Not CzyAutomat AndAlso konf.VInt9 = 0 Then
                        blad("Wystąpił błąd podczas wysyłki " & txt_m2 & Environment.NewLine & WszystkoOK, Nothing, Nothing, Nothing)
                    End If
                    If Not CzyAutomat AndAlso konf.VInt9 > 0 Then
                        For Each Rw In Lista_rDoc
                            strError += Rw("Dokum") & " " & WszystkoOK & NewLine(1)
                        Next
                    End If
                    bWysylkaWystapilyBledy = True
                    LogFL.ZapiszLog("Wystąpił błąd podczas wysyłki " & txt_m2 & ". Opis błędu:      " & WszystkoOK, True)
                    WynikBool = False
                End If

                ' The abort flag is read only in interactive mode, after a whole batch; threads
                ' already started are not stopped by it.
                If Not CzyAutomat Then
                    pg1.PerformStep()
                    SS1.Refresh()
                    Application.DoEvents()
                    If PrzerwijWysylke Then
                        Exit For
                    End If
                End If
            Next

            ' Jeżeli email i wielowątkowość to sprawdzanie w pętli czy wszystkie wytątki się zakończyły
            If konf.VInt9 > 0 Then

                ' Counts the threads still alive; any exception while counting is ignored, leaving
                ' the count reached so far.
                Dim licz_icz As Integer = 0

                Try
                    LThRunSenEmailName.ForEach(Sub(Th As Threading.Thread)
                                                   If Th.IsAlive Then licz_icz += 1
                                               End Sub)
                Catch ex As Exception
                End Try

                ' Polls every 200 ms until no thread is alive. The status label is rewritten only
                ' when IloscWatkowEmail changes, so the UI is not refreshed on every pass.
                Dim TempIloscWatkow = licz_icz
                While licz_icz > 0

                    If Not CzyAutomat Then
                        Try
                            If Not TempIloscWatkow = IloscWatkowEmail Then
                                TempIloscWatkow = IloscWatkowEmail
                                lb_Status.Text = "Kończenie wysyłki Emaili. Pozostało wątków: " & IloscWatkowEmail.ToString
                                Panel_DokuData.Refresh()
                                SS1.Refresh()
                                Application.DoEvents()
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    Threading.Thread.Sleep(200)

                    Try
                        licz_icz = 0
                        LThRunSenEmailName.ForEach(Sub(Th As Threading.Thread)
                                                       If Th.IsAlive Then licz_icz += 1
                                                   End Sub)
                    Catch ex As Exception
                    End Try

                End While

                ' Usunięcie z dtDok pozycji które zostały poprawnie wysłane 
                For Each id As Integer In LDokIdPoprawnaWysylka
                    ' Exit For follows the removal at once, because removing from DTDok.Rows while
                    ' its For Each keeps going would break the enumeration.
                    For Each wri As DataRow In DTDok.Rows
                        ' Compares the column value with the Integer id through late binding; only
                        ' the first matching row is removed per id.
                        If wri("dok_id") = id Then
                            DTDok.Rows.Remove(wri)
                            Exit For
                        End If
                    Next
                Next

                ' Only in multithreaded mode are sent rows removed here, so in single-thread mode
                ' DTDok keeps all rows after this method.
                Application.DoEvents()
            End If

            ' Same condition as the login, so ZamknijSfera runs only after the sending block,
            ' which needs SferaStart to have returned True.
            If RodzajWysylki = IdWiadomosciEnum.InfoFS _
                OrElse RodzajWysylki = IdWiadomosciEnum.InfoNal AndAlso konf.VBool6 _
                OrElse RodzajWysylki = IdWiadomosciEnum.WezwanieEmail AndAlso konf.VBool7 Then

                ZamknijSfera()
            End If

            ' The combined error dialog appears only in multithreaded interactive mode; the tags
            ' in the text are FlexibleMessageBox markup for centering, bold and line breaks.
            If bWysylkaWystapilyBledy AndAlso konf.VInt9 > 0 AndAlso Not CzyAutomat Then
                If Not String.IsNullOrEmpty(strError) Then
                    FlexibleMessageBox.Show("<c><b>Błędy które wystąpiły podczas wysyłki:</b><cr></c><cr>" & strError & "<cr><cr><c><b>Proszę również przejrzeć log wysyłki<b>", "Uwaga wystąpiły błędy", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Wspolne_RALSAZA.blad("Wystąpiły błędy podczas wysyłki. Proszę przejrzeć log", Nothing, Nothing, Nothing)
                End If
            End If
        End If

        ' Zamknięcie sesji wysyłki
        If Not pSesjaId.ZamknijSesje() Then
            ' The session close runs on every path that got past the duplicate-run check,
            ' including a failed session creation.
            If Not CzyAutomat Then
                Wspolne_RALSAZA.blad("Nie udało się zamknąć sesji wysyłki. Może być problem z wysyłką danych, do czasu ponownego uruchomienia programu", Nothing, Nothing, Nothing)
            End If
            LogFL.ZapiszLog("Nie udało się zamknąć sesji wysyłki", True)
            WynikBool = False
        End If

        ' Restores the status text saved before sending and hides the progress bar and abort
        ' button.
        If Not CzyAutomat Then
            pg1.Value = 0
            pg1.Visible = False
            lb_Status.Text = SS_Txt
            bt_przerwij_wysylke.Visible = False
        End If

        ' True only if the session was created and closed, Sfera started when needed, and every
        ' batch returned no error.
        Return WynikBool

    End Function


    ''' <summary>
    ''' TopMost brings the form to the front for the question. The flag it sets is read by the
    ''' sending loop after the current batch finishes.
    ''' </summary>
    Private Sub bt_przerwij_wysylke_Click(sender As Object, e As EventArgs) Handles bt_przerwij_wysylke.Click
        Me.TopMost = True
        Application.DoEvents()
        If MsgBox("Czy przerwać wysyłkę dokumentów ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Przerwanie wysyłki") = MsgBoxResult.Yes Then
            PrzerwijWysylke = True
        End If
        Me.TopMost = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Closes the shared connection and clears all SqlClient pools, ignoring errors. The End
    ''' statement then stops the process at once, without closing forms or running Dispose.
    ''' </summary>
    Private Sub bt_koniec_Click(sender As Object, e As EventArgs) Handles bt_koniec.Click
        Application.DoEvents()
        Try
            Myconn.SqlConn.Close()
            SqlConnection.ClearAllPools()
        Catch ex As Exception
        End Try
        Application.DoEvents()
        End
    End Sub

    ''' <summary>
    ''' Writes every page with centred, rotated, semi-transparent text lines into a temporary PDF,
    ''' then replaces the source file with it. Returns an empty string on success or the exception
    ''' message on failure.
    ''' </summary>
    Public Function PDFAddWatermarkText(sourceFile As String, watermarkText As String(), Optional watermarkFont As iTextSharp.text.pdf.BaseFont = Nothing, Optional watermarkFontSize As Single = 48.0F, Optional watermarkFontColor As iTextSharp.text.BaseColor = Nothing, Optional watermarkFontOpacity As Single = 0.3F, Optional watermarkRotation As Single = 45.0F) As String

        Dim Wynik As String = ""
        Dim reader As iTextSharp.text.pdf.PdfReader = Nothing
        Dim stamper As iTextSharp.text.pdf.PdfStamper = Nothing
        Dim gstate As iTextSharp.text.pdf.PdfGState = Nothing
        Dim underlay As iTextSharp.text.pdf.PdfContentByte = Nothing
        Dim rect As iTextSharp.text.Rectangle = Nothing
        Dim currentY As Single = 0
        Dim offset As Single = 0
        Dim pageCount As Integer = 0
        Dim tempFile As String = ""
        Dim fs As FileStream = Nothing

        ' The temporary file gets a GUID name in the source file's own folder, so it cannot clash
        ' with an existing file there.
        tempFile = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(sourceFile)), Guid.NewGuid().ToString() & ".pdf")

        Try
            reader = New iTextSharp.text.pdf.PdfReader(sourceFile)
            ' The first page's size, with its rotation, is used to centre the text on every page.
            ' Pages of a different size get the same coordinates.
            rect = reader.GetPageSizeWithRotation(1)
            fs = New FileStream(tempFile, FileMode.Create)
            stamper = New iTextSharp.text.pdf.PdfStamper(reader, fs)

            If watermarkFont Is Nothing Then
                ' Default font is Helvetica with the Cp1250 encoding, created with the embedding
                ' flag set. The default colour is blue.
                watermarkFont = iTextSharp.text.pdf.BaseFont.CreateFont("Helvetica", "Cp1250", True)
            End If

            If watermarkFontColor Is Nothing Then
                watermarkFontColor = iTextSharp.text.BaseColor.BLUE
            End If

            ' One graphics state sets both fill and stroke opacity; the default 0.3 keeps page
            ' content visible under the text.
            gstate = New iTextSharp.text.pdf.PdfGState With {.FillOpacity = watermarkFontOpacity, .StrokeOpacity = watermarkFontOpacity}

            pageCount = reader.NumberOfPages

            For i As Integer = 1 To pageCount
                ' GetOverContent draws above the existing page content, despite the variable name.
                underlay = stamper.GetOverContent(i)
                With underlay
                    .SaveState()
                    .SetGState(gstate)
                    .SetColorFill(watermarkFontColor)
                    .BeginText()
                    .SetFontAndSize(watermarkFont, watermarkFontSize)
                    .SetTextMatrix(30, 30)

                    If watermarkText.Length > 1 Then
                        ' Centres the block of lines vertically. Example: height 842, size 48 and
                        ' two lines give currentY = 421 + 48 = 469.
                        currentY = rect.Height / 2 + watermarkFontSize * watermarkText.Length / 2
                    Else
                        currentY = rect.Height / 2
                    End If

                    For ii As Integer = 0 To watermarkText.Length - 1
                        If ii > 0 Then
                            offset = ii * watermarkFontSize + watermarkFontSize / 4 * ii
                        Else
                            offset = 0
                        End If

                        ' Alignment 1 centres each line on the page's horizontal midpoint, and the
                        ' rotation is in degrees. The earlier SetTextMatrix has no effect on where
                        ' these lines land.
                        .ShowTextAligned(1, watermarkText(ii), rect.Width / 2, currentY - offset, watermarkRotation)
                    Next

                    .EndText()
                    .RestoreState()
                End With
            Next

            ' Closing the stamper writes the output into fs. The source file is deleted and
            ' replaced only after both objects are closed.
            stamper.Close()
            reader.Close()
            reader.Dispose()
            stamper.Dispose()

            Threading.Thread.Sleep(2000)
            File.Delete(sourceFile)
            Threading.Thread.Sleep(500)
            File.Move(tempFile, sourceFile)
        Catch ex As Exception
            ' On failure the source is left as it was. The temporary file is deleted only while
            ' the source still exists, so if the error came after the delete, the watermarked copy
            ' is kept.
            Wynik = ex.Message
            Try
                If stamper IsNot Nothing Then stamper.Close()
            Catch
            End Try
            Try
                If reader IsNot Nothing Then reader.Close()
                If fs IsNot Nothing Then fs.Dispose()
                If File.Exists(sourceFile) AndAlso File.Exists(tempFile) Then File.Delete(tempFile)
            Catch
            End Try
        End Try

        Return Wynik
    End Function

    ''' <summary>
    ''' Builds a MimeMessage and sends it in one connection. It returns the message on success; on
    ''' any failure it returns Nothing and puts the reason in WynikOperacji.
    ''' </summary>
    Public Shared Function SendEmailMK(ByRef WynikOperacji As String, Email_From As String, Email_To As String, Email_Login As String, Email_Pass As String, Email_SMTP As String, Email_Subject As String, Email_Body As String, Optional Port As Integer = 587, Optional Attachments As List(Of String) = Nothing, Optional HTML As Boolean = False, Optional SSL As Integer = 0, Optional Email_CC As String = "", Optional Email_BCC As String = "", Optional Email_ReadConfirmation As String = "", Optional Email_EmbeddedImagesHTML As Boolean = False, Optional Email_HighPriority As Boolean = False, Optional Email_Xmailer As String = "", Optional oAuthAccessToken As String = "") As MimeMessage

        ' modyfikacja z wykorzystaniem MailKit

        Dim message As New MimeMessage()
        Dim builder As New BodyBuilder()
        Dim bodypart As MimeEntity
        Dim Client As New SmtpClient()
        Dim ssl_mk As SecureSocketOptions
        Dim oauth2 As SaslMechanismOAuth2
        Dim ct As ContentType

        Dim Email_From_name As String = ""

        WynikOperacji = ""

        ' SSL codes: 0 none, 1 automatic, 2 TLS on connect, 3 STARTTLS. Any other value means
        ' none.
        Select Case SSL
            Case 0
                ssl_mk = SecureSocketOptions.None
            Case 1
                ssl_mk = SecureSocketOptions.Auto
            Case 2
                ssl_mk = SecureSocketOptions.SslOnConnect
            Case 3
                ssl_mk = SecureSocketOptions.StartTls
            Case Else
                ssl_mk = SecureSocketOptions.None
        End Select

        Try

            ' A sender written as name plus bracketed part is split. The side containing @ becomes
            ' the address, with spaces removed; the other side, trimmed, becomes the display name.
            ' If both or neither side has @, or > comes before <, nothing is sent.
            If Email_From.Contains("<") AndAlso Email_From.Contains(">") Then
                Dim pom As Boolean = False


                Dim startindex As Integer = Email_From.IndexOf("<")
                Dim endindex As Integer = Email_From.IndexOf(">")

                If startindex < endindex Then

                    Dim email_X As String = Email_From.Substring(startindex + 1, endindex - startindex - 1)

                    ' Remove cuts the bracketed text together with both brackets, leaving only the
                    ' outside part.
                    Dim email_NAME_X As String = Email_From.Remove(startindex, endindex - startindex + 1)

                    If email_NAME_X.Contains("@") AndAlso Not (email_X.Contains("@")) Then
                        'jest ok
                        Email_From = email_NAME_X.Replace(" ", "")
                        Email_From_name = email_X.Trim
                        pom = True
                    End If

                    If pom = False AndAlso Not (email_NAME_X.Contains("@")) AndAlso email_X.Contains("@") Then
                        'jest ok
                        Email_From = email_X.Replace(" ", "")
                        Email_From_name = email_NAME_X.Trim
                        pom = True
                    End If

                End If

                If pom = False Then
                    WynikOperacji = "Błedny adres Email wysyłki od kogo: " & Email_From
                    Return Nothing
                End If

            End If


            ' Semicolons and commas both separate recipients. All spaces are removed before
            ' splitting, so "a; b" gives two entries.
            Dim tablica_Email_To As String() = Wspolne_RALSAZA.EmailAddresOnlyWhitoutDescription(Email_To.Replace(";", ",").Replace(" ", "").Split(","))
            Dim tablica_Email_CC As String()
            Dim tablica_Email_BCC As String()

            If String.IsNullOrEmpty(Email_CC) Then
                tablica_Email_CC = Nothing
            Else
                tablica_Email_CC = Wspolne_RALSAZA.EmailAddresOnlyWhitoutDescription(Email_CC.Replace(";", ",").Replace(" ", "").Split(","))
            End If

            If String.IsNullOrEmpty(Email_BCC) Then
                tablica_Email_BCC = Nothing
            Else
                tablica_Email_BCC = Wspolne_RALSAZA.EmailAddresOnlyWhitoutDescription(Email_BCC.Replace(";", ",").Replace(" ", "").Split(","))
            End If

            If Email_From_name.Length > 0 Then
                message.From.Add(New MailboxAddress(Email_From_name, Email_From))
            Else
                message.From.Add(MailboxAddress.Parse(Email_From))
            End If

            ' Entries that are empty or lack @ are skipped without an error.
            For Each Eml As String In tablica_Email_To
                If Not String.IsNullOrEmpty(Eml) AndAlso Eml.Contains("@") Then
                    message.To.Add(MailboxAddress.Parse(Eml.Trim))
                End If
            Next

            If tablica_Email_CC IsNot Nothing Then
                For Each Eml As String In tablica_Email_CC
                    If Not String.IsNullOrEmpty(Eml) AndAlso Eml.Contains("@") Then
                        message.Cc.Add(MailboxAddress.Parse(Eml.Trim))
                    End If
                Next
            End If

            If tablica_Email_BCC IsNot Nothing Then
                For Each Eml As String In tablica_Email_BCC
                    If Not String.IsNullOrEmpty(Eml) AndAlso Eml.Contains("@") Then
                        message.Bcc.Add(MailboxAddress.Parse(Eml.Trim))
                    End If
                Next
            End If

            ' Urgent priority is the only non-default priority this method sets.
            If Email_HighPriority Then
                message.Priority = MessagePriority.Urgent
            End If

            message.Subject = Email_Subject


            ' body 

            ' rozpoznawanie obrazków osadzonych w HTML
            If HTML And Email_EmbeddedImagesHTML Then

                'http://www.regextester.com/22

                Dim matches As RegularExpressions.MatchCollection = RegularExpressions.Regex.Matches(Email_Body, "<img[^>]*?src\s*=\s*([""']?[^'"">]+?['""])[^>]*?>", RegularExpressions.RegexOptions.IgnoreCase Or RegularExpressions.RegexOptions.Multiline Or RegularExpressions.RegexOptions.IgnorePatternWhitespace)

                ' Group 1 holds the src value with its closing quote. Each image is handled in its
                ' own Try, so a failure leaves that img tag unchanged.
                For Each match As Match In matches
                    Try
                        If match.Groups.Count > 1 Then

                            Dim Txt As String = match.Groups(1).Value

                            ' Quotes are stripped from both ends, so the path is tested without
                            ' them.
                            Txt = Txt.Trim(Chr(34), "'"c)

                            bodypart = Nothing

                            ' http and https sources are downloaded into memory. The Content-Type
                            ' header is split on /, e.g. image and png; a header without a slash
                            ' gives application/octet-stream.
                            If Txt.Length > 4 AndAlso Strings.Left(Txt, 4).ToLower = "http" Then
                                ' pobranie pliku obrazka jako załącznika
                                Dim LogoFromURL As Net.WebClient = New System.Net.WebClient
                                Dim imageBytes As Byte() = LogoFromURL.DownloadData(Txt)
                                Dim tem_ms_img As New MemoryStream(imageBytes)

                                Dim ps As String()

                                ps = LogoFromURL.ResponseHeaders("Content-Type").Split("/")

                                If ps.Length < 2 Then
                                    ct = New ContentType("application", "octet-stream")
                                Else
                                    ct = New ContentType(ps(0), ps(1))
                                End If

                                Dim lastpart As String

                                Try
                                    ' The resource name is the last segment of the URL; when it is
                                    ' empty or cannot be read, a fixed name is used.
                                    lastpart = Path.GetFileName(Txt)
                                Catch ex As Exception
                                    lastpart = "image"
                                End Try

                                If String.IsNullOrEmpty(lastpart) Then lastpart = "Image"

                                bodypart = builder.LinkedResources.Add(lastpart, tem_ms_img, ct)

                                'https://www.taisentech.com/how-to-send-inline-images-in-the-emails-using-mailkit/

                            ElseIf Txt.Length > 7 AndAlso Strings.Left(Txt, 7).ToLower = "file://" Then
                                If File.Exists(Txt.Substring(7)) Then

                                    Txt = Txt.Substring(7)

                                    bodypart = builder.LinkedResources.Add(Txt)
                                End If
                            Else

                                ' Any other source is treated as a local path; if no such file
                                ' exists, the tag is left unchanged.
                                If File.Exists(Txt) Then
                                    bodypart = builder.LinkedResources.Add(Txt)
                                End If
                            End If


                            If bodypart IsNot Nothing Then
                                ' The resource gets a generated Content-ID. Every occurrence of
                                ' the original quoted src text in the body is replaced with a
                                ' single-quoted cid: reference.
                                bodypart.ContentId = MimeKit.Utils.MimeUtils.GenerateMessageId()
                                Txt = $"'cid:{bodypart.ContentId}'"
                                Email_Body = Email_Body.Replace(match.Groups(1).Value, Txt)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next

                builder.HtmlBody = Email_Body
            Else
                If HTML Then
                    builder.HtmlBody = Email_Body
                Else
                    builder.TextBody = Email_Body
                End If
            End If

            ' załączniki plików 

            If Attachments IsNot Nothing Then
                For Each Plik As String In Attachments
                    ' Attachments are added by path. A path that cannot be read throws, which ends
                    ' in the Catch below, and no mail is sent.
                    builder.Attachments.Add(Plik)
                Next
            End If

            ' Disposition-Notification-To asks the recipient's mail client to send a read receipt
            ' to the given address.
            If Not String.IsNullOrEmpty(Email_ReadConfirmation.Trim) Then ' Potwierdzenie odczytania 
                message.Headers.Add(New Header("Disposition-Notification-To", Email_ReadConfirmation.Trim))
            End If

            If Not String.IsNullOrEmpty(Email_Xmailer.Trim) Then
                message.Headers.Add(New Header("X-Mailer", Email_Xmailer.Trim))
            End If

            ' przypisanie zawartości body do wiadomości 
            message.Body = builder.ToMessageBody()

            ' wysyłka 

            Client.CheckCertificateRevocation = False

            ' A server certificate is accepted only when it has no policy errors; revocation
            ' checking is switched off just above.
            Client.ServerCertificateValidationCallback = Function(nadawca, certyfikat, lancuch, bledyCertyfikatu) bledyCertyfikatu = Net.Security.SslPolicyErrors.None

            Client.Connect(Email_SMTP, Port, ssl_mk)

            ' An OAuth token takes precedence over the password. Without a token, login happens
            ' only if a login or password is given, so both empty means sending without
            ' authentication.
            If oAuthAccessToken.Length > 0 Then
                oauth2 = New SaslMechanismOAuth2(Email_Login, oAuthAccessToken)
                Client.Authenticate(oauth2)
            Else
                If Not String.IsNullOrEmpty(Email_Login) OrElse Not String.IsNullOrEmpty(Email_Pass) Then
                    Client.Authenticate(New Net.NetworkCredential(Email_Login, Email_Pass))
                End If
            End If

            Client.Send(message)
            ' Disconnect(True) ends the SMTP session politely before the client is disposed.
            Client.Disconnect(True)
            Client.Dispose()
        Catch ex As Exception
            ' Any failure, from address parsing to sending, ends here; the client is disposed and
            ' no message is returned.
            WynikOperacji = "Błąd wysłania Emaila. Opis błędu: " & ex.Message()
            Client.Dispose()
            Return Nothing
        End Try

        Return message
    End Function

    ''' <summary>
    ''' Returns False for a null or empty path and for any exception from the file check, instead of
    ''' throwing.
    ''' </summary>
    Friend Shared Function FileExists(Plik As String) As Boolean
        Dim Wynik As Boolean = False
        Try
            If Not String.IsNullOrEmpty(Plik) AndAlso File.Exists(Plik) Then Wynik = True
        Catch ex As Exception
        End Try
        Return Wynik
    End Function

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' MyBase.Dispose runs in Finally, so the base form is disposed even if disposing the
        ' components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
