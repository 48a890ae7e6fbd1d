' Handles the configuration form's buttons and checkboxes: creating default custom fields,
' granting e-mail consent to every contractor, sending test e-mails of three kinds, previewing
' HTML, and enabling controls that depend on a checkbox. The three test-send handlers follow the
' same order. Each checks the alert address, checks the account combo and loads that account into
' a KontoEmailKonfiguracja, then takes subject and body from the selected template row. It then
' reads one or more data rows by SQL and passes them to Form1.WysylkaPotwierdzenia, with
' tx_email_alert as the recipient. Shared state lives on Form1 (connection, konf, status label);
' its status text is saved before each send and written back afterwards.
Imports ObviRio.Wspolne_RALSAZA

Partial Public Class fm_konfiguracja
    Inherits Form

    ''' <summary>
    ''' Asks for confirmation only when Form1.konf.VBool3 is already set. ZalozPolaWlasne runs
    ''' before ReloadPolaWlasneKonfig, so the reload sees the newly created fields; in the other
    ''' order the form would show the old list.
    ''' </summary>
    Private Sub bt_PolaDomyslne_Click(sender As Object, e As EventArgs) Handles bt_Ogolne_PolaDomyslne.Click
        If Form1.konf.VBool3 Then
            ' vbDefaultButton2 makes No the default button, so pressing Enter cancels the repeat
            ' run.
            If MsgBox("Pola domyślne były już zakładane, wywołać procedurę ponownie ?", vbDefaultButton2 + vbYesNo, "Zakładanie pól własnych") = vbNo Then Exit Sub
        End If

        Form1.ZalozPolaWlasne()
        ReloadPolaWlasneKonfig()
    End Sub

    Private Sub bt_Ogolne_zgoda_dla_wszystkich_Click(sender As Object, e As EventArgs) Handles bt_Ogolne_zgoda_dla_wszystkich.Click
        If MsgBox("Przyznać zgodę na wysyłkę E-maili wszystkim kontrahentom, którzy jej nie mają ?", vbYesNo + vbDefaultButton2, "Pytanie") = vbYes Then
            ' The "Gotowe" tooltip appears only when the update returns True; on False nothing
            ' further is shown by this handler.
            If NadajZgodeEmailWszystkim() Then TipShowUni(bt_Ogolne_zgoda_dla_wszystkich, ToolTip1, "Gotowe", True, 1.5D)
        End If
    End Sub

    ''' <summary>
    ''' Sets kh_ZgodaEMail, the consent column the send filters read, for every contractor that
    ''' lacks it. GT's own consent register (kh_Zgody) is left as it is.
    ''' </summary>
    Friend Shared Function NadajZgodeEmailWszystkim() As Boolean
        ' ISNULL maps NULL to 0, so NULL rows are updated along with explicit false ones, while
        ' rows already set are skipped. A second run therefore changes no rows. The value goes in
        ' as a parameter, not as SQL text.
        Return sql_Exec(Form1.Myconn.SqlConn, True, "UPDATE dbo.kh__Kontrahent SET kh_ZgodaEMail=@Zgoda WHERE ISNULL(kh_ZgodaEMail,0)<>@Zgoda", "Błąd nadawania zgody na wysyłkę E-maili", Nothing, New SqlClient.SqlParameter() {New SqlClient.SqlParameter("@Zgoda", True)}, 1500)
    End Function

    ''' <summary>
    ''' Walks every selected row and keeps the htm_id of the last one visited; with no selection the
    ''' result stays -1.
    ''' </summary>
    Private Function ZaznaczonyWzorzecId(Grid As DataGridView) As Integer
        ZaznaczonyWzorzecId = -1
        For Each drow As DataGridViewRow In Grid.SelectedRows
            ZaznaczonyWzorzecId = drow.Cells("htm_id").Value
        Next
    End Function

    Private Sub bt_FS_email_testowy_Click(sender As Object, e As EventArgs) Handles bt_FS_email_testowy.Click
        Dim dt As New DataTable
        Dim dok_id As Integer
        Dim Temat As String
        Dim Opis As String
        Dim Dane As String
        Dim Dane2 As String
        Dim ErrMess As String
        ' Nothing is read into the account object here; it only gets its settings from the
        ' ZaladujKonfiguracjeEmail call below, after the input checks pass.
        Dim baz_wiad As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, Nothing)

        ' Every test message goes to tx_email_alert, so without it there is no recipient;
        ' switching to tb_Og brings the empty field into view before the tooltip appears.
        If tx_email_alert.Text.Trim.Length = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Brak adresu Email do alertów", True, 1.5D)
            Exit Sub
        End If

        ' The "any account" option needs at least one configured account in DTEmailKonfg to choose
        ' from.
        If CmbFSEmail.WybranaOpcjaDowolny AndAlso DTEmailKonfg.Rows.Count = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Dodaj konta e-mail", True, 1.5D)
            Exit Sub
        End If

        ' A specific-account choice with WybraneId below 0 means no account was picked in the
        ' combo.
        If CmbFSEmail.WybranaOpcjaDowolny = False AndAlso CmbFSEmail.WybraneId < 0 Then
            Wspolne_RALSAZA.TipShowUni(lk_FS_Email, ToolTip1, "Wybierz konto E-mail", True, 1.5D)
            Exit Sub
        End If

        ' The "any account" option loads with id -1, which the error text calls the default
        ' account; otherwise the id picked in the combo is loaded.
        If CmbFSEmail.WybranaOpcjaDowolny Then
            If Not baz_wiad.ZaladujKonfiguracjeEmail(-1, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_FS_Email, ToolTip1, "Błąd ładowania konfiguracji domyślnego konta Email", True, 1.5D)
                Exit Sub
            End If
        Else
            If Not baz_wiad.ZaladujKonfiguracjeEmail(CmbFSEmail.WybraneId, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_FS_Email, ToolTip1, "Błąd ładowania konfiguracji konta Email", True, 1.5D)
                Exit Sub
            End If
        End If

        dok_id = -1
        Temat = ""
        Dane = ""
        ' Keeps the values of the last selected template row; if nothing is selected dok_id stays
        ' -1 and the check below stops the send.
        For Each drow As DataGridViewRow In dgv_dok_FS.SelectedRows
            dok_id = drow.Cells("htm_id").Value
            Temat = drow.Cells("htm_Temat").Value
            Dane = drow.Cells("htm_Dane").Value
        Next
        If dok_id < 0 Then
            Wspolne_RALSAZA.TipShowUni(bt_FS_email_testowy, ToolTip1, "Nie wybrano wzorca", True, 1.5D)
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        Dim StatusNaPasku As String = Form1.lb_Status.Text
        ' Takes the single most recent document with dok_Typ 2 or 6, converting net and gross back
        ' to the document currency rounded to 2 places. For example, net 400.00 at rate 4.00 per 1
        ' unit gives 100.00. The constant columns (empty Email, DniSp 0, MaxKredyt 1000 and the
        ' rest) give the row the same shape as the synthetic rows below. The LEFT JOINs keep the
        ' document even when it has no KSeF number or main address.
        Dim ssql As String = "SELECT TOP 1 D.dok_id, D.dok_id as nzf_IdDokumentAuto, D.dok_PlatnikId As PlatnikId, D.dok_DataWyst As Data, D.dok_MagId As MagId, D.dok_Typ, D.dok_Nr As Nr, D.dok_NrPelny As Dokum, A.adr_Symbol As Symbol, A.adr_nazwa As Nazwa, cast(ROUND(D.dok_WartNetto / D.dok_WalutaKurs * D.dok_WalutaLiczbaJednostek, 2) As money) As WartN, " & NewLine(1) &
                             "CAST (ROUND (D.dok_WartBrutto/D.dok_WalutaKurs*D.dok_WalutaLiczbaJednostek,2) as money) as WartB, D.dok_Waluta as Waluta, D.dok_DataWyst as Termin, CAST (0 as int) as DniSp, D.dok_WartBrutto as PozostaloPLN, " & NewLine(1) &
                             "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (1000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " & NewLine(1) &
                             "ksefnr_NumerKSeF as KSeF_Nr, ksefnr_DataNadania as KSeF_Dt " & NewLine(1) &
                             "FROM dbo.dok__Dokument D With (NOLOCK) LEFT JOIN [dbo].[ksef_NumerKSeF] KS With (NOLOCK) On KS.ksefnr_Id=D.dok_NumerKSeFId LEFT JOIN dbo.adr__Ewid A With (NOLOCK) ON (A.adr_idObiektu=D.dok_PlatnikId AND A.adr_TypAdresu=1) " & NewLine(1) &
                             "WHERE dok_Typ IN (2,6) ORDER BY dok_DataWyst DESC" & NewLine(1)

        ' When sql_Select returns False no message is shown here, but the status text and cursor
        ' are still restored below.
        If sql_Select(Form1.Myconn.SqlConn, True, dt, ssql, "Bład odczytu Faktury", Nothing, 1500, Nothing) Then
            If dt.Rows.Count > 0 Then
                ' dt.Select("1=1") hands over every row as a DataRow array. The stored SMTP
                ' password is passed through PassDeCode before it reaches the sender. An empty
                ' returned string is treated as success.
                ErrMess = Form1.WysylkaPotwierdzenia(False, "", dt.Select("1=1"), Form1.IdWiadomosciEnum.InfoFS, Date.Now, Dane, Temat, baz_wiad.EmailOd, baz_wiad.SMTPServer, baz_wiad.SMTPLogin, Wspolne_RALSAZA.PassDeCode(baz_wiad.SMTPHaslo), baz_wiad.SMTPPort, tx_email_alert.Text, True, "", baz_wiad.SMTPSSL, -1, True, -2, Nothing, baz_wiad.OAuth2)
                ' The cursor is reset before the message box, so the dialog does not sit under a
                ' wait cursor.
                Cursor = Cursors.Default
                If ErrMess.Trim.Length = 0 Then
                    info("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & ErrMess, Nothing, Nothing, Nothing)
                End If
            Else
                blad("Nie ma żadnego dokumentu FS/KFS na podstawie którego można wysłać przykładowe potwierdzenie", Nothing, Nothing, Nothing)
            End If
        End If
        ' Writes back the status text captured before the send, whichever branch ran.
        Form1.lb_Status.Text = StatusNaPasku
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends a test receivables message built from invented rows rather than real documents. A
    ''' template row need not be selected: with none, subject and body stay empty and the send still
    ''' goes ahead.
    ''' </summary>
    Private Sub bt_Nal_email_testowy_Click(sender As Object, e As EventArgs) Handles bt_Nal_email_testowy.Click
        Dim dt As New DataTable
        Dim ErrMess As String
        Dim Temat As String
        Dim Opis As String
        Dim Dane As String
        Dim Dane2 As String
        Dim SQLTest As String
        Dim baz_wiad As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, Nothing)


        If tx_email_alert.Text.Trim.Length = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Brak adresu Email do alertów", True, 1.5D)
            Exit Sub
        End If

        If CmbNalEmail.WybranaOpcjaDowolny AndAlso DTEmailKonfg.Rows.Count = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Dodaj konta e-mail", True, 1.5D)
            Exit Sub
        End If

        If CmbNalEmail.WybranaOpcjaDowolny = False AndAlso CmbNalEmail.WybraneId < 0 Then
            Wspolne_RALSAZA.TipShowUni(lk_Nal_Email, ToolTip1, "Wybierz konto E-mail", True, 1.5D)
            Exit Sub
        End If

        If CmbNalEmail.WybranaOpcjaDowolny Then
            If Not baz_wiad.ZaladujKonfiguracjeEmail(-1, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_Nal_Email, ToolTip1, "Błąd ładowania konfiguracji domyślnego konta Email", True, 1.5D)
                Exit Sub
            End If
        Else
            If Not baz_wiad.ZaladujKonfiguracjeEmail(CmbNalEmail.WybraneId, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_Nal_Email, ToolTip1, "Błąd ładowania konfiguracji konta Email", True, 1.5D)
                Exit Sub
            End If
        End If

        Temat = ""
        Opis = ""
        For Each drow As DataGridViewRow In dgv_dok_Nal.SelectedRows
            Temat = drow.Cells("htm_Temat").Value
            Opis = drow.Cells("htm_Dane").Value
        Next

        Cursor = Cursors.WaitCursor
        Dim StatusNaPasku As String = Form1.lb_Status.Text

        ' Builds three invented receivables joined by UNION. Each row comes from pd__Podmiot LEFT
        ' JOINed ON 1=1 to the first contractor main address (adr_TypAdresu=1), so the row exists
        ' even with no contractor; the address columns are then NULL. Dates are relative to today:
        ' one issued 40 days ago and due 30 days ago (DniSp 29), one issued 5 days ago and due in
        ' 7, and one issued 2 days ago and due in 10 with 300.00 of 424.35 left. In each row gross
        ' is 1.23 times net, e.g. 1325.00 × 1.23 = 1629.75.
        SQLTest = "SELECT TOP 1 123 as dok_Id, A.adr_IdObiektu as PlatnikId, " & dt2str(Date.Now.AddDays(-40), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Data, 1 as MagId, 2 as dok_Typ, 0 as Nr, 'FS 55/" & Date.Now.AddDays(-40).Month.ToString("00") & "/" & Date.Now.AddDays(-40).Year.ToString("0000") & "' as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, " & NewLine(1) &
                "15250.00 as WartN, 18757.50 as WartB, 'PLN' as Waluta, " & dt2str(Date.Now.AddDays(-30), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Termin, 29 as DniSp, CAST (12100.23 as money) as PozostaloPLN, '1111111111-20260315-BCC38B7FFBDE-5D' as KSeF_Nr, CAST ('2026/02/15' as DateTime) as KSeF_Dt, " & NewLine(1) &
                "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (20000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK FROM dbo.pd__Podmiot LEFT JOIN (SELECT TOP 1 J.* FROM dbo.adr__Ewid J INNER JOIN dbo.kh__kontrahent K ON (J.adr_IdObiektu=K.kh_id AND J.adr_TypAdresu=1)) A ON 1=1" &
                "UNION SELECT TOP 1 124 as dok_Id, A.adr_IdObiektu as PlatnikId, " & dt2str(Date.Now.AddDays(-5), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Data, 1 as MagId, 2 as dok_Typ, 0 as Nr, 'FS 100/" & Date.Now.AddDays(-5).Month.ToString("00") & "/" & Date.Now.AddDays(-5).Year.ToString("0000") & "' as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, " & NewLine(1) &
                "1325.00 as WartN, 1629.75 as WartB, 'PLN' as Waluta, " & dt2str(Date.Now.AddDays(+7), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Termin, 0 as DniSp, CAST (1629.75 as money) as PozostaloPLN, '1111111111-20260415-ACC356789EDD-5F' as KSeF_Nr, CAST ('2026/02/15' as DateTime) as KSeF_Dt, " & NewLine(1) &
                "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (20000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK FROM dbo.pd__Podmiot LEFT JOIN (SELECT TOP 1 J.* FROM dbo.adr__Ewid J INNER JOIN dbo.kh__kontrahent K ON (J.adr_IdObiektu=K.kh_id AND J.adr_TypAdresu=1)) A ON 1=1" &
                "UNION SELECT TOP 1 125 as dok_Id, A.adr_IdObiektu as PlatnikId, " & dt2str(Date.Now.AddDays(-2), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Data, 1 as MagId, 2 as dok_Typ, 0 as Nr, 'FS 140/" & Date.Now.AddDays(-2).Month.ToString("00") & "/" & Date.Now.AddDays(-2).Year.ToString("0000") & "' as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, " & NewLine(1) &
                "345.00 as WartN, 424.35 as WartB, 'PLN' as Waluta, " & dt2str(Date.Now.AddDays(+10), Daty2StrEnum.Dt2StrSQLCzasCast) & " as Termin, 0 as DniSp, CAST (300.00 as money) as PozostaloPLN, '' as KSeF_Nr, CAST (NULL as DateTime) as KSeF_Dt, " & NewLine(1) &
                "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (20000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK FROM dbo.pd__Podmiot LEFT JOIN (SELECT TOP 1 J.* FROM dbo.adr__Ewid J INNER JOIN dbo.kh__kontrahent K ON (J.adr_IdObiektu=K.kh_id AND J.adr_TypAdresu=1)) A ON 1=1"
        ' The synthetic rows carry the same column set as the real-document query, so the sender
        ' receives the same shape in both tests.
        If sql_Select(Form1.Myconn.SqlConn, True, dt, SQLTest, "Bład odczytu dokumentu próbnego", Nothing, 1500, Nothing) Then
            If dt.Rows.Count > 0 Then
                ' Uses IdWiadomosciEnum.InfoNal and the template body Opis; the rest of the
                ' arguments match the invoice test.
                ErrMess = Form1.WysylkaPotwierdzenia(False, "", dt.Select("1=1"), Form1.IdWiadomosciEnum.InfoNal, Date.Now, Opis, Temat, baz_wiad.EmailOd, baz_wiad.SMTPServer, baz_wiad.SMTPLogin, Wspolne_RALSAZA.PassDeCode(baz_wiad.SMTPHaslo), baz_wiad.SMTPPort, tx_email_alert.Text, True, "", baz_wiad.SMTPSSL, -1, True, -2, Nothing, baz_wiad.OAuth2)
                Cursor = Cursors.Default
                If ErrMess.Trim.Length = 0 Then
                    info("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & ErrMess, Nothing, Nothing, Nothing)
                End If
            Else
                blad("Nie ma żadnej należności na podstawie której można wysłac przykładowy e-mail", Nothing, Nothing, Nothing)
            End If
        End If
        Form1.lb_Status.Text = StatusNaPasku
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends a test overdue-reminder e-mail from one invented row. Unlike the other two tests, it
    ''' also reads htm_Dane2 from the template and passes it to the sender.
    ''' </summary>
    Private Sub bt_Wez_EmailTestowy_Click(sender As Object, e As EventArgs) Handles bt_Wez_EmailTestowy.Click
        Dim dt As New DataTable
        Dim ErrMess As String
        Dim Temat As String
        Dim Opis As String
        Dim Dane2 As String
        Dim SQLTest As String
        Dim baz_wiad As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, Nothing)

        If tx_email_alert.Text.Trim.Length = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Brak adresu Email do alertów", True, 1.5D)
            Exit Sub
        End If

        If CmbWezEmail.WybranaOpcjaDowolny AndAlso DTEmailKonfg.Rows.Count = 0 Then
            tbc.SelectTab(tb_Og)
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Dodaj konta e-mail", True, 1.5D)
            Exit Sub
        End If

        If CmbWezEmail.WybranaOpcjaDowolny = False AndAlso CmbWezEmail.WybraneId < 0 Then
            Wspolne_RALSAZA.TipShowUni(lk_Wez_Email, ToolTip1, "Wybierz konto E-mail", True, 1.5D)
            Exit Sub
        End If

        If CmbWezEmail.WybranaOpcjaDowolny Then
            If Not baz_wiad.ZaladujKonfiguracjeEmail(-1, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_Wez_Email, ToolTip1, "Błąd ładowania konfiguracji domyślnego konta Email", True, 1.5D)
                Exit Sub
            End If
        Else
            If Not baz_wiad.ZaladujKonfiguracjeEmail(CmbWezEmail.WybraneId, Nothing) Then
                Wspolne_RALSAZA.TipShowUni(lk_Wez_Email, ToolTip1, "Błąd ładowania konfiguracji konta Email", True, 1.5D)
                Exit Sub
            End If
        End If

        ' All three template fields start empty, so an empty selection sends empty subject, body
        ' and Dane2 rather than values from an earlier click.
        Temat = ""
        Opis = ""
        Dane2 = ""
        For Each drow As DataGridViewRow In dgv_dok_Wez.SelectedRows
            Temat = drow.Cells("htm_Temat").Value
            Opis = drow.Cells("htm_Dane").Value
            Dane2 = drow.Cells("htm_Dane2").Value
        Next

        Dim StatusNaPasku As String = Form1.lb_Status.Text
        Cursor = Cursors.WaitCursor
        ' This row uses fixed literal dates and amounts rather than values relative to today.
        ' DniSp is 100, so the row is always past due whenever the test runs.
        SQLTest = "SELECT TOP 1 123 as dok_Id, A.adr_IdObiektu as PlatnikId, CAST ('2026/02/15' as DateTime) as Data, 1 as MagId, 2 as dok_Typ, 0 as Nr, 'FS 100/02/2026' as Dokum, A.adr_Symbol as Symbol, A.adr_nazwa as Nazwa, " & NewLine(1) &
                  "150.50 as WartN, 100.23 as WartB, 'PLN' as Waluta, CAST ('2026/02/28' as DateTime) as Termin, CAST (100 as int) as DniSp, CAST (100.23 as money) as PozostaloPLN, " & NewLine(1) &
                  "'' as Email, CAST (0 as money) as Ilosc, NULL as eml_Opis, CAST (1000 as money) as MaxKredyt, CAST (0 as bit) as eml_OpisJest, CAST ('' as nvarchar) as DokumZK, " & NewLine(1) &
                  "'1111111111-20260215-FCC38B7FF9DD-4D' as KSeF_Nr, CAST ('2026/02/15' as DateTime) as KSeF_Dt " & NewLine(1) &
                  "FROM dbo.pd__Podmiot LEFT JOIN (SELECT TOP 1 J.* FROM dbo.adr__Ewid J INNER JOIN dbo.kh__kontrahent K ON (J.adr_IdObiektu=K.kh_id AND J.adr_TypAdresu=1)) A ON 1=1"
        If sql_Select(Form1.Myconn.SqlConn, True, dt, SQLTest, "Bład odczytu dokumentu próbnego", Nothing, 1500, Nothing) Then
            If dt.Rows.Count > 0 Then
                ' Dane2 takes the argument slot that the other two tests fill with an empty
                ' string.
                ErrMess = Form1.WysylkaPotwierdzenia(False, "", dt.Select("1=1"), Form1.IdWiadomosciEnum.WezwanieEmail, Date.Now, Opis, Temat, baz_wiad.EmailOd, baz_wiad.SMTPServer, baz_wiad.SMTPLogin, Wspolne_RALSAZA.PassDeCode(baz_wiad.SMTPHaslo), baz_wiad.SMTPPort, tx_email_alert.Text, True, Dane2, baz_wiad.SMTPSSL, -1, True, -2, Nothing, baz_wiad.OAuth2)
                If ErrMess.Trim.Length = 0 Then
                    info("Wysłano powiadomienie poprawnie")
                Else
                    blad("Bład wysyłki Email. Opis błędu: " & ErrMess, Nothing, Nothing, Nothing)
                End If
            Else
                blad("Nie ma żadnej przeterminowanej należności na podstawie której można wysłać przykładowy e-mail", Nothing, Nothing, Nothing)
            End If
        End If
        ' Restores the status text saved before the send.
        Form1.lb_Status.Text = StatusNaPasku
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Unchecking the custom-field e-mail option disables the field picker and forces the
    ''' main-address option on, so some address source always remains selected.
    ''' </summary>
    Private Sub ch_FS_PoleWlasne_Email_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_PoleWlasne_Email.CheckedChanged
        cmb_FS_PoleWlasne_Email.Enabled = ch_FS_PoleWlasne_Email.Checked
        ch_FS_EmailGlowny.Enabled = ch_FS_PoleWlasne_Email.Checked
        If Not ch_FS_PoleWlasne_Email.Checked Then
            ch_FS_EmailGlowny.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The flag picker and the flag-comment option are usable only while flagging is on.
    ''' </summary>
    Private Sub ch_FS_Flaga_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_Flaga.CheckedChanged
        cmb_FS_Flaga.Enabled = ch_FS_Flaga.Checked
        ch_FS_FlagaKomentarz.Enabled = ch_FS_Flaga.Checked
    End Sub

    ''' <summary>
    ''' Shows the HTML text modally. Close and Dispose run after ShowDialog returns, because a form
    ''' shown with ShowDialog is not disposed when the user closes it.
    ''' </summary>
    Friend Shared Sub PodgladHTML(txtctrl As String)
        Dim FormPodglHTML As New fm_PodgladHTML With {.sOpis = txtctrl}
        FormPodglHTML.ShowDialog()
        FormPodglHTML.Close()
        FormPodglHTML.Dispose()
    End Sub

    ''' <summary>
    ''' Both extra cancel buttons delegate to the general one, so closing the form is handled in one
    ''' place.
    ''' </summary>
    Private Sub bt_fs_anuluj_Click(sender As Object, e As EventArgs) Handles bt_fs_anuluj.Click
        bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_fs2_anuluj_Click(sender As Object, e As EventArgs) Handles bt_fs2_anuluj.Click
        bt_Ogolne_Anuluj_Click(Nothing, Nothing)
    End Sub

    Private Sub bt_Ogolne_Anuluj_Click(sender As Object, e As EventArgs) Handles bt_Ogolne_Anuluj.Click
        Close()
    End Sub

    ''' <summary>
    ''' Reads the company's own data: the type-8 address, entity pd_id=1 and its primary bank
    ''' account. Only the first row is used. Form1.PodmienPodmiot fills the document text from that
    ''' row with today as both dates, and the result is previewed. If the query fails or returns no
    ''' rows, no preview opens.
    ''' </summary>
    Friend Shared Sub PodgladDokum(dok As String)
        Dim dt As New DataTable
        If sql_Select(Form1.Myconn.SqlConn, True, dt, "Select adr_NazwaPelna, adr_Telefon, adr_Adres, Adr_kod, adr_Miejscowosc, adr_NIP, pd_Regon, pd_Email, pd_WWW, pd_NumerRejestru As KRS, pd_OrganRejestrowy As KRSRej, rb_Numer, rb_Bank FROM dbo.adr__Ewid A INNER JOIN pd__Podmiot P On P.pd_id=1 INNER JOIN dbo.rb__RachBankowy On rb_TypObiektu=0 And rb_podstawowy=1 WHERE adr_TypAdresu=8", "Błąd odczytu danych podmiotu", Nothing, 1500, Nothing) AndAlso dt.Rows.Count > 0 Then
            Dim Tekst As String
            Tekst = Form1.PodmienPodmiot(dt.Rows(0), dok, Date.Now, Date.Now, True)
            PodgladHTML(Tekst)
        End If
    End Sub

    ''' <summary>
    ''' The path box, its button and the link are usable only while saving to HTML/PDF is on.
    ''' </summary>
    Private Sub ch_FS_zpisz_html_pdf_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_zapisz_html_pdf.CheckedChanged
        tx_FS_zapisz_html_pdf.Enabled = ch_FS_zapisz_html_pdf.Checked
        bt_FS_zapisz_html_pdf.Enabled = ch_FS_zapisz_html_pdf.Checked
        lk_FS_zapisz_html_pdf.Enabled = ch_FS_zapisz_html_pdf.Checked
    End Sub

    ''' <summary>
    ''' The template picker is enabled only while checked; lb_FS_wz_FS is visible in its place while
    ''' unchecked. The three handlers below apply the same rule to their own controls.
    ''' </summary>
    Private Sub ch_FS_wz_FS_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_FS.CheckedChanged
        cmb_FS_wz_FS.Enabled = ch_FS_wz_FS.Checked
        lb_FS_wz_FS.Visible = Not ch_FS_wz_FS.Checked
    End Sub

    Private Sub ch_FS_wz_KFS_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_KFS.CheckedChanged
        cmb_FS_wz_KFS.Enabled = ch_FS_wz_KFS.Checked
        lb_FS_wz_KFS.Visible = Not ch_FS_wz_KFS.Checked
    End Sub

    Private Sub ch_FS_wz_FSzal_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_FSzal.CheckedChanged
        cmb_FS_wz_FSzal.Enabled = ch_FS_wz_FSzal.Checked
        lb_FS_wz_FSzal.Visible = Not ch_FS_wz_FSzal.Checked
    End Sub

    Private Sub ch_FS_wz_FS_zalN_CheckedChanged(sender As Object, e As EventArgs) Handles ch_FS_wz_FS_zalN.CheckedChanged
        cmb_FS_wz_FS_zalN.Enabled = ch_FS_wz_FS_zalN.Checked
        lb_FS_wz_FS_zalN.Visible = Not ch_FS_wz_FS_zalN.Checked
    End Sub

    ''' <summary>
    ''' The path box, its button and the link are usable only while saving for this message kind is
    ''' on.
    ''' </summary>
    Private Sub ch_Wez_zpisz_html_pdf_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Wez_zapisz_html_pdf.CheckedChanged
        tx_Wez_zapisz_html_pdf.Enabled = ch_Wez_zapisz_html_pdf.Checked
        bt_Wez_zapisz_html_pdf.Enabled = ch_Wez_zapisz_html_pdf.Checked
        lk_Wez_zapisz_html_pdf.Enabled = ch_Wez_zapisz_html_pdf.Checked
    End Sub

    ''' <summary>
    ''' The copy-address box accepts input only while the copy option is checked.
    ''' </summary>
    Private Sub ch_Nal_zpisz_html_pdf_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Nal_Kopia_email.CheckedChanged
        tx_Nal_Kopia_email.Enabled = ch_Nal_Kopia_email.Checked
    End Sub

    ''' <summary>
    ''' Same rule as the invoice tab: turning off the custom-field address disables the picker and
    ''' forces the main-address option on.
    ''' </summary>
    Private Sub ch_Nal_PoleWlasne_Email_CheckedChanged(sender As Object, e As EventArgs) Handles ch_Nal_PoleWlasne_Email.CheckedChanged
        cmb_Nal_PoleWlasne_Email.Enabled = ch_Nal_PoleWlasne_Email.Checked
        ch_Nal_EmailGlowny.Enabled = ch_Nal_PoleWlasne_Email.Checked
        If Not ch_Nal_PoleWlasne_Email.Checked Then
            ch_Nal_EmailGlowny.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The save-path controls for receivables follow their checkbox, like the other tabs.
    ''' </summary>
    Private Sub ch_Nal_zpisz_html_pdf_CheckedChanged_1(sender As Object, e As EventArgs) Handles ch_Nal_zapisz_html_pdf.CheckedChanged
        tx_Nal_zapisz_html_pdf.Enabled = ch_Nal_zapisz_html_pdf.Checked
        bt_Nal_zapisz_html_pdf.Enabled = ch_Nal_zapisz_html_pdf.Checked
        lk_Nal_zapisz_html_pdf.Enabled = ch_Nal_zapisz_html_pdf.Checked
    End Sub

End Class
