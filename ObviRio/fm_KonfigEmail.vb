' Edits one outgoing e-mail account in a dialog. On load it fills the fields from a stored
' configuration when KonfiguracjaId is positive, or sets defaults otherwise. The user can then
' change the encryption mode, sign in through Google or Microsoft OAuth2, send a test message and
' save. The OA2 helper and oAuth2Status are shared by the sign-in handlers, the loader, the test
' send and the save, and a password is demanded only while oAuth2Status is 0. After the form
' closes, the caller reads WynikDodawaniaKonta to learn the outcome.
Imports System.Runtime.CompilerServices
Imports ObviRio.JR.Utils.GUI.Forms

Public Class fm_KonfigEmail

    Public WynikDodawaniaKonta As Integer = -1 ' -1 nie uruchomione, 1 poprawnie zaktualizowane, 0 Nieudane
    ''' <summary>
    ''' Set by the caller before the form is shown. A value above 0 makes Load read that record, and
    ''' the same value is passed to the save call.
    ''' </summary>
    Public KonfiguracjaId As Integer = -1
    ''' <summary>
    ''' Fallback recipient for the test message, used when the confirmation-address field is empty.
    ''' </summary>
    Public tx_mail_alert As String
    Private ReadOnly cmbM_SSL As New ComboMenuBox
    ''' <summary>
    ''' One helper lives for the whole form, so tokens obtained by either sign-in button are still
    ''' there for the test send and the save.
    ''' </summary>
    Private ReadOnly OA2 As New OAuth2Helper(Nothing, -1)
    ''' <summary>
    ''' 0 means ordinary password login. It is set by LoadEmail or by the sign-in buttons.
    ''' </summary>
    Private oAuth2Status As Integer = 0 '1 Gmail; 2 MS/Office

    Private Sub bt_OK_Click(sender As System.Object, e As System.EventArgs) Handles bt_OK.Click
        Dim portSMTP As Integer = -1
        Dim _KE As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, oAuth2Status, OA2)
        If tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            Wspolne_RALSAZA.TipShowUni(tx_email_od, ToolTip1, "Błędna konfiguracja serwerów e-mail", True, 1.5D)
            Exit Sub
        End If
        ' A missing password is tolerated when an OAuth2 mode is active. Otherwise the user may
        ' still continue, for a relay-host setup, but the default button is No.
        If tx_smtp_login.Text.Trim.Length = 0 OrElse (tx_smtp_haslo.Text.Trim.Length = 0 AndAlso oAuth2Status = 0) Then
            If FlexibleMessageBox.Show("<b><c>UWAGA !!!<cr></b>Nie podano loginu lub hasła do logowania do skrzynki e-mail.<cr>Nie jest to prawidłowa konfiguracja.<cr><cr>Brak loginu/hasła stosuje tylko w wypadku konfiguracji wysyłki<cr>jako smtp-relay host.<cr><cr><b>Czy kontynuować ?", "Brak danych do logowania", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Wspolne_RALSAZA.TipShowUni(tx_smtp_login, ToolTip1, "Uzupełnij dane do logowania", True, 1.5D)
                Exit Sub
            End If
        End If
        ' Accepts ports 1 to 65534, for example "587". "0", "65535" and "abc" are rejected with a
        ' tooltip.
        If Not (IsNumeric(tx_smtp_port.Text) AndAlso Integer.TryParse(tx_smtp_port.Text, portSMTP) AndAlso portSMTP > 0) OrElse Not portSMTP < 65535 Then
            Wspolne_RALSAZA.TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True, 1.5D)
            Exit Sub
        End If

        ' The password is stored encoded through PassCode. On success the form closes with result
        ' 1. On failure the result is 0 and the dialog stays open for correction.
        If _KE.DodajPowrawKonfiguracjeEmail(KonfiguracjaId, ch_EmailDomyslny.Checked, tx_email_od.Text.Trim, tx_smtp_server.Text.Trim, tx_smtp_login.Text.Trim, Wspolne_RALSAZA.PassCode(tx_smtp_haslo.Text), portSMTP, cmbM_SSL.WybraneId, ch_Ogolne_Osadzone_Obrazki.Checked(), tx_email_potwierdzenia.Text.Trim, Nothing, oAuth2Status) Then
            WynikDodawaniaKonta = 1
            Me.Close()
        Else
            WynikDodawaniaKonta = 0
        End If

    End Sub

    Private Sub bt_Anuluj_Click(sender As System.Object, e As System.EventArgs) Handles bt_Anuluj.Click
        ' Cancel resets the result to -1, even after an earlier failed save set it to 0.
        WynikDodawaniaKonta = -1
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs after each encryption-option change. Option 2 turns port 587 or 25 into 465, and any
    ''' other option turns 465 back into 587. Custom ports are left as they are.
    ''' </summary>
    Private Sub prcPortSMTP()
        If (tx_smtp_port.Text = "587" OrElse tx_smtp_port.Text = "25") AndAlso cmbM_SSL.WybraneId = 2 Then tx_smtp_port.Text = "465"
        If tx_smtp_port.Text = "465" AndAlso cmbM_SSL.WybraneId <> 2 Then tx_smtp_port.Text = "587"
    End Sub

    Private Sub LoadEmail()
        Dim _KE As New KontoEmailKonfiguracja(Form1.Myconn.SqlConn, 42, oAuth2Status, OA2)
        If _KE.ZaladujKonfiguracjeEmail(KonfiguracjaId, Nothing) Then
            tx_email_od.Text = _KE.EmailOd
            tx_email_potwierdzenia.Text = _KE.EmailDoPotwierdzen
            tx_smtp_server.Text = _KE.SMTPServer
            tx_smtp_login.Text = _KE.SMTPLogin
            ' The stored password is encoded, so it is decoded for display, mirroring PassCode in
            ' the save.
            tx_smtp_haslo.Text = Wspolne_RALSAZA.PassDeCode(_KE.SMTPHaslo)
            ' A stored port outside 1 to 65534 is replaced by 587.
            If _KE.SMTPPort > 0 AndAlso _KE.SMTPPort < 65535 Then
                tx_smtp_port.Text = _KE.SMTPPort.ToString()
            Else
                tx_smtp_port.Text = "587"
            End If
            cmbM_SSL.WybierzOpcjeID(_KE.SMTPSSL)

            ch_Ogolne_Osadzone_Obrazki.Checked = _KE.ObrazkiOsadzone
            ch_EmailDomyslny.Checked = _KE.KontoDomyslne

            ' Google mode is restored only when both the access token and the refresh token are
            ' non-empty, while Microsoft mode needs only the access token. The expiry date is
            ' shown only when the helper reports one later than the fixed cutoff.
            If _KE.oAuth2Rodzaj = 1 AndAlso _KE.oAuth2TokenAccess.Length > 0 AndAlso _KE.oAuth2TokenRefresh.Length > 0 Then
                oAuth2Status = 1
                lb_oAuth2.Text = "oAuth2: GMAIL/Google" & If(OA2.GTokenRefreshValidUntil > #1/1/2020#, ", Ważność autoryzacji do: " & OA2.GTokenRefreshValidUntil.ToString("yyyy-MM-dd"), "")
            End If
            If _KE.oAuth2Rodzaj = 2 AndAlso _KE.oAuth2TokenAccess.Length > 0 Then
                oAuth2Status = 2
                lb_oAuth2.Text = "oAuth2: Microsoft/Office365"
            End If
        End If

    End Sub

    Private Sub fm_KonfigEmail_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' Options and the port-adjusting callback are added only when Init reports success.
        Dim cmb_SSL As Boolean = cmbM_SSL.Init(lk_SSL, False, "", True, "Nieszyfrowane", False)
        If cmb_SSL Then cmbM_SSL.Dodaj({"Auto", "SSL", "TLS"}, 1, 1)
        If cmb_SSL Then cmbM_SSL.DodajUruchomienieProceduryPoZmianieWyboru(Sub() prcPortSMTP())

        ' In a single-line If, both statements after Else belong to the Else branch, so a new
        ' configuration gets port 587 and embedded images switched on.
        If KonfiguracjaId > 0 Then LoadEmail() Else tx_smtp_port.Text = 587 : ch_Ogolne_Osadzone_Obrazki.Checked = True

    End Sub

    ''' <summary>
    ''' Gives live feedback using the same 1 to 65534 range that the save and the test apply.
    ''' </summary>
    Private Sub tx_smtp_port_TextChanged(sender As Object, e As EventArgs) Handles tx_smtp_port.TextChanged
        Dim port As Integer
        If IsNumeric(tx_smtp_port.Text) AndAlso Integer.TryParse(tx_smtp_port.Text, port) AndAlso port > 0 AndAlso port < 65535 Then
            tx_smtp_port.BackColor = Color.White
        Else
            tx_smtp_port.BackColor = Color.Red
        End If
    End Sub

    Private Sub bt_test_email_alert_Click(sender As Object, e As EventArgs) Handles bt_test_email_alert.Click
        Dim portSMTP As Integer
        Dim blad As String = ""
        Dim NadajacyMail As MimeKit.MimeMessage
        Dim access_token As String = ""

        ' The confirmation field takes priority over tx_mail_alert. If both are empty, the test
        ' stops.
        Dim EmailDoTestow As String = If(String.IsNullOrEmpty(tx_email_potwierdzenia.Text.Trim), tx_mail_alert, tx_email_potwierdzenia.Text.Trim)
        If String.IsNullOrEmpty(EmailDoTestow) Then
            Wspolne_RALSAZA.TipShowUni(tx_email_potwierdzenia, ToolTip1, "Brak mail'a do potwierdzeń", True, 1.5D)
            Exit Sub
        End If

        If tx_email_od.Text.Trim.Length = 0 Or tx_smtp_server.Text.Trim.Length = 0 Or tx_smtp_port.Text.Trim.Length = 0 Then
            Wspolne_RALSAZA.TipShowUni(gr_email, ToolTip1, "Błędna konfiguracja serwerów e-mail", True, 1.5D)
            Exit Sub
        End If
        ' Unlike the save, the test asks about a missing login and a missing password in separate
        ' prompts.
        If tx_smtp_login.Text.Trim.Length = 0 Then
            If FlexibleMessageBox.Show("<b><c>UWAGA !!!<cr></b>Nie podano loginu<cr>Nie jest to prawidłowa konfiguracja.<cr><cr><b>Czy kontynuować ?</b>", "Brak danych do logowania", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Wspolne_RALSAZA.TipShowUni(tx_smtp_login, ToolTip1, "Uzupełnij dane do logowania", True, 1.5D)
                Exit Sub
            End If
        End If

        If oAuth2Status = 0 AndAlso tx_smtp_haslo.Text.Trim.Length = 0 Then
            If FlexibleMessageBox.Show("<b><c>UWAGA !!!<cr></b>Nie podano hasła<cr>Nie jest to prawidłowa konfiguracja.<cr><cr><b>Czy kontynuować ?</b>", "Brak danych do logowania", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Wspolne_RALSAZA.TipShowUni(tx_smtp_login, ToolTip1, "Uzupełnij dane do logowania", True, 1.5D)
                Exit Sub
            End If
        End If

        If Not IsNumeric(tx_smtp_port.Text) OrElse Not Integer.TryParse(tx_smtp_port.Text, portSMTP) OrElse portSMTP <= 0 OrElse portSMTP >= 65535 Then
            Wspolne_RALSAZA.TipShowUni(tx_smtp_port, ToolTip1, "Błędy port", True, 1.5D)
            Exit Sub
        End If

        ' The access token is passed only in OAuth2 mode. Otherwise it stays empty and SendEmailMK
        ' receives the plain password.
        If oAuth2Status > 0 AndAlso OA2 IsNot Nothing Then
            If OA2.GetCurrentAccessToken.Length > 0 Then access_token = OA2.GetCurrentAccessToken
        End If
        ' The password goes in as typed, not encoded. Failure is recognised by a non-empty blad or
        ' a Nothing result.
        NadajacyMail = Form1.SendEmailMK(blad, tx_email_od.Text.Trim, EmailDoTestow, tx_smtp_login.Text.Trim, tx_smtp_haslo.Text, tx_smtp_server.Text, "Email testowy alertów", "Email testowy alertów Treść", portSMTP, Nothing, False, cmbM_SSL.WybraneId, "", "", "", False, False, "", access_token)
        If blad.Length > 0 OrElse NadajacyMail Is Nothing Then
            Wspolne_RALSAZA.blad("~Błąd wysyłki testowego emaila" & Wspolne_RALSAZA.NewLine(1) & blad, Nothing, Nothing, Nothing)
        Else
            Wspolne_RALSAZA.TipShowUni(bt_test_email_alert, ToolTip1, "Wysyłka OK na adres: " & EmailDoTestow, True, 1.5D)
        End If

    End Sub

    Private Sub bt_GoogleOAuth2_Click(sender As Object, e As EventArgs) Handles bt_GoogleOAuth2.Click
        If OA2.StartGoogleoAuth2() Then
            ' The sender becomes "Name <email>" when the provider returns a user name, and the
            ' bare email otherwise. An existing confirmation address is kept.
            tx_email_od.Text = If(OA2.UserName.Length > 0, OA2.UserName & " <" & OA2.Email & ">", OA2.Email)
            If String.IsNullOrEmpty(tx_email_potwierdzenia.Text) Then tx_email_potwierdzenia.Text = OA2.Email
            ' The password is cleared because OAuth2 mode does not need it.
            tx_smtp_haslo.Text = ""
            tx_smtp_login.Text = OA2.Email
            tx_smtp_server.Text = "smtp.gmail.com"
            tx_smtp_port.Text = 587
            ' Gmail is set to port 587 with option 1. Option 1 is not option 2, so prcPortSMTP
            ' leaves 587 unchanged.
            cmbM_SSL.WybierzOpcjeID(1)
            lb_oAuth2.Text = "oAuth2: GMAIL/Google" & If(OA2.GTokenRefreshValidUntil > #1/1/2020#, ", Ważność autoryzacji do: " & OA2.GTokenRefreshValidUntil.ToString("yyyy-MM-dd"), "")
            oAuth2Status = 1
        Else
            lb_oAuth2.Text = "oAuth2: Brak"
            ' A failed Google sign-in drops the OAuth2 mode, so saving requires a password again,
            ' but the other fields stay as they were.
            oAuth2Status = 0
        End If

    End Sub

    Private Async Sub bt_MSOAuth2_Click(sender As Object, e As EventArgs) Handles bt_MSOAuth2.Click
        ' Async Sub keeps the form responsive during the interactive Microsoft login, which is
        ' parented to this window handle.
        Await OA2.O365LoginAsync(Me.Handle)
        ' Success is judged only by an empty ErrorFunctionResult, since the login call returns no
        ' status.
        If String.IsNullOrEmpty(OA2.ErrorFunctionResult) Then
            tx_email_od.Text = If(OA2.UserName.Length > 0, OA2.UserName & " <" & OA2.Email & ">", OA2.Email)
            If String.IsNullOrEmpty(tx_email_potwierdzenia.Text) Then tx_email_potwierdzenia.Text = OA2.Email
            tx_smtp_haslo.Text = ""
            tx_smtp_login.Text = OA2.Email
            tx_smtp_server.Text = "smtp.office365.com"
            tx_smtp_port.Text = 587
            ' Office365 uses port 587 with option 3.
            cmbM_SSL.WybierzOpcjeID(3)
            lb_oAuth2.Text = "oAuth2: Microsoft/Office365"
            oAuth2Status = 2
        Else
            lb_oAuth2.Text = "oAuth2: Brak"
            oAuth2Status = 0
            ' Unlike the Google branch, the Microsoft failure also shows the helper's error text
            ' to the user.
            Wspolne_RALSAZA.blad(OA2.ErrorFunctionResult, Nothing, Nothing, Nothing)
        End If

    End Sub
End Class
