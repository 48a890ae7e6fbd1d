' Handles the save button of the configuration form. A long chain of checks runs first. The first
' check that fails switches the tab control to the page holding the problem control, shows a
' message on that control through TipShowUni and leaves without changing anything. When every
' check passes, control values are copied into five configuration objects held on Form1 (konf,
' konfFS, konfNal, konfMailing and konfKsef), and the trigger routine for document correction is
' called along the way. The objects are then written in a fixed order with WriteConfig. Only after
' all five writes succeed does SprawdzFlagiDokumenty run and the form close.
Partial Public Class fm_konfiguracja
    Inherits Form

    ''' <summary>
    ''' Checks run top to bottom and only the first failure is reported, so the user fixes problems
    ''' one at a time. Each early Exit Sub happens before any Form1 configuration object is touched,
    ''' so a rejected save leaves the shared settings exactly as they were.
    ''' </summary>
    Private Sub bt_zapisz_Click(sender As Object, e As EventArgs) Handles bt_Ogolne_Zapisz.Click
        ' KEK is built on the shared connection from Form1.Myconn. It is used only to load the
        ' e-mail account configuration and to read the default account id for the read-receipt
        ' checks below.
        Dim KEK As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, 0, Nothing)
        ' An empty DTEmailKonfg table stops the save before the default account is even loaded,
        ' and the message is pointed at the dgvEmail grid on the general tab.
        If DTEmailKonfg.Rows.Count = 0 Then
            tbc.SelectTab(tb_Og)
            TipShowUni(dgvEmail, ToolTip1, "Nie zdefiniowane konta E-mail", True, 1.5D)
            Exit Sub
        End If

        ' A False result from ZaladujKonfiguracjeEmail(-1, ...) is reported as a missing default
        ' account. The three DomyslnyEmailKonfId calls that follow depend on this load having
        ' succeeded.
        If Not KEK.ZaladujKonfiguracjeEmail(-1, Nothing) Then
            tbc.SelectTab(tb_Og)
            TipShowUni(dgvEmail, ToolTip1, "Brak domyślnego konta E-mail", True, 1.5D)
            Exit Sub
        End If

        ' Each call gets its read-receipt checkbox, its tab, the default account id and a section
        ' number of 1, 2 or 3. No message is shown here on False, so any message comes from
        ' SprawdzAdresDoPotwierdzen itself.
        If Not SprawdzAdresDoPotwierdzen(ch_FS_PotwierdzeniePrzeczytania, tb_FS, KEK.DomyslnyEmailKonfId(Nothing), 1) Then Exit Sub
        If Not SprawdzAdresDoPotwierdzen(ch_Nal_PotwierdzeniePrzeczytania, tb_Nal, KEK.DomyslnyEmailKonfId(Nothing), 2) Then Exit Sub
        If Not SprawdzAdresDoPotwierdzen(ch_Wez_PotwierdzeniePrzeczytania, tb_Wez, KEK.DomyslnyEmailKonfId(Nothing), 3) Then Exit Sub
        ' Each of the three warehouse pickers, and the document picker after them, needs at least
        ' one ticked ID. An empty ZaznaczoneID array blocks the save whatever else is set.
        If OpcMagFS.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(lk_FS_magazyny, ToolTip1, "Nie wybrane magazyny", True, 1.5D)
            Exit Sub
        End If
        If OpcMagNal.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(lk_FS_magazyny, ToolTip1, "Nie wybrane magazyny", True, 1.5D)
            Exit Sub
        End If
        If OpcMagWez.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab("tb_Wez")
            TipShowUni(lk_FS_magazyny, ToolTip1, "Nie wybrane magazyny", True, 1.5D)
            Exit Sub
        End If
        If OpcDok.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(lk_FS_WybierzDokumenty, ToolTip1, "Nie wybrane dokumenty", True, 1.5D)
            Exit Sub
        End If

        ' An account combo whose CzekaNaWybor is set still has no account chosen. The four
        ' sections are checked in the order FS, Nal, Wez, Mailing, and the first one found decides
        ' which tab opens.
        If CmbFSEmail.CzekaNaWybor Then
            tbc.SelectTab(tb_FS)
            TipShowUni(lk_FS_Email, ToolTip1, "Nie wybrane konto Email", True, 1.5D)
            Exit Sub
        End If
        If CmbNalEmail.CzekaNaWybor Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(lk_Nal_Email, ToolTip1, "Nie wybrane konto Email", True, 1.5D)
            Exit Sub
        End If
        If CmbWezEmail.CzekaNaWybor Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(lk_Wez_Email, ToolTip1, "Nie wybrane konto Email", True, 1.5D)
            Exit Sub
        End If
        If CmbMailEmail.CzekaNaWybor Then
            tbc.SelectTab(tb_Mailing)
            TipShowUni(lk_Mail_Email, ToolTip1, "Nie wybrane konto Email", True, 1.5D)
            Exit Sub
        End If
        ' When enabled, the custom field used for e-mail must be selected, and its TypPola must be
        ' 0 (UInteger.MinValue) or 3. For example, a field with TypPola 5 stops the save and one
        ' with 3 passes. Because OrElse short-circuits, PodajNazwePola is reached only once
        ' SelectedIndex is zero or more.
        If ch_FS_PoleWlasne_Email.Checked AndAlso (cmb_FS_PoleWlasne_Email.SelectedIndex < 0 OrElse (Form1.PodajNazwePola(DicFsPwEmail.SelectedId).TypPola <> UInteger.MinValue AndAlso Form1.PodajNazwePola(DicFsPwEmail.SelectedId).TypPola <> 3)) Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_PoleWlasne_Email, ToolTip1, "Brak lub Wybrano błędny typ pola własnego", True, 1.5D)
            Exit Sub
        End If
        ' This applies the same type rule to the Nal section's custom e-mail field. The Wez and
        ' Mailing checks below repeat it unchanged.
        If ch_Nal_PoleWlasne_Email.Checked AndAlso (cmb_Nal_PoleWlasne_Email.SelectedIndex < 0 OrElse (Form1.PodajNazwePola(DicNalPwEmail.SelectedId).TypPola <> UInteger.MinValue AndAlso Form1.PodajNazwePola(DicNalPwEmail.SelectedId).TypPola <> 3)) Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(cmb_Nal_PoleWlasne_Email, ToolTip1, "Brak lub Wybrano błędny typ pola własnego", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_PoleWlasne_Email.Checked AndAlso (cmb_Wez_PoleWlasne_Email.SelectedIndex < 0 OrElse (Form1.PodajNazwePola(DicWezPwEmail.SelectedId).TypPola <> UInteger.MinValue AndAlso Form1.PodajNazwePola(DicWezPwEmail.SelectedId).TypPola <> 3)) Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(cmb_Wez_PoleWlasne_Email, ToolTip1, "Brak lub Wybrano błędny typ pola własnego", True, 1.5D)
            Exit Sub
        End If
        If ch_Mail_PoleWlasne_Email.Checked AndAlso (cmb_Mail_PoleWlasne_Email.SelectedIndex < 0 OrElse (Form1.PodajNazwePola(DicMailPwEmail.SelectedId).TypPola <> UInteger.MinValue AndAlso Form1.PodajNazwePola(DicMailPwEmail.SelectedId).TypPola <> 3)) Then
            tbc.SelectTab(tb_Mailing)
            TipShowUni(cmb_Mail_PoleWlasne_Email, ToolTip1, "Brak lub Wybrano błędny typ pola własnego", True, 1.5D)
            Exit Sub
        End If
        ' Flag, category, feature and bank-account options need a selection only while their
        ' checkbox is ticked. An unticked option passes whatever its combo holds, and the save
        ' step later stores -1 for it.
        If ch_Wez_Wyslij_Flaga.Checked AndAlso cmb_Wez_Wyslij_Flaga.SelectedIndex < 0 Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(cmb_Wez_Wyslij_Flaga, ToolTip1, "Wybierz Flagę", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_Flaga.Checked AndAlso cmb_FS_Flaga.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_Flaga, ToolTip1, "Wybierz Flagę", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_Flaga_Wyslij.Checked AndAlso cmb_FS_Flaga_Wyslij.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_Flaga_Wyslij, ToolTip1, "Wybierz Flagę", True, 1.5D)
            Exit Sub
        End If

        If ch_FS_Kat_Wyslij.Checked AndAlso cmb_FS_Kat_Wyslij.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_Kat_Wyslij, ToolTip1, "Wybierz Kategorię", True, 1.5D)
            Exit Sub
        End If

        If ch_FS_Cecha_Wysji_FS.Checked AndAlso cmb_FS_Cecha_Wysji_FS.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_Cecha_Wysji_FS, ToolTip1, "Wybierz Cechę", True, 1.5D)
            Exit Sub
        End If
        If ch_Nal_Cecha_Wysji_Nal.Checked AndAlso cmb_Nal_Cecha_Wysji_Nal.SelectedIndex < 0 Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(cmb_Nal_Cecha_Wysji_Nal, ToolTip1, "Wybierz Cechę", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_Cecha_Wysji_Wez.Checked AndAlso cmb_Wez_Cecha_Wysji_Wez.SelectedIndex < 0 Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(cmb_Wez_Cecha_Wysji_Wez, ToolTip1, "Wybierz Cechę", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_RachBank.Checked AndAlso cmb_Wez_RachBank.SelectedIndex < 0 Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(ch_Wez_RachBank, ToolTip1, "Wybierz Rachunek Bankowy", True, 1.5D)
            Exit Sub
        End If


        ' Start dates must fall inside fixed windows. The lower bound differs per picker, and all
        ' four share the same upper bound. The comparisons are strict, so a value equal to either
        ' bound is accepted and only values outside it fail.
        If dt_FS.Value < New Date(1990, 1, 1) Or dt_FS.Value > New Date(2050, 1, 1) Then
            tbc.SelectTab(tb_FS)
            TipShowUni(dt_FS, ToolTip1, "Błędny zakres dat", True, 1.5D)
            Exit Sub
        End If
        If dt_MailKhStart.Value < New Date(1980, 1, 1) Or dt_MailKhStart.Value > New Date(2050, 1, 1) Then
            tbc.SelectTab(tb_Mailing)
            TipShowUni(dt_MailKhStart, ToolTip1, "Błędny zakres dat", True, 1.5D)
            Exit Sub
        End If
        If dt_KSEF.Value < New Date(2020, 1, 1) Or dt_KSEF.Value > New Date(2050, 1, 1) Then
            tbc.SelectTab(tb_KSEF)
            TipShowUni(dt_KSEF, ToolTip1, "Błędny zakres dat", True, 1.5D)
            Exit Sub
        End If
        If dt_wez.Value < New Date(1990, 1, 1) Or dt_wez.Value > New Date(2050, 1, 1) Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(dt_wez, ToolTip1, "Błędny zakres dat", True, 1.5D)
            Exit Sub
        End If

        ' The text is trimmed before the emptiness test, so an address made only of spaces counts
        ' as missing. The value saved further down is the Text as typed, without trimming.
        If ch_FS_Kopia_email.Checked AndAlso String.IsNullOrEmpty(tx_FS_Kopia_email.Text.Trim) Then
            tbc.SelectTab(tb_FS)
            TipShowUni(tx_FS_Kopia_email, ToolTip1, "Brak adresu E-mail", True, 1.5D)
            Exit Sub
        End If
        ' A watermark text is required only when both attaching the document and its watermark are
        ' ticked for that section. Either box left unticked skips the check.
        If ch_Nal_DolaczDokum.Checked AndAlso ch_Nal_DolaczDokum_WaterMark.Checked AndAlso String.IsNullOrEmpty(tx_Nal_DolaczDokum_WaterMark.Text.Trim) Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(tx_Nal_Kopia_email, ToolTip1, "Brak podanego tesktu", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_DolaczDokum.Checked AndAlso ch_Wez_DolaczDokum_WaterMark.Checked AndAlso String.IsNullOrEmpty(tx_Wez_DolaczDokum_WaterMark.Text.Trim) Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(tx_Wez_Kopia_email, ToolTip1, "Brak podanego tesktu", True, 1.5D)
            Exit Sub
        End If
        If ch_Nal_Kopia_email.Checked AndAlso String.IsNullOrEmpty(tx_Nal_Kopia_email.Text.Trim) Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(tx_Nal_Kopia_email, ToolTip1, "Brak adresu E-mail", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_Kopia_email.Checked AndAlso String.IsNullOrEmpty(tx_Wez_Kopia_email.Text.Trim) Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(tx_Wez_Kopia_email, ToolTip1, "Brak adresu E-mail", True, 1.5D)
            Exit Sub
        End If
        If ch_Mail_Kopia_email.Checked AndAlso String.IsNullOrEmpty(tx_Mail_Kopia_email.Text.Trim) Then
            tbc.SelectTab(tb_Mailing)
            TipShowUni(tx_Mail_Kopia_email, ToolTip1, "Brak adresu E-mail", True, 1.5D)
            Exit Sub
        End If
        ' cmb_Wez_Dokumenty must always have a selection, since no checkbox gates it. Its list
        ' index, not an id, is what gets saved into konfNal.VInt4.
        If cmb_Wez_Dokumenty.SelectedIndex < 0 Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(cmb_Wez_Dokumenty, ToolTip1, "Brak wyboru dokumentów", True, 1.5D)
            Exit Sub
        End If


        ' A save directory is required per section when its checkbox is ticked. Only emptiness
        ' after trimming is tested here. Nothing checks that the path exists.
        If ch_FS_zapisz_html_pdf.Checked AndAlso String.IsNullOrEmpty(tx_FS_zapisz_html_pdf.Text.Trim) Then
            tbc.SelectTab(tb_FS)
            TipShowUni(tx_FS_zapisz_html_pdf, ToolTip1, "Brak katalogu do zapisu", True, 1.5D)
            Exit Sub
        End If
        If ch_Nal_zapisz_html_pdf.Checked AndAlso String.IsNullOrEmpty(tx_Nal_zapisz_html_pdf.Text.Trim) Then
            tbc.SelectTab(tb_Nal)
            TipShowUni(tx_Nal_zapisz_html_pdf, ToolTip1, "Brak katalogu do zapisu", True, 1.5D)
            Exit Sub
        End If
        If ch_Wez_zapisz_html_pdf.Checked AndAlso String.IsNullOrEmpty(tx_Wez_zapisz_html_pdf.Text.Trim) Then
            tbc.SelectTab(tb_Wez)
            TipShowUni(tx_Wez_zapisz_html_pdf, ToolTip1, "Brak katalogu do zapisu", True, 1.5D)
            Exit Sub
        End If
        If ch_Mail_zapisz_html_pdf.Checked AndAlso String.IsNullOrEmpty(tx_Mail_zapisz_html_pdf.Text.Trim) Then
            tbc.SelectTab(tb_Mailing)
            TipShowUni(tx_Mail_zapisz_html_pdf, ToolTip1, "Brak katalogu do zapisu", True, 1.5D)
            Exit Sub
        End If
        ' Each ticked template option needs a selection in its Dic list, and a SelectedIndex below
        ' zero means nothing is chosen. The same index test is repeated when the ids are stored,
        ' so an unticked option always saves -1.
        If ch_FS_wz_FS.Checked AndAlso DicFS.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_FS, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_KFS.Checked AndAlso DicKFS.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_KFS, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_FSzal.Checked AndAlso DicFSzal.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_FSzal, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_FS_zalN.Checked AndAlso DicFSZalN.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_FS_zalN, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_PAI.Checked AndAlso DicPAi.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_PAI, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        ' When Form1.IsGarlara is set, the supplier code is required regardless of any checkbox.
        ' Both the outer tab and the nested tbc_fs2_Pliki tab are switched so the text box is
        ' actually visible when the message appears.
        If Form1.IsGarlara AndAlso String.IsNullOrEmpty(tx_kghm_KodDostawcy.Text) Then
            tbc.SelectTab(tb_FS2)
            tbc_fs2_Pliki.SelectTab(tb2_kghm)
            TipShowUni(tx_kghm_KodDostawcy, ToolTip1, "Wpisz kod dostawcy KGHM", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_WZ.Checked AndAlso DicWZ.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_WZ, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_WZV.Checked AndAlso DicWZV.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_WZV, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If
        If ch_FS_wz_Komp.Checked AndAlso DicKmp.SelectedIndex < 0 Then
            tbc.SelectTab(tb_FS)
            TipShowUni(cmb_FS_wz_Komp, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub
        End If

        ' The list of domains to skip must be non-blank when its option is ticked. The trimmed
        ' text is what gets stored into konfFS.VStr6.
        If ch_FS_PominDomeny.Checked AndAlso String.IsNullOrEmpty(tx_FS_PominDomeny.Text.Trim) Then
            tbc.SelectTab(tb_FS)
            TipShowUni(tx_FS_PominDomeny, ToolTip1, "Podaj domeny", True, 1.5D)
            Exit Sub
        End If

        ' The consent custom field accepts TypPola 0, 2, 3, 4 or 7, which is a wider set than the
        ' e-mail fields allow. A value must also be picked in the companion combo. Only that
        ' combo's index is stored later.
        If ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked Then
            If cmb_Ogolne_PoleWlasneKh_Brak_Zgody.SelectedIndex < 0 OrElse (Form1.PodajNazwePola(DicKhPwBrakZgody.SelectedId).TypPola <> UInteger.MinValue AndAlso Form1.PodajNazwePola(DicKhPwBrakZgody.SelectedId).TypPola <> 2 AndAlso Form1.PodajNazwePola(DicKhPwBrakZgody.SelectedId).TypPola <> 3 AndAlso Form1.PodajNazwePola(DicKhPwBrakZgody.SelectedId).TypPola <> 4 AndAlso Form1.PodajNazwePola(DicKhPwBrakZgody.SelectedId).TypPola <> 7) Then
                tbc.SelectTab(tb_Og)
                TipShowUni(cmb_Ogolne_PoleWlasneKh_Brak_Zgody, ToolTip1, "Brak wyboru pola własnego lub błedny typ", True, 1.5D)
                Exit Sub
            End If
            If cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.SelectedIndex < 0 Then
                tbc.SelectTab(tb_Og)
                TipShowUni(cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc, ToolTip1, "Brak wyboru wartości", True, 1.5D)
                Exit Sub
            End If
        End If

        ' The repeat count must lie between 0 and 50 inclusive. For example, 50 passes and 51
        ' fails. CInt converts the value further down.
        If IsDBNull(num_ilosc_powtorzen.Value) OrElse num_ilosc_powtorzen.Value < 0 OrElse num_ilosc_powtorzen.Value > 50 Then
            tbc.SelectTab(tb_Og)
            TipShowUni(num_ilosc_powtorzen, ToolTip1, "Wpisz poprawną ilość", True, 1.5D)
            Exit Sub
        End If

        ' AndAlso binds tighter than OrElse, so the 5 to 12 range is enforced whether or not
        ' ch_Ogolne_Crystal_JakoscPDF is ticked. The checkbox only decides later whether the
        ' number or -1 is stored.
        If (ch_Ogolne_Crystal_JakoscPDF.Checked AndAlso IsDBNull(num_Ogolne_Crystal_JakoscPDF.Value)) OrElse num_Ogolne_Crystal_JakoscPDF.Value < 5 OrElse num_Ogolne_Crystal_JakoscPDF.Value > 12 Then
            tbc.SelectTab(tb_Og)
            TipShowUni(num_Ogolne_Crystal_JakoscPDF, ToolTip1, "Wpisz poprawną ilość", True, 1.5D)
            Exit Sub
        End If

        ' Users allowed to run the program and users allowed to open the configuration must each
        ' include at least one entry. The document-correction lock needs users only when it is
        ' ticked.
        If ch_upr_BlokadaPoprawyDok.Checked AndAlso OpcUzPoprawDok.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_Upr)
            TipShowUni(lk_upr_BlokadaPoprawyDok, ToolTip1, "Wybierz użytkowników", True, 1.5D)
            Exit Sub
        End If
        If OpcUzUruchom.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_Upr)
            TipShowUni(lk_upr_UruchomProgram, ToolTip1, "Wybierz użytkowników", True, 1.5D)
            Exit Sub
        End If
        If OpcUzKonfig.ZaznaczoneID.Length = 0 Then
            tbc.SelectTab(tb_Upr)
            TipShowUni(lk_upr_UruchomKonfiguracje, ToolTip1, "Wybierz użytkowników", True, 1.5D)
            Exit Sub
        End If

        'zapis danych

        With Form1.konf
            ' From here on every check has passed. Values go into generic slots (VStr, VInt,
            ' VBool, VMoney) whose meaning comes only from this mapping, so moving a control to
            ' another slot changes what every reader of that slot receives.
            .VStr1 = tx_email_alert.Text.Trim
            .VStrL9 = OpcUzUruchom.ZaznaczoneIdStrToSplit
            .VStrL10 = OpcUzKonfig.ZaznaczoneIdStrToSplit
            .VInt1 = CmbFSEmail.WybraneId
            If ch_Ogolne_PoleWlasneKh_Brak_Zgody.Checked Then
                ' Stores the field's IDPola, not its list index.
                .VInt2 = DicKhPwBrakZgody.SelectedId
            Else
                ' -1100 is stored when the consent field is off. Nal and Wez use the same code for
                ' their custom e-mail fields, while FS and Mailing use -1110.
                .VInt2 = -1100
            End If
            ' This line sits outside the If, so the value combo's index is saved even when the
            ' consent option is off. With no selection it stores -1.
            .VInt3 = cmb_Ogolne_PoleWlasneKh_Brak_Zgody_Wartosc.SelectedIndex
            ' CInt rounds to the nearest integer, with halves going to even, so 2.5 would be
            ' stored as 2 and 3.5 as 4.
            .VInt4 = CInt(num_ilosc_powtorzen.Value)
            ' A personnel id is kept only when the option is ticked and something is selected.
            ' Otherwise -1 is stored.
            If ch_Personel.Checked AndAlso DicPersonel.SelectedIndex >= 0 Then
                .VInt5 = DicPersonel.SelectedId
            Else
                .VInt5 = -1
            End If
            .VInt6 = CmbWezEmail.WybraneId
            .VInt7 = cmb_Nal_DolaczDokum_WaterMark_Color.SelectedIndex
            .VInt8 = cmb_Wez_DolaczDokum_WaterMark_Color.SelectedIndex
            .VBool1 = ch_Ogolne_CRM_Zgoda_Email.Checked
            .VBool2 = ch_Ogolne_Blady_Wysylki.Checked
            ' Asynchronous sending stores 0 when off. When on, values from 2 to 5 are kept and
            ' anything else becomes 2. For example, 4 stores 4, while 7 stores 2, and so does 1,
            ' because the test is strictly greater than 1.
            If ch_MaileAsynchroniczne.Checked Then
                If num_MaileAsynchroniczne.Value > 1 AndAlso num_MaileAsynchroniczne.Value < 6 Then
                    .VInt9 = CInt(num_MaileAsynchroniczne.Value)
                Else
                    .VInt9 = 2
                End If
            Else
                .VInt9 = 0
            End If

            .VBool4 = ch_Ogolne_Crystal_JakoscPDF.Checked
            .VBool6 = ch_Nal_DolaczDokum.Checked
            .VBool7 = ch_Wez_DolaczDokum.Checked
            .VBool8 = ch_Nal_TylkoFlagaKategoria.Checked
            .VBool9 = ch_Nal_DolaczDokum_WaterMark.Checked
            .VBool10 = ch_Wez_DolaczDokum_WaterMark.Checked
            ' VMoney1 to VMoney4 receive the WybraneId values of the four zip combos, not amounts.
            .VMoney1 = CmbZipFS.WybraneId
            .VMoney2 = CmbZipNal.WybraneId
            .VMoney3 = CmbZipWez.WybraneId
            .VMoney4 = CmbZipMail.WybraneId
            ' -1 marks the PDF quality as unset when the checkbox is off. When it is on, the
            ' already validated value from 5 to 12 is stored unchanged.
            .VMoney5 = If(ch_Ogolne_Crystal_JakoscPDF.Checked, num_Ogolne_Crystal_JakoscPDF.Value, -1D)

        End With

        ' konfFS holds the FS section's settings. It also holds the recipient options of the Nal
        ' and Wez sections and the document-correction lock users.
        With Form1.konfFS
            .VBool1 = ch_FS_EmailGlowny.Checked
            .VBool2 = ch_FS_powtorzwysylke_blad.Checked
            If ch_FS_Kopia_email.Checked Then
                .VStr2 = tx_FS_Kopia_email.Text
            Else
                .VStr2 = ""
            End If
            If ch_FS_zapisz_html_pdf.Checked Then
                .VStr3 = tx_FS_zapisz_html_pdf.Text
            Else
                .VStr3 = ""
            End If
            ' Start dates are stored as text through dt2str with Dt2StrPolska. The same format is
            ' used for every date this method saves.
            .VStr4 = dt2str(dt_FS.Value, Daty2StrEnum.Dt2StrPolska)
            .VStr5 = OpcDok.ZaznaczoneIdStrToSplit
            If ch_FS_PominDomeny.Checked Then
                .VStr6 = tx_FS_PominDomeny.Text.Trim
            Else
                .VStr6 = ""
            End If
            .VStrL8 = OpcMagFS.ZaznaczoneIdStrToSplit
            ' Ticking the lock passes the chosen users in SQL form to ZapiszTriggerPoprawyDok, and
            ' unticking calls UsunTriggerPoprawyDok. This runs before any WriteConfig, so it takes
            ' effect even if a later write fails.
            If ch_upr_BlokadaPoprawyDok.Checked Then
                .VStrL9 = OpcUzPoprawDok.ZaznaczoneIdStrToSplit
                ZapiszTriggerPoprawyDok(OpcUzPoprawDok.ZaznaczoneIdSQLStr)
            Else
                UsunTriggerPoprawyDok()
                .VStrL9 = ""
            End If


            ' Template ids follow one pattern: the chosen id when the box is ticked and something
            ' is selected, otherwise -1. The PAI template goes into VInt10, out of sequence with
            ' VInt1 to VInt4.
            If ch_FS_wz_FS.Checked AndAlso DicFS.SelectedIndex >= 0 Then
                .VInt1 = DicFS.SelectedId
            Else
                .VInt1 = -1
            End If
            If ch_FS_wz_KFS.Checked AndAlso DicKFS.SelectedIndex >= 0 Then
                .VInt2 = DicKFS.SelectedId
            Else
                .VInt2 = -1
            End If
            If ch_FS_wz_FSzal.Checked AndAlso DicFSzal.SelectedIndex >= 0 Then
                .VInt3 = DicFSzal.SelectedId
            Else
                .VInt3 = -1
            End If
            If ch_FS_wz_FS_zalN.Checked AndAlso DicFSZalN.SelectedIndex >= 0 Then
                .VInt4 = DicFSZalN.SelectedId
            Else
                .VInt4 = -1
            End If
            If ch_FS_wz_PAI.Checked AndAlso DicPAi.SelectedIndex >= 0 Then
                .VInt10 = DicPAi.SelectedId
            Else
                .VInt10 = -1
            End If
            If ch_FS_Cecha_Wysji_FS.Checked AndAlso DicFSKhCecha.SelectedIndex >= 0 Then
                .VInt5 = DicFSKhCecha.SelectedId
            Else
                .VInt5 = -1
            End If
            If ch_FS_PoleWlasne_Email.Checked AndAlso DicFsPwEmail.SelectedIndex >= 0 Then
                .VInt6 = DicFsPwEmail.SelectedId
            Else
                ' An unset FS custom e-mail field stores -1110, the same code the Mailing section
                ' uses.
                .VInt6 = -1110
            End If
            ' The comment option in VBool3 is saved only together with the flag. Dropping the flag
            ' resets it to False even if ch_FS_FlagaKomentarz is ticked.
            If ch_FS_Flaga.Checked AndAlso DicFSFlaga.SelectedIndex >= 0 Then
                .VInt7 = DicFSFlaga.SelectedId
                .VBool3 = ch_FS_FlagaKomentarz.Checked
            Else
                .VInt7 = -1
                .VBool3 = False
            End If
            If ch_FS_Flaga_Wyslij.Checked AndAlso DicFSFlagaWys.SelectedIndex >= 0 Then
                .VInt8 = DicFSFlagaWys.SelectedId
            Else
                .VInt8 = -1
            End If
            If ch_FS_Kat_Wyslij.Checked AndAlso DicFSKatWys.SelectedIndex >= 0 Then
                .VInt9 = DicFSKatWys.SelectedId
            Else
                .VInt9 = -1
            End If
            .VBool4 = ch_FS_PotwierdzeniePrzeczytania.Checked
            .VBool6 = ch_FS_ZgodaEfaktura.Checked
            ' The recipient options of the Nal and Wez sections are stored here in konfFS, not in
            ' konfNal.
            .VBool7 = ch_FS_OdbiorcaFS.Checked
            .VBool8 = ch_Nal_OdbiorcaFS.Checked
            .VBool9 = ch_Wez_OdbiorcaFS.Checked
            .VBool10 = ch_FS_NieLaczDokumentow.Checked
        End With

        With Form1.konfNal
            ' konfNal carries both Nal and Wez settings. Watermark texts are saved trimmed whether
            ' or not their checkboxes are ticked, and a blank box gives an empty string.
            .VStr1 = If(String.IsNullOrEmpty(tx_Nal_DolaczDokum_WaterMark.Text.Trim), "", tx_Nal_DolaczDokum_WaterMark.Text.Trim)
            If ch_Nal_Kopia_email.Checked Then
                .VStr2 = tx_Nal_Kopia_email.Text
            Else
                .VStr2 = ""
            End If
            If ch_Nal_zapisz_html_pdf.Checked Then
                .VStr3 = tx_Nal_zapisz_html_pdf.Text
            Else
                .VStr3 = ""
            End If
            .VStr4 = If(String.IsNullOrEmpty(tx_Wez_DolaczDokum_WaterMark.Text.Trim), "", tx_Wez_DolaczDokum_WaterMark.Text.Trim)
            If ch_Wez_zapisz_html_pdf.Checked Then
                .VStr5 = tx_Wez_zapisz_html_pdf.Text
            Else
                .VStr5 = ""
            End If
            If ch_Wez_Kopia_email.Checked Then
                .VStr6 = tx_Wez_Kopia_email.Text
            Else
                .VStr6 = ""
            End If
            ' Only the Wez start date is kept in konfNal.VStr7. The FS date went into
            ' konfFS.VStr4.
            .VStr7 = dt2str(dt_wez.Value, Daty2StrEnum.Dt2StrPolska)
            .VStrL8 = OpcMagNal.ZaznaczoneIdStrToSplit
            .VStrL9 = OpcMagWez.ZaznaczoneIdStrToSplit


            If ch_Wez_Cecha_Wysji_Wez.Checked AndAlso DicWezKhCecha.SelectedIndex >= 0 Then
                .VInt1 = DicWezKhCecha.SelectedId
            Else
                .VInt1 = -1
            End If
            If ch_Wez_PoleWlasne_Email.Checked AndAlso DicWezPwEmail.SelectedIndex >= 0 Then
                .VInt2 = DicWezPwEmail.SelectedId
            Else
                ' -1100 marks the Wez custom e-mail field as off, matching the Nal field and
                ' konf.VInt2.
                .VInt2 = -1100
            End If
            ' The Nal account id lands here, while the Wez account id was saved in konf.VInt6 and
            ' the FS account id in konf.VInt1.
            .VInt3 = CmbNalEmail.WybraneId
            .VInt4 = cmb_Wez_Dokumenty.SelectedIndex

            If ch_Nal_Cecha_Wysji_Nal.Checked AndAlso DicNalKhCecha.SelectedIndex >= 0 Then
                .VInt5 = DicNalKhCecha.SelectedId
            Else
                .VInt5 = -1
            End If
            If ch_Nal_PoleWlasne_Email.Checked AndAlso DicNalPwEmail.SelectedIndex >= 0 Then
                .VInt6 = DicNalPwEmail.SelectedId
            Else
                .VInt6 = -1100
            End If
            If ch_Wez_RachBank.Checked AndAlso DicWezRachBank.SelectedIndex >= 0 Then
                .VInt7 = DicWezRachBank.SelectedId
            Else
                .VInt7 = -1
            End If
            ' The CmbMNalCecha and CmbMWezCecha ids are stored with no checkbox or CzekaNaWybor
            ' check.
            .VInt8 = CmbMNalCecha.WybraneId
            .VInt9 = CmbMWezCecha.WybraneId
            If ch_Wez_Wyslij_Flaga.Checked AndAlso DicWezFlagaWys.SelectedIndex >= 0 Then
                .VInt10 = DicWezFlagaWys.SelectedId
            Else
                .VInt10 = -1
            End If
            ' Although these lines sit inside the konfNal block, they write to Form1.konfMailing.
            ' The three Wez FlagaPon selections therefore end up in konfMailing.VInt6 to VInt8,
            ' which the Mailing block below never overwrites.
            If ch_Wez_FlagaPon1.Checked AndAlso DicWezFlagaPon1.SelectedIndex >= 0 Then
                Form1.konfMailing.VInt6 = DicWezFlagaPon1.SelectedId
            Else
                Form1.konfMailing.VInt6 = -1
            End If
            If ch_Wez_FlagaPon2.Checked AndAlso DicWezFlagaPon2.SelectedIndex >= 0 Then
                Form1.konfMailing.VInt7 = DicWezFlagaPon2.SelectedId
            Else
                Form1.konfMailing.VInt7 = -1
            End If
            If ch_Wez_FlagaPon3.Checked AndAlso DicWezFlagaPon3.SelectedIndex >= 0 Then
                Form1.konfMailing.VInt8 = DicWezFlagaPon3.SelectedId
            Else
                Form1.konfMailing.VInt8 = -1
            End If
            .VBool1 = ch_Nal_EmailGlowny.Checked
            .VBool2 = ch_Wez_EmailGlowny.Checked
            .VBool3 = ch_Wez_powtorzwysylke_blad.Checked
            .VBool4 = ch_Nal_Sciagalne.Checked
            .VBool5 = ch_Wez_Sciagalne.Checked
            .VBool6 = ch_Nal_ZapiszWindykacja.Checked
            .VBool7 = ch_Wez_ZapiszWindykacja.Checked
            .VBool8 = ch_Nal_PotwierdzeniePrzeczytania.Checked
            .VBool9 = ch_Wez_PotwierdzeniePrzeczytania.Checked
            .VBool10 = ch_Wez_WysokiPriorytet.Checked
            ' Watermark font size and slant are stored as raw values whether or not a watermark is
            ' enabled.
            .VMoney1 = num_Nal_DolaczDokum_WaterMark_FontSize.Value
            .VMoney2 = num_Nal_DolaczDokum_WaterMark_Pochyl.Value
            .VMoney3 = num_Wez_DolaczDokum_WaterMark_FontSize.Value
            .VMoney4 = num_Wez_DolaczDokum_WaterMark_Pochyl.Value
            ' The threshold amount is kept only when ticked and above zero. For example, a ticked
            ' 0 stores -1, a ticked 150 stores 150, and an unticked box stores -1.
            If ch_Wez_ProgKwota.Checked AndAlso num_Wez_ProgKwota.Value > 0 Then
                .VMoney5 = num_Wez_ProgKwota.Value
            Else
                .VMoney5 = -1
            End If
        End With

        With Form1.konfMailing
            ' konfMailing also receives the WZ, WZV and Komp template ids chosen on the FS tab,
            ' using the same "-1 when off" rule.
            .VInt1 = CmbMailEmail.WybraneId
            If ch_Mail_PoleWlasne_Email.Checked AndAlso DicMailPwEmail.SelectedIndex >= 0 Then
                .VInt2 = DicMailPwEmail.SelectedId
            Else
                .VInt2 = -1110
            End If
            If ch_FS_wz_WZ.Checked AndAlso DicWZ.SelectedIndex >= 0 Then
                .VInt3 = DicWZ.SelectedId
            Else
                .VInt3 = -1
            End If
            If ch_FS_wz_WZV.Checked AndAlso DicWZV.SelectedIndex >= 0 Then
                .VInt4 = DicWZV.SelectedId
            Else
                .VInt4 = -1
            End If
            If ch_FS_wz_Komp.Checked AndAlso DicKmp.SelectedIndex >= 0 Then
                .VInt5 = DicKmp.SelectedId
            Else
                .VInt5 = -1
            End If

            .VBool1 = ch_Nal_NieWysylajKFS.Checked
            .VBool2 = ch_Mail_EmailGlowny.Checked
            .VBool3 = ch_kghm_PDF.Checked
            ' VBool4 is forced to False when Form1.Myconn.GTWersja is below 7100, whatever
            ' ch_FS_KSEF shows.
            .VBool4 = Form1.Myconn.GTWersja >= 7100 AndAlso ch_FS_KSEF.Checked
            .VBool6 = ch_kghm_PozZam.Checked
            .VBool7 = ch_FS_NrFakturyPlik.Checked

            If ch_Mail_Kopia_email.Checked Then
                .VStr1 = tx_Mail_Kopia_email.Text
            Else
                .VStr1 = ""
            End If

            ' Saved even when IsGarlara is off. The check above requires it only when IsGarlara
            ' is on.
            .VStr5 = tx_kghm_KodDostawcy.Text.Trim
            If ch_Mail_zapisz_html_pdf.Checked Then
                .VStr6 = tx_Mail_zapisz_html_pdf.Text
            Else
                .VStr6 = ""
            End If

            ' The mailing start date uses the same dt2str format as the other sections.
            .VStr7 = dt2str(dt_MailKhStart.Value, Daty2StrEnum.Dt2StrPolska)
        End With
        ' num_KSEF_paczka has no range check before saving, so CInt converts whatever value it
        ' holds. VBool3 records only whether rb_KSEF_offline_poprz is the chosen radio button.
        With Form1.konfKsef
            .VStr1 = tx_KSEF_email_blad.Text.Trim
            .VStr4 = dt2str(dt_KSEF.Value, Daty2StrEnum.Dt2StrPolska)
            .VInt1 = CInt(num_KSEF_paczka.Value)
            .VBool1 = ch_KSEF_NieWysylaj.Checked
            .VBool3 = rb_KSEF_offline_poprz.Checked
            If ch_KSEF_Flaga_Wyslij.Checked AndAlso DicKsefFlagaWys.SelectedIndex >= 0 Then
                .VInt8 = DicKsefFlagaWys.SelectedId
            Else
                .VInt8 = -1
            End If
            If ch_KSEF_Kat_Wyslij.Checked AndAlso DicKsefKatWys.SelectedIndex >= 0 Then
                .VInt9 = DicKsefKatWys.SelectedId
            Else
                .VInt9 = -1
            End If

        End With

        ' Writes go in a fixed order and stop at the first failure. Objects written earlier stay
        ' written and later ones are skipped. All five in-memory objects already hold the new
        ' values whichever way this turns out.
        If Not Form1.konf.WriteConfig(Nothing, Nothing) Then GoTo blad
        If Not Form1.konfFS.WriteConfig(Nothing, Nothing) Then GoTo blad
        If Not Form1.konfNal.WriteConfig(Nothing, Nothing) Then GoTo blad
        If Not Form1.konfMailing.WriteConfig(Nothing, Nothing) Then GoTo blad
        If Not Form1.konfKsef.WriteConfig(Nothing, Nothing) Then GoTo blad


        ' SprawdzFlagiDokumenty is reached only after all five writes succeed.
        SprawdzFlagiDokumenty()

        ' Close is skipped on any write failure, so the form stays open with the user's input
        ' still in place.
        Close()

        Exit Sub
blad:
        ' blad is both the jump label and the routine called with the error message. After it
        ' returns, the method ends without closing the form.
        blad("Bład zapisu konfiguracji", Nothing, Nothing, Nothing)
    End Sub


End Class
