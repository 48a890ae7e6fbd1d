<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_KonfigEmail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_KonfigEmail))
        Me.gr_email = New System.Windows.Forms.GroupBox()
        Me.lb_oAuth2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lk_SSL = New System.Windows.Forms.LinkLabel()
        Me.ch_EmailDomyslny = New System.Windows.Forms.CheckBox()
        Me.ch_Ogolne_Osadzone_Obrazki = New System.Windows.Forms.CheckBox()
        Me.lb_email_potwierdzenia = New System.Windows.Forms.Label()
        Me.tx_email_potwierdzenia = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tx_smtp_port = New System.Windows.Forms.TextBox()
        Me.tx_smtp_haslo = New System.Windows.Forms.TextBox()
        Me.tx_smtp_login = New System.Windows.Forms.TextBox()
        Me.tx_smtp_server = New System.Windows.Forms.TextBox()
        Me.tx_email_od = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lb_email_od = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.bt_Anuluj = New System.Windows.Forms.Button()
        Me.bt_OK = New System.Windows.Forms.Button()
        Me.bt_MSOAuth2 = New System.Windows.Forms.Button()
        Me.bt_GoogleOAuth2 = New System.Windows.Forms.Button()
        Me.bt_test_email_alert = New System.Windows.Forms.Button()
        Me.gr_email.SuspendLayout()
        Me.SuspendLayout()
        '
        'gr_email
        '
        Me.gr_email.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gr_email.Controls.Add(Me.bt_MSOAuth2)
        Me.gr_email.Controls.Add(Me.bt_GoogleOAuth2)
        Me.gr_email.Controls.Add(Me.lb_oAuth2)
        Me.gr_email.Controls.Add(Me.Label1)
        Me.gr_email.Controls.Add(Me.lk_SSL)
        Me.gr_email.Controls.Add(Me.ch_EmailDomyslny)
        Me.gr_email.Controls.Add(Me.ch_Ogolne_Osadzone_Obrazki)
        Me.gr_email.Controls.Add(Me.lb_email_potwierdzenia)
        Me.gr_email.Controls.Add(Me.tx_email_potwierdzenia)
        Me.gr_email.Controls.Add(Me.bt_test_email_alert)
        Me.gr_email.Controls.Add(Me.Label5)
        Me.gr_email.Controls.Add(Me.Label4)
        Me.gr_email.Controls.Add(Me.Label3)
        Me.gr_email.Controls.Add(Me.tx_smtp_port)
        Me.gr_email.Controls.Add(Me.tx_smtp_haslo)
        Me.gr_email.Controls.Add(Me.tx_smtp_login)
        Me.gr_email.Controls.Add(Me.tx_smtp_server)
        Me.gr_email.Controls.Add(Me.tx_email_od)
        Me.gr_email.Controls.Add(Me.Label2)
        Me.gr_email.Controls.Add(Me.lb_email_od)
        Me.gr_email.Location = New System.Drawing.Point(12, 12)
        Me.gr_email.Name = "gr_email"
        Me.gr_email.Size = New System.Drawing.Size(761, 229)
        Me.gr_email.TabIndex = 0
        Me.gr_email.TabStop = False
        Me.gr_email.Text = "Konfiguracja E-maila"
        '
        'lb_oAuth2
        '
        Me.lb_oAuth2.AutoSize = True
        Me.lb_oAuth2.Location = New System.Drawing.Point(388, 203)
        Me.lb_oAuth2.Name = "lb_oAuth2"
        Me.lb_oAuth2.Size = New System.Drawing.Size(69, 13)
        Me.lb_oAuth2.TabIndex = 19
        Me.lb_oAuth2.Text = "oAuth2: Brak"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(365, 153)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Bezpieczeństwo połączenia:"
        '
        'lk_SSL
        '
        Me.lk_SSL.AutoSize = True
        Me.lk_SSL.LinkColor = System.Drawing.Color.Black
        Me.lk_SSL.Location = New System.Drawing.Point(514, 153)
        Me.lk_SSL.Name = "lk_SSL"
        Me.lk_SSL.Size = New System.Drawing.Size(74, 13)
        Me.lk_SSL.TabIndex = 16
        Me.lk_SSL.TabStop = True
        Me.lk_SSL.Text = "Wybierz opcję"
        '
        'ch_EmailDomyslny
        '
        Me.ch_EmailDomyslny.AutoSize = True
        Me.ch_EmailDomyslny.Location = New System.Drawing.Point(9, 199)
        Me.ch_EmailDomyslny.Name = "ch_EmailDomyslny"
        Me.ch_EmailDomyslny.Size = New System.Drawing.Size(134, 17)
        Me.ch_EmailDomyslny.TabIndex = 18
        Me.ch_EmailDomyslny.Text = "Konto E-mail Domyślne"
        Me.ch_EmailDomyslny.UseVisualStyleBackColor = True
        '
        'ch_Ogolne_Osadzone_Obrazki
        '
        Me.ch_Ogolne_Osadzone_Obrazki.AutoSize = True
        Me.ch_Ogolne_Osadzone_Obrazki.Location = New System.Drawing.Point(9, 176)
        Me.ch_Ogolne_Osadzone_Obrazki.Name = "ch_Ogolne_Osadzone_Obrazki"
        Me.ch_Ogolne_Osadzone_Obrazki.Size = New System.Drawing.Size(565, 17)
        Me.ch_Ogolne_Osadzone_Obrazki.TabIndex = 17
        Me.ch_Ogolne_Osadzone_Obrazki.Text = "Osadzaj obrazy (zdjęcia) w treści E-maila zamieniając linki do nich (Uwaga !!! zwi" & _
    "ększa wielkość wysyłanego maila)"
        Me.ch_Ogolne_Osadzone_Obrazki.UseVisualStyleBackColor = True
        '
        'lb_email_potwierdzenia
        '
        Me.lb_email_potwierdzenia.AutoSize = True
        Me.lb_email_potwierdzenia.Location = New System.Drawing.Point(6, 49)
        Me.lb_email_potwierdzenia.Name = "lb_email_potwierdzenia"
        Me.lb_email_potwierdzenia.Size = New System.Drawing.Size(176, 13)
        Me.lb_email_potwierdzenia.TabIndex = 4
        Me.lb_email_potwierdzenia.Text = "E-mail do Potwierdzeń przeczytania:"
        '
        'tx_email_potwierdzenia
        '
        Me.tx_email_potwierdzenia.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_email_potwierdzenia.Location = New System.Drawing.Point(186, 46)
        Me.tx_email_potwierdzenia.MaxLength = 255
        Me.tx_email_potwierdzenia.Name = "tx_email_potwierdzenia"
        Me.tx_email_potwierdzenia.Size = New System.Drawing.Size(441, 20)
        Me.tx_email_potwierdzenia.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Serwer SMTP Port:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 127)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Serwer SMTP Hasło:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 101)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(105, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Serwer SMTP Login:"
        '
        'tx_smtp_port
        '
        Me.tx_smtp_port.Location = New System.Drawing.Point(120, 150)
        Me.tx_smtp_port.MaxLength = 5
        Me.tx_smtp_port.Name = "tx_smtp_port"
        Me.tx_smtp_port.Size = New System.Drawing.Size(110, 20)
        Me.tx_smtp_port.TabIndex = 13
        '
        'tx_smtp_haslo
        '
        Me.tx_smtp_haslo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_smtp_haslo.Location = New System.Drawing.Point(120, 124)
        Me.tx_smtp_haslo.MaxLength = 255
        Me.tx_smtp_haslo.Name = "tx_smtp_haslo"
        Me.tx_smtp_haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_smtp_haslo.Size = New System.Drawing.Size(507, 20)
        Me.tx_smtp_haslo.TabIndex = 11
        '
        'tx_smtp_login
        '
        Me.tx_smtp_login.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_smtp_login.Location = New System.Drawing.Point(120, 98)
        Me.tx_smtp_login.MaxLength = 255
        Me.tx_smtp_login.Name = "tx_smtp_login"
        Me.tx_smtp_login.Size = New System.Drawing.Size(507, 20)
        Me.tx_smtp_login.TabIndex = 9
        '
        'tx_smtp_server
        '
        Me.tx_smtp_server.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_smtp_server.Location = New System.Drawing.Point(120, 72)
        Me.tx_smtp_server.MaxLength = 255
        Me.tx_smtp_server.Name = "tx_smtp_server"
        Me.tx_smtp_server.Size = New System.Drawing.Size(507, 20)
        Me.tx_smtp_server.TabIndex = 7
        '
        'tx_email_od
        '
        Me.tx_email_od.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tx_email_od.Location = New System.Drawing.Point(121, 20)
        Me.tx_email_od.MaxLength = 255
        Me.tx_email_od.Name = "tx_email_od"
        Me.tx_email_od.Size = New System.Drawing.Size(506, 20)
        Me.tx_email_od.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Serwer SMTP:"
        '
        'lb_email_od
        '
        Me.lb_email_od.AutoSize = True
        Me.lb_email_od.Location = New System.Drawing.Point(6, 23)
        Me.lb_email_od.Name = "lb_email_od"
        Me.lb_email_od.Size = New System.Drawing.Size(55, 13)
        Me.lb_email_od.TabIndex = 0
        Me.lb_email_od.Text = "E-mail Od:"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'bt_Anuluj
        '
        Me.bt_Anuluj.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Anuluj.Image = My.Resources.Resources.Delete_16x16
        Me.bt_Anuluj.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_Anuluj.Location = New System.Drawing.Point(688, 247)
        Me.bt_Anuluj.Name = "bt_Anuluj"
        Me.bt_Anuluj.Size = New System.Drawing.Size(85, 25)
        Me.bt_Anuluj.TabIndex = 2
        Me.bt_Anuluj.Text = "&Anuluj"
        Me.bt_Anuluj.UseVisualStyleBackColor = True
        '
        'bt_OK
        '
        Me.bt_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_OK.Image = My.Resources.Resources.Check_16x16
        Me.bt_OK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_OK.Location = New System.Drawing.Point(578, 247)
        Me.bt_OK.Name = "bt_OK"
        Me.bt_OK.Size = New System.Drawing.Size(85, 25)
        Me.bt_OK.TabIndex = 1
        Me.bt_OK.Text = "&OK"
        Me.bt_OK.UseVisualStyleBackColor = True
        '
        'bt_MSOAuth2
        '
        Me.bt_MSOAuth2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_MSOAuth2.Image = My.Resources.Resources.M365_Copilot
        Me.bt_MSOAuth2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_MSOAuth2.Location = New System.Drawing.Point(652, 89)
        Me.bt_MSOAuth2.Name = "bt_MSOAuth2"
        Me.bt_MSOAuth2.Size = New System.Drawing.Size(103, 25)
        Me.bt_MSOAuth2.TabIndex = 3
        Me.bt_MSOAuth2.Text = "Konto Microsoft"
        Me.bt_MSOAuth2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_MSOAuth2.UseVisualStyleBackColor = True
        '
        'bt_GoogleOAuth2
        '
        Me.bt_GoogleOAuth2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_GoogleOAuth2.Image = My.Resources.Resources.Google_16x16
        Me.bt_GoogleOAuth2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_GoogleOAuth2.Location = New System.Drawing.Point(652, 43)
        Me.bt_GoogleOAuth2.Name = "bt_GoogleOAuth2"
        Me.bt_GoogleOAuth2.Size = New System.Drawing.Size(103, 25)
        Me.bt_GoogleOAuth2.TabIndex = 2
        Me.bt_GoogleOAuth2.Text = "Konto Google"
        Me.bt_GoogleOAuth2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_GoogleOAuth2.UseVisualStyleBackColor = True
        '
        'bt_test_email_alert
        '
        Me.bt_test_email_alert.Image = CType(resources.GetObject("bt_test_email_alert.Image"), System.Drawing.Image)
        Me.bt_test_email_alert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.bt_test_email_alert.Location = New System.Drawing.Point(245, 150)
        Me.bt_test_email_alert.Name = "bt_test_email_alert"
        Me.bt_test_email_alert.Size = New System.Drawing.Size(103, 20)
        Me.bt_test_email_alert.TabIndex = 14
        Me.bt_test_email_alert.Text = "Email testowy"
        Me.bt_test_email_alert.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bt_test_email_alert.UseVisualStyleBackColor = True
        '
        'fm_KonfigEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.bt_Anuluj
        Me.ClientSize = New System.Drawing.Size(781, 284)
        Me.Controls.Add(Me.bt_Anuluj)
        Me.Controls.Add(Me.bt_OK)
        Me.Controls.Add(Me.gr_email)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(638, 299)
        Me.Name = "fm_KonfigEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Konfiguracja Konta Email"
        Me.gr_email.ResumeLayout(False)
        Me.gr_email.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents gr_email As System.Windows.Forms.GroupBox
    Friend WithEvents ch_Ogolne_Osadzone_Obrazki As System.Windows.Forms.CheckBox
    Friend WithEvents lb_email_potwierdzenia As System.Windows.Forms.Label
    Friend WithEvents tx_email_potwierdzenia As System.Windows.Forms.TextBox
    Friend WithEvents bt_test_email_alert As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tx_smtp_port As System.Windows.Forms.TextBox
    Friend WithEvents tx_smtp_haslo As System.Windows.Forms.TextBox
    Friend WithEvents tx_smtp_login As System.Windows.Forms.TextBox
    Friend WithEvents tx_smtp_server As System.Windows.Forms.TextBox
    Friend WithEvents tx_email_od As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lb_email_od As System.Windows.Forms.Label
    Friend WithEvents bt_OK As System.Windows.Forms.Button
    Friend WithEvents bt_Anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ch_EmailDomyslny As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lk_SSL As LinkLabel
    Friend WithEvents lb_oAuth2 As Label
    Friend WithEvents bt_MSOAuth2 As Button
    Friend WithEvents bt_GoogleOAuth2 As Button
End Class
