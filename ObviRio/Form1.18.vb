' Sends the documents listed in DTDok to KSeF in batches, records a result for each document and
' reports the errors. It first checks that it may run: a default email account is required when
' konfKsef.VStr1 is set, DTDok must have rows, no other send may be running, and a KSeF outage
' must be confirmed by the user. It then opens a program session and calls SferaStart, and takes
' the document manager and the e-invoice manager from oNav or oSGT. Each row may be validated and
' generated before its id joins IdWyslane, and each full batch is sent as a polled background
' task. After each batch, every document's status is read back from SQL into listaLogWysylkiKSeF
' and DTDok. At the end it writes the log records and releases the COM objects before
' ZamknijSfera, closes the session, and shows the report or emails it.
Imports System.Data.SqlClient
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Returns False on any early exit, when the session cannot be created, when SferaStart fails,
    ''' or when the session cannot be closed. Errors on single documents only set
    ''' bWysylkaWystapilyBledy and leave the result True. CzyAutomat suppresses dialogs and progress
    ''' bar handling, while the per-row status label follows pSynchAutomat instead.
    ''' </summary>
    Private Function WysylkaKSeF(ByVal CzyAutomat As Boolean) As Boolean

        Dim wynik As Boolean = True
        Dim komunikat As String
        Dim iDokId As Integer
        Dim iDokStatus As Integer
        Dim iPlatnikId As Integer
        ' Ids of the batch being collected; it is emptied after each batch send.
        Dim IdWyslane As New List(Of Integer)
        Dim dok As InsERT.SuDokument = Nothing
        Dim dokManager As InsERT.SuDokumentyManager = Nothing
        Dim ksefManager As InsERT.EFakturyKSeFManager = Nothing
        Dim ZadanieBOK As InsERT.OperacjaWTle
        Dim Op1Poprzedni As String
        Dim Opis As String
        Dim Status As String
        Dim StatusKSeF As String
        Dim RaportWysylki As String
        Dim RaportWysylkiWszystkie As String
        '-----------------------------------------------
        Dim KontoEmailprofil As New KontoEmailKonfiguracja(Myconn.SqlConn, KontoEmailKonfiguracja.Grupa.WysylkaZakupy, 0, Nothing)
        Dim mEmailMimeMessage As MimeKit.MimeMessage
        '-----------------------------------------------

        Dim DTwysylka As New DataTable
        Dim DRwysylka As DataRow
        Dim DRDokument As DataRow
        Dim dtWyslij As DateTime
        Dim dtStartWysylki As DateTime

        ' One entry per processed row, added before any sending. After a send the entry is updated
        ' from the database. Its iDokStatus ends as 1 (counted as sent), 0 (error, reported) or -1
        ' (not written to the log table).
        Dim listaLogWysylkiKSeF As New List(Of cWysylkaKSeFLog)
        Dim logWysylki As cWysylkaKSeFLog

        RaportWysylkiWszystkie = ""
        RaportWysylki = ""

        Dim idKontaEmail As Integer
        ' Only the sign of this id is used: a negative value means no default account was found.
        idKontaEmail = KontoEmailprofil.DomyslnyEmailKonfId(Nothing)

        ' A missing account stops the run only when konfKsef.VStr1 is non-empty; otherwise sending
        ' goes on without one.
        If idKontaEmail < 0 AndAlso Not String.IsNullOrEmpty(konfKsef.VStr1) Then
            If Not CzyAutomat Then blad("Nie ustalono domyślnego konta Email do wysyłki", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Nie ustalono domyślnego konta Email do wysyłki", True)
            Return False
        End If

        komunikat = ""
        PrzerwijWysylke = False
        ' Taken before any row can be removed from DTDok, so the progress maximum and the last-row
        ' test keep the original count.
        Dim DTzakres As Integer = DTDok.Rows.Count
        If DTDok.Rows.Count = 0 Then
            If Not CzyAutomat Then blad("Brak dokumentów do wysyłki KSeF", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Brak dokumentów do wysyłki KSeF", False)
            Return False
        End If

        ' A running send aborts here, before any session or Sfera login is opened.
        If SprawdzCzyTrwaWysylka(CzyAutomat, IdWiadomosciEnum.KSeF) Then Return False
        ' A non-empty text means an outage. In automatic mode the run stops and is logged.
        ' Interactively the user is asked, with No as the default button.
        Opis = CzyJestAwaraiaKSEF()
        If Not String.IsNullOrEmpty(Opis) Then
            If CzyAutomat Then
                LogFL.ZapiszLog("Nie wykonano wysyłki dokumentów do KSeF z powodu awarii KSeF. Powód awarii: " & Opis, False)
                Return False
            Else
                If JR.Utils.GUI.Forms.FlexibleMessageBox.Show("Aktualnie trwa awaria KSeF:" & NewLine(1) & Opis & NewLine(1) & NewLine(1) & "Czy mimo to kontynuować wysyłkę dokumentów do KSeF?", "Awaria KSeF", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.Yes Then
                    Return False
                End If
            End If
        End If

        ' wynik is still True here. If the session cannot be created, SferaStart and all sending
        ' are skipped, but ZamknijSesje below still runs.
        If (wynik) Then
            If Not pSesjaId.UtworzSesje(SesjaProgramu.KategoriaEnum.KSeF, Myconn.GTUserId) Then
                If Not CzyAutomat Then blad("Nie udało się utworzyć zapisu sesji wysyłki KSeF", Nothing, Nothing, Nothing)
                LogFL.ZapiszLog("Nie udało się utworzyć zapisu sesji wysyłki KSeF", True)
                wynik = False
            End If
        End If
        ' Start time printed in the header of the error email.
        dtStartWysylki = Date.Now
        If Not CzyAutomat Then
            pg1.Value = 0
            pg1.Visible = True
            komunikat = lb_Status.Text
            bt_przerwij_wysylke.Visible = True
            Application.DoEvents()
            ' One PerformStep per processed row, so the bar fills at the last row of the original
            ' count.
            pg1.Maximum = DTzakres
            pg1.Minimum = 0
            pg1.Step = 1
            lb_Status.Text = "Logowanie do Sfera Subiekt GT"
            Refresh()
            Application.DoEvents()
        End If
        If wynik Then
            wynik = SferaStart()
        End If
        If Not CzyAutomat Then Application.DoEvents()

        If wynik Then

            'tworzenie hurtowni dokumentów SGT
            Try
                ' Myconn.Navireo decides which connected object supplies both managers. The same
                ' source must provide both, because ids are loaded by one and sent by the other.
                If Myconn.Navireo Then
                    dokManager = oNav.SuDokumentyManager
                    ksefManager = oNav.EFakturyKSeFManager
                Else
                    dokManager = oSGT.SuDokumentyManager
                    ksefManager = oSGT.EFakturyKSeFManager
                End If
            Catch ex As Exception
            End Try

            'sprawdzanie  i generacja dokumentów KSEF
            bWysylkaWystapilyBledy = False
            Dim wiersze() As DataRow
            ' An empty filter selects every row, sorted by Data, MagId, dok_Typ, Nr. The result is
            ' a fixed array, so rows removed from DTDok after a batch do not shift the iteration.
            wiersze = DTDok.Select("", "Data,MagId,dok_Typ,Nr")
            Dim TytulNumer As String = ""

            For q = 0 To wiersze.Length - 1
                Try
                    DRwysylka = wiersze(q)
                    TytulNumer = DRwysylka("Dokum").ToString
                    iDokId = CInt(DRwysylka("dok_id"))
                    iDokStatus = CInt(DRwysylka("KSeFStatus"))
                    iPlatnikId = CInt(DRwysylka("PlatnikId"))
                    ' The entry starts with the grid's document number and payer name. Results are
                    ' filled in later by generation or by the post-send database read.
                    logWysylki = New cWysylkaKSeFLog() With {.iDokId = iDokId, .iPlatnikId = iPlatnikId, .sDokNr = TytulNumer, .sPlatnikNazwa = If(IsDBNull(DRwysylka("Nazwa")), "", DRwysylka("Nazwa").ToString.Trim)}
                    If Not pSynchAutomat Then
                        lb_Status.Text = TytulNumer
                        SS1.Refresh()
                        Application.DoEvents()
                    End If

                    StatusKSeF = ""
                    Try
                        ' Only rows with status 7 are validated and have an e-invoice generated.
                        ' Every other row goes straight to the batch filter below with the status
                        ' read from the grid.
                        If iDokStatus = 7 Then
                            'sprawdzanie poprawnosci przed wysyłką
                            Call ksefManager.SprawdzPoprawnoscEFakturyKSeF(iDokId)
                            dok = dokManager.WczytajDokument(iDokId)
                            If dok.StatusKSeF = InsERT.StatusKSeFEnum.gtaStatusKSeFDoWyslania Then
                                Call ksefManager.GenerujEFaktureKSeF(iDokId)
                                dok.Zamknij()
                                ' The document is reopened so that the status check sees the state
                                ' after generation. If the enum value is unchanged, generation is
                                ' treated as failed.
                                dok = dokManager.WczytajDokument(iDokId)
                                If dok.StatusKSeF = InsERT.StatusKSeFEnum.gtaStatusKSeFDoWyslania Then
                                    StatusKSeF = "Nie udało się wygenerować faktury KSeF"
                                    ' Writing 6 back to the grid row shows the failure to the user
                                    ' and keeps the document out of the batch.
                                    DRwysylka("KSeFStatus") = 6
                                    iDokStatus = 6
                                    logWysylki.sWynik = StatusKSeF
                                    logWysylki.iDokKsefStatus = 6
                                    logWysylki.iDokStatus = 0
                                    bWysylkaWystapilyBledy = True
                                Else
                                    ' The status of the generated e-invoice decides below
                                    ' whether the document goes into the batch.
                                    iDokStatus = dok.StatusKSeF
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' Any exception from validation, loading or generation is recorded the
                        ' same way as a generation that left the status unchanged.
                        StatusKSeF = "Nie udało się wygenerować faktury KSeF: " & ex.Message
                        DRwysylka("KSeFStatus") = 6
                        iDokStatus = 6
                        logWysylki.sWynik = StatusKSeF
                        logWysylki.iDokKsefStatus = 6
                        logWysylki.iDokStatus = 0
                        bWysylkaWystapilyBledy = True
                    End Try
                    ' Closing and releasing after each row keeps at most one COM document open
                    ' across the loop.
                    If dok IsNot Nothing Then
                        Try
                            dok.Zamknij()
                            Runtime.InteropServices.Marshal.ReleaseComObject(dok)
                            dok = Nothing
                        Catch ex As Exception

                        End Try
                    End If
                    ' iDokStatus is 6 after a failed generation, the new status after a
                    ' generation, else the value read from the row; only statuses outside this set
                    ' go into the batch.
                    If {0, 2, 3, 6, 7}.Contains(iDokStatus) Then
                        ' A generation error already stored in StatusKSeF is kept. Otherwise the
                        ' message names the status text returned by KSeFStatus.
                        If String.IsNullOrEmpty(StatusKSeF) Then logWysylki.sWynik = "Nie wysłano do KSeF, błędny status wygenerowanej EFaktury: " & KSeFStatus(iDokStatus)
                        logWysylki.iDokKsefStatus = iDokStatus
                        logWysylki.iDokStatus = 0
                    Else
                        IdWyslane.Add(iDokId)
                    End If
                    listaLogWysylkiKSeF.Add(logWysylki)
                    'Wysyłka paczki dokumentów do KSeF
                    If (IdWyslane.Count >= konfKsef.VInt1 OrElse q = DTzakres - 1) AndAlso IdWyslane.Count > 0 Then
                        If Not pSynchAutomat Then
                            lb_Status.Text = "Wysyłka faktur"
                            SS1.Refresh()
                            Application.DoEvents()
                        End If
                        ' The deadline adds konfKsef.VInt1 minutes to the current time. With VInt1
                        ' = 10, the batch gets up to ten ids and ten minutes.
                        dtWyslij = Date.Now.AddMinutes(konfKsef.VInt1)
                        Op1Poprzedni = ""
                        StatusKSeF = ""
                        RaportWysylki = ""
                        Status = ""
                        ' The call returns a background operation that is polled below, instead of
                        ' blocking this method.
                        ZadanieBOK = ksefManager.WyslijEFakturyKSeF(IdWyslane.ToArray, InsERT.TrybOczekiwaniaNaNrKSeFEnum.gtaTrybOczekiwaniaNaNrKSeFCzekaj)
                        ' Polls every 100 ms. The label is refreshed only when the task's
                        ' description or status changes, and DoEvents lets the stop button set
                        ' PrzerwijWysylke.
                        Do While Not ZadanieBOK.Zakonczona
                            If ZadanieBOK.Opis <> Op1Poprzedni OrElse ZadanieBOK.Status <> Status Then
                                Op1Poprzedni = ZadanieBOK.Opis
                                Status = ZadanieBOK.Status
                                If Not pSynchAutomat Then
                                    lb_Status.Text = TytulNumer & ": " & Op1Poprzedni & " " & Status
                                    SS1.Refresh()
                                    Application.DoEvents()
                                End If
                            End If
                            ' A user stop does not set bWysylkaWystapilyBledy directly. The
                            ' non-empty RaportWysylki makes StatusKSeF non-empty below, which sets
                            ' it at that point.
                            If PrzerwijWysylke Then
                                RaportWysylki = "Przerwano wysyłkę"
                                ZadanieBOK.Przerwij()
                                Exit Do
                            ElseIf dtWyslij < Now Then
                                RaportWysylki = "Minał czas (" & konfKsef.VInt1.ToString & " minut) wysyłki paczki " & konfKsef.VInt1.ToString & " dokumentów. "
                                ZadanieBOK.Przerwij()
                                bWysylkaWystapilyBledy = True
                                Exit Do
                            End If
                            System.Threading.Thread.Sleep(100)
                        Loop
                        ' The task's own error and the local stop or timeout text are joined with
                        ' a single space, without a leading space when the task reported no error.
                        StatusKSeF = ZadanieBOK.Blad
                        StatusKSeF &= If(String.IsNullOrEmpty(StatusKSeF), "", " ") & RaportWysylki
                        ' Shows the last state, because the loop may end before its final change
                        ' was displayed.
                        If ZadanieBOK.Opis <> Op1Poprzedni OrElse ZadanieBOK.Status <> Status Then
                            Op1Poprzedni = ZadanieBOK.Opis
                            Status = ZadanieBOK.Status
                            If Not pSynchAutomat Then
                                lb_Status.Text = TytulNumer & ": " & Op1Poprzedni & " " & Status
                                SS1.Refresh()
                                Application.DoEvents()
                            End If
                        End If

                        If Not String.IsNullOrEmpty(StatusKSeF) Then
                            bWysylkaWystapilyBledy = True
                            LogFL.ZapiszLog("Wystąpił błąd podczas wysyłki KSeF. Opis błędu: " & StatusKSeF, True)
                            RaportWysylkiWszystkie &= "Wystąpił błąd podczas wysyłki KSeF. Opis błędu: " & StatusKSeF & NewLine(1)
                        End If

                        For Each dokId As Integer In IdWyslane
                            ' Each document's final state is read from the database rather than
                            ' from the task. The id is an Integer, so only digits go into the SQL
                            ' text.
                            Dim sql As String = "SELECT dok_PlatnikId, dok_NrPelny, dok_StatusKSeF, dok_BladKSeF, ksefnr_NumerKSeF, adr_Nazwa FROM dbo.dok__Dokument LEFT JOIN dbo.adr__Ewid ON (adr_IdObiektu=dok_PlatnikId AND adr_TypAdresu=1) LEFT JOIN ksef_NumerKSeF ON ksefnr_Id=dok_NumerKSeFId WHERE dok_id=" & dokId.ToString
                            ' Only an exact single-row result updates the entry. Otherwise the
                            ' entry keeps what it had before the send.
                            If sql_Select(Myconn.SqlConn, True, DTwysylka, sql, Nothing, Nothing, 1500, Nothing) AndAlso DTwysylka.Rows.Count = 1 Then
                                Dim r1 As DataRow = DTwysylka.Rows(0)
                                ' The entry normally exists because every row is added at the
                                ' loop's end. The missing case is logged as a logic error and a
                                ' new entry is built from the database row.
                                logWysylki = listaLogWysylkiKSeF.Find(Function(x) As Boolean
                                                                          Return x.iDokId = dokId
                                                                      End Function)
                                If logWysylki Is Nothing Then
                                    logWysylki = New cWysylkaKSeFLog() With {.iDokId = dokId, .iPlatnikId = CInt(r1("dok_PlatnikId")), .sDokNr = If(IsDBNull(r1("dok_NrPelny")), "", r1("dok_NrPelny")), .sPlatnikNazwa = If(IsDBNull(r1("adr_Nazwa")), "", r1("adr_Nazwa").ToString.Trim)}
                                    LogFL.ZapiszLog("Wystąpił błąd logiczny programu. Nie odnaleziono dokumentu, a go przetworzono: " & logWysylki.sDokNr, True)
                                    RaportWysylkiWszystkie &= "Wystąpił błąd logiczny programu. Nie odnaleziono dokumentu, a go przetworzono: " & logWysylki.sDokNr & NewLine(1)
                                    listaLogWysylkiKSeF.Add(logWysylki)
                                End If
                                logWysylki.iDokKsefStatus = If(IsDBNull(r1("dok_StatusKSeF")), 0, r1("dok_StatusKSeF"))
                                logWysylki.sDokKSef = If(IsDBNull(r1("ksefnr_NumerKSeF")), "", r1("ksefnr_NumerKSeF").ToString.Trim)
                                RaportWysylki = If(IsDBNull(r1("dok_BladKSeF")), "", r1("dok_BladKSeF").ToString.Trim)
                                ' No error text, status 5 and a KSeF number count as sent. Without
                                ' error text, status 1 gives -1 (not logged), 2 or 3 give 1, and
                                ' anything else gives 0. For example, status 5 with an empty KSeF
                                ' number falls into Case Else and becomes 0. Any error text gives
                                ' 0 with the error in sWynik.
                                If String.IsNullOrEmpty(RaportWysylki) AndAlso logWysylki.iDokKsefStatus = 5 AndAlso Not String.IsNullOrEmpty(logWysylki.sDokKSef) Then
                                    logWysylki.iDokStatus = 1
                                Else
                                    If String.IsNullOrEmpty(RaportWysylki) Then
                                        Select Case logWysylki.iDokKsefStatus
                                            Case 1
                                                logWysylki.iDokStatus = -1
                                            Case 2
                                                logWysylki.iDokStatus = 1
                                            Case 3
                                                logWysylki.iDokStatus = 1
                                            Case Else
                                                logWysylki.iDokStatus = 0
                                        End Select
                                    Else
                                        logWysylki.sWynik = "Bład wysyłki: " & If(String.IsNullOrEmpty(RaportWysylki), "", ": " & RaportWysylki & " Status KSEF po wysyłce: " & KSeFStatus(iDokStatus))
                                        logWysylki.iDokStatus = 0
                                    End If
                                End If
                                ' A document that reached status 5 is removed from the grid;
                                ' otherwise the row's KSeFStatus is updated. Exit For right after
                                ' the change stops the enumeration, because going on with a
                                ' modified collection would throw.
                                For Each DRDokument In DTDok.Rows
                                    If DRDokument("dok_id") = dokId Then
                                        If logWysylki.iDokKsefStatus = 5 Then
                                            DTDok.Rows.Remove(DRDokument)
                                        Else
                                            DRDokument("KSeFStatus") = logWysylki.iDokKsefStatus
                                        End If
                                        Application.DoEvents()
                                        Exit For
                                    End If
                                Next

                            End If 'dokumenty z dt
                        Next
                        ' Emptied only after a send, so ids from rows that did not trigger a send
                        ' carry over into the next batch.
                        IdWyslane.Clear()
                    End If
                    ' The stop button is checked only after a row and its possible batch send. Ids
                    ' already collected but not yet sent stay unsent when the loop exits.
                    If Not CzyAutomat Then
                        pg1.PerformStep()
                        SS1.Refresh()
                        Application.DoEvents()
                        If PrzerwijWysylke Then
                            Exit For
                        End If
                    End If
                Catch ex As Exception
                    ' An exception in one row is reported and logged, and the loop continues with
                    ' the next row.
                    RaportWysylki = "Wystąpił błąd podczas wysyłki KSeF. Możliwy problem z dokumentem: " & TytulNumer & " Opis błędu: " & ex.Message
                    If Not CzyAutomat Then blad("Wystąpił błąd podczas wysyłki KSeF. Możliwy problem z dokumentem: " & TytulNumer & " Opis błędu: " & Environment.NewLine & RaportWysylki, Nothing, Nothing, Nothing)
                    bWysylkaWystapilyBledy = True
                    LogFL.ZapiszLog(RaportWysylki, True)
                    RaportWysylkiWszystkie &= RaportWysylki & NewLine(1)
                End Try
            Next q

            ' Keeps only the general errors collected so far. The email shows them under
            ' "Pozostałe błędy", apart from the per-document table.
            RaportWysylki = RaportWysylkiWszystkie
            System.Threading.Thread.Sleep(1000)

            ' The heading for document details is added only if at least one entry ended with
            ' iDokStatus 0.
            If listaLogWysylkiKSeF.FindAll(Function(x) As Boolean
                                               Return x.iDokStatus = 0
                                           End Function).Count > 0 Then RaportWysylkiWszystkie &= NewLine(1) & "Szczegóły dokumentów dla których wystąpiły błędy wysyłki:" & NewLine(1)
            For Each logWysylki In listaLogWysylkiKSeF
                ' Entries with -1 are not written to the log table; entries with 0 and 1 are
                ' written.
                If logWysylki.iDokStatus >= 0 Then InsertLogWysylkiKSeF(logWysylki.iDokId, logWysylki.sDokNr, logWysylki.iDokStatus, logWysylki.iPlatnikId, logWysylki.sWynik, logWysylki.sDokKSef)
                ' Only failed entries are appended to the report, each with the payer in brackets
                ' when known and the status text.
                If logWysylki.iDokStatus = 0 Then RaportWysylkiWszystkie &= logWysylki.sDokNr & If(String.IsNullOrEmpty(logWysylki.sPlatnikNazwa), "", "(" & logWysylki.sPlatnikNazwa & ")") & ": " & logWysylki.sWynik & " Status KSEF po wysyłce: " & KSeFStatus(logWysylki.iDokKsefStatus) & NewLine(1)
            Next

            'czyszczenie hurtowni dokumentów SGT
            Try
                ' dok is normally already Nothing after the per-row release. This only handles a
                ' document left set when closing it threw.
                If dok IsNot Nothing Then
                    dok.Zamknij()
                    Runtime.InteropServices.Marshal.ReleaseComObject(dok)
                    dok = Nothing
                End If
            Catch ex As Exception

            End Try
            Try
                ' The managers are released before ZamknijSfera so that no COM reference outlives
                ' the session.
                If ksefManager IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(ksefManager)
                    ksefManager = Nothing
                End If
            Catch ex As Exception

            End Try
            Try
                If dokManager IsNot Nothing Then
                    Runtime.InteropServices.Marshal.ReleaseComObject(dokManager)
                    dokManager = Nothing
                End If
            Catch ex As Exception

            End Try
            ZamknijSfera()
        End If
        ' Runs whether or not sending happened, including after a failed session creation. A
        ' failed close turns the result into False.
        If Not pSesjaId.ZamknijSesje() Then
            If Not CzyAutomat Then blad("Nie udało się zamknąć sesji wysyłki KSeF. Może być problem z wysyłką danych, do czasu ponownego uruchomienia programu", Nothing, Nothing, Nothing)
            LogFL.ZapiszLog("Nie udało się zamknąć sesji wysyłki KSeF", True)
            wynik = False
        End If

        ' Interactive mode restores the status text saved before sending and shows the report only
        ' if it has non-blank content.
        If Not CzyAutomat Then
            pg1.Value = 0
            pg1.Visible = False
            lb_Status.Text = komunikat
            bt_przerwij_wysylke.Visible = False
            If Not String.IsNullOrEmpty(RaportWysylkiWszystkie.Trim) Then JR.Utils.GUI.Forms.FlexibleMessageBox.Show(RaportWysylkiWszystkie, "Raport z błędów wysyłki dokumentów do KSeF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' An email is sent only in automatic mode, only when errors were flagged, and only
            ' when the report is non-empty. The report is logged in this branch whether or not the
            ' email works.
            If bWysylkaWystapilyBledy AndAlso Not String.IsNullOrEmpty(RaportWysylkiWszystkie) Then
                ' -1 is passed through to ZaladujKonfiguracjeEmail. If the settings do not load,
                ' the failure is logged instead of sending.
                If KontoEmailprofil.ZaladujKonfiguracjeEmail(-1, Nothing) Then
                    Dim MailTresc As String

                    ' The HTML body is built as a string. Every value taken from data is passed
                    ' through HtmlEncode before insertion.
                    MailTresc = "<!DOCTYPE HTML PUBLIC " & Chr(34) & "-//W3C//DTD HTML 4.0 Transitional//EN" & Chr(34) & ">" & Environment.NewLine
                    MailTresc &= "<HTML>" & Environment.NewLine & "<HEAD>" & Environment.NewLine
                    MailTresc &= "<TITLE>Raport z wysyłki dokumentów do KSeF</TITLE>" & Environment.NewLine
                    MailTresc &= "<META content=" & Chr(34) & "text/html; charset=utf-8" & Chr(34) & " http-equiv=Content-Type>" & Environment.NewLine
                    MailTresc &= "</HEAD>" & Environment.NewLine & "<BODY>" & Environment.NewLine
                    MailTresc &= "<DIV><STRONG><FONT size=4 face=Tahoma>Raport z wysyłki dokumentów do KSeF dla firmy: " & System.Net.WebUtility.HtmlEncode(Myconn.GTNazwaPodmiotu) & "</FONT></STRONG></DIV>" & Environment.NewLine
                    MailTresc &= "<DIV><FONT size=3 face=Tahoma>Wysyłka rozpoczęta: " & dtStartWysylki.ToString("yyyy-MM-dd HH:mm:ss") & "</FONT></DIV>" & Environment.NewLine
                    MailTresc &= "<DIV>&nbsp;</DIV>" & Environment.NewLine
                    MailTresc &= "<DIV><FONT size=3 face=Tahoma color=red><B>Poniżej znajdują się błędy wysyłki dokumentów do KSeF:</B></FONT></DIV>" & Environment.NewLine
                    ' The table is added only when some entry ended with iDokStatus 0, matching
                    ' the entries listed in the interactive report.
                    If listaLogWysylkiKSeF.FindAll(Function(x) As Boolean
                                                       Return x.iDokStatus = 0
                                                   End Function).Count > 0 Then
                        MailTresc &= "<DIV><TABLE cellSpacing=0 cols=4 cellPadding=4 width=" & Chr(34) _
                               & "850" & Chr(34) & " border=1 style=" & Chr(34) _
                               & "border-collapse:collapse" & Chr(34) & ">" & "<TBODY>" & Environment.NewLine
                        MailTresc &= "<TR bgcolor=" & Chr(34) _
                            & "#EEEEEE" & Chr(34) _
                            & ">" _
                            & "<TD width=" & Chr(34) _
                            & "20%" & Chr(34) _
                            & " align=center><FONT " _
                            & "size=2 face=Tahoma><B>Nr Faktury</B>" _
                            & "</FONT></TD>" _
                            & "<TD width=" & Chr(34) _
                            & "25%" & Chr(34) _
                            & " align=center><FONT " _
                            & "size=2 face=Tahoma><B>Firma</B>" _
                            & "</FONT></TD>" _
                            & "<TD width=" & Chr(34) _
                            & "40%" & Chr(34) _
                            & " align=center><FONT " _
                            & "size=2 face=Tahoma><B>Błąd</B>" _
                            & "</FONT></TD>" _
                            & "<TD width=" & Chr(34) _
                            & "15%" & Chr(34) _
                            & " align=center><FONT " _
                            & "size=2 face=Tahoma><B>Status KSeF</B>" _
                            & "</FONT></TD>" & "</TR>" & Environment.NewLine

                        For Each logWysylki In listaLogWysylkiKSeF
                            If logWysylki.iDokStatus = 0 Then
                                MailTresc &= "<TR>" & "<TD align=left><FONT size=2 face=Tahoma>" _
                                & System.Net.WebUtility.HtmlEncode(logWysylki.sDokNr) & "</FONT></TD>" _
                                & "<TD align=left><FONT size=2 face=Tahoma>" _
                                & System.Net.WebUtility.HtmlEncode(logWysylki.sPlatnikNazwa) & "</FONT></TD>" _
                                & "<TD align=left><FONT size=2 face=Tahoma>" _
                                & System.Net.WebUtility.HtmlEncode(logWysylki.sWynik) & "</FONT></TD>" _
                                & "<TD align=center><FONT size=2 face=Tahoma>" _
                                & System.Net.WebUtility.HtmlEncode(KSeFStatus(logWysylki.iDokKsefStatus)) & "</FONT></TD></TR>" & Environment.NewLine
                            End If
                        Next
                        MailTresc &= "</TBODY></TABLE></DIV>" & Environment.NewLine
                    End If


                    If Not String.IsNullOrEmpty(RaportWysylki) Then
                        MailTresc &= "<DIV>&nbsp;</DIV>" & Environment.NewLine
                        MailTresc &= "<DIV><FONT size=3 face=Tahoma color=red><B>Pozostałe błędy wysyłki:</B></FONT></DIV>" & Environment.NewLine
                        ' Encoding runs before the NewLine(1) breaks are replaced with <BR>, so
                        ' the inserted tags stay as markup.
                        MailTresc &= "<DIV><FONT size=2 face=Tahoma>" & System.Net.WebUtility.HtmlEncode(RaportWysylki).Replace(NewLine(1), "<BR>" & Environment.NewLine) & "</FONT></DIV>" & Environment.NewLine
                    End If
                    MailTresc &= "<DIV>&nbsp;</DIV>" & Environment.NewLine
                    MailTresc &= "<DIV><HR style=" & Chr(34) _
                       & "text-align:left;margin-left:0;height:1px; width: 850px" & Chr(34) & "></DIV>" & Environment.NewLine
                    MailTresc &= "<DIV><FONT size=1 face=Tahoma color=gray>Raport wygenerowany przez program: " & Reg_Proj & ", wersja: " & Reg_Proj_Wersja & "</FONT></DIV>" & Environment.NewLine
                    MailTresc &= "</BODY></HTML>" & Environment.NewLine


                    Dim mail As String = ""

                    ' The recipient is konf.VStr1, and the stored SMTP password is passed through
                    ' PassDeCode before use. The subject carries the company name.
                    mEmailMimeMessage = SendEmailMK(mail, KontoEmailprofil.EmailOd, konf.VStr1, KontoEmailprofil.SMTPLogin, PassDeCode(KontoEmailprofil.SMTPHaslo), KontoEmailprofil.SMTPServer, "Błąd w wysyłce faktur do KSeF. Firma: " & Myconn.GTNazwaPodmiotu, MailTresc, KontoEmailprofil.SMTPPort, Nothing, True, CInt(KontoEmailprofil.SMTPSSL), "", "", "", False, False, "", "")
                    ' A failure is logged when mail holds text after the call or when no message
                    ' object came back.
                    If mail.Length > 0 OrElse mEmailMimeMessage Is Nothing Then
                        LogFL.ZapiszLog("Błąd wysyłki emaila z raportem błędów wysyłki faktur do KSeF: " & mail, True)
                    End If
                Else
                    LogFL.ZapiszLog("Błąd pobrania danych Email konta domyślnego do wysyłki raportu błędów wysyłki faktur do KSeF", True)
                End If
                LogFL.ZapiszLog(RaportWysylkiWszystkie, True)
            End If
        End If

        ' Per-document failures are not reflected here; they are available only through
        ' bWysylkaWystapilyBledy and the reports.
        Return wynik
    End Function
End Class
